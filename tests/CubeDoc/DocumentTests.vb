Imports Xunit
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeDocTests

    Public Class DocumentTests

        Private Shared Function NewDoc() As CubeDocument
            ' Builds the document directly rather than through var_global, with layer 0 created.
            Return New CubeDocument(New CubeDocument.CreateCubeDocumentOptions With {.createLayer0 = True})
        End Function

        Private Shared Function Segment(ents As CubeEntDisPianta, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Disegno
            Dim d = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.LINE)
            d.SetVertexCount(2, False)
            d.set_VertexCoords(1, New co3d(x1, y1, 0))
            d.set_VertexCoords(2, New co3d(x2, y2, 0))
            Return d
        End Function

        <Fact>
        Public Sub NewJobHasActiveLayer0AndIsEmpty()
            Dim doc = NewDoc()
            ' A new document holds only layer "0", active at index 1 since layer indexes start at
            ' 1, and still counts as empty.
            Assert.Equal(1, doc.GetLayers().GetCount())
            Assert.Equal("0", doc.GetLayers().GetActiveLayer().Nome)
            Assert.Equal(1S, doc.GetActiveLayerIndex())
            Assert.True(doc.IsEmpty())
        End Sub

        <Fact>
        Public Sub CommandFlowAddSelectDeleteAndUndoAppend()
            Dim doc = NewDoc()
            Dim ents = doc.GetEntDisPianta()
            Segment(ents, 0, 0, 1, 0)
            ' Remembers the count before the appended lines, 1 here, as a command does to drop its
            ' own additions later.
            Dim before = ents.GetCount()
            Dim l2 = Segment(ents, 0, 0, 0, 1)
            Dim l3 = Segment(ents, 5, 5, 6, 6)
            l2.Sel = True : l3.Sel = True
            Assert.Equal(2, ents.CountSelected())
            ' Deletion is done by setting the type to Nullo: the entity keeps its slot at index 2,
            ' reports IsDeleted and no longer counts as selected.
            l2.EntityType = EntityTypeEnum.Nullo
            Assert.True(ents.EntDisPiantaByIndex(2).IsDeleted())
            Assert.Equal(1, ents.CountSelected())
            Dim found As Disegno = Nothing
            ' GetFirstSelected returns the index and hands the entity back through its ByRef
            ' argument, skipping the deleted entity 2 to reach 3.
            Assert.Equal(3, ents.GetFirstSelected(found))
            Assert.Same(l3, found)
            ' With no selected entity after index 3, the result is 0.
            Assert.Equal(0, ents.GetNextSelected(3, found))
            ' Truncating after the remembered index removes both appended lines, deleted or not,
            ' leaving the first segment, so the document is not empty.
            ents.DeleteAllPointsAfterIndex(before)
            Assert.Equal(1, ents.GetCount())
            Assert.False(doc.IsEmpty())
        End Sub

        <Fact>
        Public Sub EntityClassFollowsType()
            Dim ents = NewDoc().GetEntDisPianta()
            ' The entity class is chosen from the type passed in.
            Assert.IsType(Of TextEntity)(ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.TEXT))
            Assert.IsType(Of HatchEntity)(ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.HATCH))
            ' Quota only needs to be some DimensionEntity, while Dimension must be exactly
            ' DimEntity.
            Assert.IsAssignableFrom(Of DimensionEntity)(ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Quota))
            Assert.IsType(Of DimEntity)(ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Dimension))
            Assert.IsType(Of PolylineEntity)(ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.POLYLINE))
            ' The two additions get different UIDs.
            Assert.NotEqual(ents.EntDisPiantaByIndex(1).UID, ents.EntDisPiantaByIndex(2).UID)
        End Sub

        <Fact>
        Public Sub EntityCodesMatchTheNumbersTheViewsTest()
            ' Each member is pinned to its Short value, so renumbering the enum fails here.
            Assert.Equal(1S, CShort(EntityTypeEnum.LINE))
            Assert.Equal(4S, CShort(EntityTypeEnum.ARC))
            Assert.Equal(3S, CShort(EntityTypeEnum.CIRCLE))
            Assert.Equal(5S, CShort(EntityTypeEnum.Point))
            Assert.Equal(7S, CShort(EntityTypeEnum.HATCH))
            Assert.Equal(8S, CShort(EntityTypeEnum.POLYLINE))
            Assert.Equal(9S, CShort(EntityTypeEnum.FACCE3D))
            Assert.Equal(10S, CShort(EntityTypeEnum.TXT))
            Assert.Equal(12S, CShort(EntityTypeEnum.Dimension))
            Assert.Equal(14S, CShort(EntityTypeEnum.AltimetricSymbol))
        End Sub

        <Fact>
        Public Sub PointsGetUniqueNamesOneBased()
            Dim pts = NewDoc().GetPuntiTopo()
            pts.AddNewPointWithUniqueName("P009", False)
            ' The name clashes with P009, so the next name is derived with the same zero-padded
            ' width: P010.
            Dim p2 = pts.AddNewPointWithUniqueName("P009", False, -1)
            Assert.Equal("P010", p2.Nome)
            ' Point indexes start at 1; PointByIndexNoThrow(0) gives Nothing instead of throwing.
            Assert.Equal("P009", pts.PointByIndex(1).Nome)
            Assert.Equal(2, pts.IndexByName("P010"))
            Assert.Null(pts.PointByIndexNoThrow(0))
            ' P010 exists only at index 2, so excluding that index finds no other holder of the
            ' name.
            Assert.False(pts.PointExistsByNameExcludeOne("P010", 2))
        End Sub

        <Theory>
        <InlineData("12", "13")>
        <InlineData("A99", "A100")>
        <InlineData("P09b", "P10b")>
        <InlineData("S", "S1")>
        Public Sub PointStdNameMakesNext(last As String, nextName As String)
            ' MakeNext increments the digit run keeping its width (09 to 10), widens it on
            ' overflow (99 to 100), keeps text after the digits (P09b to P10b) and appends 1 when
            ' there are no digits (S to S1).
            Dim n As New PointStdName(last)
            n.MakeNext()
            Assert.Equal(nextName, n.ToString())
        End Sub

        <Fact>
        Public Sub PointSelectionKeepsOrderAndSurvivesDeleteAfterIndex()
            Dim pts = NewDoc().GetPuntiTopo()
            Dim a = pts.AddNewPoint("1"), b = pts.AddNewPoint("2"), c = pts.AddNewPoint("3")
            c.Sel = True : a.Sel = True
            ' GetFirstSelected follows the order of selection, c then a, not the index order.
            Assert.Same(c, pts.GetFirstSelected().Value)
            Assert.Same(a, pts.GetNextSelected(pts.GetFirstSelected()).Value)
            ' Truncating to two points removes c and drops it from the selection, so only a
            ' remains selected.
            pts.DeleteAllPointsAfterIndex(2)
            Assert.Equal(2, pts.GetCount())
            Assert.Equal(1, pts.CountSelected())
            pts.UnselectAll()
            Assert.False(pts.IsAnyPointSelected())
        End Sub

        <Fact>
        Public Sub IndexingBases()
            Dim doc = NewDoc()
            doc.GetLineTable().AddNewLineType().Nome = "first"
            ' Line types and section profiles are indexed from 0.
            Assert.Equal("first", doc.GetLineTable().LineTypeByIndex(0).Nome)
            doc.GetProgSez().AddNewProgSez().Nome = "base"
            Assert.Equal("base", doc.GetProgSez().ProgSezByIndex(0).Nome)
            doc.GetEntRaster().AddNewEntRaster().FileRaster = "a.png"
            ' Rasters and contours are indexed from 1.
            Assert.Equal("a.png", doc.GetEntRaster().EntRasterByIndex(1).FileRaster)
            With doc.GetContorni().AddNewContorno_AutoUID() : .Nome = "c1" : .Tipo = 1 : End With
            Assert.Equal(1, doc.GetContorni().IndexByName("c1"))
            ' Layers also start at 1, so index 0 throws ArgumentOutOfRangeException.
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() doc.GetLayers().LayerByIndex(0))
        End Sub

        <Fact>
        Public Sub ContorniDeleteAfterIndexDropsTheDouble()
            Dim c = NewDoc().GetContorni()
            For i = 1 To 2
                ' Two contours may share the name A.
                With c.AddNewContorno_AutoUID() : .Nome = "A" : .Tipo = 1 : End With
            Next
            ' Removing everything after index count - 1 drops only the second contour; the name
            ' lookup still finds the first.
            c.DeleteAllContorniAfterIndex(c.GetCount() - 1)
            Assert.Equal(1, c.GetCount())
            Assert.True(c.ExistsContornoByName("A"))
        End Sub

        <Fact>
        Public Sub LengthAreaAndTranslateOnKnownFigures()
            Dim ents = NewDoc().GetEntDisPianta()
            Dim sq = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
            sq.SetVertexCount(4, False)
            sq.SetVertexCoords(1, 0, 0, 0) : sq.SetVertexCoords(2, 3, 0, 0)
            sq.SetVertexCoords(3, 3, 4, 0) : sq.SetVertexCoords(4, 0, 4, 0)
            ' The 3 by 4 rectangle: open length 3 + 4 + 3 = 10; closed adds the 4-unit closing
            ' side for 14.
            Assert.Equal(10.0, sq.LunghezzaSpezzata(False), 9)
            Assert.Equal(14.0, sq.LunghezzaSpezzata(True), 9)
            Dim per As Double
            ' Area 3 x 4 = 12; the perimeter comes back through the ByRef argument as 14.
            Assert.Equal(12.0, sq.AreaPoligono(per, 0, 0), 9)
            Assert.Equal(14.0, per, 9)
            sq.TranslateVertices(1, 2, 3)
            ' Vertex 3 (3,4,0) moved by (1,2,3) ends at (4,6,3).
            Assert.Equal(New co3d(4, 6, 3), sq.VertexCoords(3))
        End Sub

        <Fact>
        Public Sub TranslateLeavesCircleRadiusAlone()
            Dim ents = NewDoc().GetEntDisPianta()
            Dim c = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.CIRCLE)
            c.SetVertexCount(2, False)
            ' Vertex 1 holds the centre and the x of vertex 2 the radius, 5.
            c.SetVertexCoords(1, 10, 10, 0) : c.SetVertexX(2, 5)
            c.TranslateVertices(1, 1, 0)
            ' Translation moves only the centre, to (11,11); the radius slot stays 5.
            Assert.Equal(5.0, c.VertexCoords(2).x)
            Dim r = ents.Get3DLimits()
            ' Limits include the radius: min x = 11 - 5 = 6, max y = 11 + 5 = 16.
            Assert.Equal(6.0, r.min.x) : Assert.Equal(16.0, r.max.y)
        End Sub

        <Fact>
        Public Sub Face3DAreas()
            Dim f = NewDoc().GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.FACCE3D)
            f.SetVertexCount(3, False)
            f.SetVertexCoords(1, 0, 0, 0) : f.SetVertexCoords(2, 4, 0, 0) : f.SetVertexCoords(3, 0, 3, 3)
            Dim proj, real As Double
            f.AreaFaccia3D(proj, real)
            ' Plan area of (0,0),(4,0),(0,3) is 4 x 3 / 2 = 6; Abs drops the sign of the projected
            ' area.
            Assert.Equal(6.0, Math.Abs(proj), 9)
            ' The real area is half the length of the cross product of (4,0,0) and (0,3,3),
            ' |(0,-12,12)| / 2 = 6√2, written as 0.5 * 4 * √18.
            Assert.Equal(0.5 * 4 * Math.Sqrt(18), real, 9)
        End Sub

        <Fact>
        Public Sub EquidistantPointsAlongPolyline()
            Dim pl = NewDoc().GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
            pl.SetVertexCount(3, False)
            pl.SetVertexCoords(1, 0, 0, 0) : pl.SetVertexCoords(2, 4, 0, 0) : pl.SetVertexCoords(3, 4, 2, 0)
            Dim p As New Disegno.createPointsParams With {.n = 3}
            pl.createPointsfromEntity(p)
            ' Length 4 + 2 = 6 split into 3 parts gives points at distances 2 and 4; the ends are
            ' not returned, and the second point falls on vertex 2.
            Assert.Equal(2, p.points.Count)
            Assert.Equal(New co3d(2, 0, 0), p.points(0))
            Assert.Equal(New co3d(4, 0, 0), p.points(1))
        End Sub

        <Fact>
        Public Sub ShiftAndCloneKeepVerticesApart()
            Dim ents = NewDoc().GetEntDisPianta()
            Dim pl = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
            pl.SetVertexCount(3, False)
            pl.SetVertexCoords(1, 1, 0, 0) : pl.SetVertexCoords(2, 2, 0, 0) : pl.SetVertexCoords(3, 3, 0, 0)
            pl.ShiftVertices(2, 1, 2)
            pl.SetVertexCount(2, True)
            ' After the shift and the cut to two vertices, the polyline runs from x = 2 to x = 3,
            ' so the first vertex is gone.
            Assert.Equal(3.0, pl.VertexCoords(2).x)
            Dim c = pl.CloneEx(0)
            ' The clone is appended to the list and keeps its class, and moving it leaves the
            ' original's vertices at x = 2.
            c.TranslateVertices(10, 0, 0)
            Assert.Equal(2.0, pl.VertexCoords(1).x)
            Assert.Equal(2, ents.GetCount())
            Assert.IsType(Of PolylineEntity)(c)
        End Sub

        <Fact>
        Public Sub PointInsideTests()
            Dim ring = {New co2d(), New co2d(0, 0), New co2d(10, 0), New co2d(10, 10), New co2d(0, 10)}
            ' Slot 0 of the ring is a blank co2d; the four corners sit at 1 to 4 and the count
            ' passed is 4.
            Assert.Equal(CInt(CubeGeomUtils.OUTTEST.INSIDE), CubeGeomUtils.PtoInside(ring, 4, 5, 5, 0.001, False))
            Assert.Equal(CInt(CubeGeomUtils.OUTTEST.OUTSIDE), CubeGeomUtils.PtoInside(ring, 4, 15, 5, 0.001, False))
            ' (10,5) lies on the right side x = 10, so within tolerance 0.001 it is ONEDGE.
            Assert.Equal(CInt(CubeGeomUtils.OUTTEST.ONEDGE), CubeGeomUtils.PtoInside(ring, 4, 10, 5, 0.001, False))
            Assert.True(CubeGeomUtils.PointInsideTriangle(0, 0, 4, 0, 0, 4, 1, 1))
            ' (3,3) lies beyond the hypotenuse x + y = 4 of the triangle (0,0),(4,0),(0,4), while
            ' (1,1) is inside.
            Assert.False(CubeGeomUtils.PointInsideTriangle(0, 0, 4, 0, 0, 4, 3, 3))
        End Sub

        <Fact>
        Public Sub FieldbookUIDsLeadBackToTheSurvey()
            Dim doc = NewDoc()
            Dim fb = doc.GetFieldbook()
            Dim s = fb.AddNewSurvey("rilievo")
            Dim st = s.AddNewGPSStation("B1")
            Dim bl = st.AddNewGPSBaseline("R1")
            ' A second survey named rilievo would get the suffix _2.
            Assert.Equal("rilievo_2", fb.FindUniqueSurveyDuplicateName("rilievo"))
            Assert.Same(bl, fb.GPSBaselineByUIDValue(bl.GetUIDValue()))
            Dim p = doc.GetPuntiTopo().AddNewPoint("R1")
            ' The coordinate source stores the baseline's UID, which leads from the point back to
            ' its survey.
            p.AddCoordSource(True, PointCoordSourceType.FROMGPS_SURVEY, bl.GetUIDValue(), New co3d(1, 2, 3))
            Assert.Same(s, p.GetLastReferencedSurvey())
            ' The GPS source is the point's first source, index 0.
            Assert.Equal(0, p.FindLastCoordSourceOfTypeGPS())
            s.SelectAllPoints()
            ' Selecting the survey's points reaches p through that source.
            Assert.True(p.Sel)
        End Sub

        <Fact>
        Public Sub PointPositionIsFixedOrTheMeanOfItsOrigins()
            Dim doc = NewDoc()
            Dim s = doc.GetFieldbook().AddNewSurvey("s")
            Dim st = s.AddNewTPStation("S1")
            Dim m1 = st.AddNewTPSMeasure("P"), m2 = st.AddNewTPSMeasure("P")
            Dim p = doc.GetPuntiTopo().AddNewPoint("P")
            p.AddCoordSource(True, PointCoordSourceType.PointCoordSourceTPSMeas, m1.GetUIDValue(), New co3d(0, 0, 0))
            p.AddCoordSource(True, PointCoordSourceType.PointCoordSourceTPSMeas, m2.GetUIDValue(), New co3d(2, 4, 6))
            ' Without fixed coordinates, Pos is the mean of the sources: ((0,0,0) + (2,4,6)) / 2 =
            ' (1,2,3).
            Assert.Equal(New co3d(1, 2, 3), p.Pos)
            p.AddFixedCoords(False, New co3d(9, 9, 9))
            ' Fixed coordinates override Pos, while avgPos still gives the mean.
            Assert.Equal(New co3d(9, 9, 9), p.Pos)
            Assert.Equal(New co3d(1, 2, 3), p.avgPos())
            ' The status is saved before the fixed coordinates are removed, so
            ' BeforeClearHadFixedCoord can report them.
            doc.GetPuntiTopo().SavePreviusStatusOfPts()
            p.RemoveFixedCoords()
            Assert.True(p.BeforeClearHadFixedCoord)
            Assert.Equal(New co3d(1, 2, 3), p.Pos)
            ' Clearing the survey leaves the point without any coordinate source.
            s.Clear()
            Assert.False(p.HasAnyCoordSources())
        End Sub

        <Fact>
        Public Sub GeographicRoundTrip()
            Dim st = NewDoc().GetFieldbook().AddNewSurvey("s").AddNewGPSStation("B")
            Dim g As co3g
            ' Before any value is set, the getter returns False.
            Assert.False(st.GetGeogDegAtGround(g))
            st.SetGeogDegAtGround(45.5, 9.2, 120.0)
            Assert.True(st.GetGeogDegAtGround(g))
            ' Latitude and longitude are compared to 9 decimals, the altitude only to 4.
            Assert.Equal(45.5, g.Lat, 9) : Assert.Equal(9.2, g.Lon, 9) : Assert.Equal(120.0, g.Alt, 4)
        End Sub
    End Class

End Namespace

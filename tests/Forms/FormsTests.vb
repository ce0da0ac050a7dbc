Imports System.IO
Imports CubeOfficeAppCore
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' Drives the dialogs from code: Conferma shows a form and closes it with OK, and the checks
    ''' then read the active document that Documento builds.
    ''' </summary>
    Public Class FormsTests

        ' A document with layer 0, survey point "PF1" at (10, 20, 3), a line and an open polyline far away.
        Private Shared Function Documento() As CubeDoc.CubeDocument
            ' Layer 0 is present, so entity indices start at 1 with the line and 2 with the
            ' polyline.
            var_global.createAndActivateDocument(New CubeDoc.CubeDocument.CreateCubeDocumentOptions With {.createLayer0 = True})
            Dim doc = var_global.getActiveDocument()
            doc.GetPuntiTopo().AddNewPointWithUniqueName("PF1", False).AddFixedCoords(False, New CubeDoc.Types.co3d(10, 20, 3))
            Dim l = doc.GetEntDisPianta().AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.Linea)
            l.SetVertexCount(2, False)
            l.SetVertexCoords(1, 0, 0, 0) : l.SetVertexCoords(2, 100, 100, 0)
            Dim p = doc.GetEntDisPianta().AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.Polilinea)
            p.SetVertexCount(2, False)
            p.SetVertexCoords(1, 500, 500, 0) : p.SetVertexCoords(2, 600, 600, 0)
            Return doc
        End Function

        ' Shows the dialog and closes it as OK would.
        Private Shared Sub Conferma(ByVal f As Form)
            f.Show()
            f.DialogResult = DialogResult.OK
            f.Close()
        End Sub

        <Fact>
        Public Sub CuttingWindowDeletesTheEntitiesWhollyOutsideIt()
            Dim ep = Documento().GetEntDisPianta()
            ' With these constructor arguments, confirming the cutting window keeps the line from
            ' (0,0) to (100,100) and deletes the polyline at (500,500)–(600,600).
            Conferma(New FinestraTaglio(200, -10, 200, -10))
            Assert.False(ep.EntDisPiantaByIndex(1).IsDeleted())
            Assert.True(ep.EntDisPiantaByIndex(2).IsDeleted())
        End Sub

        ''' <summary>
        ''' Takes flat x, y pairs and makes xy.Length \ 2 vertices, numbered from 1 with z = 0; an
        ''' odd last value is dropped by the integer division.
        ''' </summary>
        Private Shared Function Entita(ep As CubeDoc.CubeEntDisPianta, tipo As CubeDoc.Types.EntityTypeEnum, ParamArray xy() As Double) As CubeDoc.Types.Disegno
            Dim d = ep.AddNewEntityOfType_AutoUID(tipo)
            d.SetVertexCount(xy.Length \ 2, False)
            For i = 1 To xy.Length \ 2
                d.SetVertexCoords(i, xy(2 * i - 2), xy(2 * i - 1), 0)
            Next
            Return d
        End Function

        ' Removing the inside of 0..10: the crossing line keeps both ends as two lines, the closed square
        ' becomes one open path round its outer corners, the text inside goes; undo takes it all back.
        <Fact>
        Public Sub CuttingWindowCutsAtItsEdgeAndUndoTakesTheCutBack()
            Dim ep = Documento().GetEntDisPianta()
            Dim l = Entita(ep, CubeDoc.Types.EntityTypeEnum.Linea, -5, 5, 15, 5)
            Dim q = Entita(ep, CubeDoc.Types.EntityTypeEnum.Polilinea, -5, -5, 5, -5, 5, 5, -5, 5)
            q.Flags = 1
            Dim tx = Entita(ep, CubeDoc.Types.EntityTypeEnum.Testo, 5, 5, 1, 0)
            Dim n = ep.GetCount()
            ' The line from −5 to 15 at y = 5 is cut at x = 0 and x = 10. The original keeps −5..0
            ' and a new entity holds 10..15, hence n + 1.
            FinestraTaglio.Taglia(ep, 0, 0, 10, 10, False)
            Assert.Equal(n + 1, ep.GetCount())
            Assert.Equal(0.0, l.VertexCoords(2).x, 9)
            Assert.Equal({10.0, 15.0}, ep.EntDisPiantaByIndex(n + 1).VertexCoords.Skip(1).Select(Function(p) p.x))
            ' The square's path starts where the top edge leaves the window at (0, 5), runs round
            ' (−5, 5), (−5, −5) and (5, −5), and ends at (5, 0). Clearing Flags makes it open.
            Assert.Equal({0.0, -5, -5, 5, 5}, q.VertexCoords.Skip(1).Select(Function(p) p.x))
            Assert.Equal({5.0, 5, -5, -5, 0}, q.VertexCoords.Skip(1).Select(Function(p) p.y))
            Assert.Equal(0S, q.Flags)
            Assert.True(tx.IsDeleted())
            ' One undo restores everything the cut changed: the count, the shortened line, the
            ' four closed vertices and the deleted text.
            Call New undo().annulla_azione()
            Assert.Equal(n, ep.GetCount())
            Assert.Equal(15.0, l.VertexCoords(2).x)
            Assert.Equal(4, q.GetVertexCount())
            Assert.Equal(1S, q.Flags)
            Assert.False(tx.IsDeleted())
        End Sub

        ' Keeping the inside of 0..10: a polyline in and out twice leaves two parts with their heights
        ' interpolated; a block goes by its first entity, a point outside goes, a circle across stays.
        <Fact>
        Public Sub CuttingWindowKeepsTheInsidePartsAndWholeBlocks()
            Dim ep = Documento().GetEntDisPianta()
            Dim pl = Entita(ep, CubeDoc.Types.EntityTypeEnum.Polilinea, -10, 2, 20, 2, 20, 8, -10, 8)
            ' Heights 0 at x = −10 and 30 at x = 20 give z = x + 10 along the first side, so the
            ' cuts at x = 0 and x = 10 get z = 10 and z = 20.
            pl.SetVertexZ(1, 0) : pl.SetVertexZ(2, 30)
            Dim b1 = Entita(ep, CubeDoc.Types.EntityTypeEnum.Linea, 1, 1, 2, 2), b2 = Entita(ep, CubeDoc.Types.EntityTypeEnum.Linea, 50, 50, 60, 60)
            ' Both lines share block 7. b1 lies inside, so b2, far outside, is kept along with it.
            b1.NumBlocco = 7 : b2.NumBlocco = 7
            Dim pt = Entita(ep, CubeDoc.Types.EntityTypeEnum.Punto, 11, 5)
            Dim c = Entita(ep, CubeDoc.Types.EntityTypeEnum.Cerchio, 9, 5, 3, 0)
            Dim n = ep.GetCount()
            FinestraTaglio.Taglia(ep, 0, 0, 10, 10, True)
            Assert.Equal({0.0, 10}, pl.VertexCoords.Skip(1).Select(Function(p) p.x))
            Assert.Equal({10.0, 20}, pl.VertexCoords.Skip(1).Select(Function(p) p.z))
            ' The way back along y = 8 gives the second kept part, from x = 10 to x = 0, added as
            ' a new entity.
            Assert.Equal({10.0, 0}, ep.EntDisPiantaByIndex(n + 1).VertexCoords.Skip(1).Select(Function(p) p.x))
            Assert.False(b2.IsDeleted())
            Assert.True(pt.IsDeleted())
            Assert.False(c.IsDeleted())
        End Sub

        ' The properties and text dialogs each leave an undo record: undo takes the new text away, then
        ' gives the selected line back its colour.
        <Fact>
        Public Sub PropertiesAndTextDialogsAreUndone()
            Dim ep = Documento().GetEntDisPianta()
            Dim l = ep.EntDisPiantaByIndex(1), colore = l.Colore
            l.Sel = True
            Dim fp As New frm_prop
            ' TxtColore and TxtTesto are private fields, reached through reflection to type into
            ' them as a user would.
            CType(fp.GetType().GetField("TxtColore", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fp), TextBox).Text = "5"
            Conferma(fp)
            Dim ft As New frm_txt(AppWindowIDs.ActiveWindowEnum.wndCAD2D)
            CType(ft.GetType().GetField("TxtTesto", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ft), TextBox).Text = "A"
            Conferma(ft)
            Assert.Equal(5, l.Colore)
            ' The count is the line, the polyline and the new text.
            Assert.Equal(3, ep.GetCount())
            ' Undo runs in reverse order: first the text dialog's record, then the properties
            ' dialog's.
            Call New undo().annulla_azione()
            Assert.Equal(2, ep.GetCount())
            Call New undo().annulla_azione()
            Assert.Equal(colore, l.Colore)
        End Sub

        ' An edited X in the point table moves the point under an undo record; a coordinate that is no
        ' number changes nothing.
        <Fact>
        Public Sub PointTableWritesEditedCellsBackWithUndo()
            Dim p = Documento().GetPuntiTopo().PointByIndex(1)
            Using f As New frm_Modeless_TabCoord(Nothing)
                f.Show()
                Dim g = f.Controls.OfType(Of DataGridView)().Single()
                ' Cell 1 of row 0 is the X of PF1. A value that does not parse leaves x at 10 and
                ' records nothing, so the last undo code stays 0.
                g.Rows(0).Cells(1).Value = "x"
                Assert.Equal(10.0, p.Pos.x)
                Assert.Equal(0S, CShort(New undo().LastCodeUndo().code))
                g.Rows(0).Cells(1).Value = "15.5"
                Assert.Equal(15.5, p.Pos.x)
                Call New undo().annulla_azione()
                Assert.Equal(10.0, p.Pos.x)
            End Using
        End Sub

        ''' <summary>
        ''' No pattern is typed, and an empty pattern matches any name (see
        ''' SelectionPatternsUseWildcardsAndIgnoreCase), so PF1 ends up selected.
        ''' </summary>
        <Fact>
        Public Sub SelectionByFilterSelectsTheMatchingPoints()
            Dim p = Documento().GetPuntiTopo().PointByIndex(1)
            Dim f As New frm_selezione(AppWindowIDs.ActiveWindowEnum.wndCAD2D)
            f.TabControl.SelectedTab = f.TabPuntiTopo
            Conferma(f)
            Assert.True(p.Sel)
        End Sub

        <Fact>
        Public Sub PrintScaleAndPaperSizeFollowTheScaleRatio()
            ' The text after "1:" is the scale denominator; a part that is not a number gives 0.
            Assert.Equal(500.0, frm_stampa.LeggiScala("1:500"))
            Assert.Equal(0.0, frm_stampa.LeggiScala("1:abc"))
            ' 10 m by 5 m at 1:500 is 20 mm by 10 mm on paper, in hundredths of an inch.
            Dim carta = frm_stampa.DimensioneCarta(10, 5, 500)
            ' 20 mm / 25.4 = 0.7874 inches, which is 78.74 hundredths; 10 mm gives 39.37.
            Assert.Equal(78.74, carta.Width, 2)
            Assert.Equal(39.37, carta.Height, 2)
        End Sub

        <Fact>
        Public Sub ReferenceGridNeedsOrderedLimitsAndPositiveSteps()
            ' Limits must increase (0 < 100 and 0 < 50) and both steps must be above zero; a zero
            ' step or swapped x limits fail.
            Assert.True(frm_RefGrid.ParametriValidi(0, 100, 0, 50, 10, 10))
            Assert.False(frm_RefGrid.ParametriValidi(0, 100, 0, 50, 0, 10))
            Assert.False(frm_RefGrid.ParametriValidi(100, 0, 0, 50, 10, 10))
        End Sub

        <Fact>
        Public Sub SelectionPatternsUseWildcardsAndIgnoreCase()
            ' '*' matches any run of characters and '?' exactly one, case is ignored, and an empty
            ' pattern matches anything. "P12" is one character short of "PF?2".
            Assert.True(frm_selezione.Corrisponde("PF12", "pf*"))
            Assert.True(frm_selezione.Corrisponde("anything", ""))
            Assert.False(frm_selezione.Corrisponde("P12", "PF?2"))
        End Sub

        <Fact>
        Public Sub TypedCoordinatesAreConvertedFromTheUserUnitToMetres()
            Dim vecchia = AppShared.ModUniMeasure.UniMisDist
            ' UniMisDist is a shared setting, so the Finally puts the old unit back even when an
            ' assertion fails, leaving other tests unaffected.
            Try
                AppShared.ModUniMeasure.UniMisDist = AppShared.ModUniMeasure.centimeter
                Dim m As Double
                ' "250,5" with a decimal comma is 250.5 cm, which is 2.505 m.
                Assert.True(frm_tabCoord.CoordinataInMetri("250,5", m))
                Assert.Equal(2.505, m, 6)
                Assert.False(frm_tabCoord.CoordinataInMetri("x", m))
            Finally
                AppShared.ModUniMeasure.UniMisDist = vecchia
            End Try
        End Sub

        <Fact>
        Public Sub StandardAsciiFormatHeadingListsItsColumns()
            Dim c = frm_OpCalc.Colonne
            ' Builds the standard format from the first four columns; its heading joins their
            ' names with commas.
            Dim f As New frm_OpCalc.ExpFormats(frm_OpCalc.ExpFormats.typeOfFormat.standard, "", c(0), c(1), c(2), c(3))
            Assert.Equal("Nome,Est,Nord,Quota", f.ToString())
            Assert.Equal(frm_OpCalc.ASCII_ItemsName.coordToNNS, f.Format(2).description)
        End Sub

        <Fact>
        Public Sub PregeoBookHasTheStationsMeasuresBasesAndBaselines()
            Dim fb = Documento().GetFieldbook()
            ' The station name "S|1" contains the book's field separator, and the book writes it
            ' as "S 1".
            Dim m = fb.AddNewSurvey("tps").AddNewTPStation("S|1").AddNewTPSMeasure("P1")
            ' LOmedia is written with four decimals (123.4568), and the distance and target height
            ' with three.
            m.LOmedia = 123.45678 : m.DTmedia = 10 : m.HpPunto = 1.5
            Dim b = fb.AddNewSurvey("gps").AddNewGPSStation("B")
            b.ECEFAtGround = New CubeDoc.Types.co3d(4000000, 600000, 4500000)
            Dim r = b.AddNewGPSBaseline("R")
            r.ECEFAtGround = New CubeDoc.Types.co3d(4000010, 599990, 4500001.5) : r.GpsErr = New CubeDoc.Types.co3d(0.01, 0.02, 0.03) : r.PDOP = 2
            Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dat")
            ' The survey numbers select the fieldbook's first survey as topographic and its second
            ' as GPS. The first TextBox of the first TableLayoutPanel takes the output path.
            Dim f As New frmExpPregeo With {.NumTopo = 1, .indTopo = {1}, .NumGPS = 1, .indGPS = {2}}
            f.Controls.OfType(Of TableLayoutPanel)().First().Controls.OfType(Of TextBox)().First().Text = file
            Conferma(f)
            ' The base line gives absolute ECEF, while the baseline line gives its difference from
            ' the base: 10, −10 and 1.5. Its errors are squared (0.01² = 0.0001, 0.02² = 0.0004,
            ' 0.03² = 0.0009) and followed by three zero terms.
            Assert.Equal({"1|S 1|0.000||", "2|P1|123.4568|0.0000|10.000|1.500||", "1|B|4000000.000,600000.000,4500000.000|0.000|",
                          "2|R|10.000,-10.000,1.500|0.000100000,0.000400000,0.000900000,0.000000000,0.000000000,0.000000000|PDOP=2|0.000||"}, IO.File.ReadAllLines(file))
        End Sub

        <Fact>
        Public Sub TextBaselinePointingEastHasNoRotation()
            ' An argument of 100 is expected to give zero rotation.
            Assert.Equal(0.0, frm_txt.Rotazione(100), 9)
        End Sub

        <Fact>
        Public Sub ShapefileOfPointsHasItsHeaderIndexAndTable()
            Dim base = Path.Combine(Path.GetTempPath(), "forms_shp_test")
            Dim geo As New List(Of Double()) From {New Double() {1, 2}, New Double() {3, 5}}
            Dim val As New List(Of String()) From {New String() {"A"}, New String() {"B12"}}
            ' Shape type 1 (point), with two points and one text field NOME.
            frmExpShape2.ScriviShape(base, 1, geo, {"NOME"}, val)
            Dim shp = File.ReadAllBytes(base & ".shp")
            ' The 100-byte header plus two records, each an 8-byte header and 20 bytes of content
            ' (4 for the type, 16 for x and y), makes 156 bytes.
            Assert.Equal(100 + 2 * (8 + 20), shp.Length)
            ' Bytes 0..3 hold file code 9994 big-endian (0x0000270A), so bytes 2 and 3 are &H27
            ' and &HA.
            Assert.Equal(&H27, shp(2)) : Assert.Equal(&HA, shp(3))
            ' Offset 52 is the bounding box's Xmax, the larger of x = 1 and x = 3.
            Assert.Equal(3.0, BitConverter.ToDouble(shp, 52))
            ' The index holds one 8-byte entry per record after its 100-byte header.
            Assert.Equal(100 + 2 * 8, File.ReadAllBytes(base & ".shx").Length)
            Dim dbf = File.ReadAllBytes(base & ".dbf")
            ' The dBase header has the record count at offset 4 and the record length at offset
            ' 10. The length is one deletion-flag byte plus a field 3 characters wide, as long as
            ' "B12".
            Assert.Equal(2, BitConverter.ToInt32(dbf, 4))
            Assert.Equal(1 + 3, BitConverter.ToInt16(dbf, 10))
        End Sub

    End Class

End Namespace

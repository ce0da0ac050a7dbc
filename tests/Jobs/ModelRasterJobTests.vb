Imports Xunit
Imports CubeOffice
Imports CubeOfficeAppCore
Imports CubeDoc.Types

Namespace Jobs

    ' Jobs of the 3D models, raster and land-registry tabs, started from their ribbon buttons on a new job:
    ' DTM of an outline and its contour lines, polyline/contour/B-spline conversions, raster edits,
    ' vertex and direction points.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class ModelRasterJobTests
        Inherits SenzaSnap
        Private ReadOnly Avvisi As New List(Of String)
        Private Shared ReadOnly IC As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Public Sub New(f As RitoFixture)
            MyBase.New(f)
            ' a new job asks whether to set the predefined reference system: no
            Using Rispondi(DialogResult.No)
                F.Main.NuovoLavoroSub(True)
            End Using
            Rito_ResettaComandi.ResettaComandi()
            F.Digita("zoomfi", "-5,-15", "75,25")
        End Sub

        ' Presses the button, then types the lines; message boxes are answered with risposta (their texts go
        ' to Avvisi), other dialogs are handed to dialogo.
        Private Sub Esegui(b As RibbonItem, risposta As DialogResult, dialogo As Action(Of Form), ParamArray righe() As String)
            Using Rispondi(risposta, Avvisi, dialogo)
                GetType(RibbonItem).GetMethod("Premi", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {True})
                For Each r In righe
                    ' "clic x,y" also puts the mouse there, for the commands that pick where it was clicked
                    If r.StartsWith("clic ") Then
                        r = r.Substring(5)
                        Dim c = r.Split(","c), v = F.Main.mCAD2DWindow.R2S2D
                        F.Main.ScrClick = New Point(CInt(v.RealToScreenX(Val(c(0)))), CInt(v.RealToScreenY(Val(c(1)))))
                    End If
                    F.Digita(r)
                Next
            End Using
        End Sub

        Private Function Polilinea(chiusa As Boolean, ParamArray punti() As String) As Disegno
            F.Digita("polilinea")
            F.Digita(punti)
            F.Digita(If(chiusa, "c", "f"))
            Rito_ResettaComandi.ResettaComandi()
            Dim ents = Doc.GetEntDisPianta()
            Return ents.EntDisPiantaByIndex(ents.GetCount())
        End Function

        ' The DTM of the 20 x 20 m square at height zBordo (its outline on layer jbordo, then hidden) and of one survey
        ' point inside it: four faces. Returns the point.
        Private Function ModelloDTM(nome As String, x As Double, y As Double, z As Double, zBordo As Double) As CubeDoc.CubePuntoTopo
            Dim p = Doc.GetPuntiTopo().AddNewPoint(nome)
            F.Main.ValoriDefaultPuntiTopo(p)
            p.Layer = Doc.GetActiveLayerIndex()
            p.AddFixedCoords(False, x, y, z)
            Dim lay = Doc.GetLayers()
            If Not lay.LayerExists("jbordo") Then lay.AddNewLayer("jbordo")
            lay.SetActiveLayerIndex(lay.LayerIndexByName("jbordo"))
            Polilinea(True, {"0,0", "20,0", "20,20", "0,20"}.Select(Function(v) v & "," & zBordo).ToArray())
            lay.SetActiveLayerIndex(1)
            Esegui(F.Main.RibbonButtonElabDTM, DialogResult.OK, Nothing, "5,0")
            Rito_ResettaComandi.ResettaComandi()
            lay.LayerByIndex(lay.LayerIndexByName("jbordo")).Visibile = False
            Return p
        End Function

        Private Function Conta(tipo As EntityTypeEnum) As Integer
            Dim ents = Doc.GetEntDisPianta()
            Return Enumerable.Range(1, ents.GetCount()).Count(Function(i) ents.EntDisPiantaByIndex(i).Tipo = tipo)
        End Function

        <Fact>
        Public Sub DtmOfAClosedOutlineThenItsContourLines()
            Dim rnd As New Random(3)
            For i = 1 To 12
                Dim p = Doc.GetPuntiTopo().AddNewPoint("D" & i)
                F.Main.ValoriDefaultPuntiTopo(p)
                p.Layer = Doc.GetActiveLayerIndex()
                p.AddFixedCoords(False, 1 + rnd.NextDouble() * 18, 1 + rnd.NextDouble() * 18, 100 + rnd.NextDouble() * 10)
            Next
            Polilinea(False, "30,0", "40,5")
            Polilinea(True, "0,0,100", "20,0,102", "20,20,104", "0,20,103")
            ' an open polyline is refused as outline; the closed one gives 2n - 2 - h faces (16 points, 4 on the hull)
            Esegui(F.Main.RibbonButtonElabDTM, DialogResult.OK, Nothing, "35,2.5", "10,0")
            Assert.Equal({MsgLoaderImp.GetMsg(1868)}, Avvisi)
            Assert.Equal(26, Conta(EntityTypeEnum.FACCE3D))
            Rito_ResettaComandi.ResettaComandi()
            ' contour lines every metre, flat, the main ones (every 5) thicker; cancelled, none
            Dim n = Doc.GetEntDisPianta().GetCount()
            Esegui(F.Main.RibbonButtonCurveLivello, DialogResult.OK, Sub(fm) fm.DialogResult = DialogResult.Cancel)
            Assert.Equal(n, Doc.GetEntDisPianta().GetCount())
            Esegui(F.Main.RibbonButtonCurveLivello, DialogResult.OK, Sub(fm) fm.AcceptButton.PerformClick())
            Dim curve = Enumerable.Range(n + 1, Doc.GetEntDisPianta().GetCount() - n).Select(Function(i) Doc.GetEntDisPianta().EntDisPiantaByIndex(i)).ToList()
            Dim zMax = Enumerable.Range(1, 12).Max(Function(i) Doc.GetPuntiTopo().PointByIndex(i).Pos.z)
            Assert.Equal(Enumerable.Range(101, CInt(Math.Floor(zMax)) - 100).Select(Function(z) CDbl(z)), curve.Select(Function(c) c.VertexCoords(1).z).Distinct().OrderBy(Function(z) z))
            Assert.All(curve, Sub(c) Assert.All(Enumerable.Range(1, c.Num), Sub(j) Assert.Equal(c.VertexCoords(1).z, c.VertexCoords(j).z, 6)))
            Assert.True(curve.First(Function(c) c.VertexCoords(1).z = 105).Spessore > curve.First(Function(c) c.VertexCoords(1).z = 104).Spessore)
            ' multiple profiles of two lines whose ends lie off the model: each drawn and named, on the active layer
            Polilinea(False, "-5,10", "25,12")
            Polilinea(False, "10,-5", "12,25")
            n = Doc.GetEntDisPianta().GetCount()
            Esegui(F.Main.RibbonButtonMultiProfili, DialogResult.OK,
                   Sub(fm) CType(GetType(Dialogo).GetField("BtnOK", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fm), Button).PerformClick(),
                   "clic -3,10.1333", "clic 10.1333,-3", MsgLoaderImp.GetMsg(601))
            Dim nuove = Enumerable.Range(n + 1, Doc.GetEntDisPianta().GetCount() - n).Select(Function(i) Doc.GetEntDisPianta().EntDisPiantaByIndex(i)).ToList()
            Assert.Equal({"1", "2"}, nuove.Where(Function(e) e.Tipo = EntityTypeEnum.Testo).Select(Function(e) e.Stri.Substring(e.Stri.Length - 1)))
            Assert.Equal(2, Enumerable.Count(nuove, Function(e) e.Tipo = EntityTypeEnum.Polilinea AndAlso e.Num > 2))
            Assert.All(nuove, Sub(e) Assert.Equal(Doc.GetActiveLayerIndex(), CInt(e.Layer)))
            Assert.Equal({MsgLoaderImp.GetMsg(1868)}, Avvisi)
            Rito_ResettaComandi.ResettaComandi()
            F.Main.ResetSelezione()
        End Sub

        ' A breakline (named, then its points picked) stays as face sides; no face is left inside an exclusion outline.
        <Fact>
        Public Sub BreaklineAndExclusionOutlinesShapeTheDtm()
            Dim xy = {(2, 2), (18, 2), (10, 10), (4, 14), (16, 15), (9, 18), (12, 5), (8, 6), (7, 9), (13, 12)}
            For i = 0 To xy.Length - 1
                Dim p = Doc.GetPuntiTopo().AddNewPoint("Q" & i)
                F.Main.ValoriDefaultPuntiTopo(p)
                p.Layer = Doc.GetActiveLayerIndex()
                p.AddFixedCoords(False, xy(i).Item1, xy(i).Item2, 100 + i)
            Next
            Dim clic = Function(i As Integer) "clic " & xy(i).Item1 & "," & xy(i).Item2
            Polilinea(True, "0,0,100", "20,0,100", "20,20,100", "0,20,100")
            Esegui(F.Main.RibbonButtonDTMVinc1, DialogResult.OK, Nothing, "V1", clic(3), clic(2), clic(1), "f")
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonDTMEscl1, DialogResult.OK, Nothing, "E1", clic(6), clic(7), clic(8), clic(6), "f")
            Rito_ResettaComandi.ResettaComandi()
            Assert.Equal({"v1", "e1"}, Enumerable.Range(1, Doc.GetContorni().GetCount()).Select(Function(i) Doc.GetContorni().ContornoByIndex(i).Nome))
            Esegui(F.Main.RibbonButtonElabDTM, DialogResult.OK, Nothing, "10,0")
            Dim facce = Enumerable.Range(1, Doc.GetEntDisPianta().GetCount()).Select(Function(i) Doc.GetEntDisPianta().EntDisPiantaByIndex(i)).Where(Function(e) e.Tipo = EntityTypeEnum.FACCE3D).ToList()
            Assert.NotEmpty(facce)
            Dim lato = Function(a As Integer, b As Integer) facce.Any(Function(f) Enumerable.Range(1, 3).Count(Function(j) (f.VertexCoords(j).x = xy(a).Item1 AndAlso f.VertexCoords(j).y = xy(a).Item2) OrElse (f.VertexCoords(j).x = xy(b).Item1 AndAlso f.VertexCoords(j).y = xy(b).Item2)) = 2)
            Assert.True(lato(3, 2) AndAlso lato(2, 1))
            Dim buco = {New co2d(), New co2d(12, 5), New co2d(8, 6), New co2d(7, 9)}
            Assert.DoesNotContain(facce, Function(f) CubeDoc.CubeGeomUtils.PtoInside(buco, 3, (f.VertexCoords(1).x + f.VertexCoords(2).x + f.VertexCoords(3).x) / 3,
                                                                                 (f.VertexCoords(1).y + f.VertexCoords(2).y + f.VertexCoords(3).y) / 3, 0, False) = CubeDoc.CubeGeomUtils.OUTTEST.INSIDE)
            Assert.Empty(Avvisi)
        End Sub

        ' Two flat DTMs 2 m apart on two layers, overlapping 10 x 20 m: 400 m3 above, over 200 m2.
        <Fact>
        Public Sub VolumeBetweenTheDtmsOfTwoLayers()
            Polilinea(True, "0,0,100", "20,0,100", "20,20,100", "0,20,100")
            Esegui(F.Main.RibbonButtonElabDTM, DialogResult.OK, Nothing, "5,0")
            Rito_ResettaComandi.ResettaComandi()
            Dim lay = Doc.GetLayers()
            If Not lay.LayerExists("jvol") Then lay.AddNewLayer("jvol")
            lay.SetActiveLayerIndex(lay.LayerIndexByName("jvol"))
            Polilinea(True, "10,0,102", "30,0,102", "30,20,102", "10,20,102")
            Esegui(F.Main.RibbonButtonElabDTM, DialogResult.OK, Nothing, "25,0")
            Rito_ResettaComandi.ResettaComandi()
            lay.SetActiveLayerIndex(1)
            Esegui(F.Main.RibbonCalcoloVolumi, DialogResult.OK, Sub(fm) fm.AcceptButton.PerformClick())
            Assert.Equal({MsgLoaderImp.GetMsg(1676) & " 400.000 / 0.000" & vbCrLf & MsgLoaderImp.GetMsg(647) & " 200.000"}, Avvisi)
        End Sub

        ' Two faces of a convex quad swap their common side for the other diagonal.
        <Fact>
        Public Sub InvertFacesSwapsTheDiagonalOfTwoFaces()
            ModelloDTM("C1", 8, 12, 105, 100)
            Esegui(F.Main.RibbonButtonDTMInvert, DialogResult.OK, Nothing, "10,0.3", "19.7,10")
            Dim facce = Enumerable.Range(1, Doc.GetEntDisPianta().GetCount()).Select(Function(i) Doc.GetEntDisPianta().EntDisPiantaByIndex(i)).Where(Function(e) e.Tipo = EntityTypeEnum.FACCE3D).ToList()
            Assert.Equal(4, facce.Count)
            Dim vertici = Function(f As Disegno) String.Join(" ", Enumerable.Range(1, 3).Select(Function(j) f.VertexCoords(j).x & "," & f.VertexCoords(j).y).OrderBy(Function(v) v))
            Assert.Contains("0,0 20,0 20,20", facce.Select(vertici))
            Assert.Contains("0,0 20,20 8,12", facce.Select(vertici))
            Assert.Empty(Avvisi)
        End Sub

        ' A crossing window in the 3D view selects the two-vertex polyline it crosses, and not one it misses.
        <Fact>
        Public Sub CrossingWindowIn3DSelectsATwoVertexPolyline()
            Dim lontana = Polilinea(False, "-50,-50", "-40,-45")
            Dim pl = Polilinea(False, "-5,10", "25,12")
            Dim v3 = F.Main.mCAD3DWindow
            If v3.Visible Then v3.Activate() Else F.Digita("vista3d")
            Application.DoEvents()
            Dim r = v3.R2S3D, o = r.OrigineVista3D
            Dim s1 = Math.Sin(r.AngOriz * Math.PI / 200), c1 = Math.Cos(r.AngOriz * Math.PI / 200)
            Dim s2 = Math.Sin(r.AngVert * Math.PI / 200), c2 = Math.Cos(r.AngVert * Math.PI / 200)
            Dim mx = frm_CAD3D.From3Dto2DX(r.DistPtoVis, s1, s2, c1, c2, 10 - o.x, 11 - o.y, -o.z)
            Dim my = frm_CAD3D.From3Dto2DY(r.DistPtoVis, s1, s2, c1, c2, 10 - o.x, 11 - o.y, -o.z)
            CmdExternalData.P1Click = New co3d(mx - 1, my - 1, 0)
            CmdExternalData.P2Click = New co3d(mx + 1, my + 1, 0)
            v3.SelezioneConFinestra3D(Doc.GetEntDisPianta(), True)
            Assert.Equal({True, False}, {pl.Sel, lontana.Sel})
            F.Main.ResetSelezione()
            F.Main.mCAD2DWindow.Activate()
        End Sub

        ' Polyline -> contour line (rounding asked with its own prompt and set on OK) -> polyline -> B-spline.
        <Fact>
        Public Sub PolylineBecomesContourLineAndBackThenBSpline()
            Dim pl = Polilinea(False, "30,0", "40,5", "50,0")
            Esegui(F.Main.RibbonButtonPoliCurve, DialogResult.OK, Nothing, "35,2.5", MsgLoaderImp.GetMsg(601))
            Assert.Equal(EntityTypeEnum.CurveGrafica, pl.Tipo)
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonArrotondamentoCurve, DialogResult.OK, Nothing)
            Assert.Equal(MsgLoaderImp.GetMsg(1295), F.Main.LblIstruz.Text)
            Esegui(F.Main.RibbonButtonArrotondamentoCurve, DialogResult.OK,
                   Sub(fm)
                       Const NP = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                       CType(GetType(frm_RegCurve).GetField("txtValore", NP).GetValue(fm), TextBox).Text = "0.8"
                       CType(GetType(Dialogo).GetField("BtnOK", NP).GetValue(fm), Button).PerformClick()
                   End Sub, "35,2.5", MsgLoaderImp.GetMsg(601))
            Assert.Equal(0.8, pl.VertexCoords(0).x, 6)
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonCurvePoli, DialogResult.OK, Nothing, "35,2.5", MsgLoaderImp.GetMsg(601))
            Assert.Equal(EntityTypeEnum.PolilineaGrafica, pl.Tipo)
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonCurveSpline, DialogResult.OK, Nothing, "35,2.5", MsgLoaderImp.GetMsg(601))
            Assert.True(pl.Num > 3)
            Assert.Equal(30.0, pl.VertexCoords(1).x, 6)
            Assert.Equal(50.0, pl.VertexCoords(pl.Num).x, 6)
            Assert.Empty(Avvisi)
        End Sub

        ' Import, then move, rotate (100 gon about its corner), resize to 50 %, join and delete a 100 x 50 px raster at scale 0.1.
        <Fact>
        Public Sub RasterImportedMovedRotatedResizedAndDeleted()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jmodras.png")
            Using b As New Bitmap(100, 50) : b.Save(file, Imaging.ImageFormat.Png) : End Using
            IO.File.Delete(IO.Path.ChangeExtension(file, "tfw"))
            ' imported through the file dialog, at the origin of the world file it writes
            Esegui(F.Main.RibbonButtonRasOpen, DialogResult.OK, Sub(fm) ScegliFile(fm, file))
            Assert.Empty(Avvisi)
            Dim img = Doc.GetEntRaster().EntRasterByIndex(Doc.GetEntRaster().GetCount())
            Assert.Equal({file, "100", "0", "-50"}, {img.FileRaster, CStr(img.Bmp.Width), CStr(img.Origine.x), CStr(img.Origine.y)})
            Rito_ResettaComandi.ResettaComandi()
            img.Origine = New co3d(60, 0, 0) : img.FattScalaX = 0.1 : img.FattScalaY = 0.1
            Esegui(F.Main.RibbonButtonRasMove, DialogResult.OK, Nothing, "65,2.5", "0,0", "1,1")
            Assert.Equal({61.0, 1.0}, {img.Origine.x, img.Origine.y})
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonRasRotate, DialogResult.OK, Nothing, "66,3.5", "61,1", "100")
            Assert.Equal(100, img.Bmp.Height)
            Assert.Equal({61.0, -9.0}, {img.Origine.x, img.Origine.y})
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonRasRidim, DialogResult.OK, Nothing, "64,-4", "50")
            Assert.Equal(50, img.Bmp.Height)
            Assert.Equal(0.2, img.FattScalaX, 6)
            Rito_ResettaComandi.ResettaComandi()
            ' joined with a second image beside it: one image over both, the second deleted
            Dim img2 = Doc.GetEntRaster().AddNewEntRaster()
            img2.FileRaster = file : img2.Bmp = New Bitmap(25, 50)
            img2.Origine = New co3d(67, -9, 0) : img2.FattScalaX = 0.2 : img2.FattScalaY = 0.2
            Esegui(F.Main.RibbonButtonUnisci, DialogResult.OK, Nothing, "64,-4", "68,-4")
            Assert.Equal({55, 0}, {img.Bmp.Width, CInt(img2.Layer)})
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonRasterCanc, DialogResult.Yes, Nothing, "64,-4")
            Assert.Equal(0, CInt(img.Layer))
        End Sub

        ' A map extract (one parcel, two fiducial points) imported; a point made vertex point can't be made
        ' direction point; the cancel command clears it.
        <Fact>
        Public Sub MapExtractImportedAndVertexPointRefusesDirectionUntilCleared()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jmod.emp")
            IO.File.WriteAllLines(file, {"MAPPA", "F1", "2000", "BORDO", "123", "2", "0", "5", "5", "5", "5", "0", "4", "0", "0", "10", "0", "10", "10", "0", "10",
                                         "FIDUCIALE", "7", "1", "5", "5", "5", "5", "FIDUCIALE", "8", "1", "8", "2", "8", "2", "EOF"})
            Esegui(F.Main.RibbonButtonImpEDM, DialogResult.OK, Sub(fm) ScegliFile(fm, file))
            Assert.Empty(Avvisi)
            Assert.Equal("123", Doc.GetContorni().ContornoByIndex(1).Nome)
            ' its code as a text 2 map units high, kept as its height on paper
            Dim t = Doc.GetEntDisPianta().EntDisPiantaByIndex(1)
            Assert.Equal("123", t.Stri)
            Assert.Equal(2 / F.Main.ScalaPianta, t.VertexCoords(2).x, 9)
            Dim p = Doc.GetPuntiTopo().PointByName("PF7")
            Assert.Equal(5.0, p.Pos.x)
            ' its parcel (the ring not back on its first vertex; the import zoomed on it) is refused as a DTM outline
            F.Digita("zoomfi", "-5,-15", "75,25")
            Esegui(F.Main.RibbonButtonElabDTM, DialogResult.OK, Nothing, "10,5")
            Assert.Equal({MsgLoaderImp.GetMsg(1868)}, Avvisi)
            Avvisi.Clear()
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonNuovoPV, DialogResult.OK, Nothing, "5,5")
            Assert.True(p.IsPregeoVertexPt)
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonNuovoPD, DialogResult.OK, Nothing, "5,5")
            Assert.Equal({MsgLoaderImp.GetMsg(1903)}, Avvisi)
            Rito_ResettaComandi.ResettaComandi()
            Esegui(F.Main.RibbonButtonCancPVPD, DialogResult.OK, Nothing, "5,5")
            Assert.False(p.IsPregeoVertexPt Or p.IsPregeoDirectionPt())
        End Sub

        ' The DTM of a hill (20 x 20 m, its top 10 m up in the middle): volume over z = 0 of its four faces 20 * 20 * 10 / 3.
        <Fact>
        Public Sub VolumeOfTheDtmFacesOfAHillOverItsBase()
            ModelloDTM("H1", 10, 10, 10, 0)
            Esegui(F.Main.RibbonButtonMisVol, DialogResult.OK, Nothing, "10,0.3", "19.7,10", "10,19.7", "0.3,10", MsgLoaderImp.GetMsg(601), "0,0,0")
            Assert.Equal(1, Avvisi.Count)
            Assert.Equal({"400.000", "0.000", "1333.333"}, Avvisi(0).Split({vbCrLf}, StringSplitOptions.None).Select(Function(r) r.Split(" "c).Last()))
        End Sub

        ' A map extract cut off inside a parcel's vertex list is refused, with nothing added.
        <Fact>
        Public Sub CutOffMapExtractIsRefusedWithNothingAdded()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jmodx.emp")
            IO.File.WriteAllLines(file, {"MAPPA", "F1", "2000", "BORDO", "123", "2", "0", "5", "5", "5", "5", "0", "4", "0", "0", "10"})
            Esegui(F.Main.RibbonButtonImpEDM, DialogResult.OK, Sub(fm) ScegliFile(fm, file))
            Assert.Equal({MsgLoaderImp.GetMsg(63159)}, Avvisi)
            Assert.Equal(0, Doc.GetContorni().GetCount())
            Assert.Equal(0, Doc.GetEntDisPianta().GetCount())
        End Sub

        ' A polyline with a patterned line type is drawn in the 3D view along itself: its motifs are projected
        ' from the view origin, as its vertices are.
        <Fact>
        Public Sub PatternedPolylineIn3DDrawsItsMotifsAlongIt()
            With Doc.GetLineTable().AddNewLineType()
                .Tipo = 77 : .Nome = "jmotivo" : .MultiCaps = True : .Pattern = {0, 0, 1, 0}
            End With
            Dim pl = Polilinea(False, "61.3,23.7", "71.3,23.7")
            pl.TipoLin = 77
            Dim v3 = F.Main.mCAD3DWindow
            If v3.Visible Then v3.Activate() Else F.Digita("vista3d")
            Application.DoEvents()
            F.Digita("zoomli")
            Dim r = v3.R2S3D, o = r.OrigineVista3D
            Dim s1 = Math.Sin(r.AngOriz * Math.PI / 200), c1 = Math.Cos(r.AngOriz * Math.PI / 200)
            Dim s2 = Math.Sin(r.AngVert * Math.PI / 200), c2 = Math.Cos(r.AngVert * Math.PI / 200)
            Dim bmp = v3.GBuffers.BufferBitmap3D, bg = v3.GBuffers.BkColor3D.ToArgb(), vicini = 0
            For t = 0.1 To 0.9 Step 0.05
                Dim sx = CInt(r.RealToScreenX3D(frm_CAD3D.From3Dto2DX(r.DistPtoVis, s1, s2, c1, c2, 61.3 + 10 * t - o.x, 23.7 - o.y, -o.z)))
                Dim sy = CInt(r.RealToScreenY3D(frm_CAD3D.From3Dto2DY(r.DistPtoVis, s1, s2, c1, c2, 61.3 + 10 * t - o.x, 23.7 - o.y, -o.z)))
                If Enumerable.Range(-2, 5).Any(Function(d) bmp.GetPixel(sx + d, sy).ToArgb() <> bg OrElse bmp.GetPixel(sx, sy + d).ToArgb() <> bg) Then vicini += 1
            Next
            Assert.True(vicini > 10, vicini.ToString())
            F.Main.mCAD2DWindow.Activate()
        End Sub

        ' Hovering a DTM face in the 3D view seen from above, with heights read on the plane, shows the face's
        ' height under the cursor.
        <Fact>
        Public Sub HoverOnADtmFaceIn3DShowsItsHeightUnderTheCursor()
            ModelloDTM("H2", 10, 10, 10, 0)
            Dim v3 = F.Main.mCAD3DWindow
            If v3.Visible Then v3.Activate() Else F.Digita("vista3d")
            Application.DoEvents()
            v3.AltoToolStripMenuItem.PerformClick()
            F.Digita("zoomli")
            Dim r = v3.R2S3D, o = r.OrigineVista3D
            Dim s1 = Math.Sin(r.AngOriz * Math.PI / 200), c1 = Math.Cos(r.AngOriz * Math.PI / 200)
            Dim s2 = Math.Sin(r.AngVert * Math.PI / 200), c2 = Math.Cos(r.AngVert * Math.PI / 200)
            Dim px = CInt(r.RealToScreenX3D(frm_CAD3D.From3Dto2DX(r.DistPtoVis, s1, s2, c1, c2, 10 - o.x, 4 - o.y, 4 - o.z)))
            Dim py = CInt(r.RealToScreenY3D(frm_CAD3D.From3Dto2DY(r.DistPtoVis, s1, s2, c1, c2, 10 - o.x, 4 - o.y, 4 - o.z)))
            F.Main.ModoQuota = 1
            v3.btnSelezione3D.Checked = True
            Try
                GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(v3.PicCAD3D, {New MouseEventArgs(MouseButtons.None, 0, px, py, 0)})
                Assert.Equal(4.0, Val(F.Main.LblCoord.Text.Split(" "c).Last()), 1)
            Finally
                F.Main.ModoQuota = 0
                F.Main.mCAD2DWindow.Activate()
            End Try
        End Sub

        ' A 100 x 50 px image named .tiff takes the world file beside it (scale 0.5, top left 100,200).
        <Fact>
        Public Sub TiffImageTakesItsWorldFile()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jmodras4.tiff")
            Using b As New Bitmap(100, 50) : b.Save(file, Imaging.ImageFormat.Tiff) : End Using
            IO.File.WriteAllLines(IO.Path.ChangeExtension(file, "tfw"), {"0.5", "0", "0", "-0.5", "100", "200"})
            Esegui(F.Main.RibbonButtonRasOpen, DialogResult.OK, Sub(fm) ScegliFile(fm, file))
            Dim img = Doc.GetEntRaster().EntRasterByIndex(Doc.GetEntRaster().GetCount())
            Assert.Equal({0.5, 100, 175}, {img.FattScalaX, img.Origine.x, img.Origine.y})
        End Sub

        ' A big-endian GeoTIFF (2 x 2 px, pixel scale 0.5, tie point 100,200) is placed by the world file read from its tags.
        <Fact>
        Public Sub BigEndianGeoTiffIsPlacedByItsTags()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jmodras5.tif")
            IO.File.Delete(IO.Path.ChangeExtension(file, "tfw"))
            Dim b As New List(Of Byte)(New Byte() {&H4D, &H4D, 0, 42, 0, 0, 0, 8, 0, 11})
            Dim voce = Sub(tag As Integer, tipo As Integer, n As Integer, v As Integer)
                           b.AddRange(New Byte() {CByte(tag >> 8), CByte(tag And 255), 0, CByte(tipo), 0, 0, 0, CByte(n)})
                           b.AddRange(If(tipo = 3, New Byte() {0, CByte(v), 0, 0}, New Byte() {0, 0, 0, CByte(v)}))
                       End Sub
            voce(256, 3, 1, 2) : voce(257, 3, 1, 2) : voce(258, 3, 1, 8) : voce(259, 3, 1, 1) : voce(262, 3, 1, 1)
            voce(273, 4, 1, 218) : voce(277, 3, 1, 1) : voce(278, 3, 1, 2) : voce(279, 4, 1, 4)
            voce(33550, 12, 3, 146) : voce(33922, 12, 6, 170)
            b.AddRange(New Byte() {0, 0, 0, 0})
            For Each d In {0.5, 0.5, 0, 0, 0, 0, 100, 200, 0}
                b.AddRange(BitConverter.GetBytes(d).Reverse())
            Next
            b.AddRange(New Byte() {0, 90, 180, 255})
            IO.File.WriteAllBytes(file, b.ToArray())
            Esegui(F.Main.RibbonButtonRasOpen, DialogResult.OK, Sub(fm) ScegliFile(fm, file))
            Dim img = Doc.GetEntRaster().EntRasterByIndex(Doc.GetEntRaster().GetCount())
            Assert.Equal({0.5, 100, 199}, {img.FattScalaX, img.Origine.x, img.Origine.y})
        End Sub

        ' An image loaded and then undone is gone again.
        <Fact>
        Public Sub LoadedRasterIsUndone()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jmodras6.png")
            Using b As New Bitmap(100, 50) : b.Save(file, Imaging.ImageFormat.Png) : End Using
            Dim n = Doc.GetEntRaster().GetCount()
            Esegui(F.Main.RibbonButtonRasOpen, DialogResult.OK, Sub(fm) ScegliFile(fm, file))
            Assert.Equal(n + 1, Doc.GetEntRaster().GetCount())
            F.Digita("", "annulla")
            Assert.Equal(n, Doc.GetEntRaster().GetCount())
        End Sub
    End Class
End Namespace

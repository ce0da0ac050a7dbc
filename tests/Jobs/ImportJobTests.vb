Imports Xunit
Imports CubeOffice
Imports CubeOfficeAppCore

Namespace Jobs

    ' Copy and paste through the clipboard, the DXF and point-cloud imports and the DXF export, typed on the command line.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class ImportJobTests
        Inherits SenzaSnap

        Public Sub New(f As RitoFixture)
            MyBase.New(f)
        End Sub

        ' A left click on the drawing at x,y as the 2D view sends it.
        Private Sub Clic(x As Double, y As Double)
            Cmd_zoomli.ZoomLimits()
            Dim r = F.Main.mCAD2DWindow.R2S2D
            F.Main.ScrClick = New Point(CInt(r.RealToScreenX(x)), CInt(r.RealToScreenY(y)))
            F.Digita(x & "," & y)
        End Sub

        ''' <summary>
        ''' Lines are joined with LF only and no newline at the end, so each reader here is fed bare
        ''' LF endings and a last line without a terminator.
        ''' </summary>
        Private Shared Sub Scrivi(file As String, ParamArray righe() As String)
            IO.File.WriteAllText(file, String.Join(vbLf, righe))
        End Sub

        <Fact>
        Public Sub CopiaappuntiThenIncollaappuntiAtAPointAndAnnulla()
            F.Digita("linea", "0,300", "10,300", "")
            Dim n = Doc.GetEntDisPianta().GetCount()
            ' The line is picked at 5,300 and 0,300 becomes the base point of the copy.
            F.Digita("copiaappunti") : Clic(5, 300) : F.Digita("ins", "0,300")
            ' Copied data is marked by this prefix on the clipboard text.
            Assert.StartsWith("thpclipcad;", Clipboard.GetText())
            F.Digita("incollaappunti")
            Rispondi("No")
            ' No to the question, then the base point 0,300 is placed at 20,310, a shift of
            ' (20,10): the end at 10,300 goes to 30,310.
            F.Digita("20,310")
            Assert.Equal(n + 1, Doc.GetEntDisPianta().GetCount())
            Dim c = Doc.GetEntDisPianta().EntDisPiantaByIndex(n + 1)
            Assert.Equal(30.0, c.VertexCoords(2).x, 6)
            Assert.Equal(310.0, c.VertexCoords(2).y, 6)
            ' The empty entry ends incollaappunti before annulla takes the paste back.
            F.Digita("", "annulla")
            Assert.Equal(n, Doc.GetEntDisPianta().GetCount())
        End Sub

        <Fact>
        Public Sub ClipboardRefusesNoSelectionAndForeignTextAndPastesGroupedWithoutExistingPoints()
            ' Confirming the copy with nothing selected warns and goes back to selecting.
            F.Main.ResetSelezione()
            ' With the selection cleared just before, ins confirms an empty one.
            F.Digita("copiaappunti")
            Dim r = Rispondi("OK")
            F.Digita("ins")
            Assert.Equal(1, F.Main.CmdIS.VarCmdS)
            ' Enabled is False once the queued OK has been taken, which shows the warning was
            ' raised.
            Assert.False(r.Enabled)

            ' Text of another program on the clipboard warns and pastes nothing.
            Dim ents = Doc.GetEntDisPianta(), punti = Doc.GetPuntiTopo()
            Dim n = ents.GetCount()
            ' Text without the prefix the copy writes.
            Clipboard.SetText("12;34;56;78")
            F.Digita("incollaappunti")
            r = Rispondi("OK")
            F.Digita("1,1")
            Assert.Equal(n, ents.GetCount())
            Assert.False(r.Enabled)

            ' Yes pastes the entities as one new group; a survey point whose name exists is left out, with a warning.
            F.Digita("linea", "0,320", "10,320", "", "linea", "0,340", "10,340", "")
            Dim pt = punti.AddNewPoint("IJTP")
            pt.AddFixedCoords(True, 5, 360, 0)
            n = ents.GetCount()
            Dim np = punti.GetCount()
            ' Three clicks pick the two lines and the point at 5,360.
            F.Digita("copiaappunti") : Clic(5, 320) : Clic(5, 340) : Clic(5, 360)
            F.Digita("ins", "0,0")
            F.Digita("incollaappunti")
            ' Yes for the group question, OK for the warning about the point whose name IJTP
            ' already exists.
            Rispondi("Yes")
            r = Rispondi("OK")
            ' 0,50 places base 0,0, a shift of (0,50): the second line, drawn at y 340, lands at
            ' 390.
            F.Digita("0,50")
            Assert.False(r.Enabled)
            Assert.Equal(n + 2, ents.GetCount())
            ' The point count is unchanged, since the copied point was left out.
            Assert.Equal(np, punti.GetCount())
            Dim a = ents.EntDisPiantaByIndex(n + 1), b = ents.EntDisPiantaByIndex(n + 2)
            Assert.NotEqual(0, CInt(a.NumBlocco))
            Assert.Equal(a.NumBlocco, b.NumBlocco)
            Assert.Equal(390.0, b.VertexCoords(1).y, 6)
            F.Digita("annulla")
            Assert.Equal(n, ents.GetCount())
        End Sub

        <Fact>
        Public Sub DxfinImportsLayersLinePointAndText()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "ijt.dxf")
            ' DXF group codes: in the layer table, 70 4 locks IJTMURI and the negative colour -3
            ' means colour 3 with the layer turned off; 8 is each entity's layer, 10/20/30 and
            ' 11/21/31 its points, 40 the text height, 1 its string and 50 its rotation in
            ' degrees.
            Scrivi(file, "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
                "0", "LAYER", "2", "IJTMURI", "70", "4", "62", "-3", "0", "ENDTAB", "0", "ENDSEC",
                "0", "SECTION", "2", "ENTITIES",
                "0", "LINE", "8", "IJTMURI", "10", "1.5", "20", "2", "30", "0", "11", "11.5", "21", "2", "31", "0",
                "0", "POINT", "8", "0", "10", "3", "20", "4", "30", "5",
                "0", "TEXT", "8", "IJTMURI", "10", "6", "20", "7", "30", "0", "40", "2.5", "1", "Ciao", "50", "90",
                "0", "ENDSEC", "0", "EOF")
            Dim ents = Doc.GetEntDisPianta(), layers = Doc.GetLayers()
            Dim n = ents.GetCount(), nl = layers.GetCount(), scala = F.Main.ScalaPianta
            ' With the drawing scale 1:200, the 2.5 height becomes 2.5/200 = 0.0125 on paper.
            F.Digita("scalagr", "200")
            Rispondi(file)
            F.Digita("dxfin")
            Assert.Equal(n + 3, ents.GetCount())
            Dim muri = layers.LayerByIndex(layers.LayerIndexByName("IJTMURI"))
            ' The colour is 3, made positive, and the layer is hidden and locked as the table
            ' says.
            Assert.Equal(3, CInt(muri.Colore))
            Assert.False(muri.Visibile)
            Assert.True(muri.Bloccato)
            Dim l = ents.EntDisPiantaByIndex(n + 1), p = ents.EntDisPiantaByIndex(n + 2), t = ents.EntDisPiantaByIndex(n + 3)
            Assert.Equal(layers.LayerIndexByName("IJTMURI"), CInt(l.Layer))
            Assert.Equal(11.5, l.VertexCoords(2).x, 6)
            Assert.Equal(CubeDoc.Types.EntityTypeEnum.Punto, p.EntityType)
            Assert.Equal(5.0, p.VertexCoords(1).z, 6)
            Assert.Equal("Ciao", t.Stri)
            Assert.Equal(0.0125, t.VertexCoords(2).x, 6) ' its height on paper at 1:200
            ' Vertex 2 of the text holds its size in x and its angle in y, where 90 degrees is
            ' kept as -PI/2.
            Assert.Equal(-Math.PI / 2, t.VertexCoords(2).y, 6)

            ' dxfout writes it back 2.5 drawing units high.
            Dim uscita = IO.Path.Combine(IO.Path.GetTempPath(), "ijto.dxf")
            ' When frm_dxf opens, its first text box gets the output path and the accept button is
            ' pressed.
            Compila(Of frm_dxf)(Sub(fm)
                                    fm.Controls.OfType(Of TextBox)().First().Text = uscita
                                    CType(fm.AcceptButton, Button).PerformClick()
                                End Sub)
            F.Digita("dxfout")
            Dim righe = IO.File.ReadAllLines(uscita)
            ' The height is read at a fixed offset of four lines before the text string in the
            ' written file; 0.0125 times 200 gives 2.5 again.
            Assert.Equal("2.5", righe(Array.IndexOf(righe, "Ciao") - 4))
            ' Undo takes back the import; scalagr then restores the scale read at the start.
            F.Digita("annulla", "scalagr", CStr(scala))
            Assert.Equal(n, ents.GetCount())
            ' The IJTMURI layer goes with the undo too.
            Assert.Equal(nl, layers.GetCount())
        End Sub

        <Fact>
        Public Sub DxfinPlacesBlockReferencesAndRefusesBrokenFiles()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "ijtb.dxf")
            ' Block B1 (base 1,1): a line and an arc on layer 0 in the colour of the reference, inserted twice as large,
            ' turned by 90 degrees.
            Scrivi(file, "0", "SECTION", "2", "BLOCKS", "0", "BLOCK", "2", "B1", "10", "1", "20", "1",
                "0", "LINE", "8", "0", "62", "0", "10", "1", "20", "1", "11", "3", "21", "1",
                "0", "ARC", "8", "0", "10", "1", "20", "1", "40", "1", "50", "0", "51", "90", "0", "ENDBLK", "0", "ENDSEC",
                "0", "SECTION", "2", "ENTITIES", "0", "INSERT", "8", "IJTBLK", "62", "5", "2", "B1", "10", "100", "20", "100",
                "41", "2", "42", "2", "50", "90", "0", "ENDSEC", "0", "EOF")
            Dim ents = Doc.GetEntDisPianta()
            Dim n = ents.GetCount()
            Rispondi(file)
            F.Digita("dxfin")
            ' Each block entity placed at the insert becomes one entity, two here.
            Assert.Equal(n + 2, ents.GetCount())
            Dim l = ents.EntDisPiantaByIndex(n + 1), a = ents.EntDisPiantaByIndex(n + 2)
            Assert.Equal(Doc.GetLayers().LayerIndexByName("IJTBLK"), CInt(l.Layer))
            ' Colour 0 in the block line is taken from the insert, 5, and layer 0 entities go to
            ' the insert's layer IJTBLK.
            Assert.Equal(5, CInt(l.Colore))
            Assert.Equal(100.0, l.VertexCoords(2).x, 6)
            ' The line's end 3,1 is 2,0 from the base 1,1; doubled to 4,0, turned by 90 degrees to
            ' 0,4, then put at 100,100: 100,104.
            Assert.Equal(104.0, l.VertexCoords(2).y, 6)
            ' The arc's radius 1 is doubled to 2; the next two asserts check its angles after the
            ' 90 degree turn.
            Assert.Equal(2.0, a.VertexCoords(2).x, 6)
            Assert.Equal(3 * Math.PI / 2, a.VertexCoords(2).y, 6)
            Assert.Equal(Math.PI / 2, a.VertexCoords(2).z, 6)

            ' A file that is not DXF warns and adds nothing; a DWG needs the converter, missing here.
            n = ents.GetCount()
            ' The same text under both extensions; each run queues the file and an OK for its
            ' warning.
            For Each nome In {"ijtx.dxf", "ijtx.dwg"}
                file = IO.Path.Combine(IO.Path.GetTempPath(), nome)
                Scrivi(file, "not", "a", "drawing")
                Dim r = Rispondi(file, "OK")
                F.Digita("dxfin")
                Assert.False(r.Enabled)
            Next
            Assert.Equal(n, ents.GetCount())
        End Sub

        <Fact>
        Public Sub PclinAddsTheCloudOfAnXyzFileAndAnnullaTakesItBack()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "ijt.xyz")
            ' A comment line, space, comma and semicolon separators, a line with colour values
            ' after x y z, and an empty last line: three points.
            Scrivi(file, "# x y z", "1 2 3", "4.5,6,7", "-1;8;9 255 0 0", "")
            Dim pcs = Doc.GetPointClouds()
            Dim n = pcs.GetCount()
            Rispondi(file)
            F.Digita("pclin")
            Assert.Equal(n + 1, pcs.GetCount())
            ' The index is 0-based, so index n is the cloud just added after n others.
            Dim c As CubeDoc.CubePointCloudBase = pcs.PointCloudByIndex_Base0(n)
            ' The cloud is named after the file alone, without its folder, and put on the active
            ' layer.
            Assert.Equal("ijt.xyz", c.Nome)
            Assert.Equal(3, c.GetNumP())
            Assert.Equal(CInt(Doc.GetActiveLayerIndex()), c.Layer)
            Dim lim As CubeDoc.Types.coRect3d
            Assert.True(c.Get3DLimits(lim))
            ' The limits span the points: x from -1 and z up to 9.
            Assert.Equal(-1.0, lim.min.x, 6)
            Assert.Equal(9.0, lim.max.z, 6)
            F.Main.RigeneraGrafica(False) ' draws its outline
            F.Digita("annulla")
            Assert.Equal(n, pcs.GetCount())
        End Sub

        <Fact>
        Public Sub PclinRefusesALineWithoutThreeCoordinates()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "ijtx.xyz")
            ' The second line has only two values.
            Scrivi(file, "1 2 3", "4 5")
            Dim pcs = Doc.GetPointClouds()
            Dim n = pcs.GetCount()
            Dim r = Rispondi(file, "OK")
            F.Digita("pclin")
            Assert.False(r.Enabled)
            ' Nothing is added, not even the valid first point.
            Assert.Equal(n, pcs.GetCount())
        End Sub

        <Fact>
        Public Sub CxfinRefusesAFileCutOffInsideAParcelWithNothingAdded()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "ijtx.cxf")
            Scrivi(file, "MAPPA", "F1", "2000", "BORDO", "123", "2", "0", "5", "5", "5", "5", "0", "4", "0", "0", "10")
            Dim n = Doc.GetContorni().GetCount(), ne = Doc.GetEntDisPianta().GetCount()
            Dim r = Rispondi(file, "OK")
            F.Digita("cxfin")
            Assert.False(r.Enabled)
            ' Neither boundaries nor entities are added: the import keeps nothing of what it read
            ' before the file ends.
            Assert.Equal(n, Doc.GetContorni().GetCount())
            Assert.Equal(ne, Doc.GetEntDisPianta().GetCount())
        End Sub
    End Class

End Namespace

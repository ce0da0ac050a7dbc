Imports Xunit
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Namespace FilesTests

    ''' <summary>
    ''' Each test builds its data in a freshly activated document, then calls a saver, loader or
    ''' importer that works on whatever document var_global reports as active. A second NewActiveDoc
    ''' therefore sends the loader into an empty document, while the first stays reachable for
    ''' comparison.
    ''' </summary>
    Public Class FilesTests

        ''' <summary>
        ''' Creates the document with layer 0 already present, so the first added layer gets index 2
        ''' and the tests can expect indices such as 2S.
        ''' </summary>
        Private Shared Function NewActiveDoc() As CubeDocument
            var_global.createAndActivateDocument(New CubeDocument.CreateCubeDocumentOptions With {.createLayer0 = True})
            Return var_global.getActiveDocument()
        End Function

        ''' <summary>
        ''' A GUID in "N" format (32 hex digits, no hyphens) gives a fresh path in the temp folder
        ''' on every call; the files are left there after the test.
        ''' </summary>
        Private Shared Function TempFile(ext As String) As String
            Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & "." & ext)
        End Function

        ''' <summary>
        ''' Joins with CRLF and ends the last line with CRLF too, so readers that expect a
        ''' terminated final line still see every line.
        ''' </summary>
        Private Shared Function Lines(ParamArray righe() As String) As String
            Return String.Join(vbCrLf, righe) & vbCrLf
        End Function

        ''' <summary>
        ''' Adds a two-vertex LINE on the active layer. The end vertex always gets z = 5 while the
        ''' start stays at 0, so round trips can check that a height survives: Line(doc, 1, 2, 3, 4)
        ''' should come back with end (3, 4, 5).
        ''' </summary>
        Private Shared Function Line(doc As CubeDocument, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Disegno
            Dim d = doc.GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.LINE)
            d.SetVertexCount(2, False)
            d.set_VertexCoords(1, New co3d(x1, y1, 0))
            d.set_VertexCoords(2, New co3d(x2, y2, 5))
            Return d
        End Function

        ''' <summary>
        ''' Fills every kind of collection the job file holds (layers, drawing, hatch, points,
        ''' fieldbook, raster, DEM, outlines, point cloud), saves with SalvaLavoro, reopens into a
        ''' new document and compares values one by one.
        ''' </summary>
        <Fact>
        Public Sub SavedJobOpensAsTheSameDocument()
            Dim doc = NewActiveDoc()
            ' Layer 0 already sits at index 1, so "Strade" becomes index 2. Making it active puts
            ' the line and the point cloud on it, which the later checks for layer 2 rely on.
            doc.GetLayers().AddNewLayer("Strade").Colore = 3
            doc.SetActiveLayerIndex(2)
            Dim l = Line(doc, 1.5, 2.25, 10, 20)
            ' The text mixes ';', '|' and Chr(1), characters the file format may use between
            ' fields, so an equal Stri after reloading shows they are carried through intact.
            l.Stri = "a;b|c" & Chr(1)
            Dim h = CType(doc.GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.Campitura), HatchEntity)
            ' One hatch line is added so the reload can be checked through hatchData.used = 1.
            h.hatchData.lines.Add(New HatchLine With {.x1 = 1, .y2 = 2})
            Dim p = doc.GetPuntiTopo().AddNewPoint("P1")
            p.AddFixedCoords(False, New co3d(100.125, 200.5, 3.75))
            p.Etichetta = "[riga1]"
            ' The manual coordinate source carries UID 7, which is read back later as
            ' GetCoordSourceUID(0) = 7.
            p.AddCoordSource(False, PointCoordSourceType.Manual, 7, p.Pos)
            Dim s = doc.GetFieldbook().AddNewSurvey("Rilievo")
            Dim st = s.AddNewGPSStation("BASE")
            st.StartDateUTC = New Date(2024, 5, 6)
            ' The baseline is added straight to the list rather than through the station, and the
            ' reload is expected to link it back to its station (see the Assert.Same on
            ' GetGPSStation).
            st.Baselines.Add(New CubeGPSBaseline With {.name = "R1", .gridCoordsAtGround = New co3d(1, 2, 3)})
            doc.GetEntRaster().AddNewEntRaster().FileRaster = "c:\foto.jpg"
            doc.GetDEMs().Items.Add(New CubeDEM With {.Nome = "dem", .NColonne = 3})
            Dim c = doc.GetContorni().AddNewContorno_AutoUID()
            ' Outline vertices are used from index 1. NumV = 1 with slot 0 holding an empty co3d
            ' makes vertex(1) = (5, 6, 0) the single real vertex, checked later as y = 6.
            c.Nome = "101" : c.NumV = 1 : c.vertex = {New co3d, New co3d(5, 6, 0)}
            Dim xyz = TempFile("xyz")
            ' Two LF-separated points. LoadFromFile returns 0 on success, and the reloaded cloud
            ' is later expected to report GetNumP() = 2.
            IO.File.WriteAllText(xyz, "1 2 3" & vbLf & "4 5 6")
            Dim pc As New CubePCLCoreInterop.StxPointCloud
            Assert.Equal(0, pc.LoadFromFile(xyz, 0))
            doc.GetPointClouds().AddNewPointCloudPCL("nuvola", xyz, pc)

            Dim f = TempFile("thp")
            ' Scale 500, font "Courier" and PosFincSez(7) = 4 are values the loader must hand back
            ' through ApriFileLavoroOutParams; the 400×300 bitmap is passed as the plan buffer.
            Dim inP As New CubeProjectSaver.SalvaFileLavoroInParams With {.FileLavoro = f, .ScalaPianta = 500, .DMFont = "Courier", .BufferBitmapPianta = New Bitmap(400, 300)}
            inP.PosFincSez(7) = 4
            Assert.True(CubeProjectSaver.SalvaLavoro(inP))
            Dim righe = IO.File.ReadAllLines(f)
            Assert.Equal("[preview]", righe(0))
            Assert.Equal(2, righe(1).Split(Chr(1)).Length)

            Dim doc2 = NewActiveDoc()
            Dim outP As New CubeProjectLoader.ApriFileLavoroOutParams
            ' Only the file path is given and the in/out parameters are left empty. The loaded
            ' data goes into the active doc2, not into doc.
            Assert.True(CubeProjectLoader.ApriFileLavoro(New CubeProjectLoader.ApriFileLavoroInParams With {.FileLavoro = f}, New CubeProjectLoader.ApriFileLavoroInOutParams, outP))
            Assert.Equal(500.0F, outP.ScalaPianta)
            Assert.Equal("Courier", outP.DMFont)
            Assert.Equal(4S, outP.PosFincSez(7))
            Assert.True(CubeProjectLoader.TracciaBasi)
            ' Layer order is preserved with 1-based indices, so active index 2 still points at
            ' "Strade".
            Assert.Equal(New String() {"0", "Strade"}, doc2.GetLayers().Items.Select(Function(x) x.Nome).ToArray())
            Assert.Equal(2S, doc2.GetActiveLayerIndex())
            ' Drawing entities are 1-based in creation order: index 1 is the line, index 2 the
            ' hatch.
            Dim l2 = doc2.GetEntDisPianta().EntDisPiantaByIndex(1)
            Assert.Equal(l.VertexCoords, l2.VertexCoords)
            Assert.Equal(l.Stri, l2.Stri)
            Assert.Equal(2S, l2.Layer)
            Assert.Equal(1, CType(doc2.GetEntDisPianta().EntDisPiantaByIndex(2), HatchEntity).hatchData.used)
            Dim p2 = doc2.GetPuntiTopo().PointByName("P1")
            Assert.Equal(p.Pos, p2.Pos)
            Assert.Equal(p.Etichetta, p2.Etichetta)
            Assert.Equal(7L, p2.GetCoordSourceUID(0))
            Dim st2 = doc2.GetFieldbook().SurveyByIndex(1).GPSStationByIndex(1)
            Assert.Equal(New Date(2024, 5, 6), st2.StartDateUTC.Value)
            Assert.Same(st2, st2.Baselines(0).GetGPSStation())
            Assert.Equal("c:\foto.jpg", doc2.GetEntRaster().EntRasterByIndex(1).FileRaster)
            ' DEMs are read 0-based here (DEMByIndex(0)), unlike the 1-based entity, raster and
            ' outline lookups.
            Assert.Equal(3, doc2.GetDEMs().DEMByIndex(0).NColonne)
            Assert.Equal(6.0, doc2.GetContorni().ContornoByIndex(1).vertex(1).y)
            ' Point clouds use a 0-based lookup. The expected tuple is the name, the two points
            ' loaded from the xyz file, and layer 2, which was active when the cloud was added.
            Dim pc2 As CubePointCloudBase = doc2.GetPointClouds().PointCloudByIndex_Base0(0)
            Assert.Equal(Tuple.Create("nuvola", 2, 2), Tuple.Create(pc2.Nome, pc2.GetNumP(), pc2.Layer))
        End Sub

        ''' <summary>
        ''' A template keeps settings and layers but no data. It is saved from a document with a
        ''' layer and a line; loading it into a blank document must bring back the layer and add no
        ''' entities.
        ''' </summary>
        <Fact>
        Public Sub TemplateKeepsSettingsAndLayersButNoData()
            Dim doc = NewActiveDoc()
            doc.GetLayers().AddNewLayer("Confini")
            Line(doc, 0, 0, 1, 1)
            Dim f = TempFile("tht")
            Dim pos(8) As Short
            pos(2) = 9
            ' Arguments are positional: 200 comes back as scala and "L=" as pre. pos(2) = 9 in the
            ' nine-element Short array (indices 0..8) must return in pos2(2).
            CubePrjTemplateSaver.SalvaModelloLavoro(f, 200, True, 1, 2, 3, 4, 5, 6, 7, 8, "Arial", "L=", "m", 1, 2, 3.5, 1, pos, 10, 0)
            Dim doc2 = NewActiveDoc()
            ' Every value is a ByRef local filled by the loader; only scala, pre and pos2 are
            ' checked.
            Dim scala As Single, sp As Boolean, o1 As Single, o2 As Single, ts As Short, pr As Short, so As Short, sb As Single, ht As Single, pq As Short
            Dim fo = "", pre = "", suf = "", tq As Short, sq As Single, el As Double, mq As Short, pos2(8) As Short
            CubePrjTemplateLoader.ApriModelloLavoro(f, scala, sp, o1, o2, ts, pr, so, sb, ht, pq, fo, pre, suf, tq, sq, el, mq, pos2)
            Assert.Equal(200.0F, scala)
            Assert.Equal("L=", pre)
            Assert.Equal(9S, pos2(2))
            Assert.True(doc2.GetLayers().LayerExists("Confini"))
            Assert.Equal(0, doc2.GetEntDisPianta().GetCount())
        End Sub

        ''' <summary>
        ''' Saves the selected items as a block relative to base (10, 10, 0), then imports them at
        ''' (110, 210, 0) into a document that already has a point "A".
        ''' </summary>
        <Fact>
        Public Sub BlockIsPastedMovedAndSkipsExistingPoints()
            Dim doc = NewActiveDoc()
            doc.GetLayers().AddNewLayer("Blocco")
            doc.SetActiveLayerIndex(2)
            ' Only selected items go into the block: this line on layer "Blocco", plus points B
            ' and A. The second line is not selected and must not reappear, hence a count of 1
            ' after import.
            Line(doc, 10, 10, 20, 10).Sel = True
            Line(doc, 0, 0, 1, 1)
            doc.GetPuntiTopo().AddNewPoint("B").Sel = True
            ' The label spans two lines joined by CRLF, checking that a multi-line label survives
            ' the block file.
            doc.GetPuntiTopo().PointByName("B").Etichetta = "[x]" & vbCrLf & "y"
            Dim p = doc.GetPuntiTopo().AddNewPoint("A")
            p.AddFixedCoords(False, New co3d(10, 10, 0))
            p.Sel = True
            Dim f = TempFile("tmp")
            InOutData.SalvaBloccoTHP(f, 10, 10, 0)
            ' A preview is appended after the block has been written, and the import must still
            ' read the block as before.
            InOutData.AggiungiAnteprimaTHP(f, "PNG" & Chr(1) & "xx")

            Dim doc2 = NewActiveDoc()
            doc2.GetPuntiTopo().AddNewPoint("A")
            Dim esistenti As Boolean
            ' Each coordinate moves by the insertion point minus the base, so the end (20, 10, 5)
            ' becomes (20 − 10 + 110, 10 − 10 + 210, 5 + 0) = (120, 210, 5). Block number 5 is
            ' stamped on imported entities, and esistenti reports that the name "A" was already
            ' taken.
            InOutData.ImportaBloccoTHP(f, 10, 10, 0, 110, 210, 0, esistenti, 5)
            Assert.True(esistenti)
            Assert.Equal(1, doc2.GetEntDisPianta().GetCount())
            Dim d = doc2.GetEntDisPianta().EntDisPiantaByIndex(1)
            Assert.Equal(New co3d(120, 210, 5), d.VertexCoords(2))
            Assert.Equal(5, d.NumBlocco)
            ' The block's layer is recreated in the target, so the entity's layer index leads back
            ' to "Blocco".
            Assert.Equal("Blocco", doc2.GetLayers().LayerByIndex(d.Layer).Nome)
            Assert.Equal("[x]" & vbCrLf & "y", doc2.GetPuntiTopo().PointByName("B").Etichetta)
        End Sub

        ''' <summary>
        ''' With both flags false, a missing layer gives -1. With both true, it is created at index
        ''' 2 and expected hidden. The later lookup by "nuovo" finds the same layer, so names match
        ''' ignoring case and no second layer is made.
        ''' </summary>
        <Fact>
        Public Sub LayerByNameCreatesOnlyWhenAsked()
            NewActiveDoc()
            Assert.Equal(-1S, InOutData.LayerByName("Nuovo", False, False))
            Assert.Equal(2S, InOutData.LayerByName("Nuovo", True, True))
            Assert.False(var_global.getActiveDocument().GetLayers().LayerByIndex(2).Visibile)
            Assert.Equal(2S, InOutData.LayerByName("nuovo", True, False))
        End Sub

        ''' <summary>
        ''' A minimal DXF of group-code/value line pairs: a LAYER table, block B1 holding one line
        ''' from (0, 0) to (1, 0), and five entities in ENTITIES.
        ''' </summary>
        <Fact>
        Public Sub DxfImportReadsLayersEntitiesAndBlocks()
            Dim doc = NewActiveDoc()
            Dim f = TempFile("dxf")
            ' Layer "Muri" has colour -3 and flags 4. In DXF a negative colour marks the layer as
            ' off and flag 4 as locked, which the test reads as Colore 3, Visibile false and
            ' Bloccato true.
            IO.File.WriteAllText(f, Lines("0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER", "0", "LAYER", "2", "Muri", "70", "4", "62", "-3", "0", "ENDTAB", "0", "ENDSEC",
                "0", "SECTION", "2", "BLOCKS", "0", "BLOCK", "2", "B1", "10", "0", "20", "0", "0", "LINE", "8", "0", "10", "0", "20", "0", "11", "1", "21", "0", "0", "ENDBLK", "0", "ENDSEC",
                "0", "SECTION", "2", "ENTITIES",
                "0", "LINE", "8", "Muri", "62", "1", "10", "0", "20", "0", "30", "0", "11", "10.5", "21", "0", "31", "2",
                "0", "LWPOLYLINE", "8", "Muri", "70", "1", "10", "0", "20", "0", "10", "5", "20", "0", "10", "5", "20", "5",
                "0", "ARC", "8", "0", "10", "1", "20", "1", "40", "2", "50", "0", "51", "90",
                "0", "TEXT", "8", "Testi", "10", "3", "20", "4", "40", "2.5", "50", "90", "1", "Ciao",
                "0", "INSERT", "8", "Ins", "2", "B1", "10", "100", "20", "200", "41", "2", "42", "2", "50", "90",
                "0", "ENDSEC", "0", "EOF"))
            Assert.Equal(CubeOfficeAppCore.DXFImporter.ResultOfLoadDXF.OK, New CubeOfficeAppCore.DXFImporter().LoadDXF(f, 1000, ""))
            Dim layers = doc.GetLayers()
            Dim muri = layers.LayerByName("Muri")
            Assert.Equal(3, muri.Colore)
            Assert.False(muri.Visibile)
            Assert.True(muri.Bloccato)
            Dim ents = doc.GetEntDisPianta()
            ' Five entities: the line, polyline, arc and text, plus the single line of B1 brought
            ' in by the INSERT. Layers "Testi" and "Ins" are not in the table, yet the insert is
            ' expected on "Ins".
            Assert.Equal(5, ents.GetCount())
            Dim l = ents.EntDisPiantaByIndex(1)
            ' The end's z comes from group 31 (2), and group 62 = 1 gives the entity its own
            ' colour, separate from the layer's 3.
            Assert.Equal(New co3d(10.5, 0, 2), l.VertexCoords(2))
            Assert.Equal(1, l.Colore)
            Assert.Equal("Muri", layers.LayerByIndex(l.Layer).Nome)
            Dim pl = ents.EntDisPiantaByIndex(2)
            ' Three LWPOLYLINE vertices and group 70 = 1 (closed) map to Num = 3 and Flags = 1.
            Assert.Equal(3, pl.Num)
            Assert.Equal(1S, pl.Flags)
            Dim arco = ents.EntDisPiantaByIndex(3)
            ' The arc's second vertex is expected to hold the start angle in y (0) and the end
            ' angle in z, converted from 90 degrees to π/2 radians.
            Assert.Equal(0.0, arco.VertexCoords(2).y, 9)
            Assert.Equal(Math.PI / 2, arco.VertexCoords(2).z, 9)
            Dim testo = ents.EntDisPiantaByIndex(4)
            Assert.Equal("Ciao", testo.Stri)
            ' A TEXT rotation of 90 degrees (group 50) is stored as −π/2.
            Assert.Equal(-Math.PI / 2, testo.VertexCoords(2).y, 9)
            Dim ins = ents.EntDisPiantaByIndex(5)
            ' The block line (0,0)–(1,0) scaled by 2 becomes (0,0)–(2,0); turned 90 degrees it is
            ' (0,0)–(0,2); moved to (100, 200) it ends at (100, 202). It takes the INSERT's layer
            ' "Ins".
            Assert.Equal(100.0, ins.VertexCoords(2).x, 9)
            Assert.Equal(202.0, ins.VertexCoords(2).y, 9)
            Assert.Equal("Ins", layers.LayerByIndex(ins.Layer).Nome)
        End Sub

        ''' <summary>
        ''' A file that does not follow the DXF group structure must give the ERROR result.
        ''' </summary>
        <Fact>
        Public Sub DxfImportOfAFileThatIsNotDxfReportsError()
            NewActiveDoc()
            Dim f = TempFile("dxf")
            IO.File.WriteAllText(f, "non un dxf" & vbCrLf & "x")
            Assert.Equal(CubeOfficeAppCore.DXFImporter.ResultOfLoadDXF.ERROR, New CubeOfficeAppCore.DXFImporter().LoadDXF(f, 1000, ""))
        End Sub

        ''' <summary>
        ''' An ESRI ASCII grid of 3 columns by 2 rows, lower-left corner (1000, 2000), cell size 10
        ''' and -9999 for no data. It is followed by a binary .tde round trip into a second DEM.
        ''' </summary>
        <Fact>
        Public Sub AscGridImportSavesAndReloadsAsTde()
            Dim doc = NewActiveDoc()
            Dim f = TempFile("asc")
            IO.File.WriteAllText(f, Lines("ncols 3", "nrows 2", "xllcorner 1000", "yllcorner 2000", "cellsize 10", "NODATA_value -9999", "1 2 3", "4 -9999 6"))
            Dim idx As Integer
            Dim dem = InOutData.ImportaDEMascPuglia(f, "Terreno", idx)
            Assert.Equal(0, idx)
            ' The origin is the centre of the lower-left cell: 1000 + 10/2 and 2000 + 10/2.
            Assert.Equal(New co3d(1005, 2005, 0), dem.Origine)
            ' Heights are Quote(column, row) with rows bottom-up. The last text line "4 -9999 6"
            ' is row 0, so Quote(0, 0) = 4 and the no-data Quote(1, 0) is NaN. The first line "1 2
            ' 3" is row 1, giving Quote(2, 1) = 3.
            Assert.Equal(4.0F, dem.Quote(0, 0))
            Assert.Equal(3.0F, dem.Quote(2, 1))
            Assert.True(Single.IsNaN(dem.Quote(1, 0)))
            ' The maximum is 6; the NaN cell does not count.
            Assert.Equal(6.0, dem.quotaMAX)
            Dim tde = TempFile("tde")
            CubeOfficeAppCore.DEMSaver.SalvaDEMbin(dem, tde)
            InOutData.ImportaTDE(tde, "Copia")
            ' The asc import put its DEM at index 0, so the .tde copy lands at index 1.
            Dim dem2 = doc.GetDEMs().DEMByIndex(1)
            Assert.Equal("Copia", dem2.Nome)
            Assert.True(dem2.Caricato)
            Assert.Equal(dem.Quote, dem2.Quote)
            ' The same interpolated value at (1012, 2008), a point between cell centres, shows
            ' that the grid geometry survives as well as the heights.
            Assert.Equal(dem.InterpolaQuota(1012, 2008), dem2.InterpolaQuota(1012, 2008))
        End Sub

        ''' <summary>
        ''' Five points on a spacing of 5 with (5, 5) missing: x values 0/5/10 give 3 columns and y
        ''' values 0/5 give 2 rows. The missing point leaves Quote(1, 1) as NaN.
        ''' </summary>
        <Fact>
        Public Sub XyzGridImportFindsTheCellSize()
            NewActiveDoc()
            Dim f = TempFile("xyz")
            IO.File.WriteAllText(f, Lines("0 0 1", "5 0 2", "10 0 3", "0 5 4", "10 5 6"))
            Dim dem = InOutData.ImportaDEMXYZ(f, "xyz", 0)
            Assert.Equal(3, dem.NColonne)
            Assert.Equal(2, dem.NRighe)
            Assert.Equal(5.0, dem.magliaX)
            Assert.Equal(6.0F, dem.Quote(2, 1))
            Assert.True(Single.IsNaN(dem.Quote(1, 1)))
        End Sub

        ''' <summary>
        ''' Point "1" exists beforehand. The file has a header (skipped because of the True
        ''' argument), a row with a decimal comma, a row whose E is not a number, and a row without
        ''' a description.
        ''' </summary>
        <Fact>
        Public Sub AsciiPointsImportWithHeaderAndTakenName()
            Dim doc = NewActiveDoc()
            doc.GetPuntiTopo().AddNewPoint("1")
            Dim f = TempFile("txt")
            IO.File.WriteAllText(f, Lines("Nome;E;N;Q;Descr", "1;10,5;20;3;spigolo", "2;x;5;1", "3;30;40"))
            ' Two rows import: "1" under a new name because "1" is taken, and "3". "2;x;5;1" is
            ' dropped since "x" is not a number, giving 1 existing + 2 new = 3 points.
            Assert.Equal(2, InOutData.ImportaASCII_SuGrafica(f, ";", True))
            Dim punti = doc.GetPuntiTopo()
            Assert.Equal(3, punti.GetCount())
            Dim p = punti.PointByIndex(2)
            Assert.NotEqual("1", p.Nome)
            ' "10,5" with a decimal comma becomes 10.5.
            Assert.Equal(New co3d(10.5, 20, 3), p.Pos)
            Assert.Equal("spigolo", p.Descrizione)
            Assert.True(punti.PointExistsByName("3"))
        End Sub

        ''' <summary>
        ''' A CXF map with one BORDO holding an island, one TESTO and one FIDUCIALE. The island
        ''' becomes a second outline whose name is stored in the outer outline's AreeInterne.
        ''' </summary>
        <Fact>
        Public Sub CxfImportReadsParcelWithIslandTextAndFiducial()
            Dim doc = NewActiveDoc()
            Dim f = TempFile("cxf")
            IO.File.WriteAllText(f, Lines("MAPPA", "A123_000100", "2000",
                "BORDO", "101", "2", "0", "5", "5", "5", "5", "1", "7", "3", "0", "0", "10", "0", "10", "10", "0", "10", "2", "2", "3", "2", "3", "3",
                "TESTO", "Via Roma", "1.5", "100", "50", "60",
                "FIDUCIALE", "12", "13", "1000", "2000", "1001", "2001", "EOF"))
            InOutData.ImportaFileCXF(f)
            Dim cont = doc.GetContorni()
            Assert.Equal(2, cont.GetCount())
            Dim c = cont.ContornoByIndex(1)
            Assert.Equal("101", c.Nome)
            Assert.Equal(4, c.NumV)
            ' Outline vertices are 1-based: vertex(3) is the third corner (10, 10) of 0,0 / 10,0 /
            ' 10,10 / 0,10.
            Assert.Equal(New co3d(10, 10, 0), c.vertex(3))
            Assert.Equal(cont.ContornoByIndex(2).Nome, c.AreeInterne)
            Assert.Equal(3, cont.ContornoByIndex(2).NumV)
            Dim via = doc.GetEntDisPianta().Items.First(Function(d) d.Stri = "Via Roma")
            Assert.Equal(-Math.PI / 2, via.VertexCoords(2).y, 9)
            ' Fiducial number 12 becomes point "PF12" at the first coordinate pair (1000, 2000).
            Dim pf = doc.GetPuntiTopo().PointByName("PF12")
            Assert.Equal(New co3d(1000, 2000, 0), pf.Pos)
        End Sub

        ''' <summary>
        ''' Writes a one-record shapefile by hand: a polygon ring (0,0)-(10,0)-(10,5)-(0,0) that the
        ''' importer must turn into a closed three-vertex polyline.
        ''' </summary>
        <Fact>
        Public Sub ShapefilePolygonBecomesClosedPolyline()
            Dim doc = NewActiveDoc()
            Dim f = TempFile("shp")
            ' Shapefile file codes and lengths are big-endian, so this reverses the bytes
            ' BitConverter returns, which are little-endian on usual hardware.
            Dim be = Function(v As Integer) BitConverter.GetBytes(v).Reverse().ToArray()
            Using w As New IO.BinaryWriter(IO.File.Create(f))
                ' Record content is the shape type (4) + bounding box (32) + part and point counts
                ' (8) + one part index (4) + four points of 16 bytes = 112 bytes.
                Dim rec = 4 + 32 + 8 + 4 + 4 * 16
                ' The header holds file code 9994, 20 unused bytes, and file length (100 + 8 +
                ' 112) / 2 = 110 in 16-bit words. Version 1000 and shape type 5 follow
                ' little-endian, then 64 zero bytes for the bounds.
                w.Write(be(9994)) : w.Write(New Byte(19) {}) : w.Write(be((100 + 8 + rec) \ 2)) : w.Write(1000) : w.Write(5) : w.Write(New Byte(63) {})
                ' The record header (number 1, length 56 words) is followed by type 5, a zero box,
                ' one part, four points and part start 0.
                w.Write(be(1)) : w.Write(be(rec \ 2)) : w.Write(5) : w.Write(New Byte(31) {}) : w.Write(1) : w.Write(4) : w.Write(0)
                ' The literal 0.0 makes the array Double, so every Write puts 8 bytes; integer
                ' literals alone would write 4-byte values and break the record length.
                For Each v In {0.0, 0, 10, 0, 10, 5, 0, 0}
                    w.Write(v)
                Next
            End Using
            Assert.Equal(1, InOutData.ImportaFileShape(f))
            Dim d = doc.GetEntDisPianta().EntDisPiantaByIndex(1)
            ' The repeated closing point is dropped and closure is kept as Flags = 1, leaving 3
            ' vertices with (10, 5) as the third.
            Assert.Equal(3, d.Num)
            Assert.Equal(1S, d.Flags)
            Assert.Equal(New co3d(10, 5, 0), d.VertexCoords(3))
            ' The layer is named after the file without its extension.
            Assert.Equal(IO.Path.GetFileNameWithoutExtension(f), doc.GetLayers().LayerByIndex(d.Layer).Nome)
        End Sub

        ''' <summary>
        ''' The .pgw world file beside the PNG gives pixel sizes 0.5 and −0.5 and the centre of the
        ''' top-left pixel, (1000, 2000).
        ''' </summary>
        <Fact>
        Public Sub RasterIsPlacedByItsWorldFile()
            NewActiveDoc()
            ' The .pgw path is derived from this name by ChangeExtension, so the importer finds
            ' the world file next to the image.
            Dim f = IO.Path.Combine(IO.Path.GetTempPath(), "ftworld.png")
            Using b As New Bitmap(20, 10)
                b.Save(f, Imaging.ImageFormat.Png)
            End Using
            IO.File.WriteAllText(IO.Path.ChangeExtension(f, ".pgw"), Lines("0.5", "0", "0", "-0.5", "1000", "2000"))
            Dim r = InOutData.ImportaFileRasterGIS(f)
            Assert.Equal(0.5, r.FattScalaX)
            ' 10 pixel rows of 0.5 span 5 in y, so the stored origin is the bottom edge, 2000 − 5
            ' = 1995.
            Assert.Equal(New co3d(1000, 1995, 0), r.Origine)
            Assert.Equal(20, r.Bmp.Width)
        End Sub

        ''' <summary>
        ''' Booklet lines are pipe-separated with the record type first: 1 is a station, 2 its
        ''' measures, 5 points, and 7 outlines listing point names.
        ''' </summary>
        <Fact>
        Public Sub PregeoBookletGivesSurveyPointsAndOutline()
            Dim doc = NewActiveDoc()
            Dim f = TempFile("dat")
            IO.File.WriteAllText(f, Lines("0|01012024|Rossi|A123|", "1|S1|1.55|", "2|P1|120.5000|99.8000|35.12|1.8|spigolo|", "2|P2|150|100|20|1.8||",
                "5|A|0|0|10|", "5|B|10|0|10|", "5|C|10|10|10|", "7|101|A|B|C|", "7|102|A|X|C|"))
            Dim r = PregeoDATImporter.ImportaFileDat(f)
            ' ImportaFileDat is expected to return the pair (1, 4).
            Assert.Equal(1, r.Item1)
            Assert.Equal(4, r.Item2)
            Dim st = doc.GetFieldbook().SurveyByIndex(1).TPSStationByIndex(1)
            Assert.Equal(1.55, st.HsStazione)
            Assert.Equal(2, st.GetTPSMeasureCount())
            ' DTdiritta takes the fifth field of the first measure line (35.12).
            Assert.Equal(35.12, st.Measures(0).DTdiritta)
            Dim c = doc.GetContorni().ContornoByIndex(1)
            Assert.Equal("101", c.Nome)
            Assert.Equal(New co3d(10, 10, 10), c.vertex(3))
            ' Outline 102 names point X, which no type-5 line defines, so it is not created and
            ' only 101 remains.
            Assert.Equal(1, doc.GetContorni().GetCount())
        End Sub

        ''' <summary>
        ''' The EMP extract adds prefix "B" to fiducial names, giving "BPF5", and puts outline "7+"
        ''' on layer "EMP_Fabbricati".
        ''' </summary>
        <Fact>
        Public Sub MapExtractGoesOnEmpLayersWithPrefixedFiducials()
            Dim doc = NewActiveDoc()
            Dim f = TempFile("emp")
            IO.File.WriteAllText(f, Lines("MAPPA", "A123_000100", "2000", "BORDO", "7+", "1", "0", "0", "0", "0", "0", "0", "3", "0", "0", "1", "0", "1", "1",
                "FIDUCIALE", "5", "13", "1", "2", "1", "2", "EOF"))
            Dim idLib As Short = 3
            ' idLib is passed ByRef and must come back unchanged as 3 for this file.
            InOutData.ImportaFileEMP(f, "B", idLib, False)
            Assert.Equal(3S, idLib)
            Dim c = doc.GetContorni().ContornoByIndex(1)
            Assert.Equal("EMP_Fabbricati", doc.GetLayers().LayerByIndex(c.layer).Nome)
            Assert.True(doc.GetPuntiTopo().PointExistsByName("BPF5"))
        End Sub

        ''' <summary>
        ''' Each format is written by ExportGPS from one station with one baseline, then read into a
        ''' new document by the matching importer.
        ''' </summary>
        <Theory>
        <InlineData("rw5out")>
        <InlineData("geogisout")>
        <InlineData("cubeaout")>
        Public Sub GpsExportIsReadBackByItsImporter(formato As String)
            NewActiveDoc()
            Dim recs As New List(Of RecordGPS) From {
                New RecordGPS With {.Base = True, .Nome = "B1", .Lat = 45.5, .Lon = -9.25, .Alt = 100, .Antenna = 1.5, .Griglia = New co3d(1000, 2000, 50), .HasGrid = True},
                New RecordGPS With {.Nome = "R1", .Info = "palo", .Lat = 45.51234567, .Lon = -9.2, .Alt = 101, .Griglia = New co3d(1100, 2100, 51), .HasGrid = True}}
            ' B1 is the base record and R1 becomes its baseline (see FileGPSTest.Aggiungi).
            FileGPSTest.Aggiungi(recs)
            Dim f = TempFile("gps")
            Dim e As New ExportGPS With {.what = formato}
            e.doExport(f)
            NewActiveDoc()
            Dim s As CubeSurvey
            ' The formats pair with importers as follows: rw5out with RW5Importer, geogisout with
            ' GeoGISImporter, cubeaout with CubeAImporter_v4_2.
            Select Case formato
                Case "rw5out" : s = RW5Importer.ImportaRW5(f)
                Case "geogisout" : s = GeoGISImporter.ImportaGeogis(f)
                Case Else : s = CubeAImporter_v4_2.ImportaCubeA(f)
            End Select
            Dim st = s.GPSStationByIndex(1)
            Assert.Equal("B1", st.name)
            Dim b = st.Baselines(0)
            Assert.Equal("palo", b.info)
            Dim g As co3g
            b.GetGeogDegAtGround(g)
            ' Latitude and longitude must survive to 7 decimals, so each format must keep that
            ' much of 45.51234567.
            Assert.Equal(45.51234567, g.Lat, 7)
            Assert.Equal(-9.2, g.Lon, 7)
            ' Importing also creates point R1 in the active document at the baseline's grid
            ' coordinates.
            Assert.Equal(New co3d(1100, 2100, 51), var_global.getActiveDocument().GetPuntiTopo().PointByName("R1").Pos)
        End Sub

        ''' <summary>
        ''' One base point at latitude 45, longitude 9. The coordinates text is split on commas and
        ''' parsed with the invariant culture.
        ''' </summary>
        <Fact>
        Public Sub KmlHoldsTheGpsPointsAndKmzIsWritten()
            NewActiveDoc()
            FileGPSTest.Aggiungi(New List(Of RecordGPS) From {New RecordGPS With {.Base = True, .Nome = "B1", .Lat = 45, .Lon = 9, .Alt = 10}})
            Dim f = TempFile("kml")
            Assert.True(KMLExport.CreaFileKML(f, True, False, False, False, "FF", "2", 1, False, False))
            Dim kml = XDocument.Load(f)
            Dim ns As XNamespace = "http://www.opengis.net/kml/2.2"
            Dim c = kml.Descendants(ns + "coordinates").Single().Value.Split(","c).Select(Function(x) Double.Parse(x, Globalization.CultureInfo.InvariantCulture)).ToArray()
            ' KML lists longitude before latitude, so c(0) is 9 and c(1) is 45.
            Assert.Equal(9.0, c(0), 7)
            Assert.Equal(45.0, c(1), 7)
            ' The KMZ is expected next to the KML, with the same base name.
            Assert.True(IO.File.Exists(IO.Path.ChangeExtension(f, ".kmz")))
        End Sub

        ''' <summary>
        ''' A line, an arc, a closed polyline and a survey point are written with ScriviDXF and
        ''' loaded back by DXFImporter into a new document.
        ''' </summary>
        <Fact>
        Public Sub DxfExportIsReadBackByTheImporter()
            Dim doc = NewActiveDoc()
            doc.GetLayers().AddNewLayer("Muri").Colore = 5
            doc.SetActiveLayerIndex(2)
            Line(doc, 1, 2, 3, 4)
            Dim a = doc.GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.Arco)
            a.SetVertexCount(2, False)
            a.VertexCoords(1) = New co3d(10, 10, 0)
            ' The arc has vertex 1 at (10,10,0) and vertex 2 at (5,1,2); the read-back checks only
            ' y = 1 and z = 2 of vertex 2.
            a.VertexCoords(2) = New co3d(5, 1, 2)
            Dim pl = doc.GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
            pl.SetVertexCount(3, False)
            pl.VertexCoords(3) = New co3d(7, 8, 9)
            pl.Flags = 1
            doc.GetPuntiTopo().AddNewPoint("P9").AddFixedCoords(False, New co3d(5, 6, 7))
            Dim f = TempFile("dxf")
            CubeOfficeAppCore.frm_dxf.ScriviDXF(f, True)
            Dim doc2 = NewActiveDoc()
            Assert.Equal(CubeOfficeAppCore.DXFImporter.ResultOfLoadDXF.OK, New CubeOfficeAppCore.DXFImporter().LoadDXF(f, 1000, ""))
            Dim ents = doc2.GetEntDisPianta()
            ' Three drawing entities plus the point give five, so the point comes back as two
            ' entities, the fifth holding its name "P9".
            Assert.Equal(5, ents.GetCount())
            ' Line(doc, 1, 2, 3, 4) set the end's z to 5, so (3, 4, 5) shows the height went
            ' through the DXF.
            Assert.Equal(New co3d(3, 4, 5), ents.EntDisPiantaByIndex(1).VertexCoords(2))
            Assert.Equal(5, doc2.GetLayers().LayerByName("Muri").Colore)
            Dim a2 = ents.EntDisPiantaByIndex(2).VertexCoords(2)
            Assert.Equal(1.0, a2.y, 9)
            Assert.Equal(2.0, a2.z, 9)
            Assert.Equal(1S, ents.EntDisPiantaByIndex(3).Flags)
            Assert.Equal(New co3d(7, 8, 9), ents.EntDisPiantaByIndex(3).VertexCoords(3))
            Assert.Equal("P9", ents.EntDisPiantaByIndex(5).Stri)
        End Sub

        ''' <summary>
        ''' Point "solo" has a source only from station S1 of survey A. Point "due" has sources from
        ''' S1 and from S2 of survey B. Deleting survey A must remove only "solo".
        ''' </summary>
        <Fact>
        Public Sub DeletingASurveyDeletesOnlyThePointsItAloneGave()
            Dim doc = NewActiveDoc()
            Dim fb = doc.GetFieldbook()
            Dim s1 = fb.AddNewSurvey("A"), s2 = fb.AddNewSurvey("B")
            Dim st1 = s1.AddNewTPStation("S1"), st2 = s2.AddNewTPStation("S2")
            Dim solo = doc.GetPuntiTopo().AddNewPoint("solo"), due = doc.GetPuntiTopo().AddNewPoint("due")
            solo.AddCoordSource(True, PointCoordSourceType.TotalStation, st1.GetUIDValue(), New co3d(1, 1, 1))
            due.AddCoordSource(True, PointCoordSourceType.TotalStation, st1.GetUIDValue(), New co3d(2, 2, 2))
            due.AddCoordSource(True, PointCoordSourceType.TotalStation, st2.GetUIDValue(), New co3d(2, 2, 2))
            ' Survey index 1 is "A"; after the deletion "B" shifts to index 1.
            InOutData.CancellaLavoro(1, True, False)
            Assert.Equal(1, fb.GetSurveyCount())
            Assert.Equal("B", fb.SurveyByIndex(1).Titolo)
            Assert.True(solo.IsDeleted())
            Assert.False(due.IsDeleted())
        End Sub

    End Class

    ''' <summary>
    ''' Builds GPS fieldbook data from RecordGPS items in the active document.
    ''' </summary>
    Friend Module FileGPSTest
        Sub Aggiungi(recs As List(Of RecordGPS))
            Dim fb = var_global.getActiveDocument().GetFieldbook()
            Dim st As CubeGPSStation = Nothing
            For Each r In recs
                Dim g As CubeBaseGPSStation
                ' Each base record opens a new survey "S" with a GPS station, and every other
                ' record becomes a baseline of the last station. The list must start with a base
                ' record, because st is Nothing until one is seen.
                If r.Base Then
                    st = fb.AddNewSurvey("S").AddNewGPSStation(r.Nome)
                    g = st
                Else
                    g = st.AddNewGPSBaseline(r.Nome)
                End If
                g.info = r.Info
                ' Stations and baselines get info, geographic coordinates, antenna height and grid
                ' coordinates the same way, through the common CubeBaseGPSStation type.
                g.SetGeogDegAtGround(r.Lat, r.Lon, r.Alt, r.Antenna)
                g.gridCoordsAtGround = r.Griglia
            Next
        End Sub
    End Module

End Namespace

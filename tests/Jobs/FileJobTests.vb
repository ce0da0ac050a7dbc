Imports Xunit
Imports CubeOffice
Imports CubeOfficeAppCore

Namespace Jobs

    ' The file jobs typed on the command line, driven through their file dialogs with real files.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class FileJobTests
        ''' <summary>
        ''' The fixture given by the test collection; every command here is typed through it.
        ''' </summary>
        Private ReadOnly F As RitoFixture

        Public Sub New(f As RitoFixture)
            Me.F = f
        End Sub

        <Fact>
        Public Sub SalvanomeThenApriBringsBackTheSavedJob()
            ' The file is deleted first so each run starts with no saved job at this path.
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "fjt.thp")
            IO.File.Delete(file)
            F.Digita("linea", "0,0", "10,5", "")
            ' Counts of entities, survey points, layers and surveys taken after the first line,
            ' that is what the saved job holds.
            Dim ne = Doc.GetEntDisPianta().GetCount(), np = Doc.GetPuntiTopo().GetCount(), nl = Doc.GetLayers().GetCount(), ns = Doc.Fieldbook.GetSurveyCount
            ' The name is given without extension; the assert below shows the command saves under
            ' the .thp name and makes it the open job.
            Rispondi(IO.Path.ChangeExtension(file, Nothing))
            F.Digita("salvanome")
            Assert.Equal(file, var_global.FileThpAperto)
            ' A line drawn after saving is gone once the saved job is opened again (not saving it first).
            F.Digita("linea", "0,0", "20,5", "")
            ' No answers the question about the unsaved second line; then the saved file is chosen
            ' to open.
            Rispondi("No", file)
            F.Digita("apri")
            Assert.Equal(ne, Doc.GetEntDisPianta().GetCount())
            Assert.Equal(np, Doc.GetPuntiTopo().GetCount())
            Assert.Equal(nl, Doc.GetLayers().GetCount())
            Assert.Equal(ns, Doc.Fieldbook.GetSurveyCount)
            ' A job just opened from its file counts as saved.
            Assert.True(var_global.Salvato)
        End Sub

        <Fact>
        Public Sub Rw5outWritesWholeMinutesAsTheyCameAndRw5inReadsThemBack()
            Dim fin = IO.Path.Combine(IO.Path.GetTempPath(), "fjt.rw5"), fout = IO.Path.Combine(IO.Path.GetTempPath(), "fjto.rw5")
            IO.File.Delete(fout)
            ' One base station record with its grid record, and two rover records; PN carries the
            ' name, as FJB, FJR1 and FJR2 below show.
            IO.File.WriteAllLines(fin, {"BP,PNFJB,LA45.3000000000,LN9.1000000000,EL100.0,AG1.5,--base", "--GS,PNFJB,N 5000000.0,E 500000.0,EL 100,--base",
                                        "GPS,PNFJR1,LA45.3001000000,LN9.1000000000,EL101.0,AG2.0", "GPS,PNFJR2,LA45.3000000000,LN9.1001000000,EL102.0,AG2.0"})
            Rispondi(fin)
            F.Digita("rw5in")
            ' the field book lists the base station and, under it, its two rovers
            F.Digita("vistalib")
            ' Rows of the field book grid for the last survey, whose title is in the first cell;
            ' the second and third cells hold base and rover, the rover empty on the base row.
            Dim righe = F.Main.mFieldbookWindow.Controls.OfType(Of DataGridView)().Single().Rows.Cast(Of DataGridViewRow)().Where(Function(r) CStr(r.Cells(0).Value) = Doc.Fieldbook.Surveys.Last().Titolo)
            Assert.Equal({"FJB|", "FJB|FJR1", "FJB|FJR2"}, righe.Select(Function(r) r.Cells(1).Value & "|" & r.Cells(2).Value))
            F.Digita("vistalib")
            Rispondi(fout)
            F.Digita("rw5out")
            ' 45 degrees 30 minutes, not 45 29' 60".
            Assert.Contains("BP,PNFJB,LA45.3000000000,LN9.1000000000,", IO.File.ReadAllText(fout))
            Rispondi(fout)
            F.Digita("rw5in")
            Dim st = Doc.Fieldbook.Surveys.Last().GPSStations.First(Function(g) g.name = "FJB")
            Dim geo As CubeDoc.Types.co3g
            ' LA45.3000000000 is read as 45 degrees 30 minutes, 45 + 30/60 = 45.5; the x of the
            ' grid coordinates comes from the E 500000.0 of the GS record.
            st.GetGeogDegAtGround(geo)
            Assert.Equal(45.5, geo.Lat, 9)
            Assert.Equal(500000.0, st.gridCoordsAtGround.x, 3)
        End Sub

        <Fact>
        Public Sub AsciioutWritesAGpsBasePointAndStampaStartsFromThePlanView()
            Dim fin = IO.Path.Combine(IO.Path.GetTempPath(), "fjta.rw5"), fout = IO.Path.Combine(IO.Path.GetTempPath(), "fjta.txt")
            IO.File.Delete(fout)
            IO.File.WriteAllLines(fin, {"BP,PNFJA,LA45.3000000000,LN9.1000000000,EL100.0,AG1.5,--base", "--GS,PNFJA,N 5000000.0,E 500000.0,EL 100,--base"})
            Rispondi(fin)
            F.Digita("rw5in")
            Doc.GetPuntiTopo().PointByName("FJA").Sel = True
            ' OK, the output file and OK again are queued for the asciiout dialogs.
            Rispondi("OK", fout, "OK")
            F.Digita("asciiout")
            ' Name, then E, N and elevation with three decimals, then the description base taken
            ' from the record.
            Assert.Contains("FJA,500000.000,5000000.000,100.000,base", IO.File.ReadAllText(fout))

            ' The typed print command opens the print form with the limits of the plan view (Mono then refuses to
            ' preview without a printer).
            Dim limiti = ""
            ' The print form is open while the typed command runs, so it is handled from a timer
            ' that checks every 100 ms on the UI thread.
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    Dim fs = Application.OpenForms.OfType(Of frm_stampa)().FirstOrDefault()
                    If fs Is Nothing Then Return
                    ' The timer is disposed on the first tick that finds the form, so the limits
                    ' are read only once.
                    t.Dispose()
                    limiti = fs.txt_minX.Text & ";" & fs.txt_maxY.Text
                    ' The cancel is posted with BeginInvoke so the form closes after this handler
                    ' returns.
                    fs.BeginInvoke(New Action(Sub() fs.DialogResult = DialogResult.Cancel))
                End Sub
            t.Start()
            F.Digita("stampa")
            Dim r = F.Main.mCAD2DWindow.R2S2D
            ' Both sides format the limits with MyOutFormat and dec_coord decimals, so the strings
            ' match only if the form took the plan view's vwpMinX and vwpMaxY.
            Assert.Equal(r.vwpMinX.MyOutFormat(var_global.dec_coord) & ";" & r.vwpMaxY.MyOutFormat(var_global.dec_coord), limiti)
        End Sub

        <Fact>
        Public Sub ShapeoutFilesAreReadBackByShapein()
            Dim base = IO.Path.Combine(IO.Path.GetTempPath(), "fjts")
            ' A three-vertex polyline; shapeout writes lines to a file named after base with
            ' _linee added.
            F.Digita("polilinea", "0,500", "10,500", "10,510", "f", "")
            Dim ents = Doc.GetEntDisPianta(), n = ents.GetCount()
            ' Sfoglia... opens the file choice, base is the name given and OK confirms.
            Rispondi("Sfoglia...", base, "OK")
            F.Digita("shapeout")
            Rispondi(base & "_linee.shp")
            F.Digita("shapein")
            Dim l = ents.EntDisPiantaByIndex(ents.GetCount())
            ' shapein puts the lines on a layer named after the file, fjts_linee, with the same
            ' vertex count, and vertex 3 keeps y 510.
            Assert.Equal(Doc.GetLayers().LayerIndexByName("fjts_linee"), CInt(l.Layer))
            Assert.Equal(ents.EntDisPiantaByIndex(n).GetVertexCount(), l.GetVertexCount())
            Assert.Equal(510.0, l.VertexCoords(3).y, 6)
        End Sub

        <Fact>
        Public Sub SalvanomeAsTemplateThenNuovoFromItTakesItsScale()
            ' Deleted first so the existence check below proves this save wrote it.
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "fjt." & AppReferences.AppStartup.templateExtens)
            IO.File.Delete(file)
            Dim aperto = var_global.FileThpAperto
            F.Main.ScalaPianta = 500
            Rispondi("|2", IO.Path.ChangeExtension(file, Nothing))
            F.Digita("salvanome")
            Assert.True(IO.File.Exists(file))
            ' Saving as a template leaves the open job unchanged.
            Assert.Equal(aperto, var_global.FileThpAperto)
            F.Main.ScalaPianta = 200
            ' The scale is set to 200 first, so 500 afterwards can only come from the template
            ' chosen in the nuovo dialogs.
            Rispondi("Yes", "Lavoro da modello", "OK", file)
            F.Digita("nuovo")
            Assert.Equal(500.0F, F.Main.ScalaPianta)
            Assert.Equal(0, Doc.GetEntDisPianta().GetCount())
        End Sub

        <Fact>
        Public Sub AsciiinPointsShowOnThePlanWhereTheyAre()
            ' a new job, so that zoomli frames these points alone (it asks whether to set the reference system: no)
            Using Rispondi(DialogResult.No)
                F.Main.NuovoLavoroSub(True)
            End Using
            Dim fin = IO.Path.Combine(IO.Path.GetTempPath(), "fjti.txt")
            ' Name, x, y, z on each line: two points 20 apart on x=100.
            IO.File.WriteAllLines(fin, {"FJI1,100,200,0", "FJI2,100,220,0"})
            Rispondi("...", fin, "OK")
            F.Digita("asciiin")
            F.Digita("zoomli")
            ' each point's symbol is drawn there in the default style's colour (ColoreSimb 1)
            Dim v = F.Main.mCAD2DWindow, rosso = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(1).ToArgb()
            For Each y In {200.0, 220.0}
                Dim sx = CInt(v.R2S2D.RealToScreenX(100.0)), sy = CInt(v.R2S2D.RealToScreenY(y))
                ' The 3x3 pixels around the point are searched: k Mod 3 - 1 and k \ 3 - 1 each run
                ' from -1 to 1, so k=0 gives (-1,-1), k=4 the centre and k=8 (+1,+1); one pixel of
                ' that colour is enough.
                Assert.True(Enumerable.Range(0, 9).Any(Function(k) v.GBuffers.BufferBitmapPianta.GetPixel(sx + k Mod 3 - 1, sy + k \ 3 - 1).ToArgb() = rosso))
            Next
        End Sub

        ' A custom export with the separator left empty writes each name whole.
        <Fact>
        Public Sub AsciioutWithAnEmptySeparatorWritesTheNamesWhole()
            Dim fout = IO.Path.Combine(IO.Path.GetTempPath(), "fjte.txt")
            IO.File.Delete(fout)
            Dim p = Doc.GetPuntiTopo().AddNewPoint("FJE1")
            ' Default values first, so the point has the settings of a new survey point before it
            ' is placed at 1,2 and selected.
            F.Main.ValoriDefaultPuntiTopo(p)
            p.AddFixedCoords(False, 1, 2, 0)
            p.Sel = True
            Using Compila(Of frm_OpCalc)(Sub(fm)
                                             ' The fourth format, the first field only, no header
                                             ' and no tab separator, with the separator box empty.
                                             fm.ComboBoxFormats.SelectedIndex = 3
                                             fm.CheckedListBoxSelezione.SetItemChecked(0, True)
                                             fm.CheckBoxIntestazione.Checked = False
                                             fm.OpTabASCII.Checked = False
                                             fm.TxtSepASCII.Text = ""
                                         End Sub)
                Rispondi(fout, "OK")
                F.Digita("asciiout")
            End Using
            ' The file holds one line, the name alone, with no separator character after it.
            Assert.Equal({"FJE1"}, IO.File.ReadAllLines(fout))
        End Sub
    End Class
End Namespace

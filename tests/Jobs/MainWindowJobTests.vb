Imports Xunit
Imports CubeOffice
Imports CubeOfficeAppCore

Namespace Jobs

    ' The main window's own jobs: start, ribbon, save/open, recent jobs, autosave.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class MainWindowJobTests
        Private ReadOnly F As RitoFixture

        Public Sub New(f As RitoFixture)
            Me.F = f
        End Sub

        Private Shared Sub Premi(b As Object)
            GetType(RibbonItem).GetMethod("Premi", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {False})
            Application.DoEvents()
        End Sub

        ' Texts of the message boxes the job opens (e.g. "set the predefined reference system?"), answered by Rispondi.
        Private Shared ReadOnly Letti As New List(Of String)

        <Fact>
        Public Sub StartLeavesViewsDocumentAndAWideCommandLine()
            Assert.NotNull(F.Main.mCAD2DWindow)
            Assert.NotNull(F.Main.mCAD3DWindow)
            Assert.NotNull(var_global.getActiveDocument())
            Assert.True(F.Main.TbBarraComando.Visible)
            ' Mono lays a tool strip out at each item's preferred width, an empty text box's being 0
            ' the start path of My.MyApplication: the splash, then the main window already shown
            Dim app As New CubeOffice.My.MyApplication()
            Const NP = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
            For Each m In {"OnCreateSplashScreen", "OnCreateMainForm"}
                app.GetType().GetMethod(m, NP).Invoke(app, Nothing)
            Next
            Assert.Same(F.Main, app.GetType().GetProperty("MainForm", NP).GetValue(app))
            Dim sp = Assert.IsType(Of frm_splash)(app.GetType().GetProperty("SplashScreen", NP).GetValue(app))
            sp.Show()
            Application.DoEvents()
            Assert.False(CubeOfficeAppCore.AppStartupClass.AppIsQuitting)
            Assert.Contains(CubeOfficeAppCore.VersionCheck.getVersion(), sp.lbl_ver.Text)
            sp.Close()
            Assert.True(F.Main.RigaComando.Width >= 100, "RigaComando width " & F.Main.RigaComando.Width)
        End Sub

        <Fact>
        Public Sub SavedJobOpensAgainWithTheSameDocumentAndJoinsTheRecentList()
            Dim t = Rispondi(DialogResult.No, Letti)
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jrito_job." & AppReferences.AppStartup.fileExtens)
            IO.File.Delete(file)
            F.Digita("linea", "0,0", "10,5", "")
            Dim n = var_global.getActiveDocument().GetEntDisPianta().GetCount()
            F.Main.SalvaLavoro(file, False, 1)
            Assert.True(IO.File.Exists(file))
            Using Guida(Of frm_NewJobOpts)(Sub(fo) fo.DialogResult = DialogResult.OK)
                Premi(F.Main.RibbonButtonNuovo)
            End Using
            Assert.Equal(0, var_global.getActiveDocument().GetEntDisPianta().GetCount())
            Dim ok As Boolean, tbk As String = ""
            F.Main.LeggeLavoro(file, 1, ok, tbk)
            Assert.True(ok)
            Assert.Equal(n, var_global.getActiveDocument().GetEntDisPianta().GetCount())
            Assert.Equal(file, var_global.FileThpAperto)
            Assert.Equal(file, CubeOffice.My.MySettings.Default.LavRec1)
            ' the ribbon's Save button saves over the open job without asking a name
            F.Digita("linea", "0,0", "3,3", "")
            Premi(F.Main.RibbonButtonSalva)
            F.Main.NuovoLavoroSub(True)
            F.Main.GetType().GetMethod("ApriFileRecente", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.Main, {file})
            Assert.Equal(n + 1, var_global.getActiveDocument().GetEntDisPianta().GetCount())
            ' autosave writes the backup beside the job
            Dim bak = IO.Path.ChangeExtension(file, AppReferences.AppStartup.backupExtens)
            IO.File.Delete(bak)
            F.Main.GetType().GetMethod("SalvaLavoroAuto", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.Main, Nothing)
            Assert.True(IO.File.Exists(bak))
            t.Dispose()
        End Sub

        <Fact>
        Public Sub LanguageButtonsChangeTheCaptionsAndBack()
            Dim t = Rispondi(DialogResult.OK, Letti)
            Dim lingue = F.Main.RibbonButtonLingua.DropDownItems.Cast(Of RibbonItem)().ToList()
            Assert.True(lingue.Count >= 2)
            Dim testi As New List(Of String)
            For Each b In lingue.Concat({lingue(0)})
                Premi(b)
                testi.Add(F.Main.RibbonButtonGestLayer.Text & "|" & MsgLoaderImp.GetMsg(2027))
            Next
            t.Dispose()
            Assert.Equal(testi(0), testi(testi.Count - 1))
            Assert.True(testi.Distinct().Count() >= 2, String.Join(" / ", testi))
        End Sub

        <Fact>
        Public Sub LayerButtonsActOnTheSelectedEntitysLayer()
            Dim doc = var_global.getActiveDocument()
            F.Digita("linea", "0,0", "2,1", "")
            Dim ents = doc.GetEntDisPianta()
            Dim l = ents.EntDisPiantaByIndex(ents.GetCount())
            Dim lay = doc.GetLayers()
            If Not lay.LayerExists("jrito") Then lay.AddNewLayer("jrito")
            F.Main.PopolaListaLayer()
            Dim i = lay.LayerIndexByName("jrito")
            lay.SetActiveLayerIndex(i)
            Premi(F.Main.RibbonButtonLayerSpostaSu)
            l.Sel = True
            F.Digita(MsgLoaderImp.GetMsg(601))
            Assert.Equal(i, CInt(l.Layer))
            Assert.False(l.Sel)
            ' isolate, lock and hide the layer of the selected line
            For Each b In {F.Main.RibbonButtonLayerIsola, F.Main.RibbonButtonLayerBlocca, F.Main.RibbonButtonLayerSpegni}
                Premi(b)
                l.Sel = True
                F.Digita(MsgLoaderImp.GetMsg(601))
                If b Is F.Main.RibbonButtonLayerIsola Then Assert.Equal({False, True}, {lay.LayerByIndex(1).Visibile, lay.LayerByIndex(i).Visibile})
            Next
            Assert.Equal({False, True}, {lay.LayerByIndex(i).Visibile, lay.LayerByIndex(i).Bloccato})
            ' with nothing selected the command says so and stays at its selection step
            Letti.Clear()
            Using Rispondi(DialogResult.OK, Letti)
                Premi(F.Main.RibbonButtonLayerBlocca)
                F.Digita(MsgLoaderImp.GetMsg(601))
            End Using
            Assert.Equal({MsgLoaderImp.GetMsg(1416)}, Letti)
            Assert.Equal(1S, F.Main.CmdIS.VarCmdS)
            Premi(F.Main.RibbonButtonLayerOnTutti)
            Premi(F.Main.RibbonButtonLayerSblTutti)
            Assert.Equal({True, True, False}, {lay.LayerByIndex(1).Visibile, lay.LayerByIndex(i).Visibile, lay.LayerByIndex(i).Bloccato})
        End Sub

        <Fact>
        Public Sub MeasureButtonsShowDistanceAndArea()
            Dim t = Rispondi(DialogResult.OK, Letti)
            Letti.Clear()
            Premi(F.Main.RibbonButtonMisDist)
            F.Digita("0,0,0", "3,4,12")
            ' area: two vertices are refused, three give area and perimeter; the prompt returns to the first vertex
            Premi(F.Main.RibbonButtonMisArea)
            F.Digita("0,0", "4,0", "f", "4,3", "f")
            t.Dispose()
            Assert.Equal(3, Letti.Count)
            Assert.StartsWith(MsgLoaderImp.GetMsg(1552) & " 13.000" & vbCrLf & MsgLoaderImp.GetMsg(1553) & " 5.000", Letti(0))
            Assert.Equal(MsgLoaderImp.GetMsg(1061), Letti(1))
            Assert.Equal(MsgLoaderImp.GetMsg(342) & ": 6.000" & vbCrLf & MsgLoaderImp.GetMsg(639) & " 12.000", Letti(2))
            Assert.Equal(MsgLoaderImp.GetMsg(1221), F.Main.LblIstruz.Text)
        End Sub

        ' Geodetic elements list the GPS base of an imported survey (looked up as a station) and its rovers.
        <Fact>
        Public Sub GeodeticElementsListTheImportedGpsBaseAndRover()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jrito_geo.cba")
            IO.File.WriteAllLines(file, {"CUBEA;4.2", "B;JGB;45.0;9.0;120;1.5;500000;4983000;70", "R;JGR;45.0001;9.0001;121;2;500008;4983011;71"})
            CubeAImporter_v4_2.ImportaCubeA(file)
            Dim righe As New List(Of String)
            Using Guida(Of frm_ElementiGeodesia)(Sub(fo)
                                                     For i = 0 To fo.DataGridViewGeografiche.Rows.Count - 1
                                                         righe.Add(fo.DataGridViewGeografiche.Rows(i).Cells(1).Value & " " & fo.DataGridViewGeografiche.Rows(i).Cells(4).Value)
                                                     Next
                                                     fo.Close()
                                                 End Sub)
                Premi(F.Main.RibbonButtonGeo)
            End Using
            Assert.Contains("JGB 120.000", righe)
            Assert.Contains("JGR 121.000", righe)
        End Sub

        ' A total-station book (of the type the book import gives) is drawn by the book schema and opened
        ' again by the job's book button.
        <Fact>
        Public Sub TotalStationBookDrawsItsSchemaAndOpensFromTheJob()
            Dim d = var_global.getActiveDocument()
            Dim sur = d.GetFieldbook().AddNewSurvey("jtps")
            sur.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.nessuna
            d.GetPuntiTopo().AddNewPoint("JS1").AddFixedCoords(True, New CubeDoc.Types.co3d(0, 0, 0))
            d.GetPuntiTopo().AddNewPoint("JM1").AddFixedCoords(True, New CubeDoc.Types.co3d(10, 0, 0))
            sur.AddNewTPStation("JS1").AddNewTPSMeasure("JM1")
            F.Main.CostruisceLineeLibretto()
            Assert.Contains(F.Main.mSchemaLibretto.LineeSchemaLibrettoTPS, Function(l) l.Punto1 = "JS1" AndAlso l.Punto2 = "JM1")
            Letti.Clear()
            frm_selezionaLibretto.lastSelectedSurveyName = ""
            Using r = Rispondi(DialogResult.OK, Letti), g = Guida(Of frm_leggeFileLibretto)(Sub(fo) fo.DialogResult = DialogResult.Cancel)
                Premi(F.Main.RibbonButtonVedilibretto)
            End Using
            Assert.Empty(Letti)
            Assert.Equal("jtps", frm_selezionaLibretto.lastSelectedSurveyName)
        End Sub

        ' The erase button's first prompt comes from the catalogue.
        <Fact>
        Public Sub EraseButtonAsksForTheEntitiesToDelete()
            Premi(F.Main.RibbonButtonCanc)
            Dim prompt = F.Main.LblIstruz.Text
            Rito_ResettaComandi.ResettaComandi()
            Assert.Equal(MsgLoaderImp.GetMsg(1149), prompt)
            Assert.False(prompt.StartsWith("#"), prompt)
        End Sub

        ' Fills the first open dialog of type T with fai, which also closes it.
        Private Shared Function Guida(Of T As Form)(fai As Action(Of T)) As Timer
            Dim tm As New Timer With {.Interval = 300}
            AddHandler tm.Tick, Sub()
                                    Dim fo = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                    If fo IsNot Nothing Then fai(fo)
                                End Sub
            tm.Start()
            Return tm
        End Function

        ' Settings (command 14 from the orb menu): OK applies the zoom factor, Cancel leaves it;
        ' the units dialog applies the distance unit.
        <Fact>
        Public Sub SettingsAndUnitsDialogsApplyOnOkOnly()
            For Each r In {DialogResult.OK, DialogResult.Cancel}
                Using Guida(Of frmImpostazioni)(Sub(fo)
                                                    fo.txtFattZoom.Text = If(r = DialogResult.OK, "3", "7")
                                                    fo.DialogResult = r
                                                End Sub)
                    Premi(F.Main.RibbonOrbMenuItemImpostazioni)
                End Using
                Assert.Equal(3S, F.Main.FattZoom)
                Assert.Equal(3.0, CDbl(CubeOffice.My.MySettings.Default.FattZoom))
            Next
            For Each u In {"cm", "m"}
                Using Guida(Of FrmUnitàMisure)(Sub(fo)
                                                   fo.ListUniMis.Text = u
                                                   fo.DialogResult = DialogResult.OK
                                               End Sub)
                    Premi(F.Main.RibbonButtonUnitàMisura)
                End Using
                Assert.Equal(u, AppShared.ModUniMeasure.UnitDistSymb)
                Assert.Equal(If(u = "cm", 100.0, 1.0), AppShared.ModUniMeasure.UniMisDist)
            Next
        End Sub

        ' Recent jobs: a listed job swaps with the first, a new one pushes the list down; a missing
        ' recent job is reported and the open job stays.
        <Fact>
        Public Sub RecentJobsListAndMissingRecentFile()
            Dim st = CubeOffice.My.MySettings.Default
            Dim chiama = Sub(nome As String, args() As Object) F.Main.GetType().GetMethod(nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.Main, args)
            Dim aperto = var_global.FileThpAperto
            st.LavRec1 = "A" : st.LavRec2 = "B" : st.LavRec3 = "C"
            ' The other slots are cleared: the settings saved by earlier runs may hold "D" in one of them.
            For i = 4 To 15 : st("LavRec" & i) = "" : Next
            var_global.FileThpAperto = "C"
            chiama("AggiornaLavoriRecenti", Nothing)
            Assert.Equal({"C", "B", "A"}, {st.LavRec1, st.LavRec2, st.LavRec3})
            var_global.FileThpAperto = "D"
            chiama("AggiornaLavoriRecenti", Nothing)
            Assert.Equal({"D", "C", "B", "A"}, {st.LavRec1, st.LavRec2, st.LavRec3, st.LavRec4})
            var_global.FileThpAperto = aperto
            Dim n = var_global.getActiveDocument().GetEntDisPianta().GetCount()
            Letti.Clear()
            Using Rispondi(DialogResult.OK, Letti)
                chiama("ApriFileRecente", {"/nonexistent/x.job"})
            End Using
            Assert.Equal({MsgLoaderImp.GetMsg(1992)}, Letti)
            Assert.Equal(n, var_global.getActiveDocument().GetEntDisPianta().GetCount())
        End Sub

        <Fact>
        Public Sub ClosingAnUnsavedJobAsksAndNoKeepsTheWindow()
            F.Digita("linea", "0,0", "1,1", "")
            Assert.False(var_global.Salvato)
            Dim t = Rispondi(DialogResult.No, Letti)
            F.Main.Close()
            Application.DoEvents()
            t.Dispose()
            Assert.False(F.Main.IsDisposed)
            Assert.True(F.Main.Visible)
        End Sub

        ' A label width typed with decimals is read as a number and the command line goes back to its prompt.
        <Fact>
        Public Sub LabelWidthWithDecimalsIsRead()
            Dim w = F.Main.PtDimEtic
            F.Digita("strwidth", "12.4")
            Assert.Equal(12S, F.Main.PtDimEtic)
            Assert.Equal("", F.Main.CmdIS.VarCmdP)
            F.Digita("strwidth", CStr(w))
        End Sub

        ' One of the main window's drop-down lists of the layer bar, by its field name.
        Private Function Lista(n As String) As ComboBox
            Return CType(F.Main.GetType().GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F.Main), ComboBox)
        End Function

        ' A language switch renames the first entry (the layer's own value) of the colour and thickness lists in place.
        <Fact>
        Public Sub LanguageSwitchRenamesTheColourAndThicknessListsFirstEntry()
            Dim colori = lista("ListColor").Items.Count, spessori = lista("ListSpess").Items.Count
            Dim lingue = F.Main.RibbonButtonLingua.DropDownItems.Cast(Of RibbonItem)().ToList()
            Using Rispondi(DialogResult.OK, Letti)
                Premi(lingue(1))
                Dim testo = MsgLoaderImp.GetMsg(567), dopo = {lista("ListColor").Items.Count, lista("ListSpess").Items.Count}
                Dim primi = {CStr(lista("ListColor").Items(0)), CStr(lista("ListSpess").Items(0))}
                Premi(lingue(0))
                Assert.Equal({colori, spessori}, dopo)
                Assert.Equal(testo, primi(0))
                Assert.StartsWith(testo & ": ", primi(1))
            End Using
        End Sub

        ' A line type chosen in the layer bar stays chosen when another layer is made active there.
        <Fact>
        Public Sub LineTypeChosenStaysWhenTheLayerChanges()
            Dim doc = var_global.getActiveDocument(), lay = doc.GetLayers()
            If Not lay.LayerExists("jlinea") Then lay.AddNewLayer("jlinea")
            F.Main.PopolaListaLayer()
            Dim tipo = doc.GetLineTable().LineTypeByIndex(1).Tipo
            lista("ListLine").SelectedIndex = 2
            Assert.Equal(tipo, var_global.ImpostDis(2))
            Dim layer = lista("ListLayer"), prima = layer.SelectedIndex
            layer.SelectedIndex = If(layer.Text = "jlinea", 0, layer.Items.IndexOf("jlinea"))
            Dim scelta = {CInt(var_global.ImpostDis(2)), lista("ListLine").SelectedIndex}
            layer.SelectedIndex = prima
            lista("ListLine").SelectedIndex = 0
            Assert.Equal({CInt(tipo), 2}, scelta)
        End Sub

    End Class

End Namespace

Imports Xunit
Imports CubeOffice
Imports CubeDoc.Types
Imports RefSystemDatum

Namespace Jobs

    <Collection("rito"), Trait("Category", "Rito")>
    Public Class DialogJobTests
        Private ReadOnly F As RitoFixture

        Public Sub New(f As RitoFixture)
            Me.F = f
        End Sub

        ' Types comando; once the job shows its modal form T, runs azione on it and closes it.
        Private Sub ConDialogo(Of T As Form)(comando As String, azione As Action(Of T))
            ConDialogo(Of T)(Sub() F.Digita(comando), azione)
        End Sub

        Private Sub ConDialogo(Of T As Form)(avvia As Action, azione As Action(Of T))
            Dim errore As Exception = Nothing, visto = False
            Dim tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick, Sub()
                                    Dim frm = Application.OpenForms.OfType(Of T).FirstOrDefault()
                                    If frm Is Nothing OrElse Not frm.Visible Then Return
                                    tm.Stop() : visto = True
                                    Try
                                        azione(frm)
                                    Catch ex As Exception
                                        errore = ex
                                    End Try
                                    If Not frm.IsDisposed AndAlso frm.Visible Then frm.Close()
                                End Sub
            tm.Start()
            avvia()
            tm.Dispose()
            Assert.True(visto, "no " & GetType(T).Name & " opened")
            If errore IsNot Nothing Then Throw New Exception(errore.Message, errore)
        End Sub

        ' The link variant only says it needs a dedicated key. The manager variant opens the activation
        ' dialog: OK with the fields empty names the licensee as invalid; with the fields filled, the
        ' purchase code is refused by the licence library, and the dialog stays open.
        <Fact>
        Public Sub ActivationMenuItemIsRefused()
            Dim orb = Sub() F.Main.GetType().GetMethod("RibbonOrbMenuAttivazione_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.Main, {Nothing, EventArgs.Empty})
            Assert.Equal({AppShared.MsgLoader.GetMsg(1378)}, Messaggi(orb))
            Dim testi As New List(Of String), aperto = False
            Dim tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick, Sub()
                                    Dim frm = Application.OpenForms.OfType(Of Cube_mgr_activation).FirstOrDefault()
                                    If frm Is Nothing OrElse Not frm.Visible Then Return
                                    tm.Stop()
                                    frm.tbLicenseeName.Text = ""
                                    testi = Messaggi(Sub() frm.btnOk.PerformClick())
                                    frm.tbLicenseeName.Text = "Mario Rossi" : frm.tbLicenseeCity.Text = "Roma"
                                    frm.tbUserCountry.Text = "IT" : frm.tbUserEmail.Text = "m.rossi@example.com"
                                    frm.rbIHaveAPCode.Checked = True : frm.tbPCode.Text = "1234"
                                    testi.AddRange(Messaggi(Sub() frm.btnOk.PerformClick()))
                                    aperto = frm.Visible
                                    frm.Close()
                                End Sub
            CubeDoc.ModuleAppID.appID = CubeDoc.ModuleAppID.appIDEnum._cubemgr_
            Try
                tm.Start()
                orb()
            Finally
                tm.Dispose()
                CubeDoc.ModuleAppID.appID = CubeDoc.ModuleAppID.appIDEnum._cubelink_
            End Try
            Assert.True(aperto)
            Assert.Equal({AppShared.MsgLoader.GetMsg(68519), AppShared.MsgLoader.GetMsg(68523)}, testi)
        End Sub

        ' About (infosu) shows the splash with its version; a click closes it.
        <Fact>
        Public Sub InfosuShowsTheSplashUntilClicked()
            ConDialogo(Of frm_splash)(AppShared.MsgLoader.GetMsg(5),
                Sub(frm)
                    Assert.Equal(String.Format(CubeOfficeAppCore.MsgLoaderImp.GetMsg(69001), CubeOfficeAppCore.VersionCheck.getVersion()), frm.lbl_ver.Text)
                    frm.GetType().GetMethod("frm_splash_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {frm.lbl_ver, EventArgs.Empty})
                    Assert.True(frm.IsDisposed)
                End Sub)
        End Sub

        ' From the field book (2032): the chosen book's total-station measures are computed again
        ' from its station, a job point, and their points put in the job; the survey itself is kept.
        <Fact>
        Public Sub FromFieldbookFormsTheBookAndItsPoints()
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            Dim fb = d.GetFieldbook()
            Dim sur = fb.AddNewSurvey("tps")
            sur.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GPS
            d.GetPuntiTopo().AddNewPoint("FBS").AddFixedCoords(True, New CubeDoc.Types.co3d(100, 200, 50))
            Dim m = sur.AddNewTPStation("FBS").AddNewTPSMeasure("FB1")
            m.LOcalcolo = 100 : m.LVcalcolo = 100 : m.DTcalcolo = 10
            Dim libretti = fb.GetSurveyCount()
            Dim ok = Sub(frm As Form) CType(GetType(CubeOfficeAppCore.Dialogo).GetField("BtnOK", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), Button).PerformClick()
            ' With other books of the same type in the job (the other tests' GPS surveys), this one is chosen.
            Dim sceglie As New Timer With {.Interval = 100}
            AddHandler sceglie.Tick, Sub()
                                         Dim s = Application.OpenForms.OfType(Of CubeOfficeAppCore.frm_selezionaLibretto)().FirstOrDefault()
                                         If s Is Nothing OrElse Not s.Visible Then Return
                                         sceglie.Stop()
                                         s.ListBoxLibretti.SelectedIndex = s.ListBoxLibretti.Items.Count - 1
                                         ok(s)
                                     End Sub
            sceglie.Start()
            Dim testi = Messaggi(Sub() ConDialogo(Of CubeOfficeAppCore.frm_TabellaPuntiComuni)(
                Sub() ConDialogo(Of CubeOfficeAppCore.frm_leggeFileLibretto)(AppShared.MsgLoader.GetMsg(2032), ok), ok))
            sceglie.Dispose()
            Assert.Empty(testi)
            Assert.Equal(libretti, fb.GetSurveyCount())
            Dim pts = d.GetPuntiTopo()
            Dim p = Enumerable.Range(1, pts.GetCount()).Select(Function(i) pts.PointByIndex(i)).Single(Function(x) x.Nome = "FB1")
            Assert.Equal(110.0, p.Pos.x, 4)
            Assert.Equal(200.0, p.Pos.y, 4)
            Assert.Equal(50.0, p.Pos.z, 4)
            Assert.Equal(1, sur.GetTPSStationCount())
        End Sub

        ' Three points named prefix 1, 2, 3 at (0,0), (10,0) and (0,10), made where the job lacks them.
        Private Shared Sub PuntiRoto(prefisso As String)
            Dim punti = CubeOfficeAppCore.var_global.getActiveDocument().GetPuntiTopo()
            For Each n In {prefisso & "1", prefisso & "2", prefisso & "3"}
                If punti.PointByName(n) Is Nothing Then punti.AddNewPoint(n).AddFixedCoords(True, New CubeDoc.Types.co3d(If(n = prefisso & "2", 10, 0), If(n = prefisso & "3", 10, 0), 0))
            Next
        End Sub

        ' Roto-translation (affine, +5 +7) of the points whose names start with prefisso; prima runs on
        ' the dialog just before its OK.
        Private Sub RotoAffine(prefisso As String, Optional prima As Action(Of CubeOfficeAppCore.Frm_RotoTraslazione) = Nothing)
            ConDialogo(Of CubeOfficeAppCore.Frm_RotoTraslazione)(AppShared.MsgLoader.GetMsg(2544),
                Sub(frm)
                    frm.cmb_listaRoto.SelectedIndex = 2
                    For Each r As DataGridViewRow In frm.DataGridViewPunti.Rows
                        If CStr(r.Cells(1).Value).StartsWith(prefisso) Then
                            r.Cells(0).Value = True
                            r.Cells(5).Value = (CDbl(r.Cells(2).Value) + 5).ToString()
                            r.Cells(6).Value = (CDbl(r.Cells(3).Value) + 7).ToString()
                        End If
                    Next
                    If prima IsNot Nothing Then prima(frm)
                    CType(GetType(CubeOfficeAppCore.Dialogo).GetField("BtnOK", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), Button).PerformClick()
                End Sub)
        End Sub

        ' Roto-translation (affine, +5 +7) of three points with a raster in the job; raster is run on
        ' the raster dialog, which lists the job's raster.
        Private Function RotoConRaster(raster As Action(Of frm_selezionaRaster)) As List(Of String)
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "rtraster.png")
            Using b As New Bitmap(4, 4) : b.Save(file, Imaging.ImageFormat.Png) : End Using
            Dim ras = d.GetEntRaster()
            ras.DeleteAllEntRasterAfterIndex(0)
            Dim img = ras.AddNewEntRaster()
            img.FileRaster = file : img.Bmp = New Bitmap(file)
            PuntiRoto("RT")
            Dim righe As New List(Of String)
            ConDialogo(Of frm_selezionaRaster)(
                Sub() RotoAffine("RT"),
                Sub(frm)
                    For Each r As DataGridViewRow In frm.DataGridViewRaster.Rows
                        righe.Add(CStr(r.Cells(1).Value))
                    Next
                    raster(frm)
                End Sub)
            Return righe
        End Function

        ' The raster chosen comes back with its undo record (15: index, origin ... file as it was);
        ' the points move.
        <Fact>
        Public Sub RotoTraslazioneHandsBackTheChosenRaster()
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            Dim x0 = d.GetPuntiTopo().PointByName("RT1")?.Pos.x
            Dim undo = GetType(CubeOfficeAppCore.undo)
            Dim azioni = Function() CInt(undo.GetField("NumeroAzioni", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing))
            Dim prima = azioni()
            Dim righe = RotoConRaster(Sub(frm) frm.btnAvanti.PerformClick())
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "rtraster.png")
            Assert.Equal({file}, righe)
            Assert.EndsWith("rtraster_cubemgr.png", d.GetEntRaster().EntRasterByIndex(1).FileRaster)
            Assert.Equal(If(x0, 0) + 5, d.GetPuntiTopo().PointByName("RT1").Pos.x, 4)
            Dim rec = Enumerable.Range(prima + 1, azioni() - prima).Select(Function(n) CStr(undo.GetMethod("FileAzione", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {n}))).
                Select(Function(f) New IO.BinaryReader(New IO.MemoryStream(IO.File.ReadAllBytes(f)))).Single(Function(r) r.ReadInt16() = 15)
            rec.ReadInt16()
            Assert.Equal(1, rec.ReadInt32())
            rec.ReadBytes(8 * 4 + 2 + 1 + 1 + 4)
            Assert.Equal(file, rec.ReadString())
        End Sub

        ' Cancelled in the raster dialog, the roto-translation stops: the points stay.
        <Fact>
        Public Sub RotoTraslazioneCancelledOnTheRasterLeavesThePoints()
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            Dim x0 = d.GetPuntiTopo().PointByName("RT1")?.Pos.x
            RotoConRaster(Sub(frm) frm.btnAnnulla.PerformClick())
            Assert.Equal(If(x0, 0), d.GetPuntiTopo().PointByName("RT1").Pos.x, 4)
        End Sub

        ' Reference grid: the limits picked (gridlimits), then its dialog with steps 50 x 25 and crosses
        ' and coordinates on every node: 3 x 3 nodes of four entities, the first named "parametratura".
        <Fact>
        Public Sub GridLimitsDrawsTheReferenceGrid()
            Dim ents = CubeOfficeAppCore.var_global.getActiveDocument().GetEntDisPianta()
            Dim prima = ents.GetCount()
            ConDialogo(Of CubeOfficeAppCore.frm_RefGrid)(Sub() F.Digita("gridlimits", "0,0", "100,50"),
                Sub(frm)
                    Dim campo = Function(n As String) GetType(CubeOfficeAppCore.frm_RefGrid).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
                    CType(campo("ListTipo"), ComboBox).SelectedIndex = 1
                    CType(campo("TxtPassoX"), TextBox).Text = "50"
                    CType(campo("TxtPassoY"), TextBox).Text = "25"
                    frm.DialogResult = DialogResult.OK
                End Sub)
            Assert.Equal(prima + 36, ents.GetCount())
            Assert.Equal("parametratura", ents.EntDisPiantaByIndex(prima + 1).StriNomi)
            Assert.Equal(100.0, CubeOfficeAppCore.var_global.ParamMaxX)
        End Sub

        ' Cutting window (finestrataglio) picked from corner to corner, its inside removed: the line across it
        ' keeps its two ends as two lines; undo (annulla) puts the whole line back.
        <Fact>
        Public Sub FinestraTaglioCutsTheLineAcrossItAndAnnullaRestoresIt()
            Dim ents = CubeOfficeAppCore.var_global.getActiveDocument().GetEntDisPianta()
            Dim snap = F.Main.SnapOggetto
            F.Main.SnapOggetto = False
            F.Digita("linea", "1995,2005", "2015,2005", "")
            Dim l = ents.EntDisPiantaByIndex(ents.GetCount()), n = ents.GetCount()
            ConDialogo(Of CubeOfficeAppCore.FinestraTaglio)(Sub() F.Digita("finestrataglio", "2000,2000", "2010,2010"),
                Sub(frm)
                    CType(GetType(CubeOfficeAppCore.FinestraTaglio).GetField("OpInterni", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), RadioButton).Checked = True
                    frm.DialogResult = DialogResult.OK
                End Sub)
            F.Main.SnapOggetto = snap
            Assert.Equal(2000.0, l.VertexCoords(2).x, 6)
            Assert.Equal(2010.0, ents.EntDisPiantaByIndex(n + 1).VertexCoords(1).x, 6)
            F.Digita("annulla")
            Assert.Equal(n, ents.GetCount())
            Assert.Equal(2015.0, l.VertexCoords(2).x, 6)
        End Sub

        ' nuovoprofilo draws the typed table as a polyline; profiloesistente on it (selected) writes the
        ' edited height back, and annulla takes that edit back.
        <Fact>
        Public Sub ProfiloNuovoThenEsistenteWithUndo()
            Dim ents = CubeOfficeAppCore.var_global.getActiveDocument().GetEntDisPianta()
            Dim campo = Function(frm As Form, nome As String, t As Type) t.GetField(nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
            Dim ok = Sub(frm As Form) CType(campo(frm, "BtnOK", GetType(CubeOfficeAppCore.Dialogo)), Button).PerformClick()
            Dim n = ents.GetCount()
            ConDialogo(Of CubeOfficeAppCore.frm_GestioneProfilo)("nuovoprofilo",
                Sub(frm)
                    Dim g = CType(campo(frm, "Tabella", frm.GetType()), DataGridView)
                    g.Rows.Add("0", "10") : g.Rows.Add("5", "12")
                    ok(frm)
                End Sub)
            Assert.Equal(n + 1, ents.GetCount())
            Dim p = ents.EntDisPiantaByIndex(n + 1)
            Assert.Equal(12.0, p.VertexCoords(2).y)
            ents.UnselectAll() : p.Sel = True
            ConDialogo(Of CubeOfficeAppCore.frm_GestioneProfilo)("profiloesistente",
                Sub(frm)
                    CType(campo(frm, "Tabella", frm.GetType()), DataGridView).Rows(1).Cells(1).Value = "20"
                    ok(frm)
                End Sub)
            Assert.Equal(20.0, p.VertexCoords(2).y)
            F.Digita("annulla")
            Assert.Equal(12.0, p.VertexCoords(2).y)
            ' With no polyline selected it says so and does not open.
            ents.UnselectAll()
            Assert.Equal({AppShared.MsgLoader.GetMsg(1677)}, Messaggi(Sub() F.Digita("profiloesistente")))
            Assert.Empty(Application.OpenForms.OfType(Of CubeOfficeAppCore.frm_GestioneProfilo)())
        End Sub

        ' The point table (its button's command) takes a typed elevation into the point; annulla puts it back.
        <Fact>
        Public Sub PointTableEditsTheElevationWithUndo()
            Dim p = CubeOfficeAppCore.var_global.getActiveDocument().GetPuntiTopo().AddNewPoint("TC1")
            p.AddFixedCoords(True, New CubeDoc.Types.co3d(1, 2, 3))
            F.Digita(AppShared.MsgLoader.GetMsg(2786))
            Try
                Dim g = F.Main.mTablePointView.Controls.OfType(Of DataGridView)().Single()
                g.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "TC1").Cells(3).Value = "7.25"
                Assert.Equal(7.25, p.Pos.z)
                F.Digita("annulla")
                Assert.Equal(3.0, p.Pos.z)
            Finally
                F.Digita(AppShared.MsgLoader.GetMsg(2786))
            End Try
            Assert.False(F.Main.mTablePointView.Visible)
        End Sub

        ' The language buttons switch the messages, keep the choice in the settings file and say so.
        <Fact>
        Public Sub LanguageButtonSwitchesAndKeepsTheLanguage()
            Dim clic = Sub(n As String) F.Main.GetType().GetMethod("RibbonButton" & n & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.Main, {Nothing, EventArgs.Empty})
            Dim prima = LanguageSettings.GetActiveLanguageID()
            Try
                Dim testi = Messaggi(Sub() clic("Inglese"))
                Assert.Equal(AppShared.LanguageIDs.LanguageID.eng, LanguageSettings.GetActiveLanguageID())
                Assert.Equal("Information", AppShared.MsgLoader.GetMsg(1379))
                Assert.Equal({AppShared.MsgLoader.GetMsg(2027)}, testi)
            Finally
                Messaggi(Sub() clic(If(prima = AppShared.LanguageIDs.LanguageID.por, "Portuguese", If(prima = AppShared.LanguageIDs.LanguageID.eng, "Inglese", "Italiano"))))
            End Try
            Assert.Equal(prima, LanguageSettings.GetActiveLanguageID())
        End Sub

        ' GPS baselines in the field book and plane points of the same names, the plane ones made from
        ' the GPS ones through known Helmert parameters: the dialog computes those parameters back,
        ' by Helmert and by Molodensky.
        <Fact>
        Public Sub Calcolo7ParametriComputesKnownHelmertParameters()
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            Dim rs = d.GetRefSys()
            Dim st = d.GetFieldbook().AddNewSurvey("gps").AddNewGPSStation("base")
            Const Tx = 120.0, Ty = -45.0, Tz = 30.0, Rx = 0.000002, Ry = -0.000003, Rz = 0.000004, Sc = 1.000005
            Dim geo = {({44.0, 8.0, 100.0}), ({45.5, 11.0, 250.0}), ({46.5, 9.0, 900.0}), ({43.5, 10.5, 20.0}), ({45.0, 7.0, 1500.0})}
            For i = 0 To geo.Length - 1
                Dim g = geo(i), x, y, z As Double
                st.AddNewGPSBaseline("P" & i).SetGeogDegAtGround(g(0), g(1), g(2))
                Geodesia.Da_Geografiche_a_Geocentriche(g(0) * Math.PI / 180, g(1) * Math.PI / 180, g(2), x, y, z, Geodesia.AsseMaggioreWGS84, Geodesia.Ecc2WGS84)
                Dim xl = x * Sc - z * Ry + y * Rz + Tx, yl = y * Sc + z * Rx - x * Rz + Ty, zl = z * Sc - y * Rx + x * Ry + Tz
                Dim llh As co3g, grid As co3d
                Geodesia.Da_Geocentriche_a_Geografiche(xl, yl, zl, llh.Lat, llh.Lon, llh.Alt, Geodesia.Ecc2WGS84, Geodesia.AsseMinoreWGS84, Geodesia.AsseMaggioreWGS84)
                llh.Lat *= 180 / Math.PI : llh.Lon *= 180 / Math.PI
                rs.ConvertGPSLLHToGrid(llh, grid, True)
                Dim p = d.GetPuntiTopo().AddNewPoint("P" & i)
                p.AddFixedCoords(True, New co3d(grid.x, grid.y, llh.Alt))
            Next
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    Assert.Equal(5, frm.ContaLinee)
                    frm.btn_Helmert.PerformClick()
                    Assert.Equal(Tx, CDbl(frm.txt_Tx.Text), 2)
                    Assert.Equal(Tz, CDbl(frm.txt_Tz.Text), 2)
                    Assert.Equal(Rz * 180 / Math.PI * 3600, CDbl(frm.txt_Rz.Text), 3)
                    Assert.Equal(5.0, CDbl(frm.txt_FattoreScala.Text), 3)
                    Assert.Equal(0.0, CDbl(frm.DataGridViewPunti.Rows(2).Cells(8).Value), 3)
                    Assert.True(frm.btn_creaSistema.Enabled)
                    frm.btn_Molodensky.PerformClick()
                    Assert.Equal(Ty, CDbl(frm.txt_Ty.Text), 1)
                    Assert.Equal(Ry * 180 / Math.PI * 3600, CDbl(frm.txt_Ry.Text), 3)
                    Assert.Equal(5.0, CDbl(frm.txt_FattoreScala.Text), 2)
                    ' "Create system" saves the parameters as a new system of the user's.
                    Dim file = RefSysDatumDB.FileSistemiUtente()
                    Dim righe = If(IO.File.Exists(file), IO.File.ReadAllLines(file), Nothing)
                    Try
                        ConDialogo(Of Frm_AggiungeSistema)(Sub() frm.btn_creaSistema.PerformClick(),
                            Sub(f)
                                f.txt_NuovoPaese.Text = "Prova" : f.txt_nuovaProiezione.Text = "UTM" : f.txt_nuovoDatum.Text = "Locale"
                                CType(GetType(Frm_AggiungeSistema).GetField("_btn_OK", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Button).PerformClick()
                            End Sub)
                        Dim nuovo = RefSysDatumDB.SystemList.Single(Function(x) x.NomePaese = "Prova")
                        Assert.Equal(Ty, nuovo.DatumR.Ty, 1)
                        Assert.Equal(5.0, nuovo.DatumR.Fs_ppm, 2)
                    Finally
                        RefSysDatumDB.SystemList.RemoveAll(Function(x) x.NomePaese = "Prova")
                        If righe Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllLines(file, righe)
                    End Try
                End Sub)
        End Sub

        ' Fewer than three ticked pairs: the calculation says so and leaves the parameters shown.
        <Fact>
        Public Sub Calcolo7ParametriWantsThreePairs()
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    For Each r As DataGridViewRow In frm.DataGridViewPunti.Rows
                        r.Cells(0).Value = r.Index < 2
                    Next
                    Dim tx = frm.txt_Tx.Text
                    Assert.Equal({AppShared.MsgLoader.GetMsg(80008)}, Messaggi(Sub() frm.btn_Helmert.PerformClick()))
                    Assert.Equal(tx, frm.txt_Tx.Text)
                    Assert.False(frm.btn_creaSistema.Enabled)
                End Sub)
        End Sub

        ' The false origin fits grid = affine(lat, lon) to the ticked pairs (here exactly affine) and
        ' takes its value at their mean latitude and longitude rounded to the second.
        <Fact>
        Public Sub Calcolo7ParametriFalseOriginFromAffineFit()
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            Dim st = d.GetFieldbook().AddNewSurvey("fo").AddNewGPSStation("base")
            Dim geo = {({45.0, 9.0}), ({45.1, 9.0}), ({45.0, 9.2}), ({45.2, 9.1})}
            Dim griglia = Function(lat As Double, lon As Double) New CubeDoc.Types.co3d(1000 + 2000 * lat + 300 * lon, 5000 - 100 * lat + 1500 * lon, 0)
            For i = 0 To geo.Length - 1
                st.AddNewGPSBaseline("FO" & i).SetGeogDegAtGround(geo(i)(0), geo(i)(1), 0)
                d.GetPuntiTopo().AddNewPoint("FO" & i).AddFixedCoords(True, griglia(geo(i)(0), geo(i)(1)))
            Next
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    For Each r As DataGridViewRow In frm.DataGridViewPunti.Rows
                        r.Cells(0).Value = ("" & CStr(r.Cells(1).Value)).StartsWith("FO")
                    Next
                    frm.btn_impostaFalseOrigine.PerformClick()
                    Dim o = griglia(45 + 4.5 / 60, 9 + 4.5 / 60)
                    Assert.Equal(o.x, CDbl(frm.txt_FalsoEst.Text), 2)
                    Assert.Equal(o.y, CDbl(frm.txt_FalsoNord.Text), 2)
                End Sub)
        End Sub

        ' Pairs from files: the geographic file (degrees minutes seconds) starts the list, the grid
        ' file ticks and fills the rows of the same names; each file is chosen with its separator.
        <Fact>
        Public Sub Calcolo7ParametriLoadsPairsFromFiles()
            Dim geo = IO.Path.Combine(IO.Path.GetTempPath(), "c7geo.txt"), pia = IO.Path.Combine(IO.Path.GetTempPath(), "c7pia.txt")
            IO.File.WriteAllLines(geo, {"A;45 30 36 N;9 15 0 E;120.5", "B;45 31 0 N;9 16 0 E;130"})
            IO.File.WriteAllLines(pia, {"B;1000.25;2000.5;128", "X;1;2;3"})
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    CaricaFileC7(frm.btnSelFileGeografiche, geo, frm.btn_confermaPuntiRoto)
                    CaricaFileC7(frm.btnSelFileCartesiane, pia, frm.btn_confermaPuntiNoti)
                    Assert.Equal(2, frm.ContaLinee)
                    Assert.Equal(45.51, frm.PuntiCalcolo(0).Geografiche.Lat, 9)
                    Assert.Equal(9.25, frm.PuntiCalcolo(0).Geografiche.Lon, 9)
                    Assert.False(CBool(frm.DataGridViewPunti.Rows(0).Cells(0).Value))
                    Assert.True(CBool(frm.DataGridViewPunti.Rows(1).Cells(0).Value))
                    Assert.Equal(1000.25, frm.PuntiCalcolo(1).Cartesiane.x)
                    Assert.Equal(128.0, frm.PuntiCalcolo(1).Cartesiane.z)
                End Sub)
        End Sub

        ' A raster named .jpeg gets the world file of its georeferenced copy, named .jgw.
        <Fact>
        Public Sub RotoTraslazioneWritesTheWorldFileOfAJpegRaster()
            Dim jpeg = IO.Path.Combine(IO.Path.GetTempPath(), "rtraster.jpeg")
            Dim jgw = IO.Path.Combine(IO.Path.GetTempPath(), "rtraster_cubemgr.jgw")
            If IO.File.Exists(jgw) Then IO.File.Delete(jgw)
            Dim testi = Messaggi(Sub() RotoConRaster(Sub(frm)
                                                         IO.File.Copy(IO.Path.Combine(IO.Path.GetTempPath(), "rtraster.png"), jpeg, True)
                                                         CubeOfficeAppCore.var_global.getActiveDocument().GetEntRaster().EntRasterByIndex(1).FileRaster = jpeg
                                                         frm.btnAvanti.PerformClick()
                                                     End Sub))
            Assert.Empty(testi)
            Assert.True(IO.File.Exists(jgw))
        End Sub

        ' Roto-translation into new points (suffix "_r"), with points already in the job: the new points take
        ' the symbol of the job's last point, as they take its other styling.
        <Fact>
        Public Sub RotoTraslazioneNewPointsTakeTheLastPointsSymbol()
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            d.GetEntRaster().DeleteAllEntRasterAfterIndex(0)
            PuntiRoto("RS")
            d.GetPuntiTopo().PointByName("RS3").Simbolo = 5
            RotoAffine("RS", Sub(frm) CType(GetType(CubeOfficeAppCore.Frm_RotoTraslazione).GetField("rdbNuovi", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), RadioButton).Checked = True)
            Dim p = d.GetPuntiTopo().PointByName("RS1_r")
            Assert.Equal(5.0, p.Pos.x, 4)
            Assert.Equal(5, CInt(p.Simbolo))
        End Sub

        ' Roto-translation (affine, +5 +7) of the drawing: a line on a layer other than the active one
        ' moves and stays on its own layer.
        <Fact>
        Public Sub RotoTraslazioneKeepsTheLayerOfTheDrawingElements()
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            d.GetEntRaster().DeleteAllEntRasterAfterIndex(0)
            PuntiRoto("RL")
            If Not d.GetLayers().LayerExists("rotostrato") Then d.GetLayers().AddNewLayer("rotostrato")
            Dim strato = CShort(d.GetLayers().LayerIndexByName("rotostrato"))
            Assert.NotEqual(strato, d.GetActiveLayerIndex())
            Dim l = d.GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.Linea)
            l.SetVertexCount(2, False)
            l.SetVertexCoords(1, 0, 0, 0) : l.SetVertexCoords(2, 20, 0, 0)
            l.Layer = strato
            RotoAffine("RL")
            Assert.Equal(5.0, l.VertexCoords(1).x, 4)
            Assert.Equal(7.0, l.VertexCoords(1).y, 4)
            Assert.Equal(strato, l.Layer)
        End Sub

        ' Loads a points file (";" separated) into the 7-parameter dialog: scegli opens the file form,
        ' conferma takes its points.
        Private Sub CaricaFileC7(scegli As Button, file As String, conferma As Button)
            ConDialogo(Of ArchPunti.frmImpFileTesto)(Sub() scegli.PerformClick(),
                Sub(f)
                    Dim campo = Function(n As String) GetType(ArchPunti.frmImpFileTesto).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                    CType(campo("txtFile"), TextBox).Text = file
                    CType(campo("cmbSeparatore"), ComboBox).SelectedIndex = 1
                    CType(f.AcceptButton, Button).PerformClick()
                End Sub)
            conferma.PerformClick()
        End Sub

        ' The Verto file gives latitude and longitude as dd.mmss; negative ones are south and west.
        <Fact>
        Public Sub Calcolo7ParametriReadsNegativeVertoCoordinates()
            Dim geo = IO.Path.Combine(IO.Path.GetTempPath(), "c7verto.txt")
            IO.File.WriteAllLines(geo, {"V1;-33.5212;-58.2248;5", "V2;45.3036;9.1500;10"})
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    frm.rdb_Verto.Checked = True
                    CaricaFileC7(frm.btnSelFileGeografiche, geo, frm.btn_confermaPuntiRoto)
                    Assert.Equal(2, frm.ContaLinee)
                    Assert.Equal(-33.87, frm.PuntiCalcolo(0).Geografiche.Lat, 6)
                    Assert.Equal(-58.38, frm.PuntiCalcolo(0).Geografiche.Lon, 6)
                    Assert.Equal(45.51, frm.PuntiCalcolo(1).Geografiche.Lat, 6)
                End Sub)
        End Sub

        ' Degrees minutes seconds: an S or W letter, or a minus sign, makes the value negative; without
        ' a letter the three numbers are read all the same; the symbol form follows the same rules.
        <Fact>
        Public Sub Calcolo7ParametriReadsHemispheresOfDegreesMinutesSeconds()
            Dim geo = IO.Path.Combine(IO.Path.GetTempPath(), "c7emisferi.txt")
            IO.File.WriteAllLines(geo, {"S1;33 52 12 S;58 22 48 W;5", "N1;45 30 36;9 15 0;120", "M1;-33 52 12;-58 22 48;5", "G1;33°52'12""S;58°22'48""W;5"}, Text.Encoding.Default)
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    CaricaFileC7(frm.btnSelFileGeografiche, geo, frm.btn_confermaPuntiRoto)
                    Assert.Equal(4, frm.ContaLinee)
                    For Each i In {0, 2, 3}
                        Assert.Equal(-33.87, frm.PuntiCalcolo(i).Geografiche.Lat, 6)
                        Assert.Equal(-58.38, frm.PuntiCalcolo(i).Geografiche.Lon, 6)
                    Next
                    Assert.Equal(45.51, frm.PuntiCalcolo(1).Geografiche.Lat, 6)
                    Assert.Equal(9.25, frm.PuntiCalcolo(1).Geografiche.Lon, 6)
                End Sub)
        End Sub

        ' A new job with GPS baselines and plane points of the same names, the plane ones made from the
        ' GPS ones through a shift of tx metres along the geocentric X axis, on the job's own system.
        Private Sub PuntiC7(tx As Double)
            Using Rispondi(DialogResult.No) : F.Main.NuovoLavoroSub(True) : End Using
            Dim d = CubeOfficeAppCore.var_global.getActiveDocument()
            Dim st = d.GetFieldbook().AddNewSurvey("c7").AddNewGPSStation("base")
            Dim geo = {({44.0, 8.0, 100.0}), ({45.5, 11.0, 250.0}), ({46.5, 9.0, 900.0}), ({43.5, 10.5, 20.0})}
            For i = 0 To geo.Length - 1
                Dim g = geo(i), x, y, z As Double, llh As co3g, grid As co3d
                st.AddNewGPSBaseline("Q" & i).SetGeogDegAtGround(g(0), g(1), g(2))
                Geodesia.Da_Geografiche_a_Geocentriche(g(0) * Math.PI / 180, g(1) * Math.PI / 180, g(2), x, y, z, Geodesia.AsseMaggioreWGS84, Geodesia.Ecc2WGS84)
                Geodesia.Da_Geocentriche_a_Geografiche(x + tx, y, z, llh.Lat, llh.Lon, llh.Alt, Geodesia.Ecc2WGS84, Geodesia.AsseMinoreWGS84, Geodesia.AsseMaggioreWGS84)
                llh.Lat *= 180 / Math.PI : llh.Lon *= 180 / Math.PI
                d.GetRefSys().ConvertGPSLLHToGrid(llh, grid, True)
                d.GetPuntiTopo().AddNewPoint("Q" & i).AddFixedCoords(True, New co3d(grid.x, grid.y, llh.Alt))
            Next
        End Sub

        ' With feet as the distance unit the calculation still works in metres: the translation is
        ' shown in feet and the residuals of exact pairs are nil.
        <Fact>
        Public Sub Calcolo7ParametriInFeet()
            PuntiC7(120)
            Dim unita = AppShared.ModUniMeasure.UniMisDist
            AppShared.ModUniMeasure.UniMisDist = AppShared.ModUniMeasure.FootInternational
            Try
                ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                    Sub(frm)
                        frm.btn_Helmert.PerformClick()
                        Assert.Equal(120 / 0.3048, CDbl(frm.txt_Tx.Text), 2)
                        Assert.Equal(0.0, CDbl(frm.DataGridViewPunti.Rows(2).Cells(10).Value), 3)
                    End Sub)
            Finally
                AppShared.ModUniMeasure.UniMisDist = unita
            End Try
        End Sub

        ' "Create system" offers the ellipsoid and the scale factor the parameters were computed for.
        <Fact>
        Public Sub Calcolo7ParametriCreatesTheSystemComputedFor()
            PuntiC7(0)
            Dim scala = 0.9999
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    frm.cmb_ellissoide.Text = "Internazionale 1924"
                    frm.btn_impostaFalseOrigine.PerformClick()
                    frm.txt_ModuloDeformazione.Text = scala.ToString()
                    frm.btn_Helmert.PerformClick()
                    Dim file = RefSysDatumDB.FileSistemiUtente()
                    Dim righe = If(IO.File.Exists(file), IO.File.ReadAllLines(file), Nothing)
                    Try
                        ConDialogo(Of Frm_AggiungeSistema)(Sub() frm.btn_creaSistema.PerformClick(),
                            Sub(f)
                                f.txt_NuovoPaese.Text = "ProvaC7" : f.txt_nuovaProiezione.Text = "UTM" : f.txt_nuovoDatum.Text = "Locale"
                                CType(GetType(Frm_AggiungeSistema).GetField("_btn_OK", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Button).PerformClick()
                            End Sub)
                        Dim nuovo = RefSysDatumDB.SystemList.Single(Function(x) x.NomePaese = "ProvaC7")
                        Assert.Equal("Internazionale 1924", nuovo.Ellissoide)
                        Assert.Equal(6378388.0, nuovo.DatumR.AsseA, 3)
                        Assert.Equal(scala, nuovo.ProiezioneR.FattoreScala, 9)
                    Finally
                        RefSysDatumDB.SystemList.RemoveAll(Function(x) x.NomePaese = "ProvaC7")
                        If righe Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllLines(file, righe)
                    End Try
                End Sub)
        End Sub

        ' A scale factor typed after the false origin is used for the calculation only: the job's
        ' system keeps its own.
        <Fact>
        Public Sub Calcolo7ParametriScaleFactorLeavesTheJobsSystem()
            PuntiC7(0)
            Dim rs = CubeOfficeAppCore.var_global.getActiveDocument().GetRefSys()
            Dim prima = rs.GetRefSysParams(True).gps_predef.ProiezioneR.FattoreScala
            ConDialogo(Of Frm_Calcolo7Parametri)(AppShared.MsgLoader.GetMsg(2542),
                Sub(frm)
                    frm.btn_impostaFalseOrigine.PerformClick()
                    frm.txt_ModuloDeformazione.Text = (prima + 0.0003).ToString()
                    frm.btn_Helmert.PerformClick()
                    Assert.True(frm.btn_creaSistema.Enabled)
                End Sub)
            Assert.Equal(prima, rs.GetRefSysParams(True).gps_predef.ProiezioneR.FattoreScala)
        End Sub

    End Class

End Namespace

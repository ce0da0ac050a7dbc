' Routes one line of user input, typed at the command line or sent by a toolbar or menu, either to
' a command that is already waiting for more input or to the action for a new command.
' InviaComando first lowercases the text and gives it to the pending command when the state in
' rito.CmdIS and rito says one is waiting. Otherwise it marks the job as changed, may rebuild some
' command names, asks ClsCmd whether the command is valid for the active window and enabled, and
' then runs the matching case. Many cases run at once, but many others only record a pending
' command name, a step number, a default option and a prompt. The next call finishes those through
' CompletaComando, so the order of calls between input events matters. Transparent commands save
' the current command state with StdToMem, and some restore it with MemToStd.
Imports System.Drawing.Drawing2D
Imports CubeCustomComponents
Imports Microsoft.Win32
Imports System.Math
Imports System.Net.Mail
Imports ThEditor
Imports Pregeo1060
Imports System.Data.OleDb
Imports LibrettoMisure
Imports GestioneDB
Imports AppShared
Imports CubeCustomComponents.SuperButton
Imports CubeOfficeAppCore
Imports CubeDoc
Imports AppSharedCS

''' <summary>
''' Has no fields of its own. Every change it makes goes to rito, rito.CmdIS, var_global,
''' My.Settings, or to LocalVarString and LocalVarInteger, which are not declared in this module.
''' </summary>
Module Rito_InviaComando

    ''' <summary>
    ''' StriCmd is either a command name or the answer to a step of the command in progress. When
    ''' ByPass is True, the pending-input checks are skipped and the text is always treated as a new
    ''' command, even while a string, grips or dynamic text is awaited.
    ''' </summary>
    Public Sub InviaComando(ByVal StriCmd As String, Optional ByVal ByPass As Boolean = False)
        Dim ActWnd As AppWindowIDs.ActiveWindowEnum
        ' The active window is read once. The validity check, printing, pan, zoom window and
        ' dynamic text branches all use this value, so a window change during a dialog opened
        ' below does not change which branch already ran.
        ActWnd = rito.getActiveWindow()
        Dim DocAct As CubeDocument = var_global.getActiveDocument()
        ' The document collections are fetched on every call, even for commands that don't use
        ' them. Layers is used by the visibility toggle, PuntiTopo by the nearest-points count
        ' check, and EntDisPianta by dynamic text and the entity count check.
        Dim Layers As CubeLayers = DocAct.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = DocAct.GetPuntiTopo()
        Dim EntDisPianta As CubeEntDisPianta = DocAct.GetEntDisPianta()
        ' r2s2d is passed to every CompletaComando call. The print branch also uses it to rescale,
        ' and the viewport-limit prompts read their current bounds from it.
        Dim r2s2d As CalcR2S2D = AppReferences.RitoIntf.GetR2S2D()
        ' The command line is emptied before anything else, so the text being handled is not left
        ' in the box when a branch exits early or opens a dialog.
        rito.RigaComando.Text = ""
        ' Local handle to rito.CmdIS. From its use here: VarCmdP is the pending command name,
        ' VarCmdS its step (0 means none), VarCmdOpDef the default option, CmdTrasp marks a
        ' transparent command, and IstruzMem keeps the prompt saved before a transparent command.
        Dim L_CmdIS = rito.CmdIS

        ' VarCmdP is compared with message texts and concatenated below. Setting it to an empty
        ' string first makes sure those comparisons and concatenations work on a real string.
        If IsNothing(L_CmdIS.VarCmdP) = True Then L_CmdIS.VarCmdP = ""

        'Reset impostazioni precedenti....
        StriCmd = StriCmd.ToLower


        'CompletaComando
        If Not (ByPass) Then
            ' Highest priority. When a string is awaited and a command is at step 1 or more, the
            ' raw text goes to CompletaComando without the validity check. Free text that happens
            ' to equal a command name is still taken as data, not as a new command.
            If rito.AspettaStringa = True And L_CmdIS.VarCmdS > 0 Then 'Aspetta stringa da tastiera
                ' The flag is cleared before the call, so it covers only one input.
                ' CompletaComando can set it again when its next step also needs text.
                rito.AspettaStringa = False
                CompletaComando(L_CmdIS, r2s2d, StriCmd)
                Exit Sub
            ElseIf L_CmdIS.VarCmdP = MsgLoaderImp.GetMsg(492) And L_CmdIS.VarCmdS = 4 AndAlso ActWnd = AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Then
                Cmd_dyntext.DisegnaTestoDinamico(StriCmd, EntDisPianta)
                Exit Sub
            ElseIf L_CmdIS.VarCmdP = "" And rito.TipoGrips > 0 Then
                rito.GripsDaTastiera(StriCmd)
                Exit Sub
            ElseIf L_CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2520) Then
                StringUtils.estrai(",", StriCmd)
                Dim x As Double = Val(StringUtils.StrEstr(0))
                Dim y As Double = Val(StringUtils.StrEstr(1))
                ' The point goes to Cmd_autobound.Run together with the command state.
                Cmd_autobound.Run(L_CmdIS, x, y)
                rito.LblIstruz.Text = ""
                ' VarCmdP is cleared so the next input is no longer caught by this branch. VarCmdS
                ' is not changed here.
                L_CmdIS.VarCmdP = ""
                Exit Sub
            End If
        End If

        ' Every input except these five names marks the job as unsaved, even view or settings
        ' commands. This check runs before the validity check, so text that turns out not to be a
        ' command also clears Salvato. The new-job command reads Salvato later in the same call.
        If (StriCmd <> ClsCmd.GetCmdName(493)) And (StriCmd <> ClsCmd.GetCmdName(4)) And (StriCmd <> ClsCmd.GetCmdName(494)) _
            And (StriCmd <> "nuovorilgps") And (StriCmd <> "aggwww") Then var_global.Salvato = False

        ' I comandi che non richiedono alcun lavoro aperto....
        Dim ClsCmdObj = New ClsCmd
        ' Only when no command is running are the listed names rewritten. The pending name VarCmdP
        ' is put in front of the message text with the same number. Example: VarCmdP "p1" and
        ' message text "m" give "p1m", and with VarCmdP empty the result is just "m". The
        ' rewritten string is what the validity check and the dispatch below see.
        Select Case L_CmdIS.VarCmdS

            Case 0  'Non è già in esecuzione un altro comando
                Select Case (StriCmd)
                    Case ClsCmd.GetCmdName(2363) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(2363)
                    Case ClsCmd.GetCmdName(496) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(496)
                    Case ClsCmd.GetCmdName(497) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(497)
                    Case ClsCmd.GetCmdName(498) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(498)
                    Case ClsCmd.GetCmdName(1228) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1228)
                    Case ClsCmd.GetCmdName(1230) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1230)
                    Case ClsCmd.GetCmdName(1229) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1229)
                    Case ClsCmd.GetCmdName(1231) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1231)
                    Case ClsCmd.GetCmdName(1067) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1067)
                    Case ClsCmd.GetCmdName(1188) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1188)
                    Case ClsCmd.GetCmdName(1187) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1187)
                    Case ClsCmd.GetCmdName(1615) : StriCmd = L_CmdIS.VarCmdP & MsgLoaderImp.GetMsg(1615)
                End Select
        End Select

        ' AndAlso means ComandoAttivo is not called for a command that is not valid in the active
        ' window. There is no Else, so input that fails either test is dropped without a message
        ' and leaves all state unchanged.
        If ClsCmdObj.ComandoValido(ActWnd, StriCmd) AndAlso ClsCmd.ComandoAttivo(StriCmd) Then
            ClsCmdObj = Nothing
            ' The first matching Case wins. A value listed in more than one Case only ever reaches
            ' the earliest. Names not listed here go to Case Else, where ClsCmd runs them or the
            ' input is taken as the answer to the pending step.
            Select Case (StriCmd)
                Case "risolvideo"

                    ' Sets a fixed 1280 x 720 window size and centres it on the primary screen.
                    rito.Width = 1280
                    rito.Height = 720
                    ' The centre offset is computed in Double and converted to the integer
                    ' position. Example: on a 1920 x 1080 screen, Left = 960 - 640 = 320 and Top =
                    ' 540 - 360 = 180.
                    rito.Left = (Screen.PrimaryScreen.Bounds.Width / 2 - 1280 / 2)
                    rito.Top = (Screen.PrimaryScreen.Bounds.Height / 2 - 720 / 2)

                Case "risolsnap"

                    ' Sets a fixed 1425 x 995 size without moving the window.
                    rito.Width = 1425
                    rito.Height = 995

                Case "stripfweb"
                    ' The setting takes whatever InputBox returns. Pressing Cancel returns an
                    ' empty string, which is then stored over the previous value.
                    My.Settings.StriPFWeb = InputBox("Stringa connessione Agenzia Entrate per ricerca monografie PF :", "Stringa connessione PF", "http://www1.agenziaentrate.gov.it/servizi/Monografie/risultato.php?")
                Case "sisterwww"
                    My.Settings.SisterWWW = InputBox("Stringa connesione a Sister (Agenzia Entrate)", "URL connessione Sister", "http://sister.agenziaentrate.gov.it/Main/index.jsp")
                ' Closes the main form. This name is also one of the five that do not clear
                ' Salvato above.
                Case ClsCmd.GetCmdName(4) : rito.Close()


                ' The step is raised by one before CompletaComando runs, so the completion routine
                ' sees the pending command one step further on. Example: step 1 becomes 2. The
                ' transparent flag is then cleared.
                Case ClsCmd.GetCmdName(601) : L_CmdIS.VarCmdS = L_CmdIS.VarCmdS + 1 : CompletaComando(L_CmdIS, r2s2d, StriCmd) : L_CmdIS.CmdTrasp = False 'Annulla
                ' This command and the next hand their own name to CompletaComando at the current
                ' step. They do not change VarCmdP or VarCmdS.
                Case ClsCmd.GetCmdName(1134) : CompletaComando(L_CmdIS, r2s2d, StriCmd) : L_CmdIS.CmdTrasp = False             'Consenti
                Case ClsCmd.GetCmdName(1141) : CompletaComando(L_CmdIS, r2s2d, StriCmd) : L_CmdIS.CmdTrasp = False             'Non consentire

                Case ClsCmd.GetCmdName(493)
                    ' Opens a job and passes the Yes option of AskToSaveJobOptions to ApriLavoro.
                    rito.ApriLavoro(rito.AskToSaveJobOptions.Yes)

                Case ClsCmd.GetCmdName(494)
                    ' With OrElse, the confirmation is asked only when the job is unsaved. Any
                    ' answer other than No, so Yes, goes on to create the new job.
                    If var_global.Salvato = True OrElse MessageBox.Show(MsgLoaderImp.GetMsg(501), MsgLoaderImp.GetMsg(207), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.No Then
                        rito.NuovoLavoro() 'Chiamata Sub vera e propria....
                    End If

                Case ClsCmd.GetCmdName(1079)
                    rito.SalvaLavoro(True, False) 'Chiamata Sub vera e propria....

                Case ClsCmd.GetCmdName(1999)
                    rito.SalvaLavoroConNome() 'Chiamata Sub vera e propria....

                Case ClsCmd.GetCmdName(2000)
                    rito.SalvaCopiaConNome() 'Chiamata Sub vera e propria....

                Case ClsCmd.GetCmdName(1086)
                    ' The import commands from here on run right away and clear CmdTrasp
                    ' afterwards, so a transparent state left by an earlier command does not stay
                    ' set.
                    rito.ImportaDXF() : L_CmdIS.CmdTrasp = False
                Case ClsCmd.GetCmdName(2004)
                    rito.ImportaCXF() : L_CmdIS.CmdTrasp = False
                Case ClsCmd.GetCmdName(108100)
                    rito.ImportPointCloud() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(1087)
                    ' The form gets the active window and is shown modally. It is closed and
                    ' disposed as soon as the dialog returns.
                    Dim FDxf = New frm_dxf(ActWnd)
                    FDxf.ShowDialog()
                    FDxf.Close()
                    FDxf.Dispose()

                Case ClsCmd.GetCmdName(945)
                    rito.ImportaLavoroPregeo() : L_CmdIS.CmdTrasp = False

                Case "marker"
                    rito.MarcaturaFileRinex() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2033)
                    rito.ImportaFileDat() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2034)
                    rito.CaricaUtilità("image") : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2035)
                    rito.CaricaUtilità("db") : L_CmdIS.CmdTrasp = False
                Case ClsCmd.GetCmdName(2683)
                    rito.CaricaUtilità("gridigm") : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2705)
                    rito.CaricaUtilità("geoide") : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2036)
                    rito.ControllaLibrettiPresenti() : L_CmdIS.CmdTrasp = False

                Case "pregeoexp"
                    rito.EsportaFilePregeo() : L_CmdIS.CmdTrasp = False
                ' Commands are reset and the selection is cleared before the contours are
                ' generated. Without this, a half-finished command or selection could remain when
                ' the generation starts.
                Case "prgcontout"
                    ResettaComandi()
                    rito.ResetSelezione()
                    rito.GeneraContorniPregeo()
                Case ClsCmd.GetCmdName(1083)
                    rito.ImportaFileASCII() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(1078)
                    rito.ImportaFileCubeA_v4_2() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(1081)
                    rito.ImportaFileRW5() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(1082)
                    rito.ImportaFileGeogis() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2024)
                    rito.EsportaFileGPS("cubeaout") : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2025)
                    rito.EsportaFileGPS("rw5out") : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2026)
                    rito.EsportaFileGPS("geogisout") : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2001)
                    rito.EsportaBitMap() : L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(1084)
                    ' Starts a multi-step command: its name becomes the pending command at step 1
                    ' with no default option. The next input is then handled by Case Else below
                    ' and given to CompletaComando. CmdTrasp is cleared once before and once after
                    ' the selection reset.
                    L_CmdIS.VarCmdP = StriCmd
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(433)
                    L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2028)
                    ' The exports and map-drawing commands below share one order: reset commands,
                    ' clear the selection, run the routine, then clear CmdTrasp.
                    ResettaComandi()
                    rito.ResetSelezione()
                    rito.CreaKMLGoogle()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2029)

                    ResettaComandi()
                    rito.ResetSelezione()
                    rito.CreaSHAPE()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2611)
                    ResettaComandi()
                    rito.ResetSelezione()
                    ' DisegnaRilievoSuMappa receives 1 here and 2 in the next case. Both cases
                    ' otherwise follow the same steps.
                    rito.DisegnaRilievoSuMappa(1)
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2612)
                    ResettaComandi()
                    rito.ResetSelezione()
                    rito.DisegnaRilievoSuMappa(2)
                    L_CmdIS.CmdTrasp = False
                    'rete Sister
                Case "sisterout"
                    ResettaComandi()
                    rito.ResetSelezione()
                    rito.ConnettiSister()
                    L_CmdIS.CmdTrasp = False
                    'firma digitale PDF
                Case "firmapdf"
                    ResettaComandi()
                    rito.ResetSelezione()
                    rito.FirmaDigitalePDF()
                    L_CmdIS.CmdTrasp = False
                    'empin
                Case "empin"
                    ResettaComandi()
                    rito.ImportaEMP()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2002)
                    ResettaComandi()
                    rito.ImportaRasterGIS()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2003)
                    ResettaComandi()
                    rito.ImportaFileShape()
                    L_CmdIS.CmdTrasp = False

                ' Printing is refused in the 3D view, and the 2D view opens the print dialog. Any other view
                ' does nothing.
                Case ClsCmd.GetCmdName(9)
                    ' Stampa.
                    If (ActWnd = AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(503), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    ElseIf (ActWnd = AppWindowIDs.ActiveWindowEnum.CAD_WINDOW) Then

                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(434)
                        L_CmdIS.CmdTrasp = False
                        rito.ResetSelezione()
                        ResettaComandi()
                        rito.TrovaMaxMin(ActWnd)
                        ' The plan extents are computed before the pixel scale factor is set from
                        ' the viewport end values and the drawing is redrawn. The print form
                        ' opened next then starts from the updated scale.
                        r2s2d.FattoreScalaPixel(r2s2d.vwpFinX, r2s2d.vwpFinY, True)
                        rito.RigeneraGrafica(False)

                        Dim Stampa As New frm_stampa(ActWnd)

                        ' The scale box is filled from the current plan scale. Example:
                        ' ScalaPianta 500 gives "1:500".
                        Stampa.ListScale.Text = "1:" & rito.ScalaPianta.ToString.Trim

                        Stampa.ShowDialog()

                        ' After the dialog, the form is closed and disposed only when the shared
                        ' keepAliveFrmStampa field is Nothing. Otherwise this instance is left
                        ' open and is not disposed here.
                        If IsNothing(frm_stampa.keepAliveFrmStampa) Then
                            Stampa.Close()
                            Stampa.Dispose()
                            Exit Sub
                        End If
                    End If

                Case ClsCmd.GetCmdName(14)
                    'Impostazione generali
                    L_CmdIS.CmdTrasp = False
                    ' Settings dialogs clear the transparent flag, the selection and any pending
                    ' command before opening.
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.ImpostazioniGenerali()

                Case ClsCmd.GetCmdName(108062)
                    'Impostazione unità di misura
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.ImpostaUnitàMisura()

                Case ClsCmd.GetCmdName(5)
                    rito.InformazioniSu()

                Case ClsCmd.GetCmdName(15)
                    rito.AvviaGuida()

                Case ClsCmd.GetCmdName(491)
                    ' These three cases only record the pending command at step 1 with prompt 435.
                    ' They differ in the default option: empty here and for "gridlimits", message
                    ' 601 for the third.
                    L_CmdIS.VarCmdP = StriCmd
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(435)
                    L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()

                Case "gridlimits"
                    L_CmdIS.VarCmdP = StriCmd
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(435)
                    L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    Exit Sub
                Case ClsCmd.GetCmdName(2763)
                    L_CmdIS.VarCmdP = StriCmd
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(435)
                    L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()


                Case ClsCmd.GetCmdName(8)
                    ' The Using block disposes the dialog on every path, including the Exit Sub
                    ' calls inside it.
                    Using dlg = New System.Windows.Forms.OpenFileDialog()

                        dlg.FileName = ""
                        ' Builds a single filter from message 593 and the application's file
                        ' extension. Example: extension "xyz" gives "<text> (*.xyz)|*.xyz".
                        dlg.Filter = MsgLoaderImp.GetMsg(593) & " (*." & AppReferences.AppStartup.fileExtens & ")|*." & AppReferences.AppStartup.fileExtens
                        dlg.FilterIndex = 0

                        If (dlg.ShowDialog() = DialogResult.OK) Then 'Chiamata Sub vera e propria....
                            ' The chosen path is kept in LocalVarString(0) for the later steps of
                            ' this command, which run through CompletaComando.
                            LocalVarString(0) = dlg.FileName

                            ' If the file is not ready, the call ends before any pending state is
                            ' set, so no command is left half-started.
                            If FileUtils.FileReady(LocalVarString(0), True) = False Then Exit Sub
                            rito.LblIstruz.Text = MsgLoaderImp.GetMsg(436)
                            L_CmdIS.VarCmdP = StriCmd
                            L_CmdIS.VarCmdS = 1
                            L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
                            L_CmdIS.CmdTrasp = False
                            rito.ResetSelezione()

                            Exit Sub
                        End If

                    End Using

                Case ClsCmd.GetCmdName(1383), "vistasez", ClsCmd.GetCmdName(1384), ClsCmd.GetCmdName(1418), ClsCmd.GetCmdName(1419), ClsCmd.GetCmdName(2787), MsgLoaderImp.GetMsg(2786), "vistalibretto", "vistapilib_v", "vistapilib_o", "vista3dlib_v", "vista3dlib_o", "vistapisez_v", "vistapisez_o", "vistasez3d_v", "vistasez3d_o", "vistasezlib_v", "vistasezlib_o"
                    ' The view name is stored as VarCmdP with step 0, so no step is pending.
                    ' GestioneViste switches the view using that name, and ResettaComandi then
                    ' clears the rest.
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 0 : L_CmdIS.CmdTrasp = False
                    rito.GestioneViste(L_CmdIS.VarCmdP)
                    ResettaComandi()

                Case ClsCmd.GetCmdName(2626)
                    ' A second transparent command is refused while one is already active.
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        ' The current prompt and the standard state are saved, so a later restore
                        ' with MemToStd can go back to the suspended command. This command stays
                        ' pending at step 0 with message 2363 as its default option.
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 0 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2363)
                        L_CmdIS.CmdTrasp = True
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(437)
                    End If

                Case ClsCmd.GetCmdName(1089)
                    ' Refused while another transparent command is active, except when the pending
                    ' one is command 2626. That lets these commands be nested inside it.
                    If (L_CmdIS.CmdTrasp = True) And (L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626)) Then

                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Else
                        ' When nested inside 2626, the state is not saved again. The memory keeps
                        ' what 2626 saved instead of being overwritten with 2626's own state.
                        If L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626) Then
                            L_CmdIS.IstruzMem = rito.LblIstruz.Text
                            L_CmdIS.StdToMem()
                        End If

                        ' Unlike the next three cases, this one stays pending at step 1 and keeps
                        ' CmdTrasp set. It is finished by a later input.
                        L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = ""
                        L_CmdIS.CmdTrasp = True
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(438) 'Aprilo
                    End If

                Case ClsCmd.GetCmdName(1088)
                    ' Same nesting rule as above, but here the exception compares VarCmdP with the
                    ' message text 2626 rather than the command name.
                    If (L_CmdIS.CmdTrasp = True) And (L_CmdIS.VarCmdP <> MsgLoaderImp.GetMsg(2626)) Then

                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Else
                        If L_CmdIS.VarCmdP <> MsgLoaderImp.GetMsg(2626) Then
                            L_CmdIS.IstruzMem = rito.LblIstruz.Text
                            L_CmdIS.StdToMem()
                        End If
                        L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 0
                        ' Runs in one call. The command is completed at step 0, then the saved
                        ' prompt and state are restored and the drawing is redrawn. CmdTrasp is
                        ' not changed, so the suspended command carries on.
                        CompletaComando(L_CmdIS, r2s2d, StriCmd)
                        rito.LblIstruz.Text = L_CmdIS.IstruzMem
                        L_CmdIS.MemToStd()
                        rito.RigeneraGrafica(False)
                    End If

                Case ClsCmd.GetCmdName(1092)
                    If L_CmdIS.CmdTrasp = True And (L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626)) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        If L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626) Then
                            L_CmdIS.IstruzMem = rito.LblIstruz.Text
                            L_CmdIS.StdToMem()
                        End If
                        L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 0
                        ' Same one-shot pattern: complete, restore the prompt and the state saved
                        ' by StdToMem, then redraw.
                        CompletaComando(L_CmdIS, r2s2d, StriCmd)
                        rito.LblIstruz.Text = L_CmdIS.IstruzMem
                        L_CmdIS.MemToStd()
                        rito.RigeneraGrafica(False)
                    End If

                Case ClsCmd.GetCmdName(1094)
                    If L_CmdIS.CmdTrasp = True And (L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626)) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        If L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626) Then
                            L_CmdIS.IstruzMem = rito.LblIstruz.Text
                            L_CmdIS.StdToMem()
                        End If
                        L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 0
                        CompletaComando(L_CmdIS, r2s2d, StriCmd)
                        rito.LblIstruz.Text = L_CmdIS.IstruzMem
                        L_CmdIS.MemToStd()
                        rito.RigeneraGrafica(False)
                    End If

                Case ClsCmd.GetCmdName(1090)
                    If (L_CmdIS.CmdTrasp = True) And (L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626)) Then

                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Else
                        If L_CmdIS.VarCmdP <> ClsCmd.GetCmdName(2626) Then
                            L_CmdIS.IstruzMem = rito.LblIstruz.Text
                            L_CmdIS.StdToMem()
                        End If
                        ' Stays pending at step 1 with CmdTrasp set. It also sets AspettaStringa,
                        ' so the next typed text goes straight to CompletaComando at the top of
                        ' this Sub.
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(439)
                        L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = ""
                        L_CmdIS.CmdTrasp = True
                        rito.AspettaStringa = True
                    End If

                    'Nuovo comando zoom completo dalla barra del ribbon
                Case ClsCmd.GetCmdName(1095)
                    ' In the 2D and section views a dynamic pan starts: the view follows the mouse dragged
                    ' with the left button until x is typed. Here it is refused while any
                    ' transparent command is active, with no exception for 2626, and the hand
                    ' cursor is set only in the 2D view. In the 3D view the toolbar switches to dynamic pan,
                    ' with selection and orbit unchecked.
                    If ActWnd = AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActWnd = AppWindowIDs.ActiveWindowEnum.Sezione Then
                        ' No exception for a pending 2626 here: any active transparent command
                        ' blocks the pan.
                        If (L_CmdIS.CmdTrasp = True) Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Else
                            L_CmdIS.IstruzMem = rito.LblIstruz.Text
                            ' The suspended command's prompt and state are saved before the pan
                            ' takes over. The default option is message 1380.
                            L_CmdIS.StdToMem()
                            rito.LblIstruz.Text = MsgLoaderImp.GetMsg(440) 'Pan dinamico (X=Fine)
                            L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1380)
                            L_CmdIS.CmdTrasp = True
                            If ActWnd = AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Then
                                rito.mCAD2DWindow.PicCADPianta.Cursor = Cursors.Hand
                            End If
                        End If
                    ElseIf ActWnd = AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                        ' In the 3D view only the toolbar buttons change. No command state is
                        ' saved or made pending.
                        rito.mCAD3DWindow.btnSelezione3D.Checked = False
                        rito.mCAD3DWindow.btnPanDinamico3D.Checked = True
                        rito.mCAD3DWindow.btnOrbita3D.Checked = False
                    End If

                Case ClsCmd.GetCmdName(1091)
                    'Zoom al volo sulla pianta
                    If var_global.FinestraZoom = True Then
                        var_global.frm_ZoomFin.Close()
                        var_global.frm_ZoomFin.Dispose()
                        var_global.frm_ZoomFin = Nothing
                    Else
                        var_global.frm_ZoomFin = New frm_ZoomFin
                        If ActWnd = AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Then
                            ' The zoom form is placed at the top-right corner of the drawing area,
                            ' converted to screen coordinates. Example: an 800-pixel-wide picture
                            ' and a 200-pixel-wide form put it at client point (600, 0). It is
                            ' shown as owned by rito.
                            var_global.frm_ZoomFin.Location = rito.mCAD2DWindow.PicCADPianta.PointToScreen(New Point(rito.mCAD2DWindow.PicCADPianta.Width - var_global.frm_ZoomFin.Width, 0))
                            var_global.frm_ZoomFin.Show(rito)
                        ElseIf ActWnd = AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                            var_global.frm_ZoomFin.Location = rito.mCAD3DWindow.PicCAD3D.PointToScreen(New Point(rito.mCAD3DWindow.PicCAD3D.Width - var_global.frm_ZoomFin.Width, 0))
                            var_global.frm_ZoomFin.Show(rito)
                        Else
                            ' In other windows a warning is shown, and the newly created zoom form
                            ' stays assigned but is not shown.
                            MessageBox.Show(MsgLoaderImp.GetMsg(1616), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                Case ClsCmd.GetCmdName(1421)
                    rito.AttivaVistaPanoramica()

                Case ClsCmd.GetCmdName(30)

                    'Campitura
                    L_CmdIS.VarCmdP = "" : rito.LblIstruz.Text = MsgLoaderImp.GetMsg(441) : L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    Dim Form As New frm_campit
                    Form.ShowDialog()
                    ' The dialog reports a cancel through var_global.Annulla. The form is disposed
                    ' and the flag is reset right away, so a later dialog does not see a cancel
                    ' that is already stale.
                    If var_global.Annulla = True Then Form.Dispose() : var_global.Annulla = False : Exit Sub
                    Form.Dispose()
                    ' The dialog's choice comes back in var_global.PubInteger(2). Value 0 starts
                    ' one pending command and also empties the vertex buffer (NumVC 0, VettCoord
                    ' Nothing) so points can be collected from scratch. Value 1 starts another.
                    ' Any other value leaves nothing pending.
                    If var_global.PubInteger(2) = 0 Then
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(442)
                        L_CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2364)
                        L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = ""
                        rito.NumVC = 0 : rito.VettCoord = Nothing
                    ElseIf var_global.PubInteger(2) = 1 Then
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(443)
                        L_CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2368)
                        L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = ""
                    End If

                Case ClsCmd.GetCmdName(1998)
                    ' Cancels the running command in three steps: the selection is cleared,
                    ' AnnullaComando runs, then the command state is reset and the transparent
                    ' flag is cleared.
                    rito.ResetSelezione()
                    rito.AnnullaComando()
                    ResettaComandi()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(1096)
                    rito.ResetSelezione()
                    Dim Form As New frm_layer
                    Form.ShowDialog(rito)
                    ' Same cancel convention as the hatch dialog. Only after a confirmed close is
                    ' the drawing redrawn and the layer list rebuilt, so layer changes appear in
                    ' both.
                    If var_global.Annulla = True Then Form.Dispose() : var_global.Annulla = False : Exit Sub
                    Form.Dispose()
                    rito.RigeneraGrafica(False)
                    rito.PopolaListaLayer()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(1382)  'Attiva/disattiva visibilità NUOVO
                    Dim l As CubeDoc.Types.Layer
                    ' Switches visibility of the current layer only, then redraws and refreshes
                    ' the layer list so both match the new value.
                    l = Layers.GetActiveLayer()
                    l.Visibile = Not l.Visibile
                    rito.RigeneraGrafica(False)
                    rito.PopolaListaLayer()

                Case ClsCmd.GetCmdName(21)
                    'Attiva tutti i layer
                    rito.AttivaTuttiLayer()

                Case ClsCmd.GetCmdName(22)
                    'Sblocca tutti i layer
                    rito.SbloccaTuttiLayer()

                Case ClsCmd.GetCmdName(2378)

                    ' The settings commands from here to the end of the parameters all follow one
                    ' pattern. They are refused while a transparent command is active, save the
                    ' prompt and state, and stay pending at step 1 as transparent commands.
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text

                        L_CmdIS.StdToMem()

                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(444)
                        ' The pending name is the command name with "var" in front. Example:
                        ' command "abc" gives VarCmdP "varabc". That name, not the bare command,
                        ' is what the next input is completed against.
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2628)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(10)
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.StiliQuotatura()

                Case ClsCmd.GetCmdName(2008)
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.StilidiStampa()

                Case ClsCmd.GetCmdName(2412)
                    L_CmdIS.VarCmdOpDef = "" : L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    rito.ElaboraCurveLivello()

                Case ClsCmd.GetCmdName(2723)
                    Dim lGestioneProfilo As New frm_GestioneProfilo With {.DaDove = "ExistingProfile"}
                    lGestioneProfilo.ShowDialog()

                Case ClsCmd.GetCmdName(2726)
                    Dim lGestioneProfilo As New frm_GestioneProfilo With {.DaDove = "NewProfile"}
                    lGestioneProfilo.ShowDialog()

                Case ClsCmd.GetCmdName(100053)
                    ' Elaborazione Profili Altimetrici Volumetrici
                    rito.Elaboravolumi()


                Case ClsCmd.GetCmdName(2389)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The prompt shows the current value in braces, and the same formatted
                        ' string becomes the default option. Example: if the formatted offset is
                        ' "1.50", the prompt ends with "{1.50}" and VarCmdOpDef is "1.50".
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(445) & " {" & NumFormat.MyOutFormat(rito.DMOffSet1, var_global.dec_mis, 0) & "}" 'Offset sinistro attuale
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMOffSet1, var_global.dec_mis, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2390)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(446) & " {" & NumFormat.MyOutFormat(rito.DMOffSet2, var_global.dec_mis, 0) & "}" 'Offset destro attuale
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMOffSet2, var_global.dec_mis, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2391)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(447) & " {" & NumFormat.MyOutFormat(rito.DMSimb, var_global.dec_mis, 0) & "}" 'Distanza simbolo attuale
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMSimb, var_global.dec_mis, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2392)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(448) & " {" & rito.DMFont & "}"
                        ' The font name is shown and used as default as it is, with no number
                        ' formatting.
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = rito.DMFont
                        L_CmdIS.CmdTrasp = True
                        ' Text input is expected, so AspettaStringa sends the next input straight
                        ' to CompletaComando without the command-name check.
                        rito.AspettaStringa = True
                    End If

                Case ClsCmd.GetCmdName(2393)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' Formatted with the pattern "0", so the value appears without decimals in
                        ' both the prompt and the default.
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(449) & " {" & NumFormat.MyOutFormat(rito.DMSopprimi, "0", 0) & "} " & MsgLoaderImp.GetMsg(450)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMSopprimi, "0", 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2394)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(451) & " {" & NumFormat.MyOutFormat(rito.DMTipoSimb, "0", 0) & "} " & MsgLoaderImp.GetMsg(452)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMTipoSimb, "0", 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2395)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(453) & " {" & NumFormat.MyOutFormat(rito.DMHText, var_global.dec_mis, 0) & "}"
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMHText, var_global.dec_mis, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2396)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The current precision is formatted with "0" and shown in braces. The
                        ' same text is also the default.
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(505) & " {" & NumFormat.MyOutFormat(rito.DMPrec, "0", 0) & "}" 'Precisione attuale
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMPrec, "0", 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2397)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(506) & " {" & NumFormat.MyOutFormat(rito.DMPosQt, "0", 0) & "} " & MsgLoaderImp.GetMsg(507) 'Posiz. qt.punte attuale
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMPosQt, "0", 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2398)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' Prefix and suffix use the same message 508. Only the value in braces
                        ' tells them apart.
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(508) & " {" & rito.DMPrefix & "} / " & MsgLoaderImp.GetMsg(509)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = rito.DMPrefix
                        L_CmdIS.CmdTrasp = True
                        ' The prefix, like the suffix below, is free text, so the string wait is
                        ' switched on to get past the command-name check.
                        rito.AspettaStringa = True
                    End If

                Case ClsCmd.GetCmdName(2399)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(508) & " {" & rito.DMSuffix & "} / " & MsgLoaderImp.GetMsg(509)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = rito.DMSuffix
                        L_CmdIS.CmdTrasp = True
                        rito.AspettaStringa = True
                    End If

                Case ClsCmd.GetCmdName(2400)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(511) & " {" & NumFormat.MyOutFormat(rito.DMTpSimbQt, "0", 0) & "} " & MsgLoaderImp.GetMsg(512) 'Tipo simbolo quota attuale
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMTpSimbQt, "0", 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2401)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(513) & " {" & NumFormat.MyOutFormat(rito.DMSimbQt, var_global.dec_mis, 0) & "}" 'Distanza simbolo quota attuale
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(rito.DMSimbQt, var_global.dec_mis, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1441)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(514) 'Parametro nascosto
                        ' These hidden-parameter settings use fixed defaults, either message texts
                        ' (2627, 2628, 1618, 1622) or literals. The default does not come from the
                        ' current value, so the prompt does not show that value.
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2628)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2373)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(515) 'Abbreviazione parametro nascosto
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2627)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1446)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(516) 'Tipologia simbolo Cube
                        ' Fixed literal defaults from here on: "0", "4", "14", "0" and then "100"
                        ' for the texture sizes. They do not depend on the current settings.
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "0"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1447)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(517) 'Codice punto sulla planimetria
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "4"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1442)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(518) 'Distanza Z del simbolo Cube sulla planimetria
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "14"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1443)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(519) 'Direzione Cube sulla planimetria
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "0"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2371)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(520) 'Dimensione X continuità textures
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1618)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1444)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(521) 'Dimensione Z continuità textures
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "100"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1445)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(522) 'Dimensione Y continuità textures
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "100"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1448)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(523) 'Abbreviazione parametro nascosto per continuità textures sulle planimetrie
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2627)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1517)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(1620) 'Abbreviazione parametro nascosto per continuità textures nelle cave
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2627)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2376)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(524) 'Dimensione X continuità textures sulle cave
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "100"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2380)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(525) 'Abbreviazione parametro nascosto per continuità textures nelle cave
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2627)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1518)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The current elevation is converted from metres to the local unit with
                        ' coordinate decimals and added to the prompt, followed by a closing
                        ' bracket. The default stays "0".
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(526) & ModUniMeasure.ValueFromMeterToLocalUnit(rito.Elevazione, var_global.dec_coord, 0) & "]"
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "0"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2381)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(1621)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1622)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2382)

                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(527)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2627)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2383)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The current polar snap step is converted from radians to the user angle
                        ' unit for the prompt. The default option is the fixed "50", whatever the
                        ' current step is.
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(528) & NumFormat.MyOutFormat(var_global.RadToUAng(rito.PassoPuntPolare), var_global.dec_ang, 0) & "]"
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "50"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1420)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(529) 'Zoom automatico dopo importazione del GIS
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2628)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2411)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(530) 'Simbologia al centro dello shape
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2628)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2384) 'Dimensione simbolo quota sulla pianta
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The current label size is shown in brackets after the message. The
                        ' default is the fixed "10".
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(531) & " / [" & rito.PtDimEtic.ToString.Trim & "]"
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "10"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2385) 'Posizione dell'etichetta della quota sulla pianta
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2413)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2628)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2386) 'Stile di linea delle curve di livello sulla pianta
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The prompt lists the choices with the default in braces, and VarCmdOpDef
                        ' is set to the same value. If one is changed, the other must change with
                        ' it. The same applies to the next two cases ("1.0" and "140").
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2414) & " {2} / [3] / [4] / [5] / [6]" 'Stile di linea delle curve di livello sulla pianta
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "2"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2387)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2415) & " {1.0} / [1.2] / [1.4] / [1.6] / [1.8]" 'Scala in millimetri per lo stile di tratteggio delle campiture (*.tef)
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "1.0"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2388) 'Valore di default per l ateta di campitura
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2416) & " {140} / [145] / [150] / [155] / [160]" 'Valore di default per l ateta di campitura
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "140"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2402)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The four viewport-limit commands read the current bounds from r2s2d with
                        ' coordinate decimals. The shown value and the default are the same
                        ' string.
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2417) & " {" & NumFormat.MyOutFormat(r2s2d.vwpMinX, var_global.dec_coord, 0) & "}" 'ValMin x
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(r2s2d.vwpMinX, var_global.dec_coord, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2403)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2418) & " {" & NumFormat.MyOutFormat(r2s2d.vwpMaxX, var_global.dec_coord, 0) & "}" 'ValMax x
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(r2s2d.vwpMaxX, var_global.dec_coord, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2404)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2419) & " {" & NumFormat.MyOutFormat(r2s2d.vwpMinY, var_global.dec_coord, 0) & "}" 'ValMin y
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(r2s2d.vwpMinY, var_global.dec_coord, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2405)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2420) & " {" & NumFormat.MyOutFormat(r2s2d.vwpMaxY, var_global.dec_coord, 0) & "}" 'ValMax y
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(r2s2d.vwpMaxY, var_global.dec_coord, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2406)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The prompt lists choices 1 to 4, while the default option is "0".
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2421) & " / [1] / [2] / [3] / [4]" 'Attivazione render qualità
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = "0"
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2407)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        ' The fill steps and symbol diameters read their current values from
                        ' var_global. The steps use coordinate decimals, and the diameters use the
                        ' pattern "0.0".
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2422) & " {" & NumFormat.MyOutFormat(var_global.ParamPassoX, var_global.dec_coord, 0) & "}" 'Passo di riempimento in X
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(var_global.ParamPassoX, var_global.dec_coord, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2408)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2423) & " {" & NumFormat.MyOutFormat(var_global.ParamPassoY, var_global.dec_coord, 0) & "}" 'Passo di riempimento in Y
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(var_global.ParamPassoY, var_global.dec_coord, 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2409)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2424) & " {" & NumFormat.MyOutFormat(var_global.ParamDmFont, "0.0", 0) & "}" 'Diametro nuova simbologia punticraticcia per sistemi senza GPS
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(var_global.ParamDmFont, "0.0", 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(2410)
                    If L_CmdIS.CmdTrasp = True Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(504), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        L_CmdIS.IstruzMem = rito.LblIstruz.Text
                        L_CmdIS.StdToMem()
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2425) & " {" & NumFormat.MyOutFormat(var_global.ParamDmCroce, "0.0", 0) & "}" 'Diametro della croce per andamento shape
                        L_CmdIS.VarCmdP = "var" & StriCmd : L_CmdIS.VarCmdS = 1 : L_CmdIS.VarCmdOpDef = NumFormat.MyOutFormat(var_global.ParamDmCroce, "0.0", 0)
                        L_CmdIS.CmdTrasp = True
                    End If

                Case ClsCmd.GetCmdName(1385)
                    ' The IntelliList timer is stopped while the modal coordinate dialog is open.
                    rito.TimerIntelliList.Enabled = False
                    Dim definizioneCoordinate As New frm_tabCoord(frm_tabCoord.ShowModeEnum.InserisciPunto)
                    definizioneCoordinate.ShowDialog()
                    ' After the dialog, the timer is turned back on from My.Settings.IntelliList,
                    ' not from its earlier state.
                    If My.Settings.IntelliList = True Then rito.TimerIntelliList.Enabled = True Else rito.TimerIntelliList.Enabled = False
                    definizioneCoordinate.Dispose()


                Case ClsCmd.GetCmdName(2769)
                    ' Needs at least three topographic points. Example: with 2 points the warning
                    ' appears and nothing is reset or opened.
                    If PuntiTopo.GetCount() < 3 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(40216), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
                    End If
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    ' Lista punti più vicini
                    Dim frmPuntiVicini As New frm_PuntiVicini()
                    frmPuntiVicini.ShowDialog()
                    frmPuntiVicini.Dispose()

                Case ClsCmd.GetCmdName(2007)
                    'Edita simboli
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.EditaSimboli()

                Case ClsCmd.GetCmdName(2005)
                    'Edita tipi lineari
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.EditaTipiLinea()

                Case ClsCmd.GetCmdName(2006)
                    'Edita campiture
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.EditaCampiture()

                Case ClsCmd.GetCmdName(2015) 'Gestione codici punto
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.CodiciPuntoGestione()

                Case ClsCmd.GetCmdName(2016)
                    L_CmdIS.CmdTrasp = False
                    rito.ResetSelezione()
                    ResettaComandi()
                    rito.ElaboraCodiciPunto()

                    'Prima comando contorno
                Case "contornonc" 'Non chiuso
                    ' The contour variants differ only in LocalVarInteger(0) (1 to 9).
                    ' LocalVarInteger(1) = 1 marks this family. Each waits for a name as free text
                    ' at step 1 with an empty vertex count.
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    ' LocalVarInteger(0) is set to 1 and LocalVarInteger(1) to 1.
                    LocalVarInteger(0) = 1 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True
                Case "contornorc"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 2 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case "contornovc"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 3 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case "contornont"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 4 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True
                Case "contornort"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 5 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case "contornovt"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 6 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case "contornonp"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 7 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case "contornorp"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 8 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case "contornovp"
                    rito.LblIstruz.Text = "Nome del contorno"
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = ""
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 9 : LocalVarInteger(1) = 1
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                    '------------------------------------------------------------------
                Case ClsCmd.GetCmdName(1028) 'Crea maschera 
                    ' The commands from here to 1344 use the same state as the contours, but with
                    ' a different LocalVarInteger(1) (2, 3, 4, 6, 5, then 10 and 11) and a default
                    ' option taken from a message. That pair of numbers is the only thing that
                    ' tells them apart later.
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2566)
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(569)
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    ' LocalVarInteger(0) is set to 1 and LocalVarInteger(1) to 2.
                    LocalVarInteger(0) = 1 : LocalVarInteger(1) = 2
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case ClsCmd.GetCmdName(1031) 'Crea origine
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2567)
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(570)
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 1 : LocalVarInteger(1) = 3
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case ClsCmd.GetCmdName(1035) 'Crea altimetria dalla geodetica
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2568)
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2569)
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 1 : LocalVarInteger(1) = 4
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                ' The pair here is 1 and 6, while the next case uses 1 and 5. The numbers are not
                ' in case order, so each one must stay with its command.
                Case ClsCmd.GetCmdName(1037) 'archditn
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2570)
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2571)
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 1 : LocalVarInteger(1) = 6
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case ClsCmd.GetCmdName(1040) 'prfznarch
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2572)
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2573)
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 1 : LocalVarInteger(1) = 5
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case ClsCmd.GetCmdName(2479)
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2480)
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(575)
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    ' Both LocalVarInteger entries are 10 here and 11 in the next case.
                    LocalVarInteger(0) = 10 : LocalVarInteger(1) = 10
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case ClsCmd.GetCmdName(2502) 'Quote fine tratta arch 
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2503) 'Qt2dallaFineDellaTratta 

                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    L_CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(576)
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    LocalVarInteger(0) = 11 : LocalVarInteger(1) = 11
                    rito.ResetSelezione()
                    rito.AspettaStringa = True

                Case ClsCmd.GetCmdName(2520)
                    ' With no plan entities the command is refused before any state changes.
                    If EntDisPianta.GetCount() = 0 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2509), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    rito.LblIstruz.Text = MsgLoaderImp.GetMsg(2510) 'Inserisci codice classificazione punto
                    L_CmdIS.VarCmdP = StriCmd : L_CmdIS.VarCmdS = 1
                    ' Unlike the cases above, AspettaStringa is turned off. The answer then
                    ' reaches the comma-separated coordinate branch at the top only if the stored
                    ' name equals message 2520.
                    L_CmdIS.VarCmdOpDef = "PuntoInterno"
                    L_CmdIS.CmdTrasp = False : rito.NumVC = 0
                    rito.ResetSelezione()
                    rito.AspettaStringa = False

                Case ClsCmd.GetCmdName(2009)
                    rito.ResetSelezione()
                    rito.PerimetraPunti()

                Case "archmisurate"
                    rito.GestioneArchiviMisurate()
                Case "gestlibp"
                    rito.GestioneLibrettiPregeo()
                    L_CmdIS.CmdTrasp = False
                Case "pregeostart"
                    rito.AvviaPregeo(0)
                    L_CmdIS.CmdTrasp = False
                Case "archpunti"
                    rito.ArchivioPunti()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2030)
                    ' The three field-book commands and the format imports below all go through
                    ' FormazioneLibrettoMisure with a mode string and False, then clear CmdTrasp.
                    FormazioneLibrettoMisure("loadfieldbook", False)
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2031)
                    FormazioneLibrettoMisure("openfieldbook", False)
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2498)
                    FormazioneLibrettoMisure("newfieldbook", False)
                    L_CmdIS.CmdTrasp = False

                    ' Sottocmando di esportazione coordinate in formati '1.0 PLUS, 2.0, 2.0_LPlus
                Case "expr1plus"
                    ' Each export passes its own command name to EsportaCoordinateInLibretto as
                    ' the format key. A new format needs both a Case and a matching key.
                    rito.EsportaCoordinateInLibretto("expr1plus")
                    L_CmdIS.CmdTrasp = False
                Case "expr2plus"
                    rito.EsportaCoordinateInLibretto("expr2plus")
                    L_CmdIS.CmdTrasp = False
                Case "expr2lplus"
                    rito.EsportaCoordinateInLibretto("expr2lplus")
                    L_CmdIS.CmdTrasp = False
                Case "expr2plusraw"
                    rito.EsportaCoordinateInLibretto("expr2plusraw")
                    L_CmdIS.CmdTrasp = False
                Case "expr2plusrw5"
                    rito.EsportaCoordinateInLibretto("expr2plusrw5")
                    L_CmdIS.CmdTrasp = False
                Case "expr2wcsv"
                    rito.EsportaCoordinateInLibretto("expr2wcsv")
                    L_CmdIS.CmdTrasp = False
                Case "expgsi16"
                    rito.EsportaCoordinateInLibretto("expgsi16")
                    L_CmdIS.CmdTrasp = False
                Case "expgsi8"
                    rito.EsportaCoordinateInLibretto("expgsi8")
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2032)

                    ' SottoComando di ricerca nel libretto di misura
                    rito.RicercaLibrettoMisure(False)
                    L_CmdIS.CmdTrasp = False

                Case "r20"
                    ' SottoComando importazione da  formato Leica 2.0
                    FormazioneLibrettoMisure("r20", False)
                    L_CmdIS.CmdTrasp = False
                Case "r2lplus"
                    ' SottoComando importazione da  formato Leica 2.0_LPLus
                    FormazioneLibrettoMisure("r2lplus", False)
                    L_CmdIS.CmdTrasp = False
                Case "r2/r2splus"
                    ' SottoComando importazione da  formato Leica 2.0/2.0SPLus
                    FormazioneLibrettoMisure("r2/r2splus", False)
                    L_CmdIS.CmdTrasp = False
                Case "r1plus"
                    ' SottoComando importazione da  formato Leica 1.0_Plus
                    FormazioneLibrettoMisure("r1plus", False)
                    L_CmdIS.CmdTrasp = False
                Case "r2wfg"
                    ' SottoComando importazione da  formato Leica r2wfg
                    FormazioneLibrettoMisure("r2wfg", False)
                    L_CmdIS.CmdTrasp = False
                Case "r2wsc"
                    ' SottoComando importazione da  formato Leica r2wsc
                    FormazioneLibrettoMisure("r2wsc", False)
                    L_CmdIS.CmdTrasp = False
                Case "r2wam"
                    ' SottoComando importazione da  formato Leica r2wam
                    FormazioneLibrettoMisure("r2wam", False)
                    L_CmdIS.CmdTrasp = False
                Case "r5/r6"
                    ' SottoComando importazione da  formato Leica r5/r6
                    FormazioneLibrettoMisure("r5/r6", False)
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(63194)
                    ' The same routine handles two commands. It gets False here and True for
                    ' command 63337.
                    rito.eseguePostprocessamentoStopAndGoOCinematico(False)
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(63195)
                    rito.eseguePostprocessamentoStatico()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(63337)
                    rito.eseguePostprocessamentoStopAndGoOCinematico(True)
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2605)
                    rito.ReteGPS()
                    L_CmdIS.CmdTrasp = False


                Case ClsCmd.GetCmdName(2625)
                    rito.SetReteGPS()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2499)
                    rito.TraslaPuntiTopo()
                    L_CmdIS.CmdTrasp = False


                Case ClsCmd.GetCmdName(2543)
                    rito.SistemaPredefinito()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2544)
                    rito.rototrasla2d3d()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2545)
                    rito.ConversioneCoordinate()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(109000)
                    rito.ElementiGeodesia()
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(2542)
                    rito.Calcolo7Parametri()

                Case ClsCmd.GetCmdName(2546)
                    rito.AggiungeNuovoSistema()

                Case ClsCmd.GetCmdName(868) ' Inserisci in base XY
                    L_CmdIS.VarCmdS = 1
                    ' Step 1 is set and a fixed origin string is passed instead of asking for
                    ' coordinates, so the raster is placed at 0,0.
                    StriCmd = "0.0,0.0"
                    rito.RasterCarica(StriCmd)

                Case ClsCmd.GetCmdName(2602) 'Libera
                    ' Both leveling commands use one routine, with mode 0 or 1.
                    rito.Livellazione(0)

                Case ClsCmd.GetCmdName(2603) 'Chiusino
                    rito.Livellazione(1)


                Case ClsCmd.GetCmdName(2653)
                    rito.ScaricaLivello()


                Case ClsCmd.GetCmdName(2604)
                    rito.FormazioneDB()

                Case "openfbwnd", "open2dwnd", "open3dwnd", MsgLoaderImp.GetMsg(2786)
                    ' These window names open the matching view and clear CmdTrasp. A value that
                    ' an earlier Case already lists goes to that earlier Case instead.
                    rito.GestioneViste(StriCmd)
                    L_CmdIS.CmdTrasp = False

                Case ClsCmd.GetCmdName(26040)
                    rito.CaricaModificaDB()

                Case "polrap"

                    ' The report form gets the active document and is shown modally, then the call
                    ' ends.
                    Dim Polishreport = New CubeReports.Frm_PolishReport(DocAct) 'CONTROL PASSED TO ANOTHER DLL FOR DYNAMIC GEN OF REPORT

                    Polishreport.ShowDialog()
                    Exit Sub

                Case Else
                    Dim NewClsCmd As New ClsCmd
                    Dim tmpstrivarp As String = ""
                    Dim ISControllo As Short
                    Dim IniziaSelezione As Boolean
                    ' Any other text is offered to ClsCmd.EseguiComandoInviato, which receives the
                    ' command state. The prompt text, selection check code and selection-reset
                    ' flag are read from the three locals after the call.
                    If NewClsCmd.EseguiComandoInviato(ActWnd, StriCmd, L_CmdIS.VarCmdP, tmpstrivarp, L_CmdIS.VarCmdS, L_CmdIS.VarCmdOpDef, L_CmdIS.CmdTrasp, ISControllo, IniziaSelezione, rito.AspettaStringa, rito.NumVC) = True Then
                        ' The prompt comes from the ClsCmd call. The selection is cleared only
                        ' when that call asks for it.
                        rito.LblIstruz.Text = tmpstrivarp
                        If IniziaSelezione = True Then rito.ResetSelezione()
                        ' When the command needs a selection (ISControllo above 0) and
                        ' SelezioneAttiva finds one for that code, step 2 is entered right away
                        ' and completed with the default option. A selection made beforehand
                        ' therefore skips the step that asks for it.
                        If ISControllo > 0 Then
                            If rito.SelezioneAttiva(ISControllo) = True Then
                                L_CmdIS.VarCmdS = 2 : CompletaComando(L_CmdIS, r2s2d, L_CmdIS.VarCmdOpDef)
                            End If
                        End If
                        Exit Sub
                    Else
                        ' Text that is not a known command is treated as the answer to the pending
                        ' step, if one exists. Example: typing "5" while a command is at step 1
                        ' sends "5" to CompletaComando.
                        If L_CmdIS.VarCmdS > 0 Then CompletaComando(L_CmdIS, r2s2d, StriCmd) : Exit Sub
                        ' Only with nothing pending does unknown text give the warning.
                        MessageBox.Show(MsgLoaderImp.GetMsg(1341), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
            End Select
        End If
    End Sub


End Module

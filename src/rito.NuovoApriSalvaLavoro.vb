' Runs two multi-step keyboard CAD commands on plan polylines, and the main form's new, open and
' save-as job commands. Each command is a small state machine on CmdIS.VarCmdS: every call handles
' the current step, sets the instruction label and moves the step on, while the entity indexes
' picked so far are kept between calls in CmdExternalData.LocalVarInteger. Before changing
' geometry, a command writes an undo record: a header code, the window, a four-byte count slot,
' the data of each entity, and then the count is written back into its slot. Opening a job closes
' the initial windows and resets globals before loading through CubeProjectLoader, then copies the
' loaded settings into form fields and rebuilds views, layers and commands; save-as chooses
' project or template output from the filter the user picked.
Option Strict Off
Option Explicit On

Imports System.IO
Imports CubeOfficeAppCore
Imports CubeDoc
Imports CubeAMInterop
Imports ThEditor
Imports System.Runtime.InteropServices
Imports CaratteristichePuntiGPS
Imports GestioneDB
Imports System.Windows.Forms.Ribbon

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "Variabili di DEFAULT provvisorie (dovranno diventare SETTINGS)"

#End Region

    'opzioni dimensioni


#Region "comportamento dei comandi"


    ''' <summary>
    ''' Joins two polylines into the first one, one step per call. If a pick fails or no entity is
    ''' picked, VarCmdS is left as it was, so the same step runs again on the next input.
    ''' </summary>
    Friend Sub UnisciPolilinee(StriCmd As String, entGrafiche As CubeEntDisPianta)

        'Unisci polilinee
        '1) scelta P1 da unire         (var_CmdSel=1)      
        '2) scelta P2 da unire         (var_CmdSel=2)      
        '3) inversione ordine punti P2 (var_CmdSel=3) 

        '======================================
        '=========  CMD DA TASTIERA   =========
        '======================================

        '-------- CMD PROCEDURA ----------

        Dim NumEnt As Integer
        Dim Ptemp As CubeDoc.Types.co3d
        Dim LayerEnt As Short
        ' Index of the picked entity; the steps below act only when it is positive.
        Dim NumEntP1 As Integer
        Dim Grafica As Types.Disegno

        ' ik keeps P1's vertex count from before the join; j is passed to MemorizzaDatiUndoCAD and
        ' then written back as the undo entity count.
        Dim ik As Integer, j As Integer

        Dim AppW = getActiveWindow()

        Dim ValRisp As Boolean

        If Me.CmdIS.VarCmdS = 1 Then

            '   STRIC = "" ; sceglie pL1

            'P1
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, LayerEnt, NumEntP1, NumEnt, Ptemp) Then
                If NumEntP1 > 0 Then
                    Grafica = entGrafiche.EntDisPiantaByIndex(NumEntP1)
                    ' Only plain polylines can be joined; a polyline flagged as a dimension is
                    ' turned away by the next check, even though its Tipo is Poliline.
                    If Grafica.Tipo <> CubeDoc.Types.EntityTypeEnum.Poliline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1193), MsgLoaderImp.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If Grafica.Flags = CubeDoc.Types.Disegno.TypeFlags.Quota Then
                        'non devono essere utilizzate le polilinee da quota
                        MessageBox.Show(MsgLoaderImp.GetMsg(1843), MsgLoaderImp.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' The index of the first polyline is kept here across calls, because step 3
                    ' runs in a later call.
                    CmdExternalData.LocalVarInteger(0) = NumEntP1
                    Grafica.Sel = True
                    EvidenziaSelezione.Evidenzia(Me.DimFontTB, Me.CmdIS)
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1844)
                    Me.CmdIS.VarCmdS = 2
                    ' Step 2 has no default option, so the user must pick an entity.
                    Me.CmdIS.VarCmdOpDef = ""
                    Exit Sub
                End If

            End If

        ElseIf Me.CmdIS.VarCmdS = 2 Then

            'STRIC = "" ; sceglie P2; deselP1; selP2
            'P2

            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, LayerEnt, NumEntP1, NumEnt, Ptemp) Then
                If NumEntP1 > 0 Then
                    Grafica = entGrafiche.EntDisPiantaByIndex(NumEntP1)
                    If Grafica.Tipo <> CubeDoc.Types.EntityTypeEnum.Poliline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If Grafica.Flags = CubeDoc.Types.Disegno.TypeFlags.Quota Then
                        'non devono essere utilizzate le polilinee da quota
                        MessageBox.Show(MsgLoaderImp.GetMsg(1843), MsgLoaderImp.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Picking the first polyline again is refused, so that a polyline is never
                    ' appended to itself.
                    If NumEntP1 = CmdExternalData.LocalVarInteger(0) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1845), MsgLoaderImp.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    CmdExternalData.LocalVarInteger(1) = NumEntP1
                    Grafica.Sel = True
                    EvidenziaSelezione.Evidenzia(Me.DimFontTB, Me.CmdIS)
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1066)
                    Me.CmdIS.VarCmdS = 3
                    ' The default answer is the same text that step 3 accepts for keeping P2's
                    ' vertex order.
                    Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1067)
                    Exit Sub
                End If
            End If

        ElseIf Me.CmdIS.VarCmdS = 3 Then

            'legge risposta veridico / inverti
            If StriCmd.Trim <> "" Then

                ' The input is trimmed and lower-cased before it is compared with the two accepted
                ' answers. Any other text shows a warning and leaves the command at step 3.
                If StriCmd.Trim.ToLower = MsgLoaderImp.GetMsg(1067) Then
                    ValRisp = True
                ElseIf StriCmd.Trim.ToLower = MsgLoaderImp.GetMsg(825) Then
                    ValRisp = False
                Else
                    MessageBox.Show(MsgLoaderImp.GetMsg(1068), MsgLoaderImp.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                    Exit Sub
                End If

                'P2
                Dim grafica1 = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))
                Dim grafica2 = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(1))

                ' Only P1's prior data goes into the undo record, since P1 is the only entity
                ' whose vertices change.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CShort(Types.UndoCodici.SelIns_UnisciPolilinee))
                var_global.MemUndo.Write(CShort(AppW))
                ' The header is two Short values, and the four bytes skipped here are filled later
                ' by seeking to offset 4 and writing j.
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)

                j = 0
                MemorizzaDatiUndoCAD(j, grafica1, CmdExternalData.LocalVarInteger(0))

                var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                var_global.MemUndo.Write(j)
                var_global.MemUndo.Close()

                ik = grafica1.Num
                ' P1 is grown to hold P2's vertices after its own. Vertex indexes are 1-based.
                grafica1.SetVertexCount(ik + grafica2.Num, True)

                If ValRisp Then
                    'inserimento vertici P2 veridici
                    For uu = ik + 1 To ik + grafica2.Num
                        ' Example with ik=3 and P2.Num=4: slots 4..7 receive P2 vertices 1..4.
                        ' Coincident end points are not merged.
                        grafica1.VertexCoords(uu) = grafica2.VertexCoords(uu - ik)
                    Next
                Else
                    'inserimento vertici P2 in ordine inverso
                    For uu = ik + grafica2.Num To ik + 1 Step -1
                        ' Example with ik=3 and P2.Num=4: uu=7 takes P2 vertex 3+4-7+1=1, and uu=4
                        ' takes vertex 4. So P2's last vertex follows P1's last vertex.
                        grafica1.VertexCoords(uu) = grafica2.VertexCoords(ik + grafica2.Num - uu + 1)
                    Next
                End If
                grafica1.Sel = False
                ' P2 is only deselected here; its vertices are copied into P1, not moved.
                grafica2.Sel = False
                RigeneraGrafica(False)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1205)
                ' The command goes back to step 1 so that another pair can be joined.
                Me.CmdIS.VarCmdS = 1
                Me.CmdIS.VarCmdOpDef = ""
                Exit Sub
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sets the Z of every vertex of the selected polylines to one typed elevation. Step 1 picks
    ''' polylines, step 2 waits for the confirm text, and step 3 reads the elevation and applies it.
    ''' </summary>
    Friend Sub PolilineeInQuota(StriCmd As String, entGrafiche As CubeEntDisPianta)
        'Polilinee in quota
        '1) scelta polilinee           (var_CmdSel=1)
        '2) conferma scelta            (var_CmdSel=2)
        '3) inserimento quota          (var_CmdSel=3)

        '======================================
        '=========  CMD DA TASTIERA   =========
        '======================================

        '-------- CMD PROCEDURA ----------

        Dim AppW = getActiveWindow()


        ' Selection is filtered to polylines; whatever moves the command on to step 2 happens
        ' inside SelezionaSoloCAD.
        If Me.CmdIS.VarCmdS = 1 Then
            'scelta 1

            SelezionaSoloCAD(StriCmd, entGrafiche, Types.EntityTypeEnum.Poliline)

        ElseIf Me.CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            'scelta 2

            'STRIC = "" ; sceglie Quota

            LblIstruz.Text = MsgLoaderImp.GetMsg(1846)
            ' Step 2 advances only when the input equals the confirm text exactly, with no
            ' trimming and no change of case.
            Me.CmdIS.VarCmdS = 3
            Me.CmdIS.VarCmdOpDef = ""

        ElseIf Me.CmdIS.VarCmdS = 3 Then
            'scelta 3

            Dim Punto As Types.co3d
            Dim ValA As Short
            Dim Quota As Double
            Dim DirStri$ = StriCmd : Dim Streff$ = ""
            ' Of the values EstraiCoordinate parses from the input, only Quota is used.
            EstraiCoordinate(DirStri, Punto, ValA, Quota, Streff)

            'UNDO
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(Types.UndoCodici.ModifCont_PolilineeQuota))
            var_global.MemUndo.Write(CShort(AppW))
            ' This is the same undo layout as in UnisciPolilinee: the four bytes at offset 4 get
            ' the final count j.
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)

            Dim j = 0
            ' All entities are scanned, and only selected polylines are changed. For example, if
            ' entities 2 and 4 are selected polylines, two undo entries are stored and both are
            ' deselected.
            For ind = 1 To entGrafiche.GetCount
                Dim grafica = entGrafiche.EntDisPiantaByIndex(ind)

                ' The undo data is stored before the Z values are overwritten, so it holds the old
                ' elevations.
                If grafica.Tipo = Types.EntityTypeEnum.Poliline And grafica.Sel Then
                    MemorizzaDatiUndoCAD(j, grafica, ind)
                    For uu = 1 To grafica.Num
                        grafica.SetVertexZ(uu, Quota)
                    Next
                    grafica.Sel = False
                End If
            Next

            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(j)
            var_global.MemUndo.Close()

            'rigenera
            RigeneraGrafica(False)

            'aggiorna calcolo
            AggiornaAutoGestioneProgetto()

            LblIstruz.Text = MsgLoaderImp.GetMsg(1207)
            Me.CmdIS.VarCmdS = 1
            ' The command returns to step 1 with the confirm text as its default option.
            Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)


        End If
    End Sub

#End Region

    ''' <summary>
    ''' Asks for the kind of new job and then creates it. Unlike ApriLavoro, it does not call
    ''' SalvaLavoro first.
    ''' </summary>
    Friend Sub NuovoLavoro()

        ' Crea nuovo progetto

        Dim emptyProject As Boolean = True

        Dim openOpzioni As New frm_NewJobOpts

        ' The dialog result is kept so that the form can be closed and disposed before deciding;
        ' cancelling leaves the current job untouched.
        Dim dres = openOpzioni.ShowDialog()
        If dres = System.Windows.Forms.DialogResult.OK Then
            emptyProject = openOpzioni.opNuovoVuoto.Checked
        End If

        openOpzioni.Close()
        openOpzioni.Dispose()

        If dres <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        ' On OK, emptyProject takes the checkbox value; its True default is reached only on OK.
        NuovoLavoroSub(emptyProject)

    End Sub


    ''' <summary>
    ''' Crea un nuovo lavoro. 
    ''' </summary>
    ''' <param name="newEmptyjob">se true crea un lavoro vuoto, altrimenti apre un file template</param>
    ''' <remarks></remarks>
    Public Sub NuovoLavoroSub(newEmptyjob As Boolean)

        Dim FileTemplate = ""

        ' The template file is chosen before anything is reset, so cancelling this dialog also
        ' leaves the current job intact.
        If Not newEmptyjob Then
            Dim ApriModello As OpenFileDialog = New OpenFileDialog()
            ApriModello.FileName = ""
            ' Only the template extension is offered.
            ApriModello.Filter = MsgLoaderImp.GetMsg(592) + " (*." + AppReferences.AppStartup.templateExtens + ")|*." + AppReferences.AppStartup.templateExtens
            ApriModello.FilterIndex = 0
            If ApriModello.ShowDialog = DialogResult.OK Then
                FileTemplate = ApriModello.FileName
            Else
                ApriModello.Dispose()
                Exit Sub
            End If
            ApriModello.Dispose()

        End If

        'nuovo documento
        CloseInitialWindows()

        Dim opt As New CubeDocument.CreateCubeDocumentOptions
        ' Layer 0 is created only for an empty job.
        opt.createLayer0 = newEmptyjob
        var_global.createAndActivateDocument(opt)
        ' The old job's layer names go at once: the boxes shown below let Mono repaint the list.
        ListLayer.Items.Clear()
        Dim docCorrente As CubeDocument = var_global.getActiveDocument

        ' resets di singletons
        docCorrente.GetLayers()
        docCorrente.GetEntRaster()

        ' The photo folder is placed under the GPS data folder.
        var_global.CartellaFoto = var_globalGPS.InternalGetDataFolder() & "Photos\"

        ' Resizing these arrays to a single slot (index 0) drops the previous job's GPS, photo and
        ' section data.
        ReDim var_globalGPS.GPSDataBase(0)
        ReDim var_globalGPS.GPSPhoto(0)

        ReDim DistProgSez(0)
        ReDim QtSez(0)
        ReDim NomiPSez(0)
        ReDim ZLivellette(0)
        ReDim idxLivellette(0)

        VariabiliDefault()

        GetLineCAD()

        ' Slots 1 to 3 of ImpostDis are reset to -1.
        var_global.ImpostDis(1) = -1
        var_global.ImpostDis(2) = -1
        var_global.ImpostDis(3) = -1

        Dim prgsez = docCorrente.GetProgSez

        ' Both branches add the same default section profile with id 1 and make it active. The
        ' empty job then selects the predefined reference system, while the template job is loaded
        ' only after this profile exists.
        If newEmptyjob Then
            Dim sez = prgsez.AddNewProgSez
            sez.Nome = MsgLoaderImp.GetMsg(461)
            sez.Tipo = 1
            sez.id = 1

            sez.Aree = True
            sez.DistParz = True
            sez.DistProg = False '!!!! mod 09-04-09
            sez.QRosse = True
            sez.QProgetto = False
            sez.Pend = False
            prgsez.SetIdProgSezAttivo(1)

            SelectPredefinedRefSys()

        Else

            Dim sez = prgsez.AddNewProgSez
            sez.Nome = MsgLoaderImp.GetMsg(461)
            sez.Tipo = 1
            sez.id = 1

            sez.Aree = True
            sez.DistParz = True
            sez.DistProg = False '!!!! mod 09-04-09
            sez.QRosse = True
            sez.QProgetto = False
            sez.Pend = False
            prgsez.SetIdProgSezAttivo(1)

            ApriModelloLavoro(FileTemplate)

        End If


        'disattiva il checkbox dei limiti per il calcolo
        My.Settings.Limiti3DCalc = False
        ' The tail of the sequence runs for both kinds of job: temporary files, layer list,
        ' command reset, windows, layout, project data, title, view, the start command and a
        ' redraw.
        CancellaFileTemp()
        PopolaListaLayer()
        Rito_ResettaComandi.ResettaComandi()
        CreateInitialWindows()
        LayoutByVariabili()
        AggiornaGestioneProgetto()
        Me.Text = MsgLoaderImp.GetMsg(430)
        GestioneViste(MsgLoaderImp.GetMsg(1383))
        InviaComando(MsgLoaderImp.GetMsg(1088), True)
        RigeneraGrafica(False)

    End Sub

    ''' <summary>
    ''' Opens FileLavoro with the same flow as ApriLavoro, where IndiceF plays the part of the
    ''' dialog's filter index. Cases 1 and 3 also copy the file to a backup, and only case 1 makes
    ''' the file the current named job. For an IndiceF outside 1 to 4, nothing is loaded and
    ''' OpenFileOk keeps the value the caller passed in.
    ''' </summary>
    Friend Sub LeggeLavoro(FileLavoro As String, IndiceF As Integer, ByRef OpenFileOk As Boolean, ByRef FileTbk As String)

        '====================
        '=======CMD MENU=====
        '====================

        Cursor.Current = Cursors.WaitCursor

        'apri documento
        CloseInitialWindows() 'elimina le finestre prima di modificare il documento

        ' The windows are already closed at this point, so the reset globals and temporary files
        ' cannot be used by a view that is still showing the old job.
        CancellaFileTemp()
        VariabiliDiPartenza()

        VariabiliDefault()

        CreateInitialWindows()


        Dim aParam As CubeProjectLoader.ApriFileLavoroInParams = New CubeProjectLoader.ApriFileLavoroInParams
        aParam.FileLavoro = FileLavoro

        Dim ioParams As New CubeProjectLoader.ApriFileLavoroInOutParams
        ' MinAutosave goes in and out through ioParams, and the field is updated only after a
        ' successful load.
        ioParams.MinAutosave = MinAutosave

        Dim outParams As New CubeProjectLoader.ApriFileLavoroOutParams

        'apertura lavoro 
        Select Case IndiceF
            Case 1, 3

                OpenFileOk = CubeProjectLoader.ApriFileLavoro(aParam, ioParams, outParams)

                'crea backup file originale
                If OpenFileOk Then
                    ' The backup has the same path with the backup extension, for example a.ext1
                    ' becomes a.ext2. FileTbk is set only here, on a successful open in case 1 or
                    ' 3.
                    FileTbk = System.IO.Path.ChangeExtension(FileLavoro, AppReferences.AppStartup.backupExtens)
                    ' When the backup extension equals the file's own extension the paths are the
                    ' same, so the copy is skipped.
                    If FileTbk <> FileLavoro Then 'Il .tbk di cubemanager è .thp
                        IO.File.Copy(FileLavoro, FileTbk, True)
                    End If

                End If

            Case 2, 4

                'modello o backup
                OpenFileOk = CubeProjectLoader.ApriFileLavoro(aParam, ioParams, outParams)

        End Select

        If OpenFileOk Then
            MinAutosave = ioParams.MinAutosave


            ' The loaded plan scale, display thicknesses and dimension style replace the defaults
            ' set above.
            ScalaPianta = outParams.ScalaPianta
            SpessoriVideo = outParams.SpessoriVideo
            DMOffSet1 = outParams.DMOffSet1
            DMOffSet2 = outParams.DMOffSet2
            DMTipoSimb = outParams.DMTipoSimb
            DMPrec = outParams.DMPrec
            DMSopprimi = outParams.DMSopprimi
            DMSimb = outParams.DMSimb
            DMHText = outParams.DMHText
            DMPosQt = outParams.DMPosQt
            DMFont = outParams.DMFont
            DMPrefix = outParams.DMPrefix
            DMSuffix = outParams.DMSuffix
            DMTpSimbQt = outParams.DMTpSimbQt
            DMSimbQt = outParams.DMSimbQt
            Elevazione = outParams.Elevazione
            ModoQuota = outParams.ModoQuota

            ' Exactly eight entries are copied, so both arrays must have at least eight slots.
            Array.Copy(outParams.PosFincSez, PosFincSez, 8)

            PtModoRil = outParams.PtModoRil
            PtDimEtic = outParams.PtDimEtic

        End If

        ' The rebuild steps run whether or not the load succeeded, since the windows and globals
        ' were already reset.
        CostruisceLineeLibretto()

        GestioneViste(MsgLoaderImp.GetMsg(1383))
        LayoutByVariabili()
        PopolaListaLayer()
        Rito_ResettaComandi.ResettaComandi()

        AggiornaAutoGestioneProgetto()
        ' When the loader reports TracciaBasi, the schema ribbon checkbox and the schema view are
        ' both switched on.
        If CubeProjectLoader.TracciaBasi Then
            Me.RibbonCheckBoxFbSchemaOnOff.Checked = True
            Me.mSchemaLibretto.schemaLibrettoOn = True
        End If

        RigeneraGrafica(False)

        If OpenFileOk Then
            Select Case IndiceF
                Case 1
                    var_global.FileThpAperto = FileLavoro
                    var_global.Salvato = True
                    Me.Text = AppReferences.AppStartup.NomeProdotto & " - [" & var_global.FileThpAperto & "]"

                    AggiornaLavoriRecenti()
                ' Templates, backups and case 3 are left unnamed and not saved, so the open file
                ' is never bound to them.
                Case 2, 3, 4
                    var_global.FileThpAperto = ""
                    var_global.Salvato = False
                    Me.Text = MsgLoaderImp.GetMsg(430)
                    ' The scale box shows the ratio, for example "1:500" when ScalaPianta is 500,
                    ' and CharFact follows the same value.
                    ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                    var_global.CharFact = ScalaPianta

            End Select
        Else
            ' On failure the job is also unnamed, with the scale as it stands after the reset.
            var_global.FileThpAperto = ""
            var_global.Salvato = False
            Me.Text = MsgLoaderImp.GetMsg(430)
            ListScale.Text = "1:" & ScalaPianta.ToString.Trim
            var_global.CharFact = ScalaPianta
        End If

        'disattiva il checkbox dei limiti per il calcolo
        My.Settings.Limiti3DCalc = False

        ' The parameter label is drawn dark while ParamOnOff is on and in normal colours when it
        ' is off.
        If var_global.ParamOnOff Then
            lblOpParam.BackColor = SystemColors.ControlDarkDark
            lblOpParam.ForeColor = SystemColors.ControlLightLight
        Else
            lblOpParam.BackColor = SystemColors.Control
            lblOpParam.ForeColor = SystemColors.ControlText
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Asks to save the current job unless the caller says not to, then lets the user pick a file.
    ''' Its open sequence mirrors LeggeLavoro, with the chosen FilterIndex as IndiceF, so a change
    ''' to one should be made to the other.
    ''' </summary>
    Friend Sub ApriLavoro(Optional askToSaveCurrentJob As AskToSaveJobOptions = AskToSaveJobOptions.Yes)

        '====================
        '=======CMD MENU=====
        '====================

        Dim Apri As OpenFileDialog
        Dim path2$
        Dim ValDir As Boolean

        ' If SalvaLavoro returns False, the open is abandoned before any dialog is shown.
        If askToSaveCurrentJob = AskToSaveJobOptions.Yes AndAlso Not SalvaLavoro(True, True) Then Exit Sub


        Apri = New OpenFileDialog
        Apri.FileName = ""
        If ModuleAppID.isCubeManager Then
            ' When ModuleAppID.isCubeManager is set, four entries are offered: project, backup and
            ' two more. Otherwise only the first two are offered, so FilterIndex can only be 1 or
            ' 2.
            Apri.Filter = MsgLoaderImp.GetMsg(593) + " (*." + AppReferences.AppStartup.fileExtens + ")|*." + AppReferences.AppStartup.fileExtens + "|" + MsgLoaderImp.GetMsg(594) + " (*." + AppReferences.AppStartup.backupExtens + ")|*." + AppReferences.AppStartup.backupExtens + "|" + MsgLoaderImp.GetMsg(2527) + " (*." + MsgLoaderImp.GetMsg(1357) + ")|*." + MsgLoaderImp.GetMsg(1357) + "|" + MsgLoaderImp.GetMsg(2526) + " (*." + MsgLoaderImp.GetMsg(1359) + ")|*." + MsgLoaderImp.GetMsg(1359)
        Else
            Apri.Filter = MsgLoaderImp.GetMsg(593) + " (*." + AppReferences.AppStartup.fileExtens + ")|*." + AppReferences.AppStartup.fileExtens + "|" + MsgLoaderImp.GetMsg(594) + " (*." + AppReferences.AppStartup.backupExtens + ")|*." + AppReferences.AppStartup.backupExtens
        End If
        Apri.FilterIndex = 0

        If Apri.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim path1 = Apri.FileName
            Dim name2 = Apri.SafeFileName
            ' The working folder is the full path with the file name removed, for example
            ' C:\Jobs\a.x minus a.x gives C:\Jobs\.
            var_global.CartellaLavoroAttuale = Microsoft.VisualBasic.Replace(path1, name2, "", , , CompareMethod.Binary)
            My.Settings.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale

            Cursor.Current = Cursors.WaitCursor

            CloseInitialWindows() 'elimina le finestre prima di modificare il documento

            CancellaFileTemp()
            VariabiliDiPartenza()
            VariabiliDefault()
            CreateInitialWindows()


            Dim aParam As CubeProjectLoader.ApriFileLavoroInParams = New CubeProjectLoader.ApriFileLavoroInParams
            aParam.FileLavoro = path1

            Dim ioParams As New CubeProjectLoader.ApriFileLavoroInOutParams
            ioParams.MinAutosave = MinAutosave

            Dim outParams As New CubeProjectLoader.ApriFileLavoroOutParams

            'apertura lavoro 
            Select Case Apri.FilterIndex

                Case 1, 3
                    ValDir = CubeProjectLoader.ApriFileLavoro(aParam, ioParams, outParams)

                    'crea backup file originale
                    If ValDir Then
                        path2 = System.IO.Path.ChangeExtension(path1, AppReferences.AppStartup.backupExtens)
                        If path2 <> path1 Then 'Il .tbk di cubemanager è .thp
                            IO.File.Copy(path1, path2, True)
                        End If

                    End If

                Case 2, 4

                    'modello o backup
                    ValDir = CubeProjectLoader.ApriFileLavoro(aParam, ioParams, outParams)


            End Select


            If ValDir Then
                MinAutosave = ioParams.MinAutosave


                ScalaPianta = outParams.ScalaPianta
                SpessoriVideo = outParams.SpessoriVideo
                DMOffSet1 = outParams.DMOffSet1
                DMOffSet2 = outParams.DMOffSet2
                DMTipoSimb = outParams.DMTipoSimb
                DMPrec = outParams.DMPrec
                DMSopprimi = outParams.DMSopprimi
                DMSimb = outParams.DMSimb
                DMHText = outParams.DMHText
                DMPosQt = outParams.DMPosQt
                DMFont = outParams.DMFont
                DMPrefix = outParams.DMPrefix
                DMSuffix = outParams.DMSuffix
                DMTpSimbQt = outParams.DMTpSimbQt
                DMSimbQt = outParams.DMSimbQt
                Elevazione = outParams.Elevazione
                ModoQuota = outParams.ModoQuota

                Array.Copy(outParams.PosFincSez, PosFincSez, 8)

                PtModoRil = outParams.PtModoRil
                PtDimEtic = outParams.PtDimEtic


            End If


            CostruisceLineeLibretto()

            GestioneViste(MsgLoaderImp.GetMsg(1383))
            LayoutByVariabili()
            PopolaListaLayer()
            Rito_ResettaComandi.ResettaComandi()

            AggiornaAutoGestioneProgetto()
            If CubeProjectLoader.TracciaBasi Then
                Me.RibbonCheckBoxFbSchemaOnOff.Checked = True
                Me.mSchemaLibretto.schemaLibrettoOn = True
            End If

            RigeneraGrafica(False)

            If ValDir Then
                Select Case Apri.FilterIndex
                    Case 1
                        var_global.FileThpAperto = path1
                        var_global.Salvato = True
                        Me.Text = AppReferences.AppStartup.NomeProdotto & " - [" & var_global.FileThpAperto & "]"

                        AggiornaLavoriRecenti()
                    Case 2, 3, 4
                        var_global.FileThpAperto = ""
                        var_global.Salvato = False
                        Me.Text = MsgLoaderImp.GetMsg(430)
                        ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                        var_global.CharFact = ScalaPianta

                End Select
            Else
                var_global.FileThpAperto = ""
                var_global.Salvato = False
                Me.Text = MsgLoaderImp.GetMsg(430)
                ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                var_global.CharFact = ScalaPianta
            End If

            'disattiva il checkbox dei limiti per il calcolo
            My.Settings.Limiti3DCalc = False

            If var_global.ParamOnOff Then
                lblOpParam.BackColor = SystemColors.ControlDarkDark
                lblOpParam.ForeColor = SystemColors.ControlLightLight
            Else
                lblOpParam.BackColor = SystemColors.Control
                lblOpParam.ForeColor = SystemColors.ControlText
            End If


            Cursor.Current = Cursors.Default

        End If

        ' The reference-system check below runs even when the dialog was cancelled, and then it
        ' applies to the job that is still open.
        Apri.Dispose()

        Dim docCorr = var_global.getActiveDocument()
        Dim refsys = docCorr.GetRefSys()
        Dim refsysParams = refsys.GetRefSysParams(True)

        ' Datum and projection parameters are reloaded only for a non-automatic reference system
        ' that names both a projection and a datum, and the result is written back to the
        ' document.
        If refsysParams.refSysType <> CubeDoc.CubeRefSys.RefSysTypeEnum.RstGeoAuto AndAlso (refsysParams.gps_predef.Proiezione <> "" And refsysParams.gps_predef.Datum <> "") Then
            RefSystemDatum.Geodesia.LeggeDatumProiezioni(refsysParams.gps_predef.NomePaese, refsysParams.gps_predef.Proiezione, refsysParams.gps_predef.Datum, refsysParams.gps_predef)
            refsys.SetRefSysParams(refsysParams)
        End If


    End Sub

    ''' <summary>
    ''' Saves the job under a new name, either as a project or as a template. Returns True once a
    ''' name has been confirmed in the dialog.
    ''' </summary>
    Friend Function SalvaLavoroConNome() As Boolean

        '=====================
        '=======CMD MENU======
        '=====================

        'Salva il file THP con nome diverso (solo il progetto)

        Dim Salva As SaveFileDialog = New SaveFileDialog()
        Dim pos As Integer
        Dim TStr As String

        ' The dialog starts with the current file's path minus its extension.
        Salva.FileName = System.IO.Path.ChangeExtension(var_global.FileThpAperto, Nothing)
        Salva.Filter = MsgLoaderImp.GetMsg(593) + " (*." + AppReferences.AppStartup.fileExtens + ")|*." + AppReferences.AppStartup.fileExtens + "|" + MsgLoaderImp.GetMsg(592) + " (*." + AppReferences.AppStartup.templateExtens + ")|*." + AppReferences.AppStartup.templateExtens
        Salva.FilterIndex = 0
        Salva.InitialDirectory = var_global.CartellaLavoroAttuale


        If Salva.ShowDialog = Windows.Forms.DialogResult.OK Then
            TStr = Salva.FileName

            ' The path is scanned backwards for the last "\" or ":" and kept up to that character,
            ' for example D:\Jobs\a.x gives D:\Jobs\ and D:a.x gives D:. If neither character is
            ' found, the working folder stays as it was.
            For pos = Len(TStr) To 1 Step -1
                If Mid(TStr, pos, 1) = "\" Or Mid(TStr, pos, 1) = ":" Then
                    var_global.CartellaLavoroAttuale = Mid(TStr, 1, pos)
                    My.Settings.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale
                    Exit For
                End If
            Next

            Select Case Salva.FilterIndex
                Case 1
                    ' The extension is appended when it is missing, for example D:\Jobs\a becomes
                    ' D:\Jobs\a. followed by the project extension. The check is made on the
                    ' lower-cased name.
                    If Not TStr.ToLower.EndsWith("." & AppReferences.AppStartup.fileExtens) Then
                        TStr = TStr & "." & AppReferences.AppStartup.fileExtens
                    End If

                    SalvaLavoro(TStr, False, 1, Nothing) 'salvataggio parziale
                    ' Only the project format becomes the open file and updates the title and the
                    ' recent-jobs list.
                    var_global.FileThpAperto = TStr
                    Me.Text = AppReferences.AppStartup.NomeProdotto & " - [" & var_global.FileThpAperto & "]"

                    AggiornaLavoriRecenti()
                Case 2
                    If Not TStr.ToLower.EndsWith("." & AppReferences.AppStartup.templateExtens) Then
                        TStr = TStr & "." & AppReferences.AppStartup.templateExtens
                    End If

                    ' A template is written to disk, but the open file and the title stay as they
                    ' were.
                    SalvaModelloLavoro(TStr) 'salvataggio modello parziale
            End Select

            Salva.Dispose()
            SalvaLavoroConNome = True
        Else
            Salva.Dispose()
            SalvaLavoroConNome = False
        End If

    End Function

End Class

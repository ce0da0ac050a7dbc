' Handles the periodic autosave and several interactive commands of the main form, each advanced
' one input at a time through the step counter CmdIS.VarCmdS. The commands send selected entities
' or a clicked raster image to an external CAD over DDE, import DEM grids or point files with an
' undo record and an optional .tde copy, and build a DTM from a picked mesh. The picking routines
' turn an input point into screen coordinates of the active 2D or 3D window, let that window find
' a topo point or entity index (Snap_i), and then set or clear its Sel flag, with Shift held
' meaning clear. Picking an entity that carries a block code extends the change to the whole
' block. MemoryBlock, FreeFreeBlock and NewBlockNumber together build and read an old-to-new block
' code table so copied blocks get codes not yet in use.
Option Strict Off
Option Explicit On

Imports CubeOfficeAppCore.CmdInputState
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.InOutData
Imports CubeOfficeAppCore.SelezionaCAD
Imports CubeOfficeAppCore.UpperLayerInterop.WindowsCtrlInterop
Imports UpperInteroperability.CubeDocInterop
Imports CubeOfficeAppCore.UpperLayerInterop
Imports z.rcview

Partial Public Class rito : Inherits System.Windows.Forms.RibbonForm : Implements CubeOfficeAppCore.RitoInterfaceDef

#Region "Variabili globali"

    ''' <summary>
    ''' Shared between ticks so that a tick reaching the interval while SalvaLavoroAuto is still
    ''' running returns at once instead of starting a second save.
    ''' </summary>
    Private Shared Autosaving As Boolean

#End Region

#Region "Proprieta"


#End Region

    '*******************************************************************************
    'Evento
    'Intervallo del Timer di Autosave
    'Parametri
    '
    '
    'Ritorno
    '
    '*******************************************************************************
    Private Sub TimerAutosave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAutosave.Tick

        Dim MinAutosaveRange As Short
        Dim Intervallo As Short
        Dim I As Integer
        Dim NumModal As Integer

        ' The setting counts timer ticks, not a time span: with MinAutosave set to 5, the fifth
        ' tick that passes every check below triggers a save.
        Intervallo = My.Settings.MinAutosave

        ' A setting of zero turns autosave off completely and leaves the counter untouched.
        If Intervallo = 0 Then Exit Sub

        ' No counting while the progress bar is visible, so a long operation does not bring the
        ' next save closer.
        If ProgBar.Visible Then Exit Sub

        NumModal = 0

        ' Each open modal form is counted; a single one is enough to skip this tick, so no save
        ' starts under an open dialog.
        For Each myForm As Form In My.Application.OpenForms
            If myForm.Modal Then
                NumModal = NumModal + 1
            End If
        Next

        If NumModal > 0 Then Exit Sub

        ' The counter grows only on ticks that passed the checks above, so skipped ticks do not
        ' shorten the wait.
        MinAutosave = MinAutosave + 1

        If MinAutosave < Intervallo Then Exit Sub

        ' When a save is still running the counter is not reset, so it keeps rising and the next
        ' free tick saves straight away.
        If Autosaving Then Exit Sub

        ' Reset before saving, so a save that throws still waits a full interval before the next
        ' attempt.
        MinAutosave = 0

        ' Any exception raised by SalvaLavoroAuto is caught and dropped here, so the timer keeps
        ' firing afterwards.
        Try
            Autosaving = True
            SalvaLavoroAuto()
        Catch ex As Exception
        Finally
            ' Cleared in Finally so that a failed save cannot leave every later tick blocked.
            Autosaving = False
        End Try

    End Sub

    '*******************************************************************************
    'Evento
    'Chiamata dalla SysMessage - nel caso di Voce Menù proveniente da una
    '   barra personalizzata
    'Parametri
    '   ByVal StriCmd As String stringa che definisce la voce di menù
    '   ByVal entGrafiche As CubeDisPianta oggetto entità grafiche
    'Ritorno
    '
    '*******************************************************************************
    Friend Sub TrasmettiToCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        'PSCript in uso: Incolla_Inserisci, Importa immagine del terreno
        Dim Liv As CubeDoc.CubeLayers
        Dim MyQuote As Short
        Dim modulo As String
        Dim param As String
        Dim rigaTmp As String
        Dim ValTipoSnap As Short
        Dim CoordImp As CubeDoc.Types.co3d
        Dim Letto As Boolean
        Dim deltaAng As Double
        Dim ActiveW As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum

        ' Read once at the start; it decides which warning text is shown when confirming without a
        ' selection.
        ActiveW = CubeOfficeAppCore.getActiveWindow


        ' Step 1 takes either the localized option text 1138, which switches to raster picking in
        ' step 3, or any other input, which is handled as a selection click by SelezioneGenerale.
        If CmdIS.VarCmdS = 1 Then
            If StriCmd = MsgLoaderImp.GetMsg(1138) Then
                CmdIS.VarCmdS = 3
                LblIstruz.Text = MsgLoaderImp.GetMsg(1856)
                CmdIS.VarCmdOpDef = ""
            Else
                SelezioneGenerale(StriCmd)
            End If
            Exit Sub
        End If

        ' Step 2 reacts only to the confirm text 601; any other input in step 2 falls through
        ' every branch and changes nothing.
        If CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            'Conferma della selezione;al 2° giro possibile anche l'inserimento di coordinate
            If Not SelezioneAttiva(3) Then
                ' With nothing selected the step is moved back by one to step 1, so the user can
                ' keep selecting; table and drawing windows get different warning texts.
                If ActiveW = AppWindowIDs.ActiveWindowEnum.WindowTable Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1430), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Else
                    MessageBox.Show(MsgLoaderImp.GetMsg(1416), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                End If

                Exit Sub
            End If

            Dim effettuatoDDE As Boolean
            Dim myCADDDE As CubeOfficeAppCore.CAD_DDE
            ' A new CAD_DDE object is created for each transfer; TrasmettiEntita reports whether
            ' the entities were actually sent.
            myCADDDE = New CubeOfficeAppCore.CAD_DDE
            effettuatoDDE = myCADDDE.TrasmettiEntita

            ' Graphics are redrawn and success is reported only when the transfer happened; the
            ' command returns to step 1 in both cases.
            If effettuatoDDE Then
                RigeneraGrafica(False)
                MessageBox.Show(MsgLoaderImp.GetMsg(1857), MsgLoaderImp.GetMsg(1858), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Back to step 1 with 601 as the default option, so the next confirmation sends the
            ' new selection.
            LblIstruz.Text = MsgLoaderImp.GetMsg(1137)
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
            Exit Sub
        End If

        ' Step 3 waits for a point that lands on a raster image.
        If CmdIS.VarCmdS = 3 Then
            ' EstraiCoordinate turns the typed or clicked input into real coordinates; when it
            ' fails the step stays at 3 and the input is ignored.
            Letto = EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "")

            If Letto Then
                Dim xs As Single
                Dim ys As Single
                Dim ir As Short


                ' IndiceImmagine works in screen coordinates of the 2D view, so the real point is
                ' converted first.
                xs = mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x)
                ys = mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y)


                ir = mCAD2DWindow.IndiceImmagine(xs, ys)
                ' -1 means no image under the point; the command then stays in step 3 and waits
                ' for another point.
                If ir <> -1 Then
                    'Evidenzio l'immagine
                    mCAD2DWindow.EvidenziaRaster(ir, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                    'Invio WMF al CAD via DDE
                    Dim effettuatoDDE As Boolean
                    Dim oCAD_DDE = New CAD_DDE
                    ' The raster is identified by its index on the sheet as found above.
                    effettuatoDDE = oCAD_DDE.TrasmettiRaster(ir)


                    If effettuatoDDE Then MessageBox.Show(MsgLoaderImp.GetMsg(1857), MsgLoaderImp.GetMsg(1858), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' After a raster is found the command goes back to step 1, whether or not the
                    ' DDE transfer succeeded.
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1137)
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
                End If
            End If

            Exit Sub
        End If


    End Sub

    '*******************************************************************************
    'Evento
    'Importa DEM da Shape File
    'Parametri
    '
    '
    'Ritorno
    '
    '*******************************************************************************
    Friend Sub ImportaDEM(ByVal StriCmd As String)
        'PSCript Modulo MD_Menu Questo PSCript va integrato con le custom in VB6
        'ATTENZIONE che fa uso delle finestre custom!
        Dim CodIniPr As Short
        Dim modulo As String
        Dim param As String
        Dim rigaTmp As String
        Dim filepegeo As String
        Dim NumPunti As Integer
        Dim NumCls As Integer
        Dim Ritornoinp As Integer
        Dim NDatum As String
        Dim CaricaDati As Boolean
        Dim Letto As Boolean
        Dim ValTipoSnap As Short
        Dim scala As Double
        Dim param1 As String
        Dim param2 As String
        Dim IdOrigineOk As Integer
        Dim IdOrigineTmp As Integer
        Dim ActiveW As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum
        Dim myFile As String
        Dim NtabFr As Integer
        Dim NRighe As Integer
        Dim NCol As Integer
        Dim dimcella As Double
        Dim p0 As CubeDoc.Types.co3d

        ' The window active at start is saved into the undo record below.
        ActiveW = CubeOfficeAppCore.getActiveWindow

        ' Only step 1 with a non-blank command text starts an import; the trimmed text becomes the
        ' name of the new DEM.
        If CmdIS.VarCmdS = 1 AndAlso
           StriCmd.Trim <> "" Then

            ' Names longer than 30 characters after trimming are refused before any dialog opens.
            If StriCmd.Trim().Length > 30 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1859), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Each "|" in the name becomes "_", so the stored name holds no pipe character.
            StriCmd = StriCmd.Replace("|", "_")

            ' The name goes into LocalVarString(0), the slot read by the import routines below.
            LocalVarString(0) = StriCmd.Trim
            '-- finestra di dialogo per importazione file shape
            Dim dlg As New OpenFileDialog
            dlg.FileName = ""
            ' Five filter entries: three for .asc grids, one for .xyz points and one for .tde
            ' files labelled with the product name from the registry, falling back to
            ' NomeProdotto.
            dlg.Filter = MsgLoaderImp.GetMsg(1860) + " (*.asc)|*.asc|" + MsgLoaderImp.GetMsg(1861) + " (*.asc)|*.asc|" + MsgLoaderImp.GetMsg(1862) + " (*.asc)|*.asc|" + MsgLoaderImp.GetMsg(1863) + " (*.xyz)|*.xyz|" + MsgLoaderImp.GetMsg(1864) + " " + GetSetting(AppReferences.AppStartup.ChiaveRegistroN, "generale", "nomeprg", AppReferences.AppStartup.NomeProdotto) + " (*.tde)|*.tde"
            ' OpenFileDialog numbers its filters from 1, and the Select Case below branches on the
            ' index the user leaves chosen.
            dlg.FilterIndex = 0

            If dlg.ShowDialog() = DialogResult.OK Then
                myFile = dlg.FileName

                Dim myDEMs As CubeDoc.CubeDEMs
                myDEMs = var_global.getActiveDocument.GetDEMs

                ' The undo record is written only when the chosen file exists; otherwise nothing
                ' changes and the command stays in step 1.
                If System.IO.File.Exists(myFile) Then
                    'passo alla finestra di undo solo se sono convinto di poter importare il file
                    'UNDO 
                    Cursor.Current = Cursors.WaitCursor

                    ' The undo record holds the command code, the active window and the DEM count
                    ' before import, and is closed before any DEM is added.
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(CShort(UnDoTypeEnum.ImportaDEM)) 'cod
                    var_global.MemUndo.Write(CShort(ActiveW))
                    var_global.MemUndo.Write(myDEMs.GetCount)

                    var_global.MemUndo.Close()
                    Dim oDem As CubeDoc.CubeDEM

                    Dim importedDemIndex As Integer

                    ' FilterIndex picks the parser: 1 to 3 read .asc grids, 4 reads .xyz points, 5
                    ' loads a .tde file.
                    Select Case dlg.FilterIndex
                        Case 1, 2, 3
                            ' A DEM is returned only on success; each import also reports its
                            ' index through importedDemIndex.
                            oDem = ImportaDEMascPuglia(myFile, LocalVarString(0), importedDemIndex)
                            If Not IsNothing(oDem) Then
                                MessageBox.Show(MsgLoaderImp.GetMsg(1865), MsgLoaderImp.GetMsg(1866), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                SalvaDEMtde(oDem)
                            End If
                        Case 4
                            oDem = ImportaDEMXYZ(myFile, LocalVarString(0), importedDemIndex)
                            If Not IsNothing(oDem) Then
                                MessageBox.Show(MsgLoaderImp.GetMsg(1865), MsgLoaderImp.GetMsg(1866), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                SalvaDEMtde(oDem)
                            End If
                        Case 5
                            ' Loading a .tde file gives no success message and no offer to save it
                            ' again.
                            ImportaTDE(myFile, LocalVarString(0))
                    End Select

                    ' Disposing the dialog is harmless when done twice, so the Dispose after this
                    ' block can run on every path.
                    dlg.Dispose()

                    '-- fermo il comando
                    InviaComando(MsgLoaderImp.GetMsg(1088), True)
                    ' Ending the command, updating the project state and resetting commands happen
                    ' only after a file was processed; a cancelled dialog leaves the command in
                    ' step 1.
                    AggiornaAutoGestioneProgetto()
                    Rito_ResettaComandi.ResettaComandi()
                    Cursor.Current = Cursors.Default
                End If
            End If

            dlg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Offers to store an imported DEM as a .tde file; cancelling the dialog leaves the DEM in the
    ''' document and writes no file.
    ''' </summary>
    Private Sub SalvaDEMtde(ByVal dem As CubeDoc.CubeDEM)
        Using saveDialog As New SaveFileDialog
            saveDialog.FileName = ""
            ' The filter text is built from message 1867 and the product name from the registry,
            ' with NomeProdotto as fallback.
            saveDialog.Filter = MsgLoaderImp.GetMsg(1867) + GetSetting(AppReferences.AppStartup.ChiaveRegistroN, "generale", "nomeprg", AppReferences.AppStartup.NomeProdotto) + " (*.tde)|*.tde"

            If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Cursor.Current = Cursors.WaitCursor
                Dim saveFile = saveDialog.FileName

                ' DEMSaver.SalvaDEMbin writes the DEM to the path the user chose; Using disposes
                ' the dialog whether or not a file was saved.
                DEMSaver.SalvaDEMbin(dem, saveFile)

                Cursor.Current = Cursors.Default
            End If
        End Using
    End Sub

  
    '*******************************************************************************
    'Evento
    'Estrae DTM partendo da un DEM dato da selezione grafica  2D/3D
    'Parametri
    '
    '
    'Ritorno
    '
    '*******************************************************************************
    Friend Sub EstraiDTMdaDEM(ByVal StriCmd As String)

        Dim Disp As CubeDoc.CubeEntDisPianta
        Dim myCubeDoc As CubeDoc.CubeDocument
        Dim myCubeDEMs As CubeDoc.CubeDEMs

        Dim ActW As Long
        Dim coord As CubeDoc.Types.co3d
        Dim ValTipoSnap As Short
        Dim Snap_i As Integer
        Dim Snap_Sub_i As Integer
        Dim itab As Integer
        Dim Selezionato As Boolean

        ' Document, drawing entities and DEM list are read each call, so the current active
        ' document is always used.
        myCubeDoc = var_global.getActiveDocument
        Disp = myCubeDoc.GetEntDisPianta
        myCubeDEMs = myCubeDoc.GetDEMs

        ' Only step 2 is handled; there the input must pick a mesh entity.
        If CmdIS.VarCmdS = 2 Then
            ' SelezionaSingolaEntCAD returns True whenever the input gives coordinates, so Snap_i
            ' is checked separately to know whether an entity was hit.
            Selezionato = SelezionaSingolaEntCAD(Disp, StriCmd, ValTipoSnap, Snap_i, Snap_Sub_i, coord)

            If Selezionato Then
                ' A point that hits no entity does nothing and the command stays in step 2.
                If Snap_i > 0 Then
                    Dim ent As CubeDoc.Types.Disegno
                    ent = Disp.EntDisPiantaByIndex(Snap_i)
                    ' Four checks, each ending the call with a warning and leaving step 2: the
                    ' entity must be a mesh, its Flags must equal 1, it must have at least 3
                    ' vertices in Num, and the document must hold at least one DEM.
                    If Not ent.Tipo = CubeDoc.Types.EntityTypeEnum.MeshEnt Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If Not ent.Flags = 1 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1868), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If ent.Num < 3 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1687), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    If myCubeDEMs.GetCount = 0 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1871), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    ' The extraction method is read from LocalVarInteger(0), filled earlier in the
                    ' command by other code.
                    Dim method As Short = CmdExternalData.LocalVarInteger(0)
                    Cursor.Current = Cursors.WaitCursor

                    ' DTMdaDEM gets the whole document and the mesh index; the result shows only
                    ' after the redraw that follows.
                    ElabDEM.DTMdaDEM(myCubeDoc, Snap_i, method)

                    RigeneraGrafica(False)
                    Cursor.Current = Cursors.Default
                    'passo al comando successivo
                    LblIstruz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1305)
                    ' Back to step 1 with no default option, ready for the next part of the
                    ' command.
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = ""
                End If
            End If

            Exit Sub
        End If

    End Sub


    '*******************************************************************************
    'Comando
    'Seleziona entità dal CAD grafico 2D/3D
    '*******************************************************************************
    Private Sub SelezioneConFiltro()

        Dim frm As frm_selezione
        Dim ActW As AppWindowIDs.ActiveWindowEnum

        ' The active window is given to frm_selezione so the dialog knows which view it selects
        ' in.
        ActW = CubeOfficeAppCore.getActiveWindow
        frm = New frm_selezione(ActW)
        ' Opens the dialog on the topo points tab; SelezioneConProprieta opens the same form on
        ' the CAD tab.
        frm.TabControl.SelectedTab = frm.TabPuntiTopo
        frm.ShowDialog()
        frm.Dispose()

        ' Annulla is read after the dialog closes and reset at once, so a cancellation does not
        ' carry over to the next command; on cancel no redraw is done.
        If var_global.Annulla Then
            var_global.Annulla = False
            Exit Sub
        End If

        RigeneraGrafica(False)


    End Sub

    ''' <summary>
    ''' Same flow as SelezioneConFiltro, opening the dialog on the CAD entities tab instead.
    ''' </summary>
    Sub SelezioneConProprieta()

        Dim frm As frm_selezione
        Dim ActW As AppWindowIDs.ActiveWindowEnum

        ActW = CubeOfficeAppCore.getActiveWindow
        frm = New frm_selezione(ActW)
        frm.TabControl.SelectedTab = frm.TabCAD
        frm.ShowDialog()
        frm.Dispose()

        If var_global.Annulla Then
            var_global.Annulla = False
            Exit Sub
        End If

        RigeneraGrafica(False)

    End Sub

    '*******************************************************************************
    'Comando Selezione
    'Seleziona entità da comando generale - 05.12.2010
    '*******************************************************************************
    Sub SelezioneGenerale(ByVal StriCmd As String, Optional ByRef Snap_elem As Integer = 1, Optional ByRef Snap_i As Integer = 0)

        Dim ActW As AppWindowIDs.ActiveWindowEnum
        Dim cdsx As Single
        Dim cdsy As Single
        Dim Liv As CubeDoc.CubeLayers
        Dim coord As CubeDoc.Types.co3d
        Dim ValTipoSnap As Short
        Dim Snap_sub_i As Integer
        Dim Disp As CubeDoc.CubeEntDisPianta
        Dim Pt As CubeDoc.CubePuntiTopo
        Dim myCubeDoc As CubeDoc.CubeDocument

        ' The pick point is ScrClick, the last mouse position in screen coordinates, not a
        ' coordinate parsed from StriCmd; StriCmd only selects the two dialog options.
        ActW = CubeOfficeAppCore.getActiveWindow
        myCubeDoc = var_global.getActiveDocument
        Liv = myCubeDoc.GetLayers()
        Pt = myCubeDoc.GetPuntiTopo
        Disp = myCubeDoc.GetEntDisPianta

        'PSCript Modulo varGlobal
        If StriCmd = MsgLoaderImp.GetMsg(1134) Then
            SelezioneConProprieta()
            Exit Sub
        End If

        If StriCmd = MsgLoaderImp.GetMsg(1141) Then
            SelezioneConFiltro()
            Exit Sub
        End If

        ' Topo points are searched first; in the table window neither search runs and Snap_i keeps
        ' the value the caller passed, 0 by default.
        If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
            mCAD2DWindow.RicercaPuntiTopo2D(ScrClick.X, ScrClick.Y, Snap_i)
        ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
            mCAD3DWindow.RicercaPuntiTopo3D(ScrClick.X, ScrClick.Y, Snap_i)
        End If

        ' A hit topo point takes precedence: CAD entities are searched only when no point was
        ' found.
        If Snap_i > 0 Then
            With Pt.PointByIndex(Snap_i)
                ' Without Shift the point is selected and highlighted; with Shift it is
                ' deselected, grips are cleared with TipoGrips = 0 and everything is redrawn.
                If Not ShiftPress Then
                    .Sel = True
                    EvidenziaPuntoTopo(Snap_i)

                Else
                    .Sel = False
                    'clear grips
                    TipoGrips = 0
                    RigeneraGrafica(False)
                End If
            End With
        Else
            'Entita
            If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
                ' The last argument 0 is the selection type passed to the window's own search.
                mCAD2DWindow.SelezioneCAD(ScrClick.X, ScrClick.Y, Snap_i, Snap_sub_i, 0)
            ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
                mCAD3DWindow.SelezioneCAD3D(ScrClick.X, ScrClick.Y, Snap_i, Snap_sub_i, 0)
            End If

            ' The sub-element index goes back to the caller through the ByRef Snap_elem, for
            ' example the segment of a polyline that was hit.
            Snap_elem = Snap_sub_i

            If Snap_i > 0 Then
                With Disp.EntDisPiantaByIndex(Snap_i)
                    If Not ShiftPress Then
                        .Sel = True
                        ' An entity with a nonzero block code pulls in its whole block, so
                        ' clicking one line of a block with code 7 selects every visible, unlocked
                        ' entity with code 7.
                        If .NumBlocco > 0 Then SelezionaBlocco(Disp, .NumBlocco)
                        EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                        'Evidenzio l'entità selezionata con attributi
                    Else
                        .Sel = False
                        If .NumBlocco > 0 Then ToglieSelezioneBlocco(Disp, .NumBlocco)
                        RigeneraGrafica(False)
                    End If
                End With
            Else
                ' Nothing was hit: the click is stored in real coordinates as P1Click and SelFin
                ' is set, leaving the point for the code that runs next.
                If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
                    P1Click.x = mCAD2DWindow.R2S2D.ScreenToRealX(ScrClick.X)
                    P1Click.y = mCAD2DWindow.R2S2D.ScreenToRealY(ScrClick.Y)
                ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
                    P1Click.x = mCAD3DWindow.R2S3D.ScreenToRealX3D(ScrClick.X)
                    P1Click.y = mCAD3DWindow.R2S3D.ScreenToRealY3D(ScrClick.Y)
                End If
                SelFin = True
            End If
        End If

    End Sub

    '*******************************************************************************
    'Comando
    'Seleziona solo entità CAD da comando generale - 22.11.2010
    '*******************************************************************************
    Public Sub SelezionaSoloCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta, Optional ByVal TipoEnt As Short = 0)

        Dim cdsx As Single
        Dim cdsy As Single
        Dim Snap_i As Integer
        Dim SnapElem As Integer
        Dim coord As CubeDoc.Types.co3d
        Dim letto As Boolean
        Dim dentroaShape As Short

        Dim ActW As AppWindowIDs.ActiveWindowEnum
        ActW = CubeOfficeAppCore.getActiveWindow

        If StriCmd = MsgLoaderImp.GetMsg(1134) Then
            'Se prima era in corso una modifica,allora devo smetterla inizializzando
            'tutto ed evidenziando le entità selezionate
            SelezioneConProprieta()
            Exit Sub
        End If

        ' The snap type read by EstraiCoordinate lands in dentroaShape and is not used further
        ' here.
        letto = EstraiCoordinate(StriCmd, coord, dentroaShape, 0, "")

        Dim snapDx As Single
        Dim snapDy As Single

        If letto Then

            ' Unlike SelezioneGenerale, the search starts from the coordinates in StriCmd,
            ' converted to screen coordinates of the active view.
            If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
                snapDx = mCAD2DWindow.R2S2D.RealToScreenX(coord.x)
                snapDy = mCAD2DWindow.R2S2D.RealToScreenY(coord.y)

                'Ricerca selezione CAD
                mCAD2DWindow.SelezioneCAD(snapDx, snapDy, Snap_i, SnapElem, 0)
            ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
                ' In 3D the real point is first taken relative to OrigineVista3D, because the 3D
                ' conversion works in coordinates relative to the view origin.
                snapDx = mCAD3DWindow.R2S3D.RealToScreenX3D(coord.x - mCAD3DWindow.R2S3D.OrigineVista3D.x)
                snapDy = mCAD3DWindow.R2S3D.RealToScreenY3D(coord.y - mCAD3DWindow.R2S3D.OrigineVista3D.y)
                'Ricerca selezione CAD
                mCAD3DWindow.SelezioneCAD3D(snapDx, snapDy, Snap_i, SnapElem, 0)

            End If


            If Snap_i > 0 Then
                Dim ent As CubeDoc.Types.Disegno
                ent = entGrafiche.EntDisPiantaByIndex(Snap_i)
                ' TipoEnt 0 accepts any entity; a positive value rejects a hit of another type
                ' with a warning and changes no selection.
                If TipoEnt > 0 Then
                    If Not ent.Tipo = TipoEnt Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1872), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If
                With ent
                    If Not ShiftPress Then
                        .Sel = True
                        If .NumBlocco > 0 Then SelezionaBlocco(entGrafiche, .NumBlocco)
                        EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                        'Evidenzio l'entità selezionata con attributi

                    Else
                        .Sel = False
                        If .NumBlocco > 0 Then ToglieSelezioneBlocco(entGrafiche, .NumBlocco)
                        RigeneraGrafica(False)
                    End If
                End With
            Else
                ' With no hit, P1Click is stored in the same frame used for the screen conversion:
                ' absolute in 2D, relative to OrigineVista3D in 3D.
                If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
                    P1Click = coord
                ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
                    P1Click.x = coord.x - mCAD3DWindow.R2S3D.OrigineVista3D.x
                    P1Click.y = coord.y - mCAD3DWindow.R2S3D.OrigineVista3D.y
                End If
                SelFin = True
            End If

        End If

    End Sub

    '*******************************************************************************
    'Funzione
    'Selezione Singola entita CAD 2D/3D
    'Parametri
    'Ritorno
    'True se è stata selezionata un'entita/Punto,false se è stato inserito un Punto libero
    '*******************************************************************************
    Public Function SelezionaSingolaEntCAD(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal StriCmd As String, ByRef ValTipoSnap As Short, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CoordImp As CubeDoc.Types.co3d) As Boolean
        'PSCript ModuloBase  Commenti PSCript tutti gli oggetti, punti di inclinometro
        '                    ed anche entità CAD snappate
        Dim cdsx As Single
        Dim cdsy As Single
        Dim Letto As Boolean

        Dim ActW As AppWindowIDs.ActiveWindowEnum
        ActW = CubeOfficeAppCore.getActiveWindow

        ' Returns False only when the input gives no coordinates; a point that hits nothing still
        ' returns True, so callers must test Snap_i.
        Letto = EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "")

        If Not Letto Then Return False

        ' In the table window no search is made and Snap_i and Snap_Sub_i are returned unchanged.
        If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
            'estraggo le coordinate virtuali dell'input
            Dim snapDx As Single
            Dim snapDy As Single

            snapDx = mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x)
            snapDy = mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y)

            'Individuo l'entita selezionata o il punto topo
            mCAD2DWindow.SelezioneCAD(snapDx, snapDy, Snap_i, Snap_Sub_i, 0)
        ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
            'estraggo le coordinate virtuali dell'input
            Dim snapDx As Single
            Dim snapDy As Single

            ' The 3D search expects screen coordinates of a point relative to OrigineVista3D, as
            ' in SelezionaSoloCAD.
            snapDx = mCAD3DWindow.R2S3D.RealToScreenX3D(CoordImp.x - mCAD3DWindow.R2S3D.OrigineVista3D.x)
            snapDy = mCAD3DWindow.R2S3D.RealToScreenY3D(CoordImp.y - mCAD3DWindow.R2S3D.OrigineVista3D.y)

            'Individuo l'entita selezionata o il punto topo
            mCAD3DWindow.SelezioneCAD3D(snapDx, snapDy, Snap_i, Snap_Sub_i, 0)

        End If

        ' CoordImp and ValTipoSnap are returned in every case that reaches here, so a caller can
        ' use the typed point even when nothing was hit.
        Return True

    End Function

    '*******************************************************************************
    'Comando Selezione
    'Gestione sia dell'input manuale che da mouse dei PUNTITOPO in fase di selezione-29.05.2016
    '*******************************************************************************
    Private Sub SelezionePuntiTopo(ByVal StriCmd As String)

        Dim ActW As AppWindowIDs.ActiveWindowEnum
        Dim cdsx As Single
        Dim cdsy As Single
        Dim Liv As CubeDoc.CubeLayers
        Dim coord As CubeDoc.Types.co3d
        Dim ValTipoSnap As Short
        Dim Snap_i As Integer
        Dim Pt As CubeDoc.CubePuntiTopo
        Dim myCubeDoc As CubeDoc.CubeDocument


        ActW = CubeOfficeAppCore.getActiveWindow
        myCubeDoc = var_global.getActiveDocument
        Liv = myCubeDoc.GetLayers()
        Pt = myCubeDoc.GetPuntiTopo

        ' Text 1141 opens the filter dialog; any other input is parsed as a point.
        If StriCmd = MsgLoaderImp.GetMsg(1141) Then
            'Cambio il tipo di selezione
            SelezioneConFiltro()
            Exit Sub
        End If

        ' Only topo points are searched here; CAD entities under the point are ignored.
        If EstraiCoordinate(StriCmd, coord, ValTipoSnap, 0, "") Then
            If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
                'estraggo le coordinate virtuali dell'input
                Dim snapDx As Single
                Dim snapDy As Single


                snapDx = mCAD2DWindow.R2S2D.RealToScreenX(coord.x)
                snapDy = mCAD2DWindow.R2S2D.RealToScreenY(coord.y)

                'Individuo l'entita  o il punto topo
                mCAD2DWindow.RicercaPuntiTopo2D(snapDx, snapDy, Snap_i)
            ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
                'estraggo le coordinate virtuali dell'input
                Dim snapDx As Single
                Dim snapDy As Single

                ' Same view-origin shift as in the other 3D picks, so typed 3D coordinates match
                ' what the 3D search expects.
                snapDx = mCAD3DWindow.R2S3D.RealToScreenX3D(coord.x - mCAD3DWindow.R2S3D.OrigineVista3D.x)
                snapDy = mCAD3DWindow.R2S3D.RealToScreenY3D(coord.y - mCAD3DWindow.R2S3D.OrigineVista3D.y)

                'Individuo l'entita selezionata o il punto topo
                mCAD3DWindow.RicercaPuntiTopo3D(snapDx, snapDy, Snap_i)
            End If

            ' Select and highlight without Shift, deselect and redraw with Shift, as in
            ' SelezioneGenerale.
            If Snap_i > 0 Then
                With Pt.PointByIndex(Snap_i)
                    If Not ShiftPress Then
                        .Sel = True
                        'Evidenzio il punto topo
                        EvidenziaPuntoTopo(Snap_i)

                    Else
                        .Sel = False
                        'clear grips
                        TipoGrips = 0
                        RigeneraGrafica(False)
                    End If
                End With
            Else
                ' With no point hit, P1Click and SelFin are set so the input can act as the first
                ' corner of a later selection.
                If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Then
                    P1Click = coord
                ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
                    P1Click.x = coord.x - mCAD3DWindow.R2S3D.OrigineVista3D.x
                    P1Click.y = coord.y - mCAD3DWindow.R2S3D.OrigineVista3D.y
                End If

                SelFin = True
            End If
        End If


    End Sub

    '*******************************************************************************
    'Procedura
    'Ricerca di tutte le entità CAD che formano un elemento/blocco e le seleziona
    'Parametri
    '   ByVal entGrafiche As CubeDisPianta oggetto entità grafiche
    '   ByVal CodeBlocco Codice del blocco da ricercare
    'Ritorno
    '
    '*******************************************************************************
    Public Sub SelezionaBlocco(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal CodeBlocco As Short)

        Dim Disegno As CubeDoc.Types.Disegno
        Dim nument As Integer
        Dim i As Integer

        Dim Liv As CubeDoc.CubeLayers
        Dim Layer As CubeDoc.Types.Layer

        ' Layers are read from the active document, so entGrafiche must belong to that document
        ' for the layer indexes to match.
        Liv = var_global.getActiveDocument.GetLayers()

        With entGrafiche
            nument = .GetCount

            ' Entities are numbered from 1 to GetCount; every entity is visited, so the cost grows
            ' with drawing size.
            For i = 1 To nument
                Disegno = entGrafiche.EntDisPiantaByIndex(i)
                Layer = Liv.LayerByIndex(Disegno.Layer)
                ' Entities on hidden or locked layers are skipped, so a block spread over such
                ' layers is only partly selected; a block code 7 with three entities, one on a
                ' locked layer, gets two selected.
                If Layer.Visibile And Not Layer.Bloccato Then
                    If Disegno.NumBlocco = CodeBlocco Then
                        Disegno.Sel = True
                    End If
                End If
            Next
        End With

    End Sub

    '*******************************************************************************
    'Procedura
    'Toglie la selezione di tutte le entità CAD che formano un elemento/blocco
    'Parametri
    '   ByVal entGrafiche As CubeDisPianta oggetto entità grafiche
    '   ByVal CodeBlocco Codice del blocco da non selezionare
    'Ritorno
    '
    '*******************************************************************************
    Public Sub ToglieSelezioneBlocco(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal CodeBlocco As Short)

        Dim Disegno As CubeDoc.Types.Disegno
        Dim nument As Integer
        Dim i As Integer

        Dim Liv As CubeDoc.CubeLayers
        Dim Layer As CubeDoc.Types.Layer

        Liv = var_global.getActiveDocument.GetLayers()

        With entGrafiche
            nument = .GetCount

            ' Mirror of SelezionaBlocco: same scan from 1 to GetCount, clearing Sel instead of
            ' setting it.
            For i = 1 To nument
                Disegno = entGrafiche.EntDisPiantaByIndex(i)
                Layer = Liv.LayerByIndex(Disegno.Layer)
                ' Entities on hidden or locked layers keep their selection state, so they may stay
                ' selected after the rest of the block is cleared.
                If Layer.Visibile And Not Layer.Bloccato Then
                    If Disegno.NumBlocco = CodeBlocco Then
                        Disegno.Sel = False
                    End If
                End If
            Next
        End With

    End Sub

    '*******************************************************************************
    'Funzione
    'Ricerca primo numero blocco libero (utile quindi per il COPIA/INCOLLA)
    'Parametri:  NewBlock le variabili esterne allocate in caso di ripetute chiamate
    'Ritorno:    Il nuovo code identificativo libero
    '*******************************************************************************
    Private Function FreeFreeBlock(ByRef NewBlock() As Short) As Short

        Dim Disegno As CubeDoc.Types.Disegno
        Dim numentDisegno As Integer
        Dim i As Integer
        Dim j As Integer
        Dim IDblocco As Short

        Dim ActW As AppWindowIDs.ActiveWindowEnum
        ' Free codes are searched only for the 2D and 3D drawing windows; the table window and any
        ' other window get 0.
        ActW = CubeOfficeAppCore.getActiveWindow

        With var_global.getActiveDocument.GetEntDisPianta
            If ActW = AppWindowIDs.ActiveWindowEnum.Window2D Or ActW = AppWindowIDs.ActiveWindowEnum.WIndow3D Then
                'ENTITA CAD
                IDblocco = 1
                ' Tries codes from 1 upward and returns the first one used neither by a document
                ' entity nor by NewBlock; each try scans every entity again.
                Do
                    'Cerco tra quelli definiti della sessione
                    numentDisegno = .GetCount

                    'Esisteva il blocco?
                    For i = 1 To numentDisegno
                        ' A code already used by an entity jumps to ContaBlocchi to try the next
                        ' code.
                        If .EntDisPiantaByIndex(i).NumBlocco = IDblocco Then
                            GoTo ContaBlocchi
                        End If
                    Next i
                    'Cerco anche tra quelli che verranno creati
                    For i = 1 To NewBlock.GetUpperBound(0)
                        ' NewBlock is scanned from index 1, so codes handed out earlier in the
                        ' same copy are skipped too; index 0 is never checked.
                        If NewBlock(i) = IDblocco Then GoTo ContaBlocchi
                    Next i
                    ' Example: entities use codes 1 and 2 and NewBlock(1) is 3, so codes 1, 2 and
                    ' 3 are rejected in turn and 4 is returned.
                    FreeFreeBlock = IDblocco
                    Exit Function
ContaBlocchi:
                    ' The search stops after 32760, keeping the code within Short range; with
                    ' every code taken the loop ends and the function returns 0.
                    IDblocco = IDblocco + 1
                Loop Until IDblocco > 32760

            ElseIf ActW = AppWindowIDs.ActiveWindowEnum.WindowTable Then
                ' A table window gets no block code.
                FreeFreeBlock = 0
            End If
        End With
        ' Reached when no code was returned above, so 0 here means no free code was found or the
        ' window has no drawing entities.
        FreeFreeBlock = 0

        Exit Function

    End Function

    '*******************************************************************************
    'Procedura
    'Dato un gruppo di codici identificativi ne salva in apposite tabelle i codici e  i nuovi
    'Parametri:  OldBlock le variabili esterne allocate in caso di ripetute chiamate con codici vecchi
    '            NewBlock le variabili esterne allocate in caso di ripetute chiamate con codici nuovi
    'Ritorno:
    '*******************************************************************************
    Public Sub MemoryBlock(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByRef OldBlock() As Short, ByRef NewBlock() As Short)

        Dim i As Integer
        Dim k As Integer
        Dim j As Integer

        Dim Vecchionumblocco As Short
        Dim newNumblocco As Short

        Dim Disegno As CubeDoc.Types.Disegno

        Dim nument As Integer

        ' Entries are written from index 1 upward; index 0 of both arrays is not used.
        j = 0

        With entGrafiche
            'Numero entità di disegno
            nument = .GetCount

            ' Each selected entity with a nonzero block code adds its code once, in drawing order.
            For i = 1 To nument

                Disegno = entGrafiche.EntDisPiantaByIndex(i)

                If Disegno.Sel AndAlso Disegno.NumBlocco <> 0 Then

                    ' A code already in OldBlock is skipped, so entities of the same block share
                    ' one table entry.
                    For k = 1 To OldBlock.GetUpperBound(0)
                        If Disegno.NumBlocco = OldBlock(k) Then GoTo SaltaScrivi
                    Next k
                    j = j + 1

                    ' Both arrays grow together and stay parallel: OldBlock(j) is always paired
                    ' with NewBlock(j).
                    ReDim Preserve OldBlock(j)
                    ReDim Preserve NewBlock(j)
                    OldBlock(j) = Disegno.NumBlocco
                    ' After the ReDim, NewBlock(j) is still 0, which FreeFreeBlock never returns,
                    ' so the new code differs from every code given out so far. Example: with
                    ' codes 1 to 9 in use and selected blocks 5, 5 and 9, OldBlock becomes {5, 9}
                    ' and NewBlock {10, 11}.
                    NewBlock(j) = FreeFreeBlock(NewBlock)

                End If
SaltaScrivi:
            Next

        End With

    End Sub

    '*******************************************************************************
    'Funzione
    'Dato un primo numero blocco verifica se compare nella tabella Old e restituisce
    'quello corrispondente New 0 nullo
    'Parametri:  Block codice da verificare nella Vecchia tabella
    '            OldBlock le variabili esterne allocate in caso di ripetute chiamate con  codici nuovi
    '             NewBlock le variabili esterne allocate in caso di ripetute chiamate con  codici vecchi
    'Ritorno:
    '*******************************************************************************
    Public Function NewBlockNumber(ByVal Block As Short, ByVal OldBlock() As Short, ByVal NewBlock() As Short) As Short

        Dim j As Integer

        ' Searches the table built by MemoryBlock from index 1; with tables {5, 9} to {10, 11},
        ' Block 9 returns 11.
        For j = 1 To OldBlock.GetUpperBound(0)
            If OldBlock(j) = Block Then
                NewBlockNumber = NewBlock(j)
                Exit Function
            End If
        Next

        ' 0 means the code is not in the table; for example Block 3 with the tables above.
        NewBlockNumber = 0

    End Function

#Region "marks for deletion"
    ''' <summary>
    ''' The body is empty, so a call changes no selection state.
    ''' </summary>
    Private Sub obsolete_SelezioneConFinestra(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal Intersez As Boolean)
        'PSCript Modulo MD_Menu  Selezione/selezione entita con finestra grafica
        'PSCript Modulo CharOperations  Commenti PSCript tutti gli oggetti, punti di inclinometro
        '                    ed anche entità CAD snappate
    End Sub

    Private Sub obsolete_SelezioneConFinestra3D(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal Intersez As Boolean)
        'PSCript Modulo MD_Menu  Selezione/selezione entita con finestra grafica
    End Sub

    ''' <summary>
    ''' Returns -1 for every input, the value TrasmettiToCAD reads as no image under the point.
    ''' </summary>
    Private Function obsolete_IndiceImmagine(ByVal cdsx As Single, ByVal cdsy As Single) As Short
        'PSCript Classe rtfClass
        'Ritorna l'indice sulla tavola del raster passando coordinate schermo 2D
        Return -1
    End Function


    ''' <summary>
    ''' The body is empty, so Snap_i and Snap_Sub_i come back exactly as the caller passed them.
    ''' </summary>
    Sub obsolete_SelezioneCAD(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, Optional ByVal TipoSel As Short = 0)
    End Sub
#End Region


End Class

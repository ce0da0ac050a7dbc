' Implements multi-step CAD commands for the rito form, each driven by CmdIS.VarCmdS: step 1
' collects a selection or a point, and step 2 applies the change once the confirmation text
' (message 601) arrives. The polyline, curve and B-spline conversions write the same undo record
' to var_global.MemUndo: a short 9, the active window as a short, a 4-byte count slot, then one
' entry per converted entity from MemorizzaDatiUndoCAD, after which the count is written back into
' the slot. Level-curve dimensioning, profile building, volume calculation and curve rounding hand
' their work to CalcCurve, CalcProfilo, CalcDTM and frm_RegCurve. Commands that edit entities call
' RigeneraGrafica(False) to redraw.
Imports System.Math
Imports System.IO

Imports CubeOfficeAppCore
Imports GestioneDB

Imports CubeDoc
Imports CubeDoc.Types

Imports CubeCust = CubeCustomComponents

Imports CubeNat = CubeNativeUtilsInterop

Imports Utl = AppSharedCS.Utility

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "INTERFACE IMPLEMENTATION"

#End Region

    ''' <summary>
    ''' Step 1 lets only polylines be selected. Step 2 turns every selected polyline into a curve
    ''' entity. It records each entity's undo data before the retype, writes 0.5 into the X of
    ''' vertex 0, and returns to step 1 so the command can be repeated.
    ''' </summary>
    Friend Sub PolilineeToCurve(StriCmd As String, entGrafiche As CubeEntDisPianta)

        Dim mCADWindow As AppWindowIDs.ActiveWindowEnum
        mCADWindow = getActiveWindow()

        If CmdIS.VarCmdS = 1 Then

            SelezionaSoloCAD(StriCmd, entGrafiche, EntityTypeEnum.PolilineaGrafica)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            'controllo se ci sono item selezionati
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2463), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Dropping back to step 1 keeps the command alive, so the user can select again
                ' instead of the command ending.
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If

            'memorizza dati per poter tornare indietro
            var_global.ReindirFileUndo()
            '------------------------------------------------------
            var_global.MemUndo.Write(9S)
            var_global.MemUndo.Write(CType(mCADWindow, Short))
            ' The header so far is two shorts, 4 bytes in all, so this skip reserves the 4-byte
            ' Integer count at offset 4, which is filled in after the loop.
            var_global.MemUndo.Seek(4, SeekOrigin.Current)

            Dim i As Integer
            Dim ContItems As Integer
            ' Only MemorizzaDatiUndoCAD sees ContItems in the loop, so the count patched into the
            ' header is whatever that call leaves in it.
            ContItems = 0

            'prepointing dell-entita grafica selezionata
            For i = 1 To entGrafiche.GetCount()
                Dim entGrafica As Disegno
                entGrafica = entGrafiche.EntDisPiantaByIndex(i)
                ' Every selected entity is deselected, even one of another type, so no selection
                ' is left when the loop ends.
                If entGrafica.Sel = True Then
                    entGrafica.Sel = False
                    If entGrafica.Tipo = EntityTypeEnum.PolilineaGrafica Then
                        'traduci l'entita in curve
                        MemorizzaDatiUndoCAD(ContItems, entGrafica, i)
                        ' The undo data is stored just before this retype, so the record holds the
                        ' entity as a polyline.
                        entGrafica.Tipo = EntityTypeEnum.CurveGrafica
                        entGrafica.SetVertexX(0, 0.5R)
                    End If
                End If
            Next

            ' Going back to offset 4 overwrites the reserved slot with the real count; the stream
            ' is then closed, which ends the undo record.
            var_global.MemUndo.Seek(4, SeekOrigin.Begin)
            var_global.MemUndo.Write(ContItems)
            var_global.MemUndo.Close()

            LblIstruz.Text = MsgLoaderImp.GetMsg(1291)
            'Selezionare Entita: cancella le modifiche premere solo INVIO
            CmdIS.VarCmdS = 1
            ' The default input becomes the confirmation text again, as in step 1's prompt: press
            ' only Enter to confirm.
            CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)  'INVIO
            'rigenera grafica
            RigeneraGrafica(False)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors PolilineeToCurve with the same undo layout. Step 1 selects only curve entities, and
    ''' step 2 retypes each selected one as a polyline without touching its vertices.
    ''' </summary>
    Friend Sub CurveToPolilinee(StriCmd As String, entGrafiche As CubeEntDisPianta)

        Dim mCADWindow As AppWindowIDs.ActiveWindowEnum
        mCADWindow = getActiveWindow()

        If CmdIS.VarCmdS = 1 Then

            SelezionaSoloCAD(StriCmd, entGrafiche, EntityTypeEnum.CurveGrafica)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            'controllo se ci sono item selezionati
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2463), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If

            'memorizza dati per poter tornare indietro
            var_global.ReindirFileUndo()
            '------------------------------------------------------
            var_global.MemUndo.Write(9S)
            var_global.MemUndo.Write(CType(mCADWindow, Short))
            var_global.MemUndo.Seek(4, SeekOrigin.Current)

            Dim i As Integer
            Dim ContItems As Integer
            ContItems = 0
            'prepointing dell-entita grafica selezionata
            For i = 1 To entGrafiche.GetCount()
                Dim entGrafica As Disegno
                entGrafica = entGrafiche.EntDisPiantaByIndex(i)
                If entGrafica.Sel = True Then
                    entGrafica.Sel = False
                    If entGrafica.Tipo = EntityTypeEnum.CurveGrafica Then
                        'traduci l'entita in polilinea
                        MemorizzaDatiUndoCAD(ContItems, entGrafica, i)
                        entGrafica.Tipo = EntityTypeEnum.PolilineaGrafica
                    End If
                End If
            Next

            var_global.MemUndo.Seek(4, SeekOrigin.Begin)
            var_global.MemUndo.Write(ContItems)
            var_global.MemUndo.Close()

            LblIstruz.Text = MsgLoaderImp.GetMsg(1292)
            'Selezionare Entita: cancella le modifiche premere solo INVIO
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)  'INVIO
            'rigenera grafica
            RigeneraGrafica(False)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same select-then-confirm flow and undo layout as the other conversions. Each
    ''' selected polyline is recorded for undo, and if it has more than two vertices it is passed by
    ''' its list index to CalcCurve.PoliToB_Spline. A wait cursor covers the loop.
    ''' </summary>
    Friend Sub PolilineeToB_Spline(ByVal StriCmd As String, entGrafiche As CubeEntDisPianta)

        Dim mCADWindow As AppWindowIDs.ActiveWindowEnum
        mCADWindow = getActiveWindow()

        If CmdIS.VarCmdS = 1 Then

            SelezionaSoloCAD(StriCmd, entGrafiche, EntityTypeEnum.PolilineaGrafica)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            'controllo se ci sono item selezionati
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2463), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            Dim i As Integer
            Dim mCalcCurve As New CalcCurve

            'memorizza dati per poter tornare indietro
            var_global.ReindirFileUndo()
            '------------------------------------------------------
            var_global.MemUndo.Write(9S)
            var_global.MemUndo.Write(CType(mCADWindow, Short))
            var_global.MemUndo.Seek(4, SeekOrigin.Current)

            Dim ContItems As Integer
            ContItems = 0

            'prepointing dell-entita grafica selezionata
            For i = 1 To entGrafiche.GetCount()
                Dim entGrafica As Disegno
                entGrafica = entGrafiche.EntDisPiantaByIndex(i)
                If entGrafica.Sel = True Then
                    entGrafica.Sel = False
                    If entGrafica.Tipo = EntityTypeEnum.PolilineaGrafica Then
                        'traduci l'entita in curve
                        MemorizzaDatiUndoCAD(ContItems, entGrafica, i)
                        ' A polyline with two or fewer vertices still gets an undo entry but is
                        ' left unchanged.
                        If entGrafica.Num > 2 Then
                            mCalcCurve.PoliToB_Spline(i)
                        End If
                    End If
                End If
            Next

            var_global.MemUndo.Seek(4, SeekOrigin.Begin)
            var_global.MemUndo.Write(ContItems)
            var_global.MemUndo.Close()

            mCalcCurve = Nothing

            LblIstruz.Text = MsgLoaderImp.GetMsg(1293)
            'Selezionare Entita: cancella le modifiche premere solo INVIO
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)  'INVIO

            Cursor.Current = Cursors.Default

            'rigenera grafica
            RigeneraGrafica(False)
        End If

    End Sub

    ''' <summary>
    ''' Two-point command. Step 1 stores the first point in CmdExternalData.P1Click. Step 2 reads
    ''' the second point and passes the XY of both points, with the DM text style settings (font,
    ''' height, precision, prefix, suffix), to CalcCurve.QuotaCurveLivello. It then redraws and goes
    ''' back to step 1.
    ''' </summary>
    Friend Sub QuotaCurveLiv(StriCmd As String)

        Dim PtDes As co3d
        Dim TipoCoo As Short

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, PtDes, TipoCoo, 0, "") Then
                CmdExternalData.P1Click = PtDes

                ' 'inizio linea quota
                CmdIS.VarCmdS = 2
                LblIstruz.Text = MsgLoaderImp.GetMsg(2464)
                CmdIS.VarCmdOpDef = ""
            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, PtDes, TipoCoo, 0, "") Then
                ' ControlloDirezione gets both points only when EstraiCoordinate returned
                ' coordinate type 0.
                If TipoCoo = 0 Then
                    mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PtDes.x, PtDes.y, PtDes.z, 0S)
                End If

                ' Example: both points at the same XY, with heights 10.000 and 10.000 plus less
                ' than Teta, leave here with the command still at step 2, so a new second point is
                ' awaited.
                If ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, PtDes.x, PtDes.y) AndAlso (Abs(CmdExternalData.P1Click.z - PtDes.z) < var_global.Teta) Then Exit Sub

                Dim mCalcCurve As New CalcCurve
                mCalcCurve.QuotaCurveLivello(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, PtDes.x, PtDes.y, DMFont, DMHText, DMPrec, DMPrefix, DMSuffix)
                RigeneraGrafica(False)
                CmdIS.VarCmdS = 1
                LblIstruz.Text = MsgLoaderImp.GetMsg(1217)
                CmdIS.VarCmdOpDef = ""
            End If

        End If

    End Sub

    ''' <summary>
    ''' Each call builds a fresh CalcCurve, so nothing carries over from the other commands'
    ''' instances.
    ''' </summary>
    Friend Sub ElaboraCurveLivello()
        Dim mCalcCurve As New CalcCurve
        mCalcCurve.ElaboraCurveLivello()
    End Sub


    ''' <summary>
    ''' Step 1 uses SelezioneGenerale to get the picked entity index and layer. The two profile
    ''' commands (2606, 2609) build one profile at once, closed for 2609. Command 2765 adds the
    ''' picked index to var_global.AccumulaEnt, or takes it out, so a list of entities builds up. In
    ''' step 2, confirming with a non-empty list builds one profile per listed entity, shows the
    ''' profile manager, and reopens the working file.
    ''' </summary>
    Friend Sub selectPoly(StriCmd As String, entGrafiche As CubeEntDisPianta, Comando As String)

        Dim Ilayer As Integer
        Dim entGrafica As Disegno = Nothing

        Dim Layers As CubeDoc.CubeDocumentLayers = var_global.getActiveDocument().GetLayers()

        If CmdIS.VarCmdS = 1 Then

            Dim numSelected As Integer = 0

            SelezioneGenerale(StriCmd, Ilayer, numSelected)

            ' When nothing was picked, the command stays at step 1 with the list unchanged.
            If numSelected = 0 Then Exit Sub

            Select Case Comando
                Case MsgLoaderImp.GetMsg(2606), MsgLoaderImp.GetMsg(2609) '"CalcolaProfilo" ), "FormazioneProfiloChiuso
                    'controllo se ci sono item selezionati
                    If SelezioneAttiva(1) = False Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1430), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                        Exit Sub
                    End If

                    entGrafiche.GetFirstSelected(entGrafica)
                    Dim profilo_chiuso As Boolean = False
                    If Comando = MsgLoaderImp.GetMsg(2609) Then profilo_chiuso = True 'se profilo chiuso--> versione non compresa nella versione programmazione e calcolo
                    Dim ErrProFound As Boolean = False
                    CalcProfilo.FormazioneProfilo(entGrafiche, Ilayer, ErrProFound, profilo_chiuso)

                    ' The selection is cleared and the display refreshed only when profile
                    ' formation reports no error; the commands are reset in either case.
                    If ErrProFound = False Then
                        entGrafiche.UnselectAll()
                        RigeneraGrafica(False)
                        AggiornaAutoGestioneProgetto()
                    End If
                    Rito_ResettaComandi.ResettaComandi()
                    Exit Sub
                Case MsgLoaderImp.GetMsg(2765)
                    ' A selected pick is added once; a duplicate jumps to the end without being
                    ' added again. A pick that is not selected is removed by shifting later items
                    ' left. Example: list 5,8,12 with 8 deselected leaves 5,12 (the stale 12 stays
                    ' in the array) and the count goes from 3 to 2.
                    If entGrafiche.EntDisPiantaByIndex(numSelected).Sel Then

                        For iAccumulo As Integer = 1 To var_global.ContaAccumuloEnt
                            ' FinePrimoFor is the label just before End Sub, so each GoTo to it
                            ' ends the routine.
                            If numSelected = var_global.AccumulaEnt(iAccumulo - 1) Then GoTo FinePrimoFor
                        Next

                        var_global.ContaAccumuloEnt = var_global.ContaAccumuloEnt + 1
                        ReDim Preserve var_global.AccumulaEnt(var_global.ContaAccumuloEnt - 1)
                        var_global.AccumulaEnt(var_global.ContaAccumuloEnt - 1) = numSelected
                    Else
                        ' A non-zero Integer counts as True here, so this means "the list is not
                        ' empty".
                        If var_global.ContaAccumuloEnt Then

                            For iAccumulo As Integer = 1 To var_global.ContaAccumuloEnt
                                If numSelected = var_global.AccumulaEnt(iAccumulo - 1) Then

                                    For jAccumulo As Integer = iAccumulo + 1 To var_global.ContaAccumuloEnt
                                        var_global.AccumulaEnt(jAccumulo - 2) = var_global.AccumulaEnt(jAccumulo - 1)
                                    Next

                                    var_global.ContaAccumuloEnt = var_global.ContaAccumuloEnt - 1
                                    GoTo FinePrimoFor
                                End If
                            Next
                        End If
                    End If
                    GoTo FinePrimoFor
            End Select
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            ' With an empty accumulated list, confirming does nothing and the command stays at
            ' step 2.
            If var_global.ContaAccumuloEnt Then

                ' The entity count is taken before the dialog, so on cancel everything past this
                ' index can be deleted.
                Dim contagrafica1 = entGrafiche.GetCount()
                Dim frm_ImpostaProfilo1 As New frm_ImpostaProfilo
                With frm_ImpostaProfilo1
                    .ckb_primopunto.Visible = False
                    .ckb_ultimopunto.Visible = False
                    .ckb_puntisututteintersezioni.Enabled = False
                    .ckb_verticicatena.Enabled = False
                    .txt_nomeRadice.Visible = True
                    ' The default root name is the open file's name without its extension plus
                    ' "_pro", so a file named Scavo gives "Scavo_pro".
                    .txt_nomeRadice.Text = CStr(Path.GetFileNameWithoutExtension(var_global.FileThpAperto) & "_pro")
                    .lbl_radice.Visible = True
                    .ShowDialog()
                End With

                ' On cancel, the selection and command state are reset and entities past the saved
                ' count are removed; any exception is swallowed, so the cancel path never raises.
                If var_global.Annulla Then
                    'premuto annulla
                    frm_ImpostaProfilo1.Close()
                    frm_ImpostaProfilo1.Dispose()
                    'rimuovo selezioni e torno al dialogo precedente
                    Try
                        entGrafiche.UnselectAll()
                        RigeneraGrafica(False)
                        Rito_ResettaComandi.ResettaComandi()

                        entGrafiche.DeleteAllPointsAfterIndex(contagrafica1)


                    Catch ex As Exception

                    End Try

                Else

                    Dim NomeRadice = ""
                    Try
                        NomeRadice = frm_ImpostaProfilo1.txt_nomeRadice.Text
                    Catch ex As Exception

                    End Try

                    ' *********** RICHIESTA PARAMETRI PROFILI 
                    frm_ImpostaProfilo1.Close()
                    frm_ImpostaProfilo1.Dispose()

                    Dim ErrProFound As Boolean = False

                    Cursor.Current = Cursors.WaitCursor
                    ' The open file's path is kept because the profile routines work on other
                    ' files, and this path is reopened at the end.
                    Dim temp = var_global.FileThpAperto 'nome del file che mi serve per riaprire dopo il salvataggio dei profili

                    'simulo il comando e calcolo tutti i profili
                    For iProfilo As Integer = 1 To var_global.ContaAccumuloEnt

                        ' Profiles are numbered from 1 in list order, and each takes the root
                        ' name, layer and its accumulated entity index; the error flag is shared
                        ' by every call.
                        CalcProfilo.FormazioneProfiloMultiplo(iProfilo, NomeRadice, entGrafiche, Ilayer, ErrProFound, var_global.AccumulaEnt(iProfilo - 1), frm_ImpostaProfilo1.rdb_intersecatutto.Checked)


                    Next

                    Cursor.Current = Cursors.Default

                    Dim Form_gestioneProfilo As New frm_GestioneProfilo
                    Form_gestioneProfilo.ContaAccumuloEnt = var_global.ContaAccumuloEnt

                    ' The manager form gets its own copy of the list, with the same 0-based
                    ' indexing as var_global.AccumulaEnt.
                    ReDim Form_gestioneProfilo.Accumulaent(0 To var_global.ContaAccumuloEnt - 1)

                    For iProfilo As Integer = 1 To var_global.ContaAccumuloEnt
                        Form_gestioneProfilo.Accumulaent(iProfilo - 1) = var_global.AccumulaEnt(iProfilo - 1)
                    Next


                    Form_gestioneProfilo.DaDove = "MultiProfile"
                    Form_gestioneProfilo.NomeRadice = NomeRadice
                    Form_gestioneProfilo.ShowDialog()
                    Form_gestioneProfilo.Close()
                    Form_gestioneProfilo.Dispose()
                    'riapro il file originale
                    ApriFileRecente(temp)


                End If
            End If

        End If
FinePrimoFor:
    End Sub

    ''' <summary>
    ''' Volumes are computed only when at least one layer holds a model entity; otherwise a warning
    ''' is shown.
    ''' </summary>
    Friend Sub Elaboravolumi()

        If (var_global.getActiveDocument().GetEntDisPianta().GetListOfLayersContainingThisTypeOfEntity(EntityTypeEnum.ModelloGrafica, True).Count > 0) Then
            CalcDTM.CalcoloVolumi()
        Else
            MessageBox.Show(MsgLoaderImp.GetMsg(100068), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    ''' <summary>
    ''' Step 1 lets only curve entities be selected. In step 2, frm_RegCurve opens modally at the
    ''' top-left corner of the active 2D or 3D drawing area. With any other active window no dialog
    ''' is shown, yet the form is still disposed and the command goes back to step 1.
    ''' </summary>
    Friend Sub RegolaArrotondamentoCurve(StriCmd As String)

        Dim mCADWindow As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim CurrCADP As CubeEntDisPianta = var_global.getActiveDocument().GetEntDisPianta()

        If CmdIS.VarCmdS = 1 Then

            SelezionaSoloCAD(StriCmd, CurrCADP, EntityTypeEnum.CurveGrafica)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then


            'controllo se ci sono item selezionati
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2465), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If

            Dim mFormRegCurve As New frm_RegCurve

            If mCADWindow = AppWindowIDs.ActiveWindowEnum.CAD2D Then
                mFormRegCurve.Location = mCAD2DWindow.PicCADPianta.PointToScreen(New Point(0, 0))
                mFormRegCurve.ShowDialog()

            ElseIf mCADWindow = AppWindowIDs.ActiveWindowEnum.CAD3D Then
                mFormRegCurve.Location = mCAD3DWindow.PicCAD3D.PointToScreen(New Point(0, 0))
                mFormRegCurve.ShowDialog()

            End If

            mFormRegCurve.Dispose()

            'resetto il comando
            CmdIS.VarCmdS = 1

        End If

    End Sub

    ''' <summary>
    ''' Refreshes project management only while the auto-regeneration toolbar toggle is checked.
    ''' </summary>
    Public Sub AggiornaAutoGestioneProgetto()
        If tbRegenAutoProject.Checked Then
            AggiornaGestioneProgetto()
        End If
    End Sub

End Class

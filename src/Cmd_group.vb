' Puts every selected entity into a new block, using the same two-step flow: select first, then
' confirm with the command from message 601. Each changed entity is recorded for undo before its
' block number is overwritten, and the count is back-filled into the record header at offset 4.
Imports AppShared
Imports CubeOfficeAppCore

Module Cmd_group
    Public Sub RaggruppaCAD(ByVal ThpFinCAD As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum, ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        With rito
            Dim I As Integer, IdxVtx As Integer
            Dim Pint As CubeDoc.Types.Disegno
            Dim NewNumBloc As Short
            If .CmdIS.VarCmdS = 1 Then
                .SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            ElseIf .CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
                ' An empty selection shows a warning and returns to state 1.
                If Not .SelezioneAttiva(GRAPHIC_TYPES.COORD_2D) Then
                    System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    .CmdIS.VarCmdS -= 1
                    Exit Sub
                End If
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CShort(9))
                var_global.MemUndo.Write(CShort(ThpFinCAD))
                var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                IdxVtx = 0
                ' One free block number is taken from FreeBlock for this window and shared by all
                ' selected entities.
                NewNumBloc = .fCAD.FreeBlock(ThpFinCAD, 1)
                For I = 1 To entGrafiche.GetCount
                    Pint = entGrafiche.EntDisPiantaByIndex(I)
                    If Pint.Sel Then
                        ' The undo data is captured before Sel and NumBlocco change, so it holds
                        ' the prior state.
                        .MemorizzaDatiUndoCAD(IdxVtx, Pint, I)
                        Pint.Sel = False
                        Pint.NumBlocco = NewNumBloc
                    End If
                Next
                ' The confirmation message is shown before the undo record is completed and
                ' closed.
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1790) & " ", MsgLoader.GetMsg(254), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                var_global.MemUndo.Write(IdxVtx)
                var_global.MemUndo.Close()
                .LblIstruz.Text = MsgLoader.GetMsg(1183)
                .CmdIS.VarCmdS = 1
                .CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
                .RigeneraGrafica(False)
            End If
        End With
    End Sub
End Module

' Ungroups entities over repeated calls that share rito.CmdIS.VarCmdS. Stage 1 builds a selection
' through SelezionaSoloCAD. Stage 2, entered with option GetMsg(601), stores each selected entity
' for undo, then deselects it and zeroes its NumBlocco. The undo record holds code 24 and the
' window id, and the element count is patched in at offset 4.
Imports AppShared
Imports CubeOfficeAppCore

Module Cmd_ungroup

    Public Sub SeparaCAD(ByVal ThpFinCAD As AppWindowIDs.ActiveWindowEnum, ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        If rito.CmdIS.VarCmdS = 1 Then
            rito.SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf rito.CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            'comando separa
            If rito.SelezioneAttiva(CubeDoc.Types.SelectionTypes.Selected) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' With nothing selected, the stage steps back to 1 so the user can select again.
                rito.CmdIS.VarCmdS = rito.CmdIS.VarCmdS - 1
                Exit Sub
            Else
                ReindirFileUndo()
                MemUndo.Write(24S)
                MemUndo.Write(CShort(ThpFinCAD))
                MemUndo.Seek(4, IO.SeekOrigin.Current)
                Dim MemUndoContaElementi As Integer = 0

                For ind As Integer = 1 To entGrafiche.GetCount()
                    Dim tEnt As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(ind)
                    With tEnt
                        If .Sel = True Then
                            ' Storing the entity for undo comes before it is changed.
                            rito.MemorizzaDatiUndoCAD(MemUndoContaElementi, tEnt, ind)
                            .Sel = False
                            .NumBlocco = 0
                        End If
                    End With
                Next
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(MemUndoContaElementi)
                MemUndo.Close()
                rito.LblIstruz.Text = MsgLoader.GetMsg(1166)
                ' Returning to stage 1 with 601 as the default lets the user repeat the command.
                rito.CmdIS.VarCmdS = 1
                rito.CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
                rito.RigeneraGrafica(False)
            End If
        End If
    End Sub

End Module

' Moves every selected entity to the end of the entity list in two steps: step 1 builds the
' selection, and step 2 runs once the command from message 601 arrives. It stores each swap for
' undo, then redraws.
Imports AppShared
Imports CubeOfficeAppCore

Module Cmd_foreorder
    Public Sub OrdinePrimoPiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        With rito
            Dim I As Integer, totcount As Integer, Pint As CubeDoc.Types.Disegno
            Dim NumEnt As Integer
            If .CmdIS.VarCmdS = 1 Then
                .SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            ElseIf .CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
                ' With no active selection, the state steps back to 1 so a selection can be made
                ' again.
                If Not .SelezioneAttiva(GRAPHIC_TYPES.COORD_2D) Then
                    System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    .CmdIS.VarCmdS -= 1
                    Exit Sub
                End If
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CShort(28))
                var_global.MemUndo.Write(CShort(1))
                ' The 4 bytes after the two header shorts are reserved for the swap count, which
                ' is written at offset 4 after the loop.
                var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                NumEnt = 0
                totcount = entGrafiche.GetCount + 1
                ' Walking downward, each selected entity goes to the next free slot from the end.
                ' For example, with 5 entities and 2 and 4 selected, 4 swaps with 5, then 2 swaps
                ' with 4.
                For I = entGrafiche.GetCount To 1 Step -1
                    Pint = entGrafiche.EntDisPiantaByIndex(I)
                    If Pint.Sel Then
                        Pint.Sel = False
                        Pint = Nothing
                        totcount -= 1
                        entGrafiche.SwapEntities(I, totcount)
                        NumEnt += 1
                        ' Each source/destination index pair is logged in swap order, so undo can
                        ' replay the swaps.
                        var_global.MemUndo.Write(I)
                        var_global.MemUndo.Write(totcount)
                    End If
                Next
                var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                var_global.MemUndo.Write(NumEnt)
                var_global.MemUndo.Close()
                .RigeneraGrafica(False)
                .CmdIS.VarCmdS = 1
                .LblIstruz.Text = MsgLoader.GetMsg(1175)
                .CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
            End If
        End With
    End Sub
End Module

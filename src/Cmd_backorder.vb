' Moves the selected CAD entities to the front of the drawing list in a two-state command. State 1
' passes picks to SelezionaSoloCAD. State 2, with StriCmd equal to message 601, reorders the
' selection, records every swap for undo, and returns to state 1.
Imports AppShared
Imports CubeOfficeAppCore
Imports System.IO

Friend Module Cmd_backorder
    Public Sub OrdineSecondoPiCAD(StriCmd As String, entGrafiche As CubeDoc.CubeEntDisPianta)

        'SELEZIONA dal mouse per swap
        If rito.CmdIS.VarCmdS = 1 Then
            rito.SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            'ELABORA
        ElseIf rito.CmdIS.VarCmdS = 2 And
            StriCmd = MsgLoader.GetMsg(601) Then 'VarCmdOpDef
            If Not rito.SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelCAD_Only) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                rito.CmdIS.VarCmdS -= 1S
                Exit Sub
            End If
            'UNDO
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(28S)
            var_global.MemUndo.Write(CShort(1))
            ' Bytes 4 to 7 are reserved for the swap count, which is filled in after the loop.
            var_global.MemUndo.Seek(4, SeekOrigin.Current)
            Dim conta As Integer = 0
            Dim cont As Integer
            Dim j As Integer = 0
            Dim DatoSecondoPi As CubeDoc.Types.Disegno
            For cont = 1 To entGrafiche.GetCount
                DatoSecondoPi = entGrafiche.EntDisPiantaByIndex(cont)
                If DatoSecondoPi.Sel Then
                    DatoSecondoPi.Sel = False
                    DatoSecondoPi = Nothing
                    j += 1
                    ' Each selected entity swaps into the next front slot j, keeping the
                    ' selection's relative order, while unselected entities may be reordered.
                    ' Example: with items 2 and 4 of A B C D selected, the list becomes B A C D,
                    ' then B D C A.
                    entGrafiche.SwapEntities(cont, j)
                    conta += 1
                    'UNDO ctd
                    var_global.MemUndo.Write(cont)
                    var_global.MemUndo.Write(j)
                End If
            Next
            var_global.MemUndo.Seek(4, SeekOrigin.Begin)
            var_global.MemUndo.Write(conta)
            var_global.MemUndo.Close()
            'ho finito
            rito.RigeneraGrafica(False)
            rito.CmdIS.VarCmdS = 1
            rito.LblIstruz.Text = MsgLoader.GetMsg(1177)
            rito.CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
        End If
    End Sub

End Module

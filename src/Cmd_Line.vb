' Handles typed keyboard input for a line command as a two-step state machine kept in
' CmdExternalData.CmdIS.VarCmdS: step 1 takes a start point and step 2 takes end points. Each
' accepted end point writes an undo record, adds a two-vertex polyline to the drawing, and becomes
' the next start point. Segments can be chained this way until the cancel keyword returns the
' command to step 1.
Imports AppShared
Imports CubeOfficeAppCore

Friend Class Cmd_line
    Inherits CmdBaseClass
    Public Shared Sub DisegnaLinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        'Disegna segmento di retta con le coordinate digitate a tastiera
        Dim UID As Integer
        Dim P2Pini As CubeDoc.Types.co3d
        Dim flag, flagN As Short
        Dim RQ As Double
        Dim ntesto As String

        'Richiesta del primo punto
        If (CmdExternalData.CmdIS.VarCmdS = 1) Then
            ' Input that EstraiCoordinate rejects leaves the state at 1, so the prompt stays on
            ' the first point.
            If EstraiCoordinate(StriCmd, P2Pini, flag, RQ, ntesto) Then
                CmdExternalData.P1Click = P2Pini
                CmdExternalData.CmdIS.VarCmdS = 2
                SetLblIstruz(MsgLoader.GetMsg(824))
                CmdExternalData.CmdIS.VarCmdOpDef = MsgLoader.GetMsg(825)
            End If
            'Richiesta del secondo punto
        ElseIf (CmdExternalData.CmdIS.VarCmdS = 2) Then
            'Controllo se si vuole annullare il comando con un carattere "d"
            If (StriCmd = MsgLoader.GetMsg(825)) Then
                ' Typing the keyword offered as the default (message 825) drops back to step 1
                ' without adding anything and clears that default.
                CmdExternalData.CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(826))
                CmdExternalData.CmdIS.VarCmdOpDef = ""
            Else
                If EstraiCoordinate(StriCmd, P2Pini, flagN, RQ, ntesto) Then
                    ' ControlloDirezione is called only when EstraiCoordinate reports flagN as 0.
                    If flagN = 0 Then
                        ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P2Pini.x, P2Pini.y, P2Pini.z, flag)
                    End If
                    ' Zero-length segments are skipped. If PuntiCoincidenti matches X,Y and Z
                    ' differs by less than Teta, nothing is added and P1Click stays put.
                    If Not (ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P2Pini.x, P2Pini.y) AndAlso
                       Math.Abs(CmdExternalData.P1Click.z - P2Pini.z) < var_global.Teta) Then
                        'Salvataggio sul file degli indietro
                        UID = entGrafiche.GetCount
                        ' The undo record is written before the entity is added, so UID holds the
                        ' entity count prior to insertion.
                        var_global.ReindirFileUndo()
                        var_global.MemUndo.Write(1S)
                        var_global.MemUndo.Write(CShort(ThpFinCAD))
                        var_global.MemUndo.Write(UID)
                        var_global.MemUndo.Close()
                        UID += 1

                        'Memorizzazione di un nuovo segmento di retta nel database grafico
                        Dim disegn As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.T_PLINE)
                        ' Colour, line type and thickness come from ImpostDis entries 1 to 3.
                        disegn.SetVertexCount(2)
                        disegn.Colore = var_global.ImpostDis(1)
                        disegn.TipoLin = var_global.ImpostDis(2)
                        disegn.Spessore = var_global.ImpostDis(3)
                        disegn.set_VertexCoords(1, CmdExternalData.P1Click)
                        disegn.set_VertexCoords(2, P2Pini)
                        UpgradeBuffer(disegn)

                        'Aggiornamento primo punto per linee consecutive
                        CmdExternalData.P1Click = P2Pini
                    End If
                End If
            End If
        End If
    End Sub
End Class

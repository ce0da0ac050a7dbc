' Draws an axis-aligned rectangle from two opposite corners. State 1 of CmdIS.VarCmdS stores the
' first corner. State 2 takes the second corner, writes an undo record and builds a closed
' five-vertex line entity before returning to state 1.
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.ThpCAD

Friend Class Cmd_rectangle
    Inherits CmdBaseClass
    Shared Sub DisegnaRettangolo(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        'funzione di creazione rettangolo parallelo agli aggi
        'nota bene: gestisce solo un rettangolo e non un unita' poligonale

        Dim Count As Integer

        Dim p3dRet As CubeDoc.Types.co3d
        Dim n_ric As Short

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, p3dRet, n_ric, 0, "") = True Then
                P1Click = p3dRet
                'attende secondo punto
                CmdIS.VarCmdS = 2
                SetLblIstruz(AppShared.MsgLoader.GetMsg(1519))
            End If
        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, p3dRet, n_ric, 0, "") = True Then

                If n_ric = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, p3dRet.x, p3dRet.y, p3dRet.z, 0)
                End If


                ' Corners that match in x and y are rejected, and the command stays in state 2
                ' waiting for another point.
                If PuntiCoincidenti(P1Click.x, P1Click.y, p3dRet.x, p3dRet.y) = True Then Exit Sub 'se i punti sono coincidenti esce

                P2Click = p3dRet

                Count = entGrafiche.GetCount()


                'revisione di pfincad all'interno di file undo e relativo incremento puntatore
                ReindirFileUndo()

                'memorizza dati in file di undo x contenere op.
                MemUndo.Write(1S)
                ' As in the other drawing commands, the undo record stores the entity count taken
                ' before the rectangle is added.
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Count)

                MemUndo.Close()

                Count = Count + 1

                Dim DisRet As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.LINETYPE)

                ' Five vertices close the outline by repeating the first corner; for P1 (0,0) and
                ' P2 (4,3) they run (0,0), (0,3), (4,3), (4,0), (0,0).
                DisRet.SetVertexCount(5, False)
                DisRet.Colore = ImpostDis(1)
                DisRet.TipoLin = ImpostDis(2)
                DisRet.Spessore = ImpostDis(3)

                DisRet.Flags = 1

                DisRet.SetVertexCoords(1, P1Click)

                ' Every vertex takes its z from the first corner, so the rectangle lies at that
                ' corner's height.
                DisRet.SetVertexX(2, P1Click.x)
                DisRet.SetVertexY(2, P2Click.y)
                DisRet.SetVertexZ(2, P1Click.z)


                DisRet.SetVertexX(3, P2Click.x)
                DisRet.SetVertexY(3, P2Click.y)
                DisRet.SetVertexZ(3, P1Click.z)

                DisRet.SetVertexX(4, P2Click.x)
                DisRet.SetVertexY(4, P1Click.y)
                DisRet.SetVertexZ(4, P1Click.z)

                DisRet.set_VertexCoords(5, P1Click)


                'aggiorna buffer
                UpgradeBuffer(DisRet)

                ' Returning to state 1 lets the next point start a new rectangle.
                CmdIS.VarCmdS = 1
                SetLblIstruz(AppShared.MsgLoader.GetMsg(1241))

            End If
        End If

    End Sub

End Class

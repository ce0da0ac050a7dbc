' Draws a polyline from points entered one command at a time, using CmdIS.VarCmdS as a two-state
' machine. State 1 stores the first point. State 2 appends each further point to rito.VettCoord
' until option 825 or 828 finishes the shape. Finishing writes an undo record, builds the entity,
' empties the vector and returns to state 1.
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.ThpCAD

Friend Class Cmd_polyline
    Inherits CmdBaseClass
    Shared Sub DisegnaPolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        'funzione di disegno entita' polilinea

        Dim Count As Integer
        Dim Cntr As Integer

        Dim p3dPL As CubeDoc.Types.co3d
        Dim n_ric As Short

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, p3dPL, n_ric, 0, "") = True Then
                P1Click = p3dPL

                'memorizza 1° punto in vettore
                rito.NumVC = 1
                ' Vertices are stored from index 1, so index 0 of the array is never filled here.
                ReDim Preserve rito.VettCoord(rito.NumVC)
                rito.VettCoord(rito.NumVC) = p3dPL

                CmdIS.VarCmdS = 2
                SetLblIstruz(AppShared.MsgLoader.GetMsg(827))
                CmdIS.VarCmdOpDef = AppShared.MsgLoader.GetMsg(825)

            End If

        ElseIf CmdIS.VarCmdS = 2 Then
            'controlla se opzione C
            If StriCmd = AppShared.MsgLoader.GetMsg(825) And rito.NumVC <= 1 Then
                ' Option 825 needs at least two points and option 828 at least three; with fewer,
                ' a warning is shown and the points entered so far are kept.
                MessageBox.Show(AppShared.MsgLoader.GetMsg(829), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            ElseIf StriCmd = AppShared.MsgLoader.GetMsg(828) And rito.NumVC <= 2 Then
                MessageBox.Show(AppShared.MsgLoader.GetMsg(830), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If StriCmd = AppShared.MsgLoader.GetMsg(825) Or StriCmd = AppShared.MsgLoader.GetMsg(828) Then 'chiude poli
                Count = entGrafiche.GetCount()


                'revisione di pfincad all'interno di file undo e relativo incremento puntatore
                ReindirFileUndo()

                'memorizza dati in file di undo x contenere op.
                MemUndo.Write(1S)
                ' The undo record holds 1, ThpFinCAD and the entity count taken before the new
                ' entity is added, and the file is closed before the entity is created.
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Count)

                MemUndo.Close()

                Count = Count + 1
                Dim DisPoliL As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.LINETYPE)

                DisPoliL.SetVertexCount(rito.NumVC, True)
                DisPoliL.Colore = ImpostDis(1)
                DisPoliL.TipoLin = ImpostDis(2)
                DisPoliL.Spessore = ImpostDis(3)


                For Cntr = 1 To rito.NumVC
                    DisPoliL.set_VertexCoords(Cntr, rito.VettCoord(Cntr))
                Next Cntr

                ' Option 825 leaves the polyline with Flags 0, while option 828 sets Flags 1.
                If StriCmd = AppShared.MsgLoader.GetMsg(825) Then
                    DisPoliL.Flags = 0
                End If
                If StriCmd = AppShared.MsgLoader.GetMsg(828) Then
                    DisPoliL.Flags = 1
                End If

                If StriCmd = AppShared.MsgLoader.GetMsg(828) Then    'chiude poli

                    ' Only x and y are compared; if the ends differ, a copy of the first vertex is
                    ' appended, so (0,0),(1,0),(1,1) becomes four vertices ending at (0,0).
                    If PuntiCoincidenti(DisPoliL.get_VertexCoords(1).x, DisPoliL.get_VertexCoords(1).y, DisPoliL.get_VertexCoords(rito.NumVC).x, DisPoliL.get_VertexCoords(rito.NumVC).y) = False Then
                        'aggiunge vertice per eliminare spigolo
                        rito.NumVC = rito.NumVC + 1
                        DisPoliL.SetVertexCount(rito.NumVC, True)
                        DisPoliL.set_VertexCoords(rito.NumVC, DisPoliL.get_VertexCoords(1))
                    End If

                End If

                SetLblIstruz(AppShared.MsgLoader.GetMsg(831))
                CmdIS.VarCmdS = 1


                'svuota vettore punti
                rito.NumVC = 0
                ' Clearing the vector here means the next state-1 input starts a new polyline from
                ' nothing.
                rito.VettCoord = Nothing

                'aggiorna buffer
                UpgradeBuffer(DisPoliL)

            Else

                If EstraiCoordinate(StriCmd, p3dPL, n_ric, 0, "") = True Then

                    ' The direction check runs only when n_ric is 0, going from the previous point
                    ' to the new one.
                    If n_ric = 0 Then
                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, p3dPL.x, p3dPL.y, p3dPL.z, 0)
                    End If

                    rito.NumVC = rito.NumVC + 1  'incrementa numero di vertici totali

                    ' P1Click tracks the last accepted vertex, so the next direction check starts
                    ' from it.
                    P1Click = p3dPL

                    'memorizza punto in vettore
                    ReDim Preserve rito.VettCoord(rito.NumVC)
                    rito.VettCoord(rito.NumVC) = p3dPL
                End If


            End If

        End If
    End Sub

End Class

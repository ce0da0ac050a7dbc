' Draws a hatch area from points entered one command at a time, using CmdIS.VarCmdS as a two-state
' machine in the same way as the polyline command. Option 825 closes the area. It writes an undo
' record and builds a HATCH entity from the stored vertices plus PubPoint. It may also generate
' the fill, then returns to state 1 with an empty point vector.
Imports CubeOfficeAppCore.var_global

Friend Class Cmd_pthatch
    Inherits CmdBaseClass
    Shared Sub DisegnaCampitura(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        'funzione di disagno campitura

        Dim Count As Integer
        Dim Cntr As Integer

        Dim p3dPL As CubeDoc.Types.co3d
        Dim n_ric As Short

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, p3dPL, n_ric, 0, "") = True Then
                P1Click = p3dPL

                'memorizza 1° punto in vettore
                rito.NumVC = 1
                ReDim Preserve rito.VettCoord(rito.NumVC)
                rito.VettCoord(rito.NumVC) = p3dPL

                CmdIS.VarCmdS = 2
                SetLblIstruz(AppShared.MsgLoader.GetMsg(2807))
                CmdIS.VarCmdOpDef = AppShared.MsgLoader.GetMsg(825)

            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            ' At least three points are required before option 825 can close the area; with fewer,
            ' the entered points are kept.
            If StriCmd = AppShared.MsgLoader.GetMsg(825) And rito.NumVC <= 2 Then
                MsgBox(AppShared.MsgLoader.GetMsg(1060), MsgBoxStyle.Exclamation, AppShared.MsgLoader.GetMsg(458))
                Exit Sub
            End If

            If StriCmd = AppShared.MsgLoader.GetMsg(825) Then    'chiude poli

                ' The wait cursor stays on until the buffer update below has finished.
                rito.Cursor = Cursors.WaitCursor

                Count = entGrafiche.GetCount()

                'revisione di pfincad all'interno di file undo e relativo incremento puntatore
                ReindirFileUndo()

                'memorizza dati in file di undo x contenere op.
                MemUndo.Write(1S)
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Count)

                MemUndo.Close()

                Count = Count + 1

                Dim DisCamp As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.HATCH)

                ' Vertices 1 to NumVC hold the picked points, while vertex 0 is set separately
                ' from PubPoint; no closing vertex is appended.
                DisCamp.SetVertexCount(rito.NumVC, True)
                DisCamp.Colore = ImpostDis(1)
                ' Line type and flags come from PubInteger(0) and PubInteger(1) rather than from
                ' ImpostDis.
                DisCamp.TipoLin = PubInteger(0)
                DisCamp.Spessore = ImpostDis(3)
                DisCamp.Flags = PubInteger(1)
                DisCamp.SetVertexX(0, PubPoint.x)
                DisCamp.SetVertexY(0, PubPoint.y)
                DisCamp.SetVertexZ(0, PubPoint.z)


                For Cntr = 1 To rito.NumVC
                    DisCamp.set_VertexCoords(Cntr, rito.VettCoord(Cntr))
                Next Cntr

                SetLblIstruz(AppShared.MsgLoader.GetMsg(442))
                CmdIS.VarCmdS = 1

                'svuota vettore punti
                rito.NumVC = 0
                rito.VettCoord = Nothing


                ' GeneraCampitura runs only when TipoLin, taken from PubInteger(0), is above zero;
                ' the buffer is updated either way.
                If DisCamp.TipoLin > 0 Then
                    'genera campitura
                    GeneraCampitura(DisCamp)
                End If

                'aggiorna buffer
                UpgradeBuffer(DisCamp)

                rito.Cursor = Cursors.Default

            Else

                If EstraiCoordinate(StriCmd, p3dPL, n_ric, 0, "") = True Then

                    ' Input that does not parse as a coordinate adds no vertex, and the direction
                    ' check runs only when n_ric is 0.
                    If n_ric = 0 Then
                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, p3dPL.x, p3dPL.y, p3dPL.z, 0)
                    End If

                    rito.NumVC = rito.NumVC + 1  'incrementa numero di vertici totali

                    P1Click = p3dPL

                    'memorizza punto in vettore
                    ReDim Preserve rito.VettCoord(rito.NumVC)
                    rito.VettCoord(rito.NumVC) = p3dPL
                End If

            End If

        End If
    End Sub

End Class

' Implements a two-stage trim command that is called once per user input, with the stage kept in
' CmdIS.VarCmdS and the picks kept in LocalVarInteger. In stage 1 the picked entity becomes the
' cutting boundary. Its index and picked vertex are stored, it is highlighted, and the stage moves
' to 2. In stage 2 each pick names a line or polyline to cut where it crosses the boundary: an
' undo record is written, the picked side is removed and the view is regenerated. The stage stays
' at 2 so more entities can be trimmed against the same boundary, and entering the default option
' returns to stage 1.
Imports Pregeo1060
Imports ArchPunti
Imports ThEditor
Imports AppShared
Imports CubeOfficeAppCore

Friend Class Cmd_trim
    Inherits CmdBaseClass

    Public Shared Sub TagliaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim PuntoSelez As CubeDoc.Types.co3d
        ' Five scratch points. Usually 0-1 hold the boundary segment, 2-3 the segment being
        ' trimmed and 4 receives the crossing point, but the circle branch reassigns these roles.
        Dim VerticesInter(4) As CubeDoc.Types.co2d
        Dim AppPunto As CubeDoc.Types.co2d

        Dim SnapT As Short
        Dim Ent As Integer
        Dim VertInt As Integer
        Dim Coord0 As Double
        Dim i As Integer
        ' These serve both as throwaway outputs of real_intersection, where only the True/False
        ' result matters, and as distances in the circle branch.
        Dim appEuc1 As Double
        Dim appEuc2 As Double


        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, SnapT, Ent, VertInt, PuntoSelez) = True Then
                P1Click = PuntoSelez

                If Ent > 0 Then

                    Dim ThisEntity As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(Ent)


                    ' Only these types may act as the boundary. Any other type shows a warning and
                    ' leaves the command in stage 1.
                    If ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.Linea And ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.PolylineNonRegistrata And ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.Arco And ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.Cerchio And ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.Sviluppo And ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.TextMultiline And ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.TrattoVario Then
                        MessageBox.Show(MsgLoader.GetMsg(1760), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' The vertex number matters later: when a polyline is trimmed, it chooses
                    ' which segment of a polyline boundary is used.
                    LocalVarInteger(0) = Ent
                    LocalVarInteger(1) = VertInt

                    ' The boundary stays selected and highlighted during the second pick. The
                    ' default option becomes the cancel keyword that stage 2 checks for.
                    ThisEntity.Sel = True

                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                    CmdIS.VarCmdS = 2
                    SetLblIstruz(MsgLoader.GetMsg(1761))
                    CmdIS.VarCmdOpDef = MsgLoader.GetMsg(1380)
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            ' Cancelling deselects the boundary and returns to stage 1 without touching any
            ' geometry.
            If StriCmd = MsgLoader.GetMsg(1380) Then
                CmdIS.VarCmdS = 1
                entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0)).Sel = False
                RigeneraGrafica(False, False)
                SetLblIstruz(MsgLoader.GetMsg(1164))
                CmdIS.VarCmdOpDef = ""

                Exit Sub
            Else
                ' A pick on empty space or on the boundary itself is ignored, and stage 2 stays
                ' active.
                If SelezionaSingolaEntCAD(entGrafiche, StriCmd, SnapT, Ent, VertInt, PuntoSelez) = True AndAlso Ent > 0 Then
                    If Ent <> LocalVarInteger(0) Then

                        Dim ThisEntity As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(Ent)
                        Dim otherEntity As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))

                        ' Only a line or an unregistered polyline can be trimmed, and such a
                        ' polyline is refused when Flags = 1.
                        If ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.Linea And ThisEntity.EntityType <> CubeDoc.Types.EntityTypeEnum.PolylineNonRegistrata Then
                            MessageBox.Show(MsgLoader.GetMsg(1762), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub

                        ElseIf (ThisEntity.EntityType = CubeDoc.Types.EntityTypeEnum.PolylineNonRegistrata And ThisEntity.Flags = 1) Then
                            MessageBox.Show(MsgLoader.GetMsg(1763), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ' The undo record is written before any vertex changes. It starts with two
                        ' Short values, 27 and the window id, followed by four skipped bytes that
                        ' later hold the stored element count.
                        Call ReindirFileUndo()
                        MemUndo.Write(27S)
                        MemUndo.Write(CShort(ThpFinCAD))
                        'SCRITTURA DIMENSIONE UNDO
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        Dim MemUndoContaElementi As Integer = 0
                        CmdBaseClass.MemorizzaDatiUndoCAD(MemUndoContaElementi, ThisEntity, Ent)
                        'SCRITTURA DIMENSIONE UNDO
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        ' The count from MemorizzaDatiUndoCAD lands in the four-byte slot right
                        ' after the two Short header values.
                        MemUndo.Write(MemUndoContaElementi)
                        MemUndo.Close()

                        ' For a line, the boundary type decides how the crossing is found. The
                        ' line then loses the part on the picked side of the boundary.
                        If ThisEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Linea Then

                            If (otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Linea Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.TextMultiline) Then

                                ' A TextMultiline boundary is treated like a line, using its first
                                ' two vertices.
                                VerticesInter(0).x = otherEntity.get_VertexCoords(1).x
                                VerticesInter(0).y = otherEntity.get_VertexCoords(1).y
                                VerticesInter(1).x = otherEntity.get_VertexCoords(2).x
                                VerticesInter(1).y = otherEntity.get_VertexCoords(2).y
                                VerticesInter(2).x = ThisEntity.get_VertexCoords(1).x
                                VerticesInter(2).y = ThisEntity.get_VertexCoords(1).y
                                VerticesInter(3).x = ThisEntity.get_VertexCoords(2).x
                                VerticesInter(3).y = ThisEntity.get_VertexCoords(2).y

                                If ThpCAD.real_intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, VerticesInter(2).x, VerticesInter(2).y, VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y) Then
                                    ' A crossing exactly at either end of the line leaves nothing
                                    ' to cut, so it is skipped.
                                    If (Not ((ThpCAD.PuntiCoincidenti(VerticesInter(2).x, VerticesInter(2).y, VerticesInter(4).x, VerticesInter(4).y))) And Not ((ThpCAD.PuntiCoincidenti(VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y)))) Then

                                        ' Whether the segment from vertex 1 to the pick crosses
                                        ' the boundary decides which end moves. Example: boundary
                                        ' (5,-10)-(5,10), line (0,0)-(10,0), pick (2,0). The
                                        ' crossing is (5,0), and (0,0)-(2,0) does not reach the
                                        ' boundary, so vertex 1 becomes (5,0) and the left part is
                                        ' removed.
                                        If (ThpCAD.real_intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, VerticesInter(2).x, VerticesInter(2).y, PuntoSelez.x, PuntoSelez.y, appEuc1, appEuc2) = False) Then
                                            ThisEntity.SetVertexX(1, VerticesInter(4).x)
                                            ThisEntity.SetVertexY(1, VerticesInter(4).y)
                                        Else
                                            ThisEntity.SetVertexX(2, VerticesInter(4).x)
                                            ThisEntity.SetVertexY(2, VerticesInter(4).y)
                                        End If
                                    End If
                                Else
                                    ' With no crossing, the call ends without a redraw.
                                    Exit Sub
                                End If
                            End If
                            ' Boundary segments are tested in order. The first one crossing the
                            ' line away from its ends decides the cut, and Exit For stops any
                            ' further cut.
                            If (otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.PolylineNonRegistrata Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Sviluppo Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.TrattoVario Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Polilinea) Then

                                VerticesInter(2).x = ThisEntity.get_VertexCoords(1).x
                                VerticesInter(2).y = ThisEntity.get_VertexCoords(1).y
                                VerticesInter(3).x = ThisEntity.get_VertexCoords(2).x
                                VerticesInter(3).y = ThisEntity.get_VertexCoords(2).y

                                For i = 1 To otherEntity.Num - 1
                                    If ThpCAD.real_intersection(otherEntity.get_VertexCoords(i).x, otherEntity.get_VertexCoords(i).y, otherEntity.get_VertexCoords(i + 1).x, otherEntity.get_VertexCoords(i + 1).y, VerticesInter(2).x, VerticesInter(2).y, VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y) Then
                                        If Not ((ThpCAD.PuntiCoincidenti(VerticesInter(2).x, VerticesInter(2).y, VerticesInter(4).x, VerticesInter(4).y))) And Not ((ThpCAD.PuntiCoincidenti(VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y))) Then
                                            VerticesInter(0).x = otherEntity.get_VertexCoords(i).x
                                            VerticesInter(0).y = otherEntity.get_VertexCoords(i).y
                                            VerticesInter(1).x = otherEntity.get_VertexCoords(i + 1).x
                                            VerticesInter(1).y = otherEntity.get_VertexCoords(i + 1).y

                                            If Not (ThpCAD.real_intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, VerticesInter(2).x, VerticesInter(2).y, PuntoSelez.x, PuntoSelez.y, appEuc1, appEuc2)) Then
                                                ThisEntity.SetVertexX(1, VerticesInter(4).x)
                                                ThisEntity.SetVertexY(1, VerticesInter(4).y)
                                            Else
                                                ThisEntity.SetVertexX(2, VerticesInter(4).x)
                                                ThisEntity.SetVertexY(2, VerticesInter(4).y)
                                            End If
                                            Exit For

                                        End If
                                    End If
                                Next

                            End If

                            ' Vertex 1 is passed as the center and the x of vertex 2 as the
                            ' radius. The two crossings come back in slots 3 and 4.
                            If (otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Cerchio Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Arco) Then

                                VerticesInter(0).x = ThisEntity.get_VertexCoords(1).x
                                VerticesInter(0).y = ThisEntity.get_VertexCoords(1).y
                                VerticesInter(1).x = ThisEntity.get_VertexCoords(2).x
                                VerticesInter(1).y = ThisEntity.get_VertexCoords(2).y
                                VerticesInter(2).x = otherEntity.get_VertexCoords(1).x
                                VerticesInter(2).y = otherEntity.get_VertexCoords(1).y
                                Coord0 = otherEntity.get_VertexCoords(2).x

                                If (fCAD.intersection_line_circle(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, VerticesInter(2).x, VerticesInter(2).y, (Coord0), VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y)) Then
                                    ' Of the two crossings, the one nearer the pick is used.
                                    appEuc1 = Math.Sqrt(Math.Pow(VerticesInter(3).x - PuntoSelez.x, 2) + Math.Pow(VerticesInter(3).y - PuntoSelez.y, 2))
                                    appEuc2 = Math.Sqrt(Math.Pow(VerticesInter(4).x - PuntoSelez.x, 2) + Math.Pow(VerticesInter(4).y - PuntoSelez.y, 2))

                                    If (appEuc1 <= appEuc2) Then
                                        AppPunto.x = VerticesInter(3).x
                                        AppPunto.y = VerticesInter(3).y
                                    Else
                                        AppPunto.x = VerticesInter(4).x
                                        AppPunto.y = VerticesInter(4).y
                                    End If

                                    'controllo se punto inteseczione appartiene al primo
                                    appEuc1 = Math.Sqrt(Math.Pow(VerticesInter(0).x - AppPunto.x, 2) + Math.Pow(VerticesInter(0).y - AppPunto.y, 2))
                                    appEuc2 = Math.Sqrt(Math.Pow(VerticesInter(1).x - AppPunto.x, 2) + Math.Pow(VerticesInter(1).y - AppPunto.y, 2))

                                    ' The endpoint distances must be taken before this step. It
                                    ' swaps x and y independently, turning slots 0-1 into the
                                    ' corners of the line's bounding box, and it uses slot 2 as
                                    ' the temporary because the center is no longer needed.
                                    If VerticesInter(0).x > VerticesInter(1).x Then
                                        VerticesInter(2).x = VerticesInter(0).x
                                        VerticesInter(0).x = VerticesInter(1).x
                                        VerticesInter(1).x = VerticesInter(2).x
                                    End If

                                    If VerticesInter(0).y > VerticesInter(1).y Then
                                        VerticesInter(2).y = VerticesInter(0).y
                                        VerticesInter(0).y = VerticesInter(1).y
                                        VerticesInter(1).y = VerticesInter(2).y
                                    End If

                                    ' A crossing outside the bounding box, widened by Teta, lies
                                    ' beyond the ends of the line, so nothing is cut. Otherwise
                                    ' the endpoint nearer the crossing moves onto it. Example:
                                    ' line (0,0)-(10,0), center (5,0), radius 2, pick (8,0). This
                                    ' gives crossings (3,0) and (7,0); (7,0) is nearer the pick,
                                    ' the endpoint distances are 7 and 3, and the line becomes
                                    ' (0,0)-(7,0).
                                    If AppPunto.x < VerticesInter(0).x - Teta Or AppPunto.x > (VerticesInter(1).x) + Teta Or AppPunto.y < (VerticesInter(0).y) - Teta Or AppPunto.y > (VerticesInter(1).y) + Teta Then
                                        Exit Sub
                                    ElseIf appEuc1 <= appEuc2 Then
                                        ThisEntity.SetVertexX(1, AppPunto.x)
                                        ThisEntity.SetVertexY(1, AppPunto.y)
                                    Else
                                        ThisEntity.SetVertexX(2, AppPunto.x)
                                        ThisEntity.SetVertexY(2, AppPunto.y)
                                    End If
                                Else
                                    Exit Sub
                                End If


                            End If
                        ElseIf ThisEntity.EntityType = CubeDoc.Types.EntityTypeEnum.PolylineNonRegistrata AndAlso (otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Linea Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.TextMultiline Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.PolylineNonRegistrata Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Sviluppo Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.TrattoVario Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Polilinea) Then
                            ' For a polyline, a single boundary segment is used. It is the first
                            ' two vertices of a line or TextMultiline, or the segment starting at
                            ' the vertex picked in stage 1. Circle and arc boundaries leave a
                            ' polyline unchanged.
                            If (otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Linea Or otherEntity.EntityType = CubeDoc.Types.EntityTypeEnum.TextMultiline) Then
                                VerticesInter(0).x = otherEntity.get_VertexCoords(1).x
                                VerticesInter(0).y = otherEntity.get_VertexCoords(1).y
                                VerticesInter(1).x = otherEntity.get_VertexCoords(2).x
                                VerticesInter(1).y = otherEntity.get_VertexCoords(2).y
                            Else
                                VerticesInter(0).x = otherEntity.get_VertexCoords(LocalVarInteger(1)).x
                                VerticesInter(0).y = otherEntity.get_VertexCoords(LocalVarInteger(1)).y
                                VerticesInter(1).x = otherEntity.get_VertexCoords(LocalVarInteger(1) + 1).x
                                VerticesInter(1).y = otherEntity.get_VertexCoords(LocalVarInteger(1) + 1).y
                            End If
                            ' The first polyline segment that crosses the boundary is the one cut.
                            For i = 1 To ThisEntity.Num - 1
                                If (ThpCAD.real_intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, ThisEntity.get_VertexCoords(i).x, ThisEntity.get_VertexCoords(i).y, ThisEntity.get_VertexCoords(i + 1).x, ThisEntity.get_VertexCoords(i + 1).y, VerticesInter(4).x, VerticesInter(4).y)) Then
                                    ' If the segment from vertex i to the pick crosses the
                                    ' boundary, the pick lies past the crossing. The polyline then
                                    ' keeps vertices 1 to i and ends at the crossing, which takes
                                    ' the height of vertex i.
                                    If (ThpCAD.real_intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, ThisEntity.get_VertexCoords(i).x, ThisEntity.get_VertexCoords(i).y, PuntoSelez.x, PuntoSelez.y, VerticesInter(3).x, VerticesInter(3).y)) Then
                                        ThisEntity.SetVertexCount(i + 1, True)
                                        ThisEntity.SetVertexX(i + 1, VerticesInter(4).x)
                                        ThisEntity.SetVertexY(i + 1, VerticesInter(4).y)
                                        ThisEntity.SetVertexZ(i + 1, ThisEntity.get_VertexCoords(i).z)
                                        ' Two coincident vertices give zero length, so the entity
                                        ' is retyped as Cancellazione.
                                        If ThisEntity.Num = 2 AndAlso ThpCAD.PuntiCoincidenti(ThisEntity.get_VertexCoords(1).x, ThisEntity.get_VertexCoords(1).y, ThisEntity.get_VertexCoords(2).x, ThisEntity.get_VertexCoords(2).y) Then
                                            ThisEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Cancellazione
                                        End If
                                        Exit For
                                    Else
                                        ' Otherwise the polyline becomes the crossing followed by
                                        ' vertices i+1 to Num. Slot 0 is unused, slot 1 takes the
                                        ' crossing, and slots 2 onward take the copied vertices.
                                        ' Example: with Num = 5 and i = 2, vertices 3-5 fill slots
                                        ' 2-4, and the new count is 4.
                                        Dim AppVertici(0 To (ThisEntity.Num - i + 1)) As CubeDoc.Types.co3d

                                        ThisEntity.CopyVerticesTo(i + 1, AppVertici, 2, (ThisEntity.Num - i))

                                        AppVertici(1).x = VerticesInter(4).x
                                        AppVertici(1).y = VerticesInter(4).y
                                        AppVertici(1).z = ThisEntity.get_VertexCoords(i).z

                                        ThisEntity.SetVertexCount(ThisEntity.Num - i + 1, True)
                                        ThisEntity.CopyVerticesFrom(AppVertici, ThisEntity.Num + 1)

                                        If ThisEntity.Num = 2 AndAlso ThpCAD.PuntiCoincidenti(ThisEntity.get_VertexCoords(1).x, ThisEntity.get_VertexCoords(1).y, ThisEntity.get_VertexCoords(2).x, ThisEntity.get_VertexCoords(2).y) Then
                                            ThisEntity.EntityType = CubeDoc.Types.EntityTypeEnum.Cancellazione
                                        End If

                                        Exit For

                                    End If
                                End If
                            Next
                        End If

                        ' The stage stays at 2 with the boundary still selected.
                        RigeneraGrafica(False, False)
                    End If
                End If
            End If
        End If

    End Sub
End Class

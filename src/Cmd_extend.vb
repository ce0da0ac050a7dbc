' Extends lines and open polylines so they meet a chosen boundary entity, in three command states
' held in CmdExternalData.CmdIS.VarCmdS. State 1 picks the boundary and checks its type. It stores
' the boundary's index and picked segment in LocalVarInteger(0) and LocalVarInteger(1), and the
' pick point in P1Click. State 2 hands every input to SelezionaSoloCAD to gather the entities to
' extend. In state 3, ENTER writes an undo header, records each candidate through
' MemorizzaDatiUndoCAD and moves one end of each selected line or Flags 0 polyline to its crossing
' with the boundary. It then patches the record count into the header and returns to state 1.
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports System.IO
Imports AppShared

Class Cmd_extend
Inherits CmdBaseClass

    ''' <summary>
    ''' The boundary is remembered only by its index into entGrafiche, so that index must still
    ''' refer to the same entity when ENTER arrives in state 3.
    ''' </summary>
    Public Shared Sub EstendiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        Dim p As co3d
        Dim flags As Short
        Dim Np, Ne As Integer
        Dim x As Integer
        ' i is scratch space for six 2D points: boundary segment ends or circle crossings, target
        ' segment ends, and the chosen crossings i(4) and i(5). Several slots are reused as swap
        ' temporaries.
        Dim i(5) As co2d
        Dim dp, dq As Double
        Dim v As co2d
        Dim raggio As Double
        Dim sens As Boolean

        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            'estendi
            'primo punto
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, flags, Ne, Np, p) Then
                ' P1Click keeps the point picked on the boundary. With an arc or circle boundary,
                ' it decides which of the two crossings a line is extended to.
                CmdExternalData.P1Click = p
                If Ne > 0 Then
                    Dim th As Disegno = entGrafiche.EntDisPiantaByIndex(Ne)

                    Dim EntitaValida As Boolean = False

                    ' Only arco, cerchio, linea, polilinea, scarpata, spline and ellisse are
                    ' accepted as boundaries. Any other type shows message 1760 and leaves the
                    ' command in state 1.
                    If th.EntityType = CubeDoc.Types.EntityTypeEnum.arco Then
                        EntitaValida = True
                    End If
                    If th.EntityType = CubeDoc.Types.EntityTypeEnum.cerchio Then
                        EntitaValida = True
                    End If
                    If th.EntityType = CubeDoc.Types.EntityTypeEnum.linea Then
                        EntitaValida = True
                    End If
                    If th.EntityType = CubeDoc.Types.EntityTypeEnum.polilinea Then
                        EntitaValida = True
                    End If
                    If th.EntityType = CubeDoc.Types.EntityTypeEnum.scarpata Then
                        EntitaValida = True
                    End If
                    If th.EntityType = CubeDoc.Types.EntityTypeEnum.spline Then
                        EntitaValida = True
                    End If
                    If th.EntityType = CubeDoc.Types.EntityTypeEnum.ellisse Then
                        EntitaValida = True
                    End If
                    If Not EntitaValida Then
                        MessageBox.Show(AppShared.MsgLoader.GetMsg(1760), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    LocalVarInteger(0) = Ne
                    ' For polyline-like boundaries, Np is later used as the first vertex of the
                    ' boundary segment, which runs from vertex Np to vertex Np+1.
                    LocalVarInteger(1) = Np
                    th.Sel = True

                    EvidenziaSelezione.Evidenzia(CmdExternalData.DimFontTB, CmdExternalData.CmdIS)

                    'secondo punto
                    CmdExternalData.CmdIS.VarCmdS = 2
                    SetLblIstruz(AppShared.MsgLoader.GetMsg(1774))
                    CmdExternalData.CmdIS.VarCmdOpDef = AppShared.MsgLoader.GetMsg(601)

                End If
            End If
        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 Then          'estendi secondo punto'
            ' Every input in state 2 goes to SelezionaSoloCAD. This method never sets state 3
            ' itself, and in state 3 any input other than message 601 is ignored.
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)               'RICHIAMA PIU' VOLTE'

        ElseIf CmdExternalData.CmdIS.VarCmdS = 3 And StriCmd = AppShared.MsgLoader.GetMsg(601) Then

            'estendi ENTER

            'memorizza
            Dim v_S As Disegno = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))
            ' Clearing the boundary's flag before the loop keeps it from being treated as one of
            ' the entities to extend.
            v_S.Sel = False

            CubeOfficeAppCore.var_global.ReindirFileUndo()
            ' The header is code 7 as a Short (2 bytes) and the window as a Short (2 bytes). The
            ' Seek then skips a 4-byte slot at offset 4, which is filled with the final Ne after
            ' the loop.
            CubeOfficeAppCore.var_global.MemUndo.Write(7S)
            CubeOfficeAppCore.var_global.MemUndo.Write(CType(ThpFinCAD, Short))
            CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)

            ' Ne is reused as the undo counter. It starts at 0 and is passed to
            ' MemorizzaDatiUndoCAD for each recorded entity, and whatever value it holds after the
            ' loop goes into the header.
            Ne = 0
            For x = 1 To entGrafiche.GetCount
                Dim th As Disegno = entGrafiche.EntDisPiantaByIndex(x)
                If th.Sel Then

                    If th.EntityType = EntityTypeEnum.linea Then              ''''LINEA''''
                        ' A line is recorded for undo before any test, so it stays in the record
                        ' even when it ends up unchanged.
                        MemorizzaDatiUndoCAD(Ne, th, x)

                        ' Boundaries of type linea, polilinea, scarpata, spline or
                        ' profiloNADirectX use segment intersection, and arco or cerchio use the
                        ' circle test below. An ellisse boundary matches neither, so the line
                        ' keeps its ends.
                        If (v_S.EntityType = EntityTypeEnum.linea) Or (v_S.EntityType = EntityTypeEnum.polilinea) Or (v_S.EntityType = EntityTypeEnum.scarpata) Or (v_S.EntityType = EntityTypeEnum.spline) Or (v_S.EntityType = EntityTypeEnum.profiloNADirectX) Then

                            'trova punto di intersezione
                            If (v_S.EntityType = EntityTypeEnum.polilinea) Or (v_S.EntityType = EntityTypeEnum.scarpata) Or (v_S.EntityType = EntityTypeEnum.spline) Or (v_S.EntityType = EntityTypeEnum.profiloNADirectX) Then                            'polilinea
                                ' For polyline-like boundaries, the segment picked in state 1 is
                                ' used. A linea boundary uses its vertices 1 and 2.
                                i(0).x = v_S.get_VertexCoords(LocalVarInteger(1)).x
                                i(0).y = v_S.get_VertexCoords(LocalVarInteger(1)).y
                                i(1).x = v_S.get_VertexCoords(LocalVarInteger(1) + 1).x
                                i(1).y = v_S.get_VertexCoords(LocalVarInteger(1) + 1).y
                            Else
                                i(0).x = v_S.get_VertexCoords(1).x
                                i(0).y = v_S.get_VertexCoords(1).y
                                i(1).x = v_S.get_VertexCoords(2).x
                                i(1).y = v_S.get_VertexCoords(2).y
                            End If
                            i(2).x = th.get_VertexCoords(1).x
                            i(2).y = th.get_VertexCoords(1).y
                            i(3).x = th.get_VertexCoords(2).x
                            i(3).y = th.get_VertexCoords(2).y

                            ' The two segments are intersected as lines. Parallel lines have no
                            ' intersection, and the line is left unchanged.
                            If CubeOfficeAppCore.ThpCAD.intersection(i(0).x, i(0).y, i(1).x, i(1).y, i(2).x, i(2).y, i(3).x, i(3).y, i(4).x, i(4).y) Then
                                ' dp and dq, the distances from each line end to the crossing
                                ' i(4), are taken before the swaps below, because the swaps break
                                ' the pairing of x and y for each end.
                                dp = Math.Sqrt((i(2).x - i(4).x) ^ 2 + (i(2).y - i(4).y) ^ 2)
                                dq = Math.Sqrt((i(3).x - i(4).x) ^ 2 + (i(3).y - i(4).y) ^ 2)

                                ' After the swaps, i(2) holds the minimum and i(3) the maximum of
                                ' each coordinate, which is the line's bounding box. i(0) is free
                                ' as a temporary because the boundary segment is no longer needed.
                                If i(2).x > i(3).x Then
                                    i(0).x = i(2).x
                                    i(2).x = i(3).x
                                    i(3).x = i(0).x
                                End If
                                If i(2).y > i(3).y Then
                                    i(0).y = i(2).y
                                    i(2).y = i(3).y
                                    i(3).y = i(0).y
                                End If
                                'fine inversione

                                If (i(4).x > (i(2).x - var_global.Teta)) And (i(4).x < (i(3).x + var_global.Teta)) And (i(4).y > (i(2).y - var_global.Teta)) And (i(4).y < (i(3).y + var_global.Teta)) Then GoTo l0

                                ' A crossing inside the box widened by Teta means the line already
                                ' reaches the boundary, and the jump to l0 leaves it alone.
                                ' Otherwise the nearer end moves: for line (0,0)-(2,0) and a
                                ' vertical boundary at x 5, the crossing is (5,0) with dp 5 and dq
                                ' 3, so vertex 2 becomes (5,0).
                                If dp <= dq Then
                                    th.SetVertexX(1, i(4).x)
                                    th.SetVertexY(1, i(4).y)
                                Else
                                    th.SetVertexX(2, i(4).x)
                                    th.SetVertexY(2, i(4).y)
                                End If
                            End If
                        End If

                        ''''CERCHIO, ARCO''''
                        If (v_S.EntityType = EntityTypeEnum.arco) Or (v_S.EntityType = EntityTypeEnum.cerchio) Then
                            'trova punto di intersezione
                            v.x = v_S.get_VertexCoords(1).x
                            v.y = v_S.get_VertexCoords(1).y
                            raggio = v_S.get_VertexCoords(2).x 'doppio uso del vertice 2

                            i(0).x = th.get_VertexCoords(1).x
                            i(0).y = th.get_VertexCoords(1).y
                            i(1).x = th.get_VertexCoords(2).x
                            i(1).y = th.get_VertexCoords(2).y

                            ' Vertex 1 of an arc or circle is its centre and the x of vertex 2 is
                            ' its radius. Only these are passed, so the crossings are found
                            ' against the full circle.
                            sens = fCAD.intersection_line_circle(i(0).x, i(0).y, i(1).x, i(1).y, v.x, v.y, raggio, i(2).x, i(2).y, i(3).x, i(3).y)
                            If sens Then                                              'se esiste intersezione
                                ' The crossing nearer P1Click is taken. For line (0,0)-(2,0) and a
                                ' circle at (5,0) with radius 1, the crossings are (4,0) and
                                ' (6,0); a pick near x 4 chooses (4,0), and dq of 2 against dp of
                                ' 4 then moves vertex 2 there.
                                dp = Math.Sqrt((i(2).x - P1Click.x) ^ 2 + (i(2).y - P1Click.y) ^ 2)
                                dq = Math.Sqrt((i(3).x - P1Click.x) ^ 2 + (i(3).y - P1Click.y) ^ 2)
                                If dp <= dq Then
                                    i(4).x = i(2).x
                                    i(4).y = i(2).y
                                Else
                                    i(4).x = i(3).x
                                    i(4).y = i(3).y
                                End If

                                dp = Math.Sqrt((i(0).x - i(4).x) ^ 2 + (i(0).y - i(4).y) ^ 2)
                                dq = Math.Sqrt((i(1).x - i(4).x) ^ 2 + (i(1).y - i(4).y) ^ 2)
                                ' The same bounding-box test and nearer-end rule as for a linea
                                ' boundary follow, with i(0) and i(1) as the box and i(2) reused
                                ' as the temporary.
                                If i(0).x > i(1).x Then
                                    i(2).x = i(0).x
                                    i(0).x = i(1).x
                                    i(1).x = i(2).x
                                End If
                                If i(0).y > i(1).y Then
                                    i(2).y = i(0).y
                                    i(0).y = i(1).y
                                    i(1).y = i(2).y
                                End If

                                If (i(4).x > (i(0).x - var_global.Teta)) And (i(4).x < (i(1).x + var_global.Teta)) And (i(4).y > (i(0).y - var_global.Teta)) And (i(4).y < (i(1).y + var_global.Teta)) Then GoTo l0
                                If dp <= dq Then
                                    th.SetVertexX(1, i(4).x)
                                    th.SetVertexY(1, i(4).y)
                                Else
                                    th.SetVertexX(2, i(4).x)
                                    th.SetVertexY(2, i(4).y)
                                End If
                            End If
                        End If
                    ElseIf th.EntityType = EntityTypeEnum.polilinea Then
                        ''''POLILINEA''''

                        If th.Flags = 0 Then
                            MemorizzaDatiUndoCAD(Ne, th, x)
                            If (v_S.EntityType = EntityTypeEnum.linea) Or (v_S.EntityType = EntityTypeEnum.polilinea) Or (v_S.EntityType = EntityTypeEnum.scarpata) Or (v_S.EntityType = EntityTypeEnum.spline) Or (v_S.EntityType = EntityTypeEnum.profiloNADirectX) Then

                                'trova punto di intersezione
                                If (v_S.EntityType = EntityTypeEnum.polilinea) Or (v_S.EntityType = EntityTypeEnum.scarpata) Or (v_S.EntityType = EntityTypeEnum.spline) Or (v_S.EntityType = EntityTypeEnum.profiloNADirectX) Then                            'polilinea

                                    i(0).x = v_S.get_VertexCoords(LocalVarInteger(1)).x
                                    i(0).y = v_S.get_VertexCoords(LocalVarInteger(1)).y
                                    i(1).x = v_S.get_VertexCoords(LocalVarInteger(1) + 1).x
                                    i(1).y = v_S.get_VertexCoords(LocalVarInteger(1) + 1).y
                                Else
                                    i(0).x = v_S.get_VertexCoords(1).x
                                    i(0).y = v_S.get_VertexCoords(1).y
                                    i(1).x = v_S.get_VertexCoords(2).x
                                    i(1).y = v_S.get_VertexCoords(2).y
                                End If
                                i(2).x = th.get_VertexCoords(1).x
                                i(2).y = th.get_VertexCoords(1).y
                                i(3).x = th.get_VertexCoords(2).x
                                i(3).y = th.get_VertexCoords(2).y

                                ' The boundary is crossed with the first segment (vertices 1-2)
                                ' and the last segment (Num-1 to Num). A parallel segment falls
                                ' back to its own end vertex, which means a zero move for that
                                ' end.
                                If Not ThpCAD.intersection(i(0).x, i(0).y, i(1).x, i(1).y, i(2).x, i(2).y, i(3).x, i(3).y, i(4).x, i(4).y) Then
                                    i(4).x = th.get_VertexCoords(1).x
                                    i(4).y = th.get_VertexCoords(1).y
                                End If


                                i(2).x = th.get_VertexCoords(th.Num - 1).x
                                i(2).y = th.get_VertexCoords(th.Num - 1).y
                                i(3).x = th.get_VertexCoords(th.Num).x
                                i(3).y = th.get_VertexCoords(th.Num).y

                                If Not ThpCAD.intersection(i(0).x, i(0).y, i(1).x, i(1).y, i(2).x, i(2).y, i(3).x, i(3).y, i(5).x, i(5).y) Then
                                    i(5).x = th.get_VertexCoords(th.Num).x
                                    i(5).y = th.get_VertexCoords(th.Num).y
                                End If


                                ' The end needing the shorter move is chosen, unless that move is
                                ' within Teta, in which case the other end moves. There is no
                                ' bounding-box test here, so the crossing is used whether it lies
                                ' beyond or on the end segment.
                                If (Math.Sqrt((th.get_VertexCoords(1).x - i(4).x) ^ 2 + (th.get_VertexCoords(1).y - i(4).y) ^ 2) <= Math.Sqrt((th.get_VertexCoords(th.Num).x - i(5).x) ^ 2 + (th.get_VertexCoords(th.Num).y - i(5).y) ^ 2)) Then
                                    ' For polyline (0,0),(1,0),(1,1),(1,3) and a horizontal
                                    ' boundary at y 5, the first segment is parallel, so i(4) is
                                    ' (0,0) at distance 0. The last segment crosses at (1,5) at
                                    ' distance 2. Since 0 does not exceed a nonnegative Teta,
                                    ' vertex Num moves to (1,5).
                                    If Math.Sqrt((th.get_VertexCoords(1).x - i(4).x) ^ 2 + (th.get_VertexCoords(1).y - i(4).y) ^ 2) > var_global.Teta Then
                                        th.SetVertexX(1, i(4).x)
                                        th.SetVertexY(1, i(4).y)
                                    Else
                                        th.SetVertexX(th.Num, i(5).x)
                                        th.SetVertexY(th.Num, i(5).y)
                                    End If

                                Else
                                    If Math.Sqrt((th.get_VertexCoords(th.Num).x - i(5).x) ^ 2 + (th.get_VertexCoords(th.Num).y - i(5).y) ^ 2) > var_global.Teta Then
                                        th.SetVertexX(th.Num, i(5).x)
                                        th.SetVertexY(th.Num, i(5).y)
                                    Else
                                        th.SetVertexX(1, i(4).x)
                                        th.SetVertexY(1, i(4).y)
                                    End If
                                End If
                            End If

                            ''''CERCHIO, ARCO''''
                            If (v_S.EntityType = EntityTypeEnum.arco) Or (v_S.EntityType = EntityTypeEnum.cerchio) Then
                                'trova punto di intersezione
                                v.x = v_S.get_VertexCoords(1).x
                                v.y = v_S.get_VertexCoords(1).y
                                raggio = v_S.get_VertexCoords(2).x 'doppio uso del vertice 2
                                ' With a circle boundary, the same first and last segments are
                                ' used, but each end takes the crossing nearest its own end vertex
                                ' rather than P1Click.
                                i(0).x = th.get_VertexCoords(1).x
                                i(0).y = th.get_VertexCoords(1).y
                                i(1).x = th.get_VertexCoords(2).x
                                i(1).y = th.get_VertexCoords(2).y

                                sens = fCAD.intersection_line_circle(i(0).x, i(0).y, i(1).x, i(1).y, v.x, v.y, raggio, i(2).x, i(2).y, i(3).x, i(3).y)
                                If sens Then                                              'se esiste intersezione
                                    If (Math.Sqrt((th.get_VertexCoords(1).x - i(2).x) ^ 2 + (th.get_VertexCoords(1).y - i(2).y) ^ 2) <= Math.Sqrt((th.get_VertexCoords(1).x - i(3).x) ^ 2 + (th.get_VertexCoords(1).y - i(3).y) ^ 2)) Then
                                        i(4) = i(2)
                                    Else
                                        i(4) = i(3)
                                    End If
                                Else
                                    ' With no crossing, the end itself is used, so moving it
                                    ' changes nothing and the Teta test below moves the other end.
                                    i(4).x = th.get_VertexCoords(1).x
                                    i(4).y = th.get_VertexCoords(1).y
                                End If

                                i(0).x = th.get_VertexCoords(th.Num - 1).x
                                i(0).y = th.get_VertexCoords(th.Num - 1).y
                                i(1).x = th.get_VertexCoords(th.Num).x
                                i(1).y = th.get_VertexCoords(th.Num).y
                                sens = fCAD.intersection_line_circle(i(0).x, i(0).y, i(1).x, i(1).y, v.x, v.y, raggio, i(2).x, i(2).y, i(3).x, i(3).y)
                                If sens Then                                              'se esiste intersezione
                                    If (Math.Sqrt((th.get_VertexCoords(th.Num).x - i(2).x) ^ 2 + (th.get_VertexCoords(th.Num).y - i(2).y) ^ 2) <= Math.Sqrt((th.get_VertexCoords(th.Num).x - i(3).x) ^ 2 + (th.get_VertexCoords(th.Num).y - i(3).y) ^ 2)) Then
                                        i(5) = i(2)
                                    Else
                                        i(5) = i(3)
                                    End If
                                Else
                                    i(5).x = th.get_VertexCoords(th.Num).x
                                    i(5).y = th.get_VertexCoords(th.Num).y
                                End If

                                ' The end is picked by the same shorter-move and Teta rule as for
                                ' line-like boundaries.
                                If (Math.Sqrt((th.get_VertexCoords(1).x - i(4).x) ^ 2 + (th.get_VertexCoords(1).y - i(4).y) ^ 2) <= Math.Sqrt((th.get_VertexCoords(th.Num).x - i(5).x) ^ 2 + (th.get_VertexCoords(th.Num).y - i(5).y) ^ 2)) Then
                                    If Math.Sqrt((th.get_VertexCoords(1).x - i(4).x) ^ 2 + (th.get_VertexCoords(1).y - i(4).y) ^ 2) > var_global.Teta Then
                                        th.SetVertexX(1, i(4).x)
                                        th.SetVertexY(1, i(4).y)
                                    Else
                                        th.SetVertexX(th.Num, i(5).x)
                                        th.SetVertexY(th.Num, i(5).y)
                                    End If
                                Else
                                    If Math.Sqrt((th.get_VertexCoords(th.Num).x - i(5).x) ^ 2 + (th.get_VertexCoords(th.Num).y - i(5).y) ^ 2) > var_global.Teta Then
                                        th.SetVertexX(th.Num, i(5).x)
                                        th.SetVertexY(th.Num, i(5).y)
                                    Else
                                        th.SetVertexX(1, i(4).x)
                                        th.SetVertexY(1, i(4).y)
                                    End If
                                End If

                            End If
                        End If
                    End If

' l0 is reached both after normal processing and from the bounding-box jumps, so every selected
' entity is unselected here, changed or not.
l0:

                    th.Sel = False
                End If
            Next

            ' The final count is written into the slot at offset 4, just after the two Short
            ' fields, before the stream is closed and the graphics regenerated.
            CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
            CubeOfficeAppCore.var_global.MemUndo.Write(Ne)
            CubeOfficeAppCore.var_global.MemUndo.Close()

            RigeneraGrafica(False, False)

            SetLblIstruz(AppShared.MsgLoader.GetMsg(1164)) 'estendi primo contorno'
            ' The command returns to state 1 with no default option, ready to pick a new boundary.
            CmdExternalData.CmdIS.VarCmdS = 1
            CmdExternalData.CmdIS.VarCmdOpDef = ""
        End If
    End Sub
End Class

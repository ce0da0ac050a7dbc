''' <summary>
''' Splits one drawing entity as a three-step command: each call handles one user input according to
''' CmdExternalData.CmdIS.VarCmdS and then moves that step on. Step 1 picks the entity and keeps its
''' index in CmdExternalData.LocalVarInteger(0). Step 2 stores the first break point in P1Click, and
''' step 3 takes the second point into P2Click and edits the entity. For LINE, MQ and open POLYLINE
''' entities, the original keeps the part up to P1Click and a new entity of the same type takes the
''' part from P2Click; an ARC is reshaped in place into an MQ instead. The original entity is
''' written to MemUndo before any edit, and afterwards the graphics are regenerated and the command
''' returns to step 1.
''' </summary>
Friend Class Cmd_break
    Inherits CmdBaseClass

    ''' <summary>
    ''' StriCmd is the input for the current step, and entGrafiche is the collection that is
    ''' searched and extended. The locals ea, oldea, dx, dy, coefa and dist1 are reused for
    ''' different purposes in different branches.
    ''' </summary>
    Shared Sub SpezzaCAD(StriCmd As String, entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim P0right As CubeDoc.Types.co3d
        Dim snumcoord As Short
        Dim ea, oldea As Integer
        Dim dx, dy As Double
        Dim GLDis As CubeDoc.Types.Disegno

        Dim cor As Double
        Dim cont, c As Integer
        Dim dist1, dist2, coefa As Double

        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            '--------------------------------------------------------------------------------
            '---------- selezione primo punto------------

            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, snumcoord, ea, oldea, P0right) Then
                ' Only a positive ea, the index of the picked entity, moves on; otherwise the
                ' command stays at step 1.
                CmdExternalData.P1Click = P0right
                If ea > 0 Then

                    GLDis = entGrafiche.EntDisPiantaByIndex(ea)
                    ' An entity with NumBlocco above zero, a type other than LINE, MQ, ARC or
                    ' POLYLINE, or a closed polyline gets a warning, and the command stays at step
                    ' 1.
                    If GLDis.NumBlocco > 0 Then
                        MessageBox.Show(AppShared.MsgLoader.GetMsg(1765), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        If Not GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.LINE And Not GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.MQ And Not GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.ARC And Not GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.POLYLINE Then
                            MessageBox.Show(AppShared.MsgLoader.GetMsg(1760), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Else
                            ' AndAlso keeps the cast to PolylineEntity from running on other
                            ' types.
                            If GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.POLYLINE AndAlso CType(GLDis, CubeDoc.Types.PolylineEntity).IsClosed() Then
                                MessageBox.Show(AppShared.MsgLoader.GetMsg(1766), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                ' Sel marks the entity for EvidenziaSelezione and is cleared in
                                ' step 3, which finds the entity again only through the index kept
                                ' in LocalVarInteger(0).
                                GLDis.Sel = True
                                CmdExternalData.LocalVarInteger(0) = ea
                                Call EvidenziaSelezione.Evidenzia(CmdExternalData.DimFontTB, CmdExternalData.CmdIS)
                                CmdExternalData.CmdIS.VarCmdS = 2
                                SetLblIstruz(AppShared.MsgLoader.GetMsg(1767))
                                CmdExternalData.CmdIS.VarCmdOpDef = ""
                            End If
                        End If
                    End If
                End If
            End If

        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 Then
            '---------- selezione primo punto------------
            If EstraiCoordinate(StriCmd, P0right, snumcoord) Then
                ' This is reached only when EstraiCoordinate parses a point; otherwise the command
                ' stays at step 2. The cross is drawn only in the ActiveWindow3D window.
                CmdExternalData.P1Click = P0right
                If CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.ActiveWindow3D Then
                    DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                End If

                SetLblIstruz(AppShared.MsgLoader.GetMsg(1768))
                ' Step 3 compares StriCmd with this same text; on a match, P2Click is copied from
                ' P1Click and the entity is cut at one point.
                CmdExternalData.CmdIS.VarCmdOpDef = AppShared.MsgLoader.GetMsg(1769)
                CmdExternalData.CmdIS.VarCmdS = 3
                Exit Sub
            End If

        ElseIf CmdExternalData.CmdIS.VarCmdS = 3 Then
            '------------definizione secondo punto ora un punto qualsiasi
            If StriCmd = AppShared.MsgLoader.GetMsg(1769) Then
                'ENTER
                CmdExternalData.P2Click = CmdExternalData.P1Click
            Else
                ' Any other input must parse as a point, or the sub returns and the command waits
                ' at step 3.
                If EstraiCoordinate(StriCmd, P0right, snumcoord) Then
                    CmdExternalData.P2Click = P0right
                Else
                    Exit Sub
                End If
            End If

            If CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.ActiveWindow3D Then
                DisegnaCrocetta(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y)
            End If

            GLDis = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))
            GLDis.Sel = False

            ' Every branch writes the untouched entity to the undo record before it changes a
            ' vertex.
            If GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.LINE Then
                '---------entità linea---------
                dist1 = Math.Sqrt((CmdExternalData.P1Click.x - GLDis.VertexCoords(1).x) ^ 2 + (CmdExternalData.P1Click.y - GLDis.VertexCoords(1).y) ^ 2)
                dist2 = Math.Sqrt((CmdExternalData.P2Click.x - GLDis.VertexCoords(1).x) ^ 2 + (CmdExternalData.P2Click.y - GLDis.VertexCoords(1).y) ^ 2)

                ' Swap the clicks so that P1Click is the one nearer vertex 1, because the original
                ' will end at P1Click and the new line will start at P2Click. Example: for line
                ' (0,0)-(10,0) with P1Click (8,1) and P2Click (2,-1), dist1 is about 8.06 and
                ' dist2 about 2.24, so P1Click becomes (2,-1) and P2Click (8,1).
                If dist1 > dist2 Then
                    dx = CmdExternalData.P1Click.x
                    CmdExternalData.P1Click.x = CmdExternalData.P2Click.x
                    CmdExternalData.P2Click.x = dx

                    dx = CmdExternalData.P1Click.y
                    CmdExternalData.P1Click.y = CmdExternalData.P2Click.y
                    CmdExternalData.P2Click.y = dx
                End If

                ' coefa keeps 9.0E+12 when the line has no x extent, which sends it to the steep
                ' branch; otherwise it is the slope dy/dx.
                coefa = 9.0E+12
                If (GLDis.VertexCoords(2).x - GLDis.VertexCoords(1).x) <> 0 Then
                    coefa = (GLDis.VertexCoords(2).y - GLDis.VertexCoords(1).y) / (GLDis.VertexCoords(2).x - GLDis.VertexCoords(1).x)
                End If

                ' For slopes up to 1 in size, each click keeps its x and gets the y on the line;
                ' in the example, slope 0 gives break points (2,0) and (8,0). Steeper lines use
                ' dx/dy and keep y instead, so a vertical line gets coefa 0 and both x values
                ' equal vertex 1's x.
                If Math.Abs(coefa) <= 1 Then

                    CmdExternalData.P1Click.y = coefa * (CmdExternalData.P1Click.x - GLDis.VertexCoords(1).x) + GLDis.VertexCoords(1).y
                    CmdExternalData.P2Click.y = coefa * (CmdExternalData.P2Click.x - GLDis.VertexCoords(1).x) + GLDis.VertexCoords(1).y
                Else
                    If (GLDis.VertexCoords(2).y - GLDis.VertexCoords(1).y) <> 0 Then
                        coefa = (GLDis.VertexCoords(2).x - GLDis.VertexCoords(1).x) / (GLDis.VertexCoords(2).y - GLDis.VertexCoords(1).y)
                    End If

                    CmdExternalData.P1Click.x = coefa * (CmdExternalData.P1Click.y - GLDis.VertexCoords(1).y) + GLDis.VertexCoords(1).x
                    CmdExternalData.P2Click.x = coefa * (CmdExternalData.P2Click.y - GLDis.VertexCoords(1).y) + GLDis.VertexCoords(1).x
                End If

                cont = entGrafiche.GetCount()
                cont += 1
                Dim l2 As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(GLDis.EntityType)

                l2.SetVertexCount(2)

                '---------------bufferizzazione--------------
                CubeOfficeAppCore.var_global.ReindirFileUndo()
                ' The undo record is written in this order: UndoModificaDisegno, active window,
                ' entity count before the new entity (cont - 1), index of the edited entity, its
                ' type, Num, then x, y, z of each vertex. Close ends it, and the other branches
                ' write the same layout.
                CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(CubeOfficeAppCore.UndoIds.UndoModificaDisegno))
                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                CubeOfficeAppCore.var_global.MemUndo.Write(cont - 1)
                CubeOfficeAppCore.var_global.MemUndo.Write(CmdExternalData.LocalVarInteger(0))

                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(GLDis.EntityType))
                CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.Num)
                For c = 1 To GLDis.Num
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).x)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).y)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).z)
                Next c
                CubeOfficeAppCore.var_global.MemUndo.Close()
                '--------------------------------------------

                l2.SetVertexX(1, CmdExternalData.P2Click.x)
                l2.SetVertexY(1, CmdExternalData.P2Click.y)

                ' Vertex 2 is copied into the new line before the original's vertex 2 is moved to
                ' P1Click below. The pieces then run from vertex 1 to P1Click and from P2Click to
                ' the old end, with Colore, TipoLin, Spessore and Layer copied across.
                l2.SetVertexX(2, GLDis.VertexCoords(2).x)
                l2.SetVertexY(2, GLDis.VertexCoords(2).y)

                l2.Colore = GLDis.Colore
                l2.TipoLin = GLDis.TipoLin
                l2.Spessore = GLDis.Spessore
                l2.Layer = GLDis.Layer

                GLDis.SetVertexX(2, CmdExternalData.P1Click.x)
                GLDis.SetVertexY(2, CmdExternalData.P1Click.y)

            ElseIf GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.MQ Then
                '-------------entità quotatura------------
                cont = entGrafiche.GetCount()
                cont += 1
                Dim l2 As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(GLDis.EntityType)

                l2.SetVertexCount(2)

                '---------------bufferizzazione--------------
                CubeOfficeAppCore.var_global.ReindirFileUndo()
                CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(CubeOfficeAppCore.UndoIds.UndoModificaDisegno))
                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                CubeOfficeAppCore.var_global.MemUndo.Write(cont - 1)
                CubeOfficeAppCore.var_global.MemUndo.Write(CmdExternalData.LocalVarInteger(0))

                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(GLDis.EntityType))
                CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.Num)
                For c = 1 To GLDis.Num
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).x)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).y)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).z)
                Next c
                CubeOfficeAppCore.var_global.MemUndo.Close()
                '--------------------------------------------

                'la coord a/r rispetto al centro del cerchio vettore tra primo lato e primo punto
                dx = CmdExternalData.P1Click.x - GLDis.VertexCoords(1).x
                dy = CmdExternalData.P1Click.y - GLDis.VertexCoords(1).y
                ' Vertex 1 is the centre. The vector to P1Click becomes the angle cor via Azimut
                ' and AzimutToDirez, and subtracting vertex 2.y, the start, gives the sweep up to
                ' P1Click, raised by 2π when negative. Example: start 1.0 and P1Click at 2.0 give
                ' a sweep of 1.0.
                CubeOfficeAppCore.ThpCAD.Azimut(dx, dy, cor)
                CubeOfficeAppCore.ThpCAD.AzimutToDirez(cor)
                cor = cor - GLDis.VertexCoords(2).y

                If cor < 0 Then
                    cor = 2 * System.Math.PI + cor
                End If

                ' The end angle is start plus sweep (vertex 2.z), less 2π when it is above 2π. It
                ' is saved now because vertex 2.z is overwritten next; start 1.0 and sweep 3.0
                ' give 4.0.
                coefa = GLDis.VertexCoords(2).y + GLDis.VertexCoords(2).z
                If coefa > 2 * System.Math.PI Then
                    coefa = coefa - 2 * System.Math.PI
                End If


                GLDis.SetVertexZ(2, cor)


                '--------------------definizione seconda parte
                dx = CmdExternalData.P2Click.x - GLDis.VertexCoords(1).x
                dy = CmdExternalData.P2Click.y - GLDis.VertexCoords(1).y
                ' cor becomes P2Click's angle, the start of the second piece, which shares the
                ' original's centre and vertex 2.x.
                CubeOfficeAppCore.ThpCAD.Azimut(dx, dy, cor)
                CubeOfficeAppCore.ThpCAD.AzimutToDirez(cor)

                l2.SetVertexX(1, GLDis.VertexCoords(1).x)
                l2.SetVertexY(1, GLDis.VertexCoords(1).y)
                l2.SetVertexZ(1, GLDis.VertexCoords(1).z)
                l2.SetVertexX(2, GLDis.VertexCoords(2).x)
                l2.SetVertexY(2, cor)
                l2.Colore = GLDis.Colore
                l2.TipoLin = GLDis.TipoLin
                l2.Spessore = GLDis.Spessore

                ' The second piece sweeps from P2Click's angle to the saved end, plus 2π if
                ' negative. End 4.0 and P2Click at 3.0 give 1.0, so the arc between 2.0 and 3.0 is
                ' dropped.
                coefa = coefa - cor
                If coefa < 0 Then
                    coefa = 2 * System.Math.PI + coefa
                End If

                l2.SetVertexZ(2, coefa)

                l2.Layer = GLDis.Layer

            ElseIf GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.ARC Then
                'coordinate cerchio centro, raggio, grado in arrivo e direzione

                cont = entGrafiche.GetCount()

                '---------------bufferizzazione--------------
                CubeOfficeAppCore.var_global.ReindirFileUndo()
                ' An ARC adds no entity, so cont is written unchanged. The stored type is still
                ' ARC because the type changes only after the record is written.
                CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(CubeOfficeAppCore.UndoIds.UndoModificaDisegno))
                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                CubeOfficeAppCore.var_global.MemUndo.Write(cont)
                CubeOfficeAppCore.var_global.MemUndo.Write(CmdExternalData.LocalVarInteger(0))

                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(GLDis.EntityType))
                CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.Num)
                For c = 1 To GLDis.Num
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).x)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).y)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).z)
                Next c
                CubeOfficeAppCore.var_global.MemUndo.Close()
                '--------------------------------------------

                'la coord a/r rispetto al centro del cerchio vettore tra primo lato e primo punto
                dx = CmdExternalData.P1Click.x - GLDis.VertexCoords(1).x
                dy = CmdExternalData.P1Click.y - GLDis.VertexCoords(1).y
                ' The start (vertex 2.y) moves to P1Click's direction from the centre at vertex 1.
                CubeOfficeAppCore.ThpCAD.Azimut(dx, dy, cor)
                CubeOfficeAppCore.ThpCAD.AzimutToDirez(cor)
                GLDis.SetVertexY(2, cor)

                '--------------------definizione seconda parte
                dx = CmdExternalData.P2Click.x - GLDis.VertexCoords(1).x
                dy = CmdExternalData.P2Click.y - GLDis.VertexCoords(1).y
                CubeOfficeAppCore.ThpCAD.Azimut(dx, dy, cor)
                CubeOfficeAppCore.ThpCAD.AzimutToDirez(cor)

                ' The sweep runs from P1Click's angle to P2Click's, plus 2π if negative: 0.5 and
                ' 0.2 give -0.3, which is stored as about 5.98.
                cor = cor - GLDis.VertexCoords(2).y

                If cor < 0 Then
                    cor = 2 * System.Math.PI + cor
                End If

                GLDis.SetVertexZ(2, cor)

                ' The entity becomes an MQ, whose branch above reads vertex 2.y and 2.z as start
                ' and sweep in the same way.
                GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.MQ

            ElseIf GLDis.EntityType = CubeDoc.Types.EntityTypeEnum.POLYLINE Then
                '-----------------entità polilinea----------------------
                dist1 = 1.0E+30
                ' Pick the segment c (vertex c to c + 1) whose projection of P2Click, returned in
                ' dx and dy, lies nearest. The 1.0E+30 starting value lets any real distance win,
                ' oldea is reused as the segment index, and P0right keeps the projection with z
                ' taken from vertex c.
                oldea = 1
                For c = 1 To GLDis.Num - 1
                    CmdExternalData.fCAD.ProiectionPointOnLine(GLDis.VertexCoords(c).x, GLDis.VertexCoords(c).y, GLDis.VertexCoords(c + 1).x, GLDis.VertexCoords(c + 1).y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, dx, dy)

                    If Math.Sqrt((CmdExternalData.P2Click.x - dx) ^ 2 + (CmdExternalData.P2Click.y - dy) ^ 2) < dist1 Then
                        dist1 = Math.Sqrt((CmdExternalData.P2Click.x - dx) ^ 2 + (CmdExternalData.P2Click.y - dy) ^ 2)
                        oldea = c
                        P0right.x = dx
                        P0right.y = dy
                        P0right.z = GLDis.VertexCoords(c).z
                    End If
                Next c

                cont = entGrafiche.GetCount()
                cont += 1
                Dim l2 As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(GLDis.EntityType)

                '---------------bufferizzazione--------------
                CubeOfficeAppCore.var_global.ReindirFileUndo()
                CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(CubeOfficeAppCore.UndoIds.UndoModificaDisegno))
                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                CubeOfficeAppCore.var_global.MemUndo.Write(cont - 1)
                CubeOfficeAppCore.var_global.MemUndo.Write(CmdExternalData.LocalVarInteger(0))

                CubeOfficeAppCore.var_global.MemUndo.Write(CShort(GLDis.EntityType))
                CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.Num)
                For c = 1 To GLDis.Num
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).x)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).y)
                    CubeOfficeAppCore.var_global.MemUndo.Write(GLDis.VertexCoords(c).z)
                Next c
                CubeOfficeAppCore.var_global.MemUndo.Close()
                '--------------------------------------------

                l2.SetVertexCount(GLDis.GetVertexCount() - oldea + 1)
                ' The new polyline is the projection followed by vertices oldea + 1 to the end,
                ' hence the count GetVertexCount() - oldea + 1. Example: five vertices with
                ' segment 2 give four: the projection, then vertices 3, 4 and 5.
                l2.SetVertexCoords(1, P0right)

                For c = 2 To l2.Num
                    l2.VertexCoords(c) = GLDis.VertexCoords(oldea + c - 1)
                Next

                l2.Colore = GLDis.Colore
                l2.TipoLin = GLDis.TipoLin
                l2.Spessore = GLDis.Spessore
                l2.Layer = GLDis.Layer
                l2.Flags = GLDis.Flags

                ' The same search for P1Click runs only after l2 has copied its vertices, because
                ' the original is cut next. This projection takes z from vertex c + 1.
                dist1 = 1.0E+30
                oldea = 1
                For c = 1 To GLDis.Num - 1
                    CmdExternalData.fCAD.ProiectionPointOnLine(GLDis.VertexCoords(c).x, GLDis.VertexCoords(c).y, GLDis.VertexCoords(c + 1).x, GLDis.VertexCoords(c + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, dx, dy)

                    If Math.Sqrt((CmdExternalData.P1Click.x - dx) ^ 2 + (CmdExternalData.P1Click.y - dy) ^ 2) < dist1 Then
                        dist1 = Math.Sqrt((CmdExternalData.P1Click.x - dx) ^ 2 + (CmdExternalData.P1Click.y - dy) ^ 2)
                        oldea = c
                        P0right.x = dx
                        P0right.y = dy
                        P0right.z = GLDis.VertexCoords(c + 1).z
                    End If
                Next c

                ' Keep vertices 1 to oldea + 1 and overwrite the last with the projection, so the
                ' original ends at the first break point; segment 1 leaves vertex 1 and the
                ' projection.
                GLDis.SetVertexCount(oldea + 1, True)
                GLDis.VertexCoords(GLDis.Num) = P0right

            End If

            ' Redraw, then return to step 1 with no default so that another entity can be broken
            ' at once.
            Call RigeneraGrafica(False)
            SetLblIstruz(AppShared.MsgLoader.GetMsg(1165))
            CmdExternalData.CmdIS.VarCmdS = 1
            CmdExternalData.CmdIS.VarCmdOpDef = ""
        End If

    End Sub

End Class

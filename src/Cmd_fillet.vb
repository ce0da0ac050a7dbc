' Fillets two picked straight lines with an arc of a typed radius, driven by CmdIS.VarCmdS as a
' three-step state machine across repeated calls. Step 1 takes the first line and step 2 the
' second, keeping their indices in LocalVarInteger(0) and LocalVarInteger(2). Step 3 reads the
' radius and finds where the two lines cross. It trims each line from its far endpoint to the
' tangent point, appends the arc and writes an undo record. Every failure in step 3 clears the
' selection marks and returns the state to 1.
Imports AppShared
Imports CubeOfficeAppCore

Friend Class Cmd_fillet
Inherits CmdBaseClass

    ''' <summary>
    ''' Each call handles one user input (a pick or a typed value) for the current step; the
    ''' geometry runs only in step 3, using the indices stored by the two earlier steps.
    ''' </summary>
    Public Shared Sub RaccordaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim linea As Integer, index As Integer
        Dim IdxVtx As Integer
        Dim ps As CubeDoc.Types.co2d
        Dim Segm(4) As CubeDoc.Types.co2d '0==primo vertice Ent 1  ; 1==secondo vertice Ent 1 ; 2==primo vertice Ent 2 ; 3==secondo vertice Ent 2 ;4==intersezione segmenti
        Dim CoordPolare As CubeDoc.Types.co3d
        Dim R As Double, Angolo1 As Double, Angolo2 As Double, L As Double, M As Double, N As Double, k As Double
        Dim Dist1 As Double, Dist2 As Double, AngoloRacc As Double, DistCentro As Double, Tangente As Double
        If CmdIS.VarCmdS = 1 Then
            ' The clicked point is kept only when the pick succeeds; linea stays 0 when nothing
            ' was hit, so the state does not advance.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, IdxVtx, linea, index, CoordPolare) Then P1Click = CoordPolare
            If linea > 0 Then
                With entGrafiche.EntDisPiantaByIndex(linea)
                    ' A picked entity that is not a line is rejected with a warning, and VarCmdS
                    ' is left at 1 so the user can pick again.
                    If .EntityType <> CubeDoc.Types.EntityTypeEnum.ceLine Then
                        System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1775), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    LocalVarInteger(0) = linea
                    .Sel = True
                End With
                EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                CmdIS.VarCmdS = 2
                SetLblIstruz(MsgLoader.GetMsg(1776))
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, IdxVtx, linea, index, CoordPolare) Then P2Click = CoordPolare
            If linea > 0 Then
                With entGrafiche.EntDisPiantaByIndex(linea)
                    ' As in step 1, a non-line leaves the state at 2 for another pick.
                    If .EntityType <> CubeDoc.Types.EntityTypeEnum.ceLine Then
                        System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1775), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    LocalVarInteger(2) = linea
                    .Sel = True
                End With
                EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                CmdIS.VarCmdS = 3
                SetLblIstruz(MsgLoader.GetMsg(2804))
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            Dim Numero3 As String = ""

            Dim ent1 As CubeDoc.Types.Disegno, ent2 As CubeDoc.Types.Disegno, ent3 As CubeDoc.Types.Disegno

            ' The radius is parsed from the typed command into R; the other outputs are not used
            ' here.
            EstraiCoordinate(StriCmd, CoordPolare, IdxVtx, R, Numero3)
            ' Zero or negative radius keeps the state at 3, so the user can type another value.
            If R <= 0 Then
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1778), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub
            End If
            ent1 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
            ent2 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(2))
            Segm(0).x = ent1.VertexCoords(1).x
            Segm(0).y = ent1.VertexCoords(1).y
            Segm(1).x = ent1.VertexCoords(2).x
            Segm(1).y = ent1.VertexCoords(2).y
            Segm(2).x = ent2.VertexCoords(1).x
            Segm(2).y = ent2.VertexCoords(1).y
            Segm(3).x = ent2.VertexCoords(2).x
            Segm(3).y = ent2.VertexCoords(2).y
            ' A zero-length line has no direction. And binds tighter than Or, so this tests either
            ' line being degenerate.
            If Segm(1).x = Segm(0).x And Segm(1).y = Segm(0).y Or Segm(3).x = Segm(2).x And Segm(3).y = Segm(2).y Then
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1779), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(1234))
                ent1.Sel = False : ent2.Sel = False
                Exit Sub
            End If

            ' Parallel lines do not cross, and intersection then returns False.
            If Not ThpCAD.intersection(Segm(0).x, Segm(0).y, Segm(1).x, Segm(1).y, Segm(2).x, Segm(2).y, Segm(3).x, Segm(3).y, Segm(4).x, Segm(4).y) Then
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1780), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(1234))
                ent1.Sel = False : ent2.Sel = False
                Exit Sub
            End If

            ' For each line, the endpoint farther from the intersection is moved into Segm(0) or
            ' Segm(2); that end is kept and the near end is trimmed.
            L = Segm(4).x - Segm(0).x
            k = Segm(4).y - Segm(0).y
            Dist1 = Math.Sqrt(L * L + k * k)

            M = Segm(4).x - Segm(1).x
            k = Segm(4).y - Segm(1).y
            Dist2 = Math.Sqrt(M * M + k * k)

            If Dist2 > Dist1 Then
                Segm(0).x = Segm(1).x
                Segm(0).y = Segm(1).y
            End If

            M = Segm(4).x - Segm(2).x
            k = Segm(4).y - Segm(2).y
            Dist1 = Math.Sqrt(M * M + k * k)

            N = Segm(4).x - Segm(3).x
            k = Segm(4).y - Segm(3).y
            Dist2 = Math.Sqrt(N * N + k * k)

            If Dist2 > Dist1 Then
                Segm(2).x = Segm(3).x
                Segm(2).y = Segm(3).y
            End If

            ' Directions are taken from the intersection toward each kept endpoint. Points are
            ' later rebuilt as x + d·Sin(a), y + d·Cos(a), so these angles put the sine on x and
            ' the cosine on y.
            L = Segm(0).x - Segm(4).x
            k = Segm(0).y - Segm(4).y
            ThpCAD.Azimut(L, k, Angolo1)

            M = Segm(2).x - Segm(4).x
            k = Segm(2).y - Segm(4).y
            ThpCAD.Azimut(M, k, Angolo2)

            ' The angle between the two rays is folded into 0..π. For example, 0.5 and 6.0 give a
            ' difference of 5.5, which becomes 2π − 5.5 ≈ 0.78.
            AngoloRacc = Angolo2 - Angolo1
            If AngoloRacc < 0 Then AngoloRacc = (Math.PI * 2) + AngoloRacc
            If AngoloRacc > Math.PI Then AngoloRacc = (Math.PI * 2) - AngoloRacc

            ' Collinear rays (0 or π) leave no corner to fillet; the test is an exact
            ' floating-point comparison.
            If AngoloRacc = Math.PI Or AngoloRacc = 0 Or AngoloRacc = (Math.PI * 2) Then
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1780), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(1234))
                ent1.Sel = False : ent2.Sel = False
                Exit Sub
            End If

            ' The arc centre lies on the bisector at R / Sin(θ/2) from the corner; R = 1 and θ =
            ' 90° give ≈ 1.414.
            DistCentro = R / Math.Sin(AngoloRacc / 2)

            ' The bisector starts from the smaller angle. When the two angles differ by more than
            ' π, the corner wraps past zero, so half the angle is subtracted instead of added.
            If Angolo1 > Angolo2 Then k = Angolo2
            If Angolo1 < Angolo2 Then k = Angolo1
            If Math.Abs(Angolo1 - Angolo2) > Math.PI Then
                ps.x = Segm(4).x + (DistCentro * Math.Sin(k - (AngoloRacc / 2)))
                ps.y = Segm(4).y + (DistCentro * Math.Cos(k - (AngoloRacc / 2)))
            Else
                ps.x = Segm(4).x + (DistCentro * Math.Sin(k + (AngoloRacc / 2)))
                ps.y = Segm(4).y + (DistCentro * Math.Cos(k + (AngoloRacc / 2)))
            End If
            ' This is the distance from the corner to each tangent point; for R = 1 and θ = 90° it
            ' is √(2 − 1) = 1.
            Tangente = Math.Sqrt(DistCentro * DistCentro - R * R)
            ' The directions are recomputed from each kept endpoint toward the corner, with Dist1
            ' and Dist2 set to the full lengths to the corner.
            L = Segm(4).x - Segm(0).x
            M = Segm(4).y - Segm(0).y
            ThpCAD.Azimut(L, M, Angolo1)
            Dist1 = Math.Sqrt(L * L + M * M)
            N = Segm(4).x - Segm(2).x
            M = Segm(4).y - Segm(2).y
            ThpCAD.Azimut(N, M, Angolo2)
            Dist2 = Math.Sqrt(N * N + M * M)

            Dist1 -= Tangente
            Dist2 -= Tangente

            ' A non-positive remainder means the tangent point falls at or beyond the kept end, so
            ' the radius is too large for these lines.
            If Dist1 <= 0 Or Dist2 <= 0 Then
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1781), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(1234))
                ent1.Sel = False : ent2.Sel = False
                Exit Sub
            End If
            ' The undo record starts with two shorts (operation 29 and the window id), then a
            ' 4-byte slot at offset 4. That slot is back-filled with IdxVtx once both line records
            ' are written.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(29))
            var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
            var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current)
            IdxVtx = 0

            ' Both lines are recorded before their vertices are overwritten below.
            MemorizzaDatiUndoCAD(IdxVtx, ent1, LocalVarInteger(0))
            MemorizzaDatiUndoCAD(IdxVtx, ent2, LocalVarInteger(2))
            ' The entity count is stored before the arc is appended.
            index = entGrafiche.GetCount
            var_global.MemUndo.Write(index)
            var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(IdxVtx)
            var_global.MemUndo.Close()

            ' Each line is rewritten from its kept endpoint to its tangent point, Dist from the
            ' kept end along the direction toward the corner.
            ent1.SetVertexX(1, Segm(0).x) : ent1.SetVertexY(1, Segm(0).y)
            ent1.SetVertexX(2, Segm(0).x + Dist1 * Math.Sin(Angolo1))
            ent1.SetVertexY(2, Segm(0).y + Dist1 * Math.Cos(Angolo1))

            ent2.SetVertexX(1, Segm(2).x) : ent2.SetVertexY(1, Segm(2).y)
            ent2.SetVertexX(2, Segm(2).x + Dist2 * Math.Sin(Angolo2))
            ent2.SetVertexY(2, Segm(2).y + Dist2 * Math.Cos(Angolo2))

            index = entGrafiche.GetCount
            index += 1
            ent3 = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.ceArc)
            ' The arc stores its centre in vertex 1 and, in vertex 2, the radius in X, the start
            ' angle in Y and the sweep in Z.
            ent3.SetVertexCount(2, False)
            ent3.SetVertexX(1, ps.x) : ent3.SetVertexY(1, ps.y) : ent3.SetVertexZ(1, ent1.VertexCoords(1).z)
            ent3.SetVertexX(2, R)

            ' Angles are taken from the centre to the new end of each trimmed line (its tangent
            ' point), then converted with AzimutToDirez.
            L = ent1.VertexCoords(2).x - ps.x
            M = ent1.VertexCoords(2).y - ps.y
            ThpCAD.Azimut(L, M, Angolo1)
            ThpCAD.AzimutToDirez(Angolo1)

            L = ent2.VertexCoords(2).x - ps.x
            M = ent2.VertexCoords(2).y - ps.y
            ThpCAD.Azimut(L, M, Angolo2)
            ThpCAD.AzimutToDirez(Angolo2)

            ent3.SetVertexY(2, Angolo1)

            ' The sweep is Angolo2 − Angolo1 wrapped into a positive range.
            If Angolo2 - Angolo1 > 0 Then
                ent3.SetVertexZ(2, Angolo2 - Angolo1)
            Else
                ent3.SetVertexZ(2, (Math.PI * 2) + (Angolo2 - Angolo1))
            End If

            ' A sweep over π would draw the long way round, so the arc starts at the other tangent
            ' point instead. For example, start 0.5 and end 0.2 give a sweep of 2π − 0.3; the
            ' start becomes 0.5 + that ≈ 6.48 (≡ 0.2) and the sweep becomes 0.3.
            If ent3.GetVertexZ(2) > Math.PI Then
                ent3.SetVertexY(2, ent3.GetVertexY(2) + ent3.GetVertexZ(2))
                ent3.SetVertexZ(2, (Math.PI * 2) - ent3.GetVertexZ(2))
            End If

            ' The arc takes its colour, line type, thickness and layer from the first line.
            ent3.Colore = ent1.Colore : ent3.TipoLin = ent1.TipoLin : ent3.Spessore = ent1.Spessore : ent3.Layer = ent1.Layer

            ent1.Sel = False : ent2.Sel = False
            RigeneraGrafica(False, False)

            CmdIS.VarCmdS = 1
            SetLblIstruz(MsgLoader.GetMsg(1234))

        End If
    End Sub

End Class

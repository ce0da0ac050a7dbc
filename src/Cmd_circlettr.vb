' Builds a circle of a given radius that is tangent to two picked lines or curve segments, as a
' state machine on CmdIS.VarCmdS advanced by successive calls. Steps 1 and 2 pick and highlight
' the two entities, keeping each index and segment number in LocalVarInteger(0..3). Step 3 takes
' either a typed radius or the first of two radius points. Step 4 derives the radius if needed,
' intersects the two lines and puts the centre on the bisector of their angle. The circle is added
' after an undo record is written, and the command returns to step 1 on success or on a geometric
' failure.
Imports AppShared
Imports CubeOfficeAppCore

Friend Class Cmd_circlettr
    Inherits CmdBaseClass

    Public Shared Sub DisegnaCerchioTanTanRaggio(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim mCoord As CubeDoc.Types.co3d
        Dim mTipoInput As Short
        Dim mNumEntScr As Integer
        Dim mSubEntScr As Integer
        Dim i As Long
        Dim tCircle(4) As CubeDoc.Types.co2d 'punti considerati per il calcolo del cerchio
        Dim xp As Double
        Dim yp As Double
        Dim xc As Double
        Dim yc As Double
        Dim Raggio As Double
        Dim AziInizialeA As Double
        Dim AziFinaleA As Double
        Dim AziCerchio As Double
        Dim RaggioP As Double

        ' Step 1 hit-tests the clicked point in screen coordinates; when nothing is hit or the
        ' input has no coordinates, the step stays unchanged so the user can click again.
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, mCoord, mTipoInput) Then
                P1Click = mCoord
                SelezioneCAD(R2S2D.RealToScreenX(P1Click.x), R2S2D.RealToScreenY(P1Click.y), mNumEntScr, mSubEntScr)
                If mNumEntScr > 0 Then
                    Dim entGrafica As CubeDoc.Types.Disegno
                    entGrafica = entGrafiche.EntDisPiantaByIndex(mNumEntScr)
                    ' Only lines and AutoCAD curves are accepted; any other type shows the warning
                    ' and exits with the step unchanged, so the next click retries the same pick.
                    If entGrafica.EntityType <> CubeDoc.Types.EntityTypeEnum.cube_Linea And entGrafica.EntityType <> CubeDoc.Types.EntityTypeEnum.cube_Curve_AutoCAD Then
                        MessageBox.Show(MsgLoader.GetMsg(837), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        ' Step 4 reads the entity index and its sub-entity (segment) number from
                        ' these slots to rebuild the picked segment.
                        LocalVarInteger(0) = mNumEntScr
                        LocalVarInteger(1) = mSubEntScr
                        entGrafica.Sel = True
                        EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                        CmdIS.VarCmdS = CmdIS.VarCmdS + 1
                        SetLblIstruz(MsgLoader.GetMsg(838))
                        CmdIS.VarCmdOpDef = ""
                    End If
                Else
                    GoTo Fine3
                End If
            Else
                GoTo Fine3
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, mCoord, mTipoInput) Then
                SelezioneCAD(R2S2D.RealToScreenX(mCoord.x), R2S2D.RealToScreenY(mCoord.y), mNumEntScr, mSubEntScr)
                If mNumEntScr > 0 Then
                    Dim entGrafica As CubeDoc.Types.Disegno
                    entGrafica = entGrafiche.EntDisPiantaByIndex(mNumEntScr)
                    If entGrafica.EntityType <> CubeDoc.Types.EntityTypeEnum.cube_Linea And entGrafica.EntityType <> CubeDoc.Types.EntityTypeEnum.cube_Curve_AutoCAD Then
                        MessageBox.Show(MsgLoader.GetMsg(837), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        LocalVarInteger(2) = mNumEntScr
                        LocalVarInteger(3) = mSubEntScr
                        entGrafica.Sel = True
                        EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                        CmdIS.VarCmdS = CmdIS.VarCmdS + 1
                        SetLblIstruz(MsgLoader.GetMsg(839))
                    End If
                Else
                    GoTo Fine3
                End If
            Else
                GoTo Fine3
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            ' Raggio comes back nonzero only when a radius value was typed; zero means a point was
            ' given, which becomes the first end of a radius measured by two points.
            EstraiCoordinate(StriCmd, mCoord, mTipoInput, Raggio)
            If Raggio = 0 Then
                P1Click = mCoord
                CmdIS.VarCmdS = CmdIS.VarCmdS + 1
                If ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.View_PcWindFin Then
                    DisegnaCrocetta(P1Click.x, P1Click.y)
                End If
                SetLblIstruz(MsgLoader.GetMsg(2803))
                GoTo Fine3
            Else
                CmdIS.VarCmdS = CmdIS.VarCmdS + 1
            End If
        End If
        ' A typed radius goes on to step 4 in the same call, while Raggio still holds it.
        If CmdIS.VarCmdS = 4 Then
            ' On a later call Raggio starts again at zero, so the second point is read and the
            ' radius is its planar distance to P1Click, ignoring z: (0,0) and (3,4) give 5.
            If Raggio = 0 Then
                EstraiCoordinate(StriCmd, mCoord, mTipoInput, Raggio)
                If mTipoInput = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, mCoord.x, mCoord.y, mCoord.z)
                End If
                P2Click = mCoord
                Raggio = Math.Sqrt((P2Click.x - P1Click.x) ^ 2 + (P2Click.y - P1Click.y) ^ 2)
                ' Coincident points give a zero radius, so the command warns and restarts from
                ' step 1.
                If Raggio = 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(841), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    CmdIS.VarCmdS = 1
                    SetLblIstruz(MsgLoader.GetMsg(1234))
                    GoTo Fine3
                End If
            End If
            Dim entGrafica1 As CubeDoc.Types.Disegno
            Dim entGrafica2 As CubeDoc.Types.Disegno
            ' A line uses its two vertices; a curve uses the segment from vertex n to n+1, where n
            ' is the sub-entity number from the pick.
            entGrafica1 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
            entGrafica2 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(2))
            'definisce il primo segmento
            If entGrafica1.EntityType = CubeDoc.Types.EntityTypeEnum.cube_Linea Then
                tCircle(1).x = entGrafica1.VertexCoords(1).x
                tCircle(1).y = entGrafica1.VertexCoords(1).y
                tCircle(2).x = entGrafica1.VertexCoords(2).x
                tCircle(2).y = entGrafica1.VertexCoords(2).y
            Else
                tCircle(1).x = entGrafica1.VertexCoords(LocalVarInteger(1)).x
                tCircle(1).y = entGrafica1.VertexCoords(LocalVarInteger(1)).y
                tCircle(2).x = entGrafica1.VertexCoords(LocalVarInteger(1) + 1).x
                tCircle(2).y = entGrafica1.VertexCoords(LocalVarInteger(1) + 1).y
            End If
            'definisce il secondo segmento
            If entGrafica2.EntityType = CubeDoc.Types.EntityTypeEnum.cube_Linea Then
                tCircle(3).x = entGrafica2.VertexCoords(1).x
                tCircle(3).y = entGrafica2.VertexCoords(1).y
                tCircle(4).x = entGrafica2.VertexCoords(2).x
                tCircle(4).y = entGrafica2.VertexCoords(2).y
            Else
                tCircle(3).x = entGrafica2.VertexCoords(LocalVarInteger(3)).x
                tCircle(3).y = entGrafica2.VertexCoords(LocalVarInteger(3)).y
                tCircle(4).x = entGrafica2.VertexCoords(LocalVarInteger(3) + 1).x
                tCircle(4).y = entGrafica2.VertexCoords(LocalVarInteger(3) + 1).y
            End If
            'calcola intersezione primi due segmenti
            ' Parallel lines have no intersection, so the command warns and restarts.
            If Not ThpCAD.Intersection(tCircle(1).x, tCircle(1).y, tCircle(2).x, tCircle(2).y, _
                                   tCircle(3).x, tCircle(3).y, tCircle(4).x, tCircle(4).y, xc, yc) Then
                MessageBox.Show(MsgLoader.GetMsg(1694), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(1234))
                GoTo Fine3
            End If
            'primo segmento
            xp = tCircle(1).x - xc
            yp = tCircle(1).y - yc
            ' Each line's direction from the intersection points toward its first endpoint, or
            ' toward the second when the first lies within Teta of the intersection on both axes,
            ' since a zero vector has no azimuth; these endpoints, not the click positions, decide
            ' which of the four angles between the lines holds the circle.
            If System.Math.Abs(xp) > var_global.Teta Or System.Math.Abs(yp) > var_global.Teta Then
                ThpCAD.Azimut(xp, yp, AziInizialeA)
            Else
                xp = tCircle(2).x - xc
                yp = tCircle(2).y - yc
                ThpCAD.Azimut(xp, yp, AziInizialeA)
            End If
            'secondo segmento
            xp = tCircle(3).x - xc
            yp = tCircle(3).y - yc
            If System.Math.Abs(xp) > var_global.Teta Or System.Math.Abs(yp) > var_global.Teta Then
                ThpCAD.Azimut(xp, yp, AziFinaleA)
            Else
                xp = tCircle(4).x - xc
                yp = tCircle(4).y - yc
                ThpCAD.Azimut(xp, yp, AziFinaleA)
            End If
            ' The angle between the two directions is folded into 0..pi, then halved: azimuths of
            ' 10 and 100 degrees give 90, and half of that is 45.
            AziCerchio = AziInizialeA - AziFinaleA
            If AziCerchio < 0 Then
                AziCerchio = AziCerchio * -1
            End If
            If AziCerchio > Math.PI Then
                AziCerchio = 2 * Math.PI - AziCerchio
            End If
            AziCerchio = AziCerchio / 2
            ' The centre lies on the bisector at R / sin(half angle) from the intersection, which
            ' puts it R away from both lines: R = 1 and a half angle of 45 degrees give 1 / 0.7071
            ' = 1.414.
            RaggioP = Raggio / System.Math.Sin(AziCerchio)
            ' The bisector is the smaller azimuth plus the half angle, unless the difference
            ' exceeds pi and the angle spans zero: 350 and 10 degrees fold to 20, half 10, giving
            ' 350 + 10 = 360, left unwrapped because only values above 2 pi are reduced.
            If System.Math.Abs(AziInizialeA - AziFinaleA) > Math.PI Then
                If AziInizialeA > AziFinaleA Then
                    AziCerchio = AziCerchio + AziInizialeA
                Else
                    AziCerchio = AziCerchio + AziFinaleA
                End If
            Else
                If AziInizialeA > AziFinaleA Then
                    AziCerchio = AziCerchio + AziFinaleA
                Else
                    AziCerchio = AziCerchio + AziInizialeA
                End If
            End If
            If AziCerchio > 2 * Math.PI Then
                AziCerchio = AziCerchio - 2 * Math.PI
            End If

            ' Sine feeds x and cosine feeds y, so the azimuths are treated as angles measured from
            ' the y axis.
            xc = xc + (RaggioP * System.Math.Sin(AziCerchio))
            yc = yc + (RaggioP * System.Math.Cos(AziCerchio))
            ' The entity count is taken before the circle is added and stored in the undo record
            ' with the code 1 and the active window id.
            i = entGrafiche.GetCount  'controllo se esiste gia' ente
            Call var_global.ReindirFileUndo()
            Call var_global.MemUndo.Write(CShort(1))
            Call var_global.MemUndo.Write(CShort(ThpFinCAD))
            Call var_global.MemUndo.Write(i)
            Call var_global.MemUndo.Close()
            i = i + 1
            ' The circle keeps its centre in vertex 1 and its radius in the x of vertex 2; colour,
            ' line type and thickness come from ImpostDis(1..3).
            Dim ent As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.cube_Circle)
            ent.SetVertexCount(2, False)
            ent.Colore = var_global.ImpostDis(1)
            ent.TipoLin = var_global.ImpostDis(2)
            ent.Spessore = var_global.ImpostDis(3)
            ent.SetVertexX(1, xc)
            ent.SetVertexY(1, yc)
            ' z comes from the last coordinate read, in step 3 for a typed radius or in step 4 for
            ' a second point.
            ent.SetVertexZ(1, mCoord.z)
            ent.SetVertexX(2, Raggio)
            entGrafica1.Sel = False
            entGrafica2.Sel = False
            UpgradeBuffer(ent)
            CmdIS.VarCmdS = 1
            SetLblIstruz(MsgLoader.GetMsg(1234))
        End If
Fine3:
    End Sub

End Class

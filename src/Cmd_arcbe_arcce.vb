' Two interactive arc commands are run by repeated calls that advance the shared step counter
' CmdExternalData.CmdIS.VarCmdS as EstraiCoordinate parses user input. Cmd_arcbe builds an arc
' from a start point, an end point and either a typed radius or a third point on the arc.
' Cmd_arcce builds one from a center, a radius, a start direction and either an end point or a
' typed angle. Values taken in earlier steps persist between calls in CmdExternalData.P1Click,
' P2Click and LocalVarDouble(0). Both finish the same way: they write an undo record, add an
' ENT_ARC entity holding the center plus radius, start angle and sweep, and reset the step to 1.
Imports AppShared
Imports CubeOfficeAppCore

Class Cmd_arcbe
    Inherits CmdBaseClass

    ''' <summary>
    ''' Each call handles one step. If EstraiCoordinate cannot parse the input, the step does not
    ''' change and the same prompt stays active. Step 1 takes the start point, step 2 the end point,
    ''' and step 3 the radius or third point that closes the arc.
    ''' </summary>
    Shared Sub DisegnaArcoInizioFineRaggio(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        'HP: StriCmd   -> riga istruzioni utente

        Dim P3Click As CubeDoc.Types.co3d
        Dim RigaCorrenteEntita As Integer
        Dim codice As Short
        Dim Raggio, angarc As Double
        Dim CentroArco As CubeDoc.Types.co2d
        Dim DX, DY As Double
        ' TrePunti marks that the center came from three points, which later decides whether the
        ' sweep is flipped so the arc passes through P3Click.
        Dim TrePunti As Boolean
        '---------------------------------------------------------------------
        If (CmdExternalData.CmdIS.VarCmdS = 1) Then
            If (EstraiCoordinate(StriCmd, P3Click, codice)) Then
                'acquisito Punto 1 arco (Inizio)
                CmdExternalData.P1Click = P3Click
                ' The cross marker is drawn only when the active window is CAD; the point is
                ' stored either way.
                If (CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD) Then
                    Call DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                End If
                CmdExternalData.CmdIS.VarCmdS = 2
                Call SetLblIstruz(MsgLoader.GetMsg(1701))
            End If
            '---------------------------------------------------------------------
        ElseIf (CmdExternalData.CmdIS.VarCmdS = 2) Then
            If (EstraiCoordinate(StriCmd, P3Click, codice)) Then
                ' The new point is passed, together with P1Click, to ControlloDirezione only when
                ' codice is 0, and this happens before the point is stored.
                If (codice = 0) Then Call ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P3Click.x, P3Click.y, P3Click.z, 0)
                'acquisito Punto 2 arco (Fine)
                CmdExternalData.P2Click = P3Click
                If (CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD) Then Call DisegnaCrocetta(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y)
                CmdExternalData.CmdIS.VarCmdS = 3
                Call SetLblIstruz(MsgLoader.GetMsg(836) + "/" + MsgLoader.GetMsg(10342))
            End If
            '---------------------------------------------------------------------
        ElseIf (CmdExternalData.CmdIS.VarCmdS = 3) Then
            ' A nonzero Raggio means a radius was typed, and zero means a third point was given.
            If (EstraiCoordinate(StriCmd, P3Click, codice, Raggio)) Then
                If (Raggio = 0) Then
                    'acquisito Punto 3 (arco è definito attraverso 3 punti)
                    TrePunti = True
                    ' Arguments go in the order start, third point, end, and the routine fills
                    ' CentroArco; Raggio is passed last and is then read as the radius, so it no
                    ' longer holds zero.
                    Call CmdExternalData.fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P3Click.x, P3Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CentroArco.x, CentroArco.y, Raggio)
                Else 'noto raggio e secondo punto
                    'HP: P1Click->punto inziale arco|P2Click->punto finale arco|Raggio->raggio arco
                    DX = CmdExternalData.P2Click.x - CmdExternalData.P1Click.x
                    ' DX, DY is the chord from start to end; angarc is its azimuth and d its
                    ' length.
                    DY = CmdExternalData.P2Click.y - CmdExternalData.P1Click.y
                    Call ThpCAD.Azimut(DX, DY, angarc)
                    Dim d As Double = Math.Sqrt(DX * DX + DY * DY)

                    ' When the chord is at least as long as the diameter, no circle of this radius
                    ' passes through both points. A negative typed radius always ends here,
                    ' because d is never negative.
                    If d >= 2 * Raggio Then
                        MessageBox.Show(MsgLoader.GetMsg(1696), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                    ' Beta turns the chord azimuth toward the center. With d = 6 and Raggio = 5,
                    ' Beta = acos(0.6) ≈ 0.927 rad, which places the center 3 along the chord and
                    ' 4 across it from P1Click.
                    Dim Beta As Double = Math.Acos((d / (2 * Raggio)))
                    angarc = angarc + Beta
                    If angarc > 2 * Math.PI Then angarc = angarc - 2 * Math.PI
                    ' The center is offset from P1Click by Raggio along the turned azimuth, using
                    ' sine for x and cosine for y.
                    CentroArco.x = CmdExternalData.P1Click.x + Raggio * Math.Sin(angarc)
                    CentroArco.y = CmdExternalData.P1Click.y + Raggio * Math.Cos(angarc)
                End If

                ' Raggio now holds the radius from either branch. A value not above zero stops
                ' here, before anything is written to undo or to the drawing.
                If Raggio <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1696), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Both ends are measured from the center and converted with AzimutToDirez. The
                ' sweep angArc2 is end minus start, wrapped into 0 to 2π; for example, start 5.5
                ' and end 0.5 give 0.5 − 5.5 + 2π ≈ 1.28.
                DX = CmdExternalData.P1Click.x - CentroArco.x
                DY = CmdExternalData.P1Click.y - CentroArco.y
                Call ThpCAD.Azimut(DX, DY, angarc)
                Call ThpCAD.AzimutToDirez(angarc)
                Dim angArc2 As Double
                DX = CmdExternalData.P2Click.x - CentroArco.x
                DY = CmdExternalData.P2Click.y - CentroArco.y
                Call ThpCAD.Azimut(DX, DY, angArc2)
                Call ThpCAD.AzimutToDirez(angArc2)
                angArc2 = angArc2 - angarc
                If angArc2 < 0 Then angArc2 = 2 * Math.PI + angArc2
                ' With three points, the arc must pass through the third point: if it lies
                ' outside this sweep, the arc runs from the end direction over the other part.
                If TrePunti Then
                    ' Example: start 0, end π/2 and P3Click at π give angP3 = π > π/2, so the arc
                    ' starts at π/2 and sweeps 3π/2 to pass through the third point.
                    Dim angP3 As Double
                    DX = P3Click.x - CentroArco.x
                    DY = P3Click.y - CentroArco.y
                    Call ThpCAD.Azimut(DX, DY, angP3)
                    Call ThpCAD.AzimutToDirez(angP3)
                    angP3 = angP3 - angarc
                    If angP3 < 0 Then angP3 = 2 * Math.PI + angP3
                    If angP3 > angArc2 Then
                        angarc = angarc + angArc2
                        If angarc >= 2 * Math.PI Then angarc = angarc - 2 * Math.PI
                        angArc2 = 2 * Math.PI - angArc2
                    End If
                End If
                ' A sweep under the tolerance var_global.Teta, as when start and end coincide, is
                ' refused before any undo data is written.
                If Math.Abs(angArc2) < var_global.Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1699), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' The undo record holds the marker 1, the active window id and the entity count
                ' before the arc is added. ReindirFileUndo comes first, and the stream is closed
                ' before the entity is created.
                RigaCorrenteEntita = entGrafiche.GetCount()
                Call var_global.ReindirFileUndo()
                var_global.MemUndo.Write(1S)
                var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                var_global.MemUndo.Write(RigaCorrenteEntita)
                var_global.MemUndo.Close()

                RigaCorrenteEntita += 1
                ' Vertex 1 holds the center with the start point's Z. Vertex 2 holds radius, start
                ' angle and sweep instead of a point, the same layout Cmd_arcce writes.
                Dim nuovaEntita As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.ENT_ARC)
                With nuovaEntita
                    .SetVertexCount(2)
                    .Colore = var_global.ImpostDis(1)
                    .TipoLin = var_global.ImpostDis(2)
                    .Spessore = var_global.ImpostDis(3)
                    .SetVertexX(1, CentroArco.x)
                    .SetVertexY(1, CentroArco.y)
                    .SetVertexZ(1, CmdExternalData.P1Click.z)

                    .SetVertexX(2, Raggio)
                    .SetVertexY(2, angarc)
                    .SetVertexZ(2, angArc2)
                    ' After the entity goes to UpgradeBuffer, the step resets to 1, so the next
                    ' input starts a new arc.
                    CmdBaseClass.UpgradeBuffer(nuovaEntita)
                    CmdExternalData.CmdIS.VarCmdS = 1
                    Call SetLblIstruz(MsgLoader.GetMsg(1240))
                End With
            End If
        End If
    End Sub

End Class

Class Cmd_arcce
    Inherits CmdBaseClass

    ''' <summary>
    ''' The steps are 1 center, 2 radius, 3 start point, and 4 end point or typed angle; any other
    ''' step value warns and restarts at 1.
    ''' </summary>
    Shared Sub DisegnaArcoCentroRaggioInizioFine(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        Dim P3Click As CubeDoc.Types.co3d
        Dim RigaCorrenteEntita As Integer
        Dim codice As Short
        Dim Bulge, angarc, angarc2, anginiziale As Double
        '---------------------------------------------------------------------
        If (CmdExternalData.CmdIS.VarCmdS = 1) Then
            If (EstraiCoordinate(StriCmd, P3Click, codice)) Then
                'acquisito Punto 1 arco
                CmdExternalData.P1Click = P3Click
                If (CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD) Then
                    Call DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                End If
                CmdExternalData.CmdIS.VarCmdS = 2
                Call SetLblIstruz(MsgLoader.GetMsg(1695))
            End If
            '---------------------------------------------------------------------
        ElseIf (CmdExternalData.CmdIS.VarCmdS = 2) Then
            If (EstraiCoordinate(StriCmd, P3Click, codice, Bulge)) Then
                If (codice = 0) Then Call ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P3Click.x, P3Click.y, P3Click.z, 0)

                ' Bulge holds the radius here. A typed value is used as is; otherwise the radius
                ' is the distance from the center to the click, so center (0,0) and click (3,4)
                ' give 5.
                If Bulge = 0 Then 'acquisto raggio da P1 a P3
                    Bulge = Math.Sqrt((P3Click.x - CmdExternalData.P1Click.x) ^ 2 + (P3Click.y - CmdExternalData.P1Click.y) ^ 2)
                End If

                'acquisito Punto 2 arco (raggio)
                If Math.Abs(Bulge) < var_global.Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1696), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' The radius is kept in LocalVarDouble(0) because step 4 runs in a later call and
                ' reuses Bulge for the angle.
                CmdExternalData.LocalVarDouble(0) = Bulge
                CmdExternalData.CmdIS.VarCmdS = 3
                Call SetLblIstruz(MsgLoader.GetMsg(1697))
            End If
            '---------------------------------------------------------------------
        ElseIf (CmdExternalData.CmdIS.VarCmdS = 3) Then
            If (EstraiCoordinate(StriCmd, P3Click, codice)) Then
                If (codice = 0) Then Call ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P3Click.x, P3Click.y, P3Click.z, 0)

                'acquisito Punto 3 arco (Inizio)
                CmdExternalData.P2Click = P3Click
                CmdExternalData.CmdIS.VarCmdS = 4
                Call SetLblIstruz(MsgLoader.GetMsg(1698))
            End If
            '---------------------------------------------------------------------
        ElseIf (CmdExternalData.CmdIS.VarCmdS = 4) Then
            If (EstraiCoordinate(StriCmd, P3Click, codice, Bulge)) Then
                If (codice = 0) Then Call ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P3Click.x, P3Click.y, P3Click.z, 0)

                ' anginiziale is the start direction from the center P1Click to P2Click, converted
                ' the same way as the end direction so the two can be subtracted.
                Dim DX As Double = CmdExternalData.P2Click.x - CmdExternalData.P1Click.x
                Dim DY As Double = CmdExternalData.P2Click.y - CmdExternalData.P1Click.y
                Call ThpCAD.Azimut(DX, DY, anginiziale)
                Call ThpCAD.AzimutToDirez(anginiziale)

                If Bulge = 0 Then ' acquisito Punto 4 (angolo)
                    DX = P3Click.x - CmdExternalData.P1Click.x
                    DY = P3Click.y - CmdExternalData.P1Click.y
                    Call ThpCAD.Azimut(DX, DY, angarc)
                    Call ThpCAD.AzimutToDirez(angarc)
                    ' The sweep runs from the start direction to the end direction, wrapped into 0
                    ' to 2π; for example, start 3π/2 and end π/2 give π.
                    angarc2 = angarc - anginiziale
                    If angarc2 < 0 Then angarc2 = 2 * Math.PI + angarc2
                    'se il primo punto arco coincide col secondo esci subito
                    If Math.Abs(angarc2) < var_global.Teta Then
                        MessageBox.Show(MsgLoader.GetMsg(1699), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Else
                    ' A typed value becomes the sweep after UAngToRad, with no wrapping, so its
                    ' sign and size are kept.
                    angarc2 = var_global.UAngToRad(Bulge)
                End If

                ' This is the same undo record as in Cmd_arcbe, and it is written before the
                ' entity is added.
                RigaCorrenteEntita = entGrafiche.GetCount()
                Call var_global.ReindirFileUndo()
                var_global.MemUndo.Write(1S)
                var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                var_global.MemUndo.Write(RigaCorrenteEntita)
                var_global.MemUndo.Close()

                RigaCorrenteEntita += 1
                Dim nuovaEntita As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.ENT_ARC)
                With nuovaEntita
                    .SetVertexCount(2)
                    .Colore = var_global.ImpostDis(1)
                    .TipoLin = var_global.ImpostDis(2)
                    .Spessore = var_global.ImpostDis(3)
                    .SetVertexX(1, CmdExternalData.P1Click.x)
                    .SetVertexY(1, CmdExternalData.P1Click.y)
                    .SetVertexZ(1, CmdExternalData.P1Click.z)

                    ' The radius comes from LocalVarDouble(0), set in step 2, because Bulge now
                    ' holds the typed angle or zero.
                    .SetVertexX(2, CmdExternalData.LocalVarDouble(0))
                    .SetVertexY(2, anginiziale)
                    .SetVertexZ(2, angarc2)
                    CmdBaseClass.UpgradeBuffer(nuovaEntita)
                    CmdExternalData.CmdIS.VarCmdS = 1
                    Call SetLblIstruz(MsgLoader.GetMsg(1238))
                End With
            End If
            '---------------------------------------------------------------------
        Else
            ' This branch is reached for any step value other than 1 to 4.
            MessageBox.Show(MsgLoader.GetMsg(1700), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            CmdExternalData.CmdIS.VarCmdS = 1
            Call SetLblIstruz(MsgLoader.GetMsg(1238))
        End If

    End Sub

End Class

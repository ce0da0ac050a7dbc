''' <summary>
''' Draws a circle through three picked points as a three-step command driven by
''' CmdExternalData.CmdIS.VarCmdS. The first two points are kept in P1Click and P2Click, and the
''' third triggers the calculation, the undo entry and the new CIRCLE entity. Input that does not
''' parse leaves the step unchanged.
''' </summary>
Friend Class Cmd_circle3p
    Inherits CmdBaseClass

    Shared Sub DisegnaCerchio3P(StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim CountDraw As Integer
        Dim P0right As CubeDoc.Types.co3d
        Dim laItem0 As Double
        Dim CentroCerchio As CubeDoc.Types.co2d
        Dim snumcoord As Short

        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            '---------- selezione primo punto------------
            If EstraiCoordinate(StriCmd, P0right, snumcoord) Then
                CmdExternalData.P1Click = P0right
                CmdExternalData.CmdIS.VarCmdS = 2
                SetLblIstruz(AppShared.MsgLoader.GetMsg(834))
            Else
                Exit Sub
            End If

        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 Then
            '---------- selezione secondo punto------------
            If EstraiCoordinate(StriCmd, P0right, snumcoord, laItem0) Then
                'correzzione della direzione per essere comunque perp a y
                If snumcoord = 0 Then
                    ' ControlloDirezione runs relative to P1Click, and only when EstraiCoordinate
                    ' reports snumcoord 0; step 3 does the same relative to P2Click.
                    Call ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P0right.x, P0right.y, P0right.z, 0)
                End If

                CmdExternalData.P2Click = P0right
                CmdExternalData.CmdIS.VarCmdS = 3
                SetLblIstruz(AppShared.MsgLoader.GetMsg(836))
            Else
                Exit Sub
            End If

        ElseIf CmdExternalData.CmdIS.VarCmdS = 3 Then
            '------------definizione terzo punto ora un punto qualsiasi
            If EstraiCoordinate(StriCmd, P0right, snumcoord, laItem0) Then
                'correzzione della direzione per essere comunque perp a y
                If snumcoord = 0 Then
                    Call ControlloDirezione(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, P0right.x, P0right.y, P0right.z, 0)
                End If

                ' CerchioPer3Pti receives the three points' x and y, plus the CentroCerchio fields
                ' and laItem0 for the result. laItem0 is tested right after, so a value of 0 or
                ' less creates nothing and leaves the command at step 3.
                CmdExternalData.fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, P0right.x, P0right.y, CentroCerchio.x, CentroCerchio.y, laItem0)

                If laItem0 > 0 Then
                    '---------------------------------------
                    CountDraw = entGrafiche.GetCount()

                    '---------------bufferizzazione--------------
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    ' The undo entry stores the entity count before the circle is added, and it is
                    ' closed before AddNewEntityOfType_AutoUID runs.
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(CubeOfficeAppCore.UndoIds.UndoCreaNuovoDisegno))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CountDraw)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    '--------------------------------------------

                    CountDraw += 1
                    Dim l2 As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.CIRCLE)

                    l2.SetVertexCount(2)
                    l2.Colore = CubeOfficeAppCore.var_global.ImpostDis(1)
                    l2.TipoLin = CubeOfficeAppCore.var_global.ImpostDis(2)
                    l2.Spessore = CubeOfficeAppCore.var_global.ImpostDis(3)

                    ' The z of the centre comes from the third point, not from P1Click.
                    l2.SetVertexX(1, CentroCerchio.x)
                    l2.SetVertexY(1, CentroCerchio.y)
                    l2.SetVertexZ(1, P0right.z)
                    l2.SetVertexX(2, laItem0)

                    ' UpgradeBuffer receives the finished entity, then the command goes back to
                    ' step 1 for a new circle.
                    UpgradeBuffer(l2)
                    CmdExternalData.CmdIS.VarCmdS = 1
                    SetLblIstruz(AppShared.MsgLoader.GetMsg(435))
                End If
            End If

        End If
    End Sub


End Class

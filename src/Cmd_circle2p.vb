''' <summary>
''' Draws a circle whose diameter runs between two picked points, as a two-step command driven by
''' CmdExternalData.CmdIS.VarCmdS. Step 1 keeps the first point in P1Click. Step 2 takes the second
''' point, builds the circle, records an undo entry and returns to step 1.
''' </summary>
Friend Class Cmd_circle2p
    Inherits CmdBaseClass

    Shared Sub DisegnaCerchio2P(StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim CountDraw As Integer
        Dim P0right As CubeDoc.Types.co3d
        Dim laItem0 As Double
        Dim CentroCerchio As CubeDoc.Types.co2d
        Dim snumcoord As Short

        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            '--------------------------------------------------------------------------------
            '---------- selezione primo punto------------
            If EstraiCoordinate(StriCmd, P0right, snumcoord) Then
                ' Input that does not parse leaves the command at step 1; a cross marks the point
                ' only in the ActiveWindow3D window.
                CmdExternalData.P1Click = P0right
                'DISEGNA CROCETTA
                If CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.ActiveWindow3D Then
                    Call DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                End If
                '----------------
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
                    ' ControlloDirezione gets both points before the centre is computed, so any
                    ' change it makes to P0right shifts the centre and radius.
                    Call ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P0right.x, P0right.y, P0right.z, 0)
                End If

                ' The centre is the midpoint, and laItem0 is the distance from it to P1Click, half
                ' the spacing: P1Click (0,0) and (4,0) give centre (2,0) and 2.
                CentroCerchio.x = (P0right.x + CmdExternalData.P1Click.x) / 2
                CentroCerchio.y = (P0right.y + CmdExternalData.P1Click.y) / 2

                laItem0 = Math.Sqrt((CentroCerchio.x - CmdExternalData.P1Click.x) ^ 2 + (CentroCerchio.y - CmdExternalData.P1Click.y) ^ 2)

                ' Coincident points give 0, so nothing is drawn and the command waits at step 2
                ' for another point.
                If laItem0 > 0 Then
                    '---------------------------------------
                    CountDraw = entGrafiche.GetCount()

                    '---------------bufferizzazione--------------
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    ' The undo record (UndoCreaNuovoDisegno, window, count before the add) is
                    ' closed before the circle is added.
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

                    ' Vertex 1 holds the centre with P1Click's z, and vertex 2.x holds the radius.
                    l2.SetVertexX(1, CentroCerchio.x)
                    l2.SetVertexY(1, CentroCerchio.y)
                    l2.SetVertexZ(1, CmdExternalData.P1Click.z)
                    l2.SetVertexX(2, laItem0)

                    '--- AGGIORNA BUFFER
                    UpgradeBuffer(l2)
                    CmdExternalData.CmdIS.VarCmdS = 1
                    SetLblIstruz(AppShared.MsgLoader.GetMsg(435))
                End If
            End If

        End If
    End Sub


End Class

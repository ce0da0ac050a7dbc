''' <summary>
''' Draws a circle from a centre and either a typed value or a second point, as a two-step command
''' driven by CmdExternalData.CmdIS.VarCmdS. Step 1 keeps the centre in P1Click. Step 2 creates the
''' CIRCLE with an undo entry and returns to step 1, and input that does not parse changes nothing.
''' </summary>
Friend Class Cmd_circlece
    Inherits CmdBaseClass

    Shared Sub DisegnaCerchio(StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim CountDraw As Integer
        Dim P0right As CubeDoc.Types.co3d
        Dim laItem0 As Double
        Dim snumcoord As Short

        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            '---------- selezione primo punto------------
            If EstraiCoordinate(StriCmd, P0right, snumcoord) Then
                CmdExternalData.P1Click = P0right
                CmdExternalData.CmdIS.VarCmdS = 2
                SetLblIstruz(AppShared.MsgLoader.GetMsg(832))
            Else
                Exit Sub
            End If

        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 Then
            '---------- selezione secondo punto------------
            If EstraiCoordinate(StriCmd, P0right, snumcoord, laItem0) Then
                'correzzione della direzione per essere comunque perp a y
                If snumcoord = 0 Then
                    ' ControlloDirezione runs only when snumcoord is 0, before the point is used
                    ' for the radius.
                    Call ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P0right.x, P0right.y, P0right.z, 0)
                End If

                ' A nonzero laItem0 from EstraiCoordinate is used directly as the radius, and the
                ' second point is not used for it.
                If laItem0 <> 0 Then

                    '---------------------------------------
                    CountDraw = entGrafiche.GetCount()
                    '---------------bufferizzazione--------------
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    ' The undo entry records the entity count before the add and is closed before
                    ' the circle is created.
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

                    ' Vertex 1 takes the whole centre, z included; vertex 2.x holds the radius.
                    l2.SetVertexCoords(1, CmdExternalData.P1Click)
                    l2.SetVertexX(2, laItem0)

                    UpgradeBuffer(l2)

                    CmdExternalData.CmdIS.VarCmdS = 1
                    SetLblIstruz(AppShared.MsgLoader.GetMsg(833))

                ElseIf Not CubeOfficeAppCore.ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P0right.x, P0right.y) Then

                    '---------------------------------------

                    CountDraw = entGrafiche.GetCount()

                    '---------------bufferizzazione--------------
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    ' With laItem0 at 0, this branch runs only when PuntiCoincidenti reports the
                    ' two points as distinct; otherwise nothing happens and the command stays at
                    ' step 2.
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

                    l2.SetVertexCoords(1, CmdExternalData.P1Click)
                    ' The radius is the plane distance from the centre to the point, so centre
                    ' (1,1) and point (4,5) give 5; z is not used.
                    l2.SetVertexX(2, Math.Sqrt((CmdExternalData.P1Click.x - P0right.x) ^ 2 + (CmdExternalData.P1Click.y - P0right.y) ^ 2))

                    UpgradeBuffer(l2)
                    CmdExternalData.CmdIS.VarCmdS = 1
                    SetLblIstruz(AppShared.MsgLoader.GetMsg(833))

                End If
            Else
                Exit Sub
            End If

        End If

    End Sub


End Class

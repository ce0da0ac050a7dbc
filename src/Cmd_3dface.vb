' Builds a triangular 3D face from three clicked points through a step machine on CmdIS.VarCmdS,
' with each call handling one input string. Steps 1 and 2 store the first two points in the shared
' P1Click and P2Click. Step 3 writes an undo record, creates the face with the current drawing
' settings, orders it clockwise in plan and returns to step 1 for the next face. An input that
' yields no coordinate leaves the step unchanged.
Imports CubeDoc
Imports CubeOfficeAppCore.var_global

Friend Class Cmd_3dface
    Inherits CmdBaseClass

    Public Shared Sub DisegnaFaccia3D(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        Dim vc As Types.co3d
        Dim SnapT As Short
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, vc, SnapT) Then
                P1Click = vc
                CmdIS.VarCmdS = 2
                SetLblIstruz(AppShared.MsgLoader.GetMsg(834))
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, vc, SnapT) Then
                ' A snap type of 0 means the point was not snapped, and only then is it adjusted
                ' against P1Click. Step 3 also adjusts against the first point, not the second.
                If SnapT = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, vc.x, vc.y, vc.z)
                End If
                P2Click = vc
                CmdIS.VarCmdS = 3
                SetLblIstruz(AppShared.MsgLoader.GetMsg(836))
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, vc, SnapT) Then
                If SnapT = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, vc.x, vc.y, vc.z)
                End If

                ReindirFileUndo()

                MemUndo.Write(1S)
                MemUndo.Write(CType(ThpFinCAD, Short))
                ' The count is written before AddNewEntityOfType_AutoUID, so it holds the number
                ' of entities before the face is added.
                MemUndo.Write(entGrafiche.GetCount)

                MemUndo.Close()


                Dim ED As Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(Types.EntityTypeEnum.Face3DEnt)
                ED.Colore = ImpostDis(1)
                ED.TipoLin = ImpostDis(2)
                ED.Spessore = ImpostDis(3)
                ED.SetVertexCount(3)

                ED.set_VertexCoords(1, P1Click)
                ED.set_VertexCoords(2, P2Click)
                ED.set_VertexCoords(3, vc)
                Faccia3DInSensoOrario(ED)


                SetLblIstruz(AppShared.MsgLoader.GetMsg(435))
                CmdIS.VarCmdS = 1
                UpgradeBuffer(ED)
                AggiornaAutoGestioneProgetto()

            End If
        End If


    End Sub


    Public Shared Sub Faccia3DInSensoOrario(ByRef Faccia3D As Types.Disegno)
        Dim Area As Double = 0

        Area = 0

        ' Sums (xj - xi)(yj + yi)/2 over the three edges, using only x and y. Mod binds tighter
        ' than +, so j = 1 + (i Mod 3) gives the edges 1→2, 2→3 and 3→1. For (0,0), (1,0), (0,1)
        ' the terms are 0, -0.5 and 0, so Area is -0.5.
        For i As Integer = 1 To 3
            Dim j = 1 + i Mod 3
            Area = Area + (Faccia3D.get_VertexCoords(j).x - Faccia3D.get_VertexCoords(i).x) * (Faccia3D.get_VertexCoords(j).y + Faccia3D.get_VertexCoords(i).y) / 2
        Next

        ' A negative sum means the vertices run counterclockwise in plan, so vertices 2 and 3 are
        ' swapped. In the example the order becomes (0,0), (0,1), (1,0). A zero sum, from
        ' collinear points, leaves the order as it is.
        If Area < 0.0R Then
            Dim temp = Faccia3D.get_VertexCoords(2)
            Faccia3D.set_VertexCoords(2, Faccia3D.get_VertexCoords(3))
            Faccia3D.set_VertexCoords(3, temp)
        End If
    End Sub


End Class

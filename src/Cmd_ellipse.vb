' Draws an ellipse in three steps kept in CmdIS.VarCmdS: the centre, then a point or typed value
' giving the first semi-axis, then the second. The outline points come from
' fCAD.CalcolaPuntiEllisse and are stored as an unfilled POLIGONO entity, with an undo record
' written first.
Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared

Class Cmd_ellipse
    Inherits CmdBaseClass
    Public Shared Sub DisegnaEllisse(ByVal StriCmd As String _
                                     , ByVal entGrafiche As CubeDoc.CubeEntDisPianta _
                                     )

        Dim numdis As Int32
        Dim TempVert As CubeDoc.Types.co3d
        Dim TempDist As Double
        Dim TempTipomouse As Int16
        Dim i As Int32
        Dim vx() As Double
        Dim vy() As Double
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, TempVert, TempTipomouse, 0, "") Then
                P1Click = TempVert
                CmdIS.VarCmdS = 2
                SetLblIstruz(MsgLoader.GetMsg(1521))
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            EstraiCoordinate(StriCmd, TempVert, TempTipomouse, TempDist, "")
            If TempTipomouse = 0 Then
                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, TempVert.x, TempVert.y, TempVert.z, 0)
            End If
            ' A point that coincides with the centre is ignored and the step does not advance.
            If (Not CubeOfficeAppCore.ThpCAD.PuntiCoincidenti(P1Click.x, P1Click.y, TempVert.x, TempVert.y)) Then
                P2Click = TempVert
                ' A typed distance takes priority. Otherwise the axis is the horizontal distance
                ' from the centre; for example, centre (0,0) and click (5,1) give 5.
                If TempDist <> 0 Then
                    LocalVarDouble(0) = TempDist
                Else
                    LocalVarDouble(0) = Math.Abs(P1Click.x - TempVert.x)
                End If
                CmdIS.VarCmdS = 3
                SetLblIstruz(MsgLoader.GetMsg(1520))
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            EstraiCoordinate(StriCmd, TempVert, TempTipomouse, TempDist, "")
            If TempTipomouse = 0 Then
                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, TempVert.x, TempVert.y, TempVert.z, 0)
            End If
            If (Not CubeOfficeAppCore.ThpCAD.PuntiCoincidenti(P1Click.x, P1Click.y, TempVert.x, TempVert.y)) Then
                ' The same rule applies vertically: click (1,3) from centre (0,0) gives 3. This
                ' value is passed to CalcolaPuntiEllisse ahead of the step-2 value.
                If TempDist = 0 Then
                    TempDist = Math.Abs(P1Click.y - TempVert.y)
                End If
                numdis = entGrafiche.GetCount
                CubeOfficeAppCore.Var_global.ReindirFileUndo()
                CubeOfficeAppCore.Var_global.MemUndo.Write(Convert.ToInt16(TipoComandoUndo.ComandoSingolo))
                CubeOfficeAppCore.Var_global.MemUndo.Write(CShort(ThpFinCAD))
                CubeOfficeAppCore.Var_global.MemUndo.Write(numdis)
                CubeOfficeAppCore.Var_global.MemUndo.Close()
                ' The arrays start with one slot and are filled by the call. Slot 0 is never used
                ' as a vertex, so an upper bound of 0 means no points, and a warning is shown.
                ReDim vx(0)
                ReDim vy(0)
                fCAD.CalcolaPuntiEllisse(TempDist, LocalVarDouble(0), 0, P1Click.x, P1Click.y, vx, vy)
                'SEMPRE senza riempimento
                If vx.GetUpperBound(0) > 0 Then
                    numdis = entGrafiche.GetCount()
                    numdis += 1 'Aggiornamento grafica 2D
                    Dim newdis As CubeDoc.Types.Disegno
                    newdis = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.POLIGONO)
                    ' The vertex count is the upper bound, and vertices 1 to n are copied, each at
                    ' the centre's z.
                    newdis.SetVertexCount(vx.GetUpperBound(0), False)
                    newdis.Colore = CubeOfficeAppCore.Var_global.ImpostDis(1)
                    newdis.TipoLin = CubeOfficeAppCore.Var_global.ImpostDis(2)
                    newdis.spessore = CubeOfficeAppCore.Var_global.ImpostDis(3)
                    newdis.Flags = 1
                    For i = 1 To vx.GetUpperBound(0)
                        newdis.SetVertexX(i, vx(i))
                        newdis.SetVertexY(i, vy(i))
                        newdis.SetVertexZ(i, P1Click.z)
                    Next
                    UpgradeBuffer(newdis)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1693), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Erase vx
                Erase vy
                ' The step resets to 1 after every attempt, whether or not an ellipse was created.
                CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(1242))
            End If
        End If
    End Sub
End Class

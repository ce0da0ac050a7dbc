' Places lines of text interactively in four steps kept in CmdIS.VarCmdS: insertion point,
' direction, height, then one TEXT entity for each typed line. Direction and height are kept in
' LocalVarDouble(0) and LocalVarSingle(0) between calls. P1Click moves after each line so the next
' line starts below it, and typing the text/pan string in step 4 returns to step 1.
Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared
Imports CubeDoc

Class Cmd_dyntext
    Inherits CmdBaseClass
    Public Shared Sub DisegnaTestoDinamico(ByVal StriCmd As String _
                                           , ByVal entGrafiche As CubeEntDisPianta _
                                           )
        Dim TempVert As Types.co3d
        Dim TempTipoMouse As Int16
        Dim TempRot As Double
        Dim TempInt As Double
        Dim Temp As Double
        Dim numdis As Integer
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, TempVert, TempTipoMouse, 0, "") Then
                P1Click = TempVert
                If TempTipoMouse = 0 Then
                    DisegnaCrocetta(P1Click.x, P1Click.y)
                End If
                CmdIS.VarCmdS = 2
                SetLblIstruz(MsgLoader.GetMsg(1683))
                CmdIS.VarCmdOpDef = "100"
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, TempVert, TempTipoMouse, TempRot, "") Then
                If TempTipoMouse = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, TempVert.x, TempVert.y, TempVert.z, 0)
                End If
                ' A typed angle arrives as a non-zero TempRot and is converted from user units to
                ' radians. Otherwise the azimuth from the insertion point to the picked point is
                ' used.
                If TempRot = 0 Then
                    TempRot = TempVert.x - P1Click.x
                    TempInt = TempVert.y - P1Click.y
                    CubeOfficeAppCore.ThpCAD.Azimut(TempRot, TempInt, Temp)
                    TempRot = Temp
                Else
                    TempRot = CubeOfficeAppCore.Var_global.UAngToRad(TempRot)
                End If
                CubeOfficeAppCore.ThpCAD.AzimutToDirez(TempRot)
                LocalVarDouble(0) = TempRot
                CmdIS.VarCmdS = 3
                SetLblIstruz(MsgLoader.GetMsg(1684))
                CmdIS.VarCmdOpDef = "3"
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            EstraiCoordinate(StriCmd, TempVert, TempTipoMouse, TempRot, "")
            ' A zero or negative height is refused, and the command stays in step 3.
            If TempRot <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1685), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The typed height is divided by 1000 before it is stored; for example, the proposed
            ' default 3 becomes 0.003.
            LocalVarSingle(0) = CSng(TempRot / 1000)
            CmdIS.VarCmdS = 4
            SetLblIstruz(MsgLoader.GetMsg(1686))
            CmdIS.VarCmdOpDef = MsgLoader.GetMsg(1380)
        ElseIf CmdIS.VarCmdS = 4 Then
            If StriCmd.ToLower = MsgLoader.GetMsg(1380) Then
                'MsgLoader.GetMsg(1380) = text/pan
                CmdIS.VarCmdS = 1
                SetLblIstruz(MsgLoader.GetMsg(1245))
                Exit Sub
            End If
            numdis = entGrafiche.GetCount()
            ' The undo record stores the entity count from before the new text is added.
            CubeOfficeAppCore.Var_global.ReindirFileUndo()
            CubeOfficeAppCore.Var_global.MemUndo.Write(Convert.ToInt16(TipoComandoUndo.ComandoSingolo))
            CubeOfficeAppCore.Var_global.MemUndo.Write(CShort(ThpFinCAD))
            CubeOfficeAppCore.Var_global.MemUndo.Write(numdis)
            CubeOfficeAppCore.Var_global.MemUndo.Close()
            numdis += 1
            Dim newdis As Types.Disegno 'Aggiornamento grafica 2D
            newdis = entGrafiche.AddNewEntityOfType_AutoUID(Types.EntityTypeEnum.TEXT)
            newdis.SetVertexCount(2, True)
            newdis.Colore = CubeOfficeAppCore.Var_global.ImpostDis(1)
            newdis.StriNomi = "Arial"
            newdis.Stri = StriCmd
            newdis.TipoLin = 0
            newdis.Flags = 0
            newdis.spessore = 0
            newdis.SetVertexX(1, P1Click.x)
            newdis.SetVertexY(1, P1Click.y)
            newdis.SetVertexZ(1, P1Click.z)
            ' Vertex 2 holds no position: its X carries the height and its Y the direction angle
            ' in radians.
            newdis.SetVertexX(2, LocalVarSingle(0))
            newdis.SetVertexY(2, LocalVarDouble(0))
            newdis.SetVertexZ(2, 0)
            UpgradeBuffer(newdis)
            UpgradeBuffer2D(newdis, GBuffers2D.BufferGraphicTemp)
            ' For the next line, the insertion point steps back across the direction by height ×
            ' CharFact × 1.3. With angle 0, sin is 0 and cos is 1, so only y decreases.
            P1Click.x = P1Click.x - (LocalVarSingle(0) * CubeOfficeAppCore.Var_global.CharFact * 1.3 * Math.Sin(LocalVarDouble(0)))
            P1Click.y = P1Click.y - (LocalVarSingle(0) * CubeOfficeAppCore.Var_global.CharFact * 1.3 * Math.Cos(LocalVarDouble(0)))
        End If
    End Sub
End Class

' Places text with a two-step command: the first pick sets the insertion point, the second sets
' the direction, and the text dialog then opens with that angle filled in.
Option Strict Off
Option Explicit On

Friend Class Cmd_text
	Inherits CmdBaseClass
    ''' <summary>
    ''' At VarCmdS 1 the insertion point is stored in P1Click and as the only entry of
    ''' rito.VettCoord. At VarCmdS 2 the angle is computed and the dialog shown, then the command
    ''' returns to step 1.
    ''' </summary>
    Public Shared Sub DisegnaTesto(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim P2Click As CubeDoc.Types.co3d
        Dim PickAs As Short
        Dim Dist As Double
        Dim DeltaX As Double
        Dim DeltaY As Double
        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, P2Click, PickAs, 0, "") Then
                CmdExternalData.P1Click = P2Click
                rito.NumVC = 1
                ReDim Preserve rito.VettCoord(rito.NumVC)
                rito.VettCoord(rito.NumVC) = P2Click
                CmdExternalData.CmdIS.VarCmdS = 2
                SetLblIstruz(AppShared.MsgLoader.GetMsg(1528))
            End If
        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 Then 
            If EstraiCoordinate(StriCmd, P2Click, PickAs, 0, "") Then
                ' When PickAs is 0, ControlloDirezione is called on the second point before the
                ' direction is taken.
                If PickAs = 0 Then ControlloDirezione((CmdExternalData.P1Click).x, (CmdExternalData.P1Click).y, (CmdExternalData.P1Click).z, P2Click.x, P2Click.y, P2Click.z, 0)
                DeltaX = (P2Click.x - (CmdExternalData.P1Click).x)
                DeltaY = (P2Click.y - (CmdExternalData.P1Click).y)
                ' Dist holds the azimuth in radians here, not a distance; it is shown in degrees
                ' with var_global.dec_ang decimals.
                CubeOfficeAppCore.ThpCAD.Azimut(DeltaX, DeltaY, Dist)

                CubeOfficeAppCore.var_global.PubPoint = CmdExternalData.P1Click

                Dim frm As CubeOfficeAppCore.frm_txt = New CubeOfficeAppCore.frm_txt(CmdExternalData.ThpFinCAD)
                frm.txt_angle.Text = AppSharedCS.NumFormat.MyOutFormat(AppShared.AngleUtils.RAD2GRD(Dist), (CubeOfficeAppCore.var_global.dec_ang), 0)
                ' The dialog is placed at the top left of the active plan or axonometric view and
                ' shown modally; for any other window it isn't shown but is still closed.
                If CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.PIANTA Then
                    frm.Location = CmdBaseClass.PicCADPiantaPointToScreen(New Point(0, 0))
                    frm.ShowDialog(rito)
                ElseIf CmdExternalData.ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.ASSONOMETRIA Then
                    frm.Location = CmdBaseClass.PicCAD3DPointToScreen(New Point(0, 0))
                    frm.ShowDialog(rito)
                End If


                frm.Close()
                frm.Dispose()
                RigeneraGrafica(False, False)
                CmdExternalData.CmdIS.VarCmdS = 1
                SetLblIstruz(AppShared.MsgLoader.GetMsg(1245))
            End If
        End If
    End Sub
	
End Class

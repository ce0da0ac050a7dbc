' Runs a two-click zoom window. The first entered coordinate is stored in rito.PZoom and the
' prompt changes. The second is the opposite corner, and the view bounds of the active window kind
' are set to the rectangle between the two corners. CmdIS.VarCmdS carries the step between calls,
' so the two inputs arrive in separate calls. Input that EstraiCoordinate rejects leaves the step
' unchanged, and every finished path redraws the view and restores the stored prompt.
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Friend Class Cmd_zoomwi
    Inherits CmdBaseClass

    Public Shared Sub ZoomFinestra(ByVal StriCmd As String)
        Dim pt As co3d, tipo As Int16
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, pt, tipo, 0, "") = True Then
                rito.PZoom.x = pt.x
                rito.PZoom.y = pt.y
                rito.PZoom.z = pt.z
                SetLblIstruz(AppShared.MsgLoader.GetMsg(431))
                CmdIS.VarCmdS = 2
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, pt, tipo, 0, "") = True Then
                If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.RilievoPlanoAltimetrico Then
                    ' A rectangle narrower or lower than Teta on either axis is refused: the view
                    ' is redrawn unchanged and the command ends.
                    If Math.Abs(pt.x - rito.PZoom.x) < CubeOfficeAppCore.var_global.Teta Or Math.Abs(pt.y - rito.PZoom.y) < CubeOfficeAppCore.var_global.Teta Then
                        RigeneraGrafica(False, False)
                        SetLblIstruz(CmdIS.IstruzMem)
                        CmdIS.MemToStd()
                        Exit Sub
                    End If
                    ' Corners may be picked in any order because each axis is sorted separately:
                    ' (10,50) and (30,20) give X 10 to 30 and Y 20 to 50.
                    If pt.x < rito.PZoom.x Then
                        R2S2D.vwpMinX = pt.x
                        R2S2D.vwpMaxX = rito.PZoom.x
                    Else
                        R2S2D.vwpMaxX = pt.x
                        R2S2D.vwpMinX = rito.PZoom.x
                    End If
                    If pt.y < rito.PZoom.y Then
                        R2S2D.vwpMinY = pt.y
                        R2S2D.vwpMaxY = rito.PZoom.y
                    Else
                        R2S2D.vwpMaxY = pt.y
                        R2S2D.vwpMinY = rito.PZoom.y
                    End If
                    R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)
                ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.RilievoAltimetrico Then
                    ' This is the same refusal as in the plan view. Here it also keeps the
                    ' divisions below from getting a span near zero.
                    If Math.Abs(pt.x - rito.PZoom.x) < CubeOfficeAppCore.var_global.Teta Or Math.Abs(pt.y - rito.PZoom.y) < CubeOfficeAppCore.var_global.Teta Then
                        RigeneraGrafica(False, False)
                        SetLblIstruz(CmdIS.IstruzMem)
                        CmdIS.MemToStd()
                        Exit Sub
                    End If
                    If pt.x < rito.PZoom.x Then
                        rito.MinXSez = pt.x
                        rito.MaxXSez = rito.PZoom.x
                    Else
                        rito.MaxXSez = pt.x
                        rito.MinXSez = rito.PZoom.x
                    End If
                    If pt.y < rito.PZoom.y Then
                        rito.MinYSez = pt.y
                        rito.MaxYSez = rito.PZoom.y
                    Else
                        rito.MaxYSez = pt.y
                        rito.MinYSez = rito.PZoom.y
                    End If
                    ' The scale is the smaller of the two axis ratios after a 10-pixel margin, so
                    ' both spans fit. A screen of 510 by 310 with spans 100 and 50 gives ratios 5
                    ' and 6, and 5 is kept.
                    If (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez) >= (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez) Then
                        rito.FattScreenSez = (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez)
                    Else
                        rito.FattScreenSez = (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez)
                    End If
                ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.TopografiaTridimensionale Then
                    ' Both corners are shifted by the view origin in X and Y only. PZoom itself is
                    ' overwritten, so afterwards it no longer holds the first click. The shift
                    ' leaves their difference unchanged, so the Teta test below gives the same
                    ' result as on the raw corners.
                    rito.PZoom.x = rito.PZoom.x - R2S3D.OrigineVista3D.x
                    rito.PZoom.y = rito.PZoom.y - R2S3D.OrigineVista3D.y
                    pt.x = pt.x - R2S3D.OrigineVista3D.x
                    pt.y = pt.y - R2S3D.OrigineVista3D.y
                    If Math.Abs(pt.x - rito.PZoom.x) < CubeOfficeAppCore.var_global.Teta Or Math.Abs(pt.y - rito.PZoom.y) < CubeOfficeAppCore.var_global.Teta Then
                        RigeneraGrafica(False, False)
                        SetLblIstruz(CmdIS.IstruzMem)
                        CmdIS.MemToStd()
                        Exit Sub
                    End If
                    If pt.x < rito.PZoom.x Then
                        R2S3D.MinX3D = pt.x
                        R2S3D.MaxX3D = rito.PZoom.x
                    Else
                        R2S3D.MaxX3D = pt.x
                        R2S3D.MinX3D = rito.PZoom.x
                    End If
                    If pt.y < rito.PZoom.y Then
                        R2S3D.MinY3D = pt.y
                        R2S3D.MaxY3D = rito.PZoom.y
                    Else
                        R2S3D.MaxY3D = pt.y
                        R2S3D.MinY3D = rito.PZoom.y
                    End If
                    R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)
                End If
                SetLblIstruz(CmdIS.IstruzMem)
                CmdIS.MemToStd()
                RigeneraGrafica(False, True)
            End If
        End If
    End Sub

End Class

' Fits the active window's view to its drawing: TrovaMaxMin sets the extent, then that window's
' pixel scale is recomputed.
Imports CubeOfficeAppCore

Friend Class Cmd_zoomli
    Inherits CmdBaseClass

    Public Shared Sub ZoomLimits()
        ' This separate If makes the 3D window run TrovaEstremiReali before the chain below
        ' handles it too.
        If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.Finestra3D Then TrovaEstremiReali()
        If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.Planimetria Then
            TrovaMaxMin(CShort(ThpFinCAD))
            FattoreScalaPixel2D(False)
        ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.Sezione Then
            TrovaMaxMin(CShort(ThpFinCAD))
            ' This uses the same fit rule as zoom-in: the smaller ratio, with a 10-pixel margin.
            If (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez) >= (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez) Then
                rito.FattScreenSez = (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez)
            Else
                rito.FattScreenSez = (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez)
            End If
        ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.Finestra3D Then
            TrovaMaxMin(CShort(ThpFinCAD))
            FattoreScalaPixel3D()
        End If
    End Sub

End Class

' Zooms the active view out by moving every edge of its visible rectangle outward by the same
' amount and then recomputing the pixel scale. ThpFinCAD picks which bounds and scale change, and
' other window kinds are left alone.
Imports CubeOfficeAppCore

Friend Class Cmd_zoomout
    Inherits CmdBaseClass

    Public Shared Sub ZoomOut()

        If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.RilievoPlanoAltimetrico Then
            ' Each step is FattZoom divided by the current scale, so it is a fixed screen
            ' distance: FattZoom 20 at scale 4 moves each edge 5 units. All four edges use the old
            ' scale, which is recomputed only afterwards.
            R2S2D.vwpMaxY = R2S2D.vwpMaxY + rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMaxX = R2S2D.vwpMaxX + rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinY = R2S2D.vwpMinY - rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinX = R2S2D.vwpMinX - rito.FattZoom / R2S2D.FattScreen
            R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)
        ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.RilievoAltimetrico Then
            rito.MaxYSez = rito.MaxYSez + rito.FattZoom / rito.FattScreenSez
            rito.MaxXSez = rito.MaxXSez + rito.FattZoom / rito.FattScreenSez
            rito.MinYSez = rito.MinYSez - rito.FattZoom / rito.FattScreenSez
            rito.MinXSez = rito.MinXSez - rito.FattZoom / rito.FattScreenSez
            ' The new scale is the smaller of the two axis ratios after a 10-pixel margin, so the
            ' enlarged rectangle still fits in both directions.
            If (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez) >= (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez) Then
                rito.FattScreenSez = (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez)
            Else
                rito.FattScreenSez = (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez)
            End If
        ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.TopografiaTridimensionale Then
            R2S3D.MaxY3D = R2S3D.MaxY3D + rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MaxX3D = R2S3D.MaxX3D + rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinY3D = R2S3D.MinY3D - rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinX3D = R2S3D.MinX3D - rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)
        End If

    End Sub
End Class

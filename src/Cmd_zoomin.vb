' Zooms in on the active window by moving each edge of its visible extent inward by FattZoom
' divided by that window's screen factor, then recomputing its pixel scale. The planimetry,
' section and 3D windows keep separate extents and factors, so only the active one changes. If an
' axis would collapse or invert, that axis is put back, so repeated zooming stops at the smallest
' extent instead of flipping it.
Imports CubeOfficeAppCore

Friend Class Cmd_zoomin
    Inherits CmdBaseClass

    Public Shared Sub ZoomIn()
        If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.Planimetria Then

            R2S2D.vwpMaxY = R2S2D.vwpMaxY - rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMaxX = R2S2D.vwpMaxX - rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinY = R2S2D.vwpMinY + rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinX = R2S2D.vwpMinX + rito.FattZoom / R2S2D.FattScreen

            If R2S2D.vwpMinY >= R2S2D.vwpMaxY Then
                R2S2D.vwpMinY = R2S2D.vwpMinY - rito.FattZoom / R2S2D.FattScreen
                R2S2D.vwpMaxY = R2S2D.vwpMaxY + rito.FattZoom / R2S2D.FattScreen
            End If

            If R2S2D.vwpMinX >= R2S2D.vwpMaxX Then
                R2S2D.vwpMinX = R2S2D.vwpMinX - rito.FattZoom / R2S2D.FattScreen
                R2S2D.vwpMaxX = R2S2D.vwpMaxX + rito.FattZoom / R2S2D.FattScreen
            End If

            R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)

        ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.Sezione Then

            ' FattScreenSez is pixels per drawing unit, as computed below. Dividing by it turns
            ' FattZoom into drawing units, so the step in units shrinks as the view magnifies.
            rito.MaxYSez = rito.MaxYSez - rito.FattZoom / rito.FattScreenSez
            rito.MaxXSez = rito.MaxXSez - rito.FattZoom / rito.FattScreenSez
            rito.MinYSez = rito.MinYSez + rito.FattZoom / rito.FattScreenSez
            rito.MinXSez = rito.MinXSez + rito.FattZoom / rito.FattScreenSez

            If rito.MinYSez >= rito.MaxYSez Then
                rito.MinYSez = rito.MinYSez - rito.FattZoom / rito.FattScreenSez
                rito.MaxYSez = rito.MaxYSez + rito.FattZoom / rito.FattScreenSez
            End If

            If rito.MinXSez >= rito.MaxXSez Then
                rito.MinXSez = rito.MinXSez - rito.FattZoom / rito.FattScreenSez
                rito.MaxXSez = rito.MaxXSez + rito.FattZoom / rito.FattScreenSez
            End If

            ' The scale is the smaller of the two pixels-per-unit ratios, with a 10-pixel margin,
            ' so the whole extent fits. Example: FinXSez 410, FinYSez 210 and an extent of 100 by
            ' 100 give ratios 4 and 2, so the scale becomes 2.
            If (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez) >= (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez) Then
                rito.FattScreenSez = (rito.FinYSez - 10) / (rito.MaxYSez - rito.MinYSez)
            Else
                rito.FattScreenSez = (rito.FinXSez - 10) / (rito.MaxXSez - rito.MinXSez)
            End If

        ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.Finestra3D Then
            R2S3D.MaxY3D = R2S3D.MaxY3D - rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MaxX3D = R2S3D.MaxX3D - rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinY3D = R2S3D.MinY3D + rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinX3D = R2S3D.MinX3D + rito.FattZoom / R2S3D.FattScreen3D

            If R2S3D.MinY3D >= R2S3D.MaxY3D Then
                R2S3D.MinY3D = R2S3D.MinY3D - rito.FattZoom / R2S3D.FattScreen3D
                R2S3D.MaxY3D = R2S3D.MaxY3D + rito.FattZoom / R2S3D.FattScreen3D
            End If

            If R2S3D.MinX3D >= R2S3D.MaxX3D Then
                R2S3D.MinX3D = R2S3D.MinX3D - rito.FattZoom / R2S3D.FattScreen3D
                R2S3D.MaxX3D = R2S3D.MaxX3D + rito.FattZoom / R2S3D.FattScreen3D
            End If
            R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)


        End If

    End Sub


End Class

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Screen mapping of the 3D view. Points are first projected on the view plane (frm_CAD3D.From3Dto2DX/Y, relative to
    ''' OrigineVista3D, angles AngOriz/AngVert in gon, eye at DistPtoVis); the window MinX3D..MaxY3D of that plane is
    ''' shown in FinX3D x FinY3D pixels at FattScreen3D pixels per unit. *_V3D are the scene extents.
    ''' </summary>
    Partial Public Class CalcR2S3D

        Public MinX3D As Double = -10, MinY3D As Double = -10, MaxX3D As Double = 10, MaxY3D As Double = 10
        Public MinX_V3D As Double = -10, MinY_V3D As Double = -10, MinZ_V3D As Double = -10
        Public MaxX_V3D As Double = 10, MaxY_V3D As Double = 10, MaxZ_V3D As Double = 10
        Public FinX3D As Integer = 100, FinY3D As Integer = 100
        Public FattScreen3D As Double = 1
        Public AngOriz As Double = 50, AngVert As Double = 50
        Public AngOrizMem As Double = 50, AngVertMem As Double = 50
        Public DistPtoVis As Double = 90000000

        Public Sub SetRealBounds(ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double)
            MinX3D = minX : MinY3D = minY : MaxX3D = maxX : MaxY3D = maxY
            MinX_V3D = minX : MinY_V3D = minY : MaxX_V3D = maxX : MaxY_V3D = maxY
        End Sub

        ''' <summary>Scale for a panel of finX x finY pixels: the window fits, centred, then grows to the whole panel.</summary>
        Public Sub FattoreScalaPixel(ByVal finX As Integer, ByVal finY As Integer)
            FinX3D = finX : FinY3D = finY
            If MaxX3D - MinX3D <= 0 Then MinX3D -= 0.5 : MaxX3D += 0.5
            If MaxY3D - MinY3D <= 0 Then MinY3D -= 0.5 : MaxY3D += 0.5
            FattScreen3D = Math.Min(Math.Max(finX, 1) / (MaxX3D - MinX3D), Math.Max(finY, 1) / (MaxY3D - MinY3D))
            Dim cx = (MinX3D + MaxX3D) / 2, cy = (MinY3D + MaxY3D) / 2
            Dim hx = Math.Max(finX, 1) / FattScreen3D / 2, hy = Math.Max(finY, 1) / FattScreen3D / 2
            MinX3D = cx - hx : MaxX3D = cx + hx
            MinY3D = cy - hy : MaxY3D = cy + hy
        End Sub

        Public Function RealToScreenX3D(ByVal x As Double) As Single
            Return CSng((x - MinX3D) * FattScreen3D)
        End Function

        Public Function RealToScreenY3D(ByVal y As Double) As Single
            Return CSng((MaxY3D - y) * FattScreen3D)
        End Function

        Public Function ScreenToRealX3D(ByVal sx As Single) As Double
            Return MinX3D + sx / FattScreen3D
        End Function

        Public Function ScreenToRealY3D(ByVal sy As Single) As Double
            Return MaxY3D - sy / FattScreen3D
        End Function

    End Class

End Namespace

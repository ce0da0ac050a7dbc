Namespace CubeOfficeAppCore

    ''' <summary>
    ''' World-to-screen transform of the plan view. The viewport (vwp*) is the world window shown in a panel of
    ''' vwpFinX x vwpFinY pixels, FattScreen pixels per unit, Y up; dwg* are the drawing extents (zoom all).
    ''' </summary>
    Partial Public Class CalcR2S2D

        ''' <summary>
        ''' This many pixels are taken off the panel size only when fitting the drawing extents.
        ''' </summary>
        Private Const Margine As Double = 10

        ''' <summary>
        ''' Until the first call to FattoreScalaPixel, both rectangles are 20 units wide around the
        ''' origin, the panel is 100 × 100 and the scale is 1.
        ''' </summary>
        Public dwgMinX As Double = -10, dwgMinY As Double = -10, dwgMaxX As Double = 10, dwgMaxY As Double = 10
        Public vwpMinX As Double = -10, vwpMinY As Double = -10, vwpMaxX As Double = 10, vwpMaxY As Double = 10
        Public vwpFinX As Integer = 100, vwpFinY As Integer = 100
        Public FattScreen As Double = 1

        ''' <summary>
        ''' Each axis is sorted, so the corners may come in any order.
        ''' </summary>
        Public Sub SetDwgRealBounds(ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double)
            dwgMinX = Math.Min(minX, maxX) : dwgMaxX = Math.Max(minX, maxX)
            dwgMinY = Math.Min(minY, maxY) : dwgMaxY = Math.Max(minY, maxY)
        End Sub

        ''' <summary>
        ''' Unlike SetDwgRealBounds, these setters do not sort; the caller must keep min ≤ max.
        ''' </summary>
        Public Sub SetDwgMinXY(ByVal x As Double, ByVal y As Double)
            dwgMinX = x : dwgMinY = y
        End Sub

        Public Sub SetDwgMaxXY(ByVal x As Double, ByVal y As Double)
            dwgMaxX = x : dwgMaxY = y
        End Sub

        ''' <summary>
        ''' Grows the extents to take in the point, without ever shrinking them.
        ''' </summary>
        Public Sub IncludeInDwgBounds(ByVal x As Double, ByVal y As Double)
            If x < dwgMinX Then dwgMinX = x
            If x > dwgMaxX Then dwgMaxX = x
            If y < dwgMinY Then dwgMinY = y
            If y > dwgMaxY Then dwgMaxY = y
        End Sub

        Public Sub SetViewportBounds(ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double)
            vwpMinX = Math.Min(minX, maxX) : vwpMaxX = Math.Max(minX, maxX)
            vwpMinY = Math.Min(minY, maxY) : vwpMaxY = Math.Max(minY, maxY)
        End Sub

        ''' <summary>
        ''' Points on the edge count as inside.
        ''' </summary>
        Public Function IsInVwpBounds(ByVal x As Double, ByVal y As Double) As Boolean
            Return x >= vwpMinX AndAlso x <= vwpMaxX AndAlso y >= vwpMinY AndAlso y <= vwpMaxY
        End Function

        Public Sub IncludeInVwpBounds(ByVal x As Double, ByVal y As Double)
            If x < vwpMinX Then vwpMinX = x
            If x > vwpMaxX Then vwpMaxX = x
            If y < vwpMinY Then vwpMinY = y
            If y > vwpMaxY Then vwpMaxY = y
        End Sub

        Public Function GetVwpMinX() As Double
            Return vwpMinX
        End Function
        Public Function GetVwpMaxX() As Double
            Return vwpMaxX
        End Function
        Public Function GetVwpMinY() As Double
            Return vwpMinY
        End Function
        Public Function GetVwpMaxY() As Double
            Return vwpMaxY
        End Function

        ''' <summary>
        ''' Scale for a panel of finX x finY pixels: the viewport fits the panel, or with keepViewport False the drawing
        ''' extents fit with a 10-pixel margin; centred, and the viewport then grows to the whole panel.
        ''' </summary>
        Public Sub FattoreScalaPixel(ByVal finX As Integer, ByVal finY As Integer, Optional ByVal keepViewport As Boolean = True)
            vwpFinX = finX : vwpFinY = finY
            Dim minX = vwpMinX, minY = vwpMinY, maxX = vwpMaxX, maxY = vwpMaxY
            If Not keepViewport Then
                minX = dwgMinX : minY = dwgMinY : maxX = dwgMaxX : maxY = dwgMaxY
            End If
            ' A zero width becomes 1 unit around the same centre, so the division below stays
            ' finite.
            If maxX - minX <= 0 Then minX -= 0.5 : maxX += 0.5
            If maxY - minY <= 0 Then minY -= 0.5 : maxY += 0.5
            Dim m As Double = If(keepViewport, 0, Margine)
            ' At least 1 pixel is kept, so a very small panel still gives a positive scale.
            Dim fx As Double = Math.Max(finX - m, 1) / (maxX - minX)
            Dim fy As Double = Math.Max(finY - m, 1) / (maxY - minY)
            ' The smaller scale makes both axes fit. Example: viewport -10..10 on both axes in a
            ' 200 × 100 panel gives fx = 10 and fy = 5, so FattScreen = 5.
            FattScreen = Math.Min(fx, fy)
            Dim cx = (minX + maxX) / 2, cy = (minY + maxY) / 2
            ' The half-sizes use the whole panel without the margin, so the viewport fills it. In
            ' the example, hx = 200 / 5 / 2 = 20 and hy = 10, which gives a viewport of -20..20 by
            ' -10..10.
            Dim hx = Math.Max(finX, 1) / FattScreen / 2, hy = Math.Max(finY, 1) / FattScreen / 2
            vwpMinX = cx - hx : vwpMaxX = cx + hx
            vwpMinY = cy - hy : vwpMaxY = cy + hy
        End Sub

        ''' <summary>
        ''' Refits to the panel size from the last call.
        ''' </summary>
        Public Sub FattoreScalaPixel(ByVal keepViewport As Boolean)
            FattoreScalaPixel(vwpFinX, vwpFinY, keepViewport)
        End Sub

        Public Function RealToScreenX(ByVal x As Double) As Single
            Return CSng((x - vwpMinX) * FattScreen)
        End Function

        Public Function RealToScreenY(ByVal y As Double) As Single
            ' Y is flipped because screen rows grow downwards. In the example, RealToScreenY(10) =
            ' 0 and RealToScreenY(-10) = 100.
            Return CSng((vwpMaxY - y) * FattScreen)
        End Function

        Public Function ScreenToRealX(ByVal sx As Single) As Double
            ' These are the exact inverses of the RealToScreen mappings, using the same viewport
            ' and scale.
            Return vwpMinX + sx / FattScreen
        End Function

        Public Function ScreenToRealY(ByVal sy As Single) As Double
            Return vwpMaxY - sy / FattScreen
        End Function

    End Class

End Namespace

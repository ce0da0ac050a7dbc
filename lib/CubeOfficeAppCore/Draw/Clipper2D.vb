Namespace CubeNativeUtils

    ''' <summary>Cohen-Sutherland clipping of segments to a rectangle (screen pixels).</summary>
    Public Class Clipper2D

        Private xMin As Double, yMin As Double, xMax As Double, yMax As Double

        ''' <summary>
        ''' Must run before ClipLine or IsLineVisible, because Codice reads these four fields.
        ''' </summary>
        Public Sub SetClipBounds(ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double)
            xMin = minX : yMin = minY : xMax = maxX : yMax = maxY
        End Sub

        ''' <summary>
        ''' Outcode of a point: bit 1 left of xMin, 2 right of xMax, 4 below yMin, 8 above yMax, and
        ''' 0 inside. Points on an edge count as inside because the tests are strict. Each axis sets
        ''' at most one bit.
        ''' </summary>
        Private Function Codice(ByVal x As Double, ByVal y As Double) As Integer
            Dim c As Integer = 0
            If x < xMin Then c = c Or 1 Else If x > xMax Then c = c Or 2
            If y < yMin Then c = c Or 4 Else If y > yMax Then c = c Or 8
            Return c
        End Function

        ''' <summary>Clips the segment in place; False when it lies wholly outside.</summary>
        Public Function ClipLine(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Boolean
            ' Each pass moves one outside endpoint onto an edge and recomputes its code. On a
            ' False return, x1..y2 may already hold an endpoint moved by an earlier pass.
            Dim c1 As Integer = Codice(x1, y1), c2 As Integer = Codice(x2, y2)
            Do
                ' Both ends are inside, so the segment is kept as it now stands.
                If (c1 Or c2) = 0 Then Return True
                ' Both ends are outside on the same side, so no part of the segment can reach the
                ' rectangle.
                If (c1 And c2) <> 0 Then Return False
                ' The first endpoint is moved while it is outside, then the second.
                Dim c As Integer = If(c1 <> 0, c1, c2)
                Dim x, y As Double
                ' The divisor y2 - y1 cannot be zero here. If both ends had the same y, both would
                ' carry bit 8 and the test above would already have returned False. The same holds
                ' for bits 4, 2 and 1.
                If (c And 8) <> 0 Then
                    x = x1 + (x2 - x1) * (yMax - y1) / (y2 - y1) : y = yMax
                ElseIf (c And 4) <> 0 Then
                    x = x1 + (x2 - x1) * (yMin - y1) / (y2 - y1) : y = yMin
                ElseIf (c And 2) <> 0 Then
                    y = y1 + (y2 - y1) * (xMax - x1) / (x2 - x1) : x = xMax
                Else
                    y = y1 + (y2 - y1) * (xMin - x1) / (x2 - x1) : x = xMin
                End If
                ' Example with bounds (0,0)-(10,10) and segment (-5,5)-(5,5): c1 is 1, the xMin
                ' branch gives (0,5), c1 becomes 0, and the next pass returns True with
                ' (0,5)-(5,5).
                If c = c1 Then
                    x1 = x : y1 = y : c1 = Codice(x1, y1)
                Else
                    x2 = x : y2 = y : c2 = Codice(x2, y2)
                End If
            Loop
        End Function

        ''' <summary>
        ''' Works on Double copies and writes them back only when the segment is visible, so a False
        ''' leaves the caller's Singles untouched.
        ''' </summary>
        Public Function ClipLine(ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single) As Boolean
            Dim a As Double = x1, b As Double = y1, c As Double = x2, d As Double = y2
            If Not ClipLine(a, b, c, d) Then Return False
            x1 = CSng(a) : y1 = CSng(b) : x2 = CSng(c) : y2 = CSng(d)
            Return True
        End Function

        ''' <summary>
        ''' The arguments are ByVal, so the clipped coordinates stay local and only the visibility
        ''' answer reaches the caller.
        ''' </summary>
        Public Function IsLineVisible(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Boolean
            Return ClipLine(x1, y1, x2, y2)
        End Function

    End Class

End Namespace

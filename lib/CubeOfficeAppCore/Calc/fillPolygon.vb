Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The fill lines of a hatch: parallel lines clipped to the polygon (even-odd rule, so inner rings
    ''' stay empty). angle_pattern in degrees turns the pattern, scale_pattern multiplies its spacing.
    ''' Patterns by number: 1 lines, 2 square grid, 3 diagonal grid, 4 dense lines, 5 lines spaced
    ''' twice as wide; higher numbers repeat them.
    ''' </summary>
    Public Class fillPolygon

        Public angle_pattern As Double
        Public scale_pattern As Double = 1

        ' (angle added to angle_pattern, spacing) of each family of lines
        Private Shared ReadOnly Motivi As Double()() = {
            New Double() {0, 1},
            New Double() {0, 1, 90, 1},
            New Double() {45, 1, 135, 1},
            New Double() {0, 0.5},
            New Double() {0, 2}}

        ''' <summary>Fills hatch with the lines of pattern tipo inside the ring x(1..n), y(1..n); z is the
        ''' hatch's elevation, which the plan lines don't keep.</summary>
        Public Sub fill_polygon(ByVal tipo As Integer, ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByVal z As Double, ByVal hatch As CubeDoc.Types.HatchData)
            hatch.lines.Clear()
            If n < 3 OrElse tipo <= 0 Then Return
            Dim scala = If(scale_pattern > 0, scale_pattern, 1)
            Dim motivo = Motivi((tipo - 1) Mod Motivi.Length)
            For f = 0 To motivo.Length - 1 Step 2
                Riempi(x, y, n, (angle_pattern + motivo(f)) * Math.PI / 180, motivo(f + 1) * scala, hatch)
            Next
        End Sub

        Private Shared Sub Riempi(x() As Double, y() As Double, n As Integer, ang As Double, passo As Double, hatch As CubeDoc.Types.HatchData)
            Dim c = Math.Cos(ang), s = Math.Sin(ang)
            ' u along the lines, v across them
            Dim u(n), v(n) As Double
            For i = 1 To n
                u(i) = x(i) * c + y(i) * s
                v(i) = -x(i) * s + y(i) * c
            Next
            Dim vMin = v.Skip(1).Min(), vMax = v.Skip(1).Max()
            If (vMax - vMin) / passo > 100000 Then Return
            For k = CLng(Math.Floor(vMin / passo + 0.000000001)) + 1 To CLng(Math.Ceiling(vMax / passo - 0.000000001)) - 1
                Dim linea = k * passo
                Dim tagli As New List(Of Double)
                For i = 1 To n
                    Dim j = If(i = n, 1, i + 1)
                    If (v(i) > linea) <> (v(j) > linea) Then tagli.Add(u(i) + (linea - v(i)) / (v(j) - v(i)) * (u(j) - u(i)))
                Next
                tagli.Sort()
                For t = 0 To tagli.Count - 2 Step 2
                    hatch.lines.Add(New CubeDoc.Types.HatchLine With {
                        .x1 = tagli(t) * c - linea * s, .y1 = tagli(t) * s + linea * c,
                        .x2 = tagli(t + 1) * c - linea * s, .y2 = tagli(t + 1) * s + linea * c})
                Next
            Next
        End Sub

    End Class

End Namespace

Imports System.Math
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Hatch lines of a polygon for HatchEntity.hatchData: pattern 1 parallel lines, 2 crossed lines, higher odd/even
    ''' patterns the same with the spacing widened by the pattern number. angle_pattern in degrees, scale_pattern the
    ''' spacing in drawing units.
    ''' </summary>
    Public Class fillPolygon

        Public angle_pattern As Double
        Public scale_pattern As Double = 1

        Public Sub fill_polygon(ByVal pattern As Integer, ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByVal z As Double, ByVal dati As HatchData)
            dati.lines.Clear()
            If pattern <= 0 OrElse n < 3 Then Return
            Dim passo As Double = If(scale_pattern > 0, scale_pattern, 1) * ((pattern + 1) \ 2)
            Dim ang As Double = angle_pattern * PI / 180
            LineeParallele(x, y, n, ang, passo, dati)
            If pattern Mod 2 = 0 Then LineeParallele(x, y, n, ang + PI / 2, passo, dati)
        End Sub

        ''' <summary>Lines at angle ang every passo, cut by the polygon (even-odd rule), vertices 1..n.</summary>
        Private Shared Sub LineeParallele(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer, ByVal ang As Double, ByVal passo As Double, ByVal dati As HatchData)
            Dim ca As Double = Cos(ang), sa As Double = Sin(ang)
            Dim u(n), v(n) As Double
            For i As Integer = 1 To n
                u(i) = x(i) * ca + y(i) * sa
                v(i) = -x(i) * sa + y(i) * ca
            Next
            Dim vMin As Double = v.Skip(1).Min(), vMax As Double = v.Skip(1).Max()
            Dim riga As Double = Ceiling(vMin / passo) * passo
            While riga <= vMax
                Dim tagli As New List(Of Double)
                For i As Integer = 1 To n
                    Dim j As Integer = If(i = n, 1, i + 1)
                    If (v(i) <= riga AndAlso v(j) > riga) OrElse (v(j) <= riga AndAlso v(i) > riga) Then
                        tagli.Add(u(i) + (riga - v(i)) * (u(j) - u(i)) / (v(j) - v(i)))
                    End If
                Next
                tagli.Sort()
                For k As Integer = 0 To tagli.Count - 2 Step 2
                    Dim l As New HatchLine
                    l.x1 = tagli(k) * ca - riga * sa : l.y1 = tagli(k) * sa + riga * ca
                    l.x2 = tagli(k + 1) * ca - riga * sa : l.y2 = tagli(k + 1) * sa + riga * ca
                    dati.lines.Add(l)
                Next
                riga += passo
            End While
        End Sub

    End Class

End Namespace

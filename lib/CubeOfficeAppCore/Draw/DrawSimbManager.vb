Imports System.Math

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The built-in survey point symbols (1 to 15) as strokes in the symbol's own frame: X to the right of the rotation
    ''' direction, Y along it, in units of DimSimb. Codes above 100 are the point's own VertSimb segments.
    ''' </summary>
    Public Class DrawSimbManager

        ''' <summary>
        ''' Shared by all instances; Simbolo builds it on first use and LoadSimboli rebuilds it.
        ''' </summary>
        Private Shared mSimboli As Dictionary(Of Integer, List(Of PointF()))

        Public Sub LoadSimboli()
            mSimboli = CreaSimboli()
        End Sub

        Friend Shared Function Simbolo(ByVal codice As Integer) As List(Of PointF())
            ' The table is built lazily, so Simbolo works even if LoadSimboli was never called.
            If mSimboli Is Nothing Then mSimboli = CreaSimboli()
            Dim s As List(Of PointF()) = Nothing
            ' A code with no entry leaves s as Nothing. The stored list itself is returned, so
            ' callers must only read it.
            mSimboli.TryGetValue(codice, s)
            Return s
        End Function

        Private Shared Function Polare(ByVal r As Double, ByVal ang As Double) As PointF
            ' The angle is measured from +Y towards +X: r 0.5 at angle 0 gives (0, 0.5) and at π/2
            ' gives (0.5, 0). A negative r gives the opposite point.
            Return New PointF(CSng(r * Sin(ang)), CSng(r * Cos(ang)))
        End Function

        Private Shared Function Cerchio(ByVal r As Double) As PointF()
            ' 101 points, the last equal to the first, which closes the circle.
            Dim p(100) As PointF
            For c As Integer = 0 To 100
                p(c) = Polare(r, 2 * PI / 100 * c)
            Next
            Return p
        End Function

        Private Shared Function Poligono(ByVal r As Double, ByVal lati As Integer, ByVal ang0 As Double) As PointF()
            ' lati + 1 points, the last one closing the polygon; ang0 places the first vertex.
            Dim p(lati) As PointF
            For c As Integer = 0 To lati
                p(c) = Polare(r, ang0 + 2 * PI / lati * c)
            Next
            Return p
        End Function

        Private Shared Function CroceTratti(ByVal r As Double, ByVal ang0 As Double) As PointF()()
            ' Two diameters of length 2r, the first along direction ang0 and the second at right
            ' angles to it.
            Return {New PointF() {Polare(-r, ang0), Polare(r, ang0)}, New PointF() {Polare(-r, ang0 + PI / 2), Polare(r, ang0 + PI / 2)}}
        End Function

        Private Shared Function CreaSimboli() As Dictionary(Of Integer, List(Of PointF()))
            Dim d As New Dictionary(Of Integer, List(Of PointF()))
            ' A radius of 0.5·√2 at π/4 puts the corners at (±0.5, ±0.5), a unit square;
            ' quadratino is half that size. The triangle's first vertex points along +Y.
            Dim quadrato As PointF() = Poligono(0.5 * Sqrt(2), 4, PI / 4)
            Dim quadratino As PointF() = Poligono(0.25 * Sqrt(2), 4, PI / 4)
            Dim triangolo As PointF() = Poligono(0.5, 3, 0)
            Dim croce As PointF()() = CroceTratti(0.5, 0)
            Dim diagonali As PointF()() = CroceTratti(0.5, PI / 4)
            ' The two strokes are copied into a new list, so Add on d(5) and the others leaves
            ' d(1) alone; the point arrays themselves are shared among symbols.
            d(1) = New List(Of PointF())(croce)
            d(2) = New List(Of PointF()) From {Cerchio(0.5)}
            d(3) = New List(Of PointF()) From {triangolo}
            d(4) = New List(Of PointF()) From {quadrato}
            d(5) = New List(Of PointF())(croce) : d(5).Add(Cerchio(0.5))
            d(6) = New List(Of PointF())(croce) : d(6).Add(quadrato)
            d(7) = New List(Of PointF())(croce) : d(7).Add(triangolo)
            d(8) = New List(Of PointF())(croce) : d(8).AddRange(diagonali)
            d(9) = New List(Of PointF())(croce) : d(9).AddRange(diagonali) : d(9).Add(Cerchio(0.5))
            ' One self-crossing polyline through (−a,−a), (a,a), (a,−a) and (−a,a), where a =
            ' 0.5·sin(π/4).
            d(10) = New List(Of PointF()) From {New PointF() {Polare(-0.5, PI / 4), Polare(0.5, PI / 4), Polare(0.5, 3 * PI / 4), Polare(-0.5, 3 * PI / 4), Polare(-0.5, PI / 4)}}
            d(11) = New List(Of PointF())(croce) : d(11).Add(Cerchio(0.25))
            d(12) = New List(Of PointF())(croce) : d(12).Add(quadratino)
            d(13) = New List(Of PointF()) From {Cerchio(0.5), Cerchio(0.25)}
            d(14) = New List(Of PointF()) From {quadrato, quadratino}
            d(15) = New List(Of PointF()) From {triangolo, Poligono(0.25, 3, 0)}
            Return d
        End Function

    End Class

    ' The symbol table the program loaded at the start of a job (rito.FileRecentiModuli).
    Public Module LocalizeSimb
        ''' <summary>
        ''' Set through setSimbManager. Simbolo reads the shared table and does not go through this
        ''' field.
        ''' </summary>
        Public SimbManager As DrawSimbManager

        Public Sub setSimbManager(ByVal simb As DrawSimbManager)
            SimbManager = simb
        End Sub
    End Module

End Namespace

Namespace CubeOfficeAppCore

    Public Class ColoriMappeTerr

        ''' <summary>Fills the whole array with a linear ramp from (r1,g1,b1) to (r2,g2,b2).</summary>
        Public Shared Sub CreateGradateColors(ByRef colori() As Color, ByVal r1 As Integer, ByVal g1 As Integer, ByVal b1 As Integer,
                                              ByVal r2 As Integer, ByVal g2 As Integer, ByVal b2 As Integer)
            ' This is the upper bound, not the length: an empty array gives -1 and the loop does
            ' nothing.
            Dim n As Integer = colori.GetUpperBound(0)
            For i As Integer = 0 To n
                ' With one element n is 0, so that element gets the start colour. Example: 3
                ' elements with red going from 0 to 255 give f of 0, 0.5 and 1, and reds of 0, 128
                ' and 255 (CInt rounds halves to even).
                Dim f As Double = If(n = 0, 0, i / n)
                colori(i) = Color.FromArgb(CInt(r1 + (r2 - r1) * f), CInt(g1 + (g2 - g1) * f), CInt(b1 + (b2 - b1) * f))
            Next
        End Sub

    End Class

End Namespace

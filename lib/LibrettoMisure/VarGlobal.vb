Namespace LibrettoMisure

    ''' <summary>The normal system shared by the least-squares jobs: Uda·x = Udl.</summary>
    Public Module VarGlobal

        Public Uda(,) As Double
        Public Udl() As Double

        ''' <summary>
        ''' Solves the n×n system Uda·x = Udl by Gaussian elimination with partial pivoting; Udl
        ''' receives x and Uda is overwritten. False (Udl unchanged) when the matrix is singular: a pivot
        ''' at rounding level (1e-15) of the largest diagonal; the 7-parameter Molodensky system's scale
        ''' pivot is rightly near 1e-13 of it (metres against radians against a unitless scale).
        ''' </summary>
        Public Function CalcoloMatrice(n As Integer) As Boolean
            Dim a = CType(Uda.Clone(), Double(,)), b = CType(Udl.Clone(), Double())
            Dim scala = 0.0
            For i = 0 To n - 1
                scala = Math.Max(scala, Math.Abs(a(i, i)))
            Next
            For k = 0 To n - 1
                Dim p = k
                For i = k + 1 To n - 1
                    If Math.Abs(a(i, k)) > Math.Abs(a(p, k)) Then p = i
                Next
                If Math.Abs(a(p, k)) <= scala * 0.000000000000001 Then Return False
                If p <> k Then
                    For j = 0 To n - 1
                        Dim t = a(k, j) : a(k, j) = a(p, j) : a(p, j) = t
                    Next
                    Dim tb = b(k) : b(k) = b(p) : b(p) = tb
                End If
                For i = k + 1 To n - 1
                    Dim f = a(i, k) / a(k, k)
                    For j = k To n - 1
                        a(i, j) -= f * a(k, j)
                    Next
                    b(i) -= f * b(k)
                Next
            Next
            For k = n - 1 To 0 Step -1
                Dim s = b(k)
                For j = k + 1 To n - 1
                    s -= a(k, j) * b(j)
                Next
                b(k) = s / a(k, k)
            Next
            Uda = a
            Array.Copy(b, Udl, n)
            Return True
        End Function

    End Module

End Namespace

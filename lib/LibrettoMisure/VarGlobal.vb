Namespace LibrettoMisure

    ' The normal equations of the least-squares fits (Frm_Calcolo7Parametri): Uda is the normal
    ' matrix, Udl the known terms; CalcoloMatrice leaves the solution in Udl.
    Public Class VarGlobal

        Public Shared Uda(,) As Double
        Public Shared Udl() As Double

        ' Gauss-Jordan elimination with partial pivoting on the first n unknowns.
        Public Shared Sub CalcoloMatrice(ByVal n As Integer)
            Dim a(,) As Double = CType(Uda.Clone(), Double(,))
            For k As Integer = 0 To n - 1
                Dim p As Integer = k
                For r As Integer = k + 1 To n - 1
                    If Math.Abs(a(r, k)) > Math.Abs(a(p, k)) Then p = r
                Next
                If p <> k Then
                    For c As Integer = 0 To n - 1
                        Dim t As Double = a(k, c) : a(k, c) = a(p, c) : a(p, c) = t
                    Next
                    Dim tl As Double = Udl(k) : Udl(k) = Udl(p) : Udl(p) = tl
                End If
                For r As Integer = 0 To n - 1
                    If r <> k Then
                        Dim f As Double = a(r, k) / a(k, k)
                        For c As Integer = k To n - 1
                            a(r, c) -= f * a(k, c)
                        Next
                        Udl(r) -= f * Udl(k)
                    End If
                Next
            Next
            For k As Integer = 0 To n - 1
                Udl(k) /= a(k, k)
            Next
        End Sub

    End Class

End Namespace

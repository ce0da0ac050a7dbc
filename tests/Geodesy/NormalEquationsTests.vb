Imports Xunit
Imports LibrettoMisure

Public Class NormalEquationsTests

    ' A zero first pivot needs a row swap.
    <Fact>
    Public Sub CalcoloMatriceLeavesSolutionInUdl()
        ' The exact solution is (1, 2, 3); for example, the first row gives 0·1 + 2·2 + 1·3 = 7,
        ' and CalcoloMatrice overwrites Udl with it.
        VarGlobal.Uda = New Double(,) {{0, 2, 1}, {1, 1, 1}, {2, 1, 0}}
        VarGlobal.Udl = New Double() {7, 6, 4}
        VarGlobal.CalcoloMatrice(3)
        For i As Integer = 0 To 2
            Assert.Equal(i + 1.0, VarGlobal.Udl(i), 9)
        Next
    End Sub

End Class

Namespace AppSharedCS

    ''' <summary>Radians and grads (400 to the full turn).</summary>
    Public Class AngleUtils

        Public Shared Function GRD2RAD(ByVal grd As Double) As Double
            ' 200 grads equal pi radians, so 100 grads give pi/2.
            Return grd * Math.PI / 200.0
        End Function

        Public Shared Function RAD2GRD(ByVal rad As Double) As Double
            ' Inverse of GRD2RAD: pi radians give 200 grads.
            Return rad * 200.0 / Math.PI
        End Function

    End Class

End Namespace

' Stand-in for the report generator CubeReports (Frm_PolishReport, the dynamic job report of the
' "polrap" command). Not available in this build.
Namespace CubeReports

    Public Class Frm_PolishReport
        Inherits CubeStubs.StandInForm

        Public Sub New(ByVal documento As CubeDoc.CubeDocument)
            MyBase.New("Report")
        End Sub
    End Class

End Namespace

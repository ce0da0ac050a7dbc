' Stand-in for the internet-map library MappeInternet: frm_mappe downloads a web map image around a
' point for use as a raster, and globalVariables_MappeInternet takes the module globals. No map
' service is reached in this build: the dialog returns no image file.
Namespace MappeInternet

    Public Class globalVariables_MappeInternet
        Public Shared ReadOnly globalVariables As New CubeStubs.ExternalValues
    End Class

    Public Class frm_mappe
        Inherits CubeStubs.StandInForm

        Public ThoposTempDir As String
        Public CenterLat As Double
        Public CenterLong As Double
        Public FileRas As String
        Public FactImgX As Double
        Public FactImgY As Double

        Public Sub New()
            MyBase.New("Mappe internet")
        End Sub

    End Class

End Namespace

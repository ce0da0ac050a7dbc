' Stand-in for LibrettoMisure.frm_SimpleSerialDownload, which downloads a level's readings from the
' serial port into a file. No serial instrument is reachable here.
Namespace LibrettoMisure

    Public Class frm_SimpleSerialDownload
        Inherits CubeStubs.StandInForm

        Public Class SimpleDownloadParams
            Public windowTitle As String
            Public eofMarker1 As String
            Public eofMarker2 As String
            Public saveDlgFilter As String
        End Class

        Public Sub New(ByVal params As SimpleDownloadParams)
            MyBase.New(params.windowTitle)
        End Sub

    End Class

End Namespace

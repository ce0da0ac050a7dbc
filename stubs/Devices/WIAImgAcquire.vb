' Stand-in for CubeOfficeAppCore.WIAImgAcquire, which takes an image from a scanner or camera
' through Windows Image Acquisition. No such device is reachable here: nothing is acquired.
Namespace CubeOfficeAppCore

    Public Class WIAImgAcquire

        Public Shared Function ImmagineDaPeriferica(ByRef fileImmagine As String) As Boolean
            CubeStubs.NonDisponibile("Acquisizione immagine da periferica")
            Return False
        End Function

    End Class

End Namespace

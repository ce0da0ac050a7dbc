' Stand-in for CubeOfficeAppCore.cls_pregeo, which writes the drawing's contours as Pregeo contour
' records. Not available in this build: no record is written, and rito.PregeoContorni says no contour was made.
Namespace CubeOfficeAppCore

    Public Class cls_pregeo
        Public Sub CreaContorniPregeo(ByRef contorni As String)
            CubeStubs.NonDisponibile("Contorni Pregeo")
        End Sub
    End Class

End Namespace

' Stand-in for the Pregeo 10.60 library Pregeo1060: the job import and booklet archive of an
' installed Pregeo (PregeoCls), the PF monograph from the web, the web forms (measured-distance
' archive frmMisurateWeb, cadastre portal frm_sister, PDF signing frm_firma), the EMP map-extract
' preview frmAnteEDM, and the module globals. None is available in this build.
Namespace Pregeo1060

    Public Class globalVariables_Pregeo1060
        Public Shared ReadOnly globalVariables As New CubeStubs.ExternalValues
    End Class

    Public Class PregeoCls
        Implements IDisposable

        Public ThoposDirTemp As String
        Public ThoposDirRes As String
        Public CartellaPregeo As String

        Public Sub ImportaLavoroPregeo(ByVal archivio As String, ByVal fileLavoro As String, ByVal fileRisultato As String)
            CubeStubs.NonDisponibile("Importazione lavoro Pregeo")
        End Sub

        Public Sub GestioneLibretti(ByVal archivio As String)
            CubeStubs.NonDisponibile("Archivio libretti Pregeo")
        End Sub

        Public Sub MonografiaWEB(ByVal nomePF As String, ByVal indirizzoWeb As String)
            CubeStubs.NonDisponibile("Monografia punto fiduciale")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class frmMisurateWeb
        Inherits CubeStubs.StandInForm

        Public ThoposTempDir As String
        Public ThoposResDir As String

        Public Sub New()
            MyBase.New("Archivio misurate")
        End Sub
    End Class

    Public Class frm_sister
        Inherits CubeStubs.StandInForm

        Public SisterURL As String

        Public Sub New()
            MyBase.New("Sister")
        End Sub
    End Class

    Public Class frm_firma
        Inherits CubeStubs.StandInForm

        Public Sub New()
            MyBase.New("Firma digitale PDF")
        End Sub
    End Class

    Public Class frmAnteEDM
        Inherits CubeStubs.StandInForm

        Public FileEMP As String

        Public Sub New()
            MyBase.New("Estratto di mappa EMP")
        End Sub
    End Class

End Namespace

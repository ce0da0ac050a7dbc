' Stand-in for the points-archive library ArchPunti: the archive of survey points (frm_arch), the
' cadastral TAF archive lookup (GestArch), the utility files loader (frmImportUtility) and the
' module globals. No archive exists in this build: the archive dialog exports no file and finds
' no point, and the lookup finds nothing. frmImpFileTesto, the choice of a text file to import, is
' small enough to be real (lib/ArchPunti/frmImpFileTesto.vb).
Imports CubeStubs

Namespace ArchPunti

    Public Class ArchPuntiNew
        ' Where the archive dialog is opened from.
        Public Enum enAPMode As Short
            ArchModeCAD2D = 1
        End Enum
    End Class

    Public Class globalVariables_ArchPunti
        Public Shared ReadOnly globalVariables As New ExternalValues
    End Class

    Public Class AppReferences
        Public Shared appsettings As System.Configuration.ApplicationSettingsBase
    End Class

    Public Class frm_arch
        Inherits StandInForm

        Public ThpResDir As String
        Public ThpTempDir As String
        Public FileEsp As String
        Public Flag As Short
        Public TabletMode As Boolean
        Public cpX As Double
        Public cpY As Double
        Public cpZ As Double
        Public NomePuntoCerca As String

        Public Sub New()
            MyBase.New("Archivio punti")
        End Sub
    End Class

    Public Class frmImportUtility
        Inherits StandInForm

        Public CosaCopia As String

        Public Sub New()
            MyBase.New("Caricamento utilità")
        End Sub
    End Class

    Public Class GestArch
        Public ThpResDir As String

        Public Function RicavaCoordPunto(ByVal nomeCompleto As String, ByVal nomePunto As String, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef protocollo As String) As Boolean
            NonDisponibile("Archivio TAF")
            Return False
        End Function
    End Class

End Namespace

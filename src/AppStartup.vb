' Connects this application to the shared startup base class. It passes the project settings to
' that class and routes language lookups to the local helpers. InitApp then publishes those
' settings to the shared reference holders.
Imports AppShared
Imports CubeOfficeAppCore
Imports ActivationCube

Class AppStartup
    Inherits AppStartupClass

    Public Sub New()
        MyBase.New(My.Settings)
    End Sub

    Public Overrides Function GetModuleID() As Integer
        Return 0
    End Function

    Public Shared Function GetRegistrationIsMandatory() As Boolean
        Return False
    End Function

    Public Overrides Function GetLanguageSettings() As LanguageSettingsClass
        Return LanguageSettings.GetLanguageSettings()
    End Function

    Public Overrides Sub SelectLanguage(ByVal langID As LanguageIDs.LanguageID)
        MsgLoaderImp.SelectLanguage(langID)
    End Sub

    Public Overrides Function InitApp() As Boolean
        ' Or does not short-circuit, so both checks are evaluated. If either fails, the process
        ' exits with code -1 before any shared reference is set.
        If MyBase.InitApp() = False Or AppIDHasBeenInitialized = False Then
            Environment.Exit(-1)
            Return False
        End If
        AppReferences.CubePrj_VersionNumber = 1009
        AppReferences.AppSettings = My.Settings
        ArchPunti.AppReferences.appsettings = My.Settings
#If Not DEBUG Then
        ' This check exists only in release builds. When running as the manager module,
        ' initialization fails if the protection check returns nonzero.
        If CubeDoc.ModuleAppID.isCubeManager Then
            CubeMgrProt.ProtInit()
            If CubeMgrProt.CheckProtCubeManager(False) <> 0 Then
                Return False
            End If
        End If
#End If
        Return True
    End Function
End Class

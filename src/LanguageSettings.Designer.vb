Imports AppShared
Imports CubeOfficeAppCore

Module LanguageSettings

    Private mLS As LanguageSettingsClass = Nothing

#Region "Language Settings"
    Private Sub Init()
        Dim inifile As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\ObsatoSrl\Obsato.ini"
        Dim keyprefix As String = ProgramUpdater.obsatoSrlIniKeyPrefix()
        Dim versionmajor As Integer = VersionCheck.getVersionMajor
        mLS = New LanguageSettingsClass(inifile, keyprefix, versionmajor)

        LanguageSettingsClass.SetGlobalLanguageSettings(mLS)
    End Sub

    Public Function GetLanguageSettings() As LanguageSettingsClass
        If IsNothing(mLS) Then Init()
        Return mLS
    End Function

    Function GetActiveLanguageID() As LanguageIDs.LanguageID
        Return GetLanguageSettings().GetActiveLanguageID()
    End Function

    Sub writeOnFileLang(ByVal lang As LanguageIDs.LanguageID)
        GetLanguageSettings().WriteOnFileLang(lang)
    End Sub
#End Region

End Module

Imports System.Configuration

Namespace CubeOfficeAppCore

    ' The start of the program: the product's names and keys, the language, and the one-time init.
    ' The program derives AppStartup from it (module id, language settings).
    Public MustInherit Class AppStartupClass

        Private Shared mAppID As Integer = -1
        Public Shared AppIsQuitting As Boolean

        Protected ReadOnly Settings As ApplicationSettingsBase

        Public Sub New(ByVal settings As ApplicationSettingsBase)
            Me.Settings = settings
        End Sub

        ' rito names the edition at load (catalogue text).
        Public Shared NomeProdotto As String = Application.ProductName

        ' Project files; their templates; the copy kept of a project when it is opened.
        Public Shared ReadOnly Property fileExtens As String = "thp"
        Public Shared ReadOnly Property templateExtens As String = "tht"
        Public Shared ReadOnly Property backupExtens As String = "bak"

        ' Keys of GetSetting/SaveSetting: the product's, and the product's for this major version.
        Public Shared ReadOnly Property ChiaveRegistro As String
            Get
                Return NomeProdotto
            End Get
        End Property

        Public Shared ReadOnly Property ChiaveRegistroN As String
            Get
                Return NomeProdotto & " " & VersionCheck.getVersionMajor()
            End Get
        End Property

        Public Shared Function HasAppIDBeenInitialized() As Boolean
            Return mAppID >= 0
        End Function

        Protected ReadOnly Property AppIDHasBeenInitialized As Boolean
            Get
                Return HasAppIDBeenInitialized()
            End Get
        End Property

        Public MustOverride Function GetModuleID() As Integer
        Public MustOverride Function GetLanguageSettings() As AppShared.LanguageSettingsClass
        Public MustOverride Sub SelectLanguage(ByVal langID As AppShared.LanguageIDs.LanguageID)

        ' Once per process: records the module, publishes this start for the libraries and loads the
        ' language the user chose.
        Public Overridable Function InitApp() As Boolean
            If HasAppIDBeenInitialized() Then Return True
            mAppID = GetModuleID()
            AppReferences.AppStartup = Me
            SelectLanguage(GetLanguageSettings().GetActiveLanguageID())
            Return True
        End Function

    End Class

    ' What the program hands to the libraries at start.
    Public Class AppReferences
        Public Shared AppStartup As AppStartupClass
        Public Shared AppSettings As ApplicationSettingsBase
        Public Shared RitoIntf As RitoInterfaceDef
        ' Version of the project file format the program writes.
        Public Shared CubePrj_VersionNumber As Integer
    End Class

    Public Class VersionCheck

        Private Shared Function Versione() As Version
            Dim a As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), GetType(VersionCheck).Assembly)
            Return a.GetName().Version
        End Function

        Public Shared Function getVersionMajor() As Integer
            Return Versione().Major
        End Function

        Public Shared Function getVersion() As String
            Return Versione().ToString(3)
        End Function

    End Class

    ' Looking for updates needs the maker's web site: this build makes no network connection, and says so
    ' when the user asks.
    Public Class ProgramUpdater

        Private ReadOnly mVersionMajor As Integer

        Public Sub New(ByVal versionMajor As Integer)
            mVersionMajor = versionMajor
        End Sub

        ' Prefix of this program's keys in the ini file shared by the maker's programs.
        Public Shared Function obsatoSrlIniKeyPrefix() As String
            Return AppStartupClass.NomeProdotto & "_"
        End Function

        Public Sub CheckForUpdates(ByVal silenzioso As Boolean)
            If silenzioso Then Return
            MessageBox.Show(String.Format(MsgLoaderImp.GetMsg(69010), mVersionMajor), MsgLoaderImp.GetMsg(1577), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

    End Class

    Public Enum FBWndUserActionEventId
        uaeidFormCreated
        uaeidCloseForm
        uaeidFormClosed
    End Enum

    Public Enum TBWndUserActionEventId
        uaeidFormCreated
        uaeidCloseForm
        uaeidFormClosed
    End Enum

End Namespace

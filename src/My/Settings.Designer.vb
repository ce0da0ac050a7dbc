Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AcadVer() As Integer
            Get
                Return CType(Me("AcadVer"),Integer)
            End Get
            Set
                Me("AcadVer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AggWebAuto() As Boolean
            Get
                Return CType(Me("AggWebAuto"),Boolean)
            End Get
            Set
                Me("AggWebAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CartellaLavoroAttuale() As String
            Get
                Return CType(Me("CartellaLavoroAttuale"),String)
            End Get
            Set
                Me("CartellaLavoroAttuale") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CodificaAttiva() As Integer
            Get
                Return CType(Me("CodificaAttiva"),Integer)
            End Get
            Set
                Me("CodificaAttiva") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property ColoreAssi() As Short
            Get
                Return CType(Me("ColoreAssi"),Short)
            End Get
            Set
                Me("ColoreAssi") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property ColoreEllisse() As Short
            Get
                Return CType(Me("ColoreEllisse"),Short)
            End Get
            Set
                Me("ColoreEllisse") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property DimCursore() As Short
            Get
                Return CType(Me("DimCursore"),Short)
            End Get
            Set
                Me("DimCursore") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8")>  _
        Public Property DimFontGrid() As Single
            Get
                Return CType(Me("DimFontGrid"),Single)
            End Get
            Set
                Me("DimFontGrid") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9.75")>  _
        Public Property DimFontTB() As Single
            Get
                Return CType(Me("DimFontTB"),Single)
            End Get
            Set
                Me("DimFontTB") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property EllissiAttive() As String
            Get
                Return CType(Me("EllissiAttive"),String)
            End Get
            Set
                Me("EllissiAttive") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property FD_IntGPS() As Single
            Get
                Return CType(Me("FD_IntGPS"),Single)
            End Get
            Set
                Me("FD_IntGPS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property FScalaEll() As Double
            Get
                Return CType(Me("FScalaEll"),Double)
            End Get
            Set
                Me("FScalaEll") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("20")>  _
        Public Property FattZoom() As Short
            Get
                Return CType(Me("FattZoom"),Short)
            End Get
            Set
                Me("FattZoom") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property FtAll() As Short
            Get
                Return CType(Me("FtAll"),Short)
            End Get
            Set
                Me("FtAll") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property FtPassoX() As Single
            Get
                Return CType(Me("FtPassoX"),Single)
            End Get
            Set
                Me("FtPassoX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property GeorefFast() As Boolean
            Get
                Return CType(Me("GeorefFast"),Boolean)
            End Get
            Set
                Me("GeorefFast") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property H_AntRic() As Single
            Get
                Return CType(Me("H_AntRic"),Single)
            End Get
            Set
                Me("H_AntRic") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property InfoCursore() As Short
            Get
                Return CType(Me("InfoCursore"),Short)
            End Get
            Set
                Me("InfoCursore") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IntelliList() As Boolean
            Get
                Return CType(Me("IntelliList"),Boolean)
            End Get
            Set
                Me("IntelliList") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastPtoAux() As String
            Get
                Return CType(Me("LastPtoAux"),String)
            End Get
            Set
                Me("LastPtoAux") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastPtoMis() As String
            Get
                Return CType(Me("LastPtoMis"),String)
            End Get
            Set
                Me("LastPtoMis") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec1() As String
            Get
                Return CType(Me("LavRec1"),String)
            End Get
            Set
                Me("LavRec1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec2() As String
            Get
                Return CType(Me("LavRec2"),String)
            End Get
            Set
                Me("LavRec2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec3() As String
            Get
                Return CType(Me("LavRec3"),String)
            End Get
            Set
                Me("LavRec3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec4() As String
            Get
                Return CType(Me("LavRec4"),String)
            End Get
            Set
                Me("LavRec4") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec5() As String
            Get
                Return CType(Me("LavRec5"),String)
            End Get
            Set
                Me("LavRec5") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec6() As String
            Get
                Return CType(Me("LavRec6"),String)
            End Get
            Set
                Me("LavRec6") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec7() As String
            Get
                Return CType(Me("LavRec7"),String)
            End Get
            Set
                Me("LavRec7") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec8() As String
            Get
                Return CType(Me("LavRec8"),String)
            End Get
            Set
                Me("LavRec8") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec9() As String
            Get
                Return CType(Me("LavRec9"),String)
            End Get
            Set
                Me("LavRec9") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec10() As String
            Get
                Return CType(Me("LavRec10"),String)
            End Get
            Set
                Me("LavRec10") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec11() As String
            Get
                Return CType(Me("LavRec11"),String)
            End Get
            Set
                Me("LavRec11") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec12() As String
            Get
                Return CType(Me("LavRec12"),String)
            End Get
            Set
                Me("LavRec12") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec13() As String
            Get
                Return CType(Me("LavRec13"),String)
            End Get
            Set
                Me("LavRec13") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec14() As String
            Get
                Return CType(Me("LavRec14"),String)
            End Get
            Set
                Me("LavRec14") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LavRec15() As String
            Get
                Return CType(Me("LavRec15"),String)
            End Get
            Set
                Me("LavRec15") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ELLISSI")>  _
        Public Property LayerEll() As String
            Get
                Return CType(Me("LayerEll"),String)
            End Get
            Set
                Me("LayerEll") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Limiti3DCalc() As Boolean
            Get
                Return CType(Me("Limiti3DCalc"),Boolean)
            End Get
            Set
                Me("Limiti3DCalc") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegActivationCode() As String
            Get
                Return CType(Me("MgrRegActivationCode"),String)
            End Get
            Set
                Me("MgrRegActivationCode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegAddress() As String
            Get
                Return CType(Me("MgrRegAddress"),String)
            End Get
            Set
                Me("MgrRegAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegCity() As String
            Get
                Return CType(Me("MgrRegCity"),String)
            End Get
            Set
                Me("MgrRegCity") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegCountry() As String
            Get
                Return CType(Me("MgrRegCountry"),String)
            End Get
            Set
                Me("MgrRegCountry") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegEmail() As String
            Get
                Return CType(Me("MgrRegEmail"),String)
            End Get
            Set
                Me("MgrRegEmail") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegName() As String
            Get
                Return CType(Me("MgrRegName"),String)
            End Get
            Set
                Me("MgrRegName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegPhone() As String
            Get
                Return CType(Me("MgrRegPhone"),String)
            End Get
            Set
                Me("MgrRegPhone") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MgrRegPurchaseCode() As String
            Get
                Return CType(Me("MgrRegPurchaseCode"),String)
            End Get
            Set
                Me("MgrRegPurchaseCode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property MinAutosave() As Short
            Get
                Return CType(Me("MinAutosave"),Short)
            End Get
            Set
                Me("MinAutosave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Grads (g)")>  _
        Public Property RappresentazioneAngolare() As String
            Get
                Return CType(Me("RappresentazioneAngolare"),String)
            End Get
            Set
                Me("RappresentazioneAngolare") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Ras3D_ON() As Boolean
            Get
                Return CType(Me("Ras3D_ON"),Boolean)
            End Get
            Set
                Me("Ras3D_ON") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property SchemaLibGPS() As Boolean
            Get
                Return CType(Me("SchemaLibGPS"),Boolean)
            End Get
            Set
                Me("SchemaLibGPS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property SchemaLibPolare() As Boolean
            Get
                Return CType(Me("SchemaLibPolare"),Boolean)
            End Get
            Set
                Me("SchemaLibPolare") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property SchemaLibColoreGPS() As Short
            Get
                Return CType(Me("SchemaLibColoreGPS"),Short)
            End Get
            Set
                Me("SchemaLibColoreGPS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property SchemaLibColoreAvanti() As Short
            Get
                Return CType(Me("SchemaLibColoreAvanti"),Short)
            End Get
            Set
                Me("SchemaLibColoreAvanti") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property SchemaLibColoreOrientamento() As Short
            Get
                Return CType(Me("SchemaLibColoreOrientamento"),Short)
            End Get
            Set
                Me("SchemaLibColoreOrientamento") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property RasterQuality() As Integer
            Get
                Return CType(Me("RasterQuality"),Integer)
            End Get
            Set
                Me("RasterQuality") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ReleaseNotesAlreadyShown() As Boolean
            Get
                Return CType(Me("ReleaseNotesAlreadyShown"),Boolean)
            End Get
            Set
                Me("ReleaseNotesAlreadyShown") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("154")>  _
        Public Property RibbonHeight() As Integer
            Get
                Return CType(Me("RibbonHeight"),Integer)
            End Get
            Set
                Me("RibbonHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Maximized")>  _
        Public Property RitoState() As Global.System.Windows.Forms.FormWindowState
            Get
                Return CType(Me("RitoState"),Global.System.Windows.Forms.FormWindowState)
            End Get
            Set
                Me("RitoState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property SfondoGrafica() As Short
            Get
                Return CType(Me("SfondoGrafica"),Short)
            End Get
            Set
                Me("SfondoGrafica") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://sister.agenziaentrate.gov.it/Main/index.jsp")>  _
        Public Property SisterWWW() As String
            Get
                Return CType(Me("SisterWWW"),String)
            End Get
            Set
                Me("SisterWWW") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www1.agenziaentrate.gov.it/servizi/Monografie/risultato.php?")>  _
        Public Property StriPFWeb() As String
            Get
                Return CType(Me("StriPFWeb"),String)
            End Get
            Set
                Me("StriPFWeb") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property TabletMode() As Boolean
            Get
                Return CType(Me("TabletMode"),Boolean)
            End Get
            Set
                Me("TabletMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("mbar")>  _
        Public Property UniPress() As String
            Get
                Return CType(Me("UniPress"),String)
            End Get
            Set
                Me("UniPress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("°C")>  _
        Public Property UniTemp() As String
            Get
                Return CType(Me("UniTemp"),String)
            End Get
            Set
                Me("UniTemp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property UnitMisDist() As Double
            Get
                Return CType(Me("UnitMisDist"),Double)
            End Get
            Set
                Me("UnitMisDist") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property VPanorLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("VPanorLocation"),Global.System.Drawing.Point)
            End Get
            Set
                Me("VPanorLocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("300, 300")>  _
        Public Property VPanorSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("VPanorSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("VPanorSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ZoomRasON() As Boolean
            Get
                Return CType(Me("ZoomRasON"),Boolean)
            End Get
            Set
                Me("ZoomRasON") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property dec_ang() As Short
            Get
                Return CType(Me("dec_ang"),Short)
            End Get
            Set
                Me("dec_ang") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property dec_angSessag() As Short
            Get
                Return CType(Me("dec_angSessag"),Short)
            End Get
            Set
                Me("dec_angSessag") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property dec_coord() As Short
            Get
                Return CType(Me("dec_coord"),Short)
            End Get
            Set
                Me("dec_coord") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property dec_coordScreen() As Short
            Get
                Return CType(Me("dec_coordScreen"),Short)
            End Get
            Set
                Me("dec_coordScreen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property dec_mis() As Short
            Get
                Return CType(Me("dec_mis"),Short)
            End Get
            Set
                Me("dec_mis") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property dec_quota() As Short
            Get
                Return CType(Me("dec_quota"),Short)
            End Get
            Set
                Me("dec_quota") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property dec_quotaScreen() As Short
            Get
                Return CType(Me("dec_quotaScreen"),Short)
            End Get
            Set
                Me("dec_quotaScreen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property dec_scarti() As Short
            Get
                Return CType(Me("dec_scarti"),Short)
            End Get
            Set
                Me("dec_scarti") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("14")>  _
        Public Property dimSimbSnap() As Single
            Get
                Return CType(Me("dimSimbSnap"),Single)
            End Get
            Set
                Me("dimSimbSnap") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property dim_sa() As Short
            Get
                Return CType(Me("dim_sa"),Short)
            End Get
            Set
                Me("dim_sa") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.0001")>  _
        Public Property teta() As Double
            Get
                Return CType(Me("teta"),Double)
            End Get
            Set
                Me("teta") = value
            End Set
        End Property
    End Class
End Namespace

' Opens working files from the recent-work menu entries, passes shared product strings to the
' satellite modules, and runs the main window's startup initialization. Each recent-entry handler
' reads one stored path from the user settings. When var_global.Salvato shows unsaved work, it
' asks for confirmation, then passes the path to ApriFileRecente. ApriFileRecente resets the
' session, loads the file through CubeProjectLoader, copies the loaded drawing parameters into the
' form's fields, writes a backup, then refreshes views, layers and the title. imp_Rito_New depends
' on its order: units, application startup, folders, module strings via aggiornaModuli, reference
' DB, settings, InitializeComponent, then toolbar controls that need the created ribbon and
' windows.
#Region "Imports"

Imports CubeOffice.frm_rito_globals

Imports CubeOfficeAppCore.CubeDialogLoader
Imports CubeOfficeAppCore.LayoutLibrettoReader
Imports CubeNativeUtilsInterop
Imports CubeOfficeAppCore.ObjType
Imports CubeOfficeAppCore.ObjColor
Imports CubeOfficeAppCore.ObjLayer
Imports CubeOfficeAppCore.ObjSimbolo
Imports CubeOfficeAppCore.ObjQuotaRad
Imports CubeOfficeAppCore.ObjQuotaLin
Imports CubeOfficeAppCore.ObjQuotaOriz
Imports CubeOfficeAppCore.ObjQuotaVert
Imports CubeOfficeAppCore.ObjTraccia

Imports CubeOfficeAppCore.CmdState
Imports CubePCLCoreInterop.CadStr

Imports CubeOfficeAppCore.AppReferences
Imports CubeOfficeAppCore.CubeDocEvents
Imports CubeOfficeAppCore.ObjSketchPlane
Imports ActivationCube
Imports CubeOfficeAppCore


Imports CubeCustomComponents
Imports AppShared.LocalizedFileManager
Imports CubeOfficeAppCore.AppStartupClass
Imports RefSystemDatum.RefSysDatumDB



Imports AppShared

#End Region


Partial Public Class rito
  Inherits System.Windows.Forms.RibbonForm
  Implements RitoInterfaceDef

#Region "GESTIONE MENU FILE"


  ''' <summary>
  ''' Reads the stored recent path from LavRec10. The five handlers below differ only in which
  ''' setting they read (LavRec11 to LavRec15), so a change to the confirmation logic must be
  ''' repeated in all six.
  ''' </summary>
  Private Sub ToolStripMenuRecenti10_Click()

    Dim strNomeFileThp As String

    strNomeFileThp = My.Settings.LavRec10

    ' The confirmation appears only while the current work is flagged unsaved; a saved session
    ' goes straight to the opener.
    If var_global.Salvato = False Then
      Dim msg As String = MsgLoaderImp.GetMsg(499) ' "Il file corrente non e' stato salvato: " & vbCrLf
      Dim res As DialogResult =
        MessageBox.Show(msg, MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
      ' Only No cancels. Yes continues to ApriFileRecente without saving, so the unsaved changes
      ' are discarded.
      If res = Windows.Forms.DialogResult.No Then
        Exit Sub
      End If
    End If

    ApriFileRecente(strNomeFileThp)

  End Sub

  Private Sub ToolStripMenuRecenti11_Click()

    Dim strNomeFileThp As String

    strNomeFileThp = My.Settings.LavRec11

    If var_global.Salvato = False Then
      Dim msg As String = MsgLoaderImp.GetMsg(499) ' "Il file corrente non e' stato salvato: " & vbCrLf
      Dim res As DialogResult =
        MessageBox.Show(msg, MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
      If res = Windows.Forms.DialogResult.No Then
        Exit Sub
      End If
    End If

    ApriFileRecente(strNomeFileThp)

  End Sub

  Private Sub ToolStripMenuRecenti12_Click()

    Dim strNomeFileThp As String

    strNomeFileThp = My.Settings.LavRec12

    If var_global.Salvato = False Then
      Dim msg As String = MsgLoaderImp.GetMsg(499) ' "Il file corrente non e' stato salvato: " & vbCrLf
      Dim res As DialogResult =
        MessageBox.Show(msg, MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
      If res = Windows.Forms.DialogResult.No Then
        Exit Sub
      End If
    End If

    ApriFileRecente(strNomeFileThp)

  End Sub

  Private Sub ToolStripMenuRecenti13_Click()

    Dim strNomeFileThp As String

    strNomeFileThp = My.Settings.LavRec13

    If var_global.Salvato = False Then
      Dim msg As String = MsgLoaderImp.GetMsg(499) ' "Il file corrente non e' stato salvato: " & vbCrLf
      Dim res As DialogResult =
        MessageBox.Show(msg, MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
      If res = Windows.Forms.DialogResult.No Then
        Exit Sub
      End If
    End If

    ApriFileRecente(strNomeFileThp)

  End Sub

  Private Sub ToolStripMenuRecenti14_Click()

    Dim strNomeFileThp As String

    strNomeFileThp = My.Settings.LavRec14

    If var_global.Salvato = False Then
      Dim msg As String = MsgLoaderImp.GetMsg(499) ' "Il file corrente non e' stato salvato: " & vbCrLf
      Dim res As DialogResult =
        MessageBox.Show(msg, MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
      If res = Windows.Forms.DialogResult.No Then
        Exit Sub
      End If
    End If

    ApriFileRecente(strNomeFileThp)

  End Sub

  Private Sub ToolStripMenuRecenti15_Click()

    Dim strNomeFileThp As String

    strNomeFileThp = My.Settings.LavRec15

    If var_global.Salvato = False Then
      Dim msg As String = MsgLoaderImp.GetMsg(499) ' "Il file corrente non e' stato salvato: " & vbCrLf
      Dim res As DialogResult =
        MessageBox.Show(msg, MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
      If res = Windows.Forms.DialogResult.No Then
        Exit Sub
      End If
    End If

    ApriFileRecente(strNomeFileThp)

  End Sub


#End Region

#Region "OPERAZIONI DI BASE SU DISEGNO"

  ''' <summary>
  ''' Loads a working file in place of the current one. Callers deal with the unsaved-changes
  ''' question first; this method does not ask again.
  ''' </summary>
  Private Sub ApriFileRecente(NomeFileThp As String)

    Dim strNomeFileThp As String

    strNomeFileThp = NomeFileThp

    ' Selecting the path already open does nothing, so the file is not reloaded and its backup is
    ' not rewritten. An empty setting exits here silently when no file is open, because
    ' FileThpAperto is also empty then; with a file open, the empty path fails File.Exists and the
    ' warning is shown.
    If var_global.FileThpAperto = strNomeFileThp Then
      Exit Sub
    End If

    ' A missing file is reported before anything is reset, so the current drawing stays intact.
    If Not (System.IO.File.Exists(NomeFileThp)) Then
      MessageBox.Show(MsgLoaderImp.GetMsg(1992), MsgLoaderImp.GetMsg(1993), MessageBoxButtons.OK,
                      MessageBoxIcon.Warning)
      Exit Sub
    End If

    InviaComando(MsgLoaderImp.GetMsg(1383), True) 'NUOVO LAVORO)
    System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor


    ' From here the current session is torn down: temp files are removed and variables return to
    ' their start and default values. A load that fails therefore leaves a fresh new-work state
    ' rather than the old drawing.
    CancellaFileTemp()
    VariabiliDiPartenza()
    VariabiliDefault()

    ' The path goes in through the in object. MinAutosave goes in through the in-out object and
    ' may come back changed. The drawing settings come back only in the out object.
    Dim inParam = New CubeProjectLoader.ApriFileLavoroInParams
    inParam.FileLavoro = strNomeFileThp
    Dim inOutParam = New CubeProjectLoader.ApriFileLavoroInOutParams
    inOutParam.MinAutosave = MinAutosave
    Dim outParam = New CubeProjectLoader.ApriFileLavoroOutParams

    Dim fileLavoroAperto As Boolean = CubeProjectLoader.ApriFileLavoro(inParam, inOutParam, outParam)
    If fileLavoroAperto Then
      ' Out values are copied only on success; on failure these fields keep the defaults set just
      ' above.
      MinAutosave = inOutParam.MinAutosave
      ScalaPianta = outParam.ScalaPianta
      SpessoriVideo = outParam.SpessoriVideo
      DMOffSet1 = outParam.DMOffSet1 'Aree/Distanze
      DMOffSet2 = outParam.DMOffSet2
      DMTipoSimb = outParam.DMTipoSimb
      DMPrec = outParam.DMPrec
      DMSopprimi = outParam.DMSopprimi
      DMSimb = outParam.DMSimb
      DMHText = outParam.DMHText
      DMPosQt = outParam.DMPosQt
      DMFont = outParam.DMFont
      DMPrefix = outParam.DMPrefix
      DMSuffix = outParam.DMSuffix
      DMTpSimbQt = outParam.DMTpSimbQt
      DMSimbQt = outParam.DMSimbQt
      Elevazione = outParam.Elevazione
      ModoQuota = outParam.ModoQuota
      ' Copies exactly eight entries, so both outParam.PosFincSez and PosFincSez must hold at
      ' least eight elements or Array.Copy throws.
      Array.Copy(outParam.PosFincSez, PosFincSez, 8)
      PtModoRil = outParam.PtModoRil
      PtDimEtic = outParam.PtDimEtic
    End If

    If fileLavoroAperto Then
      ' The backup has the same path with its extension replaced by backupExtens. It is written
      ' only after a successful load, from the file just read, and it overwrites any earlier
      ' backup.
      Dim backupFile As String = System.IO.Path.ChangeExtension(NomeFileThp, backupExtens)
      System.IO.File.Copy(NomeFileThp, backupFile, True)
    End If

    ' Layout, views, layers and command state are refreshed on both outcomes, so the window shows
    ' either the loaded file or the default state.
    LayoutByVariabili()

    GestioneViste(MsgLoaderImp.GetMsg(1383)) 'NUOVO LAVORO)
    InviaComando(MsgLoaderImp.GetMsg(1088), False)
    PopolaListaLayer()
    Rito_ResettaComandi.ResettaComandi()
    AggiornaAutoGestioneProgetto()
    ' On success the path is recorded and the work is marked saved. A later recent selection of
    ' the same path is then ignored, and the unsaved prompt is skipped.
    If fileLavoroAperto Then
      var_global.FileThpAperto = NomeFileThp
      var_global.Salvato = True
      Text = NomeProdotto & " - [" & var_global.FileThpAperto & "]"
    Else
      ' Failure returns to an unnamed, unsaved new work. The scale box is rebuilt from the default
      ' ScalaPianta (for example, 500 gives "1:500"), and CharFact takes the same value.
      var_global.FileThpAperto = ""
      var_global.Salvato = False
      Text = MsgLoaderImp.GetMsg(430)
      ListScale.Text = "1:" & ScalaPianta.ToString.Trim
      var_global.CharFact = ScalaPianta
    End If
    ' Clears Limiti3DCalc in the user settings on every call, including after a failed load.
    My.Settings.Limiti3DCalc = False

    If fileLavoroAperto Then
        ' Only a successful load touches the recent-work list.
        AggiornaLavoriRecenti()
    End If

    System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    ' The 2D window is maximized after every load attempt, whatever its outcome.
    mCAD2DWindow.WindowState = FormWindowState.Maximized

  End Sub


  ''' <summary>
  ''' Passes the product name and the working, template and backup extensions into each satellite
  ''' module's string slots. The same indexes are used in every module: 0 name, 1 working extension,
  ''' 2 template, 3 backup.
  ''' </summary>
  Sub aggiornaModuli()
    ' ThEditor and LibrettoMisure receive var_globalGPS.GetLocalizedFile as a delegate, so they
    ' resolve localized files through this host.
    ThEditor.LocalizedFileSetter.LocalizedFileSetter.setExternalGetLocalized(AddressOf var_globalGPS.GetLocalizedFile)
    LibrettoMisure.LocalizedFileSetter.LocalizedFileSetter.setExternalGetLocalized(AddressOf var_globalGPS.GetLocalizedFile)

    ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(0, NomeProdotto)
    ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(1, fileExtens)
    ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(2, templateExtens)
    ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(3, backupExtens)

    Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(0, NomeProdotto)
    Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(1, fileExtens)
    Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(2, templateExtens)
    Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(3, backupExtens)
    ' Pregeo1060 additionally gets ChiaveRegistroN in string slot 4.
    Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(4, ChiaveRegistroN)

    ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(0, NomeProdotto)
    ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(1, fileExtens)
    ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(2, templateExtens)
    ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(3, backupExtens)

    MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(0, NomeProdotto)
    MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(1, fileExtens)
    MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(2, templateExtens)
    MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(3, backupExtens)

    ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(0, NomeProdotto)
    ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(1, fileExtens)
    ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(2, templateExtens)
    ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(3, backupExtens)

    RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(0, NomeProdotto)
    RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(1, fileExtens)
    RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(2, templateExtens)
    RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(3, backupExtens)
    LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(0, NomeProdotto)
    LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(1, fileExtens)
    LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(2, templateExtens)
    LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(3, backupExtens)
    ' LibrettoMisure gets the temp folder in string slot 4 and the active language ID in integer
    ' slot 0, so mStrTempFolder must be set before this method runs.
    LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(4, mStrTempFolder)
    LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalIntValue(0, GetActiveLanguageID())

  End Sub


#End Region


  ''' <summary>
  ''' Startup for the main form. Later steps read fields set by earlier ones, so moving a block can
  ''' leave a field unset when it is first used.
  ''' </summary>
  Public Sub imp_Rito_New() Implements RitoInterfaceDef.Rito_New

#Region "COSTANTI E VARIABILI"
    UniMisDist = My.Settings.UnitMisDist

    ' UniMisDist holds a factor rather than an index, since the cases compare it with computed
    ' products such as FootInternational * 12 for inches. A value matching no case leaves the unit
    ' symbols untouched.
    Select Case UniMisDist
      Case ModUniMeasure.meter
        UnitDistSymb = "m"
        UnitAreaSymb = "mq"
        UnitVolumeSymb = "mc"
        ' Every metric unit uses the meter factor and the "mm" symbol for the small-unit fields.
        UniMisDistMM = ModUniMeasure.meter
        UnitDistSymbMM = "mm"
      Case ModUniMeasure.centimeter
        UnitDistSymb = "cm"
        UnitAreaSymb = "cmq"
        UnitVolumeSymb = "cmc"
        UniMisDistMM = ModUniMeasure.meter
        UnitDistSymbMM = "mm"
      Case ModUniMeasure.millimeter
        UnitDistSymb = "mm"
        UnitAreaSymb = "mmq"
        UnitVolumeSymb = "mmc"
        UniMisDistMM = ModUniMeasure.meter
        UnitDistSymbMM = "mm"
      Case ModUniMeasure.FootInternational
        UnitDistSymb = "ft"
        UnitAreaSymb = "ftq"
        UnitVolumeSymb = "ftc"
        ' Feet and inches pair with inches as the small unit. The factor is the inch case's value
        ' divided by 1000, for example FootInternational * 12 / 1000.
        UniMisDistMM = ModUniMeasure.FootInternational * 12 / 1000
        UnitDistSymbMM = "in"
      Case ModUniMeasure.FootInternational * 12
        UnitDistSymb = "in"
        UnitAreaSymb = "inq"
        UnitVolumeSymb = "inc"
        UniMisDistMM = ModUniMeasure.FootInternational * 12 / 1000
        UnitDistSymbMM = "in"
      Case ModUniMeasure.FootUSA
        UnitDistSymb = "ft"
        UnitAreaSymb = "ftq"
        UnitVolumeSymb = "ftc"
        UniMisDistMM = ModUniMeasure.FootUSA * 12 / 1000
        UnitDistSymbMM = "in"
      Case ModUniMeasure.FootUSA * 12
        UnitDistSymb = "in"
        UnitAreaSymb = "inq"
        UnitVolumeSymb = "inc"
        UniMisDistMM = ModUniMeasure.FootUSA * 12 / 1000
        UnitDistSymbMM = "in"
    End Select

    UniTemp = My.Settings.UniTemp
    GetMisTempLocale(UniTemp, UnitTempSimb)

    UniPress = My.Settings.UniPress
    GetMisPressLocale(UniPress, UnitPresSimb)

    IsMdiContainer = True
    ' Application startup runs only once per process; a failed InitApp ends the process at once
    ' with exit code -77.
    If (Not CubeOfficeAppCore.AppStartupClass.HasAppIDBeenInitialized()) Then
      If (Not (New AppStartup()).InitApp) Then
        Environment.Exit(-77)
        Exit Sub
      End If
    End If

    ' Publishes this form through RitoIntf before the modules are configured.
    RitoIntf = Me

    ' The folders are read before aggiornaModuli, which hands mStrTempFolder to LibrettoMisure.
    ' They are also needed by the undo and log files built from it further down.
    mStrDataFolder = AppSharedCS.AppParameterSet.GetDataFolder
    mStrTempFolder = AppSharedCS.AppParameterSet.GetTempFolder()
    mStrResFolder = AppSharedCS.AppParameterSet.GetResFolder()

#Region "Inizializzazione prodotti RITO"
    'aggiorno i moduli
    aggiornaModuli()

    ' Startup cannot go on without the reference system database. Failure shows a fixed English
    ' message and exits with code -1.
    If Not (InitRefSysDatumDB()) Then
      MessageBox.Show("Application startup failed: ref. system DB could not be open.", "Error")
      Environment.Exit(-1)
    End If
#End Region

#End Region

    ' The ribbon height setting is forced to 154 and saved on every start, overriding any stored
    ' value.
    My.Settings.RibbonHeight = 154
    My.Settings.Save()



#Region "Inizializzazione_Comune_rito_rita"


   
    ' The CAD object and the booklet schema exist before the start and default variables are set.
    ' CmdExternalData later receives this same fCAD.
    fCAD = New CubeOfficeAppCore.ThpCAD
    mSchemaLibretto = New SchemaLibretto
    frm_rito_globals.Initialize()

    VerificaFileUtente()
    VariabiliDiPartenza()

    VariabiliDefault()

#Region "Variabili di OSNAP"


    ' Three snap entries are set to -1 and object snap is switched on. The loop starts at 1, so
    ' Osnap(0) keeps its value while every other flag is cleared.
    var_global.ImpostDis(OsnapInt.tct) = -1
    var_global.ImpostDis(OsnapInt.int) = -1
    var_global.ImpostDis(OsnapInt.per) = -1
    SnapOggetto = True
    For i = 1 To Osnap.GetUpperBound(0) : Osnap(i) = False : Next
#End Region

#End Region

#Region "Settaggi di ambiente dall'utente"

    My.Settings.Limiti3DCalc = False
    ' Settings are copied into globals, with fallbacks for non-positive values: Teta becomes
    ' 0.0001, dim_sa 7, DimSimbOsnap 14 and, further down, DimFontTB 9.75.
    var_global.Teta = My.Settings.teta
    If var_global.Teta <= 0 Then var_global.Teta = 0.0001
    var_global.dec_mis = My.Settings.dec_mis
    var_global.dec_coord = My.Settings.dec_coord
    var_global.dec_ang = My.Settings.dec_ang
    var_global.dec_scarti = My.Settings.dec_scarti
    var_global.dec_coordScreen = My.Settings.dec_coordScreen
    var_global.dec_quotaScreen = My.Settings.dec_quotaScreen
    var_global.dec_quota = My.Settings.dec_quota
    var_global.dec_angSessag = My.Settings.dec_angSessag
    dim_sa = My.Settings.dim_sa
    If dim_sa <= 0 Then dim_sa = 7
    DimSimbOsnap = My.Settings.dimSimbSnap
    If DimSimbOsnap <= 0 Then DimSimbOsnap = 14
    ColorMng.SfondoGrafica = My.Settings.SfondoGrafica
    FattZoom = My.Settings.FattZoom
    DimCursore = My.Settings.DimCursore
    InfoCursore = My.Settings.InfoCursore
    ZoomRasON = My.Settings.ZoomRasON
    Ras3D_ON = My.Settings.Ras3D_ON

#End Region

#Region "Settaggi di ambiente dallo sviluppatore"
    DimFontTB = My.Settings.DimFontTB
    If DimFontTB <= 0 Then DimFontTB = 9.75
    var_global.TabletMode = My.Settings.TabletMode

    FD_IntGPS = My.Settings.FD_IntGPS
    H_AntRic = My.Settings.H_AntRic

    ' Creates or truncates the first undo file in the temp folder and writes a single Int16 zero,
    ' which is two zero bytes. The name is appended with no separator, so the folder string has to
    ' end with one.
    var_global.MemUndo = New System.IO.BinaryWriter(System.IO.File.Open(mStrTempFolder & "cubeundo1.tmp", IO.FileMode.Create))
    var_global.MemUndo.Write(System.Convert.ToInt16(0))
    ' The writer is closed at once; the step only leaves a fresh file on disk.
    var_global.MemUndo.Close()

    'Settaggio Palette colori
    GlobalColorTable.LoadColorTableFromFile(ColorMng.SfondoGrafica)


#End Region


#Region "Componenti grafici di ambiente"
    InitializeComponent()

    ' Ribbon1 exists only after InitializeComponent above. Padding is a structure, so the margin
    ' is copied, widened by 8 on the right and assigned back; changing the returned value alone
    ' would not reach the ribbon.
    Dim DropDownMargin As Padding = Ribbon1.DropDownMargin
    DropDownMargin.Right += 8
    Ribbon1.DropDownMargin = DropDownMargin
    RibbonButtonVideo.Visible = False
    RibbonButtonVideo.SmallImage = Nothing
    ' Removes the second tree tab, which requires at least two pages at this point.
    TabTree.TabPages.RemoveAt(1)
    RibbonButtonAccorpaLibretti.Visible = False

    ' Seventeen fixed scales in increasing order. Their positions matter because SelectedIndex is
    ' set by number further down.
    ListScale.Items.Add("1:50")
    ListScale.Items.Add("1:100")
    ListScale.Items.Add("1:200")
    ListScale.Items.Add("1:400")
    ListScale.Items.Add("1:500")
    ListScale.Items.Add("1:1000")
    ListScale.Items.Add("1:1500")
    ListScale.Items.Add("1:2000")
    ListScale.Items.Add("1:2500")
    ListScale.Items.Add("1:3000")
    ListScale.Items.Add("1:5000")
    ListScale.Items.Add("1:10000")
    ListScale.Items.Add("1:15000")
    ListScale.Items.Add("1:20000")
    ListScale.Items.Add("1:25000")
    ListScale.Items.Add("1:50000")
    ListScale.Items.Add("1:100000")

    ' Both graphic windows must exist before CmdExternalData reads their renderers and buffers.
    CreateInitialWindows() 'inizializza le prime due finestre mCAD2DWindow,mCAD3DWindow

    'Inizializzazione finestra grafica 2D e 3D
    CmdExternalData.CmdIS = CmdIS
    CmdExternalData.CAD2D = mCAD2DWindow
    CmdExternalData.CAD3D = mCAD3DWindow
    CmdExternalData.R2S2D = mCAD2DWindow.R2S2D
    CmdExternalData.R2S3D = mCAD3DWindow.R2S3D
    CmdExternalData.GBuffers2D = mCAD2DWindow.GBuffers
    CmdExternalData.GBuffers3D = mCAD3DWindow.GBuffers
    CmdExternalData.fCAD = fCAD
#Region "Layer/Color/Line/Simbolo"
    'Layer combo
    ListLayer = New Windows.Forms.ComboBox
    ListLayer.Font = New System.Drawing.Font("Tahoma", DimFontTB, System.Drawing.FontStyle.Regular)
    ' Combo widths scale with the font size. With the 9.75 fallback, the layer combo gets 243.75,
    ' which is rounded to 244 when assigned to Width; the color, line and weight combos get 127,
    ' 141 and 127.
    ListLayer.Width = 25 * DimFontTB
    ListLayer.DropDownStyle = ComboBoxStyle.DropDownList
    ' Layer and color combos are owner-drawn and get DrawItem handlers; the line and lineweight
    ' combos keep standard drawing.
    ListLayer.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
    ListLayer.FlatStyle = FlatStyle.Popup
    tbLayer.Items.Add(New Windows.Forms.ToolStripControlHost(ListLayer))
    AddHandler ListLayer.SelectedIndexChanged, AddressOf ListLayer_SelectedIndexChanged
    AddHandler ListLayer.DrawItem, AddressOf ListLayer_DrawItem

    'Color combo
    ListColor = New Windows.Forms.ComboBox
    ListColor.Font = New System.Drawing.Font("Tahoma", DimFontTB, System.Drawing.FontStyle.Regular)
    ListColor.Width = 13 * DimFontTB
    ListColor.DropDownStyle = ComboBoxStyle.DropDownList
    ListColor.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
    ListColor.FlatStyle = FlatStyle.Popup
    tbLayer.Items.Add(New Windows.Forms.ToolStripControlHost(ListColor))
    AddHandler ListColor.SelectedIndexChanged, AddressOf ListColor_SelectedIndexChanged
    AddHandler ListColor.DrawItem, AddressOf ListColor_DrawItem

    'Line Combo
    ListLine = New Windows.Forms.ComboBox
    ListLine.Font = New System.Drawing.Font("Tahoma", DimFontTB, System.Drawing.FontStyle.Regular)

    ListLine.Width = (14.5) * DimFontTB

    ListLine.DropDownStyle = ComboBoxStyle.DropDownList
    ListLine.FlatStyle = FlatStyle.Popup

    tbLayer.Items.Add(New Windows.Forms.ToolStripControlHost(ListLine))
    AddHandler ListLine.SelectedIndexChanged, AddressOf ListLine_SelectedIndexChanged


    'Lineweight Combo
    ListSpess = New Windows.Forms.ComboBox
    ListSpess.Font = New System.Drawing.Font("Tahoma", DimFontTB, System.Drawing.FontStyle.Regular)
    ListSpess.Width = 13 * DimFontTB
    ListSpess.DropDownStyle = ComboBoxStyle.DropDownList
    ListSpess.FlatStyle = FlatStyle.Popup
    tbLayer.Items.Add(New Windows.Forms.ToolStripControlHost(ListSpess))
    AddHandler ListSpess.SelectedIndexChanged, AddressOf ListSpess_SelectedIndexChanged


    ' The four lists are filled only after all combos exist and their selection handlers are
    ' attached.
    PopolaListaLayer()
    PopolaListaLinee()
    PopolaListaColori()
    PopolaListaSpessori()

#End Region
    ' NoRegenGr is True only while the initial scale is chosen. Index 2 is "1:200" in the list
    ' above, after "1:50" and "1:100".
    NoRegenGr = True
    ListScale.SelectedIndex = 2

    NoRegenGr = False
    TbBarraComando.Stretch = True

    TreeProject.ImageList = ImageList

    Text = MsgLoaderImp.GetMsg(430) '"Nuovo lavoro"
#End Region


#Region "Layout da variabili"
    ' Same call as after a file load, here applied to the start and default values.
    LayoutByVariabili()
#End Region


#Region "Parametri comuni GALROREL e RITO"

    ' The IntelliList timer simply mirrors the user setting.
    With My.Settings
      If .IntelliList Then
        TimerIntelliList.Enabled = True
      Else
        TimerIntelliList.Enabled = False
      End If
    End With

#End Region




    ' The elevation label shows Elevazione converted from meters to the local unit, with dec_coord
    ' decimals.
    LblElev.Text = MsgLoaderImp.GetMsg(236) & ModUniMeasure.ValueFromMeterToLocalUnit(Elevazione, var_global.dec_coord, 0)

    'APertura File Record
    Dim startFile As String = mStrTempFolder & MsgLoaderImp.GetMsg(1400) & ".txt"

    ' The start log in the temp folder is overwritten on each start, using the system default
    ' encoding.
    Dim FIndex As New System.IO.StreamWriter(startFile, False, System.Text.Encoding.Default)
    Dim StrInd As String
    StrInd = NomeProdotto & " ver. " & GetVersion()
    ' The star rule is twice the header length; a 20-character header gives 40 stars above and
    ' below it.
    FIndex.WriteLine(New String("*", StrInd.Length * 2))
    FIndex.WriteLine(StrInd)
    FIndex.WriteLine("Copyright(c) 2017-2022 - Obsato srl")
    FIndex.WriteLine(New String("*", StrInd.Length * 2))
    ' Date and time use fixed dd/MM/yyyy and HH:mm:ss patterns.
    FIndex.WriteLine(MsgLoaderImp.GetMsg(456) & " " & CStr(Format(Now, "dd/MM/yyyy")))
    FIndex.WriteLine(MsgLoaderImp.GetMsg(457) & " " & CStr(Format(Now, "HH:mm:ss")))
    FIndex.Close()
    FIndex.Dispose()

    AggiornaAutoGestioneProgetto()

    CaricaListeCodici()
    mCAD2DWindow.PicCADPianta.Focus()
    ' A setting of 0 disables autosave. Any other value starts the timer with a fixed one-minute
    ' tick, so the stored number is not itself the interval.
    If My.Settings.MinAutosave = 0 Then
      TimerAutosave.Enabled = False
    Else
      TimerAutosave.Interval = 60000
      TimerAutosave.Enabled = True
    End If

    ' The symbol manager is loaded and handed to LocalizeSimb before the final view setup. That
    ' setup uses the same command text as a file load.
    simb = New DrawSimbManager()
    simb.LoadSimboli()
    LocalizeSimb.setSimbManager(simb)
    GestioneViste(MsgLoaderImp.GetMsg(1383)) 'NUOVO LAVORO)
  End Sub

End Class

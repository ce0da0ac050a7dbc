' Declares the state of the rito ribbon form and holds no methods. WithEvents fields hold the
' toolbar, status-bar and ribbon controls. Plain fields hold display, snapping, zoom, section,
' dimension and point settings. Being Partial and implementing RitoInterfaceDef, the class keeps
' here what its other parts share. Option Explicit On makes every variable used anywhere in the
' class need a declaration.
Option Explicit On

Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.Globals
Imports CubeDoc.Types

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' Container the designer uses to own and dispose the form's non-control components; it stays
    ''' Nothing until something creates it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these buttons with Handles clauses. Assigning a new object
    ''' to such a field moves every bound handler from the old instance to the new one.
    ''' </summary>
    Friend WithEvents btnOffset As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnTaglia As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEstendi As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSpezza As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEsplodi As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPrimoPiano As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSecondoPiano As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnRaggruppa As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSepara As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Toolbar holding the measuring buttons declared just below it.
    ''' </summary>
    Friend WithEvents tbMisure As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonMisDist As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMisAngle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMisArea As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMisVol As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Despite its name this field is a ToolStripSeparator, so it raises no Click the way the
    ''' neighbouring buttons do.
    ''' </summary>
    Friend WithEvents ToolStripButton6 As ToolStripSeparator
    Friend WithEvents ToolStripButtonListEnt As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbPrinc As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnCopiaClip As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnIncollaClip As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnPropCAD As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnCopiaProp As System.Windows.Forms.ToolStripButton
    Friend WithEvents RibbonButtonRasRidim As RibbonButton
    Friend WithEvents tbLayer As ToolStrip
    Friend WithEvents btnLayer As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents btnOnOff As ToolStripButton
    Friend WithEvents RibbonButtonPoliVinc As RibbonButton
    ''' <summary>
    ''' Status strip whose labels, declared next, each show one piece of status text.
    ''' </summary>
    Friend WithEvents BarraStato As StatusStrip
    Friend WithEvents LblUniMis As ToolStripStatusLabel
    Friend WithEvents LblCoord As ToolStripStatusLabel
    Friend WithEvents LblElev As ToolStripStatusLabel
    Friend WithEvents LblOrto As ToolStripStatusLabel
    Friend WithEvents LblPolar As ToolStripStatusLabel
    Friend WithEvents LblOsnap As ToolStripStatusLabel
    Friend WithEvents lblSpessVideo As ToolStripStatusLabel
    Friend WithEvents lblOpParam As ToolStripStatusLabel
    ''' <summary>
    ''' Drop-down button whose menu items, declared next, are named after the toolbars above.
    ''' </summary>
    Friend WithEvents ToolStripDropDownButtonBarre As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents OsnapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CadDisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CadModifToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbMisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonEditorSimboli As RibbonButton
    Friend WithEvents RibbonButtonMultiProfili As RibbonButton
    Friend WithEvents BtnTablePunti As ToolStripButton
    Friend WithEvents RibbonButtonUnitàMisura As RibbonButton
    Friend WithEvents RibbonButtonImpPtCloud As RibbonButton
    Friend WithEvents RibbonButtonGeo As RibbonButton
#Region "Initialization and finalization"

    'DirectoryPath di lavoro
    Dim mStrDataFolder As String
    ''' <summary>
    ''' Dim at class level makes these folder fields Private; they are Nothing until assigned.
    ''' </summary>
    Dim mStrTempFolder As String
    Dim mStrResFolder As String
    Public NoRegenGr As Boolean 'serve per disattivare il regenera grafica
    ''' <summary>
    ''' Public and Nothing until assigned, so any caller must check it before use.
    ''' </summary>
    Public fCAD As ThpCAD

#End Region

#Region "Gestione eventi Menu Principali e Toolbar"


    Public PZoom As co3d
    ''' <summary>
    ''' Point is a structure, so this starts at (0, 0) rather than Nothing.
    ''' </summary>
    Friend ScrClick As Point
    Public ShiftPress As Boolean
    Public CtrlPress As Boolean
    Friend AspettaStringa As Boolean
    'serve per il modo disegno
    Friend VettCoord() As co3d
    ''' <summary>
    ''' Like every array here declared with empty parentheses, this has no bounds and is Nothing
    ''' until ReDim. Reading Length or any index before sizing throws NullReferenceException.
    ''' </summary>
    Friend VettPuntiCont() As String
    Friend VettColTl() As Short
    Friend NumVC As Integer
    Friend NZTri As Short
    ''' <summary>
    ''' X, Y and Z are kept in three separate arrays, so a ReDim applied to one must be applied to
    ''' the other two to keep a point's coordinates at one shared index.
    ''' </summary>
    Friend CoordAssX() As Double
    Friend CoordAssY() As Double
    Friend CoordAssZ() As Double
    ''' <summary>
    ''' Relative coordinates use the same three-array layout, with the same resizing rule as the
    ''' absolute ones.
    ''' </summary>
    Friend CoordRelX() As Double
    Friend CoordRelY() As Double
    Friend CoordRelZ() As Double
    Friend PesiPti() As Single
    Friend SnapOggetto As Boolean
    Private _NascondiFacce3D As Boolean 'indica se nella sezione attiva vanno inserite le facce 3D (come contorni 3D)
    Friend TipoGrips As Short
    ''' <summary>
    ''' Four Doubles bounding a rectangle. All start at 0, so before assignment the rectangle has
    ''' zero width and height.
    ''' </summary>
    Friend minX_din As Double
    Friend minY_din As Double
    Friend maxX_din As Double
    Friend maxY_din As Double
    Friend PanDin As Boolean
    Friend FattZoom As Short
    ''' <summary>
    ''' Integer fields default to 0, so 0 cannot be told apart from "never set" unless the code
    ''' assigns a distinct value first.
    ''' </summary>
    Friend MemIdSel As Integer
    Friend MemIdSub_i As Integer
    Friend Ortho As Boolean
    Friend RotazAssi As Double 'in sessesimali
    Friend SpessoriVideo As Boolean
    Friend DimCursore As Short
    Friend IconaAssi As Boolean
    Friend PassoPuntPolare As Single
    Friend PuntPolare As Boolean

    'Raster
    Friend RasterBordo As Boolean
    Friend ZoomRasON As Boolean
    Friend Ras3D_ON As Boolean
    Friend RasQuality As Short
    Friend TriangleFill As Boolean

    Friend CurvePoli As Boolean

    'Scheema libretto x importazione shape
    Public mSchemaLibretto As SchemaLibretto

    'nuove variabili version 2002
    Friend ElemVista As Integer
    Friend ModoQuota As Short
    Friend DimFontTB As Single
    'modalità selezione oggetto fino spuntata
    Friend SelFin As Boolean
    Friend dim_sa As Short
    Friend DimSimbOsnap As Single
    Friend InfoCursore As Short

    Friend ContIntelliList As Short


    'Versione 3.5
    Friend ScalaPianta As Single
    Friend RidimFin As Boolean

    Friend MinAutosave As Short
    Friend Orbita3D As Boolean
    Friend FinX3D As Integer
    Friend FinY3D As Integer
    ''' <summary>
    ''' Window references that stay Nothing until each window is created and assigned.
    ''' </summary>
    Public mCAD2DWindow As frm_CAD2D
    Public mCAD3DWindow As frm_CAD3D
    Public mFieldbookWindow As FbookEditor
    Public mTablePointView As frm_Modeless_TabCoord
    ''' <summary>
    ''' Boolean flag that starts False.
    ''' </summary>
    Public mSistemaLayoutFinPending As Boolean

    Friend FinYSez As Integer
    Friend FinXSez As Integer
    Friend MinXSez As Double
    Friend MinYSez As Double
    Friend MaxXSez As Double
    Friend MaxYSez As Double
    Friend FattScreenSez As Double
    Public idSezAttiva As Short
    ''' <summary>
    ''' Private section arrays, Nothing until ReDim like the other unbounded arrays.
    ''' </summary>
    Private DistProgSez() As Double

    Private OffSetAsseSez As Single
    Private QtSez() As Single
    Private NomiPSez() As String
    Private idxSezProf() As Integer
    Private OffSetAsseSezProf() As Single
    Private ZLivellette() As Single
    Private idxLivellette() As Integer

    Friend Elevazione As Double
    Friend InfoRipetitiva As String

    'combo box
    Private ListLayer As ComboBox
    Private ListColor As ComboBox
    Private ListLine As ComboBox
    Private ListSpess As ComboBox

    'Def vars Misure
    Friend DMOffSet1 As Single
    Friend DMOffSet2 As Single
    Friend DMTipoSimb As Short
    Friend DMPrec As Short
    Friend DMSopprimi As Short
    Friend DMFont As String
    Friend DMSimb As Single
    Friend DMHText As Single
    Friend DMPrefix As String
    Friend DMSuffix As String
    Friend DMPosQt As Short
    Friend DMSimbQt As Single
    Friend DMTpSimbQt As Short

    Friend PtModoRil As Boolean
    Friend PtDimEtic As Short

    Public idStazCeleSel As Short
    Public idAllinSel As Short
    Public idStazGpsSel As Short
    Public StazCeleClick As Short



#End Region

#Region "Programmatore di Shot x Georif"
    ''' <summary>
    ''' Public fields for the shot programming region, all zero, False or Nothing until set.
    ''' </summary>
    Public FixActual As Short
    Public PrecOK As Boolean
    Public PosPrec As co2d
    Public H_AntRic As Single
    Public FD_IntGPS As Single
    Public SecIstruz As Integer
    Public NumIstruz As Short
    Public PosRif As co2d
    Public ModoRif As Short
    Public simb As DrawSimbManager

    'INDICATORE ORARIO

#End Region

    ''' <summary>
    ''' Private Double starting at 0.0. Dividing a nonzero Double by it yields Infinity rather than
    ''' an exception.
    ''' </summary>
    Dim UniMisLocale As Double

#Region "Costanti punti libretto"


    Public PointType As PolarPointType
    ''' <summary>
    ''' Dim makes these layer indices Private Shorts starting at 0.
    ''' </summary>
    Dim LayerPti As Short
    Dim LayerPF As Short

#End Region

#Region "disegna spessore pezzi"

    ''' <summary>
    ''' Starts False until the form sets it.
    ''' </summary>
    Private AttivazioneForm As Boolean


    ''' <summary>
    ''' Equals the Win32 WM_SIZE message id, 5, so it can be compared with Message.Msg when a window
    ''' procedure sees a resize.
    ''' </summary>
    Public Const WM_SIZE As Integer = &H5

#End Region



End Class

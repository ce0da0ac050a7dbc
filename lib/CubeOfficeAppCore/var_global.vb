Imports System.IO

Namespace CubeOfficeAppCore

    ' The program-wide state: the active document, its undo stream, the drawing defaults and the settings
    ' the windows and commands share.
    Public Module var_global

        Private mDocument As CubeDoc.CubeDocument

        ''' <summary>The reference system of the active job.</summary>
        Public ReadOnly Property CurrentReferenceSystem As CubeDoc.CubeRefSys
            Get
                Return getActiveDocument().GetRefSys()
            End Get
        End Property

        Public Function getActiveDocument() As CubeDoc.CubeDocument
            Return mDocument
        End Function

        ' A new document starts with an empty undo history.
        Public Sub createAndActivateDocument(ByVal opts As CubeDoc.CubeDocument.CreateCubeDocumentOptions)
            mDocument = New CubeDoc.CubeDocument(opts)
            undo.SvuotaStoria()
        End Sub

#Region "Undo"
        ' Each undoable action writes one record into its own file: Int16 code, Int16 window, then the
        ' data of that code. ReindirFileUndo opens the next file; the caller closes MemUndo when done.
        Public MemUndo As BinaryWriter

        Public Sub ReindirFileUndo()
            undo.NumeroAzioni += 1
            MemUndo = New BinaryWriter(File.Create(undo.FileAzione(undo.NumeroAzioni)))
        End Sub

        ' One entity into the open undo record, laid out as rito.MemorizzaDatiUndoCAD writes it (the dialogs
        ' have no way to rito's).
        Friend Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal d As CubeDoc.Types.Disegno, ByVal idx As Integer)
            Dim w = var_global.MemUndo
            kk += 1
            w.Write(idx)
            w.Write(CShort(d.EntityType))
            w.Write(d.Colore) : w.Write(d.Flags) : w.Write(d.Layer) : w.Write(d.Num)
            w.Write(d.NumBlocco) : w.Write(d.Spessore) : w.Write(d.TipoLin)
            w.Write(If(d.Stri, "")) : w.Write(If(d.StriNomi, ""))
            w.Write(d.GetVertexCount())
            For j = 0 To d.GetVertexCount()
                w.Write(d.get_VertexCoords(j).x) : w.Write(d.get_VertexCoords(j).y) : w.Write(d.get_VertexCoords(j).z)
            Next
        End Sub

        ' One outline into the open record: its index, then its data. kk counts the outlines written.
        Public Sub MemorizzaDatiUndoContorno(ByRef kk As Integer, ByVal contorno As CubeDoc.Contorno, ByVal idx As Integer)
            kk += 1
            MemUndo.Write(idx)
            contorno.WriteDataToUndoStream(MemUndo)
        End Sub
#End Region

        ' The job: saved state, the open file and its folders.
        ' The same dialog as OpzioniDiCalcolo, for the processing options.
        Public Function OpzioniDiElaborazione(ByVal frm As Form, ByVal pagina As Short, ByVal titolo As String, ByVal testo As String, ByVal predefinito As Integer) As Boolean
            Return OpzioniDiCalcolo.OpzioniDiCalcolo(frm, pagina, titolo, testo, predefinito, Nothing)
        End Function

        ' True while a fieldbook survey waits to be recomputed.
        Public Function verificaLibrettiDaRielaborare(ByVal doc As CubeDoc.CubeDocument) As Boolean
            Dim fb As CubeDoc.CubeFieldbook = doc.GetFieldbook()
            For i As Integer = 1 To fb.GetSurveyCount()
                If fb.SurveyByIndex(i).daRielaborare Then Return True
            Next
            Return False
        End Function

        ' The system's on-screen keyboard, for tablet mode.
        Public Sub MostraTastiera()
            Process.Start("osk.exe")
        End Sub

        Public Salvato As Boolean = True
        Public Annulla As Boolean
        Public FileThpAperto As String = ""
        Public CartellaLavoroAttuale As String = ""
        Public CartellaFoto As String = ""
        Public CartellaDB As String = ""

        ' Drawing defaults of new entities: 1 colour, 2 line type, 3 weight; -1 takes the active layer's.
        Public ImpostDis() As Short = {0, -1, -1, -1}
        ' Hatch dialog outputs: 0 pattern, 1 flags, 2 mode; PubPoint the picked point.
        Public PubInteger(2) As Integer
        Public PubPoint As CubeDoc.Types.co3d

        Public Impostazioni As New ImpostazioniGenerali
        Public Teta As Double = 0.0001
        Public CharFact As Double = 1
        Public Const PIGRECO As Double = Math.PI
        Public SistCat As Boolean
        Public TabletMode As Boolean
        Public FinestraZoom As Boolean
        Public VistaPanoramica As Boolean
        Public frm_ZoomFin As frm_ZoomFin
        Public frm_vistapanor As frm_vistapanor

        ' Entities gathered for multiple profiles.
        Public ContaAccumuloEnt As Integer
        Public AccumulaEnt(0) As Integer

        Public dec_mis As Short = 3
        Public dec_ang As Short = 4
        Public dec_angSessag As Short = 1
        Public dec_coord As Short = 3
        Public dec_quota As Short = 3
        Public dec_scarti As Short = 3
        Public dec_coordScreen As Short = 2
        Public dec_quotaScreen As Short = 2

#Region "Angle units"
        ' AppShared.ModUniMeasure.UniMisAngle: 0 centesimal (gon), 1 sexagesimal degrees, 2 radians.
        Public Function UAngToRad(ByVal ang As Double) As Double
            Select Case AppShared.ModUniMeasure.UniMisAngle
                Case 1 : Return ang * Math.PI / 180
                Case 2 : Return ang
                Case Else : Return ang * Math.PI / 200
            End Select
        End Function

        Public Function RadToUAng(ByVal ang As Double) As Double
            Select Case AppShared.ModUniMeasure.UniMisAngle
                Case 1 : Return ang * 180 / Math.PI
                Case 2 : Return ang
                Case Else : Return ang * 200 / Math.PI
            End Select
        End Function

        Public Function TxtUAng() As String
            Select Case AppShared.ModUniMeasure.UniMisAngle
                Case 1 : Return "°"
                Case 2 : Return "rad"
                Case Else : Return "gon"
            End Select
        End Function
#End Region

#Region "Reference grid (parametratura)"
        ' Parametratura: 0 off, 1 crosses, 2 crosses and lines, 3 lines.
        Public Parametratura As Short
        Public ParamOnOff As Boolean
        Public ParamMinX As Double = -10
        Public ParamMaxX As Double = 10
        Public ParamMinY As Double = -10
        Public ParamMaxY As Double = 10
        Public ParamPassoX As Double = 10
        Public ParamPassoY As Double = 10
        Public ParamDmFont As Double = 2.5
        Public ParamDmCroce As Double = 5
        Public ParamLayer As Integer = 1
        Public ParamNomeFont As String = "Arial"
        Public ParamNomeLayer As String = "RefGrid"
        Public ParamTracciaScala As Boolean
        Public ParamTacca As Double
        Public ParamSpessore As Short
        Public ParamScriveSuParametri As Boolean
        Public ParamScriveSuAngoli As Boolean
        Public ParamScalaDisegno As Double = 1000
        Public ParamNomeFontScala As String = "Arial"
        Public ParamNomeFontAngoli As String = "Arial"
        Public ParamMargine As Double
        Public ParamMargineSinistro As Double
        Public ParamMargineDestro As Double
        Public ParamMargineBasso As Double
        Public ParamMargineAlto As Double
        Public ParamDmFontScala As Double
        Public ParamDmFontAngoli As Double
        Public ParamCroce As Double
        Public ParamColoreScala As Short
        Public ParamColoreRiquadro As Short
        Public ParamColoreCoord As Short
        Public ParamColoreBordo As Short
        Public ParamColoreAngoli As Short
        Public ParamBordoEsterno As Boolean
        ' Entities the grid writes per node, the first named "parametratura" (see rito.CancellaParametratura).
        Public NumeroElementiParametratura As Integer = 3
#End Region

    End Module

    ' Text sizes of the section and wire-frame views that a new job starts with.
    Public Class ImpostazioniGenerali
        Public FontSezTrasv As Single = 2.0F
        Public FontModWireFrame As Single = 2.0F
    End Class

    ' GPS and geodesy values shared by the survey windows.
    Public Module var_globalGPS

        ' WGS84 ellipsoid: semi-axes in metres and first eccentricity squared.
        Public Const AsseMaggioreWGS As Double = 6378137.0
        Public Const AsseMinoreWGS As Double = 6356752.314245
        Public Const eWGS As Double = 0.00669437999014

        Public ComeRappresento As Integer
        Public RappresentazioneAngolare As String = "Grads (g)"
        Public FattoMinMax As Boolean
        Public ContaRiserva As Integer
        Public GPSDataBase(0) As String
        Public GPSPhoto(0) As String
        ' The new point's fields: 0 name, 1 font, 2 symbol, 3 description, 4 code, 5/6 symbol and text colours,
        ' 7 layer, 8 text height, 9 symbol size, 10 symbol rotation (grads), 11/12 label offsets; the values
        ' ValoriDefaultPuntiTopo gives a point, on layer "0".
        Public LocalVarStringNewPoint() As String = {"1", "Arial", "1", "", "", "1", "1", "0", "4", "2", "0", "0", "0", "", "", "", "", "", "", "", ""}

        Public Sub FattoreScalaPixel2D(Optional ByVal keepViewport As Boolean = True)
            AppReferences.RitoIntf.FattoreScalaPixel2D(keepViewport)
        End Sub

        Public Sub FattoreScalaPixel3D()
            AppReferences.RitoIntf.FattoreScalaPixel3D()
        End Sub

        Public Function InternalGetDataFolder() As String
            Return AppSharedCS.AppParameterSet.GetDataFolder()
        End Function

        ' The language's own copy of a data file (name_eng.ext beside name.ext) when there is one.
        Public Function GetLocalizedFile(ByVal fileName As String) As String
            Dim lang As String = AppShared.LanguageSettingsClass.GlobalLanguageSettings?.GetActiveLanguageID().ToString()
            If lang IsNot Nothing Then
                Dim localized As String = Path.Combine(Path.GetDirectoryName(fileName), Path.GetFileNameWithoutExtension(fileName) & "_" & lang & Path.GetExtension(fileName))
                If File.Exists(localized) Then Return localized
            End If
            Return fileName
        End Function

        ' Moves the trailing number of a point name by delta: "P12", -1 gives "P11"; a name with no number gets one.
        Public Sub IncrementaNomePq(ByRef nome As String, ByVal delta As Integer)
            Dim i As Integer = nome.Length
            While i > 0 AndAlso Char.IsDigit(nome(i - 1))
                i -= 1
            End While
            Dim cifre As String = nome.Substring(i)
            Dim n As Long = If(cifre = "", 0, CLng(cifre)) + delta
            nome = nome.Substring(0, i) & Math.Max(n, 0).ToString().PadLeft(cifre.Length, "0"c)
        End Sub

    End Module

End Namespace

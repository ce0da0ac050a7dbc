' Save, template, import and export commands of the form: each gathers form state or user choices
' through dialogs and hands the real work to CubeOfficeAppCore helpers such as CubeProjectSaver,
' the template saver and loader, InOutData, the importer classes, ExportGPS and frmExpPregeo.
' Every save path goes through the SalvaLavoro overload that takes a file name, which copies the
' form's scale, dimensioning, elevation, section and 3D Z-range fields into one parameter object.
' Importers that report success are followed by RigeneraGrafica and AggiornaAutoGestioneProgetto,
' and most also call PopolaListaLayer, so the view and project state match the changed document.
' EsportaPuntiSuFileASCII is a two-stage command driven by CmdIS.VarCmdS: stage 1 selects points,
' and stage 2 writes the selected points to a delimited text file. Several dialogs report
' cancellation through the shared Annulla flag rather than through their DialogResult.
Imports System.IO
Imports CubeDocType.CubeDoc
Imports AppShared
Imports CubeOffice.frmMain
Imports CubeOfficeAppCore.AppReferences
Imports CubeOfficeAppCore.var_global
Imports Rito_SharedUI
Imports System.Text
Imports CubeOfficeAppCore
Imports CubeDoc
Imports CubeMultiPurposeClass
Imports CubePCL

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Asks for a destination and saves there through the file-name SalvaLavoro overload with
    ''' IsAutosave False and tipo 1; picking the currently open file is refused with a warning.
    ''' </summary>
    Friend Sub SalvaCopiaConNome()



        Dim OpenDialog1 As New SaveFileDialog

        ' ChangeExtension with Nothing strips the extension, so the dialog proposes the open
        ' file's base name, e.g. "C:\work\job.ext" becomes "C:\work\job".
        OpenDialog1.FileName = System.IO.Path.ChangeExtension(FileThpAperto, Nothing)

        OpenDialog1.Filter = MsgLoaderImp.GetMsg(593) & " (*." & AppStartup.fileExtens & ")|*." & AppStartup.fileExtens

        OpenDialog1.FilterIndex = 0

        If (OpenDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then


            Dim FileLavoro As String = OpenDialog1.FileName

            ' The check lower-cases the name first, so "Job.EXT" is kept as typed while "job"
            ' becomes "job" plus the extension.
            If FileLavoro.ToLower.EndsWith("." & AppStartup.fileExtens) = False Then FileLavoro = FileLavoro & "." & AppStartup.fileExtens

            ' The dialog is disposed here as well because the early exit skips the disposal at the
            ' end of the method.
            If FileThpAperto = FileLavoro Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1361), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                OpenDialog1.Dispose()
                Exit Sub
            End If

            SalvaLavoro(FileLavoro, False, 1)

        End If

        OpenDialog1.Dispose()

    End Sub


    ''' <summary>
    ''' Passes the form's dimensioning and view fields, plus the 3D window's Z limits, to the
    ''' template saver.
    ''' </summary>
    Private Sub SalvaModelloLavoro(ByVal FileLavoro As String)

        CubeOfficeAppCore.CubePrjTemplateSaver.SalvaModelloLavoro(FileLavoro, ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb, _
                                                                  DMPrec, DMSopprimi, DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, _
                                                                  DMSuffix, DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota, _
                                                                  PosFincSez, mCAD3DWindow.R2S3D.MaxZ_V3D, mCAD3DWindow.R2S3D.MinZ_V3D)

    End Sub


    ''' <summary>
    ''' Counterpart of SalvaModelloLavoro; the loader receives the same form fields but not the 3D Z
    ''' limits.
    ''' </summary>
    Private Sub ApriModelloLavoro(ByVal FileModello As String)

        CubeOfficeAppCore.CubePrjTemplateLoader.ApriModelloLavoro(FileModello, ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb, _
                                                                  DMPrec, DMSopprimi, DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, _
                                                                  DMSuffix, DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota, _
                                                                  PosFincSez)

    End Sub


    ''' <summary>
    ''' Returns False only when the user cancels the save prompt. True means nothing needed saving,
    ''' the user declined, or an in-place save ran; the named-save branch returns whatever
    ''' SalvaLavoroConNome returns. Example: with askUserIfMustSaveOrNot True and Salvato True, it
    ''' returns True without showing any prompt.
    ''' </summary>
    Public Function SalvaLavoro(Optional ByVal useCurrentFileIfPossible As Boolean = True, Optional ByVal askUserIfMustSaveOrNot As Boolean = False) As Boolean

        If (askUserIfMustSaveOrNot) Then
            ' An empty document, or one already marked Salvato, needs no prompt and counts as
            ' success.
            If (getActiveDocument.IsEmpty() Or Salvato) Then Return True
            ' Cancel aborts the caller's operation, No lets it go on without saving, and Yes falls
            ' through to the save below.
            Dim ansmsg As DialogResult = MessageBox.Show(MsgLoaderImp.GetMsg(2686), MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNoCancel)
            If (ansmsg = Windows.Forms.DialogResult.Cancel) Then Return False
            If (ansmsg = Windows.Forms.DialogResult.No) Then Return True
        End If

        ' Saving in place needs the caller's permission, a non-empty open file name and that file
        ' still on disk; a new document, or one whose file has been deleted, goes to the named
        ' save instead.
        If (useCurrentFileIfPossible And FileThpAperto <> "") AndAlso System.IO.File.Exists(FileThpAperto) Then

            ' This overload is a Sub with no status, so the in-place branch reports True whatever
            ' happens inside it.
            SalvaLavoro(FileThpAperto, False, 1)

            Return True

        Else

            Return SalvaLavoroConNome()

        End If

    End Function

    ''' <summary>
    ''' Packs the form's state into a SalvaFileLavoroInParams object and delegates the write to
    ''' CubeProjectSaver; doctosave, which may be Nothing, is passed unchanged as DocToSave.
    ''' </summary>
    Friend Sub SalvaLavoro(ByVal FileLavoro As String, _
                           ByVal IsAutosave As Boolean, ByVal tipo As Short, _
                           Optional ByVal doctosave As CubeDocument = Nothing)


        ' The wait cursor stays on until CubeProjectSaver.SalvaLavoro returns.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        Dim cubePrjSaveInParamObj As New CubeProjectSaver.SalvaFileLavoroInParams()

        cubePrjSaveInParamObj.DocToSave = doctosave
        cubePrjSaveInParamObj.FileLavoro = FileLavoro
        cubePrjSaveInParamObj.IsAutosave = IsAutosave

        ' The 2D window's plan bitmap buffer travels with the project data.
        cubePrjSaveInParamObj.BufferBitmapPianta = mCAD2DWindow.GBuffers.BufferBitmapPianta

        cubePrjSaveInParamObj.ScalaPianta = ScalaPianta

        cubePrjSaveInParamObj.SpessoriVideo = SpessoriVideo

        ' dimensionatura
        cubePrjSaveInParamObj.DMOffSet1 = DMOffSet1
        cubePrjSaveInParamObj.DMOffSet2 = DMOffSet2
        cubePrjSaveInParamObj.DMTipoSimb = DMTipoSimb
        cubePrjSaveInParamObj.DMPrec = DMPrec
        cubePrjSaveInParamObj.DMSopprimi = DMSopprimi
        cubePrjSaveInParamObj.DMSimb = DMSimb
        cubePrjSaveInParamObj.DMHText = DMHText
        cubePrjSaveInParamObj.DMPosQt = DMPosQt
        cubePrjSaveInParamObj.DMFont = DMFont
        cubePrjSaveInParamObj.DMPrefix = DMPrefix
        cubePrjSaveInParamObj.DMSuffix = DMSuffix
        cubePrjSaveInParamObj.DMTpSimbQt = DMTpSimbQt
        cubePrjSaveInParamObj.DMSimbQt = DMSimbQt

        cubePrjSaveInParamObj.Elevazione = Elevazione
        cubePrjSaveInParamObj.ModoQuota = ModoQuota
        ' Copies exactly 8 elements into the parameter object's own PosFincSez array, so both
        ' arrays must hold at least 8 elements or Array.Copy throws.
        Array.Copy(PosFincSez, cubePrjSaveInParamObj.PosFincSez, 8)

        cubePrjSaveInParamObj.PtModoRil = PtModoRil
        cubePrjSaveInParamObj.PtDimEtic = PtDimEtic

        ' The Z limits are read from the 3D window's R2S3D object, not from form fields.
        cubePrjSaveInParamObj.MaxZ_V3D = mCAD3DWindow.R2S3D.MaxZ_V3D
        cubePrjSaveInParamObj.MinZ_V3D = mCAD3DWindow.R2S3D.MinZ_V3D

        CubeOfficeAppCore.CubeProjectSaver.SalvaLavoro(cubePrjSaveInParamObj)
        System.Windows.Forms.Cursor.Current = Cursors.Default


    End Sub

    ''' <summary>
    ''' Thin wrapper; all work and any refresh happen inside Cmd_dxfin.ImportDXF.
    ''' </summary>
    Friend Sub ImportaDXF()

        Cmd_dxfin.ImportDXF()


    End Sub

    ''' <summary>
    ''' Thin wrapper around Cmd_pclin.ImportPointCloud.
    ''' </summary>
    Friend Sub ImportPointCloud()

        Cmd_pclin.ImportPointCloud()


    End Sub

    ''' <summary>
    ''' Imports a .cxf file only while the plan base or plan virtual window is active, and writes an
    ''' undo record of the pre-import collection counts before the import starts.
    ''' </summary>
    Friend Sub ImportaCXF()

        ' The active window and the document's layer, point and plan-entity collections are
        ' captured here; their counts are read later, still before the import changes them.
        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim doc As CubeDocument = getActiveDocument()
        Dim baseDoc As CubeBaseDocument = doc
        Dim EntLayer As CubeLayers = baseDoc.GetLayers
        Dim PuntoTopo As CubePuntiTopo = baseDoc.GetPuntiTopo
        Dim EntDisPianta As CubeEntDisPianta = baseDoc.GetEntDisPianta

        Dim ENomeFile As String
        Dim EConta As Integer

        Dim OpenDialog1 As New OpenFileDialog

        OpenDialog1.FileName = ""
        OpenDialog1.Filter = MsgLoaderImp.GetMsg(1847) & " (*.cxf)|*.cxf"

        If OpenDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            ENomeFile = OpenDialog1.FileName

            ' A path that no longer exists ends the command without any message.
            If Not System.IO.File.Exists(ENomeFile) Then Exit Sub

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            OpenDialog1.Dispose()
            ' The running command and the current selection are cleared before the document is
            ' modified.
            Rito_ResettaComandi.ResettaComandi()
            ResetSelezione()

            ' In any other active window the file is not imported and no refresh happens.
            If ActiveWindow = AppWindowIDs.ActiveWindowEnum.piantaBase _
                Or ActiveWindow = AppWindowIDs.ActiveWindowEnum.piantaVirtuale Then

                ' The undo record holds the Short 136, the active window as a Short, then the plan
                ' entity, topographic point and layer counts as Integers, written in this fixed
                ' order.
                ReindirFileUndo()
                MemUndo.Write(CShort(136))
                MemUndo.Write(CShort(ActiveWindow))
                EConta = EntDisPianta.GetCount()
                MemUndo.Write(EConta)
                EConta = PuntoTopo.GetCount()
                MemUndo.Write(EConta)
                EConta = EntLayer.GetCount()
                MemUndo.Write(EConta)
                ' The undo stream is closed before the import, so the record is complete even if
                ' the import fails.
                MemUndo.Close()

                InOutData.ImportaFileCXF(ENomeFile)

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' After the import, the command text from message 1088 is sent, then the layer
                ' list and project state are refreshed.
                InviaComando(MsgLoaderImp.GetMsg(1088), True)
                PopolaListaLayer()
                AggiornaAutoGestioneProgetto()
                System.Windows.Forms.Cursor.Current = Cursors.Default

            End If
        Else
            ' Cancel path: the dialog is disposed and the default cursor is restored and shown.
            OpenDialog1.Dispose()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            System.Windows.Forms.Cursor.Show()
        End If


    End Sub

    ''' <summary>
    ''' Only a True result from ImportaASCII_SuGrafica triggers the redraw and project refresh;
    ''' unlike the other importers, the layer list is not repopulated here.
    ''' </summary>
    Friend Sub ImportaFileASCII()

        If (CubeOfficeAppCore.InOutData.ImportaASCII_SuGrafica()) Then
            RigeneraGrafica(False)
            Me.AggiornaAutoGestioneProgetto()
        End If

    End Sub


    Friend Sub ControllaLibrettiPresenti()

        ' With no surveys in the fieldbook, only a warning is shown.
        If getActiveDocument.GetFieldbook.GetSurveyCount = 0 Then

            MessageBox.Show(MsgLoaderImp.GetMsg(1614), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Else

            Dim frmControlloLavori As New CubeOfficeAppCore.frm_controlloLavori
            frmControlloLavori.ShowDialog()
            ' Annulla is set by the dialog; when it stays False, a CancellaLibretto choice deletes
            ' LibrettoSelezionato through InOutData.CancellaLavoro with both flags False, and the
            ' view and project state are then refreshed.
            If Not Annulla Then
                If frmControlloLavori.CancellaLibretto Then CubeOfficeAppCore.InOutData.CancellaLavoro(frmControlloLavori.LibrettoSelezionato, False, False)
                frmControlloLavori.Close()
                frmControlloLavori.Dispose()
                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
            End If

        End If

    End Sub


    ''' <summary>
    ''' The utility form is told what to copy through CosaCopia; afterwards CmdIS.CmdTrasp is
    ''' cleared whatever the dialog did.
    ''' </summary>
    Friend Sub CaricaUtilità(ByVal voce As String)

        Dim frmImport As New ArchPunti.frmImportUtility With {.CosaCopia = voce}
        frmImport.ShowDialog()

        CmdIS.CmdTrasp = False


    End Sub

    ''' <summary>
    ''' Only a True result from the importer regenerates the view, repopulates the layer list and
    ''' refreshes the project state.
    ''' </summary>
    Friend Sub ImportaFileRW5()

        If CubeOfficeAppCore.RW5Importer.ImportaRW5() Then

            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()

        End If

    End Sub


    ''' <summary>
    ''' Same refresh sequence as the RW5 import, gated on ImportaGeogis returning True.
    ''' </summary>
    Friend Sub ImportaFileGeogis()

        If CubeOfficeAppCore.GeoGISImporter.ImportaGeogis = True Then

            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()

        End If

    End Sub


    ''' <summary>
    ''' Same refresh sequence, for the 4.2 CubeA importer.
    ''' </summary>
    Friend Sub ImportaFileCubeA_v4_2()

        If CubeAImporter_v4_2.ImportaCubeA = True Then

            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()

        End If

    End Sub

    ''' <summary>
    ''' Same refresh sequence, for the 4.3 CubeA importer.
    ''' </summary>
    Friend Sub ImportaFileCubeA_v4_3()

        If CubeAImporter_v4_3.ImportaCubeA = True Then

            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()

        End If

    End Sub

    ''' <summary>
    ''' Writes a length-prefixed, NUL-terminated string: first a Short count that includes the
    ''' terminator, then each character through BinaryWriter.Write(Char), whose byte size depends on
    ''' the writer's encoding. Example: "AB" becomes "AB" plus Chr(0), so 3 is written, then 'A',
    ''' 'B' and NUL. Strings longer than 32766 characters overflow the Short count.
    ''' </summary>
    Sub ScriveStringaGeoGis(ByVal S0 As String, ByVal binary_w As IO.BinaryWriter)

        Dim ScriviSingoloChar As Char
        Dim EBuffShort As Short
        Dim ESI As Integer

        S0 = S0 & Chr(0)
        EBuffShort = Len(S0)

        binary_w.Write(EBuffShort)

        ' Mid is 1-based, so positions 1 to EBuffShort cover the whole string, terminator
        ' included.
        For ESI = 1 To EBuffShort

            ScriviSingoloChar = Mid(S0, ESI, 1)
            binary_w.Write(ScriviSingoloChar)

        Next ESI

    End Sub


    ''' <summary>
    ''' Sets ExportGPS.what from the caller and runs doExport; all further behavior belongs to
    ''' ExportGPS.
    ''' </summary>
    Friend Sub EsportaFileGPS(ByVal what As String)

        Dim e As New CubeOfficeAppCore.ExportGPS
        e.what = what
        e.doExport()

    End Sub


    ''' <summary>
    ''' Sorts surveys by TipoTrasfGPS into a GPS list (BaseGPS or BaseGPSnotRover) and a
    ''' non-transformed list, keeping their 1-based indices; surveys of any other type are left out.
    ''' When either list has more than one entry, a selection dialog decides which surveys go to
    ''' frmExpPregeo.
    ''' </summary>
    Friend Sub EsportaFilePregeo()


        Dim Blk As CubeFieldbook = getActiveDocument().GetFieldbook

        Dim ThLib As Integer = Blk.GetSurveyCount

        ' With no surveys there is nothing to export, so a warning is shown and the method exits.
        If ThLib < 1 Then

            MessageBox.Show(MsgLoaderImp.GetMsg(812), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub

        Else

            Cursor = Cursors.WaitCursor

            Dim NumLibGPS As Short = 0
            Dim NumLibTopo As Short = 0
            Dim EtmpGPS() As Integer = Nothing
            Dim EtmpTopo() As Integer = Nothing

            Dim LibPater As CubeSurvey
            ' Survey indices start at 1, and each array grows one slot at a time with ReDim
            ' Preserve. Example: survey 1 BaseGPS, 2 NonTrasf, 3 BaseGPSnotRover gives EtmpGPS =
            ' {1, 3} and EtmpTopo = {2}.
            For EI_Lib As Integer = 1 To ThLib
                LibPater = Blk.SurveyByIndex(EI_Lib)
                Select Case LibPater.TipoTrasfGPS
                    Case CubeSurvey.TipoTrasfGPSEnum.BaseGPS, CubeSurvey.TipoTrasfGPSEnum.BaseGPSnotRover
                        NumLibGPS += 1
                        ReDim Preserve EtmpGPS(NumLibGPS - 1)
                        EtmpGPS(NumLibGPS - 1) = EI_Lib
                    Case CubeSurvey.TipoTrasfGPSEnum.NonTrasf
                        NumLibTopo += 1
                        ReDim Preserve EtmpTopo(NumLibTopo - 1)
                        EtmpTopo(NumLibTopo - 1) = EI_Lib
                End Select
            Next EI_Lib
            Cursor = Cursors.Default

            ' With at most one survey of each kind, the collected lists are used as they are; in
            ' the example above the two GPS surveys bring up the selection dialog.
            If NumLibTopo > 1 Or NumLibGPS > 1 Then
                Dim FrmSelezLibPreg As New CubeOfficeAppCore.frm_selezionaTuttiLibretti
                FrmSelezLibPreg.InputCosa = "pregeo"
                FrmSelezLibPreg.ShowDialog()
                If Annulla Then
                    FrmSelezLibPreg.Close()
                    FrmSelezLibPreg.Dispose()
                    Exit Sub
                End If
                ' The dialog's counts and indices replace the collected ones; the loops resize
                ' each array to the chosen count, and only the first NumLibGPS and NumLibTopo
                ' entries are read afterwards.
                NumLibGPS = FrmSelezLibPreg.NumGPS
                NumLibTopo = FrmSelezLibPreg.NumTopo
                For EI_Lib As Integer = 1 To NumLibGPS
                    ReDim Preserve EtmpGPS(EI_Lib - 1)
                    EtmpGPS(EI_Lib - 1) = FrmSelezLibPreg.indGPS(EI_Lib - 1)
                Next EI_Lib
                For EI_Lib As Integer = 1 To NumLibTopo
                    ReDim Preserve EtmpTopo(EI_Lib - 1)
                    EtmpTopo(EI_Lib - 1) = FrmSelezLibPreg.indTopo(EI_Lib - 1)
                Next EI_Lib
                FrmSelezLibPreg.Close()
                FrmSelezLibPreg.Dispose()
            End If

            ' The export form gets the counts and index arrays, sized to match, before it is
            ' shown.
            Dim FrmEsportaFilePregeo As New CubeOfficeAppCore.frmExpPregeo
            FrmEsportaFilePregeo.NumGPS = NumLibGPS
            FrmEsportaFilePregeo.NumTopo = NumLibTopo
            For EIL As Integer = 1 To NumLibGPS
                ReDim Preserve FrmEsportaFilePregeo.indGPS(EIL - 1)
                FrmEsportaFilePregeo.indGPS(EIL - 1) = EtmpGPS(EIL - 1)
            Next EIL
            For EIL As Integer = 1 To NumLibTopo
                ReDim Preserve FrmEsportaFilePregeo.indTopo(EIL - 1)
                FrmEsportaFilePregeo.indTopo(EIL - 1) = EtmpTopo(EIL - 1)
            Next EIL
            FrmEsportaFilePregeo.ShowDialog()

        End If

    End Sub


    ''' <summary>
    ''' Returns True only if three checks pass: a CubeProgSez with id idPrg exists, a plan entity of
    ''' type Sezione has Flags equal to idSez, and no CubePoliProgSez other than the one at idx has
    ''' TipoProg 1 or 2 with idSezAttiva and idPrg. The last check compares against idSezAttiva, not
    ''' the idSez parameter.
    ''' </summary>
    Private Function ProgettoIncollatoSezOK(idPrg As Short, idSez As Short, idx As Integer) As Boolean

        Dim doc As CubeDocument = getActiveDocument()
        Dim baseDoc As CubeBaseDocument = doc
        Dim EntDisPianta As CubeEntDisPianta = baseDoc.GetEntDisPianta
        Dim ProgettiSez As CubeProgettiSez = baseDoc.GetProgSez
        Dim EntProgSez As CubeEntProgSez = baseDoc.GetEntProgSez

        Dim EpSez As CubeProgSez
        Dim ESI As Integer
        Dim Max_ESI As Integer

        ' ProgettiSez and EntProgSez are scanned from index 0, while EntDisPianta is scanned from
        ' 1 to GetCount.
        Max_ESI = ProgettiSez.GetCount - 1

        For ESI = 0 To Max_ESI

            EpSez = ProgettiSez.ProgSezByIndex(ESI)

            If EpSez.id = idPrg Then
                ' The GoTo jumps act as found flags: leaving a loop without jumping means the item
                ' is missing, and the function returns False.
                GoTo ContinuaAvanti
            End If

        Next

        Return False

ContinuaAvanti:

        Dim Max_EI As Integer = EntDisPianta.GetCount

        For EI As Integer = 1 To Max_EI

            Dim E_DisPiantaP As Types.Disegno = EntDisPianta.EntDisPiantaByIndex(EI)

            If E_DisPiantaP.Tipo = Types.EntityTypeEnum.Sezione _
                AndAlso E_DisPiantaP.Flags = idSez Then
                GoTo EsisteSezione
            End If

        Next

        Return False

EsisteSezione:

        Max_ESI = EntProgSez.GetCount - 1

        For ESI = 0 To Max_ESI

            Dim EntProgSezP As CubePoliProgSez = EntProgSez.ProgSezByIndex(ESI)

            ' Skipping ESI = idx keeps the entry under test from counting against itself. Example:
            ' with idx 3, a match at entry 3 is ignored, but a match at entry 5 gives False.
            If (EntProgSezP.TipoProg = 1 Or EntProgSezP.TipoProg = 2) _
                AndAlso (EntProgSezP.idSez = idSezAttiva And EntProgSezP.idPrg = idPrg _
                                                                                            And ESI <> idx) Then
                Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Two-stage command: at stage 1 the command string goes to point selection. At stage 2, when
    ''' the string equals message 601, the selected points are written to a text file with the
    ''' options chosen in frm_OpCalc.
    ''' </summary>
    Friend Sub EsportaPuntiSuFileASCII(ByVal StriCmd As String)


        Dim doc As CubeDocument = getActiveDocument()
        Dim baseDoc As CubeBaseDocument = doc
        Dim EntLayer As CubeLayers = baseDoc.GetLayers
        Dim PuntoTopo As CubePuntiTopo = baseDoc.GetPuntiTopo
        Dim EntGPS As CubeFieldbook = baseDoc.GetFieldbook

        Dim ESI As Integer
        Dim eCosaInserire As String
        Dim eTrasp As String
        Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8

        If CmdIS.VarCmdS = 1 Then

            SelezionePuntiTopo(StriCmd)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            ' With nothing selected, the stage is stepped back by one so the user can select
            ' again.
            If Not SelezioneAttiva(2) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1396), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If

            Dim ElFormOpSave As New CubeOfficeAppCore.frm_OpCalc

            ' The export goes ahead only when the options dialog returns True.
            If CubeOfficeAppCore.OpzioniDiCalcolo.OpzioniDiCalcolo(ElFormOpSave, 7, MsgLoaderImp.GetMsg(1432), MsgLoaderImp.GetMsg(1433), 0, Nothing) Then

                Using OpenDialog1 As New SaveFileDialog

                    OpenDialog1.FileName = ""

                    OpenDialog1.Filter = MsgLoaderImp.GetMsg(1393) & " (*.txt)|*.txt|" & MsgLoaderImp.GetMsg(794).ToLower & " csv (*.csv)|*.csv|" & MsgLoaderImp.GetMsg(1394) & " (*.*)|*.*"

                    OpenDialog1.FilterIndex = 0

                    If OpenDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then


                        Dim selectedFormat As CubeOfficeAppCore.frm_OpCalc.ExpFormats = DirectCast(ElFormOpSave.ComboBoxFormats.SelectedItem, CubeOfficeAppCore.frm_OpCalc.ExpFormats)
                        ' The unit choice made in the dialog is stored in the form-level
                        ' UniMisLocale.
                        UniMisLocale = ElFormOpSave.UniMisLocale

                        ' The separator is a tab or the user's text; it may be empty, which is why
                        ' the trailing-separator trims check its length first.
                        If ElFormOpSave.OpTabASCII.Checked Then
                            eTrasp = vbTab
                        Else
                            eTrasp = ElFormOpSave.TxtSepASCII.Text
                        End If

                        ' UTF-8 stays the encoding when none of the three options is checked;
                        ' Encoding.UTF8 has a byte-order-mark preamble, so the StreamWriter writes
                        ' one at the start of the file.
                        If (ElFormOpSave.RadioButtonUTF8.Checked) Then
                            encoding = System.Text.Encoding.UTF8
                        ElseIf (ElFormOpSave.RadioButtonASCII.Checked) Then
                            encoding = System.Text.Encoding.ASCII
                        ElseIf (ElFormOpSave.RadioButtonCP1252.Checked) Then
                            encoding = System.Text.Encoding.GetEncoding(1252)
                        End If

                        Try

                            ' The False argument overwrites any existing file, and Using closes it
                            ' even when a write throws.
                            Using writer As System.IO.StreamWriter = New System.IO.StreamWriter(OpenDialog1.FileName, False, encoding)

                                Select Case selectedFormat.FormatType

                                    ' Standard formats write the format's ToString as the header
                                    ' line and force a comma separator for every point line,
                                    ' overriding the dialog's separator.
                                    Case CubeOfficeAppCore.frm_OpCalc.ExpFormats.typeOfFormat.standard
                                        eCosaInserire = selectedFormat.ToString()
                                        writer.WriteLine(eCosaInserire)
                                        eTrasp = ","

                                    Case CubeOfficeAppCore.frm_OpCalc.ExpFormats.typeOfFormat.custom, _
                                        CubeOfficeAppCore.frm_OpCalc.ExpFormats.typeOfFormat.custom_star

                                        ' Custom formats write a header only on request: the
                                        ' prefix, then one label per checked item in list order.
                                        ' SD expands to six labels, fattoEst and froll to three
                                        ' each, and unknown items use their own text.
                                        If ElFormOpSave.CheckBoxIntestazione.Checked Then
                                            eCosaInserire = ElFormOpSave.TxtPrefASCII.Text
                                            For Each Fdes As Object In ElFormOpSave.CheckedListBoxSelezione.CheckedItems
                                                Select Case CType(Fdes, CubeOfficeAppCore.frm_OpCalc.ASCII_Items).description

                                                    Case CubeOfficeAppCore.frm_OpCalc.ASCII_ItemsName.Nome
                                                        eCosaInserire = eCosaInserire & MsgLoaderImp.GetMsg(10157) & eTrasp
                                                    Case CubeOfficeAppCore.frm_OpCalc.ASCII_ItemsName.PtKey
                                                        eCosaInserire = eCosaInserire & MsgLoaderImp.GetMsg(10158) & eTrasp
                                                    Case CubeOfficeAppCore.frm_OpCalc.ASCII_ItemsName.Tipo
                                                        eCosaInserire = eCosaInserire & MsgLoaderImp.GetMsg(10155) & eTrasp
                                                    Case CubeOfficeAppCore.frm_OpCalc.ASCII_ItemsName.NomeOrig
                                                        eCosaInserire = eCosaInserire & MsgLoaderImp.GetMsg(10182) & eTrasp
                                                    Case CubeOfficeAppCore.frm_OpCalc.ASCII_ItemsName.SD
                                                        eCosaInserire = eCosaInserire & "XX" & eTrasp & "XY" & eTrasp & "XZ" & eTrasp & "YY" & eTrasp & "YZ" & eTrasp & "ZZ" & eTrasp
                                                    Case CubeOfficeAppCore.frm_OpCalc.ASCII_ItemsName.fattoEst
                                                        eCosaInserire = eCosaInserire & MsgLoaderImp.GetMsg(10172) & eTrasp & MsgLoaderImp.GetMsg(10173) & eTrasp & MsgLoaderImp.GetMsg(10174) & eTrasp
                                                    Case CubeOfficeAppCore.frm_OpCalc.ASCII_ItemsName.froll
                                                        eCosaInserire = eCosaInserire & MsgLoaderImp.GetMsg(10176) & eTrasp & MsgLoaderImp.GetMsg(10177) & eTrasp & MsgLoaderImp.GetMsg(10178) & eTrasp
                                                    Case Else
                                                        eCosaInserire = eCosaInserire & Fdes.ToString & eTrasp
                                                End Select
                                            Next

                                            ' Removes the separator when the line ends with it.
                                            If eTrasp.Length > 0 AndAlso eCosaInserire.EndsWith(eTrasp) Then eCosaInserire = eCosaInserire.Substring(0, eCosaInserire.Length - eTrasp.Length)

                                            eCosaInserire = eCosaInserire & ElFormOpSave.TxtSuffASCII.Text
                                            writer.WriteLine(eCosaInserire)
                                        End If

                                End Select


                                ' Points are scanned 1-based in index order, and one line is
                                ' written per selected, non-deleted point.
                                Dim Max_EI As Integer = PuntoTopo.GetCount

                                For EI As Integer = 1 To Max_EI

                                    Dim Epuntop As CubePuntoTopo = PuntoTopo.PointByIndex(EI)

                                    If Not Epuntop.IsDeleted Then
                                        If Epuntop.Sel Then

                                            eCosaInserire = ElFormOpSave.TxtPrefASCII.Text

                                            Dim hasGPSSource As Boolean = False

                                            ' A negative index means the point has no GPS source;
                                            ' it is then exported with Manual, no station or
                                            ' baseline, and EGeogGeo0 left at its default value.
                                            Dim cSourceSearchIdx As Integer = Epuntop.FindLastCoordSourceOfTypeGPS()
                                            If (cSourceSearchIdx >= 0) Then hasGPSSource = True

                                            Dim isGPS As CubeDoc.PointCoordSourceType = PointCoordSourceType.Manual
                                            Dim GPS_pat As CubeGPSStation = Nothing

                                            Dim GPSLineaSorg As CubeDoc.CubeGPSBaseline = Nothing
                                            Dim EGeogGeo0 As Types.co3g

                                            If hasGPSSource Then

                                                Dim gpsUid As Int64 = Epuntop.GetCoordSourceUID(cSourceSearchIdx)
                                                ' A GPSTrasfManualRover or base station source is
                                                ' looked up as a station. Any other GPS source UID
                                                ' is looked up as a baseline, and the station and
                                                ' ground coordinates come from that baseline.
                                                isGPS = (Epuntop.GetCoordSourceType(cSourceSearchIdx) = PointCoordSourceType.GPSTrasfManualRover OrElse Epuntop.GetCoordSourceType(cSourceSearchIdx) = PointCoordSourceType.GPS_BaseStation)

                                                If Not isGPS Then

                                                    GPSLineaSorg = EntGPS.GPSBaselineByUIDValue(gpsUid)
                                                    GPS_pat = GPSLineaSorg.GetGPSStation
                                                    GPSLineaSorg.GetGeogDegAtGround(EGeogGeo0)

                                                Else

                                                    GPS_pat = EntGPS.GPSStationByUIDValue(gpsUid)
                                                    GPSLineaSorg = Nothing
                                                    GPS_pat.GetGeogDegAtGround(EGeogGeo0)

                                                End If

                                            End If

                                            ' Standard formats emit fields in the format's own
                                            ' order, and custom formats in the order of the
                                            ' checked items; each field goes through
                                            ' WriteDataToExport with the same point context, and
                                            ' eCosaInserire is written as the line afterwards.
                                            Select Case selectedFormat.FormatType
                                                Case CubeOfficeAppCore.frm_OpCalc.ExpFormats.typeOfFormat.standard

                                                    For j As Integer = 0 To selectedFormat.Format.Count - 1

                                                        Dim des As CubeOfficeAppCore.frm_OpCalc.ASCII_Items = selectedFormat.Format.ElementAt(j)

                                                        WriteDataToExport(Epuntop, hasGPSSource, isGPS, _
                                                                          ElFormOpSave.RadioButtonSessaG.Checked, EGeogGeo0, GPS_pat, _
                                                                          GPSLineaSorg, cSourceSearchIdx, des, eCosaInserire, eTrasp)

                                                    Next

                                                Case CubeOfficeAppCore.frm_OpCalc.ExpFormats.typeOfFormat.custom, _
                                                    CubeOfficeAppCore.frm_OpCalc.ExpFormats.typeOfFormat.custom_star

                                                    For Each Fdes As CubeOfficeAppCore.frm_OpCalc.ASCII_Items In ElFormOpSave.CheckedListBoxSelezione.CheckedItems

                                                        WriteDataToExport(Epuntop, hasGPSSource, isGPS, _
                                                                          ElFormOpSave.RadioButtonSessaG.Checked, EGeogGeo0, GPS_pat, _
                                                                          GPSLineaSorg, cSourceSearchIdx, Fdes, eCosaInserire, eTrasp)

                                                    Next

                                            End Select

                                            ' Example: with an empty prefix, separator "," and
                                            ' fields "P1," and "10.0,", the line becomes
                                            ' "P1,10.0", and then the suffix is appended.
                                            If eTrasp.Length > 0 AndAlso eCosaInserire.EndsWith(eTrasp) Then eCosaInserire = eCosaInserire.Substring(0, eCosaInserire.Length - eTrasp.Length)

                                            eCosaInserire = eCosaInserire & ElFormOpSave.TxtSuffASCII.Text

                                            ' Each point is deselected as soon as its line is
                                            ' written.
                                            Epuntop.Sel = False
                                            writer.WriteLine(eCosaInserire)

                                        End If
                                    End If

                                Next EI

                            End Using

                            ' On success, the message names the file, the instruction label and
                            ' VarCmdP are reset, every point is deselected, and the view is
                            ' redrawn; Exit Sub then skips the stage reset below.
                            ElFormOpSave.Dispose()

                            MessageBox.Show(String.Format(MsgLoaderImp.GetMsg(1397), OpenDialog1.FileName), MsgLoaderImp.GetMsg(2459), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            LblIstruz.Text = MsgLoaderImp.GetMsg(124)
                            CmdIS.VarCmdP = ""
                            Dim Max_ESI As Integer = PuntoTopo.GetCount
                            For ESI = 1 To Max_ESI
                                PuntoTopo.PointByIndex(ESI).Sel = False
                            Next
                            RigeneraGrafica(False)
                            Exit Sub

                        Catch ex As Exception
                            ' A write failure shows only the exception text; execution then
                            ' reaches the stage reset at the end.
                            MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try

                    End If

                End Using

            End If

        End If

        ' Reached after stage 1, after any cancelled dialog, after a failed write, or when the
        ' stage-2 command string differs: the command returns to stage 1 with message 601 as the
        ' default option.
        LblIstruz.Text = MsgLoaderImp.GetMsg(1179)
        CmdIS.VarCmdS = 1
        CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)

        RigeneraGrafica(False)


    End Sub


End Class

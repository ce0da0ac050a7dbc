' Wires the main ribbon form's load, close and ribbon button events. Most handlers pass their
' arguments straight to imp_Rito_* routines or send a command string through InviaComando. At load
' it builds the language drop-down, and at runtime it switches the language. The layer commands
' (lock, turn off, isolate, move to current layer) share one two-step flow on CmdIS.VarCmdS: at 1
' they start a selection, and at 2 with the confirm text they act on the selected entities and
' topo points, then go back to 1. Before changing layers they write an undo record to MemUndo that
' starts with an event code, the active window and a 4-byte item count.
Imports System.IO
Imports AppShared.LanguageIDs
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeOfficeAppCore.TypePCLCoreInteropsDic
Imports CubeDoc.CartesianCadViewIDs
Imports CubeDoc.Snap3D
Imports System.Drawing.Drawing2D
Imports CubeOfficeAppCore
Imports Postprocessing
Imports CaratteristichePuntiGPS
Imports CubeCAMInteropCs
Imports AppShared
Imports System.Threading
Imports CubeNativeUtilsInterop
Imports LibrettoMisure
Imports CubeOffice.frm_rito_globals
Imports CubeOfficeAppCore.CmdInputState

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' VB gives the upper bound here, so the array holds 15 flags, indices 0 through 14.
    ''' </summary>
    Friend Osnap(14) As Boolean
    ''' <summary>
    ''' Nine Short values, indices 0 through 8.
    ''' </summary>
    Private PosFincSez(8) As Short
    Public timeToRedraw As Boolean = False
    ''' <summary>
    ''' The 64 is only the starting capacity; the dictionary grows past it as needed.
    ''' </summary>
    Private renamingMap As New Dictionary(Of String, String)(64)
    Private blinkCount As Integer = 0

    Sub New()
        ' The constructor does nothing itself and hands all setup to imp_Rito_New.
        imp_Rito_New()
    End Sub

    Private Sub rito_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' The language buttons are built before imp_Rito_Load, so the drop-down is already filled
        ' when the rest of the load logic runs.
        CreateLanguageEntries()
        imp_Rito_Load(sender, e)
    End Sub

    Private Sub rito_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Passes the FormClosingEventArgs through, so imp_Rito_FormClosing can cancel the close
        ' through e.
        imp_Rito_FormClosing(sender, e)
    End Sub

    Private Sub CreateLanguageEntries()
        ' Each LanguageRec becomes one drop-down button. An empty list leaves the Lingua drop-down
        ' with no items.
        Dim languageList As List(Of LanguageRec) = CubeOfficeAppCore.MsgLoaderImp.GetAvailableLanguages
        ' Clearing first keeps a repeated call from adding duplicate language buttons.
        Me.RibbonButtonLingua.DropDownItems.Clear()
        For Each lang As LanguageRec In languageList
            Dim buttLing As New System.Windows.Forms.RibbonButton()
            buttLing.Text = lang.languageName
            ' The language id goes in Tag, and HandleLanguageItemClick reads it back with CInt.
            ' The Tag must therefore stay an integer-convertible value.
            buttLing.Tag = lang.languageId
            buttLing.SmallImage = My.Resources.simb_vuoto

            ' All language buttons share one handler; the clicked button is told apart only by its
            ' Tag.
            AddHandler buttLing.Click, AddressOf Me.HandleLanguageItemClick
            Me.RibbonButtonLingua.DropDownItems.Add(buttLing)
        Next
    End Sub

    Private Sub HandleLanguageItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' CType throws if the sender is not a RibbonButton. Only the buttons made in
        ' CreateLanguageEntries are attached to this handler.
        Dim btnLangClicked As Windows.Forms.RibbonButton = CType(sender, Windows.Forms.RibbonButton)
        Dim languageIdClicked As System.Int32 = CInt(btnLangClicked.Tag)
        Me.Cursor = Cursors.WaitCursor

        ' The language is selected before anything is re-applied, so ApplicaMessaggi and
        ' ApplicaCambioLingua read the texts of the new language and not the old one.
        MsgLoaderImp.SelectLanguage(languageIdClicked)
        ApplicaMessaggi()
        ApplicaCambioLingua()
        ' Saves the chosen id so the choice can be reloaded later. This happens only after the
        ' form has been updated.
        LanguageSettings.writeOnFileLang(languageIdClicked)
        Italiano_Altro()
        ' The wait cursor goes back to normal before the modules are refreshed and the message box
        ' blocks.
        Me.Cursor = Cursors.Default
        'chiamare un altro metodo che ridisegna la grafica dei moduli aperti per ogni modulo
        aggiornaModuli()
        ' Message 2027 is looked up after SelectLanguage, so the confirmation appears in the newly
        ' chosen language.
        MessageBox.Show(MsgLoaderImp.GetMsg(2027))
    End Sub

    '***********************************************************************
    '	TraslaPuntiTopo
    '***********************************************************************
    Friend Sub TraslaPuntiTopo()

        Dim winActive As ActiveWindowEnum
        ' The active window is passed to the dialog, so the translation applies in the context of
        ' the current view.
        winActive = getActiveWindow()

        Dim frmTrasla As New frm_traslaPunti(winActive)
        frmTrasla.ShowDialog()
        ' Cancellation is read from the global Annulla flag, not from the dialog result. The
        ' dialog must set that flag for Cancel to skip the redraw.
        If CubeOfficeAppCore.var_global.Annulla = True Then
            frmTrasla.Close()
            frmTrasla.Dispose()
            Exit Sub
        End If
        ' Graphics are regenerated only when the dialog reports a change, which avoids a full
        ' redraw after a no-op.
        If frmTrasla.Modifica = True Then
            RigeneraGrafica(False)
        End If
        ' Close and Dispose run on both paths, so the modal dialog's resources are released
        ' whether it was cancelled or not.
        frmTrasla.Close()
        frmTrasla.Dispose()

    End Sub

    Private Sub btnLayer_Click(sender As Object, e As System.EventArgs) Handles btnLayer.Click
        ' Like the other one-line handlers below, this passes sender and event args on unchanged.
        imp_Rito_btnLayer_Click(sender, e)
    End Sub

    Private Sub btnPianta_Click(sender As Object, e As System.EventArgs) Handles btnPianta.Click
        imp_Rito_btnPianta_Click(sender, e)
    End Sub

    Private Sub btnOnOff_Click(sender As Object, e As System.EventArgs) Handles btnOnOff.Click
        imp_Rito_btnOnOff_Click(sender, e)
    End Sub

    Private Sub LayerDaEntToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerDaEntToolStripMenuItem.Click
        imp_Rito_LayerDaEntToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub RibbonButtonProfiloEsistente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonProfiloEsistente.Click
        imp_Rito_RibbonButtonProfiloEsistente_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNuovoProfiloTastiera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNuovoProfiloTastiera.Click
        imp_Rito_RibbonButtonNuovoProfiloTastiera_Click(sender, e)
    End Sub
    'Ora la refresh dei viste 2D e 3D è fatto su timer per problemi con Windows computi molto potenti in cui la refresh avveniva troppo velocemente
    Private Sub TimerGraphicsRedraw_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerGraphicsRedraw.Tick
        imp_Rito_TimerGraphicsRedraw_Tick(sender, e)
    End Sub

    Private Sub RibbonButtonPPKinematic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPPKinematic.Click
        imp_Rito_RibbonButtonPPKinematic_Click(sender, e)
    End Sub

    Private Sub RibbonButtonStopGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStopGo.Click
        imp_Rito_RibbonButtonStopGo_Click(sender, e)
    End Sub

    Private Sub RibbonButtonStaticoSingola_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStaticoSingola.Click
        imp_Rito_RibbonButtonStaticoSingola_Click(sender, e)
    End Sub

    Private Sub RibbonButtonStaticoMultipla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStaticoMultipla.Click
        imp_Rito_RibbonButtonStaticoMultipla_Click(sender, e)
    End Sub

    Private Sub RibbonButtonCalcoloRete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCalcoloRete.Click
        imp_Rito_RibbonButtonCalcoloRete_Click(sender, e)
    End Sub

    Private Sub RibbonButtonDownloadLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDownloadLevel.Click
        imp_Rito_RibbonButtonDownloadLevel_Click(sender, e)
    End Sub

    Private Sub RibbonButtonProgettiMonitoraggio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonProgettiMonitoraggio.Click
        Dim FrmSelBasi As New Postprocessing.frm_selezioneBasi
        ' DaDoveVengo is set before ShowDialog, so the dialog already has the value when it opens.
        FrmSelBasi.DaDoveVengo = 1
        FrmSelBasi.ShowDialog()
        ' A form shown with ShowDialog is not disposed on close, so Dispose is called here once
        ' the dialog returns.
        FrmSelBasi.Dispose()
    End Sub

    Private Sub RibbonButtonMarcatura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMarcatura.Click
        ' Unlike the other commands, this sends a fixed literal rather than a message-table text,
        ' so it does not change with the selected language.
        InviaComando("marker", False)
    End Sub

    Private Sub RibbonButtonRinominaPunti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRinominaPunti.Click
        ' The command text comes from the message table, so the command sent matches the wording
        ' of the current language.
        InviaComando(MsgLoaderImp.GetMsg(401), True)
    End Sub

    Private Sub RibbonButtonProprietàDaTesto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonProprietàDaTesto.Click
        InviaComando(MsgLoaderImp.GetMsg(1256), True)
    End Sub
    '***********************************************************************
    '	RibbonButtonOffsetTesti_Click
    '***********************************************************************
    Private Sub RibbonButtonOffsetTesti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonOffsetTesti.Click
        InviaComando(MsgLoaderImp.GetMsg(1249), True)
    End Sub
    Private Sub RibbonButtonEditorSimboli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonEditorSimboli.Click
        InviaComando(MsgLoaderImp.GetMsg(2007), True)
    End Sub

    Private Sub RibbonButtonPuntiVicini_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPuntiVicini.Click
        InviaComando(MsgLoaderImp.GetMsg(2769), True)
    End Sub

    Private Sub RibbonButtonMultiProfili_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMultiProfili.Click
        ' The global counter is reset to 0 before the command starts, so no count from an earlier
        ' run is carried into this one.
        CubeOfficeAppCore.var_global.ContaAccumuloEnt = 0
        InviaComando(MsgLoaderImp.GetMsg(2765), False)
    End Sub

    Private Sub RibbonButtonUnitàMisura_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonUnitàMisura.Click
        InviaComando(MsgLoaderImp.GetMsg(108062), True)
    End Sub

    ' Comando per Aggiugi coordinate geografiche.
    Private Sub RibbonButtonGeo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonGeo.Click
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(109000), True)
    End Sub

    ''' <summary>
    ''' Indica se le facce 3d vanno nascoste o no (A494)
    ''' </summary>
    Public Property NascondiFacce3D() As Boolean
        Get
            ' A plain get/set with no validation or change notification; callers must trigger any
            ' redraw themselves.
            Return _NascondiFacce3D
        End Get
        Set(ByVal value As Boolean)
            _NascondiFacce3D = value
        End Set
    End Property

    ''' <summary>
    '''  porto qua CmdIS per evitare referenziare una dll (CubePcl) 
    '''  che contiene CadLib con soli entry poinys a deprecare 
    ''' </summary>
    Public ReadOnly Property CmdIS() As CmdInputState.CmdInputStateHolder Implements RitoInterfaceDef.CmdIS
        Get
            ' Reads frm_rito_globals.CmdIS on each access, so the layer commands here and callers
            ' through RitoInterfaceDef all use the holder stored there.
            Return frm_rito_globals.CmdIS
        End Get
    End Property


    ''' <summary>
    ''' WithEvents lets handlers in this class subscribe to PerformTri's events with Handles
    ''' clauses.
    ''' </summary>
    Public WithEvents PerformTri As ClassTri


    ''' <summary>
    ''' Writes an undo record of event code 20 that snapshots the visibility and lock state of every
    ''' layer. Example: with 3 layers the count at offset 4 becomes 3, followed by three groups of
    ''' (index, Visibile, Bloccato).
    ''' </summary>
    Private Sub MemUndoPropLayer()

        Dim winActive As ActiveWindowEnum
        winActive = getActiveWindow()

        Dim Layers As CubeLayers = CubeOfficeAppCore.var_global.getActiveDocument.GetLayers

        ' Called before any Write so MemUndo is ready for a new record; MemUndo is closed at the
        ' end of this method.
        CubeOfficeAppCore.var_global.ReindirFileUndo()

        '* memorizzo il codice dell'evento
        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(20))

        '* memorizzo la finestra attiva
        CubeOfficeAppCore.var_global.MemUndo.Write(CShort(winActive))

        '* memorizzo una sequenza vuota, da riempire se alla fine
        '  effettivamente c'è stato qualcosa da memorizzare
        CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)


        ' Counts the layer entries written; the total is stored in the placeholder at offset 4.
        Dim conta As Integer
        conta = 0

        Dim nLayer, iLayer As Integer
        nLayer = Layers.GetCount

        ' Layers are indexed from 1. With no layers the loop is skipped and the count written is
        ' 0.
        For iLayer = 1 To nLayer

            conta = conta + 1

            '* indice layer
            CubeOfficeAppCore.var_global.MemUndo.Write(iLayer)

            '* stati layer
            Dim lyr As Layer = Layers.LayerByIndex(iLayer)
            ' Visibile and Bloccato are stored in this order after the index, and the undo reader
            ' must read them in the same order.
            CubeOfficeAppCore.var_global.MemUndo.Write(lyr.Visibile)
            CubeOfficeAppCore.var_global.MemUndo.Write(lyr.Bloccato)

        Next

        ' The two Short header values take bytes 0 to 3 when the record starts the stream, so
        ' seeking to 4 from Begin lands on the count placeholder.
        CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
        CubeOfficeAppCore.var_global.MemUndo.Write(conta)
        ' Closing here ends the record; the next undo write must call ReindirFileUndo again first.
        CubeOfficeAppCore.var_global.MemUndo.Close()
    End Sub
    ''' <summary>
    ''' Locks every layer that holds a selected graphic entity or topo point. It is called again at
    ''' each command step.
    ''' </summary>
    Friend Sub BloccaLayerSelezionati(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        Dim docCorrente As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim Layers As CubeLayers = docCorrente.GetLayers
        Dim puntiTopo As CubePuntiTopo = docCorrente.GetPuntiTopo

        ' Step 1 only starts the general selection and returns. The actual work happens on a later
        ' call with VarCmdS at 2.
        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd, 1, 0)
            Exit Sub
        End If

        ' Acts only when the command string equals message 601, the confirm text, so other input
        ' during step 2 does nothing here.
        If CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            If (Not SelezioneAttiva(3)) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1416), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' With nothing selected, VarCmdS drops from 2 to 1, so the next call restarts the
                ' selection instead of failing again.
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 2
            ' The layer snapshot is taken before any layer changes, so undo can restore the
            ' earlier lock state.
            MemUndoPropLayer()

            Dim conta, nEntity As Integer

            'Entità grafiche
            nEntity = entGrafiche.GetCount
            ' Entities are indexed from 1. Several selected entities on the same layer just set
            ' the same layer's flag again.
            For conta = 1 To nEntity
                Dim entGrafica As Disegno = entGrafiche.EntDisPiantaByIndex(conta)
                If entGrafica.Sel = True Then
                    Dim lyr As Layer = Layers.LayerByIndex(entGrafica.Layer)
                    lyr.Bloccato = True
                    ' Each handled entity is deselected, so the selection is empty once the
                    ' command finishes.
                    entGrafica.Sel = False
                End If
            Next

            'Punti Topo
            nEntity = puntiTopo.GetCount
            ' Topo points are handled in the same way, so a layer is locked when it holds either
            ' kind of selected item.
            For conta = 1 To nEntity
                Dim puntoTopo As CubePuntoTopo = puntiTopo.PointByIndex(conta)
                If puntoTopo.Sel = True Then
                    Dim lyr As Layer = Layers.LayerByIndex(puntoTopo.Layer)
                    lyr.Bloccato = True
                    puntoTopo.Sel = False
                End If
            Next

            ' The layer list is refreshed before the redraw, so the panel shows the new lock
            ' states.
            PopolaListaLayer()
            RigeneraGrafica(False)
            ' Going back to 1 means the next call starts a new selection for this command.
            CmdIS.VarCmdS = 1
        End If
    End Sub

    ''' <summary>
    ''' Same flow as BloccaLayerSelezionati, but it hides the layers of the selected items instead
    ''' of locking them.
    ''' </summary>
    Friend Sub SpegniLayerSelezionati(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim docCorrente As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim Layers As CubeLayers = docCorrente.GetLayers
        Dim puntiTopo As CubePuntiTopo = docCorrente.GetPuntiTopo

        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd, 1, 0)
            Exit Sub
        End If

        If CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If (Not SelezioneAttiva(3)) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1416), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 2
            ' The snapshot records the visibility of every layer before any is hidden.
            MemUndoPropLayer()

            Dim conta, nEntity As Integer

            'Entità grafiche
            nEntity = entGrafiche.GetCount
            For conta = 1 To nEntity
                Dim entGrafica As Disegno = entGrafiche.EntDisPiantaByIndex(conta)
                If entGrafica.Sel = True Then
                    Dim lyr As Layer = Layers.LayerByIndex(entGrafica.Layer)
                    ' Entities on a hidden layer are deselected too, so nothing invisible stays
                    ' selected.
                    lyr.Visibile = False
                    entGrafica.Sel = False
                End If
            Next

            'Punti Topo
            nEntity = puntiTopo.GetCount
            For conta = 1 To nEntity
                Dim puntoTopo As CubePuntoTopo = puntiTopo.PointByIndex(conta)
                If puntoTopo.Sel = True Then
                    Dim lyr As Layer = Layers.LayerByIndex(puntoTopo.Layer)
                    lyr.Visibile = False
                    puntoTopo.Sel = False
                End If
            Next

            PopolaListaLayer()
            RigeneraGrafica(False)
            CmdIS.VarCmdS = 1
        End If
    End Sub

    ''' <summary>
    ''' Hides all layers, then shows only those holding a selected entity or topo point. Example:
    ''' layers A, B, C with a selection only on B leaves B visible and A and C hidden.
    ''' </summary>
    Friend Sub IsolaLayerSelezionati(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim docCorrente As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim Layers As CubeLayers = docCorrente.GetLayers
        Dim puntiTopo As CubePuntiTopo = docCorrente.GetPuntiTopo

        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd, 1, 0)
            Exit Sub
        End If

        If CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If (Not SelezioneAttiva(3)) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1416), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 2
            ' The snapshot comes before SetAllVisible, so undo holds the visibility as it was
            ' before isolation.
            MemUndoPropLayer()

            ' Hiding everything first lets the loops below only switch layers back on.
            Layers.SetAllVisible(False)

            Dim conta, nEntity As Integer

            'Entità grafiche
            nEntity = entGrafiche.GetCount
            For conta = 1 To nEntity
                Dim entGrafica As Disegno = entGrafiche.EntDisPiantaByIndex(conta)
                If entGrafica.Sel = True Then
                    Dim lyr As Layer = Layers.LayerByIndex(entGrafica.Layer)
                    lyr.Visibile = True
                    entGrafica.Sel = False
                End If
            Next

            'Punti Topo
            nEntity = puntiTopo.GetCount
            For conta = 1 To nEntity
                Dim puntoTopo As CubePuntoTopo = puntiTopo.PointByIndex(conta)
                If puntoTopo.Sel = True Then
                    Dim lyr As Layer = Layers.LayerByIndex(puntoTopo.Layer)
                    lyr.Visibile = True
                    puntoTopo.Sel = False
                End If
            Next

            PopolaListaLayer()
            RigeneraGrafica(False)
            CmdIS.VarCmdS = 1
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected graphic entities to the active layer under undo code 19. After asking, it
    ''' can move the selected topo points too, as a separate record with code 34.
    ''' </summary>
    Friend Sub SpostaSuLayerCorrente(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        Dim winActive As ActiveWindowEnum
        winActive = getActiveWindow()

        Dim docCorrente As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim Layers As CubeLayers = docCorrente.GetLayers
        Dim PuntiTopo As CubePuntiTopo = docCorrente.GetPuntiTopo

        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd, 1, 0)
            Exit Sub
        End If

        If CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If (Not SelezioneAttiva(3)) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1416), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 2

            ' Each of the two records is opened separately, because MemUndo is closed after the
            ' entity record.
            CubeOfficeAppCore.var_global.ReindirFileUndo()

            '* memorizzo il codice dell'evento
            CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(19))

            '* memorizzo la finestra attiva
            CubeOfficeAppCore.var_global.MemUndo.Write(CShort(winActive))

            '* memorizzo una sequenza vuota, da riempire se alla fine
            '  effettivamente c'è stato qualcosa da memorizzare
            CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)

            ' conta is changed here only by MemorizzaDatiUndoCAD. Its value after the loop is what
            ' is written at offset 4.
            Dim conta As Integer = 0
            Dim nEntity, eIndex As Integer

            'Entità grafiche
            nEntity = entGrafiche.GetCount()
            For eIndex = 1 To nEntity
                Dim entGrafica As Disegno = entGrafiche.EntDisPiantaByIndex(eIndex)
                If entGrafica.Sel = True Then
                    ' The entity's undo data is saved before its layer is overwritten, so the old
                    ' layer can be restored.
                    MemorizzaDatiUndoCAD(conta, entGrafica, eIndex)
                    ' The active layer index is read for each entity; a layer change made during
                    ' the loop would apply only to the later entities.
                    entGrafica.Layer = docCorrente.GetActiveLayerIndex()
                    entGrafica.Sel = False
                End If
            Next

            ' Closes the entity record before the question below, so the record is complete even
            ' if the user answers No.
            CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            CubeOfficeAppCore.var_global.MemUndo.Write(conta)
            CubeOfficeAppCore.var_global.MemUndo.Close()

            'Se ci sono punti topo chiedo all'utente se vuole inserirli sul layer
            If SelezioneAttiva(2) Then
                ' Topo points are moved only when the user confirms; graphic entities have already
                ' been moved.
                If MessageBox.Show(MsgLoaderImp.GetMsg(1757), MsgLoaderImp.GetMsg(732), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    '* memorizzo il codice dell'evento
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(34))

                    '* memorizzo la finestra attiva
                    CubeOfficeAppCore.var_global.MemUndo.Write(CShort(winActive))

                    '* memorizzo una sequenza vuota, da riempire se alla fine
                    '  effettivamente c'è stato qualcosa da memorizzare
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)

                    ' The count restarts at 0 for the new topo point record, so it does not
                    ' include the entities.
                    conta = 0

                    'Punti Topo
                    nEntity = PuntiTopo.GetCount()
                    For eIndex = 1 To nEntity
                        Dim PuntoTopo As CubePuntoTopo = PuntiTopo.PointByIndex(eIndex)
                        If PuntoTopo.Sel = True Then
                            ' Saves each point's undo data before its layer changes, the same way
                            ' as for the entities.
                            MemorizzaDatiUndoPuntiTopo(conta, PuntoTopo, eIndex)
                            PuntoTopo.Layer = docCorrente.GetActiveLayerIndex()
                            PuntoTopo.Sel = False
                        End If
                    Next

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(conta)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Else ' Se non voglio cambiare il layer dei Punti Topo devo deselezionarli
                    ' On No, every topo point is deselected whether or not it was selected. Their
                    ' layers stay the same, and none stays selected after the command.
                    Dim nEntity2 As Integer = PuntiTopo.GetCount()
                    For eIndex = 1 To nEntity2
                        PuntiTopo.PointByIndex(eIndex).Sel = False
                    Next
                End If
            End If

            ' No PopolaListaLayer call here, because only entity and point layers change, not any
            ' layer's state.
            RigeneraGrafica(False)
            CmdIS.VarCmdS = 1
        End If
    End Sub

End Class

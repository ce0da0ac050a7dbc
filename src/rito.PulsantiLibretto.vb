' Responds to the main form's ribbon and menu controls for field survey data, reference systems
' and general UI state. Most click handlers just pass a command to InviaComando, either as literal
' text or as a localized message from MsgLoaderImp. The reference-system handlers follow one fixed
' sequence: read the active document's parameters, confirm with the user, show a dialog, save the
' current point coordinates, apply the new settings, recalculate surveys, move entities, rebuild
' the fieldbook lines and redraw. A timer blinks a warning label while the active document has
' fieldbooks to reprocess. The Activated handler does its start-up work once, guarded by the
' AttivazioneForm flag.
Imports System.IO
Imports CubeDoc
Imports ArchPunti
Imports ConversioneCoordinate.Generic
Imports LibrettoMisure
Imports AppShared
Imports RefSystemDatum
Imports CubePCLCoreInterop
Imports CubeOfficeAppCore.var_globalGPS
Imports CubeAMInterop
Imports MappeInternet
Imports GestioneDB
Imports CubeCustomComponents
Imports CubeOfficeAppCore
Imports AppSharedCS

Partial Public Class rito
    Inherits RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

#Region "Funzioni di utilità generale"

    ''' <summary>
    ''' Implements the interface member by setting Enabled on a fixed set of ribbon buttons, ribbon
    ''' panels and toolbar buttons to the single flag vv. Each listed control ends up with the same
    ''' state. Controls not listed here keep whatever state they had, so any new command that
    ''' depends on an open document must be added here to be switched with the rest.
    ''' </summary>
    Public Sub FunzioniLink(ByVal vv As Boolean) Implements CubeOfficeAppCore.RitoInterfaceDef.FunzioniLink

        BtnArchPunti.Enabled = vv                                    'Punti topo
        RibbonOrbMenuItemImpostaStili.Enabled = vv                   'Impostazione colori e linee
        RibbonButtonEditTipoLinea.Enabled = vv                       'Edit tipo linea
        RibbonButtonEditSimbPto.Enabled = vv                         'Edit simboli punti
        RibbonButtonStileStampa.Enabled = vv                         'Edit Stile di stampa
        RibbonButtonStileQuote.Enabled = vv                          'Edit impostazione quote
        RibbonButtonEditCampit.Enabled = vv                          'Edit campiture
        RibbonButtonImpEMP.Enabled = vv                              'Import file EMP
        RibbonButtonImpGIS.Enabled = vv                              'Import file GIS
        RibbonButtonImpCXF.Enabled = vv                              'Import file CXF
        RibbonButtonExpBMP.Enabled = vv                              'Export immagini
        RibbonButtonToAutoCAD.Enabled = vv                           'Interscambio con autocad
        RibbonButtonDataBase.Enabled = vv                            'Connessione con DB
        RibbonButtonDisFaccia.Enabled = vv                           'Disegna faccia 3D Virtuale
        RibbonButtonDisCampit.Enabled = vv                           'Disegna campitura
        RibbonButtonDisBarb.Enabled = vv                             'Disegna Barbetta
        RibbonButtonDisTXTdin.Enabled = vv                           'Disegna Testo Dinamico
        RibbonButtonCreaSerie.Enabled = vv                           'Disegna Serie Iterata
        RibbonButtonImpBlocco.Enabled = vv                           'Importa Blocco
        RibbonButtonCADspecchio.Enabled = vv                         'Disegna Specchio
        RibbonButtonCADscala.Enabled = vv                            'Scala
        RibbonButtonCADallinea.Enabled = vv                          'Allinea
        RibbonButtonRaccVPoli.Enabled = vv                           'Racchiudi in un poligono
        RibbonButtonUniLinee.Enabled = vv                            'Unisci linee
        RibbonButtonPerimetra.Enabled = vv                           'Perimetra Poligono
        RibbonButtonPoliVinc.Enabled = vv                            'Disegna Poligono vincolato
        RibbonButtonOrtoPoli.Enabled = vv                            'Ortogonalizza Poligono
        RibbonButtonMisVol.Enabled = vv                              'Measures Virtual Volume
        RibbonButtonPropQuotatura.Enabled = vv                       'Attiva proprietà quotatura
        RibbonButtonQTOrizz.Enabled = vv                             'Quota Orizzontale
        RibbonButtonQTVert.Enabled = vv                              'Quota Verticale
        RibbonButtonQtAllin.Enabled = vv                             'Quota Allineata
        RibbonButtonQtCurve.Enabled = vv                             'Quota su Curva
        RibbonButtonQtAltimetrie.Enabled = vv                        'Altimetria
        RibbonButtonQtAgg.Enabled = vv                               'Quotatura aggregata
        RibbonButtonCogoPti.Enabled = vv                             'COGO punto topografico
        RibbonButtonPuntiVicini.Enabled = vv                         'Qualcosa sui punti vicini
        RibbonButtonCogoPti.Enabled = vv
        RibbonButtonAssocia.Enabled = vv                             'Associazioni di punti
        RibbonButtonrototrasla2d3d.Enabled = vv                      'rototraslazione 2D/3D
        RibbonPanelContPregeo.Enabled = vv                           'Import/Export Pregeo
        RibbonPanelContEDM.Enabled = vv                              'Init/End/Export EDM
        RibbonPanelContDTM.Enabled = vv                              'DTM Menu
        RibbonPanelModifCont.Enabled = vv
        RibbonPanelDTMElab.Enabled = vv                              'DTM
        RibbonPanelCurveLiv.Enabled = vv                             'curve di livello
        'Panel Modifiche sul Raster
        RibbonButtonRasScan.Enabled = vv                             'Importa immagine raster or background
        RibbonButtonRasExport.Enabled = vv                           'Export raster
        RibbonButtonRasterCut.Enabled = vv                           'taglia copia incolla of the  bkgd
        RibbonButtonRasterPaste.Enabled = vv
        RibbonPanelModifRaster.Enabled = vv
        'Fine Panel modifiche sul raster.
        RibbonPanelPregeoProg.Enabled = vv                           'Apri progetto pregeo
        RibbonPanelPregeoLib.Enabled = vv                            'Gestione Libretto
        RibbonPanelPV_PD.Enabled = vv                                'Disegna Punti Volanti e Punti Direzionali
        RibbonPanelTafMis.Enabled = vv                               'Taf e Misure
        RibbonPanelEDM.Enabled = vv                                  'Continuo
        RibbonButtonCreaBlocco.Enabled = vv                          'Crea blocco
        RibbonButtonCopiaDB.Enabled = vv                             'Ricopia DB Prg
        RibbonButtonAccorpaLibretti.Enabled = vv
        BtnOsnap12.Enabled = vv                                      'Massimo/Minimo tra 2 RILIEVI
        BtnOsnap13.Enabled = vv                                      'Allineamento tra 3 RILIEVI
        BtnOsnap14.Enabled = vv                                      'Allineamento tra 4 RILIEVI
        'Ribbon Disegno e Unisci Linee
        btnBarbetta.Enabled = vv                                     'Barbetta
        btnFaccia3D.Enabled = vv                                     'Faccia3D
        btnCampitura.Enabled = vv                                    'campitura
        BtnTestoDin.Enabled = vv                                     'Testo Din
        ToolStripButtonMisVol.Enabled = vv                           'Volume virtuale
        btnSpecchio.Enabled = vv                                     'Specchio
        btnScala.Enabled = vv                                        'Scala
        btnAllinea.Enabled = vv                                      'Allinea
        RibbonButtonLivellazioneTrigonometrica.Enabled = vv          'Trigonometrica
        RibbonButtonLivellazioneGeometrica.Enabled = vv              'Geometrica
        RibbonButtonContAutomatico.Enabled = vv                      'Rilievo per punti
        RibbonButtonProfiloSingolo.Enabled = vv                      'Profili singolo
        RibbonButtonProfiloElementi.Enabled = vv                     'Profili elementi
        RibbonButtonProfiloEsistente.Enabled = vv                    'Profilo da esistente
        RibbonButtonMultiProfili.Enabled = vv                        'Sezioni
        RibbonButtonNuovoProfiloTastiera.Enabled = vv                'Sezione da tastiera
        RibbonPanelFbookSchema.Enabled = vv
    End Sub
    ''' <summary>
    ''' Shows or hides a group of ribbon controls, and sets or clears their images, based on the
    ''' active language ID. There is no other branch, so every other language ID gets the hidden
    ''' state.
    ''' </summary>
    Public Sub Italiano_Altro()
        Dim lang As LanguageIDs.LanguageID
        lang = LanguageSettings.GetActiveLanguageID()
        ' Only a language ID equal to 0 shows the controls and gives the import and export buttons
        ' their image. Any other value hides the same controls.
        If lang = 0 Then
            RibbonButtonPregeoIN.Visible = True
            RibbonButtonImpPregeo.Visible = True
            RibbonButtonExpPregeo.Visible = True
            RibbonButtonImpPregeo.SmallImage = My.Resources.pregeo20
            RibbonButtonExpPregeo.SmallImage = My.Resources.pregeo20
            RibbonButtonImpPregeo1.Visible = True
            RibbonTabPregeo.Visible = True
            RibbonButtonCopiaGrigliatiIGM.Visible = True
            RibbonButtonImpCXF.Visible = True
        Else
            RibbonButtonPregeoIN.Visible = False
            RibbonButtonImpPregeo.Visible = False
            RibbonButtonExpPregeo.Visible = False
            RibbonButtonImpPregeo1.Visible = False
            ' The small images are cleared as well as hidden, so showing these buttons again
            ' requires reassigning the resource images, as the branch above does.
            RibbonButtonImpPregeo.SmallImage = Nothing
            RibbonButtonExpPregeo.SmallImage = Nothing
            RibbonTabPregeo.Visible = False
            RibbonButtonCopiaGrigliatiIGM.Visible = False
            RibbonButtonImpCXF.Visible = False
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Sends localized message 2029 as the command text with 0 as the second argument. Other
    ''' handlers here pass True, False or 1, so this argument is not always the same.
    ''' </summary>
    Private Sub RibbonButtonExpShape_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonExpShape.Click
        InviaComando(MsgLoaderImp.GetMsg(2029), 0)
    End Sub


    ''' <summary>
    ''' Activated is raised every time the form regains focus. The AttivazioneForm flag limits the
    ''' start-up steps to the first activation.
    ''' </summary>
    Private Sub rito_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not AttivazioneForm Then

            ' The flag is set before Show and BringToFront, which can raise Activated again. Any
            ' such nested event then skips the block instead of repeating it.
            AttivazioneForm = True
            If (Not IsNothing(My.Application.SplashScreen)) AndAlso My.Application.SplashScreen.IsHandleCreated Then
                ' The VB application framework runs the splash screen on its own thread, so
                ' Dispose is marshalled there through Invoke. The IsHandleCreated check matters
                ' because Invoke needs a window handle and would fail without one.
                Dim d As New DisposeDelegate(AddressOf My.Application.SplashScreen.Dispose)
                My.Application.SplashScreen.Invoke(d)
            End If
            Show()
            BringToFront()
            ' Start-up continues in TimerAttivazione's handler after this event returns, and then
            ' the predefined reference system is selected.
            TimerAttivazione.Enabled = True
            SelectPredefinedRefSys()
        End If


    End Sub
    Private Sub rito_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
    End Sub
    Private Sub RibbonButtonCaricaLibretto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonCaricaLibretto.Click
        InviaComando(MsgLoaderImp.GetMsg(2030), True)
    End Sub
    ''' <summary>
    ''' Unlike the handlers that use MsgLoaderImp, these import handlers send fixed command strings,
    ''' so their text is the same in every language.
    ''' </summary>
    Private Sub RibbonButtonR2Plus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonR2Plus.Click
        InviaComando("r2/r2splus", True)
    End Sub
    Private Sub RibbonButtonR2L_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonR2L.Click
        InviaComando("r2lplus", True)
    End Sub
    Private Sub RibbonButtonR5R6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonR5R6.Click
        InviaComando("r5/r6", True)
    End Sub
    ''' <summary>
    ''' Runs on each timer tick and re-checks the active document every time, so the label follows
    ''' the document's state without any other code having to update it.
    ''' </summary>
    Private Sub TimerFieldBooktoRelaborate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerFieldBooktoRelaborate.Tick
        Dim doc As CubeDocument = var_global.getActiveDocument

        ' blinkCount cycles through 0 to 9, so it stays bounded however long the timer runs. It is
        ' a field of the form, so its value carries over between ticks.
        blinkCount = (blinkCount + 1) Mod 10

        If var_global.verificaLibrettiDaRielaborare(doc) Then
            ' The label is visible while blinkCount is below 7. For counts 0 to 6 it shows, and
            ' for 7, 8 and 9 it hides, giving 7 visible ticks out of every 10.
            WarningLabel.Visible = blinkCount < 7
        Else
            ' With nothing left to reprocess, the label is hidden whatever the blink phase is.
            WarningLabel.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Clicking the warning label sends the same command, message 2032, as
    ''' RibbonButtonVedilibretto.
    ''' </summary>
    Private Sub WarningLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningLabel.Click
        InviaComando(MsgLoaderImp.GetMsg(2032), True) 'Visualizza Libretto
    End Sub
    Private Sub RibbonButtonR20_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonR20.Click
        InviaComando("r20", True)
    End Sub
    Private Sub RibbonButtonR1Plus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonR1Plus.Click
        InviaComando("r1plus", True)
    End Sub
    Private Sub RibbonButtonChiamaLibretto_Click(sender As Object, e As EventArgs) Handles RibbonButtonChiamaLibretto.Click
        InviaComando(MsgLoaderImp.GetMsg(2031), True) 'Chiama libretto
    End Sub
    Private Sub RibbonButtonVedilibretto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonVedilibretto.Click
        InviaComando(MsgLoaderImp.GetMsg(2032), True) 'Visualizza Libretto
    End Sub
    Private Sub RibbonOrbMenuCheckUpdates_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuCheckUpdates.Click
        ' Passes the major version number to the updater. The False argument is forwarded to
        ' CheckForUpdates unchanged.
        Dim cubeMgrUpdater As New ProgramUpdater(VersionCheck.getVersionMajor)
        cubeMgrUpdater.CheckForUpdates(False)
    End Sub
    ''' <summary>
    ''' This handler and RibbonButtonLibrettoElaborato_Click send the same command, message 945 with
    ''' argument 1.
    ''' </summary>
    Private Sub RibbonButtonPregeoElaborato_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonPregeoElaborato.Click
        InviaComando(MsgLoaderImp.GetMsg(945), 1)
    End Sub
    Private Sub RibbonButtonFileDat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonFileDat.Click
        InviaComando(MsgLoaderImp.GetMsg(2033), True)
    End Sub
    Private Sub RibbonButtonLibrettoElaborato_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonLibrettoElaborato.Click
        InviaComando(MsgLoaderImp.GetMsg(945), 1)
    End Sub
    Private Sub RibbonButtontaslapuntitopo_Click(sender As Object, e As EventArgs) Handles RibbonButtontaslapuntitopo.Click
        InviaComando(MsgLoaderImp.GetMsg(2499), True)
    End Sub
    Private Sub PicCAD3D_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
    ''' <summary>
    ''' This handler sends the same command as RibbonButtonFileDat_Click.
    ''' </summary>
    Private Sub RibbonButtonFileDat_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFileDat_1.Click
        InviaComando(MsgLoaderImp.GetMsg(2033), True)
    End Sub
    Private Sub RibbonButtonCopiaImmagine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonCopiaImmagine.Click
        InviaComando(MsgLoaderImp.GetMsg(2034), True)
    End Sub
    Private Sub RibbonButtonCopiaDB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonCopiaDB.Click
        InviaComando(MsgLoaderImp.GetMsg(2035), True)
    End Sub
    Private Sub RibbonButtonPredefinito_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPredefinito.Click
        InviaComando(MsgLoaderImp.GetMsg(2543), False)
    End Sub
    ''' <summary>
    ''' Moves the active document to a predefined reference system chosen in Frm_refDatum. Nothing
    ''' is applied to the document through SetRefSysParams unless the user accepts the dialog.
    ''' </summary>
    Public Sub SistemaPredefinito()

        Dim doc As CubeDocument = var_global.getActiveDocument
        Dim pts As CubePuntiTopo = doc.GetPuntiTopo
        Dim ref As CubeRefSys = doc.GetRefSys
        Dim fb As CubeFieldbook = doc.GetFieldbook
        Dim params As CubeRefSys.RefSysParams
        params = ref.GetRefSysParams(True)

        ' A document still on the default reference system gets a warning first. Cancelling it
        ' leaves the method before any parameter is changed.
        If params.refSysType = CubeRefSys.RefSysTypeEnum.CS_DEFAULT_RS Then
            If MessageBox.Show(MsgLoaderImp.GetMsg(2525), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        ' Coming from the default system, the type is switched to CS_PREDEF and the predefined
        ' parameters are initialised. The fieldbook is then asked to set up the UTM WGS84 zone
        ' from these parameters. A document that is already predefined keeps its current
        ' parameters as the dialog's starting value.
        If params.refSysType = CubeRefSys.RefSysTypeEnum.CS_DEFAULT_RS Then

            params.refSysType = CubeRefSys.RefSysTypeEnum.CS_PREDEF
            params.InitPredefinedParams()

            'Color and set grid automatically
            fb.EnableAutoZoneUTMWGS84(params)

        End If

        ' The dialog starts from params.gps_predef and writes the user's choice back into
        ' defRefSys.SistemaRiferimento, which is read again once the dialog is accepted.
        Dim defRefSys = New Frm_refDatum.RefDatumDlgParams
        defRefSys.SistemaRiferimento = params.gps_predef
        Dim formRef As New Frm_refDatum(defRefSys, False) '-start the Datum reference system form
        formRef.ShowDialog()
        ' The order below matters. The coordinates are saved while the old system is still set,
        ' then the new parameters are applied. Only after that are the surveys recalculated, the
        ' entities updated, the fieldbook lines rebuilt and the graphics regenerated.
        If Not formRef.Annulla Then

            'Save the current terrain coords
            pts.SaveCurrentCoords(Nothing)

            params.gps_predef = defRefSys.SistemaRiferimento
            ref.SetRefSysParams(params)
            ' When the dialog's set-default box is checked, the accepted reference system is also
            ' written to an ini file in the machine-wide common application data folder.
            If formRef.cbSetDefault.Checked Then
                Dim fnam As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ObsatoSrl\CubeMgrRefSys.ini"
                ref.WriteOnFile(fnam)
            End If

            fb.RecalcSurveys(Nothing)

            'Update the entities in the new ref system
            UpdateEntitiesAfterRefSystemChange(New UpdateEntitiesAfterRefSystemChangeParams With {.doNotChangeTheViewLimits = False, .doNotMoveEntityVerticesWhichAreNotOverATopoPoint = False})

            CostruisceLineeLibretto()
            RigeneraGrafica(False)
        End If
        ' The dialog is disposed whether it was accepted or cancelled.
        formRef.Dispose()
    End Sub

    'return False when a predefined system was selected and the change of ref system was canceled
    Public Function SistemaPredefinitoEx(Optional ByRef suggestedLLH() As CubeDoc.Types.co3g = Nothing) As Boolean

        ' Works like SistemaPredefinito with three differences. It returns whether the new system
        ' was accepted, it can use a suggested latitude and longitude to pick the UTM zone, and it
        ' never writes the default ini file. The result is also False when the opening warning is
        ' cancelled.
        Dim doc As CubeDocument = var_global.getActiveDocument
        Dim pts As CubePuntiTopo = doc.GetPuntiTopo
        Dim ref As CubeRefSys = doc.GetRefSys
        Dim fb As CubeFieldbook = doc.GetFieldbook
        Dim params As CubeRefSys.RefSysParams
        params = ref.GetRefSysParams(True)

        ' Cancelling the warning returns False before anything is changed or shown.
        If params.refSysType = CubeRefSys.RefSysTypeEnum.CS_DEFAULT_RS Then
            If MessageBox.Show(MsgLoaderImp.GetMsg(2525), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                Return False
            End If
        End If

        If params.refSysType = CubeRefSys.RefSysTypeEnum.CS_DEFAULT_RS Then

            params.refSysType = CubeRefSys.RefSysTypeEnum.CS_PREDEF
            params.InitPredefinedParams()

            'Color and set grid automatically
            If Not IsNothing(suggestedLLH) Then
                ' Only the first element of suggestedLLH is read. A caller that passes an array
                ' must give it at least one element.
                params.EnableAutoZoneUTMWGS84(suggestedLLH(0).Lat, suggestedLLH(0).Lon, True)
            Else
                fb.EnableAutoZoneUTMWGS84(params)
            End If

        ElseIf Not IsNothing(suggestedLLH) Then
            ' For a system that is already predefined, the zone is recomputed from the suggested
            ' point only when the projection text contains "UTM zone". Any other projection is
            ' left as it is.
            If params.gps_predef.Proiezione.Contains("UTM zone") Then
                params.EnableAutoZoneUTMWGS84(suggestedLLH(0).Lat, suggestedLLH(0).Lon, True)
            End If
        End If

        Dim defRefSys = New Frm_refDatum.RefDatumDlgParams
        defRefSys.SistemaRiferimento = params.gps_predef
        ' This call passes True as the second constructor argument, where SistemaPredefinito
        ' passes False.
        Dim formRef As New Frm_refDatum(defRefSys, True) '-start the Datum reference system form
        formRef.ShowDialog()
        ' The dialog's outcome is captured before the form is disposed, so it can still be
        ' returned at the end.
        Dim acceptRefSys As Boolean = Not formRef.Annulla
        If acceptRefSys Then

            'Save the current terrain coords
            pts.SaveCurrentCoords(Nothing)

            params.gps_predef = defRefSys.SistemaRiferimento
            ref.SetRefSysParams(params)
            ' The same refresh sequence as in SistemaPredefinito follows, with the coordinates
            ' saved before the parameters are replaced.
            fb.RecalcSurveys(Nothing)

            'Update the entities in the new ref system
            UpdateEntitiesAfterRefSystemChange(New UpdateEntitiesAfterRefSystemChangeParams With {.doNotChangeTheViewLimits = False, .doNotMoveEntityVerticesWhichAreNotOverATopoPoint = False})

            CostruisceLineeLibretto()
            RigeneraGrafica(False)
        End If
        formRef.Dispose()
        Return acceptRefSys

    End Function
    'Sistema locale
    Private Sub RibbonButtonSistemaLocale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSistemaLocale.Click


        ' Opens the local reference system editor, seeded with every topographic point's local
        ' position and its average geographic coordinates at ground level.
        Dim doc As CubeDocument = var_global.getActiveDocument
        Dim pts As CubePuntiTopo = doc.GetPuntiTopo
        Dim ref As CubeRefSys = doc.GetRefSys
        Dim fb As CubeFieldbook = doc.GetFieldbook


        Dim params As CubeRefSys.RefSysParams
        params = ref.GetRefSysParams(True)

        ' The warning appears only when moving away from a non-default system. A document already
        ' on the default system goes straight to the point list.
        If params.refSysType <> CubeRefSys.RefSysTypeEnum.CS_DEFAULT_RS Then
            If MessageBox.Show(MsgLoaderImp.GetMsg(2524), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        Dim pointList As New CubeDoc.GeoPlusLocalsPtList
        'Passo tutti i punti del rilievo Geo+locali
        Dim countPts = pts.GetCount()
        ' Points are indexed from 1 to GetCount. With no points the loop does not run and the list
        ' stays empty.
        For i = 1 To countPts

            Dim thisPt = pts.PointByIndex(i)

            'inserisco un punto di controllo che riporta  nel Geo+locale le coordinate globali e locali
            Dim control_pt_ref = pointList.AddNewPtAndGetRefToIt()
            control_pt_ref.name = thisPt.Nome
            ' The geographic part is filled with NaN first, so any value that
            ' GetAverageGeoDegCoordsAtGround leaves unset reads as NaN rather than as a leftover
            ' number.
            control_pt_ref.geo.SetAllNaNs()
            control_pt_ref.loc = thisPt.Pos
            thisPt.GetAverageGeoDegCoordsAtGround(control_pt_ref.geo) 'Valuto l'angolo medio sferico e lo trasformo



        Next


        ' Each loop pass adds exactly one entry, so an empty list means the document has no
        ' topographic points at all.
        If pointList.GetCount = 0 Then 'If the point list is void then exit
            MessageBox.Show(MsgLoaderImp.GetMsg(11323), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DialogResult = DialogResult.Cancel
            Exit Sub
        End If


        ' The editor gets the document and the point list, is marked as editing the current local
        ' system, and is told to recalculate the given points when it closes.
        Dim callingParams As frm_Locale.EditLocalRefSysParams
        callingParams.editingCurrentLocalSystem = True
        callingParams.doc = doc
        callingParams.givenPoints = pointList 'passo la lista di punti del geo locale
        callingParams.recalcGivenPointsOnExit = True

        Dim formLocale As New frm_Locale(callingParams)
        ' Unlike the predefined paths, this handler does not call SetRefSysParams itself. After OK
        ' it only runs the same refresh sequence of saving coordinates, recalculating surveys,
        ' updating entities, rebuilding lines and redrawing.
        If formLocale.ShowDialog() = DialogResult.OK Then
            'Save the current terrain coords
            pts.SaveCurrentCoords(Nothing)
            doc.GetFieldbook.RecalcSurveys(Nothing)
            'Update the entities in the new ref system
            UpdateEntitiesAfterRefSystemChange(New UpdateEntitiesAfterRefSystemChangeParams With {.doNotChangeTheViewLimits = False, .doNotMoveEntityVerticesWhichAreNotOverATopoPoint = False})

            CostruisceLineeLibretto()
            RigeneraGrafica(False)
        End If

        ' The editor is both closed and disposed whatever the dialog result was.
        formLocale.Close()
        formLocale.Dispose()

    End Sub
    Private Sub RibbonOrbGestioneLavoro_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonOrbGestioneLavoro.Click
        InviaComando(MsgLoaderImp.GetMsg(2036), False) 'Comando per la gestione del lavoro
    End Sub
    Private Sub RibbonOrbMenuAttivazione_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonOrbMenuAttivazione.Click
        ' When isCubeLink is set, only a message box is shown and the activation dialog is never
        ' opened.
        If ModuleAppID.isCubeLink Then
            'Attenzione: questa versione richiede l'attivazione con una chiave dedicata.
            MessageBox.Show(MsgLoaderImp.GetMsg(1378), MsgLoaderImp.GetMsg(1379), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Else
            ' The activation dialog is owned by this form, and the Using block disposes it once it
            ' closes.
            Using f As New Cube_mgr_activation(False, False) : f.ShowDialog(Me) : End Using
        End If

    End Sub


    'show/hide schema libretto
    Private Sub RibbonCheckBoxFbSchemaOnOff_CheckBoxCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonCheckBoxFbSchemaOnOff.CheckBoxCheckChanged
        ' Copies the ribbon check state into the shared schema flag and redraws so the change
        ' shows at once.
        mSchemaLibretto.schemaLibrettoOn = RibbonCheckBoxFbSchemaOnOff.Checked

        RigeneraGrafica(False)

    End Sub
    ''' <summary>
    ''' The Click handler flips Checked itself, then stores the flag and redraws in the same way as
    ''' the check-changed handler.
    ''' </summary>
    Private Sub RibbonCheckBoxFbSchemaOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonCheckBoxFbSchemaOnOff.Click
        RibbonCheckBoxFbSchemaOnOff.Checked = Not RibbonCheckBoxFbSchemaOnOff.Checked
        mSchemaLibretto.schemaLibrettoOn = RibbonCheckBoxFbSchemaOnOff.Checked
        RigeneraGrafica(False)
    End Sub

    Private Sub RibbonBtnOpenFbSchemaDlg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonBtnOpenFbSchemaDlg.Click
        ' The dialog edits mSchemaLibretto.variabiliSchemaLibretto. Only on OK are these values
        ' saved to My.Settings and the lines and graphics rebuilt.
        Dim variabiliSchemaLibrettoForm = New frm_SchemaLibretto(mSchemaLibretto.variabiliSchemaLibretto)
        If variabiliSchemaLibrettoForm.ShowDialog() = DialogResult.OK Then
            'devo aggiornare le costanti globali e ricostruire lo schema sul doc attivo
            mSchemaLibretto.variabiliSchemaLibretto.storeInSettings(My.Settings)

            ' The fieldbook lines are rebuilt before the redraw, so the schema drawn uses the
            ' values just stored.
            CostruisceLineeLibretto()
            RigeneraGrafica(False)
        End If
        variabiliSchemaLibrettoForm.Dispose()

    End Sub
    Private Sub RibbonButtonR2W_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonR2W.Click
    End Sub
    Private Sub RibbonButtonCopiaGrigliatiIGM_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonCopiaGrigliatiIGM.Click
        InviaComando(MsgLoaderImp.GetMsg(2683), True)
    End Sub
    Private Sub RibbonButtonCopiaGeoide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonCopiaGeoide.Click
        InviaComando(MsgLoaderImp.GetMsg(2705), True)
    End Sub

    ''' <summary>
    ''' These handlers send fixed command text for each import source, not localized messages.
    ''' </summary>
    Private Sub RibbonButtonFieldGenius_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonFieldGenius.Click
        InviaComando("r2wfg", True)
    End Sub
    Private Sub RibbonButtonSurvCE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonSurvCE.Click
        InviaComando("r2wsc", True)
    End Sub
    Private Sub RibbonButtonAntasMobile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonAntasMobile.Click
        InviaComando("r2wam", True)
    End Sub

    Private Sub RibbonButtonNuovoLibretto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonNuovoLibretto.Click
        InviaComando(MsgLoaderImp.GetMsg(2498), True)
    End Sub
    ''' <summary>
    ''' The export handlers also send fixed command strings, each naming its output format directly.
    ''' </summary>
    Private Sub RibbonButtonER1plus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonER1plus.Click
        InviaComando("expr1plus", True)
    End Sub
    Private Sub RibbonButtonER2Plus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonER2Plus.Click
        InviaComando("expr2plus", True)
    End Sub
    Private Sub RibbonButtonER2LPlus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonER2LPlus.Click
        InviaComando("expr2lplus", True)
    End Sub
    Private Sub RibbonButtonE_RAW_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonE_RAW.Click
        InviaComando("expr2plusraw", True)
    End Sub
    Private Sub RibbonOrbRelNotes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonOrbRelNotes.Click
        ' Shows the update information dialog modally, then closes and disposes it.
        Dim form_UpdInfo As New frm_UpdInfo
        form_UpdInfo.ShowDialog()
        form_UpdInfo.Close()
        form_UpdInfo.Dispose()
    End Sub
    Private Sub RibbonButtonE_RW5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonE_RW5.Click
        InviaComando("expr2plusrw5", True)
    End Sub
    Private Sub RibbonButtonEAntas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonEAntas.Click
        InviaComando("expr2wcsv", True)
    End Sub
    Private Sub RibbonButtonEGSI16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonEGSI16.Click
        InviaComando("expgsi16", True)
    End Sub
    Private Sub RibbonButtonEGSI8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonEGSI8.Click
        InviaComando("expgsi8", True)
    End Sub
    Private Sub RibbonButtonContAutomaticoClick(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonContAutomatico.Click
        InviaComando(MsgLoaderImp.GetMsg(2520), True)
    End Sub

    ''' <summary>
    ''' These three handlers have no Handles clause, so a click reaches them only if they are
    ''' attached to a control with AddHandler.
    ''' </summary>
    Private Sub imp_Rito_RibbonButtonStopGo_Click(ByVal sender As Object, ByVal e As EventArgs)
        InviaComando(MsgLoaderImp.GetMsg(63194), True)
    End Sub

    Private Sub imp_Rito_RibbonButtonPPKinematic_Click(ByVal sender As Object, ByVal e As EventArgs)
        InviaComando(MsgLoaderImp.GetMsg(63337), True)
    End Sub

    Private Sub imp_Rito_RibbonButtonStaticoSingola_Click(ByVal sender As Object, ByVal e As EventArgs)
        InviaComando(MsgLoaderImp.GetMsg(63195), True)
    End Sub


End Class

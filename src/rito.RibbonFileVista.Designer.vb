Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonButtonExpBMP.SmallImage = CType(resources.GetObject("RibbonButtonExpBMP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpBMP.Text = "Esporta su file immagine (Bmp, Jpg, ecc...)"
        Me.RibbonButtonExpGoogle.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpGoogle.Image = CType(resources.GetObject("RibbonButtonExpGoogle.Image"), System.Drawing.Image)
        Me.RibbonButtonExpGoogle.LargeImage = CType(resources.GetObject("RibbonButtonExpGoogle.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpGoogle.Name = "RibbonButtonExpGoogle"
        Me.RibbonButtonExpGoogle.SmallImage = CType(resources.GetObject("RibbonButtonExpGoogle.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpGoogle.Text = "Esporta in Google (file kmz)"
        Me.RibbonButtonExpShape.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpShape.Image = CType(resources.GetObject("RibbonButtonExpShape.Image"), System.Drawing.Image)
        Me.RibbonButtonExpShape.LargeImage = CType(resources.GetObject("RibbonButtonExpShape.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpShape.Name = "RibbonButtonExpShape"
        Me.RibbonButtonExpShape.SmallImage = CType(resources.GetObject("RibbonButtonExpShape.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpShape.Text = "File ESRI Shape (shp)"
        Me.RibbonButtonExpPregeo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpPregeo.Image = CType(resources.GetObject("RibbonButtonExpPregeo.Image"), System.Drawing.Image)
        Me.RibbonButtonExpPregeo.LargeImage = CType(resources.GetObject("RibbonButtonExpPregeo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpPregeo.Name = "RibbonButtonExpPregeo"
        Me.RibbonButtonExpPregeo.SmallImage = CType(resources.GetObject("RibbonButtonExpPregeo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpPregeo.Text = "Esporta Pregeo"
        Me.RibbonOrbMenuItemImpostazioni.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemImpostazioni.Image = CType(resources.GetObject("RibbonOrbMenuItemImpostazioni.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostazioni.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemImpostazioni.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostazioni.Name = "RibbonOrbMenuItemImpostazioni"
        Me.RibbonOrbMenuItemImpostazioni.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemImpostazioni.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostazioni.Text = "Impostazioni programma"
        Me.RibbonOrbMenuItemImpostaStili.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonSeparator4)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonEditTipoLinea)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonEditCampit)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonEditSimbPto)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonSeparator6)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonStileStampa)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonStileQuote)
        Me.RibbonOrbMenuItemImpostaStili.Image = CType(resources.GetObject("RibbonOrbMenuItemImpostaStili.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostaStili.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemImpostaStili.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostaStili.Name = "RibbonOrbMenuItemImpostaStili"
        Me.RibbonOrbMenuItemImpostaStili.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemImpostaStili.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostaStili.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonOrbMenuItemImpostaStili.Text = "Imposta stili grafici"
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        Me.RibbonSeparator4.Text = "Imposta stili per le entità grafiche"
        Me.RibbonButtonEditTipoLinea.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEditTipoLinea.Image = CType(resources.GetObject("RibbonButtonEditTipoLinea.Image"), System.Drawing.Image)
        Me.RibbonButtonEditTipoLinea.LargeImage = CType(resources.GetObject("RibbonButtonEditTipoLinea.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEditTipoLinea.Name = "RibbonButtonEditTipoLinea"
        Me.RibbonButtonEditTipoLinea.SmallImage = CType(resources.GetObject("RibbonButtonEditTipoLinea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditTipoLinea.Text = "Editor dei tipi linea"
        Me.RibbonButtonEditCampit.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEditCampit.Image = CType(resources.GetObject("RibbonButtonEditCampit.Image"), System.Drawing.Image)
        Me.RibbonButtonEditCampit.LargeImage = CType(resources.GetObject("RibbonButtonEditCampit.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEditCampit.Name = "RibbonButtonEditCampit"
        Me.RibbonButtonEditCampit.SmallImage = CType(resources.GetObject("RibbonButtonEditCampit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditCampit.Text = "Editor delle campiture"
        Me.RibbonButtonEditSimbPto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEditSimbPto.Image = CType(resources.GetObject("RibbonButtonEditSimbPto.Image"), System.Drawing.Image)
        Me.RibbonButtonEditSimbPto.LargeImage = CType(resources.GetObject("RibbonButtonEditSimbPto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEditSimbPto.Name = "RibbonButtonEditSimbPto"
        Me.RibbonButtonEditSimbPto.SmallImage = CType(resources.GetObject("RibbonButtonEditSimbPto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditSimbPto.Text = "Editor dei simboli di punto"
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        Me.RibbonButtonStileStampa.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonStileStampa.Image = CType(resources.GetObject("RibbonButtonStileStampa.Image"), System.Drawing.Image)
        Me.RibbonButtonStileStampa.LargeImage = CType(resources.GetObject("RibbonButtonStileStampa.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStileStampa.Name = "RibbonButtonStileStampa"
        Me.RibbonButtonStileStampa.SmallImage = CType(resources.GetObject("RibbonButtonStileStampa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStileStampa.Text = "Stili di stampa"
        Me.RibbonButtonStileQuote.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonStileQuote.Image = CType(resources.GetObject("RibbonButtonStileQuote.Image"), System.Drawing.Image)
        Me.RibbonButtonStileQuote.LargeImage = CType(resources.GetObject("RibbonButtonStileQuote.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStileQuote.Name = "RibbonButtonStileQuote"
        Me.RibbonButtonStileQuote.SmallImage = CType(resources.GetObject("RibbonButtonStileQuote.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStileQuote.Text = "Stili di quotatura"
        Me.RibbonOrbCopiaUtilità.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonSeparator1)
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonButtonCopiaImmagine)
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonButtonCopiaDB)
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonButtonCopiaGrigliatiIGM)
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonButtonCopiaGeoide)
        Me.RibbonOrbCopiaUtilità.Image = CType(resources.GetObject("RibbonOrbCopiaUtilità.Image"), System.Drawing.Image)
        Me.RibbonOrbCopiaUtilità.LargeImage = CType(resources.GetObject("RibbonOrbCopiaUtilità.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbCopiaUtilità.Name = "RibbonOrbCopiaUtilità"
        Me.RibbonOrbCopiaUtilità.SmallImage = CType(resources.GetObject("RibbonOrbCopiaUtilità.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbCopiaUtilità.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonOrbCopiaUtilità.Text = "Carica file di utilità"
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        Me.RibbonSeparator1.Text = "Carica file di utilità"
        Me.RibbonButtonCopiaImmagine.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCopiaImmagine.Image = CType(resources.GetObject("RibbonButtonCopiaImmagine.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaImmagine.LargeImage = CType(resources.GetObject("RibbonButtonCopiaImmagine.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaImmagine.Name = "RibbonButtonCopiaImmagine"
        Me.RibbonButtonCopiaImmagine.SmallImage = CType(resources.GetObject("RibbonButtonCopiaImmagine.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaImmagine.Text = "Carica file di immagine"
        Me.RibbonButtonCopiaDB.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCopiaDB.Image = CType(resources.GetObject("RibbonButtonCopiaDB.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaDB.LargeImage = CType(resources.GetObject("RibbonButtonCopiaDB.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaDB.Name = "RibbonButtonCopiaDB"
        Me.RibbonButtonCopiaDB.SmallImage = CType(resources.GetObject("RibbonButtonCopiaDB.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaDB.Text = "Carica file Data Base"
        Me.RibbonButtonCopiaGrigliatiIGM.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCopiaGrigliatiIGM.Image = CType(resources.GetObject("RibbonButtonCopiaGrigliatiIGM.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaGrigliatiIGM.LargeImage = CType(resources.GetObject("RibbonButtonCopiaGrigliatiIGM.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaGrigliatiIGM.Name = "RibbonButtonCopiaGrigliatiIGM"
        Me.RibbonButtonCopiaGrigliatiIGM.SmallImage = CType(resources.GetObject("RibbonButtonCopiaGrigliatiIGM.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaGrigliatiIGM.Text = "Carica grigliati IGM"
        Me.RibbonButtonCopiaGeoide.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCopiaGeoide.Image = CType(resources.GetObject("RibbonButtonCopiaGeoide.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaGeoide.LargeImage = CType(resources.GetObject("RibbonButtonCopiaGeoide.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaGeoide.Name = "RibbonButtonCopiaGeoide"
        Me.RibbonButtonCopiaGeoide.SmallImage = CType(resources.GetObject("RibbonButtonCopiaGeoide.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaGeoide.Text = "Carica geoidi"
        Me.RibbonOrbGestioneLavoro.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbGestioneLavoro.Image = CType(resources.GetObject("RibbonOrbGestioneLavoro.Image"), System.Drawing.Image)
        Me.RibbonOrbGestioneLavoro.LargeImage = CType(resources.GetObject("RibbonOrbGestioneLavoro.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbGestioneLavoro.Name = "RibbonOrbGestioneLavoro"
        Me.RibbonOrbGestioneLavoro.SmallImage = CType(resources.GetObject("RibbonOrbGestioneLavoro.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbGestioneLavoro.Text = "Composizione del lavoro"
        Me.RibbonOrbMenuCheckUpdates.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuCheckUpdates.Image = CType(resources.GetObject("RibbonOrbMenuCheckUpdates.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuCheckUpdates.LargeImage = CType(resources.GetObject("RibbonOrbMenuCheckUpdates.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuCheckUpdates.Name = "RibbonOrbMenuCheckUpdates"
        Me.RibbonOrbMenuCheckUpdates.SmallImage = CType(resources.GetObject("RibbonOrbMenuCheckUpdates.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuCheckUpdates.Text = "Check updates"
        Me.RibbonOrbMenuAttivazione.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuAttivazione.Image = CType(resources.GetObject("RibbonOrbMenuAttivazione.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuAttivazione.LargeImage = CType(resources.GetObject("RibbonOrbMenuAttivazione.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuAttivazione.Name = "RibbonOrbMenuAttivazione"
        Me.RibbonOrbMenuAttivazione.SmallImage = CType(resources.GetObject("RibbonOrbMenuAttivazione.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuAttivazione.Text = "Attivazione Cube Manager"
        Me.RibbonOrbOptionButtonChiudi.Image = CType(resources.GetObject("RibbonOrbOptionButtonChiudi.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonChiudi.LargeImage = CType(resources.GetObject("RibbonOrbOptionButtonChiudi.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonChiudi.Name = "RibbonOrbOptionButtonChiudi"
        Me.RibbonOrbOptionButtonChiudi.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonChiudi.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonChiudi.Text = "Chiudi (Uscita)"
        Me.RibbonOrbOptionButtonChiudi.ToolTip = "Comando: FINE"
        Me.RibbonOrbOptionButtonChiudi.ToolTipTitle = "Fine della sessione di lavoro"
        Me.RibbonOrbOptionButtonConfig.Image = CType(resources.GetObject("RibbonOrbOptionButtonConfig.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonConfig.LargeImage = CType(resources.GetObject("RibbonOrbOptionButtonConfig.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonConfig.Name = "RibbonOrbOptionButtonConfig"
        Me.RibbonOrbOptionButtonConfig.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonConfig.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonConfig.Text = "Informazioni"
        Me.RibbonOrbOptionButtonConfig.ToolTip = "Comando: INFOSU"
        Me.RibbonOrbOptionButtonConfig.ToolTipTitle = "Informazioni sul programma e sulla licenza"
        Me.RibbonOrbOptionButtonGuida.Image = CType(resources.GetObject("RibbonOrbOptionButtonGuida.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonGuida.LargeImage = CType(resources.GetObject("RibbonOrbOptionButtonGuida.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonGuida.Name = "RibbonOrbOptionButtonGuida"
        Me.RibbonOrbOptionButtonGuida.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonGuida.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonGuida.Text = "Guida in linea"
        Me.RibbonOrbRelNotes.Image = CType(resources.GetObject("RibbonOrbRelNotes.Image"), System.Drawing.Image)
        Me.RibbonOrbRelNotes.LargeImage = CType(resources.GetObject("RibbonOrbRelNotes.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbRelNotes.Name = "RibbonOrbRelNotes"
        Me.RibbonOrbRelNotes.SmallImage = CType(resources.GetObject("RibbonOrbRelNotes.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbRelNotes.Text = "Release notes"

        Me.RibbonButtonNuovo.Image = CType(resources.GetObject("RibbonButtonNuovo.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovo.LargeImage = CType(resources.GetObject("RibbonButtonNuovo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNuovo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNuovo.Name = "RibbonButtonNuovo"
        Me.RibbonButtonNuovo.SmallImage = CType(resources.GetObject("RibbonButtonNuovo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovo.Text = "RibbonButton1"
        Me.RibbonButtonNuovo.ToolTip = "comando: NUOVO"
        Me.RibbonButtonNuovo.ToolTipTitle = "Nuovo lavoro"
        Me.RibbonButtonApri.Image = CType(resources.GetObject("RibbonButtonApri.Image"), System.Drawing.Image)
        Me.RibbonButtonApri.LargeImage = CType(resources.GetObject("RibbonButtonApri.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonApri.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonApri.Name = "RibbonButtonApri"
        Me.RibbonButtonApri.SmallImage = CType(resources.GetObject("RibbonButtonApri.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonApri.Text = "RibbonButton2"
        Me.RibbonButtonApri.ToolTip = "comando: APRI"
        Me.RibbonButtonApri.ToolTipTitle = "Apre un lavoro"
        Me.RibbonButtonSalva.Image = CType(resources.GetObject("RibbonButtonSalva.Image"), System.Drawing.Image)
        Me.RibbonButtonSalva.LargeImage = CType(resources.GetObject("RibbonButtonSalva.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSalva.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonSalva.Name = "RibbonButtonSalva"
        Me.RibbonButtonSalva.SmallImage = CType(resources.GetObject("RibbonButtonSalva.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSalva.Text = "RibbonButton3"
        Me.RibbonButtonSalva.ToolTip = "comando: SALVA"
        Me.RibbonButtonSalva.ToolTipTitle = "Salva lavoro corrente"
        Me.RibbonButtonUndo.Image = CType(resources.GetObject("RibbonButtonUndo.Image"), System.Drawing.Image)
        Me.RibbonButtonUndo.LargeImage = CType(resources.GetObject("RibbonButtonUndo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonUndo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonUndo.Name = "RibbonButtonUndo"
        Me.RibbonButtonUndo.SmallImage = CType(resources.GetObject("RibbonButtonUndo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUndo.Text = "RibbonButton1"
        Me.RibbonButtonUndo.ToolTip = "Nessuno"
        Me.RibbonButtonUndo.ToolTipTitle = "Annulla ultimo comando"
        Me.RibbonButtonStampa.Image = CType(resources.GetObject("RibbonButtonStampa.Image"), System.Drawing.Image)
        Me.RibbonButtonStampa.LargeImage = CType(resources.GetObject("RibbonButtonStampa.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStampa.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonStampa.Name = "RibbonButtonStampa"
        Me.RibbonButtonStampa.SmallImage = CType(resources.GetObject("RibbonButtonStampa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStampa.Text = "RibbonButton1"
        Me.RibbonButtonStampa.ToolTip = "Comando: STAMPA"
        Me.RibbonButtonStampa.ToolTipTitle = "Stampa lavoro/libretto"
        Me.RibbonButtonHelp.Image = CType(resources.GetObject("RibbonButtonHelp.Image"), System.Drawing.Image)
        Me.RibbonButtonHelp.LargeImage = CType(resources.GetObject("RibbonButtonHelp.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonHelp.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonHelp.Name = "RibbonButtonHelp"
        Me.RibbonButtonHelp.SmallImage = CType(resources.GetObject("RibbonButtonHelp.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonHelp.Text = "RibbonButton1"
        Me.RibbonButtonHelp.ToolTip = "Guida in linea"
        Me.RibbonButtonHelp.ToolTipTitle = "Guida"
        Me.RibbonButtonVideo.Image = CType(resources.GetObject("RibbonButtonVideo.Image"), System.Drawing.Image)
        Me.RibbonButtonVideo.LargeImage = CType(resources.GetObject("RibbonButtonVideo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVideo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVideo.Name = "RibbonButtonVideo"
        Me.RibbonButtonVideo.SmallImage = CType(resources.GetObject("RibbonButtonVideo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVideo.Text = "RibbonButton2"
        Me.RibbonButtonVideo.ToolTip = "Video dimostrativi on-line"
        Me.RibbonButtonVideo.ToolTipTitle = "Tutorial Video"
        '
        'RibbonTabInizio
        '
        Me.RibbonTabInizio.Name = "RibbonTabInizio"
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelInOut)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelVista)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelClip)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelLayer)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelDB)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelLingua)
        Me.RibbonTabInizio.Text = "Home"
        Me.RibbonTabInizio.ToolTip = "Importa/Esporta, Vista (zoom), operazioni con gli appunti e gestione layer"
        Me.RibbonTabInizio.ToolTipImage = CType(resources.GetObject("RibbonTabInizio.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabInizio.ToolTipTitle = "Comandi principali e di avvio"
        '
        'RibbonPanelInOut
        '
        Me.RibbonPanelInOut.ButtonMoreVisible = False
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonCubeA)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonRW5)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonGeoGis)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonNewLib)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonInsMappaWWW)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonToAutoCAD)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonStampa1)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonDXFIn)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonDxfOut)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonImpPregeo1)
        Me.RibbonPanelInOut.Name = "RibbonPanelInOut"
        Me.RibbonPanelInOut.Text = "In / Out"
        '
        'RibbonButtonCubeA
        '
        Me.RibbonButtonCubeA.Image = CType(resources.GetObject("RibbonButtonCubeA.Image"), System.Drawing.Image)
        Me.RibbonButtonCubeA.LargeImage = CType(resources.GetObject("RibbonButtonCubeA.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCubeA.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCubeA.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCubeA.Name = "RibbonButtonCubeA"
        Me.RibbonButtonCubeA.SmallImage = CType(resources.GetObject("RibbonButtonCubeA.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCubeA.Text = "Importa Cube-a"
        Me.RibbonButtonCubeA.ToolTip = "comando: CUBEAIN"
        Me.RibbonButtonCubeA.ToolTipTitle = "Importa Cube-a"
        '
        'RibbonButtonRW5
        '
        Me.RibbonButtonRW5.Image = CType(resources.GetObject("RibbonButtonRW5.Image"), System.Drawing.Image)
        Me.RibbonButtonRW5.LargeImage = CType(resources.GetObject("RibbonButtonRW5.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRW5.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRW5.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRW5.Name = "RibbonButtonRW5"
        Me.RibbonButtonRW5.SmallImage = CType(resources.GetObject("RibbonButtonRW5.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRW5.Text = "Importa RW5"
        Me.RibbonButtonRW5.ToolTip = "comando: RW5IN"
        Me.RibbonButtonRW5.ToolTipTitle = "Importa RW5"
        '
        'RibbonButtonGeoGis
        '
        Me.RibbonButtonGeoGis.Image = CType(resources.GetObject("RibbonButtonGeoGis.Image"), System.Drawing.Image)
        Me.RibbonButtonGeoGis.LargeImage = CType(resources.GetObject("RibbonButtonGeoGis.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonGeoGis.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonGeoGis.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonGeoGis.Name = "RibbonButtonGeoGis"
        Me.RibbonButtonGeoGis.SmallImage = CType(resources.GetObject("RibbonButtonGeoGis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGeoGis.Text = "Importa GeoGis"
        Me.RibbonButtonGeoGis.ToolTip = "comando: GEOGISIN"
        Me.RibbonButtonGeoGis.ToolTipTitle = "Importa GeoGis"
        '
        'RibbonButtonNewLib
        '
        Me.RibbonButtonNewLib.Image = CType(resources.GetObject("RibbonButtonNewLib.Image"), System.Drawing.Image)
        Me.RibbonButtonNewLib.LargeImage = CType(resources.GetObject("RibbonButtonNewLib.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNewLib.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNewLib.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNewLib.Name = "RibbonButtonNewLib"
        Me.RibbonButtonNewLib.SmallImage = CType(resources.GetObject("RibbonButtonNewLib.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNewLib.Text = "Importa ASCII"
        Me.RibbonButtonNewLib.ToolTip = "comando: ASCIIIN"
        Me.RibbonButtonNewLib.ToolTipTitle = "Importa punti da file ASCII generico"
        '
        'RibbonButtonInsMappaWWW
        '
        Me.RibbonButtonInsMappaWWW.Image = CType(resources.GetObject("RibbonButtonInsMappaWWW.Image"), System.Drawing.Image)
        Me.RibbonButtonInsMappaWWW.LargeImage = CType(resources.GetObject("RibbonButtonInsMappaWWW.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonInsMappaWWW.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonInsMappaWWW.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonInsMappaWWW.Name = "RibbonButtonInsMappaWWW"
        Me.RibbonButtonInsMappaWWW.SmallImage = CType(resources.GetObject("RibbonButtonInsMappaWWW.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInsMappaWWW.Text = "Crea mappa"
        Me.RibbonButtonInsMappaWWW.ToolTip = "Comando: MAPPAWWW"
        Me.RibbonButtonInsMappaWWW.ToolTipTitle = "Inserisci mappa da Internet"
        '
        'RibbonButtonToAutoCAD
        '
        Me.RibbonButtonToAutoCAD.Image = CType(resources.GetObject("RibbonButtonToAutoCAD.Image"), System.Drawing.Image)
        Me.RibbonButtonToAutoCAD.LargeImage = CType(resources.GetObject("RibbonButtonToAutoCAD.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonToAutoCAD.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonToAutoCAD.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonToAutoCAD.Name = "RibbonButtonToAutoCAD"
        Me.RibbonButtonToAutoCAD.SmallImage = CType(resources.GetObject("RibbonButtonToAutoCAD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonToAutoCAD.Text = "Invia a AutoCAD"
        Me.RibbonButtonToAutoCAD.ToolTip = "Comando: INVIACAD"
        Me.RibbonButtonToAutoCAD.ToolTipTitle = "Invia le entità selezionate ad AutoCAD"
        '
        'RibbonButtonStampa1
        '
        Me.RibbonButtonStampa1.AltKey = ""
        Me.RibbonButtonStampa1.Image = CType(resources.GetObject("RibbonButtonStampa1.Image"), System.Drawing.Image)
        Me.RibbonButtonStampa1.LargeImage = CType(resources.GetObject("RibbonButtonStampa1.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStampa1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonStampa1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonStampa1.Name = "RibbonButtonStampa1"
        Me.RibbonButtonStampa1.SmallImage = CType(resources.GetObject("RibbonButtonStampa1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStampa1.Text = "Stampa"
        Me.RibbonButtonStampa1.ToolTip = "Comando: STAMPA"
        Me.RibbonButtonStampa1.ToolTipTitle = "Stampa lavoro/libretto"
        '
        'RibbonButtonDXFIn
        '
        Me.RibbonButtonDXFIn.Image = CType(resources.GetObject("RibbonButtonDXFIn.Image"), System.Drawing.Image)
        Me.RibbonButtonDXFIn.LargeImage = CType(resources.GetObject("RibbonButtonDXFIn.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDXFIn.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDXFIn.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDXFIn.Name = "RibbonButtonDXFIn"
        Me.RibbonButtonDXFIn.SmallImage = CType(resources.GetObject("RibbonButtonDXFIn.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDXFIn.Text = "Dxf/Dwg In"
        Me.RibbonButtonDXFIn.ToolTip = "Comando: DXFIN"
        Me.RibbonButtonDXFIn.ToolTipTitle = "Importa file DXF/DWG"
        '
        'RibbonButtonDxfOut
        '
        Me.RibbonButtonDxfOut.Image = CType(resources.GetObject("RibbonButtonDxfOut.Image"), System.Drawing.Image)
        Me.RibbonButtonDxfOut.LargeImage = CType(resources.GetObject("RibbonButtonDxfOut.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDxfOut.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDxfOut.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDxfOut.Name = "RibbonButtonDxfOut"
        Me.RibbonButtonDxfOut.SmallImage = CType(resources.GetObject("RibbonButtonDxfOut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDxfOut.Text = "Dxf/Dwg Out"
        Me.RibbonButtonDxfOut.ToolTip = "Comando: DXFOUT"
        Me.RibbonButtonDxfOut.ToolTipTitle = "Crea file DXF/DWG"
        '
        'RibbonButtonImpPregeo1
        '
        Me.RibbonButtonImpPregeo1.DrawDropDownIconsBar = False
        Me.RibbonButtonImpPregeo1.DropDownItems.Add(Me.RibbonButtonPregeoElaborato)
        Me.RibbonButtonImpPregeo1.DropDownItems.Add(Me.RibbonButtonFileDat)
        Me.RibbonButtonImpPregeo1.DropDownItems.Add(Me.RibbonButtonMarcatura)
        Me.RibbonButtonImpPregeo1.Image = CType(resources.GetObject("RibbonButtonImpPregeo1.Image"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo1.LargeImage = CType(resources.GetObject("RibbonButtonImpPregeo1.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonImpPregeo1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonImpPregeo1.Name = "RibbonButtonImpPregeo1"
        Me.RibbonButtonImpPregeo1.SmallImage = CType(resources.GetObject("RibbonButtonImpPregeo1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo1.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonImpPregeo1.Text = "Pregeo"
        Me.RibbonButtonImpPregeo1.ToolTip = "comando: PREGEOIN"
        Me.RibbonButtonImpPregeo1.ToolTipTitle = "Importa lavoro Pregeo (libretto elaborato)"
        '
        'RibbonButtonPregeoElaborato
        '
        Me.RibbonButtonPregeoElaborato.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPregeoElaborato.Image = CType(resources.GetObject("RibbonButtonPregeoElaborato.Image"), System.Drawing.Image)
        Me.RibbonButtonPregeoElaborato.LargeImage = CType(resources.GetObject("RibbonButtonPregeoElaborato.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoElaborato.Name = "RibbonButtonPregeoElaborato"
        Me.RibbonButtonPregeoElaborato.SmallImage = CType(resources.GetObject("RibbonButtonPregeoElaborato.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoElaborato.Text = "Libretto elaborato"
        '
        'RibbonButtonFileDat
        '
        Me.RibbonButtonFileDat.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFileDat.Image = CType(resources.GetObject("RibbonButtonFileDat.Image"), System.Drawing.Image)
        Me.RibbonButtonFileDat.LargeImage = CType(resources.GetObject("RibbonButtonFileDat.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFileDat.Name = "RibbonButtonFileDat"
        Me.RibbonButtonFileDat.SmallImage = CType(resources.GetObject("RibbonButtonFileDat.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFileDat.Text = "Importa file DAT"
        '
        'RibbonButtonMarcatura
        '
        Me.RibbonButtonMarcatura.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMarcatura.Image = CType(resources.GetObject("RibbonButtonMarcatura.Image"), System.Drawing.Image)
        Me.RibbonButtonMarcatura.LargeImage = CType(resources.GetObject("RibbonButtonMarcatura.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMarcatura.Name = "RibbonButtonMarcatura"
        Me.RibbonButtonMarcatura.SmallImage = CType(resources.GetObject("RibbonButtonMarcatura.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMarcatura.Text = "Marcatura file Rinex"
        '
        'RibbonPanelVista
        '
        Me.RibbonPanelVista.ButtonMoreVisible = False
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonZoomLim)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonZoomFin)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonZoomPto)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonVistaFinZoom)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonVistaAltro)
        Me.RibbonPanelVista.Name = "RibbonPanelVista"
        Me.RibbonPanelVista.Text = "Zoom"
        '
        'RibbonButtonZoomLim
        '
        Me.RibbonButtonZoomLim.Image = CType(resources.GetObject("RibbonButtonZoomLim.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomLim.LargeImage = CType(resources.GetObject("RibbonButtonZoomLim.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZoomLim.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonZoomLim.Name = "RibbonButtonZoomLim"
        Me.RibbonButtonZoomLim.SmallImage = CType(resources.GetObject("RibbonButtonZoomLim.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomLim.Text = "Limiti"
        Me.RibbonButtonZoomLim.ToolTip = "Comando: ZOOMLI"
        Me.RibbonButtonZoomLim.ToolTipTitle = "Zoom limiti"
        '
        'RibbonButtonZoomFin
        '
        Me.RibbonButtonZoomFin.Image = CType(resources.GetObject("RibbonButtonZoomFin.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomFin.LargeImage = CType(resources.GetObject("RibbonButtonZoomFin.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZoomFin.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonZoomFin.Name = "RibbonButtonZoomFin"
        Me.RibbonButtonZoomFin.SmallImage = CType(resources.GetObject("RibbonButtonZoomFin.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomFin.Text = "Finestra"
        Me.RibbonButtonZoomFin.ToolTip = "Comando: ZOOMFI"
        Me.RibbonButtonZoomFin.ToolTipTitle = "Zoom finestra"
        '
        'RibbonButtonZoomPto
        '
        Me.RibbonButtonZoomPto.Image = CType(resources.GetObject("RibbonButtonZoomPto.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomPto.LargeImage = CType(resources.GetObject("RibbonButtonZoomPto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonZoomPto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonZoomPto.Name = "RibbonButtonZoomPto"
        Me.RibbonButtonZoomPto.SmallImage = CType(resources.GetObject("RibbonButtonZoomPto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPto.Text = "Su punto"
        Me.RibbonButtonZoomPto.ToolTip = "Comando ZOOMPT"
        Me.RibbonButtonZoomPto.ToolTipTitle = "Zoom su punto topografico"
        '
        'RibbonButtonVistaFinZoom
        '
        Me.RibbonButtonVistaFinZoom.Image = CType(resources.GetObject("RibbonButtonVistaFinZoom.Image"), System.Drawing.Image)
        Me.RibbonButtonVistaFinZoom.LargeImage = CType(resources.GetObject("RibbonButtonVistaFinZoom.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVistaFinZoom.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonVistaFinZoom.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVistaFinZoom.Name = "RibbonButtonVistaFinZoom"
        Me.RibbonButtonVistaFinZoom.SmallImage = CType(resources.GetObject("RibbonButtonVistaFinZoom.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVistaFinZoom.Text = "Lente"
        Me.RibbonButtonVistaFinZoom.ToolTip = "Comando: FINZOOM"
        Me.RibbonButtonVistaFinZoom.ToolTipTitle = "Finestra di zoom"
        '
        'RibbonButtonVistaAltro
        '
        Me.RibbonButtonVistaAltro.DrawDropDownIconsBar = False
        Me.RibbonButtonVistaAltro.DropDownItems.Add(Me.RibbonButtonZoomPiu)
        Me.RibbonButtonVistaAltro.DropDownItems.Add(Me.RibbonButtonZoomMeno)
        Me.RibbonButtonVistaAltro.DropDownItems.Add(Me.RibbonButtonZoomPan)
        Me.RibbonButtonVistaAltro.Image = CType(resources.GetObject("RibbonButtonVistaAltro.Image"), System.Drawing.Image)
        Me.RibbonButtonVistaAltro.LargeImage = CType(resources.GetObject("RibbonButtonVistaAltro.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVistaAltro.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonVistaAltro.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVistaAltro.Name = "RibbonButtonVistaAltro"
        Me.RibbonButtonVistaAltro.SmallImage = CType(resources.GetObject("RibbonButtonVistaAltro.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVistaAltro.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonVistaAltro.Text = "Zoom ..."
        Me.RibbonButtonVistaAltro.ToolTip = "Apre opzioni zoom"
        '
        'RibbonButtonZoomPiu
        '
        Me.RibbonButtonZoomPiu.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonZoomPiu.Image = CType(resources.GetObject("RibbonButtonZoomPiu.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomPiu.LargeImage = CType(resources.GetObject("RibbonButtonZoomPiu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPiu.Name = "RibbonButtonZoomPiu"
        Me.RibbonButtonZoomPiu.SmallImage = CType(resources.GetObject("RibbonButtonZoomPiu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPiu.Text = "Zoom più"
        Me.RibbonButtonZoomPiu.ToolTip = "Comando: ZOOMPI"
        Me.RibbonButtonZoomPiu.ToolTipTitle = "Zoom più"
        '
        'RibbonButtonZoomMeno
        '
        Me.RibbonButtonZoomMeno.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonZoomMeno.Image = CType(resources.GetObject("RibbonButtonZoomMeno.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomMeno.LargeImage = CType(resources.GetObject("RibbonButtonZoomMeno.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZoomMeno.Name = "RibbonButtonZoomMeno"
        Me.RibbonButtonZoomMeno.SmallImage = CType(resources.GetObject("RibbonButtonZoomMeno.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomMeno.Text = "Zoom meno"
        Me.RibbonButtonZoomMeno.ToolTip = "Comando: ZOOMME"
        Me.RibbonButtonZoomMeno.ToolTipTitle = "Zoom meno"
        '
        'RibbonButtonZoomPan
        '
        Me.RibbonButtonZoomPan.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonZoomPan.Image = CType(resources.GetObject("RibbonButtonZoomPan.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomPan.LargeImage = CType(resources.GetObject("RibbonButtonZoomPan.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPan.Name = "RibbonButtonZoomPan"
        Me.RibbonButtonZoomPan.SmallImage = CType(resources.GetObject("RibbonButtonZoomPan.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPan.Text = "Pan dinamico"
        Me.RibbonButtonZoomPan.ToolTip = "Comando: PANDIN"
        Me.RibbonButtonZoomPan.ToolTipTitle = "Pan dinamico"
        '
        'RibbonPanelClip
        '
        Me.RibbonPanelClip.ButtonMoreVisible = False
        Me.RibbonPanelClip.Items.Add(Me.RibbonButtonCopia)
        Me.RibbonPanelClip.Items.Add(Me.RibbonButtonIncolla)
        Me.RibbonPanelClip.Name = "RibbonPanelClip"
        Me.RibbonPanelClip.Text = "Appunti"
        '
        'RibbonButtonCopia
        '
        Me.RibbonButtonCopia.Image = CType(resources.GetObject("RibbonButtonCopia.Image"), System.Drawing.Image)
        Me.RibbonButtonCopia.LargeImage = CType(resources.GetObject("RibbonButtonCopia.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCopia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCopia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCopia.Name = "RibbonButtonCopia"
        Me.RibbonButtonCopia.SmallImage = CType(resources.GetObject("RibbonButtonCopia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopia.Text = "Copia"
        Me.RibbonButtonCopia.ToolTip = "Comando: COPIAAPPUNTI"
        Me.RibbonButtonCopia.ToolTipTitle = "Copia negli appunti"
        '
        'RibbonButtonIncolla
        '
        Me.RibbonButtonIncolla.Image = CType(resources.GetObject("RibbonButtonIncolla.Image"), System.Drawing.Image)
        Me.RibbonButtonIncolla.LargeImage = CType(resources.GetObject("RibbonButtonIncolla.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonIncolla.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonIncolla.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonIncolla.Name = "RibbonButtonIncolla"
        Me.RibbonButtonIncolla.SmallImage = CType(resources.GetObject("RibbonButtonIncolla.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonIncolla.Text = "Incolla"
        Me.RibbonButtonIncolla.ToolTip = "Comando: INCOLLAAPPUNTI"
        Me.RibbonButtonIncolla.ToolTipTitle = "Incolla dagli appunti"
        '
        'RibbonPanelLayer
        '
        Me.RibbonPanelLayer.ButtonMoreEnabled = False
        Me.RibbonPanelLayer.ButtonMoreVisible = False
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonGestLayer)
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonLayerDaEnt)
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonLayerSpostaSu)
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonMenuLayer)
        Me.RibbonPanelLayer.Name = "RibbonPanelLayer"
        Me.RibbonPanelLayer.Text = "Layer"
        '
        'RibbonButtonGestLayer
        '
        Me.RibbonButtonGestLayer.Image = CType(resources.GetObject("RibbonButtonGestLayer.Image"), System.Drawing.Image)
        Me.RibbonButtonGestLayer.LargeImage = CType(resources.GetObject("RibbonButtonGestLayer.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonGestLayer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonGestLayer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonGestLayer.Name = "RibbonButtonGestLayer"
        Me.RibbonButtonGestLayer.SmallImage = CType(resources.GetObject("RibbonButtonGestLayer.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGestLayer.Text = "Gestione"
        Me.RibbonButtonGestLayer.ToolTip = "Comando: LAYER"
        Me.RibbonButtonGestLayer.ToolTipTitle = "Gestione proprietà layer"
        '
        'RibbonButtonLayerDaEnt
        '
        Me.RibbonButtonLayerDaEnt.Image = CType(resources.GetObject("RibbonButtonLayerDaEnt.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerDaEnt.LargeImage = CType(resources.GetObject("RibbonButtonLayerDaEnt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLayerDaEnt.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonLayerDaEnt.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonLayerDaEnt.Name = "RibbonButtonLayerDaEnt"
        Me.RibbonButtonLayerDaEnt.SmallImage = CType(resources.GetObject("RibbonButtonLayerDaEnt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerDaEnt.Text = "Da entità"
        Me.RibbonButtonLayerDaEnt.ToolTip = "Comando: LAYERDAENT"
        Me.RibbonButtonLayerDaEnt.ToolTipTitle = "Layer da entità selezionata"
        '
        'RibbonButtonLayerSpostaSu
        '
        Me.RibbonButtonLayerSpostaSu.Image = CType(resources.GetObject("RibbonButtonLayerSpostaSu.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerSpostaSu.LargeImage = CType(resources.GetObject("RibbonButtonLayerSpostaSu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSpostaSu.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonLayerSpostaSu.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonLayerSpostaSu.Name = "RibbonButtonLayerSpostaSu"
        Me.RibbonButtonLayerSpostaSu.SmallImage = CType(resources.GetObject("RibbonButtonLayerSpostaSu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSpostaSu.Text = "Sposta su attuale"
        Me.RibbonButtonLayerSpostaSu.ToolTip = "Comando: LAYERCORR"
        Me.RibbonButtonLayerSpostaSu.ToolTipTitle = "Sposta entità su layer corrente"
        '
        'RibbonButtonMenuLayer
        '
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerIsola)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerSpegni)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerBlocca)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerOnTutti)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerSblTutti)
        Me.RibbonButtonMenuLayer.Image = CType(resources.GetObject("RibbonButtonMenuLayer.Image"), System.Drawing.Image)
        Me.RibbonButtonMenuLayer.LargeImage = CType(resources.GetObject("RibbonButtonMenuLayer.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMenuLayer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonMenuLayer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMenuLayer.Name = "RibbonButtonMenuLayer"
        Me.RibbonButtonMenuLayer.SmallImage = CType(resources.GetObject("RibbonButtonMenuLayer.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMenuLayer.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonMenuLayer.Text = "Modifica ..."
        '
        'RibbonButtonLayerIsola
        '
        Me.RibbonButtonLayerIsola.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerIsola.Image = CType(resources.GetObject("RibbonButtonLayerIsola.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerIsola.LargeImage = CType(resources.GetObject("RibbonButtonLayerIsola.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLayerIsola.Name = "RibbonButtonLayerIsola"
        Me.RibbonButtonLayerIsola.SmallImage = CType(resources.GetObject("RibbonButtonLayerIsola.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerIsola.Text = "Isola i layer selezionati"
        Me.RibbonButtonLayerIsola.ToolTip = "Comando: LAYERISOLA"
        Me.RibbonButtonLayerIsola.ToolTipTitle = "Isola i layer selezionati"
        '
        'RibbonButtonLayerSpegni
        '
        Me.RibbonButtonLayerSpegni.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerSpegni.Image = CType(resources.GetObject("RibbonButtonLayerSpegni.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerSpegni.LargeImage = CType(resources.GetObject("RibbonButtonLayerSpegni.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSpegni.Name = "RibbonButtonLayerSpegni"
        Me.RibbonButtonLayerSpegni.SmallImage = CType(resources.GetObject("RibbonButtonLayerSpegni.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSpegni.Text = "Spegne i layer selezionati"
        Me.RibbonButtonLayerSpegni.ToolTip = "Comando: LAYERSPEGNI"
        Me.RibbonButtonLayerSpegni.ToolTipTitle = "Spegne i layer selezionati"
        '
        'RibbonButtonLayerBlocca
        '
        Me.RibbonButtonLayerBlocca.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerBlocca.Image = CType(resources.GetObject("RibbonButtonLayerBlocca.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerBlocca.LargeImage = CType(resources.GetObject("RibbonButtonLayerBlocca.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLayerBlocca.Name = "RibbonButtonLayerBlocca"
        Me.RibbonButtonLayerBlocca.SmallImage = CType(resources.GetObject("RibbonButtonLayerBlocca.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerBlocca.Text = "Blocca i layer selezionati"
        Me.RibbonButtonLayerBlocca.ToolTip = "Comando: LAYERBLOCCA"
    End Sub

End Class

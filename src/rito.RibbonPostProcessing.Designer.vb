Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart9()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        '
        'RibbonButtonSisterOut
        '
        Me.RibbonButtonSisterOut.Name = "RibbonButtonSisterOut"
        Me.RibbonButtonSisterOut.SmallImage = CType(resources.GetObject("RibbonButtonSisterOut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSisterOut.Text = "Accesso al portale Sister"
        Me.RibbonButtonSisterOut.ToolTip = "Comando: SISTEROUT"
        Me.RibbonButtonSisterOut.ToolTipTitle = "Connessione a Sister per invio PDF e gestione pratiche"
        '
        'RibbonTabPostProcessing
        '
        Me.RibbonTabPostProcessing.Name = "RibbonTabPostProcessing"
        Me.RibbonTabPostProcessing.Panels.Add(Me.RibbonPanelPostProcessing)
        Me.RibbonTabPostProcessing.Text = "Post processing"
        '
        'RibbonPanelPostProcessing
        '
        Me.RibbonPanelPostProcessing.ButtonMoreVisible = False
        Me.RibbonPanelPostProcessing.Items.Add(Me.RibbonButtonStopGo)
        Me.RibbonPanelPostProcessing.Items.Add(Me.RibbonButtonPPKinematic)
        Me.RibbonPanelPostProcessing.Items.Add(Me.RibbonButtonStaticoSingola)
        Me.RibbonPanelPostProcessing.Items.Add(Me.RibbonButtonStaticoMultipla)
        Me.RibbonPanelPostProcessing.Items.Add(Me.RibbonButtonCalcoloRete)
        Me.RibbonPanelPostProcessing.Name = "RibbonPanelPostProcessing"
        Me.RibbonPanelPostProcessing.Text = "Post Processing"
        '
        'RibbonButtonStopGo
        '
        Me.RibbonButtonStopGo.Image = CType(resources.GetObject("RibbonButtonStopGo.Image"), System.Drawing.Image)
        Me.RibbonButtonStopGo.LargeImage = CType(resources.GetObject("RibbonButtonStopGo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStopGo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonStopGo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonStopGo.Name = "RibbonButtonStopGo"
        Me.RibbonButtonStopGo.SmallImage = CType(resources.GetObject("RibbonButtonStopGo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStopGo.Text = "Stop&Go"
        Me.RibbonButtonStopGo.TextAlignment = System.Windows.Forms.RibbonItem.RibbonItemTextAlignment.Center
        '
        'RibbonButtonPPKinematic
        '
        Me.RibbonButtonPPKinematic.Image = CType(resources.GetObject("RibbonButtonPPKinematic.Image"), System.Drawing.Image)
        Me.RibbonButtonPPKinematic.LargeImage = CType(resources.GetObject("RibbonButtonPPKinematic.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPPKinematic.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPPKinematic.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonPPKinematic.Name = "RibbonButtonPPKinematic"
        Me.RibbonButtonPPKinematic.SmallImage = CType(resources.GetObject("RibbonButtonPPKinematic.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPPKinematic.Text = "Cinematico"
        Me.RibbonButtonPPKinematic.TextAlignment = System.Windows.Forms.RibbonItem.RibbonItemTextAlignment.Center
        '
        'RibbonButtonStaticoSingola
        '
        Me.RibbonButtonStaticoSingola.Image = CType(resources.GetObject("RibbonButtonStaticoSingola.Image"), System.Drawing.Image)
        Me.RibbonButtonStaticoSingola.LargeImage = CType(resources.GetObject("RibbonButtonStaticoSingola.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStaticoSingola.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonStaticoSingola.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonStaticoSingola.Name = "RibbonButtonStaticoSingola"
        Me.RibbonButtonStaticoSingola.SmallImage = CType(resources.GetObject("RibbonButtonStaticoSingola.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStaticoSingola.Text = "Statico singola"
        Me.RibbonButtonStaticoSingola.TextAlignment = System.Windows.Forms.RibbonItem.RibbonItemTextAlignment.Center
        '
        'RibbonButtonStaticoMultipla
        '
        Me.RibbonButtonStaticoMultipla.Image = CType(resources.GetObject("RibbonButtonStaticoMultipla.Image"), System.Drawing.Image)
        Me.RibbonButtonStaticoMultipla.LargeImage = CType(resources.GetObject("RibbonButtonStaticoMultipla.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStaticoMultipla.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonStaticoMultipla.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonStaticoMultipla.Name = "RibbonButtonStaticoMultipla"
        Me.RibbonButtonStaticoMultipla.SmallImage = CType(resources.GetObject("RibbonButtonStaticoMultipla.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStaticoMultipla.Text = "Statico multipla"
        Me.RibbonButtonStaticoMultipla.TextAlignment = System.Windows.Forms.RibbonItem.RibbonItemTextAlignment.Center
        '
        'RibbonButtonCalcoloRete
        '
        Me.RibbonButtonCalcoloRete.Image = CType(resources.GetObject("RibbonButtonCalcoloRete.Image"), System.Drawing.Image)
        Me.RibbonButtonCalcoloRete.LargeImage = CType(resources.GetObject("RibbonButtonCalcoloRete.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCalcoloRete.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCalcoloRete.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCalcoloRete.Name = "RibbonButtonCalcoloRete"
        Me.RibbonButtonCalcoloRete.SmallImage = CType(resources.GetObject("RibbonButtonCalcoloRete.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCalcoloRete.Text = "Calcolo rete"
        Me.RibbonButtonCalcoloRete.TextAlignment = System.Windows.Forms.RibbonItem.RibbonItemTextAlignment.Center
        '
        'RibbonTabMonitoraggio
        '
        Me.RibbonTabMonitoraggio.Name = "RibbonTabMonitoraggio"
        Me.RibbonTabMonitoraggio.Panels.Add(Me.RibbonPanelGestioneMonitoraggio)
        Me.RibbonTabMonitoraggio.Text = "Monitoraggio"
        Me.RibbonTabMonitoraggio.Visible = False
        '
        'RibbonPanelGestioneMonitoraggio
        '
        Me.RibbonPanelGestioneMonitoraggio.ButtonMoreVisible = False
        Me.RibbonPanelGestioneMonitoraggio.Items.Add(Me.RibbonButtonProgettiMonitoraggio)
        Me.RibbonPanelGestioneMonitoraggio.Name = "RibbonPanelGestioneMonitoraggio"
        Me.RibbonPanelGestioneMonitoraggio.Text = "Progetti monitoraggio"
        '
        'RibbonButtonProgettiMonitoraggio
        '
        Me.RibbonButtonProgettiMonitoraggio.Image = CType(resources.GetObject("RibbonButtonProgettiMonitoraggio.Image"), System.Drawing.Image)
        Me.RibbonButtonProgettiMonitoraggio.LargeImage = CType(resources.GetObject("RibbonButtonProgettiMonitoraggio.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProgettiMonitoraggio.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonProgettiMonitoraggio.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonProgettiMonitoraggio.Name = "RibbonButtonProgettiMonitoraggio"
        Me.RibbonButtonProgettiMonitoraggio.SmallImage = CType(resources.GetObject("RibbonButtonProgettiMonitoraggio.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProgettiMonitoraggio.Text = "Gestione progetti"
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "acqua")
        Me.ImageList.Images.SetKeyName(1, "area_interna")
        Me.ImageList.Images.SetKeyName(2, "strada")
        Me.ImageList.Images.SetKeyName(3, "staz_cele")
        Me.ImageList.Images.SetKeyName(4, "staz_gps")
        Me.ImageList.Images.SetKeyName(5, "lista_staz_gps")
        Me.ImageList.Images.SetKeyName(6, "lista_staz_cele")
        Me.ImageList.Images.SetKeyName(7, "libretti_grid")
        Me.ImageList.Images.SetKeyName(8, "libretto_grid")
        Me.ImageList.Images.SetKeyName(9, "allineam")
        Me.ImageList.Images.SetKeyName(10, "pregeo")
        Me.ImageList.Images.SetKeyName(11, "relazione")
        Me.ImageList.Images.SetKeyName(12, "dati_cens")
        Me.ImageList.Images.SetKeyName(13, "ditta")
        Me.ImageList.Images.SetKeyName(14, "tanti_allin")
        Me.ImageList.Images.SetKeyName(15, "pti_lat_long")
        Me.ImageList.Images.SetKeyName(16, "pti_xyz")
        Me.ImageList.Images.SetKeyName(17, "livellaz")
        Me.ImageList.Images.SetKeyName(18, "poligonali")
        Me.ImageList.Images.SetKeyName(19, "caposaldo")
        Me.ImageList.Images.SetKeyName(20, "mod_cens")
        Me.ImageList.Images.SetKeyName(21, "information")
        Me.ImageList.Images.SetKeyName(22, "list_sez")
        Me.ImageList.Images.SetKeyName(23, "sez_terr")
        Me.ImageList.Images.SetKeyName(24, "map-icon")
        Me.ImageList.Images.SetKeyName(25, "nuvole_gruppo")
        Me.ImageList.Images.SetKeyName(26, "nuvola_singola")
        Me.ImageList.Images.SetKeyName(27, "dem_multi")
        Me.ImageList.Images.SetKeyName(28, "dem_singolo")
        Me.ImageList.Images.SetKeyName(29, "piani_progetto")
        Me.ImageList.Images.SetKeyName(30, "piano_progetto")
        Me.ImageList.Images.SetKeyName(31, "piano_progetto_attivo")
        Me.ImageList.Images.SetKeyName(32, "sez_terr_multi")
        Me.ImageList.Images.SetKeyName(33, "mdb_info")
        Me.ImageList.Images.SetKeyName(34, "list_prf")
        Me.ImageList.Images.SetKeyName(35, "prf_terr")
        Me.ImageList.Images.SetKeyName(36, "mediaCoord")
        Me.ImageList.Images.SetKeyName(37, "punto")
        Me.ImageList.Images.SetKeyName(38, "gps")
        Me.ImageList.Images.SetKeyName(39, "dim_oriz")
        Me.ImageList.Images.SetKeyName(40, "dim_vert")
        Me.ImageList.Images.SetKeyName(41, "ts")
        Me.ImageList.Images.SetKeyName(42, "raster_list")
        Me.ImageList.Images.SetKeyName(43, "raster_sing")
        Me.ImageList.Images.SetKeyName(44, "freccia_dx")
        Me.ImageList.Images.SetKeyName(45, "fabbricato")
        Me.ImageList.Images.SetKeyName(46, "vincolo")
        Me.ImageList.Images.SetKeyName(47, "esclusione")
        Me.ImageList.Images.SetKeyName(48, "Layer")
        Me.ImageList.Images.SetKeyName(49, "list_punti")
        Me.ImageList.Images.SetKeyName(50, "part_e_cont")
        Me.ImageList.Images.SetKeyName(51, "particella")
        Me.ImageList.Images.SetKeyName(52, "edm")
        Me.ImageList.Images.SetKeyName(53, "cont_pregeo")
        Me.ImageList.Images.SetKeyName(54, "cont_pregeo_sing")
        Me.ImageList.Images.SetKeyName(55, "cont_dtm")
        Me.ImageList.Images.SetKeyName(56, "libretto")
        Me.ImageList.Images.SetKeyName(57, "fixedpt")
        Me.ImageList.Images.SetKeyName(58, "gpsStation")
        Me.ImageList.Images.SetKeyName(59, "mediaCoord_1")
        Me.ImageList.Images.SetKeyName(60, "openfbwnd")
        Me.ImageList.Images.SetKeyName(61, "open2dwnd")
        Me.ImageList.Images.SetKeyName(62, "open3dwnd")
        Me.ImageList.Images.SetKeyName(63, "tsstation")
        '
        'miniToolStrip
        '
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.CanOverflow = False
        Me.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.miniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.miniToolStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.miniToolStrip.Location = New System.Drawing.Point(169, 4)
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.Size = New System.Drawing.Size(283, 37)
        Me.miniToolStrip.TabIndex = 7
        '
        'TimerAttivazione
        '
        Me.TimerAttivazione.Interval = 1000
        '
        'TimerGraphicsRedraw
        '
        Me.TimerGraphicsRedraw.Enabled = True
        Me.TimerGraphicsRedraw.Interval = 150
        '
        'TimerFieldBooktoRelaborate
        '
        Me.TimerFieldBooktoRelaborate.Enabled = True
        Me.TimerFieldBooktoRelaborate.Interval = 150
        '
        'RibbonButtonPostprocessing
        '
        Me.RibbonButtonPostprocessing.Image = CType(resources.GetObject("RibbonButtonPostprocessing.Image"), System.Drawing.Image)
        Me.RibbonButtonPostprocessing.LargeImage = CType(resources.GetObject("RibbonButtonPostprocessing.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPostprocessing.Name = "RibbonButtonPostprocessing"
        Me.RibbonButtonPostprocessing.SmallImage = CType(resources.GetObject("RibbonButtonPostprocessing.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPostprocessing.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonPostprocessing.Text = "Post Processing"
        Me.RibbonButtonPostprocessing.TextAlignment = System.Windows.Forms.RibbonItem.RibbonItemTextAlignment.Center
        '
        'RibbonButton1
        '
        Me.RibbonButton1.Image = CType(resources.GetObject("RibbonButton1.Image"), System.Drawing.Image)
        Me.RibbonButton1.LargeImage = CType(resources.GetObject("RibbonButton1.LargeImage"), System.Drawing.Image)
        Me.RibbonButton1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton1.Name = "RibbonButton1"
        Me.RibbonButton1.SmallImage = CType(resources.GetObject("RibbonButton1.SmallImage"), System.Drawing.Image)
        Me.RibbonButton1.Text = "RibbonButton1"
        '
        'RibbonButton2
        '
        Me.RibbonButton2.Image = CType(resources.GetObject("RibbonButton2.Image"), System.Drawing.Image)
        Me.RibbonButton2.LargeImage = CType(resources.GetObject("RibbonButton2.LargeImage"), System.Drawing.Image)
        Me.RibbonButton2.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton2.Name = "RibbonButton2"
        Me.RibbonButton2.SmallImage = CType(resources.GetObject("RibbonButton2.SmallImage"), System.Drawing.Image)
        Me.RibbonButton2.Text = "RibbonButton2"
        '
        'RibbonButton3
        '
        Me.RibbonButton3.Image = CType(resources.GetObject("RibbonButton3.Image"), System.Drawing.Image)
        Me.RibbonButton3.LargeImage = CType(resources.GetObject("RibbonButton3.LargeImage"), System.Drawing.Image)
        Me.RibbonButton3.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton3.Name = "RibbonButton3"
        Me.RibbonButton3.SmallImage = CType(resources.GetObject("RibbonButton3.SmallImage"), System.Drawing.Image)
        Me.RibbonButton3.Text = "RibbonButton3"
        '
        'RibbonButton4
        '
        Me.RibbonButton4.Image = CType(resources.GetObject("RibbonButton4.Image"), System.Drawing.Image)
        Me.RibbonButton4.LargeImage = CType(resources.GetObject("RibbonButton4.LargeImage"), System.Drawing.Image)
        Me.RibbonButton4.Name = "RibbonButton4"
        Me.RibbonButton4.SmallImage = CType(resources.GetObject("RibbonButton4.SmallImage"), System.Drawing.Image)
        Me.RibbonButton4.Text = "Punto interno"
        '
        'Ribbon1
        '
        Me.Ribbon1.BackColor = System.Drawing.Color.White
        Me.Ribbon1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ribbon1.ForeColor = System.Drawing.Color.Black
        Me.Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.Minimized = False
        Me.Ribbon1.Name = "Ribbon1"
        '
        '
        '
        Me.Ribbon1.OrbDropDown.BorderRoundness = 8
        Me.Ribbon1.OrbDropDown.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemNuovo)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemApri)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemSalva)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemSalvaNome)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemSalvaCopia)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemRecenti)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemImporta)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemEsporta)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonButtonUnitàMisura)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemImpostazioni)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemImpostaStili)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbCopiaUtilità)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbGestioneLavoro)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuCheckUpdates)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuAttivazione)
        Me.Ribbon1.OrbDropDown.Name = ""
        Me.Ribbon1.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonChiudi)
        Me.Ribbon1.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonConfig)
        Me.Ribbon1.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonGuida)
        Me.Ribbon1.OrbDropDown.OptionItems.Add(Me.RibbonOrbRelNotes)
        Me.Ribbon1.OrbDropDown.Size = New System.Drawing.Size(527, 732)
        Me.Ribbon1.OrbDropDown.TabIndex = 0
        Me.Ribbon1.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.Ribbon1.OrbText = "FILE"
        '
        '
        '
        Me.Ribbon1.QuickAccessToolbar.DropDownButtonVisible = False
        Me.Ribbon1.QuickAccessToolbar.Items.Add(Me.RibbonButtonNuovo)
        Me.Ribbon1.QuickAccessToolbar.Items.Add(Me.RibbonButtonApri)
        Me.Ribbon1.QuickAccessToolbar.Items.Add(Me.RibbonButtonSalva)
        Me.Ribbon1.QuickAccessToolbar.Items.Add(Me.RibbonButtonUndo)
        Me.Ribbon1.QuickAccessToolbar.Items.Add(Me.RibbonButtonStampa)
        Me.Ribbon1.QuickAccessToolbar.Items.Add(Me.RibbonButtonHelp)
        Me.Ribbon1.QuickAccessToolbar.Items.Add(Me.RibbonButtonVideo)
        Me.Ribbon1.RibbonTabFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ribbon1.Size = New System.Drawing.Size(1249, 160)
        Me.Ribbon1.TabIndex = 2
        Me.Ribbon1.Tabs.Add(Me.RibbonTabInizio)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabCAD)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabMisure)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabTopografia)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabContorni)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabModelli3D)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabRaster)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabPregeo)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabPostProcessing)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabMonitoraggio)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(5, 26, 20, 0)
        Me.Ribbon1.TabSpacing = 4
        Me.Ribbon1.Text = "Ribbon"
        Me.Ribbon1.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        Me.Ribbon1.UseAlwaysStandardTheme = True
        '
        'RibbonButtonUnitàMisura
        '
        Me.RibbonButtonUnitàMisura.Image = CType(resources.GetObject("RibbonButtonUnitàMisura.Image"), System.Drawing.Image)
        Me.RibbonButtonUnitàMisura.LargeImage = CType(resources.GetObject("RibbonButtonUnitàMisura.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonUnitàMisura.Name = "RibbonButtonUnitàMisura"
        Me.RibbonButtonUnitàMisura.SmallImage = My.Resources.Resources.x_unitsofmeasure_32x32
        Me.RibbonButtonUnitàMisura.Text = "Unità di misura - cifre decimali"
        '
        'RibbonButtonGeo
        '
        Me.RibbonButtonGeo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonGeo.Image = CType(resources.GetObject("RibbonButtonGeo.Image"), System.Drawing.Image)
        Me.RibbonButtonGeo.LargeImage = CType(resources.GetObject("RibbonButtonGeo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonGeo.Name = "RibbonButtonGeo"
        Me.RibbonButtonGeo.SmallImage = CType(resources.GetObject("RibbonButtonGeo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGeo.Text = "Elementi di geodetica"
        '
        'rito
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1249, 667)
        Me.Controls.Add(Me.ToolStripPanel2)
        Me.Controls.Add(Me.ToolStripPanel1)
        Me.Controls.Add(Me.TabTree)
        Me.Controls.Add(Me.TbBarraComando)
        Me.Controls.Add(Me.BarraStato)
        Me.Controls.Add(Me.Ribbon1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(798, 582)
        Me.Name = "rito"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "CubeOffice"
        Me.TbBarraComando.ResumeLayout(False)
        Me.TbBarraComando.PerformLayout()
        Me.ToolStripPanel1.ResumeLayout(False)
        Me.ToolStripPanel1.PerformLayout()
        Me.tbLayer.ResumeLayout(False)
        Me.tbLayer.PerformLayout()
        Me.tbDisegno.ResumeLayout(False)
        Me.tbDisegno.PerformLayout()
        Me.tbZoom.ResumeLayout(False)
        Me.tbZoom.PerformLayout()
        Me.TbPrinc.ResumeLayout(False)
        Me.TbPrinc.PerformLayout()
        Me.TbPuntiTopo.ResumeLayout(False)
        Me.TbPuntiTopo.PerformLayout()
        Me.tbMisure.ResumeLayout(False)
        Me.tbMisure.PerformLayout()
        Me.tbLayout.ResumeLayout(False)
        Me.tbLayout.PerformLayout()
        Me.tbModifCAD.ResumeLayout(False)
        Me.tbModifCAD.PerformLayout()
        Me.ToolStripPanel2.ResumeLayout(False)
        Me.ToolStripPanel2.PerformLayout()
        Me.tbOsnap.ResumeLayout(False)
        Me.tbOsnap.PerformLayout()
        Me.TabTree.ResumeLayout(False)
        Me.TabProgetto.ResumeLayout(False)
        Me.tbTree.ResumeLayout(False)
        Me.tbTree.PerformLayout()
        Me.TabStrumenti.ResumeLayout(False)
        Me.PopMenuSelez.ResumeLayout(False)
        Me.PopMenuContorni.ResumeLayout(False)
        Me.BarraStato.ResumeLayout(False)
        Me.BarraStato.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.btnLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLayer.Image = CType(resources.GetObject("btnLayer.Image"), System.Drawing.Image)
        Me.btnLayer.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLayer.Name = "btnLayer"
        Me.btnLayer.Size = New System.Drawing.Size(28, 28)
        Me.btnLayer.ToolTipText = "Gestione proprietà layer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYER"
        '
        'btn_cmd_layer
        '
        Me.btn_cmd_layer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_cmd_layer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayerDaEntToolStripMenuItem, Me.SpostaSuLayerCorrenteToolStripMenuItem, Me.IsolaILayerToolStripMenuItem, Me.SpegniILayerSelezionatiToolStripMenuItem, Me.BloccaILayerSelezionatiToolStripMenuItem, Me.AttivaTuttiILayerToolStripMenuItem, Me.SbloccaTuttiILayerToolStripMenuItem})
        Me.btn_cmd_layer.Image = CType(resources.GetObject("btn_cmd_layer.Image"), System.Drawing.Image)
        Me.btn_cmd_layer.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btn_cmd_layer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_cmd_layer.Name = "btn_cmd_layer"
        Me.btn_cmd_layer.Size = New System.Drawing.Size(37, 28)
        Me.btn_cmd_layer.ToolTipText = "Menu gestione layer"
        '
        'LayerDaEntToolStripMenuItem
        '
        Me.LayerDaEntToolStripMenuItem.Image = CType(resources.GetObject("LayerDaEntToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LayerDaEntToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LayerDaEntToolStripMenuItem.Name = "LayerDaEntToolStripMenuItem"
        Me.LayerDaEntToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.LayerDaEntToolStripMenuItem.Text = "Layer da entità selezionata"
        Me.LayerDaEntToolStripMenuItem.ToolTipText = "Layer da entità selezionata" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LAYERDAENT"
        '
        'SpostaSuLayerCorrenteToolStripMenuItem
        '
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Image = CType(resources.GetObject("SpostaSuLayerCorrenteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SpostaSuLayerCorrenteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Name = "SpostaSuLayerCorrenteToolStripMenuItem"
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Text = "Sposta su layer corrente"
        Me.SpostaSuLayerCorrenteToolStripMenuItem.ToolTipText = "Sposta entità selezionate sul layer corrente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERCORR"
        '
        'IsolaILayerToolStripMenuItem
        '
        Me.IsolaILayerToolStripMenuItem.Image = CType(resources.GetObject("IsolaILayerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IsolaILayerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IsolaILayerToolStripMenuItem.Name = "IsolaILayerToolStripMenuItem"
        Me.IsolaILayerToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.IsolaILayerToolStripMenuItem.Text = "Isola i layer selezionati"
        Me.IsolaILayerToolStripMenuItem.ToolTipText = "Rende visibili solo i layer delle entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERISOLA"
        '
        'SpegniILayerSelezionatiToolStripMenuItem
        '
        Me.SpegniILayerSelezionatiToolStripMenuItem.Image = CType(resources.GetObject("SpegniILayerSelezionatiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SpegniILayerSelezionatiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SpegniILayerSelezionatiToolStripMenuItem.Name = "SpegniILayerSelezionatiToolStripMenuItem"
        Me.SpegniILayerSelezionatiToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.SpegniILayerSelezionatiToolStripMenuItem.Text = "Spegni i layer selezionati"
        Me.SpegniILayerSelezionatiToolStripMenuItem.ToolTipText = "Spegne i layer delle entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERSPEGNI"
        '
        'BloccaILayerSelezionatiToolStripMenuItem
        '
        Me.BloccaILayerSelezionatiToolStripMenuItem.Image = CType(resources.GetObject("BloccaILayerSelezionatiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BloccaILayerSelezionatiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BloccaILayerSelezionatiToolStripMenuItem.Name = "BloccaILayerSelezionatiToolStripMenuItem"
        Me.BloccaILayerSelezionatiToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.BloccaILayerSelezionatiToolStripMenuItem.Text = "Blocca i layer selezionati"
        Me.BloccaILayerSelezionatiToolStripMenuItem.ToolTipText = "Blocca i layer delle entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERBLOCCA"
        '
        'AttivaTuttiILayerToolStripMenuItem
        '
        Me.AttivaTuttiILayerToolStripMenuItem.Image = CType(resources.GetObject("AttivaTuttiILayerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AttivaTuttiILayerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AttivaTuttiILayerToolStripMenuItem.Name = "AttivaTuttiILayerToolStripMenuItem"
        Me.AttivaTuttiILayerToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.AttivaTuttiILayerToolStripMenuItem.Text = "Attiva tutti i layer"
        Me.AttivaTuttiILayerToolStripMenuItem.ToolTipText = "Rende visibili tutti i layer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LAYERONTUTTI"
        '
        'SbloccaTuttiILayerToolStripMenuItem
        '
        Me.SbloccaTuttiILayerToolStripMenuItem.Image = CType(resources.GetObject("SbloccaTuttiILayerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SbloccaTuttiILayerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SbloccaTuttiILayerToolStripMenuItem.Name = "SbloccaTuttiILayerToolStripMenuItem"
        Me.SbloccaTuttiILayerToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.SbloccaTuttiILayerToolStripMenuItem.Text = "Sblocca tutti i layer"
        Me.SbloccaTuttiILayerToolStripMenuItem.ToolTipText = "Sblocca (selezionabili) tutti i layer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LAYERSBLTUTTI"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 31)
        '
        'btnOnOff
        '
        Me.btnOnOff.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOnOff.Image = CType(resources.GetObject("btnOnOff.Image"), System.Drawing.Image)
        Me.btnOnOff.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnOnOff.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOnOff.Name = "btnOnOff"
        Me.btnOnOff.Size = New System.Drawing.Size(28, 28)
        Me.btnOnOff.ToolTipText = "Accende e spegne il layer corrente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERONOFF"
        '
        'tbDisegno
        '
        Me.tbDisegno.AccessibleName = "tbDisegno"
        Me.tbDisegno.Dock = System.Windows.Forms.DockStyle.None
        Me.tbDisegno.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tbDisegno.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnDisLine, Me.BtnDisPoli, Me.btnPoligono, Me.btnRettangolo, Me.btnArco3P, Me.BtnDisCerchCR, Me.btnEllisse, Me.btnPunto, Me.btnCampitura, Me.btnTesto, Me.BtnTestoDin, Me.btnFaccia3D, Me.btnBarbetta})
        Me.tbDisegno.Location = New System.Drawing.Point(113, 2)
        Me.tbDisegno.Name = "tbDisegno"
        Me.tbDisegno.Size = New System.Drawing.Size(376, 31)
        Me.tbDisegno.TabIndex = 5
        '
        'BtnDisLine
        '
        Me.BtnDisLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnDisLine.Image = CType(resources.GetObject("BtnDisLine.Image"), System.Drawing.Image)
        Me.BtnDisLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnDisLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDisLine.Name = "BtnDisLine"
        Me.BtnDisLine.Size = New System.Drawing.Size(28, 28)
        Me.BtnDisLine.Text = "ToolStripButton1"
        Me.BtnDisLine.ToolTipText = "Disegna linea" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LINEA"
        '
        'BtnDisPoli
        '
        Me.BtnDisPoli.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnDisPoli.Image = CType(resources.GetObject("BtnDisPoli.Image"), System.Drawing.Image)
        Me.BtnDisPoli.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnDisPoli.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDisPoli.Name = "BtnDisPoli"
        Me.BtnDisPoli.Size = New System.Drawing.Size(28, 28)
        Me.BtnDisPoli.Text = "ToolStripButton2"
        Me.BtnDisPoli.ToolTipText = "Disegna polilinea" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: POLILINEA"
        '
        'btnPoligono
        '
        Me.btnPoligono.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPoligono.Image = CType(resources.GetObject("btnPoligono.Image"), System.Drawing.Image)
        Me.btnPoligono.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnPoligono.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPoligono.Name = "btnPoligono"
        Me.btnPoligono.Size = New System.Drawing.Size(28, 28)
        Me.btnPoligono.Text = "ToolStripButton5"
        Me.btnPoligono.ToolTipText = "Disegna poligono regolare" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: POLIGONO"
        '
        'btnRettangolo
        '
        Me.btnRettangolo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRettangolo.Image = CType(resources.GetObject("btnRettangolo.Image"), System.Drawing.Image)
        Me.btnRettangolo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRettangolo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRettangolo.Name = "btnRettangolo"
        Me.btnRettangolo.Size = New System.Drawing.Size(28, 28)
        Me.btnRettangolo.Text = "ToolStripButton5"
        Me.btnRettangolo.ToolTipText = "Disegna rettangolo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RETTANGOLO"
        '
        'btnArco3P
        '
        Me.btnArco3P.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnArco3P.Image = CType(resources.GetObject("btnArco3P.Image"), System.Drawing.Image)
        Me.btnArco3P.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnArco3P.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnArco3P.Name = "btnArco3P"
        Me.btnArco3P.Size = New System.Drawing.Size(28, 28)
        Me.btnArco3P.Text = "ToolStripButton5"
        Me.btnArco3P.ToolTipText = "Disegna arco per 3 punti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ARCO3P"
        '
        'BtnDisCerchCR
        '
        Me.BtnDisCerchCR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnDisCerchCR.Image = CType(resources.GetObject("BtnDisCerchCR.Image"), System.Drawing.Image)
        Me.BtnDisCerchCR.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnDisCerchCR.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDisCerchCR.Name = "BtnDisCerchCR"
        Me.BtnDisCerchCR.Size = New System.Drawing.Size(28, 28)
        Me.BtnDisCerchCR.Text = "ToolStripButton3"
        Me.BtnDisCerchCR.ToolTipText = "Circonferenza centro e raggio" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CERCHIOCE"
        '
        'btnEllisse
        '
        Me.btnEllisse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEllisse.Image = CType(resources.GetObject("btnEllisse.Image"), System.Drawing.Image)
        Me.btnEllisse.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnEllisse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEllisse.Name = "btnEllisse"
        Me.btnEllisse.Size = New System.Drawing.Size(28, 28)
        Me.btnEllisse.Text = "ToolStripButton5"
        Me.btnEllisse.ToolTipText = "Disegna ellisse" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ELLISSE"
        '
        'btnPunto
        '
        Me.btnPunto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPunto.Image = CType(resources.GetObject("btnPunto.Image"), System.Drawing.Image)
        Me.btnPunto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnPunto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPunto.Name = "btnPunto"
        Me.btnPunto.Size = New System.Drawing.Size(28, 28)
        Me.btnPunto.Text = "ToolStripButton5"
        Me.btnPunto.ToolTipText = "Disegna punto CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: PUNTO"
        '
        'btnCampitura
        '
        Me.btnCampitura.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCampitura.Image = CType(resources.GetObject("btnCampitura.Image"), System.Drawing.Image)
        Me.btnCampitura.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnCampitura.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCampitura.Name = "btnCampitura"
        Me.btnCampitura.Size = New System.Drawing.Size(28, 28)
        Me.btnCampitura.Text = "ToolStripButton1"
        Me.btnCampitura.ToolTipText = "Disegna campitura (tratteggio)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CAMPITURA"
        '
        'btnTesto
        '
        Me.btnTesto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTesto.Image = CType(resources.GetObject("btnTesto.Image"), System.Drawing.Image)
        Me.btnTesto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnTesto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTesto.Name = "btnTesto"
        Me.btnTesto.Size = New System.Drawing.Size(28, 28)
        Me.btnTesto.Text = "ToolStripButton5"
        Me.btnTesto.ToolTipText = "Inserisci testo multilinea" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: TESTO"
        '
        'BtnTestoDin
        '
        Me.BtnTestoDin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnTestoDin.Image = CType(resources.GetObject("BtnTestoDin.Image"), System.Drawing.Image)
        Me.BtnTestoDin.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnTestoDin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnTestoDin.Name = "BtnTestoDin"
        Me.BtnTestoDin.Size = New System.Drawing.Size(28, 28)
        Me.BtnTestoDin.Text = "ToolStripButton1"
        Me.BtnTestoDin.ToolTipText = "Testo dinamico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: TESTODIN"
        '
        'btnFaccia3D
        '
        Me.btnFaccia3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFaccia3D.Image = CType(resources.GetObject("btnFaccia3D.Image"), System.Drawing.Image)
        Me.btnFaccia3D.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnFaccia3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFaccia3D.Name = "btnFaccia3D"
        Me.btnFaccia3D.Size = New System.Drawing.Size(28, 28)
        Me.btnFaccia3D.Text = "ToolStripButton1"
        Me.btnFaccia3D.ToolTipText = "Faccia 3D (falda triangolare)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: FACCIA3D"
        '
        'btnBarbetta
        '
        Me.btnBarbetta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBarbetta.Image = CType(resources.GetObject("btnBarbetta.Image"), System.Drawing.Image)
        Me.btnBarbetta.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnBarbetta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBarbetta.Name = "btnBarbetta"
        Me.btnBarbetta.Size = New System.Drawing.Size(28, 28)
        Me.btnBarbetta.Text = "ToolStripButton1"
        Me.btnBarbetta.ToolTipText = "Disegna barbetta" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: BARBETTA"
        '
        'tbZoom
        '
        Me.tbZoom.AccessibleName = "tbZoom"
        Me.tbZoom.Dock = System.Windows.Forms.DockStyle.None
        Me.tbZoom.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tbZoom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonZoomLim, Me.ToolStripButtonZoomFin, Me.ToolStripButtonZoomPto, Me.ToolStripButtonFinZoom, Me.ToolStripButtonZoomPi, Me.ToolStripButtonZoomMe, Me.ToolStripButton8})
        Me.tbZoom.Location = New System.Drawing.Point(489, 2)
        Me.tbZoom.Name = "tbZoom"
        Me.tbZoom.Size = New System.Drawing.Size(208, 31)
        Me.tbZoom.TabIndex = 2
        '
        'ToolStripButtonZoomLim
        '
        Me.ToolStripButtonZoomLim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomLim.Image = CType(resources.GetObject("ToolStripButtonZoomLim.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomLim.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomLim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomLim.Name = "ToolStripButtonZoomLim"
        Me.ToolStripButtonZoomLim.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonZoomLim.Text = "ToolStripButton1"
        Me.ToolStripButtonZoomLim.ToolTipText = "Zoom limiti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMLI"
        '
        'ToolStripButtonZoomFin
        '
        Me.ToolStripButtonZoomFin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomFin.Image = CType(resources.GetObject("ToolStripButtonZoomFin.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomFin.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomFin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomFin.Name = "ToolStripButtonZoomFin"
        Me.ToolStripButtonZoomFin.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonZoomFin.Text = "ToolStripButton2"
        Me.ToolStripButtonZoomFin.ToolTipText = "Zoom finestra" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMFI"
        '
        'ToolStripButtonZoomPto
        '
        Me.ToolStripButtonZoomPto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomPto.Image = CType(resources.GetObject("ToolStripButtonZoomPto.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomPto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomPto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomPto.Name = "ToolStripButtonZoomPto"
        Me.ToolStripButtonZoomPto.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonZoomPto.Text = "ToolStripButton4"
        Me.ToolStripButtonZoomPto.ToolTipText = "Zoom su punto topografico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMPT"
        '
        'ToolStripButtonFinZoom
        '
        Me.ToolStripButtonFinZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFinZoom.Image = CType(resources.GetObject("ToolStripButtonFinZoom.Image"), System.Drawing.Image)
        Me.ToolStripButtonFinZoom.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonFinZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFinZoom.Name = "ToolStripButtonFinZoom"
        Me.ToolStripButtonFinZoom.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonFinZoom.Text = "ToolStripButton5"
        Me.ToolStripButtonFinZoom.ToolTipText = "Finestra di zoom (lente)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: FINZOOM"
        '
        'ToolStripButtonZoomPi
        '
        Me.ToolStripButtonZoomPi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomPi.Image = CType(resources.GetObject("ToolStripButtonZoomPi.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomPi.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomPi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomPi.Name = "ToolStripButtonZoomPi"
        Me.ToolStripButtonZoomPi.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonZoomPi.Text = "ToolStripButton6"
        Me.ToolStripButtonZoomPi.ToolTipText = "Zoom più" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMPI"
        '
        'ToolStripButtonZoomMe
        '
        Me.ToolStripButtonZoomMe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomMe.Image = CType(resources.GetObject("ToolStripButtonZoomMe.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomMe.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomMe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomMe.Name = "ToolStripButtonZoomMe"
        Me.ToolStripButtonZoomMe.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonZoomMe.Text = "ToolStripButton7"
        Me.ToolStripButtonZoomMe.ToolTipText = "Zoom meno" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMME" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton8.Text = "ToolStripButton8"
        Me.ToolStripButton8.ToolTipText = "Pan dinamico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PANDIN"
        '
        'TbPrinc
        '
        Me.TbPrinc.Dock = System.Windows.Forms.DockStyle.None
        Me.TbPrinc.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TbPrinc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnIncollaClip, Me.BtnCopiaClip, Me.ToolStripSeparator2, Me.BtnPropCAD, Me.BtnCopiaProp})
        Me.TbPrinc.Location = New System.Drawing.Point(697, 2)
        Me.TbPrinc.Name = "TbPrinc"
        Me.TbPrinc.Size = New System.Drawing.Size(130, 31)
        Me.TbPrinc.TabIndex = 10
        Me.TbPrinc.Text = "ToolStrip1"
        '
        'BtnIncollaClip
        '
        Me.BtnIncollaClip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnIncollaClip.Image = CType(resources.GetObject("BtnIncollaClip.Image"), System.Drawing.Image)
        Me.BtnIncollaClip.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnIncollaClip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnIncollaClip.Name = "BtnIncollaClip"
        Me.BtnIncollaClip.Size = New System.Drawing.Size(28, 28)
        Me.BtnIncollaClip.Text = "ToolStripButton2"
        Me.BtnIncollaClip.ToolTipText = "Incolla da appunti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: INCOLLAAPPUNTI"
        '
        'BtnCopiaClip
        '
        Me.BtnCopiaClip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnCopiaClip.Image = CType(resources.GetObject("BtnCopiaClip.Image"), System.Drawing.Image)
        Me.BtnCopiaClip.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnCopiaClip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCopiaClip.Name = "BtnCopiaClip"
        Me.BtnCopiaClip.Size = New System.Drawing.Size(28, 28)
        Me.BtnCopiaClip.Text = "ToolStripButton1"
        Me.BtnCopiaClip.ToolTipText = "Copia su appunti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: COPIAAPPUNTI"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'BtnPropCAD
        '
        Me.BtnPropCAD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnPropCAD.Image = CType(resources.GetObject("BtnPropCAD.Image"), System.Drawing.Image)
        Me.BtnPropCAD.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnPropCAD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPropCAD.Name = "BtnPropCAD"
        Me.BtnPropCAD.Size = New System.Drawing.Size(28, 28)
        Me.BtnPropCAD.Text = "ToolStripButton4"
        Me.BtnPropCAD.ToolTipText = "Proprietà entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PROPRIETA"
        '
        'BtnCopiaProp
        '
        Me.BtnCopiaProp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnCopiaProp.Image = CType(resources.GetObject("BtnCopiaProp.Image"), System.Drawing.Image)
        Me.BtnCopiaProp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnCopiaProp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCopiaProp.Name = "BtnCopiaProp"
        Me.BtnCopiaProp.Size = New System.Drawing.Size(28, 28)
        Me.BtnCopiaProp.Text = "ToolStripButton5"
        Me.BtnCopiaProp.ToolTipText = "Copia proprietà" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: COPIAPROP"
        '
        'TbPuntiTopo
        '
        Me.TbPuntiTopo.Dock = System.Windows.Forms.DockStyle.None
        Me.TbPuntiTopo.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TbPuntiTopo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnNuovoPtoTopo, Me.BtnPropPtoTopo, Me.BtnTabellaPuntiTopo, Me.ToolStripSeparator14, Me.BtnArchPunti})
        Me.TbPuntiTopo.Location = New System.Drawing.Point(827, 2)
        Me.TbPuntiTopo.Name = "TbPuntiTopo"
        Me.TbPuntiTopo.Size = New System.Drawing.Size(130, 31)
        Me.TbPuntiTopo.TabIndex = 14
        Me.TbPuntiTopo.Text = "ToolStrip1"
        '
        'BtnNuovoPtoTopo
        '
        Me.BtnNuovoPtoTopo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnNuovoPtoTopo.Image = CType(resources.GetObject("BtnNuovoPtoTopo.Image"), System.Drawing.Image)
        Me.BtnNuovoPtoTopo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnNuovoPtoTopo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnNuovoPtoTopo.Name = "BtnNuovoPtoTopo"
        Me.BtnNuovoPtoTopo.Size = New System.Drawing.Size(28, 28)
        Me.BtnNuovoPtoTopo.Text = "--"
        Me.BtnNuovoPtoTopo.ToolTipText = "Nuovo punto topografico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PTNUOVO"
        '
        'BtnPropPtoTopo
        '
        Me.BtnPropPtoTopo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnPropPtoTopo.Image = CType(resources.GetObject("BtnPropPtoTopo.Image"), System.Drawing.Image)
        Me.BtnPropPtoTopo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnPropPtoTopo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPropPtoTopo.Name = "BtnPropPtoTopo"
        Me.BtnPropPtoTopo.Size = New System.Drawing.Size(28, 28)
        Me.BtnPropPtoTopo.Text = "ToolStripButton2"
        Me.BtnPropPtoTopo.ToolTipText = "Proprietà punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PTPROP"
        '
        'BtnTabellaPuntiTopo
        '
        Me.BtnTabellaPuntiTopo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnTabellaPuntiTopo.Image = CType(resources.GetObject("BtnTabellaPuntiTopo.Image"), System.Drawing.Image)
        Me.BtnTabellaPuntiTopo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnTabellaPuntiTopo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnTabellaPuntiTopo.Name = "BtnTabellaPuntiTopo"
        Me.BtnTabellaPuntiTopo.Size = New System.Drawing.Size(28, 28)
        Me.BtnTabellaPuntiTopo.Text = "ToolStripButton4"
        Me.BtnTabellaPuntiTopo.ToolTipText = "Tabella punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PTTABELLA"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 31)
        '
        'BtnArchPunti
        '
        Me.BtnArchPunti.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnArchPunti.Image = CType(resources.GetObject("BtnArchPunti.Image"), System.Drawing.Image)
        Me.BtnArchPunti.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnArchPunti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnArchPunti.Name = "BtnArchPunti"
        Me.BtnArchPunti.Size = New System.Drawing.Size(28, 28)
        Me.BtnArchPunti.Text = "ToolStripButton7"
        Me.BtnArchPunti.ToolTipText = "Archivio punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ARCHPUNTI"
        '
        'tbMisure
        '
        Me.tbMisure.AccessibleName = "tbMisure"
        Me.tbMisure.Dock = System.Windows.Forms.DockStyle.None
        Me.tbMisure.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tbMisure.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonMisCoord, Me.ToolStripButtonMisDist, Me.ToolStripButtonMisAngle, Me.ToolStripButtonMisArea, Me.ToolStripButtonMisVol, Me.ToolStripButton6, Me.ToolStripButtonListEnt})
        Me.tbMisure.Location = New System.Drawing.Point(957, 2)
        Me.tbMisure.Name = "tbMisure"
        Me.tbMisure.Size = New System.Drawing.Size(70, 31)
        Me.tbMisure.TabIndex = 9
        '
        'ToolStripButtonMisCoord
        '
        Me.ToolStripButtonMisCoord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisCoord.Image = CType(resources.GetObject("ToolStripButtonMisCoord.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisCoord.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonMisCoord.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisCoord.Name = "ToolStripButtonMisCoord"
        Me.ToolStripButtonMisCoord.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonMisCoord.Text = "Misura Coordinate"
        Me.ToolStripButtonMisCoord.ToolTipText = "Misura coordinate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: INFOCOORD"
        '
        'ToolStripButtonMisDist
        '
        Me.ToolStripButtonMisDist.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisDist.Image = CType(resources.GetObject("ToolStripButtonMisDist.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisDist.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonMisDist.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisDist.Name = "ToolStripButtonMisDist"
        Me.ToolStripButtonMisDist.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonMisDist.Text = "ToolStripButton1"
        Me.ToolStripButtonMisDist.ToolTipText = "Misura distanza" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: DISTANZA"
        '
        'ToolStripButtonMisAngle
        '
        Me.ToolStripButtonMisAngle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisAngle.Image = CType(resources.GetObject("ToolStripButtonMisAngle.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisAngle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonMisAngle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisAngle.Name = "ToolStripButtonMisAngle"
        Me.ToolStripButtonMisAngle.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonMisAngle.Text = "ToolStripButton2"
        Me.ToolStripButtonMisAngle.ToolTipText = "Misura angolo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ANGOLO"
        '
        'ToolStripButtonMisArea
        '
        Me.ToolStripButtonMisArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisArea.Image = CType(resources.GetObject("ToolStripButtonMisArea.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisArea.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonMisArea.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisArea.Name = "ToolStripButtonMisArea"
        Me.ToolStripButtonMisArea.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonMisArea.Text = "ToolStripButton4"
        Me.ToolStripButtonMisArea.ToolTipText = "Misura area" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: AREA"
        '
        'ToolStripButtonMisVol
        '
        Me.ToolStripButtonMisVol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisVol.Image = CType(resources.GetObject("ToolStripButtonMisVol.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisVol.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonMisVol.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisVol.Name = "ToolStripButtonMisVol"
        Me.ToolStripButtonMisVol.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonMisVol.Text = "ToolStripButton5"
        Me.ToolStripButtonMisVol.ToolTipText = "Misura volume" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: VOLUME"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripButtonListEnt
        '
        Me.ToolStripButtonListEnt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonListEnt.Image = CType(resources.GetObject("ToolStripButtonListEnt.Image"), System.Drawing.Image)
        Me.ToolStripButtonListEnt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonListEnt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonListEnt.Name = "ToolStripButtonListEnt"
        Me.ToolStripButtonListEnt.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonListEnt.Text = "ToolStripButton7"
        Me.ToolStripButtonListEnt.ToolTipText = "Lista entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LISTAENT" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'tbLayout
        '
        Me.tbLayout.AccessibleName = "tbLayout"
        Me.tbLayout.Dock = System.Windows.Forms.DockStyle.None
        Me.tbLayout.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.tbLayout.GripMargin = New System.Windows.Forms.Padding(4, 6, 4, 0)
        Me.tbLayout.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tbLayout.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbl_scala_tit, Me.ListScale, Me.btnPianta, Me.btnV3D, Me.btnFBook, Me.BtnTablePunti, Me.btnFinVert, Me.btnFinOriz, Me.btnFinCascade})
        Me.tbLayout.Location = New System.Drawing.Point(2, 37)
        Me.tbLayout.Name = "tbLayout"
        Me.tbLayout.Size = New System.Drawing.Size(455, 31)
        Me.tbLayout.TabIndex = 4
        '
        'lbl_scala_tit
        '
        Me.lbl_scala_tit.Name = "lbl_scala_tit"
        Me.lbl_scala_tit.Size = New System.Drawing.Size(47, 28)
        Me.lbl_scala_tit.Text = "Scala ="
        '
        'ListScale
        '
        Me.ListScale.Name = "ListScale"
        Me.ListScale.Size = New System.Drawing.Size(75, 31)
        '
        'btnPianta
        '
        Me.btnPianta.Image = CType(resources.GetObject("btnPianta.Image"), System.Drawing.Image)
        Me.btnPianta.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPianta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPianta.Name = "btnPianta"
        Me.btnPianta.Size = New System.Drawing.Size(89, 28)
        Me.btnPianta.Text = "Planimetria"
        Me.btnPianta.ToolTipText = "Vista planimetrica" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: VISTAPIANTA"
        '
        'btnV3D
        '
        Me.btnV3D.Image = CType(resources.GetObject("btnV3D.Image"), System.Drawing.Image)
        Me.btnV3D.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnV3D.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnV3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnV3D.Name = "btnV3D"
        Me.btnV3D.Size = New System.Drawing.Size(80, 28)
        Me.btnV3D.Text = "Vista 3D"
        Me.btnV3D.ToolTipText = "Vista 3D" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: VISTA3D"
        '
        'btnFBook
        '
        Me.btnFBook.Image = CType(resources.GetObject("btnFBook.Image"), System.Drawing.Image)
        Me.btnFBook.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFBook.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFBook.Name = "btnFBook"
        Me.btnFBook.Size = New System.Drawing.Size(74, 28)
        Me.btnFBook.Text = "Libretto"
        '
        'BtnTablePunti
        '
        Me.BtnTablePunti.Image = CType(resources.GetObject("BtnTablePunti.Image"), System.Drawing.Image)
        Me.BtnTablePunti.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnTablePunti.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnTablePunti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnTablePunti.Name = "BtnTablePunti"
        Me.BtnTablePunti.Size = New System.Drawing.Size(105, 28)
        Me.BtnTablePunti.Text = "Tabella punti"
        Me.BtnTablePunti.Visible = False
        '
        'btnFinVert
        '
        Me.btnFinVert.Checked = True
        Me.btnFinVert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btnFinVert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFinVert.Image = CType(resources.GetObject("btnFinVert.Image"), System.Drawing.Image)
        Me.btnFinVert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFinVert.Name = "btnFinVert"
        Me.btnFinVert.Size = New System.Drawing.Size(24, 28)
        Me.btnFinVert.ToolTipText = "Layout finestre in verticale"
        '
        'btnFinOriz
        '
        Me.btnFinOriz.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFinOriz.Image = CType(resources.GetObject("btnFinOriz.Image"), System.Drawing.Image)
        Me.btnFinOriz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinOriz.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFinOriz.Name = "btnFinOriz"
        Me.btnFinOriz.Size = New System.Drawing.Size(24, 28)
        Me.btnFinOriz.Text = "Finestre"
        Me.btnFinOriz.ToolTipText = "Layout finestre in orizzontale"
        '
        'btnFinCascade
        '
        Me.btnFinCascade.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFinCascade.Image = CType(resources.GetObject("btnFinCascade.Image"), System.Drawing.Image)
        Me.btnFinCascade.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinCascade.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFinCascade.Name = "btnFinCascade"
        Me.btnFinCascade.Size = New System.Drawing.Size(24, 28)
        '
        'tbModifCAD
        '
        Me.tbModifCAD.AccessibleName = "tbModifCAD"
        Me.tbModifCAD.Dock = System.Windows.Forms.DockStyle.None
        Me.tbModifCAD.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tbModifCAD.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnCancella, Me.btnSposta, Me.btnCopia, Me.btnRuota, Me.btnSpecchio, Me.btnScala, Me.btnAllinea, Me.btnCima, Me.btnRaccorda, Me.btnOffset, Me.btnTaglia, Me.btnEstendi, Me.btnSpezza, Me.btnEsplodi, Me.ToolStripSeparator23, Me.btnPrimoPiano, Me.btnSecondoPiano, Me.ToolStripSeparator34, Me.btnRaggruppa, Me.btnSepara})
        Me.tbModifCAD.Location = New System.Drawing.Point(35, 2)
        Me.tbModifCAD.Name = "tbModifCAD"
        Me.tbModifCAD.Size = New System.Drawing.Size(29, 366)
        Me.tbModifCAD.TabIndex = 6
        Me.tbModifCAD.Text = "ToolStrip1"
        '
        'btnCancella
        '
        Me.btnCancella.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCancella.Image = CType(resources.GetObject("btnCancella.Image"), System.Drawing.Image)
        Me.btnCancella.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnCancella.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancella.Name = "btnCancella"
        Me.btnCancella.Size = New System.Drawing.Size(27, 28)
        Me.btnCancella.Text = "ToolStripButton2"
        Me.btnCancella.ToolTipText = "Cancella entità CAD e punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CANCELLA"
        '
        'btnSposta
        '
        Me.btnSposta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSposta.Image = CType(resources.GetObject("btnSposta.Image"), System.Drawing.Image)
        Me.btnSposta.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSposta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSposta.Name = "btnSposta"
        Me.btnSposta.Size = New System.Drawing.Size(27, 28)
        Me.btnSposta.Text = "ToolStripButton3"
        Me.btnSposta.ToolTipText = "Sposta entità CAD e punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SPOSTA"
        '
        'btnCopia
        '
        Me.btnCopia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCopia.Image = CType(resources.GetObject("btnCopia.Image"), System.Drawing.Image)
        Me.btnCopia.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnCopia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopia.Name = "btnCopia"
        Me.btnCopia.Size = New System.Drawing.Size(27, 28)
        Me.btnCopia.Text = "ToolStripButton1"
        Me.btnCopia.ToolTipText = "Copia entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: COPIA"
        '
        'btnRuota
        '
        Me.btnRuota.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRuota.Image = CType(resources.GetObject("btnRuota.Image"), System.Drawing.Image)
        Me.btnRuota.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRuota.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRuota.Name = "btnRuota"
        Me.btnRuota.Size = New System.Drawing.Size(27, 28)
        Me.btnRuota.Text = "ToolStripButton1"
        Me.btnRuota.ToolTipText = "Ruota entità CAD e punti topografici rispetto ad un punto" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RUOTA"
        '
        'btnSpecchio
        '
        Me.btnSpecchio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSpecchio.Image = CType(resources.GetObject("btnSpecchio.Image"), System.Drawing.Image)
        Me.btnSpecchio.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSpecchio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSpecchio.Name = "btnSpecchio"
        Me.btnSpecchio.Size = New System.Drawing.Size(27, 28)
        Me.btnSpecchio.Text = "ToolStripButton1"
        Me.btnSpecchio.ToolTipText = "Riflette entità CAD rispetto un asse di simmetria" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SPECCHIO"
        '
        'btnScala
        '
        Me.btnScala.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnScala.Image = CType(resources.GetObject("btnScala.Image"), System.Drawing.Image)
        Me.btnScala.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnScala.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnScala.Name = "btnScala"
        Me.btnScala.Size = New System.Drawing.Size(27, 28)
        Me.btnScala.Text = "ToolStripButton1"
        Me.btnScala.ToolTipText = "Scala le entità CAD di un fattore" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SCALA"
        '
        'btnAllinea
        '
        Me.btnAllinea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAllinea.Image = CType(resources.GetObject("btnAllinea.Image"), System.Drawing.Image)
        Me.btnAllinea.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnAllinea.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAllinea.Name = "btnAllinea"
        Me.btnAllinea.Size = New System.Drawing.Size(27, 28)
        Me.btnAllinea.Text = "ToolStripButton1"
        Me.btnAllinea.ToolTipText = "Allinea le entità CAD e i punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "lungo una direzione individuata" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ALLINEA"
        '
        'btnCima
        '
        Me.btnCima.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCima.Image = CType(resources.GetObject("btnCima.Image"), System.Drawing.Image)
        Me.btnCima.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnCima.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCima.Name = "btnCima"
        Me.btnCima.Size = New System.Drawing.Size(27, 28)
        Me.btnCima.Text = "ToolStripButton1"
        Me.btnCima.ToolTipText = "Cima 2 entità (raccordo con raggio 0)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CIMA"
        '
        'btnRaccorda
        '
        Me.btnRaccorda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRaccorda.Image = CType(resources.GetObject("btnRaccorda.Image"), System.Drawing.Image)
        Me.btnRaccorda.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRaccorda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRaccorda.Name = "btnRaccorda"
        Me.btnRaccorda.Size = New System.Drawing.Size(27, 28)
        Me.btnRaccorda.Text = "ToolStripButton1"
        Me.btnRaccorda.ToolTipText = "Raccordo con arco" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RACCORDA"
        '
        'btnOffset
        '
        Me.btnOffset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOffset.Image = CType(resources.GetObject("btnOffset.Image"), System.Drawing.Image)
        Me.btnOffset.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnOffset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOffset.Name = "btnOffset"
        Me.btnOffset.Size = New System.Drawing.Size(27, 28)
        Me.btnOffset.Text = "ToolStripButton1"
        Me.btnOffset.ToolTipText = "Offset entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: OFFSET"
        '
        'btnTaglia
        '
        Me.btnTaglia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTaglia.Image = CType(resources.GetObject("btnTaglia.Image"), System.Drawing.Image)
        Me.btnTaglia.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnTaglia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTaglia.Name = "btnTaglia"
        Me.btnTaglia.Size = New System.Drawing.Size(28, 28)
        Me.btnTaglia.Text = "ToolStripButton1"
        Me.btnTaglia.ToolTipText = "Taglia entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: TAGLIA"
        '
        'btnEstendi
        '
        Me.btnEstendi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEstendi.Image = CType(resources.GetObject("btnEstendi.Image"), System.Drawing.Image)
        Me.btnEstendi.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnEstendi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEstendi.Name = "btnEstendi"
        Me.btnEstendi.Size = New System.Drawing.Size(28, 28)
        Me.btnEstendi.Text = "ToolStripButton1"
        Me.btnEstendi.ToolTipText = "Estendi entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ESTENDI"
        '
        'btnSpezza
        '
        Me.btnSpezza.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSpezza.Image = CType(resources.GetObject("btnSpezza.Image"), System.Drawing.Image)
        Me.btnSpezza.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSpezza.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSpezza.Name = "btnSpezza"
        Me.btnSpezza.Size = New System.Drawing.Size(28, 28)
        Me.btnSpezza.Text = "ToolStripButton1"
        Me.btnSpezza.ToolTipText = "Spezza entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SPEZZA"
        '
        'btnEsplodi
        '
        Me.btnEsplodi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEsplodi.Image = CType(resources.GetObject("btnEsplodi.Image"), System.Drawing.Image)
        Me.btnEsplodi.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnEsplodi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEsplodi.Name = "btnEsplodi"
        Me.btnEsplodi.Size = New System.Drawing.Size(28, 28)
        Me.btnEsplodi.Text = "ToolStripButton1"
        Me.btnEsplodi.ToolTipText = "Esplodi entità CAD e contorni" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ESPLODI"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(27, 6)
        '
        'btnPrimoPiano
        '
        Me.btnPrimoPiano.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrimoPiano.Image = CType(resources.GetObject("btnPrimoPiano.Image"), System.Drawing.Image)
        Me.btnPrimoPiano.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnPrimoPiano.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrimoPiano.Name = "btnPrimoPiano"
        Me.btnPrimoPiano.Size = New System.Drawing.Size(28, 28)
        Me.btnPrimoPiano.Text = "ToolStripButton1"
        Me.btnPrimoPiano.ToolTipText = "Porta entità CAD in primo piano" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ORDINEDISPR"
        '
        'btnSecondoPiano
        '
        Me.btnSecondoPiano.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSecondoPiano.Image = CType(resources.GetObject("btnSecondoPiano.Image"), System.Drawing.Image)
        Me.btnSecondoPiano.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSecondoPiano.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSecondoPiano.Name = "btnSecondoPiano"
        Me.btnSecondoPiano.Size = New System.Drawing.Size(28, 28)
        Me.btnSecondoPiano.Text = "ToolStripButton2"
        Me.btnSecondoPiano.ToolTipText = "Porta entità CAD in secondo piano" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ORDINEDISSE"
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(27, 6)
        '
        'btnRaggruppa
        '
        Me.btnRaggruppa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRaggruppa.Image = CType(resources.GetObject("btnRaggruppa.Image"), System.Drawing.Image)
        Me.btnRaggruppa.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRaggruppa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRaggruppa.Name = "btnRaggruppa"
        Me.btnRaggruppa.Size = New System.Drawing.Size(28, 28)
        Me.btnRaggruppa.Text = "ToolStripButton1"
        Me.btnRaggruppa.ToolTipText = "Raggruppa entità CAD e crea un blocco" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RAGGRUPPA"
        '
        'btnSepara
        '
        Me.btnSepara.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSepara.Image = CType(resources.GetObject("btnSepara.Image"), System.Drawing.Image)
        Me.btnSepara.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSepara.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSepara.Name = "btnSepara"
        Me.btnSepara.Size = New System.Drawing.Size(28, 28)
        Me.btnSepara.Text = "ToolStripButton2"
        Me.btnSepara.ToolTipText = "Separa le entità CAD esplodendo il blocco" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SEPARA"
        '
        'ToolStripPanel2
        '
        Me.ToolStripPanel2.Controls.Add(Me.tbOsnap)
        Me.ToolStripPanel2.Controls.Add(Me.tbModifCAD)
        Me.ToolStripPanel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStripPanel2.Location = New System.Drawing.Point(1183, 230)
        Me.ToolStripPanel2.MinimumSize = New System.Drawing.Size(2, 0)
        Me.ToolStripPanel2.Name = "ToolStripPanel2"
        Me.ToolStripPanel2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.ToolStripPanel2.RowMargin = New System.Windows.Forms.Padding(2)
        Me.ToolStripPanel2.Size = New System.Drawing.Size(66, 370)
        '
        'tbOsnap
        '
        Me.tbOsnap.AccessibleName = "tbOsnap"
        Me.tbOsnap.AllowMerge = False
        Me.tbOsnap.Dock = System.Windows.Forms.DockStyle.None
        Me.tbOsnap.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tbOsnap.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOsnap1, Me.BtnOsnap2, Me.BtnOsnap3, Me.BtnOsnap4, Me.BtnOsnap5, Me.BtnOsnap6, Me.BtnOsnap7, Me.BtnOsnap8, Me.BtnOsnap9, Me.BtnOsnap10, Me.BtnOsnap11, Me.BtnOsnap12, Me.BtnOsnap13, Me.BtnOsnap14})
        Me.tbOsnap.Location = New System.Drawing.Point(2, 2)
        Me.tbOsnap.Name = "tbOsnap"
        Me.tbOsnap.Size = New System.Drawing.Size(29, 366)
        Me.tbOsnap.TabIndex = 1
        Me.tbOsnap.Text = "ToolStrip1"
        '
        'btnOsnap1
        '
        Me.btnOsnap1.CheckOnClick = True
        Me.btnOsnap1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOsnap1.Image = CType(resources.GetObject("btnOsnap1.Image"), System.Drawing.Image)
        Me.btnOsnap1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOsnap1.Name = "btnOsnap1"
        Me.btnOsnap1.Size = New System.Drawing.Size(27, 24)
        Me.btnOsnap1.Text = "ToolStripButton2"
        Me.btnOsnap1.ToolTipText = "OSNAP su estremi"
        '
        'BtnOsnap2
        '
        Me.BtnOsnap2.CheckOnClick = True
        Me.BtnOsnap2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap2.Image = CType(resources.GetObject("BtnOsnap2.Image"), System.Drawing.Image)
        Me.BtnOsnap2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap2.Name = "BtnOsnap2"
        Me.BtnOsnap2.Size = New System.Drawing.Size(27, 24)
        Me.BtnOsnap2.Text = "ToolStripButton1"
        Me.BtnOsnap2.ToolTipText = "OSNAP su punto topografico"
        '
        'BtnOsnap3
        '
        Me.BtnOsnap3.CheckOnClick = True
        Me.BtnOsnap3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap3.Image = CType(resources.GetObject("BtnOsnap3.Image"), System.Drawing.Image)
        Me.BtnOsnap3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap3.Name = "BtnOsnap3"
        Me.BtnOsnap3.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap3.Text = "ToolStripButton3"
        Me.BtnOsnap3.ToolTipText = "OSNAP su punto medio"
        '
        'BtnOsnap4
        '
        Me.BtnOsnap4.CheckOnClick = True
        Me.BtnOsnap4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap4.Image = CType(resources.GetObject("BtnOsnap4.Image"), System.Drawing.Image)
        Me.BtnOsnap4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap4.Name = "BtnOsnap4"
        Me.BtnOsnap4.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap4.Text = "ToolStripButton4"
        Me.BtnOsnap4.ToolTipText = "OSNAP su punto centrale"
        '
        'BtnOsnap5
        '
        Me.BtnOsnap5.CheckOnClick = True
        Me.BtnOsnap5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap5.Image = CType(resources.GetObject("BtnOsnap5.Image"), System.Drawing.Image)
        Me.BtnOsnap5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap5.Name = "BtnOsnap5"
        Me.BtnOsnap5.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap5.Text = "ToolStripButton5"
        Me.BtnOsnap5.ToolTipText = "OSNAP su quadrante"
        '
        'BtnOsnap6
        '
        Me.BtnOsnap6.CheckOnClick = True
        Me.BtnOsnap6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap6.Image = CType(resources.GetObject("BtnOsnap6.Image"), System.Drawing.Image)
        Me.BtnOsnap6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap6.Name = "BtnOsnap6"
        Me.BtnOsnap6.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap6.Text = "ToolStripButton6"
        Me.BtnOsnap6.ToolTipText = "OSNAP su punto di intersezione"
        '
        'BtnOsnap7
        '
        Me.BtnOsnap7.CheckOnClick = True
        Me.BtnOsnap7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap7.Image = CType(resources.GetObject("BtnOsnap7.Image"), System.Drawing.Image)
        Me.BtnOsnap7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap7.Name = "BtnOsnap7"
        Me.BtnOsnap7.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap7.Text = "ToolStripButton7"
        Me.BtnOsnap7.ToolTipText = "OSNAP su punto vicino"
        '
        'BtnOsnap8
        '
        Me.BtnOsnap8.CheckOnClick = True
        Me.BtnOsnap8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap8.Image = CType(resources.GetObject("BtnOsnap8.Image"), System.Drawing.Image)
        Me.BtnOsnap8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap8.Name = "BtnOsnap8"
        Me.BtnOsnap8.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap8.Text = "ToolStripButton8"
        Me.BtnOsnap8.ToolTipText = "OSNAP su punto perpendicolare"
        '
        'BtnOsnap9
        '
        Me.BtnOsnap9.CheckOnClick = True
        Me.BtnOsnap9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap9.Image = CType(resources.GetObject("BtnOsnap9.Image"), System.Drawing.Image)
        Me.BtnOsnap9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap9.Name = "BtnOsnap9"
        Me.BtnOsnap9.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap9.Text = "ToolStripButton9"
        Me.BtnOsnap9.ToolTipText = "OSNAP su punto tangente"
        '
        'BtnOsnap10
        '
        Me.BtnOsnap10.CheckOnClick = True
        Me.BtnOsnap10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap10.Image = CType(resources.GetObject("BtnOsnap10.Image"), System.Drawing.Image)
        Me.BtnOsnap10.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap10.Name = "BtnOsnap10"
        Me.BtnOsnap10.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap10.Text = "ToolStripButton10"
        Me.BtnOsnap10.ToolTipText = "OSNAP su punto parallelo"
        '
        'BtnOsnap11
        '
        Me.BtnOsnap11.CheckOnClick = True
        Me.BtnOsnap11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap11.Image = CType(resources.GetObject("BtnOsnap11.Image"), System.Drawing.Image)
        Me.BtnOsnap11.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap11.Name = "BtnOsnap11"
        Me.BtnOsnap11.Size = New System.Drawing.Size(27, 28)
        Me.BtnOsnap11.Text = "ToolStripButton11"
        Me.BtnOsnap11.ToolTipText = "OSNAP su intersezione prolungamento"
        '
        'BtnOsnap12
        '
        Me.BtnOsnap12.CheckOnClick = True
        Me.BtnOsnap12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap12.Image = CType(resources.GetObject("BtnOsnap12.Image"), System.Drawing.Image)
        Me.BtnOsnap12.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap12.Name = "BtnOsnap12"
        Me.BtnOsnap12.Size = New System.Drawing.Size(28, 28)
        Me.BtnOsnap12.Text = "ToolStripButton1"
        Me.BtnOsnap12.ToolTipText = "OSNAP perpendicolare su faccia 3D"
        '
        'BtnOsnap13
        '
        Me.BtnOsnap13.CheckOnClick = True
        Me.BtnOsnap13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap13.Image = CType(resources.GetObject("BtnOsnap13.Image"), System.Drawing.Image)
        Me.BtnOsnap13.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    End Sub

End Class

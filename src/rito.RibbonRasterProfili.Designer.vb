Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonButtonElabDTM.ToolTip = "Comando: CREADTM"
        Me.RibbonButtonElabDTM.ToolTipTitle = "Elabora DTM"
        Me.RibbonButtonDTMVinc1.Image = CType(resources.GetObject("RibbonButtonDTMVinc1.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc1.LargeImage = CType(resources.GetObject("RibbonButtonDTMVinc1.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMVinc1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMVinc1.Name = "RibbonButtonDTMVinc1"
        Me.RibbonButtonDTMVinc1.SmallImage = CType(resources.GetObject("RibbonButtonDTMVinc1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc1.Text = "Disegna vincolo"
        Me.RibbonButtonDTMVinc1.ToolTip = "Comando: CONTORNOVI"
        Me.RibbonButtonDTMVinc1.ToolTipTitle = "Traccia contorno di vincolo"
        Me.RibbonButtonDTMEscl1.Image = CType(resources.GetObject("RibbonButtonDTMEscl1.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl1.LargeImage = CType(resources.GetObject("RibbonButtonDTMEscl1.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMEscl1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMEscl1.Name = "RibbonButtonDTMEscl1"
        Me.RibbonButtonDTMEscl1.SmallImage = CType(resources.GetObject("RibbonButtonDTMEscl1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl1.Text = "Disegna esclusione"
        Me.RibbonButtonDTMEscl1.ToolTip = "Comando: CONTORNOES"
        Me.RibbonButtonDTMEscl1.ToolTipTitle = "Traccia contorno di esclusione"
        Me.RibbonButtonDTMInvert.Image = CType(resources.GetObject("RibbonButtonDTMInvert.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMInvert.LargeImage = CType(resources.GetObject("RibbonButtonDTMInvert.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDTMInvert.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMInvert.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMInvert.Name = "RibbonButtonDTMInvert"
        Me.RibbonButtonDTMInvert.SmallImage = CType(resources.GetObject("RibbonButtonDTMInvert.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMInvert.Text = "Inverti facce 3D"
        Me.RibbonButtonDTMInvert.ToolTip = "Comando: INVERTIFACCE"
        Me.RibbonButtonDTMInvert.ToolTipTitle = "Inverti facce 3D adiacenti"
        Me.RibbonPanelCurveLiv.ButtonMoreVisible = False
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonCurveLivello)
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonArrotondamentoCurve)
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonPoliCurve)
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonCurvePoli)
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonCurveSpline)
        Me.RibbonPanelCurveLiv.Name = "RibbonPanelCurveLiv"
        Me.RibbonPanelCurveLiv.Text = "Curve di livello"
        Me.RibbonButtonCurveLivello.Image = CType(resources.GetObject("RibbonButtonCurveLivello.Image"), System.Drawing.Image)
        Me.RibbonButtonCurveLivello.LargeImage = CType(resources.GetObject("RibbonButtonCurveLivello.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCurveLivello.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCurveLivello.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCurveLivello.Name = "RibbonButtonCurveLivello"
        Me.RibbonButtonCurveLivello.SmallImage = CType(resources.GetObject("RibbonButtonCurveLivello.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCurveLivello.Text = "Curve  di livello"
        Me.RibbonButtonCurveLivello.ToolTip = "Crea curve di livello"
        Me.RibbonButtonArrotondamentoCurve.Image = CType(resources.GetObject("RibbonButtonArrotondamentoCurve.Image"), System.Drawing.Image)
        Me.RibbonButtonArrotondamentoCurve.LargeImage = CType(resources.GetObject("RibbonButtonArrotondamentoCurve.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonArrotondamentoCurve.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonArrotondamentoCurve.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonArrotondamentoCurve.Name = "RibbonButtonArrotondamentoCurve"
        Me.RibbonButtonArrotondamentoCurve.SmallImage = CType(resources.GetObject("RibbonButtonArrotondamentoCurve.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArrotondamentoCurve.Text = "Regola arrotondamento curve"
        Me.RibbonButtonArrotondamentoCurve.ToolTip = "Regola arrotondamento curve"
        Me.RibbonButtonPoliCurve.Image = CType(resources.GetObject("RibbonButtonPoliCurve.Image"), System.Drawing.Image)
        Me.RibbonButtonPoliCurve.LargeImage = CType(resources.GetObject("RibbonButtonPoliCurve.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPoliCurve.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonPoliCurve.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPoliCurve.Name = "RibbonButtonPoliCurve"
        Me.RibbonButtonPoliCurve.SmallImage = CType(resources.GetObject("RibbonButtonPoliCurve.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPoliCurve.Text = "Polilinee -> Curve livello"
        Me.RibbonButtonPoliCurve.ToolTip = "Comando: POLICURVE"
        Me.RibbonButtonPoliCurve.ToolTipTitle = "Da polilinee a curve di livello"
        Me.RibbonButtonCurvePoli.Image = CType(resources.GetObject("RibbonButtonCurvePoli.Image"), System.Drawing.Image)
        Me.RibbonButtonCurvePoli.LargeImage = CType(resources.GetObject("RibbonButtonCurvePoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCurvePoli.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCurvePoli.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCurvePoli.Name = "RibbonButtonCurvePoli"
        Me.RibbonButtonCurvePoli.SmallImage = CType(resources.GetObject("RibbonButtonCurvePoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCurvePoli.Text = "Curve livello -> Polilinee"
        Me.RibbonButtonCurvePoli.ToolTip = "Comando: CURVEPOLI"
        Me.RibbonButtonCurvePoli.ToolTipTitle = "Da curve di livello a polilinee"
        Me.RibbonButtonCurveSpline.Image = CType(resources.GetObject("RibbonButtonCurveSpline.Image"), System.Drawing.Image)
        Me.RibbonButtonCurveSpline.LargeImage = CType(resources.GetObject("RibbonButtonCurveSpline.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCurveSpline.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCurveSpline.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCurveSpline.Name = "RibbonButtonCurveSpline"
        Me.RibbonButtonCurveSpline.SmallImage = CType(resources.GetObject("RibbonButtonCurveSpline.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCurveSpline.Text = "Polilinee -> B-Spline"
        Me.RibbonButtonCurveSpline.ToolTip = "Comando: POLISPLINE"
        Me.RibbonButtonCurveSpline.ToolTipTitle = "Da polilinee a B-Spline"
        Me.RibbonPanelVolumi.ButtonMoreVisible = False
        Me.RibbonPanelVolumi.Items.Add(Me.RibbonCalcoloVolumi)
        Me.RibbonPanelVolumi.Name = "RibbonPanelVolumi"
        Me.RibbonPanelVolumi.Text = "Volumi"
        Me.RibbonCalcoloVolumi.Image = CType(resources.GetObject("RibbonCalcoloVolumi.Image"), System.Drawing.Image)
        Me.RibbonCalcoloVolumi.LargeImage = CType(resources.GetObject("RibbonCalcoloVolumi.LargeImage"), System.Drawing.Image)
        Me.RibbonCalcoloVolumi.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonCalcoloVolumi.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonCalcoloVolumi.Name = "RibbonCalcoloVolumi"
        Me.RibbonCalcoloVolumi.SmallImage = CType(resources.GetObject("RibbonCalcoloVolumi.SmallImage"), System.Drawing.Image)
        Me.RibbonCalcoloVolumi.Text = "Calcolo      di volumi"
        Me.RibbonCalcoloVolumi.ToolTip = "Calcolo volumi"
        Me.RibbonPanelProfili.ButtonMoreVisible = False
        Me.RibbonPanelProfili.Items.Add(Me.RibbonButtonProfili)
        Me.RibbonPanelProfili.Name = "RibbonPanelProfili"
        Me.RibbonPanelProfili.Text = "Profili"
        Me.RibbonButtonProfili.DropDownItems.Add(Me.RibbonButtonProfiloSingolo)
        Me.RibbonButtonProfili.DropDownItems.Add(Me.RibbonButtonProfiloElementi)
        Me.RibbonButtonProfili.DropDownItems.Add(Me.RibbonButtonMultiProfili)
        Me.RibbonButtonProfili.DropDownItems.Add(Me.RibbonButtonProfiloEsistente)
        Me.RibbonButtonProfili.DropDownItems.Add(Me.RibbonButtonNuovoProfiloTastiera)
        Me.RibbonButtonProfili.Image = CType(resources.GetObject("RibbonButtonProfili.Image"), System.Drawing.Image)
        Me.RibbonButtonProfili.LargeImage = CType(resources.GetObject("RibbonButtonProfili.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProfili.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonProfili.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonProfili.Name = "RibbonButtonProfili"
        Me.RibbonButtonProfili.SmallImage = CType(resources.GetObject("RibbonButtonProfili.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProfili.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonProfili.Text = "Formazione profili"
        Me.RibbonButtonProfili.ToolTip = "Profili"
        Me.RibbonButtonProfiloSingolo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonProfiloSingolo.Image = CType(resources.GetObject("RibbonButtonProfiloSingolo.Image"), System.Drawing.Image)
        Me.RibbonButtonProfiloSingolo.LargeImage = CType(resources.GetObject("RibbonButtonProfiloSingolo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProfiloSingolo.Name = "RibbonButtonProfiloSingolo"
        Me.RibbonButtonProfiloSingolo.SmallImage = CType(resources.GetObject("RibbonButtonProfiloSingolo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProfiloSingolo.Text = "Profilo su singola linea/polilinea"
        Me.RibbonButtonProfiloElementi.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonProfiloElementi.Image = CType(resources.GetObject("RibbonButtonProfiloElementi.Image"), System.Drawing.Image)
        Me.RibbonButtonProfiloElementi.LargeImage = CType(resources.GetObject("RibbonButtonProfiloElementi.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProfiloElementi.Name = "RibbonButtonProfiloElementi"
        Me.RibbonButtonProfiloElementi.SmallImage = CType(resources.GetObject("RibbonButtonProfiloElementi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProfiloElementi.Text = "Profilo su linee/polilinee concatenate"
        Me.RibbonButtonMultiProfili.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMultiProfili.Image = My.Resources.Resources.vuoto_ico
        Me.RibbonButtonMultiProfili.LargeImage = My.Resources.Resources.vuoto_ico
        Me.RibbonButtonMultiProfili.Name = "RibbonButtonMultiProfili"
        Me.RibbonButtonMultiProfili.SmallImage = My.Resources.Resources.vuoto_ico
        Me.RibbonButtonMultiProfili.Text = "Multi profili"
        Me.RibbonButtonProfiloEsistente.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonProfiloEsistente.Image = CType(resources.GetObject("RibbonButtonProfiloEsistente.Image"), System.Drawing.Image)
        Me.RibbonButtonProfiloEsistente.LargeImage = CType(resources.GetObject("RibbonButtonProfiloEsistente.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProfiloEsistente.Name = "RibbonButtonProfiloEsistente"
        Me.RibbonButtonProfiloEsistente.SmallImage = CType(resources.GetObject("RibbonButtonProfiloEsistente.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProfiloEsistente.Text = "Chiama profilo esistente"
        Me.RibbonButtonNuovoProfiloTastiera.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNuovoProfiloTastiera.Image = CType(resources.GetObject("RibbonButtonNuovoProfiloTastiera.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovoProfiloTastiera.LargeImage = CType(resources.GetObject("RibbonButtonNuovoProfiloTastiera.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoProfiloTastiera.Name = "RibbonButtonNuovoProfiloTastiera"
        Me.RibbonButtonNuovoProfiloTastiera.SmallImage = CType(resources.GetObject("RibbonButtonNuovoProfiloTastiera.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoProfiloTastiera.Text = "Inserimento profilo da tastiera"
        Me.RibbonTabRaster.Name = "RibbonTabRaster"
        Me.RibbonTabRaster.Panels.Add(Me.RibbonPanelRasterInOut)
        Me.RibbonTabRaster.Panels.Add(Me.RibbonPanelModifRaster)
        Me.RibbonTabRaster.Text = "Raster"
        Me.RibbonTabRaster.ToolTip = "In/Out immagini, modifica e georeferenziazione"
        Me.RibbonTabRaster.ToolTipImage = CType(resources.GetObject("RibbonTabRaster.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabRaster.ToolTipTitle = "Immagini raster"
        Me.RibbonPanelRasterInOut.ButtonMoreVisible = False
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasOpen)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasScan)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasExport)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasterCut)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasterPaste)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasterCanc)
        Me.RibbonPanelRasterInOut.Name = "RibbonPanelRasterInOut"
        Me.RibbonPanelRasterInOut.Text = "In/Out"
        Me.RibbonButtonRasOpen.Image = CType(resources.GetObject("RibbonButtonRasOpen.Image"), System.Drawing.Image)
        Me.RibbonButtonRasOpen.LargeImage = CType(resources.GetObject("RibbonButtonRasOpen.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasOpen.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasOpen.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasOpen.Name = "RibbonButtonRasOpen"
        Me.RibbonButtonRasOpen.SmallImage = CType(resources.GetObject("RibbonButtonRasOpen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasOpen.Text = "Importa raster"
        Me.RibbonButtonRasOpen.ToolTip = "Comando: RASTERIN"
        Me.RibbonButtonRasOpen.ToolTipTitle = "Carica immagine raster"
        Me.RibbonButtonRasScan.Image = CType(resources.GetObject("RibbonButtonRasScan.Image"), System.Drawing.Image)
        Me.RibbonButtonRasScan.LargeImage = CType(resources.GetObject("RibbonButtonRasScan.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasScan.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasScan.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasScan.Name = "RibbonButtonRasScan"
        Me.RibbonButtonRasScan.SmallImage = CType(resources.GetObject("RibbonButtonRasScan.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasScan.Text = "Scansione raster"
        Me.RibbonButtonRasScan.ToolTip = "Comando: RASTERSCAN"
        Me.RibbonButtonRasScan.ToolTipTitle = "Acquisisce immagine raster da scanner"
        Me.RibbonButtonRasExport.Image = CType(resources.GetObject("RibbonButtonRasExport.Image"), System.Drawing.Image)
        Me.RibbonButtonRasExport.LargeImage = CType(resources.GetObject("RibbonButtonRasExport.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasExport.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasExport.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasExport.Name = "RibbonButtonRasExport"
        Me.RibbonButtonRasExport.SmallImage = CType(resources.GetObject("RibbonButtonRasExport.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasExport.Text = "Esporta raster"
        Me.RibbonButtonRasExport.ToolTip = "Comando: RASTEROUT"
        Me.RibbonButtonRasExport.ToolTipTitle = "Salva immagine raster su file"
        Me.RibbonButtonRasterCut.Image = CType(resources.GetObject("RibbonButtonRasterCut.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterCut.LargeImage = CType(resources.GetObject("RibbonButtonRasterCut.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasterCut.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasterCut.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasterCut.Name = "RibbonButtonRasterCut"
        Me.RibbonButtonRasterCut.SmallImage = CType(resources.GetObject("RibbonButtonRasterCut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterCut.Text = "Copia"
        Me.RibbonButtonRasterCut.ToolTip = "Comando: RASCOPIAAPP"
        Me.RibbonButtonRasterCut.ToolTipTitle = "Copia immagine raster negli appunti"
        Me.RibbonButtonRasterPaste.Image = CType(resources.GetObject("RibbonButtonRasterPaste.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterPaste.LargeImage = CType(resources.GetObject("RibbonButtonRasterPaste.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasterPaste.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasterPaste.Name = "RibbonButtonRasterPaste"
        Me.RibbonButtonRasterPaste.SmallImage = CType(resources.GetObject("RibbonButtonRasterPaste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterPaste.Text = "Incolla"
        Me.RibbonButtonRasterPaste.TextAlignment = System.Windows.Forms.RibbonItem.RibbonItemTextAlignment.Center
        Me.RibbonButtonRasterPaste.ToolTip = "Comando: RASINCOLLAAPP"
        Me.RibbonButtonRasterPaste.ToolTipTitle = "Incolla immagine contenuta negli appunti"
        Me.RibbonButtonRasterCanc.Image = CType(resources.GetObject("RibbonButtonRasterCanc.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterCanc.LargeImage = CType(resources.GetObject("RibbonButtonRasterCanc.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasterCanc.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasterCanc.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasterCanc.Name = "RibbonButtonRasterCanc"
        Me.RibbonButtonRasterCanc.SmallImage = CType(resources.GetObject("RibbonButtonRasterCanc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterCanc.Text = "Cancella raster"
        Me.RibbonButtonRasterCanc.ToolTip = "Comando: RASTERELIMINA"
        Me.RibbonButtonRasterCanc.ToolTipTitle = "Cancella immagine raster"
        Me.RibbonPanelModifRaster.ButtonMoreVisible = False
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonPropRaster)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasMove)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasRotate)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasCrop)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasRidim)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonUnisci)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonFactScale)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonOrdine)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasCapovolgi)
        Me.RibbonPanelModifRaster.Name = "RibbonPanelModifRaster"
        Me.RibbonPanelModifRaster.Text = "Modifica"
        Me.RibbonButtonPropRaster.Image = CType(resources.GetObject("RibbonButtonPropRaster.Image"), System.Drawing.Image)
        Me.RibbonButtonPropRaster.LargeImage = CType(resources.GetObject("RibbonButtonPropRaster.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPropRaster.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPropRaster.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropRaster.Name = "RibbonButtonPropRaster"
        Me.RibbonButtonPropRaster.SmallImage = CType(resources.GetObject("RibbonButtonPropRaster.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropRaster.Text = "Proprietà"
        Me.RibbonButtonPropRaster.ToolTip = "Comando: RASTERPROP"
        Me.RibbonButtonPropRaster.ToolTipTitle = "Proprietà immagine raster"
        Me.RibbonButtonRasMove.Image = CType(resources.GetObject("RibbonButtonRasMove.Image"), System.Drawing.Image)
        Me.RibbonButtonRasMove.LargeImage = CType(resources.GetObject("RibbonButtonRasMove.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasMove.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasMove.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasMove.Name = "RibbonButtonRasMove"
        Me.RibbonButtonRasMove.SmallImage = CType(resources.GetObject("RibbonButtonRasMove.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasMove.Text = "Sposta"
        Me.RibbonButtonRasMove.ToolTip = "Comando: RASTERSPOSTA"
        Me.RibbonButtonRasMove.ToolTipTitle = "Sposta immagine"
        Me.RibbonButtonRasRotate.Image = CType(resources.GetObject("RibbonButtonRasRotate.Image"), System.Drawing.Image)
        Me.RibbonButtonRasRotate.LargeImage = CType(resources.GetObject("RibbonButtonRasRotate.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasRotate.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasRotate.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasRotate.Name = "RibbonButtonRasRotate"
        Me.RibbonButtonRasRotate.SmallImage = CType(resources.GetObject("RibbonButtonRasRotate.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasRotate.Text = "Ruota"
        Me.RibbonButtonRasRotate.ToolTip = "Comando: RASTERRUOTA"
        Me.RibbonButtonRasRotate.ToolTipTitle = "Ruota immagine"
        Me.RibbonButtonRasCrop.Image = CType(resources.GetObject("RibbonButtonRasCrop.Image"), System.Drawing.Image)
        Me.RibbonButtonRasCrop.LargeImage = CType(resources.GetObject("RibbonButtonRasCrop.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasCrop.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasCrop.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasCrop.Name = "RibbonButtonRasCrop"
        Me.RibbonButtonRasCrop.SmallImage = CType(resources.GetObject("RibbonButtonRasCrop.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasCrop.Text = "Ritaglia"
        Me.RibbonButtonRasCrop.ToolTip = "Comando: RASTERTAGLIA"
        Me.RibbonButtonRasCrop.ToolTipTitle = "Ritaglia immagine"
        Me.RibbonButtonRasRidim.Image = CType(resources.GetObject("RibbonButtonRasRidim.Image"), System.Drawing.Image)
        Me.RibbonButtonRasRidim.LargeImage = CType(resources.GetObject("RibbonButtonRasRidim.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasRidim.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasRidim.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasRidim.Name = "RibbonButtonRasRidim"
        Me.RibbonButtonRasRidim.SmallImage = CType(resources.GetObject("RibbonButtonRasRidim.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasRidim.Text = "Ridimensiona"
        Me.RibbonButtonRasRidim.ToolTip = "Comando: RASTERRIDIM"
        Me.RibbonButtonRasRidim.ToolTipTitle = "Ridimensiona immagine raster"
        Me.RibbonButtonUnisci.Image = CType(resources.GetObject("RibbonButtonUnisci.Image"), System.Drawing.Image)
        Me.RibbonButtonUnisci.LargeImage = CType(resources.GetObject("RibbonButtonUnisci.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonUnisci.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonUnisci.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonUnisci.Name = "RibbonButtonUnisci"
        Me.RibbonButtonUnisci.SmallImage = CType(resources.GetObject("RibbonButtonUnisci.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUnisci.Text = "Unisci"
        Me.RibbonButtonUnisci.ToolTip = "Comando: RASTERUNI"
        Me.RibbonButtonUnisci.ToolTipTitle = "Unisce 2 immagini raster"
        Me.RibbonButtonFactScale.Image = CType(resources.GetObject("RibbonButtonFactScale.Image"), System.Drawing.Image)
        Me.RibbonButtonFactScale.LargeImage = CType(resources.GetObject("RibbonButtonFactScale.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFactScale.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonFactScale.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonFactScale.Name = "RibbonButtonFactScale"
        Me.RibbonButtonFactScale.SmallImage = CType(resources.GetObject("RibbonButtonFactScale.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFactScale.Text = "Fattori di scala"
        Me.RibbonButtonFactScale.ToolTip = "Comando: RASTERSCALA"
        Me.RibbonButtonFactScale.ToolTipTitle = "Modifica fattori di scala"
        Me.RibbonButtonOrdine.DrawDropDownIconsBar = False
        Me.RibbonButtonOrdine.DropDownItems.Add(Me.RibbonButtonRasterPP)
        Me.RibbonButtonOrdine.DropDownItems.Add(Me.RibbonButtonRasterSP)
        Me.RibbonButtonOrdine.Image = CType(resources.GetObject("RibbonButtonOrdine.Image"), System.Drawing.Image)
        Me.RibbonButtonOrdine.LargeImage = CType(resources.GetObject("RibbonButtonOrdine.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonOrdine.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonOrdine.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonOrdine.Name = "RibbonButtonOrdine"
        Me.RibbonButtonOrdine.SmallImage = CType(resources.GetObject("RibbonButtonOrdine.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOrdine.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonOrdine.Text = "Ordine"
        Me.RibbonButtonOrdine.ToolTip = "Modifica l'ordine di visualizzazione delle immagini raster"
        Me.RibbonButtonOrdine.ToolTipTitle = "Ordine immagini"
        Me.RibbonButtonRasterPP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasterPP.Image = CType(resources.GetObject("RibbonButtonRasterPP.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterPP.LargeImage = CType(resources.GetObject("RibbonButtonRasterPP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasterPP.Name = "RibbonButtonRasterPP"
        Me.RibbonButtonRasterPP.SmallImage = CType(resources.GetObject("RibbonButtonRasterPP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterPP.Text = "Porta in primo piano"
        Me.RibbonButtonRasterSP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasterSP.Image = CType(resources.GetObject("RibbonButtonRasterSP.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterSP.LargeImage = CType(resources.GetObject("RibbonButtonRasterSP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasterSP.Name = "RibbonButtonRasterSP"
        Me.RibbonButtonRasterSP.SmallImage = CType(resources.GetObject("RibbonButtonRasterSP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterSP.Text = "Porta in secondo piano"
        Me.RibbonButtonRasCapovolgi.DrawDropDownIconsBar = False
        Me.RibbonButtonRasCapovolgi.DropDownItems.Add(Me.RibbonButtonRasCapVert)
        Me.RibbonButtonRasCapovolgi.DropDownItems.Add(Me.RibbonButtonRasVapOriz)
        Me.RibbonButtonRasCapovolgi.Image = CType(resources.GetObject("RibbonButtonRasCapovolgi.Image"), System.Drawing.Image)
        Me.RibbonButtonRasCapovolgi.LargeImage = CType(resources.GetObject("RibbonButtonRasCapovolgi.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasCapovolgi.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasCapovolgi.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasCapovolgi.Name = "RibbonButtonRasCapovolgi"
        Me.RibbonButtonRasCapovolgi.SmallImage = CType(resources.GetObject("RibbonButtonRasCapovolgi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasCapovolgi.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonRasCapovolgi.Text = "Capovolgi"
        Me.RibbonButtonRasCapovolgi.ToolTip = "Capovolge l'immagine in orizzontale e verticale"
        Me.RibbonButtonRasCapovolgi.ToolTipTitle = "Capovolgi immagine"
        Me.RibbonButtonRasCapVert.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasCapVert.Image = CType(resources.GetObject("RibbonButtonRasCapVert.Image"), System.Drawing.Image)
        Me.RibbonButtonRasCapVert.LargeImage = CType(resources.GetObject("RibbonButtonRasCapVert.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasCapVert.Name = "RibbonButtonRasCapVert"
        Me.RibbonButtonRasCapVert.SmallImage = CType(resources.GetObject("RibbonButtonRasCapVert.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasCapVert.Text = "In verticale"
        Me.RibbonButtonRasVapOriz.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasVapOriz.Image = CType(resources.GetObject("RibbonButtonRasVapOriz.Image"), System.Drawing.Image)
        Me.RibbonButtonRasVapOriz.LargeImage = CType(resources.GetObject("RibbonButtonRasVapOriz.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRasVapOriz.Name = "RibbonButtonRasVapOriz"
        Me.RibbonButtonRasVapOriz.SmallImage = CType(resources.GetObject("RibbonButtonRasVapOriz.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasVapOriz.Text = "In orizzontale"
        Me.RibbonTabPregeo.Name = "RibbonTabPregeo"
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelPregeoProg)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelPregeoLib)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelTafMis)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelPV_PD)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelEDM)
        Me.RibbonTabPregeo.Text = "Pregeo"
        Me.RibbonTabPregeo.ToolTip = "Libretto Pregeo, TAF, Misurate, ecc..."
        Me.RibbonTabPregeo.ToolTipImage = CType(resources.GetObject("RibbonTabPregeo.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabPregeo.ToolTipTitle = "Comandi per Pregeo"
        Me.RibbonPanelPregeoProg.ButtonMoreVisible = False
        Me.RibbonPanelPregeoProg.Items.Add(Me.RibbonButtonPregeoStart)
        Me.RibbonPanelPregeoProg.Items.Add(Me.RibbonButtonNormativa)
        Me.RibbonPanelPregeoProg.Name = "RibbonPanelPregeoProg"
        Me.RibbonPanelPregeoProg.Text = "Programma"
        Me.RibbonButtonPregeoStart.Image = CType(resources.GetObject("RibbonButtonPregeoStart.Image"), System.Drawing.Image)
        Me.RibbonButtonPregeoStart.LargeImage = CType(resources.GetObject("RibbonButtonPregeoStart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoStart.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPregeoStart.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPregeoStart.Name = "RibbonButtonPregeoStart"
        Me.RibbonButtonPregeoStart.SmallImage = CType(resources.GetObject("RibbonButtonPregeoStart.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoStart.Text = "Avvia PREGEO"
        Me.RibbonButtonPregeoStart.ToolTip = "Comando: PREGEOSTART"
        Me.RibbonButtonPregeoStart.ToolTipTitle = "Avvia programma Pregeo"
        Me.RibbonButtonNormativa.Image = CType(resources.GetObject("RibbonButtonNormativa.Image"), System.Drawing.Image)
        Me.RibbonButtonNormativa.LargeImage = CType(resources.GetObject("RibbonButtonNormativa.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNormativa.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNormativa.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNormativa.Name = "RibbonButtonNormativa"
        Me.RibbonButtonNormativa.SmallImage = CType(resources.GetObject("RibbonButtonNormativa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNormativa.Text = "Normativa OnLine"
        Me.RibbonButtonNormativa.ToolTip = "Pagina con collegamenti alla normativa On Line"
        Me.RibbonButtonNormativa.ToolTipTitle = "Normativa"
        Me.RibbonPanelPregeoLib.ButtonMoreVisible = False
        Me.RibbonPanelPregeoLib.Items.Add(Me.RibbonButtonGestLibP)
        Me.RibbonPanelPregeoLib.Items.Add(Me.RibbonButtonPregeoIN)
        Me.RibbonPanelPregeoLib.Items.Add(Me.RibbonButtonContOut)
        Me.RibbonPanelPregeoLib.Name = "RibbonPanelPregeoLib"
        Me.RibbonPanelPregeoLib.Text = "Libretto"
        Me.RibbonButtonGestLibP.Image = CType(resources.GetObject("RibbonButtonGestLibP.Image"), System.Drawing.Image)
        Me.RibbonButtonGestLibP.LargeImage = CType(resources.GetObject("RibbonButtonGestLibP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonGestLibP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonGestLibP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonGestLibP.Name = "RibbonButtonGestLibP"
        Me.RibbonButtonGestLibP.SmallImage = CType(resources.GetObject("RibbonButtonGestLibP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGestLibP.Text = "Gestione libretti"
        Me.RibbonButtonGestLibP.ToolTip = "Comando: GESTLIBP"
        Me.RibbonButtonGestLibP.ToolTipTitle = "Gestione libretti Pregeo"
        Me.RibbonButtonPregeoIN.Image = CType(resources.GetObject("RibbonButtonPregeoIN.Image"), System.Drawing.Image)
        Me.RibbonButtonPregeoIN.LargeImage = CType(resources.GetObject("RibbonButtonPregeoIN.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoIN.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPregeoIN.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPregeoIN.Name = "RibbonButtonPregeoIN"
        Me.RibbonButtonPregeoIN.SmallImage = CType(resources.GetObject("RibbonButtonPregeoIN.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoIN.Text = "Importa"
        Me.RibbonButtonPregeoIN.ToolTip = "Comando: PREGEOIN"
        Me.RibbonButtonPregeoIN.ToolTipTitle = "Importa libretto Pregeo elaborato"
        Me.RibbonButtonContOut.Image = CType(resources.GetObject("RibbonButtonContOut.Image"), System.Drawing.Image)
        Me.RibbonButtonContOut.LargeImage = CType(resources.GetObject("RibbonButtonContOut.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContOut.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContOut.Name = "RibbonButtonContOut"
        Me.RibbonButtonContOut.SmallImage = CType(resources.GetObject("RibbonButtonContOut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContOut.Text = "Crea contorni"
        Me.RibbonButtonContOut.ToolTip = "Comando: PRGCONTOUT"
        Me.RibbonButtonContOut.ToolTipTitle = "Crea contorni per Pregeo"
        Me.RibbonPanelTafMis.ButtonMoreVisible = False
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonVerifMis)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonArchMis)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonVerifTAF)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonArchTAF)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonMonogrPF)
        Me.RibbonPanelTafMis.Name = "RibbonPanelTafMis"
        Me.RibbonPanelTafMis.Text = "TAF e Misurate"
        Me.RibbonButtonVerifMis.Image = CType(resources.GetObject("RibbonButtonVerifMis.Image"), System.Drawing.Image)
        Me.RibbonButtonVerifMis.LargeImage = CType(resources.GetObject("RibbonButtonVerifMis.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVerifMis.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonVerifMis.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVerifMis.Name = "RibbonButtonVerifMis"
        Me.RibbonButtonVerifMis.SmallImage = CType(resources.GetObject("RibbonButtonVerifMis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVerifMis.Text = "Verifica   MIS"
        Me.RibbonButtonVerifMis.ToolTip = "Comando: DISTPFMIS"
        Me.RibbonButtonVerifMis.ToolTipTitle = "Verifica le misurate tra 2 PF"
        Me.RibbonButtonArchMis.Image = CType(resources.GetObject("RibbonButtonArchMis.Image"), System.Drawing.Image)
        Me.RibbonButtonArchMis.LargeImage = CType(resources.GetObject("RibbonButtonArchMis.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonArchMis.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonArchMis.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonArchMis.Name = "RibbonButtonArchMis"
        Me.RibbonButtonArchMis.SmallImage = CType(resources.GetObject("RibbonButtonArchMis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArchMis.Text = "Archivio   MIS"
        Me.RibbonButtonArchMis.ToolTip = "Comando: ARCHMISURATE"
        Me.RibbonButtonArchMis.ToolTipTitle = "Gestisce l'archivio delle misurate"
        Me.RibbonButtonVerifTAF.Image = CType(resources.GetObject("RibbonButtonVerifTAF.Image"), System.Drawing.Image)
        Me.RibbonButtonVerifTAF.LargeImage = CType(resources.GetObject("RibbonButtonVerifTAF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVerifTAF.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonVerifTAF.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVerifTAF.Name = "RibbonButtonVerifTAF"
        Me.RibbonButtonVerifTAF.SmallImage = CType(resources.GetObject("RibbonButtonVerifTAF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVerifTAF.Text = "Verifica TAF"
        Me.RibbonButtonVerifTAF.ToolTip = "Comando: DISTPFTAF"
        Me.RibbonButtonVerifTAF.ToolTipTitle = "Verifica la distanza tra 2 PF con la TAF"
        Me.RibbonButtonArchTAF.Image = CType(resources.GetObject("RibbonButtonArchTAF.Image"), System.Drawing.Image)
        Me.RibbonButtonArchTAF.LargeImage = CType(resources.GetObject("RibbonButtonArchTAF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonArchTAF.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonArchTAF.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonArchTAF.Name = "RibbonButtonArchTAF"
        Me.RibbonButtonArchTAF.SmallImage = CType(resources.GetObject("RibbonButtonArchTAF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArchTAF.Text = "Archivio TAF"
        Me.RibbonButtonArchTAF.ToolTip = "Comando: ARCHPUNTI"
        Me.RibbonButtonArchTAF.ToolTipTitle = "Archivio punti topografici (TAF)"
        Me.RibbonButtonMonogrPF.Image = CType(resources.GetObject("RibbonButtonMonogrPF.Image"), System.Drawing.Image)
        Me.RibbonButtonMonogrPF.LargeImage = CType(resources.GetObject("RibbonButtonMonogrPF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMonogrPF.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonMonogrPF.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMonogrPF.Name = "RibbonButtonMonogrPF"
        Me.RibbonButtonMonogrPF.SmallImage = CType(resources.GetObject("RibbonButtonMonogrPF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMonogrPF.Text = "Monogr. PF"
        Me.RibbonButtonMonogrPF.ToolTip = "Comando: MONOGRAFIAPF"
        Me.RibbonButtonMonogrPF.ToolTipTitle = "Visualizza la monografia di un PF"
        Me.RibbonPanelPV_PD.ButtonMoreVisible = False
        Me.RibbonPanelPV_PD.Items.Add(Me.RibbonButtonNuovoPV)
        Me.RibbonPanelPV_PD.Items.Add(Me.RibbonButtonNuovoPD)
        Me.RibbonPanelPV_PD.Items.Add(Me.RibbonButtonCancPVPD)
        Me.RibbonPanelPV_PD.Name = "RibbonPanelPV_PD"
        Me.RibbonPanelPV_PD.Text = "PV e PD"
        Me.RibbonButtonNuovoPV.Image = CType(resources.GetObject("RibbonButtonNuovoPV.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovoPV.LargeImage = CType(resources.GetObject("RibbonButtonNuovoPV.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoPV.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNuovoPV.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNuovoPV.Name = "RibbonButtonNuovoPV"
        Me.RibbonButtonNuovoPV.SmallImage = CType(resources.GetObject("RibbonButtonNuovoPV.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoPV.Text = "Nuovo PV"
        Me.RibbonButtonNuovoPV.ToolTip = "Comando: PREGEOPV"
        Me.RibbonButtonNuovoPV.ToolTipTitle = "Crea un punto vertice su un punto esistente"
        Me.RibbonButtonNuovoPD.Image = CType(resources.GetObject("RibbonButtonNuovoPD.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovoPD.LargeImage = CType(resources.GetObject("RibbonButtonNuovoPD.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoPD.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNuovoPD.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNuovoPD.Name = "RibbonButtonNuovoPD"
        Me.RibbonButtonNuovoPD.SmallImage = CType(resources.GetObject("RibbonButtonNuovoPD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoPD.Text = "Nuovo PD"
        Me.RibbonButtonNuovoPD.ToolTip = "Comando: PREGEOPD"
        Me.RibbonButtonNuovoPD.ToolTipTitle = "Crea un punto direzione su un punto esistente"
        Me.RibbonButtonCancPVPD.Image = CType(resources.GetObject("RibbonButtonCancPVPD.Image"), System.Drawing.Image)
        Me.RibbonButtonCancPVPD.LargeImage = CType(resources.GetObject("RibbonButtonCancPVPD.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCancPVPD.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCancPVPD.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCancPVPD.Name = "RibbonButtonCancPVPD"
        Me.RibbonButtonCancPVPD.SmallImage = CType(resources.GetObject("RibbonButtonCancPVPD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCancPVPD.Text = "Elimina PV o PD"
        Me.RibbonButtonCancPVPD.ToolTip = "Comando: CANCPVPD"
        Me.RibbonButtonCancPVPD.ToolTipTitle = "Elimina un punto vertice o direzione"
        Me.RibbonPanelEDM.ButtonMoreVisible = False
        Me.RibbonPanelEDM.Items.Add(Me.RibbonButtonImpEDM)
        Me.RibbonPanelEDM.Items.Add(Me.RibbonButtonPropAgg)
        Me.RibbonPanelEDM.Name = "RibbonPanelEDM"
        Me.RibbonPanelEDM.Text = "Estratto digitale"
        Me.RibbonButtonImpEDM.Image = CType(resources.GetObject("RibbonButtonImpEDM.Image"), System.Drawing.Image)
        Me.RibbonButtonImpEDM.LargeImage = CType(resources.GetObject("RibbonButtonImpEDM.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpEDM.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonImpEDM.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonImpEDM.Name = "RibbonButtonImpEDM"
        Me.RibbonButtonImpEDM.SmallImage = CType(resources.GetObject("RibbonButtonImpEDM.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpEDM.Text = "Importa EMP"
        Me.RibbonButtonImpEDM.ToolTip = "Comando: EMPIN"
        Me.RibbonButtonImpEDM.ToolTipTitle = "Importa estratto digitale EMP"
        Me.RibbonButtonPropAgg.DrawDropDownIconsBar = False
        Me.RibbonButtonPropAgg.DropDownItems.Add(Me.RibbonButtonFirmaPDF)
        Me.RibbonButtonPropAgg.DropDownItems.Add(Me.RibbonButtonSisterOut)
        Me.RibbonButtonPropAgg.Image = CType(resources.GetObject("RibbonButtonPropAgg.Image"), System.Drawing.Image)
        Me.RibbonButtonPropAgg.LargeImage = CType(resources.GetObject("RibbonButtonPropAgg.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPropAgg.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPropAgg.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropAgg.Name = "RibbonButtonPropAgg"
        Me.RibbonButtonPropAgg.SmallImage = CType(resources.GetObject("RibbonButtonPropAgg.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropAgg.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonPropAgg.Text = "Aggiorna"
        Me.RibbonButtonPropAgg.ToolTip = "Funzioni per la proposta di aggiornamento"
        Me.RibbonButtonPropAgg.ToolTipTitle = "Proposta di aggiornamento"
        Me.RibbonButtonFirmaPDF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFirmaPDF.Image = CType(resources.GetObject("RibbonButtonFirmaPDF.Image"), System.Drawing.Image)
        Me.RibbonButtonFirmaPDF.LargeImage = CType(resources.GetObject("RibbonButtonFirmaPDF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFirmaPDF.Name = "RibbonButtonFirmaPDF"
        Me.RibbonButtonFirmaPDF.SmallImage = CType(resources.GetObject("RibbonButtonFirmaPDF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFirmaPDF.Text = "Apponi firma digitale al documento"
        Me.RibbonButtonFirmaPDF.ToolTip = "Comando: FIRMAPDF"
        Me.RibbonButtonFirmaPDF.ToolTipTitle = "Avvia il programma di firma digitale"
        Me.RibbonButtonSisterOut.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonSisterOut.Image = CType(resources.GetObject("RibbonButtonSisterOut.Image"), System.Drawing.Image)
        Me.RibbonButtonSisterOut.LargeImage = CType(resources.GetObject("RibbonButtonSisterOut.LargeImage"), System.Drawing.Image)
    End Sub

End Class

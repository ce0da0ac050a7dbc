Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonButtonUnisciPoli.SmallImage = CType(resources.GetObject("RibbonButtonUnisciPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUnisciPoli.Text = "Unisci 2 polilinee"
        Me.RibbonButtonPerimetra.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPerimetra.Image = CType(resources.GetObject("RibbonButtonPerimetra.Image"), System.Drawing.Image)
        Me.RibbonButtonPerimetra.LargeImage = CType(resources.GetObject("RibbonButtonPerimetra.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPerimetra.Name = "RibbonButtonPerimetra"
        Me.RibbonButtonPerimetra.SmallImage = CType(resources.GetObject("RibbonButtonPerimetra.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPerimetra.Text = "Perimetra punti topografici"
        Me.RibbonButtonPoliVinc.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPoliVinc.Image = CType(resources.GetObject("RibbonButtonPoliVinc.Image"), System.Drawing.Image)
        Me.RibbonButtonPoliVinc.LargeImage = CType(resources.GetObject("RibbonButtonPoliVinc.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPoliVinc.Name = "RibbonButtonPoliVinc"
        Me.RibbonButtonPoliVinc.SmallImage = CType(resources.GetObject("RibbonButtonPoliVinc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPoliVinc.Text = "Trasforma in vincolo DTM"
        Me.RibbonButtonOrtoPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonOrtoPoli.Image = CType(resources.GetObject("RibbonButtonOrtoPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonOrtoPoli.LargeImage = CType(resources.GetObject("RibbonButtonOrtoPoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonOrtoPoli.Name = "RibbonButtonOrtoPoli"
        Me.RibbonButtonOrtoPoli.SmallImage = CType(resources.GetObject("RibbonButtonOrtoPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOrtoPoli.Text = "Ortogonalizza vertici"
        Me.RibbonButtonPoliInQuota.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPoliInQuota.Image = CType(resources.GetObject("RibbonButtonPoliInQuota.Image"), System.Drawing.Image)
        Me.RibbonButtonPoliInQuota.LargeImage = CType(resources.GetObject("RibbonButtonPoliInQuota.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPoliInQuota.Name = "RibbonButtonPoliInQuota"
        Me.RibbonButtonPoliInQuota.SmallImage = CType(resources.GetObject("RibbonButtonPoliInQuota.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPoliInQuota.Text = "Assegna quota a punti"
        Me.RibbonButtonPrimoPiano.Image = CType(resources.GetObject("RibbonButtonPrimoPiano.Image"), System.Drawing.Image)
        Me.RibbonButtonPrimoPiano.LargeImage = CType(resources.GetObject("RibbonButtonPrimoPiano.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPrimoPiano.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPrimoPiano.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPrimoPiano.Name = "RibbonButtonPrimoPiano"
        Me.RibbonButtonPrimoPiano.SmallImage = CType(resources.GetObject("RibbonButtonPrimoPiano.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPrimoPiano.Text = "Porta in primo piano"
        Me.RibbonButtonSecondoPiano.Image = CType(resources.GetObject("RibbonButtonSecondoPiano.Image"), System.Drawing.Image)
        Me.RibbonButtonSecondoPiano.LargeImage = CType(resources.GetObject("RibbonButtonSecondoPiano.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSecondoPiano.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonSecondoPiano.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonSecondoPiano.Name = "RibbonButtonSecondoPiano"
        Me.RibbonButtonSecondoPiano.SmallImage = CType(resources.GetObject("RibbonButtonSecondoPiano.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSecondoPiano.Text = "Porta in secondo piano"
        Me.RibbonButtonFinestraTaglio.Image = CType(resources.GetObject("RibbonButtonFinestraTaglio.Image"), System.Drawing.Image)
        Me.RibbonButtonFinestraTaglio.LargeImage = CType(resources.GetObject("RibbonButtonFinestraTaglio.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFinestraTaglio.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonFinestraTaglio.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonFinestraTaglio.Name = "RibbonButtonFinestraTaglio"
        Me.RibbonButtonFinestraTaglio.SmallImage = CType(resources.GetObject("RibbonButtonFinestraTaglio.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFinestraTaglio.Text = "Finestra di taglio"
        '
        'RibbonTabMisure
        '
        Me.RibbonTabMisure.Name = "RibbonTabMisure"
        Me.RibbonTabMisure.Panels.Add(Me.RibbonPanelMisura)
        Me.RibbonTabMisure.Panels.Add(Me.RibbonPanelCalcoli)
        Me.RibbonTabMisure.Panels.Add(Me.RibbonPanelQuotature)
        Me.RibbonTabMisure.Text = "Misure"
        Me.RibbonTabMisure.ToolTip = "Comandi di misura, divisione aree, quotature del disegno e gestione libretto dell" & _
            "e misure"
        Me.RibbonTabMisure.ToolTipImage = CType(resources.GetObject("RibbonTabMisure.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabMisure.ToolTipTitle = "Gestione delle misure"
        '
        'RibbonPanelMisura
        '
        Me.RibbonPanelMisura.ButtonMoreVisible = False
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisCoord)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisDist)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisAng)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisArea)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisVol)
        Me.RibbonPanelMisura.Name = "RibbonPanelMisura"
        Me.RibbonPanelMisura.Text = "Misura"
        '
        'RibbonButtonMisCoord
        '
        Me.RibbonButtonMisCoord.Image = CType(resources.GetObject("RibbonButtonMisCoord.Image"), System.Drawing.Image)
        Me.RibbonButtonMisCoord.LargeImage = CType(resources.GetObject("RibbonButtonMisCoord.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMisCoord.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonMisCoord.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMisCoord.Name = "RibbonButtonMisCoord"
        Me.RibbonButtonMisCoord.SmallImage = CType(resources.GetObject("RibbonButtonMisCoord.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisCoord.Text = "Coordin."
        Me.RibbonButtonMisCoord.ToolTip = "Comando: INFOCOORD"
        Me.RibbonButtonMisCoord.ToolTipTitle = "Misura coordinate"
        '
        'RibbonButtonMisDist
        '
        Me.RibbonButtonMisDist.Image = CType(resources.GetObject("RibbonButtonMisDist.Image"), System.Drawing.Image)
        Me.RibbonButtonMisDist.LargeImage = CType(resources.GetObject("RibbonButtonMisDist.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMisDist.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMisDist.Name = "RibbonButtonMisDist"
        Me.RibbonButtonMisDist.SmallImage = CType(resources.GetObject("RibbonButtonMisDist.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisDist.Text = "Distanza"
        Me.RibbonButtonMisDist.ToolTip = "Comando: DISTANZA"
        Me.RibbonButtonMisDist.ToolTipTitle = "Misura distanza"
        '
        'RibbonButtonMisAng
        '
        Me.RibbonButtonMisAng.Image = CType(resources.GetObject("RibbonButtonMisAng.Image"), System.Drawing.Image)
        Me.RibbonButtonMisAng.LargeImage = CType(resources.GetObject("RibbonButtonMisAng.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMisAng.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonMisAng.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMisAng.Name = "RibbonButtonMisAng"
        Me.RibbonButtonMisAng.SmallImage = CType(resources.GetObject("RibbonButtonMisAng.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisAng.Text = "Angolo"
        Me.RibbonButtonMisAng.ToolTip = "Comando: ANGOLO"
        Me.RibbonButtonMisAng.ToolTipTitle = "Misura angolo tra 3 punti"
        '
        'RibbonButtonMisArea
        '
        Me.RibbonButtonMisArea.Image = CType(resources.GetObject("RibbonButtonMisArea.Image"), System.Drawing.Image)
        Me.RibbonButtonMisArea.LargeImage = CType(resources.GetObject("RibbonButtonMisArea.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMisArea.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMisArea.Name = "RibbonButtonMisArea"
        Me.RibbonButtonMisArea.SmallImage = CType(resources.GetObject("RibbonButtonMisArea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisArea.Text = "Area"
        Me.RibbonButtonMisArea.ToolTip = "Comando: AREA"
        Me.RibbonButtonMisArea.ToolTipTitle = "Misura area"
        '
        'RibbonButtonMisVol
        '
        Me.RibbonButtonMisVol.Image = CType(resources.GetObject("RibbonButtonMisVol.Image"), System.Drawing.Image)
        Me.RibbonButtonMisVol.LargeImage = CType(resources.GetObject("RibbonButtonMisVol.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMisVol.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMisVol.Name = "RibbonButtonMisVol"
        Me.RibbonButtonMisVol.SmallImage = CType(resources.GetObject("RibbonButtonMisVol.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisVol.Text = "Volume"
        Me.RibbonButtonMisVol.ToolTip = "Comando: VOLUME"
        Me.RibbonButtonMisVol.ToolTipTitle = "Misura volume"
        '
        'RibbonPanelCalcoli
        '
        Me.RibbonPanelCalcoli.ButtonMoreVisible = False
        Me.RibbonPanelCalcoli.Items.Add(Me.RibbonButtonListEnt)
        Me.RibbonPanelCalcoli.Name = "RibbonPanelCalcoli"
        Me.RibbonPanelCalcoli.Text = "Calcoli"
        '
        'RibbonButtonListEnt
        '
        Me.RibbonButtonListEnt.Image = CType(resources.GetObject("RibbonButtonListEnt.Image"), System.Drawing.Image)
        Me.RibbonButtonListEnt.LargeImage = CType(resources.GetObject("RibbonButtonListEnt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonListEnt.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonListEnt.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonListEnt.Name = "RibbonButtonListEnt"
        Me.RibbonButtonListEnt.SmallImage = CType(resources.GetObject("RibbonButtonListEnt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonListEnt.Text = "Lista entità"
        Me.RibbonButtonListEnt.ToolTip = "Comando: LISTAENT"
        Me.RibbonButtonListEnt.ToolTipTitle = "Lista entità CAD selezionate"
        '
        'RibbonPanelQuotature
        '
        Me.RibbonPanelQuotature.ButtonMoreVisible = False
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonPropQuotatura)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQTOrizz)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQTVert)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtAllin)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtCurve)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtAltimetrie)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtAgg)
        Me.RibbonPanelQuotature.Name = "RibbonPanelQuotature"
        Me.RibbonPanelQuotature.Text = "Quotature"
        '
        'RibbonButtonPropQuotatura
        '
        Me.RibbonButtonPropQuotatura.Image = CType(resources.GetObject("RibbonButtonPropQuotatura.Image"), System.Drawing.Image)
        Me.RibbonButtonPropQuotatura.LargeImage = CType(resources.GetObject("RibbonButtonPropQuotatura.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPropQuotatura.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonPropQuotatura.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropQuotatura.Name = "RibbonButtonPropQuotatura"
        Me.RibbonButtonPropQuotatura.SmallImage = CType(resources.GetObject("RibbonButtonPropQuotatura.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropQuotatura.Text = "Stile"
        Me.RibbonButtonPropQuotatura.ToolTip = "Comando: QUOTASTILE"
        Me.RibbonButtonPropQuotatura.ToolTipTitle = "Imposta stile quotatura"
        '
        'RibbonButtonQTOrizz
        '
        Me.RibbonButtonQTOrizz.Image = CType(resources.GetObject("RibbonButtonQTOrizz.Image"), System.Drawing.Image)
        Me.RibbonButtonQTOrizz.LargeImage = CType(resources.GetObject("RibbonButtonQTOrizz.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonQTOrizz.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonQTOrizz.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQTOrizz.Name = "RibbonButtonQTOrizz"
        Me.RibbonButtonQTOrizz.SmallImage = CType(resources.GetObject("RibbonButtonQTOrizz.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQTOrizz.Text = "Orizzontale"
        Me.RibbonButtonQTOrizz.ToolTip = "Comando: QUOTAORIZ"
        Me.RibbonButtonQTOrizz.ToolTipTitle = "Quotatura orizzontale"
        '
        'RibbonButtonQTVert
        '
        Me.RibbonButtonQTVert.Image = CType(resources.GetObject("RibbonButtonQTVert.Image"), System.Drawing.Image)
        Me.RibbonButtonQTVert.LargeImage = CType(resources.GetObject("RibbonButtonQTVert.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonQTVert.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonQTVert.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQTVert.Name = "RibbonButtonQTVert"
        Me.RibbonButtonQTVert.SmallImage = CType(resources.GetObject("RibbonButtonQTVert.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQTVert.Text = "Verticale"
        Me.RibbonButtonQTVert.ToolTip = "Comando: QUOTAVERT"
        Me.RibbonButtonQTVert.ToolTipTitle = "Quotatura verticale"
        '
        'RibbonButtonQtAllin
        '
        Me.RibbonButtonQtAllin.Image = CType(resources.GetObject("RibbonButtonQtAllin.Image"), System.Drawing.Image)
        Me.RibbonButtonQtAllin.LargeImage = CType(resources.GetObject("RibbonButtonQtAllin.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonQtAllin.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonQtAllin.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtAllin.Name = "RibbonButtonQtAllin"
        Me.RibbonButtonQtAllin.SmallImage = CType(resources.GetObject("RibbonButtonQtAllin.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtAllin.Text = "Allineata"
        Me.RibbonButtonQtAllin.ToolTip = "Comando: QUOTAALLIN"
        Me.RibbonButtonQtAllin.ToolTipTitle = "Quotatura allineata"
        '
        'RibbonButtonQtCurve
        '
        Me.RibbonButtonQtCurve.Image = CType(resources.GetObject("RibbonButtonQtCurve.Image"), System.Drawing.Image)
        Me.RibbonButtonQtCurve.LargeImage = CType(resources.GetObject("RibbonButtonQtCurve.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonQtCurve.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonQtCurve.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtCurve.Name = "RibbonButtonQtCurve"
        Me.RibbonButtonQtCurve.SmallImage = CType(resources.GetObject("RibbonButtonQtCurve.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtCurve.Text = "Curve livello"
        Me.RibbonButtonQtCurve.ToolTip = "Comando: QUOTACURVE"
        Me.RibbonButtonQtCurve.ToolTipTitle = "Quotatura automatica curve di livello"
        '
        'RibbonButtonQtAltimetrie
        '
        Me.RibbonButtonQtAltimetrie.DropDownItems.Add(Me.RibbonButtonQtPianoCAD)
        Me.RibbonButtonQtAltimetrie.Image = CType(resources.GetObject("RibbonButtonQtAltimetrie.Image"), System.Drawing.Image)
        Me.RibbonButtonQtAltimetrie.LargeImage = CType(resources.GetObject("RibbonButtonQtAltimetrie.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonQtAltimetrie.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonQtAltimetrie.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtAltimetrie.Name = "RibbonButtonQtAltimetrie"
        Me.RibbonButtonQtAltimetrie.SmallImage = CType(resources.GetObject("RibbonButtonQtAltimetrie.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtAltimetrie.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonQtAltimetrie.Text = "Altimetria"
        Me.RibbonButtonQtAltimetrie.ToolTip = "Lista quote per creazione piano quotato"
        Me.RibbonButtonQtAltimetrie.ToolTipTitle = "Quote altimetriche"
        '
        'RibbonButtonQtPianoCAD
        '
        Me.RibbonButtonQtPianoCAD.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonQtPianoCAD.Image = CType(resources.GetObject("RibbonButtonQtPianoCAD.Image"), System.Drawing.Image)
        Me.RibbonButtonQtPianoCAD.LargeImage = CType(resources.GetObject("RibbonButtonQtPianoCAD.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonQtPianoCAD.Name = "RibbonButtonQtPianoCAD"
        Me.RibbonButtonQtPianoCAD.SmallImage = CType(resources.GetObject("RibbonButtonQtPianoCAD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtPianoCAD.Text = "Quota da piano CAD (terreno)"
        '
        'RibbonButtonQtAgg
        '
        Me.RibbonButtonQtAgg.Image = CType(resources.GetObject("RibbonButtonQtAgg.Image"), System.Drawing.Image)
        Me.RibbonButtonQtAgg.LargeImage = CType(resources.GetObject("RibbonButtonQtAgg.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonQtAgg.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonQtAgg.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtAgg.Name = "RibbonButtonQtAgg"
        Me.RibbonButtonQtAgg.SmallImage = CType(resources.GetObject("RibbonButtonQtAgg.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtAgg.Text = "Aggiorna"
        Me.RibbonButtonQtAgg.ToolTip = "Comando: QUOTAAGG"
        Me.RibbonButtonQtAgg.ToolTipTitle = "Aggiorna al nuovo stile"
        '
        'RibbonTabTopografia
        '
        Me.RibbonTabTopografia.Name = "RibbonTabTopografia"
        Me.RibbonTabTopografia.Panels.Add(Me.RibbonPanelPuntiTopo)
        Me.RibbonTabTopografia.Panels.Add(Me.RibbonPanelTrasformazioni)
        Me.RibbonTabTopografia.Panels.Add(Me.RibbonPanelLibrettoCampagna)
        Me.RibbonTabTopografia.Panels.Add(Me.RibbonPanelFbookSchema)
        Me.RibbonTabTopografia.Text = "Topografia"
        Me.RibbonTabTopografia.ToolTip = "Gestione delle entità topografiche e calcoli topografici in genere"
        Me.RibbonTabTopografia.ToolTipImage = CType(resources.GetObject("RibbonTabTopografia.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabTopografia.ToolTipTitle = "Topografia e calcoli"
        '
        'RibbonPanelPuntiTopo
        '
        Me.RibbonPanelPuntiTopo.ButtonMoreVisible = False
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonNewPtoTopo)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonCogoPti)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonPtiCaratt)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonPropPtiTopo)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonTabPtiTopo)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonPuntiVicini)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonOperazioniVarie)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonAssocia)
        Me.RibbonPanelPuntiTopo.Name = "RibbonPanelPuntiTopo"
        Me.RibbonPanelPuntiTopo.Text = "Punti topografici"
        '
        'RibbonButtonNewPtoTopo
        '
        Me.RibbonButtonNewPtoTopo.Image = CType(resources.GetObject("RibbonButtonNewPtoTopo.Image"), System.Drawing.Image)
        Me.RibbonButtonNewPtoTopo.LargeImage = CType(resources.GetObject("RibbonButtonNewPtoTopo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNewPtoTopo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonNewPtoTopo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNewPtoTopo.Name = "RibbonButtonNewPtoTopo"
        Me.RibbonButtonNewPtoTopo.SmallImage = CType(resources.GetObject("RibbonButtonNewPtoTopo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNewPtoTopo.Text = "Nuovo"
        Me.RibbonButtonNewPtoTopo.ToolTip = "Comando: PTNUOVO"
        Me.RibbonButtonNewPtoTopo.ToolTipTitle = "Nuovo punto topografico"
        '
        'RibbonButtonCogoPti
        '
        Me.RibbonButtonCogoPti.DrawDropDownIconsBar = False
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Medio)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Inter)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Proiez)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_4rett)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_prolung)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Squadro)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Irraggiam)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_SvilArc)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_PicchCurva)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_IntPend)
        Me.RibbonButtonCogoPti.Image = CType(resources.GetObject("RibbonButtonCogoPti.Image"), System.Drawing.Image)
        Me.RibbonButtonCogoPti.LargeImage = CType(resources.GetObject("RibbonButtonCogoPti.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCogoPti.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonCogoPti.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCogoPti.Name = "RibbonButtonCogoPti"
        Me.RibbonButtonCogoPti.SmallImage = CType(resources.GetObject("RibbonButtonCogoPti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCogoPti.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonCogoPti.Text = "Punti COGO"
        Me.RibbonButtonCogoPti.ToolTip = "Nuovi punti calcolati geometricamente"
        Me.RibbonButtonCogoPti.ToolTipTitle = "Punti COGO"
        '
        'RibbonButtonCOGO_Medio
        '
        Me.RibbonButtonCOGO_Medio.DrawDropDownIconsBar = False
        Me.RibbonButtonCOGO_Medio.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_Medio.Image = CType(resources.GetObject("RibbonButtonCOGO_Medio.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Medio.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_Medio.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Medio.Name = "RibbonButtonCOGO_Medio"
        Me.RibbonButtonCOGO_Medio.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Medio.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Medio.Text = "Punto medio"
        '
        'RibbonButtonCOGO_Inter
        '
        Me.RibbonButtonCOGO_Inter.DrawDropDownIconsBar = False
        Me.RibbonButtonCOGO_Inter.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_Inter.Image = CType(resources.GetObject("RibbonButtonCOGO_Inter.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Inter.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_Inter.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Inter.Name = "RibbonButtonCOGO_Inter"
        Me.RibbonButtonCOGO_Inter.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Inter.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Inter.Text = "Punto per intersezione"
        '
        'RibbonButtonCOGO_Proiez
        '
        Me.RibbonButtonCOGO_Proiez.DrawDropDownIconsBar = False
        Me.RibbonButtonCOGO_Proiez.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_Proiez.Image = CType(resources.GetObject("RibbonButtonCOGO_Proiez.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Proiez.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_Proiez.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Proiez.Name = "RibbonButtonCOGO_Proiez"
        Me.RibbonButtonCOGO_Proiez.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Proiez.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Proiez.Text = "Punto per proiezione"
        '
        'RibbonButtonCOGO_4rett
        '
        Me.RibbonButtonCOGO_4rett.DrawDropDownIconsBar = False
        Me.RibbonButtonCOGO_4rett.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_4rett.Image = CType(resources.GetObject("RibbonButtonCOGO_4rett.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_4rett.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_4rett.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_4rett.Name = "RibbonButtonCOGO_4rett"
        Me.RibbonButtonCOGO_4rett.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_4rett.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_4rett.Text = "Quarto punto rettangolo"
        '
        'RibbonButtonCOGO_prolung
        '
        Me.RibbonButtonCOGO_prolung.DrawDropDownIconsBar = False
        Me.RibbonButtonCOGO_prolung.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_prolung.Image = CType(resources.GetObject("RibbonButtonCOGO_prolung.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_prolung.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_prolung.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_prolung.Name = "RibbonButtonCOGO_prolung"
        Me.RibbonButtonCOGO_prolung.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_prolung.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_prolung.Text = "Punto per prolungamento"
        '
        'RibbonButtonCOGO_Squadro
        '
        Me.RibbonButtonCOGO_Squadro.DrawDropDownIconsBar = False
        Me.RibbonButtonCOGO_Squadro.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_Squadro.Image = CType(resources.GetObject("RibbonButtonCOGO_Squadro.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Squadro.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_Squadro.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Squadro.Name = "RibbonButtonCOGO_Squadro"
        Me.RibbonButtonCOGO_Squadro.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Squadro.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Squadro.Text = "Punto a squadro"
        '
        'RibbonButtonCOGO_Irraggiam
        '
        Me.RibbonButtonCOGO_Irraggiam.DrawDropDownIconsBar = False
        Me.RibbonButtonCOGO_Irraggiam.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_Irraggiam.Image = CType(resources.GetObject("RibbonButtonCOGO_Irraggiam.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Irraggiam.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_Irraggiam.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Irraggiam.Name = "RibbonButtonCOGO_Irraggiam"
        Me.RibbonButtonCOGO_Irraggiam.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Irraggiam.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Irraggiam.Text = "Punto per irraggiamento o allin."
        '
        'RibbonButtonCOGO_SvilArc
        '
        Me.RibbonButtonCOGO_SvilArc.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_SvilArc.Image = CType(resources.GetObject("RibbonButtonCOGO_SvilArc.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_SvilArc.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_SvilArc.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_SvilArc.Name = "RibbonButtonCOGO_SvilArc"
        Me.RibbonButtonCOGO_SvilArc.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_SvilArc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_SvilArc.Text = "Punto su sviluppo arco"
        '
        'RibbonButtonCOGO_PicchCurva
        '
        Me.RibbonButtonCOGO_PicchCurva.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_PicchCurva.Image = CType(resources.GetObject("RibbonButtonCOGO_PicchCurva.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_PicchCurva.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_PicchCurva.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_PicchCurva.Name = "RibbonButtonCOGO_PicchCurva"
        Me.RibbonButtonCOGO_PicchCurva.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_PicchCurva.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_PicchCurva.Text = "Picchetta curva circolare"
        '
        'RibbonButtonCOGO_IntPend
        '
        Me.RibbonButtonCOGO_IntPend.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonCOGO_IntPend.Image = CType(resources.GetObject("RibbonButtonCOGO_IntPend.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_IntPend.LargeImage = CType(resources.GetObject("RibbonButtonCOGO_IntPend.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_IntPend.Name = "RibbonButtonCOGO_IntPend"
        Me.RibbonButtonCOGO_IntPend.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_IntPend.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_IntPend.Text = "Intersezione di pendenze"
        '
        'RibbonButtonPtiCaratt
        '
        Me.RibbonButtonPtiCaratt.DropDownItems.Add(Me.RibbonButtonPTCaratt)
        Me.RibbonButtonPtiCaratt.DropDownItems.Add(Me.RibbonButtonPuntiEqui)
        Me.RibbonButtonPtiCaratt.Image = CType(resources.GetObject("RibbonButtonPtiCaratt.Image"), System.Drawing.Image)
        Me.RibbonButtonPtiCaratt.LargeImage = CType(resources.GetObject("RibbonButtonPtiCaratt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPtiCaratt.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonPtiCaratt.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPtiCaratt.Name = "RibbonButtonPtiCaratt"
        Me.RibbonButtonPtiCaratt.SmallImage = CType(resources.GetObject("RibbonButtonPtiCaratt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPtiCaratt.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonPtiCaratt.Text = "Punti da entità CAD"
        Me.RibbonButtonPtiCaratt.ToolTip = ""
        Me.RibbonButtonPtiCaratt.ToolTipTitle = "Crea punti da entità CAD"
        '
        'RibbonButtonPTCaratt
        '
        Me.RibbonButtonPTCaratt.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPTCaratt.Image = CType(resources.GetObject("RibbonButtonPTCaratt.Image"), System.Drawing.Image)
        Me.RibbonButtonPTCaratt.LargeImage = CType(resources.GetObject("RibbonButtonPTCaratt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPTCaratt.Name = "RibbonButtonPTCaratt"
        Me.RibbonButtonPTCaratt.SmallImage = CType(resources.GetObject("RibbonButtonPTCaratt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPTCaratt.Text = "Punti caratteristici"
        Me.RibbonButtonPTCaratt.ToolTip = "Comando: PTCARATT"
        '
        'RibbonButtonPuntiEqui
        '
        Me.RibbonButtonPuntiEqui.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPuntiEqui.Image = CType(resources.GetObject("RibbonButtonPuntiEqui.Image"), System.Drawing.Image)
        Me.RibbonButtonPuntiEqui.LargeImage = CType(resources.GetObject("RibbonButtonPuntiEqui.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPuntiEqui.Name = "RibbonButtonPuntiEqui"
        Me.RibbonButtonPuntiEqui.SmallImage = CType(resources.GetObject("RibbonButtonPuntiEqui.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPuntiEqui.Text = "Punti equidistanti o con step"
        Me.RibbonButtonPuntiEqui.ToolTip = "Comando:  PUNTIEQUISTEP"
        '
        'RibbonButtonPropPtiTopo
        '
        Me.RibbonButtonPropPtiTopo.Image = CType(resources.GetObject("RibbonButtonPropPtiTopo.Image"), System.Drawing.Image)
        Me.RibbonButtonPropPtiTopo.LargeImage = CType(resources.GetObject("RibbonButtonPropPtiTopo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPropPtiTopo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPropPtiTopo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropPtiTopo.Name = "RibbonButtonPropPtiTopo"
        Me.RibbonButtonPropPtiTopo.SmallImage = CType(resources.GetObject("RibbonButtonPropPtiTopo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropPtiTopo.Text = "Proprietà"
        Me.RibbonButtonPropPtiTopo.ToolTip = "Comando: PTPROP"
        Me.RibbonButtonPropPtiTopo.ToolTipTitle = "Modifica le propietà dei punti topografici"
        '
        'RibbonButtonTabPtiTopo
        '
        Me.RibbonButtonTabPtiTopo.Image = CType(resources.GetObject("RibbonButtonTabPtiTopo.Image"), System.Drawing.Image)
        Me.RibbonButtonTabPtiTopo.LargeImage = CType(resources.GetObject("RibbonButtonTabPtiTopo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonTabPtiTopo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonTabPtiTopo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonTabPtiTopo.Name = "RibbonButtonTabPtiTopo"
        Me.RibbonButtonTabPtiTopo.SmallImage = CType(resources.GetObject("RibbonButtonTabPtiTopo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonTabPtiTopo.Text = "Tabella punti"
        Me.RibbonButtonTabPtiTopo.ToolTip = "Comando: PTTABELLA"
        Me.RibbonButtonTabPtiTopo.ToolTipTitle = "Visualizza la tabella dei punti topografici"
        '
        'RibbonButtonPuntiVicini
        '
        Me.RibbonButtonPuntiVicini.Image = CType(resources.GetObject("RibbonButtonPuntiVicini.Image"), System.Drawing.Image)
        Me.RibbonButtonPuntiVicini.LargeImage = CType(resources.GetObject("RibbonButtonPuntiVicini.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPuntiVicini.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPuntiVicini.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPuntiVicini.Name = "RibbonButtonPuntiVicini"
        Me.RibbonButtonPuntiVicini.SmallImage = CType(resources.GetObject("RibbonButtonPuntiVicini.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPuntiVicini.Text = "Punti vicini"
        Me.RibbonButtonPuntiVicini.ToolTip = "Comando: EDITSIMB"
        Me.RibbonButtonPuntiVicini.ToolTipTitle = "Media coordinate dei punti vicini"
        '
        'RibbonButtonOperazioniVarie
        '
        Me.RibbonButtonOperazioniVarie.DropDownItems.Add(Me.RibbonButtonRinominaPunti)
        Me.RibbonButtonOperazioniVarie.DropDownItems.Add(Me.RibbonButtonProprietàDaTesto)
        Me.RibbonButtonOperazioniVarie.DropDownItems.Add(Me.RibbonButtonOffsetTesti)
        Me.RibbonButtonOperazioniVarie.DropDownItems.Add(Me.RibbonButtonEditorSimboli)
        Me.RibbonButtonOperazioniVarie.Image = CType(resources.GetObject("RibbonButtonOperazioniVarie.Image"), System.Drawing.Image)
        Me.RibbonButtonOperazioniVarie.LargeImage = CType(resources.GetObject("RibbonButtonOperazioniVarie.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonOperazioniVarie.Name = "RibbonButtonOperazioniVarie"
        Me.RibbonButtonOperazioniVarie.SmallImage = CType(resources.GetObject("RibbonButtonOperazioniVarie.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOperazioniVarie.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonOperazioniVarie.Text = "Operazioni varie"
        '
        'RibbonButtonRinominaPunti
        '
        Me.RibbonButtonRinominaPunti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonRinominaPunti.Image = CType(resources.GetObject("RibbonButtonRinominaPunti.Image"), System.Drawing.Image)
        Me.RibbonButtonRinominaPunti.LargeImage = CType(resources.GetObject("RibbonButtonRinominaPunti.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRinominaPunti.Name = "RibbonButtonRinominaPunti"
        Me.RibbonButtonRinominaPunti.SmallImage = CType(resources.GetObject("RibbonButtonRinominaPunti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRinominaPunti.Text = "Rinomina punti"
        '
        'RibbonButtonProprietàDaTesto
        '
        Me.RibbonButtonProprietàDaTesto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonProprietàDaTesto.Image = CType(resources.GetObject("RibbonButtonProprietàDaTesto.Image"), System.Drawing.Image)
        Me.RibbonButtonProprietàDaTesto.LargeImage = CType(resources.GetObject("RibbonButtonProprietàDaTesto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProprietàDaTesto.Name = "RibbonButtonProprietàDaTesto"
        Me.RibbonButtonProprietàDaTesto.SmallImage = CType(resources.GetObject("RibbonButtonProprietàDaTesto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProprietàDaTesto.Text = "Proprietà da testo"
        '
        'RibbonButtonOffsetTesti
        '
        Me.RibbonButtonOffsetTesti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonOffsetTesti.Image = CType(resources.GetObject("RibbonButtonOffsetTesti.Image"), System.Drawing.Image)
        Me.RibbonButtonOffsetTesti.LargeImage = CType(resources.GetObject("RibbonButtonOffsetTesti.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonOffsetTesti.Name = "RibbonButtonOffsetTesti"
        Me.RibbonButtonOffsetTesti.SmallImage = CType(resources.GetObject("RibbonButtonOffsetTesti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOffsetTesti.Text = "Offset testi"
        '
        'RibbonButtonEditorSimboli
        '
        Me.RibbonButtonEditorSimboli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonEditorSimboli.Image = CType(resources.GetObject("RibbonButtonEditorSimboli.Image"), System.Drawing.Image)
        Me.RibbonButtonEditorSimboli.LargeImage = CType(resources.GetObject("RibbonButtonEditorSimboli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEditorSimboli.Name = "RibbonButtonEditorSimboli"
        Me.RibbonButtonEditorSimboli.SmallImage = CType(resources.GetObject("RibbonButtonEditorSimboli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditorSimboli.Text = "Editor simboli"
        '
        'RibbonButtonAssocia
        '
        Me.RibbonButtonAssocia.DrawDropDownIconsBar = False
        Me.RibbonButtonAssocia.DropDownItems.Add(Me.RibbonButtonAssBlocco)
        Me.RibbonButtonAssocia.DropDownItems.Add(Me.RibbonButtonAssImg)
        Me.RibbonButtonAssocia.Image = CType(resources.GetObject("RibbonButtonAssocia.Image"), System.Drawing.Image)
        Me.RibbonButtonAssocia.LargeImage = CType(resources.GetObject("RibbonButtonAssocia.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAssocia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonAssocia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonAssocia.Name = "RibbonButtonAssocia"
        Me.RibbonButtonAssocia.SmallImage = CType(resources.GetObject("RibbonButtonAssocia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAssocia.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonAssocia.Text = "Associazioni"
        Me.RibbonButtonAssocia.ToolTip = "Accocia immagini o blocchi ai punti topografici"
        Me.RibbonButtonAssocia.ToolTipTitle = "Associa entità a punto"
        '
        'RibbonButtonAssBlocco
        '
        Me.RibbonButtonAssBlocco.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonAssBlocco.Image = CType(resources.GetObject("RibbonButtonAssBlocco.Image"), System.Drawing.Image)
        Me.RibbonButtonAssBlocco.LargeImage = CType(resources.GetObject("RibbonButtonAssBlocco.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAssBlocco.Name = "RibbonButtonAssBlocco"
        Me.RibbonButtonAssBlocco.SmallImage = CType(resources.GetObject("RibbonButtonAssBlocco.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAssBlocco.Text = "Associa blocco CAD"
        '
        'RibbonButtonAssImg
        '
        Me.RibbonButtonAssImg.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonAssImg.Image = CType(resources.GetObject("RibbonButtonAssImg.Image"), System.Drawing.Image)
        Me.RibbonButtonAssImg.LargeImage = CType(resources.GetObject("RibbonButtonAssImg.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAssImg.Name = "RibbonButtonAssImg"
        Me.RibbonButtonAssImg.SmallImage = CType(resources.GetObject("RibbonButtonAssImg.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAssImg.Text = "Associa immagine a punto"
        '
        'RibbonPanelTrasformazioni
        '
        Me.RibbonPanelTrasformazioni.ButtonMoreVisible = False
        Me.RibbonPanelTrasformazioni.Items.Add(Me.RibbonButtonSistemaRiferimento)
        Me.RibbonPanelTrasformazioni.Items.Add(Me.RibbonButtonRoto)
        Me.RibbonPanelTrasformazioni.Items.Add(Me.RibbonButtonConversione)
        Me.RibbonPanelTrasformazioni.Name = "RibbonPanelTrasformazioni"
        Me.RibbonPanelTrasformazioni.Text = "Trasformazioni"
        '
        'RibbonButtonSistemaRiferimento
        '
        Me.RibbonButtonSistemaRiferimento.DropDownItems.Add(Me.RibbonButtonPredefinito)
        Me.RibbonButtonSistemaRiferimento.DropDownItems.Add(Me.RibbonButtonSistemaLocale)
        Me.RibbonButtonSistemaRiferimento.DropDownItems.Add(Me.RibbonButton7Parametri)
        Me.RibbonButtonSistemaRiferimento.DropDownItems.Add(Me.RibbonButtonAggiungeSistema)
        Me.RibbonButtonSistemaRiferimento.Image = CType(resources.GetObject("RibbonButtonSistemaRiferimento.Image"), System.Drawing.Image)
        Me.RibbonButtonSistemaRiferimento.LargeImage = CType(resources.GetObject("RibbonButtonSistemaRiferimento.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSistemaRiferimento.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonSistemaRiferimento.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonSistemaRiferimento.Name = "RibbonButtonSistemaRiferimento"
        Me.RibbonButtonSistemaRiferimento.SmallImage = CType(resources.GetObject("RibbonButtonSistemaRiferimento.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSistemaRiferimento.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonSistemaRiferimento.Text = "Sistema di riferimento"
        '
        'RibbonButtonPredefinito
        '
        Me.RibbonButtonPredefinito.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPredefinito.Image = CType(resources.GetObject("RibbonButtonPredefinito.Image"), System.Drawing.Image)
        Me.RibbonButtonPredefinito.LargeImage = CType(resources.GetObject("RibbonButtonPredefinito.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPredefinito.Name = "RibbonButtonPredefinito"
        Me.RibbonButtonPredefinito.SmallImage = CType(resources.GetObject("RibbonButtonPredefinito.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPredefinito.Text = "Sistema di riferimento predefinito..."
        '
        'RibbonButtonSistemaLocale
        '
        Me.RibbonButtonSistemaLocale.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonSistemaLocale.Image = CType(resources.GetObject("RibbonButtonSistemaLocale.Image"), System.Drawing.Image)
        Me.RibbonButtonSistemaLocale.LargeImage = CType(resources.GetObject("RibbonButtonSistemaLocale.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSistemaLocale.Name = "RibbonButtonSistemaLocale"
        Me.RibbonButtonSistemaLocale.SmallImage = CType(resources.GetObject("RibbonButtonSistemaLocale.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSistemaLocale.Text = "Sistema di riferimento locale..."
        '
        'RibbonButton7Parametri
        '
        Me.RibbonButton7Parametri.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButton7Parametri.Image = CType(resources.GetObject("RibbonButton7Parametri.Image"), System.Drawing.Image)
        Me.RibbonButton7Parametri.LargeImage = CType(resources.GetObject("RibbonButton7Parametri.LargeImage"), System.Drawing.Image)
        Me.RibbonButton7Parametri.Name = "RibbonButton7Parametri"
        Me.RibbonButton7Parametri.SmallImage = CType(resources.GetObject("RibbonButton7Parametri.SmallImage"), System.Drawing.Image)
        Me.RibbonButton7Parametri.Text = "Calcolo 7 parametri"
        '
        'RibbonButtonAggiungeSistema
        '
        Me.RibbonButtonAggiungeSistema.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonAggiungeSistema.Image = CType(resources.GetObject("RibbonButtonAggiungeSistema.Image"), System.Drawing.Image)
        Me.RibbonButtonAggiungeSistema.LargeImage = CType(resources.GetObject("RibbonButtonAggiungeSistema.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAggiungeSistema.Name = "RibbonButtonAggiungeSistema"
        Me.RibbonButtonAggiungeSistema.SmallImage = CType(resources.GetObject("RibbonButtonAggiungeSistema.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAggiungeSistema.Text = "Aggiunge sistema predefinito"
        '
        'RibbonButtonRoto
        '
        Me.RibbonButtonRoto.DropDownItems.Add(Me.RibbonButtontaslapuntitopo)
        Me.RibbonButtonRoto.DropDownItems.Add(Me.RibbonButtonrototrasla2d3d)
        Me.RibbonButtonRoto.Image = CType(resources.GetObject("RibbonButtonRoto.Image"), System.Drawing.Image)
        Me.RibbonButtonRoto.LargeImage = CType(resources.GetObject("RibbonButtonRoto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRoto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonRoto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRoto.Name = "RibbonButtonRoto"
        Me.RibbonButtonRoto.SmallImage = CType(resources.GetObject("RibbonButtonRoto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRoto.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonRoto.Text = "Rototraslazione"
        '
        'RibbonButtontaslapuntitopo
        '
        Me.RibbonButtontaslapuntitopo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtontaslapuntitopo.Image = CType(resources.GetObject("RibbonButtontaslapuntitopo.Image"), System.Drawing.Image)
        Me.RibbonButtontaslapuntitopo.LargeImage = CType(resources.GetObject("RibbonButtontaslapuntitopo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtontaslapuntitopo.Name = "RibbonButtontaslapuntitopo"
        Me.RibbonButtontaslapuntitopo.SmallImage = CType(resources.GetObject("RibbonButtontaslapuntitopo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtontaslapuntitopo.Text = "Trasla punti"
        '
        'RibbonButtonrototrasla2d3d
        '
        Me.RibbonButtonrototrasla2d3d.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonrototrasla2d3d.Image = CType(resources.GetObject("RibbonButtonrototrasla2d3d.Image"), System.Drawing.Image)
        Me.RibbonButtonrototrasla2d3d.LargeImage = CType(resources.GetObject("RibbonButtonrototrasla2d3d.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonrototrasla2d3d.Name = "RibbonButtonrototrasla2d3d"
        Me.RibbonButtonrototrasla2d3d.SmallImage = CType(resources.GetObject("RibbonButtonrototrasla2d3d.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonrototrasla2d3d.Text = "Rototrasla 2D 3D"
        '
        'RibbonButtonConversione
        '
        Me.RibbonButtonConversione.DropDownItems.Add(Me.RibbonButtonPTtoGPS)
        Me.RibbonButtonConversione.DropDownItems.Add(Me.RibbonButtonPTopo)
        Me.RibbonButtonConversione.DropDownItems.Add(Me.RibbonButtonConverCoord)
        Me.RibbonButtonConversione.DropDownItems.Add(Me.RibbonButtonGeo)
        Me.RibbonButtonConversione.Image = CType(resources.GetObject("RibbonButtonConversione.Image"), System.Drawing.Image)
        Me.RibbonButtonConversione.LargeImage = CType(resources.GetObject("RibbonButtonConversione.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonConversione.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactText
        Me.RibbonButtonConversione.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonConversione.Name = "RibbonButtonConversione"
        Me.RibbonButtonConversione.SmallImage = CType(resources.GetObject("RibbonButtonConversione.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonConversione.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonConversione.Text = "Conversione coordinate"
        '
        'RibbonButtonPTtoGPS
        '
        Me.RibbonButtonPTtoGPS.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPTtoGPS.Image = CType(resources.GetObject("RibbonButtonPTtoGPS.Image"), System.Drawing.Image)
        Me.RibbonButtonPTtoGPS.LargeImage = CType(resources.GetObject("RibbonButtonPTtoGPS.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPTtoGPS.Name = "RibbonButtonPTtoGPS"
        Me.RibbonButtonPTtoGPS.SmallImage = CType(resources.GetObject("RibbonButtonPTtoGPS.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPTtoGPS.Text = "Picchettamento GPS"
        '
        'RibbonButtonPTopo
        '
        Me.RibbonButtonPTopo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonPTopo.Image = CType(resources.GetObject("RibbonButtonPTopo.Image"), System.Drawing.Image)
        Me.RibbonButtonPTopo.LargeImage = CType(resources.GetObject("RibbonButtonPTopo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPTopo.Name = "RibbonButtonPTopo"
        Me.RibbonButtonPTopo.SmallImage = CType(resources.GetObject("RibbonButtonPTopo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPTopo.Text = "Picchettamento Topo"
        '
        'RibbonButtonConverCoord
        '
        Me.RibbonButtonConverCoord.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.RibbonButtonConverCoord.Image = CType(resources.GetObject("RibbonButtonConverCoord.Image"), System.Drawing.Image)
        Me.RibbonButtonConverCoord.LargeImage = CType(resources.GetObject("RibbonButtonConverCoord.LargeImage"), System.Drawing.Image)
    End Sub

End Class

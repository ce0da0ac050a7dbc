Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonButtonLayerBlocca.ToolTipTitle = "Blocca i layer selezionati"
        Me.RibbonButtonLayerOnTutti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerOnTutti.Image = CType(resources.GetObject("RibbonButtonLayerOnTutti.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerOnTutti.LargeImage = CType(resources.GetObject("RibbonButtonLayerOnTutti.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLayerOnTutti.Name = "RibbonButtonLayerOnTutti"
        Me.RibbonButtonLayerOnTutti.SmallImage = CType(resources.GetObject("RibbonButtonLayerOnTutti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerOnTutti.Text = "Attiva tutti i layer"
        Me.RibbonButtonLayerOnTutti.ToolTip = "Comando: LAYERONTUTTI"
        Me.RibbonButtonLayerOnTutti.ToolTipTitle = "Attiva tutti i layer"
        Me.RibbonButtonLayerSblTutti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerSblTutti.Image = CType(resources.GetObject("RibbonButtonLayerSblTutti.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerSblTutti.LargeImage = CType(resources.GetObject("RibbonButtonLayerSblTutti.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSblTutti.Name = "RibbonButtonLayerSblTutti"
        Me.RibbonButtonLayerSblTutti.SmallImage = CType(resources.GetObject("RibbonButtonLayerSblTutti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSblTutti.Text = "Sblocca tutti i layer"
        Me.RibbonButtonLayerSblTutti.ToolTip = "Comando: LAYERSBLTUTTI"
        Me.RibbonButtonLayerSblTutti.ToolTipTitle = "Sblocca tutti i layer"
        Me.RibbonPanelDB.ButtonMoreEnabled = False
        Me.RibbonPanelDB.ButtonMoreVisible = False
        Me.RibbonPanelDB.Items.Add(Me.RibbonButtonDataBase)
        Me.RibbonPanelDB.Name = "RibbonPanelDB"
        Me.RibbonPanelDB.Text = "DB"
        Me.RibbonButtonDataBase.DropDownItems.Add(Me.RibbonButtonGestioneDB)
        Me.RibbonButtonDataBase.DropDownItems.Add(Me.RibbonButtonCaricaDB)
        Me.RibbonButtonDataBase.Image = CType(resources.GetObject("RibbonButtonDataBase.Image"), System.Drawing.Image)
        Me.RibbonButtonDataBase.LargeImage = CType(resources.GetObject("RibbonButtonDataBase.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDataBase.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDataBase.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDataBase.Name = "RibbonButtonDataBase"
        Me.RibbonButtonDataBase.SmallImage = CType(resources.GetObject("RibbonButtonDataBase.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDataBase.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonDataBase.Text = "Crea Database"
        Me.RibbonButtonGestioneDB.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonGestioneDB.Image = CType(resources.GetObject("RibbonButtonGestioneDB.Image"), System.Drawing.Image)
        Me.RibbonButtonGestioneDB.LargeImage = CType(resources.GetObject("RibbonButtonGestioneDB.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonGestioneDB.Name = "RibbonButtonGestioneDB"
        Me.RibbonButtonGestioneDB.SmallImage = CType(resources.GetObject("RibbonButtonGestioneDB.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGestioneDB.Text = "Gestione DataBase"
        Me.RibbonButtonCaricaDB.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCaricaDB.Image = CType(resources.GetObject("RibbonButtonCaricaDB.Image"), System.Drawing.Image)
        Me.RibbonButtonCaricaDB.LargeImage = CType(resources.GetObject("RibbonButtonCaricaDB.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCaricaDB.Name = "RibbonButtonCaricaDB"
        Me.RibbonButtonCaricaDB.SmallImage = CType(resources.GetObject("RibbonButtonCaricaDB.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCaricaDB.Text = "Carica/Aggiunge Data Base"
        Me.RibbonPanelLingua.ButtonMoreVisible = False
        Me.RibbonPanelLingua.Items.Add(Me.RibbonButtonLingua)
        Me.RibbonPanelLingua.Name = "RibbonPanelLingua"
        Me.RibbonPanelLingua.Text = "Lingua"
        Me.RibbonButtonLingua.DropDownItems.Add(Me.RibbonButtonInglese)
        Me.RibbonButtonLingua.DropDownItems.Add(Me.RibbonButtonItaliano)
        Me.RibbonButtonLingua.DropDownItems.Add(Me.RibbonButtonPortuguese)
        Me.RibbonButtonLingua.Image = CType(resources.GetObject("RibbonButtonLingua.Image"), System.Drawing.Image)
        Me.RibbonButtonLingua.LargeImage = CType(resources.GetObject("RibbonButtonLingua.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLingua.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonLingua.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonLingua.Name = "RibbonButtonLingua"
        Me.RibbonButtonLingua.SmallImage = CType(resources.GetObject("RibbonButtonLingua.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLingua.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonLingua.Text = "Lingua"
        Me.RibbonButtonInglese.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonInglese.Image = CType(resources.GetObject("RibbonButtonInglese.Image"), System.Drawing.Image)
        Me.RibbonButtonInglese.LargeImage = CType(resources.GetObject("RibbonButtonInglese.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonInglese.Name = "RibbonButtonInglese"
        Me.RibbonButtonInglese.SmallImage = My.Resources.Resources.simb_vuoto
        Me.RibbonButtonInglese.Text = "English"
        Me.RibbonButtonItaliano.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonItaliano.Image = CType(resources.GetObject("RibbonButtonItaliano.Image"), System.Drawing.Image)
        Me.RibbonButtonItaliano.LargeImage = CType(resources.GetObject("RibbonButtonItaliano.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonItaliano.Name = "RibbonButtonItaliano"
        Me.RibbonButtonItaliano.SmallImage = My.Resources.Resources.simb_vuoto
        Me.RibbonButtonItaliano.Text = "Italiano"
        Me.RibbonButtonPortuguese.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPortuguese.Image = CType(resources.GetObject("RibbonButtonPortuguese.Image"), System.Drawing.Image)
        Me.RibbonButtonPortuguese.LargeImage = CType(resources.GetObject("RibbonButtonPortuguese.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPortuguese.Name = "RibbonButtonPortuguese"
        Me.RibbonButtonPortuguese.SmallImage = My.Resources.Resources.simb_vuoto
        Me.RibbonButtonPortuguese.Text = "Portuguese"
        Me.RibbonTabCAD.Name = "RibbonTabCAD"
        Me.RibbonTabCAD.Panels.Add(Me.RibbonPanelCADDisegno)
        Me.RibbonTabCAD.Panels.Add(Me.RibbonPanelModifCAD)
        Me.RibbonTabCAD.Text = "CAD"
        Me.RibbonTabCAD.ToolTip = "Comandi di disegno e modifica delle entità CAD"
        Me.RibbonTabCAD.ToolTipImage = CType(resources.GetObject("RibbonTabCAD.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabCAD.ToolTipTitle = "Comandi CAD"
        Me.RibbonPanelCADDisegno.ButtonMoreVisible = False
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisLinea)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisPoli)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisCerch)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisArco)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisRett)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisEllisse)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisFaccia)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisCampit)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisPto)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisPoligono)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisBarb)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisTXTmulti)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisTXTdin)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonCreaSerie)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonImpBlocco)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonCreaBlocco)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonSelezInterni)
        Me.RibbonPanelCADDisegno.Name = "RibbonPanelCADDisegno"
        Me.RibbonPanelCADDisegno.Text = "Disegna"
        Me.RibbonButtonDisLinea.Image = CType(resources.GetObject("RibbonButtonDisLinea.Image"), System.Drawing.Image)
        Me.RibbonButtonDisLinea.LargeImage = CType(resources.GetObject("RibbonButtonDisLinea.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisLinea.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDisLinea.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisLinea.Name = "RibbonButtonDisLinea"
        Me.RibbonButtonDisLinea.SmallImage = CType(resources.GetObject("RibbonButtonDisLinea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisLinea.Text = "Linea"
        Me.RibbonButtonDisLinea.ToolTip = "Comando: LINEA"
        Me.RibbonButtonDisLinea.ToolTipTitle = "Linea tra 2 punti"
        Me.RibbonButtonDisPoli.Image = CType(resources.GetObject("RibbonButtonDisPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonDisPoli.LargeImage = CType(resources.GetObject("RibbonButtonDisPoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisPoli.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDisPoli.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisPoli.Name = "RibbonButtonDisPoli"
        Me.RibbonButtonDisPoli.SmallImage = CType(resources.GetObject("RibbonButtonDisPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisPoli.Text = "Polilinea"
        Me.RibbonButtonDisPoli.ToolTip = "Comando: POLILINEA"
        Me.RibbonButtonDisPoli.ToolTipTitle = "Disegna polilinea"
        Me.RibbonButtonDisCerch.DrawDropDownIconsBar = False
        Me.RibbonButtonDisCerch.DropDownItems.Add(Me.RibbonButtonCerch3P)
        Me.RibbonButtonDisCerch.DropDownItems.Add(Me.RibbonButtonCerch2P)
        Me.RibbonButtonDisCerch.DropDownItems.Add(Me.RibbonButtonCerchTTR)
        Me.RibbonButtonDisCerch.Image = CType(resources.GetObject("RibbonButtonDisCerch.Image"), System.Drawing.Image)
        Me.RibbonButtonDisCerch.LargeImage = CType(resources.GetObject("RibbonButtonDisCerch.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisCerch.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDisCerch.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisCerch.Name = "RibbonButtonDisCerch"
        Me.RibbonButtonDisCerch.SmallImage = CType(resources.GetObject("RibbonButtonDisCerch.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisCerch.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonDisCerch.Text = "Cerchio"
        Me.RibbonButtonDisCerch.ToolTip = "Comando: CERCHIOCE"
        Me.RibbonButtonDisCerch.ToolTipTitle = "Cerchio centro e raggio"
        Me.RibbonButtonCerch3P.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCerch3P.Image = CType(resources.GetObject("RibbonButtonCerch3P.Image"), System.Drawing.Image)
        Me.RibbonButtonCerch3P.LargeImage = CType(resources.GetObject("RibbonButtonCerch3P.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCerch3P.Name = "RibbonButtonCerch3P"
        Me.RibbonButtonCerch3P.SmallImage = CType(resources.GetObject("RibbonButtonCerch3P.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCerch3P.Text = "Per 3 punti"
        Me.RibbonButtonCerch3P.ToolTip = "Comando: CERCHIO3P"
        Me.RibbonButtonCerch3P.ToolTipTitle = "Cerchio per 3 punti"
        Me.RibbonButtonCerch2P.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCerch2P.Image = CType(resources.GetObject("RibbonButtonCerch2P.Image"), System.Drawing.Image)
        Me.RibbonButtonCerch2P.LargeImage = CType(resources.GetObject("RibbonButtonCerch2P.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCerch2P.Name = "RibbonButtonCerch2P"
        Me.RibbonButtonCerch2P.SmallImage = CType(resources.GetObject("RibbonButtonCerch2P.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCerch2P.Text = "Per 2 punti"
        Me.RibbonButtonCerchTTR.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCerchTTR.Image = CType(resources.GetObject("RibbonButtonCerchTTR.Image"), System.Drawing.Image)
        Me.RibbonButtonCerchTTR.LargeImage = CType(resources.GetObject("RibbonButtonCerchTTR.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCerchTTR.Name = "RibbonButtonCerchTTR"
        Me.RibbonButtonCerchTTR.SmallImage = CType(resources.GetObject("RibbonButtonCerchTTR.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCerchTTR.Text = "Tangente, tangente e raggio"
        Me.RibbonButtonDisArco.DrawDropDownIconsBar = False
        Me.RibbonButtonDisArco.DropDownItems.Add(Me.RibbonButtonArcoCeRa)
        Me.RibbonButtonDisArco.DropDownItems.Add(Me.RibbonButtonArcoInFi)
        Me.RibbonButtonDisArco.Image = CType(resources.GetObject("RibbonButtonDisArco.Image"), System.Drawing.Image)
        Me.RibbonButtonDisArco.LargeImage = CType(resources.GetObject("RibbonButtonDisArco.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisArco.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDisArco.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisArco.Name = "RibbonButtonDisArco"
        Me.RibbonButtonDisArco.SmallImage = CType(resources.GetObject("RibbonButtonDisArco.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisArco.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonDisArco.Text = "Arco"
        Me.RibbonButtonDisArco.ToolTip = "Comando: ARCO3P"
        Me.RibbonButtonDisArco.ToolTipTitle = "Arco per 3 punti"
        Me.RibbonButtonArcoCeRa.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonArcoCeRa.Image = CType(resources.GetObject("RibbonButtonArcoCeRa.Image"), System.Drawing.Image)
        Me.RibbonButtonArcoCeRa.LargeImage = CType(resources.GetObject("RibbonButtonArcoCeRa.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonArcoCeRa.Name = "RibbonButtonArcoCeRa"
        Me.RibbonButtonArcoCeRa.SmallImage = CType(resources.GetObject("RibbonButtonArcoCeRa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArcoCeRa.Text = "Centro, raggio, inizio e fine"
        Me.RibbonButtonArcoInFi.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonArcoInFi.Image = CType(resources.GetObject("RibbonButtonArcoInFi.Image"), System.Drawing.Image)
        Me.RibbonButtonArcoInFi.LargeImage = CType(resources.GetObject("RibbonButtonArcoInFi.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonArcoInFi.Name = "RibbonButtonArcoInFi"
        Me.RibbonButtonArcoInFi.SmallImage = CType(resources.GetObject("RibbonButtonArcoInFi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArcoInFi.Text = "Inizio, fine e raggio"
        Me.RibbonButtonDisRett.Image = CType(resources.GetObject("RibbonButtonDisRett.Image"), System.Drawing.Image)
        Me.RibbonButtonDisRett.LargeImage = CType(resources.GetObject("RibbonButtonDisRett.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisRett.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisRett.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisRett.Name = "RibbonButtonDisRett"
        Me.RibbonButtonDisRett.SmallImage = CType(resources.GetObject("RibbonButtonDisRett.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisRett.Text = "Rettang."
        Me.RibbonButtonDisRett.ToolTip = "Comando: RETTANGOLO"
        Me.RibbonButtonDisRett.ToolTipTitle = "Disegna rettangolo"
        Me.RibbonButtonDisEllisse.Image = CType(resources.GetObject("RibbonButtonDisEllisse.Image"), System.Drawing.Image)
        Me.RibbonButtonDisEllisse.LargeImage = CType(resources.GetObject("RibbonButtonDisEllisse.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisEllisse.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisEllisse.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisEllisse.Name = "RibbonButtonDisEllisse"
        Me.RibbonButtonDisEllisse.SmallImage = CType(resources.GetObject("RibbonButtonDisEllisse.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisEllisse.Text = "Ellisse"
        Me.RibbonButtonDisEllisse.ToolTip = "Comando: ELLISSE"
        Me.RibbonButtonDisEllisse.ToolTipTitle = "Disegna ellisse"
        Me.RibbonButtonDisFaccia.Image = CType(resources.GetObject("RibbonButtonDisFaccia.Image"), System.Drawing.Image)
        Me.RibbonButtonDisFaccia.LargeImage = CType(resources.GetObject("RibbonButtonDisFaccia.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisFaccia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisFaccia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisFaccia.Name = "RibbonButtonDisFaccia"
        Me.RibbonButtonDisFaccia.SmallImage = CType(resources.GetObject("RibbonButtonDisFaccia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisFaccia.Text = "Faccia 3D"
        Me.RibbonButtonDisFaccia.ToolTip = "Comando: FACCIA3D"
        Me.RibbonButtonDisFaccia.ToolTipTitle = "Disegna faccia 3D (falda triangolare)"
        Me.RibbonButtonDisCampit.Image = CType(resources.GetObject("RibbonButtonDisCampit.Image"), System.Drawing.Image)
        Me.RibbonButtonDisCampit.LargeImage = CType(resources.GetObject("RibbonButtonDisCampit.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisCampit.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisCampit.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisCampit.Name = "RibbonButtonDisCampit"
        Me.RibbonButtonDisCampit.SmallImage = CType(resources.GetObject("RibbonButtonDisCampit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisCampit.Text = "Campitura"
        Me.RibbonButtonDisCampit.ToolTip = "Comando: CAMPITURA"
        Me.RibbonButtonDisCampit.ToolTipTitle = "Disegna campitura"
        Me.RibbonButtonDisPto.Image = CType(resources.GetObject("RibbonButtonDisPto.Image"), System.Drawing.Image)
        Me.RibbonButtonDisPto.LargeImage = CType(resources.GetObject("RibbonButtonDisPto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisPto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisPto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisPto.Name = "RibbonButtonDisPto"
        Me.RibbonButtonDisPto.SmallImage = CType(resources.GetObject("RibbonButtonDisPto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisPto.Text = "Punto CAD"
        Me.RibbonButtonDisPto.ToolTip = "Comando: PUNTO"
        Me.RibbonButtonDisPto.ToolTipTitle = "Disegna punto CAD"
        Me.RibbonButtonDisPoligono.Image = CType(resources.GetObject("RibbonButtonDisPoligono.Image"), System.Drawing.Image)
        Me.RibbonButtonDisPoligono.LargeImage = CType(resources.GetObject("RibbonButtonDisPoligono.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisPoligono.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisPoligono.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisPoligono.Name = "RibbonButtonDisPoligono"
        Me.RibbonButtonDisPoligono.SmallImage = CType(resources.GetObject("RibbonButtonDisPoligono.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisPoligono.Text = "Poligono"
        Me.RibbonButtonDisPoligono.ToolTip = "Comando: POLIGONO"
        Me.RibbonButtonDisPoligono.ToolTipTitle = "Disegna poligono regolare"
        Me.RibbonButtonDisBarb.Image = CType(resources.GetObject("RibbonButtonDisBarb.Image"), System.Drawing.Image)
        Me.RibbonButtonDisBarb.LargeImage = CType(resources.GetObject("RibbonButtonDisBarb.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisBarb.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisBarb.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisBarb.Name = "RibbonButtonDisBarb"
        Me.RibbonButtonDisBarb.SmallImage = CType(resources.GetObject("RibbonButtonDisBarb.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisBarb.Text = "Barbetta"
        Me.RibbonButtonDisBarb.ToolTip = "Comando: BARBETTA"
        Me.RibbonButtonDisBarb.ToolTipTitle = "Disegna barbetta"
        Me.RibbonButtonDisTXTmulti.Image = CType(resources.GetObject("RibbonButtonDisTXTmulti.Image"), System.Drawing.Image)
        Me.RibbonButtonDisTXTmulti.LargeImage = CType(resources.GetObject("RibbonButtonDisTXTmulti.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisTXTmulti.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisTXTmulti.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisTXTmulti.Name = "RibbonButtonDisTXTmulti"
        Me.RibbonButtonDisTXTmulti.SmallImage = CType(resources.GetObject("RibbonButtonDisTXTmulti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisTXTmulti.Text = "Multilin."
        Me.RibbonButtonDisTXTmulti.ToolTip = "Comando: TESTO"
        Me.RibbonButtonDisTXTmulti.ToolTipTitle = "Testo multilinea"
        Me.RibbonButtonDisTXTdin.Image = CType(resources.GetObject("RibbonButtonDisTXTdin.Image"), System.Drawing.Image)
        Me.RibbonButtonDisTXTdin.LargeImage = CType(resources.GetObject("RibbonButtonDisTXTdin.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDisTXTdin.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisTXTdin.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisTXTdin.Name = "RibbonButtonDisTXTdin"
        Me.RibbonButtonDisTXTdin.SmallImage = CType(resources.GetObject("RibbonButtonDisTXTdin.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisTXTdin.Text = "Dinamico"
        Me.RibbonButtonDisTXTdin.ToolTip = "Comando: TESTODIN"
        Me.RibbonButtonDisTXTdin.ToolTipTitle = "Testo dinamico"
        Me.RibbonButtonCreaSerie.Image = CType(resources.GetObject("RibbonButtonCreaSerie.Image"), System.Drawing.Image)
        Me.RibbonButtonCreaSerie.LargeImage = CType(resources.GetObject("RibbonButtonCreaSerie.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCreaSerie.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCreaSerie.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCreaSerie.Name = "RibbonButtonCreaSerie"
        Me.RibbonButtonCreaSerie.SmallImage = CType(resources.GetObject("RibbonButtonCreaSerie.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCreaSerie.Text = "Crea serie"
        Me.RibbonButtonCreaSerie.ToolTip = "Comando: COPIASERIE"
        Me.RibbonButtonCreaSerie.ToolTipTitle = "Crea serie rettangolare"
        Me.RibbonButtonImpBlocco.Image = CType(resources.GetObject("RibbonButtonImpBlocco.Image"), System.Drawing.Image)
        Me.RibbonButtonImpBlocco.LargeImage = CType(resources.GetObject("RibbonButtonImpBlocco.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpBlocco.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonImpBlocco.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonImpBlocco.Name = "RibbonButtonImpBlocco"
        Me.RibbonButtonImpBlocco.SmallImage = CType(resources.GetObject("RibbonButtonImpBlocco.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpBlocco.Text = "Imp. blocco"
        Me.RibbonButtonImpBlocco.ToolTip = "Comando: IMPBLOCCO"
        Me.RibbonButtonImpBlocco.ToolTipTitle = "Importa blocco THP"
        Me.RibbonButtonCreaBlocco.Image = CType(resources.GetObject("RibbonButtonCreaBlocco.Image"), System.Drawing.Image)
        Me.RibbonButtonCreaBlocco.LargeImage = CType(resources.GetObject("RibbonButtonCreaBlocco.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCreaBlocco.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCreaBlocco.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCreaBlocco.Name = "RibbonButtonCreaBlocco"
        Me.RibbonButtonCreaBlocco.SmallImage = CType(resources.GetObject("RibbonButtonCreaBlocco.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCreaBlocco.Text = "Crea blocco"
        Me.RibbonButtonCreaBlocco.ToolTip = "Comando: CREABLOCCO"
        Me.RibbonButtonCreaBlocco.ToolTipTitle = "Crea blocco THP"
        Me.RibbonButtonSelezInterni.Image = CType(resources.GetObject("RibbonButtonSelezInterni.Image"), System.Drawing.Image)
        Me.RibbonButtonSelezInterni.LargeImage = CType(resources.GetObject("RibbonButtonSelezInterni.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSelezInterni.Name = "RibbonButtonSelezInterni"
        Me.RibbonButtonSelezInterni.SmallImage = CType(resources.GetObject("RibbonButtonSelezInterni.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSelezInterni.Text = "Seleziona punti interni"
        Me.RibbonPanelModifCAD.ButtonMoreVisible = False
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADProp)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCanc)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADSposta)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADCopia)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADRuota)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADspecchio)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADscala)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADallinea)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADRacc)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADCima)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADOffset)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADTaglia)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADEstendi)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADSpezza)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADEsplodi)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADRaggrupa)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADSepara)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCopiaProp)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonEditPoli)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonPrimoPiano)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonSecondoPiano)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonFinestraTaglio)
        Me.RibbonPanelModifCAD.Name = "RibbonPanelModifCAD"
        Me.RibbonPanelModifCAD.Text = "Modifica"
        Me.RibbonButtonCADProp.Image = CType(resources.GetObject("RibbonButtonCADProp.Image"), System.Drawing.Image)
        Me.RibbonButtonCADProp.LargeImage = CType(resources.GetObject("RibbonButtonCADProp.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADProp.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCADProp.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCADProp.Name = "RibbonButtonCADProp"
        Me.RibbonButtonCADProp.SmallImage = CType(resources.GetObject("RibbonButtonCADProp.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADProp.Text = "Proprietà"
        Me.RibbonButtonCADProp.ToolTip = "Comando: PROPRIETA"
        Me.RibbonButtonCADProp.ToolTipTitle = "Proprietà entità CAD"
        Me.RibbonButtonCanc.Image = CType(resources.GetObject("RibbonButtonCanc.Image"), System.Drawing.Image)
        Me.RibbonButtonCanc.LargeImage = CType(resources.GetObject("RibbonButtonCanc.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCanc.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCanc.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCanc.Name = "RibbonButtonCanc"
        Me.RibbonButtonCanc.SmallImage = CType(resources.GetObject("RibbonButtonCanc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCanc.Text = "Cancella"
        Me.RibbonButtonCanc.ToolTip = "Comando: CANCELLA"
        Me.RibbonButtonCanc.ToolTipTitle = "Cancella entità CAD e punti topografici"
        Me.RibbonButtonCADSposta.Image = CType(resources.GetObject("RibbonButtonCADSposta.Image"), System.Drawing.Image)
        Me.RibbonButtonCADSposta.LargeImage = CType(resources.GetObject("RibbonButtonCADSposta.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADSposta.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSposta.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADSposta.Name = "RibbonButtonCADSposta"
        Me.RibbonButtonCADSposta.SmallImage = CType(resources.GetObject("RibbonButtonCADSposta.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADSposta.Text = "Sposta"
        Me.RibbonButtonCADSposta.ToolTip = "Comando: SPOSTA"
        Me.RibbonButtonCADSposta.ToolTipTitle = "Sposta entità CAD e punti topografici"
        Me.RibbonButtonCADCopia.Image = CType(resources.GetObject("RibbonButtonCADCopia.Image"), System.Drawing.Image)
        Me.RibbonButtonCADCopia.LargeImage = CType(resources.GetObject("RibbonButtonCADCopia.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADCopia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADCopia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADCopia.Name = "RibbonButtonCADCopia"
        Me.RibbonButtonCADCopia.SmallImage = CType(resources.GetObject("RibbonButtonCADCopia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADCopia.Text = "Copia"
        Me.RibbonButtonCADCopia.ToolTip = "Comando: COPIA"
        Me.RibbonButtonCADCopia.ToolTipTitle = "Copia entità CAD"
        Me.RibbonButtonCADRuota.Image = CType(resources.GetObject("RibbonButtonCADRuota.Image"), System.Drawing.Image)
        Me.RibbonButtonCADRuota.LargeImage = CType(resources.GetObject("RibbonButtonCADRuota.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADRuota.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRuota.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADRuota.Name = "RibbonButtonCADRuota"
        Me.RibbonButtonCADRuota.SmallImage = CType(resources.GetObject("RibbonButtonCADRuota.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADRuota.Text = "Ruota"
        Me.RibbonButtonCADRuota.ToolTip = "Comando: RUOTA"
        Me.RibbonButtonCADRuota.ToolTipTitle = "Ruota entità CAD e punti topografici"
        Me.RibbonButtonCADspecchio.Image = CType(resources.GetObject("RibbonButtonCADspecchio.Image"), System.Drawing.Image)
        Me.RibbonButtonCADspecchio.LargeImage = CType(resources.GetObject("RibbonButtonCADspecchio.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADspecchio.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADspecchio.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADspecchio.Name = "RibbonButtonCADspecchio"
        Me.RibbonButtonCADspecchio.SmallImage = CType(resources.GetObject("RibbonButtonCADspecchio.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADspecchio.Text = "Rifletti"
        Me.RibbonButtonCADspecchio.ToolTip = "Comando: SPECCHIO"
        Me.RibbonButtonCADspecchio.ToolTipTitle = "Specchia entità CAD"
        Me.RibbonButtonCADscala.Image = CType(resources.GetObject("RibbonButtonCADscala.Image"), System.Drawing.Image)
        Me.RibbonButtonCADscala.LargeImage = CType(resources.GetObject("RibbonButtonCADscala.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADscala.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADscala.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADscala.Name = "RibbonButtonCADscala"
        Me.RibbonButtonCADscala.SmallImage = CType(resources.GetObject("RibbonButtonCADscala.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADscala.Text = "Scala"
        Me.RibbonButtonCADscala.ToolTip = "Comando: SCALA"
        Me.RibbonButtonCADscala.ToolTipTitle = "Scala entità CAD"
        Me.RibbonButtonCADallinea.Image = CType(resources.GetObject("RibbonButtonCADallinea.Image"), System.Drawing.Image)
        Me.RibbonButtonCADallinea.LargeImage = CType(resources.GetObject("RibbonButtonCADallinea.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADallinea.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADallinea.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADallinea.Name = "RibbonButtonCADallinea"
        Me.RibbonButtonCADallinea.SmallImage = CType(resources.GetObject("RibbonButtonCADallinea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADallinea.Text = "Allinea"
        Me.RibbonButtonCADallinea.ToolTip = "Comando: ALLINEA"
        Me.RibbonButtonCADallinea.ToolTipTitle = "Allinea entità CAD e punti topografici"
        Me.RibbonButtonCADRacc.Image = CType(resources.GetObject("RibbonButtonCADRacc.Image"), System.Drawing.Image)
        Me.RibbonButtonCADRacc.LargeImage = CType(resources.GetObject("RibbonButtonCADRacc.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADRacc.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRacc.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADRacc.Name = "RibbonButtonCADRacc"
        Me.RibbonButtonCADRacc.SmallImage = CType(resources.GetObject("RibbonButtonCADRacc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADRacc.Text = "Raccorda"
        Me.RibbonButtonCADRacc.ToolTip = "Comando: RACCORDA"
        Me.RibbonButtonCADRacc.ToolTipTitle = "Raccorda con arco"
        Me.RibbonButtonCADCima.Image = CType(resources.GetObject("RibbonButtonCADCima.Image"), System.Drawing.Image)
        Me.RibbonButtonCADCima.LargeImage = CType(resources.GetObject("RibbonButtonCADCima.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADCima.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADCima.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADCima.Name = "RibbonButtonCADCima"
        Me.RibbonButtonCADCima.SmallImage = CType(resources.GetObject("RibbonButtonCADCima.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADCima.Text = "Cima"
        Me.RibbonButtonCADCima.ToolTip = "Comando: CIMA"
        Me.RibbonButtonCADCima.ToolTipTitle = "Cima 2 segmenti"
        Me.RibbonButtonCADOffset.Image = CType(resources.GetObject("RibbonButtonCADOffset.Image"), System.Drawing.Image)
        Me.RibbonButtonCADOffset.LargeImage = CType(resources.GetObject("RibbonButtonCADOffset.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADOffset.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADOffset.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADOffset.Name = "RibbonButtonCADOffset"
        Me.RibbonButtonCADOffset.SmallImage = CType(resources.GetObject("RibbonButtonCADOffset.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADOffset.Text = "OffSet"
        Me.RibbonButtonCADOffset.ToolTip = "Comando: OFFSET"
        Me.RibbonButtonCADOffset.ToolTipTitle = "Offset entità"
        Me.RibbonButtonCADTaglia.Image = CType(resources.GetObject("RibbonButtonCADTaglia.Image"), System.Drawing.Image)
        Me.RibbonButtonCADTaglia.LargeImage = CType(resources.GetObject("RibbonButtonCADTaglia.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADTaglia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADTaglia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADTaglia.Name = "RibbonButtonCADTaglia"
        Me.RibbonButtonCADTaglia.SmallImage = CType(resources.GetObject("RibbonButtonCADTaglia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADTaglia.Text = "Taglia"
        Me.RibbonButtonCADTaglia.ToolTip = "Comando: TAGLIA"
        Me.RibbonButtonCADTaglia.ToolTipTitle = "Taglia entità"
        Me.RibbonButtonCADEstendi.Image = CType(resources.GetObject("RibbonButtonCADEstendi.Image"), System.Drawing.Image)
        Me.RibbonButtonCADEstendi.LargeImage = CType(resources.GetObject("RibbonButtonCADEstendi.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADEstendi.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADEstendi.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADEstendi.Name = "RibbonButtonCADEstendi"
        Me.RibbonButtonCADEstendi.SmallImage = CType(resources.GetObject("RibbonButtonCADEstendi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADEstendi.Text = "Estendi"
        Me.RibbonButtonCADEstendi.ToolTip = "Comando: ESTENDI"
        Me.RibbonButtonCADEstendi.ToolTipTitle = "Estendi entità"
        Me.RibbonButtonCADSpezza.Image = CType(resources.GetObject("RibbonButtonCADSpezza.Image"), System.Drawing.Image)
        Me.RibbonButtonCADSpezza.LargeImage = CType(resources.GetObject("RibbonButtonCADSpezza.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADSpezza.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSpezza.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADSpezza.Name = "RibbonButtonCADSpezza"
        Me.RibbonButtonCADSpezza.SmallImage = CType(resources.GetObject("RibbonButtonCADSpezza.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADSpezza.Text = "Spezza"
        Me.RibbonButtonCADSpezza.ToolTip = "Comando: SPEZZA"
        Me.RibbonButtonCADSpezza.ToolTipTitle = "Spezza entità"
        Me.RibbonButtonCADEsplodi.Image = CType(resources.GetObject("RibbonButtonCADEsplodi.Image"), System.Drawing.Image)
        Me.RibbonButtonCADEsplodi.LargeImage = CType(resources.GetObject("RibbonButtonCADEsplodi.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADEsplodi.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADEsplodi.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADEsplodi.Name = "RibbonButtonCADEsplodi"
        Me.RibbonButtonCADEsplodi.SmallImage = CType(resources.GetObject("RibbonButtonCADEsplodi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADEsplodi.Text = "Esplodi"
        Me.RibbonButtonCADEsplodi.ToolTip = "Comando: ESPLODI"
        Me.RibbonButtonCADEsplodi.ToolTipTitle = "Esplodi entità CAD e contorni"
        Me.RibbonButtonCADRaggrupa.Image = CType(resources.GetObject("RibbonButtonCADRaggrupa.Image"), System.Drawing.Image)
        Me.RibbonButtonCADRaggrupa.LargeImage = CType(resources.GetObject("RibbonButtonCADRaggrupa.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADRaggrupa.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRaggrupa.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADRaggrupa.Name = "RibbonButtonCADRaggrupa"
        Me.RibbonButtonCADRaggrupa.SmallImage = CType(resources.GetObject("RibbonButtonCADRaggrupa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADRaggrupa.Text = "Unisci"
        Me.RibbonButtonCADRaggrupa.ToolTip = "Comando: RAGGRUPPA"
        Me.RibbonButtonCADRaggrupa.ToolTipTitle = "Raggruppa entità CAD"
        Me.RibbonButtonCADSepara.Image = CType(resources.GetObject("RibbonButtonCADSepara.Image"), System.Drawing.Image)
        Me.RibbonButtonCADSepara.LargeImage = CType(resources.GetObject("RibbonButtonCADSepara.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCADSepara.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSepara.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCADSepara.Name = "RibbonButtonCADSepara"
        Me.RibbonButtonCADSepara.SmallImage = CType(resources.GetObject("RibbonButtonCADSepara.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADSepara.Text = "Separa"
        Me.RibbonButtonCADSepara.ToolTip = "Comando: SEPARA"
        Me.RibbonButtonCADSepara.ToolTipTitle = "Separa entità CAD"
        Me.RibbonButtonCopiaProp.Image = CType(resources.GetObject("RibbonButtonCopiaProp.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaProp.LargeImage = CType(resources.GetObject("RibbonButtonCopiaProp.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaProp.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCopiaProp.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCopiaProp.Name = "RibbonButtonCopiaProp"
        Me.RibbonButtonCopiaProp.SmallImage = CType(resources.GetObject("RibbonButtonCopiaProp.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaProp.Text = "Copia prop."
        Me.RibbonButtonCopiaProp.ToolTip = "Comando: COPIAPROP"
        Me.RibbonButtonCopiaProp.ToolTipTitle = "Copia proprietà CAD"
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonInsVertPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonRimVertPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonRaccVPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonUniLinee)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonUnisciPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonPerimetra)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonPoliVinc)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonOrtoPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonPoliInQuota)
        Me.RibbonButtonEditPoli.Image = CType(resources.GetObject("RibbonButtonEditPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonEditPoli.LargeImage = CType(resources.GetObject("RibbonButtonEditPoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEditPoli.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonEditPoli.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonEditPoli.Name = "RibbonButtonEditPoli"
        Me.RibbonButtonEditPoli.SmallImage = CType(resources.GetObject("RibbonButtonEditPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditPoli.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonEditPoli.Text = "Edita poli."
        Me.RibbonButtonEditPoli.ToolTip = "Modifica le caratteristiche delle polilinee"
        Me.RibbonButtonEditPoli.ToolTipTitle = "Edita polilinea"
        Me.RibbonButtonInsVertPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonInsVertPoli.Image = CType(resources.GetObject("RibbonButtonInsVertPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonInsVertPoli.LargeImage = CType(resources.GetObject("RibbonButtonInsVertPoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonInsVertPoli.Name = "RibbonButtonInsVertPoli"
        Me.RibbonButtonInsVertPoli.SmallImage = CType(resources.GetObject("RibbonButtonInsVertPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInsVertPoli.Text = "Inserisci vertice"
        Me.RibbonButtonRimVertPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRimVertPoli.Image = CType(resources.GetObject("RibbonButtonRimVertPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonRimVertPoli.LargeImage = CType(resources.GetObject("RibbonButtonRimVertPoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRimVertPoli.Name = "RibbonButtonRimVertPoli"
        Me.RibbonButtonRimVertPoli.SmallImage = CType(resources.GetObject("RibbonButtonRimVertPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRimVertPoli.Text = "Rimuovi vertice"
        Me.RibbonButtonRaccVPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRaccVPoli.Image = CType(resources.GetObject("RibbonButtonRaccVPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonRaccVPoli.LargeImage = CType(resources.GetObject("RibbonButtonRaccVPoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRaccVPoli.Name = "RibbonButtonRaccVPoli"
        Me.RibbonButtonRaccVPoli.SmallImage = CType(resources.GetObject("RibbonButtonRaccVPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRaccVPoli.Text = "Raccorda vertice interno"
        Me.RibbonButtonUniLinee.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonUniLinee.Image = CType(resources.GetObject("RibbonButtonUniLinee.Image"), System.Drawing.Image)
        Me.RibbonButtonUniLinee.LargeImage = CType(resources.GetObject("RibbonButtonUniLinee.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonUniLinee.Name = "RibbonButtonUniLinee"
        Me.RibbonButtonUniLinee.SmallImage = CType(resources.GetObject("RibbonButtonUniLinee.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUniLinee.Text = "Unisci linee in sequenza"
        Me.RibbonButtonUnisciPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonUnisciPoli.Image = CType(resources.GetObject("RibbonButtonUnisciPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonUnisciPoli.LargeImage = CType(resources.GetObject("RibbonButtonUnisciPoli.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonUnisciPoli.Name = "RibbonButtonUnisciPoli"
    End Sub

End Class

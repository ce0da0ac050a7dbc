Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

  Friend WithEvents RibbonButtonDisEllisse As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonDisFaccia As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonDisCampit As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonDisPto As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonDisBarb As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonDisTXTmulti As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonDisTXTdin As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonPanelModifCAD As System.Windows.Forms.RibbonPanel
  Friend WithEvents RibbonButtonCanc As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADSposta As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADCopia As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADRuota As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADspecchio As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADscala As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADallinea As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonTabMisure As System.Windows.Forms.RibbonTab
  Friend WithEvents RibbonButtonCADRacc As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADCima As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADOffset As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADTaglia As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADEstendi As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADSpezza As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADEsplodi As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADRaggrupa As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADSepara As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCreaBlocco As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonImpBlocco As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCADProp As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonCopiaProp As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonEditPoli As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonInsVertPoli As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonRimVertPoli As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonUniLinee As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonPerimetra As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonPanelMisura As System.Windows.Forms.RibbonPanel
  Friend WithEvents RibbonButtonMisDist As System.Windows.Forms.RibbonButton
  Friend WithEvents RibbonButtonMisArea As System.Windows.Forms.RibbonButton
End Class

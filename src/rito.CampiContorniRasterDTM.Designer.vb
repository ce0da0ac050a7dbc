Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonContVP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelContEDM As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonContPart As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContFabb As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContAI As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContH2O As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContStrad As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelContDTM As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonDTMVinc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMEscl As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelModifCont As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPropCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCancCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonInserPtoCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonElimPtoCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAggSeriePtiCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonModTrattoCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelRasterInOut As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonRasOpen As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasExport As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterCut As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterPaste As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterCanc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelModifRaster As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPropRaster As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasMove As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasRotate As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasCrop As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFactScale As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelDTMElab As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonElabDTM As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMVinc1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMEscl1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMInvert As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator5 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonOrbMenuItemImpostazioni As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonPanelPregeoProg As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPregeoStart As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelPregeoLib As System.Windows.Forms.RibbonPanel
End Class

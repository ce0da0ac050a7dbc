Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonDXFIn As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDxfOut As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonStampa1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonStampa As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonHelp As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonTabCAD As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonSeparator2 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonPanelVista As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonZoomLim As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomFin As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomPto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVistaFinZoom As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVistaAltro As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomPiu As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomMeno As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomPan As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelClip As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonCopia As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonIncolla As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelLayer As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonGestLayer As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerDaEnt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerSpostaSu As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMenuLayer As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerIsola As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerSpegni As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerBlocca As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelCADDisegno As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonDisLinea As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisCerch As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCerch3P As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCerch2P As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCerchTTR As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisArco As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator3 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonButtonArcoCeRa As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonArcoInFi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisRett As System.Windows.Forms.RibbonButton
End Class

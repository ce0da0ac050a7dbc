Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonOrbOptionButtonGuida As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonButtonPregeoIN As System.Windows.Forms.RibbonButton

    Friend WithEvents RibbonPanelTafMis As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonVerifMis As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonArchMis As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMonogrPF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelPV_PD As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonNuovoPV As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNuovoPD As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCancPVPD As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonArchTAF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVerifTAF As System.Windows.Forms.RibbonButton

    Friend WithEvents RibbonPanelEDM As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonImpEDM As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonGestLibP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpASCII As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpGIS As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpShape As System.Windows.Forms.RibbonButton
    Friend WithEvents tbDisegno As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnDisLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnDisPoli As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPoligono As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRettangolo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnArco3P As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnDisCerchCR As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEllisse As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPunto As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCampitura As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnTesto As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnTestoDin As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFaccia3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBarbetta As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbModifCAD As System.Windows.Forms.ToolStrip
    Friend WithEvents btnCancella As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSposta As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopia As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRuota As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSpecchio As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnScala As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAllinea As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCima As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRaccorda As System.Windows.Forms.ToolStripButton

End Class

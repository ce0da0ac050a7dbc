Partial Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    Friend WithEvents RibbonButtonOrtoPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_SvilArc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_PicchCurva As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAssBlocco As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAssImg As System.Windows.Forms.RibbonButton
    Friend WithEvents SequenzaPuntiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RibbonButtonUnisciPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDividiCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpCXF As System.Windows.Forms.RibbonButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RibbonButtonPoliInQuota As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonUnisci As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPtiCaratt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_IntPend As System.Windows.Forms.RibbonButton
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents RibbonButtonPuntiVicini As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNormativa As System.Windows.Forms.RibbonButton
    Friend WithEvents btn_cmd_layer As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents LayerDaEntToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpostaSuLayerCorrenteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IsolaILayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpegniILayerSelezionatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BloccaILayerSelezionatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonCreaSerie As System.Windows.Forms.RibbonButton
    Friend WithEvents AttivaTuttiILayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SbloccaTuttiILayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonLayerOnTutti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerSblTutti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasScan As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSisterOut As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFirmaPDF As System.Windows.Forms.RibbonButton
    Friend WithEvents TabTree As System.Windows.Forms.TabControl
    Friend WithEvents TabProgetto As System.Windows.Forms.TabPage
    Friend WithEvents TreeProject As System.Windows.Forms.TreeView
    Friend WithEvents tbTree As System.Windows.Forms.ToolStrip
    Friend WithEvents tbSelGestProgetto As System.Windows.Forms.ToolStripButton

End Class

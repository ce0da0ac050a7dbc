Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents LineaRossaTratteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaVerdeTratteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaNeraPunteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaRossaPunteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaVerdePunteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnnullaUltimoPuntoSelezionatoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FineTracciamentoContornoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCalcolatrice As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimerIntelliList As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProprietaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonTabInizio As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonButtonNuovo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonApri As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSalva As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonUndo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOrbMenuItemNuovo As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemApri As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbOptionButtonChiudi As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonOrbMenuItemSalva As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemSalvaNome As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemSalvaCopia As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemRecenti As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemImporta As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemEsporta As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonPanelInOut As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonOrbOptionButtonConfig As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonButtonImpTHP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpDXF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpPregeo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpEMP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpASCII As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpDXF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpPregeo1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNewLib As System.Windows.Forms.RibbonButton


End Class

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents VisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrincToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestioneProgettoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BtnAnnulla As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RibbonButtonRaccVPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpBMP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtAltimetrie As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtPianoCAD As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVideo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonOrdine As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterPP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterSP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasCapovolgi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasCapVert As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasVapOriz As System.Windows.Forms.RibbonButton
    Friend WithEvents Avviso As System.Windows.Forms.ToolTip
    Friend WithEvents RibbonButtonPropAgg As System.Windows.Forms.RibbonButton
    Friend WithEvents TbPuntiTopo As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnNuovoPtoTopo As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnPropPtoTopo As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnTabellaPuntiTopo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnArchPunti As System.Windows.Forms.ToolStripButton
    Friend WithEvents PuntiTopograficiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonDisPoligono As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMisCoord As System.Windows.Forms.RibbonButton
    Friend WithEvents ToolStripButtonMisCoord As System.Windows.Forms.ToolStripButton
    Friend WithEvents TimerAutosave As System.Windows.Forms.Timer
    Friend WithEvents RibbonButtonCogoPti As Global.System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Medio As Global.System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Inter As Global.System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Proiez As Global.System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_4rett As Global.System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_prolung As Global.System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Squadro As Global.System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Irraggiam As Global.System.Windows.Forms.RibbonButton
End Class

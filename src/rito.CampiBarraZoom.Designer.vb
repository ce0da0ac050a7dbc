Partial Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    Friend WithEvents RibbonButtonMisVol As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonInsMappaWWW As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMappaWWW As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMisAng As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelCalcoli As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelQuotature As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonListEnt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPropQuotatura As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQTOrizz As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQTVert As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtAllin As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtAgg As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonTabTopografia As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelPuntiTopo As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonNewPtoTopo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPropPtiTopo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAssocia As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonTabPtiTopo As System.Windows.Forms.RibbonButton
    Friend WithEvents LblListDescr As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ListDescrizioni As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents LblListCode As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ListCodici As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tbZoom As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonZoomLim As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomFin As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomPto As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonFinZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomPi As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomMe As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RibbonTabContorni As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonTabModelli3D As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonTabRaster As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonTabPregeo As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelContPregeo As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonContNC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContRC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContVC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContNT As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContRT As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContVT As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContNP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContRP As System.Windows.Forms.RibbonButton
End Class

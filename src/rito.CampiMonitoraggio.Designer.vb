Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonProfili As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonArrotondamentoCurve As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPTCaratt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPuntiEqui As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonProfiloSingolo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonProfiloElementi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonProfiloEsistente As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNuovoProfiloTastiera As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonStaticoMultipla As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCalcoloRete As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPTtoGPS As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonConverCoord As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPPKinematic As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDownloadLevel As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator7 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonTabPostProcessing As System.Windows.Forms.RibbonTab
    Friend WithEvents WarningLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RibbonButtonCopiaGeoide As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSelezInterni As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContAutomatico As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonGestioneDB As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCaricaDB As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton4 As Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelMonitoraggio As Windows.Forms.RibbonPanel
    Friend WithEvents RibbonTabMonitoraggio As Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelGestioneMonitoraggio As Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonProgettiMonitoraggio As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMarcatura As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPTopo As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonR5R6 As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPrimoPiano As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSecondoPiano As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFinestraTaglio As Windows.Forms.RibbonButton
    Friend WithEvents Ribbon1 As Windows.Forms.Ribbon
    Friend WithEvents RibbonButtonOperazioniVarie As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRinominaPunti As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonProprietàDaTesto As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonOffsetTesti As Windows.Forms.RibbonButton

End Class

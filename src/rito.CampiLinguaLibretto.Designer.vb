Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonGeoGis As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelLingua As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonLingua As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelTrasformazioni As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonRoto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonConversione As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonInglese As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonItaliano As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpPregeo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpGoogle As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelDB As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonDataBase As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpShape As System.Windows.Forms.RibbonButton
    Friend WithEvents TimerAttivazione As System.Windows.Forms.Timer
    Friend WithEvents RibbonPanelLibrettoCampagna As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonEditaLibretto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNuovoLibretto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCaricaLibretto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAccorpaLibretti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImportaFile As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonR20 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonR1Plus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonR2Plus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonR2L As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonR2W As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCompensazioneAltimetrica As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLivellazioneTrigonometrica As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLivellazioneGeometrica As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonChiamaLibretto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVedilibretto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPregeoElaborato As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFileDat As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLibrettoElaborato As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFileDat_1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPregeo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOrbCopiaUtilità As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonSeparator1 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonButtonCopiaImmagine As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCopiaDB As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOrbGestioneLavoro As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuCheckUpdates As System.Windows.Forms.RibbonOrbMenuItem
End Class

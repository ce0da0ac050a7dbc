Imports CubeOfficeAppCore

Partial Class rito

    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    Friend WithEvents TimerGraphicsRedraw As System.Windows.Forms.Timer
    Friend WithEvents RibbonOrbMenuAttivazione As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonButtonCopiaGrigliatiIGM As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFieldGenius As System.Windows.Forms.RibbonButton

    Friend WithEvents RibbonButtonSurvCE As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAntasMobile As System.Windows.Forms.RibbonButton
    Friend WithEvents TimerFieldBooktoRelaborate As System.Windows.Forms.Timer
    Friend WithEvents RibbonButtonEsportaFile As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER1plus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER2Plus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER2LPlus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER2W As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonE_RAW As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonE_RW5 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEAntas As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEGSI As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEGSI16 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEGSI8 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtontaslapuntitopo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonrototrasla2d3d As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton2 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton3 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelPostProcessing As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPostprocessing As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSistemaRiferimento As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPredefinito As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonStopGo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonStaticoSingola As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSistemaLocale As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelFbookSchema As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonBtnOpenFbSchemaDlg As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonCheckBoxFbSchemaOnOff As System.Windows.Forms.RibbonCheckBox
    Friend WithEvents RibbonButtonPortuguese As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOrbRelNotes As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonButton7Parametri As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAggiungeSistema As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCurveLivello As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelVolumi As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonCalcoloVolumi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelProfili As System.Windows.Forms.RibbonPanel
End Class

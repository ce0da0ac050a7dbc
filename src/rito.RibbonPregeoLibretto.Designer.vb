Partial Class rito
    Inherits Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonButtonConverCoord.Name = "RibbonButtonConverCoord"
        Me.RibbonButtonConverCoord.SmallImage = CType(resources.GetObject("RibbonButtonConverCoord.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonConverCoord.Text = "Conversione coordinate"
        Me.RibbonPanelLibrettoCampagna.ButtonMoreVisible = False
        Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonEditaLibretto)
        Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonImportaFile)
        Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonEsportaFile)
        Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonCompensazioneAltimetrica)
        Me.RibbonPanelLibrettoCampagna.Name = "RibbonPanelLibrettoCampagna"
        Me.RibbonPanelLibrettoCampagna.Text = "Libretto di campagna"
        Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonNuovoLibretto)
        Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonChiamaLibretto)
        Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonCaricaLibretto)
        Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonVedilibretto)
        Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonPregeo)
        Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonAccorpaLibretti)
        Me.RibbonButtonEditaLibretto.Image = CType(resources.GetObject("RibbonButtonEditaLibretto.Image"), System.Drawing.Image)
        Me.RibbonButtonEditaLibretto.LargeImage = CType(resources.GetObject("RibbonButtonEditaLibretto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEditaLibretto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonEditaLibretto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonEditaLibretto.Name = "RibbonButtonEditaLibretto"
        Me.RibbonButtonEditaLibretto.SmallImage = CType(resources.GetObject("RibbonButtonEditaLibretto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditaLibretto.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonEditaLibretto.Text = "Edita libretto"
        Me.RibbonButtonNuovoLibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNuovoLibretto.Image = CType(resources.GetObject("RibbonButtonNuovoLibretto.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovoLibretto.LargeImage = CType(resources.GetObject("RibbonButtonNuovoLibretto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoLibretto.Name = "RibbonButtonNuovoLibretto"
        Me.RibbonButtonNuovoLibretto.SmallImage = CType(resources.GetObject("RibbonButtonNuovoLibretto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoLibretto.Text = "Nuovo libretto (manuale)"
        Me.RibbonButtonChiamaLibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonChiamaLibretto.Image = CType(resources.GetObject("RibbonButtonChiamaLibretto.Image"), System.Drawing.Image)
        Me.RibbonButtonChiamaLibretto.LargeImage = CType(resources.GetObject("RibbonButtonChiamaLibretto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonChiamaLibretto.Name = "RibbonButtonChiamaLibretto"
        Me.RibbonButtonChiamaLibretto.SmallImage = CType(resources.GetObject("RibbonButtonChiamaLibretto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonChiamaLibretto.Text = "Chiama libretto esistente"
        Me.RibbonButtonCaricaLibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCaricaLibretto.Image = CType(resources.GetObject("RibbonButtonCaricaLibretto.Image"), System.Drawing.Image)
        Me.RibbonButtonCaricaLibretto.LargeImage = CType(resources.GetObject("RibbonButtonCaricaLibretto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCaricaLibretto.Name = "RibbonButtonCaricaLibretto"
        Me.RibbonButtonCaricaLibretto.SmallImage = CType(resources.GetObject("RibbonButtonCaricaLibretto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCaricaLibretto.Text = "Crea libretto da file"
        Me.RibbonButtonVedilibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonVedilibretto.Image = CType(resources.GetObject("RibbonButtonVedilibretto.Image"), System.Drawing.Image)
        Me.RibbonButtonVedilibretto.LargeImage = CType(resources.GetObject("RibbonButtonVedilibretto.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVedilibretto.Name = "RibbonButtonVedilibretto"
        Me.RibbonButtonVedilibretto.SmallImage = CType(resources.GetObject("RibbonButtonVedilibretto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVedilibretto.Text = "Libretto da lavoro"
        Me.RibbonButtonPregeo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPregeo.Image = CType(resources.GetObject("RibbonButtonPregeo.Image"), System.Drawing.Image)
        Me.RibbonButtonPregeo.LargeImage = CType(resources.GetObject("RibbonButtonPregeo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPregeo.Name = "RibbonButtonPregeo"
        Me.RibbonButtonPregeo.SmallImage = CType(resources.GetObject("RibbonButtonPregeo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPregeo.Text = "Importa file DAT"
        Me.RibbonButtonPregeo.Visible = False
        Me.RibbonButtonAccorpaLibretti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonAccorpaLibretti.Image = CType(resources.GetObject("RibbonButtonAccorpaLibretti.Image"), System.Drawing.Image)
        Me.RibbonButtonAccorpaLibretti.LargeImage = CType(resources.GetObject("RibbonButtonAccorpaLibretti.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAccorpaLibretti.Name = "RibbonButtonAccorpaLibretti"
        Me.RibbonButtonAccorpaLibretti.SmallImage = CType(resources.GetObject("RibbonButtonAccorpaLibretti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAccorpaLibretti.Text = "Accorpa libretti"
        Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR20)
        Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR1Plus)
        Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR2Plus)
        Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR2L)
        Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR2W)
        Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR5R6)
        Me.RibbonButtonImportaFile.Image = CType(resources.GetObject("RibbonButtonImportaFile.Image"), System.Drawing.Image)
        Me.RibbonButtonImportaFile.LargeImage = CType(resources.GetObject("RibbonButtonImportaFile.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImportaFile.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonImportaFile.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonImportaFile.Name = "RibbonButtonImportaFile"
        Me.RibbonButtonImportaFile.SmallImage = CType(resources.GetObject("RibbonButtonImportaFile.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImportaFile.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonImportaFile.Text = "Importa    libretto"
        Me.RibbonButtonR20.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonR20.Image = CType(resources.GetObject("RibbonButtonR20.Image"), System.Drawing.Image)
        Me.RibbonButtonR20.LargeImage = CType(resources.GetObject("RibbonButtonR20.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonR20.Name = "RibbonButtonR20"
        Me.RibbonButtonR20.SmallImage = CType(resources.GetObject("RibbonButtonR20.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonR20.Text = "R20"
        Me.RibbonButtonR1Plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonR1Plus.Image = CType(resources.GetObject("RibbonButtonR1Plus.Image"), System.Drawing.Image)
        Me.RibbonButtonR1Plus.LargeImage = CType(resources.GetObject("RibbonButtonR1Plus.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonR1Plus.Name = "RibbonButtonR1Plus"
        Me.RibbonButtonR1Plus.SmallImage = CType(resources.GetObject("RibbonButtonR1Plus.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonR1Plus.Text = "R1 Plus/R15"
        Me.RibbonButtonR2Plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonR2Plus.Image = CType(resources.GetObject("RibbonButtonR2Plus.Image"), System.Drawing.Image)
        Me.RibbonButtonR2Plus.LargeImage = CType(resources.GetObject("RibbonButtonR2Plus.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonR2Plus.Name = "RibbonButtonR2Plus"
        Me.RibbonButtonR2Plus.SmallImage = CType(resources.GetObject("RibbonButtonR2Plus.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonR2Plus.Text = "R2/R2S Plus"
        Me.RibbonButtonR2L.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonR2L.Image = CType(resources.GetObject("RibbonButtonR2L.Image"), System.Drawing.Image)
        Me.RibbonButtonR2L.LargeImage = CType(resources.GetObject("RibbonButtonR2L.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonR2L.Name = "RibbonButtonR2L"
        Me.RibbonButtonR2L.SmallImage = CType(resources.GetObject("RibbonButtonR2L.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonR2L.Text = "R2L Plus/R25"
        Me.RibbonButtonR2W.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonR2W.DropDownItems.Add(Me.RibbonButtonFieldGenius)
        Me.RibbonButtonR2W.DropDownItems.Add(Me.RibbonButtonSurvCE)
        Me.RibbonButtonR2W.DropDownItems.Add(Me.RibbonButtonAntasMobile)
        Me.RibbonButtonR2W.Image = CType(resources.GetObject("RibbonButtonR2W.Image"), System.Drawing.Image)
        Me.RibbonButtonR2W.LargeImage = CType(resources.GetObject("RibbonButtonR2W.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonR2W.Name = "RibbonButtonR2W"
        Me.RibbonButtonR2W.SmallImage = CType(resources.GetObject("RibbonButtonR2W.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonR2W.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonR2W.Text = "R2W/R35"
        Me.RibbonButtonFieldGenius.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFieldGenius.Image = CType(resources.GetObject("RibbonButtonFieldGenius.Image"), System.Drawing.Image)
        Me.RibbonButtonFieldGenius.LargeImage = CType(resources.GetObject("RibbonButtonFieldGenius.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFieldGenius.Name = "RibbonButtonFieldGenius"
        Me.RibbonButtonFieldGenius.SmallImage = CType(resources.GetObject("RibbonButtonFieldGenius.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFieldGenius.Text = "FieldGenius (*.raw)"
        Me.RibbonButtonSurvCE.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonSurvCE.Image = CType(resources.GetObject("RibbonButtonSurvCE.Image"), System.Drawing.Image)
        Me.RibbonButtonSurvCE.LargeImage = CType(resources.GetObject("RibbonButtonSurvCE.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSurvCE.Name = "RibbonButtonSurvCE"
        Me.RibbonButtonSurvCE.SmallImage = CType(resources.GetObject("RibbonButtonSurvCE.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSurvCE.Text = "SurvCE (*.rw5)"
        Me.RibbonButtonAntasMobile.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonAntasMobile.Image = CType(resources.GetObject("RibbonButtonAntasMobile.Image"), System.Drawing.Image)
        Me.RibbonButtonAntasMobile.LargeImage = CType(resources.GetObject("RibbonButtonAntasMobile.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAntasMobile.Name = "RibbonButtonAntasMobile"
        Me.RibbonButtonAntasMobile.SmallImage = CType(resources.GetObject("RibbonButtonAntasMobile.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAntasMobile.Text = "AntasMobile (*.csv)"
        Me.RibbonButtonR5R6.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonR5R6.Image = CType(resources.GetObject("RibbonButtonR5R6.Image"), System.Drawing.Image)
        Me.RibbonButtonR5R6.LargeImage = CType(resources.GetObject("RibbonButtonR5R6.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonR5R6.Name = "RibbonButtonR5R6"
        Me.RibbonButtonR5R6.SmallImage = CType(resources.GetObject("RibbonButtonR5R6.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonR5R6.Text = "R5/R6"
        Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER1plus)
        Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER2Plus)
        Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER2LPlus)
        Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER2W)
        Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonEGSI)
        Me.RibbonButtonEsportaFile.Image = CType(resources.GetObject("RibbonButtonEsportaFile.Image"), System.Drawing.Image)
        Me.RibbonButtonEsportaFile.LargeImage = CType(resources.GetObject("RibbonButtonEsportaFile.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEsportaFile.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonEsportaFile.Name = "RibbonButtonEsportaFile"
        Me.RibbonButtonEsportaFile.SmallImage = CType(resources.GetObject("RibbonButtonEsportaFile.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEsportaFile.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonEsportaFile.Text = "Esporta coordinate"
        Me.RibbonButtonER1plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonER1plus.Image = CType(resources.GetObject("RibbonButtonER1plus.Image"), System.Drawing.Image)
        Me.RibbonButtonER1plus.LargeImage = CType(resources.GetObject("RibbonButtonER1plus.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonER1plus.Name = "RibbonButtonER1plus"
        Me.RibbonButtonER1plus.SmallImage = CType(resources.GetObject("RibbonButtonER1plus.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonER1plus.Text = "R1 Plus/R15"
        Me.RibbonButtonER2Plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonER2Plus.Image = CType(resources.GetObject("RibbonButtonER2Plus.Image"), System.Drawing.Image)
        Me.RibbonButtonER2Plus.LargeImage = CType(resources.GetObject("RibbonButtonER2Plus.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonER2Plus.Name = "RibbonButtonER2Plus"
        Me.RibbonButtonER2Plus.SmallImage = CType(resources.GetObject("RibbonButtonER2Plus.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonER2Plus.Text = "R2/R2S Plus"
        Me.RibbonButtonER2LPlus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonER2LPlus.Image = CType(resources.GetObject("RibbonButtonER2LPlus.Image"), System.Drawing.Image)
        Me.RibbonButtonER2LPlus.LargeImage = CType(resources.GetObject("RibbonButtonER2LPlus.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonER2LPlus.Name = "RibbonButtonER2LPlus"
        Me.RibbonButtonER2LPlus.SmallImage = CType(resources.GetObject("RibbonButtonER2LPlus.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonER2LPlus.Text = "R2LPlus/R25"
        Me.RibbonButtonER2W.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonER2W.DropDownItems.Add(Me.RibbonButtonE_RAW)
        Me.RibbonButtonER2W.DropDownItems.Add(Me.RibbonButtonE_RW5)
        Me.RibbonButtonER2W.DropDownItems.Add(Me.RibbonButtonEAntas)
        Me.RibbonButtonER2W.Image = CType(resources.GetObject("RibbonButtonER2W.Image"), System.Drawing.Image)
        Me.RibbonButtonER2W.LargeImage = CType(resources.GetObject("RibbonButtonER2W.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonER2W.Name = "RibbonButtonER2W"
        Me.RibbonButtonER2W.SmallImage = CType(resources.GetObject("RibbonButtonER2W.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonER2W.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonER2W.Text = "R2W/R35"
        Me.RibbonButtonE_RAW.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonE_RAW.Image = CType(resources.GetObject("RibbonButtonE_RAW.Image"), System.Drawing.Image)
        Me.RibbonButtonE_RAW.LargeImage = CType(resources.GetObject("RibbonButtonE_RAW.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonE_RAW.Name = "RibbonButtonE_RAW"
        Me.RibbonButtonE_RAW.SmallImage = CType(resources.GetObject("RibbonButtonE_RAW.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonE_RAW.Text = "FieldGenius (*.raw)"
        Me.RibbonButtonE_RW5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonE_RW5.Image = CType(resources.GetObject("RibbonButtonE_RW5.Image"), System.Drawing.Image)
        Me.RibbonButtonE_RW5.LargeImage = CType(resources.GetObject("RibbonButtonE_RW5.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonE_RW5.Name = "RibbonButtonE_RW5"
        Me.RibbonButtonE_RW5.SmallImage = CType(resources.GetObject("RibbonButtonE_RW5.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonE_RW5.Text = "SurvCE (*.rw5)"
        Me.RibbonButtonEAntas.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEAntas.Image = CType(resources.GetObject("RibbonButtonEAntas.Image"), System.Drawing.Image)
        Me.RibbonButtonEAntas.LargeImage = CType(resources.GetObject("RibbonButtonEAntas.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEAntas.Name = "RibbonButtonEAntas"
        Me.RibbonButtonEAntas.SmallImage = CType(resources.GetObject("RibbonButtonEAntas.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEAntas.Text = "AntasMobile (*.csv)"
        Me.RibbonButtonEGSI.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEGSI.DropDownItems.Add(Me.RibbonButtonEGSI16)
        Me.RibbonButtonEGSI.DropDownItems.Add(Me.RibbonButtonEGSI8)
        Me.RibbonButtonEGSI.Image = CType(resources.GetObject("RibbonButtonEGSI.Image"), System.Drawing.Image)
        Me.RibbonButtonEGSI.LargeImage = CType(resources.GetObject("RibbonButtonEGSI.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEGSI.Name = "RibbonButtonEGSI"
        Me.RibbonButtonEGSI.SmallImage = CType(resources.GetObject("RibbonButtonEGSI.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEGSI.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonEGSI.Tag = ""
        Me.RibbonButtonEGSI.Text = "File GSI"
        Me.RibbonButtonEGSI16.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEGSI16.Image = CType(resources.GetObject("RibbonButtonEGSI16.Image"), System.Drawing.Image)
        Me.RibbonButtonEGSI16.LargeImage = CType(resources.GetObject("RibbonButtonEGSI16.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEGSI16.Name = "RibbonButtonEGSI16"
        Me.RibbonButtonEGSI16.SmallImage = CType(resources.GetObject("RibbonButtonEGSI16.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEGSI16.Text = "16 bit"
        Me.RibbonButtonEGSI8.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEGSI8.Image = CType(resources.GetObject("RibbonButtonEGSI8.Image"), System.Drawing.Image)
        Me.RibbonButtonEGSI8.LargeImage = CType(resources.GetObject("RibbonButtonEGSI8.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonEGSI8.Name = "RibbonButtonEGSI8"
        Me.RibbonButtonEGSI8.SmallImage = CType(resources.GetObject("RibbonButtonEGSI8.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEGSI8.Text = "8 bit"
        Me.RibbonButtonCompensazioneAltimetrica.DropDownItems.Add(Me.RibbonButtonDownloadLevel)
        Me.RibbonButtonCompensazioneAltimetrica.DropDownItems.Add(Me.RibbonSeparator7)
        Me.RibbonButtonCompensazioneAltimetrica.DropDownItems.Add(Me.RibbonButtonLivellazioneTrigonometrica)
        Me.RibbonButtonCompensazioneAltimetrica.DropDownItems.Add(Me.RibbonButtonLivellazioneGeometrica)
        Me.RibbonButtonCompensazioneAltimetrica.Image = CType(resources.GetObject("RibbonButtonCompensazioneAltimetrica.Image"), System.Drawing.Image)
        Me.RibbonButtonCompensazioneAltimetrica.LargeImage = CType(resources.GetObject("RibbonButtonCompensazioneAltimetrica.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCompensazioneAltimetrica.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCompensazioneAltimetrica.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCompensazioneAltimetrica.Name = "RibbonButtonCompensazioneAltimetrica"
        Me.RibbonButtonCompensazioneAltimetrica.SmallImage = CType(resources.GetObject("RibbonButtonCompensazioneAltimetrica.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCompensazioneAltimetrica.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonCompensazioneAltimetrica.Text = "Livello"
        Me.RibbonButtonDownloadLevel.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonDownloadLevel.Image = CType(resources.GetObject("RibbonButtonDownloadLevel.Image"), System.Drawing.Image)
        Me.RibbonButtonDownloadLevel.LargeImage = CType(resources.GetObject("RibbonButtonDownloadLevel.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDownloadLevel.Name = "RibbonButtonDownloadLevel"
        Me.RibbonButtonDownloadLevel.SmallImage = CType(resources.GetObject("RibbonButtonDownloadLevel.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDownloadLevel.Text = "Scarica..."
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        Me.RibbonButtonLivellazioneTrigonometrica.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLivellazioneTrigonometrica.Image = CType(resources.GetObject("RibbonButtonLivellazioneTrigonometrica.Image"), System.Drawing.Image)
        Me.RibbonButtonLivellazioneTrigonometrica.LargeImage = CType(resources.GetObject("RibbonButtonLivellazioneTrigonometrica.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLivellazioneTrigonometrica.Name = "RibbonButtonLivellazioneTrigonometrica"
        Me.RibbonButtonLivellazioneTrigonometrica.SmallImage = CType(resources.GetObject("RibbonButtonLivellazioneTrigonometrica.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLivellazioneTrigonometrica.Text = "Livellazione trigonometrica"
        Me.RibbonButtonLivellazioneGeometrica.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLivellazioneGeometrica.Image = CType(resources.GetObject("RibbonButtonLivellazioneGeometrica.Image"), System.Drawing.Image)
        Me.RibbonButtonLivellazioneGeometrica.LargeImage = CType(resources.GetObject("RibbonButtonLivellazioneGeometrica.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLivellazioneGeometrica.Name = "RibbonButtonLivellazioneGeometrica"
        Me.RibbonButtonLivellazioneGeometrica.SmallImage = CType(resources.GetObject("RibbonButtonLivellazioneGeometrica.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLivellazioneGeometrica.Text = "Livellazione geometrica"
        Me.RibbonPanelFbookSchema.ButtonMoreVisible = False
        Me.RibbonPanelFbookSchema.Items.Add(Me.RibbonCheckBoxFbSchemaOnOff)
        Me.RibbonPanelFbookSchema.Items.Add(Me.RibbonBtnOpenFbSchemaDlg)
        Me.RibbonPanelFbookSchema.Name = "RibbonPanelFbookSchema"
        Me.RibbonPanelFbookSchema.Text = "Schema Libretto"
        Me.RibbonCheckBoxFbSchemaOnOff.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonCheckBoxFbSchemaOnOff.Name = "RibbonCheckBoxFbSchemaOnOff"
        Me.RibbonCheckBoxFbSchemaOnOff.Text = "Mostra"
        Me.RibbonBtnOpenFbSchemaDlg.Image = CType(resources.GetObject("RibbonBtnOpenFbSchemaDlg.Image"), System.Drawing.Image)
        Me.RibbonBtnOpenFbSchemaDlg.LargeImage = CType(resources.GetObject("RibbonBtnOpenFbSchemaDlg.LargeImage"), System.Drawing.Image)
        Me.RibbonBtnOpenFbSchemaDlg.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonBtnOpenFbSchemaDlg.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDown
        Me.RibbonBtnOpenFbSchemaDlg.Name = "RibbonBtnOpenFbSchemaDlg"
        Me.RibbonBtnOpenFbSchemaDlg.SmallImage = CType(resources.GetObject("RibbonBtnOpenFbSchemaDlg.SmallImage"), System.Drawing.Image)
        Me.RibbonBtnOpenFbSchemaDlg.Text = "Opzioni..."
        Me.RibbonBtnOpenFbSchemaDlg.ToolTip = "Modifica le opzioni dello schema libretto"
        Me.RibbonBtnOpenFbSchemaDlg.Value = ""
        Me.RibbonTabContorni.Name = "RibbonTabContorni"
        Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelContPregeo)
        Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelContEDM)
        Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelContDTM)
        Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelModifCont)
        Me.RibbonTabContorni.Text = "Contorni"
        Me.RibbonTabContorni.ToolTip = "Gestione dei contorni Pregeo e DTM e delle particelle catastali"
        Me.RibbonTabContorni.ToolTipImage = CType(resources.GetObject("RibbonTabContorni.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabContorni.ToolTipTitle = "Contorni e particelle"
        Me.RibbonPanelContPregeo.ButtonMoreVisible = False
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContNC)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContRC)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContVC)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContNT)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContRT)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContVT)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContNP)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContRP)
        Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContVP)
        Me.RibbonPanelContPregeo.Name = "RibbonPanelContPregeo"
        Me.RibbonPanelContPregeo.Text = "Pregeo"
        Me.RibbonButtonContNC.Image = CType(resources.GetObject("RibbonButtonContNC.Image"), System.Drawing.Image)
        Me.RibbonButtonContNC.LargeImage = CType(resources.GetObject("RibbonButtonContNC.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContNC.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContNC.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContNC.Name = "RibbonButtonContNC"
        Me.RibbonButtonContNC.SmallImage = CType(resources.GetObject("RibbonButtonContNC.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContNC.Text = "NC"
        Me.RibbonButtonContNC.ToolTip = "Comando: CONTORNONC"
        Me.RibbonButtonContNC.ToolTipTitle = "Disegna contorno NC"
        Me.RibbonButtonContRC.Image = CType(resources.GetObject("RibbonButtonContRC.Image"), System.Drawing.Image)
        Me.RibbonButtonContRC.LargeImage = CType(resources.GetObject("RibbonButtonContRC.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContRC.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContRC.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContRC.Name = "RibbonButtonContRC"
        Me.RibbonButtonContRC.SmallImage = CType(resources.GetObject("RibbonButtonContRC.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContRC.Text = "RC"
        Me.RibbonButtonContRC.ToolTip = "Comando: CONTORNORC"
        Me.RibbonButtonContRC.ToolTipTitle = "Disegna contorno RC"
        Me.RibbonButtonContVC.Image = CType(resources.GetObject("RibbonButtonContVC.Image"), System.Drawing.Image)
        Me.RibbonButtonContVC.LargeImage = CType(resources.GetObject("RibbonButtonContVC.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContVC.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContVC.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContVC.Name = "RibbonButtonContVC"
        Me.RibbonButtonContVC.SmallImage = CType(resources.GetObject("RibbonButtonContVC.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContVC.Text = "VC"
        Me.RibbonButtonContVC.ToolTip = "Comando: CONTORNOVC"
        Me.RibbonButtonContVC.ToolTipTitle = "Disegna contorno VC"
        Me.RibbonButtonContNT.Image = CType(resources.GetObject("RibbonButtonContNT.Image"), System.Drawing.Image)
        Me.RibbonButtonContNT.LargeImage = CType(resources.GetObject("RibbonButtonContNT.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContNT.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContNT.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContNT.Name = "RibbonButtonContNT"
        Me.RibbonButtonContNT.SmallImage = CType(resources.GetObject("RibbonButtonContNT.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContNT.Text = "NT"
        Me.RibbonButtonContNT.ToolTip = "Comando: CONTORNONT"
        Me.RibbonButtonContNT.ToolTipTitle = "Disegna contorno NT"
        Me.RibbonButtonContRT.Image = CType(resources.GetObject("RibbonButtonContRT.Image"), System.Drawing.Image)
        Me.RibbonButtonContRT.LargeImage = CType(resources.GetObject("RibbonButtonContRT.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContRT.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContRT.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContRT.Name = "RibbonButtonContRT"
        Me.RibbonButtonContRT.SmallImage = CType(resources.GetObject("RibbonButtonContRT.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContRT.Text = "RT"
        Me.RibbonButtonContRT.ToolTip = "Comando: CONTORNORT"
        Me.RibbonButtonContRT.ToolTipTitle = "Disegna contorno RT"
        Me.RibbonButtonContVT.Image = CType(resources.GetObject("RibbonButtonContVT.Image"), System.Drawing.Image)
        Me.RibbonButtonContVT.LargeImage = CType(resources.GetObject("RibbonButtonContVT.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContVT.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContVT.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContVT.Name = "RibbonButtonContVT"
        Me.RibbonButtonContVT.SmallImage = CType(resources.GetObject("RibbonButtonContVT.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContVT.Text = "VT"
        Me.RibbonButtonContVT.ToolTip = "Comando: CONTORNOVT"
        Me.RibbonButtonContVT.ToolTipTitle = "Disegna contorno VT"
        Me.RibbonButtonContNP.Image = CType(resources.GetObject("RibbonButtonContNP.Image"), System.Drawing.Image)
        Me.RibbonButtonContNP.LargeImage = CType(resources.GetObject("RibbonButtonContNP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContNP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContNP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContNP.Name = "RibbonButtonContNP"
        Me.RibbonButtonContNP.SmallImage = CType(resources.GetObject("RibbonButtonContNP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContNP.Text = "NP"
        Me.RibbonButtonContNP.ToolTip = "Comando: CONTORNONP"
        Me.RibbonButtonContNP.ToolTipTitle = "Disegna contorno NP"
        Me.RibbonButtonContRP.Image = CType(resources.GetObject("RibbonButtonContRP.Image"), System.Drawing.Image)
        Me.RibbonButtonContRP.LargeImage = CType(resources.GetObject("RibbonButtonContRP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContRP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContRP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContRP.Name = "RibbonButtonContRP"
        Me.RibbonButtonContRP.SmallImage = CType(resources.GetObject("RibbonButtonContRP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContRP.Text = "RP"
        Me.RibbonButtonContRP.ToolTip = "Comando: CONTORNORP"
        Me.RibbonButtonContRP.ToolTipTitle = "Disegna contorno RP"
        Me.RibbonButtonContVP.Image = CType(resources.GetObject("RibbonButtonContVP.Image"), System.Drawing.Image)
        Me.RibbonButtonContVP.LargeImage = CType(resources.GetObject("RibbonButtonContVP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContVP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonContVP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContVP.Name = "RibbonButtonContVP"
        Me.RibbonButtonContVP.SmallImage = CType(resources.GetObject("RibbonButtonContVP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContVP.Text = "VP"
        Me.RibbonButtonContVP.ToolTip = "Comando: CONTORNOVP"
        Me.RibbonButtonContVP.ToolTipTitle = "Disegna contorno VP"
        Me.RibbonPanelContEDM.ButtonMoreVisible = False
        Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContPart)
        Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContFabb)
        Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContAI)
        Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContH2O)
        Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContStrad)
        Me.RibbonPanelContEDM.Name = "RibbonPanelContEDM"
        Me.RibbonPanelContEDM.Text = "Estratto EDM"
        Me.RibbonButtonContPart.Image = CType(resources.GetObject("RibbonButtonContPart.Image"), System.Drawing.Image)
        Me.RibbonButtonContPart.LargeImage = CType(resources.GetObject("RibbonButtonContPart.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContPart.Name = "RibbonButtonContPart"
        Me.RibbonButtonContPart.SmallImage = CType(resources.GetObject("RibbonButtonContPart.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContPart.Text = "Particella"
        Me.RibbonButtonContPart.ToolTip = "Comando: CONTORNOPART"
        Me.RibbonButtonContPart.ToolTipTitle = "Disegna particella catastale"
        Me.RibbonButtonContFabb.Image = CType(resources.GetObject("RibbonButtonContFabb.Image"), System.Drawing.Image)
        Me.RibbonButtonContFabb.LargeImage = CType(resources.GetObject("RibbonButtonContFabb.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContFabb.Name = "RibbonButtonContFabb"
        Me.RibbonButtonContFabb.SmallImage = CType(resources.GetObject("RibbonButtonContFabb.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContFabb.Text = "Fabbricato"
        Me.RibbonButtonContFabb.ToolTip = "Comando: CONTORNOFABB"
        Me.RibbonButtonContFabb.ToolTipTitle = "Disegna fabbricato catastale"
        Me.RibbonButtonContAI.Image = CType(resources.GetObject("RibbonButtonContAI.Image"), System.Drawing.Image)
        Me.RibbonButtonContAI.LargeImage = CType(resources.GetObject("RibbonButtonContAI.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContAI.Name = "RibbonButtonContAI"
        Me.RibbonButtonContAI.SmallImage = CType(resources.GetObject("RibbonButtonContAI.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContAI.Text = "Area interna"
        Me.RibbonButtonContAI.ToolTip = "Comando: CONTORNOCORTE"
        Me.RibbonButtonContAI.ToolTipTitle = "Disegna una corte interna a particelle o fabbricati"
        Me.RibbonButtonContH2O.Image = CType(resources.GetObject("RibbonButtonContH2O.Image"), System.Drawing.Image)
        Me.RibbonButtonContH2O.LargeImage = CType(resources.GetObject("RibbonButtonContH2O.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContH2O.Name = "RibbonButtonContH2O"
        Me.RibbonButtonContH2O.SmallImage = CType(resources.GetObject("RibbonButtonContH2O.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContH2O.Text = "Acque"
        Me.RibbonButtonContH2O.ToolTip = "Comando: CONTORNOH2O"
        Me.RibbonButtonContH2O.ToolTipTitle = "Disegna un corso d'acqua"
        Me.RibbonButtonContStrad.Image = CType(resources.GetObject("RibbonButtonContStrad.Image"), System.Drawing.Image)
        Me.RibbonButtonContStrad.LargeImage = CType(resources.GetObject("RibbonButtonContStrad.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContStrad.Name = "RibbonButtonContStrad"
        Me.RibbonButtonContStrad.SmallImage = CType(resources.GetObject("RibbonButtonContStrad.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContStrad.Text = "Strade"
        Me.RibbonButtonContStrad.ToolTip = "Comando: CONTORNOSTRAD"
        Me.RibbonButtonContStrad.ToolTipTitle = "Disegna una strada"
        Me.RibbonPanelContDTM.ButtonMoreVisible = False
        Me.RibbonPanelContDTM.Items.Add(Me.RibbonButtonDTMVinc)
        Me.RibbonPanelContDTM.Items.Add(Me.RibbonButtonDTMEscl)
        Me.RibbonPanelContDTM.Name = "RibbonPanelContDTM"
        Me.RibbonPanelContDTM.Text = "DTM"
        Me.RibbonButtonDTMVinc.Image = CType(resources.GetObject("RibbonButtonDTMVinc.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc.LargeImage = CType(resources.GetObject("RibbonButtonDTMVinc.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc.Name = "RibbonButtonDTMVinc"
        Me.RibbonButtonDTMVinc.SmallImage = CType(resources.GetObject("RibbonButtonDTMVinc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc.Text = "Vincolo"
        Me.RibbonButtonDTMVinc.ToolTip = "Comando: CONTORNOVI"
        Me.RibbonButtonDTMVinc.ToolTipTitle = "Contorno di vincolo per DTM"
        Me.RibbonButtonDTMEscl.Image = CType(resources.GetObject("RibbonButtonDTMEscl.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl.LargeImage = CType(resources.GetObject("RibbonButtonDTMEscl.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl.Name = "RibbonButtonDTMEscl"
        Me.RibbonButtonDTMEscl.SmallImage = CType(resources.GetObject("RibbonButtonDTMEscl.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl.Text = "Esclusione"
        Me.RibbonButtonDTMEscl.ToolTip = "Comando: CONTORNOES"
        Me.RibbonButtonDTMEscl.ToolTipTitle = "Contorno di esclusione per DTM"
        Me.RibbonPanelModifCont.ButtonMoreVisible = False
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonContAutomatico)
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonPropCont)
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonCancCont)
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonInserPtoCont)
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonElimPtoCont)
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonAggSeriePtiCont)
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonDividiCont)
        Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonModTrattoCont)
        Me.RibbonPanelModifCont.Name = "RibbonPanelModifCont"
        Me.RibbonPanelModifCont.Text = "Modifica"
        Me.RibbonButtonContAutomatico.Image = CType(resources.GetObject("RibbonButtonContAutomatico.Image"), System.Drawing.Image)
        Me.RibbonButtonContAutomatico.LargeImage = CType(resources.GetObject("RibbonButtonContAutomatico.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonContAutomatico.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonContAutomatico.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonContAutomatico.Name = "RibbonButtonContAutomatico"
        Me.RibbonButtonContAutomatico.SmallImage = CType(resources.GetObject("RibbonButtonContAutomatico.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContAutomatico.Text = "Da Punto"
        Me.RibbonButtonContAutomatico.ToolTip = "Comando: CONTAUTOM"
        Me.RibbonButtonContAutomatico.ToolTipTitle = "Crea contorno da punto interno a forma chiusa"
        Me.RibbonButtonPropCont.Image = CType(resources.GetObject("RibbonButtonPropCont.Image"), System.Drawing.Image)
        Me.RibbonButtonPropCont.LargeImage = CType(resources.GetObject("RibbonButtonPropCont.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPropCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPropCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropCont.Name = "RibbonButtonPropCont"
        Me.RibbonButtonPropCont.SmallImage = CType(resources.GetObject("RibbonButtonPropCont.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropCont.Text = "Proprietà"
        Me.RibbonButtonPropCont.ToolTip = "Comando: CONTORNOPROP"
        Me.RibbonButtonPropCont.ToolTipTitle = "Proprietà contorni"
        Me.RibbonButtonCancCont.Image = CType(resources.GetObject("RibbonButtonCancCont.Image"), System.Drawing.Image)
        Me.RibbonButtonCancCont.LargeImage = CType(resources.GetObject("RibbonButtonCancCont.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonCancCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCancCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCancCont.Name = "RibbonButtonCancCont"
        Me.RibbonButtonCancCont.SmallImage = CType(resources.GetObject("RibbonButtonCancCont.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCancCont.Text = "Cancella"
        Me.RibbonButtonCancCont.ToolTip = "Coamndo: CONTORNOCANC"
        Me.RibbonButtonCancCont.ToolTipTitle = "Cancella contorni/particelle"
        Me.RibbonButtonInserPtoCont.Image = CType(resources.GetObject("RibbonButtonInserPtoCont.Image"), System.Drawing.Image)
        Me.RibbonButtonInserPtoCont.LargeImage = CType(resources.GetObject("RibbonButtonInserPtoCont.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonInserPtoCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonInserPtoCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonInserPtoCont.Name = "RibbonButtonInserPtoCont"
        Me.RibbonButtonInserPtoCont.SmallImage = CType(resources.GetObject("RibbonButtonInserPtoCont.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInserPtoCont.Text = "Inserisci punto"
        Me.RibbonButtonInserPtoCont.ToolTip = "Comando: CONTINSPTO"
        Me.RibbonButtonInserPtoCont.ToolTipTitle = "Inserisce un punto nel contorno"
        Me.RibbonButtonElimPtoCont.Image = CType(resources.GetObject("RibbonButtonElimPtoCont.Image"), System.Drawing.Image)
        Me.RibbonButtonElimPtoCont.LargeImage = CType(resources.GetObject("RibbonButtonElimPtoCont.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonElimPtoCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonElimPtoCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonElimPtoCont.Name = "RibbonButtonElimPtoCont"
        Me.RibbonButtonElimPtoCont.SmallImage = CType(resources.GetObject("RibbonButtonElimPtoCont.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonElimPtoCont.Text = "Elimina punto"
        Me.RibbonButtonElimPtoCont.ToolTip = "Comando: CONTELIMPTO"
        Me.RibbonButtonElimPtoCont.ToolTipTitle = "Elimina un punto da un contorno"
        Me.RibbonButtonAggSeriePtiCont.Image = CType(resources.GetObject("RibbonButtonAggSeriePtiCont.Image"), System.Drawing.Image)
        Me.RibbonButtonAggSeriePtiCont.LargeImage = CType(resources.GetObject("RibbonButtonAggSeriePtiCont.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAggSeriePtiCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonAggSeriePtiCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonAggSeriePtiCont.Name = "RibbonButtonAggSeriePtiCont"
        Me.RibbonButtonAggSeriePtiCont.SmallImage = CType(resources.GetObject("RibbonButtonAggSeriePtiCont.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAggSeriePtiCont.Text = "Nuovi punti"
        Me.RibbonButtonAggSeriePtiCont.ToolTip = "Comando: CONTAGGPTI"
        Me.RibbonButtonAggSeriePtiCont.ToolTipTitle = "Aggiunge nuovi punti ad un cotnrono"
        Me.RibbonButtonDividiCont.Image = CType(resources.GetObject("RibbonButtonDividiCont.Image"), System.Drawing.Image)
        Me.RibbonButtonDividiCont.LargeImage = CType(resources.GetObject("RibbonButtonDividiCont.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDividiCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDividiCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDividiCont.Name = "RibbonButtonDividiCont"
        Me.RibbonButtonDividiCont.SmallImage = CType(resources.GetObject("RibbonButtonDividiCont.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDividiCont.Text = "Dividi in due"
        Me.RibbonButtonDividiCont.ToolTip = "Comando: CONTDIV"
        Me.RibbonButtonDividiCont.ToolTipTitle = "Divide in 2 un contorno"
        Me.RibbonButtonModTrattoCont.Image = CType(resources.GetObject("RibbonButtonModTrattoCont.Image"), System.Drawing.Image)
        Me.RibbonButtonModTrattoCont.LargeImage = CType(resources.GetObject("RibbonButtonModTrattoCont.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonModTrattoCont.Name = "RibbonButtonModTrattoCont"
        Me.RibbonButtonModTrattoCont.SmallImage = CType(resources.GetObject("RibbonButtonModTrattoCont.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonModTrattoCont.Text = "Modifica tratto"
        Me.RibbonButtonModTrattoCont.ToolTip = "Comando: CONTMODTR"
        Me.RibbonButtonModTrattoCont.ToolTipTitle = "Modifica un tratto di contorno"
        Me.RibbonTabModelli3D.Name = "RibbonTabModelli3D"
        Me.RibbonTabModelli3D.Panels.Add(Me.RibbonPanelDTMElab)
        Me.RibbonTabModelli3D.Panels.Add(Me.RibbonPanelCurveLiv)
        Me.RibbonTabModelli3D.Panels.Add(Me.RibbonPanelVolumi)
        Me.RibbonTabModelli3D.Panels.Add(Me.RibbonPanelProfili)
        Me.RibbonTabModelli3D.Text = "Modelli 3D"
        Me.RibbonTabModelli3D.ToolTip = "Elaborazione DTM e curve di livello"
        Me.RibbonTabModelli3D.ToolTipImage = CType(resources.GetObject("RibbonTabModelli3D.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabModelli3D.ToolTipTitle = "Modelli 3D del terreno"
        Me.RibbonPanelDTMElab.ButtonMoreVisible = False
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonElabDTM)
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonDTMVinc1)
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonDTMEscl1)
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonDTMInvert)
        Me.RibbonPanelDTMElab.Name = "RibbonPanelDTMElab"
        Me.RibbonPanelDTMElab.Text = "DTM"
        Me.RibbonButtonElabDTM.Image = CType(resources.GetObject("RibbonButtonElabDTM.Image"), System.Drawing.Image)
        Me.RibbonButtonElabDTM.LargeImage = CType(resources.GetObject("RibbonButtonElabDTM.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonElabDTM.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonElabDTM.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonElabDTM.Name = "RibbonButtonElabDTM"
        Me.RibbonButtonElabDTM.SmallImage = CType(resources.GetObject("RibbonButtonElabDTM.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonElabDTM.Text = "Elabora DTM"
    End Sub
End Class

Imports System.Math
Imports System.Text
Imports System.IO

Imports CubeCustomComponents.UI
Imports CubeOfficeAppCore

Partial Public Class rito

    Inherits Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region " Codice generato da Progettazione Windows Form "

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.BtnOsnap13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap13.Name = "BtnOsnap13"
        Me.BtnOsnap13.Size = New System.Drawing.Size(28, 28)
        Me.BtnOsnap13.Text = "ToolStripButton1"
        Me.BtnOsnap13.ToolTipText = "OSNAP su griglia di parametratura (planimetria)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o su punto passaggio livelletta (sezioni)"
        '
        'BtnOsnap14
        '
        Me.BtnOsnap14.CheckOnClick = True
        Me.BtnOsnap14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap14.Image = CType(resources.GetObject("BtnOsnap14.Image"), System.Drawing.Image)
        Me.BtnOsnap14.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOsnap14.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap14.Name = "BtnOsnap14"
        Me.BtnOsnap14.Size = New System.Drawing.Size(28, 28)
        Me.BtnOsnap14.Text = "ToolStripButton1"
        Me.BtnOsnap14.ToolTipText = "OSNAP su punto nuvola"
        '
        'TabTree
        '
        Me.TabTree.Controls.Add(Me.TabProgetto)
        Me.TabTree.Controls.Add(Me.TabStrumenti)
        Me.TabTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabTree.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.TabTree.Location = New System.Drawing.Point(0, 160)
        Me.TabTree.Name = "TabTree"
        Me.TabTree.SelectedIndex = 0
        Me.TabTree.Size = New System.Drawing.Size(220, 440)
        Me.TabTree.TabIndex = 8
        '
        'TabProgetto
        '
        Me.TabProgetto.Controls.Add(Me.TreeProject)
        Me.TabProgetto.Controls.Add(Me.tbTree)
        Me.TabProgetto.Location = New System.Drawing.Point(4, 23)
        Me.TabProgetto.Name = "TabProgetto"
        Me.TabProgetto.Padding = New System.Windows.Forms.Padding(3)
        Me.TabProgetto.Size = New System.Drawing.Size(212, 413)
        Me.TabProgetto.TabIndex = 1
        Me.TabProgetto.Text = "Progetto"
        Me.TabProgetto.ToolTipText = "Lista e gestione delle entità inserite nel progetto"
        Me.TabProgetto.UseVisualStyleBackColor = True
        '
        'TreeProject
        '
        Me.TreeProject.AccessibleName = "TreeProject"
        Me.TreeProject.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeProject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeProject.ItemHeight = 22
        Me.TreeProject.Location = New System.Drawing.Point(3, 33)
        Me.TreeProject.Name = "TreeProject"
        Me.TreeProject.Size = New System.Drawing.Size(206, 377)
        Me.TreeProject.TabIndex = 7
        '
        'tbTree
        '
        Me.tbTree.AutoSize = False
        Me.tbTree.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tbTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbSelGestProgetto, Me.tbZoomGestProgetto, Me.ToolStripButton3, Me.tbRegenAutoProject, Me.tbRegenTreeProject})
        Me.tbTree.Location = New System.Drawing.Point(3, 3)
        Me.tbTree.Name = "tbTree"
        Me.tbTree.Padding = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.tbTree.Size = New System.Drawing.Size(206, 30)
        Me.tbTree.TabIndex = 7
        Me.tbTree.Text = "ToolStrip1"
        '
        'tbSelGestProgetto
        '
        Me.tbSelGestProgetto.Checked = True
        Me.tbSelGestProgetto.CheckOnClick = True
        Me.tbSelGestProgetto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tbSelGestProgetto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbSelGestProgetto.Image = CType(resources.GetObject("tbSelGestProgetto.Image"), System.Drawing.Image)
        Me.tbSelGestProgetto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSelGestProgetto.Name = "tbSelGestProgetto"
        Me.tbSelGestProgetto.Size = New System.Drawing.Size(28, 27)
        Me.tbSelGestProgetto.Text = "ToolStripButton1"
        Me.tbSelGestProgetto.ToolTipText = "Attiva la selezione delle entità" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dalla struttura ad albero"
        '
        'tbZoomGestProgetto
        '
        Me.tbZoomGestProgetto.CheckOnClick = True
        Me.tbZoomGestProgetto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbZoomGestProgetto.Image = CType(resources.GetObject("tbZoomGestProgetto.Image"), System.Drawing.Image)
        Me.tbZoomGestProgetto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbZoomGestProgetto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbZoomGestProgetto.Name = "tbZoomGestProgetto"
        Me.tbZoomGestProgetto.Size = New System.Drawing.Size(28, 27)
        Me.tbZoomGestProgetto.Text = "ToolStripButton2"
        Me.tbZoomGestProgetto.ToolTipText = "Attiva lo zoom sulle entità" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dalla struttura ad albero"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(6, 30)
        '
        'tbRegenAutoProject
        '
        Me.tbRegenAutoProject.Checked = True
        Me.tbRegenAutoProject.CheckOnClick = True
        Me.tbRegenAutoProject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tbRegenAutoProject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbRegenAutoProject.Image = CType(resources.GetObject("tbRegenAutoProject.Image"), System.Drawing.Image)
        Me.tbRegenAutoProject.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbRegenAutoProject.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbRegenAutoProject.Name = "tbRegenAutoProject"
        Me.tbRegenAutoProject.Size = New System.Drawing.Size(28, 27)
        Me.tbRegenAutoProject.Text = "ToolStripButton4"
        Me.tbRegenAutoProject.ToolTipText = "Se premuto (attivato) la struttura" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ad albero si aggiorna automaticamente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ad ogni modifica"
        '
        'tbRegenTreeProject
        '
        Me.tbRegenTreeProject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbRegenTreeProject.Image = CType(resources.GetObject("tbRegenTreeProject.Image"), System.Drawing.Image)
        Me.tbRegenTreeProject.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbRegenTreeProject.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbRegenTreeProject.Name = "tbRegenTreeProject"
        Me.tbRegenTreeProject.Size = New System.Drawing.Size(28, 27)
        Me.tbRegenTreeProject.Text = "ToolStripButton5"
        Me.tbRegenTreeProject.ToolTipText = "Aggiorna manualmente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "la struttura ad albero"
        '
        'TabStrumenti
        '
        Me.TabStrumenti.Controls.Add(Me.BtnStrumAnnulla)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumReset)
        Me.TabStrumenti.Controls.Add(Me.LblStrumPrinc)
        Me.TabStrumenti.Controls.Add(Me.LblStrumSnap)
        Me.TabStrumenti.Controls.Add(Me.LblStrumZoom)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap8)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap7)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap6)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap5)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap4)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap3)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap2)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap1)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumPanDin)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumZoomFin)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumZoomLim)
        Me.TabStrumenti.Location = New System.Drawing.Point(4, 23)
        Me.TabStrumenti.Name = "TabStrumenti"
        Me.TabStrumenti.Size = New System.Drawing.Size(212, 413)
        Me.TabStrumenti.TabIndex = 2
        Me.TabStrumenti.Text = "Strumenti"
        Me.TabStrumenti.ToolTipText = "Accesso rapido agli strumenti di lavoro principali"
        Me.TabStrumenti.UseVisualStyleBackColor = True
        '
        'BtnStrumAnnulla
        '
        Me.BtnStrumAnnulla.Image = CType(resources.GetObject("BtnStrumAnnulla.Image"), System.Drawing.Image)
        Me.BtnStrumAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStrumAnnulla.Location = New System.Drawing.Point(106, 210)
        Me.BtnStrumAnnulla.Name = "BtnStrumAnnulla"
        Me.BtnStrumAnnulla.Size = New System.Drawing.Size(100, 40)
        Me.BtnStrumAnnulla.TabIndex = 60
        Me.BtnStrumAnnulla.Text = "Annulla"
        Me.BtnStrumAnnulla.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnStrumAnnulla.UseVisualStyleBackColor = True
        '
        'BtnStrumReset
        '
        Me.BtnStrumReset.Image = CType(resources.GetObject("BtnStrumReset.Image"), System.Drawing.Image)
        Me.BtnStrumReset.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStrumReset.Location = New System.Drawing.Point(0, 210)
        Me.BtnStrumReset.Name = "BtnStrumReset"
        Me.BtnStrumReset.Size = New System.Drawing.Size(100, 40)
        Me.BtnStrumReset.TabIndex = 59
        Me.BtnStrumReset.Text = "Esc"
        Me.BtnStrumReset.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnStrumReset.UseVisualStyleBackColor = True
        '
        'LblStrumPrinc
        '
        Me.LblStrumPrinc.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblStrumPrinc.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblStrumPrinc.Location = New System.Drawing.Point(0, 189)
        Me.LblStrumPrinc.Name = "LblStrumPrinc"
        Me.LblStrumPrinc.Size = New System.Drawing.Size(175, 18)
        Me.LblStrumPrinc.TabIndex = 58
        Me.LblStrumPrinc.Text = "Principale"
        '
        'LblStrumSnap
        '
        Me.LblStrumSnap.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblStrumSnap.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblStrumSnap.Location = New System.Drawing.Point(0, 84)
        Me.LblStrumSnap.Name = "LblStrumSnap"
        Me.LblStrumSnap.Size = New System.Drawing.Size(175, 18)
        Me.LblStrumSnap.TabIndex = 22
        Me.LblStrumSnap.Text = "Snap ad oggetto"
        '
        'LblStrumZoom
        '
        Me.LblStrumZoom.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblStrumZoom.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblStrumZoom.Location = New System.Drawing.Point(0, 21)
        Me.LblStrumZoom.Name = "LblStrumZoom"
        Me.LblStrumZoom.Size = New System.Drawing.Size(175, 18)
        Me.LblStrumZoom.TabIndex = 21
        Me.LblStrumZoom.Text = "Zoom"
        '
        'OpOsnap8
        '
        Me.OpOsnap8.Image = CType(resources.GetObject("OpOsnap8.Image"), System.Drawing.Image)
        Me.OpOsnap8.Location = New System.Drawing.Point(159, 146)
        Me.OpOsnap8.Name = "OpOsnap8"
        Me.OpOsnap8.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap8.TabIndex = 57
        Me.OpOsnap8.UseVisualStyleBackColor = True
        '
        'OpOsnap7
        '
        Me.OpOsnap7.Image = CType(resources.GetObject("OpOsnap7.Image"), System.Drawing.Image)
        Me.OpOsnap7.Location = New System.Drawing.Point(108, 146)
        Me.OpOsnap7.Name = "OpOsnap7"
        Me.OpOsnap7.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap7.TabIndex = 56
        Me.OpOsnap7.UseVisualStyleBackColor = True
        '
        'OpOsnap6
        '
        Me.OpOsnap6.Image = CType(resources.GetObject("OpOsnap6.Image"), System.Drawing.Image)
        Me.OpOsnap6.Location = New System.Drawing.Point(55, 146)
        Me.OpOsnap6.Name = "OpOsnap6"
        Me.OpOsnap6.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap6.TabIndex = 55
        Me.OpOsnap6.UseVisualStyleBackColor = True
        '
        'OpOsnap5
        '
        Me.OpOsnap5.Image = CType(resources.GetObject("OpOsnap5.Image"), System.Drawing.Image)
        Me.OpOsnap5.Location = New System.Drawing.Point(3, 146)
        Me.OpOsnap5.Name = "OpOsnap5"
        Me.OpOsnap5.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap5.TabIndex = 54
        Me.OpOsnap5.UseVisualStyleBackColor = True
        '
        'OpOsnap4
        '
        Me.OpOsnap4.Image = CType(resources.GetObject("OpOsnap4.Image"), System.Drawing.Image)
        Me.OpOsnap4.Location = New System.Drawing.Point(159, 105)
        Me.OpOsnap4.Name = "OpOsnap4"
        Me.OpOsnap4.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap4.TabIndex = 53
        Me.OpOsnap4.UseVisualStyleBackColor = True
        '
        'OpOsnap3
        '
        Me.OpOsnap3.Image = CType(resources.GetObject("OpOsnap3.Image"), System.Drawing.Image)
        Me.OpOsnap3.Location = New System.Drawing.Point(108, 105)
        Me.OpOsnap3.Name = "OpOsnap3"
        Me.OpOsnap3.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap3.TabIndex = 52
        Me.OpOsnap3.UseVisualStyleBackColor = True
        '
        'OpOsnap2
        '
        Me.OpOsnap2.Image = CType(resources.GetObject("OpOsnap2.Image"), System.Drawing.Image)
        Me.OpOsnap2.Location = New System.Drawing.Point(55, 105)
        Me.OpOsnap2.Name = "OpOsnap2"
        Me.OpOsnap2.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap2.TabIndex = 51
        Me.OpOsnap2.UseVisualStyleBackColor = True
        '
        'OpOsnap1
        '
        Me.OpOsnap1.Image = CType(resources.GetObject("OpOsnap1.Image"), System.Drawing.Image)
        Me.OpOsnap1.Location = New System.Drawing.Point(3, 105)
        Me.OpOsnap1.Name = "OpOsnap1"
        Me.OpOsnap1.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap1.TabIndex = 50
        Me.OpOsnap1.UseVisualStyleBackColor = True
        '
        'BtnStrumPanDin
        '
        Me.BtnStrumPanDin.Image = CType(resources.GetObject("BtnStrumPanDin.Image"), System.Drawing.Image)
        Me.BtnStrumPanDin.Location = New System.Drawing.Point(139, 42)
        Me.BtnStrumPanDin.Name = "BtnStrumPanDin"
        Me.BtnStrumPanDin.Size = New System.Drawing.Size(65, 40)
        Me.BtnStrumPanDin.TabIndex = 18
        Me.BtnStrumPanDin.UseVisualStyleBackColor = True
        '
        'BtnStrumZoomFin
        '
        Me.BtnStrumZoomFin.Image = CType(resources.GetObject("BtnStrumZoomFin.Image"), System.Drawing.Image)
        Me.BtnStrumZoomFin.Location = New System.Drawing.Point(69, 42)
        Me.BtnStrumZoomFin.Name = "BtnStrumZoomFin"
        Me.BtnStrumZoomFin.Size = New System.Drawing.Size(65, 40)
        Me.BtnStrumZoomFin.TabIndex = 17
        Me.BtnStrumZoomFin.UseVisualStyleBackColor = True
        '
        'BtnStrumZoomLim
        '
        Me.BtnStrumZoomLim.Image = CType(resources.GetObject("BtnStrumZoomLim.Image"), System.Drawing.Image)
        Me.BtnStrumZoomLim.Location = New System.Drawing.Point(0, 42)
        Me.BtnStrumZoomLim.Name = "BtnStrumZoomLim"
        Me.BtnStrumZoomLim.Size = New System.Drawing.Size(65, 40)
        Me.BtnStrumZoomLim.TabIndex = 16
        Me.BtnStrumZoomLim.UseVisualStyleBackColor = True
        '
        'PopMenuSelez
        '
        Me.PopMenuSelez.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.PopMenuSelez.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfermaSelezioneToolStripMenuItem, Me.ToolStripMenuItem2, Me.AnnullaSelezioneToolStripMenuItem, Me.ToolStripMenuItem3, Me.InvertiSelezioneToolStripMenuItem, Me.SelezionaTuttoToolStripMenuItem, Me.ToolStripSeparator11, Me.SelezioneRapidaToolStripMenuItem, Me.ToolStripMenuItem7, Me.ProprietaToolStripMenuItem})
        Me.PopMenuSelez.Name = "PopMenuSelez"
        Me.PopMenuSelez.Size = New System.Drawing.Size(183, 184)
        '
        'ConfermaSelezioneToolStripMenuItem
        '
        Me.ConfermaSelezioneToolStripMenuItem.Image = CType(resources.GetObject("ConfermaSelezioneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ConfermaSelezioneToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ConfermaSelezioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ConfermaSelezioneToolStripMenuItem.Name = "ConfermaSelezioneToolStripMenuItem"
        Me.ConfermaSelezioneToolStripMenuItem.Size = New System.Drawing.Size(182, 26)
        Me.ConfermaSelezioneToolStripMenuItem.Text = "Conferma selezione"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(179, 6)
        '
        'AnnullaSelezioneToolStripMenuItem
        '
        Me.AnnullaSelezioneToolStripMenuItem.Name = "AnnullaSelezioneToolStripMenuItem"
        Me.AnnullaSelezioneToolStripMenuItem.Size = New System.Drawing.Size(182, 26)
        Me.AnnullaSelezioneToolStripMenuItem.Text = "Inverti selezione"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(179, 6)
        '
        'InvertiSelezioneToolStripMenuItem
        '
        Me.InvertiSelezioneToolStripMenuItem.Image = CType(resources.GetObject("InvertiSelezioneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InvertiSelezioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.InvertiSelezioneToolStripMenuItem.Name = "InvertiSelezioneToolStripMenuItem"
        Me.InvertiSelezioneToolStripMenuItem.Size = New System.Drawing.Size(182, 26)
        Me.InvertiSelezioneToolStripMenuItem.Text = "Annulla selezione"
        '
        'SelezionaTuttoToolStripMenuItem
        '
        Me.SelezionaTuttoToolStripMenuItem.Name = "SelezionaTuttoToolStripMenuItem"
        Me.SelezionaTuttoToolStripMenuItem.Size = New System.Drawing.Size(182, 26)
        Me.SelezionaTuttoToolStripMenuItem.Text = "Seleziona tutto"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(179, 6)
        '
        'SelezioneRapidaToolStripMenuItem
        '
        Me.SelezioneRapidaToolStripMenuItem.Image = CType(resources.GetObject("SelezioneRapidaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SelezioneRapidaToolStripMenuItem.Name = "SelezioneRapidaToolStripMenuItem"
        Me.SelezioneRapidaToolStripMenuItem.Size = New System.Drawing.Size(182, 26)
        Me.SelezioneRapidaToolStripMenuItem.Text = "Selezione rapida"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(179, 6)
        '
        'ProprietaToolStripMenuItem
        '
        Me.ProprietaToolStripMenuItem.Image = CType(resources.GetObject("ProprietaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ProprietaToolStripMenuItem.Name = "ProprietaToolStripMenuItem"
        Me.ProprietaToolStripMenuItem.Size = New System.Drawing.Size(182, 26)
        Me.ProprietaToolStripMenuItem.Text = "Proprietà"
        '
        'PopMenuContorni
        '
        Me.PopMenuContorni.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.PopMenuContorni.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LineaNeraContinuaToolStripMenuItem, Me.LineaRossaContinuaToolStripMenuItem, Me.LineaVerdeContinuaToolStripMenuItem, Me.LineaNeraTratteggiataToolStripMenuItem, Me.LineaRossaTratteggiataToolStripMenuItem, Me.LineaVerdeTratteggiataToolStripMenuItem, Me.LineaNeraPunteggiataToolStripMenuItem, Me.LineaRossaPunteggiataToolStripMenuItem, Me.LineaVerdePunteggiataToolStripMenuItem, Me.ToolStripSeparator12, Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem, Me.ToolStripSeparator13, Me.SequenzaPuntiToolStripMenuItem, Me.ToolStripSeparator16, Me.FineTracciamentoContornoToolStripMenuItem})
        Me.PopMenuContorni.Name = "PopMenuContorni"
        Me.PopMenuContorni.Size = New System.Drawing.Size(255, 334)
        '
        'LineaNeraContinuaToolStripMenuItem
        '
        Me.LineaNeraContinuaToolStripMenuItem.Image = CType(resources.GetObject("LineaNeraContinuaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaNeraContinuaToolStripMenuItem.Name = "LineaNeraContinuaToolStripMenuItem"
        Me.LineaNeraContinuaToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaNeraContinuaToolStripMenuItem.Text = "Linea Nera Continua (NC)"
        '
        'LineaRossaContinuaToolStripMenuItem
        '
        Me.LineaRossaContinuaToolStripMenuItem.Image = CType(resources.GetObject("LineaRossaContinuaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaRossaContinuaToolStripMenuItem.Name = "LineaRossaContinuaToolStripMenuItem"
        Me.LineaRossaContinuaToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaRossaContinuaToolStripMenuItem.Text = "Linea Rossa Continua (RC)"
        '
        'LineaVerdeContinuaToolStripMenuItem
        '
        Me.LineaVerdeContinuaToolStripMenuItem.Image = CType(resources.GetObject("LineaVerdeContinuaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaVerdeContinuaToolStripMenuItem.Name = "LineaVerdeContinuaToolStripMenuItem"
        Me.LineaVerdeContinuaToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaVerdeContinuaToolStripMenuItem.Text = "Linea Verde Continua (VC)"
        '
        'LineaNeraTratteggiataToolStripMenuItem
        '
        Me.LineaNeraTratteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaNeraTratteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaNeraTratteggiataToolStripMenuItem.Name = "LineaNeraTratteggiataToolStripMenuItem"
        Me.LineaNeraTratteggiataToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaNeraTratteggiataToolStripMenuItem.Text = "Linea Nera Tratteggiata (NT)"
        '
        'LineaRossaTratteggiataToolStripMenuItem
        '
        Me.LineaRossaTratteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaRossaTratteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaRossaTratteggiataToolStripMenuItem.Name = "LineaRossaTratteggiataToolStripMenuItem"
        Me.LineaRossaTratteggiataToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaRossaTratteggiataToolStripMenuItem.Text = "Linea Rossa Tratteggiata (RT)"
        '
        'LineaVerdeTratteggiataToolStripMenuItem
        '
        Me.LineaVerdeTratteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaVerdeTratteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaVerdeTratteggiataToolStripMenuItem.Name = "LineaVerdeTratteggiataToolStripMenuItem"
        Me.LineaVerdeTratteggiataToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaVerdeTratteggiataToolStripMenuItem.Text = "Linea Verde Tratteggiata (VT)"
        '
        'LineaNeraPunteggiataToolStripMenuItem
        '
        Me.LineaNeraPunteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaNeraPunteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaNeraPunteggiataToolStripMenuItem.Name = "LineaNeraPunteggiataToolStripMenuItem"
        Me.LineaNeraPunteggiataToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaNeraPunteggiataToolStripMenuItem.Text = "Linea Nera Punteggiata (NP)"
        '
        'LineaRossaPunteggiataToolStripMenuItem
        '
        Me.LineaRossaPunteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaRossaPunteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaRossaPunteggiataToolStripMenuItem.Name = "LineaRossaPunteggiataToolStripMenuItem"
        Me.LineaRossaPunteggiataToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaRossaPunteggiataToolStripMenuItem.Text = "Linea Rossa Punteggiata (RP)"
        '
        'LineaVerdePunteggiataToolStripMenuItem
        '
        Me.LineaVerdePunteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaVerdePunteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaVerdePunteggiataToolStripMenuItem.Name = "LineaVerdePunteggiataToolStripMenuItem"
        Me.LineaVerdePunteggiataToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.LineaVerdePunteggiataToolStripMenuItem.Text = "Linea Verde Punteggiata (VP)"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(251, 6)
        '
        'AnnullaUltimoPuntoSelezionatoToolStripMenuItem
        '
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Image = CType(resources.GetObject("AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Name = "AnnullaUltimoPuntoSelezionatoToolStripMenuItem"
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Text = "Annulla ultimo punto selezionato"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(251, 6)
        '
        'SequenzaPuntiToolStripMenuItem
        '
        Me.SequenzaPuntiToolStripMenuItem.Image = CType(resources.GetObject("SequenzaPuntiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SequenzaPuntiToolStripMenuItem.Name = "SequenzaPuntiToolStripMenuItem"
        Me.SequenzaPuntiToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.SequenzaPuntiToolStripMenuItem.Text = "Inserisci sequenza di punti"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(251, 6)
        '
        'FineTracciamentoContornoToolStripMenuItem
        '
        Me.FineTracciamentoContornoToolStripMenuItem.Image = CType(resources.GetObject("FineTracciamentoContornoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FineTracciamentoContornoToolStripMenuItem.Name = "FineTracciamentoContornoToolStripMenuItem"
        Me.FineTracciamentoContornoToolStripMenuItem.Size = New System.Drawing.Size(254, 26)
        Me.FineTracciamentoContornoToolStripMenuItem.Text = "Fine tracciamento contorno"
        '
        'TimerIntelliList
        '
        Me.TimerIntelliList.Enabled = True
        Me.TimerIntelliList.Interval = 500
        '
        'BarraStato
        '
        Me.BarraStato.AccessibleName = "BarraStato"
        Me.BarraStato.AutoSize = False
        Me.BarraStato.BackColor = System.Drawing.SystemColors.Control
        Me.BarraStato.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarraStato.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.BarraStato.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LblUniMis, Me.LblCoord, Me.LblElev, Me.LblOrto, Me.LblPolar, Me.LblOsnap, Me.lblSpessVideo, Me.lblOpParam, Me.ToolStripDropDownButtonBarre, Me.ProgBar, Me.WarningLabel})
        Me.BarraStato.Location = New System.Drawing.Point(0, 639)
        Me.BarraStato.Name = "BarraStato"
        Me.BarraStato.Size = New System.Drawing.Size(1249, 28)
        Me.BarraStato.TabIndex = 3
        '
        'LblUniMis
        '
        Me.LblUniMis.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LblUniMis.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LblUniMis.Name = "LblUniMis"
        Me.LblUniMis.Size = New System.Drawing.Size(38, 23)
        Me.LblUniMis.Text = "Metri"
        '
        'LblCoord
        '
        Me.LblCoord.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LblCoord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblCoord.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LblCoord.Name = "LblCoord"
        Me.LblCoord.Size = New System.Drawing.Size(143, 23)
        Me.LblCoord.Text = "9999999.0 ; 9999999.0"
        '
        'LblElev
        '
        Me.LblElev.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LblElev.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LblElev.Name = "LblElev"
        Me.LblElev.Size = New System.Drawing.Size(71, 23)
        Me.LblElev.Text = "Elev.=0.00"
        Me.LblElev.ToolTipText = "Imposta elevazione piano di lavoro:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ELEVAZIONE"
        '
        'LblOrto
        '
        Me.LblOrto.AutoSize = False
        Me.LblOrto.BackColor = System.Drawing.SystemColors.Control
        Me.LblOrto.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LblOrto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblOrto.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LblOrto.Name = "LblOrto"
        Me.LblOrto.Size = New System.Drawing.Size(65, 23)
        Me.LblOrto.Text = "Orto"
        Me.LblOrto.ToolTipText = "Attiva/Disattiva modalità Orto"
        '
        'LblPolar
        '
        Me.LblPolar.AutoSize = False
        Me.LblPolar.BackColor = System.Drawing.SystemColors.Control
        Me.LblPolar.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LblPolar.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LblPolar.Name = "LblPolar"
        Me.LblPolar.Size = New System.Drawing.Size(65, 23)
        Me.LblPolar.Text = "Polar"
        Me.LblPolar.ToolTipText = "Attiva/Disattiva puntamento polare"
        '
        'LblOsnap
        '
        Me.LblOsnap.AutoSize = False
        Me.LblOsnap.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.LblOsnap.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.LblOsnap.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblOsnap.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LblOsnap.Name = "LblOsnap"
        Me.LblOsnap.Size = New System.Drawing.Size(65, 23)
        Me.LblOsnap.Text = "Osnap"
        Me.LblOsnap.ToolTipText = "Attiva/Disattiva Snap ad oggetto"
        '
        'lblSpessVideo
        '
        Me.lblSpessVideo.AutoSize = False
        Me.lblSpessVideo.BackColor = System.Drawing.SystemColors.Control
        Me.lblSpessVideo.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblSpessVideo.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.lblSpessVideo.Name = "lblSpessVideo"
        Me.lblSpessVideo.Size = New System.Drawing.Size(65, 23)
        Me.lblSpessVideo.Text = "Spess"
        Me.lblSpessVideo.ToolTipText = "Attiva/Disattiva gli spessori a video"
        '
        'lblOpParam
        '
        Me.lblOpParam.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblOpParam.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.lblOpParam.Image = CType(resources.GetObject("lblOpParam.Image"), System.Drawing.Image)
        Me.lblOpParam.Name = "lblOpParam"
        Me.lblOpParam.Size = New System.Drawing.Size(108, 23)
        Me.lblOpParam.Text = "Parametratura"
        Me.lblOpParam.ToolTipText = "Attiva/Disattiva la visualizzazione della griglia di parametratura"
        '
        'ToolStripDropDownButtonBarre
        '
        Me.ToolStripDropDownButtonBarre.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripDropDownButtonBarre.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OsnapToolStripMenuItem, Me.CadDisToolStripMenuItem, Me.CadModifToolStripMenuItem, Me.TbMisToolStripMenuItem, Me.VisteToolStripMenuItem, Me.LayerToolStripMenuItem, Me.ZoomToolStripMenuItem, Me.PrincToolStripMenuItem, Me.GestioneProgettoToolStripMenuItem, Me.PuntiTopograficiToolStripMenuItem})
        Me.ToolStripDropDownButtonBarre.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.ToolStripDropDownButtonBarre.Image = CType(resources.GetObject("ToolStripDropDownButtonBarre.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonBarre.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonBarre.Name = "ToolStripDropDownButtonBarre"
        Me.ToolStripDropDownButtonBarre.Size = New System.Drawing.Size(124, 26)
        Me.ToolStripDropDownButtonBarre.Text = "Barre strumenti"
        Me.ToolStripDropDownButtonBarre.ToolTipText = "Imposta visualizzazione barre strumenti"
        '
        'OsnapToolStripMenuItem
        '
        Me.OsnapToolStripMenuItem.Name = "OsnapToolStripMenuItem"
        Me.OsnapToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.OsnapToolStripMenuItem.Text = "Snap ad oggetto"
        '
        'CadDisToolStripMenuItem
        '
        Me.CadDisToolStripMenuItem.Name = "CadDisToolStripMenuItem"
        Me.CadDisToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.CadDisToolStripMenuItem.Text = "CAD Disegno"
        '
        'CadModifToolStripMenuItem
        '
        Me.CadModifToolStripMenuItem.Name = "CadModifToolStripMenuItem"
        Me.CadModifToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.CadModifToolStripMenuItem.Text = "CAD Modifica"
        '
        'TbMisToolStripMenuItem
        '
        Me.TbMisToolStripMenuItem.Name = "TbMisToolStripMenuItem"
        Me.TbMisToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.TbMisToolStripMenuItem.Text = "Misure"
        '
        'VisteToolStripMenuItem
        '
        Me.VisteToolStripMenuItem.Name = "VisteToolStripMenuItem"
        Me.VisteToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.VisteToolStripMenuItem.Text = "Viste"
        '
        'LayerToolStripMenuItem
        '
        Me.LayerToolStripMenuItem.Name = "LayerToolStripMenuItem"
        Me.LayerToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.LayerToolStripMenuItem.Text = "Layer"
        '
        'ZoomToolStripMenuItem
        '
        Me.ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem"
        Me.ZoomToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.ZoomToolStripMenuItem.Text = "Zoom"
        '
        'PrincToolStripMenuItem
        '
        Me.PrincToolStripMenuItem.Name = "PrincToolStripMenuItem"
        Me.PrincToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.PrincToolStripMenuItem.Text = "Principale"
        '
        'GestioneProgettoToolStripMenuItem
        '
        Me.GestioneProgettoToolStripMenuItem.Name = "GestioneProgettoToolStripMenuItem"
        Me.GestioneProgettoToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.GestioneProgettoToolStripMenuItem.Text = "Gestione progetto"
        '
        'PuntiTopograficiToolStripMenuItem
        '
        Me.PuntiTopograficiToolStripMenuItem.Name = "PuntiTopograficiToolStripMenuItem"
        Me.PuntiTopograficiToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.PuntiTopograficiToolStripMenuItem.Text = "Punti topografici"
        '
        'ProgBar
        '
        Me.ProgBar.AutoSize = False
        Me.ProgBar.Maximum = 101
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(150, 22)
        '
        'WarningLabel
        '
        Me.WarningLabel.BackColor = System.Drawing.Color.LemonChiffon
        Me.WarningLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.WarningLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.WarningLabel.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.WarningLabel.ForeColor = System.Drawing.Color.Black
        Me.WarningLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Size = New System.Drawing.Size(332, 23)
        Me.WarningLabel.Spring = True
        Me.WarningLabel.Text = "LIBRETTI DA RICALCOLARE"
        '
        ' TimerAutosave
        '
        Me.TimerAutosave.Interval = 60000
        '
        ' RibbonOrbMenuItemNuovo
        '
        Me.RibbonOrbMenuItemNuovo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemNuovo.Image = CType(resources.GetObject("RibbonOrbMenuItemNuovo.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemNuovo.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemNuovo.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemNuovo.Name = "RibbonOrbMenuItemNuovo"
        Me.RibbonOrbMenuItemNuovo.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemNuovo.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemNuovo.Text = "Nuovo"
        ' 
        ' RibbonOrbMenuItemApri
        ' 
        Me.RibbonOrbMenuItemApri.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemApri.Image = CType(resources.GetObject("RibbonOrbMenuItemApri.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemApri.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemApri.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemApri.Name = "RibbonOrbMenuItemApri"
        Me.RibbonOrbMenuItemApri.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemApri.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemApri.Text = "Apri"
        ' 
        ' RibbonOrbMenuItemSalva
        ' 
        Me.RibbonOrbMenuItemSalva.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemSalva.Image = CType(resources.GetObject("RibbonOrbMenuItemSalva.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalva.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemSalva.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalva.Name = "RibbonOrbMenuItemSalva"
        Me.RibbonOrbMenuItemSalva.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemSalva.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalva.Text = "Salva"
        ' 
        ' RibbonOrbMenuItemSalvaNome
        ' 
        Me.RibbonOrbMenuItemSalvaNome.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemSalvaNome.Image = CType(resources.GetObject("RibbonOrbMenuItemSalvaNome.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaNome.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemSalvaNome.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaNome.Name = "RibbonOrbMenuItemSalvaNome"
        Me.RibbonOrbMenuItemSalvaNome.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemSalvaNome.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaNome.Text = "Salva con nome"
        ' 
        ' RibbonOrbMenuItemSalvaCopia
        ' 
        Me.RibbonOrbMenuItemSalvaCopia.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemSalvaCopia.Image = CType(resources.GetObject("RibbonOrbMenuItemSalvaCopia.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaCopia.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemSalvaCopia.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaCopia.Name = "RibbonOrbMenuItemSalvaCopia"
        Me.RibbonOrbMenuItemSalvaCopia.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemSalvaCopia.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaCopia.Text = "Salva copia con nome"
        ' 
        ' RibbonOrbMenuItemRecenti
        ' 
        Me.RibbonOrbMenuItemRecenti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemRecenti.Image = CType(resources.GetObject("RibbonOrbMenuItemRecenti.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemRecenti.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemRecenti.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemRecenti.Name = "RibbonOrbMenuItemRecenti"
        Me.RibbonOrbMenuItemRecenti.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemRecenti.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemRecenti.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbMenuItemRecenti.Text = "Lavori recenti"
        ' 
        ' RibbonOrbMenuItemImporta
        ' 
        Me.RibbonOrbMenuItemImporta.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonSeparator2)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImportaCubeA)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImportaRW5)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImportaGeoGis)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpTHP)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpDXF)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpEMP)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpASCII)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonMappaWWW)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpGIS)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpShape)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpCXF)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpPregeo)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpPtCloud)
        Me.RibbonOrbMenuItemImporta.Image = CType(resources.GetObject("RibbonOrbMenuItemImporta.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImporta.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemImporta.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImporta.Name = "RibbonOrbMenuItemImporta"
        Me.RibbonOrbMenuItemImporta.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemImporta.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImporta.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbMenuItemImporta.Text = "Importa"
        ' 
        ' RibbonSeparator2
        ' 
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        Me.RibbonSeparator2.Text = "Importa nel lavoro vari formati di file"
        ' 
        ' RibbonButtonImportaCubeA
        ' 
        Me.RibbonButtonImportaCubeA.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImportaCubeA.Image = CType(resources.GetObject("RibbonButtonImportaCubeA.Image"), System.Drawing.Image)
        Me.RibbonButtonImportaCubeA.LargeImage = CType(resources.GetObject("RibbonButtonImportaCubeA.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImportaCubeA.Name = "RibbonButtonImportaCubeA"
        Me.RibbonButtonImportaCubeA.SmallImage = CType(resources.GetObject("RibbonButtonImportaCubeA.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImportaCubeA.Text = "Importa Cube-a"
        ' 
        ' RibbonButtonImportaRW5
        ' 
        Me.RibbonButtonImportaRW5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImportaRW5.Image = CType(resources.GetObject("RibbonButtonImportaRW5.Image"), System.Drawing.Image)
        Me.RibbonButtonImportaRW5.LargeImage = CType(resources.GetObject("RibbonButtonImportaRW5.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImportaRW5.Name = "RibbonButtonImportaRW5"
        Me.RibbonButtonImportaRW5.SmallImage = CType(resources.GetObject("RibbonButtonImportaRW5.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImportaRW5.Text = "Importa RW5"
        ' 
        ' RibbonButtonImportaGeoGis
        ' 
        Me.RibbonButtonImportaGeoGis.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImportaGeoGis.Image = CType(resources.GetObject("RibbonButtonImportaGeoGis.Image"), System.Drawing.Image)
        Me.RibbonButtonImportaGeoGis.LargeImage = CType(resources.GetObject("RibbonButtonImportaGeoGis.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImportaGeoGis.Name = "RibbonButtonImportaGeoGis"
        Me.RibbonButtonImportaGeoGis.SmallImage = CType(resources.GetObject("RibbonButtonImportaGeoGis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImportaGeoGis.Text = "Importa GeoGis"
        ' 
        ' RibbonButtonImpTHP
        ' 
        Me.RibbonButtonImpTHP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpTHP.Image = CType(resources.GetObject("RibbonButtonImpTHP.Image"), System.Drawing.Image)
        Me.RibbonButtonImpTHP.LargeImage = CType(resources.GetObject("RibbonButtonImpTHP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpTHP.Name = "RibbonButtonImpTHP"
        Me.RibbonButtonImpTHP.SmallImage = CType(resources.GetObject("RibbonButtonImpTHP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpTHP.Text = "File di Thopos (THP)"
        ' 
        ' RibbonButtonImpDXF
        ' 
        Me.RibbonButtonImpDXF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpDXF.Image = CType(resources.GetObject("RibbonButtonImpDXF.Image"), System.Drawing.Image)
        Me.RibbonButtonImpDXF.LargeImage = CType(resources.GetObject("RibbonButtonImpDXF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpDXF.Name = "RibbonButtonImpDXF"
        Me.RibbonButtonImpDXF.SmallImage = CType(resources.GetObject("RibbonButtonImpDXF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpDXF.Text = "File DXF/DWG"
        ' 
        ' RibbonButtonImpEMP
        ' 
        Me.RibbonButtonImpEMP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpEMP.Image = CType(resources.GetObject("RibbonButtonImpEMP.Image"), System.Drawing.Image)
        Me.RibbonButtonImpEMP.LargeImage = CType(resources.GetObject("RibbonButtonImpEMP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpEMP.Name = "RibbonButtonImpEMP"
        Me.RibbonButtonImpEMP.SmallImage = CType(resources.GetObject("RibbonButtonImpEMP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpEMP.Text = "Estratto digitale EMP"
        ' 
        ' RibbonButtonImpASCII
        ' 
        Me.RibbonButtonImpASCII.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpASCII.Image = CType(resources.GetObject("RibbonButtonImpASCII.Image"), System.Drawing.Image)
        Me.RibbonButtonImpASCII.LargeImage = CType(resources.GetObject("RibbonButtonImpASCII.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpASCII.Name = "RibbonButtonImpASCII"
        Me.RibbonButtonImpASCII.SmallImage = CType(resources.GetObject("RibbonButtonImpASCII.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpASCII.Text = "File ASCII generico"
        ' 
        ' RibbonButtonMappaWWW
        ' 
        Me.RibbonButtonMappaWWW.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMappaWWW.Image = CType(resources.GetObject("RibbonButtonMappaWWW.Image"), System.Drawing.Image)
        Me.RibbonButtonMappaWWW.LargeImage = CType(resources.GetObject("RibbonButtonMappaWWW.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMappaWWW.Name = "RibbonButtonMappaWWW"
        Me.RibbonButtonMappaWWW.SmallImage = CType(resources.GetObject("RibbonButtonMappaWWW.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMappaWWW.Text = "Mappa da Internet"
        ' 
        ' RibbonButtonImpGIS
        ' 
        Me.RibbonButtonImpGIS.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpGIS.Image = CType(resources.GetObject("RibbonButtonImpGIS.Image"), System.Drawing.Image)
        Me.RibbonButtonImpGIS.LargeImage = CType(resources.GetObject("RibbonButtonImpGIS.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpGIS.Name = "RibbonButtonImpGIS"
        Me.RibbonButtonImpGIS.SmallImage = CType(resources.GetObject("RibbonButtonImpGIS.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpGIS.Text = "File raster GIS georeferenziato (ecw, geotiff, ...)"
        ' 
        ' RibbonButtonImpShape
        ' 
        Me.RibbonButtonImpShape.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpShape.Image = CType(resources.GetObject("RibbonButtonImpShape.Image"), System.Drawing.Image)
        Me.RibbonButtonImpShape.LargeImage = CType(resources.GetObject("RibbonButtonImpShape.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpShape.Name = "RibbonButtonImpShape"
        Me.RibbonButtonImpShape.SmallImage = CType(resources.GetObject("RibbonButtonImpShape.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpShape.Text = "File ESRI Shape (shp)"
        ' 
        ' RibbonButtonImpCXF
        ' 
        Me.RibbonButtonImpCXF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpCXF.Image = CType(resources.GetObject("RibbonButtonImpCXF.Image"), System.Drawing.Image)
        Me.RibbonButtonImpCXF.LargeImage = CType(resources.GetObject("RibbonButtonImpCXF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpCXF.Name = "RibbonButtonImpCXF"
        Me.RibbonButtonImpCXF.SmallImage = CType(resources.GetObject("RibbonButtonImpCXF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpCXF.Text = "File CXF (mappa catastale)"
        ' 
        ' RibbonButtonImpPregeo
        ' 
        Me.RibbonButtonImpPregeo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpPregeo.DropDownItems.Add(Me.RibbonButtonLibrettoElaborato)
        Me.RibbonButtonImpPregeo.DropDownItems.Add(Me.RibbonButtonFileDat_1)
        Me.RibbonButtonImpPregeo.Image = CType(resources.GetObject("RibbonButtonImpPregeo.Image"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo.LargeImage = CType(resources.GetObject("RibbonButtonImpPregeo.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo.Name = "RibbonButtonImpPregeo"
        Me.RibbonButtonImpPregeo.SmallImage = CType(resources.GetObject("RibbonButtonImpPregeo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonImpPregeo.Text = "Lavoro Pregeo"
        ' 
        ' RibbonButtonLibrettoElaborato
        ' 
        Me.RibbonButtonLibrettoElaborato.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLibrettoElaborato.Image = CType(resources.GetObject("RibbonButtonLibrettoElaborato.Image"), System.Drawing.Image)
        Me.RibbonButtonLibrettoElaborato.LargeImage = CType(resources.GetObject("RibbonButtonLibrettoElaborato.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLibrettoElaborato.Name = "RibbonButtonLibrettoElaborato"
        Me.RibbonButtonLibrettoElaborato.SmallImage = CType(resources.GetObject("RibbonButtonLibrettoElaborato.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLibrettoElaborato.Text = "Libretto elaborato"
        ' 
        ' RibbonButtonFileDat_1
        ' 
        Me.RibbonButtonFileDat_1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFileDat_1.Image = CType(resources.GetObject("RibbonButtonFileDat_1.Image"), System.Drawing.Image)
        Me.RibbonButtonFileDat_1.LargeImage = CType(resources.GetObject("RibbonButtonFileDat_1.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFileDat_1.Name = "RibbonButtonFileDat_1"
        Me.RibbonButtonFileDat_1.SmallImage = CType(resources.GetObject("RibbonButtonFileDat_1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFileDat_1.Text = "Importa file DAT"
        ' 
        ' RibbonButtonImpPtCloud
        ' 
        Me.RibbonButtonImpPtCloud.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpPtCloud.Image = CType(resources.GetObject("RibbonButtonImpPtCloud.Image"), System.Drawing.Image)
        Me.RibbonButtonImpPtCloud.LargeImage = CType(resources.GetObject("RibbonButtonImpPtCloud.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImpPtCloud.Name = "RibbonButtonImpPtCloud"
        Me.RibbonButtonImpPtCloud.SmallImage = CType(resources.GetObject("RibbonButtonImpPtCloud.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpPtCloud.Text = "Nuvola di punti"
        ' 
        ' RibbonOrbMenuItemEsporta
        ' 
        Me.RibbonOrbMenuItemEsporta.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonSeparator3)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpCube)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpRW5)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpGeoGis)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpDXF)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpASCII)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpBMP)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpGoogle)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpShape)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpPregeo)
        Me.RibbonOrbMenuItemEsporta.Image = CType(resources.GetObject("RibbonOrbMenuItemEsporta.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemEsporta.LargeImage = CType(resources.GetObject("RibbonOrbMenuItemEsporta.LargeImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemEsporta.Name = "RibbonOrbMenuItemEsporta"
        Me.RibbonOrbMenuItemEsporta.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemEsporta.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemEsporta.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbMenuItemEsporta.Text = "Esporta"
        ' 
        ' RibbonSeparator3
        ' 
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        Me.RibbonSeparator3.Text = "Esporta il lavoro in vari formati"
        ' 
        ' RibbonButtonExpCube
        ' 
        Me.RibbonButtonExpCube.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpCube.Image = CType(resources.GetObject("RibbonButtonExpCube.Image"), System.Drawing.Image)
        Me.RibbonButtonExpCube.LargeImage = CType(resources.GetObject("RibbonButtonExpCube.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpCube.Name = "RibbonButtonExpCube"
        Me.RibbonButtonExpCube.SmallImage = CType(resources.GetObject("RibbonButtonExpCube.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpCube.Text = "Esporta in Cube-a"
        ' 
        ' RibbonButtonExpRW5
        ' 
        Me.RibbonButtonExpRW5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpRW5.Image = CType(resources.GetObject("RibbonButtonExpRW5.Image"), System.Drawing.Image)
        Me.RibbonButtonExpRW5.LargeImage = CType(resources.GetObject("RibbonButtonExpRW5.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpRW5.Name = "RibbonButtonExpRW5"
        Me.RibbonButtonExpRW5.SmallImage = CType(resources.GetObject("RibbonButtonExpRW5.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpRW5.Text = "Esporta in RW5"
        ' 
        ' RibbonButtonExpGeoGis
        ' 
        Me.RibbonButtonExpGeoGis.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpGeoGis.Image = CType(resources.GetObject("RibbonButtonExpGeoGis.Image"), System.Drawing.Image)
        Me.RibbonButtonExpGeoGis.LargeImage = CType(resources.GetObject("RibbonButtonExpGeoGis.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpGeoGis.Name = "RibbonButtonExpGeoGis"
        Me.RibbonButtonExpGeoGis.SmallImage = CType(resources.GetObject("RibbonButtonExpGeoGis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpGeoGis.Text = "Esporta in GeoGis"
        ' 
        ' RibbonButtonExpDXF
        ' 
        Me.RibbonButtonExpDXF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpDXF.Image = CType(resources.GetObject("RibbonButtonExpDXF.Image"), System.Drawing.Image)
        Me.RibbonButtonExpDXF.LargeImage = CType(resources.GetObject("RibbonButtonExpDXF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpDXF.Name = "RibbonButtonExpDXF"
        Me.RibbonButtonExpDXF.SmallImage = CType(resources.GetObject("RibbonButtonExpDXF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpDXF.Text = "File DXF/DWG"
        ' 
        ' RibbonButtonExpASCII
        ' 
        Me.RibbonButtonExpASCII.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpASCII.Image = CType(resources.GetObject("RibbonButtonExpASCII.Image"), System.Drawing.Image)
        Me.RibbonButtonExpASCII.LargeImage = CType(resources.GetObject("RibbonButtonExpASCII.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpASCII.Name = "RibbonButtonExpASCII"
        Me.RibbonButtonExpASCII.SmallImage = CType(resources.GetObject("RibbonButtonExpASCII.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpASCII.Text = "Esporta punti su file ASCII"
        ' 
        ' RibbonButtonExpBMP
        ' 
        Me.RibbonButtonExpBMP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpBMP.Image = CType(resources.GetObject("RibbonButtonExpBMP.Image"), System.Drawing.Image)
        Me.RibbonButtonExpBMP.LargeImage = CType(resources.GetObject("RibbonButtonExpBMP.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExpBMP.Name = "RibbonButtonExpBMP"
    End Sub

#End Region

End Class

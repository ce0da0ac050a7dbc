<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_splash
  Inherits System.Windows.Forms.Form

  'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Richiesto da Progettazione Windows Form
  Private components As System.ComponentModel.IContainer

  'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
  'Può essere modificata in Progettazione Windows Form.  
  'Non modificarla nell'editor del codice.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lbl_ver = New System.Windows.Forms.Label()
    Me.lbl_by = New System.Windows.Forms.Label()
    Me.lbl_rev = New System.Windows.Forms.Label()
    Me.pnlMgrModules = New System.Windows.Forms.Panel()
    Me.lbl_P_L2 = New System.Windows.Forms.Label()
    Me.lbl_P_L1 = New System.Windows.Forms.Label()
    Me.pbModF = New System.Windows.Forms.PictureBox()
    Me.pbModM = New System.Windows.Forms.PictureBox()
    Me.pbModT = New System.Windows.Forms.PictureBox()
    Me.pbModP = New System.Windows.Forms.PictureBox()
    Me.lblDaysLeft = New System.Windows.Forms.Label()
    Me.lblSpecialVersion = New System.Windows.Forms.Label()
    Me.pnlMgrModules.SuspendLayout()
    CType(Me.pbModF, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pbModM, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pbModT, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pbModP, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lbl_ver
    '
    Me.lbl_ver.BackColor = System.Drawing.Color.Transparent
    Me.lbl_ver.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_ver.ForeColor = System.Drawing.Color.DimGray
    Me.lbl_ver.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lbl_ver.Location = New System.Drawing.Point(328, 8)
    Me.lbl_ver.Name = "lbl_ver"
    Me.lbl_ver.Size = New System.Drawing.Size(257, 18)
    Me.lbl_ver.TabIndex = 2
    Me.lbl_ver.Text = "Versione {0}"
    Me.lbl_ver.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'lbl_by
    '
    Me.lbl_by.BackColor = System.Drawing.Color.Transparent
    Me.lbl_by.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_by.ForeColor = System.Drawing.Color.White
    Me.lbl_by.Location = New System.Drawing.Point(95, 359)
    Me.lbl_by.Name = "lbl_by"
    Me.lbl_by.Size = New System.Drawing.Size(91, 15)
    Me.lbl_by.TabIndex = 3
    Me.lbl_by.Text = "2017-2022"
    Me.lbl_by.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lbl_rev
    '
    Me.lbl_rev.AutoSize = True
    Me.lbl_rev.BackColor = System.Drawing.Color.Transparent
    Me.lbl_rev.ForeColor = System.Drawing.SystemColors.ControlLightLight
    Me.lbl_rev.Location = New System.Drawing.Point(520, 81)
    Me.lbl_rev.Name = "lbl_rev"
    Me.lbl_rev.Size = New System.Drawing.Size(65, 13)
    Me.lbl_rev.TabIndex = 5
    Me.lbl_rev.Text = "( Rev. 001 )"
    Me.lbl_rev.Visible = False
    '
    'pnlMgrModules
    '
    Me.pnlMgrModules.BackColor = System.Drawing.Color.Transparent
    Me.pnlMgrModules.Controls.Add(Me.lbl_P_L2)
    Me.pnlMgrModules.Controls.Add(Me.lbl_P_L1)
    Me.pnlMgrModules.Controls.Add(Me.pbModF)
    Me.pnlMgrModules.Controls.Add(Me.pbModM)
    Me.pnlMgrModules.Controls.Add(Me.pbModT)
    Me.pnlMgrModules.Controls.Add(Me.pbModP)
    Me.pnlMgrModules.Location = New System.Drawing.Point(35, 180)
    Me.pnlMgrModules.Name = "pnlMgrModules"
    Me.pnlMgrModules.Size = New System.Drawing.Size(520, 112)
    Me.pnlMgrModules.TabIndex = 6
    '
    'lbl_P_L2
    '
    Me.lbl_P_L2.AutoSize = True
    Me.lbl_P_L2.BackColor = System.Drawing.Color.Transparent
    Me.lbl_P_L2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_P_L2.ForeColor = System.Drawing.Color.Blue
    Me.lbl_P_L2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lbl_P_L2.Location = New System.Drawing.Point(88, 96)
    Me.lbl_P_L2.Name = "lbl_P_L2"
    Me.lbl_P_L2.Size = New System.Drawing.Size(20, 13)
    Me.lbl_P_L2.TabIndex = 2
    Me.lbl_P_L2.Text = "L2"
    Me.lbl_P_L2.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'lbl_P_L1
    '
    Me.lbl_P_L1.AutoSize = True
    Me.lbl_P_L1.BackColor = System.Drawing.Color.Transparent
    Me.lbl_P_L1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_P_L1.ForeColor = System.Drawing.Color.Blue
    Me.lbl_P_L1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lbl_P_L1.Location = New System.Drawing.Point(4, 96)
    Me.lbl_P_L1.Name = "lbl_P_L1"
    Me.lbl_P_L1.Size = New System.Drawing.Size(20, 13)
    Me.lbl_P_L1.TabIndex = 2
    Me.lbl_P_L1.Text = "L1"
    Me.lbl_P_L1.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'pbModF
    '
    Me.pbModF.Image = Global.CubeOffice.My.Resources.Resources.mod_f_off
    Me.pbModF.Location = New System.Drawing.Point(412, 4)
    Me.pbModF.Name = "pbModF"
    Me.pbModF.Size = New System.Drawing.Size(106, 106)
    Me.pbModF.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.pbModF.TabIndex = 0
    Me.pbModF.TabStop = False
    '
    'pbModM
    '
    Me.pbModM.Image = Global.CubeOffice.My.Resources.Resources.mod_m_off
    Me.pbModM.Location = New System.Drawing.Point(276, 4)
    Me.pbModM.Name = "pbModM"
    Me.pbModM.Size = New System.Drawing.Size(106, 106)
    Me.pbModM.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.pbModM.TabIndex = 0
    Me.pbModM.TabStop = False
    '
    'pbModT
    '
    Me.pbModT.Image = Global.CubeOffice.My.Resources.Resources.mod_t_off
    Me.pbModT.Location = New System.Drawing.Point(140, 4)
    Me.pbModT.Name = "pbModT"
    Me.pbModT.Size = New System.Drawing.Size(106, 106)
    Me.pbModT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.pbModT.TabIndex = 0
    Me.pbModT.TabStop = False
    '
    'pbModP
    '
    Me.pbModP.Image = Global.CubeOffice.My.Resources.Resources.mod_p_off
    Me.pbModP.Location = New System.Drawing.Point(4, 4)
    Me.pbModP.Name = "pbModP"
    Me.pbModP.Size = New System.Drawing.Size(106, 106)
    Me.pbModP.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.pbModP.TabIndex = 0
    Me.pbModP.TabStop = False
    '
    'lblDaysLeft
    '
    Me.lblDaysLeft.BackColor = System.Drawing.Color.Transparent
    Me.lblDaysLeft.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDaysLeft.ForeColor = System.Drawing.Color.DimGray
    Me.lblDaysLeft.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lblDaysLeft.Location = New System.Drawing.Point(4, 324)
    Me.lblDaysLeft.Name = "lblDaysLeft"
    Me.lblDaysLeft.Size = New System.Drawing.Size(580, 18)
    Me.lblDaysLeft.TabIndex = 2
    Me.lblDaysLeft.Text = "Versione a tempo: %d giorni rimanenti"
    Me.lblDaysLeft.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'lblSpecialVersion
    '
    Me.lblSpecialVersion.AutoSize = True
    Me.lblSpecialVersion.BackColor = System.Drawing.Color.Transparent
    Me.lblSpecialVersion.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSpecialVersion.ForeColor = System.Drawing.Color.DimGray
    Me.lblSpecialVersion.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblSpecialVersion.Location = New System.Drawing.Point(4, 8)
    Me.lblSpecialVersion.Name = "lblSpecialVersion"
    Me.lblSpecialVersion.Size = New System.Drawing.Size(26, 14)
    Me.lblSpecialVersion.TabIndex = 2
    Me.lblSpecialVersion.Text = "{0}"
    Me.lblSpecialVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'frm_splash
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSize = True
    Me.BackColor = System.Drawing.SystemColors.Window
    Me.BackgroundImage = Global.CubeOffice.My.Resources.Resources.Cube_manager
    Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
    Me.ClientSize = New System.Drawing.Size(591, 400)
    Me.ControlBox = False
    Me.Controls.Add(Me.pnlMgrModules)
    Me.Controls.Add(Me.lbl_rev)
    Me.Controls.Add(Me.lbl_by)
    Me.Controls.Add(Me.lblDaysLeft)
    Me.Controls.Add(Me.lblSpecialVersion)
    Me.Controls.Add(Me.lbl_ver)
    Me.DoubleBuffered = True
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ForeColor = System.Drawing.SystemColors.WindowText
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frm_splash"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.pnlMgrModules.ResumeLayout(False)
    Me.pnlMgrModules.PerformLayout()
    CType(Me.pbModF, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pbModM, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pbModT, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pbModP, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lbl_ver As System.Windows.Forms.Label
  Friend WithEvents lbl_by As System.Windows.Forms.Label
  Friend WithEvents lbl_rev As System.Windows.Forms.Label
  Friend WithEvents pnlMgrModules As System.Windows.Forms.Panel
  Friend WithEvents pbModP As System.Windows.Forms.PictureBox
  Friend WithEvents pbModF As System.Windows.Forms.PictureBox
  Friend WithEvents pbModM As System.Windows.Forms.PictureBox
  Friend WithEvents pbModT As System.Windows.Forms.PictureBox
  Friend WithEvents lblDaysLeft As System.Windows.Forms.Label
  Friend WithEvents lbl_P_L2 As System.Windows.Forms.Label
  Friend WithEvents lbl_P_L1 As System.Windows.Forms.Label
  Friend WithEvents lblSpecialVersion As System.Windows.Forms.Label
End Class

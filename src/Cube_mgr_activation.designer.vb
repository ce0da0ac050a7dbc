<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cube_mgr_activation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cube_mgr_activation))
        Me.lblSerialNumber = New System.Windows.Forms.Label()
        Me.tbSerialNumber = New System.Windows.Forms.TextBox()
        Me.tbPCode = New System.Windows.Forms.TextBox()
        Me.lblPCode = New System.Windows.Forms.Label()
        Me.tbACode = New System.Windows.Forms.TextBox()
        Me.lblACode = New System.Windows.Forms.Label()
        Me.rbIHaveAPCode = New System.Windows.Forms.RadioButton()
        Me.rbIHaveAnACode = New System.Windows.Forms.RadioButton()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbLicenseeData = New System.Windows.Forms.GroupBox()
        Me.tbUserPhone = New System.Windows.Forms.TextBox()
        Me.lblUserPhone = New System.Windows.Forms.Label()
        Me.tbUserEmail = New System.Windows.Forms.TextBox()
        Me.lblUserEmail = New System.Windows.Forms.Label()
        Me.tbLicenseeAddress = New System.Windows.Forms.TextBox()
        Me.lblUserAddress = New System.Windows.Forms.Label()
        Me.tbUserCountry = New System.Windows.Forms.TextBox()
        Me.lblUserCountry = New System.Windows.Forms.Label()
        Me.tbLicenseeCity = New System.Windows.Forms.TextBox()
        Me.lblUserCity = New System.Windows.Forms.Label()
        Me.tbLicenseeName = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblInternetRequired = New System.Windows.Forms.Label()
        Me.lblMandatoryField = New System.Windows.Forms.Label()
        Me.btnCopySN = New System.Windows.Forms.Button()
        Me.btnPastePC = New System.Windows.Forms.Button()
        Me.btnPasteACode = New System.Windows.Forms.Button()
        Me.gbLicenseeData.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSerialNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblSerialNumber.Location = New System.Drawing.Point(542, 12)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.Size = New System.Drawing.Size(372, 20)
        Me.lblSerialNumber.TabIndex = 0
        Me.lblSerialNumber.Text = "NUMERO DI SERIE"
        Me.lblSerialNumber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbSerialNumber
        '
        Me.tbSerialNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbSerialNumber.BackColor = System.Drawing.SystemColors.Info
        Me.tbSerialNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbSerialNumber.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSerialNumber.Location = New System.Drawing.Point(542, 36)
        Me.tbSerialNumber.Name = "tbSerialNumber"
        Me.tbSerialNumber.ReadOnly = True
        Me.tbSerialNumber.Size = New System.Drawing.Size(372, 27)
        Me.tbSerialNumber.TabIndex = 1
        Me.tbSerialNumber.Text = "12345-12345-12345-12345"
        Me.tbSerialNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbSerialNumber.WordWrap = False
        '
        'tbPCode
        '
        Me.tbPCode.BackColor = System.Drawing.SystemColors.Window
        Me.tbPCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbPCode.Font = New System.Drawing.Font("Courier New", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPCode.Location = New System.Drawing.Point(192, 108)
        Me.tbPCode.MaxLength = 34
        Me.tbPCode.Name = "tbPCode"
        Me.tbPCode.Size = New System.Drawing.Size(392, 28)
        Me.tbPCode.TabIndex = 5
        Me.tbPCode.Text = "SCM aaa bbb ccc ddd eee"
        Me.tbPCode.WordWrap = False
        '
        'lblPCode
        '
        Me.lblPCode.AutoSize = True
        Me.lblPCode.Location = New System.Drawing.Point(192, 88)
        Me.lblPCode.Name = "lblPCode"
        Me.lblPCode.Size = New System.Drawing.Size(153, 14)
        Me.lblPCode.TabIndex = 4
        Me.lblPCode.Text = "Inserire il codice d'acquisto"
        Me.lblPCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbACode
        '
        Me.tbACode.BackColor = System.Drawing.SystemColors.Window
        Me.tbACode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbACode.Font = New System.Drawing.Font("Courier New", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbACode.Location = New System.Drawing.Point(196, 210)
        Me.tbACode.Name = "tbACode"
        Me.tbACode.Size = New System.Drawing.Size(536, 28)
        Me.tbACode.TabIndex = 9
        Me.tbACode.Text = "aaaa-bbbb-cccc-dddd-eeee-ffff-gggg"
        Me.tbACode.WordWrap = False
        '
        'lblACode
        '
        Me.lblACode.AutoSize = True
        Me.lblACode.Location = New System.Drawing.Point(196, 186)
        Me.lblACode.Name = "lblACode"
        Me.lblACode.Size = New System.Drawing.Size(166, 14)
        Me.lblACode.TabIndex = 8
        Me.lblACode.Text = "Inserire il codice d'attivazione"
        Me.lblACode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbIHaveAPCode
        '
        Me.rbIHaveAPCode.AutoSize = True
        Me.rbIHaveAPCode.Checked = True
        Me.rbIHaveAPCode.Location = New System.Drawing.Point(164, 56)
        Me.rbIHaveAPCode.Name = "rbIHaveAPCode"
        Me.rbIHaveAPCode.Size = New System.Drawing.Size(225, 18)
        Me.rbIHaveAPCode.TabIndex = 3
        Me.rbIHaveAPCode.TabStop = True
        Me.rbIHaveAPCode.Text = "Dispongo di un codice d'acquisto (1)"
        Me.rbIHaveAPCode.UseVisualStyleBackColor = True
        '
        'rbIHaveAnACode
        '
        Me.rbIHaveAnACode.AutoSize = True
        Me.rbIHaveAnACode.Location = New System.Drawing.Point(164, 154)
        Me.rbIHaveAnACode.Name = "rbIHaveAnACode"
        Me.rbIHaveAnACode.Size = New System.Drawing.Size(217, 18)
        Me.rbIHaveAnACode.TabIndex = 7
        Me.rbIHaveAnACode.Text = "Dispongo di un codice d'attivazione"
        Me.rbIHaveAnACode.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.Location = New System.Drawing.Point(139, 575)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(607, 34)
        Me.btnOk.TabIndex = 14
        Me.btnOk.Text = "%s"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(-96, 563)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1158, 1)
        Me.Label1.TabIndex = 8
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(750, 575)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(160, 34)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Annulla"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gbLicenseeData
        '
        Me.gbLicenseeData.Controls.Add(Me.tbUserPhone)
        Me.gbLicenseeData.Controls.Add(Me.lblUserPhone)
        Me.gbLicenseeData.Controls.Add(Me.tbUserEmail)
        Me.gbLicenseeData.Controls.Add(Me.lblUserEmail)
        Me.gbLicenseeData.Controls.Add(Me.tbLicenseeAddress)
        Me.gbLicenseeData.Controls.Add(Me.lblUserAddress)
        Me.gbLicenseeData.Controls.Add(Me.tbUserCountry)
        Me.gbLicenseeData.Controls.Add(Me.lblUserCountry)
        Me.gbLicenseeData.Controls.Add(Me.tbLicenseeCity)
        Me.gbLicenseeData.Controls.Add(Me.lblUserCity)
        Me.gbLicenseeData.Controls.Add(Me.tbLicenseeName)
        Me.gbLicenseeData.Controls.Add(Me.lblUserName)
        Me.gbLicenseeData.Location = New System.Drawing.Point(156, 260)
        Me.gbLicenseeData.Name = "gbLicenseeData"
        Me.gbLicenseeData.Size = New System.Drawing.Size(728, 268)
        Me.gbLicenseeData.TabIndex = 11
        Me.gbLicenseeData.TabStop = False
        Me.gbLicenseeData.Text = "Dati del licenziatario"
        '
        'tbUserPhone
        '
        Me.tbUserPhone.Location = New System.Drawing.Point(444, 224)
        Me.tbUserPhone.Name = "tbUserPhone"
        Me.tbUserPhone.Size = New System.Drawing.Size(248, 22)
        Me.tbUserPhone.TabIndex = 11
        '
        'lblUserPhone
        '
        Me.lblUserPhone.AutoSize = True
        Me.lblUserPhone.Location = New System.Drawing.Point(444, 201)
        Me.lblUserPhone.Name = "lblUserPhone"
        Me.lblUserPhone.Size = New System.Drawing.Size(56, 14)
        Me.lblUserPhone.TabIndex = 10
        Me.lblUserPhone.Text = "Telefono"
        '
        'tbUserEmail
        '
        Me.tbUserEmail.Location = New System.Drawing.Point(32, 224)
        Me.tbUserEmail.Name = "tbUserEmail"
        Me.tbUserEmail.Size = New System.Drawing.Size(404, 22)
        Me.tbUserEmail.TabIndex = 9
        '
        'lblUserEmail
        '
        Me.lblUserEmail.AutoSize = True
        Me.lblUserEmail.Location = New System.Drawing.Point(32, 201)
        Me.lblUserEmail.Name = "lblUserEmail"
        Me.lblUserEmail.Size = New System.Drawing.Size(59, 14)
        Me.lblUserEmail.TabIndex = 8
        Me.lblUserEmail.Text = "E-mail (2)"
        '
        'tbLicenseeAddress
        '
        Me.tbLicenseeAddress.Location = New System.Drawing.Point(32, 120)
        Me.tbLicenseeAddress.Name = "tbLicenseeAddress"
        Me.tbLicenseeAddress.Size = New System.Drawing.Size(660, 22)
        Me.tbLicenseeAddress.TabIndex = 5
        '
        'lblUserAddress
        '
        Me.lblUserAddress.AutoSize = True
        Me.lblUserAddress.Location = New System.Drawing.Point(32, 97)
        Me.lblUserAddress.Name = "lblUserAddress"
        Me.lblUserAddress.Size = New System.Drawing.Size(50, 14)
        Me.lblUserAddress.TabIndex = 4
        Me.lblUserAddress.Text = "Indirizzo"
        '
        'tbUserCountry
        '
        Me.tbUserCountry.Location = New System.Drawing.Point(32, 172)
        Me.tbUserCountry.Name = "tbUserCountry"
        Me.tbUserCountry.Size = New System.Drawing.Size(336, 22)
        Me.tbUserCountry.TabIndex = 7
        '
        'lblUserCountry
        '
        Me.lblUserCountry.AutoSize = True
        Me.lblUserCountry.Location = New System.Drawing.Point(32, 149)
        Me.lblUserCountry.Name = "lblUserCountry"
        Me.lblUserCountry.Size = New System.Drawing.Size(70, 14)
        Me.lblUserCountry.TabIndex = 6
        Me.lblUserCountry.Text = "Nazione (2)"
        '
        'tbLicenseeCity
        '
        Me.tbLicenseeCity.Location = New System.Drawing.Point(376, 68)
        Me.tbLicenseeCity.Name = "tbLicenseeCity"
        Me.tbLicenseeCity.Size = New System.Drawing.Size(316, 22)
        Me.tbLicenseeCity.TabIndex = 3
        '
        'lblUserCity
        '
        Me.lblUserCity.AutoSize = True
        Me.lblUserCity.Location = New System.Drawing.Point(376, 44)
        Me.lblUserCity.Name = "lblUserCity"
        Me.lblUserCity.Size = New System.Drawing.Size(53, 14)
        Me.lblUserCity.TabIndex = 2
        Me.lblUserCity.Text = "Città (2)"
        '
        'tbLicenseeName
        '
        Me.tbLicenseeName.Location = New System.Drawing.Point(32, 68)
        Me.tbLicenseeName.Name = "tbLicenseeName"
        Me.tbLicenseeName.Size = New System.Drawing.Size(335, 22)
        Me.tbLicenseeName.TabIndex = 1
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(32, 44)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(171, 14)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = "Società/Nome e cognome (2)"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = My.Resources.Resources.Cube_mgr_vert_small
        Me.PictureBox1.Location = New System.Drawing.Point(-8, -12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(136, 642)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(-118, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1158, 1)
        Me.Label3.TabIndex = 12
        '
        'lblInternetRequired
        '
        Me.lblInternetRequired.AutoSize = True
        Me.lblInternetRequired.Location = New System.Drawing.Point(156, 538)
        Me.lblInternetRequired.Name = "lblInternetRequired"
        Me.lblInternetRequired.Size = New System.Drawing.Size(203, 14)
        Me.lblInternetRequired.TabIndex = 12
        Me.lblInternetRequired.Text = "(1) Connettività Internet necessaria"
        Me.lblInternetRequired.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInternetRequired.UseMnemonic = False
        '
        'lblMandatoryField
        '
        Me.lblMandatoryField.AutoSize = True
        Me.lblMandatoryField.Location = New System.Drawing.Point(560, 538)
        Me.lblMandatoryField.Name = "lblMandatoryField"
        Me.lblMandatoryField.Size = New System.Drawing.Size(121, 14)
        Me.lblMandatoryField.TabIndex = 13
        Me.lblMandatoryField.Text = "(2) Dato obbligatorio"
        Me.lblMandatoryField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMandatoryField.UseMnemonic = False
        '
        'btnCopySN
        '
        Me.btnCopySN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopySN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopySN.Location = New System.Drawing.Point(831, 64)
        Me.btnCopySN.Name = "btnCopySN"
        Me.btnCopySN.Size = New System.Drawing.Size(84, 24)
        Me.btnCopySN.TabIndex = 2
        Me.btnCopySN.Text = "Copy"
        Me.btnCopySN.UseVisualStyleBackColor = True
        '
        'btnPastePC
        '
        Me.btnPastePC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPastePC.Location = New System.Drawing.Point(588, 110)
        Me.btnPastePC.Name = "btnPastePC"
        Me.btnPastePC.Size = New System.Drawing.Size(84, 24)
        Me.btnPastePC.TabIndex = 6
        Me.btnPastePC.Text = "Paste"
        Me.btnPastePC.UseVisualStyleBackColor = True
        '
        'btnPasteACode
        '
        Me.btnPasteACode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPasteACode.Location = New System.Drawing.Point(736, 212)
        Me.btnPasteACode.Name = "btnPasteACode"
        Me.btnPasteACode.Size = New System.Drawing.Size(84, 24)
        Me.btnPasteACode.TabIndex = 10
        Me.btnPasteACode.Text = "Paste"
        Me.btnPasteACode.UseVisualStyleBackColor = True
        '
        'Cube_mgr_activation
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(921, 620)
        Me.Controls.Add(Me.btnPasteACode)
        Me.Controls.Add(Me.btnPastePC)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.gbLicenseeData)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCopySN)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.rbIHaveAnACode)
        Me.Controls.Add(Me.rbIHaveAPCode)
        Me.Controls.Add(Me.tbACode)
        Me.Controls.Add(Me.lblMandatoryField)
        Me.Controls.Add(Me.lblInternetRequired)
        Me.Controls.Add(Me.lblACode)
        Me.Controls.Add(Me.tbPCode)
        Me.Controls.Add(Me.lblPCode)
        Me.Controls.Add(Me.tbSerialNumber)
        Me.Controls.Add(Me.lblSerialNumber)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Cube_mgr_activation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Obsato Cube-manager - Attivazione"
        Me.gbLicenseeData.ResumeLayout(False)
        Me.gbLicenseeData.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents tbSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents tbPCode As System.Windows.Forms.TextBox
    Friend WithEvents lblPCode As System.Windows.Forms.Label
    Friend WithEvents tbACode As System.Windows.Forms.TextBox
    Friend WithEvents lblACode As System.Windows.Forms.Label
    Friend WithEvents rbIHaveAPCode As System.Windows.Forms.RadioButton
    Friend WithEvents rbIHaveAnACode As System.Windows.Forms.RadioButton
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbLicenseeData As System.Windows.Forms.GroupBox
    Friend WithEvents tbUserPhone As System.Windows.Forms.TextBox
    Friend WithEvents lblUserPhone As System.Windows.Forms.Label
    Friend WithEvents tbUserEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblUserEmail As System.Windows.Forms.Label
    Friend WithEvents tbLicenseeAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblUserAddress As System.Windows.Forms.Label
    Friend WithEvents tbLicenseeCity As System.Windows.Forms.TextBox
    Friend WithEvents lblUserCity As System.Windows.Forms.Label
    Friend WithEvents tbLicenseeName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents tbUserCountry As System.Windows.Forms.TextBox
    Friend WithEvents lblUserCountry As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblInternetRequired As System.Windows.Forms.Label
    Friend WithEvents lblMandatoryField As System.Windows.Forms.Label
    Friend WithEvents btnCopySN As System.Windows.Forms.Button
    Friend WithEvents btnPastePC As System.Windows.Forms.Button
    Friend WithEvents btnPasteACode As System.Windows.Forms.Button
End Class

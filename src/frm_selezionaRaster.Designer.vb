<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_selezionaRaster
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
    'Non modificarla attraverso l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_selezionaRaster))
        Me.DataGridViewRaster = New System.Windows.Forms.DataGridView()
        Me.ColumnCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColonnaStazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaHstazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.ProgBar = New System.Windows.Forms.ProgressBar()
        Me.BtnInterrompi = New System.Windows.Forms.Button()
        CType(Me.DataGridViewRaster, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewRaster
        '
        Me.DataGridViewRaster.AllowUserToAddRows = False
        Me.DataGridViewRaster.AllowUserToDeleteRows = False
        Me.DataGridViewRaster.AllowUserToResizeRows = False
        Me.DataGridViewRaster.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewRaster.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewRaster.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewRaster.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnCheck, Me.ColonnaStazione, Me.ColonnaHstazione})
        Me.DataGridViewRaster.Location = New System.Drawing.Point(8, 32)
        Me.DataGridViewRaster.Name = "DataGridViewRaster"
        Me.DataGridViewRaster.RowHeadersVisible = False
        Me.DataGridViewRaster.Size = New System.Drawing.Size(664, 268)
        Me.DataGridViewRaster.TabIndex = 217
        '
        'ColumnCheck
        '
        Me.ColumnCheck.HeaderText = ""
        Me.ColumnCheck.Name = "ColumnCheck"
        Me.ColumnCheck.Width = 20
        '
        'ColonnaStazione
        '
        Me.ColonnaStazione.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaStazione.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColonnaStazione.FillWeight = 80.0!
        Me.ColonnaStazione.HeaderText = "Raster"
        Me.ColonnaStazione.Name = "ColonnaStazione"
        Me.ColonnaStazione.ReadOnly = True
        '
        'ColonnaHstazione
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaHstazione.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColonnaHstazione.HeaderText = "Georeferenziato (sì/no)"
        Me.ColonnaHstazione.Name = "ColonnaHstazione"
        Me.ColonnaHstazione.ReadOnly = True
        Me.ColonnaHstazione.Width = 150
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(8, 12)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(66, 14)
        Me.lbl_istruz.TabIndex = 216
        Me.lbl_istruz.Text = "Lista raster"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAnnulla.Location = New System.Drawing.Point(522, 336)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 215
        Me.btnAnnulla.Text = "Annulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAvanti.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(364, 336)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 214
        Me.btnAvanti.Text = "Rototrasla"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'ProgBar
        '
        Me.ProgBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgBar.Location = New System.Drawing.Point(8, 309)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(664, 21)
        Me.ProgBar.TabIndex = 218
        Me.ProgBar.Visible = False
        '
        'BtnInterrompi
        '
        Me.BtnInterrompi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnInterrompi.Image = CType(resources.GetObject("BtnInterrompi.Image"), System.Drawing.Image)
        Me.BtnInterrompi.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnInterrompi.Location = New System.Drawing.Point(8, 336)
        Me.BtnInterrompi.Name = "BtnInterrompi"
        Me.BtnInterrompi.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.BtnInterrompi.Size = New System.Drawing.Size(150, 40)
        Me.BtnInterrompi.TabIndex = 219
        Me.BtnInterrompi.Text = "Interrompi"
        Me.BtnInterrompi.UseVisualStyleBackColor = True
        Me.BtnInterrompi.Visible = False
        '
        'frm_selezionaRaster
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(681, 385)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnInterrompi)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.DataGridViewRaster)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_selezionaRaster"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona raster"
        CType(Me.DataGridViewRaster, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewRaster As System.Windows.Forms.DataGridView
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents ProgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents BtnInterrompi As System.Windows.Forms.Button
    Friend WithEvents ColumnCheck As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColonnaStazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaHstazione As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

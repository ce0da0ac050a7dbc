Imports AppShared
Imports CubeOfficeAppCore
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

    'Form sovrascrive il metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' With disposing False this runs from the finalizer, so the components are left alone;
            ' components is also Nothing while no designer component has been created.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_CAD3D))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PicCAD3D = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.BarraProsp = New System.Windows.Forms.TrackBar()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tb_vista3d = New System.Windows.Forms.ToolStrip()
        Me.btnOrbita3D = New System.Windows.Forms.ToolStripButton()
        Me.btnPanDinamico3D = New System.Windows.Forms.ToolStripButton()
        Me.btnSelezione3D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGrid3D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBordo3D = New System.Windows.Forms.ToolStripButton()
        Me.btnOmbreBordo3D = New System.Windows.Forms.ToolStripButton()
        Me.btnOmbre3D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnViste3D = New System.Windows.Forms.ToolStripDropDownButton()
        Me.AltoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BassoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SinistraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FronteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RetroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SOAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SEAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NEAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NOAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PicCAD3D, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarraProsp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tb_vista3d.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(0, 0)
        Me.Panel1.TabIndex = 6
        '
        'PicCAD3D
        '
        Me.PicCAD3D.BackColor = System.Drawing.Color.Black
        Me.PicCAD3D.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicCAD3D.Location = New System.Drawing.Point(35, 26)
        Me.PicCAD3D.Name = "PicCAD3D"
        Me.PicCAD3D.Size = New System.Drawing.Size(762, 421)
        Me.PicCAD3D.TabIndex = 2
        Me.PicCAD3D.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 768.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PicCAD3D, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tb_vista3d, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(800, 450)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox2, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.BarraProsp, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 26)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(26, 421)
        Me.TableLayoutPanel2.TabIndex = 7
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.ErrorImage = Nothing
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.InitialImage = Nothing
        Me.PictureBox2.Location = New System.Drawing.Point(3, 404)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 14)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 8
        Me.PictureBox2.TabStop = False
        '
        'BarraProsp
        '
        Me.BarraProsp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BarraProsp.AutoSize = False
        Me.BarraProsp.BackColor = System.Drawing.SystemColors.Window
        Me.BarraProsp.LargeChange = 10
        Me.BarraProsp.Location = New System.Drawing.Point(3, 25)
        Me.BarraProsp.Maximum = 400
        Me.BarraProsp.Minimum = 100
        Me.BarraProsp.Name = "BarraProsp"
        Me.BarraProsp.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.BarraProsp.Size = New System.Drawing.Size(20, 373)
        Me.BarraProsp.SmallChange = 2
        Me.BarraProsp.TabIndex = 5
        Me.BarraProsp.TickStyle = System.Windows.Forms.TickStyle.None
        Me.BarraProsp.Value = 400
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(20, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'tb_vista3d
        '
        Me.tb_vista3d.AutoSize = False
        Me.tb_vista3d.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tb_vista3d.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOrbita3D, Me.btnPanDinamico3D, Me.btnSelezione3D, Me.ToolStripSeparator8, Me.btnGrid3D, Me.ToolStripSeparator9, Me.btnBordo3D, Me.btnOmbreBordo3D, Me.btnOmbre3D, Me.ToolStripSeparator10, Me.BtnViste3D})
        Me.tb_vista3d.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.tb_vista3d.Location = New System.Drawing.Point(32, 0)
        Me.tb_vista3d.Name = "tb_vista3d"
        Me.tb_vista3d.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.tb_vista3d.Size = New System.Drawing.Size(768, 23)
        Me.tb_vista3d.TabIndex = 8
        Me.tb_vista3d.Text = "ToolStrip1"
        '
        'btnOrbita3D
        '
        Me.btnOrbita3D.CheckOnClick = True
        Me.btnOrbita3D.Image = CType(resources.GetObject("btnOrbita3D.Image"), System.Drawing.Image)
        Me.btnOrbita3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOrbita3D.Name = "btnOrbita3D"
        Me.btnOrbita3D.Size = New System.Drawing.Size(60, 20)
        Me.btnOrbita3D.Text = "Orbita"
        Me.btnOrbita3D.ToolTipText = "Attiva Orbita 3D" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Con tasto sinistro del mouse)"
        '
        'btnPanDinamico3D
        '
        Me.btnPanDinamico3D.CheckOnClick = True
        Me.btnPanDinamico3D.Image = CType(resources.GetObject("btnPanDinamico3D.Image"), System.Drawing.Image)
        Me.btnPanDinamico3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPanDinamico3D.Name = "btnPanDinamico3D"
        Me.btnPanDinamico3D.Size = New System.Drawing.Size(47, 20)
        Me.btnPanDinamico3D.Text = "Pan"
        Me.btnPanDinamico3D.ToolTipText = "Attiva il PAN dinamico della vista" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Il PAN si attiva anche con il tasto centrale del mouse)"
        '
        'btnSelezione3D
        '
        Me.btnSelezione3D.Checked = True
        Me.btnSelezione3D.CheckOnClick = True
        Me.btnSelezione3D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btnSelezione3D.Image = CType(resources.GetObject("btnSelezione3D.Image"), System.Drawing.Image)
        Me.btnSelezione3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSelezione3D.Name = "btnSelezione3D"
        Me.btnSelezione3D.Size = New System.Drawing.Size(56, 20)
        Me.btnSelezione3D.Text = "Selez."
        Me.btnSelezione3D.ToolTipText = "Attiva la selezione delle entità e dei punti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nella vista 3D"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 23)
        '
        'btnGrid3D
        '
        Me.btnGrid3D.Checked = True
        Me.btnGrid3D.CheckOnClick = True
        Me.btnGrid3D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btnGrid3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGrid3D.Image = CType(resources.GetObject("btnGrid3D.Image"), System.Drawing.Image)
        Me.btnGrid3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGrid3D.Name = "btnGrid3D"
        Me.btnGrid3D.Size = New System.Drawing.Size(23, 20)
        Me.btnGrid3D.Text = "ToolStripButton1"
        Me.btnGrid3D.ToolTipText = "Attiva o disattiva la visualizzazione" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "della griglia quadrata sottostan" & _
    "te"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 23)
        '
        'btnBordo3D
        '
        Me.btnBordo3D.Checked = True
        Me.btnBordo3D.CheckOnClick = True
        Me.btnBordo3D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btnBordo3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBordo3D.Image = CType(resources.GetObject("btnBordo3D.Image"), System.Drawing.Image)
        Me.btnBordo3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBordo3D.Name = "btnBordo3D"
        Me.btnBordo3D.Size = New System.Drawing.Size(23, 20)
        Me.btnBordo3D.Text = "ToolStripButton5"
        Me.btnBordo3D.ToolTipText = "Vista Wireframe (facce con contorni)"
        '
        'btnOmbreBordo3D
        '
        Me.btnOmbreBordo3D.CheckOnClick = True
        Me.btnOmbreBordo3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOmbreBordo3D.Image = CType(resources.GetObject("btnOmbreBordo3D.Image"), System.Drawing.Image)
        Me.btnOmbreBordo3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOmbreBordo3D.Name = "btnOmbreBordo3D"
        Me.btnOmbreBordo3D.Size = New System.Drawing.Size(23, 20)
        Me.btnOmbreBordo3D.Text = "ToolStripButton6"
        Me.btnOmbreBordo3D.ToolTipText = "Vista ombreggiata con contorni"
        '
        'btnOmbre3D
        '
        Me.btnOmbre3D.CheckOnClick = True
        Me.btnOmbre3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOmbre3D.Image = CType(resources.GetObject("btnOmbre3D.Image"), System.Drawing.Image)
        Me.btnOmbre3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOmbre3D.Name = "btnOmbre3D"
        Me.btnOmbre3D.Size = New System.Drawing.Size(23, 20)
        Me.btnOmbre3D.Text = "ToolStripButton7"
        Me.btnOmbre3D.ToolTipText = "Vista ombreggiata senza contorni"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 23)
        '
        'BtnViste3D
        '
        Me.BtnViste3D.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AltoToolStripMenuItem, Me.BassoToolStripMenuItem, Me.DestraToolStripMenuItem, Me.SinistraToolStripMenuItem, Me.FronteToolStripMenuItem, Me.RetroToolStripMenuItem, Me.SOAssonometricoToolStripMenuItem, Me.SEAssonometricoToolStripMenuItem, Me.NEAssonometricoToolStripMenuItem, Me.NOAssonometricoToolStripMenuItem})
        Me.BtnViste3D.Image = CType(resources.GetObject("BtnViste3D.Image"), System.Drawing.Image)
        Me.BtnViste3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnViste3D.Name = "BtnViste3D"
        Me.BtnViste3D.Size = New System.Drawing.Size(78, 20)
        Me.BtnViste3D.Text = "Viste 3D"
        Me.BtnViste3D.ToolTipText = "Viste 3D preimpostate"
        '
        'AltoToolStripMenuItem
        '
        Me.AltoToolStripMenuItem.Image = CType(resources.GetObject("AltoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AltoToolStripMenuItem.Name = "AltoToolStripMenuItem"
        Me.AltoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.AltoToolStripMenuItem.Text = "Alto"
        '
        'BassoToolStripMenuItem
        '
        Me.BassoToolStripMenuItem.Image = CType(resources.GetObject("BassoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BassoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BassoToolStripMenuItem.Name = "BassoToolStripMenuItem"
        Me.BassoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.BassoToolStripMenuItem.Text = "Basso"
        '
        'DestraToolStripMenuItem
        '
        Me.DestraToolStripMenuItem.Image = CType(resources.GetObject("DestraToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DestraToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DestraToolStripMenuItem.Name = "DestraToolStripMenuItem"
        Me.DestraToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.DestraToolStripMenuItem.Text = "Destra"
        '
        'SinistraToolStripMenuItem
        '
        Me.SinistraToolStripMenuItem.Image = CType(resources.GetObject("SinistraToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SinistraToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SinistraToolStripMenuItem.Name = "SinistraToolStripMenuItem"
        Me.SinistraToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.SinistraToolStripMenuItem.Text = "Sinistra"
        '
        'FronteToolStripMenuItem
        '
        Me.FronteToolStripMenuItem.Image = CType(resources.GetObject("FronteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FronteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FronteToolStripMenuItem.Name = "FronteToolStripMenuItem"
        Me.FronteToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.FronteToolStripMenuItem.Text = "Fronte"
        '
        'RetroToolStripMenuItem
        '
        Me.RetroToolStripMenuItem.Image = CType(resources.GetObject("RetroToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RetroToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RetroToolStripMenuItem.Name = "RetroToolStripMenuItem"
        Me.RetroToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.RetroToolStripMenuItem.Text = "Retro"
        '
        'SOAssonometricoToolStripMenuItem
        '
        Me.SOAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("SOAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SOAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SOAssonometricoToolStripMenuItem.Name = "SOAssonometricoToolStripMenuItem"
        Me.SOAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.SOAssonometricoToolStripMenuItem.Text = "SO Assonometrico"
        '
        'SEAssonometricoToolStripMenuItem
        '
        Me.SEAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("SEAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SEAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SEAssonometricoToolStripMenuItem.Name = "SEAssonometricoToolStripMenuItem"
        Me.SEAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.SEAssonometricoToolStripMenuItem.Text = "SE Assonometrico"
        '
        'NEAssonometricoToolStripMenuItem
        '
        Me.NEAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("NEAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NEAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NEAssonometricoToolStripMenuItem.Name = "NEAssonometricoToolStripMenuItem"
        Me.NEAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.NEAssonometricoToolStripMenuItem.Text = "NE Assonometrico"
        '
        'NOAssonometricoToolStripMenuItem
        '
        Me.NOAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("NOAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NOAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NOAssonometricoToolStripMenuItem.Name = "NOAssonometricoToolStripMenuItem"
        Me.NOAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.NOAssonometricoToolStripMenuItem.Text = "NO Assonometrico"
        '
        'frm_CAD3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_CAD3D"
        Me.Text = "frm_CAD3D"
        CType(Me.PicCAD3D, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarraProsp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tb_vista3d.ResumeLayout(False)
        Me.tb_vista3d.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Sits in the top-left cell above the slider column; it auto-sizes from a 0 by 0 start, so the
    ''' height of the top row comes from the toolbar beside it.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The slider runs from 100 to 400 and starts at 400, its maximum.
    ''' </summary>
    Private WithEvents BarraProsp As System.Windows.Forms.TrackBar
    ''' <summary>
    ''' This fills the lower right cell beside the slider column, below the toolbar.
    ''' </summary>
    Friend WithEvents PicCAD3D As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Column 0 holds the corner panel and the slider column, column 1 holds the toolbar and the 3D
    ''' picture; the fixed widths of 32 and 768 pixels add up to the 800-pixel client width.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' Three rows stacked top to bottom: an icon in an auto-height row, the slider in the 50
    ''' percent row that takes the remaining height, and an icon in a fixed 20-pixel row.
    ''' </summary>
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' Both icons load their images from the form's resources and centre them; anchored top, left
    ''' and right, they stretch with the width of the column.
    ''' </summary>
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Flow layout with AutoSize off keeps the strip at a fixed height of 23 pixels inside its
    ''' cell, and its grip is hidden.
    ''' </summary>
    Friend WithEvents tb_vista3d As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Each mode button flips its own check state on click, so nothing here keeps only one mode
    ''' checked; selection starts checked.
    ''' </summary>
    Friend WithEvents btnOrbita3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPanDinamico3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSelezione3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Starts checked and shows only its image, so its Text is never displayed.
    ''' </summary>
    Friend WithEvents btnGrid3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The three display buttons each toggle their own check state; wireframe starts checked.
    ''' </summary>
    Friend WithEvents btnBordo3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOmbreBordo3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOmbre3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Drop-down holding ten preset view items; each item turns image scaling off, so its icon
    ''' shows at its stored size within a 191 by 38 item.
    ''' </summary>
    Friend WithEvents BtnViste3D As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AltoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BassoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SinistraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FronteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SOAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SEAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NEAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NOAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region " Windows Form Designer generated code "
    Dim rito As rito
    Dim fCAD As CubeOfficeAppCore.ThpCAD

    Public GBuffers As CubeOfficeAppCore.GraphicBuffers3D
    Public R2S3D As CubeOfficeAppCore.CalcR2S3D

#End Region

    ''' <summary>
    ''' As a Boolean field it starts False until code sets it.
    ''' </summary>
    Dim mAllowClose As Boolean


    Public mOnUserAction As CAD3DUserActionEvent
    Dim RegenPending As Boolean

    Friend WZCenterX As Double
    Friend WZCenterY As Double
    Friend MouseStop As Boolean


End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Calcolo7Parametri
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Calcolo7Parametri))
        Me.lbl_istruz_noti = New System.Windows.Forms.Label()
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.DataGridViewPunti = New System.Windows.Forms.DataGridView()
        Me.ColumnCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColonnaStazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaHstazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quota = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dQuota = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grb_origineGeografiche = New System.Windows.Forms.GroupBox()
        Me.rdb_Verto = New System.Windows.Forms.RadioButton()
        Me.rdb_GGA = New System.Windows.Forms.RadioButton()
        Me.btnSelFileGeografiche = New System.Windows.Forms.Button()
        Me.rdb_Sessagesimali = New System.Windows.Forms.RadioButton()
        Me.rdb_Sessadec = New System.Windows.Forms.RadioButton()
        Me.txt_filedaRototraslare = New System.Windows.Forms.TextBox()
        Me.btn_confermaPuntiRoto = New System.Windows.Forms.Button()
        Me.grb_origineNoti = New System.Windows.Forms.GroupBox()
        Me.btnSelFileCartesiane = New System.Windows.Forms.Button()
        Me.txt_filenoti = New System.Windows.Forms.TextBox()
        Me.btn_confermaPuntiNoti = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pcb_inversioneEstNord = New System.Windows.Forms.PictureBox()
        Me.pcb_inversioneLatLon = New System.Windows.Forms.PictureBox()
        Me.btnMemoGeografiche = New System.Windows.Forms.Button()
        Me.btnMemoCartesiane = New System.Windows.Forms.Button()
        Me.btn_impostaFalseOrigine = New System.Windows.Forms.Button()
        Me.btn_Helmert = New System.Windows.Forms.Button()
        Me.btn_Molodensky = New System.Windows.Forms.Button()
        Me.btn_creaSistema = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.Pnl_Prop = New System.Windows.Forms.Panel()
        Me.txt_info = New System.Windows.Forms.TextBox()
        Me.lbl_ellissoide = New System.Windows.Forms.Label()
        Me.cmb_ellissoide = New System.Windows.Forms.ComboBox()
        Me.txt_Ry = New System.Windows.Forms.TextBox()
        Me.txt_rectGrid = New System.Windows.Forms.TextBox()
        Me.txt_LatPnord = New System.Windows.Forms.TextBox()
        Me.txt_ModuloDeformazione = New System.Windows.Forms.TextBox()
        Me.txt_FalsoNord = New System.Windows.Forms.TextBox()
        Me.txt_lonOrigine = New System.Windows.Forms.TextBox()
        Me.ComboBoxTrasformazione = New System.Windows.Forms.ComboBox()
        Me.txt_Ty = New System.Windows.Forms.TextBox()
        Me.txt_Tx = New System.Windows.Forms.TextBox()
        Me.lbl_Ty = New System.Windows.Forms.Label()
        Me.lbl_Tx = New System.Windows.Forms.Label()
        Me.list_Meridiano = New System.Windows.Forms.ComboBox()
        Me.lbl_Meridiano = New System.Windows.Forms.Label()
        Me.lbl_RectGrid = New System.Windows.Forms.Label()
        Me.lbl_Tz = New System.Windows.Forms.Label()
        Me.lbl_FattoreScala = New System.Windows.Forms.Label()
        Me.txt_FattoreScala = New System.Windows.Forms.TextBox()
        Me.lbl_Azimuth = New System.Windows.Forms.Label()
        Me.lbl_LatPsud = New System.Windows.Forms.Label()
        Me.txt_Rz = New System.Windows.Forms.TextBox()
        Me.LabelTrasformazione = New System.Windows.Forms.Label()
        Me.lbl_Ry = New System.Windows.Forms.Label()
        Me.lbl_Rx = New System.Windows.Forms.Label()
        Me.lbl_FalsoNord = New System.Windows.Forms.Label()
        Me.lbl_Rz = New System.Windows.Forms.Label()
        Me.txt_Azimuth = New System.Windows.Forms.TextBox()
        Me.txt_LatPsud = New System.Windows.Forms.TextBox()
        Me.lbl_moduloDeformazione = New System.Windows.Forms.Label()
        Me.txt_Tz = New System.Windows.Forms.TextBox()
        Me.txt_FalsoEst = New System.Windows.Forms.TextBox()
        Me.lbl_LatOrigine = New System.Windows.Forms.Label()
        Me.lbl_FalsoEst = New System.Windows.Forms.Label()
        Me.txt_LatOrigine = New System.Windows.Forms.TextBox()
        Me.lbl_LonOrigine = New System.Windows.Forms.Label()
        Me.lbl_LatPnord = New System.Windows.Forms.Label()
        Me.txt_Rx = New System.Windows.Forms.TextBox()
        Me.lbl_Proiezione = New System.Windows.Forms.Label()
        Me.pnl_Separatore = New System.Windows.Forms.Panel()
        Me.btn_annullafile = New System.Windows.Forms.Button()
        Me.op_sep9 = New System.Windows.Forms.RadioButton()
        Me.btn_file = New System.Windows.Forms.Button()
        Me.txt_sep = New System.Windows.Forms.TextBox()
        Me.op_sep7 = New System.Windows.Forms.RadioButton()
        Me.op_sep6 = New System.Windows.Forms.RadioButton()
        Me.op_sep5 = New System.Windows.Forms.RadioButton()
        Me.op_sep4 = New System.Windows.Forms.RadioButton()
        Me.op_sep3 = New System.Windows.Forms.RadioButton()
        Me.op_sep2 = New System.Windows.Forms.RadioButton()
        Me.op_sep1 = New System.Windows.Forms.RadioButton()
        Me.lbl_separatore = New System.Windows.Forms.Label()
        Me.pnl_comandi = New System.Windows.Forms.Panel()
        Me.btn_predef = New System.Windows.Forms.Button()
        Me.pnl_alto = New System.Windows.Forms.Panel()
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grb_origineGeografiche.SuspendLayout()
        Me.grb_origineNoti.SuspendLayout()
        CType(Me.pcb_inversioneEstNord, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pcb_inversioneLatLon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pnl_Prop.SuspendLayout()
        Me.pnl_Separatore.SuspendLayout()
        Me.pnl_comandi.SuspendLayout()
        Me.pnl_alto.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_istruz_noti
        '
        Me.lbl_istruz_noti.AutoSize = True
        Me.lbl_istruz_noti.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz_noti.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbl_istruz_noti.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz_noti.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz_noti.Location = New System.Drawing.Point(476, 8)
        Me.lbl_istruz_noti.Name = "lbl_istruz_noti"
        Me.lbl_istruz_noti.Size = New System.Drawing.Size(148, 15)
        Me.lbl_istruz_noti.TabIndex = 214
        Me.lbl_istruz_noti.Text = "Coordinate cartesiane"
        Me.lbl_istruz_noti.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(101, 8)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(157, 15)
        Me.lbl_istruz.TabIndex = 213
        Me.lbl_istruz.Text = "Coordinate geografiche"
        Me.lbl_istruz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DataGridViewPunti
        '
        Me.DataGridViewPunti.AllowUserToAddRows = False
        Me.DataGridViewPunti.AllowUserToDeleteRows = False
        Me.DataGridViewPunti.AllowUserToResizeRows = False
        Me.DataGridViewPunti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewPunti.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewPunti.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewPunti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPunti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnCheck, Me.ColonnaStazione, Me.ColonnaHstazione, Me.Column6, Me.Column1, Me.Column2, Me.Column3, Me.Quota, Me.Column4, Me.Column5, Me.dQuota})
        Me.DataGridViewPunti.Location = New System.Drawing.Point(0, 30)
        Me.DataGridViewPunti.Name = "DataGridViewPunti"
        Me.DataGridViewPunti.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewPunti.RowHeadersVisible = False
        Me.DataGridViewPunti.Size = New System.Drawing.Size(971, 167)
        Me.DataGridViewPunti.TabIndex = 230
        '
        'ColumnCheck
        '
        Me.ColumnCheck.FillWeight = 20.0!
        Me.ColumnCheck.HeaderText = ""
        Me.ColumnCheck.Name = "ColumnCheck"
        Me.ColumnCheck.Width = 20
        '
        'ColonnaStazione
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaStazione.DefaultCellStyle = DataGridViewCellStyle17
        Me.ColonnaStazione.FillWeight = 80.0!
        Me.ColonnaStazione.HeaderText = "Nome punto"
        Me.ColonnaStazione.Name = "ColonnaStazione"
        Me.ColonnaStazione.ReadOnly = True
        Me.ColonnaStazione.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaHstazione
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaHstazione.DefaultCellStyle = DataGridViewCellStyle18
        Me.ColonnaHstazione.HeaderText = "Latitudine"
        Me.ColonnaHstazione.Name = "ColonnaHstazione"
        Me.ColonnaHstazione.ReadOnly = True
        Me.ColonnaHstazione.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column6
        '
        Me.Column6.HeaderText = "Longitudine"
        Me.Column6.Name = "Column6"
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column1
        '
        Me.Column1.HeaderText = "Altitudine"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        Me.Column2.HeaderText = "Est"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.HeaderText = "Nord"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Quota
        '
        Me.Quota.HeaderText = "Quota"
        Me.Quota.Name = "Quota"
        '
        'Column4
        '
        Me.Column4.HeaderText = "dEst"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 80
        '
        'Column5
        '
        Me.Column5.HeaderText = "dNord"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 80
        '
        'dQuota
        '
        Me.dQuota.HeaderText = "dQuota"
        Me.dQuota.Name = "dQuota"
        Me.dQuota.Width = 80
        '
        'grb_origineGeografiche
        '
        Me.grb_origineGeografiche.Controls.Add(Me.rdb_Verto)
        Me.grb_origineGeografiche.Controls.Add(Me.rdb_GGA)
        Me.grb_origineGeografiche.Controls.Add(Me.btnSelFileGeografiche)
        Me.grb_origineGeografiche.Controls.Add(Me.rdb_Sessagesimali)
        Me.grb_origineGeografiche.Controls.Add(Me.rdb_Sessadec)
        Me.grb_origineGeografiche.Controls.Add(Me.txt_filedaRototraslare)
        Me.grb_origineGeografiche.Controls.Add(Me.btn_confermaPuntiRoto)
        Me.grb_origineGeografiche.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grb_origineGeografiche.Location = New System.Drawing.Point(463, 444)
        Me.grb_origineGeografiche.Name = "grb_origineGeografiche"
        Me.grb_origineGeografiche.Size = New System.Drawing.Size(502, 104)
        Me.grb_origineGeografiche.TabIndex = 231
        Me.grb_origineGeografiche.TabStop = False
        Me.grb_origineGeografiche.Text = "File coordinate geografiche"
        '
        'rdb_Verto
        '
        Me.rdb_Verto.AutoSize = True
        Me.rdb_Verto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdb_Verto.Location = New System.Drawing.Point(84, 75)
        Me.rdb_Verto.Name = "rdb_Verto"
        Me.rdb_Verto.Size = New System.Drawing.Size(94, 17)
        Me.rdb_Verto.TabIndex = 246
        Me.rdb_Verto.TabStop = True
        Me.rdb_Verto.Text = "Formato Verto"
        Me.rdb_Verto.UseVisualStyleBackColor = True
        '
        'rdb_GGA
        '
        Me.rdb_GGA.AutoSize = True
        Me.rdb_GGA.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdb_GGA.Location = New System.Drawing.Point(194, 75)
        Me.rdb_GGA.Name = "rdb_GGA"
        Me.rdb_GGA.Size = New System.Drawing.Size(89, 17)
        Me.rdb_GGA.TabIndex = 245
        Me.rdb_GGA.TabStop = True
        Me.rdb_GGA.Text = "Formato GGA"
        Me.rdb_GGA.UseVisualStyleBackColor = True
        '
        'btnSelFileGeografiche
        '
        Me.btnSelFileGeografiche.Location = New System.Drawing.Point(450, 17)
        Me.btnSelFileGeografiche.Name = "btnSelFileGeografiche"
        Me.btnSelFileGeografiche.Size = New System.Drawing.Size(45, 23)
        Me.btnSelFileGeografiche.TabIndex = 228
        Me.btnSelFileGeografiche.Text = ". . ."
        Me.btnSelFileGeografiche.UseVisualStyleBackColor = True
        '
        'rdb_Sessagesimali
        '
        Me.rdb_Sessagesimali.AutoSize = True
        Me.rdb_Sessagesimali.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdb_Sessagesimali.Location = New System.Drawing.Point(405, 75)
        Me.rdb_Sessagesimali.Name = "rdb_Sessagesimali"
        Me.rdb_Sessagesimali.Size = New System.Drawing.Size(90, 17)
        Me.rdb_Sessagesimali.TabIndex = 243
        Me.rdb_Sessagesimali.TabStop = True
        Me.rdb_Sessagesimali.Text = "Sessagesimali"
        Me.rdb_Sessagesimali.UseVisualStyleBackColor = True
        '
        'rdb_Sessadec
        '
        Me.rdb_Sessadec.AutoSize = True
        Me.rdb_Sessadec.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdb_Sessadec.Location = New System.Drawing.Point(299, 75)
        Me.rdb_Sessadec.Name = "rdb_Sessadec"
        Me.rdb_Sessadec.Size = New System.Drawing.Size(90, 17)
        Me.rdb_Sessadec.TabIndex = 244
        Me.rdb_Sessadec.TabStop = True
        Me.rdb_Sessadec.Text = "Sessadecimali"
        Me.rdb_Sessadec.UseVisualStyleBackColor = True
        '
        'txt_filedaRototraslare
        '
        Me.txt_filedaRototraslare.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txt_filedaRototraslare.Location = New System.Drawing.Point(6, 19)
        Me.txt_filedaRototraslare.Name = "txt_filedaRototraslare"
        Me.txt_filedaRototraslare.ReadOnly = True
        Me.txt_filedaRototraslare.Size = New System.Drawing.Size(438, 20)
        Me.txt_filedaRototraslare.TabIndex = 215
        '
        'btn_confermaPuntiRoto
        '
        Me.btn_confermaPuntiRoto.Image = CType(resources.GetObject("btn_confermaPuntiRoto.Image"), System.Drawing.Image)
        Me.btn_confermaPuntiRoto.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_confermaPuntiRoto.Location = New System.Drawing.Point(255, 46)
        Me.btn_confermaPuntiRoto.Name = "btn_confermaPuntiRoto"
        Me.btn_confermaPuntiRoto.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_confermaPuntiRoto.Size = New System.Drawing.Size(241, 26)
        Me.btn_confermaPuntiRoto.TabIndex = 219
        Me.btn_confermaPuntiRoto.Text = "Conferma file punti geografiche"
        Me.btn_confermaPuntiRoto.UseVisualStyleBackColor = True
        '
        'grb_origineNoti
        '
        Me.grb_origineNoti.Controls.Add(Me.btnSelFileCartesiane)
        Me.grb_origineNoti.Controls.Add(Me.txt_filenoti)
        Me.grb_origineNoti.Controls.Add(Me.btn_confermaPuntiNoti)
        Me.grb_origineNoti.Location = New System.Drawing.Point(463, 548)
        Me.grb_origineNoti.Name = "grb_origineNoti"
        Me.grb_origineNoti.Size = New System.Drawing.Size(502, 78)
        Me.grb_origineNoti.TabIndex = 232
        Me.grb_origineNoti.TabStop = False
        Me.grb_origineNoti.Text = "File coordinate cartesiane"
        '
        'btnSelFileCartesiane
        '
        Me.btnSelFileCartesiane.Location = New System.Drawing.Point(450, 17)
        Me.btnSelFileCartesiane.Name = "btnSelFileCartesiane"
        Me.btnSelFileCartesiane.Size = New System.Drawing.Size(45, 23)
        Me.btnSelFileCartesiane.TabIndex = 227
        Me.btnSelFileCartesiane.Text = ". . ."
        Me.btnSelFileCartesiane.UseVisualStyleBackColor = True
        '
        'txt_filenoti
        '
        Me.txt_filenoti.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txt_filenoti.Location = New System.Drawing.Point(9, 19)
        Me.txt_filenoti.Name = "txt_filenoti"
        Me.txt_filenoti.ReadOnly = True
        Me.txt_filenoti.Size = New System.Drawing.Size(437, 20)
        Me.txt_filenoti.TabIndex = 215
        '
        'btn_confermaPuntiNoti
        '
        Me.btn_confermaPuntiNoti.Image = CType(resources.GetObject("btn_confermaPuntiNoti.Image"), System.Drawing.Image)
        Me.btn_confermaPuntiNoti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_confermaPuntiNoti.Location = New System.Drawing.Point(255, 44)
        Me.btn_confermaPuntiNoti.Name = "btn_confermaPuntiNoti"
        Me.btn_confermaPuntiNoti.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_confermaPuntiNoti.Size = New System.Drawing.Size(241, 26)
        Me.btn_confermaPuntiNoti.TabIndex = 214
        Me.btn_confermaPuntiNoti.Text = "Conferma file punti cartesiane"
        Me.btn_confermaPuntiNoti.UseVisualStyleBackColor = True
        '
        'pcb_inversioneEstNord
        '
        Me.pcb_inversioneEstNord.ErrorImage = CType(resources.GetObject("pcb_inversioneEstNord.ErrorImage"), System.Drawing.Image)
        Me.pcb_inversioneEstNord.Image = CType(resources.GetObject("pcb_inversioneEstNord.Image"), System.Drawing.Image)
        Me.pcb_inversioneEstNord.InitialImage = Nothing
        Me.pcb_inversioneEstNord.Location = New System.Drawing.Point(630, 5)
        Me.pcb_inversioneEstNord.Name = "pcb_inversioneEstNord"
        Me.pcb_inversioneEstNord.Size = New System.Drawing.Size(23, 19)
        Me.pcb_inversioneEstNord.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pcb_inversioneEstNord.TabIndex = 233
        Me.pcb_inversioneEstNord.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pcb_inversioneEstNord, "Inverte Est/Nord")
        '
        'pcb_inversioneLatLon
        '
        Me.pcb_inversioneLatLon.ErrorImage = CType(resources.GetObject("pcb_inversioneLatLon.ErrorImage"), System.Drawing.Image)
        Me.pcb_inversioneLatLon.Image = CType(resources.GetObject("pcb_inversioneLatLon.Image"), System.Drawing.Image)
        Me.pcb_inversioneLatLon.InitialImage = Nothing
        Me.pcb_inversioneLatLon.Location = New System.Drawing.Point(264, 5)
        Me.pcb_inversioneLatLon.Name = "pcb_inversioneLatLon"
        Me.pcb_inversioneLatLon.Size = New System.Drawing.Size(23, 19)
        Me.pcb_inversioneLatLon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pcb_inversioneLatLon.TabIndex = 246
        Me.pcb_inversioneLatLon.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pcb_inversioneLatLon, "Inverte Est/Nord")
        '
        'btnMemoGeografiche
        '
        Me.btnMemoGeografiche.Location = New System.Drawing.Point(321, 1)
        Me.btnMemoGeografiche.Name = "btnMemoGeografiche"
        Me.btnMemoGeografiche.Size = New System.Drawing.Size(45, 23)
        Me.btnMemoGeografiche.TabIndex = 234
        Me.btnMemoGeografiche.Text = ". . ."
        Me.btnMemoGeografiche.UseVisualStyleBackColor = True
        '
        'btnMemoCartesiane
        '
        Me.btnMemoCartesiane.Location = New System.Drawing.Point(685, 1)
        Me.btnMemoCartesiane.Name = "btnMemoCartesiane"
        Me.btnMemoCartesiane.Size = New System.Drawing.Size(45, 23)
        Me.btnMemoCartesiane.TabIndex = 235
        Me.btnMemoCartesiane.Text = ". . ."
        Me.btnMemoCartesiane.UseVisualStyleBackColor = True
        '
        'btn_impostaFalseOrigine
        '
        Me.btn_impostaFalseOrigine.Image = CType(resources.GetObject("btn_impostaFalseOrigine.Image"), System.Drawing.Image)
        Me.btn_impostaFalseOrigine.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_impostaFalseOrigine.Location = New System.Drawing.Point(3, 4)
        Me.btn_impostaFalseOrigine.Name = "btn_impostaFalseOrigine"
        Me.btn_impostaFalseOrigine.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_impostaFalseOrigine.Size = New System.Drawing.Size(240, 40)
        Me.btn_impostaFalseOrigine.TabIndex = 236
        Me.btn_impostaFalseOrigine.Text = "Calcola false origini"
        Me.btn_impostaFalseOrigine.UseVisualStyleBackColor = True
        '
        'btn_Helmert
        '
        Me.btn_Helmert.Image = CType(resources.GetObject("btn_Helmert.Image"), System.Drawing.Image)
        Me.btn_Helmert.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Helmert.Location = New System.Drawing.Point(4, 100)
        Me.btn_Helmert.Name = "btn_Helmert"
        Me.btn_Helmert.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_Helmert.Size = New System.Drawing.Size(240, 40)
        Me.btn_Helmert.TabIndex = 238
        Me.btn_Helmert.Text = "Calcola Helmert"
        Me.btn_Helmert.UseVisualStyleBackColor = True
        '
        'btn_Molodensky
        '
        Me.btn_Molodensky.Image = CType(resources.GetObject("btn_Molodensky.Image"), System.Drawing.Image)
        Me.btn_Molodensky.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Molodensky.Location = New System.Drawing.Point(4, 146)
        Me.btn_Molodensky.Name = "btn_Molodensky"
        Me.btn_Molodensky.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_Molodensky.Size = New System.Drawing.Size(240, 40)
        Me.btn_Molodensky.TabIndex = 239
        Me.btn_Molodensky.Text = "Calcola Molodensky"
        Me.btn_Molodensky.UseVisualStyleBackColor = True
        '
        'btn_creaSistema
        '
        Me.btn_creaSistema.Image = CType(resources.GetObject("btn_creaSistema.Image"), System.Drawing.Image)
        Me.btn_creaSistema.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_creaSistema.Location = New System.Drawing.Point(4, 196)
        Me.btn_creaSistema.Name = "btn_creaSistema"
        Me.btn_creaSistema.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_creaSistema.Size = New System.Drawing.Size(240, 40)
        Me.btn_creaSistema.TabIndex = 240
        Me.btn_creaSistema.Text = "Crea nuovo datum/proiezione"
        Me.btn_creaSistema.UseVisualStyleBackColor = True
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAnnulla.Location = New System.Drawing.Point(718, 631)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btnAnnulla.Size = New System.Drawing.Size(240, 40)
        Me.btnAnnulla.TabIndex = 241
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'Pnl_Prop
        '
        Me.Pnl_Prop.BackColor = System.Drawing.Color.White
        Me.Pnl_Prop.Controls.Add(Me.txt_info)
        Me.Pnl_Prop.Controls.Add(Me.lbl_ellissoide)
        Me.Pnl_Prop.Controls.Add(Me.cmb_ellissoide)
        Me.Pnl_Prop.Controls.Add(Me.txt_Ry)
        Me.Pnl_Prop.Controls.Add(Me.txt_rectGrid)
        Me.Pnl_Prop.Controls.Add(Me.txt_LatPnord)
        Me.Pnl_Prop.Controls.Add(Me.txt_ModuloDeformazione)
        Me.Pnl_Prop.Controls.Add(Me.txt_FalsoNord)
        Me.Pnl_Prop.Controls.Add(Me.txt_lonOrigine)
        Me.Pnl_Prop.Controls.Add(Me.ComboBoxTrasformazione)
        Me.Pnl_Prop.Controls.Add(Me.txt_Ty)
        Me.Pnl_Prop.Controls.Add(Me.txt_Tx)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Ty)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Tx)
        Me.Pnl_Prop.Controls.Add(Me.list_Meridiano)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Meridiano)
        Me.Pnl_Prop.Controls.Add(Me.lbl_RectGrid)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Tz)
        Me.Pnl_Prop.Controls.Add(Me.lbl_FattoreScala)
        Me.Pnl_Prop.Controls.Add(Me.txt_FattoreScala)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Azimuth)
        Me.Pnl_Prop.Controls.Add(Me.lbl_LatPsud)
        Me.Pnl_Prop.Controls.Add(Me.txt_Rz)
        Me.Pnl_Prop.Controls.Add(Me.LabelTrasformazione)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Ry)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Rx)
        Me.Pnl_Prop.Controls.Add(Me.lbl_FalsoNord)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Rz)
        Me.Pnl_Prop.Controls.Add(Me.txt_Azimuth)
        Me.Pnl_Prop.Controls.Add(Me.txt_LatPsud)
        Me.Pnl_Prop.Controls.Add(Me.lbl_moduloDeformazione)
        Me.Pnl_Prop.Controls.Add(Me.txt_Tz)
        Me.Pnl_Prop.Controls.Add(Me.txt_FalsoEst)
        Me.Pnl_Prop.Controls.Add(Me.lbl_LatOrigine)
        Me.Pnl_Prop.Controls.Add(Me.lbl_FalsoEst)
        Me.Pnl_Prop.Controls.Add(Me.txt_LatOrigine)
        Me.Pnl_Prop.Controls.Add(Me.lbl_LonOrigine)
        Me.Pnl_Prop.Controls.Add(Me.lbl_LatPnord)
        Me.Pnl_Prop.Controls.Add(Me.txt_Rx)
        Me.Pnl_Prop.Controls.Add(Me.lbl_Proiezione)
        Me.Pnl_Prop.Location = New System.Drawing.Point(1, 203)
        Me.Pnl_Prop.Name = "Pnl_Prop"
        Me.Pnl_Prop.Size = New System.Drawing.Size(456, 473)
        Me.Pnl_Prop.TabIndex = 242
        '
        'txt_info
        '
        Me.txt_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_info.Location = New System.Drawing.Point(168, 5)
        Me.txt_info.Name = "txt_info"
        Me.txt_info.ReadOnly = True
        Me.txt_info.Size = New System.Drawing.Size(284, 20)
        Me.txt_info.TabIndex = 89
        '
        'lbl_ellissoide
        '
        Me.lbl_ellissoide.BackColor = System.Drawing.Color.Transparent
        Me.lbl_ellissoide.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_ellissoide.Location = New System.Drawing.Point(3, 448)
        Me.lbl_ellissoide.Name = "lbl_ellissoide"
        Me.lbl_ellissoide.Size = New System.Drawing.Size(160, 18)
        Me.lbl_ellissoide.TabIndex = 82
        Me.lbl_ellissoide.Text = "Ellissoide"
        Me.lbl_ellissoide.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmb_ellissoide
        '
        Me.cmb_ellissoide.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cmb_ellissoide.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ellissoide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_ellissoide.FormattingEnabled = True
        Me.cmb_ellissoide.Location = New System.Drawing.Point(168, 444)
        Me.cmb_ellissoide.Name = "cmb_ellissoide"
        Me.cmb_ellissoide.Size = New System.Drawing.Size(284, 21)
        Me.cmb_ellissoide.TabIndex = 80
        '
        'txt_Ry
        '
        Me.txt_Ry.Location = New System.Drawing.Point(168, 329)
        Me.txt_Ry.Name = "txt_Ry"
        Me.txt_Ry.Size = New System.Drawing.Size(284, 20)
        Me.txt_Ry.TabIndex = 79
        '
        'txt_rectGrid
        '
        Me.txt_rectGrid.Location = New System.Drawing.Point(168, 236)
        Me.txt_rectGrid.Name = "txt_rectGrid"
        Me.txt_rectGrid.ReadOnly = True
        Me.txt_rectGrid.Size = New System.Drawing.Size(284, 20)
        Me.txt_rectGrid.TabIndex = 77
        '
        'txt_LatPnord
        '
        Me.txt_LatPnord.Location = New System.Drawing.Point(168, 190)
        Me.txt_LatPnord.Name = "txt_LatPnord"
        Me.txt_LatPnord.ReadOnly = True
        Me.txt_LatPnord.Size = New System.Drawing.Size(284, 20)
        Me.txt_LatPnord.TabIndex = 76
        '
        'txt_ModuloDeformazione
        '
        Me.txt_ModuloDeformazione.Location = New System.Drawing.Point(168, 144)
        Me.txt_ModuloDeformazione.Name = "txt_ModuloDeformazione"
        Me.txt_ModuloDeformazione.ReadOnly = True
        Me.txt_ModuloDeformazione.Size = New System.Drawing.Size(284, 20)
        Me.txt_ModuloDeformazione.TabIndex = 75
        '
        'txt_FalsoNord
        '
        Me.txt_FalsoNord.Location = New System.Drawing.Point(168, 121)
        Me.txt_FalsoNord.Name = "txt_FalsoNord"
        Me.txt_FalsoNord.ReadOnly = True
        Me.txt_FalsoNord.Size = New System.Drawing.Size(284, 20)
        Me.txt_FalsoNord.TabIndex = 74
        '
        'txt_lonOrigine
        '
        Me.txt_lonOrigine.Location = New System.Drawing.Point(169, 75)
        Me.txt_lonOrigine.Name = "txt_lonOrigine"
        Me.txt_lonOrigine.ReadOnly = True
        Me.txt_lonOrigine.Size = New System.Drawing.Size(284, 20)
        Me.txt_lonOrigine.TabIndex = 73
        '
        'ComboBoxTrasformazione
        '
        Me.ComboBoxTrasformazione.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComboBoxTrasformazione.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTrasformazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxTrasformazione.FormattingEnabled = True
        Me.ComboBoxTrasformazione.Location = New System.Drawing.Point(168, 28)
        Me.ComboBoxTrasformazione.Name = "ComboBoxTrasformazione"
        Me.ComboBoxTrasformazione.Size = New System.Drawing.Size(284, 21)
        Me.ComboBoxTrasformazione.TabIndex = 72
        '
        'txt_Ty
        '
        Me.txt_Ty.Location = New System.Drawing.Point(168, 398)
        Me.txt_Ty.Name = "txt_Ty"
        Me.txt_Ty.Size = New System.Drawing.Size(284, 20)
        Me.txt_Ty.TabIndex = 67
        '
        'txt_Tx
        '
        Me.txt_Tx.Location = New System.Drawing.Point(168, 375)
        Me.txt_Tx.Name = "txt_Tx"
        Me.txt_Tx.Size = New System.Drawing.Size(284, 20)
        Me.txt_Tx.TabIndex = 66
        '
        'lbl_Ty
        '
        Me.lbl_Ty.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Ty.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Ty.Location = New System.Drawing.Point(3, 401)
        Me.lbl_Ty.Name = "lbl_Ty"
        Me.lbl_Ty.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Ty.TabIndex = 65
        Me.lbl_Ty.Text = "Ty (m)"
        Me.lbl_Ty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Tx
        '
        Me.lbl_Tx.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Tx.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Tx.Location = New System.Drawing.Point(3, 380)
        Me.lbl_Tx.Name = "lbl_Tx"
        Me.lbl_Tx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Tx.TabIndex = 64
        Me.lbl_Tx.Text = "Tx (m)"
        Me.lbl_Tx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'list_Meridiano
        '
        Me.list_Meridiano.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.list_Meridiano.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.list_Meridiano.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.list_Meridiano.FormattingEnabled = True
        Me.list_Meridiano.Location = New System.Drawing.Point(168, 259)
        Me.list_Meridiano.Name = "list_Meridiano"
        Me.list_Meridiano.Size = New System.Drawing.Size(284, 21)
        Me.list_Meridiano.TabIndex = 63
        '
        'lbl_Meridiano
        '
        Me.lbl_Meridiano.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Meridiano.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Meridiano.Location = New System.Drawing.Point(3, 263)
        Me.lbl_Meridiano.Name = "lbl_Meridiano"
        Me.lbl_Meridiano.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Meridiano.TabIndex = 62
        Me.lbl_Meridiano.Text = "Meridiano"
        Me.lbl_Meridiano.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_RectGrid
        '
        Me.lbl_RectGrid.BackColor = System.Drawing.Color.Transparent
        Me.lbl_RectGrid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_RectGrid.Location = New System.Drawing.Point(3, 241)
        Me.lbl_RectGrid.Name = "lbl_RectGrid"
        Me.lbl_RectGrid.Size = New System.Drawing.Size(160, 18)
        Me.lbl_RectGrid.TabIndex = 60
        Me.lbl_RectGrid.Text = "Angolo Rettifica Griglia"
        Me.lbl_RectGrid.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Tz
        '
        Me.lbl_Tz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Tz.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Tz.Location = New System.Drawing.Point(3, 423)
        Me.lbl_Tz.Name = "lbl_Tz"
        Me.lbl_Tz.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Tz.TabIndex = 55
        Me.lbl_Tz.Text = "Tz (m)"
        Me.lbl_Tz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_FattoreScala
        '
        Me.lbl_FattoreScala.BackColor = System.Drawing.Color.Transparent
        Me.lbl_FattoreScala.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_FattoreScala.Location = New System.Drawing.Point(3, 287)
        Me.lbl_FattoreScala.Name = "lbl_FattoreScala"
        Me.lbl_FattoreScala.Size = New System.Drawing.Size(160, 18)
        Me.lbl_FattoreScala.TabIndex = 53
        Me.lbl_FattoreScala.Text = "Fattore scala (ppm)"
        Me.lbl_FattoreScala.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_FattoreScala
        '
        Me.txt_FattoreScala.Location = New System.Drawing.Point(168, 283)
        Me.txt_FattoreScala.Name = "txt_FattoreScala"
        Me.txt_FattoreScala.Size = New System.Drawing.Size(284, 20)
        Me.txt_FattoreScala.TabIndex = 52
        '
        'lbl_Azimuth
        '
        Me.lbl_Azimuth.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Azimuth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Azimuth.Location = New System.Drawing.Point(3, 217)
        Me.lbl_Azimuth.Name = "lbl_Azimuth"
        Me.lbl_Azimuth.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Azimuth.TabIndex = 51
        Me.lbl_Azimuth.Text = "Azimut"
        Me.lbl_Azimuth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_LatPsud
        '
        Me.lbl_LatPsud.BackColor = System.Drawing.Color.Transparent
        Me.lbl_LatPsud.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_LatPsud.Location = New System.Drawing.Point(3, 170)
        Me.lbl_LatPsud.Name = "lbl_LatPsud"
        Me.lbl_LatPsud.Size = New System.Drawing.Size(160, 18)
        Me.lbl_LatPsud.TabIndex = 49
        Me.lbl_LatPsud.Text = "Latitudine Parallelo Sud"
        Me.lbl_LatPsud.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Rz
        '
        Me.txt_Rz.Location = New System.Drawing.Point(168, 352)
        Me.txt_Rz.Name = "txt_Rz"
        Me.txt_Rz.Size = New System.Drawing.Size(284, 20)
        Me.txt_Rz.TabIndex = 48
        '
        'LabelTrasformazione
        '
        Me.LabelTrasformazione.BackColor = System.Drawing.Color.Transparent
        Me.LabelTrasformazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelTrasformazione.Location = New System.Drawing.Point(3, 28)
        Me.LabelTrasformazione.Name = "LabelTrasformazione"
        Me.LabelTrasformazione.Size = New System.Drawing.Size(160, 18)
        Me.LabelTrasformazione.TabIndex = 9
        Me.LabelTrasformazione.Text = "Trasformazione"
        Me.LabelTrasformazione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Ry
        '
        Me.lbl_Ry.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Ry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Ry.Location = New System.Drawing.Point(3, 333)
        Me.lbl_Ry.Name = "lbl_Ry"
        Me.lbl_Ry.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Ry.TabIndex = 46
        Me.lbl_Ry.Text = "Ry ("")"
        Me.lbl_Ry.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Rx
        '
        Me.lbl_Rx.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Rx.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Rx.Location = New System.Drawing.Point(3, 310)
        Me.lbl_Rx.Name = "lbl_Rx"
        Me.lbl_Rx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Rx.TabIndex = 45
        Me.lbl_Rx.Text = "Rx ("")"
        Me.lbl_Rx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_FalsoNord
        '
        Me.lbl_FalsoNord.BackColor = System.Drawing.Color.Transparent
        Me.lbl_FalsoNord.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_FalsoNord.Location = New System.Drawing.Point(3, 123)
        Me.lbl_FalsoNord.Name = "lbl_FalsoNord"
        Me.lbl_FalsoNord.Size = New System.Drawing.Size(160, 18)
        Me.lbl_FalsoNord.TabIndex = 12
        Me.lbl_FalsoNord.Text = "Falso Nord"
        Me.lbl_FalsoNord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Rz
        '
        Me.lbl_Rz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Rz.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Rz.Location = New System.Drawing.Point(3, 357)
        Me.lbl_Rz.Name = "lbl_Rz"
        Me.lbl_Rz.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Rz.TabIndex = 44
        Me.lbl_Rz.Text = "Rz ("")"
        Me.lbl_Rz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Azimuth
        '
        Me.txt_Azimuth.Location = New System.Drawing.Point(168, 213)
        Me.txt_Azimuth.Name = "txt_Azimuth"
        Me.txt_Azimuth.ReadOnly = True
        Me.txt_Azimuth.Size = New System.Drawing.Size(284, 20)
        Me.txt_Azimuth.TabIndex = 43
        '
        'txt_LatPsud
        '
        Me.txt_LatPsud.Location = New System.Drawing.Point(168, 167)
        Me.txt_LatPsud.Name = "txt_LatPsud"
        Me.txt_LatPsud.ReadOnly = True
        Me.txt_LatPsud.Size = New System.Drawing.Size(284, 20)
        Me.txt_LatPsud.TabIndex = 42
        '
        'lbl_moduloDeformazione
        '
        Me.lbl_moduloDeformazione.BackColor = System.Drawing.Color.Transparent
        Me.lbl_moduloDeformazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_moduloDeformazione.Location = New System.Drawing.Point(3, 146)
        Me.lbl_moduloDeformazione.Name = "lbl_moduloDeformazione"
        Me.lbl_moduloDeformazione.Size = New System.Drawing.Size(160, 18)
        Me.lbl_moduloDeformazione.TabIndex = 15
        Me.lbl_moduloDeformazione.Text = "Modulo deformazione"
        Me.lbl_moduloDeformazione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Tz
        '
        Me.txt_Tz.Location = New System.Drawing.Point(168, 421)
        Me.txt_Tz.Name = "txt_Tz"
        Me.txt_Tz.Size = New System.Drawing.Size(284, 20)
        Me.txt_Tz.TabIndex = 40
        '
        'txt_FalsoEst
        '
        Me.txt_FalsoEst.Location = New System.Drawing.Point(168, 98)
        Me.txt_FalsoEst.Name = "txt_FalsoEst"
        Me.txt_FalsoEst.ReadOnly = True
        Me.txt_FalsoEst.Size = New System.Drawing.Size(284, 20)
        Me.txt_FalsoEst.TabIndex = 36
        '
        'lbl_LatOrigine
        '
        Me.lbl_LatOrigine.BackColor = System.Drawing.Color.Transparent
        Me.lbl_LatOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_LatOrigine.Location = New System.Drawing.Point(3, 53)
        Me.lbl_LatOrigine.Name = "lbl_LatOrigine"
        Me.lbl_LatOrigine.Size = New System.Drawing.Size(160, 18)
        Me.lbl_LatOrigine.TabIndex = 23
        Me.lbl_LatOrigine.Text = "Latitudine origine"
        Me.lbl_LatOrigine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_FalsoEst
        '
        Me.lbl_FalsoEst.BackColor = System.Drawing.Color.Transparent
        Me.lbl_FalsoEst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_FalsoEst.Location = New System.Drawing.Point(3, 100)
        Me.lbl_FalsoEst.Name = "lbl_FalsoEst"
        Me.lbl_FalsoEst.Size = New System.Drawing.Size(160, 18)
        Me.lbl_FalsoEst.TabIndex = 35
        Me.lbl_FalsoEst.Text = "Falso Est"
        Me.lbl_FalsoEst.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_LatOrigine
        '
        Me.txt_LatOrigine.Location = New System.Drawing.Point(169, 52)
        Me.txt_LatOrigine.Name = "txt_LatOrigine"
        Me.txt_LatOrigine.ReadOnly = True
        Me.txt_LatOrigine.Size = New System.Drawing.Size(284, 20)
        Me.txt_LatOrigine.TabIndex = 24
        '
        'lbl_LonOrigine
        '
        Me.lbl_LonOrigine.BackColor = System.Drawing.Color.Transparent
        Me.lbl_LonOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_LonOrigine.Location = New System.Drawing.Point(3, 77)
        Me.lbl_LonOrigine.Name = "lbl_LonOrigine"
        Me.lbl_LonOrigine.Size = New System.Drawing.Size(160, 18)
        Me.lbl_LonOrigine.TabIndex = 32
        Me.lbl_LonOrigine.Text = "Longitudine origine"
        Me.lbl_LonOrigine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_LatPnord
        '
        Me.lbl_LatPnord.BackColor = System.Drawing.Color.Transparent
        Me.lbl_LatPnord.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_LatPnord.Location = New System.Drawing.Point(3, 193)
        Me.lbl_LatPnord.Name = "lbl_LatPnord"
        Me.lbl_LatPnord.Size = New System.Drawing.Size(160, 18)
        Me.lbl_LatPnord.TabIndex = 27
        Me.lbl_LatPnord.Text = "Latitudine Parallelo Nord"
        Me.lbl_LatPnord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Rx
        '
        Me.txt_Rx.Location = New System.Drawing.Point(168, 306)
        Me.txt_Rx.Name = "txt_Rx"
        Me.txt_Rx.Size = New System.Drawing.Size(284, 20)
        Me.txt_Rx.TabIndex = 31
        '
        'lbl_Proiezione
        '
        Me.lbl_Proiezione.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Proiezione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Proiezione.Location = New System.Drawing.Point(3, 5)
        Me.lbl_Proiezione.Name = "lbl_Proiezione"
        Me.lbl_Proiezione.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Proiezione.TabIndex = 30
        Me.lbl_Proiezione.Text = "Elementi proiezione"
        Me.lbl_Proiezione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_Separatore
        '
        Me.pnl_Separatore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Separatore.Controls.Add(Me.btn_annullafile)
        Me.pnl_Separatore.Controls.Add(Me.op_sep9)
        Me.pnl_Separatore.Controls.Add(Me.btn_file)
        Me.pnl_Separatore.Controls.Add(Me.txt_sep)
        Me.pnl_Separatore.Controls.Add(Me.op_sep7)
        Me.pnl_Separatore.Controls.Add(Me.op_sep6)
        Me.pnl_Separatore.Controls.Add(Me.op_sep5)
        Me.pnl_Separatore.Controls.Add(Me.op_sep4)
        Me.pnl_Separatore.Controls.Add(Me.op_sep3)
        Me.pnl_Separatore.Controls.Add(Me.op_sep2)
        Me.pnl_Separatore.Controls.Add(Me.op_sep1)
        Me.pnl_Separatore.Controls.Add(Me.lbl_separatore)
        Me.pnl_Separatore.Location = New System.Drawing.Point(778, 89)
        Me.pnl_Separatore.Name = "pnl_Separatore"
        Me.pnl_Separatore.Size = New System.Drawing.Size(366, 264)
        Me.pnl_Separatore.TabIndex = 243
        '
        'btn_annullafile
        '
        Me.btn_annullafile.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annullafile.Image = CType(resources.GetObject("btn_annullafile.Image"), System.Drawing.Image)
        Me.btn_annullafile.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_annullafile.Location = New System.Drawing.Point(167, 173)
        Me.btn_annullafile.Name = "btn_annullafile"
        Me.btn_annullafile.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_annullafile.Size = New System.Drawing.Size(192, 40)
        Me.btn_annullafile.TabIndex = 242
        Me.btn_annullafile.Text = "A&nnulla"
        Me.btn_annullafile.UseVisualStyleBackColor = True
        '
        'op_sep9
        '
        Me.op_sep9.AutoSize = True
        Me.op_sep9.Location = New System.Drawing.Point(24, 209)
        Me.op_sep9.Name = "op_sep9"
        Me.op_sep9.Size = New System.Drawing.Size(46, 17)
        Me.op_sep9.TabIndex = 23
        Me.op_sep9.Text = "Altro"
        Me.op_sep9.UseVisualStyleBackColor = True
        '
        'btn_file
        '
        Me.btn_file.Image = CType(resources.GetObject("btn_file.Image"), System.Drawing.Image)
        Me.btn_file.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_file.Location = New System.Drawing.Point(167, 117)
        Me.btn_file.Name = "btn_file"
        Me.btn_file.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_file.Size = New System.Drawing.Size(192, 40)
        Me.btn_file.TabIndex = 221
        Me.btn_file.Text = "Scrive punti in file"
        Me.btn_file.UseVisualStyleBackColor = True
        '
        'txt_sep
        '
        Me.txt_sep.Location = New System.Drawing.Point(83, 208)
        Me.txt_sep.MaxLength = 1
        Me.txt_sep.Name = "txt_sep"
        Me.txt_sep.Size = New System.Drawing.Size(42, 20)
        Me.txt_sep.TabIndex = 22
        '
        'op_sep7
        '
        Me.op_sep7.AutoSize = True
        Me.op_sep7.Location = New System.Drawing.Point(24, 186)
        Me.op_sep7.Name = "op_sep7"
        Me.op_sep7.Size = New System.Drawing.Size(69, 17)
        Me.op_sep7.TabIndex = 20
        Me.op_sep7.Text = "Spazio ( )"
        Me.op_sep7.UseVisualStyleBackColor = True
        '
        'op_sep6
        '
        Me.op_sep6.AutoSize = True
        Me.op_sep6.Location = New System.Drawing.Point(24, 163)
        Me.op_sep6.Name = "op_sep6"
        Me.op_sep6.Size = New System.Drawing.Size(113, 17)
        Me.op_sep6.TabIndex = 19
        Me.op_sep6.Text = "Tabulazione (TAB)"
        Me.op_sep6.UseVisualStyleBackColor = True
        '
        'op_sep5
        '
        Me.op_sep5.AutoSize = True
        Me.op_sep5.Location = New System.Drawing.Point(24, 140)
        Me.op_sep5.Name = "op_sep5"
        Me.op_sep5.Size = New System.Drawing.Size(83, 17)
        Me.op_sep5.TabIndex = 18
        Me.op_sep5.Text = "Due punti (:)"
        Me.op_sep5.UseVisualStyleBackColor = True
        '
        'op_sep4
        '
        Me.op_sep4.AutoSize = True
        Me.op_sep4.Location = New System.Drawing.Point(24, 117)
        Me.op_sep4.Name = "op_sep4"
        Me.op_sep4.Size = New System.Drawing.Size(101, 17)
        Me.op_sep4.TabIndex = 17
        Me.op_sep4.Text = "Barra inversa (\)"
        Me.op_sep4.UseVisualStyleBackColor = True
        '
        'op_sep3
        '
        Me.op_sep3.AutoSize = True
        Me.op_sep3.Location = New System.Drawing.Point(24, 94)
        Me.op_sep3.Name = "op_sep3"
        Me.op_sep3.Size = New System.Drawing.Size(94, 17)
        Me.op_sep3.TabIndex = 16
        Me.op_sep3.Text = "Barra diviso (/)"
        Me.op_sep3.UseVisualStyleBackColor = True
        '
        'op_sep2
        '
        Me.op_sep2.AutoSize = True
        Me.op_sep2.Location = New System.Drawing.Point(24, 71)
        Me.op_sep2.Name = "op_sep2"
        Me.op_sep2.Size = New System.Drawing.Size(109, 17)
        Me.op_sep2.TabIndex = 15
        Me.op_sep2.Text = "Punto e Virgola (;)"
        Me.op_sep2.UseVisualStyleBackColor = True
        '
        'op_sep1
        '
        Me.op_sep1.AutoSize = True
        Me.op_sep1.Checked = True
        Me.op_sep1.Location = New System.Drawing.Point(24, 48)
        Me.op_sep1.Name = "op_sep1"
        Me.op_sep1.Size = New System.Drawing.Size(69, 17)
        Me.op_sep1.TabIndex = 14
        Me.op_sep1.TabStop = True
        Me.op_sep1.Text = "Virgola (,)"
        Me.op_sep1.UseVisualStyleBackColor = True
        '
        'lbl_separatore
        '
        Me.lbl_separatore.AutoSize = True
        Me.lbl_separatore.Location = New System.Drawing.Point(13, 11)
        Me.lbl_separatore.Name = "lbl_separatore"
        Me.lbl_separatore.Size = New System.Drawing.Size(152, 13)
        Me.lbl_separatore.TabIndex = 13
        Me.lbl_separatore.Text = "Imposta il carattere separatore "
        '
        'pnl_comandi
        '
        Me.pnl_comandi.Controls.Add(Me.btn_predef)
        Me.pnl_comandi.Controls.Add(Me.btn_impostaFalseOrigine)
        Me.pnl_comandi.Controls.Add(Me.btn_creaSistema)
        Me.pnl_comandi.Controls.Add(Me.btn_Helmert)
        Me.pnl_comandi.Controls.Add(Me.btn_Molodensky)
        Me.pnl_comandi.Location = New System.Drawing.Point(459, 200)
        Me.pnl_comandi.Name = "pnl_comandi"
        Me.pnl_comandi.Size = New System.Drawing.Size(255, 238)
        Me.pnl_comandi.TabIndex = 244
        '
        'btn_predef
        '
        Me.btn_predef.Image = CType(resources.GetObject("btn_predef.Image"), System.Drawing.Image)
        Me.btn_predef.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_predef.Location = New System.Drawing.Point(4, 50)
        Me.btn_predef.Name = "btn_predef"
        Me.btn_predef.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.btn_predef.Size = New System.Drawing.Size(240, 40)
        Me.btn_predef.TabIndex = 246
        Me.btn_predef.Text = "Sistema riferimento predefinito"
        Me.btn_predef.UseVisualStyleBackColor = True
        '
        'pnl_alto
        '
        Me.pnl_alto.Controls.Add(Me.pcb_inversioneLatLon)
        Me.pnl_alto.Controls.Add(Me.btnMemoGeografiche)
        Me.pnl_alto.Controls.Add(Me.lbl_istruz)
        Me.pnl_alto.Controls.Add(Me.lbl_istruz_noti)
        Me.pnl_alto.Controls.Add(Me.pcb_inversioneEstNord)
        Me.pnl_alto.Controls.Add(Me.btnMemoCartesiane)
        Me.pnl_alto.Location = New System.Drawing.Point(3, 1)
        Me.pnl_alto.Name = "pnl_alto"
        Me.pnl_alto.Size = New System.Drawing.Size(806, 28)
        Me.pnl_alto.TabIndex = 245
        '
        'Frm_Calcolo7Parametri
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(971, 681)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnl_alto)
        Me.Controls.Add(Me.pnl_comandi)
        Me.Controls.Add(Me.pnl_Separatore)
        Me.Controls.Add(Me.Pnl_Prop)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.grb_origineNoti)
        Me.Controls.Add(Me.grb_origineGeografiche)
        Me.Controls.Add(Me.DataGridViewPunti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Calcolo7Parametri"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calcolo 7 Parametri "
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_origineGeografiche.ResumeLayout(False)
        Me.grb_origineGeografiche.PerformLayout()
        Me.grb_origineNoti.ResumeLayout(False)
        Me.grb_origineNoti.PerformLayout()
        CType(Me.pcb_inversioneEstNord, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pcb_inversioneLatLon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pnl_Prop.ResumeLayout(False)
        Me.Pnl_Prop.PerformLayout()
        Me.pnl_Separatore.ResumeLayout(False)
        Me.pnl_Separatore.PerformLayout()
        Me.pnl_comandi.ResumeLayout(False)
        Me.pnl_alto.ResumeLayout(False)
        Me.pnl_alto.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbl_istruz_noti As System.Windows.Forms.Label
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Public WithEvents DataGridViewPunti As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnCheck As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColonnaStazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaHstazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Quota As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dQuota As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grb_origineGeografiche As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelFileGeografiche As System.Windows.Forms.Button
    Friend WithEvents txt_filedaRototraslare As System.Windows.Forms.TextBox
    Friend WithEvents btn_confermaPuntiRoto As System.Windows.Forms.Button
    Friend WithEvents grb_origineNoti As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelFileCartesiane As System.Windows.Forms.Button
    Friend WithEvents txt_filenoti As System.Windows.Forms.TextBox
    Friend WithEvents btn_confermaPuntiNoti As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pcb_inversioneEstNord As System.Windows.Forms.PictureBox
    Friend WithEvents btnMemoGeografiche As System.Windows.Forms.Button
    Friend WithEvents btnMemoCartesiane As System.Windows.Forms.Button
    Friend WithEvents btn_impostaFalseOrigine As System.Windows.Forms.Button
    Friend WithEvents btn_Helmert As System.Windows.Forms.Button
    Friend WithEvents btn_Molodensky As System.Windows.Forms.Button
    Friend WithEvents btn_creaSistema As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents Pnl_Prop As System.Windows.Forms.Panel
    Public WithEvents txt_info As System.Windows.Forms.TextBox
    Friend WithEvents lbl_ellissoide As System.Windows.Forms.Label
    Public WithEvents cmb_ellissoide As System.Windows.Forms.ComboBox
    Public WithEvents txt_Ry As System.Windows.Forms.TextBox
    Public WithEvents txt_rectGrid As System.Windows.Forms.TextBox
    Public WithEvents txt_LatPnord As System.Windows.Forms.TextBox
    Public WithEvents txt_ModuloDeformazione As System.Windows.Forms.TextBox
    Public WithEvents txt_FalsoNord As System.Windows.Forms.TextBox
    Public WithEvents txt_lonOrigine As System.Windows.Forms.TextBox
    Public WithEvents ComboBoxTrasformazione As System.Windows.Forms.ComboBox
    Public WithEvents txt_Ty As System.Windows.Forms.TextBox
    Public WithEvents txt_Tx As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Ty As System.Windows.Forms.Label
    Friend WithEvents lbl_Tx As System.Windows.Forms.Label
    Public WithEvents list_Meridiano As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Meridiano As System.Windows.Forms.Label
    Friend WithEvents lbl_RectGrid As System.Windows.Forms.Label
    Friend WithEvents lbl_Tz As System.Windows.Forms.Label
    Friend WithEvents lbl_FattoreScala As System.Windows.Forms.Label
    Public WithEvents txt_FattoreScala As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Azimuth As System.Windows.Forms.Label
    Friend WithEvents lbl_LatPsud As System.Windows.Forms.Label
    Public WithEvents txt_Rz As System.Windows.Forms.TextBox
    Friend WithEvents LabelTrasformazione As System.Windows.Forms.Label
    Friend WithEvents lbl_Ry As System.Windows.Forms.Label
    Friend WithEvents lbl_Rx As System.Windows.Forms.Label
    Friend WithEvents lbl_FalsoNord As System.Windows.Forms.Label
    Friend WithEvents lbl_Rz As System.Windows.Forms.Label
    Public WithEvents txt_Azimuth As System.Windows.Forms.TextBox
    Public WithEvents txt_LatPsud As System.Windows.Forms.TextBox
    Friend WithEvents lbl_moduloDeformazione As System.Windows.Forms.Label
    Public WithEvents txt_Tz As System.Windows.Forms.TextBox
    Public WithEvents txt_FalsoEst As System.Windows.Forms.TextBox
    Friend WithEvents lbl_LatOrigine As System.Windows.Forms.Label
    Friend WithEvents lbl_FalsoEst As System.Windows.Forms.Label
    Public WithEvents txt_LatOrigine As System.Windows.Forms.TextBox
    Friend WithEvents lbl_LonOrigine As System.Windows.Forms.Label
    Friend WithEvents lbl_LatPnord As System.Windows.Forms.Label
    Public WithEvents txt_Rx As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Proiezione As System.Windows.Forms.Label
    Friend WithEvents rdb_Verto As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_GGA As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_Sessagesimali As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_Sessadec As System.Windows.Forms.RadioButton
    Friend WithEvents pnl_Separatore As System.Windows.Forms.Panel
    Friend WithEvents op_sep9 As System.Windows.Forms.RadioButton
    Friend WithEvents btn_file As System.Windows.Forms.Button
    Friend WithEvents txt_sep As System.Windows.Forms.TextBox
    Friend WithEvents op_sep7 As System.Windows.Forms.RadioButton
    Friend WithEvents op_sep6 As System.Windows.Forms.RadioButton
    Friend WithEvents op_sep5 As System.Windows.Forms.RadioButton
    Friend WithEvents op_sep4 As System.Windows.Forms.RadioButton
    Friend WithEvents op_sep3 As System.Windows.Forms.RadioButton
    Friend WithEvents op_sep2 As System.Windows.Forms.RadioButton
    Friend WithEvents op_sep1 As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_separatore As System.Windows.Forms.Label
    Friend WithEvents btn_annullafile As System.Windows.Forms.Button
    Friend WithEvents pnl_comandi As System.Windows.Forms.Panel
    Friend WithEvents pnl_alto As System.Windows.Forms.Panel
    Friend WithEvents pcb_inversioneLatLon As System.Windows.Forms.PictureBox
    Friend WithEvents btn_predef As System.Windows.Forms.Button
End Class

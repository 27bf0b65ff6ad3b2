<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.labCategory = New System.Windows.Forms.Label()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.labScale = New System.Windows.Forms.Label()
        Me.txtScale = New System.Windows.Forms.TextBox()
        Me.labPublisher = New System.Windows.Forms.Label()
        Me.txtPublisher = New System.Windows.Forms.TextBox()
        Me.labAdult = New System.Windows.Forms.Label()
        Me.chkAdult = New System.Windows.Forms.CheckBox()
        Me.labType = New System.Windows.Forms.Label()
        Me.txtType = New System.Windows.Forms.TextBox()
        Me.labDate = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.labISBN13 = New System.Windows.Forms.Label()
        Me.txtISBN13 = New System.Windows.Forms.TextBox()
        Me.labISBN10 = New System.Windows.Forms.Label()
        Me.txtISBN10 = New System.Windows.Forms.TextBox()
        Me.timAutoExec = New System.Windows.Forms.Timer(Me.components)
        Me.labTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.labAuthor = New System.Windows.Forms.Label()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.labUrl = New System.Windows.Forms.Label()
        Me.txtUrl = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btnSerch = New System.Windows.Forms.Button()
        Me.labIsbn = New System.Windows.Forms.Label()
        Me.txtIsbn = New System.Windows.Forms.TextBox()
        Me.labCcode1 = New System.Windows.Forms.Label()
        Me.txtCcode1 = New System.Windows.Forms.TextBox()
        Me.labCcode2 = New System.Windows.Forms.Label()
        Me.txtCcode2 = New System.Windows.Forms.TextBox()
        Me.labCcode3 = New System.Windows.Forms.Label()
        Me.txtCcode3 = New System.Windows.Forms.TextBox()
        Me.labCcode4 = New System.Windows.Forms.Label()
        Me.txtCcode4 = New System.Windows.Forms.TextBox()
        Me.txtAdult = New System.Windows.Forms.TextBox()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.txtCCode = New System.Windows.Forms.TextBox()
        Me.chkCCode = New System.Windows.Forms.CheckBox()
        Me.gridDir = New System.Windows.Forms.DataGridView()
        Me.btnClipInfo = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlBarCode = New System.Windows.Forms.Panel()
        Me.labBarCodeRename = New System.Windows.Forms.Label()
        Me.labBarCode = New System.Windows.Forms.Label()
        Me.pnlRenameOnly = New System.Windows.Forms.Panel()
        Me.labRenameOnly = New System.Windows.Forms.Label()
        Me.pnlFileName = New System.Windows.Forms.Panel()
        Me.labFileNameRename = New System.Windows.Forms.Label()
        Me.labFileName = New System.Windows.Forms.Label()
        Me.chkRename = New System.Windows.Forms.CheckBox()
        Me.btnClipFile = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gridDir, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.pnlBarCode.SuspendLayout()
        Me.pnlRenameOnly.SuspendLayout()
        Me.pnlFileName.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbCategory
        '
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(59, 20)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(121, 20)
        Me.cmbCategory.TabIndex = 1
        '
        'labCategory
        '
        Me.labCategory.AutoSize = True
        Me.labCategory.Location = New System.Drawing.Point(7, 24)
        Me.labCategory.Name = "labCategory"
        Me.labCategory.Size = New System.Drawing.Size(49, 12)
        Me.labCategory.TabIndex = 0
        Me.labCategory.Text = "[%g]種類"
        '
        'btnSetting
        '
        Me.btnSetting.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSetting.Location = New System.Drawing.Point(443, 490)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(46, 23)
        Me.btnSetting.TabIndex = 38
        Me.btnSetting.Text = "設定"
        Me.btnSetting.UseVisualStyleBackColor = True
        '
        'labScale
        '
        Me.labScale.AutoSize = True
        Me.labScale.Location = New System.Drawing.Point(20, 242)
        Me.labScale.Name = "labScale"
        Me.labScale.Size = New System.Drawing.Size(49, 12)
        Me.labScale.TabIndex = 20
        Me.labScale.Text = "[%s]寸法"
        '
        'txtScale
        '
        Me.txtScale.BackColor = System.Drawing.SystemColors.Info
        Me.txtScale.Location = New System.Drawing.Point(96, 239)
        Me.txtScale.Name = "txtScale"
        Me.txtScale.Size = New System.Drawing.Size(223, 19)
        Me.txtScale.TabIndex = 21
        '
        'labPublisher
        '
        Me.labPublisher.AutoSize = True
        Me.labPublisher.Location = New System.Drawing.Point(20, 158)
        Me.labPublisher.Name = "labPublisher"
        Me.labPublisher.Size = New System.Drawing.Size(61, 12)
        Me.labPublisher.TabIndex = 12
        Me.labPublisher.Text = "[%p]出版社"
        '
        'txtPublisher
        '
        Me.txtPublisher.BackColor = System.Drawing.SystemColors.Info
        Me.txtPublisher.Location = New System.Drawing.Point(96, 155)
        Me.txtPublisher.Name = "txtPublisher"
        Me.txtPublisher.Size = New System.Drawing.Size(223, 19)
        Me.txtPublisher.TabIndex = 13
        '
        'labAdult
        '
        Me.labAdult.AutoSize = True
        Me.labAdult.Location = New System.Drawing.Point(20, 286)
        Me.labAdult.Name = "labAdult"
        Me.labAdult.Size = New System.Drawing.Size(73, 12)
        Me.labAdult.TabIndex = 24
        Me.labAdult.Text = "[%8]年齢制限"
        '
        'chkAdult
        '
        Me.chkAdult.AutoSize = True
        Me.chkAdult.Location = New System.Drawing.Point(103, 284)
        Me.chkAdult.Name = "chkAdult"
        Me.chkAdult.Size = New System.Drawing.Size(48, 16)
        Me.chkAdult.TabIndex = 25
        Me.chkAdult.Text = "18禁"
        Me.chkAdult.UseVisualStyleBackColor = True
        '
        'labType
        '
        Me.labType.AutoSize = True
        Me.labType.Location = New System.Drawing.Point(20, 263)
        Me.labType.Name = "labType"
        Me.labType.Size = New System.Drawing.Size(51, 12)
        Me.labType.TabIndex = 22
        Me.labType.Text = "[%y]タイプ"
        '
        'txtType
        '
        Me.txtType.BackColor = System.Drawing.SystemColors.Info
        Me.txtType.Location = New System.Drawing.Point(96, 260)
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(223, 19)
        Me.txtType.TabIndex = 23
        '
        'labDate
        '
        Me.labDate.AutoSize = True
        Me.labDate.Location = New System.Drawing.Point(20, 179)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(61, 12)
        Me.labDate.TabIndex = 14
        Me.labDate.Text = "[%d]発行日"
        '
        'txtDate
        '
        Me.txtDate.BackColor = System.Drawing.SystemColors.Info
        Me.txtDate.Location = New System.Drawing.Point(96, 176)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(223, 19)
        Me.txtDate.TabIndex = 15
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmbCategory)
        Me.GroupBox1.Controls.Add(Me.labCategory)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 389)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(193, 53)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "手動設定"
        '
        'labISBN13
        '
        Me.labISBN13.AutoSize = True
        Me.labISBN13.Location = New System.Drawing.Point(20, 221)
        Me.labISBN13.Name = "labISBN13"
        Me.labISBN13.Size = New System.Drawing.Size(69, 12)
        Me.labISBN13.TabIndex = 18
        Me.labISBN13.Text = "[%3]ISBN-13"
        '
        'txtISBN13
        '
        Me.txtISBN13.BackColor = System.Drawing.SystemColors.Info
        Me.txtISBN13.Location = New System.Drawing.Point(96, 218)
        Me.txtISBN13.Name = "txtISBN13"
        Me.txtISBN13.Size = New System.Drawing.Size(223, 19)
        Me.txtISBN13.TabIndex = 19
        '
        'labISBN10
        '
        Me.labISBN10.AutoSize = True
        Me.labISBN10.Location = New System.Drawing.Point(20, 200)
        Me.labISBN10.Name = "labISBN10"
        Me.labISBN10.Size = New System.Drawing.Size(69, 12)
        Me.labISBN10.TabIndex = 16
        Me.labISBN10.Text = "[%1]ISBN-10"
        '
        'txtISBN10
        '
        Me.txtISBN10.BackColor = System.Drawing.SystemColors.Info
        Me.txtISBN10.Location = New System.Drawing.Point(96, 197)
        Me.txtISBN10.Name = "txtISBN10"
        Me.txtISBN10.Size = New System.Drawing.Size(223, 19)
        Me.txtISBN10.TabIndex = 17
        '
        'timAutoExec
        '
        Me.timAutoExec.Interval = 500
        '
        'labTitle
        '
        Me.labTitle.AutoSize = True
        Me.labTitle.Location = New System.Drawing.Point(20, 115)
        Me.labTitle.Name = "labTitle"
        Me.labTitle.Size = New System.Drawing.Size(58, 12)
        Me.labTitle.TabIndex = 10
        Me.labTitle.Text = "[%t]タイトル"
        '
        'txtTitle
        '
        Me.txtTitle.BackColor = System.Drawing.SystemColors.Info
        Me.txtTitle.Location = New System.Drawing.Point(96, 112)
        Me.txtTitle.Multiline = True
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(223, 41)
        Me.txtTitle.TabIndex = 11
        '
        'labAuthor
        '
        Me.labAuthor.AutoSize = True
        Me.labAuthor.Location = New System.Drawing.Point(20, 94)
        Me.labAuthor.Name = "labAuthor"
        Me.labAuthor.Size = New System.Drawing.Size(49, 12)
        Me.labAuthor.TabIndex = 8
        Me.labAuthor.Text = "[%a]著者"
        '
        'txtAuthor
        '
        Me.txtAuthor.BackColor = System.Drawing.SystemColors.Info
        Me.txtAuthor.Location = New System.Drawing.Point(96, 91)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(223, 19)
        Me.txtAuthor.TabIndex = 9
        '
        'labUrl
        '
        Me.labUrl.AutoSize = True
        Me.labUrl.Location = New System.Drawing.Point(12, 67)
        Me.labUrl.Name = "labUrl"
        Me.labUrl.Size = New System.Drawing.Size(51, 12)
        Me.labUrl.TabIndex = 5
        Me.labUrl.Text = "詳細URL"
        '
        'txtUrl
        '
        Me.txtUrl.Location = New System.Drawing.Point(69, 64)
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.ReadOnly = True
        Me.txtUrl.Size = New System.Drawing.Size(288, 19)
        Me.txtUrl.TabIndex = 6
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(9, 451)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(428, 62)
        Me.TextBox1.TabIndex = 37
        '
        'btnSerch
        '
        Me.btnSerch.Location = New System.Drawing.Point(414, 11)
        Me.btnSerch.Name = "btnSerch"
        Me.btnSerch.Size = New System.Drawing.Size(75, 45)
        Me.btnSerch.TabIndex = 4
        Me.btnSerch.Text = "検索(&S)"
        Me.btnSerch.UseVisualStyleBackColor = True
        '
        'labIsbn
        '
        Me.labIsbn.AutoSize = True
        Me.labIsbn.Location = New System.Drawing.Point(12, 16)
        Me.labIsbn.Name = "labIsbn"
        Me.labIsbn.Size = New System.Drawing.Size(79, 12)
        Me.labIsbn.TabIndex = 0
        Me.labIsbn.Text = "[%w]検索ワード"
        '
        'txtIsbn
        '
        Me.txtIsbn.Location = New System.Drawing.Point(96, 13)
        Me.txtIsbn.Name = "txtIsbn"
        Me.txtIsbn.Size = New System.Drawing.Size(312, 19)
        Me.txtIsbn.TabIndex = 1
        '
        'labCcode1
        '
        Me.labCcode1.AutoSize = True
        Me.labCcode1.Location = New System.Drawing.Point(20, 307)
        Me.labCcode1.Name = "labCcode1"
        Me.labCcode1.Size = New System.Drawing.Size(75, 12)
        Me.labCcode1.TabIndex = 27
        Me.labCcode1.Text = "[%A]販売対象"
        '
        'txtCcode1
        '
        Me.txtCcode1.BackColor = System.Drawing.SystemColors.Info
        Me.txtCcode1.Location = New System.Drawing.Point(96, 304)
        Me.txtCcode1.Name = "txtCcode1"
        Me.txtCcode1.Size = New System.Drawing.Size(223, 19)
        Me.txtCcode1.TabIndex = 28
        '
        'labCcode2
        '
        Me.labCcode2.AutoSize = True
        Me.labCcode2.Location = New System.Drawing.Point(20, 328)
        Me.labCcode2.Name = "labCcode2"
        Me.labCcode2.Size = New System.Drawing.Size(51, 12)
        Me.labCcode2.TabIndex = 29
        Me.labCcode2.Text = "[%B]形態"
        '
        'txtCcode2
        '
        Me.txtCcode2.BackColor = System.Drawing.SystemColors.Info
        Me.txtCcode2.Location = New System.Drawing.Point(96, 325)
        Me.txtCcode2.Name = "txtCcode2"
        Me.txtCcode2.Size = New System.Drawing.Size(223, 19)
        Me.txtCcode2.TabIndex = 30
        '
        'labCcode3
        '
        Me.labCcode3.AutoSize = True
        Me.labCcode3.Location = New System.Drawing.Point(20, 349)
        Me.labCcode3.Name = "labCcode3"
        Me.labCcode3.Size = New System.Drawing.Size(63, 12)
        Me.labCcode3.TabIndex = 31
        Me.labCcode3.Text = "[%C]大分類"
        '
        'txtCcode3
        '
        Me.txtCcode3.BackColor = System.Drawing.SystemColors.Info
        Me.txtCcode3.Location = New System.Drawing.Point(96, 346)
        Me.txtCcode3.Name = "txtCcode3"
        Me.txtCcode3.Size = New System.Drawing.Size(223, 19)
        Me.txtCcode3.TabIndex = 32
        '
        'labCcode4
        '
        Me.labCcode4.AutoSize = True
        Me.labCcode4.Location = New System.Drawing.Point(20, 370)
        Me.labCcode4.Name = "labCcode4"
        Me.labCcode4.Size = New System.Drawing.Size(63, 12)
        Me.labCcode4.TabIndex = 33
        Me.labCcode4.Text = "[%D]小分類"
        '
        'txtCcode4
        '
        Me.txtCcode4.BackColor = System.Drawing.SystemColors.Info
        Me.txtCcode4.Location = New System.Drawing.Point(96, 367)
        Me.txtCcode4.Name = "txtCcode4"
        Me.txtCcode4.Size = New System.Drawing.Size(223, 19)
        Me.txtCcode4.TabIndex = 34
        '
        'txtAdult
        '
        Me.txtAdult.BackColor = System.Drawing.SystemColors.Info
        Me.txtAdult.Location = New System.Drawing.Point(157, 282)
        Me.txtAdult.Name = "txtAdult"
        Me.txtAdult.Size = New System.Drawing.Size(162, 19)
        Me.txtAdult.TabIndex = 26
        '
        'btnOpen
        '
        Me.btnOpen.Enabled = False
        Me.btnOpen.Location = New System.Drawing.Point(363, 61)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(45, 24)
        Me.btnOpen.TabIndex = 7
        Me.btnOpen.Text = "開く"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'txtCCode
        '
        Me.txtCCode.Enabled = False
        Me.txtCCode.Location = New System.Drawing.Point(96, 36)
        Me.txtCCode.Name = "txtCCode"
        Me.txtCCode.Size = New System.Drawing.Size(312, 19)
        Me.txtCCode.TabIndex = 3
        '
        'chkCCode
        '
        Me.chkCCode.AutoSize = True
        Me.chkCCode.Location = New System.Drawing.Point(8, 38)
        Me.chkCCode.Name = "chkCCode"
        Me.chkCCode.Size = New System.Drawing.Size(84, 16)
        Me.chkCCode.TabIndex = 2
        Me.chkCCode.Text = "[%2]C-Code"
        Me.chkCCode.UseVisualStyleBackColor = True
        '
        'gridDir
        '
        Me.gridDir.AllowUserToAddRows = False
        Me.gridDir.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridDir.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.gridDir.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridDir.DefaultCellStyle = DataGridViewCellStyle2
        Me.gridDir.Location = New System.Drawing.Point(463, 476)
        Me.gridDir.Name = "gridDir"
        Me.gridDir.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridDir.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.gridDir.RowTemplate.Height = 21
        Me.gridDir.Size = New System.Drawing.Size(78, 366)
        Me.gridDir.TabIndex = 41
        Me.gridDir.TabStop = False
        '
        'btnClipInfo
        '
        Me.btnClipInfo.Enabled = False
        Me.btnClipInfo.Location = New System.Drawing.Point(208, 393)
        Me.btnClipInfo.Name = "btnClipInfo"
        Me.btnClipInfo.Size = New System.Drawing.Size(112, 23)
        Me.btnClipInfo.TabIndex = 36
        Me.btnClipInfo.Text = "情報クリップ(&C)"
        Me.btnClipInfo.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.pnlBarCode)
        Me.GroupBox2.Controls.Add(Me.pnlRenameOnly)
        Me.GroupBox2.Controls.Add(Me.pnlFileName)
        Me.GroupBox2.Location = New System.Drawing.Point(327, 94)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(165, 351)
        Me.GroupBox2.TabIndex = 40
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ドロップエリア"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 329)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 12)
        Me.Label1.TabIndex = 42
        Me.Label1.Tag = "0"
        Me.Label1.Text = "(ダブルクリックでダイアログ選択)"
        '
        'pnlBarCode
        '
        Me.pnlBarCode.AllowDrop = True
        Me.pnlBarCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlBarCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBarCode.Controls.Add(Me.labBarCodeRename)
        Me.pnlBarCode.Controls.Add(Me.labBarCode)
        Me.pnlBarCode.Location = New System.Drawing.Point(6, 131)
        Me.pnlBarCode.Name = "pnlBarCode"
        Me.pnlBarCode.Size = New System.Drawing.Size(153, 107)
        Me.pnlBarCode.TabIndex = 1
        Me.pnlBarCode.Tag = "1"
        '
        'labBarCodeRename
        '
        Me.labBarCodeRename.AutoSize = True
        Me.labBarCodeRename.Location = New System.Drawing.Point(17, 63)
        Me.labBarCodeRename.Name = "labBarCodeRename"
        Me.labBarCodeRename.Size = New System.Drawing.Size(116, 12)
        Me.labBarCodeRename.TabIndex = 1
        Me.labBarCodeRename.Tag = "1"
        Me.labBarCodeRename.Text = "その後ファイルをリネーム"
        '
        'labBarCode
        '
        Me.labBarCode.AutoSize = True
        Me.labBarCode.Location = New System.Drawing.Point(3, 32)
        Me.labBarCode.Name = "labBarCode"
        Me.labBarCode.Size = New System.Drawing.Size(144, 12)
        Me.labBarCode.TabIndex = 0
        Me.labBarCode.Tag = "1"
        Me.labBarCode.Text = "バーコード画像からISBN検索"
        '
        'pnlRenameOnly
        '
        Me.pnlRenameOnly.AllowDrop = True
        Me.pnlRenameOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pnlRenameOnly.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRenameOnly.Controls.Add(Me.labRenameOnly)
        Me.pnlRenameOnly.Enabled = False
        Me.pnlRenameOnly.Location = New System.Drawing.Point(6, 244)
        Me.pnlRenameOnly.Name = "pnlRenameOnly"
        Me.pnlRenameOnly.Size = New System.Drawing.Size(153, 77)
        Me.pnlRenameOnly.TabIndex = 2
        Me.pnlRenameOnly.Tag = "2"
        '
        'labRenameOnly
        '
        Me.labRenameOnly.AutoSize = True
        Me.labRenameOnly.Location = New System.Drawing.Point(27, 33)
        Me.labRenameOnly.Name = "labRenameOnly"
        Me.labRenameOnly.Size = New System.Drawing.Size(100, 12)
        Me.labRenameOnly.TabIndex = 0
        Me.labRenameOnly.Tag = "2"
        Me.labRenameOnly.Text = "画面内容でリネーム"
        '
        'pnlFileName
        '
        Me.pnlFileName.AllowDrop = True
        Me.pnlFileName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pnlFileName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFileName.Controls.Add(Me.labFileNameRename)
        Me.pnlFileName.Controls.Add(Me.labFileName)
        Me.pnlFileName.Location = New System.Drawing.Point(6, 18)
        Me.pnlFileName.Name = "pnlFileName"
        Me.pnlFileName.Size = New System.Drawing.Size(153, 107)
        Me.pnlFileName.TabIndex = 0
        Me.pnlFileName.Tag = "0"
        '
        'labFileNameRename
        '
        Me.labFileNameRename.AutoSize = True
        Me.labFileNameRename.Location = New System.Drawing.Point(17, 63)
        Me.labFileNameRename.Name = "labFileNameRename"
        Me.labFileNameRename.Size = New System.Drawing.Size(116, 12)
        Me.labFileNameRename.TabIndex = 1
        Me.labFileNameRename.Tag = "0"
        Me.labFileNameRename.Text = "その後ファイルをリネーム"
        '
        'labFileName
        '
        Me.labFileName.AutoSize = True
        Me.labFileName.Location = New System.Drawing.Point(15, 32)
        Me.labFileName.Name = "labFileName"
        Me.labFileName.Size = New System.Drawing.Size(119, 12)
        Me.labFileName.TabIndex = 0
        Me.labFileName.Tag = "0"
        Me.labFileName.Text = "ファイル名からISBN検索"
        '
        'chkRename
        '
        Me.chkRename.AutoSize = True
        Me.chkRename.Checked = True
        Me.chkRename.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRename.Location = New System.Drawing.Point(422, 93)
        Me.chkRename.Name = "chkRename"
        Me.chkRename.Size = New System.Drawing.Size(61, 16)
        Me.chkRename.TabIndex = 39
        Me.chkRename.Text = "リネーム"
        Me.chkRename.UseVisualStyleBackColor = True
        '
        'btnClipFile
        '
        Me.btnClipFile.Enabled = False
        Me.btnClipFile.Location = New System.Drawing.Point(208, 421)
        Me.btnClipFile.Name = "btnClipFile"
        Me.btnClipFile.Size = New System.Drawing.Size(112, 23)
        Me.btnClipFile.TabIndex = 42
        Me.btnClipFile.Text = "名称クリップ(&F)"
        Me.btnClipFile.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AcceptButton = Me.btnSerch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 525)
        Me.Controls.Add(Me.btnClipFile)
        Me.Controls.Add(Me.chkRename)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnClipInfo)
        Me.Controls.Add(Me.chkCCode)
        Me.Controls.Add(Me.txtCCode)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.txtAdult)
        Me.Controls.Add(Me.labCcode4)
        Me.Controls.Add(Me.txtCcode4)
        Me.Controls.Add(Me.labCcode3)
        Me.Controls.Add(Me.txtCcode3)
        Me.Controls.Add(Me.labCcode2)
        Me.Controls.Add(Me.txtCcode2)
        Me.Controls.Add(Me.labCcode1)
        Me.Controls.Add(Me.txtCcode1)
        Me.Controls.Add(Me.btnSetting)
        Me.Controls.Add(Me.labScale)
        Me.Controls.Add(Me.txtScale)
        Me.Controls.Add(Me.labPublisher)
        Me.Controls.Add(Me.txtPublisher)
        Me.Controls.Add(Me.labAdult)
        Me.Controls.Add(Me.chkAdult)
        Me.Controls.Add(Me.labType)
        Me.Controls.Add(Me.txtType)
        Me.Controls.Add(Me.labDate)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.labISBN13)
        Me.Controls.Add(Me.txtISBN13)
        Me.Controls.Add(Me.labISBN10)
        Me.Controls.Add(Me.txtISBN10)
        Me.Controls.Add(Me.labTitle)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.labAuthor)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.labUrl)
        Me.Controls.Add(Me.txtUrl)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnSerch)
        Me.Controls.Add(Me.labIsbn)
        Me.Controls.Add(Me.txtIsbn)
        Me.Controls.Add(Me.gridDir)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "ISBN Titler"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.gridDir, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnlBarCode.ResumeLayout(False)
        Me.pnlBarCode.PerformLayout()
        Me.pnlRenameOnly.ResumeLayout(False)
        Me.pnlRenameOnly.PerformLayout()
        Me.pnlFileName.ResumeLayout(False)
        Me.pnlFileName.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents labCategory As System.Windows.Forms.Label
    Friend WithEvents btnSetting As System.Windows.Forms.Button
    Friend WithEvents labScale As System.Windows.Forms.Label
    Friend WithEvents txtScale As System.Windows.Forms.TextBox
    Friend WithEvents labPublisher As System.Windows.Forms.Label
    Friend WithEvents txtPublisher As System.Windows.Forms.TextBox
    Friend WithEvents labAdult As System.Windows.Forms.Label
    Friend WithEvents chkAdult As System.Windows.Forms.CheckBox
    Friend WithEvents labType As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents labDate As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents labISBN13 As System.Windows.Forms.Label
    Friend WithEvents txtISBN13 As System.Windows.Forms.TextBox
    Friend WithEvents labISBN10 As System.Windows.Forms.Label
    Friend WithEvents txtISBN10 As System.Windows.Forms.TextBox
    Friend WithEvents timAutoExec As System.Windows.Forms.Timer
    Friend WithEvents labTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents labAuthor As System.Windows.Forms.Label
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents labUrl As System.Windows.Forms.Label
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnSerch As System.Windows.Forms.Button
    Friend WithEvents labIsbn As System.Windows.Forms.Label
    Friend WithEvents txtIsbn As System.Windows.Forms.TextBox
    Friend WithEvents labCcode1 As System.Windows.Forms.Label
    Friend WithEvents txtCcode1 As System.Windows.Forms.TextBox
    Friend WithEvents labCcode2 As System.Windows.Forms.Label
    Friend WithEvents txtCcode2 As System.Windows.Forms.TextBox
    Friend WithEvents labCcode3 As System.Windows.Forms.Label
    Friend WithEvents txtCcode3 As System.Windows.Forms.TextBox
    Friend WithEvents labCcode4 As System.Windows.Forms.Label
    Friend WithEvents txtCcode4 As System.Windows.Forms.TextBox
    Friend WithEvents txtAdult As System.Windows.Forms.TextBox
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents txtCCode As System.Windows.Forms.TextBox
    Friend WithEvents chkCCode As System.Windows.Forms.CheckBox
    Friend WithEvents gridDir As System.Windows.Forms.DataGridView
    Friend WithEvents btnClipInfo As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlBarCode As System.Windows.Forms.Panel
    Friend WithEvents labBarCode As System.Windows.Forms.Label
    Friend WithEvents pnlRenameOnly As System.Windows.Forms.Panel
    Friend WithEvents labRenameOnly As System.Windows.Forms.Label
    Friend WithEvents pnlFileName As System.Windows.Forms.Panel
    Friend WithEvents labFileName As System.Windows.Forms.Label
    Friend WithEvents labFileNameRename As System.Windows.Forms.Label
    Friend WithEvents labBarCodeRename As System.Windows.Forms.Label
    Friend WithEvents chkRename As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClipFile As System.Windows.Forms.Button

End Class

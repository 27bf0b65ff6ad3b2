<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetting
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkTrimKakko = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnOkikaeChange = New System.Windows.Forms.Button()
        Me.txtOkikaeValue = New System.Windows.Forms.TextBox()
        Me.txtOkikaeKey = New System.Windows.Forms.TextBox()
        Me.chkOkikae = New System.Windows.Forms.CheckBox()
        Me.btnOkikaeDelete = New System.Windows.Forms.Button()
        Me.btnOkikaeAdd = New System.Windows.Forms.Button()
        Me.lstOkikae = New System.Windows.Forms.ListBox()
        Me.txtProxyPw = New System.Windows.Forms.TextBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.txtProxyId = New System.Windows.Forms.TextBox()
        Me.rad18Under = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkDetails = New System.Windows.Forms.CheckBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.rad18Over = New System.Windows.Forms.RadioButton()
        Me.chkAutoEnd = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkClipFile = New System.Windows.Forms.CheckBox()
        Me.chkStripbooks = New System.Windows.Forms.CheckBox()
        Me.chkAutoClipboard = New System.Windows.Forms.CheckBox()
        Me.chkDefaultPDFBackup = New System.Windows.Forms.CheckBox()
        Me.chkDefaultPDFInfo = New System.Windows.Forms.CheckBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.txtProxyUrl = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.chkProxy = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtIppan = New System.Windows.Forms.TextBox()
        Me.txt18Kin = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkVolumn = New System.Windows.Forms.CheckBox()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.chkFirst = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtVolumnFormat = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkVolumnWide = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkRemoveAuthorSpace = New System.Windows.Forms.CheckBox()
        Me.labVer = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.radBarCode = New System.Windows.Forms.RadioButton()
        Me.radFileName = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.numBarcodeMaxLimit = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.btnZbarImg = New System.Windows.Forms.Button()
        Me.chkReverse = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtZbarImg = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkFolderZip = New System.Windows.Forms.CheckBox()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.numBarcodeMaxLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "置き換え"
        '
        'chkTrimKakko
        '
        Me.chkTrimKakko.AutoSize = True
        Me.chkTrimKakko.Checked = True
        Me.chkTrimKakko.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrimKakko.Location = New System.Drawing.Point(118, 18)
        Me.chkTrimKakko.Name = "chkTrimKakko"
        Me.chkTrimKakko.Size = New System.Drawing.Size(72, 16)
        Me.chkTrimKakko.TabIndex = 1
        Me.chkTrimKakko.Text = "括弧除去"
        Me.chkTrimKakko.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "対象"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnOkikaeChange)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.txtOkikaeValue)
        Me.GroupBox5.Controls.Add(Me.txtOkikaeKey)
        Me.GroupBox5.Controls.Add(Me.chkOkikae)
        Me.GroupBox5.Controls.Add(Me.btnOkikaeDelete)
        Me.GroupBox5.Controls.Add(Me.btnOkikaeAdd)
        Me.GroupBox5.Controls.Add(Me.lstOkikae)
        Me.GroupBox5.Location = New System.Drawing.Point(13, 216)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(260, 158)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        '
        'btnOkikaeChange
        '
        Me.btnOkikaeChange.Location = New System.Drawing.Point(199, 99)
        Me.btnOkikaeChange.Name = "btnOkikaeChange"
        Me.btnOkikaeChange.Size = New System.Drawing.Size(50, 23)
        Me.btnOkikaeChange.TabIndex = 7
        Me.btnOkikaeChange.Text = "変更"
        Me.btnOkikaeChange.UseVisualStyleBackColor = True
        '
        'txtOkikaeValue
        '
        Me.txtOkikaeValue.Location = New System.Drawing.Point(62, 127)
        Me.txtOkikaeValue.MaxLength = 0
        Me.txtOkikaeValue.Name = "txtOkikaeValue"
        Me.txtOkikaeValue.Size = New System.Drawing.Size(128, 19)
        Me.txtOkikaeValue.TabIndex = 5
        '
        'txtOkikaeKey
        '
        Me.txtOkikaeKey.Location = New System.Drawing.Point(62, 102)
        Me.txtOkikaeKey.MaxLength = 0
        Me.txtOkikaeKey.Name = "txtOkikaeKey"
        Me.txtOkikaeKey.Size = New System.Drawing.Size(128, 19)
        Me.txtOkikaeKey.TabIndex = 3
        '
        'chkOkikae
        '
        Me.chkOkikae.AutoSize = True
        Me.chkOkikae.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkOkikae.Location = New System.Drawing.Point(7, 0)
        Me.chkOkikae.Name = "chkOkikae"
        Me.chkOkikae.Size = New System.Drawing.Size(66, 16)
        Me.chkOkikae.TabIndex = 0
        Me.chkOkikae.Text = "置き換え"
        Me.chkOkikae.UseVisualStyleBackColor = False
        '
        'btnOkikaeDelete
        '
        Me.btnOkikaeDelete.Enabled = False
        Me.btnOkikaeDelete.Location = New System.Drawing.Point(199, 73)
        Me.btnOkikaeDelete.Name = "btnOkikaeDelete"
        Me.btnOkikaeDelete.Size = New System.Drawing.Size(50, 23)
        Me.btnOkikaeDelete.TabIndex = 6
        Me.btnOkikaeDelete.Text = "削除"
        Me.btnOkikaeDelete.UseVisualStyleBackColor = True
        '
        'btnOkikaeAdd
        '
        Me.btnOkikaeAdd.Location = New System.Drawing.Point(199, 125)
        Me.btnOkikaeAdd.Name = "btnOkikaeAdd"
        Me.btnOkikaeAdd.Size = New System.Drawing.Size(50, 23)
        Me.btnOkikaeAdd.TabIndex = 8
        Me.btnOkikaeAdd.Text = "追加"
        Me.btnOkikaeAdd.UseVisualStyleBackColor = True
        '
        'lstOkikae
        '
        Me.lstOkikae.FormattingEnabled = True
        Me.lstOkikae.ItemHeight = 12
        Me.lstOkikae.Location = New System.Drawing.Point(13, 20)
        Me.lstOkikae.Name = "lstOkikae"
        Me.lstOkikae.Size = New System.Drawing.Size(180, 76)
        Me.lstOkikae.TabIndex = 1
        '
        'txtProxyPw
        '
        Me.txtProxyPw.Location = New System.Drawing.Point(69, 98)
        Me.txtProxyPw.MaxLength = 0
        Me.txtProxyPw.Name = "txtProxyPw"
        Me.txtProxyPw.Size = New System.Drawing.Size(147, 19)
        Me.txtProxyPw.TabIndex = 8
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label70.Location = New System.Drawing.Point(11, 101)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(52, 12)
        Me.Label70.TabIndex = 7
        Me.Label70.Text = "パスワード"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label71.Location = New System.Drawing.Point(11, 76)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(40, 12)
        Me.Label71.TabIndex = 5
        Me.Label71.Text = "認証ID"
        '
        'txtProxyId
        '
        Me.txtProxyId.Location = New System.Drawing.Point(69, 73)
        Me.txtProxyId.MaxLength = 0
        Me.txtProxyId.Name = "txtProxyId"
        Me.txtProxyId.Size = New System.Drawing.Size(147, 19)
        Me.txtProxyId.TabIndex = 6
        '
        'rad18Under
        '
        Me.rad18Under.AutoSize = True
        Me.rad18Under.Location = New System.Drawing.Point(182, 136)
        Me.rad18Under.Name = "rad18Under"
        Me.rad18Under.Size = New System.Drawing.Size(52, 16)
        Me.rad18Under.TabIndex = 9
        Me.rad18Under.TabStop = True
        Me.rad18Under.Text = "いいえ"
        Me.rad18Under.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 138)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "あなたは18才以上？"
        '
        'chkDetails
        '
        Me.chkDetails.AutoSize = True
        Me.chkDetails.Checked = True
        Me.chkDetails.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDetails.Location = New System.Drawing.Point(12, 66)
        Me.chkDetails.Name = "chkDetails"
        Me.chkDetails.Size = New System.Drawing.Size(128, 16)
        Me.chkDetails.TabIndex = 2
        Me.chkDetails.Text = "詳細データを取得する"
        Me.chkDetails.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Location = New System.Drawing.Point(295, 480)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 23)
        Me.btnReset.TabIndex = 10
        Me.btnReset.Text = "リセット"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'rad18Over
        '
        Me.rad18Over.AutoSize = True
        Me.rad18Over.Location = New System.Drawing.Point(133, 136)
        Me.rad18Over.Name = "rad18Over"
        Me.rad18Over.Size = New System.Drawing.Size(43, 16)
        Me.rad18Over.TabIndex = 8
        Me.rad18Over.TabStop = True
        Me.rad18Over.Text = "はい"
        Me.rad18Over.UseVisualStyleBackColor = True
        '
        'chkAutoEnd
        '
        Me.chkAutoEnd.AutoSize = True
        Me.chkAutoEnd.Checked = True
        Me.chkAutoEnd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoEnd.Location = New System.Drawing.Point(13, 63)
        Me.chkAutoEnd.Name = "chkAutoEnd"
        Me.chkAutoEnd.Size = New System.Drawing.Size(171, 16)
        Me.chkAutoEnd.TabIndex = 2
        Me.chkAutoEnd.Text = "ドロップ起動後は自動終了する"
        Me.chkAutoEnd.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkFolderZip)
        Me.GroupBox6.Controls.Add(Me.chkClipFile)
        Me.GroupBox6.Controls.Add(Me.chkStripbooks)
        Me.GroupBox6.Controls.Add(Me.chkAutoClipboard)
        Me.GroupBox6.Controls.Add(Me.chkDefaultPDFBackup)
        Me.GroupBox6.Controls.Add(Me.rad18Under)
        Me.GroupBox6.Controls.Add(Me.chkDefaultPDFInfo)
        Me.GroupBox6.Controls.Add(Me.rad18Over)
        Me.GroupBox6.Controls.Add(Me.Label4)
        Me.GroupBox6.Controls.Add(Me.chkDetails)
        Me.GroupBox6.Location = New System.Drawing.Point(283, 306)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(260, 163)
        Me.GroupBox6.TabIndex = 9
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "オプション"
        '
        'chkClipFile
        '
        Me.chkClipFile.AutoSize = True
        Me.chkClipFile.Checked = True
        Me.chkClipFile.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClipFile.Location = New System.Drawing.Point(169, 111)
        Me.chkClipFile.Name = "chkClipFile"
        Me.chkClipFile.Size = New System.Drawing.Size(79, 16)
        Me.chkClipFile.TabIndex = 6
        Me.chkClipFile.Text = "名称クリップ"
        Me.chkClipFile.UseVisualStyleBackColor = True
        '
        'chkStripbooks
        '
        Me.chkStripbooks.AutoSize = True
        Me.chkStripbooks.Checked = True
        Me.chkStripbooks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStripbooks.Location = New System.Drawing.Point(12, 44)
        Me.chkStripbooks.Name = "chkStripbooks"
        Me.chkStripbooks.Size = New System.Drawing.Size(157, 16)
        Me.chkStripbooks.TabIndex = 1
        Me.chkStripbooks.Text = "検索対象を「本」に限定する"
        Me.chkStripbooks.UseVisualStyleBackColor = True
        '
        'chkAutoClipboard
        '
        Me.chkAutoClipboard.AutoSize = True
        Me.chkAutoClipboard.Checked = True
        Me.chkAutoClipboard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoClipboard.Location = New System.Drawing.Point(12, 111)
        Me.chkAutoClipboard.Name = "chkAutoClipboard"
        Me.chkAutoClipboard.Size = New System.Drawing.Size(151, 16)
        Me.chkAutoClipboard.TabIndex = 5
        Me.chkAutoClipboard.Text = "検索結果をクリップボードへ"
        Me.chkAutoClipboard.UseVisualStyleBackColor = True
        '
        'chkDefaultPDFBackup
        '
        Me.chkDefaultPDFBackup.AutoSize = True
        Me.chkDefaultPDFBackup.Checked = True
        Me.chkDefaultPDFBackup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDefaultPDFBackup.Location = New System.Drawing.Point(176, 89)
        Me.chkDefaultPDFBackup.Name = "chkDefaultPDFBackup"
        Me.chkDefaultPDFBackup.Size = New System.Drawing.Size(74, 16)
        Me.chkDefaultPDFBackup.TabIndex = 4
        Me.chkDefaultPDFBackup.Text = "バックアップ"
        Me.chkDefaultPDFBackup.UseVisualStyleBackColor = True
        '
        'chkDefaultPDFInfo
        '
        Me.chkDefaultPDFInfo.AutoSize = True
        Me.chkDefaultPDFInfo.Checked = True
        Me.chkDefaultPDFInfo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDefaultPDFInfo.Location = New System.Drawing.Point(12, 89)
        Me.chkDefaultPDFInfo.Name = "chkDefaultPDFInfo"
        Me.chkDefaultPDFInfo.Size = New System.Drawing.Size(161, 16)
        Me.chkDefaultPDFInfo.TabIndex = 3
        Me.chkDefaultPDFInfo.Text = "PDFのプロパティにも反映する"
        Me.chkDefaultPDFInfo.UseVisualStyleBackColor = True
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label69.Location = New System.Drawing.Point(11, 51)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(33, 12)
        Me.Label69.TabIndex = 3
        Me.Label69.Text = "ポート"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.txtProxyPw)
        Me.GroupBox15.Controls.Add(Me.Label70)
        Me.GroupBox15.Controls.Add(Me.txtProxyId)
        Me.GroupBox15.Controls.Add(Me.Label71)
        Me.GroupBox15.Controls.Add(Me.txtProxyPort)
        Me.GroupBox15.Controls.Add(Me.Label69)
        Me.GroupBox15.Controls.Add(Me.txtProxyUrl)
        Me.GroupBox15.Controls.Add(Me.Label68)
        Me.GroupBox15.Controls.Add(Me.chkProxy)
        Me.GroupBox15.Location = New System.Drawing.Point(283, 12)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(260, 133)
        Me.GroupBox15.TabIndex = 6
        Me.GroupBox15.TabStop = False
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(69, 48)
        Me.txtProxyPort.MaxLength = 0
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(48, 19)
        Me.txtProxyPort.TabIndex = 4
        '
        'txtProxyUrl
        '
        Me.txtProxyUrl.Location = New System.Drawing.Point(69, 23)
        Me.txtProxyUrl.MaxLength = 0
        Me.txtProxyUrl.Name = "txtProxyUrl"
        Me.txtProxyUrl.Size = New System.Drawing.Size(178, 19)
        Me.txtProxyUrl.TabIndex = 2
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label68.Location = New System.Drawing.Point(11, 26)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(43, 12)
        Me.Label68.TabIndex = 1
        Me.Label68.Text = "プロキシ"
        '
        'chkProxy
        '
        Me.chkProxy.AutoSize = True
        Me.chkProxy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkProxy.Location = New System.Drawing.Point(9, 0)
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.Size = New System.Drawing.Size(86, 16)
        Me.chkProxy.TabIndex = 0
        Me.chkProxy.Text = "プロキシ設定"
        Me.chkProxy.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.txtIppan)
        Me.GroupBox4.Controls.Add(Me.txt18Kin)
        Me.GroupBox4.Location = New System.Drawing.Point(13, 161)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(260, 49)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "年齢制限設定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "18禁"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(117, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 12)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "一般"
        '
        'txtIppan
        '
        Me.txtIppan.Location = New System.Drawing.Point(149, 19)
        Me.txtIppan.Name = "txtIppan"
        Me.txtIppan.Size = New System.Drawing.Size(63, 19)
        Me.txtIppan.TabIndex = 3
        Me.txtIppan.Text = "一般"
        '
        'txt18Kin
        '
        Me.txt18Kin.Location = New System.Drawing.Point(41, 19)
        Me.txt18Kin.Name = "txt18Kin"
        Me.txt18Kin.Size = New System.Drawing.Size(65, 19)
        Me.txt18Kin.TabIndex = 1
        Me.txt18Kin.Text = "成年"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 25)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "テンプレート"
        '
        'chkVolumn
        '
        Me.chkVolumn.AutoSize = True
        Me.chkVolumn.Checked = True
        Me.chkVolumn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVolumn.Location = New System.Drawing.Point(13, 18)
        Me.chkVolumn.Name = "chkVolumn"
        Me.chkVolumn.Size = New System.Drawing.Size(90, 16)
        Me.chkVolumn.TabIndex = 0
        Me.chkVolumn.Text = "巻数置き換え"
        Me.chkVolumn.UseVisualStyleBackColor = True
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(71, 22)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(178, 19)
        Me.txtFilter.TabIndex = 1
        Me.txtFilter.Text = "(%8%c) [%a] %t (%d)(%3)"
        '
        'chkFirst
        '
        Me.chkFirst.AutoSize = True
        Me.chkFirst.Checked = True
        Me.chkFirst.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFirst.Location = New System.Drawing.Point(13, 18)
        Me.chkFirst.Name = "chkFirst"
        Me.chkFirst.Size = New System.Drawing.Size(139, 16)
        Me.chkFirst.TabIndex = 0
        Me.chkFirst.Text = "一人目の著者のみ採用"
        Me.chkFirst.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(469, 480)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtFilter)
        Me.GroupBox3.Location = New System.Drawing.Point(284, 245)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(260, 55)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "リネーム設定"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Location = New System.Drawing.Point(388, 480)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 11
        Me.btnApply.Text = "設定(&S)"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtVolumnFormat)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.chkVolumnWide)
        Me.GroupBox2.Controls.Add(Me.chkVolumn)
        Me.GroupBox2.Controls.Add(Me.chkTrimKakko)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 61)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 94)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "タイトル設定"
        '
        'txtVolumnFormat
        '
        Me.txtVolumnFormat.Location = New System.Drawing.Point(69, 62)
        Me.txtVolumnFormat.MaxLength = 0
        Me.txtVolumnFormat.Name = "txtVolumnFormat"
        Me.txtVolumnFormat.Size = New System.Drawing.Size(96, 19)
        Me.txtVolumnFormat.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(12, 65)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "巻数書式"
        '
        'chkVolumnWide
        '
        Me.chkVolumnWide.AutoSize = True
        Me.chkVolumnWide.Checked = True
        Me.chkVolumnWide.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVolumnWide.Location = New System.Drawing.Point(13, 40)
        Me.chkVolumnWide.Name = "chkVolumnWide"
        Me.chkVolumnWide.Size = New System.Drawing.Size(236, 16)
        Me.chkVolumnWide.TabIndex = 2
        Me.chkVolumnWide.Text = "タイトル末尾の数字も巻数対象(誤動作あり)"
        Me.chkVolumnWide.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 200
        Me.ToolTip1.ReshowDelay = 100
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkRemoveAuthorSpace)
        Me.GroupBox1.Controls.Add(Me.chkFirst)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 43)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "著者設定"
        '
        'chkRemoveAuthorSpace
        '
        Me.chkRemoveAuthorSpace.AutoSize = True
        Me.chkRemoveAuthorSpace.Checked = True
        Me.chkRemoveAuthorSpace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveAuthorSpace.Location = New System.Drawing.Point(163, 18)
        Me.chkRemoveAuthorSpace.Name = "chkRemoveAuthorSpace"
        Me.chkRemoveAuthorSpace.Size = New System.Drawing.Size(86, 16)
        Me.chkRemoveAuthorSpace.TabIndex = 1
        Me.chkRemoveAuthorSpace.Text = "スペース除去"
        Me.chkRemoveAuthorSpace.UseVisualStyleBackColor = True
        '
        'labVer
        '
        Me.labVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labVer.AutoSize = True
        Me.labVer.Location = New System.Drawing.Point(10, 493)
        Me.labVer.Name = "labVer"
        Me.labVer.Size = New System.Drawing.Size(23, 12)
        Me.labVer.TabIndex = 5
        Me.labVer.Text = "ver."
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.radBarCode)
        Me.GroupBox7.Controls.Add(Me.radFileName)
        Me.GroupBox7.Controls.Add(Me.chkAutoEnd)
        Me.GroupBox7.Location = New System.Drawing.Point(13, 380)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(260, 89)
        Me.GroupBox7.TabIndex = 4
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "アイコン時のドロップ対応"
        '
        'radBarCode
        '
        Me.radBarCode.AutoSize = True
        Me.radBarCode.Location = New System.Drawing.Point(13, 40)
        Me.radBarCode.Name = "radBarCode"
        Me.radBarCode.Size = New System.Drawing.Size(217, 16)
        Me.radBarCode.TabIndex = 1
        Me.radBarCode.TabStop = True
        Me.radBarCode.Text = "バーコード画像からISBN検索してリネーム"
        Me.radBarCode.UseVisualStyleBackColor = True
        '
        'radFileName
        '
        Me.radFileName.AutoSize = True
        Me.radFileName.Location = New System.Drawing.Point(13, 20)
        Me.radFileName.Name = "radFileName"
        Me.radFileName.Size = New System.Drawing.Size(192, 16)
        Me.radFileName.TabIndex = 0
        Me.radFileName.TabStop = True
        Me.radFileName.Text = "ファイル名からISBN検索してリネーム"
        Me.radFileName.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(111, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "判定時の先頭画像数"
        '
        'numBarcodeMaxLimit
        '
        Me.numBarcodeMaxLimit.Location = New System.Drawing.Point(128, 17)
        Me.numBarcodeMaxLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBarcodeMaxLimit.Name = "numBarcodeMaxLimit"
        Me.numBarcodeMaxLimit.Size = New System.Drawing.Size(50, 19)
        Me.numBarcodeMaxLimit.TabIndex = 1
        Me.numBarcodeMaxLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numBarcodeMaxLimit.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.btnZbarImg)
        Me.GroupBox8.Controls.Add(Me.chkReverse)
        Me.GroupBox8.Controls.Add(Me.Label7)
        Me.GroupBox8.Controls.Add(Me.txtZbarImg)
        Me.GroupBox8.Controls.Add(Me.Label6)
        Me.GroupBox8.Controls.Add(Me.numBarcodeMaxLimit)
        Me.GroupBox8.Controls.Add(Me.Label5)
        Me.GroupBox8.Location = New System.Drawing.Point(284, 151)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(260, 88)
        Me.GroupBox8.TabIndex = 7
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "バーコード判定"
        '
        'btnZbarImg
        '
        Me.btnZbarImg.Location = New System.Drawing.Point(205, 36)
        Me.btnZbarImg.Name = "btnZbarImg"
        Me.btnZbarImg.Size = New System.Drawing.Size(50, 23)
        Me.btnZbarImg.TabIndex = 6
        Me.btnZbarImg.Text = "参照"
        Me.btnZbarImg.UseVisualStyleBackColor = True
        '
        'chkReverse
        '
        Me.chkReverse.AutoSize = True
        Me.chkReverse.Location = New System.Drawing.Point(200, 19)
        Me.chkReverse.Name = "chkReverse"
        Me.chkReverse.Size = New System.Drawing.Size(48, 16)
        Me.chkReverse.TabIndex = 3
        Me.chkReverse.Text = "逆順"
        Me.chkReverse.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(180, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(12, 12)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "P"
        '
        'txtZbarImg
        '
        Me.txtZbarImg.BackColor = System.Drawing.SystemColors.Window
        Me.txtZbarImg.Location = New System.Drawing.Point(9, 59)
        Me.txtZbarImg.MaxLength = 0
        Me.txtZbarImg.Name = "txtZbarImg"
        Me.txtZbarImg.ReadOnly = True
        Me.txtZbarImg.Size = New System.Drawing.Size(245, 19)
        Me.txtZbarImg.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 12)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "zbarimgの場所"
        '
        'chkFolderZip
        '
        Me.chkFolderZip.AutoSize = True
        Me.chkFolderZip.Checked = True
        Me.chkFolderZip.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFolderZip.Location = New System.Drawing.Point(12, 22)
        Me.chkFolderZip.Name = "chkFolderZip"
        Me.chkFolderZip.Size = New System.Drawing.Size(197, 16)
        Me.chkFolderZip.TabIndex = 0
        Me.chkFolderZip.Text = "フォルダが対象の場合はZIP圧縮する"
        Me.chkFolderZip.UseVisualStyleBackColor = True
        '
        'frmSetting
        '
        Me.AcceptButton = Me.btnApply
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(556, 514)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.labVer)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox15)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "設定"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.numBarcodeMaxLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkTrimKakko As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOkikaeValue As System.Windows.Forms.TextBox
    Friend WithEvents txtOkikaeKey As System.Windows.Forms.TextBox
    Friend WithEvents chkOkikae As System.Windows.Forms.CheckBox
    Friend WithEvents btnOkikaeDelete As System.Windows.Forms.Button
    Friend WithEvents btnOkikaeAdd As System.Windows.Forms.Button
    Friend WithEvents lstOkikae As System.Windows.Forms.ListBox
    Friend WithEvents txtProxyPw As System.Windows.Forms.TextBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents txtProxyId As System.Windows.Forms.TextBox
    Friend WithEvents rad18Under As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkDetails As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents rad18Over As System.Windows.Forms.RadioButton
    Friend WithEvents chkAutoEnd As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyUrl As System.Windows.Forms.TextBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtIppan As System.Windows.Forms.TextBox
    Friend WithEvents txt18Kin As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkVolumn As System.Windows.Forms.CheckBox
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents chkFirst As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOkikaeChange As System.Windows.Forms.Button
    Friend WithEvents chkDefaultPDFInfo As System.Windows.Forms.CheckBox
    Friend WithEvents labVer As System.Windows.Forms.Label
    Friend WithEvents chkDefaultPDFBackup As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents radFileName As System.Windows.Forms.RadioButton
    Friend WithEvents radBarCode As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents numBarcodeMaxLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtZbarImg As System.Windows.Forms.TextBox
    Friend WithEvents btnZbarImg As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkAutoClipboard As System.Windows.Forms.CheckBox
    Friend WithEvents chkStripbooks As System.Windows.Forms.CheckBox
    Friend WithEvents chkReverse As System.Windows.Forms.CheckBox
    Friend WithEvents chkClipFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveAuthorSpace As System.Windows.Forms.CheckBox
    Friend WithEvents chkVolumnWide As System.Windows.Forms.CheckBox
    Friend WithEvents txtVolumnFormat As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkFolderZip As System.Windows.Forms.CheckBox

End Class

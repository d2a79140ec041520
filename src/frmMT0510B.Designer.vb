Partial Class frmMT0510B
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMT0510B))
        Me.CntHP = New cntHaedPanel.cntHeadPanel()
        Me.lbl処理区分 = New System.Windows.Forms.Label()
        Me.pnlKey = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt値引率 = New NnsTextBox.NnsTextBox()
        Me.rbn売単価 = New System.Windows.Forms.RadioButton()
        Me.rbn定価 = New System.Windows.Forms.RadioButton()
        Me.cboTOKUBAI = New System.Windows.Forms.ComboBox()
        Me.txtTOKUBAI = New NnsTextBox.NnsTextBox()
        Me.lbl特売CD = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSTIME_To = New NnsTextBox.NnsTextBox()
        Me.txtSDate_To = New NnsTextBox.NnsTextBox()
        Me.cboTenpo = New System.Windows.Forms.ComboBox()
        Me.txtTenpo = New NnsTextBox.NnsTextBox()
        Me.lblTenpoNM = New System.Windows.Forms.Label()
        Me.lblTenpoCD = New System.Windows.Forms.Label()
        Me.txtSTIME_From = New NnsTextBox.NnsTextBox()
        Me.txtSDate_From = New NnsTextBox.NnsTextBox()
        Me.lblSTIME = New System.Windows.Forms.Label()
        Me.lblSDate = New System.Windows.Forms.Label()
        Me.txtTOKUBAI_NM = New NnsTextBox.NnsTextBox()
        Me.mrsMEISAI = New GrapeCity.Win.ElTabelle.MultiRowSheet()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel()
        Me.lblTaxName = New System.Windows.Forms.Label()
        Me.pnlKey.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.mrsMEISAI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1013, 96)
        Me.CntHP.TabIndex = 1
        Me.CntHP.TabStop = False
        '
        'lbl処理区分
        '
        Me.lbl処理区分.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl処理区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl処理区分.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl処理区分.Location = New System.Drawing.Point(4, 62)
        Me.lbl処理区分.Name = "lbl処理区分"
        Me.lbl処理区分.Size = New System.Drawing.Size(256, 28)
        Me.lbl処理区分.TabIndex = 2
        Me.lbl処理区分.Text = "処理区分"
        '
        'pnlKey
        '
        Me.pnlKey.BackColor = System.Drawing.SystemColors.Control
        Me.pnlKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlKey.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlKey.Controls.Add(Me.GroupBox1)
        Me.pnlKey.Controls.Add(Me.cboTOKUBAI)
        Me.pnlKey.Controls.Add(Me.txtTOKUBAI)
        Me.pnlKey.Controls.Add(Me.lbl特売CD)
        Me.pnlKey.Controls.Add(Me.Label2)
        Me.pnlKey.Controls.Add(Me.Label1)
        Me.pnlKey.Controls.Add(Me.txtSTIME_To)
        Me.pnlKey.Controls.Add(Me.txtSDate_To)
        Me.pnlKey.Controls.Add(Me.cboTenpo)
        Me.pnlKey.Controls.Add(Me.txtTenpo)
        Me.pnlKey.Controls.Add(Me.lblTenpoNM)
        Me.pnlKey.Controls.Add(Me.lblTenpoCD)
        Me.pnlKey.Controls.Add(Me.txtSTIME_From)
        Me.pnlKey.Controls.Add(Me.txtSDate_From)
        Me.pnlKey.Controls.Add(Me.lblSTIME)
        Me.pnlKey.Controls.Add(Me.lblSDate)
        Me.pnlKey.Controls.Add(Me.txtTOKUBAI_NM)
        Me.pnlKey.Enabled = False
        Me.pnlKey.Location = New System.Drawing.Point(4, 94)
        Me.pnlKey.Name = "pnlKey"
        Me.pnlKey.Size = New System.Drawing.Size(1004, 98)
        Me.pnlKey.TabIndex = 0
        Me.pnlKey.TabStop = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txt値引率)
        Me.GroupBox1.Controls.Add(Me.rbn売単価)
        Me.GroupBox1.Controls.Add(Me.rbn定価)
        Me.GroupBox1.Location = New System.Drawing.Point(504, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(476, 40)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(28, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "値引の対象 :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(292, F実行)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "値引率 :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(448, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(F設定, F実行)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "％"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txt値引率
        '
        Me.txt値引率.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt値引率.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txt値引率.Location = New System.Drawing.Point(376, F実行)
        Me.txt値引率.MaxLength = 7
        Me.txt値引率.Name = "txt値引率"
        Me.txt値引率.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txt値引率.NnsDecimal = 2
        Me.txt値引率.NnsDefault = "0.00"
        Me.txt値引率.NnsErrValue = False
        Me.txt値引率.NnsExitCheck = True
        Me.txt値引率.NnsFormat = "#0.00"
        Me.txt値引率.NnsMaxByte = 32767
        Me.txt値引率.NnsMaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.txt値引率.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txt値引率.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値
        Me.txt値引率.NnsMsg = "入力の値が正しくありません"
        Me.txt値引率.NnsNextFocus = True
        Me.txt値引率.NnsOnlyChar = ""
        Me.txt値引率.NnsSelAll = True
        Me.txt値引率.Nnsﾏｲﾅｽ = False
        Me.txt値引率.Size = New System.Drawing.Size(68, F削除)
        Me.txt値引率.TabIndex = 2
        Me.txt値引率.Tag = "1"
        Me.txt値引率.Text = "0.00"
        Me.txt値引率.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rbn売単価
        '
        Me.rbn売単価.AutoSize = True
        Me.rbn売単価.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn売単価.Location = New System.Drawing.Point(216, F実行)
        Me.rbn売単価.Name = "rbn売単価"
        Me.rbn売単価.Size = New System.Drawing.Size(70, 19)
        Me.rbn売単価.TabIndex = 1
        Me.rbn売単価.Text = "売単価"
        Me.rbn売単価.UseVisualStyleBackColor = True
        '
        'rbn定価
        '
        Me.rbn定価.AutoSize = True
        Me.rbn定価.Checked = True
        Me.rbn定価.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn定価.Location = New System.Drawing.Point(136, F実行)
        Me.rbn定価.Name = "rbn定価"
        Me.rbn定価.Size = New System.Drawing.Size(55, 19)
        Me.rbn定価.TabIndex = 0
        Me.rbn定価.TabStop = True
        Me.rbn定価.Text = "定価"
        Me.rbn定価.UseVisualStyleBackColor = True
        '
        'cboTOKUBAI
        '
        Me.cboTOKUBAI.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboTOKUBAI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTOKUBAI.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboTOKUBAI.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboTOKUBAI.FormattingEnabled = True
        Me.cboTOKUBAI.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboTOKUBAI.Items.AddRange(New Object() {" 01 仕入", " 02 返品", " 03 値引", " 04 現金仕入", " 05 現金返品"})
        Me.cboTOKUBAI.Location = New System.Drawing.Point(156, 44)
        Me.cboTOKUBAI.MaxDropDownItems = F対外
        Me.cboTOKUBAI.Name = "cboTOKUBAI"
        Me.cboTOKUBAI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTOKUBAI.Size = New System.Drawing.Size(20, F削消)
        Me.cboTOKUBAI.TabIndex = 8
        Me.cboTOKUBAI.TabStop = False
        Me.cboTOKUBAI.Tag = "1"
        '
        'txtTOKUBAI
        '
        Me.txtTOKUBAI.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTOKUBAI.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTOKUBAI.Location = New System.Drawing.Point(100, 44)
        Me.txtTOKUBAI.MaxLength = 3
        Me.txtTOKUBAI.Name = "txtTOKUBAI"
        Me.txtTOKUBAI.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txtTOKUBAI.NnsDecimal = 0
        Me.txtTOKUBAI.NnsDefault = "0"
        Me.txtTOKUBAI.NnsErrValue = False
        Me.txtTOKUBAI.NnsExitCheck = True
        Me.txtTOKUBAI.NnsFormat = ""
        Me.txtTOKUBAI.NnsMaxByte = 32767
        Me.txtTOKUBAI.NnsMaxValue = New Decimal(New Integer() {999, 0, 0, 0})
        Me.txtTOKUBAI.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTOKUBAI.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値
        Me.txtTOKUBAI.NnsMsg = "特売番号は １ ～ ９９９ です"
        Me.txtTOKUBAI.NnsNextFocus = True
        Me.txtTOKUBAI.NnsOnlyChar = ""
        Me.txtTOKUBAI.NnsSelAll = True
        Me.txtTOKUBAI.Nnsﾏｲﾅｽ = False
        Me.txtTOKUBAI.Size = New System.Drawing.Size(56, F削除)
        Me.txtTOKUBAI.TabIndex = 1
        Me.txtTOKUBAI.Tag = "2"
        Me.txtTOKUBAI.Text = "123"
        Me.txtTOKUBAI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl特売CD
        '
        Me.lbl特売CD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl特売CD.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl特売CD.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl特売CD.Location = New System.Drawing.Point(4, 44)
        Me.lbl特売CD.Name = "lbl特売CD"
        Me.lbl特売CD.Size = New System.Drawing.Size(96, F削除)
        Me.lbl特売CD.TabIndex = F対外
        Me.lbl特売CD.Text = "特売番号*:"
        Me.lbl特売CD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(848, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, F削消)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "～"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(848, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, F削消)
        Me.Label1.TabIndex = F担当
        Me.Label1.Text = "～"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSTIME_To
        '
        Me.txtSTIME_To.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSTIME_To.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSTIME_To.Location = New System.Drawing.Point(880, 68)
        Me.txtSTIME_To.MaxLength = 5
        Me.txtSTIME_To.Name = "txtSTIME_To"
        Me.txtSTIME_To.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txtSTIME_To.NnsDecimal = 0
        Me.txtSTIME_To.NnsDefault = ""
        Me.txtSTIME_To.NnsErrValue = False
        Me.txtSTIME_To.NnsExitCheck = True
        Me.txtSTIME_To.NnsFormat = ""
        Me.txtSTIME_To.NnsMaxByte = 32767
        Me.txtSTIME_To.NnsMaxValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtSTIME_To.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtSTIME_To.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.時刻
        Me.txtSTIME_To.NnsMsg = ""
        Me.txtSTIME_To.NnsNextFocus = False
        Me.txtSTIME_To.NnsOnlyChar = ""
        Me.txtSTIME_To.NnsSelAll = True
        Me.txtSTIME_To.Nnsﾏｲﾅｽ = False
        Me.txtSTIME_To.Size = New System.Drawing.Size(100, F削除)
        Me.txtSTIME_To.TabIndex = 7
        Me.txtSTIME_To.Tag = "7"
        Me.txtSTIME_To.Text = "99:99"
        Me.txtSTIME_To.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSDate_To
        '
        Me.txtSDate_To.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSDate_To.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSDate_To.Location = New System.Drawing.Point(880, 44)
        Me.txtSDate_To.MaxLength = F対外
        Me.txtSDate_To.Name = "txtSDate_To"
        Me.txtSDate_To.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txtSDate_To.NnsDecimal = 0
        Me.txtSDate_To.NnsDefault = ""
        Me.txtSDate_To.NnsErrValue = False
        Me.txtSDate_To.NnsExitCheck = True
        Me.txtSDate_To.NnsFormat = "0000/00/00"
        Me.txtSDate_To.NnsMaxByte = 32767
        Me.txtSDate_To.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtSDate_To.NnsMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSDate_To.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.日付
        Me.txtSDate_To.NnsMsg = "入力の日付が正しくありません"
        Me.txtSDate_To.NnsNextFocus = True
        Me.txtSDate_To.NnsOnlyChar = ""
        Me.txtSDate_To.NnsSelAll = True
        Me.txtSDate_To.Nnsﾏｲﾅｽ = False
        Me.txtSDate_To.Size = New System.Drawing.Size(100, F削除)
        Me.txtSDate_To.TabIndex = 5
        Me.txtSDate_To.Tag = "5"
        Me.txtSDate_To.Text = "9999/99/99"
        Me.txtSDate_To.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboTenpo
        '
        Me.cboTenpo.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboTenpo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTenpo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboTenpo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboTenpo.FormattingEnabled = True
        Me.cboTenpo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboTenpo.Items.AddRange(New Object() {" 01 仕入", " 02 返品", " 03 値引", " 04 現金仕入", " 05 現金返品"})
        Me.cboTenpo.Location = New System.Drawing.Point(156, F実行)
        Me.cboTenpo.MaxDropDownItems = F対外
        Me.cboTenpo.Name = "cboTenpo"
        Me.cboTenpo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTenpo.Size = New System.Drawing.Size(20, F削消)
        Me.cboTenpo.TabIndex = 7
        Me.cboTenpo.TabStop = False
        Me.cboTenpo.Tag = "1"
        '
        'txtTenpo
        '
        Me.txtTenpo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTenpo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTenpo.Location = New System.Drawing.Point(100, F実行)
        Me.txtTenpo.MaxLength = 5
        Me.txtTenpo.Name = "txtTenpo"
        Me.txtTenpo.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txtTenpo.NnsDecimal = 0
        Me.txtTenpo.NnsDefault = "0"
        Me.txtTenpo.NnsErrValue = False
        Me.txtTenpo.NnsExitCheck = True
        Me.txtTenpo.NnsFormat = ""
        Me.txtTenpo.NnsMaxByte = 32767
        Me.txtTenpo.NnsMaxValue = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.txtTenpo.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTenpo.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値
        Me.txtTenpo.NnsMsg = "入力の値が正しくありません"
        Me.txtTenpo.NnsNextFocus = True
        Me.txtTenpo.NnsOnlyChar = ""
        Me.txtTenpo.NnsSelAll = True
        Me.txtTenpo.Nnsﾏｲﾅｽ = False
        Me.txtTenpo.Size = New System.Drawing.Size(56, F削除)
        Me.txtTenpo.TabIndex = 0
        Me.txtTenpo.Tag = "1"
        Me.txtTenpo.Text = "12345"
        Me.txtTenpo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTenpoNM
        '
        Me.lblTenpoNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTenpoNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoNM.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoNM.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpoNM.Location = New System.Drawing.Point(176, F実行)
        Me.lblTenpoNM.Name = "lblTenpoNM"
        Me.lblTenpoNM.Size = New System.Drawing.Size(184, F削消)
        Me.lblTenpoNM.TabIndex = F対外
        Me.lblTenpoNM.Text = "12345678901234567890"
        Me.lblTenpoNM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTenpoCD
        '
        Me.lblTenpoCD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoCD.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoCD.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpoCD.Location = New System.Drawing.Point(4, F実行)
        Me.lblTenpoCD.Name = "lblTenpoCD"
        Me.lblTenpoCD.Size = New System.Drawing.Size(96, F削除)
        Me.lblTenpoCD.TabIndex = 9
        Me.lblTenpoCD.Text = "店舗ｺｰﾄﾞ*:"
        Me.lblTenpoCD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSTIME_From
        '
        Me.txtSTIME_From.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSTIME_From.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSTIME_From.Location = New System.Drawing.Point(748, 68)
        Me.txtSTIME_From.MaxLength = 5
        Me.txtSTIME_From.Name = "txtSTIME_From"
        Me.txtSTIME_From.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txtSTIME_From.NnsDecimal = 0
        Me.txtSTIME_From.NnsDefault = ""
        Me.txtSTIME_From.NnsErrValue = False
        Me.txtSTIME_From.NnsExitCheck = True
        Me.txtSTIME_From.NnsFormat = ""
        Me.txtSTIME_From.NnsMaxByte = 32767
        Me.txtSTIME_From.NnsMaxValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtSTIME_From.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtSTIME_From.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.時刻
        Me.txtSTIME_From.NnsMsg = "入力の時刻が正しくありません"
        Me.txtSTIME_From.NnsNextFocus = True
        Me.txtSTIME_From.NnsOnlyChar = ""
        Me.txtSTIME_From.NnsSelAll = True
        Me.txtSTIME_From.Nnsﾏｲﾅｽ = False
        Me.txtSTIME_From.Size = New System.Drawing.Size(100, F削除)
        Me.txtSTIME_From.TabIndex = 6
        Me.txtSTIME_From.Tag = "6"
        Me.txtSTIME_From.Text = "99:99"
        Me.txtSTIME_From.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSDate_From
        '
        Me.txtSDate_From.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSDate_From.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSDate_From.Location = New System.Drawing.Point(748, 44)
        Me.txtSDate_From.MaxLength = F対外
        Me.txtSDate_From.Name = "txtSDate_From"
        Me.txtSDate_From.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txtSDate_From.NnsDecimal = 0
        Me.txtSDate_From.NnsDefault = ""
        Me.txtSDate_From.NnsErrValue = False
        Me.txtSDate_From.NnsExitCheck = True
        Me.txtSDate_From.NnsFormat = "0000/00/00"
        Me.txtSDate_From.NnsMaxByte = 32767
        Me.txtSDate_From.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtSDate_From.NnsMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSDate_From.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.日付
        Me.txtSDate_From.NnsMsg = "入力の日付が正しくありません"
        Me.txtSDate_From.NnsNextFocus = True
        Me.txtSDate_From.NnsOnlyChar = ""
        Me.txtSDate_From.NnsSelAll = True
        Me.txtSDate_From.Nnsﾏｲﾅｽ = False
        Me.txtSDate_From.Size = New System.Drawing.Size(100, F削除)
        Me.txtSDate_From.TabIndex = 4
        Me.txtSDate_From.Tag = "4"
        Me.txtSDate_From.Text = "9999/99/99"
        Me.txtSDate_From.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSTIME
        '
        Me.lblSTIME.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSTIME.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSTIME.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSTIME.Location = New System.Drawing.Point(648, 68)
        Me.lblSTIME.Name = "lblSTIME"
        Me.lblSTIME.Size = New System.Drawing.Size(100, F削除)
        Me.lblSTIME.TabIndex = F実行
        Me.lblSTIME.Text = "適用時刻:"
        Me.lblSTIME.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSDate
        '
        Me.lblSDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSDate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSDate.Location = New System.Drawing.Point(648, 44)
        Me.lblSDate.Name = "lblSDate"
        Me.lblSDate.Size = New System.Drawing.Size(100, F削除)
        Me.lblSDate.TabIndex = F検索
        Me.lblSDate.Text = "適用日付:"
        Me.lblSDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTOKUBAI_NM
        '
        Me.txtTOKUBAI_NM.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTOKUBAI_NM.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTOKUBAI_NM.Location = New System.Drawing.Point(176, 44)
        Me.txtTOKUBAI_NM.MaxLength = 50
        Me.txtTOKUBAI_NM.Name = "txtTOKUBAI_NM"
        Me.txtTOKUBAI_NM.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.なし
        Me.txtTOKUBAI_NM.NnsDecimal = 0
        Me.txtTOKUBAI_NM.NnsDefault = "0"
        Me.txtTOKUBAI_NM.NnsErrValue = False
        Me.txtTOKUBAI_NM.NnsExitCheck = True
        Me.txtTOKUBAI_NM.NnsFormat = ""
        Me.txtTOKUBAI_NM.NnsMaxByte = 32767
        Me.txtTOKUBAI_NM.NnsMaxValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTOKUBAI_NM.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTOKUBAI_NM.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.文字列
        Me.txtTOKUBAI_NM.NnsMsg = ""
        Me.txtTOKUBAI_NM.NnsNextFocus = True
        Me.txtTOKUBAI_NM.NnsOnlyChar = ""
        Me.txtTOKUBAI_NM.NnsSelAll = True
        Me.txtTOKUBAI_NM.Nnsﾏｲﾅｽ = False
        Me.txtTOKUBAI_NM.Size = New System.Drawing.Size(428, F削除)
        Me.txtTOKUBAI_NM.TabIndex = 2
        Me.txtTOKUBAI_NM.Tag = "3"
        Me.txtTOKUBAI_NM.Text = "12345678901234567890123456789012345678901234567890"
        '
        'mrsMEISAI
        '
        Me.mrsMEISAI.ColumnHeaders.AllowResize = GrapeCity.Win.ElTabelle.DirectionMode.Normal
        Me.mrsMEISAI.Data = CType(resources.GetObject("mrsMEISAI.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrsMEISAI.Location = New System.Drawing.Point(4, 208)
        Me.mrsMEISAI.MaxMRows = 0
        Me.mrsMEISAI.Name = "mrsMEISAI"
        Me.mrsMEISAI.RowFooters.MaxMFooters = 0
        Me.mrsMEISAI.RowHeaders.AllowResize = GrapeCity.Win.ElTabelle.DirectionMode.Normal
        Me.mrsMEISAI.RowHeaders.MaxMHeaders = 0
        Me.mrsMEISAI.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.mrsMEISAI.Size = New System.Drawing.Size(1004, 408)
        Me.mrsMEISAI.TabIndex = 28
        Me.mrsMEISAI.Text = "MultiRowSheet1"
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 29
        Me.CntFP.TabStop = False
        '
        'lblTaxName
        '
        Me.lblTaxName.AutoSize = True
        Me.lblTaxName.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTaxName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTaxName.Location = New System.Drawing.Point(824, 194)
        Me.lblTaxName.Name = "lblTaxName"
        Me.lblTaxName.Size = New System.Drawing.Size(83, F担当)
        Me.lblTaxName.TabIndex = 30
        Me.lblTaxName.Text = "価格は税込額"
        '
        'frmMT0510B
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTaxName)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.mrsMEISAI)
        Me.Controls.Add(Me.pnlKey)
        Me.Controls.Add(Me.lbl処理区分)
        Me.Controls.Add(Me.CntHP)
        Me.KeyPreview = True
        Me.Name = "frmMT0510"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "MT0510 特売入力処理"
        Me.pnlKey.ResumeLayout(False)
        Me.pnlKey.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.mrsMEISAI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

Partial Class frmMT2540
    Inherits System.Windows.Forms.Form

    '''<summary>
    '''デザイナーサポートに必要なメソッドです。このメソッドの内容を
    '''コード エディターで変更しないでください。
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.CntHP = New cntHaedPanel.cntHeadPanel
        Me.lblPrinter = New System.Windows.Forms.Label
        Me.lblPrnTitle = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbn_品番 = New System.Windows.Forms.RadioButton
        Me.rbn_商品コード = New System.Windows.Forms.RadioButton
        Me.lbl出力単位 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txt売上期間F = New NnsTextBox.NnsTextBox
        Me.lbl売上期間 = New System.Windows.Forms.Label
        Me.lbl選択件数_品番 = New System.Windows.Forms.Label
        Me.btn選択_品番 = New System.Windows.Forms.Button
        Me.lbl品番 = New System.Windows.Forms.Label
        Me.lbl選択件数_店舗 = New System.Windows.Forms.Label
        Me.btn選択_店舗 = New System.Windows.Forms.Button
        Me.lbl店舗 = New System.Windows.Forms.Label
        Me.txt売上期間T = New NnsTextBox.NnsTextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbn_在庫なし = New System.Windows.Forms.RadioButton
        Me.rbn_在庫あり = New System.Windows.Forms.RadioButton
        Me.rbn_すべて = New System.Windows.Forms.RadioButton
        Me.lbl出力対象 = New System.Windows.Forms.Label
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 4
        Me.CntFP.TabStop = False
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1012, 96)
        Me.CntHP.TabIndex = 0
        Me.CntHP.TabStop = False
        '
        'lblPrinter
        '
        Me.lblPrinter.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPrinter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPrinter.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrinter.Location = New System.Drawing.Point(68, 44)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.Size = New System.Drawing.Size(192, 16)
        Me.lblPrinter.TabIndex = 28
        Me.lblPrinter.Text = "NowPrinterName"
        '
        'lblPrnTitle
        '
        Me.lblPrnTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPrnTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPrnTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrnTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrnTitle.Location = New System.Drawing.Point(8, 44)
        Me.lblPrnTitle.Name = "lblPrnTitle"
        Me.lblPrnTitle.Size = New System.Drawing.Size(68, 16)
        Me.lblPrnTitle.TabIndex = 29
        Me.lblPrnTitle.Text = "ﾌﾟﾘﾝﾀｰ:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbn_品番)
        Me.GroupBox2.Controls.Add(Me.rbn_商品コード)
        Me.GroupBox2.Location = New System.Drawing.Point(414, 317)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(399, 46)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        '
        'rbn_品番
        '
        Me.rbn_品番.AutoSize = True
        Me.rbn_品番.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_品番.Location = New System.Drawing.Point(239, 12)
        Me.rbn_品番.Name = "rbn_品番"
        Me.rbn_品番.Size = New System.Drawing.Size(100, 28)
        Me.rbn_品番.TabIndex = 1
        Me.rbn_品番.TabStop = True
        Me.rbn_品番.Text = "品番別"
        Me.rbn_品番.UseVisualStyleBackColor = True
        '
        'rbn_商品コード
        '
        Me.rbn_商品コード.AutoSize = True
        Me.rbn_商品コード.Checked = True
        Me.rbn_商品コード.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_商品コード.Location = New System.Drawing.Point(28, 12)
        Me.rbn_商品コード.Name = "rbn_商品コード"
        Me.rbn_商品コード.Size = New System.Drawing.Size(172, 28)
        Me.rbn_商品コード.TabIndex = 0
        Me.rbn_商品コード.TabStop = True
        Me.rbn_商品コード.Text = "商品コード別"
        Me.rbn_商品コード.UseVisualStyleBackColor = True
        '
        'lbl出力単位
        '
        Me.lbl出力単位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl出力単位.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl出力単位.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl出力単位.Location = New System.Drawing.Point(202, 323)
        Me.lbl出力単位.Name = "lbl出力単位"
        Me.lbl出力単位.Size = New System.Drawing.Size(206, 40)
        Me.lbl出力単位.TabIndex = 7
        Me.lbl出力単位.Text = "出力単位:"
        Me.lbl出力単位.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(580, 243)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 27)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "～"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt売上期間F
        '
        Me.txt売上期間F.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt売上期間F.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txt売上期間F.Location = New System.Drawing.Point(414, 242)
        Me.txt売上期間F.MaxLength = 10
        Me.txt売上期間F.Name = "txt売上期間F"
        Me.txt売上期間F.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.CHAR_MODE_NONE
        Me.txt売上期間F.NnsDecimal = 0
        Me.txt売上期間F.NnsDefault = ""
        Me.txt売上期間F.NnsErrValue = False
        Me.txt売上期間F.NnsExitCheck = True
        Me.txt売上期間F.NnsFormat = "0000/00/00"
        Me.txt売上期間F.NnsMaxByte = 32767
        Me.txt売上期間F.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txt売上期間F.NnsMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txt売上期間F.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.USE_MODE_DATE
        Me.txt売上期間F.NnsMsg = "入力の日付が正しくありません"
        Me.txt売上期間F.NnsNextFocus = True
        Me.txt売上期間F.NnsOnlyChar = ""
        Me.txt売上期間F.NnsSelAll = True
        Me.txt売上期間F.Nnsﾏｲﾅｽ = False
        Me.txt売上期間F.Size = New System.Drawing.Size(162, 31)
        Me.txt売上期間F.TabIndex = 4
        Me.txt売上期間F.Tag = "9"
        Me.txt売上期間F.Text = "9999/99/99"
        Me.txt売上期間F.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl売上期間
        '
        Me.lbl売上期間.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl売上期間.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl売上期間.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl売上期間.Location = New System.Drawing.Point(202, 237)
        Me.lbl売上期間.Name = "lbl売上期間"
        Me.lbl売上期間.Size = New System.Drawing.Size(206, 40)
        Me.lbl売上期間.TabIndex = 3
        Me.lbl売上期間.Text = "売上期間*:"
        Me.lbl売上期間.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl選択件数_品番
        '
        Me.lbl選択件数_品番.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl選択件数_品番.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl選択件数_品番.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl選択件数_品番.Location = New System.Drawing.Point(523, 409)
        Me.lbl選択件数_品番.Name = "lbl選択件数_品番"
        Me.lbl選択件数_品番.Size = New System.Drawing.Size(121, 40)
        Me.lbl選択件数_品番.TabIndex = 11
        Me.lbl選択件数_品番.Text = "999件"
        Me.lbl選択件数_品番.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn選択_品番
        '
        Me.btn選択_品番.BackColor = System.Drawing.SystemColors.Control
        Me.btn選択_品番.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn選択_品番.Location = New System.Drawing.Point(412, 409)
        Me.btn選択_品番.Name = "btn選択_品番"
        Me.btn選択_品番.Size = New System.Drawing.Size(107, 40)
        Me.btn選択_品番.TabIndex = 10
        Me.btn選択_品番.Tag = "8"
        Me.btn選択_品番.Text = "選択"
        Me.btn選択_品番.UseVisualStyleBackColor = False
        '
        'lbl品番
        '
        Me.lbl品番.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl品番.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl品番.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl品番.Location = New System.Drawing.Point(202, 409)
        Me.lbl品番.Name = "lbl品番"
        Me.lbl品番.Size = New System.Drawing.Size(206, 40)
        Me.lbl品番.TabIndex = 9
        Me.lbl品番.Text = "品番:"
        Me.lbl品番.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl選択件数_店舗
        '
        Me.lbl選択件数_店舗.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl選択件数_店舗.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl選択件数_店舗.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl選択件数_店舗.Location = New System.Drawing.Point(523, 147)
        Me.lbl選択件数_店舗.Name = "lbl選択件数_店舗"
        Me.lbl選択件数_店舗.Size = New System.Drawing.Size(121, 40)
        Me.lbl選択件数_店舗.TabIndex = 2
        Me.lbl選択件数_店舗.Text = "999件"
        Me.lbl選択件数_店舗.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn選択_店舗
        '
        Me.btn選択_店舗.BackColor = System.Drawing.SystemColors.Control
        Me.btn選択_店舗.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn選択_店舗.Location = New System.Drawing.Point(412, 147)
        Me.btn選択_店舗.Name = "btn選択_店舗"
        Me.btn選択_店舗.Size = New System.Drawing.Size(107, 40)
        Me.btn選択_店舗.TabIndex = 1
        Me.btn選択_店舗.Tag = "8"
        Me.btn選択_店舗.Text = "選択"
        Me.btn選択_店舗.UseVisualStyleBackColor = False
        '
        'lbl店舗
        '
        Me.lbl店舗.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl店舗.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl店舗.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl店舗.Location = New System.Drawing.Point(202, 147)
        Me.lbl店舗.Name = "lbl店舗"
        Me.lbl店舗.Size = New System.Drawing.Size(206, 40)
        Me.lbl店舗.TabIndex = 0
        Me.lbl店舗.Text = "店舗:"
        Me.lbl店舗.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt売上期間T
        '
        Me.txt売上期間T.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt売上期間T.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txt売上期間T.Location = New System.Drawing.Point(609, 242)
        Me.txt売上期間T.MaxLength = 10
        Me.txt売上期間T.Name = "txt売上期間T"
        Me.txt売上期間T.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.CHAR_MODE_NONE
        Me.txt売上期間T.NnsDecimal = 0
        Me.txt売上期間T.NnsDefault = ""
        Me.txt売上期間T.NnsErrValue = False
        Me.txt売上期間T.NnsExitCheck = True
        Me.txt売上期間T.NnsFormat = "0000/00/00"
        Me.txt売上期間T.NnsMaxByte = 32767
        Me.txt売上期間T.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txt売上期間T.NnsMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txt売上期間T.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.USE_MODE_DATE
        Me.txt売上期間T.NnsMsg = "入力の日付が正しくありません"
        Me.txt売上期間T.NnsNextFocus = True
        Me.txt売上期間T.NnsOnlyChar = ""
        Me.txt売上期間T.NnsSelAll = True
        Me.txt売上期間T.Nnsﾏｲﾅｽ = False
        Me.txt売上期間T.Size = New System.Drawing.Size(162, 31)
        Me.txt売上期間T.TabIndex = 6
        Me.txt売上期間T.Tag = "9"
        Me.txt売上期間T.Text = "9999/99/99"
        Me.txt売上期間T.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbn_在庫なし)
        Me.GroupBox1.Controls.Add(Me.rbn_在庫あり)
        Me.GroupBox1.Controls.Add(Me.rbn_すべて)
        Me.GroupBox1.Location = New System.Drawing.Point(414, 488)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(483, 46)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'rbn_在庫なし
        '
        Me.rbn_在庫なし.AutoSize = True
        Me.rbn_在庫なし.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_在庫なし.Location = New System.Drawing.Point(185, 13)
        Me.rbn_在庫なし.Name = "rbn_在庫なし"
        Me.rbn_在庫なし.Size = New System.Drawing.Size(124, 28)
        Me.rbn_在庫なし.TabIndex = 1
        Me.rbn_在庫なし.Text = "在庫なし"
        Me.rbn_在庫なし.UseVisualStyleBackColor = True
        '
        'rbn_在庫あり
        '
        Me.rbn_在庫あり.AutoSize = True
        Me.rbn_在庫あり.Checked = True
        Me.rbn_在庫あり.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_在庫あり.Location = New System.Drawing.Point(28, 13)
        Me.rbn_在庫あり.Name = "rbn_在庫あり"
        Me.rbn_在庫あり.Size = New System.Drawing.Size(124, 28)
        Me.rbn_在庫あり.TabIndex = 0
        Me.rbn_在庫あり.TabStop = True
        Me.rbn_在庫あり.Text = "在庫あり"
        Me.rbn_在庫あり.UseVisualStyleBackColor = True
        '
        'rbn_すべて
        '
        Me.rbn_すべて.AutoSize = True
        Me.rbn_すべて.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_すべて.Location = New System.Drawing.Point(346, 13)
        Me.rbn_すべて.Name = "rbn_すべて"
        Me.rbn_すべて.Size = New System.Drawing.Size(100, 28)
        Me.rbn_すべて.TabIndex = 2
        Me.rbn_すべて.Text = "すべて"
        Me.rbn_すべて.UseVisualStyleBackColor = True
        '
        'lbl出力対象
        '
        Me.lbl出力対象.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl出力対象.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl出力対象.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl出力対象.Location = New System.Drawing.Point(202, 494)
        Me.lbl出力対象.Name = "lbl出力対象"
        Me.lbl出力対象.Size = New System.Drawing.Size(206, 40)
        Me.lbl出力対象.TabIndex = 12
        Me.lbl出力対象.Text = "出力対象:"
        Me.lbl出力対象.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmMT2540
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbl出力対象)
        Me.Controls.Add(Me.txt売上期間T)
        Me.Controls.Add(Me.lbl選択件数_店舗)
        Me.Controls.Add(Me.btn選択_店舗)
        Me.Controls.Add(Me.lbl店舗)
        Me.Controls.Add(Me.lbl選択件数_品番)
        Me.Controls.Add(Me.btn選択_品番)
        Me.Controls.Add(Me.lbl品番)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt売上期間F)
        Me.Controls.Add(Me.lbl売上期間)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.lbl出力単位)
        Me.Controls.Add(Me.lblPrinter)
        Me.Controls.Add(Me.lblPrnTitle)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.CntFP)
        Me.KeyPreview = True
        Me.Name = "frmMT2540"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "MT2540ファーストセラー"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents lblPrnTitle As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbn_品番 As System.Windows.Forms.RadioButton
    Friend WithEvents rbn_商品コード As System.Windows.Forms.RadioButton
    Friend WithEvents lbl出力単位 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class

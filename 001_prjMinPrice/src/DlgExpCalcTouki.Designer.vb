<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgExpCalcTouki
#Region "Windows フォーム デザイナ生成のコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents _Opt_2 As System.Windows.Forms.RadioButton
	Public WithEvents _Opt_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Opt_0 As System.Windows.Forms.RadioButton
	Public WithEvents fra施工時期 As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
    Public WithEvents cboTiiki As System.Windows.Forms.ComboBox
    Public WithEvents Cbohosei As System.Windows.Forms.ComboBox
	Public WithEvents TxtPer As System.Windows.Forms.TextBox
	Public WithEvents Lbl冬季率 As System.Windows.Forms.Label
	Public WithEvents _LblHosei_5 As System.Windows.Forms.Label
	Public WithEvents _LblHosei_2 As System.Windows.Forms.Label
	Public WithEvents _LblHosei_6 As System.Windows.Forms.Label
	Public WithEvents _LblHosei_4 As System.Windows.Forms.Label
	Public WithEvents _LblHosei_3 As System.Windows.Forms.Label
	Public WithEvents Lbl補正係数 As System.Windows.Forms.Label
	Public WithEvents _LblHosei_1 As System.Windows.Forms.Label
	Public WithEvents _LblHosei_0 As System.Windows.Forms.Label
	Public WithEvents fra冬季補正 As System.Windows.Forms.GroupBox
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.fra施工時期 = New System.Windows.Forms.GroupBox
        Me._Opt_2 = New System.Windows.Forms.RadioButton
        Me._Opt_1 = New System.Windows.Forms.RadioButton
        Me._Opt_0 = New System.Windows.Forms.RadioButton
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fra冬季補正 = New System.Windows.Forms.GroupBox
        Me.lblLine1 = New System.Windows.Forms.Label
        Me.lblLine0 = New System.Windows.Forms.Label
        Me.dtp1 = New System.Windows.Forms.DateTimePicker
        Me.dtp0 = New System.Windows.Forms.DateTimePicker
        Me.cboTiiki = New System.Windows.Forms.ComboBox
        Me.Cbohosei = New System.Windows.Forms.ComboBox
        Me.TxtPer = New System.Windows.Forms.TextBox
        Me.Lbl冬季率 = New System.Windows.Forms.Label
        Me._LblHosei_5 = New System.Windows.Forms.Label
        Me._LblHosei_2 = New System.Windows.Forms.Label
        Me._LblHosei_6 = New System.Windows.Forms.Label
        Me._LblHosei_4 = New System.Windows.Forms.Label
        Me._LblHosei_3 = New System.Windows.Forms.Label
        Me.Lbl補正係数 = New System.Windows.Forms.Label
        Me._LblHosei_1 = New System.Windows.Forms.Label
        Me._LblHosei_0 = New System.Windows.Forms.Label
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.fra施工時期.SuspendLayout()
        Me.fra冬季補正.SuspendLayout()
        Me.SuspendLayout()
        '
        'fra施工時期
        '
        Me.fra施工時期.BackColor = System.Drawing.SystemColors.Control
        Me.fra施工時期.Controls.Add(Me._Opt_2)
        Me.fra施工時期.Controls.Add(Me._Opt_1)
        Me.fra施工時期.Controls.Add(Me._Opt_0)
        Me.fra施工時期.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra施工時期.Location = New System.Drawing.Point(8, 8)
        Me.fra施工時期.Name = "fra施工時期"
        Me.fra施工時期.Padding = New System.Windows.Forms.Padding(0)
        Me.fra施工時期.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra施工時期.Size = New System.Drawing.Size(425, 105)
        Me.fra施工時期.TabIndex = 20
        Me.fra施工時期.TabStop = False
        Me.fra施工時期.Text = "補正方法の選択"
        '
        '_Opt_2
        '
        Me._Opt_2.BackColor = System.Drawing.SystemColors.Control
        Me._Opt_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Opt_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Opt_2.Location = New System.Drawing.Point(16, 72)
        Me._Opt_2.Name = "_Opt_2"
        Me._Opt_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Opt_2.Size = New System.Drawing.Size(97, 17)
        Me._Opt_2.TabIndex = 4
        Me._Opt_2.TabStop = True
        Me._Opt_2.Text = "緊急工事"
        Me._Opt_2.UseVisualStyleBackColor = False
        '
        '_Opt_1
        '
        Me._Opt_1.BackColor = System.Drawing.SystemColors.Control
        Me._Opt_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Opt_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Opt_1.Location = New System.Drawing.Point(16, 48)
        Me._Opt_1.Name = "_Opt_1"
        Me._Opt_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Opt_1.Size = New System.Drawing.Size(97, 17)
        Me._Opt_1.TabIndex = 3
        Me._Opt_1.TabStop = True
        Me._Opt_1.Text = "冬季補正"
        Me._Opt_1.UseVisualStyleBackColor = False
        '
        '_Opt_0
        '
        Me._Opt_0.BackColor = System.Drawing.SystemColors.Control
        Me._Opt_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Opt_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Opt_0.Location = New System.Drawing.Point(16, 24)
        Me._Opt_0.Name = "_Opt_0"
        Me._Opt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Opt_0.Size = New System.Drawing.Size(97, 17)
        Me._Opt_0.TabIndex = 2
        Me._Opt_0.TabStop = True
        Me._Opt_0.Text = "補正なし"
        Me._Opt_0.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(448, 48)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(94, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(448, 16)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(94, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fra冬季補正
        '
        Me.fra冬季補正.BackColor = System.Drawing.SystemColors.Control
        Me.fra冬季補正.Controls.Add(Me.lblLine1)
        Me.fra冬季補正.Controls.Add(Me.lblLine0)
        Me.fra冬季補正.Controls.Add(Me.dtp1)
        Me.fra冬季補正.Controls.Add(Me.dtp0)
        Me.fra冬季補正.Controls.Add(Me.cboTiiki)
        Me.fra冬季補正.Controls.Add(Me.Cbohosei)
        Me.fra冬季補正.Controls.Add(Me.TxtPer)
        Me.fra冬季補正.Controls.Add(Me.Lbl冬季率)
        Me.fra冬季補正.Controls.Add(Me._LblHosei_5)
        Me.fra冬季補正.Controls.Add(Me._LblHosei_2)
        Me.fra冬季補正.Controls.Add(Me._LblHosei_6)
        Me.fra冬季補正.Controls.Add(Me._LblHosei_4)
        Me.fra冬季補正.Controls.Add(Me._LblHosei_3)
        Me.fra冬季補正.Controls.Add(Me.Lbl補正係数)
        Me.fra冬季補正.Controls.Add(Me._LblHosei_1)
        Me.fra冬季補正.Controls.Add(Me._LblHosei_0)
        Me.fra冬季補正.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra冬季補正.Location = New System.Drawing.Point(8, 128)
        Me.fra冬季補正.Name = "fra冬季補正"
        Me.fra冬季補正.Padding = New System.Windows.Forms.Padding(0)
        Me.fra冬季補正.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra冬季補正.Size = New System.Drawing.Size(537, 171)
        Me.fra冬季補正.TabIndex = 10
        Me.fra冬季補正.TabStop = False
        Me.fra冬季補正.Text = " 冬季補正 "
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.SystemColors.Window
        Me.lblLine1.Location = New System.Drawing.Point(214, 15)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(1, 151)
        Me.lblLine1.TabIndex = 23
        '
        'lblLine0
        '
        Me.lblLine0.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblLine0.Location = New System.Drawing.Point(213, 14)
        Me.lblLine0.Name = "lblLine0"
        Me.lblLine0.Size = New System.Drawing.Size(1, 151)
        Me.lblLine0.TabIndex = 22
        '
        'dtp1
        '
        Me.dtp1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp1.Location = New System.Drawing.Point(432, 77)
        Me.dtp1.Name = "dtp1"
        Me.dtp1.Size = New System.Drawing.Size(89, 19)
        Me.dtp1.TabIndex = 8
        '
        'dtp0
        '
        Me.dtp0.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp0.Location = New System.Drawing.Point(312, 77)
        Me.dtp0.Name = "dtp0"
        Me.dtp0.Size = New System.Drawing.Size(89, 19)
        Me.dtp0.TabIndex = 21
        '
        'cboTiiki
        '
        Me.cboTiiki.BackColor = System.Drawing.SystemColors.Window
        Me.cboTiiki.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTiiki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTiiki.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTiiki.Location = New System.Drawing.Point(312, 47)
        Me.cboTiiki.Name = "cboTiiki"
        Me.cboTiiki.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTiiki.Size = New System.Drawing.Size(209, 20)
        Me.cboTiiki.TabIndex = 6
        '
        'Cbohosei
        '
        Me.Cbohosei.BackColor = System.Drawing.SystemColors.Window
        Me.Cbohosei.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cbohosei.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbohosei.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cbohosei.Location = New System.Drawing.Point(376, 136)
        Me.Cbohosei.Name = "Cbohosei"
        Me.Cbohosei.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cbohosei.Size = New System.Drawing.Size(145, 20)
        Me.Cbohosei.TabIndex = 9
        '
        'TxtPer
        '
        Me.TxtPer.AcceptsReturn = True
        Me.TxtPer.BackColor = System.Drawing.SystemColors.Window
        Me.TxtPer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPer.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtPer.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtPer.Location = New System.Drawing.Point(80, 21)
        Me.TxtPer.MaxLength = 4
        Me.TxtPer.Name = "TxtPer"
        Me.TxtPer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtPer.Size = New System.Drawing.Size(41, 19)
        Me.TxtPer.TabIndex = 5
        Me.TxtPer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl冬季率
        '
        Me.Lbl冬季率.AutoSize = True
        Me.Lbl冬季率.BackColor = System.Drawing.SystemColors.Control
        Me.Lbl冬季率.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl冬季率.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Lbl冬季率.Location = New System.Drawing.Point(224, 24)
        Me.Lbl冬季率.Name = "Lbl冬季率"
        Me.Lbl冬季率.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl冬季率.Size = New System.Drawing.Size(71, 12)
        Me.Lbl冬季率.TabIndex = 19
        Me.Lbl冬季率.Text = "冬 季 率 ＝"
        '
        '_LblHosei_5
        '
        Me._LblHosei_5.AutoSize = True
        Me._LblHosei_5.BackColor = System.Drawing.SystemColors.Control
        Me._LblHosei_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblHosei_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblHosei_5.Location = New System.Drawing.Point(408, 80)
        Me._LblHosei_5.Name = "_LblHosei_5"
        Me._LblHosei_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblHosei_5.Size = New System.Drawing.Size(17, 12)
        Me._LblHosei_5.TabIndex = 18
        Me._LblHosei_5.Text = "～"
        '
        '_LblHosei_2
        '
        Me._LblHosei_2.AutoSize = True
        Me._LblHosei_2.BackColor = System.Drawing.SystemColors.Control
        Me._LblHosei_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblHosei_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblHosei_2.Location = New System.Drawing.Point(16, 56)
        Me._LblHosei_2.Name = "_LblHosei_2"
        Me._LblHosei_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblHosei_2.Size = New System.Drawing.Size(173, 12)
        Me._LblHosei_2.TabIndex = 17
        Me._LblHosei_2.Text = "補正率 ＝ 冬季率 × 補正係数"
        '
        '_LblHosei_6
        '
        Me._LblHosei_6.AutoSize = True
        Me._LblHosei_6.BackColor = System.Drawing.SystemColors.Control
        Me._LblHosei_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblHosei_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblHosei_6.Location = New System.Drawing.Point(248, 140)
        Me._LblHosei_6.Name = "_LblHosei_6"
        Me._LblHosei_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblHosei_6.Size = New System.Drawing.Size(125, 12)
        Me._LblHosei_6.TabIndex = 16
        Me._LblHosei_6.Text = "積雪寒冷地域の区分："
        '
        '_LblHosei_4
        '
        Me._LblHosei_4.AutoSize = True
        Me._LblHosei_4.BackColor = System.Drawing.SystemColors.Control
        Me._LblHosei_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblHosei_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblHosei_4.Location = New System.Drawing.Point(248, 80)
        Me._LblHosei_4.Name = "_LblHosei_4"
        Me._LblHosei_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblHosei_4.Size = New System.Drawing.Size(65, 12)
        Me._LblHosei_4.TabIndex = 15
        Me._LblHosei_4.Text = "工    期："
        '
        '_LblHosei_3
        '
        Me._LblHosei_3.AutoSize = True
        Me._LblHosei_3.BackColor = System.Drawing.SystemColors.Control
        Me._LblHosei_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblHosei_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblHosei_3.Location = New System.Drawing.Point(248, 51)
        Me._LblHosei_3.Name = "_LblHosei_3"
        Me._LblHosei_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblHosei_3.Size = New System.Drawing.Size(65, 12)
        Me._LblHosei_3.TabIndex = 14
        Me._LblHosei_3.Text = "運用地域："
        '
        'Lbl補正係数
        '
        Me.Lbl補正係数.AutoSize = True
        Me.Lbl補正係数.BackColor = System.Drawing.SystemColors.Control
        Me.Lbl補正係数.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl補正係数.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Lbl補正係数.Location = New System.Drawing.Point(224, 115)
        Me.Lbl補正係数.Name = "Lbl補正係数"
        Me.Lbl補正係数.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl補正係数.Size = New System.Drawing.Size(71, 12)
        Me.Lbl補正係数.TabIndex = 13
        Me.Lbl補正係数.Text = "補正係数 ＝"
        '
        '_LblHosei_1
        '
        Me._LblHosei_1.AutoSize = True
        Me._LblHosei_1.BackColor = System.Drawing.SystemColors.Control
        Me._LblHosei_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblHosei_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblHosei_1.Location = New System.Drawing.Point(128, 24)
        Me._LblHosei_1.Name = "_LblHosei_1"
        Me._LblHosei_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblHosei_1.Size = New System.Drawing.Size(17, 12)
        Me._LblHosei_1.TabIndex = 12
        Me._LblHosei_1.Text = "％"
        '
        '_LblHosei_0
        '
        Me._LblHosei_0.AutoSize = True
        Me._LblHosei_0.BackColor = System.Drawing.SystemColors.Control
        Me._LblHosei_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblHosei_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._LblHosei_0.Location = New System.Drawing.Point(16, 24)
        Me._LblHosei_0.Name = "_LblHosei_0"
        Me._LblHosei_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblHosei_0.Size = New System.Drawing.Size(65, 12)
        Me._LblHosei_0.TabIndex = 11
        Me._LblHosei_0.Text = "補 正 率："
        '
        'DlgExpCalcTouki
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(551, 309)
        Me.Controls.Add(Me.fra施工時期)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fra冬季補正)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgExpCalcTouki"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hlp.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "施工時期、工事期間などによる補正"
        Me.fra施工時期.ResumeLayout(False)
        Me.fra冬季補正.ResumeLayout(False)
        Me.fra冬季補正.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents dtp1 As System.Windows.Forms.DateTimePicker
	Public WithEvents dtp0 As System.Windows.Forms.DateTimePicker
	Public WithEvents lblLine0 As System.Windows.Forms.Label
	Public WithEvents lblLine1 As System.Windows.Forms.Label
    Public WithEvents hlp As System.Windows.Forms.HelpProvider
#End Region
End Class

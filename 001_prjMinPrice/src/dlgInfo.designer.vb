<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgInfo
    Inherits System.Windows.Forms.Form

    'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents _optAdjustError_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optAdjustError_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optAdjustError_1 As System.Windows.Forms.RadioButton
    Public WithEvents fraAdjustError As System.Windows.Forms.GroupBox
    Public WithEvents _optMethod_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optMethod_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optMethod_0 As System.Windows.Forms.RadioButton
    Public WithEvents fratMethod As System.Windows.Forms.GroupBox
    Public WithEvents txtPrice As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents fraPrice As System.Windows.Forms.GroupBox
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents cboOrder As System.Windows.Forms.ComboBox
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents optAdjustError As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents optMethod As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraPrice = New System.Windows.Forms.GroupBox
        Me.fraAdjustError = New System.Windows.Forms.GroupBox
        Me._optAdjustError_2 = New System.Windows.Forms.RadioButton
        Me._optAdjustError_0 = New System.Windows.Forms.RadioButton
        Me._optAdjustError_1 = New System.Windows.Forms.RadioButton
        Me.fratMethod = New System.Windows.Forms.GroupBox
        Me._optMethod_2 = New System.Windows.Forms.RadioButton
        Me._optMethod_1 = New System.Windows.Forms.RadioButton
        Me._optMethod_0 = New System.Windows.Forms.RadioButton
        Me.txtPrice = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.cboOrder = New System.Windows.Forms.ComboBox
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.optAdjustError = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optMethod = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.lblTax = New System.Windows.Forms.Label
        Me.txtTax = New System.Windows.Forms.TextBox
        Me.lblTabB = New System.Windows.Forms.Label
        Me.fraPrice.SuspendLayout()
        Me.fraAdjustError.SuspendLayout()
        Me.fratMethod.SuspendLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optAdjustError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optMethod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(334, 383)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(94, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(232, 383)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(94, 24)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fraPrice
        '
        Me.fraPrice.BackColor = System.Drawing.SystemColors.Control
        Me.fraPrice.Controls.Add(Me.fraAdjustError)
        Me.fraPrice.Controls.Add(Me.fratMethod)
        Me.fraPrice.Controls.Add(Me.txtPrice)
        Me.fraPrice.Controls.Add(Me.Label2)
        Me.fraPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPrice.Location = New System.Drawing.Point(16, 108)
        Me.fraPrice.Name = "fraPrice"
        Me.fraPrice.Padding = New System.Windows.Forms.Padding(0)
        Me.fraPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPrice.Size = New System.Drawing.Size(412, 264)
        Me.fraPrice.TabIndex = 2
        Me.fraPrice.TabStop = False
        Me.fraPrice.Text = "価格の設定"
        '
        'fraAdjustError
        '
        Me.fraAdjustError.BackColor = System.Drawing.SystemColors.Control
        Me.fraAdjustError.Controls.Add(Me._optAdjustError_2)
        Me.fraAdjustError.Controls.Add(Me._optAdjustError_0)
        Me.fraAdjustError.Controls.Add(Me._optAdjustError_1)
        Me.fraAdjustError.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAdjustError.Location = New System.Drawing.Point(17, 136)
        Me.fraAdjustError.Name = "fraAdjustError"
        Me.fraAdjustError.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAdjustError.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAdjustError.Size = New System.Drawing.Size(377, 114)
        Me.fraAdjustError.TabIndex = 16
        Me.fraAdjustError.TabStop = False
        Me.fraAdjustError.Text = "誤差調整方法"
        '
        '_optAdjustError_2
        '
        Me._optAdjustError_2.AutoSize = True
        Me._optAdjustError_2.BackColor = System.Drawing.SystemColors.Control
        Me._optAdjustError_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAdjustError_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAdjustError.SetIndex(Me._optAdjustError_2, CType(2, Short))
        Me._optAdjustError_2.Location = New System.Drawing.Point(14, 77)
        Me._optAdjustError_2.Name = "_optAdjustError_2"
        Me._optAdjustError_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAdjustError_2.Size = New System.Drawing.Size(219, 28)
        Me._optAdjustError_2.TabIndex = 9
        Me._optAdjustError_2.TabStop = True
        Me._optAdjustError_2.Text = "指定した価格を上回る近似値で計算して" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "一般管理費を減らして補正する"
        Me._optAdjustError_2.UseVisualStyleBackColor = False
        '
        '_optAdjustError_0
        '
        Me._optAdjustError_0.AutoSize = True
        Me._optAdjustError_0.BackColor = System.Drawing.SystemColors.Control
        Me._optAdjustError_0.Checked = True
        Me._optAdjustError_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAdjustError_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAdjustError.SetIndex(Me._optAdjustError_0, CType(0, Short))
        Me._optAdjustError_0.Location = New System.Drawing.Point(14, 22)
        Me._optAdjustError_0.Name = "_optAdjustError_0"
        Me._optAdjustError_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAdjustError_0.Size = New System.Drawing.Size(76, 16)
        Me._optAdjustError_0.TabIndex = 7
        Me._optAdjustError_0.TabStop = True
        Me._optAdjustError_0.Text = "補正しない"
        Me._optAdjustError_0.UseVisualStyleBackColor = False
        '
        '_optAdjustError_1
        '
        Me._optAdjustError_1.AutoSize = True
        Me._optAdjustError_1.BackColor = System.Drawing.SystemColors.Control
        Me._optAdjustError_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAdjustError_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAdjustError.SetIndex(Me._optAdjustError_1, CType(1, Short))
        Me._optAdjustError_1.Location = New System.Drawing.Point(14, 44)
        Me._optAdjustError_1.Name = "_optAdjustError_1"
        Me._optAdjustError_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAdjustError_1.Size = New System.Drawing.Size(219, 28)
        Me._optAdjustError_1.TabIndex = 8
        Me._optAdjustError_1.TabStop = True
        Me._optAdjustError_1.Text = "指定した価格を下回る近似値で計算して" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "一般管理費を増やして補正する"
        Me._optAdjustError_1.UseVisualStyleBackColor = False
        '
        'fratMethod
        '
        Me.fratMethod.BackColor = System.Drawing.SystemColors.Control
        Me.fratMethod.Controls.Add(Me._optMethod_2)
        Me.fratMethod.Controls.Add(Me._optMethod_1)
        Me.fratMethod.Controls.Add(Me._optMethod_0)
        Me.fratMethod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fratMethod.Location = New System.Drawing.Point(18, 52)
        Me.fratMethod.Name = "fratMethod"
        Me.fratMethod.Padding = New System.Windows.Forms.Padding(0)
        Me.fratMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fratMethod.Size = New System.Drawing.Size(377, 73)
        Me.fratMethod.TabIndex = 10
        Me.fratMethod.TabStop = False
        '
        '_optMethod_2
        '
        Me._optMethod_2.AutoSize = True
        Me._optMethod_2.BackColor = System.Drawing.SystemColors.Control
        Me._optMethod_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optMethod_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMethod.SetIndex(Me._optMethod_2, CType(2, Short))
        Me._optMethod_2.Location = New System.Drawing.Point(14, 45)
        Me._optMethod_2.Name = "_optMethod_2"
        Me._optMethod_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optMethod_2.Size = New System.Drawing.Size(142, 16)
        Me._optMethod_2.TabIndex = 5
        Me._optMethod_2.TabStop = True
        Me._optMethod_2.Text = "予定価格（消費税込み）"
        Me._optMethod_2.UseVisualStyleBackColor = False
        '
        '_optMethod_1
        '
        Me._optMethod_1.AutoSize = True
        Me._optMethod_1.BackColor = System.Drawing.SystemColors.Control
        Me._optMethod_1.Checked = True
        Me._optMethod_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optMethod_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMethod.SetIndex(Me._optMethod_1, CType(1, Short))
        Me._optMethod_1.Location = New System.Drawing.Point(14, 22)
        Me._optMethod_1.Name = "_optMethod_1"
        Me._optMethod_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optMethod_1.Size = New System.Drawing.Size(140, 16)
        Me._optMethod_1.TabIndex = 4
        Me._optMethod_1.TabStop = True
        Me._optMethod_1.Text = "予定価格（消費税抜き）"
        Me._optMethod_1.UseVisualStyleBackColor = False
        '
        '_optMethod_0
        '
        Me._optMethod_0.AutoSize = True
        Me._optMethod_0.BackColor = System.Drawing.SystemColors.Control
        Me._optMethod_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optMethod_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMethod.SetIndex(Me._optMethod_0, CType(0, Short))
        Me._optMethod_0.Location = New System.Drawing.Point(207, 22)
        Me._optMethod_0.Name = "_optMethod_0"
        Me._optMethod_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optMethod_0.Size = New System.Drawing.Size(104, 16)
        Me._optMethod_0.TabIndex = 6
        Me._optMethod_0.TabStop = True
        Me._optMethod_0.Text = "直接工事費のみ"
        Me._optMethod_0.UseVisualStyleBackColor = False
        '
        'txtPrice
        '
        Me.txtPrice.AcceptsReturn = True
        Me.txtPrice.BackColor = System.Drawing.SystemColors.Window
        Me.txtPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPrice.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPrice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPrice.Location = New System.Drawing.Point(18, 25)
        Me.txtPrice.MaxLength = 0
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPrice.Size = New System.Drawing.Size(137, 19)
        Me.txtPrice.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(160, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "円"
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.ImeMode = System.Windows.Forms.ImeMode.On
        Me.txtName.Location = New System.Drawing.Point(16, 73)
        Me.txtName.MaxLength = 127
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(412, 19)
        Me.txtName.TabIndex = 1
        '
        'cboOrder
        '
        Me.cboOrder.BackColor = System.Drawing.SystemColors.Window
        Me.cboOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboOrder.ImeMode = System.Windows.Forms.ImeMode.On
        Me.cboOrder.Location = New System.Drawing.Point(16, 28)
        Me.cboOrder.Name = "cboOrder"
        Me.cboOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboOrder.Size = New System.Drawing.Size(412, 20)
        Me.cboOrder.TabIndex = 0
        '
        '_Label1_2
        '
        Me._Label1_2.AutoSize = True
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
        Me._Label1_2.Location = New System.Drawing.Point(16, 12)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(47, 12)
        Me._Label1_2.TabIndex = 14
        Me._Label1_2.Text = "発注者："
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(16, 57)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(47, 12)
        Me._Label1_0.TabIndex = 13
        Me._Label1_0.Text = "工事名："
        '
        'lblTax
        '
        Me.lblTax.AutoSize = True
        Me.lblTax.Location = New System.Drawing.Point(32, 389)
        Me.lblTax.Name = "lblTax"
        Me.lblTax.Size = New System.Drawing.Size(59, 12)
        Me.lblTax.TabIndex = 15
        Me.lblTax.Text = "消費税率："
        '
        'txtTax
        '
        Me.txtTax.Location = New System.Drawing.Point(97, 386)
        Me.txtTax.Name = "txtTax"
        Me.txtTax.Size = New System.Drawing.Size(60, 19)
        Me.txtTax.TabIndex = 10
        '
        'lblTabB
        '
        Me.lblTabB.AutoSize = True
        Me.lblTabB.Location = New System.Drawing.Point(163, 389)
        Me.lblTabB.Name = "lblTabB"
        Me.lblTabB.Size = New System.Drawing.Size(17, 12)
        Me.lblTabB.TabIndex = 17
        Me.lblTabB.Text = "％"
        '
        'dlgInfo
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(445, 417)
        Me.Controls.Add(Me.lblTabB)
        Me.Controls.Add(Me.txtTax)
        Me.Controls.Add(Me.lblTax)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraPrice)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cboOrder)
        Me.Controls.Add(Me._Label1_2)
        Me.Controls.Add(Me._Label1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 25)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "工事情報の登録"
        Me.fraPrice.ResumeLayout(False)
        Me.fraPrice.PerformLayout()
        Me.fraAdjustError.ResumeLayout(False)
        Me.fraAdjustError.PerformLayout()
        Me.fratMethod.ResumeLayout(False)
        Me.fratMethod.PerformLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optAdjustError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optMethod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents lblTax As System.Windows.Forms.Label
    Friend WithEvents txtTax As System.Windows.Forms.TextBox
    Friend WithEvents lblTabB As System.Windows.Forms.Label
End Class

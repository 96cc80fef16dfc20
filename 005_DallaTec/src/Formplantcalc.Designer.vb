<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formPlantCalc
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナーで必要です。
		InitializeComponent()
	End Sub
	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Private WithEvents _CboCondition2_0 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition2_1 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition2_2 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition2_3 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition2_4 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition1_4 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition1_3 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition1_2 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition1_1 As System.Windows.Forms.ComboBox
	Private WithEvents _CboCondition1_0 As System.Windows.Forms.ComboBox
	Private WithEvents _ChkCondition_6 As System.Windows.Forms.CheckBox
	Private WithEvents _ChkCondition_7 As System.Windows.Forms.CheckBox
	Private WithEvents _ChkCondition_8 As System.Windows.Forms.CheckBox
	Private WithEvents _ChkCondition_3 As System.Windows.Forms.CheckBox
	Private WithEvents _ChkCondition_4 As System.Windows.Forms.CheckBox
	Private WithEvents _ChkCondition_5 As System.Windows.Forms.CheckBox
	Private WithEvents Cmd_Tekiyo As System.Windows.Forms.Button
	Private WithEvents _ChkCondition_2 As System.Windows.Forms.CheckBox
	Private WithEvents Cmd_Cancel As System.Windows.Forms.Button
	Private WithEvents _ChkCondition_1 As System.Windows.Forms.CheckBox
	Private WithEvents _ChkCondition_0 As System.Windows.Forms.CheckBox
	Private WithEvents Cmd_OK As System.Windows.Forms.Button
	Private WithEvents _LblCondition2_4 As System.Windows.Forms.Label
	Private WithEvents _LblCondition1_4 As System.Windows.Forms.Label
	Private WithEvents _LblCondition2_3 As System.Windows.Forms.Label
	Private WithEvents _LblCondition1_3 As System.Windows.Forms.Label
	Private WithEvents _LblCondition2_2 As System.Windows.Forms.Label
	Private WithEvents _LblCondition1_2 As System.Windows.Forms.Label
	Private WithEvents _LblCondition2_1 As System.Windows.Forms.Label
	Private WithEvents _LblCondition1_1 As System.Windows.Forms.Label
	Private WithEvents _LblCondition2_0 As System.Windows.Forms.Label
	Private WithEvents _LblCondition1_0 As System.Windows.Forms.Label
	Private WithEvents CboCondition1 As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Private WithEvents CboCondition2 As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Private WithEvents ChkCondition As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Private WithEvents LblCondition1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Private WithEvents LblCondition2 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._CboCondition2_0 = New System.Windows.Forms.ComboBox
        Me._CboCondition2_1 = New System.Windows.Forms.ComboBox
        Me._CboCondition2_2 = New System.Windows.Forms.ComboBox
        Me._CboCondition2_3 = New System.Windows.Forms.ComboBox
        Me._CboCondition2_4 = New System.Windows.Forms.ComboBox
        Me._CboCondition1_4 = New System.Windows.Forms.ComboBox
        Me._CboCondition1_3 = New System.Windows.Forms.ComboBox
        Me._CboCondition1_2 = New System.Windows.Forms.ComboBox
        Me._CboCondition1_1 = New System.Windows.Forms.ComboBox
        Me._CboCondition1_0 = New System.Windows.Forms.ComboBox
        Me._ChkCondition_6 = New System.Windows.Forms.CheckBox
        Me._ChkCondition_7 = New System.Windows.Forms.CheckBox
        Me._ChkCondition_8 = New System.Windows.Forms.CheckBox
        Me._ChkCondition_3 = New System.Windows.Forms.CheckBox
        Me._ChkCondition_4 = New System.Windows.Forms.CheckBox
        Me._ChkCondition_5 = New System.Windows.Forms.CheckBox
        Me.Cmd_Tekiyo = New System.Windows.Forms.Button
        Me._ChkCondition_2 = New System.Windows.Forms.CheckBox
        Me.Cmd_Cancel = New System.Windows.Forms.Button
        Me._ChkCondition_1 = New System.Windows.Forms.CheckBox
        Me._ChkCondition_0 = New System.Windows.Forms.CheckBox
        Me.Cmd_OK = New System.Windows.Forms.Button
        Me._LblCondition2_4 = New System.Windows.Forms.Label
        Me._LblCondition1_4 = New System.Windows.Forms.Label
        Me._LblCondition2_3 = New System.Windows.Forms.Label
        Me._LblCondition1_3 = New System.Windows.Forms.Label
        Me._LblCondition2_2 = New System.Windows.Forms.Label
        Me._LblCondition1_2 = New System.Windows.Forms.Label
        Me._LblCondition2_1 = New System.Windows.Forms.Label
        Me._LblCondition1_1 = New System.Windows.Forms.Label
        Me._LblCondition2_0 = New System.Windows.Forms.Label
        Me._LblCondition1_0 = New System.Windows.Forms.Label
        Me.CboCondition1 = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.CboCondition2 = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.ChkCondition = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.LblCondition1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblCondition2 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        CType(Me.CboCondition1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CboCondition2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChkCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblCondition1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblCondition2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_CboCondition2_0
        '
        Me._CboCondition2_0.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition2_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._CboCondition2_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition2.SetIndex(Me._CboCondition2_0, CType(0, Short))
        Me._CboCondition2_0.Location = New System.Drawing.Point(191, 23)
        Me._CboCondition2_0.Name = "_CboCondition2_0"
        Me._CboCondition2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition2_0.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition2_0.TabIndex = 31
        '
        '_CboCondition2_1
        '
        Me._CboCondition2_1.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition2_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._CboCondition2_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition2.SetIndex(Me._CboCondition2_1, CType(1, Short))
        Me._CboCondition2_1.Location = New System.Drawing.Point(191, 65)
        Me._CboCondition2_1.Name = "_CboCondition2_1"
        Me._CboCondition2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition2_1.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition2_1.TabIndex = 30
        '
        '_CboCondition2_2
        '
        Me._CboCondition2_2.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition2_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._CboCondition2_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition2.SetIndex(Me._CboCondition2_2, CType(2, Short))
        Me._CboCondition2_2.Location = New System.Drawing.Point(191, 107)
        Me._CboCondition2_2.Name = "_CboCondition2_2"
        Me._CboCondition2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition2_2.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition2_2.TabIndex = 29
        '
        '_CboCondition2_3
        '
        Me._CboCondition2_3.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition2_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._CboCondition2_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition2.SetIndex(Me._CboCondition2_3, CType(3, Short))
        Me._CboCondition2_3.Location = New System.Drawing.Point(191, 149)
        Me._CboCondition2_3.Name = "_CboCondition2_3"
        Me._CboCondition2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition2_3.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition2_3.TabIndex = 28
        '
        '_CboCondition2_4
        '
        Me._CboCondition2_4.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition2_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._CboCondition2_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition2.SetIndex(Me._CboCondition2_4, CType(4, Short))
        Me._CboCondition2_4.Location = New System.Drawing.Point(191, 191)
        Me._CboCondition2_4.Name = "_CboCondition2_4"
        Me._CboCondition2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition2_4.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition2_4.TabIndex = 27
        '
        '_CboCondition1_4
        '
        Me._CboCondition1_4.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition1_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition1.SetIndex(Me._CboCondition1_4, CType(4, Short))
        Me._CboCondition1_4.Location = New System.Drawing.Point(191, 191)
        Me._CboCondition1_4.Name = "_CboCondition1_4"
        Me._CboCondition1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition1_4.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition1_4.TabIndex = 25
        Me._CboCondition1_4.Text = "Combo1"
        '
        '_CboCondition1_3
        '
        Me._CboCondition1_3.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition1_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition1.SetIndex(Me._CboCondition1_3, CType(3, Short))
        Me._CboCondition1_3.Location = New System.Drawing.Point(191, 149)
        Me._CboCondition1_3.Name = "_CboCondition1_3"
        Me._CboCondition1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition1_3.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition1_3.TabIndex = 22
        Me._CboCondition1_3.Text = "Combo1"
        '
        '_CboCondition1_2
        '
        Me._CboCondition1_2.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition1_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition1.SetIndex(Me._CboCondition1_2, CType(2, Short))
        Me._CboCondition1_2.Location = New System.Drawing.Point(191, 107)
        Me._CboCondition1_2.Name = "_CboCondition1_2"
        Me._CboCondition1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition1_2.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition1_2.TabIndex = 19
        Me._CboCondition1_2.Text = "Combo1"
        '
        '_CboCondition1_1
        '
        Me._CboCondition1_1.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition1_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition1.SetIndex(Me._CboCondition1_1, CType(1, Short))
        Me._CboCondition1_1.Location = New System.Drawing.Point(191, 65)
        Me._CboCondition1_1.Name = "_CboCondition1_1"
        Me._CboCondition1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition1_1.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition1_1.TabIndex = 16
        Me._CboCondition1_1.Text = "Combo1"
        '
        '_CboCondition1_0
        '
        Me._CboCondition1_0.BackColor = System.Drawing.SystemColors.Window
        Me._CboCondition1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._CboCondition1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboCondition1.SetIndex(Me._CboCondition1_0, CType(0, Short))
        Me._CboCondition1_0.Location = New System.Drawing.Point(191, 23)
        Me._CboCondition1_0.Name = "_CboCondition1_0"
        Me._CboCondition1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CboCondition1_0.Size = New System.Drawing.Size(116, 20)
        Me._CboCondition1_0.TabIndex = 13
        Me._CboCondition1_0.Text = "CboJWd1"
        '
        '_ChkCondition_6
        '
        Me._ChkCondition_6.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_6, CType(6, Short))
        Me._ChkCondition_6.Location = New System.Drawing.Point(12, 152)
        Me._ChkCondition_6.Name = "_ChkCondition_6"
        Me._ChkCondition_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_6.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_6.TabIndex = 11
        Me._ChkCondition_6.Text = "時間的制約あり"
        Me._ChkCondition_6.UseVisualStyleBackColor = False
        '
        '_ChkCondition_7
        '
        Me._ChkCondition_7.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_7, CType(7, Short))
        Me._ChkCondition_7.Location = New System.Drawing.Point(12, 176)
        Me._ChkCondition_7.Name = "_ChkCondition_7"
        Me._ChkCondition_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_7.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_7.TabIndex = 10
        Me._ChkCondition_7.Text = "夜間作業あり"
        Me._ChkCondition_7.UseVisualStyleBackColor = False
        '
        '_ChkCondition_8
        '
        Me._ChkCondition_8.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_8, CType(8, Short))
        Me._ChkCondition_8.Location = New System.Drawing.Point(12, 200)
        Me._ChkCondition_8.Name = "_ChkCondition_8"
        Me._ChkCondition_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_8.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_8.TabIndex = 9
        Me._ChkCondition_8.Text = "土壌改良剤無"
        Me._ChkCondition_8.UseVisualStyleBackColor = False
        '
        '_ChkCondition_3
        '
        Me._ChkCondition_3.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_3, CType(3, Short))
        Me._ChkCondition_3.Location = New System.Drawing.Point(12, 80)
        Me._ChkCondition_3.Name = "_ChkCondition_3"
        Me._ChkCondition_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_3.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_3.TabIndex = 8
        Me._ChkCondition_3.Text = "時間的制約あり"
        Me._ChkCondition_3.UseVisualStyleBackColor = False
        '
        '_ChkCondition_4
        '
        Me._ChkCondition_4.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_4, CType(4, Short))
        Me._ChkCondition_4.Location = New System.Drawing.Point(12, 104)
        Me._ChkCondition_4.Name = "_ChkCondition_4"
        Me._ChkCondition_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_4.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_4.TabIndex = 7
        Me._ChkCondition_4.Text = "夜間作業あり"
        Me._ChkCondition_4.UseVisualStyleBackColor = False
        '
        '_ChkCondition_5
        '
        Me._ChkCondition_5.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_5, CType(5, Short))
        Me._ChkCondition_5.Location = New System.Drawing.Point(12, 128)
        Me._ChkCondition_5.Name = "_ChkCondition_5"
        Me._ChkCondition_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_5.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_5.TabIndex = 6
        Me._ChkCondition_5.Text = "土壌改良剤無"
        Me._ChkCondition_5.UseVisualStyleBackColor = False
        '
        'Cmd_Tekiyo
        '
        Me.Cmd_Tekiyo.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_Tekiyo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_Tekiyo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_Tekiyo.Location = New System.Drawing.Point(350, 71)
        Me.Cmd_Tekiyo.Name = "Cmd_Tekiyo"
        Me.Cmd_Tekiyo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_Tekiyo.Size = New System.Drawing.Size(65, 22)
        Me.Cmd_Tekiyo.TabIndex = 5
        Me.Cmd_Tekiyo.Text = "摘要範囲"
        Me.Cmd_Tekiyo.UseVisualStyleBackColor = False
        '
        '_ChkCondition_2
        '
        Me._ChkCondition_2.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_2, CType(2, Short))
        Me._ChkCondition_2.Location = New System.Drawing.Point(12, 56)
        Me._ChkCondition_2.Name = "_ChkCondition_2"
        Me._ChkCondition_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_2.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_2.TabIndex = 4
        Me._ChkCondition_2.Text = "土壌改良剤無"
        Me._ChkCondition_2.UseVisualStyleBackColor = False
        '
        'Cmd_Cancel
        '
        Me.Cmd_Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cmd_Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_Cancel.Location = New System.Drawing.Point(350, 39)
        Me.Cmd_Cancel.Name = "Cmd_Cancel"
        Me.Cmd_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_Cancel.Size = New System.Drawing.Size(65, 22)
        Me.Cmd_Cancel.TabIndex = 3
        Me.Cmd_Cancel.Text = "ｷｬﾝｾﾙ"
        Me.Cmd_Cancel.UseVisualStyleBackColor = False
        '
        '_ChkCondition_1
        '
        Me._ChkCondition_1.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_1, CType(1, Short))
        Me._ChkCondition_1.Location = New System.Drawing.Point(12, 32)
        Me._ChkCondition_1.Name = "_ChkCondition_1"
        Me._ChkCondition_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_1.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_1.TabIndex = 2
        Me._ChkCondition_1.Text = "夜間作業あり"
        Me._ChkCondition_1.UseVisualStyleBackColor = False
        '
        '_ChkCondition_0
        '
        Me._ChkCondition_0.BackColor = System.Drawing.SystemColors.Control
        Me._ChkCondition_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkCondition_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCondition.SetIndex(Me._ChkCondition_0, CType(0, Short))
        Me._ChkCondition_0.Location = New System.Drawing.Point(12, 8)
        Me._ChkCondition_0.Name = "_ChkCondition_0"
        Me._ChkCondition_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkCondition_0.Size = New System.Drawing.Size(155, 16)
        Me._ChkCondition_0.TabIndex = 1
        Me._ChkCondition_0.Text = "時間的制約あり"
        Me._ChkCondition_0.UseVisualStyleBackColor = False
        '
        'Cmd_OK
        '
        Me.Cmd_OK.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_OK.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_OK.Location = New System.Drawing.Point(350, 8)
        Me.Cmd_OK.Name = "Cmd_OK"
        Me.Cmd_OK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_OK.Size = New System.Drawing.Size(65, 22)
        Me.Cmd_OK.TabIndex = 0
        Me.Cmd_OK.Text = "OK"
        Me.Cmd_OK.UseVisualStyleBackColor = False
        '
        '_LblCondition2_4
        '
        Me._LblCondition2_4.AutoSize = True
        Me._LblCondition2_4.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition2_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition2.SetIndex(Me._LblCondition2_4, CType(4, Short))
        Me._LblCondition2_4.Location = New System.Drawing.Point(310, 194)
        Me._LblCondition2_4.Name = "_LblCondition2_4"
        Me._LblCondition2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition2_4.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition2_4.TabIndex = 26
        Me._LblCondition2_4.Text = "Label2"
        '
        '_LblCondition1_4
        '
        Me._LblCondition1_4.AutoSize = True
        Me._LblCondition1_4.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition1.SetIndex(Me._LblCondition1_4, CType(4, Short))
        Me._LblCondition1_4.Location = New System.Drawing.Point(182, 176)
        Me._LblCondition1_4.Name = "_LblCondition1_4"
        Me._LblCondition1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition1_4.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition1_4.TabIndex = 24
        Me._LblCondition1_4.Text = "Label1"
        '
        '_LblCondition2_3
        '
        Me._LblCondition2_3.AutoSize = True
        Me._LblCondition2_3.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition2_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition2.SetIndex(Me._LblCondition2_3, CType(3, Short))
        Me._LblCondition2_3.Location = New System.Drawing.Point(310, 153)
        Me._LblCondition2_3.Name = "_LblCondition2_3"
        Me._LblCondition2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition2_3.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition2_3.TabIndex = 23
        Me._LblCondition2_3.Text = "Label2"
        '
        '_LblCondition1_3
        '
        Me._LblCondition1_3.AutoSize = True
        Me._LblCondition1_3.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition1.SetIndex(Me._LblCondition1_3, CType(3, Short))
        Me._LblCondition1_3.Location = New System.Drawing.Point(182, 134)
        Me._LblCondition1_3.Name = "_LblCondition1_3"
        Me._LblCondition1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition1_3.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition1_3.TabIndex = 21
        Me._LblCondition1_3.Text = "Label1"
        '
        '_LblCondition2_2
        '
        Me._LblCondition2_2.AutoSize = True
        Me._LblCondition2_2.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition2.SetIndex(Me._LblCondition2_2, CType(2, Short))
        Me._LblCondition2_2.Location = New System.Drawing.Point(310, 110)
        Me._LblCondition2_2.Name = "_LblCondition2_2"
        Me._LblCondition2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition2_2.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition2_2.TabIndex = 20
        Me._LblCondition2_2.Text = "Label2"
        '
        '_LblCondition1_2
        '
        Me._LblCondition1_2.AutoSize = True
        Me._LblCondition1_2.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition1.SetIndex(Me._LblCondition1_2, CType(2, Short))
        Me._LblCondition1_2.Location = New System.Drawing.Point(182, 92)
        Me._LblCondition1_2.Name = "_LblCondition1_2"
        Me._LblCondition1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition1_2.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition1_2.TabIndex = 18
        Me._LblCondition1_2.Text = "Label1"
        '
        '_LblCondition2_1
        '
        Me._LblCondition2_1.AutoSize = True
        Me._LblCondition2_1.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition2.SetIndex(Me._LblCondition2_1, CType(1, Short))
        Me._LblCondition2_1.Location = New System.Drawing.Point(310, 69)
        Me._LblCondition2_1.Name = "_LblCondition2_1"
        Me._LblCondition2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition2_1.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition2_1.TabIndex = 17
        Me._LblCondition2_1.Text = "Label2"
        '
        '_LblCondition1_1
        '
        Me._LblCondition1_1.AutoSize = True
        Me._LblCondition1_1.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition1.SetIndex(Me._LblCondition1_1, CType(1, Short))
        Me._LblCondition1_1.Location = New System.Drawing.Point(182, 50)
        Me._LblCondition1_1.Name = "_LblCondition1_1"
        Me._LblCondition1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition1_1.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition1_1.TabIndex = 15
        Me._LblCondition1_1.Text = "Label1"
        '
        '_LblCondition2_0
        '
        Me._LblCondition2_0.AutoSize = True
        Me._LblCondition2_0.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition2.SetIndex(Me._LblCondition2_0, CType(0, Short))
        Me._LblCondition2_0.Location = New System.Drawing.Point(310, 26)
        Me._LblCondition2_0.Name = "_LblCondition2_0"
        Me._LblCondition2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition2_0.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition2_0.TabIndex = 14
        Me._LblCondition2_0.Text = "Label2"
        '
        '_LblCondition1_0
        '
        Me._LblCondition1_0.AutoSize = True
        Me._LblCondition1_0.BackColor = System.Drawing.SystemColors.Control
        Me._LblCondition1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblCondition1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCondition1.SetIndex(Me._LblCondition1_0, CType(0, Short))
        Me._LblCondition1_0.Location = New System.Drawing.Point(182, 8)
        Me._LblCondition1_0.Name = "_LblCondition1_0"
        Me._LblCondition1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblCondition1_0.Size = New System.Drawing.Size(38, 12)
        Me._LblCondition1_0.TabIndex = 12
        Me._LblCondition1_0.Text = "Label1"
        '
        'formPlantCalc
        '
        Me.AcceptButton = Me.Cmd_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(428, 225)
        Me.ControlBox = False
        Me.Controls.Add(Me._CboCondition2_0)
        Me.Controls.Add(Me._CboCondition2_1)
        Me.Controls.Add(Me._CboCondition2_2)
        Me.Controls.Add(Me._CboCondition2_3)
        Me.Controls.Add(Me._CboCondition2_4)
        Me.Controls.Add(Me._CboCondition1_4)
        Me.Controls.Add(Me._CboCondition1_3)
        Me.Controls.Add(Me._CboCondition1_2)
        Me.Controls.Add(Me._CboCondition1_1)
        Me.Controls.Add(Me._CboCondition1_0)
        Me.Controls.Add(Me._ChkCondition_6)
        Me.Controls.Add(Me._ChkCondition_7)
        Me.Controls.Add(Me._ChkCondition_8)
        Me.Controls.Add(Me._ChkCondition_3)
        Me.Controls.Add(Me._ChkCondition_4)
        Me.Controls.Add(Me._ChkCondition_5)
        Me.Controls.Add(Me.Cmd_Tekiyo)
        Me.Controls.Add(Me._ChkCondition_2)
        Me.Controls.Add(Me.Cmd_Cancel)
        Me.Controls.Add(Me._ChkCondition_1)
        Me.Controls.Add(Me._ChkCondition_0)
        Me.Controls.Add(Me.Cmd_OK)
        Me.Controls.Add(Me._LblCondition2_4)
        Me.Controls.Add(Me._LblCondition1_4)
        Me.Controls.Add(Me._LblCondition2_3)
        Me.Controls.Add(Me._LblCondition1_3)
        Me.Controls.Add(Me._LblCondition2_2)
        Me.Controls.Add(Me._LblCondition1_2)
        Me.Controls.Add(Me._LblCondition2_1)
        Me.Controls.Add(Me._LblCondition1_1)
        Me.Controls.Add(Me._LblCondition2_0)
        Me.Controls.Add(Me._LblCondition1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(26, 137)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formPlantCalc"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "公園植栽(市場単価)"
        CType(Me.CboCondition1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CboCondition2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChkCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblCondition1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblCondition2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class

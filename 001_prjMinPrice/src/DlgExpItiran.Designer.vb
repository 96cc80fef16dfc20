<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgExpItiran
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーン処理するために dispose をオーバーライドします。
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Cbo見積 As System.Windows.Forms.ComboBox
	Public WithEvents gridExp式 As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents gridExp項目 As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents Lbl見積 As System.Windows.Forms.Label
	Public WithEvents Lbl省庁 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'変更するには、Windows フォーム デザイナを使用して行ってください。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgExpItiran))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Cbo見積 = New System.Windows.Forms.ComboBox
		Me.gridExp式 = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.gridExp項目 = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Lbl見積 = New System.Windows.Forms.Label
		Me.Lbl省庁 = New System.Windows.Forms.Label
		Me.hlp = New System.Windows.Forms.HelpProvider
		CType(Me.gridExp式, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gridExp項目, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Cbo見積
		'
		Me.Cbo見積.BackColor = System.Drawing.SystemColors.Window
		Me.Cbo見積.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cbo見積.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Cbo見積.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Cbo見積.Location = New System.Drawing.Point(88, 40)
		Me.Cbo見積.Name = "Cbo見積"
		Me.Cbo見積.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cbo見積.Size = New System.Drawing.Size(89, 20)
		Me.Cbo見積.TabIndex = 1
		Me.Cbo見積.Visible = False
		'
		'gridExp式
		'
		Me.gridExp式.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.gridExp式.AllowEditing = False
		Me.gridExp式.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.None
		Me.gridExp式.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.gridExp式.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.gridExp式.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me.gridExp式.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.gridExp式.Location = New System.Drawing.Point(8, 192)
		Me.gridExp式.Name = "gridExp式"
		Me.gridExp式.Rows.DefaultSize = 18
		Me.gridExp式.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.gridExp式.Size = New System.Drawing.Size(593, 217)
		Me.gridExp式.StyleInfo = resources.GetString("gridExp式.StyleInfo")
		Me.gridExp式.TabIndex = 3
		'
		'gridExp項目
		'
		Me.gridExp項目.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.gridExp項目.AllowEditing = False
		Me.gridExp項目.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.gridExp項目.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.gridExp項目.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me.gridExp項目.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.gridExp項目.Location = New System.Drawing.Point(336, 48)
		Me.gridExp項目.Name = "gridExp項目"
		Me.gridExp項目.Rows.DefaultSize = 18
		Me.gridExp項目.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.gridExp項目.Size = New System.Drawing.Size(265, 137)
		Me.gridExp項目.StyleInfo = resources.GetString("gridExp項目.StyleInfo")
		Me.gridExp項目.TabIndex = 2
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(608, 424)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(81, 25)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "閉じる"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'Lbl見積
		'
		Me.Lbl見積.AutoSize = True
		Me.Lbl見積.BackColor = System.Drawing.SystemColors.Control
		Me.Lbl見積.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lbl見積.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Lbl見積.Location = New System.Drawing.Point(16, 40)
		Me.Lbl見積.Name = "Lbl見積"
		Me.Lbl見積.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lbl見積.Size = New System.Drawing.Size(65, 12)
		Me.Lbl見積.TabIndex = 5
		Me.Lbl見積.Text = "見積種類："
		Me.Lbl見積.Visible = False
		'
		'Lbl省庁
		'
		Me.Lbl省庁.AutoSize = True
		Me.Lbl省庁.BackColor = System.Drawing.SystemColors.Control
		Me.Lbl省庁.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lbl省庁.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Lbl省庁.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Lbl省庁.Location = New System.Drawing.Point(16, 8)
		Me.Lbl省庁.Name = "Lbl省庁"
		Me.Lbl省庁.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lbl省庁.Size = New System.Drawing.Size(52, 13)
		Me.Lbl省庁.TabIndex = 4
		Me.Lbl省庁.Text = "省庁："
		'
		'DlgExpItiran
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(712, 496)
		Me.Controls.Add(Me.Cbo見積)
		Me.Controls.Add(Me.gridExp式)
		Me.Controls.Add(Me.gridExp項目)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.Lbl見積)
		Me.Controls.Add(Me.Lbl省庁)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(184, 250)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DlgExpItiran"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.hlp.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "経費計算式の確認"
		CType(Me.gridExp式, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gridExp項目, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents hlp As System.Windows.Forms.HelpProvider
#End Region 
End Class

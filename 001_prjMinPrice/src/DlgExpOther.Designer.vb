<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgExpOther
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームが Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents gridExp As C1.Win.C1FlexGrid.C1FlexGrid
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgExpOther))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.gridExp = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuPop = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUndoCalced = New System.Windows.Forms.ToolStripMenuItem
        Me.hlp = New System.Windows.Forms.HelpProvider
        CType(Me.gridExp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(536, 432)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(94, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(351, 276)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(94, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'gridExp
        '
        Me.gridExp.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridExp.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridExp.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.gridExp.ColumnInfo = "5,1,0,0,0,90,Columns:"
        Me.gridExp.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.gridExp.Location = New System.Drawing.Point(12, 27)
        Me.gridExp.Name = "gridExp"
        Me.gridExp.Rows.Count = 16
        Me.gridExp.Rows.DefaultSize = 18
        Me.gridExp.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridExp.Size = New System.Drawing.Size(433, 233)
        Me.gridExp.StyleInfo = resources.GetString("gridExp.StyleInfo")
        Me.gridExp.TabIndex = 2
        '
        'MainMenu1
        '
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPop})
        Me.MainMenu1.Location = New System.Drawing.Point(0, -2)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(202, 24)
        Me.MainMenu1.TabIndex = 5
        Me.MainMenu1.Visible = False
        '
        'mnuPop
        '
        Me.mnuPop.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUndoCalced})
        Me.mnuPop.Name = "mnuPop"
        Me.mnuPop.Size = New System.Drawing.Size(67, 22)
        Me.mnuPop.Text = "mnuPop"
        Me.mnuPop.Visible = False
        '
        'mnuPopUndoCalced
        '
        Me.mnuPopUndoCalced.Name = "mnuPopUndoCalced"
        Me.mnuPopUndoCalced.Size = New System.Drawing.Size(232, 22)
        Me.mnuPopUndoCalced.Text = "自動集計した金額を使用する"
        '
        'DlgExpOther
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(474, 321)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gridExp)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgExpOther"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hlp.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "経費対象金額の補正"
        CType(Me.gridExp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 

    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents mnuPop As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPopUndoCalced As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents hlp As System.Windows.Forms.HelpProvider
End Class

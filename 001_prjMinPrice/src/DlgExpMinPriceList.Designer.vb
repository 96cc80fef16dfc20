Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class DlgExpMinPriceList
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdUpper As System.Windows.Forms.Button
	Public WithEvents cmdLower As System.Windows.Forms.Button
	Public WithEvents cmdCopy As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdDel As System.Windows.Forms.Button
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更してください。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgExpMinPriceList))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdUpper = New System.Windows.Forms.Button
        Me.cmdLower = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdDel = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.hlp = New System.Windows.Forms.HelpProvider
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdUpper
        '
        Me.cmdUpper.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpper.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpper.Location = New System.Drawing.Point(546, 328)
        Me.cmdUpper.Name = "cmdUpper"
        Me.cmdUpper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUpper.Size = New System.Drawing.Size(94, 25)
        Me.cmdUpper.TabIndex = 7
        Me.cmdUpper.Text = "並替 上に"
        Me.cmdUpper.UseVisualStyleBackColor = False
        '
        'cmdLower
        '
        Me.cmdLower.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLower.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLower.Location = New System.Drawing.Point(546, 354)
        Me.cmdLower.Name = "cmdLower"
        Me.cmdLower.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLower.Size = New System.Drawing.Size(94, 25)
        Me.cmdLower.TabIndex = 8
        Me.cmdLower.Text = "並替 下に"
        Me.cmdLower.UseVisualStyleBackColor = False
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Location = New System.Drawing.Point(546, 268)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.Size = New System.Drawing.Size(94, 25)
        Me.cmdCopy.TabIndex = 5
        Me.cmdCopy.Text = "コピー作成"
        Me.cmdCopy.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(546, 242)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(94, 25)
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.Text = "追加"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdDel
        '
        Me.cmdDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDel.Location = New System.Drawing.Point(546, 294)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDel.Size = New System.Drawing.Size(94, 25)
        Me.cmdDel.TabIndex = 6
        Me.cmdDel.Text = "削除"
        Me.cmdDel.UseVisualStyleBackColor = False
        '
        'cmdEdit
        '
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(546, 207)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(94, 25)
        Me.cmdEdit.TabIndex = 3
        Me.cmdEdit.Text = "編集"
        Me.cmdEdit.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(546, 46)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(94, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(546, 11)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(94, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'grid
        '
        Me.grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid.AllowEditing = False
        Me.grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.grid.ExtendLastCol = True
        Me.grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.grid.Location = New System.Drawing.Point(11, 12)
        Me.grid.Name = "grid"
        Me.grid.Rows.Count = 2
        Me.grid.Rows.DefaultSize = 18
        Me.grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.grid.Size = New System.Drawing.Size(527, 370)
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 0
        Me.grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'DlgExpMinPriceList
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(655, 391)
        Me.Controls.Add(Me.cmdUpper)
        Me.Controls.Add(Me.cmdLower)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grid)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgExpMinPriceList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hlp.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "基準価格算出データの呼び出し"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
	Public WithEvents hlp As System.Windows.Forms.HelpProvider
End Class

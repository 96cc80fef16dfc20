<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDefOpen
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Friend Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdHelp As System.Windows.Forms.Button
	Private WithEvents ils As System.Windows.Forms.ImageList
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents gridFolder As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents gridFile As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents hlp As System.Windows.Forms.HelpProvider
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDefOpen))
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.ils = New System.Windows.Forms.ImageList(Me.components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.gridFolder = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.gridFile = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.hlp = New System.Windows.Forms.HelpProvider
		CType(Me.gridFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridFile, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(436, 456)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 25)
		Me.cmdOK.TabIndex = 4
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(11, 456)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(210, 25)
		Me.cmdHelp.TabIndex = 3
		Me.cmdHelp.Text = "書式ファイルの説明書を表示する"
		Me.cmdHelp.UseVisualStyleBackColor = False
		Me.ils.ImageStream = CType(resources.GetObject("ils.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ils.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ils.Images.SetKeyName(0, "OpenFolder")
		Me.ils.Images.SetKeyName(1, "CloseFolder")
		Me.ils.Images.SetKeyName(2, "XltFile")
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(531, 456)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
		Me.cmdCancel.TabIndex = 0
		Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.gridFolder.AllowEditing = False
		Me.gridFolder.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.gridFolder.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.gridFolder.ColumnInfo = "2,1,0,0,0,90,Columns:"
		Me.gridFolder.ExtendLastCol = True
		Me.gridFolder.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
		Me.gridFolder.Location = New System.Drawing.Point(11, 11)
		Me.gridFolder.Name = "gridFolder"
		Me.gridFolder.Rows.Count = 1
		Me.gridFolder.Rows.DefaultSize = 18
		Me.gridFolder.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.gridFolder.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
		Me.gridFolder.Size = New System.Drawing.Size(103, 434)
		Me.gridFolder.StyleInfo = resources.GetString("gridFolder.StyleInfo")
		Me.gridFolder.TabIndex = 1
		Me.gridFile.AllowEditing = False
        Me.gridFile.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.gridFile.ColumnInfo = "3,1,0,0,0,90,Columns:"
		Me.gridFile.ExtendLastCol = True
		Me.gridFile.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
		Me.gridFile.Location = New System.Drawing.Point(122, 10)
		Me.gridFile.Name = "gridFile"
		Me.gridFile.Rows.Count = 1
		Me.gridFile.Rows.DefaultSize = 18
		Me.gridFile.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.gridFile.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
		Me.gridFile.Size = New System.Drawing.Size(489, 434)
		Me.gridFile.StyleInfo = resources.GetString("gridFile.StyleInfo")
		Me.gridFile.TabIndex = 2
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(621, 490)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.gridFolder)
		Me.Controls.Add(Me.gridFile)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmDefOpen"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "書式ファイルの選択"
		CType(Me.gridFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridFile, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class

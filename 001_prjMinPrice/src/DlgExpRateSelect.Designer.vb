<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgExpRateSelect
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents gridExpSelect As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents fra As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgExpRateSelect))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gridExpSelect = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.fra = New System.Windows.Forms.GroupBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.hlp = New System.Windows.Forms.HelpProvider
        CType(Me.gridExpSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridExpSelect
        '
        Me.gridExpSelect.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridExpSelect.AllowEditing = False
        Me.gridExpSelect.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridExpSelect.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridExpSelect.AutoResize = True
        Me.gridExpSelect.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.gridExpSelect.ExtendLastCol = True
        Me.gridExpSelect.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridExpSelect.Location = New System.Drawing.Point(24, 32)
        Me.gridExpSelect.Name = "gridExpSelect"
        Me.gridExpSelect.Rows.DefaultSize = 18
        Me.gridExpSelect.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gridExpSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridExpSelect.Size = New System.Drawing.Size(241, 284)
        Me.gridExpSelect.StyleInfo = resources.GetString("gridExpSelect.StyleInfo")
        Me.gridExpSelect.TabIndex = 3
        '
        'fra
        '
        Me.fra.BackColor = System.Drawing.SystemColors.Control
        Me.fra.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra.Location = New System.Drawing.Point(8, 8)
        Me.fra.Name = "fra"
        Me.fra.Padding = New System.Windows.Forms.Padding(0)
        Me.fra.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra.Size = New System.Drawing.Size(273, 321)
        Me.fra.TabIndex = 2
        Me.fra.TabStop = False
        Me.fra.Text = " 変更する経費を選択して下さい "
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(296, 16)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(89, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "編集"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(296, 48)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(89, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = ""
        '
        'DlgExpRateSelect
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(394, 341)
        Me.Controls.Add(Me.gridExpSelect)
        Me.Controls.Add(Me.fra)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(184, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgExpRateSelect"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hlp.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "経費選択"
        CType(Me.gridExpSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents hlp As System.Windows.Forms.HelpProvider
End Class

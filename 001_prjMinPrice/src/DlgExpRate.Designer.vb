<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class DlgExpRate
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
	Public WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuBar As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuInsert As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menu_Renamed As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents Cmd積上 As System.Windows.Forms.Button
	Public WithEvents Img As System.Windows.Forms.ImageList
	Public WithEvents CmdUp As System.Windows.Forms.Button
	Public WithEvents CmdDwn As System.Windows.Forms.Button
	Public WithEvents CmdLeft As System.Windows.Forms.Button
	Public WithEvents CmdRight As System.Windows.Forms.Button
	Public WithEvents CmdClose As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents ChkExpTax As System.Windows.Forms.CheckBox
	Public WithEvents _OptExp_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptExp_0 As System.Windows.Forms.RadioButton
	Public WithEvents fraExpGassanOpt As System.Windows.Forms.GroupBox
	Public WithEvents Grid合算 As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents Lbl合算 As System.Windows.Forms.Label
	Public WithEvents fra合算 As System.Windows.Forms.Panel
	Public WithEvents picSplit As System.Windows.Forms.PictureBox
	Public WithEvents GridWord As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents GridExp As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents GridUnitPrice As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents LblWord_Help As System.Windows.Forms.Label
	Public WithEvents LblCaption As System.Windows.Forms.Label
	Public WithEvents Image2 As System.Windows.Forms.PictureBox
	Public WithEvents _fraMain_2 As System.Windows.Forms.Panel
	Public WithEvents GridHosei As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents _fraMain_1 As System.Windows.Forms.Panel
	Public WithEvents GridRitu As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents _fraMain_0 As System.Windows.Forms.Panel
	Public WithEvents vsTab1 As New System.Windows.Forms.TabControl
	Public WithEvents _tlb_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents _tlb_Button2 As System.Windows.Forms.ToolStripButton
	Public WithEvents _tlb_Button3 As System.Windows.Forms.ToolStripButton
	Public WithEvents _tlb_Button4 As System.Windows.Forms.ToolStripButton
	Public WithEvents tlb As System.Windows.Forms.ToolStrip
	Public WithEvents OptExp As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents fraMain As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DlgExpRate))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
		Me.menu_Renamed = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuBar = New System.Windows.Forms.ToolStripSeparator()
		Me.mnuInsert = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
		Me.Cmd積上 = New System.Windows.Forms.Button
		Me.Img = New System.Windows.Forms.ImageList
		Me.CmdUp = New System.Windows.Forms.Button
		Me.CmdDwn = New System.Windows.Forms.Button
		Me.CmdLeft = New System.Windows.Forms.Button
		Me.CmdRight = New System.Windows.Forms.Button
		Me.CmdClose = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.vsTab1 = New System.Windows.Forms.TabControl
		Me._fraMain_2 = New System.Windows.Forms.TabPage
		Me.fra合算 = New System.Windows.Forms.Panel
		Me.ChkExpTax = New System.Windows.Forms.CheckBox
		Me.fraExpGassanOpt = New System.Windows.Forms.GroupBox
		Me._OptExp_1 = New System.Windows.Forms.RadioButton
		Me._OptExp_0 = New System.Windows.Forms.RadioButton
		Me.Grid合算 = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.Lbl合算 = New System.Windows.Forms.Label
		Me.picSplit = New System.Windows.Forms.PictureBox
		Me.GridWord = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GridExp = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GridUnitPrice = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.LblWord_Help = New System.Windows.Forms.Label
		Me.LblCaption = New System.Windows.Forms.Label
		Me.Image2 = New System.Windows.Forms.PictureBox
		Me._fraMain_1 = New System.Windows.Forms.TabPage
		Me.GridHosei = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me._fraMain_0 = New System.Windows.Forms.TabPage
		Me.GridRitu = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.tlb = New System.Windows.Forms.ToolStrip
		Me._tlb_Button1 = New System.Windows.Forms.ToolStripButton
		Me._tlb_Button2 = New System.Windows.Forms.ToolStripButton
		Me._tlb_Button3 = New System.Windows.Forms.ToolStripButton
		Me._tlb_Button4 = New System.Windows.Forms.ToolStripButton
		Me.OptExp = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(components)
		Me.fraMain = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(components)
		Me.MainMenu1.SuspendLayout()
		Me.vsTab1.SuspendLayout()
		Me._fraMain_2.SuspendLayout()
		Me.fra合算.SuspendLayout()
		Me.fraExpGassanOpt.SuspendLayout()
		Me._fraMain_1.SuspendLayout()
		Me._fraMain_0.SuspendLayout()
		Me.tlb.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.Grid合算, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridWord, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridExp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridUnitPrice, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridHosei, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridRitu, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OptExp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fraMain, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.ClientSize = New System.Drawing.Size(766, 543)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "DlgExpRate"
		Me.menu_Renamed.Name = "menu"
		Me.menu_Renamed.Text = "経費環境のUser 右ｸﾘｯｸ"
		Me.menu_Renamed.Visible = False
		Me.menu_Renamed.Checked = False
		Me.menu_Renamed.Enabled = True
		Me.mnuCopy.Name = "mnuCopy"
		Me.mnuCopy.Text = "％行コピー(&C)"
		Me.mnuCopy.Checked = False
		Me.mnuCopy.Enabled = True
		Me.mnuCopy.Visible = True
		Me.mnuPaste.Name = "mnuPaste"
		Me.mnuPaste.Text = "％行貼り付け(&P)"
		Me.mnuPaste.Checked = False
		Me.mnuPaste.Enabled = True
		Me.mnuPaste.Visible = True
		Me.mnuBar.Enabled = True
		Me.mnuBar.Visible = True
		Me.mnuBar.Name = "mnuBar"
		Me.mnuInsert.Name = "mnuInsert"
		Me.mnuInsert.Text = "行挿入(&I)"
		Me.mnuInsert.Checked = False
		Me.mnuInsert.Enabled = True
		Me.mnuInsert.Visible = True
		Me.mnuDelete.Name = "mnuDelete"
		Me.mnuDelete.Text = "行削除(&D)"
		Me.mnuDelete.Checked = False
		Me.mnuDelete.Enabled = True
		Me.mnuDelete.Visible = True
		Me.Cmd積上.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Cmd積上.Text = "積上経費"
		Me.Cmd積上.CausesValidation = False
		Me.Cmd積上.Size = New System.Drawing.Size(80, 27)
		Me.Cmd積上.Location = New System.Drawing.Point(504, 512)
		Me.Cmd積上.TabIndex = 2
		Me.Cmd積上.Visible = False
		Me.Cmd積上.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd積上.Enabled = True
		Me.Cmd積上.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd積上.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd積上.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd積上.TabStop = True
		Me.Cmd積上.Name = "Cmd積上"
		Me.Img.ImageSize = New System.Drawing.Size(16, 16)
		Me.Img.TransparentColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(192, Byte))
		Me.Img.ImageStream = CType(resources.GetObject("Img.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.Img.Images.SetKeyName(0, "")
		Me.Img.Images.SetKeyName(1, "")
		Me.Img.Images.SetKeyName(2, "")
		Me.Img.Images.SetKeyName(3, "")
		Me.CmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CmdUp.CausesValidation = False
		Me.CmdUp.Size = New System.Drawing.Size(48, 20)
		Me.CmdUp.Location = New System.Drawing.Point(56, 496)
		Me.CmdUp.Image = CType(resources.GetObject("CmdUp.Image"), System.Drawing.Image)
		Me.CmdUp.TabIndex = 14
		Me.CmdUp.BackColor = System.Drawing.SystemColors.Control
		Me.CmdUp.Enabled = True
		Me.CmdUp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdUp.TabStop = True
		Me.CmdUp.Name = "CmdUp"
		Me.CmdDwn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CmdDwn.CausesValidation = False
		Me.CmdDwn.Size = New System.Drawing.Size(48, 20)
		Me.CmdDwn.Location = New System.Drawing.Point(56, 520)
		Me.CmdDwn.Image = CType(resources.GetObject("CmdDwn.Image"), System.Drawing.Image)
		Me.CmdDwn.TabIndex = 17
		Me.CmdDwn.BackColor = System.Drawing.SystemColors.Control
		Me.CmdDwn.Enabled = True
		Me.CmdDwn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdDwn.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdDwn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdDwn.TabStop = True
		Me.CmdDwn.Name = "CmdDwn"
		Me.CmdLeft.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CmdLeft.CausesValidation = False
		Me.CmdLeft.Size = New System.Drawing.Size(48, 20)
		Me.CmdLeft.Location = New System.Drawing.Point(8, 512)
		Me.CmdLeft.Image = CType(resources.GetObject("CmdLeft.Image"), System.Drawing.Image)
		Me.CmdLeft.TabIndex = 15
		Me.CmdLeft.BackColor = System.Drawing.SystemColors.Control
		Me.CmdLeft.Enabled = True
		Me.CmdLeft.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdLeft.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdLeft.TabStop = True
		Me.CmdLeft.Name = "CmdLeft"
		Me.CmdRight.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CmdRight.CausesValidation = False
		Me.CmdRight.Size = New System.Drawing.Size(48, 20)
		Me.CmdRight.Location = New System.Drawing.Point(104, 512)
		Me.CmdRight.Image = CType(resources.GetObject("CmdRight.Image"), System.Drawing.Image)
		Me.CmdRight.TabIndex = 16
		Me.CmdRight.BackColor = System.Drawing.SystemColors.Control
		Me.CmdRight.Enabled = True
		Me.CmdRight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdRight.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdRight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdRight.TabStop = True
		Me.CmdRight.Name = "CmdRight"
		Me.CmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.CmdClose
		Me.CmdClose.Text = "ｷｬﾝｾﾙ"
		Me.CmdClose.CausesValidation = False
		Me.CmdClose.Size = New System.Drawing.Size(80, 27)
		Me.CmdClose.Location = New System.Drawing.Point(680, 512)
		Me.CmdClose.TabIndex = 1
		Me.CmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.CmdClose.Enabled = True
		Me.CmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdClose.TabStop = True
		Me.CmdClose.Name = "CmdClose"
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOK.Text = "保存"
		Me.cmdOK.CausesValidation = False
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.Location = New System.Drawing.Point(592, 512)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Enabled = True
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.TabStop = True
		Me.cmdOK.Name = "cmdOK"
		Me.vsTab1.Size = New System.Drawing.Size(768, 434)
		Me.vsTab1.Location = New System.Drawing.Point(0, 52)
		Me.vsTab1.TabIndex = 4
		Me.vsTab1.Name = "vsTab1"
		Me._fraMain_2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._fraMain_2.Text = "Frame1"
		Me._fraMain_2.Size = New System.Drawing.Size(762, 405)
		Me._fraMain_2.Location = New System.Drawing.Point(3, 26)
		Me._fraMain_2.TabIndex = 20
		Me._fraMain_2.BackColor = System.Drawing.SystemColors.Control
		Me._fraMain_2.Enabled = True
		Me._fraMain_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._fraMain_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraMain_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraMain_2.Visible = True
		Me._fraMain_2.Name = "_fraMain_2"
		Me.fra合算.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.fra合算.Size = New System.Drawing.Size(215, 177)
		Me.fra合算.Location = New System.Drawing.Point(336, 224)
		Me.fra合算.TabIndex = 22
		Me.fra合算.Visible = False
		Me.fra合算.BackColor = System.Drawing.SystemColors.Control
		Me.fra合算.Enabled = True
		Me.fra合算.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fra合算.Cursor = System.Windows.Forms.Cursors.Default
		Me.fra合算.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fra合算.Name = "fra合算"
		Me.ChkExpTax.Text = "消費税含む"
		Me.ChkExpTax.CausesValidation = False
		Me.ChkExpTax.Size = New System.Drawing.Size(105, 14)
		Me.ChkExpTax.Location = New System.Drawing.Point(8, 120)
		Me.ChkExpTax.TabIndex = 13
		Me.ChkExpTax.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ChkExpTax.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.ChkExpTax.BackColor = System.Drawing.SystemColors.Control
		Me.ChkExpTax.Enabled = True
		Me.ChkExpTax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkExpTax.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkExpTax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkExpTax.Appearance = System.Windows.Forms.Appearance.Normal
		Me.ChkExpTax.TabStop = True
		Me.ChkExpTax.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.ChkExpTax.Visible = True
		Me.ChkExpTax.Name = "ChkExpTax"
		Me.fraExpGassanOpt.Text = "経費率設定対象"
		Me.fraExpGassanOpt.Size = New System.Drawing.Size(284, 46)
		Me.fraExpGassanOpt.Location = New System.Drawing.Point(8, 8)
		Me.fraExpGassanOpt.TabIndex = 23
		Me.ToolTip1.SetToolTip(Me.fraExpGassanOpt, "直接入力した金額の場合の経費率を自動的に計算します。合算経費など、直接工事費が経費対象額と異なる場合に使用します。")
		Me.fraExpGassanOpt.BackColor = System.Drawing.SystemColors.Control
		Me.fraExpGassanOpt.Enabled = True
		Me.fraExpGassanOpt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraExpGassanOpt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraExpGassanOpt.Visible = True
		Me.fraExpGassanOpt.Padding = New System.Windows.Forms.Padding(0)
		Me.fraExpGassanOpt.Name = "fraExpGassanOpt"
		Me._OptExp_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._OptExp_1.Text = "合計金額"
		Me._OptExp_1.CausesValidation = False
		Me._OptExp_1.Size = New System.Drawing.Size(104, 14)
		Me._OptExp_1.Location = New System.Drawing.Point(160, 22)
		Me._OptExp_1.TabIndex = 11
		Me._OptExp_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._OptExp_1.BackColor = System.Drawing.SystemColors.Control
		Me._OptExp_1.Enabled = True
		Me._OptExp_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._OptExp_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptExp_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptExp_1.Appearance = System.Windows.Forms.Appearance.Normal
		Me._OptExp_1.TabStop = True
		Me._OptExp_1.Checked = False
		Me._OptExp_1.Visible = True
		Me._OptExp_1.Name = "_OptExp_1"
		Me._OptExp_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._OptExp_0.Text = "直接工事費"
		Me._OptExp_0.CausesValidation = False
		Me._OptExp_0.Size = New System.Drawing.Size(104, 14)
		Me._OptExp_0.Location = New System.Drawing.Point(32, 22)
		Me._OptExp_0.TabIndex = 10
		Me._OptExp_0.Checked = True
		Me._OptExp_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._OptExp_0.BackColor = System.Drawing.SystemColors.Control
		Me._OptExp_0.Enabled = True
		Me._OptExp_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._OptExp_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptExp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptExp_0.Appearance = System.Windows.Forms.Appearance.Normal
		Me._OptExp_0.TabStop = True
		Me._OptExp_0.Visible = True
		Me._OptExp_0.Name = "_OptExp_0"
		Me.Grid合算.Size = New System.Drawing.Size(337, 41)
		Me.Grid合算.Location = New System.Drawing.Point(8, 64)
		Me.Grid合算.TabIndex = 12
		Me.Grid合算.Name = "Grid合算"
		Me.Lbl合算.Text = "※ 経費の対象金額が0円の場合は、その経費は計算しません。"
		Me.Lbl合算.Size = New System.Drawing.Size(432, 14)
		Me.Lbl合算.Location = New System.Drawing.Point(120, 120)
		Me.Lbl合算.TabIndex = 24
		Me.Lbl合算.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Lbl合算.BackColor = System.Drawing.SystemColors.Control
		Me.Lbl合算.Enabled = True
		Me.Lbl合算.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Lbl合算.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lbl合算.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lbl合算.UseMnemonic = True
		Me.Lbl合算.Visible = True
		Me.Lbl合算.AutoSize = False
		Me.Lbl合算.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Lbl合算.Name = "Lbl合算"
		Me.picSplit.BackColor = System.Drawing.SystemColors.Window
		Me.picSplit.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.picSplit.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picSplit.Size = New System.Drawing.Size(182, 5)
		Me.picSplit.Location = New System.Drawing.Point(8, 176)
		Me.picSplit.Cursor = System.Windows.Forms.Cursors.SizeNS
		Me.picSplit.TabIndex = 21
		Me.picSplit.Visible = False
		Me.picSplit.Dock = System.Windows.Forms.DockStyle.None
		Me.picSplit.CausesValidation = True
		Me.picSplit.Enabled = True
		Me.picSplit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picSplit.TabStop = True
		Me.picSplit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.picSplit.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.picSplit.Name = "picSplit"
		Me.GridWord.Size = New System.Drawing.Size(569, 169)
		Me.GridWord.Location = New System.Drawing.Point(32, 0)
		Me.GridWord.TabIndex = 7
		Me.GridWord.Name = "GridWord"
		Me.GridExp.Size = New System.Drawing.Size(305, 153)
		Me.GridExp.Location = New System.Drawing.Point(16, 248)
		Me.GridExp.TabIndex = 9
		Me.GridExp.Visible = False
		Me.GridExp.Name = "GridExp"
		Me.GridUnitPrice.Size = New System.Drawing.Size(121, 70)
		Me.GridUnitPrice.Location = New System.Drawing.Point(578, 259)
		Me.GridUnitPrice.TabIndex = 26
		Me.GridUnitPrice.Visible = False
		Me.GridUnitPrice.Name = "GridUnitPrice"
		Me.LblWord_Help.ForeColor = System.Drawing.Color.Red
		Me.LblWord_Help.Size = New System.Drawing.Size(313, 33)
		Me.LblWord_Help.Location = New System.Drawing.Point(16, 208)
		Me.LblWord_Help.TabIndex = 8
		Me.LblWord_Help.Visible = False
		Me.LblWord_Help.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.LblWord_Help.BackColor = System.Drawing.SystemColors.Control
		Me.LblWord_Help.Enabled = True
		Me.LblWord_Help.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblWord_Help.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblWord_Help.UseMnemonic = True
		Me.LblWord_Help.AutoSize = False
		Me.LblWord_Help.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LblWord_Help.Name = "LblWord_Help"
		Me.LblCaption.Text = "呼出中です"
		Me.LblCaption.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.LblCaption.ForeColor = System.Drawing.Color.White
		Me.LblCaption.Size = New System.Drawing.Size(65, 12)
		Me.LblCaption.Location = New System.Drawing.Point(16, 184)
		Me.LblCaption.TabIndex = 25
		Me.LblCaption.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.LblCaption.BackColor = System.Drawing.Color.Transparent
		Me.LblCaption.Enabled = True
		Me.LblCaption.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblCaption.UseMnemonic = True
		Me.LblCaption.Visible = True
		Me.LblCaption.AutoSize = True
		Me.LblCaption.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.LblCaption.Name = "LblCaption"
		Me.Image2.Size = New System.Drawing.Size(696, 18)
		Me.Image2.Location = New System.Drawing.Point(8, 184)
		Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
		Me.Image2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.Image2.Enabled = True
		Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image2.Visible = True
		Me.Image2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Image2.Name = "Image2"
		Me._fraMain_1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._fraMain_1.Text = "Frame1"
		Me._fraMain_1.Size = New System.Drawing.Size(762, 405)
		Me._fraMain_1.Location = New System.Drawing.Point(-805, 26)
		Me._fraMain_1.TabIndex = 19
		Me._fraMain_1.BackColor = System.Drawing.SystemColors.Control
		Me._fraMain_1.Enabled = True
		Me._fraMain_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._fraMain_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraMain_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraMain_1.Visible = True
		Me._fraMain_1.Name = "_fraMain_1"
		Me.GridHosei.CausesValidation = False
		Me.GridHosei.Size = New System.Drawing.Size(537, 241)
		Me.GridHosei.Location = New System.Drawing.Point(0, 32)
		Me.GridHosei.TabIndex = 6
		Me.GridHosei.Name = "GridHosei"
		Me._fraMain_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._fraMain_0.Text = "Frame1"
		Me._fraMain_0.Size = New System.Drawing.Size(762, 405)
		Me._fraMain_0.Location = New System.Drawing.Point(-825, 26)
		Me._fraMain_0.TabIndex = 18
		Me._fraMain_0.BackColor = System.Drawing.SystemColors.Control
		Me._fraMain_0.Enabled = True
		Me._fraMain_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._fraMain_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraMain_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraMain_0.Visible = True
		Me._fraMain_0.Name = "_fraMain_0"
		Me.GridRitu.CausesValidation = False
		Me.GridRitu.Size = New System.Drawing.Size(593, 297)
		Me.GridRitu.Location = New System.Drawing.Point(0, 0)
		Me.GridRitu.TabIndex = 5
		Me.GridRitu.Name = "GridRitu"
		Me.tlb.Size = New System.Drawing.Size(766, 28)
		Me.tlb.Location = New System.Drawing.Point(0, 24)
		Me.tlb.TabIndex = 3
		Me.tlb.Visible = False
		Me.tlb.ShowItemToolTips = False
		Me.tlb.CanOverflow = False
		Me.tlb.ImageList = Me.Img
		Me.tlb.Name = "tlb"
		Me._tlb_Button1.Size = New System.Drawing.Size(92, 24)
		Me._tlb_Button1.AutoSize = False
		Me._tlb_Button1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
		Me._tlb_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._tlb_Button1.Text = "率・金額　"
		Me._tlb_Button1.Name = "全体"
		Me._tlb_Button1.ImageIndex = 0
		Me._tlb_Button1.CheckOnClick = True
		Me._tlb_Button2.Size = New System.Drawing.Size(92, 24)
		Me._tlb_Button2.AutoSize = False
		Me._tlb_Button2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
		Me._tlb_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._tlb_Button2.Text = "率　詳細　"
		Me._tlb_Button2.Name = "詳細"
		Me._tlb_Button2.ImageIndex = 1
		Me._tlb_Button2.Width = 1000
		Me._tlb_Button2.CheckOnClick = True
		Me._tlb_Button3.Size = New System.Drawing.Size(92, 24)
		Me._tlb_Button3.AutoSize = False
		Me._tlb_Button3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
		Me._tlb_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._tlb_Button3.Text = "合算経費　"
		Me._tlb_Button3.Name = "合算"
		Me._tlb_Button3.ImageIndex = 2
		Me._tlb_Button3.Width = 1500
		Me._tlb_Button3.CheckOnClick = True
		Me._tlb_Button4.Size = New System.Drawing.Size(92, 24)
		Me._tlb_Button4.AutoSize = False
		Me._tlb_Button4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
		Me._tlb_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._tlb_Button4.Text = "ﾕﾆｯﾄ経費率 "
		Me._tlb_Button4.Name = "ユニット"
		Me._tlb_Button4.ImageIndex = 1
		Me._tlb_Button4.CheckOnClick = True
		Me.Controls.Add(Me.Cmd積上)
		Me.Controls.Add(Me.CmdUp)
		Me.Controls.Add(Me.CmdDwn)
		Me.Controls.Add(Me.CmdLeft)
		Me.Controls.Add(Me.CmdRight)
		Me.Controls.Add(Me.CmdClose)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.vsTab1)
		Me.Controls.Add(Me.tlb)
		Me.vsTab1.Controls.Add(Me._fraMain_2)
		Me.vsTab1.Controls.Add(Me._fraMain_1)
		Me.vsTab1.Controls.Add(Me._fraMain_0)
		Me._fraMain_2.Controls.Add(Me.fra合算)
		Me._fraMain_2.Controls.Add(Me.picSplit)
		Me._fraMain_2.Controls.Add(Me.GridWord)
		Me._fraMain_2.Controls.Add(Me.GridExp)
		Me._fraMain_2.Controls.Add(Me.GridUnitPrice)
		Me._fraMain_2.Controls.Add(Me.LblWord_Help)
		Me._fraMain_2.Controls.Add(Me.LblCaption)
		Me._fraMain_2.Controls.Add(Me.Image2)
		Me.fra合算.Controls.Add(Me.ChkExpTax)
		Me.fra合算.Controls.Add(Me.fraExpGassanOpt)
		Me.fra合算.Controls.Add(Me.Grid合算)
		Me.fra合算.Controls.Add(Me.Lbl合算)
		Me.fraExpGassanOpt.Controls.Add(Me._OptExp_1)
		Me.fraExpGassanOpt.Controls.Add(Me._OptExp_0)
		Me._fraMain_1.Controls.Add(Me.GridHosei)
		Me._fraMain_0.Controls.Add(Me.GridRitu)
		Me.tlb.Items.Add(CType(Me._tlb_Button1, System.Windows.Forms.ToolStripItem))
		Me.tlb.Items.Add(CType(Me._tlb_Button2, System.Windows.Forms.ToolStripItem))
		Me.tlb.Items.Add(CType(Me._tlb_Button3, System.Windows.Forms.ToolStripItem))
		Me.tlb.Items.Add(CType(Me._tlb_Button4, System.Windows.Forms.ToolStripItem))
		Me.OptExp.SetIndex(_OptExp_1, CType(1, Short))
		Me.OptExp.SetIndex(_OptExp_0, CType(0, Short))
		Me.fraMain.SetIndex(_fraMain_2, CType(2, Short))
		Me.fraMain.SetIndex(_fraMain_1, CType(1, Short))
		Me.fraMain.SetIndex(_fraMain_0, CType(0, Short))
		CType(Me.fraMain, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OptExp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridRitu, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridHosei, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridUnitPrice, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridExp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridWord, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Grid合算, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_Renamed})
		Me.menu_Renamed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuPaste, Me.mnuBar, Me.mnuInsert, Me.mnuDelete})
		Me.Controls.Add(Me.MainMenu1)
		Me.MainMenu1.ResumeLayout(False)
		Me.vsTab1.ResumeLayout(False)
		Me._fraMain_2.ResumeLayout(False)
		Me.fra合算.ResumeLayout(False)
		Me.fraExpGassanOpt.ResumeLayout(False)
		Me._fraMain_1.ResumeLayout(False)
		Me._fraMain_0.ResumeLayout(False)
		Me.tlb.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class

Partial Class frmHead
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナ生成コード "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHead))
		Me.cmdSetting = New System.Windows.Forms.Button()
		Me.cmdHelp = New System.Windows.Forms.Button()
		Me.cmdInit = New System.Windows.Forms.Button()
		Me.cmdSave = New System.Windows.Forms.Button()
		Me.cmdPrint = New System.Windows.Forms.Button()
		Me.cmdExpItiran = New System.Windows.Forms.Button()
		Me.cmdConstInfo = New System.Windows.Forms.Button()
		Me.cmdExpHosei = New System.Windows.Forms.Button()
		Me.cmdLoad = New System.Windows.Forms.Button()
		Me._fraMain_1 = New System.Windows.Forms.GroupBox()
		Me._GridHead_2 = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me._GridHead_1 = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me._GridHead_0 = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me._vsgHeder_1 = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.cmdMinPrice = New System.Windows.Forms.Button()
		Me.cmdExpTumiage = New System.Windows.Forms.Button()
		Me.cmdExpMain = New System.Windows.Forms.Button()
		Me.vsgExplain = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.lblExpMain = New System.Windows.Forms.Label()
		Me.lblExpTumiage = New System.Windows.Forms.Label()
		Me.lblExpHosei = New System.Windows.Forms.Label()
		Me.lblMinPrice = New System.Windows.Forms.Label()
		Me.lblConstInfo = New System.Windows.Forms.Label()
		Me._lblBackButton_3 = New System.Windows.Forms.Label()
		Me._lblBackButton_4 = New System.Windows.Forms.Label()
		Me._lblBackButton_2 = New System.Windows.Forms.Label()
		Me._lblBackButton_1 = New System.Windows.Forms.Label()
		Me._lblBackButton_0 = New System.Windows.Forms.Label()
		Me._lblBackLabel_4 = New System.Windows.Forms.Label()
		Me._lblBackLabel_3 = New System.Windows.Forms.Label()
		Me._lblBackLabel_2 = New System.Windows.Forms.Label()
		Me._lblBackLabel_1 = New System.Windows.Forms.Label()
		Me._lblBackLabel_0 = New System.Windows.Forms.Label()
		Me.hlp = New System.Windows.Forms.HelpProvider()
		Me.cdSave = New System.Windows.Forms.SaveFileDialog()
		Me.cdOpen = New System.Windows.Forms.OpenFileDialog()
		Me._fraMain_1.SuspendLayout()
		CType(Me._GridHead_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._GridHead_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._GridHead_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._vsgHeder_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.vsgExplain, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdSetting
		'
		Me.cmdSetting.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSetting.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSetting.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSetting.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdSetting.Location = New System.Drawing.Point(256, 550)
		Me.cmdSetting.Name = "cmdSetting"
		Me.cmdSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSetting.Size = New System.Drawing.Size(77, 27)
		Me.cmdSetting.TabIndex = 32
		Me.cmdSetting.Text = "設定"
		Me.cmdSetting.UseVisualStyleBackColor = False
		'
		'cmdHelp
		'
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdHelp.Location = New System.Drawing.Point(256, 519)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(77, 27)
		Me.cmdHelp.TabIndex = 31
		Me.cmdHelp.Text = "ヘルプ"
		Me.cmdHelp.UseVisualStyleBackColor = False
		'
		'cmdInit
		'
		Me.cmdInit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdInit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdInit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdInit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdInit.Location = New System.Drawing.Point(174, 519)
		Me.cmdInit.Name = "cmdInit"
		Me.cmdInit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdInit.Size = New System.Drawing.Size(77, 27)
		Me.cmdInit.TabIndex = 7
		Me.cmdInit.Text = "新規作成"
		Me.cmdInit.UseVisualStyleBackColor = False
		'
		'cmdSave
		'
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
		Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdSave.Location = New System.Drawing.Point(8, 519)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.Padding = New System.Windows.Forms.Padding(1)
		Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSave.Size = New System.Drawing.Size(77, 57)
		Me.cmdSave.TabIndex = 5
		Me.cmdSave.Text = "保存"
		Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdSave.UseVisualStyleBackColor = False
		'
		'cmdPrint
		'
		Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
		Me.cmdPrint.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdPrint.Location = New System.Drawing.Point(91, 519)
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.Padding = New System.Windows.Forms.Padding(1)
		Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrint.Size = New System.Drawing.Size(77, 57)
		Me.cmdPrint.TabIndex = 6
		Me.cmdPrint.Text = "印刷"
		Me.cmdPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdPrint.UseVisualStyleBackColor = False
		'
		'cmdExpItiran
		'
		Me.cmdExpItiran.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExpItiran.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExpItiran.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExpItiran.Location = New System.Drawing.Point(757, 377)
		Me.cmdExpItiran.Name = "cmdExpItiran"
		Me.cmdExpItiran.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExpItiran.Size = New System.Drawing.Size(150, 27)
		Me.cmdExpItiran.TabIndex = 14
		Me.cmdExpItiran.Text = "経費計算式の確認"
		Me.cmdExpItiran.UseVisualStyleBackColor = False
		'
		'cmdConstInfo
		'
		Me.cmdConstInfo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdConstInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdConstInfo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdConstInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdConstInfo.Image = CType(resources.GetObject("cmdConstInfo.Image"), System.Drawing.Image)
		Me.cmdConstInfo.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdConstInfo.Location = New System.Drawing.Point(10, 13)
		Me.cmdConstInfo.Name = "cmdConstInfo"
		Me.cmdConstInfo.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
		Me.cmdConstInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdConstInfo.Size = New System.Drawing.Size(77, 75)
		Me.cmdConstInfo.TabIndex = 0
		Me.cmdConstInfo.Text = "①工事情報"
		Me.cmdConstInfo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdConstInfo.UseVisualStyleBackColor = False
		'
		'cmdExpHosei
		'
		Me.cmdExpHosei.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExpHosei.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExpHosei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdExpHosei.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExpHosei.Image = CType(resources.GetObject("cmdExpHosei.Image"), System.Drawing.Image)
		Me.cmdExpHosei.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdExpHosei.Location = New System.Drawing.Point(12, 320)
		Me.cmdExpHosei.Name = "cmdExpHosei"
		Me.cmdExpHosei.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
		Me.cmdExpHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExpHosei.Size = New System.Drawing.Size(73, 75)
		Me.cmdExpHosei.TabIndex = 3
		Me.cmdExpHosei.Text = "④経費補正"
		Me.cmdExpHosei.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdExpHosei.UseVisualStyleBackColor = False
		'
		'cmdLoad
		'
		Me.cmdLoad.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLoad.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLoad.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLoad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdLoad.Location = New System.Drawing.Point(174, 550)
		Me.cmdLoad.Name = "cmdLoad"
		Me.cmdLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLoad.Size = New System.Drawing.Size(77, 27)
		Me.cmdLoad.TabIndex = 8
		Me.cmdLoad.Text = "呼び出し"
		Me.cmdLoad.UseVisualStyleBackColor = False
		'
		'_fraMain_1
		'
		Me._fraMain_1.BackColor = System.Drawing.SystemColors.Control
		Me._fraMain_1.Controls.Add(Me._GridHead_2)
		Me._fraMain_1.Controls.Add(Me._GridHead_1)
		Me._fraMain_1.Controls.Add(Me._GridHead_0)
		Me._fraMain_1.Controls.Add(Me._vsgHeder_1)
		Me._fraMain_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._fraMain_1.Location = New System.Drawing.Point(343, 4)
		Me._fraMain_1.Name = "_fraMain_1"
		Me._fraMain_1.Padding = New System.Windows.Forms.Padding(0)
		Me._fraMain_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraMain_1.Size = New System.Drawing.Size(566, 365)
		Me._fraMain_1.TabIndex = 13
		Me._fraMain_1.TabStop = False
		'
		'_GridHead_2
		'
		Me._GridHead_2.AllowEditing = False
		Me._GridHead_2.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me._GridHead_2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me._GridHead_2.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me._GridHead_2.ColumnInfo = "10,0,0,0,0,90,Columns:"
		Me._GridHead_2.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me._GridHead_2.Location = New System.Drawing.Point(153, 129)
		Me._GridHead_2.Name = "_GridHead_2"
		Me._GridHead_2.Rows.Count = 2
		Me._GridHead_2.Rows.DefaultSize = 18
		Me._GridHead_2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me._GridHead_2.Size = New System.Drawing.Size(137, 88)
		Me._GridHead_2.TabIndex = 12
		'
		'_GridHead_1
		'
		Me._GridHead_1.AllowEditing = False
		Me._GridHead_1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me._GridHead_1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me._GridHead_1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me._GridHead_1.ColumnInfo = "10,0,0,0,0,90,Columns:"
		Me._GridHead_1.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me._GridHead_1.Location = New System.Drawing.Point(88, 91)
		Me._GridHead_1.Name = "_GridHead_1"
		Me._GridHead_1.Rows.Count = 2
		Me._GridHead_1.Rows.DefaultSize = 18
		Me._GridHead_1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me._GridHead_1.Size = New System.Drawing.Size(137, 88)
		Me._GridHead_1.TabIndex = 11
		'
		'_GridHead_0
		'
		Me._GridHead_0.AllowEditing = False
		Me._GridHead_0.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me._GridHead_0.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me._GridHead_0.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me._GridHead_0.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me._GridHead_0.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me._GridHead_0.Location = New System.Drawing.Point(0, 67)
		Me._GridHead_0.Name = "_GridHead_0"
		Me._GridHead_0.Rows.Count = 2
		Me._GridHead_0.Rows.DefaultSize = 18
		Me._GridHead_0.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me._GridHead_0.Size = New System.Drawing.Size(137, 88)
		Me._GridHead_0.TabIndex = 10
		'
		'_vsgHeder_1
		'
		Me._vsgHeder_1.AllowEditing = False
		Me._vsgHeder_1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
		Me._vsgHeder_1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me._vsgHeder_1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me._vsgHeder_1.ColumnInfo = "20,1,0,6,0,90,Columns:"
		Me._vsgHeder_1.ExtendLastCol = True
		Me._vsgHeder_1.Location = New System.Drawing.Point(2, 20)
		Me._vsgHeder_1.Name = "_vsgHeder_1"
		Me._vsgHeder_1.Rows.Count = 1
		Me._vsgHeder_1.Rows.DefaultSize = 18
		Me._vsgHeder_1.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me._vsgHeder_1.Size = New System.Drawing.Size(267, 17)
		Me._vsgHeder_1.TabIndex = 9
		'
		'cmdMinPrice
		'
		Me.cmdMinPrice.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMinPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMinPrice.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdMinPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMinPrice.Image = CType(resources.GetObject("cmdMinPrice.Image"), System.Drawing.Image)
		Me.cmdMinPrice.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdMinPrice.Location = New System.Drawing.Point(9, 422)
		Me.cmdMinPrice.Name = "cmdMinPrice"
		Me.cmdMinPrice.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
		Me.cmdMinPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMinPrice.Size = New System.Drawing.Size(77, 75)
		Me.cmdMinPrice.TabIndex = 4
		Me.cmdMinPrice.Text = "⑤制限価格" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　基準選択"
		Me.cmdMinPrice.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdMinPrice.UseVisualStyleBackColor = False
		'
		'cmdExpTumiage
		'
		Me.cmdExpTumiage.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExpTumiage.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExpTumiage.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdExpTumiage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExpTumiage.Image = CType(resources.GetObject("cmdExpTumiage.Image"), System.Drawing.Image)
		Me.cmdExpTumiage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdExpTumiage.Location = New System.Drawing.Point(10, 218)
		Me.cmdExpTumiage.Name = "cmdExpTumiage"
		Me.cmdExpTumiage.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
		Me.cmdExpTumiage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExpTumiage.Size = New System.Drawing.Size(77, 75)
		Me.cmdExpTumiage.TabIndex = 2
		Me.cmdExpTumiage.Text = "③積上経費"
		Me.cmdExpTumiage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdExpTumiage.UseVisualStyleBackColor = False
		'
		'cmdExpMain
		'
		Me.cmdExpMain.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExpMain.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExpMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdExpMain.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExpMain.Image = CType(resources.GetObject("cmdExpMain.Image"), System.Drawing.Image)
		Me.cmdExpMain.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdExpMain.Location = New System.Drawing.Point(10, 116)
		Me.cmdExpMain.Name = "cmdExpMain"
		Me.cmdExpMain.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
		Me.cmdExpMain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExpMain.Size = New System.Drawing.Size(77, 75)
		Me.cmdExpMain.TabIndex = 1
		Me.cmdExpMain.Text = "②経費条件"
		Me.cmdExpMain.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdExpMain.UseVisualStyleBackColor = False
		'
		'vsgExplain
		'
		Me.vsgExplain.AllowEditing = False
		Me.vsgExplain.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.vsgExplain.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me.vsgExplain.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
		Me.vsgExplain.ExtendLastCol = True
		Me.vsgExplain.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.vsgExplain.Location = New System.Drawing.Point(343, 414)
		Me.vsgExplain.Name = "vsgExplain"
		Me.vsgExplain.Rows.Count = 3
		Me.vsgExplain.Rows.DefaultSize = 18
		Me.vsgExplain.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.vsgExplain.Size = New System.Drawing.Size(566, 162)
		Me.vsgExplain.StyleInfo = resources.GetString("vsgExplain.StyleInfo")
		Me.vsgExplain.TabIndex = 15
		'
		'lblExpMain
		'
		Me.lblExpMain.BackColor = System.Drawing.SystemColors.Window
		Me.lblExpMain.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExpMain.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.lblExpMain.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExpMain.Location = New System.Drawing.Point(102, 112)
		Me.lblExpMain.Name = "lblExpMain"
		Me.lblExpMain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExpMain.Size = New System.Drawing.Size(225, 81)
		Me.lblExpMain.TabIndex = 30
		'
		'lblExpTumiage
		'
		Me.lblExpTumiage.BackColor = System.Drawing.SystemColors.Window
		Me.lblExpTumiage.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExpTumiage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExpTumiage.Location = New System.Drawing.Point(102, 214)
		Me.lblExpTumiage.Name = "lblExpTumiage"
		Me.lblExpTumiage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExpTumiage.Size = New System.Drawing.Size(225, 81)
		Me.lblExpTumiage.TabIndex = 29
		'
		'lblExpHosei
		'
		Me.lblExpHosei.BackColor = System.Drawing.SystemColors.Window
		Me.lblExpHosei.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExpHosei.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExpHosei.Location = New System.Drawing.Point(102, 317)
		Me.lblExpHosei.Name = "lblExpHosei"
		Me.lblExpHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExpHosei.Size = New System.Drawing.Size(225, 81)
		Me.lblExpHosei.TabIndex = 28
		'
		'lblMinPrice
		'
		Me.lblMinPrice.BackColor = System.Drawing.SystemColors.Window
		Me.lblMinPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMinPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMinPrice.Location = New System.Drawing.Point(102, 419)
		Me.lblMinPrice.Name = "lblMinPrice"
		Me.lblMinPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMinPrice.Size = New System.Drawing.Size(225, 81)
		Me.lblMinPrice.TabIndex = 27
		'
		'lblConstInfo
		'
		Me.lblConstInfo.BackColor = System.Drawing.SystemColors.Window
		Me.lblConstInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConstInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConstInfo.Location = New System.Drawing.Point(102, 10)
		Me.lblConstInfo.Name = "lblConstInfo"
		Me.lblConstInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConstInfo.Size = New System.Drawing.Size(225, 81)
		Me.lblConstInfo.TabIndex = 26
		'
		'_lblBackButton_3
		'
		Me._lblBackButton_3.BackColor = System.Drawing.SystemColors.ControlLight
		Me._lblBackButton_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackButton_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackButton_3.Location = New System.Drawing.Point(-1, 311)
		Me._lblBackButton_3.Name = "_lblBackButton_3"
		Me._lblBackButton_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackButton_3.Size = New System.Drawing.Size(96, 93)
		Me._lblBackButton_3.TabIndex = 25
		'
		'_lblBackButton_4
		'
		Me._lblBackButton_4.BackColor = System.Drawing.SystemColors.ControlLight
		Me._lblBackButton_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackButton_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackButton_4.Location = New System.Drawing.Point(-1, 413)
		Me._lblBackButton_4.Name = "_lblBackButton_4"
		Me._lblBackButton_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackButton_4.Size = New System.Drawing.Size(96, 93)
		Me._lblBackButton_4.TabIndex = 19
		'
		'_lblBackButton_2
		'
		Me._lblBackButton_2.BackColor = System.Drawing.SystemColors.ControlLight
		Me._lblBackButton_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackButton_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackButton_2.Location = New System.Drawing.Point(-1, 209)
		Me._lblBackButton_2.Name = "_lblBackButton_2"
		Me._lblBackButton_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackButton_2.Size = New System.Drawing.Size(96, 93)
		Me._lblBackButton_2.TabIndex = 18
		'
		'_lblBackButton_1
		'
		Me._lblBackButton_1.BackColor = System.Drawing.SystemColors.ControlLight
		Me._lblBackButton_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackButton_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackButton_1.Location = New System.Drawing.Point(-1, 107)
		Me._lblBackButton_1.Name = "_lblBackButton_1"
		Me._lblBackButton_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackButton_1.Size = New System.Drawing.Size(96, 93)
		Me._lblBackButton_1.TabIndex = 17
		'
		'_lblBackButton_0
		'
		Me._lblBackButton_0.BackColor = System.Drawing.SystemColors.ControlLight
		Me._lblBackButton_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackButton_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackButton_0.Location = New System.Drawing.Point(-1, 4)
		Me._lblBackButton_0.Name = "_lblBackButton_0"
		Me._lblBackButton_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackButton_0.Size = New System.Drawing.Size(96, 93)
		Me._lblBackButton_0.TabIndex = 16
		'
		'_lblBackLabel_4
		'
		Me._lblBackLabel_4.BackColor = System.Drawing.SystemColors.Window
		Me._lblBackLabel_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackLabel_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackLabel_4.Location = New System.Drawing.Point(96, 413)
		Me._lblBackLabel_4.Name = "_lblBackLabel_4"
		Me._lblBackLabel_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackLabel_4.Size = New System.Drawing.Size(237, 93)
		Me._lblBackLabel_4.TabIndex = 24
		'
		'_lblBackLabel_3
		'
		Me._lblBackLabel_3.BackColor = System.Drawing.SystemColors.Window
		Me._lblBackLabel_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackLabel_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackLabel_3.Location = New System.Drawing.Point(96, 311)
		Me._lblBackLabel_3.Name = "_lblBackLabel_3"
		Me._lblBackLabel_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackLabel_3.Size = New System.Drawing.Size(237, 93)
		Me._lblBackLabel_3.TabIndex = 23
		'
		'_lblBackLabel_2
		'
		Me._lblBackLabel_2.BackColor = System.Drawing.SystemColors.Window
		Me._lblBackLabel_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackLabel_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackLabel_2.Location = New System.Drawing.Point(96, 208)
		Me._lblBackLabel_2.Name = "_lblBackLabel_2"
		Me._lblBackLabel_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackLabel_2.Size = New System.Drawing.Size(237, 93)
		Me._lblBackLabel_2.TabIndex = 22
		'
		'_lblBackLabel_1
		'
		Me._lblBackLabel_1.BackColor = System.Drawing.SystemColors.Window
		Me._lblBackLabel_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackLabel_1.Location = New System.Drawing.Point(96, 106)
		Me._lblBackLabel_1.Name = "_lblBackLabel_1"
		Me._lblBackLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackLabel_1.Size = New System.Drawing.Size(237, 93)
		Me._lblBackLabel_1.TabIndex = 21
		'
		'_lblBackLabel_0
		'
		Me._lblBackLabel_0.BackColor = System.Drawing.SystemColors.Window
		Me._lblBackLabel_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblBackLabel_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblBackLabel_0.Location = New System.Drawing.Point(96, 4)
		Me._lblBackLabel_0.Name = "_lblBackLabel_0"
		Me._lblBackLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblBackLabel_0.Size = New System.Drawing.Size(237, 93)
		Me._lblBackLabel_0.TabIndex = 20
		'
		'cdOpen
		'
		Me.cdOpen.FileName = "OpenFileDialog1"
		'
		'frmHead
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(915, 585)
		Me.Controls.Add(Me.cmdSetting)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdInit)
		Me.Controls.Add(Me.cmdSave)
		Me.Controls.Add(Me.cmdPrint)
		Me.Controls.Add(Me.cmdExpItiran)
		Me.Controls.Add(Me.cmdConstInfo)
		Me.Controls.Add(Me.cmdExpHosei)
		Me.Controls.Add(Me.cmdLoad)
		Me.Controls.Add(Me._fraMain_1)
		Me.Controls.Add(Me.cmdMinPrice)
		Me.Controls.Add(Me.cmdExpTumiage)
		Me.Controls.Add(Me.cmdExpMain)
		Me.Controls.Add(Me.vsgExplain)
		Me.Controls.Add(Me.lblExpMain)
		Me.Controls.Add(Me.lblExpTumiage)
		Me.Controls.Add(Me.lblExpHosei)
		Me.Controls.Add(Me.lblMinPrice)
		Me.Controls.Add(Me.lblConstInfo)
		Me.Controls.Add(Me._lblBackButton_3)
		Me.Controls.Add(Me._lblBackButton_4)
		Me.Controls.Add(Me._lblBackButton_2)
		Me.Controls.Add(Me._lblBackButton_1)
		Me.Controls.Add(Me._lblBackButton_0)
		Me.Controls.Add(Me._lblBackLabel_4)
		Me.Controls.Add(Me._lblBackLabel_3)
		Me.Controls.Add(Me._lblBackLabel_2)
		Me.Controls.Add(Me._lblBackLabel_1)
		Me.Controls.Add(Me._lblBackLabel_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(8, 40)
		Me.Name = "frmHead"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "制限価格逆算"
		Me._fraMain_1.ResumeLayout(False)
		CType(Me._GridHead_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._GridHead_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._GridHead_0, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._vsgHeder_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.vsgExplain, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

Partial Class formExpCalc
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formExpCalc))
        Me.gridOther = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.txtToolTip = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdRenewal = New System.Windows.Forms.Button
        Me.chkExpDisp = New System.Windows.Forms.CheckBox
        Me.cmdHosei = New System.Windows.Forms.Button
        Me.chkTax = New System.Windows.Forms.CheckBox
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.vsTab = New System.Windows.Forms.TabControl
        Me.fraMain0 = New System.Windows.Forms.TabPage
        Me.chkHisaiRoumu = New System.Windows.Forms.CheckBox
        Me.cboDouroIji = New System.Windows.Forms.ComboBox
        Me.lblDouroIji = New System.Windows.Forms.Label
        Me.cmd機器間接費 = New System.Windows.Forms.Button
        Me.cmd冬季 = New System.Windows.Forms.Button
        Me.chk機器間接費 = New System.Windows.Forms.CheckBox
        Me.fraRitu0 = New System.Windows.Forms.GroupBox
        Me.gridRitu0 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chk輸送 = New System.Windows.Forms.CheckBox
        Me.fra契約保障 = New System.Windows.Forms.GroupBox
        Me.grid契約保障 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.fraRound0 = New System.Windows.Forms.GroupBox
        Me.cboGenbaRoundKind0 = New System.Windows.Forms.ComboBox
        Me.cboKyotuRoundKind0 = New System.Windows.Forms.ComboBox
        Me.cboTotalRoundKind0 = New System.Windows.Forms.ComboBox
        Me.cboTyokuRoundKind0 = New System.Windows.Forms.ComboBox
        Me.cboGenbaRoundPos0 = New System.Windows.Forms.ComboBox
        Me.cboKyotuRoundPos0 = New System.Windows.Forms.ComboBox
        Me.lblRoundGenba0 = New System.Windows.Forms.Label
        Me.lblRoundKyotu0 = New System.Windows.Forms.Label
        Me.cboTotalRoundPos0 = New System.Windows.Forms.ComboBox
        Me.cboTyokuRoundPos0 = New System.Windows.Forms.ComboBox
        Me.lblRoundTotal0 = New System.Windows.Forms.Label
        Me.lblRoundTyoku0 = New System.Windows.Forms.Label
        Me.chkSabou = New System.Windows.Forms.CheckBox
        Me.fra工種区分 = New System.Windows.Forms.GroupBox
        Me.grid工種区分 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.fra工事場所区分 = New System.Windows.Forms.GroupBox
        Me.grid工事場所区分 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.fra前払金割合区分 = New System.Windows.Forms.GroupBox
        Me.grid前払金割合区分 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.fraMain1 = New System.Windows.Forms.TabPage
        Me.fraRitu1 = New System.Windows.Forms.GroupBox
        Me.gridRitu1 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.fraRound1 = New System.Windows.Forms.GroupBox
        Me.cboGenbaRoundKind1 = New System.Windows.Forms.ComboBox
        Me.cboKyotuRoundKind1 = New System.Windows.Forms.ComboBox
        Me.cboTyokuRoundKind1 = New System.Windows.Forms.ComboBox
        Me.cboTotalRoundKind1 = New System.Windows.Forms.ComboBox
        Me.cboGenbaRoundPos1 = New System.Windows.Forms.ComboBox
        Me.lblRoundGenba1 = New System.Windows.Forms.Label
        Me.cboKyotuRoundPos1 = New System.Windows.Forms.ComboBox
        Me.lblRoundKyotu1 = New System.Windows.Forms.Label
        Me.cboTyokuRoundPos1 = New System.Windows.Forms.ComboBox
        Me.cboTotalRoundPos1 = New System.Windows.Forms.ComboBox
        Me.lblRoundTyoku1 = New System.Windows.Forms.Label
        Me.lblRoundTotal1 = New System.Windows.Forms.Label
        Me.chkImageUp = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.cboDaitoshi = New System.Windows.Forms.ComboBox
        CType(Me.gridOther, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.vsTab.SuspendLayout()
        Me.fraMain0.SuspendLayout()
        Me.fraRitu0.SuspendLayout()
        CType(Me.gridRitu0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fra契約保障.SuspendLayout()
        CType(Me.grid契約保障, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraRound0.SuspendLayout()
        Me.fra工種区分.SuspendLayout()
        CType(Me.grid工種区分, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fra工事場所区分.SuspendLayout()
        CType(Me.grid工事場所区分, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fra前払金割合区分.SuspendLayout()
        CType(Me.grid前払金割合区分, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraMain1.SuspendLayout()
        Me.fraRitu1.SuspendLayout()
        CType(Me.gridRitu1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraRound1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gridOther
        '
        Me.gridOther.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridOther.AllowEditing = False
        Me.gridOther.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridOther.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridOther.BackColor = System.Drawing.SystemColors.Control
        Me.gridOther.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.gridOther.ColumnInfo = "1,0,0,0,0,90,Columns:"
        Me.gridOther.Enabled = False
        Me.gridOther.ExtendLastCol = True
        Me.gridOther.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridOther.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.gridOther.Location = New System.Drawing.Point(527, 179)
        Me.gridOther.Name = "gridOther"
        Me.gridOther.Rows.Count = 11
        Me.gridOther.Rows.DefaultSize = 18
        Me.gridOther.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gridOther.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridOther.Size = New System.Drawing.Size(74, 255)
        Me.gridOther.StyleInfo = resources.GetString("gridOther.StyleInfo")
        Me.gridOther.TabIndex = 9
        '
        'txtToolTip
        '
        Me.txtToolTip.AcceptsReturn = True
        Me.txtToolTip.BackColor = System.Drawing.SystemColors.Control
        Me.txtToolTip.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtToolTip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtToolTip.Location = New System.Drawing.Point(168, 456)
        Me.txtToolTip.MaxLength = 0
        Me.txtToolTip.Multiline = True
        Me.txtToolTip.Name = "txtToolTip"
        Me.txtToolTip.ReadOnly = True
        Me.txtToolTip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtToolTip.Size = New System.Drawing.Size(417, 65)
        Me.txtToolTip.TabIndex = 22
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(517, 21)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(94, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(517, 53)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(94, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdRenewal
        '
        Me.cmdRenewal.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRenewal.CausesValidation = False
        Me.cmdRenewal.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRenewal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRenewal.Location = New System.Drawing.Point(517, 87)
        Me.cmdRenewal.Name = "cmdRenewal"
        Me.cmdRenewal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRenewal.Size = New System.Drawing.Size(94, 24)
        Me.cmdRenewal.TabIndex = 2
        Me.cmdRenewal.Text = "更新"
        Me.cmdRenewal.UseVisualStyleBackColor = False
        Me.cmdRenewal.Visible = False
        '
        'chkExpDisp
        '
        Me.chkExpDisp.AutoSize = True
        Me.chkExpDisp.BackColor = System.Drawing.SystemColors.Control
        Me.chkExpDisp.CausesValidation = False
        Me.chkExpDisp.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExpDisp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExpDisp.Location = New System.Drawing.Point(8, 480)
        Me.chkExpDisp.Name = "chkExpDisp"
        Me.chkExpDisp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExpDisp.Size = New System.Drawing.Size(72, 16)
        Me.chkExpDisp.TabIndex = 20
        Me.chkExpDisp.Text = "内訳記載"
        Me.chkExpDisp.UseVisualStyleBackColor = False
        '
        'cmdHosei
        '
        Me.cmdHosei.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHosei.CausesValidation = False
        Me.cmdHosei.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHosei.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHosei.Location = New System.Drawing.Point(517, 128)
        Me.cmdHosei.Name = "cmdHosei"
        Me.cmdHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHosei.Size = New System.Drawing.Size(94, 24)
        Me.cmdHosei.TabIndex = 3
        Me.cmdHosei.Text = "その他補正"
        Me.cmdHosei.UseVisualStyleBackColor = False
        '
        'chkTax
        '
        Me.chkTax.AutoSize = True
        Me.chkTax.BackColor = System.Drawing.SystemColors.Control
        Me.chkTax.CausesValidation = False
        Me.chkTax.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTax.Location = New System.Drawing.Point(8, 504)
        Me.chkTax.Name = "chkTax"
        Me.chkTax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTax.Size = New System.Drawing.Size(60, 16)
        Me.chkTax.TabIndex = 21
        Me.chkTax.Text = "消費税"
        Me.chkTax.UseVisualStyleBackColor = False
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.imgList.Images.SetKeyName(0, "")
        Me.imgList.Images.SetKeyName(1, "")
        Me.imgList.Images.SetKeyName(2, "")
        Me.imgList.Images.SetKeyName(3, "")
        '
        'vsTab
        '
        Me.vsTab.Controls.Add(Me.fraMain0)
        Me.vsTab.Controls.Add(Me.fraMain1)
        Me.vsTab.Location = New System.Drawing.Point(0, 0)
        Me.vsTab.Name = "vsTab"
        Me.vsTab.SelectedIndex = 0
        Me.vsTab.Size = New System.Drawing.Size(507, 449)
        Me.vsTab.TabIndex = 4
        '
        'fraMain0
        '
        Me.fraMain0.BackColor = System.Drawing.SystemColors.Control
        Me.fraMain0.Controls.Add(Me.chkHisaiRoumu)
        Me.fraMain0.Controls.Add(Me.cboDouroIji)
        Me.fraMain0.Controls.Add(Me.lblDouroIji)
        Me.fraMain0.Controls.Add(Me.cmd機器間接費)
        Me.fraMain0.Controls.Add(Me.cmd冬季)
        Me.fraMain0.Controls.Add(Me.chk機器間接費)
        Me.fraMain0.Controls.Add(Me.fraRitu0)
        Me.fraMain0.Controls.Add(Me.chk輸送)
        Me.fraMain0.Controls.Add(Me.fra契約保障)
        Me.fraMain0.Controls.Add(Me.fraRound0)
        Me.fraMain0.Controls.Add(Me.chkSabou)
        Me.fraMain0.Controls.Add(Me.fra工種区分)
        Me.fraMain0.Controls.Add(Me.fra工事場所区分)
        Me.fraMain0.Controls.Add(Me.fra前払金割合区分)
        Me.fraMain0.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraMain0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMain0.Location = New System.Drawing.Point(4, 22)
        Me.fraMain0.Name = "fraMain0"
        Me.fraMain0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMain0.Size = New System.Drawing.Size(499, 423)
        Me.fraMain0.TabIndex = 24
        Me.fraMain0.Text = "経費条件"
        '
        'chkHisaiRoumu
        '
        Me.chkHisaiRoumu.AutoSize = True
        Me.chkHisaiRoumu.BackColor = System.Drawing.SystemColors.Control
        Me.chkHisaiRoumu.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHisaiRoumu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHisaiRoumu.Location = New System.Drawing.Point(293, 306)
        Me.chkHisaiRoumu.Name = "chkHisaiRoumu"
        Me.chkHisaiRoumu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHisaiRoumu.Size = New System.Drawing.Size(150, 16)
        Me.chkHisaiRoumu.TabIndex = 8
        Me.chkHisaiRoumu.Text = "被災地以外労務確保･･･"
        Me.chkHisaiRoumu.UseVisualStyleBackColor = False
        Me.chkHisaiRoumu.Visible = False
        '
        'cboDouroIji
        '
        Me.cboDouroIji.BackColor = System.Drawing.SystemColors.Window
        Me.cboDouroIji.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboDouroIji.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDouroIji.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDouroIji.Location = New System.Drawing.Point(437, 347)
        Me.cboDouroIji.Name = "cboDouroIji"
        Me.cboDouroIji.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboDouroIji.Size = New System.Drawing.Size(56, 20)
        Me.cboDouroIji.TabIndex = 11
        Me.cboDouroIji.Visible = False
        '
        'lblDouroIji
        '
        Me.lblDouroIji.AutoSize = True
        Me.lblDouroIji.BackColor = System.Drawing.SystemColors.Control
        Me.lblDouroIji.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDouroIji.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDouroIji.Location = New System.Drawing.Point(386, 335)
        Me.lblDouroIji.Name = "lblDouroIji"
        Me.lblDouroIji.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDouroIji.Size = New System.Drawing.Size(101, 12)
        Me.lblDouroIji.TabIndex = 10
        Me.lblDouroIji.Text = "維持工事の補正："
        Me.lblDouroIji.Visible = False
        '
        'cmd機器間接費
        '
        Me.cmd機器間接費.BackColor = System.Drawing.SystemColors.Control
        Me.cmd機器間接費.CausesValidation = False
        Me.cmd機器間接費.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd機器間接費.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd機器間接費.Location = New System.Drawing.Point(371, 398)
        Me.cmd機器間接費.Name = "cmd機器間接費"
        Me.cmd機器間接費.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd機器間接費.Size = New System.Drawing.Size(117, 24)
        Me.cmd機器間接費.TabIndex = 10
        Me.cmd機器間接費.Text = "機器間接費の設定"
        Me.cmd機器間接費.UseVisualStyleBackColor = False
        Me.cmd機器間接費.Visible = False
        '
        'cmd冬季
        '
        Me.cmd冬季.BackColor = System.Drawing.SystemColors.Control
        Me.cmd冬季.CausesValidation = False
        Me.cmd冬季.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd冬季.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd冬季.Location = New System.Drawing.Point(388, 369)
        Me.cmd冬季.Name = "cmd冬季"
        Me.cmd冬季.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd冬季.Size = New System.Drawing.Size(101, 24)
        Me.cmd冬季.TabIndex = 12
        Me.cmd冬季.Text = "施工時期 補正"
        Me.cmd冬季.UseVisualStyleBackColor = False
        Me.cmd冬季.Visible = False
        '
        'chk機器間接費
        '
        Me.chk機器間接費.AutoSize = True
        Me.chk機器間接費.BackColor = System.Drawing.SystemColors.Control
        Me.chk機器間接費.Cursor = System.Windows.Forms.Cursors.Default
        Me.chk機器間接費.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chk機器間接費.Location = New System.Drawing.Point(240, 389)
        Me.chk機器間接費.Name = "chk機器間接費"
        Me.chk機器間接費.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chk機器間接費.Size = New System.Drawing.Size(108, 16)
        Me.chk機器間接費.TabIndex = 9
        Me.chk機器間接費.Text = "機器間接・・・"
        Me.chk機器間接費.UseVisualStyleBackColor = False
        Me.chk機器間接費.Visible = False
        '
        'fraRitu0
        '
        Me.fraRitu0.BackColor = System.Drawing.SystemColors.Control
        Me.fraRitu0.Controls.Add(Me.gridRitu0)
        Me.fraRitu0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRitu0.Location = New System.Drawing.Point(332, 104)
        Me.fraRitu0.Name = "fraRitu0"
        Me.fraRitu0.Padding = New System.Windows.Forms.Padding(0)
        Me.fraRitu0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRitu0.Size = New System.Drawing.Size(257, 196)
        Me.fraRitu0.TabIndex = 1
        Me.fraRitu0.TabStop = False
        Me.fraRitu0.Text = " 経費率の設定"
        Me.fraRitu0.Visible = False
        '
        'gridRitu0
        '
        Me.gridRitu0.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridRitu0.AllowEditing = False
        Me.gridRitu0.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridRitu0.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridRitu0.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.gridRitu0.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.gridRitu0.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.gridRitu0.Location = New System.Drawing.Point(16, 24)
        Me.gridRitu0.Name = "gridRitu0"
        Me.gridRitu0.Rows.Count = 2
        Me.gridRitu0.Rows.DefaultSize = 18
        Me.gridRitu0.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridRitu0.Size = New System.Drawing.Size(225, 153)
        Me.gridRitu0.StyleInfo = resources.GetString("gridRitu0.StyleInfo")
        Me.gridRitu0.TabIndex = 6
        Me.gridRitu0.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'chk輸送
        '
        Me.chk輸送.AutoSize = True
        Me.chk輸送.BackColor = System.Drawing.SystemColors.Control
        Me.chk輸送.Cursor = System.Windows.Forms.Cursors.Default
        Me.chk輸送.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chk輸送.Location = New System.Drawing.Point(240, 370)
        Me.chk輸送.Name = "chk輸送"
        Me.chk輸送.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chk輸送.Size = New System.Drawing.Size(108, 16)
        Me.chk輸送.TabIndex = 6
        Me.chk輸送.Text = "海上輸送・・・"
        Me.chk輸送.UseVisualStyleBackColor = False
        Me.chk輸送.Visible = False
        '
        'fra契約保障
        '
        Me.fra契約保障.BackColor = System.Drawing.SystemColors.Control
        Me.fra契約保障.Controls.Add(Me.grid契約保障)
        Me.fra契約保障.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra契約保障.Location = New System.Drawing.Point(240, 192)
        Me.fra契約保障.Name = "fra契約保障"
        Me.fra契約保障.Padding = New System.Windows.Forms.Padding(0)
        Me.fra契約保障.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra契約保障.Size = New System.Drawing.Size(177, 75)
        Me.fra契約保障.TabIndex = 5
        Me.fra契約保障.TabStop = False
        Me.fra契約保障.Text = "契約保障"
        Me.fra契約保障.Visible = False
        '
        'grid契約保障
        '
        Me.grid契約保障.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid契約保障.AllowEditing = False
        Me.grid契約保障.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid契約保障.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid契約保障.BackColor = System.Drawing.SystemColors.Control
        Me.grid契約保障.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grid契約保障.ColumnInfo = "2,0,0,0,0,90,Columns:"
        Me.grid契約保障.ExtendLastCol = True
        Me.grid契約保障.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.grid契約保障.Location = New System.Drawing.Point(24, 16)
        Me.grid契約保障.Name = "grid契約保障"
        Me.grid契約保障.Rows.Count = 4
        Me.grid契約保障.Rows.DefaultSize = 18
        Me.grid契約保障.Rows.Fixed = 0
        Me.grid契約保障.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grid契約保障.Size = New System.Drawing.Size(129, 41)
        Me.grid契約保障.StyleInfo = resources.GetString("grid契約保障.StyleInfo")
        Me.grid契約保障.TabIndex = 9
        '
        'fraRound0
        '
        Me.fraRound0.BackColor = System.Drawing.SystemColors.Control
        Me.fraRound0.Controls.Add(Me.cboGenbaRoundKind0)
        Me.fraRound0.Controls.Add(Me.cboKyotuRoundKind0)
        Me.fraRound0.Controls.Add(Me.cboTotalRoundKind0)
        Me.fraRound0.Controls.Add(Me.cboTyokuRoundKind0)
        Me.fraRound0.Controls.Add(Me.cboGenbaRoundPos0)
        Me.fraRound0.Controls.Add(Me.cboKyotuRoundPos0)
        Me.fraRound0.Controls.Add(Me.lblRoundGenba0)
        Me.fraRound0.Controls.Add(Me.lblRoundKyotu0)
        Me.fraRound0.Controls.Add(Me.cboTotalRoundPos0)
        Me.fraRound0.Controls.Add(Me.cboTyokuRoundPos0)
        Me.fraRound0.Controls.Add(Me.lblRoundTotal0)
        Me.fraRound0.Controls.Add(Me.lblRoundTyoku0)
        Me.fraRound0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRound0.Location = New System.Drawing.Point(24, 240)
        Me.fraRound0.Name = "fraRound0"
        Me.fraRound0.Padding = New System.Windows.Forms.Padding(0)
        Me.fraRound0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRound0.Size = New System.Drawing.Size(234, 103)
        Me.fraRound0.TabIndex = 6
        Me.fraRound0.TabStop = False
        Me.fraRound0.Text = "切捨"
        '
        'cboGenbaRoundKind0
        '
        Me.cboGenbaRoundKind0.BackColor = System.Drawing.SystemColors.Window
        Me.cboGenbaRoundKind0.CausesValidation = False
        Me.cboGenbaRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboGenbaRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGenbaRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboGenbaRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboGenbaRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboGenbaRoundKind0.Location = New System.Drawing.Point(154, 58)
        Me.cboGenbaRoundKind0.Name = "cboGenbaRoundKind0"
        Me.cboGenbaRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboGenbaRoundKind0.Size = New System.Drawing.Size(77, 20)
        Me.cboGenbaRoundKind0.TabIndex = 5
        Me.cboGenbaRoundKind0.Visible = False
        '
        'cboKyotuRoundKind0
        '
        Me.cboKyotuRoundKind0.BackColor = System.Drawing.SystemColors.Window
        Me.cboKyotuRoundKind0.CausesValidation = False
        Me.cboKyotuRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboKyotuRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKyotuRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboKyotuRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboKyotuRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboKyotuRoundKind0.Location = New System.Drawing.Point(154, 37)
        Me.cboKyotuRoundKind0.Name = "cboKyotuRoundKind0"
        Me.cboKyotuRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboKyotuRoundKind0.Size = New System.Drawing.Size(77, 20)
        Me.cboKyotuRoundKind0.TabIndex = 3
        Me.cboKyotuRoundKind0.Visible = False
        '
        'cboTotalRoundKind0
        '
        Me.cboTotalRoundKind0.BackColor = System.Drawing.SystemColors.Window
        Me.cboTotalRoundKind0.CausesValidation = False
        Me.cboTotalRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTotalRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTotalRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTotalRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTotalRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTotalRoundKind0.Location = New System.Drawing.Point(154, 79)
        Me.cboTotalRoundKind0.Name = "cboTotalRoundKind0"
        Me.cboTotalRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTotalRoundKind0.Size = New System.Drawing.Size(77, 20)
        Me.cboTotalRoundKind0.TabIndex = 7
        Me.cboTotalRoundKind0.Visible = False
        '
        'cboTyokuRoundKind0
        '
        Me.cboTyokuRoundKind0.BackColor = System.Drawing.SystemColors.Window
        Me.cboTyokuRoundKind0.CausesValidation = False
        Me.cboTyokuRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTyokuRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTyokuRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTyokuRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTyokuRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTyokuRoundKind0.Location = New System.Drawing.Point(154, 16)
        Me.cboTyokuRoundKind0.Name = "cboTyokuRoundKind0"
        Me.cboTyokuRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTyokuRoundKind0.Size = New System.Drawing.Size(77, 20)
        Me.cboTyokuRoundKind0.TabIndex = 1
        Me.cboTyokuRoundKind0.Visible = False
        '
        'cboGenbaRoundPos0
        '
        Me.cboGenbaRoundPos0.BackColor = System.Drawing.SystemColors.Window
        Me.cboGenbaRoundPos0.CausesValidation = False
        Me.cboGenbaRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboGenbaRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGenbaRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboGenbaRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboGenbaRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboGenbaRoundPos0.Location = New System.Drawing.Point(80, 58)
        Me.cboGenbaRoundPos0.Name = "cboGenbaRoundPos0"
        Me.cboGenbaRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboGenbaRoundPos0.Size = New System.Drawing.Size(77, 20)
        Me.cboGenbaRoundPos0.TabIndex = 4
        Me.cboGenbaRoundPos0.Visible = False
        '
        'cboKyotuRoundPos0
        '
        Me.cboKyotuRoundPos0.BackColor = System.Drawing.SystemColors.Window
        Me.cboKyotuRoundPos0.CausesValidation = False
        Me.cboKyotuRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboKyotuRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKyotuRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboKyotuRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboKyotuRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboKyotuRoundPos0.Location = New System.Drawing.Point(80, 37)
        Me.cboKyotuRoundPos0.Name = "cboKyotuRoundPos0"
        Me.cboKyotuRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboKyotuRoundPos0.Size = New System.Drawing.Size(77, 20)
        Me.cboKyotuRoundPos0.TabIndex = 2
        Me.cboKyotuRoundPos0.Visible = False
        '
        'lblRoundGenba0
        '
        Me.lblRoundGenba0.AutoSize = True
        Me.lblRoundGenba0.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundGenba0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundGenba0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundGenba0.Location = New System.Drawing.Point(22, 58)
        Me.lblRoundGenba0.Name = "lblRoundGenba0"
        Me.lblRoundGenba0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundGenba0.Size = New System.Drawing.Size(65, 12)
        Me.lblRoundGenba0.TabIndex = 36
        Me.lblRoundGenba0.Text = "現場管理："
        Me.lblRoundGenba0.Visible = False
        '
        'lblRoundKyotu0
        '
        Me.lblRoundKyotu0.AutoSize = True
        Me.lblRoundKyotu0.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundKyotu0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundKyotu0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundKyotu0.Location = New System.Drawing.Point(22, 37)
        Me.lblRoundKyotu0.Name = "lblRoundKyotu0"
        Me.lblRoundKyotu0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundKyotu0.Size = New System.Drawing.Size(65, 12)
        Me.lblRoundKyotu0.TabIndex = 35
        Me.lblRoundKyotu0.Text = "共通仮設："
        Me.lblRoundKyotu0.Visible = False
        '
        'cboTotalRoundPos0
        '
        Me.cboTotalRoundPos0.BackColor = System.Drawing.SystemColors.Window
        Me.cboTotalRoundPos0.CausesValidation = False
        Me.cboTotalRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTotalRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTotalRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTotalRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTotalRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTotalRoundPos0.Location = New System.Drawing.Point(80, 79)
        Me.cboTotalRoundPos0.Name = "cboTotalRoundPos0"
        Me.cboTotalRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTotalRoundPos0.Size = New System.Drawing.Size(77, 20)
        Me.cboTotalRoundPos0.TabIndex = 6
        '
        'cboTyokuRoundPos0
        '
        Me.cboTyokuRoundPos0.BackColor = System.Drawing.SystemColors.Window
        Me.cboTyokuRoundPos0.CausesValidation = False
        Me.cboTyokuRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTyokuRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTyokuRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTyokuRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTyokuRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTyokuRoundPos0.Location = New System.Drawing.Point(80, 16)
        Me.cboTyokuRoundPos0.Name = "cboTyokuRoundPos0"
        Me.cboTyokuRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTyokuRoundPos0.Size = New System.Drawing.Size(77, 20)
        Me.cboTyokuRoundPos0.TabIndex = 0
        '
        'lblRoundTotal0
        '
        Me.lblRoundTotal0.AutoSize = True
        Me.lblRoundTotal0.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundTotal0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundTotal0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundTotal0.Location = New System.Drawing.Point(22, 79)
        Me.lblRoundTotal0.Name = "lblRoundTotal0"
        Me.lblRoundTotal0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundTotal0.Size = New System.Drawing.Size(65, 12)
        Me.lblRoundTotal0.TabIndex = 30
        Me.lblRoundTotal0.Text = "工事価格："
        '
        'lblRoundTyoku0
        '
        Me.lblRoundTyoku0.AutoSize = True
        Me.lblRoundTyoku0.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundTyoku0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundTyoku0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundTyoku0.Location = New System.Drawing.Point(22, 16)
        Me.lblRoundTyoku0.Name = "lblRoundTyoku0"
        Me.lblRoundTyoku0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundTyoku0.Size = New System.Drawing.Size(41, 12)
        Me.lblRoundTyoku0.TabIndex = 29
        Me.lblRoundTyoku0.Text = "直工："
        '
        'chkSabou
        '
        Me.chkSabou.AutoSize = True
        Me.chkSabou.BackColor = System.Drawing.SystemColors.Control
        Me.chkSabou.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSabou.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSabou.Location = New System.Drawing.Point(240, 351)
        Me.chkSabou.Name = "chkSabou"
        Me.chkSabou.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSabou.Size = New System.Drawing.Size(84, 16)
        Me.chkSabou.TabIndex = 5
        Me.chkSabou.Text = "砂防・・・"
        Me.chkSabou.UseVisualStyleBackColor = False
        Me.chkSabou.Visible = False
        '
        'fra工種区分
        '
        Me.fra工種区分.BackColor = System.Drawing.SystemColors.Control
        Me.fra工種区分.Controls.Add(Me.grid工種区分)
        Me.fra工種区分.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra工種区分.Location = New System.Drawing.Point(8, 10)
        Me.fra工種区分.Name = "fra工種区分"
        Me.fra工種区分.Padding = New System.Windows.Forms.Padding(0)
        Me.fra工種区分.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra工種区分.Size = New System.Drawing.Size(225, 224)
        Me.fra工種区分.TabIndex = 0
        Me.fra工種区分.TabStop = False
        Me.fra工種区分.Visible = False
        '
        'grid工種区分
        '
        Me.grid工種区分.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid工種区分.AllowEditing = False
        Me.grid工種区分.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid工種区分.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid工種区分.BackColor = System.Drawing.SystemColors.Control
        Me.grid工種区分.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grid工種区分.ColumnInfo = "2,0,0,0,0,90,Columns:"
        Me.grid工種区分.ExtendLastCol = True
        Me.grid工種区分.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.grid工種区分.Location = New System.Drawing.Point(16, 24)
        Me.grid工種区分.Name = "grid工種区分"
        Me.grid工種区分.Rows.Count = 20
        Me.grid工種区分.Rows.DefaultSize = 18
        Me.grid工種区分.Rows.Fixed = 0
        Me.grid工種区分.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grid工種区分.Size = New System.Drawing.Size(133, 177)
        Me.grid工種区分.StyleInfo = resources.GetString("grid工種区分.StyleInfo")
        Me.grid工種区分.TabIndex = 5
        '
        'fra工事場所区分
        '
        Me.fra工事場所区分.BackColor = System.Drawing.SystemColors.Control
        Me.fra工事場所区分.Controls.Add(Me.cboDaitoshi)
        Me.fra工事場所区分.Controls.Add(Me.grid工事場所区分)
        Me.fra工事場所区分.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra工事場所区分.Location = New System.Drawing.Point(240, 8)
        Me.fra工事場所区分.Name = "fra工事場所区分"
        Me.fra工事場所区分.Padding = New System.Windows.Forms.Padding(0)
        Me.fra工事場所区分.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra工事場所区分.Size = New System.Drawing.Size(163, 94)
        Me.fra工事場所区分.TabIndex = 3
        Me.fra工事場所区分.TabStop = False
        Me.fra工事場所区分.Text = "工事場所区分"
        Me.fra工事場所区分.Visible = False
        '
        'grid工事場所区分
        '
        Me.grid工事場所区分.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid工事場所区分.AllowEditing = False
        Me.grid工事場所区分.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid工事場所区分.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid工事場所区分.BackColor = System.Drawing.SystemColors.Control
        Me.grid工事場所区分.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grid工事場所区分.ColumnInfo = "2,0,0,0,0,90,Columns:"
        Me.grid工事場所区分.ExtendLastCol = True
        Me.grid工事場所区分.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.grid工事場所区分.Location = New System.Drawing.Point(24, 16)
        Me.grid工事場所区分.Name = "grid工事場所区分"
        Me.grid工事場所区分.Rows.Count = 4
        Me.grid工事場所区分.Rows.DefaultSize = 18
        Me.grid工事場所区分.Rows.Fixed = 0
        Me.grid工事場所区分.Size = New System.Drawing.Size(129, 73)
        Me.grid工事場所区分.StyleInfo = resources.GetString("grid工事場所区分.StyleInfo")
        Me.grid工事場所区分.TabIndex = 7
        '
        'fra前払金割合区分
        '
        Me.fra前払金割合区分.BackColor = System.Drawing.SystemColors.Control
        Me.fra前払金割合区分.Controls.Add(Me.grid前払金割合区分)
        Me.fra前払金割合区分.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra前払金割合区分.Location = New System.Drawing.Point(240, 112)
        Me.fra前払金割合区分.Name = "fra前払金割合区分"
        Me.fra前払金割合区分.Padding = New System.Windows.Forms.Padding(0)
        Me.fra前払金割合区分.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra前払金割合区分.Size = New System.Drawing.Size(161, 70)
        Me.fra前払金割合区分.TabIndex = 4
        Me.fra前払金割合区分.TabStop = False
        Me.fra前払金割合区分.Text = "前払金割合区分"
        Me.fra前払金割合区分.Visible = False
        '
        'grid前払金割合区分
        '
        Me.grid前払金割合区分.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid前払金割合区分.AllowEditing = False
        Me.grid前払金割合区分.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid前払金割合区分.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid前払金割合区分.BackColor = System.Drawing.SystemColors.Control
        Me.grid前払金割合区分.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grid前払金割合区分.ColumnInfo = "2,0,0,0,0,90,Columns:"
        Me.grid前払金割合区分.ExtendLastCol = True
        Me.grid前払金割合区分.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.grid前払金割合区分.Location = New System.Drawing.Point(32, 16)
        Me.grid前払金割合区分.Name = "grid前払金割合区分"
        Me.grid前払金割合区分.Rows.Count = 4
        Me.grid前払金割合区分.Rows.DefaultSize = 18
        Me.grid前払金割合区分.Rows.Fixed = 0
        Me.grid前払金割合区分.Size = New System.Drawing.Size(129, 49)
        Me.grid前払金割合区分.StyleInfo = resources.GetString("grid前払金割合区分.StyleInfo")
        Me.grid前払金割合区分.TabIndex = 8
        '
        'fraMain1
        '
        Me.fraMain1.BackColor = System.Drawing.SystemColors.Control
        Me.fraMain1.Controls.Add(Me.fraRitu1)
        Me.fraMain1.Controls.Add(Me.fraRound1)
        Me.fraMain1.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraMain1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMain1.Location = New System.Drawing.Point(4, 22)
        Me.fraMain1.Name = "fraMain1"
        Me.fraMain1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMain1.Size = New System.Drawing.Size(499, 423)
        Me.fraMain1.TabIndex = 23
        Me.fraMain1.Text = "　実   行　 "
        '
        'fraRitu1
        '
        Me.fraRitu1.BackColor = System.Drawing.SystemColors.Control
        Me.fraRitu1.Controls.Add(Me.gridRitu1)
        Me.fraRitu1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRitu1.Location = New System.Drawing.Point(16, 16)
        Me.fraRitu1.Name = "fraRitu1"
        Me.fraRitu1.Padding = New System.Windows.Forms.Padding(0)
        Me.fraRitu1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRitu1.Size = New System.Drawing.Size(257, 255)
        Me.fraRitu1.TabIndex = 0
        Me.fraRitu1.TabStop = False
        Me.fraRitu1.Text = " 経費率の設定"
        '
        'gridRitu1
        '
        Me.gridRitu1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridRitu1.AllowEditing = False
        Me.gridRitu1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridRitu1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridRitu1.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.gridRitu1.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.gridRitu1.Location = New System.Drawing.Point(16, 24)
        Me.gridRitu1.Name = "gridRitu1"
        Me.gridRitu1.Rows.Count = 2
        Me.gridRitu1.Rows.DefaultSize = 18
        Me.gridRitu1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridRitu1.Size = New System.Drawing.Size(225, 153)
        Me.gridRitu1.StyleInfo = resources.GetString("gridRitu1.StyleInfo")
        Me.gridRitu1.TabIndex = 16
        Me.gridRitu1.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'fraRound1
        '
        Me.fraRound1.BackColor = System.Drawing.SystemColors.Control
        Me.fraRound1.Controls.Add(Me.cboGenbaRoundKind1)
        Me.fraRound1.Controls.Add(Me.cboKyotuRoundKind1)
        Me.fraRound1.Controls.Add(Me.cboTyokuRoundKind1)
        Me.fraRound1.Controls.Add(Me.cboTotalRoundKind1)
        Me.fraRound1.Controls.Add(Me.cboGenbaRoundPos1)
        Me.fraRound1.Controls.Add(Me.lblRoundGenba1)
        Me.fraRound1.Controls.Add(Me.cboKyotuRoundPos1)
        Me.fraRound1.Controls.Add(Me.lblRoundKyotu1)
        Me.fraRound1.Controls.Add(Me.cboTyokuRoundPos1)
        Me.fraRound1.Controls.Add(Me.cboTotalRoundPos1)
        Me.fraRound1.Controls.Add(Me.lblRoundTyoku1)
        Me.fraRound1.Controls.Add(Me.lblRoundTotal1)
        Me.fraRound1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRound1.Location = New System.Drawing.Point(16, 288)
        Me.fraRound1.Name = "fraRound1"
        Me.fraRound1.Padding = New System.Windows.Forms.Padding(0)
        Me.fraRound1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRound1.Size = New System.Drawing.Size(297, 124)
        Me.fraRound1.TabIndex = 1
        Me.fraRound1.TabStop = False
        Me.fraRound1.Text = "切捨"
        '
        'cboGenbaRoundKind1
        '
        Me.cboGenbaRoundKind1.BackColor = System.Drawing.SystemColors.Window
        Me.cboGenbaRoundKind1.CausesValidation = False
        Me.cboGenbaRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboGenbaRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGenbaRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboGenbaRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboGenbaRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboGenbaRoundKind1.Location = New System.Drawing.Point(205, 62)
        Me.cboGenbaRoundKind1.Name = "cboGenbaRoundKind1"
        Me.cboGenbaRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboGenbaRoundKind1.Size = New System.Drawing.Size(89, 20)
        Me.cboGenbaRoundKind1.TabIndex = 5
        Me.cboGenbaRoundKind1.Visible = False
        '
        'cboKyotuRoundKind1
        '
        Me.cboKyotuRoundKind1.BackColor = System.Drawing.SystemColors.Window
        Me.cboKyotuRoundKind1.CausesValidation = False
        Me.cboKyotuRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboKyotuRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKyotuRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboKyotuRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboKyotuRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboKyotuRoundKind1.Location = New System.Drawing.Point(205, 39)
        Me.cboKyotuRoundKind1.Name = "cboKyotuRoundKind1"
        Me.cboKyotuRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboKyotuRoundKind1.Size = New System.Drawing.Size(89, 20)
        Me.cboKyotuRoundKind1.TabIndex = 3
        Me.cboKyotuRoundKind1.Visible = False
        '
        'cboTyokuRoundKind1
        '
        Me.cboTyokuRoundKind1.BackColor = System.Drawing.SystemColors.Window
        Me.cboTyokuRoundKind1.CausesValidation = False
        Me.cboTyokuRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTyokuRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTyokuRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTyokuRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTyokuRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTyokuRoundKind1.Location = New System.Drawing.Point(205, 16)
        Me.cboTyokuRoundKind1.Name = "cboTyokuRoundKind1"
        Me.cboTyokuRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTyokuRoundKind1.Size = New System.Drawing.Size(89, 20)
        Me.cboTyokuRoundKind1.TabIndex = 1
        Me.cboTyokuRoundKind1.Visible = False
        '
        'cboTotalRoundKind1
        '
        Me.cboTotalRoundKind1.BackColor = System.Drawing.SystemColors.Window
        Me.cboTotalRoundKind1.CausesValidation = False
        Me.cboTotalRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTotalRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTotalRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTotalRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTotalRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTotalRoundKind1.Location = New System.Drawing.Point(205, 85)
        Me.cboTotalRoundKind1.Name = "cboTotalRoundKind1"
        Me.cboTotalRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTotalRoundKind1.Size = New System.Drawing.Size(89, 20)
        Me.cboTotalRoundKind1.TabIndex = 7
        Me.cboTotalRoundKind1.Visible = False
        '
        'cboGenbaRoundPos1
        '
        Me.cboGenbaRoundPos1.BackColor = System.Drawing.SystemColors.Window
        Me.cboGenbaRoundPos1.CausesValidation = False
        Me.cboGenbaRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboGenbaRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGenbaRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboGenbaRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboGenbaRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboGenbaRoundPos1.Location = New System.Drawing.Point(112, 62)
        Me.cboGenbaRoundPos1.Name = "cboGenbaRoundPos1"
        Me.cboGenbaRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboGenbaRoundPos1.Size = New System.Drawing.Size(89, 20)
        Me.cboGenbaRoundPos1.TabIndex = 4
        Me.cboGenbaRoundPos1.Visible = False
        '
        'lblRoundGenba1
        '
        Me.lblRoundGenba1.AutoSize = True
        Me.lblRoundGenba1.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundGenba1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundGenba1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundGenba1.Location = New System.Drawing.Point(8, 64)
        Me.lblRoundGenba1.Name = "lblRoundGenba1"
        Me.lblRoundGenba1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundGenba1.Size = New System.Drawing.Size(65, 12)
        Me.lblRoundGenba1.TabIndex = 46
        Me.lblRoundGenba1.Text = "現場管理："
        Me.lblRoundGenba1.Visible = False
        '
        'cboKyotuRoundPos1
        '
        Me.cboKyotuRoundPos1.BackColor = System.Drawing.SystemColors.Window
        Me.cboKyotuRoundPos1.CausesValidation = False
        Me.cboKyotuRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboKyotuRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKyotuRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboKyotuRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboKyotuRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboKyotuRoundPos1.Location = New System.Drawing.Point(112, 39)
        Me.cboKyotuRoundPos1.Name = "cboKyotuRoundPos1"
        Me.cboKyotuRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboKyotuRoundPos1.Size = New System.Drawing.Size(89, 20)
        Me.cboKyotuRoundPos1.TabIndex = 2
        Me.cboKyotuRoundPos1.Visible = False
        '
        'lblRoundKyotu1
        '
        Me.lblRoundKyotu1.AutoSize = True
        Me.lblRoundKyotu1.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundKyotu1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundKyotu1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundKyotu1.Location = New System.Drawing.Point(8, 40)
        Me.lblRoundKyotu1.Name = "lblRoundKyotu1"
        Me.lblRoundKyotu1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundKyotu1.Size = New System.Drawing.Size(65, 12)
        Me.lblRoundKyotu1.TabIndex = 45
        Me.lblRoundKyotu1.Text = "共通仮設："
        Me.lblRoundKyotu1.Visible = False
        '
        'cboTyokuRoundPos1
        '
        Me.cboTyokuRoundPos1.BackColor = System.Drawing.SystemColors.Window
        Me.cboTyokuRoundPos1.CausesValidation = False
        Me.cboTyokuRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTyokuRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTyokuRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTyokuRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTyokuRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTyokuRoundPos1.Location = New System.Drawing.Point(112, 16)
        Me.cboTyokuRoundPos1.Name = "cboTyokuRoundPos1"
        Me.cboTyokuRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTyokuRoundPos1.Size = New System.Drawing.Size(89, 20)
        Me.cboTyokuRoundPos1.TabIndex = 0
        '
        'cboTotalRoundPos1
        '
        Me.cboTotalRoundPos1.BackColor = System.Drawing.SystemColors.Window
        Me.cboTotalRoundPos1.CausesValidation = False
        Me.cboTotalRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTotalRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTotalRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTotalRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboTotalRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboTotalRoundPos1.Location = New System.Drawing.Point(112, 85)
        Me.cboTotalRoundPos1.Name = "cboTotalRoundPos1"
        Me.cboTotalRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTotalRoundPos1.Size = New System.Drawing.Size(89, 20)
        Me.cboTotalRoundPos1.TabIndex = 6
        '
        'lblRoundTyoku1
        '
        Me.lblRoundTyoku1.AutoSize = True
        Me.lblRoundTyoku1.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundTyoku1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundTyoku1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundTyoku1.Location = New System.Drawing.Point(8, 16)
        Me.lblRoundTyoku1.Name = "lblRoundTyoku1"
        Me.lblRoundTyoku1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundTyoku1.Size = New System.Drawing.Size(41, 12)
        Me.lblRoundTyoku1.TabIndex = 34
        Me.lblRoundTyoku1.Text = "直工："
        '
        'lblRoundTotal1
        '
        Me.lblRoundTotal1.AutoSize = True
        Me.lblRoundTotal1.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundTotal1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundTotal1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundTotal1.Location = New System.Drawing.Point(8, 88)
        Me.lblRoundTotal1.Name = "lblRoundTotal1"
        Me.lblRoundTotal1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundTotal1.Size = New System.Drawing.Size(65, 12)
        Me.lblRoundTotal1.TabIndex = 33
        Me.lblRoundTotal1.Text = "工事価格："
        '
        'chkImageUp
        '
        Me.chkImageUp.AutoSize = True
        Me.chkImageUp.BackColor = System.Drawing.SystemColors.Control
        Me.chkImageUp.CausesValidation = False
        Me.chkImageUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkImageUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkImageUp.Location = New System.Drawing.Point(8, 456)
        Me.chkImageUp.Name = "chkImageUp"
        Me.chkImageUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkImageUp.Size = New System.Drawing.Size(132, 16)
        Me.chkImageUp.TabIndex = 19
        Me.chkImageUp.Text = "イメージアップ経費"
        Me.chkImageUp.UseVisualStyleBackColor = False
        Me.chkImageUp.Visible = False
        '
        'cboDaitoshi
        '
        Me.cboDaitoshi.BackColor = System.Drawing.SystemColors.Window
        Me.cboDaitoshi.CausesValidation = False
        Me.cboDaitoshi.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboDaitoshi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDaitoshi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDaitoshi.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cboDaitoshi.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
        Me.cboDaitoshi.Location = New System.Drawing.Point(43, 37)
        Me.cboDaitoshi.Name = "cboDaitoshi"
        Me.cboDaitoshi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboDaitoshi.Size = New System.Drawing.Size(77, 20)
        Me.cboDaitoshi.TabIndex = 8
        Me.cboDaitoshi.Visible = False
        '
        'formExpCalc
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(618, 530)
        Me.Controls.Add(Me.gridOther)
        Me.Controls.Add(Me.txtToolTip)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdRenewal)
        Me.Controls.Add(Me.chkExpDisp)
        Me.Controls.Add(Me.cmdHosei)
        Me.Controls.Add(Me.chkTax)
        Me.Controls.Add(Me.vsTab)
        Me.Controls.Add(Me.chkImageUp)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formExpCalc"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hlp.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        CType(Me.gridOther, System.ComponentModel.ISupportInitialize).EndInit()
        Me.vsTab.ResumeLayout(False)
        Me.fraMain0.ResumeLayout(False)
        Me.fraMain0.PerformLayout()
        Me.fraRitu0.ResumeLayout(False)
        CType(Me.gridRitu0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fra契約保障.ResumeLayout(False)
        CType(Me.grid契約保障, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraRound0.ResumeLayout(False)
        Me.fraRound0.PerformLayout()
        Me.fra工種区分.ResumeLayout(False)
        CType(Me.grid工種区分, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fra工事場所区分.ResumeLayout(False)
        CType(Me.grid工事場所区分, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fra前払金割合区分.ResumeLayout(False)
        CType(Me.grid前払金割合区分, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraMain1.ResumeLayout(False)
        Me.fraRitu1.ResumeLayout(False)
        CType(Me.gridRitu1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraRound1.ResumeLayout(False)
        Me.fraRound1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgExpMinPriceEdit
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
    Private WithEvents cboCompareAnswer As System.Windows.Forms.ComboBox
    Private WithEvents cboCompareFormula As System.Windows.Forms.ComboBox
    Private WithEvents gridInput As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents gridFormula As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents cboCompareIndex As System.Windows.Forms.ComboBox
    Private WithEvents txtSubName As System.Windows.Forms.TextBox
    Private WithEvents _lblPrice_32 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_31 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_30 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_29 As System.Windows.Forms.Label
    Private WithEvents _lbl_4 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_28 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_27 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_26 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_25 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_24 As System.Windows.Forms.Label
    Private WithEvents _lbl_3 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_23 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_22 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_21 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_20 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_19 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_17 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_16 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_15 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_14 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_13 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_12 As System.Windows.Forms.Label
    Private WithEvents _lbl_2 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_11 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_10 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_9 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_8 As System.Windows.Forms.Label
    Private WithEvents _lbl_1 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_7 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_6 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_5 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_4 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_3 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_2 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_1 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_0 As System.Windows.Forms.Label
    Private WithEvents _lbl_0 As System.Windows.Forms.Label
    Private WithEvents _lblCompareLabel_1 As System.Windows.Forms.Label
    Private WithEvents _lblCompareLabel_0 As System.Windows.Forms.Label
    Private WithEvents lblCompare As System.Windows.Forms.Label
    Private WithEvents lblInput As System.Windows.Forms.Label
    Private WithEvents lblFormula As System.Windows.Forms.Label
    Private WithEvents lblCompareIndex As System.Windows.Forms.Label
    Private WithEvents lblSubName As System.Windows.Forms.Label
    Private WithEvents _lblPrice_18 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_0 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_1 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_3 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_2 As System.Windows.Forms.Label
    Private WithEvents fraSub As System.Windows.Forms.GroupBox
    Private WithEvents cmdLower As System.Windows.Forms.Button
    Private WithEvents cmdUpper As System.Windows.Forms.Button
    Private WithEvents txtMainName As System.Windows.Forms.TextBox
    Private WithEvents cmdCopy As System.Windows.Forms.Button
    Private WithEvents cmdAdd As System.Windows.Forms.Button
    Private WithEvents cmdDel As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents gridList As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents lblList As System.Windows.Forms.Label
    Private WithEvents lblMainName As System.Windows.Forms.Label
    Private WithEvents lblLine0 As System.Windows.Forms.Label
    Private WithEvents lblLine1 As System.Windows.Forms.Label
    Private WithEvents hlp As System.Windows.Forms.HelpProvider
    Private WithEvents _lblPrice_33 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgExpMinPriceEdit))
        Me.fraSub = New System.Windows.Forms.GroupBox()
        Me.cboCompareAnswer = New System.Windows.Forms.ComboBox()
        Me.cboCompareFormula = New System.Windows.Forms.ComboBox()
        Me.gridInput = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridFormula = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cboCompareIndex = New System.Windows.Forms.ComboBox()
        Me.txtSubName = New System.Windows.Forms.TextBox()
        Me._lblPrice_32 = New System.Windows.Forms.Label()
        Me._lblPrice_31 = New System.Windows.Forms.Label()
        Me._lblPrice_30 = New System.Windows.Forms.Label()
        Me._lblPrice_29 = New System.Windows.Forms.Label()
        Me._lblPrice_28 = New System.Windows.Forms.Label()
        Me._lblPrice_27 = New System.Windows.Forms.Label()
        Me._lblPrice_26 = New System.Windows.Forms.Label()
        Me._lblPrice_25 = New System.Windows.Forms.Label()
        Me._lblPrice_24 = New System.Windows.Forms.Label()
        Me._lblPrice_23 = New System.Windows.Forms.Label()
        Me._lblPrice_22 = New System.Windows.Forms.Label()
        Me._lblPrice_21 = New System.Windows.Forms.Label()
        Me._lblPrice_20 = New System.Windows.Forms.Label()
        Me._lblPrice_19 = New System.Windows.Forms.Label()
        Me._lblPrice_17 = New System.Windows.Forms.Label()
        Me._lblPrice_16 = New System.Windows.Forms.Label()
        Me._lblPrice_15 = New System.Windows.Forms.Label()
        Me._lblPrice_14 = New System.Windows.Forms.Label()
        Me._lblPrice_13 = New System.Windows.Forms.Label()
        Me._lblPrice_12 = New System.Windows.Forms.Label()
        Me._lblPrice_11 = New System.Windows.Forms.Label()
        Me._lblPrice_10 = New System.Windows.Forms.Label()
        Me._lblPrice_9 = New System.Windows.Forms.Label()
        Me._lblPrice_8 = New System.Windows.Forms.Label()
        Me._lblPrice_7 = New System.Windows.Forms.Label()
        Me._lblPrice_6 = New System.Windows.Forms.Label()
        Me._lblPrice_5 = New System.Windows.Forms.Label()
        Me._lblPrice_4 = New System.Windows.Forms.Label()
        Me._lblPrice_3 = New System.Windows.Forms.Label()
        Me._lblPrice_2 = New System.Windows.Forms.Label()
        Me._lblPrice_1 = New System.Windows.Forms.Label()
        Me._lblPrice_0 = New System.Windows.Forms.Label()
        Me._lbl_0 = New System.Windows.Forms.Label()
        Me._lblCompareLabel_1 = New System.Windows.Forms.Label()
        Me._lblCompareLabel_0 = New System.Windows.Forms.Label()
        Me.lblCompare = New System.Windows.Forms.Label()
        Me.lblInput = New System.Windows.Forms.Label()
        Me.lblFormula = New System.Windows.Forms.Label()
        Me.lblCompareIndex = New System.Windows.Forms.Label()
        Me.lblSubName = New System.Windows.Forms.Label()
        Me._lblPrice_18 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_0 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_1 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_3 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_2 = New System.Windows.Forms.Label()
        Me._lbl_4 = New System.Windows.Forms.Label()
        Me._lbl_3 = New System.Windows.Forms.Label()
        Me._lbl_2 = New System.Windows.Forms.Label()
        Me._lbl_1 = New System.Windows.Forms.Label()
        Me.cmdLower = New System.Windows.Forms.Button()
        Me.cmdUpper = New System.Windows.Forms.Button()
        Me.txtMainName = New System.Windows.Forms.TextBox()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.gridList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblList = New System.Windows.Forms.Label()
        Me.lblMainName = New System.Windows.Forms.Label()
        Me.lblLine0 = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me._lblPrice_33 = New System.Windows.Forms.Label()
        Me.fraSub.SuspendLayout()
        CType(Me.gridInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraSub
        '
        Me.fraSub.BackColor = System.Drawing.SystemColors.Control
        Me.fraSub.Controls.Add(Me._lblPrice_33)
        Me.fraSub.Controls.Add(Me.cboCompareAnswer)
        Me.fraSub.Controls.Add(Me.cboCompareFormula)
        Me.fraSub.Controls.Add(Me.gridInput)
        Me.fraSub.Controls.Add(Me.gridFormula)
        Me.fraSub.Controls.Add(Me.cboCompareIndex)
        Me.fraSub.Controls.Add(Me.txtSubName)
        Me.fraSub.Controls.Add(Me._lblPrice_32)
        Me.fraSub.Controls.Add(Me._lblPrice_31)
        Me.fraSub.Controls.Add(Me._lblPrice_30)
        Me.fraSub.Controls.Add(Me._lblPrice_29)
        Me.fraSub.Controls.Add(Me._lblPrice_28)
        Me.fraSub.Controls.Add(Me._lblPrice_27)
        Me.fraSub.Controls.Add(Me._lblPrice_26)
        Me.fraSub.Controls.Add(Me._lblPrice_25)
        Me.fraSub.Controls.Add(Me._lblPrice_24)
        Me.fraSub.Controls.Add(Me._lblPrice_23)
        Me.fraSub.Controls.Add(Me._lblPrice_22)
        Me.fraSub.Controls.Add(Me._lblPrice_21)
        Me.fraSub.Controls.Add(Me._lblPrice_20)
        Me.fraSub.Controls.Add(Me._lblPrice_19)
        Me.fraSub.Controls.Add(Me._lblPrice_17)
        Me.fraSub.Controls.Add(Me._lblPrice_16)
        Me.fraSub.Controls.Add(Me._lblPrice_15)
        Me.fraSub.Controls.Add(Me._lblPrice_14)
        Me.fraSub.Controls.Add(Me._lblPrice_13)
        Me.fraSub.Controls.Add(Me._lblPrice_12)
        Me.fraSub.Controls.Add(Me._lblPrice_11)
        Me.fraSub.Controls.Add(Me._lblPrice_10)
        Me.fraSub.Controls.Add(Me._lblPrice_9)
        Me.fraSub.Controls.Add(Me._lblPrice_8)
        Me.fraSub.Controls.Add(Me._lblPrice_7)
        Me.fraSub.Controls.Add(Me._lblPrice_6)
        Me.fraSub.Controls.Add(Me._lblPrice_5)
        Me.fraSub.Controls.Add(Me._lblPrice_4)
        Me.fraSub.Controls.Add(Me._lblPrice_3)
        Me.fraSub.Controls.Add(Me._lblPrice_2)
        Me.fraSub.Controls.Add(Me._lblPrice_1)
        Me.fraSub.Controls.Add(Me._lblPrice_0)
        Me.fraSub.Controls.Add(Me._lbl_0)
        Me.fraSub.Controls.Add(Me._lblCompareLabel_1)
        Me.fraSub.Controls.Add(Me._lblCompareLabel_0)
        Me.fraSub.Controls.Add(Me.lblCompare)
        Me.fraSub.Controls.Add(Me.lblInput)
        Me.fraSub.Controls.Add(Me.lblFormula)
        Me.fraSub.Controls.Add(Me.lblCompareIndex)
        Me.fraSub.Controls.Add(Me.lblSubName)
        Me.fraSub.Controls.Add(Me._lblPrice_18)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_0)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_1)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_3)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_2)
        Me.fraSub.Controls.Add(Me._lbl_4)
        Me.fraSub.Controls.Add(Me._lbl_3)
        Me.fraSub.Controls.Add(Me._lbl_2)
        Me.fraSub.Controls.Add(Me._lbl_1)
        Me.fraSub.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSub.Location = New System.Drawing.Point(188, 54)
        Me.fraSub.Name = "fraSub"
        Me.fraSub.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSub.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSub.Size = New System.Drawing.Size(529, 419)
        Me.fraSub.TabIndex = 7
        Me.fraSub.TabStop = False
        Me.fraSub.Text = "基準詳細"
        '
        'cboCompareAnswer
        '
        Me.cboCompareAnswer.BackColor = System.Drawing.SystemColors.Window
        Me.cboCompareAnswer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCompareAnswer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCompareAnswer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCompareAnswer.Items.AddRange(New Object() {"× 失格", "△ 注意"})
        Me.cboCompareAnswer.Location = New System.Drawing.Point(359, 387)
        Me.cboCompareAnswer.Name = "cboCompareAnswer"
        Me.cboCompareAnswer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCompareAnswer.Size = New System.Drawing.Size(100, 20)
        Me.cboCompareAnswer.TabIndex = 13
        '
        'cboCompareFormula
        '
        Me.cboCompareFormula.BackColor = System.Drawing.SystemColors.Window
        Me.cboCompareFormula.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCompareFormula.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCompareFormula.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCompareFormula.Items.AddRange(New Object() {">=", ">", "<=", "<"})
        Me.cboCompareFormula.Location = New System.Drawing.Point(157, 387)
        Me.cboCompareFormula.Name = "cboCompareFormula"
        Me.cboCompareFormula.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCompareFormula.Size = New System.Drawing.Size(54, 20)
        Me.cboCompareFormula.TabIndex = 12
        '
        'gridInput
        '
        Me.gridInput.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridInput.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridInput.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridInput.AutoResize = True
        Me.gridInput.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.gridInput.ColumnInfo = "4,1,0,0,0,90,Columns:"
        Me.gridInput.ExtendLastCol = True
        Me.gridInput.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.gridInput.Location = New System.Drawing.Point(78, 284)
        Me.gridInput.Name = "gridInput"
        Me.gridInput.Rows.Count = 4
        Me.gridInput.Rows.DefaultSize = 18
        Me.gridInput.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridInput.Size = New System.Drawing.Size(435, 65)
        Me.gridInput.StyleInfo = resources.GetString("gridInput.StyleInfo")
        Me.gridInput.TabIndex = 10
        Me.gridInput.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'gridFormula
        '
        Me.gridFormula.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridFormula.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridFormula.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridFormula.AutoResize = True
        Me.gridFormula.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.gridFormula.ColumnInfo = "1,0,0,0,0,90,Columns:"
        Me.gridFormula.ExtendLastCol = True
        Me.gridFormula.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.gridFormula.Location = New System.Drawing.Point(78, 53)
        Me.gridFormula.Name = "gridFormula"
        Me.gridFormula.Rows.DefaultSize = 18
        Me.gridFormula.Rows.Fixed = 0
        Me.gridFormula.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridFormula.Size = New System.Drawing.Size(435, 105)
        Me.gridFormula.StyleInfo = resources.GetString("gridFormula.StyleInfo")
        Me.gridFormula.TabIndex = 9
        Me.gridFormula.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'cboCompareIndex
        '
        Me.cboCompareIndex.BackColor = System.Drawing.SystemColors.Window
        Me.cboCompareIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCompareIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCompareIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCompareIndex.Location = New System.Drawing.Point(78, 360)
        Me.cboCompareIndex.Name = "cboCompareIndex"
        Me.cboCompareIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCompareIndex.Size = New System.Drawing.Size(235, 20)
        Me.cboCompareIndex.TabIndex = 11
        '
        'txtSubName
        '
        Me.txtSubName.AcceptsReturn = True
        Me.txtSubName.BackColor = System.Drawing.SystemColors.Window
        Me.txtSubName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSubName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSubName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtSubName.Location = New System.Drawing.Point(78, 24)
        Me.txtSubName.MaxLength = 0
        Me.txtSubName.Name = "txtSubName"
        Me.txtSubName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSubName.Size = New System.Drawing.Size(435, 19)
        Me.txtSubName.TabIndex = 8
        '
        '_lblPrice_32
        '
        Me._lblPrice_32.AutoSize = True
        Me._lblPrice_32.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_32.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_32.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_32.Location = New System.Drawing.Point(315, 261)
        Me._lblPrice_32.Name = "_lblPrice_32"
        Me._lblPrice_32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_32.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_32.TabIndex = 66
        Me._lblPrice_32.Text = "入力2"
        '
        '_lblPrice_31
        '
        Me._lblPrice_31.AutoSize = True
        Me._lblPrice_31.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_31.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_31.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_31.Location = New System.Drawing.Point(276, 261)
        Me._lblPrice_31.Name = "_lblPrice_31"
        Me._lblPrice_31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_31.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_31.TabIndex = 65
        Me._lblPrice_31.Text = "入力1"
        '
        '_lblPrice_30
        '
        Me._lblPrice_30.AutoSize = True
        Me._lblPrice_30.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_30.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_30.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_30.Location = New System.Drawing.Point(354, 261)
        Me._lblPrice_30.Name = "_lblPrice_30"
        Me._lblPrice_30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_30.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_30.TabIndex = 64
        Me._lblPrice_30.Text = "入力3"
        '
        '_lblPrice_29
        '
        Me._lblPrice_29.AutoSize = True
        Me._lblPrice_29.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_29.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_29.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_29.Location = New System.Drawing.Point(242, 261)
        Me._lblPrice_29.Name = "_lblPrice_29"
        Me._lblPrice_29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_29.Size = New System.Drawing.Size(29, 12)
        Me._lblPrice_29.TabIndex = 59
        Me._lblPrice_29.Text = "答え"
        '
        '_lblPrice_28
        '
        Me._lblPrice_28.AutoSize = True
        Me._lblPrice_28.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_28.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_28.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_28.Location = New System.Drawing.Point(175, 261)
        Me._lblPrice_28.Name = "_lblPrice_28"
        Me._lblPrice_28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_28.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_28.TabIndex = 57
        Me._lblPrice_28.Text = "X"
        '
        '_lblPrice_27
        '
        Me._lblPrice_27.AutoSize = True
        Me._lblPrice_27.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_27.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_27.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_27.Location = New System.Drawing.Point(197, 261)
        Me._lblPrice_27.Name = "_lblPrice_27"
        Me._lblPrice_27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_27.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_27.TabIndex = 56
        Me._lblPrice_27.Text = "Y"
        '
        '_lblPrice_26
        '
        Me._lblPrice_26.AutoSize = True
        Me._lblPrice_26.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_26.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_26.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_26.Location = New System.Drawing.Point(220, 261)
        Me._lblPrice_26.Name = "_lblPrice_26"
        Me._lblPrice_26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_26.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_26.TabIndex = 55
        Me._lblPrice_26.Text = "Z"
        '
        '_lblPrice_25
        '
        Me._lblPrice_25.AutoSize = True
        Me._lblPrice_25.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_25.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_25.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_25.Location = New System.Drawing.Point(390, 242)
        Me._lblPrice_25.Name = "_lblPrice_25"
        Me._lblPrice_25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_25.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_25.TabIndex = 54
        Me._lblPrice_25.Text = ","
        '
        '_lblPrice_24
        '
        Me._lblPrice_24.AutoSize = True
        Me._lblPrice_24.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_24.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_24.Location = New System.Drawing.Point(367, 242)
        Me._lblPrice_24.Name = "_lblPrice_24"
        Me._lblPrice_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_24.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_24.TabIndex = 53
        Me._lblPrice_24.Text = "IF"
        '
        '_lblPrice_23
        '
        Me._lblPrice_23.AutoSize = True
        Me._lblPrice_23.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_23.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_23.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_23.Location = New System.Drawing.Point(175, 242)
        Me._lblPrice_23.Name = "_lblPrice_23"
        Me._lblPrice_23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_23.Size = New System.Drawing.Size(23, 12)
        Me._lblPrice_23.TabIndex = 51
        Me._lblPrice_23.Text = "INT"
        '
        '_lblPrice_22
        '
        Me._lblPrice_22.AutoSize = True
        Me._lblPrice_22.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_22.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_22.Location = New System.Drawing.Point(205, 242)
        Me._lblPrice_22.Name = "_lblPrice_22"
        Me._lblPrice_22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_22.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_22.TabIndex = 50
        Me._lblPrice_22.Text = "ROUND"
        '
        '_lblPrice_21
        '
        Me._lblPrice_21.AutoSize = True
        Me._lblPrice_21.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_21.Location = New System.Drawing.Point(247, 242)
        Me._lblPrice_21.Name = "_lblPrice_21"
        Me._lblPrice_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_21.Size = New System.Drawing.Size(59, 12)
        Me._lblPrice_21.TabIndex = 49
        Me._lblPrice_21.Text = "ROUNDDOWN"
        '
        '_lblPrice_20
        '
        Me._lblPrice_20.AutoSize = True
        Me._lblPrice_20.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_20.Location = New System.Drawing.Point(313, 242)
        Me._lblPrice_20.Name = "_lblPrice_20"
        Me._lblPrice_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_20.Size = New System.Drawing.Size(47, 12)
        Me._lblPrice_20.TabIndex = 48
        Me._lblPrice_20.Text = "ROUNDUP"
        '
        '_lblPrice_19
        '
        Me._lblPrice_19.AutoSize = True
        Me._lblPrice_19.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_19.Location = New System.Drawing.Point(354, 222)
        Me._lblPrice_19.Name = "_lblPrice_19"
        Me._lblPrice_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_19.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_19.TabIndex = 47
        Me._lblPrice_19.Text = ">="
        '
        '_lblPrice_17
        '
        Me._lblPrice_17.AutoSize = True
        Me._lblPrice_17.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_17.Location = New System.Drawing.Point(399, 222)
        Me._lblPrice_17.Name = "_lblPrice_17"
        Me._lblPrice_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_17.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_17.TabIndex = 45
        Me._lblPrice_17.Text = "<="
        '
        '_lblPrice_16
        '
        Me._lblPrice_16.AutoSize = True
        Me._lblPrice_16.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_16.Location = New System.Drawing.Point(421, 222)
        Me._lblPrice_16.Name = "_lblPrice_16"
        Me._lblPrice_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_16.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_16.TabIndex = 44
        Me._lblPrice_16.Text = "＜"
        '
        '_lblPrice_15
        '
        Me._lblPrice_15.AutoSize = True
        Me._lblPrice_15.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_15.Location = New System.Drawing.Point(265, 222)
        Me._lblPrice_15.Name = "_lblPrice_15"
        Me._lblPrice_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_15.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_15.TabIndex = 43
        Me._lblPrice_15.Text = "（"
        '
        '_lblPrice_14
        '
        Me._lblPrice_14.AutoSize = True
        Me._lblPrice_14.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_14.Location = New System.Drawing.Point(287, 222)
        Me._lblPrice_14.Name = "_lblPrice_14"
        Me._lblPrice_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_14.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_14.TabIndex = 42
        Me._lblPrice_14.Text = "）"
        '
        '_lblPrice_13
        '
        Me._lblPrice_13.AutoSize = True
        Me._lblPrice_13.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_13.Location = New System.Drawing.Point(309, 222)
        Me._lblPrice_13.Name = "_lblPrice_13"
        Me._lblPrice_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_13.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_13.TabIndex = 41
        Me._lblPrice_13.Text = "＾"
        '
        '_lblPrice_12
        '
        Me._lblPrice_12.AutoSize = True
        Me._lblPrice_12.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_12.Location = New System.Drawing.Point(332, 222)
        Me._lblPrice_12.Name = "_lblPrice_12"
        Me._lblPrice_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_12.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_12.TabIndex = 40
        Me._lblPrice_12.Text = "＝"
        '
        '_lblPrice_11
        '
        Me._lblPrice_11.AutoSize = True
        Me._lblPrice_11.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_11.Location = New System.Drawing.Point(175, 222)
        Me._lblPrice_11.Name = "_lblPrice_11"
        Me._lblPrice_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_11.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_11.TabIndex = 38
        Me._lblPrice_11.Text = "＋"
        '
        '_lblPrice_10
        '
        Me._lblPrice_10.AutoSize = True
        Me._lblPrice_10.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_10.Location = New System.Drawing.Point(198, 222)
        Me._lblPrice_10.Name = "_lblPrice_10"
        Me._lblPrice_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_10.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_10.TabIndex = 37
        Me._lblPrice_10.Text = "－"
        '
        '_lblPrice_9
        '
        Me._lblPrice_9.AutoSize = True
        Me._lblPrice_9.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_9.Location = New System.Drawing.Point(220, 222)
        Me._lblPrice_9.Name = "_lblPrice_9"
        Me._lblPrice_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_9.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_9.TabIndex = 36
        Me._lblPrice_9.Text = "×"
        '
        '_lblPrice_8
        '
        Me._lblPrice_8.AutoSize = True
        Me._lblPrice_8.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_8.Location = New System.Drawing.Point(242, 222)
        Me._lblPrice_8.Name = "_lblPrice_8"
        Me._lblPrice_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_8.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_8.TabIndex = 35
        Me._lblPrice_8.Text = "÷"
        '
        '_lblPrice_7
        '
        Me._lblPrice_7.AutoSize = True
        Me._lblPrice_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_7.Location = New System.Drawing.Point(422, 201)
        Me._lblPrice_7.Name = "_lblPrice_7"
        Me._lblPrice_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_7.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_7.TabIndex = 33
        Me._lblPrice_7.Text = "工事費計"
        '
        '_lblPrice_6
        '
        Me._lblPrice_6.AutoSize = True
        Me._lblPrice_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_6.Location = New System.Drawing.Point(360, 201)
        Me._lblPrice_6.Name = "_lblPrice_6"
        Me._lblPrice_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_6.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_6.TabIndex = 32
        Me._lblPrice_6.Text = "工事価格"
        '
        '_lblPrice_5
        '
        Me._lblPrice_5.AutoSize = True
        Me._lblPrice_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_5.Location = New System.Drawing.Point(262, 201)
        Me._lblPrice_5.Name = "_lblPrice_5"
        Me._lblPrice_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_5.Size = New System.Drawing.Size(89, 12)
        Me._lblPrice_5.TabIndex = 31
        Me._lblPrice_5.Text = "一般管理費等計"
        '
        '_lblPrice_4
        '
        Me._lblPrice_4.AutoSize = True
        Me._lblPrice_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_4.Location = New System.Drawing.Point(175, 201)
        Me._lblPrice_4.Name = "_lblPrice_4"
        Me._lblPrice_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_4.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_4.TabIndex = 30
        Me._lblPrice_4.Text = "工事原価"
        '
        '_lblPrice_3
        '
        Me._lblPrice_3.AutoSize = True
        Me._lblPrice_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_3.Location = New System.Drawing.Point(422, 182)
        Me._lblPrice_3.Name = "_lblPrice_3"
        Me._lblPrice_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_3.Size = New System.Drawing.Size(77, 12)
        Me._lblPrice_3.TabIndex = 29
        Me._lblPrice_3.Text = "現場管理費計"
        '
        '_lblPrice_2
        '
        Me._lblPrice_2.AutoSize = True
        Me._lblPrice_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_2.Location = New System.Drawing.Point(360, 182)
        Me._lblPrice_2.Name = "_lblPrice_2"
        Me._lblPrice_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_2.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_2.TabIndex = 28
        Me._lblPrice_2.Text = "純工事費"
        '
        '_lblPrice_1
        '
        Me._lblPrice_1.AutoSize = True
        Me._lblPrice_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_1.Location = New System.Drawing.Point(262, 182)
        Me._lblPrice_1.Name = "_lblPrice_1"
        Me._lblPrice_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_1.Size = New System.Drawing.Size(65, 12)
        Me._lblPrice_1.TabIndex = 27
        Me._lblPrice_1.Text = "共通仮設費"
        '
        '_lblPrice_0
        '
        Me._lblPrice_0.AutoSize = True
        Me._lblPrice_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_0.Location = New System.Drawing.Point(175, 182)
        Me._lblPrice_0.Name = "_lblPrice_0"
        Me._lblPrice_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_0.Size = New System.Drawing.Size(77, 12)
        Me._lblPrice_0.TabIndex = 26
        Me._lblPrice_0.Text = "直接工事費計"
        '
        '_lbl_0
        '
        Me._lbl_0.AutoSize = True
        Me._lbl_0.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_0.Location = New System.Drawing.Point(76, 164)
        Me._lbl_0.Name = "_lbl_0"
        Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_0.Size = New System.Drawing.Size(437, 12)
        Me._lbl_0.TabIndex = 25
        Me._lbl_0.Text = "算式で使用できる文字：（文字をクリックすることで計算式に入力できます。）"
        '
        '_lblCompareLabel_1
        '
        Me._lblCompareLabel_1.AutoSize = True
        Me._lblCompareLabel_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblCompareLabel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCompareLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCompareLabel_1.Location = New System.Drawing.Point(216, 391)
        Me._lblCompareLabel_1.Name = "_lblCompareLabel_1"
        Me._lblCompareLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCompareLabel_1.Size = New System.Drawing.Size(143, 12)
        Me._lblCompareLabel_1.TabIndex = 24
        Me._lblCompareLabel_1.Text = "計算した基準価格 ならば"
        '
        '_lblCompareLabel_0
        '
        Me._lblCompareLabel_0.AutoSize = True
        Me._lblCompareLabel_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblCompareLabel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCompareLabel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCompareLabel_0.Location = New System.Drawing.Point(78, 391)
        Me._lblCompareLabel_0.Name = "_lblCompareLabel_0"
        Me._lblCompareLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCompareLabel_0.Size = New System.Drawing.Size(77, 12)
        Me._lblCompareLabel_0.TabIndex = 23
        Me._lblCompareLabel_0.Text = "見積書の価格"
        '
        'lblCompare
        '
        Me.lblCompare.AutoSize = True
        Me.lblCompare.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompare.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompare.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompare.Location = New System.Drawing.Point(17, 391)
        Me.lblCompare.Name = "lblCompare"
        Me.lblCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompare.Size = New System.Drawing.Size(65, 12)
        Me.lblCompare.TabIndex = 22
        Me.lblCompare.Text = "比較方法："
        '
        'lblInput
        '
        Me.lblInput.AutoSize = True
        Me.lblInput.BackColor = System.Drawing.SystemColors.Control
        Me.lblInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInput.Location = New System.Drawing.Point(17, 286)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInput.Size = New System.Drawing.Size(53, 12)
        Me.lblInput.TabIndex = 21
        Me.lblInput.Text = "入力値："
        '
        'lblFormula
        '
        Me.lblFormula.AutoSize = True
        Me.lblFormula.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormula.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFormula.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormula.Location = New System.Drawing.Point(17, 56)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFormula.Size = New System.Drawing.Size(53, 12)
        Me.lblFormula.TabIndex = 20
        Me.lblFormula.Text = "計算式："
        '
        'lblCompareIndex
        '
        Me.lblCompareIndex.AutoSize = True
        Me.lblCompareIndex.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompareIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompareIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompareIndex.Location = New System.Drawing.Point(17, 364)
        Me.lblCompareIndex.Name = "lblCompareIndex"
        Me.lblCompareIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompareIndex.Size = New System.Drawing.Size(65, 12)
        Me.lblCompareIndex.TabIndex = 19
        Me.lblCompareIndex.Text = "対象項目："
        '
        'lblSubName
        '
        Me.lblSubName.AutoSize = True
        Me.lblSubName.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubName.Location = New System.Drawing.Point(17, 28)
        Me.lblSubName.Name = "lblSubName"
        Me.lblSubName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubName.Size = New System.Drawing.Size(53, 12)
        Me.lblSubName.TabIndex = 18
        Me.lblSubName.Text = "基準名："
        '
        '_lblPrice_18
        '
        Me._lblPrice_18.AutoSize = True
        Me._lblPrice_18.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_18.Location = New System.Drawing.Point(376, 222)
        Me._lblPrice_18.Name = "_lblPrice_18"
        Me._lblPrice_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_18.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_18.TabIndex = 46
        Me._lblPrice_18.Text = "＞"
        '
        '_lblFormulaBack_0
        '
        Me._lblFormulaBack_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_0.Location = New System.Drawing.Point(169, 178)
        Me._lblFormulaBack_0.Name = "_lblFormulaBack_0"
        Me._lblFormulaBack_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_0.Size = New System.Drawing.Size(344, 38)
        Me._lblFormulaBack_0.TabIndex = 60
        '
        '_lblFormulaBack_1
        '
        Me._lblFormulaBack_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_1.Location = New System.Drawing.Point(169, 217)
        Me._lblFormulaBack_1.Name = "_lblFormulaBack_1"
        Me._lblFormulaBack_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_1.Size = New System.Drawing.Size(344, 19)
        Me._lblFormulaBack_1.TabIndex = 61
        '
        '_lblFormulaBack_3
        '
        Me._lblFormulaBack_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_3.Location = New System.Drawing.Point(169, 258)
        Me._lblFormulaBack_3.Name = "_lblFormulaBack_3"
        Me._lblFormulaBack_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_3.Size = New System.Drawing.Size(344, 19)
        Me._lblFormulaBack_3.TabIndex = 63
        '
        '_lblFormulaBack_2
        '
        Me._lblFormulaBack_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_2.Location = New System.Drawing.Point(169, 238)
        Me._lblFormulaBack_2.Name = "_lblFormulaBack_2"
        Me._lblFormulaBack_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_2.Size = New System.Drawing.Size(344, 19)
        Me._lblFormulaBack_2.TabIndex = 62
        '
        '_lbl_4
        '
        Me._lbl_4.AutoSize = True
        Me._lbl_4.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_4.Location = New System.Drawing.Point(76, 261)
        Me._lbl_4.Name = "_lbl_4"
        Me._lbl_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_4.Size = New System.Drawing.Size(77, 12)
        Me._lbl_4.TabIndex = 58
        Me._lbl_4.Text = "＜変数など＞"
        '
        '_lbl_3
        '
        Me._lbl_3.AutoSize = True
        Me._lbl_3.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_3.Location = New System.Drawing.Point(76, 242)
        Me._lbl_3.Name = "_lbl_3"
        Me._lbl_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_3.Size = New System.Drawing.Size(77, 12)
        Me._lbl_3.TabIndex = 52
        Me._lbl_3.Text = "＜関数など＞"
        '
        '_lbl_2
        '
        Me._lbl_2.AutoSize = True
        Me._lbl_2.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_2.Location = New System.Drawing.Point(76, 220)
        Me._lbl_2.Name = "_lbl_2"
        Me._lbl_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_2.Size = New System.Drawing.Size(89, 12)
        Me._lbl_2.TabIndex = 39
        Me._lbl_2.Text = "＜演算子など＞"
        '
        '_lbl_1
        '
        Me._lbl_1.AutoSize = True
        Me._lbl_1.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_1.Location = New System.Drawing.Point(76, 182)
        Me._lbl_1.Name = "_lbl_1"
        Me._lbl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_1.Size = New System.Drawing.Size(89, 12)
        Me._lbl_1.TabIndex = 34
        Me._lbl_1.Text = "＜価格取得用＞"
        '
        'cmdLower
        '
        Me.cmdLower.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLower.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLower.Location = New System.Drawing.Point(92, 448)
        Me.cmdLower.Name = "cmdLower"
        Me.cmdLower.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLower.Size = New System.Drawing.Size(84, 25)
        Me.cmdLower.TabIndex = 6
        Me.cmdLower.Text = "並替 下に"
        Me.cmdLower.UseVisualStyleBackColor = False
        '
        'cmdUpper
        '
        Me.cmdUpper.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpper.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpper.Location = New System.Drawing.Point(8, 448)
        Me.cmdUpper.Name = "cmdUpper"
        Me.cmdUpper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUpper.Size = New System.Drawing.Size(84, 25)
        Me.cmdUpper.TabIndex = 5
        Me.cmdUpper.Text = "並替 上に"
        Me.cmdUpper.UseVisualStyleBackColor = False
        '
        'txtMainName
        '
        Me.txtMainName.AcceptsReturn = True
        Me.txtMainName.BackColor = System.Drawing.SystemColors.Window
        Me.txtMainName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMainName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMainName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtMainName.Location = New System.Drawing.Point(57, 10)
        Me.txtMainName.MaxLength = 0
        Me.txtMainName.Name = "txtMainName"
        Me.txtMainName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMainName.Size = New System.Drawing.Size(660, 19)
        Me.txtMainName.TabIndex = 0
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Location = New System.Drawing.Point(65, 421)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.Size = New System.Drawing.Size(55, 25)
        Me.cmdCopy.TabIndex = 3
        Me.cmdCopy.Text = "コピー"
        Me.cmdCopy.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(8, 421)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(55, 25)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "追加"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdDel
        '
        Me.cmdDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDel.Location = New System.Drawing.Point(121, 421)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDel.Size = New System.Drawing.Size(55, 25)
        Me.cmdDel.TabIndex = 4
        Me.cmdDel.Text = "削除"
        Me.cmdDel.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(623, 482)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(94, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(524, 483)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(94, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "保存"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'gridList
        '
        Me.gridList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridList.AllowEditing = False
        Me.gridList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridList.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.gridList.ExtendLastCol = True
        Me.gridList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridList.Location = New System.Drawing.Point(8, 73)
        Me.gridList.Name = "gridList"
        Me.gridList.Rows.Count = 2
        Me.gridList.Rows.DefaultSize = 18
        Me.gridList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridList.Size = New System.Drawing.Size(170, 345)
        Me.gridList.StyleInfo = resources.GetString("gridList.StyleInfo")
        Me.gridList.TabIndex = 1
        Me.gridList.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'lblList
        '
        Me.lblList.AutoSize = True
        Me.lblList.BackColor = System.Drawing.SystemColors.Control
        Me.lblList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblList.Location = New System.Drawing.Point(8, 54)
        Me.lblList.Name = "lblList"
        Me.lblList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblList.Size = New System.Drawing.Size(65, 12)
        Me.lblList.TabIndex = 17
        Me.lblList.Text = "基準一覧："
        '
        'lblMainName
        '
        Me.lblMainName.AutoSize = True
        Me.lblMainName.BackColor = System.Drawing.SystemColors.Control
        Me.lblMainName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMainName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMainName.Location = New System.Drawing.Point(8, 14)
        Me.lblMainName.Name = "lblMainName"
        Me.lblMainName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMainName.Size = New System.Drawing.Size(41, 12)
        Me.lblMainName.TabIndex = 16
        Me.lblMainName.Text = "名称："
        '
        'lblLine0
        '
        Me.lblLine0.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblLine0.Location = New System.Drawing.Point(5, 41)
        Me.lblLine0.Name = "lblLine0"
        Me.lblLine0.Size = New System.Drawing.Size(717, 1)
        Me.lblLine0.TabIndex = 23
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.SystemColors.Window
        Me.lblLine1.Location = New System.Drawing.Point(5, 43)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(717, 1)
        Me.lblLine1.TabIndex = 24
        '
        '_lblPrice_33
        '
        Me._lblPrice_33.AutoSize = True
        Me._lblPrice_33.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_33.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_33.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_33.Location = New System.Drawing.Point(395, 261)
        Me._lblPrice_33.Name = "_lblPrice_33"
        Me._lblPrice_33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_33.Size = New System.Drawing.Size(65, 12)
        Me._lblPrice_33.TabIndex = 68
        Me._lblPrice_33.Text = "消費税係数"
        '
        'DlgExpMinPriceEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(727, 517)
        Me.Controls.Add(Me.lblLine1)
        Me.Controls.Add(Me.lblLine0)
        Me.Controls.Add(Me.fraSub)
        Me.Controls.Add(Me.cmdLower)
        Me.Controls.Add(Me.cmdUpper)
        Me.Controls.Add(Me.txtMainName)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gridList)
        Me.Controls.Add(Me.lblList)
        Me.Controls.Add(Me.lblMainName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgExpMinPriceEdit"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hlp.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "基準価格算出データの編集"
        Me.fraSub.ResumeLayout(False)
        Me.fraSub.PerformLayout()
        CType(Me.gridInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridFormula, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class

' Builds the option form's controls at run time from the nine entries of mudObjects, with sizes
' taken from the rows of dtSpe. MakeObject first measures text to size the label and control
' columns, then walks the entries in order, stacking each control down the form. It uses the
' MakeObject* factory functions to create and wire each control. It finally places OK and Cancel
' below the last control, then sizes and centres the form. Every factory gives its control a name
' from the shared counter mlObjectIndex and then increments it, so names differ between controls.
Imports C1.Win.C1FlexGrid

Partial Public Class formPackageSpe
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Entries are laid out top to bottom in index order 0 to 8, with a running vertical cursor.
    ''' Because errors are resumed, a failing step is skipped and layout continues with whatever
    ''' values were already set.
    ''' </summary>
    Private Sub MakeObject()
        On Error Resume Next


        Dim lLeftLabel As Integer
        Dim lLeftCombo As Integer
        Dim lSpaceHorizontal As Integer
        ' Minimum widths: labels are never narrower than 100 and the control column never narrower
        ' than 200, even if all measured texts are shorter.
        Dim lWidthLabel As Integer = 100
        Dim lWidthCombo As Integer = 200
        ' Starts at 0, so help text only widens the form if some header cell for a help entry has
        ' text.
        Dim lWidthLabelHelp As Integer = 0
        Dim lFormWidth As Integer
        Dim lHeightControl As Integer
        Dim lPointControl As Integer

        Dim lRow As Integer
        Dim dOrder As Decimal

        Dim lObj As Integer
        Dim lWidthObj As Integer

        Dim objLabel As System.Windows.Forms.Label
        Dim objCbo As System.Windows.Forms.ComboBox
        Dim objOpt As userOptionBox
        Dim objChk As System.Windows.Forms.CheckBox
        Dim objGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim objLblCri As System.Windows.Forms.Label
        Dim objGrid2 As C1.Win.C1FlexGrid.C1FlexGrid
        Dim objLblHelp As System.Windows.Forms.Label
        Dim objTxt As System.Windows.Forms.TextBox
        Dim objLblUnit As System.Windows.Forms.Label
        Dim objLblFlat As System.Windows.Forms.Label
        Dim objLblUnitLabel As System.Windows.Forms.Label
        Dim objLblFlat2 As System.Windows.Forms.Label

        'LABELの幅を計算
        Using objLblMeasure As System.Windows.Forms.Label = MakeObjectLabel("", 0, 0, 10)
            ' The measuring label goes through MakeObjectLabel, so it is parented to the form and
            ' uses up one mlObjectIndex value before it is disposed.
            With objLblMeasure
                '自動サイズを有効に
                .AutoSize = True

                'ループで最大幅を特定
                For lRow = 0 To dtSpe.Rows.Count - 1
                    ' Only rows with DataOrder 1 (header) or above 100 (body) are measured; a null
                    ' order becomes 0, and rows with 0 or 2 to 100 are ignored.
                    dOrder = ThatsNullNum(dtSpe.Rows(lRow)("DataOrder"), 0)

                    If dOrder = 1 Then
                        'ヘッダーの場合


                        '各フィールドにアクセスしてヘッダー項目を設定
                        For lObj = 0 To 8
                            ' Columns J1 to J9 match entries 0 to 8. Header text for help entries
                            ' goes to a separate maximum, because that text spans the whole form
                            ' and not just the label column.
                            If mudObjects(lObj).eKind <> menumObjectKind.eLabelHelp Then
                                .Text = ThatsNull(dtSpe.Rows(lRow)("J" & (lObj + 1)))
                                If .Width > lWidthLabel Then
                                    lWidthLabel = .Width
                                End If
                            Else
                                .Text = ThatsNull(dtSpe.Rows(lRow)("J" & (lObj + 1)))
                                If .Width > lWidthLabelHelp Then
                                    lWidthLabelHelp = .Width
                                End If
                            End If
                        Next lObj

                    ElseIf dOrder > 100 Then
                        'ヘッダーより下段の場合


                        '各フィールドにアクセスしてヘッダー項目を設定
                        For lObj = 0 To 8

                            ' Body text sets the control column width. Help entries and eCriGrid2
                            ' entries are excluded, since those are not drawn in the control
                            ' column at measured width.
                            If mudObjects(lObj).eKind <> menumObjectKind.eLabelHelp AndAlso mudObjects(lObj).eKind <> menumObjectKind.eCriGrid2 Then
                                '判定枠を除く

                                .Text = ThatsNull(dtSpe.Rows(lRow)("J" & (lObj + 1)))
                                If .Width > lWidthCombo Then
                                    lWidthCombo = .Width
                                End If
                            End If

                        Next lObj

                    End If

                Next lRow

                ' Autosize has already updated Width after each Text assignment, so the maxima are
                ' final when the label is released.
                .Dispose()
            End With
        End Using

        ' Room is added for a drop-down or list scroll bar plus padding. For example, with a
        ' 17-pixel scroll bar, a widest body text of 180 stays at 200 and becomes 227.
        lWidthCombo += SystemInformation.VerticalScrollBarWidth + 10

        ' Layout grid: labels start at x=8, controls start 8 pixels right of the label column.
        ' With lWidthLabel 100, lLeftCombo is 116 and lFormWidth is 116+227=343.
        lLeftLabel = 8
        'ComboかOptionの左位置
        lLeftCombo = 8 + lWidthLabel + 8
        ' Vertical cursor for the next row; each case below moves it down by its control's height
        ' plus the 10-pixel gap.
        lPointControl = 8

        'フォームの幅を計算
        lFormWidth = lLeftCombo + lWidthCombo
        lHeightControl = 0
        lSpaceHorizontal = 10

        ' A long help text can make the form wider than the label and control columns together.
        If lLeftLabel + lWidthLabelHelp > lFormWidth Then
            lFormWidth = lLeftLabel + lWidthLabelHelp
        End If

        '各要素の生成
        For lObj = 0 To 8

            ' A cWidth of 0 means "use the measured column width"; any other value overrides it
            ' for this entry only.
            If mudObjects(lObj).cWidth = 0 Then
                lWidthObj = lWidthCombo
            Else
                lWidthObj = CInt(mudObjects(lObj).cWidth)
            End If

            ' Each case stores its main control in objSelf and its caption in objLabel. Kinds not
            ' listed create nothing, and the cursor does not move for them.
            Select Case mudObjects(lObj).eKind

                Case menumObjectKind.eComboBox
                    'コンボボックス
                    objLabel = MakeObjectLabel(mudObjects(lObj).sLabelText, lLeftLabel, lPointControl + 4, 0)
                    mudObjects(lObj).objLabel = objLabel

                    objCbo = MakeObjectComboBox(lLeftCombo, lPointControl, lWidthObj)
                    mudObjects(lObj).objSelf = objCbo

                    ' Captions sit 4 pixels below the control top so their text lines up with the
                    ' control's text.
                    lPointControl += objCbo.Height + lSpaceHorizontal

                Case menumObjectKind.eOptionButton
                    'オプションボタン
                    objLabel = MakeObjectLabel(mudObjects(lObj).sLabelText, lLeftLabel, lPointControl + 4, 0)
                    mudObjects(lObj).objLabel = objLabel

                    objOpt = MakeObjectOptionBox(lLeftCombo, lPointControl, lWidthObj)
                    mudObjects(lObj).objSelf = objOpt

                    lPointControl += objOpt.Height + lSpaceHorizontal

                Case menumObjectKind.eCriGrid
                    '抽出条件判定枠

                    'ラベル
                    objLblCri = MakeObjectLabel(mudObjects(lObj).sLabelText, lLeftLabel, lPointControl + 4, 0)
                    mudObjects(lObj).objLabel = objLblCri

                    'グリッド
                    objGrid = MakeObjectGridCri(lLeftLabel, objLblCri.Top + objLblCri.Height + 4, 500, mudObjects(lObj).nCriRows)
                    ' The grid is placed under its caption rather than beside it, at a fixed width
                    ' of 500 starting at the label column.
                    mudObjects(lObj).objSelf = objGrid

                    '追加チェック
                    objChk = MakeObjectCheckCri("計上する", lLeftCombo, lPointControl, lWidthObj)
                    mudObjects(lObj).objCheckCri = objChk
                    ' The add check sits in the control column on the caption's line and is
                    ' created checked; only its visibility depends on the entry.
                    objChk.Visible = mudObjects(lObj).bCriShowCheckAdd

                    ' Advances past caption, grid and both 4-pixel gaps. For example, a 13-pixel
                    ' caption and a 105-pixel grid add 4+13+4+105+10=136.
                    lPointControl += 4 + objLblCri.Height + 4 + objGrid.Height + lSpaceHorizontal

                    ' The 500-pixel grid forces the content width to at least 508. LoadCriList
                    ' runs only after this entry's grid and check exist.
                    If lFormWidth < lLeftLabel + 500 Then
                        lFormWidth = lLeftLabel + 500
                    End If

                    'リストをロード
                    LoadCriList(lObj)

                Case menumObjectKind.eCriGrid2
                    '検収・請求・支払の検収判定枠

                    'ラベル
                    objLblHelp = MakeObjectLabel(mudObjects(lObj).sLabelText, lLeftLabel, lPointControl + 4, 0)
                    mudObjects(lObj).objLabel = objLblHelp

                    'グリッド
                    objGrid2 = MakeObjectGridCri(lLeftLabel, objLblHelp.Top + objLblHelp.Height + 4, 500, mudObjects(lObj).nCriRows)
                    ' Same caption-over-grid layout as eCriGrid, but without the add check and
                    ' without loading a list.
                    mudObjects(lObj).objSelf = objGrid2

                    lPointControl += 4 + objLblHelp.Height + 4 + objGrid2.Height + lSpaceHorizontal

                    If lFormWidth < lLeftLabel + 500 Then
                        lFormWidth = lLeftLabel + 500
                    End If

                Case menumObjectKind.eInputBox
                    'テキストボックス

                    objLabel = MakeObjectLabel(mudObjects(lObj).sLabelText, lLeftLabel, lPointControl + 4, 0)
                    mudObjects(lObj).objLabel = objLabel

                    objTxt = MakeObjectTextBox(lLeftCombo, lPointControl, lWidthObj)
                    mudObjects(lObj).objSelf = objTxt

                    ' An empty unit text adds no unit label. When there is one, it goes right of
                    ' the text box on the same line.
                    If mudObjects(lObj).sUnitText.Length > 0 Then
                        objLblUnit = MakeObjectLabel(mudObjects(lObj).sUnitText, 0, lPointControl + 4, 0)
                        mudObjects(lObj).objLabelUnit = objLblUnit

                        ' With the measured width, the text box shrinks so box, gap and unit fit
                        ' the column. For example, a 227 box with a 30 unit becomes 187, the unit
                        ' starts at 116+187+10=313, and its right edge is 343. With an explicit
                        ' cWidth, the unit is placed after that width instead.
                        If mudObjects(lObj).cWidth = 0 Then
                            objTxt.Width = objTxt.Width - objLblUnit.Width - lSpaceHorizontal
                            objLblUnit.Left = objTxt.Left + objTxt.Width + lSpaceHorizontal
                        Else
                            objLblUnit.Left = lLeftCombo + mudObjects(lObj).cWidth + lSpaceHorizontal
                        End If
                    End If

                    lPointControl += objTxt.Height + lSpaceHorizontal

                Case menumObjectKind.eLabel
                    'ラベル

                    objLabel = MakeObjectLabel(mudObjects(lObj).sLabelText, lLeftLabel, lPointControl + 4, 0)
                    mudObjects(lObj).objLabel = objLabel

                    objLblFlat = MakeObjectLabel("　", lLeftCombo, lPointControl, lWidthObj)
                    ' The value display is a fixed-width label holding a full-width space, so it
                    ' has height and is not autosized. MakeObjectLabel shifts it down 4 because a
                    ' width is given.
                    mudObjects(lObj).objSelf = objLblFlat

                    If mudObjects(lObj).sUnitText.Length > 0 Then
                        objLblUnitLabel = MakeObjectLabel(mudObjects(lObj).sUnitText, 0, lPointControl + 4, 0)
                        mudObjects(lObj).objLabelUnit = objLblUnitLabel

                        If mudObjects(lObj).cWidth = 0 Then
                            objLblFlat.Width = objLblFlat.Width - objLblUnitLabel.Width - lSpaceHorizontal
                            ' Uses half the usual gap (5 pixels) between the value label and its
                            ' unit label; otherwise it mirrors the text-box case.
                            objLblUnitLabel.Left = objLblFlat.Left + objLblFlat.Width + (lSpaceHorizontal / 2)
                        Else
                            objLblUnitLabel.Left = lLeftCombo + mudObjects(lObj).cWidth + (lSpaceHorizontal / 2)
                        End If
                    End If

                    lPointControl += objLblFlat.Height + lSpaceHorizontal

                Case menumObjectKind.eLabelHelp
                    'ヘルプラベル

                    objLabel = MakeObjectLabel(mudObjects(lObj).sLabelText, lLeftLabel, lPointControl - 4, 0)
                    ' Help text is raised 4 pixels above the cursor, tucking it closer to the row
                    ' above. Its objSelf is an empty autosize label in the control column.
                    mudObjects(lObj).objLabel = objLabel

                    objLblFlat2 = MakeObjectLabel("", lLeftCombo, lPointControl - 4, 0)
                    mudObjects(lObj).objSelf = objLblFlat2

                    ' Advances by the help caption's height, because that caption carries the
                    ' text.
                    lPointControl += objLabel.Height + lSpaceHorizontal

            End Select

            ' Records the bottom of the last entry that created a control. Entries without one
            ' leave the previous bottom, which then sets where the buttons go.
            If Not (mudObjects(lObj).objSelf Is Nothing) Then
                lHeightControl = mudObjects(lObj).objSelf.Top + mudObjects(lObj).objSelf.Height
            End If

        Next lObj

        'OKとキャンセル
        cmdCancel.Left = lFormWidth - cmdCancel.Width
        cmdCancel.Top = lHeightControl + lSpaceHorizontal

        ' Cancel is right-aligned to the content width, and OK sits 10 pixels to its left; both
        ' are 10 pixels below the last control.
        cmdOK.Left = cmdCancel.Left - lSpaceHorizontal - cmdOK.Width
        cmdOK.Top = lHeightControl + lSpaceHorizontal

        'フォームサイズ
        Me.Height = cmdOK.Top + cmdOK.Height + lSpaceHorizontal + SystemInformation.CaptionHeight + SystemInformation.Border3DSize.Height * 2
        ' The height adds the caption bar and top and bottom 3D borders to the button bottom plus
        ' a margin. The width adds an 8-pixel margin on each side plus both borders.
        Me.Width = lFormWidth + lLeftLabel * 2 + SystemInformation.Border3DSize.Width * 2

        'フォーム位置
        Me.Left = (Screen.GetBounds(Me).Width - Me.Width) / 2
        ' Centres the form on the screen that contains it, using that screen's full bounds.
        Me.Top = (Screen.GetBounds(Me).Height - Me.Height) / 2

        ' Clears any error left by the resumed steps so it does not carry over to the caller.
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' ラベルを生成
    ''' </summary>
    Private Function MakeObjectLabel(ByVal sText As String, _
                        ByVal lLeft As Integer, _
                        ByVal lTop As Integer, _
                        ByVal lWidth As Integer) As System.Windows.Forms.Label
        ' A width of 0 gives an autosized label at exactly lTop. A positive width gives a
        ' fixed-width label shifted 4 pixels down, so fixed value labels line up with text boxes.
        On Error Resume Next

        'ラベルを生成
        Dim objLbl As New Label

        'デフォルトの設定
        With objLbl
            If lWidth = 0 Then
                .AutoSize = True
            Else
                .AutoSize = False
            End If

            ' The name uses the shared counter, so labels, combos, text boxes and grids draw from
            ' one sequence.
            .Name = "lbl" & mlObjectIndex
            .Parent = Me
            .Text = sText

            .Left = lLeft
            .Top = lTop + IIf(lWidth = 0, 0, 4)
            If lWidth > 0 Then .Width = lWidth

            .Visible = True
        End With

        'オブジェクトインデックスをインクリメント
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return objLbl
    End Function

    ''' <summary>
    ''' Creates a pick-only drop-down at the given position and width. Changing its selection goes
    ''' through cbo_SelectedIndexChanged to SetPropLinkObject.
    ''' </summary>
    Private Function MakeObjectComboBox(ByVal lLeft As Integer, _
                        ByVal lTop As Integer, _
                        ByVal lWidth As Integer) As System.Windows.Forms.ComboBox
        On Error Resume Next

        Dim objCbo As New System.Windows.Forms.ComboBox

        'デフォルトの設定
        With objCbo
            .AutoSize = True
            ' DropDownList stops free typing, so the value is always one of the loaded items or
            ' nothing.
            .DropDownStyle = ComboBoxStyle.DropDownList

            .Name = "cbo" & mlObjectIndex
            .Parent = Me

            .Left = lLeft
            .Top = lTop
            .Width = lWidth

            .Visible = True

            ' The handler is attached after setup, so setting properties here raises no selection
            ' events.
            AddHandler .SelectedIndexChanged, AddressOf cbo_SelectedIndexChanged
        End With


        'オブジェクトインデックスをインクリメント
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return objCbo
    End Function

    ''' <summary>
    ''' Creates a userOptionBox in the control column and sends its ButtonClick to userOpt_Click; it
    ''' otherwise follows the same naming and counter steps as the other factories.
    ''' </summary>
    Private Function MakeObjectOptionBox(ByVal lLeft As Integer, _
                        ByVal lTop As Integer, _
                        ByVal lWidth As Integer) As userOptionBox
        On Error Resume Next

        Dim objOpt As New userOptionBox

        'デフォルトの設定
        With objOpt
            .AutoSize = True

            .Name = "opt" & mlObjectIndex
            .Parent = Me

            .Left = lLeft
            .Top = lTop
            .Width = lWidth

            .Visible = True

            AddHandler .ButtonClick, AddressOf userOpt_Click
        End With

        'オブジェクトインデックスをインクリメント
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return objOpt
    End Function

    ''' <summary>
    ''' Creates a text box in the control column. Enter, KeyPress, MouseClick and TextChanged are
    ''' all routed to shared txt_* handlers, so one set of handlers serves every generated text box.
    ''' </summary>
    Private Function MakeObjectTextBox(ByVal lLeft As Integer, _
                        ByVal lTop As Integer, _
                        ByVal lWidth As Integer) As System.Windows.Forms.TextBox
        On Error Resume Next

        Dim objTxt As New System.Windows.Forms.TextBox

        'デフォルトの設定
        With objTxt
            .AutoSize = True

            .Name = "txt" & mlObjectIndex
            .Parent = Me

            .Left = lLeft
            .Top = lTop
            .Width = lWidth

            .Visible = True

            AddHandler .Enter, AddressOf txt_Enter
            AddHandler .KeyPress, AddressOf txt_KeyPress
            AddHandler .MouseClick, AddressOf txt_MouseClick
            AddHandler .TextChanged, AddressOf txt_TextChanged
        End With

        'オブジェクトインデックスをインクリメント
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()


        Return objTxt
    End Function

    ''' <summary>
    ''' Creates the add check used by extraction-condition grids, with the caption given by the
    ''' caller.
    ''' </summary>
    Private Function MakeObjectCheckCri(ByVal sText As String, _
                        ByVal lLeft As Integer, _
                        ByVal lTop As Integer, _
                        ByVal lWidth As Integer) As System.Windows.Forms.CheckBox
        On Error Resume Next

        Dim objSelf As New System.Windows.Forms.CheckBox

        'デフォルトの設定
        With objSelf
            .AutoSize = True
            ' The checked state is set before CheckStateChanged is hooked, so the initial value
            ' does not run chkCri_CheckStateChanged.
            .CheckState = CheckState.Checked

            .Name = "chkCri" & mlObjectIndex
            .Parent = Me
            .Text = sText

            .Left = lLeft
            .Top = lTop
            .Width = lWidth

            .Visible = True

            AddHandler .CheckStateChanged, AddressOf chkCri_CheckStateChanged
        End With


        'オブジェクトインデックスをインクリメント
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()
        Return objSelf
    End Function

    ''' <summary>
    ''' Creates an extraction-condition grid with one fixed header row and 11 columns. The first
    ''' seven columns are shown to users; the last four are named data columns shown only in staff
    ''' mode.
    ''' </summary>
    Private Function MakeObjectGridCri(ByVal lLeft As Integer, _
                        ByVal lTop As Integer, _
                        ByVal lWidth As Integer, _
                        ByVal nCriRows As Integer) As C1.Win.C1FlexGrid.C1FlexGrid
        On Error Resume Next

        Dim objSelf As New C1.Win.C1FlexGrid.C1FlexGrid

        'デフォルトの設定
        With objSelf
            .AutoSize = True

            .Name = "grid" & mlObjectIndex
            .Parent = Me

            .Left = lLeft
            .Top = lTop
            ' After the width, the height is set to nCriRows times the header row's display
            ' height, plus the border (Height minus ClientSize.Height), plus 1. For example, 5
            ' rows of 20 with a 4-pixel border give 105. nCriRows therefore counts the header row.
            .Width = lWidth

            '基本ヘッダー文字列設定行数
            objSelf.Height = nCriRows * (.Rows(0).HeightDisplay) + _
                (.Height - .ClientSize.Height) + 1

            .Visible = True

            AddHandler .AfterEdit, AddressOf gridCri_AfterEdit
            AddHandler .AfterRowColChange, AddressOf gridCri_AfterRowColChange
            AddHandler .BeforeEdit, AddressOf gridCri_BeforeEdit
            AddHandler .DoubleClick, AddressOf gridCri_DoubleClick
            AddHandler .Enter, AddressOf gridCri_Enter
            AddHandler .KeyDown, AddressOf gridCri_KeyDown
            AddHandler .ValidateEdit, AddressOf gridCri_ValidateEdit

            With objSelf

                ' Leaves only the header row; data rows are added by other code.
                .Rows.Count = 1
                .Cols.Count = 11

                .Item(0, 0) = "Edit"
                .Item(0, 1) = "Index"
                .Item(0, 2) = "Code"
                .Item(0, 3) = "名称"
                .Item(0, 4) = "規格"
                .Item(0, 5) = "単位"
                .Item(0, 6) = "単価"

                .Cols(0).TextAlign = TextAlignEnum.RightCenter
                .Cols(1).TextAlign = TextAlignEnum.RightCenter
                .Cols(2).TextAlign = TextAlignEnum.LeftCenter
                .Cols(3).TextAlign = TextAlignEnum.LeftCenter
                .Cols(4).TextAlign = TextAlignEnum.LeftCenter
                .Cols(5).TextAlign = TextAlignEnum.CenterCenter
                .Cols(6).TextAlign = TextAlignEnum.RightCenter

                SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterTop)


                ' Edit, Index and Code, and the four answer and code columns, appear only when
                ' gbStaffMode is set. Their names still allow lookup when hidden.
                .Cols(0).Visible = gbStaffMode
                .Cols(1).Visible = gbStaffMode
                .Cols(2).Visible = gbStaffMode

                .Cols(7).Visible = gbStaffMode
                .Cols(8).Visible = gbStaffMode
                .Cols(9).Visible = gbStaffMode
                .Cols(10).Visible = gbStaffMode

                ' The narrow widths keep the staff-only columns small; UNIT's width of 33 also
                ' feeds the width calculation below.
                .Cols(0).Width = 10
                .Cols(1).Width = 10
                .Cols(2).Width = 10
                .Cols(5).Width = 33

                ' Column names are how the rest of the form addresses these columns, as the
                ' .Cols("UNIT") lookups below do.
                .Cols(0).Name = "EDIT"
                .Cols(1).Name = "INDEX"
                .Cols(2).Name = "CODE"
                .Cols(3).Name = "NAME"
                .Cols(4).Name = "STAND"
                .Cols(5).Name = "UNIT"
                .Cols(6).Name = "PRICE"

                .Cols(7).Name = "ANSWERTEXT"
                .Cols(8).Name = "TARGETCODE"
                .Cols(9).Name = "ANSWERSTAND"
                .Cols(10).Name = "NEWSTANDARDCODE"

                .AllowEditing = True
                .FocusRect = FocusRectEnum.Light
                .HighLight = HighLightEnum.Always
                .KeyActionEnter = KeyActionEnum.None

                .SelectionMode = SelectionModeEnum.Row

                ' Copies this grid's default focus and highlight colours into globals. Each new
                ' grid overwrites them with its own defaults.
                gcolorGridFocusBackColor = .Styles.Focus.BackColor
                gcolorGridFocusForeColor = .Styles.Focus.ForeColor

                gcolorGridHighlightBackColor = .Styles.Highlight.BackColor
                gcolorGridHighlightForeColor = .Styles.Highlight.ForeColor

            End With


            ' NAME and STAND share the client width left after UNIT and PRICE, rounded down by Int
            ' and never below 33. For example, 496-33-100=363 gives 181 each.
            Dim dbl幅 As Double

            dbl幅 = .ClientSize.Width
            dbl幅 = dbl幅 - .Cols("UNIT").WidthDisplay
            dbl幅 = dbl幅 - .Cols("PRICE").WidthDisplay

            dbl幅 = Int(dbl幅 / 2)
            If dbl幅 < 33 Then dbl幅 = 33

            .Cols("NAME").Width = dbl幅
            .Cols("STAND").Width = dbl幅

        End With


        'オブジェクトインデックスをインクリメント
        mlObjectIndex += 1

        ' Returns the grid even if a resumed error left part of the setup undone.
        If Err.Number <> 0 Then Err.Clear()
        Return objSelf
    End Function

    ''' <summary>
    ''' Shared handler for every generated combo box; the changed combo is passed on as sender so
    ''' SetPropLinkObject knows which one changed.
    ''' </summary>
    Private Sub cbo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        SetPropLinkObject(sender)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class

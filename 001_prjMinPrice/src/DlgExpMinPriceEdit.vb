' Edits the minimum-price criteria stored in the MinPrice table for one Big index in a modal
' dialog. InitGrid reads the Sml=0 rows into gridList, one row per Mdl, and packs each criterion's
' formula lines, three input rows and comparison into hidden tab-joined columns. Selecting a list
' row runs SaveSub and then LoadSub. SaveSub writes the detail controls back to the row named by
' txtSubName.Tag, and LoadSub fills the controls from the newly selected row, so the hidden
' columns keep each criterion's latest text. Formula and input edits rerun CalcFormula, which
' marks failing formula lines red, and OK rewrites the table from the grid through SaveDB, while
' mbEdited tracks unsaved changes for the discard prompts.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Friend Class DlgExpMinPriceEdit
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Big value of the MinPrice rows this dialog reads and rewrites; ShowForm sets it before
    ''' InitGrid builds its queries, and SaveDB uses it in every statement.
    ''' </summary>
    Private mlBigIndex As Integer ' BigIndex
    ''' <summary>
    ''' Set by user changes and cleared after saving or a confirmed discard; ClearSub and LoadSub
    ''' save and restore it around their own control changes so programmatic fills do not count as
    ''' edits.
    ''' </summary>
    Private mbEdited As Boolean ' TRUE:編集された, FALSE:編集されていない
    ''' <summary>
    ''' Filled by the StartEdit handlers of gridFormula and gridInput and compared in their
    ''' AfterEdit handlers, so CalcFormula runs only when a cell's text actually changed.
    ''' </summary>
    Private msBeforeText As String ' セル編集中に、変更前のテキストをセーブする
    ''' <summary>
    ''' Init in ShowForm and the release in FormClosing pair up; SetEnabledChild uses it to enable
    ''' or disable fraSub.
    ''' </summary>
    Private mclsObjectEnebled As New ClassHandleObjectEnabledColor
    ''' <summary>
    ''' Receives the displayed criterion in CalcFormula; its Calc result decides which formula lines
    ''' turn red.
    ''' </summary>
    Private mclsMinPrice As New ClassMinPrice ' 価格計算用
	
	''' <summary>
	''' Call order matters: mlBigIndex must be set before InitGrid builds its queries, and mbEdited
	''' is cleared only after loading and the first calculation, whose combo box changes would
	''' otherwise count as edits. Returns the main name on OK and an empty string on cancel or
	''' close.
	''' </summary>
	Public Function ShowForm(ByVal lBigIndex As Integer) As String
		'********************************************************************************
		'機能：  フォーム表示
		'
		'引数：  *** ByVal *** Long     lBigIndex :  大工種インデックス
		'********************************************************************************
		On Error Resume Next
		mlBigIndex = lBigIndex
		mclsObjectEnebled.Init(Me) '入力制限色用　（1）
		
		Call InitGrid()

        ' Runs once on open so failing formula lines are already red when the dialog appears.
        CalcFormula()

		mbEdited = False
		' Blocks until cmdOK or cmdCancel sets DialogResult or the user closes the window.
		Me.ShowDialog()

		If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
			ShowForm = txtMainName.Text
		Else
			ShowForm = ""
		End If
	End Function
	
	''' <summary>
	''' Any selection change in the three comparison boxes sets the flag, including ones made by
	''' ClearSub and LoadSub; those callers restore the previous value afterwards.
	''' </summary>
	Private Sub cboCompareAnswer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCompareAnswer.SelectedIndexChanged
		On Error Resume Next
		mbEdited = True
	End Sub
	
	Private Sub cboCompareFormula_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCompareFormula.SelectedIndexChanged
		On Error Resume Next
		mbEdited = True
	End Sub
	
	Private Sub cboCompareIndex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCompareIndex.SelectedIndexChanged
		On Error Resume Next
		mbEdited = True
	End Sub
	
	''' <summary>
	''' ClearSub first writes back the criterion being shown and clears txtSubName.Tag, so the blank
	''' detail area is never saved over the previous row. The new row gets the next free Mdl from
	''' GetMaxMdlIndex and a placeholder name, and is made the current row.
	''' </summary>
	Private Sub CmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		On Error Resume Next
		With gridList
			Call ClearSub()

			.Rows.Count = .Rows.Count + 1
			.Item(.Rows.Count - 1, .Cols("Mdl").Index) = GetMaxMdlIndex()
			.Item(.Rows.Count - 1, .Cols("SubName").Index) = "（新しい基準）"
			.Row = .Rows.Count - 1
		End With
		mbEdited = True
	End Sub
	
	''' <summary>
	''' SaveSub runs before copying so the duplicate includes unsaved detail edits of the shown row.
	''' Every column, hidden ones included, is copied; Mdl and SubName are then replaced so FindRow
	''' on the key column still finds one row per Mdl. The name gets the suffix のコピー and is cut back
	''' to 255 by CarefulLeftB.
	''' </summary>
	Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
		On Error Resume Next

		Dim lMdl As Integer
		Dim lIndex As Integer
		Dim sSubName As String

		With gridList
			If .Row >= .Rows.Fixed Then
				Call SaveSub() ' 前に選択されていた階層を保存
				lMdl = GetMaxMdlIndex()
                sSubName = CarefulLeftB(gridList.Item(.Row, .Cols("SubName").Index) & "のコピー", 255)

				If MsgBox(sSubName & "を作成します。よろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ") = MsgBoxResult.Yes Then
					.Rows.Count = .Rows.Count + 1

					For lIndex = 0 To .Cols.Count - 1
						.Item(.Rows.Count - 1, lIndex) = .Item(.Row, lIndex)
					Next lIndex

					.Item(.Rows.Count - 1, .Cols("Mdl").Index) = lMdl
					.Item(.Rows.Count - 1, .Cols("SubName").Index) = sSubName

					mbEdited = True
				End If
			End If
		End With
	End Sub
	
	''' <summary>
	''' After RemoveItem, ClearSub's SaveSub looks up the deleted Mdl, finds no row and writes
	''' nothing. The direct RowColChange call then loads whichever row is now current, or clears and
	''' disables fraSub when only the header remains.
	''' </summary>
	Private Sub cmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click
		On Error Resume Next

		Dim sSubName As String

		With gridList

			If .Row >= .Rows.Fixed Then
				sSubName = gridList.Item(.Row, .Cols("SubName").Index)

				If MsgBox(sSubName & "を削除してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ") = MsgBoxResult.Yes Then
					.RemoveItem(.Row)

					Call ClearSub()
					gridList_RowColChange(gridList, New System.EventArgs())
					mbEdited = True
				End If
			End If

		End With
	End Sub
	
	''' <summary>
	''' Moves only between data rows. The order matters because SaveDB renumbers Mdl from 1 in grid
	''' order, so the saved order is the displayed order.
	''' </summary>
	Private Sub cmdLower_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLower.Click
		On Error Resume Next
		With gridList
			If .Row >= .Rows.Fixed And .Row < .Rows.Count - 1 Then
				.Rows(.Row).Move(.Row + 1)

				mbEdited = True
			End If
		End With
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next

		' SaveDB itself writes back the shown detail through SaveSub before rewriting the table.
		Call SaveDB()
		mbEdited = False ' 保存済み（閉じるときに確認しない）
		Me.DialogResult = System.Windows.Forms.DialogResult.OK

		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' The prompt defaults to No; only a Yes, or a form with no edits, sets Cancel, which closes
	''' the dialog and makes ShowForm return an empty string.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		Dim lRet As Integer
		
		If mbEdited = True Then
			lRet = MsgBox("内容が変更されています。" & vbCrLf & "編集内容を破棄してもよろしいですか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "確認メッセージ")
		Else
			lRet = MsgBoxResult.Yes
		End If
		If lRet = MsgBoxResult.Yes Then
			mbEdited = False ' 破棄を確認済み（閉じるときに再度確認しない）
			Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		End If
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub cmdUpper_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpper.Click
		On Error Resume Next

		With gridList
			' Requires Fixed + 1 so the first data row is never moved into the header row.
			If .Row >= .Rows.Fixed + 1 Then
				.Rows(.Row).Move(.Row - 1)

				mbEdited = True
			End If
		End With
	End Sub
	
	''' <summary>
	''' Builds the three grids and fills gridList from two queries. The Sml=0 rows give the main
	''' name (Mdl 0) and one list row per Mdl, and the Mdl&gt;0, Sml&gt;0 rows are then appended
	''' into that row's hidden columns. Runs before the form is visible, so txtMainName_TextChanged
	''' does not flag the load as an edit.
	''' </summary>
	Private Sub InitGrid()
		On Error Resume Next

		Dim lRow As Integer
		Dim lIndex As Integer
		Dim lCol As Integer
		Dim lSml As Integer
		Dim sSQL As String

		' These texts are stored verbatim as the first Compare part, and LoadSub matches them back
		' by exact text.
		With cboCompareIndex
			.Items.Clear()
			.Items.Add("直接工事費計")
			.Items.Add("共通仮設費")
			.Items.Add("共通仮設費 (積上分)")
			.Items.Add("共通仮設費 (率計上)")
			.Items.Add("ｲﾒｰｼﾞｱｯﾌﾟ経費")
			.Items.Add("純工事費")
			.Items.Add("現場管理費計")
			.Items.Add("現場管理費（積上分）")
			.Items.Add("現場管理費")
			.Items.Add("工事原価")
			.Items.Add("一般管理費等計")
			.Items.Add("一般管理費等（積上分）")
			.Items.Add("一般管理費等")
			.Items.Add("工事価格（税抜）")
			.Items.Add("消費税相当額")
			.Items.Add("工事費計（税込）")
		End With

		' Ten formula lines in one column with no fixed rows, so a row number from the Calc result
		' can be used directly as the grid row in CalcFormula.
		With gridFormula
			.Rows.Count = 10
			.Cols.Count = 1
			.Rows.Fixed = 0
			.Cols.Fixed = 0

			.Cols(0).TextAlign = TextAlignEnum.LeftCenter
		End With

		' Three input rows below one header row. Columns 1 to 3 hold name, initial value and
		' description, and SaveSub copies them to Input1, Input2 and Input3 respectively, so
		' Input1 gathers all three names.
		With gridInput
			.Rows.Count = 4
			.Cols.Count = 4

			.Rows.Fixed = 1
			.Cols.Fixed = 1

			.Item(0, 0) = "既定名"
			.Item(0, 1) = "名　称"
			.Item(0, 2) = "初期値"
			.Item(0, 3) = "説　明"

			.Item(1, 0) = "入力1"
			.Item(2, 0) = "入力2"
			.Item(3, 0) = "入力3"

			.Cols.Item(0).Width = 53
			.Cols.Item(1).Width = 133
			.Cols.Item(2).Width = 66

			.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

			.Cols.Item(0).TextAlign = TextAlignEnum.CenterCenter
			.Cols.Item(1).TextAlign = TextAlignEnum.LeftCenter
			.Cols.Item(2).TextAlign = TextAlignEnum.GeneralCenter
			.Cols.Item(3).TextAlign = TextAlignEnum.LeftCenter
		End With

		Call ClearSub()

		' Column 0 holds Mdl and is the key every FindRow call searches. Only SubName is shown;
		' the other columns carry tab-joined text for LoadSub and SaveDB.
		With gridList
			.Rows.Count = 1
			.Cols.Count = 7

			.Rows.Fixed = 1
			.Cols.Fixed = 0

			.Cols.Item(0).Name = "Mdl"
			.Cols.Item(1).Name = "SubName"
			.Cols.Item(2).Name = "Formula"
			.Cols.Item(3).Name = "Input1"
			.Cols.Item(4).Name = "Input2"
			.Cols.Item(5).Name = "Input3"
			.Cols.Item(6).Name = "Compare"

			.Item(0, "Mdl") = "Mdl"
			.Item(0, .Cols("SubName").Index) = "基準名"
			.Item(0, .Cols("Formula").Index) = "計算式"
			.Item(0, .Cols("Input1").Index) = "入力値1"
			.Item(0, .Cols("Input2").Index) = "入力値2"
			.Item(0, .Cols("Input3").Index) = "入力値3"
			.Item(0, .Cols("Compare").Index) = "比較"

			.Cols("Mdl").Visible = False
			.Cols(.Cols("Formula").Index).Visible = False
			.Cols(.Cols("Input1").Index).Visible = False
			.Cols(.Cols("Input2").Index).Visible = False
			.Cols(.Cols("Input3").Index).Visible = False
			.Cols(.Cols("Compare").Index).Visible = False

			Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)
			.Cols(.Cols("SubName").Index).TextAlign = TextAlignEnum.LeftCenter
		End With

		'大工種取得　（小工種・細目は非表示に）
		sSQL = "SELECT * FROM MinPrice " _
		 & "WHERE Big=" & mlBigIndex & " AND Sml=0 " _
		 & "ORDER BY Mdl"

		' Rows come in Mdl order, so list rows appear in saved order; the Mdl 0 row only supplies
		' txtMainName.
		Using dtMainWork As System.Data.DataTable = gclsDbExp.DataTable(sSQL)
			If dtMainWork IsNot Nothing AndAlso dtMainWork.Rows.Count > 0 Then
				For lRow = 0 To dtMainWork.Rows.Count - 1

                    If ThatsNullNum(dtMainWork.Rows(lRow)("Mdl"), 0) = 0 Then
                        txtMainName.Text = ThatsNull(dtMainWork.Rows(lRow)("Text1"))
                    Else

                        gridList.Rows.Count = gridList.Rows.Count + 1
                        gridList.Item(gridList.Rows.Count - 1, gridList.Cols("Mdl").Index) = ThatsNullNum(dtMainWork.Rows(lRow)("Mdl"), 0)
                        gridList.Item(gridList.Rows.Count - 1, gridList.Cols("SubName").Index) = ThatsNull(dtMainWork.Rows(lRow)("Text1"))
                    End If

				Next lRow
			End If
		End Using

		'小工種・細目取得
		sSQL = "SELECT * FROM MinPrice " _
		 & "WHERE Big=" & mlBigIndex & " AND Mdl>0 AND Sml>0 " _
		 & "ORDER BY Sml"

		Using dtSubWork As System.Data.DataTable = gclsDbExp.DataTable(sSQL)
			If dtSubWork IsNot Nothing AndAlso dtSubWork.Rows.Count > 0 Then
				For lRow = 0 To dtSubWork.Rows.Count - 1

                    ' Exact match on the hidden Mdl cell; detail rows whose Mdl has no Sml=0 row
                    ' find nothing and are dropped.
                    lIndex = gridList.FindRow(CStr(ThatsNullNum(dtSubWork.Rows(lRow)("Mdl"), 0)), 0, 0, True, True, False)

					If lIndex > -1 Then

						' Rows below Sml 100 or at 400 and above are skipped. The query orders by
						' Sml, so the parts are appended in saved order, joined by vbTab.
						' SaveSub's form, with a trailing vbTab, loads the same.
						Select Case ThatsNullNum(dtSubWork.Rows(lRow)("Sml"), 0)
							Case Is < 100
								lCol = -1
							Case Is < 200
								lCol = gridList.Cols("Formula").Index
							Case Is < 300
								' The last digit picks the column: Sml 212 gives Input2 and Sml
								' 231 gives Input1, matching SaveDB's 200 + k, step 10 layout.
								lCol = gridList.Cols("Input" & ThatsNullNum(dtSubWork.Rows(lRow)("Sml") Mod 10, 0)).Index
							Case Is < 400
								lCol = gridList.Cols("Compare").Index
							Case Else
								lCol = -1
						End Select
						
						If lCol > -1 Then
                            lSml = ThatsNullNum(dtSubWork.Rows(lRow)("Sml"), 0)
                            ' No tab precedes the first part of each group (Sml 100, 300 and 201
                            ' to 209), so later parts join as SaveSub wrote them. For Input1, Sml
                            ' 201, 211, 221 and 231 rebuild name1, tab, name2, tab, name3, tab,
                            ' and an empty last part.
                            gridList.Item(lIndex, lCol) = gridList.Item(lIndex, lCol) & IIf(lSml = 100 Or lSml = 300 Or (lSml > 200 And lSml < 210), "", vbTab) & ThatsNull(dtSubWork.Rows(lRow)("Text1"))
						End If
					End If
				Next lRow
			End If
		End Using
		
		' Selects the first data row and calls the handler directly so the detail area shows it;
		' with no criteria the detail frame is disabled.
		If gridList.Rows.Count > gridList.Rows.Fixed Then
            gridList.Row = gridList.Rows.Fixed
            gridList_RowColChange(gridList, New System.EventArgs())
		Else
            mclsObjectEnebled.SetEnabledChild(Me, fraSub, False) ' 制限・解除
		End If

		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Saves the shown criterion through SaveSub, then empties the detail controls and clears the
	''' Tag. This unlinks them from any list row, so later SaveSub and txtSubName_TextChanged calls
	''' write nothing until LoadSub sets a Tag again.
	''' </summary>
	Private Sub ClearSub()
		On Error Resume Next

		Dim b As Boolean ' TRUE:編集された, FALSE:編集されていない

		b = mbEdited ' 待避

		Call SaveSub() ' 前に選択されていた階層を保存

		txtSubName.Tag = ""
		txtSubName.Text = ""

        ' Clearing starts at the fixed counts, so gridInput's header row and its label column
        ' survive.
        gridFormula.Clear(ClearFlags.All, gridFormula.Rows.Fixed, gridFormula.Cols.Fixed, gridFormula.Rows.Count - 1, gridFormula.Cols.Count - 1)
        gridInput.Clear(ClearFlags.All, gridInput.Rows.Fixed, gridInput.Cols.Fixed, gridInput.Rows.Count - 1, gridInput.Cols.Count - 1)
		
		cboCompareIndex.SelectedIndex = 0
		cboCompareFormula.SelectedIndex = 3
		cboCompareAnswer.SelectedIndex = 0

		mbEdited = b ' 再設定
	End Sub
	
	''' <summary>
	''' Scans all data rows for the largest Mdl and adds one. Rows with Mdl 1, 4 and 2 give 5, and
	''' an empty list gives 1, so the result exceeds every Mdl currently in the grid.
	''' </summary>
	Private Function GetMaxMdlIndex() As Integer
		On Error Resume Next
		
		Dim lMaxMdl As Integer
		Dim lIndex As Integer
		
		With gridList
			For lIndex = .Rows.Fixed To .Rows.Count - 1
				If CDec(lMaxMdl) < ThatsNullNum(.Item(lIndex, .Cols("Mdl").Index), 0) Then
                    lMaxMdl = CInt(.Item(lIndex, .Cols("Mdl").Index))
				End If
			Next lIndex
		End With
		
		GetMaxMdlIndex = lMaxMdl + 1
		
		If Err.Number Then
			Err.Clear()
		End If
	End Function
	
	''' <summary>
	''' Sets up F1 help from the MinPrice help file under gLpPath.
	''' </summary>
	Private Sub DlgExpMinPriceEdit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next

		hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, 52)

	End Sub
	
	''' <summary>
	''' Prompts only when the user closes the window with unsaved edits, and answering No cancels
	''' the close. The helper is released only once the close will go ahead.
	''' </summary>
	Private Sub DlgExpMinPriceEdit_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		
		Dim lRet As Integer
		
		If mbEdited = True And eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
			lRet = MsgBox("内容が変更されています。" & vbCrLf & "編集内容を破棄してもよろしいですか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "確認メッセージ")
			If lRet = MsgBoxResult.No Then
				eventArgs.Cancel = True
			End If
		End If
		If eventArgs.Cancel = False Then
			mclsObjectEnebled = Nothing  ' 入力制限色用　（2）
		End If
	End Sub
	
	''' <summary>
	''' Inserts the clicked label's text into the current gridFormula cell. Without an active editor
	''' it starts editing and appends. With one it replaces the selection: editor text A+B with the
	''' caret after the plus and nothing selected gives A+XB for label X, caret after X. Selecting B
	''' (start 2, length 1) gives A+X instead.
	''' </summary>
	Private Sub lblPrice_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _lblPrice_32.Click, _lblPrice_31.Click, _lblPrice_30.Click, _lblPrice_29.Click, _lblPrice_28.Click, _lblPrice_27.Click, _lblPrice_26.Click, _lblPrice_25.Click, _lblPrice_24.Click, _lblPrice_23.Click, _lblPrice_22.Click, _lblPrice_21.Click, _lblPrice_20.Click, _lblPrice_19.Click, _lblPrice_17.Click, _lblPrice_16.Click, _lblPrice_15.Click, _lblPrice_14.Click, _lblPrice_13.Click, _lblPrice_12.Click, _lblPrice_11.Click, _lblPrice_10.Click, _lblPrice_9.Click, _lblPrice_8.Click, _lblPrice_7.Click, _lblPrice_6.Click, _lblPrice_5.Click, _lblPrice_4.Click, _lblPrice_3.Click, _lblPrice_2.Click, _lblPrice_1.Click, _lblPrice_0.Click, _lblPrice_33.Click, _lblPrice_18.Click
		Dim lPos As Integer

		Dim lb As Label = CType(eventSender, Label)

		On Error Resume Next

		Dim lLen As Integer
		Dim lStart As Integer
		Dim sLeft As String
		Dim sRight As String

		With gridFormula
			If .Editor Is Nothing Then
                .StartEditing()
                .Editor.Text = .Editor.Text & lb.Text
                CType(.Editor, TextBox).SelectionStart = .Editor.Text.Length 'カーソルを文字列の末尾へ
            Else
                With CType(.Editor, TextBox)
                    lPos = .SelectionStart '挿入前のカーソルの位置を取得
                    lStart = .SelectionStart
                    If .SelectionLength > 0 Then
                        lLen = Len(.SelectedText)
                    End If
                    sLeft = VB.Left(gridFormula.Editor.Text, lStart)
                    ' Mid is 1-based, so the +1 skips past the selected characters.
                    sRight = VB.Mid(gridFormula.Editor.Text, lStart + lLen + 1)

                    gridFormula.Editor.Text = sLeft & lb.Text & sRight

                    .SelectionStart = lPos + lb.Text.Length 'カーソルを文字列の末尾へ
                End With
            End If
        End With
    End Sub
	
	''' <summary>
	''' Counts as an edit only once the form is shown, which excludes InitGrid's load. Assigning the
	''' truncated text raises this event again, this time with a short enough text.
	''' </summary>
	Private Sub txtMainName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMainName.TextChanged
		On Error Resume Next
		
		Dim l_SelStart As Integer
		
		If Me.Visible = True Then
            If GetLenB(txtMainName.Text) > 255 Then
                l_SelStart = txtMainName.SelectionStart
                txtMainName.Text = CarefulLeftB(txtMainName.Text, 255)
                txtMainName.SelectionStart = l_SelStart
            End If
            mbEdited = True
        End If
	End Sub
	
	''' <summary>
	''' Mirrors each keystroke into the list row named by the Tag so the list shows the new name at
	''' once. With an empty Tag, as during LoadSub's fill before the Tag is set, nothing is written
	''' and no edit is flagged.
	''' </summary>
	Private Sub txtSubName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSubName.TextChanged
		On Error Resume Next
		
		Dim l_SelStart As Integer
		Dim lRow As Integer

		If Me.Visible = True Then
            If ThatsNullNum(txtSubName.Tag, 0) > 0 Then

                lRow = gridList.FindRow(CStr(ThatsNullNum(txtSubName.Tag, 0)), 0, 0, True, True, False)
                If lRow > -1 Then
                    If GetLenB(txtSubName.Text) > 255 Then
                        l_SelStart = txtSubName.SelectionStart
                        txtSubName.Text = CarefulLeftB(txtSubName.Text, 255)
                        txtSubName.SelectionStart = l_SelStart
                    End If
                    gridList.Item(lRow, gridList.Cols("SubName").Index) = txtSubName.Text
                End If

                mbEdited = True
            End If
        End If
	End Sub
	
	''' <summary>
	''' A long formula is accepted first and then truncated to 255 with a warning. CalcFormula
	''' reruns only when the final text differs from what StartEdit saved.
	''' </summary>
	Private Sub gridFormula_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridFormula.AfterEdit
		On Error Resume Next
        Dim lLen As Integer

        With gridFormula
            lLen = GetLenB(.Item(eventArgs.Row, eventArgs.Col))
            If lLen > 255 Then
                MsgBox("入力した文字が長すぎます。1つの式は半角255文字までで作成してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                .Item(eventArgs.Row, eventArgs.Col) = CarefulLeftB(gridFormula.Item(eventArgs.Row, eventArgs.Col), 255)
            End If
        End With
		
		If msBeforeText <> gridFormula.Item(eventArgs.Row, eventArgs.Col) Then ' 入力された
            Call CalcFormula()
            mbEdited = True
		End If
	End Sub
	
	Private Sub gridFormula_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles gridFormula.KeyDown
		On Error Resume Next
		
		Call HandleGridClipBoard(CType(eventSender, C1FlexGrid), eventArgs, False)

		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub gridFormula_StartEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridFormula.StartEdit
		On Error Resume Next
        msBeforeText = gridFormula.Item(eventArgs.Row, eventArgs.Col)
	End Sub
	
	Private Sub gridInput_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridInput.AfterEdit
		On Error Resume Next
		
		If msBeforeText <> gridInput.Item(eventArgs.Row, eventArgs.Col) Then ' 入力された
            Call CalcFormula()
            mbEdited = True
        End If
	End Sub
	
	Private Sub gridInput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles gridInput.KeyDown
		On Error Resume Next
		
		Call HandleGridClipBoard(CType(eventSender, C1FlexGrid), eventArgs, False)

		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub gridInput_StartEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridInput.StartEdit
		On Error Resume Next
        msBeforeText = gridInput.Item(eventArgs.Row, eventArgs.Col)
	End Sub
	
	''' <summary>
	''' Name and description (columns 1 and 3) are limited to 255; the editor text is truncated and
	''' Cancel keeps the editor open so the user sees the shortened text. The initial value in
	''' column 2 may be empty, but otherwise it must be numeric.
	''' </summary>
	Private Sub gridInput_ValidateEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridInput.ValidateEdit
		On Error Resume Next
        With gridInput
            Select Case eventArgs.Col
                Case 1, 3
                    Dim l_Len As Integer
                    l_Len = GetLenB(.Editor.Text)
                    If l_Len > 255 Then
                        MsgBox("入力した文字が長すぎます。", MsgBoxStyle.OkOnly, "確認メッセージ")
                        .Editor.Text = CarefulLeftB(.Editor.Text, 255)
                        eventArgs.Cancel = True
                    End If
                Case 2
                    If .Editor.Text <> "" Then
                        If Not IsNumeric(.Editor.Text) Then
                            MsgBox("数値を入力してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                            eventArgs.Cancel = True
                        End If
                    End If
            End Select
        End With
	End Sub
	
	''' <summary>
	''' Saves the previously shown criterion before loading the new one; LoadSub's own ClearSub then
	''' saves it again with the same content. On the header row, or with no current row, the detail
	''' is cleared and fraSub disabled.
	''' </summary>
	Private Sub gridList_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gridList.RowColChange
		On Error Resume Next

		With gridList

			If .Row >= .Rows.Fixed Then
                Call SaveSub() ' 前に選択されていた階層を保存
                Call LoadSub(.Row)
                mclsObjectEnebled.SetEnabledChild(Me, fraSub, True) ' 制限・解除
            Else
                Call ClearSub()
                mclsObjectEnebled.SetEnabledChild(Me, fraSub, False) ' 制限・解除
            End If
		End With
	End Sub
	
	''' <summary>
	''' Writes the detail controls back into the list row whose Mdl equals txtSubName.Tag; an empty
	''' or zero Tag means nothing is loaded and nothing is written. Each part gets a trailing tab,
	''' so the ten formula lines give eleven parts with the last one empty, and each Input column
	''' gets four. Compare has three parts with no trailing tab.
	''' </summary>
	Private Sub SaveSub()
		On Error Resume Next

		Dim lIndex As Integer
		Dim lRow As Integer

		With gridList
            If ThatsNullNum(txtSubName.Tag, 0) <= 0 Then

            Else

                lRow = gridList.FindRow(CStr(ThatsNullNum(txtSubName.Tag, 0)), 0, 0, True, True, False)


                If lRow > -1 Then

                    gridList.Item(lRow, gridList.Cols("SubName").Index) = txtSubName.Text

                    gridList.Item(lRow, gridList.Cols("Formula").Index) = ""
                    For lIndex = gridFormula.Rows.Fixed To gridFormula.Rows.Count - 1
                        gridList.Item(lRow, gridList.Cols("Formula").Index) = gridList.Item(lRow, gridList.Cols("Formula").Index) & gridFormula.Item(lIndex, 0) & vbTab
                    Next lIndex

                    gridList.Item(lRow, gridList.Cols("Input1").Index) = ""
                    gridList.Item(lRow, gridList.Cols("Input2").Index) = ""
                    gridList.Item(lRow, gridList.Cols("Input3").Index) = ""

                    For lIndex = gridInput.Rows.Fixed To gridInput.Rows.Count - 1
                        gridList.Item(lRow, gridList.Cols("Input1").Index) = gridList.Item(lRow, gridList.Cols("Input1").Index) & gridInput.Item(lIndex, 1) & vbTab
                        gridList.Item(lRow, gridList.Cols("Input2").Index) = gridList.Item(lRow, gridList.Cols("Input2").Index) & gridInput.Item(lIndex, 2) & vbTab
                        gridList.Item(lRow, gridList.Cols("Input3").Index) = gridList.Item(lRow, gridList.Cols("Input3").Index) & gridInput.Item(lIndex, 3) & vbTab
                    Next lIndex

                    gridList.Item(lRow, gridList.Cols("Compare").Index) = cboCompareIndex.Text & vbTab _
                                                                                                             & cboCompareFormula.Items.Item(cboCompareFormula.SelectedIndex).ToString & vbTab _
                                                                                                             & cboCompareAnswer.Items.Item(cboCompareAnswer.SelectedIndex).ToString
                End If
            End If
		End With
	End Sub
	
	''' <summary>
	''' Fills the detail controls from list row lRow. ReDim Preserve pads short splits so indexing
	''' past the stored parts stays in range. The Tag is set last, after ClearSub emptied it, so the
	''' TextChanged handler does not write back while the name is being loaded.
	''' </summary>
	Private Sub LoadSub(ByVal lRow As Integer)
		On Error Resume Next
		
		Dim b As Boolean ' TRUE:編集された, FALSE:編集されていない
		Dim i As Integer
		Dim lInput As Integer
		Dim sInput() As String
		
		b = mbEdited ' 待避
		Call ClearSub()
		
		With gridList
			txtSubName.Text = gridList.Item(lRow, gridList.Cols("SubName").Index)

			sInput = Split(gridList.Item(lRow, gridList.Cols("Formula").Index), vbTab)
			ReDim Preserve sInput(gridFormula.Rows.Count - gridFormula.Rows.Fixed)
			
			For i = 0 To gridFormula.Rows.Count - gridFormula.Rows.Fixed - 1
                gridFormula.Item(gridFormula.Rows.Fixed + i, 0) = sInput(i)
			Next i
			
			For lInput = 1 To 3
				sInput = Split(gridList.Item(lRow, gridList.Cols("Input" & lInput).Index), vbTab)
				ReDim Preserve sInput(gridInput.Rows.Count - gridInput.Rows.Fixed)

                For i = 0 To gridInput.Rows.Count - gridInput.Rows.Fixed - 1
                    gridInput.Item(gridInput.Rows.Fixed + i, lInput) = sInput(i)
                Next i
			Next lInput

			sInput = Split(gridList.Item(lRow, gridList.Cols("Compare").Index), vbTab)
			ReDim Preserve sInput(2)
			For i = 0 To cboCompareIndex.Items.Count - 1
				If cboCompareIndex.Items.Item(i).ToString = sInput(0) Then
					cboCompareIndex.SelectedIndex = i
				End If
			Next i
            ' The first loop has no Exit For, so i ends at Items.Count and this search also runs.
            ' It maps a saved text without the tax suffix to the suffixed item, for example 工事価格
            ' to 工事価格（税抜） and 工事費計 to 工事費計（税込）.
            If i > cboCompareIndex.Items.Count - 1 Then ' 工事価格　（該当する項目が見つからない場合の対処）

                For i = 0 To cboCompareIndex.Items.Count - 1
                    If cboCompareIndex.Items.Item(i).ToString = sInput(0) & "（税抜）" Then
                        cboCompareIndex.SelectedIndex = i
                        Exit For
                    ElseIf cboCompareIndex.Items.Item(i).ToString = sInput(0) & "（税込）" Then
                        cboCompareIndex.SelectedIndex = i
                        Exit For
                    End If
                Next i
            End If

			For i = 0 To cboCompareFormula.Items.Count - 1
				If cboCompareFormula.Items.Item(i).ToString = sInput(1) Then
					cboCompareFormula.SelectedIndex = i
				End If
			Next i
			For i = 0 To cboCompareAnswer.Items.Count - 1
				If cboCompareAnswer.Items.Item(i).ToString = sInput(2) Then
					cboCompareAnswer.SelectedIndex = i
				End If
			Next i
			txtSubName.Tag = gridList.Item(lRow, gridList.Cols("Mdl").Index)
		End With
		
		mbEdited = b
	End Sub
	
	''' <summary>
	''' Rewrites every MinPrice row for this Big from gridList. All rows except the main-name row
	''' (Mdl 0, Sml 0) are deleted, that row is updated or inserted, and each list row is inserted
	''' again. Mdl is renumbered from 1 in display order, so the second list row is saved as Mdl 2
	''' whatever Mdl it had in the grid. Single quotes are doubled for the SQL string literals.
	''' </summary>
	Private Sub SaveDB()
		On Error Resume Next
		
		Dim lMdl As Integer
		Dim lSml As Integer
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim v() As String
        Dim sSQL As String  ' SQL文

        Call SaveSub()

        gclsDbExp.Execute("DELETE FROM MinPrice " _
         & "WHERE Big=" & mlBigIndex & " AND NOT(Mdl=0 AND Sml=0);")

        sSQL = "SELECT * FROM MinPrice WHERE Big=" & mlBigIndex & " AND Mdl=0 AND Sml=0;"
        Using _dt As DataTable = gclsDbExp.DataTable(sSQL)
            If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                Call gclsDbExp.Execute("UPDATE MinPrice SET Text1='" & Replace(txtMainName.Text, "'", "''") & "' WHERE Big=" & mlBigIndex & " AND Mdl=0 AND Sml=0;")

            Else
                ' データ追加
                Call gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & ",0,0,'" & Replace(txtMainName.Text, "'", "''") & "')")

            End If
        End Using
		
		With gridList
			lMdl = 1
			For i = .Rows.Fixed To .Rows.Count - 1
                gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lMdl & ",0,'" & Replace(CStr(gridList.Item(i, gridList.Cols("SubName").Index)), "'", "''") & "')")

                v = Split(gridList.Item(i, gridList.Cols("Formula").Index), vbTab)
				' Formula parts go to Sml 100, 101 and onward; SaveSub's eleven parts reach 110.
				lSml = 100
				For j = 0 To UBound(v)
                    gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lMdl & "," & lSml & ",'" & Replace(v(j), "'", "''") & "')")
					lSml = lSml + 1
				Next j

				For k = 1 To 3
                    v = Split(gridList.Item(i, gridList.Cols("Input" & k).Index), vbTab)
					' Input k starts at 200 + k and steps by 10, so Input2's four parts go to Sml
					' 202, 212, 222 and 232, which InitGrid maps back by the last digit.
					lSml = (200 + k)
					
					For j = 0 To UBound(v)
                        gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lMdl & "," & lSml & ",'" & Replace(v(j), "'", "''") & "')")
						lSml = lSml + 10
					Next j
				Next k

                v = Split(gridList.Item(i, gridList.Cols("Compare").Index), vbTab)
				' The three Compare parts go to Sml 300, 301 and 302.
				lSml = 300
				
				For j = 0 To UBound(v)
                    gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lMdl & "," & lSml & ",'" & Replace(v(j), "'", "''") & "')")
					lSml = lSml + 1
				Next j

				lMdl = lMdl + 1
			Next i
		End With
	End Sub
	
	''' <summary>
	''' Feeds the detail controls, not gridList, to ClassMinPrice and colours the formula lines it
	''' reports. Each input row is passed as name, initial value and description joined by tabs.
	''' </summary>
	Private Sub CalcFormula()
        On Error Resume Next

        Dim sAnsTxt As String
        Dim lRow As Integer
        Dim sAns() As String
        Dim i As Integer

        mclsMinPrice.SetData("MainName", 0, txtMainName.Text, 0)
        mclsMinPrice.SetData("SubName", 0, txtSubName.Text, 0)

        With gridFormula
            For lRow = .Rows.Fixed To .Rows.Count - 1
                mclsMinPrice.SetData("Formula", 0, .Item(lRow, 0), lRow - .Rows.Fixed)
            Next lRow
        End With

        With gridInput
            mclsMinPrice.SetData("InputValue1", 0, .Item(.Rows.Fixed + 0, 1) _
                     & vbTab & .Item(.Rows.Fixed + 0, 2) _
                     & vbTab & .Item(.Rows.Fixed + 0, 3), 0)

            mclsMinPrice.SetData("InputValue2", 0, .Item(.Rows.Fixed + 1, 1) _
                     & vbTab & .Item(.Rows.Fixed + 1, 2) _
                     & vbTab & .Item(.Rows.Fixed + 1, 3), 0)

            mclsMinPrice.SetData("InputValue3", 0, .Item(.Rows.Fixed + 2, 1) _
                     & vbTab & .Item(.Rows.Fixed + 2, 2) _
                     & vbTab & .Item(.Rows.Fixed + 2, 3), 0)
        End With

        mclsMinPrice.SetData("TargetIndex", 0, cboCompareIndex.Items.Item(cboCompareIndex.SelectedIndex).ToString(), 0)
        mclsMinPrice.SetData("CompareFormula", 0, cboCompareFormula.Items.Item(cboCompareFormula.SelectedIndex).ToString(), 0)
        mclsMinPrice.SetData("CompareAnswer", 0, cboCompareAnswer.Items.Item(cboCompareAnswer.SelectedIndex).ToString(), 0)

        ' The result is split on commas and element 0 is skipped. Any later element starting with
        ' 式 names a formula row, so a result of x,式3 turns row 3 red.
        sAnsTxt = mclsMinPrice.Calc()

        ' All formula cells go back to the default colour first, so lines that no longer fail lose
        ' their red.
        Call SetGridForeColor(gridFormula, gridFormula.Rows.Fixed, 0, gridFormula.Rows.Count - 1, 0, gridFormula.ForeColor)

        If Len(sAnsTxt) > 0 Then
            sAns = Split(sAnsTxt, ",")
            For i = 1 To UBound(sAns)
                Select Case VB.Left(sAns(i), 1)
                    Case "式"
                        lRow = ThatsNullNum(Mid(sAns(i), 2), -1)
                        If lRow > -1 Then
                            Call SetGridForeColor(gridFormula, lRow, 0, 0, 0, System.Drawing.Color.Red)
                        End If
                End Select

            Next i
        End If
	End Sub
End Class

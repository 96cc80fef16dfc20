' Event handlers and helpers for a form's code grids and input boxes, sharing the slot array
' mudObjects (indices 0 to 8). LoadCriList fills a grid. While it runs, Tag holds "LOADING" so
' that gridCri_AfterRowColChange does not call SetPropLinkObject. An edit runs in three steps.
' gridCri_BeforeEdit records msBeforeText and decides whether the cell may be edited.
' gridCri_ValidateEdit checks the editor text. gridCri_AfterEdit compares the result with
' msBeforeText and sets EDIT flag bits. GetNewValCode joins every slot's current value into a
' fixed-width code and reuses a matching SpeHistory code or numbers a new one. Cancel, or closing
' with the window's X, sets msResultCode to "-2".
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class formPackageSpe
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Builds the result code. For slots 0 to 8 in order, it appends a 14-character field for each
    ''' grid or input-box slot to the incoming prefix. It then forces the text to 115 characters and
    ''' looks up SpeHistory for a row whose values match msHistoryVal. On a match, the stored Code
    ''' is returned unchanged. Otherwise a 5-digit sequence is appended, giving 120 characters. Any
    ''' runtime error is swallowed, so a partly built code can still be returned.
    ''' </summary>
    Private Function GetNewValCode(ByVal sNewValCode As String) As String
        On Error Resume Next

        Dim i As Integer
        Dim j As Integer
        Dim nIndex As Integer = 0
        Dim grid As C1FlexGrid
        Dim sCode As String
        Dim ch As CheckBox
        Dim numVal As Decimal
        Dim sVal As String
        Dim txt As TextBox
        Dim bFound As Boolean

        ' The slot order fixes each field's position inside the code, so adding or reordering
        ' slots changes every stored code.
        Do Until nIndex > 8
            With mudObjects(nIndex)
                Select Case .eKind
                    Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2

                        UpdateGridPrice(nIndex)

                        sCode = ""
                        grid = .objSelf
                        ' The selected body row's CODE is padded with zeros and cut to 14
                        ' characters, so a 10-character code gains four trailing zeros. When no
                        ' body row is selected, sCode stays empty.
                        If grid.Row >= grid.Rows.Fixed Then
                            sCode = (grid(grid.Row, "CODE") & New String("0"c, 14)).Substring(0, 14)
                        End If

                        ' An unchecked add-checkbox overrides the selected row with a fixed code.
                        ' Without that checkbox, a disabled grid contributes 14 zeros instead.
                        If .bCriShowCheckAdd Then
                            ch = .objCheckCri
                            If ch.CheckState = CheckState.Unchecked Then
                                sCode = (("0000000105" & New String("0"c, 14))).Substring(0, 14)
                            End If
                        Else
                            If grid.Enabled = False Then
                                sCode = New String("0"c, 14)
                            End If
                        End If

                        sNewValCode = sNewValCode & sCode

                    Case menumObjectKind.eInputBox
                        sVal = ""
                        txt = .objSelf
                        numVal = ThatsNullNum(txt.Text, 0)
                        ' Rounded input boxes are scaled by 10000 before padding, so 1.25 is
                        ' stored as 12500 and the field carries no decimal point.
                        If .nInputNumRound > 0 Then
                            numVal = numVal * 10000.0
                        End If
                        ' The value is left-padded with 14 zeros and then only its rightmost 14
                        ' characters are kept, which fixes the width even for long values.
                        sVal = New String("0", 14) & ThatsNull(numVal)
                        sVal = sVal.Substring(sVal.Length - 14, 14)
                        sNewValCode = sNewValCode & sVal

                End Select
            End With
            nIndex = nIndex + 1
        Loop

        ' Padding and then cutting keeps exactly 115 characters, whether the joined fields came
        ' out shorter or longer.
        sNewValCode = sNewValCode & New String("0"c, 115)
        sNewValCode = sNewValCode.Substring(0, 115)

        bFound = False
        ' msHistoryVal and each stored Vals are lists split on Chr(1) and compared position by
        ' position.
        Dim sVals() As String = Split(msHistoryVal, Chr(1))
        Dim sVals2() As String
        Dim sKey As String = "0"

        ' Candidates are rows whose first 22 characters match. Apostrophes are doubled to keep the
        ' SQL literal intact. Because rows are ordered by Code, sKey ends up holding the last
        ' candidate's code when nothing matches.
        Using dt As DataTable = gclsDbVal.DataTable("SELECT Code,Vals FROM SpeHistory WHERE LEFT([Code],22)='" & Replace(sNewValCode.Substring(0, 22), "'", "''") & "' ORDER BY Code;")
            If dt IsNot Nothing Then
                For i = 0 To dt.Rows.Count - 1
                    sKey = dt.Rows(i)("Code")
                    sVals2 = Split(dt.Rows(i)("Vals"), Chr(1))
                    ' Only rows with the same number of values are compared. A stored value whose
                    ' characters 4 to 6 are "025" counts as equal whatever the current value is.
                    If sVals.GetUpperBound(0) = sVals2.GetUpperBound(0) Then
                        For j = 0 To sVals2.GetUpperBound(0)
                            If Mid(sVals2(j), 4, 3) = "025" Then
                                Continue For
                            ElseIf sVals(j) <> sVals2(j) Then
                                Exit For
                            End If
                        Next
                        ' j passes the upper bound only when the inner loop finished without an
                        ' Exit For, meaning every compared value matched.
                        If j > sVals2.GetUpperBound(0) Then
                            sNewValCode = sKey
                            bFound = True
                            Exit For
                        End If
                    End If
                Next
                dt.Dispose()
            End If
        End Using

        ' The new sequence is the last candidate's final five digits plus one. With no candidate
        ' rows, sKey stays "0", giving "00001". A last key ending "00007" gives "00008".
        If bFound = False Then
            If Len(sKey) Then
                sNewValCode = Strings.Left(sNewValCode, 115) & VB6.Format(CInt(Strings.Right(sKey, 5)) + 1, "00000")
            Else
                sNewValCode = Strings.Left(sNewValCode, 115) & "00000"
            End If
        End If

        If Err.Number Then Err.Clear()
        Return sNewValCode
    End Function

    ''' <summary>
    ''' "-2" marks a cancelled result. Setting DialogResult closes a modally shown form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        msResultCode = "-2"
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number Then Err.Clear()
    End Sub

	''' <summary>
	''' Only a close started by the user gets the cancel code. Other close reasons leave
	''' msResultCode as it was.
	''' </summary>
	Private Sub formPackageSpe_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
		On Error Resume Next
		
		' × ボタン
		If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
			msResultCode = "-2"
		End If

        If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Finds the slot whose objSelf is the very same object (a reference comparison) and returns
	''' its index, or -1 when none of slots 0 to 8 holds it.
	''' </summary>
	Private Function GetIndexFromObject(ByVal obj As Object) As Integer
		On Error Resume Next
		
		Dim nIndex As Integer
		
		nIndex = 0
		Do Until nIndex > 8
			If mudObjects(nIndex).objSelf Is obj Then
				Exit Do
			End If
			nIndex = nIndex + 1
		Loop
		If nIndex > 8 Then nIndex = -1
		
		Return nIndex
	End Function
	
	''' <summary>
	''' Acts only when the committed text differs from msBeforeText, which gridCri_BeforeEdit
	''' stored. An edit that leaves the text unchanged sets no flags.
	''' </summary>
	Public Sub gridCri_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
		On Error Resume Next
		
		Dim grid As C1FlexGrid = sender

        gsProcName = "formPackageSpe.gridCri_AfterEdit"

		Dim sTmp As String = grid.Item(e.Row, e.Col)
        If msBeforeText <> sTmp Then
            mbGridCriEdited = True
            ' The EDIT column is used as a bit set. Text columns 2 to 5 add &H2 and turn columns 2
            ' to 6 of the row to the hand-entry colour. Price column 6 adds &H1. Existing bits are
            ' kept by the Or.
            Select Case e.Col
                Case 2, 3, 4, 5
                    grid.Item(e.Row, "EDIT") = ThatsNullInt(grid.Item(e.Row, "EDIT"), 0) Or &H2
                    SetGridForeColorOLE(grid, e.Row, 2, e.Row, 6, glColorHand)
                Case 6
                    grid.Item(e.Row, "EDIT") = ThatsNullInt(grid.Item(e.Row, "EDIT"), 0) Or &H1
                    ' The typed price is written back in display format. The sTmp value assigned
                    ' on the next line is not read again.
                    grid.Item(e.Row, e.Col) = GetNumFormat(VB6.Format(sTmp))
                    sTmp = CStr(ThatsNullCur(sTmp, 0))
            End Select
        End If

        ' Re-applies the IME mode, since the current column may have changed after editing.
        HandleGridIME(grid)

		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Row or column moves re-apply the IME mode. A load (Tag "LOADING"), a disabled grid or a row
	''' of -1 skip SetPropLinkObject.
	''' </summary>
	Public Sub gridCri_AfterRowColChange(ByVal eventSender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
		On Error Resume Next
		
		Dim grid As C1FlexGrid = eventSender
        HandleGridIME(grid)

        If ThatsNull(grid.Tag) <> "LOADING" Then
            If grid.Enabled Then
                If grid.Row > -1 Then
                    SetPropLinkObject(eventSender)
                End If
            End If
        End If

        If Err.Number Then Err.Clear()
	End Sub

    ''' <summary>
    ''' nEBoxVal is fixed at 10, which has bits 2 and 8 set and bits 1 and 4 clear. So PRICE and the
    ''' other columns stay editable while UNIT is always cancelled. nIndex is read from Tag but not
    ''' used.
    ''' </summary>
    Public Sub gridCri_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim grid As C1FlexGrid = sender
        On Error Resume Next

        Dim nIndex As Short = ThatsNullNum(grid.Tag, 0)
        Dim nEBoxVal As Integer = 10
        Select Case grid.Cols(e.Col).Name
            Case "PRICE"
                e.Cancel = ((nEBoxVal And 1) = 0 AndAlso (nEBoxVal And 2) = 0)
            Case "UNIT"
                If nEBoxVal And 8 Then
                    e.Cancel = True
                Else
                    e.Cancel = ((nEBoxVal And 2) = 0)
                End If
            Case Else
                e.Cancel = ((nEBoxVal And 2) = 0)
        End Select
        ' The current cell text is saved so that gridCri_AfterEdit can tell whether the edit
        ' changed anything.
        msBeforeText = ThatsNull(grid.Item(grid.Row, grid.Col))

        If Err.Number Then Err.Clear()
    End Sub
	
	''' <summary>
	''' Double-clicking a body row opens a detail picker for the row's CODE. Whatever the picker
	''' returns replaces the row's code, name, standard, unit and price.
	''' </summary>
	Public Sub gridCri_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
		On Error Resume Next
		
        Dim sTmp As String
		Dim nColor As Integer
		Dim grid As C1FlexGrid
		Dim sTmp2() As String
		
		grid = sender
        gsProcName = "formPackageSpe.gridCri_DblClick"
		With grid
            ' Clicks on fixed header rows are ignored, judged by the mouse row. The rest of the
            ' handler works on the current Row.
            If .MouseRow < .Rows.Fixed Then Exit Sub

            Dim nTmp As Short = ThatsNullNum(grid.Tag, 0)
            Dim nEBoxVal As Integer = 10

            If (nEBoxVal And 1) > 0 OrElse (nEBoxVal And 2) > 0 Then
                ' Any edit in progress is committed first, so it cannot overwrite the picked
                ' values afterwards.
                .FinishEditing()

                Dim sVal As String
                If (nEBoxVal And 8) = 0 Then
                    sVal = ""
                Else
                    sVal = .Item(.Row, "UNIT")
                End If

                Using frmCri As New formIntoCri
                    ' Because bit 8 of nEBoxVal is set, the row's current UNIT is passed to the
                    ' picker. An empty return means nothing was picked and the row is left alone.
                    sTmp = frmCri.ShowCriDetail(.Item(.Row, "CODE"), sVal)
                End Using

                If Len(sTmp) Then
                    sTmp2 = Split(sTmp, gsSep)

                    Dim sBeforeCode As String
                    sBeforeCode = .Item(.Row, "CODE")

                    ' The returned text, split on gsSep, must hold code, name, standard, unit and
                    ' price in that order. ANSWERSTAND is cleared because it belonged to the
                    ' previous code.
                    .Item(.Row, "CODE") = sTmp2(0)
                    .Item(.Row, "NAME") = sTmp2(1)
                    .Item(.Row, "STAND") = sTmp2(2)
                    .Item(.Row, "UNIT") = sTmp2(3)
                    .Item(.Row, "PRICE") = GetNumFormat(sTmp2(4))
                    .Item(.Row, "ANSWERSTAND") = ""

                    ' With nEBoxVal at 10, 10 And 4 is 0, so a picked row is marked eFalse.
                    If nEBoxVal And 4 Then
                        .Item(.Row, "EDIT") = genumGridCriEdited.eTrue
                    Else
                        .Item(.Row, "EDIT") = genumGridCriEdited.eFalse
                    End If

                    ' The text colour follows the code length: 10 gives colour 0, 11 gives the
                    ' arrow colour if STAND contains "⇒" and otherwise the land colour, 12 the
                    ' user colour, 14 the ken colour, and any other length the hand colour.
                    Select Case Len(sTmp2(0))
                        Case 10
                            nColor = 0
                        Case 11
                            If InStr(.Item(.Row, "STAND"), "⇒") Then
                                nColor = glColorArrow
                            Else
                                nColor = glColorLand
                            End If
                        Case 12
                            nColor = glColorUser
                        Case 14
                            nColor = glColorKen
                        Case Else
                            nColor = glColorHand
                    End Select

                    SetGridForeColorOLE(grid, .Row, 2, .Row, 6, nColor)
                End If
            End If
        End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Public Sub gridCri_Enter(ByVal sender As Object, ByVal e As EventArgs)
		On Error Resume Next
		
		Dim grid As C1FlexGrid = sender
        HandleGridIME(grid)

        If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Maps clipboard keys. Ctrl+C and Ctrl+Insert copy the selection's Clip text. Ctrl+X both
	''' copies and clears. Shift+Insert or Ctrl+V only enter edit mode, and only when the clipboard
	''' holds text. Delete clears the editor.
	''' </summary>
	Public Sub gridCri_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
		On Error Resume Next
		
		Dim flg_C As Boolean
		Dim flg_X As Boolean
		Dim flg_V As Boolean
		Dim grid As C1FlexGrid
		
		grid = sender
		
		If e.KeyCode = Keys.C And e.Control = True Then flg_C = True
		If e.KeyCode = Keys.X And e.Control = True Then flg_C = True
        If e.KeyCode = Keys.Insert And e.Control = True Then flg_C = True
        If e.KeyCode = Keys.V And e.Control = True Then flg_V = True
        If e.KeyCode = Keys.Insert And e.Shift = True Then flg_V = True
        If e.KeyCode = Keys.Delete Then flg_X = True
        If e.KeyCode = Keys.X And e.Control = True Then flg_X = True
        If flg_C = True Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(grid.Clip)
        End If
        If flg_V = True Then
            If Len(My.Computer.Clipboard.GetText()) Then
                grid.StartEditing()
            End If
        End If
        If flg_X = True Then
            ' Clearing goes through the editor, so the change still passes through
            ' gridCri_ValidateEdit and gridCri_AfterEdit.
            grid.StartEditing()
            grid.Editor.Text = ""
        End If

        If Err.Number Then Err.Clear()
    End Sub
	
	''' <summary>
	''' Price column 6 gets IME off for numeric entry. Every other column gets Hiragana input.
	''' </summary>
	Public Sub HandleGridIME(ByVal gridTarget As C1FlexGrid)
		On Error Resume Next
		
		With gridTarget
		
			Select Case .Col
				
				Case 6
					gridTarget.ImeMode = System.Windows.Forms.ImeMode.Off
				Case Else
					gridTarget.ImeMode = System.Windows.Forms.ImeMode.Hiragana
			End Select
			
		End With

        If Err.Number Then Err.Clear()
	End Sub

    ''' <summary>
    ''' Checks the editor text before it is committed. Name (column 3) must be non-blank and at most
    ''' 128 by GetLenB. Standard (column 4) is limited to 128 and unit (column 5) to 8. Price
    ''' (column 6) goes through CheckPriceErr.
    ''' </summary>
    Friend Sub gridCri_ValidateEdit(ByVal sender As Object, ByVal e As ValidateEditEventArgs)
        On Error Resume Next

        Dim sMsg As String = ""

        With DirectCast(sender, C1FlexGrid)
            Dim sNewVal As String = .Editor.Text
            Select Case e.Col
                Case 3
                    ' For the name, the length message is checked second and so wins. A blank name
                    ' can never also be too long.
                    If Len(Trim(sNewVal)) = 0 Then sMsg = "名称を入力して下さい。"
                    If GetLenB(sNewVal) > 128 Then sMsg = "名称が長すぎます。"
                Case 4
                    If GetLenB(sNewVal) > 128 Then sMsg = "規格が長すぎます。"
                Case 5
                    If GetLenB(sNewVal) > 8 Then sMsg = "単位が長すぎます。"
                Case 6
                    sMsg = CheckPriceErr(sNewVal)
            End Select
        End With

        ' Cancelling keeps the editor open with the rejected text, so the user must correct it or
        ' abandon the edit.
        If Len(sMsg) Then
            MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "入力エラー")
            e.Cancel = True
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns an empty string for an acceptable price, otherwise the message to show. Later checks
    ''' overwrite earlier messages.
    ''' </summary>
    Private Function CheckPriceErr(ByRef sValue As String) As String
        On Error Resume Next

        Dim i As Integer
        Dim sVal As String = ""
        On Error Resume Next

        If IsNumeric(sValue) Then

            ' CInt rounds the value. For input beyond Integer range it raises error 6, which
            ' Resume Next skips, leaving i at 0. So "3000000000" ends with the overflow message,
            ' and "-3000000000" also ends with it, replacing the negative-value message.
            i = CInt(sValue)
            If i > 100000000 Then sVal = "金額が大きすぎます。"
            If CDbl(sValue) < 0 Then sVal = "０以上の値を入力して下さい。"
            If Err.Number = 6 Then sVal = "値が大きすぎます。"
            If Len(sVal) = 0 Then
                ' At most two decimals are allowed: "12.345" has its point at position 3 and
                ' length 6, and 6 - 3 = 3 > 2 is rejected, while "12.34" gives 2 and passes.
                i = InStr(sValue, ".")
                If i Then
                    If Len(sValue) - i > 2 Then sVal = "小数点以下は２桁までで入力して下さい。"
                End If
            End If
        Else
            sVal = "数値を入力して下さい。"
        End If

        ' Any other error that produced no message yet is reported with its own description.
        If (Err.Number > 0 And sVal = "") Then sVal = Err.Description

        CheckPriceErr = sVal

        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Appends rows to the slot's grid from its Chr(1)-separated list. Each entry is either a plain
    ''' code or pipe-separated fields. Codes are expanded through GetCriDetail into one or more
    ''' rows. "NEWCODE;" entries create a single hand-entered row. Existing rows are not removed.
    ''' </summary>
    Private Sub LoadCriList(ByVal nIndex As Integer)
        On Error Resume Next

        Dim grid As C1FlexGrid = mudObjects(nIndex).objSelf
        Dim sStand As String
        Dim sAnswerText As String = ""
        Dim sNewCode() As String
        Dim sCriList() As String
        Dim sCode As String
        Dim sAnsCode As String = ""
        Dim sTmp As String
        Dim sStandardCode As String
        Dim sLandCode As String

        sStand = ""
        sStandardCode = ""
        ' The "LOADING" tag stops gridCri_AfterRowColChange from calling SetPropLinkObject while
        ' rows are being added. The tag is cleared at the end.
        grid.Tag = "LOADING"

        With mudObjects(nIndex)
            sCriList = .sCriList.Split(Chr(1))

            Dim i As Integer

            For i = 0 To sCriList.GetUpperBound(0)
                If sCriList(i).Length > 0 Then
                    If sCriList(i).Contains("|") Then
                        sNewCode = sCriList(i).Split("|"c)
                        sCode = sNewCode(0)
                        ' Each configured column index is used only when it is not -1 and lies
                        ' inside the split fields. Otherwise that value is empty. These values are
                        ' copied onto every row the entry produces.
                        If .nCriListAnswerTextCol > -1 AndAlso sNewCode.GetUpperBound(0) >= .nCriListAnswerTextCol Then
                            sAnswerText = sNewCode(.nCriListAnswerTextCol)
                        Else
                            sAnswerText = ""
                        End If
                        If .nCriListTargetCodeCol > -1 AndAlso sNewCode.GetUpperBound(0) >= .nCriListTargetCodeCol Then
                            sAnsCode = sNewCode(.nCriListTargetCodeCol)
                        Else
                            sAnsCode = ""
                        End If
                        If .nCriListAnswerStandCol > -1 AndAlso sNewCode.GetUpperBound(0) >= .nCriListAnswerStandCol Then
                            sStand = sNewCode(.nCriListAnswerStandCol)
                        Else
                            sStand = ""
                        End If
                        If .nCriListNewStandardCodeCol > -1 AndAlso sNewCode.GetUpperBound(0) >= .nCriListNewStandardCodeCol Then
                            sStandardCode = sNewCode(.nCriListNewStandardCodeCol)
                        Else
                            sStandardCode = ""
                        End If
                    Else
                        sCode = sCriList(i)
                        sAnswerText = ""
                        sAnsCode = ""
                        sStand = ""
                        sStandardCode = ""
                    End If

                    ' The test is case-insensitive and may match anywhere in the code text.
                    If sCode.ToUpper.IndexOf("NEWCODE;") = -1 Then
                        sTmp = GetCriDetail(sCode, True)

                        Dim sTmp2() As String

                        sTmp2 = Split(sTmp, gsSep)
                        ' GetCriDetail's result is read as records of six gsSep-separated fields:
                        ' index, code, name, standard, unit and price. At least one complete
                        ' record is needed.
                        If UBound(sTmp2) >= 5 Then
                            Dim j As Integer
                            For j = 0 To UBound(sTmp2) Step 6
                                ' Records whose code length is not 10, 11, 12 or 14 are skipped.
                                ' An empty index is stored as "0".
                                Select Case Len(sTmp2(j + 1))
                                    Case 10, 11, 12, 14
                                    Case Else
                                        Continue For
                                End Select
                                If Len(sTmp2(j)) = 0 Then sTmp2(j) = "0"

                                grid.Rows.Count = grid.Rows.Count + 1
                                Dim nRow As Integer = grid.Rows.Count - 1

                                '実行区分
                                grid.Item(nRow, "EDIT") = ""
                                '順序
                                grid.Item(nRow, "INDEX") = sTmp2(j)
                                'コード
                                grid.Item(nRow, "CODE") = sTmp2(j + 1)
                                '名称
                                grid.Item(nRow, "NAME") = sTmp2(j + 2)
                                '規格
                                grid.Item(nRow, "STAND") = sTmp2(j + 3)
                                '単位
                                grid.Item(nRow, "UNIT") = sTmp2(j + 4)
                                '単価
                                grid.Item(nRow, "PRICE") = GetNumFormat(sTmp2(j + 5))
                                '回答用文字列
                                grid.Item(nRow, "ANSWERTEXT") = sAnswerText
                                'ターゲットコード
                                grid.Item(nRow, "TARGETCODE") = sAnsCode
                                '回答用規格
                                grid.Item(nRow, "ANSWERSTAND") = sStand
                                '標準化コード
                                grid.Item(nRow, "NEWSTANDARDCODE") = sStandardCode
                            Next
                        End If
                    Else
                        Dim sNewArray() As String = sCode.Split(";"c)
                        ' The entry is read as "NEWCODE;name;standard;unit;price". Resizing to
                        ' five elements lets short entries leave the missing fields empty instead
                        ' of failing on the index.
                        ReDim Preserve sNewArray(4)
                        ' The slot's target standard code is preferred, falling back to the
                        ' entry's target code. It is mapped through Cri_PackageStand to the code
                        ' shown in the row.
                        sLandCode = .sTargetStandardCode
                        If sLandCode.Length = 0 Then sLandCode = sAnsCode
                        Using dt As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_PackageStand")
                            sLandCode = GetLandCodeFromStandardCode(sLandCode, dt)
                            dt.Dispose()
                        End Using

                        ' The hand-entered row gets INDEX 9999 and is flagged as edited (eTrue).
                        grid.Rows.Count = grid.Rows.Count + 1
                        Dim nRow As Integer = grid.Rows.Count - 1

                        '実行区分
                        grid.Item(nRow, "EDIT") = genumGridCriEdited.eTrue
                        '順序
                        grid.Item(nRow, "INDEX") = "9999"
                        'コード
                        grid.Item(nRow, "CODE") = sLandCode  '規格モデルから随意に入力された標準化コードを求める
                        '名称
                        grid.Item(nRow, "NAME") = sNewArray(1)
                        '規格
                        grid.Item(nRow, "STAND") = sNewArray(2)
                        '単位
                        grid.Item(nRow, "UNIT") = sNewArray(3)
                        '単価
                        grid.Item(nRow, "PRICE") = GetNumFormat(sNewArray(4))
                        '回答用文字列
                        grid.Item(nRow, "ANSWERTEXT") = sAnswerText
                        'ターゲットコード
                        grid.Item(nRow, "TARGETCODE") = sAnsCode
                        '回答用規格
                        grid.Item(nRow, "ANSWERSTAND") = sStand
                        '標準化コード
                        grid.Item(nRow, "NEWSTANDARDCODE") = sStandardCode

                    End If
                End If
            Next
        End With
        ' Colours are reapplied for the grid's enabled state after the load, and clearing Tag
        ' re-enables the row-change handling.
        SetGridEnabledColor(grid, grid.Enabled)
        grid.Tag = ""

        If Err.Number Then Err.Clear()
    End Sub

End Class

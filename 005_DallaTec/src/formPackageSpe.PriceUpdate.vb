' Recomputes and records price data on a package specification form whose on-screen objects are
' held in mudObjects, which is scanned at indexes 0 to 8. For the grid's current row,
' UpdateGridPrice first lets the other objects that share its target standard code apply their
' price, standard and unit formulas to that row. If the row's EDIT flags then show a change, it
' issues a new code through GetNewCriCode and adds the row to the used data. Labels sharing the
' standard code get a new standard code and outline text, and each step appends Chr(1)-terminated
' records to msHistoryVal. The text box handlers limit number-only boxes to digits and a decimal
' point and cut extra decimals, using mbEventPass to ignore the text changes they make themselves.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class formPackageSpe
	Inherits System.Windows.Forms.Form

    '히스토리 기록

    Private Sub UpdateGridPrice(ByVal nIndex As Integer)
        On Error Resume Next               '에러가 발생해도 다음라인을 실행함.
        ' objSelf is taken as the grid, and all reads and writes below act only on its current
        ' row.
        Dim fg As C1FlexGrid = mudObjects(nIndex).objSelf
        Dim nRow As Integer
        Dim nEdit As Integer
        Dim sCode As String
        Dim sName As String
        Dim sPrice As String
        Dim sStandard As String
        Dim sUnit As String

        gsProcName = "formPackageSpe.UpdateGridPrice"

        With fg
            nRow = .Row
            ' Only a data row is handled; a fixed header row or an out-of-range Row leaves both
            ' the grid and msHistoryVal untouched.
            If nRow >= .Rows.Fixed And nRow < .Rows.Count Then
                '같은 규격을 갖는 다른 개체들을 먼저 갱신하고
                Call UpdateGridPriceCheckOtherObject(nIndex)

                '수정되었다면 새 코드로 사용자료에 추가
                If ThatsNullInt(.Item(nRow, "EDIT")) <> 0 Then
                    ' EDIT is a set of bits, and UpdateGridPriceCheckOtherObject sets bit 2
                    ' whenever a formula rewrote price, standard or unit, which is why that call
                    ' has to run before this test.
                    nEdit = ThatsNullInt(.Item(nRow, "EDIT"))
                    If (nEdit And 2) <> 0 Then
                        ' A formula-changed row gets the next free code in its family, written
                        ' back to CODE so the grid and the used data agree; any other nonzero EDIT
                        ' value keeps the existing code but is still added.
                        sCode = GetNewCriCode(.Item(nRow, "CODE"))
                        .Item(nRow, "CODE") = sCode
                    Else
                        sCode = .Item(nRow, "CODE")
                    End If

                    sName = .Item(nRow, "NAME")
                    sStandard = .Item(nRow, "STAND")
                    sUnit = .Item(nRow, "UNIT")
                    sPrice = ThatsNullNum(.Item(nRow, "PRICE"))

                    Call AddUsedCri(sCode, sName, sStandard, sUnit, sPrice)
                Else
                    ' Unedited rows are not added to the used data but are still recorded in the
                    ' history below.
                    sCode = .Item(nRow, "CODE")
                    sName = .Item(nRow, "NAME")
                    sStandard = .Item(nRow, "STAND")
                    sUnit = .Item(nRow, "UNIT")
                    sPrice = ThatsNullNum(.Item(nRow, "PRICE"))
                End If

                ' Five records are appended, one per field, each being the object index as three
                ' digits, a fixed nine-character marker, the value and a Chr(1) terminator; index
                ' 4 with code ABC gives 004025100000ABC followed by Chr(1).
                msHistoryVal &= Format(nIndex, "000") & "02510" & "0000" & sCode & Chr(1)
                msHistoryVal &= Format(nIndex, "000") & "02610" & "0000" & sName & Chr(1)
                msHistoryVal &= Format(nIndex, "000") & "02710" & "0000" & sStandard & Chr(1)
                msHistoryVal &= Format(nIndex, "000") & "02810" & "0000" & sUnit & Chr(1)
                msHistoryVal &= Format(nIndex, "000") & "02910" & "0000" & sPrice & Chr(1)
            End If
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Applies the formulas of the other objects that share this object's target standard code to
    ''' the grid's current row, and refreshes the derived values held by matching labels.
    ''' </summary>
    Private Sub UpdateGridPriceCheckOtherObject(ByVal nIndex As Integer)
        On Error Resume Next               '에러가 발생해도 다음라인을 실행함.
        Dim sTargetStandardCode As String
        Dim fg As C1FlexGrid
        Dim nRow As Integer
        Dim i As Integer
        Dim sFormula As String

        sTargetStandardCode = mudObjects(nIndex).sTargetStandardCode
        fg = mudObjects(nIndex).objSelf
        nRow = fg.Row

        '화면에 나오는 물품중 규격이 같은 것을 찾아서 문자열에 수식을 계산한다.
        For i = 0 To 8
            ' The calling object itself is skipped so it is never updated from its own formulas.
            If i <> nIndex Then
                If mudObjects(i).sTargetStandardCode = sTargetStandardCode Then
                    Select Case mudObjects(i).eKind
                        Case menumObjectKind.eInputBox
                            ' Each formula receives the row's current price, the box's numeric
                            ' text, the row's standard text and the object's unit text; because
                            ' the price is read again before each formula, the standard and unit
                            ' formulas see the price just written.
                            sFormula = mudObjects(i).sTargetPriceFormula
                            If sFormula.Length > 0 Then
                                With CType(mudObjects(i).objSelf, TextBox)
                                    sFormula = CalcFormula(sFormula, ThatsNullNum(fg.Item(nRow, "PRICE")), _
                                                            ThatsNullNum(.Text), _
                                                            ThatsNull(fg.Item(nRow, "STAND")), _
                                                            mudObjects(i).sUnitText)
                                    ' The price result is stored even when the formula yields an
                                    ' empty string, whereas the standard and unit results below
                                    ' are stored only when non-empty.
                                    fg.Item(nRow, "PRICE") = ThatsNullNum(sFormula)
                                    ' Or 2 sets the bit that makes UpdateGridPrice issue a new
                                    ' code, while keeping any other EDIT bits.
                                    fg.Item(nRow, "EDIT") = ThatsNullInt(fg.Item(nRow, "EDIT")) Or 2
                                End With
                            End If

                            sFormula = mudObjects(i).sTargetStandFormula
                            If sFormula.Length > 0 Then
                                With CType(mudObjects(i).objSelf, TextBox)
                                    sFormula = CalcFormula(sFormula, ThatsNullNum(fg.Item(nRow, "PRICE")), _
                                                            ThatsNullNum(.Text), _
                                                            ThatsNull(fg.Item(nRow, "STAND")), _
                                                            mudObjects(i).sUnitText)
                                    ' An empty result leaves STAND and EDIT as they were.
                                    If sFormula.Length > 0 Then
                                        fg.Item(nRow, "STAND") = sFormula
                                        fg.Item(nRow, "EDIT") = ThatsNullInt(fg.Item(nRow, "EDIT")) Or 2
                                    End If
                                End With
                            End If

                            sFormula = mudObjects(i).sTargetUnitFormula
                            If sFormula.Length > 0 Then
                                With CType(mudObjects(i).objSelf, TextBox)
                                    sFormula = CalcFormula(sFormula, ThatsNullNum(fg.Item(nRow, "PRICE")), _
                                                            ThatsNullNum(.Text), _
                                                            ThatsNull(fg.Item(nRow, "STAND")), _
                                                            mudObjects(i).sUnitText)
                                    If sFormula.Length > 0 Then
                                        fg.Item(nRow, "UNIT") = sFormula
                                        fg.Item(nRow, "EDIT") = ThatsNullInt(fg.Item(nRow, "EDIT")) Or 2
                                    End If
                                End With
                            End If
                        Case menumObjectKind.eLabel
                            '변형 표준코드를 생성한다.
                            If mudObjects(i).sTargetStandardPriceFormula.Length > 0 Then
                                ' A label with a standard-price formula takes a fresh value from
                                ' the shared counter each time this runs.
                                mudObjects(i).sTargetNewStandardCode = GetNewStandardCode(sTargetStandardCode, i)
                            End If

                            If mudObjects(i).sTargetOutlineFormula.Length > 0 Then
                                With CType(mudObjects(i).objSelf, Label)
                                    ' Unlike the input box case, the label's text is passed
                                    ' through ThatsNull rather than converted to a number.
                                    mudObjects(i).sTargetOutline = CalcFormula(mudObjects(i).sTargetOutlineFormula, _
                                                            ThatsNullNum(fg.Item(nRow, "PRICE")), _
                                                            ThatsNull(.Text), _
                                                            ThatsNull(fg.Item(nRow, "STAND")), _
                                                            mudObjects(i).sUnitText)
                                End With
                            End If
                    End Select
                End If
            End If
        Next i
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Builds the next code in sOldCode's family by taking the greatest used code with the same
    ''' prefix and adding one to its last three digits; for old code 12345678901234 the prefix is
    ''' 1234567890, a used 1234567890003 gives 1234567890004, and with no match the result is
    ''' 1234567890001.
    ''' </summary>
    Private Function GetNewCriCode(ByVal sOldCode As String) As String
        On Error Resume Next                        '에러가 발생해도 다음라인을 실행함.
        Dim i As Integer
        Dim s12 As String
        Dim sNewCode As String

        gsProcName = "formPackageSpe.GetNewCriCode"

        s12 = sOldCode
        ' A fourteen-character code, or a thirteen-character code issued here, is cut to its
        ' ten-character prefix. Any other length is used whole as the prefix.
        If Len(s12) = 14 Or Len(s12) = 13 Then
            s12 = Microsoft.VisualBasic.Left(s12, 10)
        End If
        sNewCode = s12

        For i = 0 To gdtUsedCri.Rows.Count - 1
            ' Candidates are matched by prefix and then compared as strings, so the chosen code
            ' follows numeric order only while the candidates have equal length.
            If Microsoft.VisualBasic.Left(gdtUsedCri.Rows(i).Item("Code"), Len(s12)) = s12 Then
                If sNewCode < gdtUsedCri.Rows(i).Item("Code") Then
                    sNewCode = gdtUsedCri.Rows(i).Item("Code")
                End If
            End If
        Next i

        If s12 <> sNewCode Then
            s12 = sNewCode
        End If

        ' Padding and then cutting to thirteen leaves three trailing characters to increment; the
        ' addition is numeric, so 003 becomes 4 and is formatted back as 004, while a trailing 999
        ' becomes 1000 and yields a fourteen-character code.
        s12 = Microsoft.VisualBasic.Left(s12 & "0000", 13)
        s12 = Microsoft.VisualBasic.Left(s12, 10) & VB6.Format(CShort(Microsoft.VisualBasic.Right(s12, 3) + 1), "000")

        GetNewCriCode = s12
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Computes a price for a new package standard derived from sOldStandardCode, advances the
    ''' form's counter msNewStandardCode and records the new standard in the history; with an empty
    ''' formula nothing changes and the current counter value is returned.
    ''' </summary>
    Private Function GetNewStandardCode(ByVal sOldStandardCode As String, ByVal nIndex As Integer) As String
        On Error Resume Next                        '에러가 발생해도 다음라인을 실행함.
        Dim sFormula As String
        Dim s12 As String
        Dim nOldPrice As Decimal

        sFormula = mudObjects(nIndex).sTargetStandardPriceFormula
        s12 = ""
        nOldPrice = 0

        If sFormula.Length > 0 Then
            Dim oLabel As Label
            Select Case mudObjects(nIndex).eKind
                Case menumObjectKind.eLabel
                    oLabel = mudObjects(nIndex).objSelf
                    s12 = oLabel.Text
            End Select
            ' The old standard's price is read from Cri_PackageStand, with single quotes doubled
            ' so the code stays inside the SQL string literal.
            nOldPrice = gclsDbCri.ExecuteScalarDecimal("SELECT Price FROM Cri_PackageStand WHERE PStandCode='" & Replace(sOldStandardCode, "'", "''") & "'")
            ' The label's text is the numeric input and the standard argument is empty, since no
            ' grid row is involved here.
            sFormula = CalcFormula(sFormula, ThatsNullNum(nOldPrice), ThatsNullNum(s12), "", mudObjects(nIndex).sUnitText)
            ' The counter is kept as text and advanced numerically, so 000041 becomes 000042.
            msNewStandardCode = Format(ThatsNullNum(msNewStandardCode) + 1, "000000")

            ' The calculated price is kept only in the fifth record; these records use the same
            ' markers as UpdateGridPrice, holding the new code, fixed name and standard texts and
            ' an empty unit.
            msHistoryVal &= Format(nIndex, "000") & "025100000" & msNewStandardCode & Chr(1)
            msHistoryVal &= Format(nIndex, "000") & "026100000" & "Package" & Chr(1)
            msHistoryVal &= Format(nIndex, "000") & "027100000" & "NewStandardCode" & Chr(1)
            msHistoryVal &= Format(nIndex, "000") & "028100000" & Chr(1)
            msHistoryVal &= Format(nIndex, "000") & "029100000" & sFormula & Chr(1)
        End If

        GetNewStandardCode = msNewStandardCode
        If Err.Number <> 0 Then Err.Clear()
    End Function

    '숫자만 입력가능 스크립트--------------------------------------------------------------------------
    Private Sub txt_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next                        '에러가 발생해도 다음라인을 실행함.
        Dim t As TextBox
        t = sender
        t.SelectAll()
        ' Sets the flag so that the next mouse click in the box, which would otherwise place the
        ' caret and drop this selection, selects everything again once.
        mbTextBoxEnter = True
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        On Error Resume Next                        '에러가 발생해도 다음라인을 실행함.
        Dim s1 As Short
        Dim nIndex As Integer
        Dim t As TextBox

        ' The key becomes its character code, is filtered for number-only boxes and is written
        ' back; a rejected key comes back as 0 and is marked handled.
        s1 = Asc(e.KeyChar)
        t = sender
        ' GetIndexFromObject maps the sender back to its slot in mudObjects, whose flags decide
        ' how the box is filtered.
        nIndex = GetIndexFromObject(t)
        If mudObjects(nIndex).bInputNumOnly Then
            s1 = TenKeyOnly(s1, t)
        End If

        e.KeyChar = Chr(s1)

        If s1 = 0 Then
            e.Handled = True                   'KeyCode에 0을 대입하면 키입력이 무시된다.
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub txt_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next                        '에러가 발생해도 다음라인을 실행함.
        Dim t As TextBox
        t = sender
        ' Reselects only on the first click after entering, so later clicks can place the caret
        ' normally.
        If mbTextBoxEnter Then
            t.SelectAll()
            mbTextBoxEnter = False
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next                        '에러가 발생해도 다음라인을 실행함.
        Dim txt As TextBox = sender
        Dim nIndex As Integer
        nIndex = GetIndexFromObject(txt)
        gsProcName = "formPackageSpe.txt_Change"

        Dim nIndexMax As Short
        Dim i As Short
        Dim nSelStart As Short
        Dim yDot As Boolean
        Dim nRound As Short
        Dim sString As String
        Dim bOldEventPass As Boolean

        ' mbEventPass is raised while this handler rewrites the text itself, so the assignment
        ' further down does not re-enter the filtering.
        If Not mbEventPass Then
            sString = txt.Text
            nSelStart = txt.SelectionStart

            '숫자만 입력하게 할 텍스트 박스인 경우.
            If mudObjects(nIndex).bInputNumOnly Then
                ' Invalid text is cut from the end until what remains is numeric, so 12a becomes
                ' 12; a lone dot is let through so a decimal can be started.
                If sString <> "." And Not IsNumeric(sString) Then
                    For i = Len(sString) To 1 Step -1
                        sString = Microsoft.VisualBasic.Left(sString, i - 1)
                        If IsNumeric(sString) Then Exit For
                    Next i

                    ' If no numeric prefix exists, the loop ends with i at zero, and the whole
                    ' text is selected afterwards so that the next key replaces it.
                    If i <= 0 Then
                        yDot = True
                    End If
                End If

                '반올림 자리수~~~~~~~~~~~~
                nRound = mudObjects(nIndex).nInputNumRound
                ' nRound Mod 10 is the number of decimals kept, and extra digits are cut, not
                ' rounded; with nRound 2, 3.14159 has five decimals and keeps 7 minus 5 plus 2 = 4
                ' characters, giving 3.14.
                If nRound > 0 Then
                    nIndexMax = InStr(sString, ".")
                    If nIndexMax <> 0 Then nIndexMax = Len(sString) - nIndexMax

                    If nIndexMax > nRound Mod 10 Then
                        sString = Microsoft.VisualBasic.Left(sString, Len(sString) - nIndexMax + nRound Mod 10)
                    End If

                    ' Empty text becomes 0, padded to nRound decimals when nRound is below 10, so
                    ' nRound 2 shows 0.00.
                    If Len(sString) = 0 Then
                        sString = "0"
                        If nRound < 10 Then sString = sString & "." & New String("0"c, nRound)
                    End If
                Else
                    ' With no decimal setting, the text is replaced by its integer conversion.
                    sString = ThatsNullInt(sString)
                End If

                ' The previous flag value is restored rather than cleared, so a caller that had
                ' already raised it keeps it raised.
                bOldEventPass = mbEventPass                 '이전값 저장
                mbEventPass = True                          '재진입 시 이벤트 무시
                txt.Text = sString
                ' Otherwise the caret is put back where it was, since assigning Text resets it.
                If yDot Then
                    txt.SelectionStart = 0
                    txt.SelectionLength = Len(sString)
                Else
                    txt.SelectionStart = nSelStart
                End If
                mbEventPass = bOldEventPass                 '이전값 복구
                sString = ThatsNullCur(sString)             '문자열을 화폐스타일로 변환
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Function TenKeyOnly(ByRef KeyAscii As Short, ByRef cTextBox As Control) As Short
        On Error Resume Next                        '에러가 발생해도 다음라인을 실행함.
        Dim yNumPass As Boolean

        yNumPass = False
        ' Control codes 0 to 10, digits and the dot are allowed; anything else, including the
        ' minus sign, leaves the function's default return of 0, which txt_KeyPress treats as a
        ' rejected key.
        Select Case KeyAscii
            Case 0 To 10                        '제어문자(백스페이스 등) 허용
                yNumPass = True
            Case 48 To 57                       '0~9 허용
                yNumPass = True
            Case 45                             '음수 허용안함. 제거시 yNumPass = True로 수정
                yNumPass = False
            Case 46                             '단 오직 소숫점 허용
                yNumPass = True
        End Select

        If yNumPass Then TenKeyOnly = KeyAscii
        If Err.Number <> 0 Then Err.Clear()
    End Function

End Class

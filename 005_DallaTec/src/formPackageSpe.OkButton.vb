' Runs when OK is clicked. It reads the answers from the nine controls described by mudObjects and
' joins them into two stand strings. It then picks the first row of dtSpe whose answer columns
' agree with those answers, and copies the existing Val row into a new Val record with a derived
' code. Detail rows for that record come from the spec row's quantity columns. Grid, input-box and
' label entries in mudObjects decide each detail row's land code, outline and standard code. All
' writes after the source row is read share one gclsDbVal transaction, and a SpeHistory row is
' added when msHistoryVal holds text. GetLandCodeFromStandardCode gives the fallback land code
' from the Cri_PackageStand table, which is read once.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms

Partial Public Class formPackageSpe
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result reaches the caller in two ways: DialogResult is set to OK and msResultCode is set
    ''' to the new Val code. Neither is set when no spec row matches or when the transaction fails.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Until the transaction begins, a failing statement is skipped and the following steps
        ' still run.
        On Error Resume Next

        Dim i As Integer
        Dim j As Integer
        Dim sTargetValTable As String
        Dim vValList() As Object
        Dim sNewValCode As String
        Dim sStand As String
        Dim sStand2 As String
        Dim bFirst As Boolean
        Dim sText As String
        Dim cboTemp As ComboBox
        Dim optTemp As userOptionBox
        Dim txtTemp As System.Windows.Forms.TextBox
        Dim c1GridTemp As C1FlexGrid
        Dim chkTemp As System.Windows.Forms.CheckBox

        'Vals変更

        sTargetValTable = "Val" & msValCode.Substring(0, 3)    'Val みたいなもの

        ' Both stand strings start as a single space, so each piece, which begins with its own
        ' space, can be appended. The first space is trimmed at the end. bFirst switches output
        ' from sStand to sStand2 and never switches back.
        bFirst = True
        sStand = " "
        sStand2 = " "

        '変更する Val の Stand と Stand2 を書き換える

        For i = 0 To 8  '変更対象のコントロールをループ
            ' sText becomes a piece of the stand string, and sAnswerText is what the spec row
            ' search compares. Each control kind fills the two differently, so one control can add
            ' to the stand without constraining the search.
            sText = ""
            Select Case mudObjects(i).eKind
                Case menumObjectKind.eComboBox
                    cboTemp = CType(mudObjects(i).objSelf, ComboBox)
                    sText = cboTemp.Text
                    mudObjects(i).sAnswerText = sText
                Case menumObjectKind.eOptionButton
                    optTemp = CType(mudObjects(i).objSelf, userOptionBox)
                    sText = optTemp.ItemText(optTemp.ListIndex)
                    mudObjects(i).sAnswerText = sText
                ' Input boxes add their text plus the unit to the stand but clear sAnswerText.
                ' Because of this they never narrow the choice of spec row.
                Case menumObjectKind.eInputBox
                    txtTemp = CType(mudObjects(i).objSelf, TextBox)
                    sText = txtTemp.Text & mudObjects(i).sUnitText
                    mudObjects(i).sAnswerText = ""
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                    c1GridTemp = CType(mudObjects(i).objSelf, C1FlexGrid)
                    ' When bCriListNotAddStand is set the grid adds nothing to the stand. Nothing
                    ' is added either when no data row is selected, that is, when Row is still
                    ' inside the fixed header rows.
                    If mudObjects(i).bCriListNotAddStand = False Then
                        If c1GridTemp.Row >= c1GridTemp.Rows.Fixed Then
                            sText = CStr(c1GridTemp.Item(c1GridTemp.Row, "STAND"))
                            If mudObjects(i).nCriListAnswerStandCol > -1 Then
                                ' ANSWERSTAND replaces STAND only when an answer-stand column is
                                ' configured, EDIT is below 2 (null counts as 0) and ANSWERSTAND
                                ' is not empty.
                                If ThatsNullInt(c1GridTemp.Item(c1GridTemp.Row, "EDIT"), 0) < 2 Then
                                    If ThatsNull(c1GridTemp.Item(c1GridTemp.Row, "ANSWERSTAND")).Length > 0 Then
                                        sText = CStr(c1GridTemp.Item(c1GridTemp.Row, "ANSWERSTAND"))
                                    End If
                                End If
                            End If
                            If mudObjects(i).bCriShowCheckAdd = True Then
                                chkTemp = CType(mudObjects(i).objCheckCri, System.Windows.Forms.CheckBox)
                                If chkTemp.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                                    ' An unchecked add-checkbox replaces the grid's value with the
                                    ' label text, minus "規格", followed by "不要". With no checkbox
                                    ' shown, a disabled grid adds nothing.
                                    sText = mudObjects(i).sLabelText.Replace("規格", "").Trim & "不要"
                                End If
                            Else
                                If c1GridTemp.Enabled = False Then
                                    sText = ""
                                End If
                            End If
                        End If
                    End If
                    If mudObjects(i).nCriListAnswerTextCol = -1 Then
                        mudObjects(i).sAnswerText = ""
                    Else
                        ' When the grid is disabled and an answer-text column is configured,
                        ' sAnswerText is not assigned here and keeps the value it already held.
                        If c1GridTemp.Enabled = True Then
                            mudObjects(i).sAnswerText = CStr(c1GridTemp.Item(c1GridTemp.Row, "ANSWERTEXT"))
                        End If
                    End If
                Case Else
                    mudObjects(i).sAnswerText = ""
            End Select
            If sText <> "" Then
                sText = sText.Trim
                ' Dash-only answers are dropped. Yes/no answers are prefixed with the label, with
                ' "の有無" removed. 可/不可/必要/不要 get the full label. Every piece is converted to narrow
                ' width and given a leading space. For example, label "穴の有無" with answer "有り"
                ' gives " 穴有り".
                Select Case sText    'チェックリストに入れないものはブランクにする
                    Case "-", "", "－", "‐"
                        sText = ""
                    Case "無し"
                        sText = " " & StrConv(Trim(Replace(mudObjects(i).sLabelText, "の有無", "", compare:=CompareMethod.Binary) & sText), vbNarrow, 0)
                    Case "有り"
                        sText = " " & StrConv(Trim(Replace(mudObjects(i).sLabelText, "の有無", "", compare:=CompareMethod.Binary) & sText), vbNarrow, 0)
                    Case "可", "不可", "必要", "不要"
                        sText = " " & StrConv(Trim(mudObjects(i).sLabelText & sText), vbNarrow, 0)
                    Case Else
                        If Strings.Left(sText, 3) = "有り(" Then
                            sText = " " & StrConv(Trim(Replace(mudObjects(i).sLabelText, "の有無", "", compare:=CompareMethod.Binary) & sText), vbNarrow, 0)
                        ElseIf Strings.Left(sText, 3) = "無し(" Then
                            sText = " " & StrConv(Trim(Replace(mudObjects(i).sLabelText, "の有無", "", compare:=CompareMethod.Binary) & sText), vbNarrow, 0)
                        Else
                            sText = " " & StrConv(Trim(sText), vbNarrow, 0)
                        End If
                End Select
                ' The split is measured by mdlProc.GetLenB on the text so far plus the new piece.
                ' Once that reaches 128, this piece and every later one go to sStand2, even if a
                ' later piece is short.
                If mdlProc.GetLenB(sStand & sText) >= 128 Then bFirst = False
                If bFirst Then
                    sStand = sStand & sText
                Else
                    sStand2 = sStand2 & sText
                End If
            End If
        Next
        sStand = sStand.Trim
        sStand2 = sStand2.Trim

        'Spe から Data を拾ってきて、 Val を作る
        'select from spe を読む

        For i = 0 To dtSpe.Rows.Count - 1
            ' Only rows with DataOrder above 100 are searched. A row matches when every non-empty
            ' sAnswerText equals its column J1..J9; an empty answer matches anything.
            If ThatsNullNum(dtSpe.Rows.Item(i).Item("DataOrder"), 0) > 100 Then
                For j = 0 To 8
                    If mudObjects(j).sAnswerText.Length > 0 Then
                        If ThatsNull(dtSpe.Rows.Item(i).Item("J" & CStr(j + 1))) <> mudObjects(j).sAnswerText Then
                            Exit For
                        End If
                    End If
                Next
                ' j reaches 9 only when the inner loop runs to the end without a mismatch. The
                ' outer loop then stops, leaving i on the matching row.
                If j > 8 Then Exit For
            End If
        Next

        ' With no matching row, i equals the row count and the click does nothing. No database
        ' change is made and the dialog stays open.
        If i >= dtSpe.Rows.Count Then Exit Sub

        ' The candidate code is msValCode followed by DataOrder padded to five digits; for
        ' example, DataOrder 123 gives "00123". GetNewValCode then receives this candidate.
        sNewValCode = msValCode & Format(dtSpe.Rows.Item(i).Item("DataOrder"), "00000")
        sNewValCode = GetNewValCode(sNewValCode)

        ' The new record copies every column of the source Val row, taken from the row whose Code
        ' is msValCode. Quotes are doubled so the code can sit inside the SQL literal.
        Using dtVal As DataTable = gclsDbVal.DataTable("SELECT * FROM " & sTargetValTable & " WHERE Code='" & Replace(msValCode, "'", "''") & "'")
            vValList = dtVal.Rows(0).ItemArray
            dtVal.Dispose()
        End Using

        '既に登録してあるときは消す
        gclsDbVal.BeginTrans()
        ' From here a failing step rolls the whole transaction back and is reported, and the
        ' dialog stays open.
        On Error GoTo ErrorRollback

        ' Any record already stored under the new code is removed, together with its detail rows
        ' in the table with the extra "s". A repeated OK therefore replaces the data instead of
        ' duplicating it.
        gclsDbVal.Execute("DELETE * FROM " & sTargetValTable & " WHERE Code='" & Replace(sNewValCode, "'", "''") & "';")
        gclsDbVal.Execute("DELETE * FROM " & sTargetValTable & "s WHERE ValCode='" & Replace(sNewValCode, "'", "''") & "';")


        ' Columns are first copied by position from the source row, and then the named fields are
        ' overwritten. Because of this order the new Code, stands and price win over the copied
        ' values.
        gclsDbVal.AddNew(sTargetValTable)
        For j = 0 To vValList.Length - 1
            gclsDbVal.AddData(j, vValList(j))
        Next
        gclsDbVal.AddData("Special", "")
        gclsDbVal.AddData("Code", sNewValCode)
        gclsDbVal.AddData("vStand", sStand)
        gclsDbVal.AddData("vStand2", sStand2)
        gclsDbVal.AddData("Outline", "")
        gclsDbVal.AddData("MakeDay", "")
        gclsDbVal.AddData("PackageStandardPrice", ThatsNullNum(dtSpe.Rows.Item(i).Item("StandardPrice"), 0))
        gclsDbVal.AddUpdate()

        'Outline取得
        For j = 0 To 8
            ' A comma-separated sTargetStandardCode is narrowed to one code. The candidates are
            ' tried in order against columns 27 to 38 of the matched spec row, and the first one
            ' found there is kept, otherwise the first candidate. For example, "A,B" with "B" in
            ' column 30 gives "B". A value with no comma is left unchanged.
            Select Case mudObjects(j).eKind
                Case menumObjectKind.eInputBox, menumObjectKind.eCriGrid, menumObjectKind.eLabel
                    ' This runs unless the value starts with a comma. The resolved code is written
                    ' back into mudObjects and used later to match detail columns.
                    If mudObjects(j).sTargetStandardCode.IndexOf(",") <> 0 Then
                        Dim ary() As String = mudObjects(j).sTargetStandardCode.Split(","c)
                        Dim sA As String = ""
                        For k As Integer = 0 To ary.GetUpperBound(0)
                            Dim l As Integer = 27
                            Do
                                If ary(k) = ThatsNull(dtSpe.Rows.Item(i).Item(l)) Then
                                    sA = ThatsNull(dtSpe.Rows.Item(i).Item(l))
                                    Exit Do
                                End If
                                l = l + 1
                            Loop Until l > 38 '(27〜38項)
                            If sA.Length > 0 Then Exit For
                        Next
                        If sA.Length = 0 Then sA = ary(0)
                        mudObjects(j).sTargetStandardCode = sA
                    End If
            End Select
        Next

        ' dtCri is loaded once so that GetLandCodeFromStandardCode can look up land codes in
        ' memory. nID numbers the detail rows from 1 in the order they are written.
        Using dtCri As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_PackageStand")
            Dim nID As Integer = 1

            ' Columns 12 to 26 of dtSpe are the quantity columns. KPER, RPER, ZPER and SPER always
            ' write a row with a fixed code, even when the quantity is zero. Every other column,
            ' and SPER as well, writes a row only when its quantity is not zero.
            For k As Integer = 12 To 26 'k番目がそれぞれCri項目(現状は3項目*5=15項目)
                '規格数は必要項目に規格が有る時のみ取得する
                Select Case dtSpe.Columns(k).ColumnName.ToUpper
                    Case "KPER"

                        gclsDbVal.AddNew(sTargetValTable & "s")
                        gclsDbVal.AddData("ValCode", sNewValCode)
                        gclsDbVal.AddData("ID", nID)
                        gclsDbVal.AddData("Code", "0000000101") 'Codeは固定であるべきだと思われ。。。
                        gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows.Item(i).Item(k), 0))
                        gclsDbVal.AddUpdate()
                        nID += 1
                    Case "RPER"

                        gclsDbVal.AddNew(sTargetValTable & "s")
                        gclsDbVal.AddData("ValCode", sNewValCode)
                        gclsDbVal.AddData("ID", nID)
                        gclsDbVal.AddData("Code", "0000000102") 'Codeは固定であるべきだと思われ。。。
                        gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows.Item(i).Item(k), 0))
                        gclsDbVal.AddUpdate()
                        nID += 1
                    Case "ZPER"

                        gclsDbVal.AddNew(sTargetValTable & "s")
                        gclsDbVal.AddData("ValCode", sNewValCode)
                        gclsDbVal.AddData("ID", nID)
                        gclsDbVal.AddData("Code", "0000000103") 'Codeは固定であるべきだと思われ。。。
                        gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows.Item(i).Item(k), 0))
                        gclsDbVal.AddUpdate()
                        nID += 1
                    Case Else
                        If dtSpe.Columns(k).ColumnName.ToUpper = "SPER" Then

                            gclsDbVal.AddNew(sTargetValTable & "s")
                            gclsDbVal.AddData("ValCode", sNewValCode)
                            gclsDbVal.AddData("ID", nID)
                            gclsDbVal.AddData("Code", "0000000104") 'Codeは固定であるべきだと思われ。。。
                            gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows.Item(i).Item(k), 0))
                            gclsDbVal.AddUpdate()
                            nID += 1
                        End If
                        If ThatsNullNum(dtSpe.Rows.Item(i).Item(k), 0) <> 0 Then
                            ' The code column is found by name, with PER replaced by CODE; for
                            ' example, column "APER" reads its standard code from "ACODE".
                            Dim sCode As String = dtSpe.Columns(k).ColumnName.ToUpper
                            sCode = Replace(sCode, "PER", "CODE", 1, -1, CompareMethod.Binary)
                            Dim sTargetCode As String = ThatsNull(dtSpe.Rows.Item(i).Item(sCode))
                            Dim sNewCode As String = sTargetCode
                            Dim sLandCode As String = ""
                            Dim sOutline As String = ""
                            Dim bDone As Boolean = False

                            ' Every object is checked, so when several match, the last one to
                            ' match decides sLandCode, sNewCode and sOutline.
                            For j = 0 To 8
                                Select Case mudObjects(j).eKind
                                    Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                                        Dim c1FGTemp As C1FlexGrid = CType(mudObjects(j).objSelf, C1FlexGrid)
                                        If c1FGTemp.Row >= c1FGTemp.Rows.Fixed Then
                                            ' A grid bound to this standard code gives the CODE of
                                            ' its selected row. An unchecked add-checkbox replaces
                                            ' it with a fixed code and a "不要" outline. Otherwise a
                                            ' grid whose TARGETCODE column equals the code can
                                            ' supply the land code.
                                            If mudObjects(j).sTargetStandardCode = sTargetCode Then
                                                sLandCode = CStr(c1FGTemp.Item(c1FGTemp.Row, "CODE"))
                                                Dim chkCriTemp As System.Windows.Forms.CheckBox
                                                If mudObjects(j).bCriShowCheckAdd = True Then
                                                    chkCriTemp = CType(mudObjects(j).objCheckCri, System.Windows.Forms.CheckBox)
                                                    If chkCriTemp.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                                                        sLandCode = "0000000105"
                                                        sOutline = mudObjects(j).sLabelText.Replace("規格", "").Trim & "不要"
                                                    End If
                                                End If
                                            Else
                                                If mudObjects(j).nCriListTargetCodeCol > -1 Then
                                                    If c1FGTemp.Item(c1FGTemp.Row, "TARGETCODE") = sTargetCode Then
                                                        sLandCode = CStr(c1FGTemp.Item(c1FGTemp.Row, "CODE"))
                                                    End If
                                                End If
                                            End If
                                            ' NEWSTANDARDCODE overrides the standard code stored
                                            ' on the detail row only when it is filled in and the
                                            ' row's TARGETCODE matches.
                                            If c1FGTemp.Item(c1FGTemp.Row, "TARGETCODE") = sTargetCode Then
                                                If ThatsNull(c1FGTemp.Item(c1FGTemp.Row, "NEWSTANDARDCODE")).Length > 0 Then
                                                    sNewCode = CStr(c1FGTemp.Item(c1FGTemp.Row, "NEWSTANDARDCODE"))
                                                End If
                                            End If
                                        End If
                                    Case menumObjectKind.eInputBox
                                        ' An input box creates its own land code only when no
                                        ' eCriGrid object shares its standard code; eCriGrid2 does
                                        ' not block it.
                                        If mudObjects(j).sTargetStandardCode = sTargetCode Then
                                            Dim bNotAdd As Boolean = False
                                            For l As Integer = 0 To 8
                                                If mudObjects(l).sTargetStandardCode = sTargetCode Then
                                                    If mudObjects(l).eKind = menumObjectKind.eCriGrid Then
                                                        bNotAdd = True
                                                    End If
                                                End If
                                            Next
                                            If bNotAdd = False Then
                                                Dim sLandCodeTemp As String = ""
                                                Dim sBeforeCriCode As String = ""
                                                Dim sBeforeStandard As String = ""
                                                Dim sBeforeUnit As String = ""
                                                Dim sBeforeQuantity As String = ""
                                                sLandCodeTemp = gclsDbCri.ExecuteScalarString("SELECT LandCode FROM Cri_PackageStand WHERE PStandCode='" & Replace(sTargetCode, "'", "''") & "'")
                                                Dim sTemp As String = GetCriDetail(sLandCodeTemp, True)
                                                Dim sCriTemp() As String
                                                sCriTemp = Split(sTemp, gsSep)
                                                ' The detail string from GetCriDetail is split on
                                                ' gsSep. Fields 2 to 5 are used only when there are
                                                ' at least six parts; otherwise the values stay
                                                ' empty.
                                                If UBound(sCriTemp) >= 5 Then
                                                    sBeforeCriCode = sCriTemp(2)
                                                    sBeforeStandard = sCriTemp(3)
                                                    sBeforeUnit = sCriTemp(4)
                                                    sBeforeQuantity = sCriTemp(5)
                                                End If
                                                ' The price formula runs first and replaces the
                                                ' quantity, so the stand and unit formulas see the
                                                ' new quantity. Stand and unit are replaced only
                                                ' when their formula returns text.
                                                If mudObjects(j).sTargetPriceFormula.Length > 0 Then
                                                    txtTemp = CType(mudObjects(j).objSelf, TextBox)
                                                    sTemp = CalcFormula(mudObjects(j).sTargetPriceFormula, sBeforeQuantity, ThatsNullNum(txtTemp.Text, 0), sBeforeStandard, sBeforeUnit)
                                                    sBeforeQuantity = CStr(ThatsNullNum(sTemp, 0))
                                                End If
                                                If mudObjects(j).sTargetStandFormula.Length > 0 Then
                                                    txtTemp = CType(mudObjects(j).objSelf, TextBox)
                                                    sTemp = CalcFormula(mudObjects(j).sTargetStandFormula, sBeforeQuantity, ThatsNullNum(txtTemp.Text, 0), sBeforeStandard, sBeforeUnit)
                                                    If sTemp.Length > 0 Then sBeforeStandard = sTemp
                                                End If
                                                If mudObjects(j).sTargetUnitFormula.Length > 0 Then
                                                    txtTemp = CType(mudObjects(j).objSelf, TextBox)
                                                    sTemp = CalcFormula(mudObjects(j).sTargetUnitFormula, sBeforeQuantity, ThatsNullNum(txtTemp.Text, 0), sBeforeStandard, sBeforeUnit)
                                                    If sTemp.Length > 0 Then sBeforeUnit = sTemp
                                                End If
                                                sLandCode = GetNewCriCode(sLandCodeTemp)
                                                AddUsedCri(sLandCode, sBeforeCriCode, sBeforeStandard, sBeforeUnit, sBeforeQuantity)
                                                ' Each value is appended to msHistoryVal as the
                                                ' object index in three digits, a fixed field tag,
                                                ' "0000" and the value, ended by ChrW(1). For
                                                ' example, j=4 starts with "004".
                                                msHistoryVal &= Format(j, "000") & "02510" & "0000" & sLandCode & ChrW(1)
                                                msHistoryVal &= Format(j, "000") & "02610" & "0000" & sBeforeCriCode & ChrW(1)
                                                msHistoryVal &= Format(j, "000") & "02710" & "0000" & sBeforeStandard & ChrW(1)
                                                msHistoryVal &= Format(j, "000") & "02810" & "0000" & sBeforeUnit & ChrW(1)
                                                msHistoryVal &= Format(j, "000") & "02910" & "0000" & sBeforeQuantity & ChrW(1)
                                            End If
                                        End If
                                    Case menumObjectKind.eLabel
                                        If mudObjects(j).sTargetStandardCode = sTargetCode Then
                                            ' A label supplies its prepared new standard code and
                                            ' outline only when the matching formula text is set.
                                            If mudObjects(j).sTargetStandardPriceFormula.Length > 0 Then
                                                sNewCode = mudObjects(j).sTargetNewStandardCode
                                            End If
                                            If mudObjects(j).sTargetOutlineFormula.Length > 0 Then
                                                sOutline = mudObjects(j).sTargetOutline
                                            End If
                                        End If
                                End Select
                            Next
                            ' When nothing above set a land code, it is looked up from the
                            ' standard code in the cached Cri_PackageStand table.
                            If sLandCode = "" Then sLandCode = GetLandCodeFromStandardCode(sTargetCode, CType(dtCri, DataTable))

                            gclsDbVal.AddNew(sTargetValTable & "s")
                            gclsDbVal.AddData("ValCode", sNewValCode)
                            gclsDbVal.AddData("ID", nID)
                            gclsDbVal.AddData("Code", sLandCode)
                            gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows.Item(i).Item(k), 0))
                            gclsDbVal.AddData("Outline", sOutline)
                            gclsDbVal.AddData("PackageStandardCode", sNewCode)
                            gclsDbVal.AddUpdate()
                            nID += 1
                        End If
                End Select
            Next
            dtCri.Dispose()
        End Using

        ' msHistoryVal is a form field, and this method only appends to it. The SpeHistory row for
        ' the new code is replaced whenever the field holds any text.
        If msHistoryVal.Length > 0 Then
            gclsDbVal.Execute("DELETE * FROM SpeHistory WHERE Code='" & Replace(sNewValCode, "'", "''") & "';")
            gclsDbVal.AddNew("SpeHistory")
            gclsDbVal.AddData("Special", msSpeCode)
            gclsDbVal.AddData("Code", sNewValCode)
            gclsDbVal.AddData("History", "PACKAGE")
            gclsDbVal.AddData("Vals", msHistoryVal)
            gclsDbVal.AddUpdate()
        End If

        ' Nothing is committed until every row above has been written.
        gclsDbVal.CommitTrans()

        Me.DialogResult = DialogResult.OK
        msResultCode = sNewValCode
        ' Returning here keeps the success path from falling into the rollback handler below.
        Exit Sub
ErrorRollback:
        ' DialogResult and msResultCode are left unset on failure, and the error text is shown to
        ' the user.
        gclsDbVal.Rollback()
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
    End Sub

    ''' <summary>
    ''' Returns the LandCode of the first Cri_PackageStand row whose PStandCode matches, or
    ''' "0000000100" when none matches. It returns "" when no table is passed, and the table itself
    ''' is only read.
    ''' </summary>
    Private Function GetLandCodeFromStandardCode(ByVal sStandardCode As String, ByRef dtCriPackageSource As DataTable) As String
        On Error Resume Next

        GetLandCodeFromStandardCode = ""
        If dtCriPackageSource IsNot Nothing Then
            ' DataTable.Select takes filter syntax, so quotes are doubled here just as they are in
            ' the SQL strings.
            Dim dRows() As DataRow = dtCriPackageSource.Select("PStandCode='" & Replace(sStandardCode, "'", "''") & "'")
            If dRows Is Nothing OrElse dRows.Length = 0 Then
                GetLandCodeFromStandardCode = "0000000100"
            Else
                GetLandCodeFromStandardCode = CStr(dRows(0).Item("LandCode"))
            End If
        End If

        ' Clearing Err means an error swallowed here is not seen by the caller, which is running
        ' under its own error handler.
        If Err.Number Then Err.Clear()
    End Function
End Class

' Builds price-table records from the form's controls and handles the criteria grid's row changes,
' edit permissions and price-code checks. G_ValOutput walks the controls in mcCtr inside one
' database transaction. A type-12 control supplies the upper detail row, and a type-13 control
' supplies the lower detail rows. Both go to a table pair whose name suffix comes from the upper
' row. The grid handlers share form state in mcCtr, mbEventPass and msBeforeText: a row change
' copies the selected row into controls, and edits are allowed per column by flag bits held in
' control 24.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class formSpe
    Inherits System.Windows.Forms.Form

    Public Sub G_ValOutput()
        '代価表更新処理

        On Error Resume Next

        Dim sCriDetail() As String
        Dim sCriInfo() As String

        Dim nNum, Ctr As Short

        Dim nNum2 As Short
        Dim nCnt As Short

        Dim sZappi2 As String
        Dim sValName() As String

        Dim vNum As String

        Dim rs2, rs6 As DataTable

        sZappi2 = ""
        vNum = ""

        gsProcName = "formSpe.G_ValOut"
        gClsSpe.G_ProgressProc(gsSpeCode, "代価表を作成中...")

        ' Errors are ignored until the transaction starts; after that any error jumps to
        ' ErrorRollback, so a partly written table is undone.
        gclsDbVal.BeginTrans()
        ' A failing step rolls the whole price table back and is reported.
        On Error GoTo ErrorRollback
        ' Order matters here: the type-13 branch uses the table suffix set by an earlier type-12
        ' control, and it ends the loop, so controls after it are never processed.
        For Ctr = 0 To mnAlready
            If (mcCtr(Ctr, 1)(0) = CStr(12)) Then
                gClsSpe.G_ProgressProc(gsSpeCode, "代価表の詳細上段を作成中...")

                sCriDetail = Split(mcCtr(Ctr, 42)(0), gsSep)
                sCriDetail(0) = ProcCalc(sCriDetail(0))
                sCriDetail(1) = ProcCalc(sCriDetail(1))

                ' The first three characters of the evaluated second field pick the table pair, so
                ' a value starting "ABC" writes to ValABC and ValABCs.
                sZappi2 = VB.Left(sCriDetail(1), 3)

                '代価表を読み込む(何も最初入っていないはず)
                rs2 = gclsDbVal.DataTable("SELECT * FROM Val" & sZappi2 & " WHERE Code='" & Replace(gsValCode, "'", "''") & "';")
                Using rs2
                    If rs2 IsNot Nothing AndAlso rs2.Rows.Count > 0 Then
                        ' Blank fields are filled from the existing record for gsValCode, except
                        ' index 7, which stays blank; this relies on the columns lying in the same
                        ' order as the split fields.
                        For nNum = 2 To UBound(sCriDetail)
                            If (Len(sCriDetail(nNum))) Then
                                sCriDetail(nNum) = ProcCalc(sCriDetail(nNum))
                            ElseIf (nNum <> 7) Then
                                sCriDetail(nNum) = ThatsNull(rs2.Rows(0)(nNum))
                            End If
                        Next
                        rs2.Dispose()
                    End If
                End Using

                '代価表をいっぺん削除
                sValName = gclsDbVal.GetDbFieldNames("Val" & sZappi2)

                ' The record for the new code is deleted and re-added rather than updated, so
                ' fields still blank are simply not written.
                gclsDbVal.Execute("DELETE * FROM Val" & sZappi2 & " WHERE Code='" & Replace(gsNewValCode, "'", "''") & "';")

                gclsDbVal.AddNew("Val" & sZappi2)

                '更新
                gclsDbVal.AddData("Code", gsNewValCode)
                gclsDbVal.AddData("MakeDay", "")

                For nNum = 2 To UBound(sCriDetail)
                    If (Len(sCriDetail(nNum))) Then
                        ' Column names are taken by position, so field n of the split string goes
                        ' to the table's n-th column.
                        gclsDbVal.AddData(sValName(nNum), sCriDetail(nNum))
                    End If
                Next

                ' An empty field 8 is written to JPer as a database null instead of being left
                ' out.
                If (Len(sCriDetail(8)) = 0) Then
                    gclsDbVal.AddData("JPer", DBNull.Value)
                End If

                If mbUsedHarborLevel Then
                    gclsDbVal.AddData("ChangeCode", gnHarborLevel)
                End If

                gclsDbVal.AddUpdate()

                '登録経過
                gsMakeInfo = gsMakeInfo & vbTab & gsNewValCode & vbTab & sCriDetail(2) & vbTab & sCriDetail(3) & vbTab & sCriDetail(15) & vbTab & sCriDetail(4) & vbTab & sCriDetail(5)

            End If

            If (mcCtr(Ctr, 1)(0) = CStr(13)) Then
                gClsSpe.G_ProgressProc(gsSpeCode, "代価表の詳細下段を作成中...")
                rs6 = Nothing
                ' Quantity2 is read before the delete so that values saved earlier survive the
                ' rewrite, but only for 2003 and later tables that have the column.
                If (gtOyaInfo.OyaYear >= 2003 And gclsDbVal.IsExistDbField("Val" & sZappi2 & "s", "Quantity2")) Then
                    '代価表の明細下段を読み込む(何も最初入っていないはず)
                    rs6 = gclsDbVal.DataTable("SELECT Code,Quantity2 FROM Val" & sZappi2 & "s WHERE ValCode='" & Replace(gsNewValCode, "'", "''") & "' ORDER BY [ID];")
                End If

                gclsDbVal.Execute("DELETE * FROM Val" & sZappi2 & "s WHERE ValCode='" & Replace(gsNewValCode, "'", "''") & "';")

                ' The loop runs up to Count inclusive; an entry is written only when it is
                ' non-empty and its evaluated condition is true.
                For nNum = 0 To mcCtr(Ctr, 42).Count
                    If Len(mcCtr(Ctr, 42)(nNum)) And GetToBln(ProcCalc(mcCtr(Ctr, 42).FancyCondition(nNum))) Then
                        sCriDetail = Split(mcCtr(Ctr, 42)(nNum), gsSep)
                        sCriDetail(1) = ProcCalc(sCriDetail(1))
                        sCriDetail(3) = ProcCalc(sCriDetail(3))
                        sCriDetail(4) = ProcCalc(sCriDetail(4))
                        sCriDetail(5) = ProcCalc(sCriDetail(5))
                        sCriDetail(6) = ProcCalc(sCriDetail(6))
                        sCriDetail(7) = ProcCalc(sCriDetail(7))
                        sCriDetail(8) = ProcCalc(sCriDetail(8))
                        sCriDetail(9) = ProcCalc(sCriDetail(9))


                        ' For an "EX" element the constraint values go to AddCriNewData and are
                        ' then cleared, so the constraint block below is skipped for it.
                        Select Case sCriDetail(3)
                            Case "EX"
                                '要素名が「EX」の場合は、2009.5.25追加
                                AddCriNewData(sCriDetail(3), sCriDetail(4), sCriDetail(5), sCriDetail(6), sCriDetail(8))
                                sCriDetail(4) = ""
                                sCriDetail(5) = ""
                                sCriDetail(6) = ""
                                sCriDetail(8) = ""
                        End Select

                        If (gtOyaInfo.OyaYear = 2002) Then sCriDetail(1) = GetZappi2002(sCriDetail(1))

                        If gtOyaInfo.OyaYear < 2003 Then
                            ' Before 2003, rows whose code compares as text between "0000000100"
                            ' and "0000100000" inclusive are dropped.
                            If Not ((sCriDetail(3) > "0000100000") OrElse (sCriDetail(3) < "0000000100")) Then
                                Continue For
                            End If
                        End If

                        ' Counts only rows actually written, so Id runs 1, 2, 3 without gaps even
                        ' when entries are skipped.
                        nNum2 = nNum2 + 1

                        '更新
                        gclsDbVal.AddNew("Val" & sZappi2 & "s")
                        gclsDbVal.AddData("ValCode", gsNewValCode)
                        gclsDbVal.AddData("Zappi", sCriDetail(1))
                        gclsDbVal.AddData("Id", nNum2)
                        If (Len(sCriDetail(3))) Then gclsDbVal.AddData("Code", sCriDetail(3))
                        If (Len(sCriDetail(7))) Then gclsDbVal.AddData("Quantity", sCriDetail(7))
                        If (Len(sCriDetail(9))) Then gclsDbVal.AddData("Outline", sCriDetail(9))
                        If gtOyaInfo.OyaYear >= 2003 And (rs6 IsNot Nothing) Then
                            ' Saved Quantity2 values are matched by position: the nth written row
                            ' takes the nth saved value only if the codes agree, and the position
                            ' advances either way.
                            If (rs6.Rows.Count > nCnt) Then
                                If (sCriDetail(3) = rs6.Rows(nCnt).Item("Code")) Then
                                    gclsDbVal.AddData("Quantity2", rs6.Rows(nCnt).Item("Quantity2"))
                                End If
                                nCnt = nCnt + 1
                            End If
                        End If
                        gclsDbVal.AddUpdate()

                        '制約事項書く
                        If (Len(sCriDetail(4)) > 0) Or (Len(sCriDetail(5)) > 0) Or (Len(sCriDetail(6)) > 0) Or (Len(sCriDetail(8)) > 0) Then

                            sCriInfo = Split(GetCriDetail(sCriDetail(3), False), gsSep)

                            ' When fewer than six parts come back, ReDim without Preserve replaces
                            ' the array with six empty strings, so only the values set below
                            ' remain.
                            If (UBound(sCriInfo) < 5) Then ReDim sCriInfo(5)

                            sCriInfo(1) = sCriDetail(3)
                            If (Len(sCriDetail(4))) Then sCriInfo(2) = sCriDetail(4)
                            If (Len(sCriDetail(5))) Then sCriInfo(3) = sCriDetail(5)
                            If (Len(sCriDetail(6))) Then sCriInfo(4) = sCriDetail(6)
                            If (Len(sCriDetail(8))) Then sCriInfo(5) = sCriDetail(8)
                            mdlSpe.AddUsedCri(sCriInfo(1), sCriInfo(2), sCriInfo(3), sCriInfo(4), sCriInfo(5))
                        End If
                    End If
                Next
                If rs6 IsNot Nothing Then
                    rs6.Dispose()
                    rs6 = Nothing
                End If
                ' Only the first type-13 control is handled; leaving here goes straight to the
                ' commit.
                Exit For
            End If
        Next

        gclsDbVal.CommitTrans()

        gClsSpe.G_ProgressProc(gsSpeCode, "")
        Exit Sub
' Undoes every insert and delete of this run, shows the error text, and clears the progress
' message.
ErrorRollback:
        gclsDbVal.Rollback()
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        gClsSpe.G_ProgressProc(gsSpeCode, "")
    End Sub
    Private Sub gridCri_AfterRowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RangeEventArgs)
        Dim objGrid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(eventSender, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim e As C1.Win.C1FlexGrid.RangeEventArgs = DirectCast(eventArgs, C1.Win.C1FlexGrid.RangeEventArgs)

        gsProcName = "formSpe.gridCri_AfterRowColChange(" & objGrid.Name & ")"

        With objGrid
            ' Fixed header rows and changes made while mbEventPass is set are ignored.
            If (.Row < .Rows.Fixed) Then Exit Sub
            If (mbEventPass) Then Exit Sub

            With e.NewRange
                ' r1 is tested as a number, so a new range starting at row 0 does nothing.
                If (.r1) Then
                    Dim Ctr As Short = CShort(objGrid.Tag)
                    Dim nNum As Short
                    ' Every value index of the target controls gets the same selected row; an
                    ' empty PRICE cell becomes 0.
                    For nNum = 0 To mcCtr(Ctr, 25).Count
                        mcCtr(Ctr, 25).RealValue(nNum) = objGrid(objGrid.Row, "CODE")
                        mcCtr(Ctr, 26).RealValue(nNum) = objGrid(objGrid.Row, "NAME")
                        mcCtr(Ctr, 27).RealValue(nNum) = objGrid(objGrid.Row, "STAND")
                        mcCtr(Ctr, 28).RealValue(nNum) = objGrid(objGrid.Row, "UNIT")
                        mcCtr(Ctr, 29).RealValue(nNum) = CStr(ThatsNullNum(objGrid(objGrid.Row, "PRICE"), 0))
                        mcCtr(Ctr, 42).RealValue(nNum) = objGrid(objGrid.Row, "EDIT")
                    Next
                    ' Refreshing by code after the copy lets dependent controls follow the new
                    ' selection.
                    Call RefreshCtr(Ctr, genmProperty.ecCode)
                    HandleGridIME(objGrid)
                End If
            End With
        End With
    End Sub
    '===============================================================================
    ' プロシージャ:	gridCri_BeforeEdit
    ' 機能：			修正開始の前
    '
    ' 返り値：      	なし
    ' 機能説明：		なし
    '     引数        　なし
    ' 備考：			なし
    Private Sub gridCri_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim objGrid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next
        Dim Ctr As Short = CShort(objGrid.Tag)
        ' Control 24 holds edit flags: bit 1 allows PRICE, bit 2 allows every column, and bit 8
        ' locks UNIT. So 1 allows only PRICE, 10 allows all but UNIT, and 0 locks everything.
        Dim nUse As Integer = ThatsNullInt(mcCtr(Ctr, 24).TrueValue, 0)
        With objGrid
            Select Case .Cols(e.Col).Name
                Case "PRICE"
                    e.Cancel = Not (CBool(nUse And 1) OrElse CBool(nUse And 2))
                Case "UNIT"
                    If nUse And 8 Then
                        e.Cancel = True
                    Else
                        e.Cancel = ((nUse And 2) = 0)
                    End If
                Case Else
                    e.Cancel = ((nUse And 2) = 0)
            End Select
            ' Keeps the cell text as it was before editing, for comparison once the edit ends.
            msBeforeText = ThatsNull(.Item(.Row, .Col))
        End With
        ' Any error in this handler, for example from converting the grid's Tag, is cleared here
        ' rather than reported.
        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns an error message for a price code, or an empty string when it is accepted; codes
    ''' that IsNumeric accepts skip the separator and range checks.
    ''' </summary>
    Private Function GetCriDetailErr(ByRef sCode As String) As String
        On Error Resume Next
        Dim sErr As String
        Dim sCri(1) As String
        Dim sCriM As String
        Dim nNum As Integer
        Dim Ctr As Integer
        sErr = ""
        '要素なし
        If (Len(sCode) = 0) Then sErr = "単価コードが空文字です。"
        If (Len(sErr) = 0) Then
            '数値いがい
            If IsNumeric(sCode) = False Then
                ' Digits are gathered into one part per group, and each non-digit starts the next
                ' part, so "1234-5678" gives "1234" and "5678" with no error.
                For nNum = 1 To Len(sCode)
                    '一文字を証券
                    sCriM = Mid(sCode, nNum, 1)
                    If sCriM >= "0" And sCriM <= "9" Then
                        sCri(Ctr) = sCri(Ctr) & sCriM
                    Else
                        ' A second separator stops the scan before a third part would be indexed.
                        Ctr = Ctr + 1
                        '２個以上間カンマかコロン
                        If (Ctr > 1) Then Exit For
                    End If
                Next nNum
                If (Ctr > 1) Then sErr = "単価コードの区切り文字が複数あります。"
                ' This runs after the separator check and overwrites its message. So "1234-56-78"
                ' ends with the range message because the second part is "56", while "12-5678"
                ' fails because its first part has only two digits.
                If (Len(sCri(0)) < 4 Or Len(sCri(1)) < 4) Then sErr = "単価コードの範囲が不正な値です。"

            End If
        End If
        GetCriDetailErr = sErr
        If (Err.Number) Then
            Err.Clear()
        End If
    End Function
End Class

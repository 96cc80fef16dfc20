''' <summary>
''' Reads two fixed worksheets of an Excel workbook and writes their rows as records into the
''' PdfStreamHead table through gclsDbWork. The name getters supply the file, sheet and document
''' labels, XlsToMdbInitType writes one setup record, and XlsToMdb picks XlsToMdbUtiwake or
''' XlsToMdbDaika by sheet name. Both readers walk the sheet in fixed row blocks inside 40-row pages
''' and fill the 41-slot sMusi buffer. They write one record per block, tagged with report, page and
''' line numbers. Every method runs under On Error Resume Next, so a failing cell read or write does
''' not stop the loop and is reported at the end through ShowError.
''' </summary>
Public Class XlsToMdbConverter2

    '----------------------------------------------------------------------------------------------------------------------------------
    ' 名称定義
    '----------------------------------------------------------------------------------------------------------------------------------

    '----------------------------------------------------------------------------------------------------------------------------------
    '   ファイル名称
    '----------------------------------------------------------------------------------------------------------------------------------
    Public Sub GetFileNames(ByRef sFileNames() As String)

        On Error Resume Next

        ' ReDim replaces whatever array the caller passed with three fresh entries, so the caller
        ' need not size it first.
        ReDim sFileNames(2)

        sFileNames(0) = ""
        sFileNames(1) = "(設計図書)"
        sFileNames(2) = "(見積参考資料)"

    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------
    '   シート名称
    '----------------------------------------------------------------------------------------------------------------------------------
    Public Sub GetSheetNames(ByRef sSheetNames() As String)

        On Error Resume Next

        ' These two exact strings are the ones XlsToMdb compares against to choose a reader; ReDim
        ' again discards the caller's array.
        ReDim sSheetNames(1)

        sSheetNames(0) = "工事内訳表"
        sSheetNames(1) = "施工代価表"

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------
    '   文書名称
    '----------------------------------------------------------------------------------------------------------------------------------
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        On Error Resume Next

        ' There is no ReDim here, so the caller must pass an array whose bounds reach at least (1,
        ' 6); under On Error Resume Next an out-of-range assignment is skipped silently. Only
        ' these three cells are set and all others keep the caller's values.
        sDocumentNames(0, 4) = "工事内訳表"
        sDocumentNames(0, 6) = "施工代価表"

        ' The same text is written as hName by XlsToMdbInitType.
        sDocumentNames(1, 6) = "施工 第,号表"

        Return

    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------
    '   初期処理
    '----------------------------------------------------------------------------------------------------------------------------------
    Public Function XlsToMdbInitType() As Integer

        On Error Resume Next

        ' Writes a single record with -1 as report, line and page number, which the readers never
        ' use, since they write 0 or positive numbers. Nothing is assigned to the function name,
        ' so it returns 0.
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "施工 第,号表")
        gclsDbWork.AddUpdate()


    End Function

    '----------------------------------------------------------------------------------------------------------------------------------
    '   データ取込み
    '----------------------------------------------------------------------------------------------------------------------------------
    Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer

        On Error Resume Next

        Dim iRet As Integer

        ' The sheet name must match exactly; for any other name nothing is read and 0 is returned,
        ' because iRet keeps its default. The ranges 10–50 and 50–90 make the two sheets fill
        ' consecutive stretches of one progress bar.
        If sSheetName = "工事内訳表" Then

            iRet = XlsToMdbUtiwake(xlsBook, "工事内訳表を読込中...", "3/4", 10, 50)

        ElseIf sSheetName = "施工代価表" Then

            iRet = XlsToMdbDaika(xlsBook, "施工代価表を読込中...", "3/4", 50, 90)

        End If

        ' iRet is the reader's Err.Number, captured before the reader cleared its own error.
        XlsToMdb = iRet

        ' Only catches errors raised here after the reader returned, since each reader clears its
        ' own.
        If Err.Number <> 0 Then Call ShowError()

        'エラークリア
        If Err.Number <> 0 Then Err.Clear()

    End Function


    '----------------------------------------------------------------------------------------------------------------------------------
    '   工事内訳表取込み(文書別印刷)
    '----------------------------------------------------------------------------------------------------------------------------------
    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

        On Error Resume Next

        Dim iCol As genumCol
        Dim iIdx2 As Integer
        Dim iPageMax As Integer

        Dim iPage As Integer
        Dim iLine As Integer

        Dim iRow As Integer
        Dim HinmokuCode As String
        Dim sMusi(40) As String

        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        With xlsBook.Worksheets("工事内訳表")

            ' The used-range row count bounds the loop, so reading stops there even when the end
            ' marker row is absent.
            iPageMax = .UsedRange.Rows.Count

            iPage = 1
            iLine = 1

            ' Items start at row 4 and each takes four rows; the loop also ends early at a
            ' column-1 marker row.
            iRow = 4

            Do While iRow < iPageMax

                If .Cells(iRow, 1).Text = "直接工事費" Then Exit Do

                '----------------------------------------------------------------------------------------------------------------------------------
                'データセット
                '----------------------------------------------------------------------------------------------------------------------------------

                Array.Clear(sMusi, 0, sMusi.Length)

                'デフォルト値
                sMusi(18) = "0"        '請負工事費合計
                ' Clearing the buffer and resetting these defaults on every block keeps the
                ' previous item's values out of this record.
                sMusi(19) = "0"        '数量
                sMusi(27) = "0"
                sMusi(28) = "0"
                sMusi(29) = "0"
                sMusi(30) = "0"
                sMusi(31) = "0"
                sMusi(32) = "0"
                sMusi(33) = "0"
                sMusi(34) = "0"

                'コード取得
                Dim idxCode As Integer = -1
                ' Columns 2–5 go to slots 20–23 and idxCode ends at the rightmost non-empty one,
                ' e.g. text in columns 2 and 4 gives idxCode 2.
                For iIdx2 = 0 To 3 Step 1
                    sMusi(20 + iIdx2) = .Cells(iRow, iIdx2 + 2).Text

                    If Len(sMusi(20 + iIdx2)) > 0 Then idxCode = iIdx2
                Next

                ' Text in column 8 cancels the code level, so the block is skipped unless column 9
                ' then sets idxCode to 4.
                If Len(.Cells(iRow, 8).Text) > 0 Then idxCode = -1

                '*******************************
                '   工事区分
                '*******************************
                sMusi(24) = .Cells(iRow, 9).Text

                '種別・細別
                If Len(sMusi(24)) > 0 Then idxCode = 4
                '摘要
                sMusi(25) = DeleteDoubleSpace(.Cells(iRow + 1, 9).Text)
                ' The remark is built from column 9 of the three rows below; the second piece is
                ' joined with CrLf.
                If Len(.Cells(iRow + 2, 9).Text) > 0 Then
                    If Len(sMusi(25)) = 0 Then
                        sMusi(25) = .Cells(iRow + 2, 9).Text
                    Else
                        sMusi(25) = sMusi(25) & vbCrLf & .Cells(iRow + 2, 9).Text
                    End If
                End If
                ' The third piece starts a new line only if no break exists yet, otherwise it
                ' follows a space, so the remark has at most two lines: "A","","C" gives A CrLf C,
                ' while "A","B","C" gives A CrLf "B C".
                If Len(.Cells(iRow + 3, 9).Text) > 0 Then
                    If Len(sMusi(25)) = 0 Then
                        sMusi(25) = .Cells(iRow + 3, 9).Text
                    ElseIf InStr(sMusi(25), vbCrLf) = 0 Then
                        sMusi(25) = sMusi(25) & vbCrLf & .Cells(iRow + 3, 9).Text
                    Else
                        sMusi(25) = sMusi(25) & " " & .Cells(iRow + 3, 9).Text
                    End If
                End If

                ' For code levels 0–3 the remark is appended to that level's code text, with
                ' breaks turned into spaces, and then emptied.
                If idxCode < 4 And Len(sMusi(25)) > 0 Then
                    sMusi(20 + idxCode) = sMusi(20 + idxCode) & " " & Replace(sMusi(25), vbCrLf, " ")
                    sMusi(25) = ""
                End If

                '単位
                If idxCode < 4 Then
                    ' Code-level rows get unit 式 and quantity 1; only column-9 rows (idxCode 4)
                    ' read unit and quantity from row +3, columns 20 and 19.
                    sMusi(26) = "式"
                    sMusi(27) = "1"

                Else

                    '数量
                    sMusi(26) = DeleteDoubleSpace(.Cells(iRow + 3, 20).Text)
                    If Len(sMusi(26)) = 0 Then sMusi(26) = "　"

                    ' A non-numeric result falls back to "0", so the quantity slot always holds a
                    ' number string.
                    sMusi(27) = GetNumericString(.Cells(iRow + 3, 19).Text)
                    If Not IsNumeric(sMusi(27)) Then sMusi(27) = "0"

                End If

                '施工第?号表
                HinmokuCode = .Cells(iRow + 3, 24).Text
                ' The pattern accepts text starting with 施工 and ending in a digit followed by 号表;
                ' hyphens are removed before GetNumInText, and any other text clears the code.
                If HinmokuCode Like "施工*#号表" Then

                    HinmokuCode = Replace(HinmokuCode, "-", "")
                    HinmokuCode = GetNumInText(HinmokuCode)

                Else
                    HinmokuCode = ""
                End If

                ' Only a numeric result fills slot 33 and sets slot 34 to 6; otherwise the
                ' remark's line breaks become full-width spaces.
                If IsNumeric(HinmokuCode) Then

                    sMusi(33) = HinmokuCode
                    sMusi(34) = 6

                Else

                    sMusi(25) = Replace(sMusi(25), vbCrLf, "　")

                End If

                '----------------------------------------------------------------------------------------------------------------------------------
                'データ書込み
                '----------------------------------------------------------------------------------------------------------------------------------
                If idxCode >= 0 And idxCode <= 4 Then


                    ' Only blocks with idxCode 0–4 are written, all under ReportNo 1; skipped
                    ' blocks still advance iLine, so line numbers can have gaps.
                    gclsDbWork.AddNew("PdfStreamHead")
                    gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
                    gclsDbWork.AddData("ReportNo", 1)
                    gclsDbWork.AddData("LineNo", iLine)
                    gclsDbWork.AddData("PageNo", iPage)

                    ' Slots from genumCol.eMusi to 39 are mapped to column names through
                    ' gsColName; the genumCol.eUnit column is passed as is, every other column
                    ' goes through Trim and DeleteDoubleSpace.
                    For iCol = genumCol.eMusi To 39

                        If iCol = genumCol.eUnit Then
                            gclsDbWork.AddData(gsColName(iCol), sMusi(iCol))
                        Else
                            gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sMusi(iCol))))
                        End If

                    Next iCol

                    gclsDbWork.AddUpdate()

                End If

                '----------------------------------------------------------------------------------------------------------------------------------
                '継続処理
                '----------------------------------------------------------------------------------------------------------------------------------
                iLine = iLine + 1
                iRow = iRow + 4

                ' From row 36 the step lands on 40, so the page count rises and rows 40–43 are
                ' skipped, resuming at 44. Progress then becomes, for 400 used rows and range
                ' 10–50, Int(44/400*40)+10 = 14.
                If iRow Mod 40 = 0 Then
                    iPage = iPage + 1
                    iRow = iRow + 4
                    Call gclsXls.ProgressSub(sMsg1, sMsg2, Int(iRow / iPageMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If

            Loop

        End With

        ' Returns the last error still pending when the loop ends (0 if none), before it is shown
        ' and cleared.
        XlsToMdbUtiwake = Err.Number

        'Error Chk
        If Err.Number <> 0 Then Call ShowError()

        'エラークリア
        If Err.Number <> 0 Then Call Err.Clear()

    End Function


    '----------------------------------------------------------------------------------------------------------------------------------
    '   施工代価表取込み(文書別印刷)
    '----------------------------------------------------------------------------------------------------------------------------------
    Private Function XlsToMdbDaika(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

        On Error Resume Next

        Dim iCol As genumCol
        Dim iPageMax As Integer
        Dim iPage, iHisyo As Integer
        Dim iLine As Integer
        Dim iRow As Integer
        Dim HinmokuCode As String
        Dim sMusi(40) As String
        Dim FugoHi As String


        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        With xlsBook.Worksheets("施工代価表")

            iPageMax = .UsedRange.Rows.Count

            ' iPage starts at 0 because each page header increments it before use, so the first
            ' page is 1.
            iPage = 0
            iLine = 1
            iRow = 1

            ' FugoHi keeps slot 33 of the last header record written, so a page with the same
            ' table number is not given a new header.
            FugoHi = ""

            ' iHisyo counts header records and is the ReportNo for a header and the detail rows
            ' after it.
            iHisyo = 0

            Do While iRow < iPageMax

                ' If column 1 of the next row starts with "＊＊", the rest of the page is skipped by
                ' jumping to the next page's first row, e.g. iRow 13 gives Int(13/40)*40+41 = 41
                ' and iRow 41 gives 81.
                HinmokuCode = .Cells(iRow + 1, 1).Text
                If Left(HinmokuCode, 2) = "＊＊" Then

                    iRow = Int(iRow / 40) * 40 + 41
                    If iRow >= iPageMax Then Exit Do

                End If


                ' Rows 1, 41, 81 and so on start a page, whose first three rows form a header
                ' block.
                If iRow Mod 40 = 1 Then

                    Call gclsXls.ProgressSub(sMsg1, sMsg2, Int(iRow / iPageMax * (lMsgEnd - lMsgStart)) + lMsgStart)

                    Array.Clear(sMusi, 0, sMusi.Length)

                    'デフォルト値
                    sMusi(18) = "0"      '請負工事費合計
                    sMusi(19) = "0"     '数量
                    sMusi(27) = "0"      '単価
                    sMusi(28) = "0"
                    sMusi(29) = "0"
                    sMusi(30) = "0"
                    sMusi(31) = "0"      '金額
                    sMusi(32) = "0"      '金額
                    sMusi(33) = "0"      '施工第?号表
                    ' Header defaults match the detail defaults, except that slot 34 is fixed at
                    ' 6.
                    sMusi(34) = 6

                    '*******************************
                    '   工事区分
                    '*******************************
                    sMusi(24) = .Cells(iRow, 1).Text

                    '摘要
                    sMusi(25) = DeleteDoubleSpace(.Cells(iRow + 1, 1).Text)

                    ' The header remark starts from column 1 of row +1, then adds columns 19 and
                    ' 26 of that row; the first addition joins with CrLf, the second with CrLf
                    ' only if there is no break yet, otherwise with a space.
                    If Len(.Cells(iRow + 1, 19).Text) > 0 Then
                        If Len(sMusi(25)) = 0 Then
                            sMusi(25) = .Cells(iRow + 1, 19).Text
                        Else
                            sMusi(25) = sMusi(25) & vbCrLf & .Cells(iRow + 1, 19).Text
                        End If
                    End If

                    If Len(.Cells(iRow + 1, 26).Text) > 0 Then

                        If Len(sMusi(25)) = 0 Then
                            sMusi(25) = .Cells(iRow + 1, 26).Text
                        ElseIf InStr(sMusi(25), vbCrLf) = 0 Then
                            sMusi(25) = sMusi(25) & vbCrLf & .Cells(iRow + 1, 26).Text
                        Else
                            sMusi(25) = sMusi(25) & " " & .Cells(iRow + 1, 26).Text
                        End If
                    End If

                    '施工第?号表
                    HinmokuCode = ""
                    ' The table number comes from column 23 of the header row; text that fails the
                    ' pattern is kept and only dropped by the IsNumeric check below.
                    HinmokuCode = .Cells(iRow, 23).Text
                    If HinmokuCode Like "施工*#号表" Then
                        HinmokuCode = Replace(HinmokuCode, "-", "")
                        HinmokuCode = GetNumInText(HinmokuCode)
                    End If

                    If IsNumeric(HinmokuCode) Then sMusi(33) = HinmokuCode
                    '金額
                    sMusi(27) = .Cells(iRow + 1, 31).Text
                    ' Column 31 of row +1 is kept as text, falling back to "0" when it is not
                    ' numeric.
                    If Not IsNumeric(sMusi(27)) Then sMusi(27) = "0"

                    '規格
                    sMusi(26) = .Cells(iRow + 1, 36).Text
                    ' Column 36 of row +1 fills slot 26, with a full-width space when empty.
                    If Len(sMusi(26)) = 0 Then sMusi(26) = "　"

                    ' A page whose table number equals the previous header's continues that
                    ' report: only iPage rises and iLine keeps counting. A new number increments
                    ' iHisyo, resets iLine and writes a header with LineNo 0; pages numbered 5, 5,
                    ' 7 give ReportNo 1 for pages 1–2 and 2 for page 3.
                    If FugoHi = sMusi(33) Then
                        iPage = iPage + 1
                    Else
                        iPage = iPage + 1
                        iHisyo = iHisyo + 1
                        iLine = 1

                        gclsDbWork.AddNew("PdfStreamHead")
                        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
                        gclsDbWork.AddData("ReportNo", iHisyo)
                        gclsDbWork.AddData("LineNo", 0)
                        gclsDbWork.AddData("PageNo", iPage)

                        For iCol = genumCol.eMusi To 39

                            If iCol = genumCol.eUnit Then
                                gclsDbWork.AddData(gsColName(iCol), sMusi(iCol))
                            Else
                                gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sMusi(iCol))))
                            End If

                        Next iCol

                        gclsDbWork.AddUpdate()

                        ' Updated only after a header is written; the next page header is compared
                        ' against it.
                        FugoHi = sMusi(33)
                    End If

                    ' Moves past the three header rows to the first detail block.
                    iRow = iRow + 3

                End If

                ' Each pass then reads one three-row detail block, including the pass that just
                ' handled the page header.
                Array.Clear(sMusi, 0, sMusi.Length)

                'デフォルト値
                sMusi(18) = "0"     '請負工事費合計
                sMusi(19) = "0"     '数量
                sMusi(27) = "0"     '単価
                sMusi(28) = "0"
                sMusi(29) = "0"
                sMusi(30) = "0"
                sMusi(31) = "0"     '金額
                sMusi(32) = "0"     '金額
                sMusi(33) = "0"     '施工第?号表
                ' Detail rows default slot 34 to "0"; it becomes 6 only when a table reference is
                ' found below.
                sMusi(34) = "0"


                '*******************************
                '   工事区分
                '*******************************
                sMusi(24) = .Cells(iRow, 1).Text

                '摘要
                sMusi(25) = DeleteDoubleSpace(.Cells(iRow + 1, 2).Text)
                ' The detail remark takes column 2 of rows +1 and +2, joined by CrLf.
                If Len(.Cells(iRow + 2, 2).Text) > 0 Then
                    If Len(sMusi(25)) = 0 Then
                        sMusi(25) = .Cells(iRow + 2, 2).Text
                    Else
                        sMusi(25) = sMusi(25) & vbCrLf & .Cells(iRow + 2, 2).Text
                    End If
                End If

                '単位
                sMusi(26) = DeleteDoubleSpace(.Cells(iRow + 1, 20).Text)
                ' The unit is taken from column 20 of row +1, with a full-width space when empty.
                If Len(sMusi(26)) = 0 Then sMusi(26) = "　"

                '数量
                sMusi(27) = GetNumericString(.Cells(iRow + 1, 19).Text)
                ' The quantity is taken from column 19 of row +1 through GetNumericString, with
                ' "0" as fallback.
                If Not IsNumeric(sMusi(27)) Then sMusi(27) = "0"

                '施工第?号表
                HinmokuCode = .Cells(iRow, 30).Text
                ' The reference is read from column 30 of the block's first row, using the same
                ' pattern as the other sheet.
                If HinmokuCode Like "施工*#号表" Then

                    HinmokuCode = Replace(HinmokuCode, "-", "")
                    HinmokuCode = GetNumInText(HinmokuCode)

                Else
                    HinmokuCode = ""
                End If

                If IsNumeric(HinmokuCode) Then
                    sMusi(33) = HinmokuCode
                    sMusi(34) = 6
                Else
                    ' Without a numeric reference the remark's line break becomes an ordinary
                    ' space.
                    sMusi(25) = Replace(sMusi(25), vbCrLf, " ")
                End If

                ' Slot 35 is filled from column 24 of row +2.
                sMusi(35) = .Cells(iRow + 2, 24).Text
                ' A record is written only when column 1 of the block's first row has text; iLine
                ' still advances for empty blocks.
                If Len(sMusi(24)) > 0 Then

                    gclsDbWork.AddNew("PdfStreamHead")
                    gclsDbWork.AddData("ReportId", genumReport.eDaika1)
                    gclsDbWork.AddData("ReportNo", iHisyo)
                    gclsDbWork.AddData("LineNo", iLine)
                    gclsDbWork.AddData("PageNo", iPage)

                    For iCol = genumCol.eMusi To 39

                        If iCol = genumCol.eUnit Then
                            gclsDbWork.AddData(gsColName(iCol), sMusi(iCol))
                        Else
                            gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sMusi(iCol))))
                        End If

                    Next iCol

                    gclsDbWork.AddUpdate()

                End If

                iLine = iLine + 1
                iRow = iRow + 3 * 1
                ' Detail blocks sit at rows 4, 7, …, 37, twelve per page. The step from 37 lands
                ' on 40 and is moved to 41, the next page's header row.
                If iRow Mod 40 = 0 Then
                    iRow = iRow + 1
                End If
            Loop

        End With

        ' Returns the pending error number before it is shown and cleared, as the other reader
        ' does.
        XlsToMdbDaika = Err.Number

        'Error Chk
        If Err.Number <> 0 Then Call ShowError()

        'エラークリア
        If Err.Number <> 0 Then Call Err.Clear()

    End Function

End Class

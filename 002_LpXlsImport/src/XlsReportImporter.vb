' Reads the three worksheets listed by GetSheetNames from an Excel workbook, passed as a
' late-bound object, and turns their cell text into "PdfStreamHead" records through gclsDbWork.
' XlsToMdb picks one of three private readers by sheet name. Each reader walks its sheet in pages
' of 13 rows, where the first three rows of a page are a page header. For each kept row it fills
' the string array sLine, whose indexes are genumCol values, and writes one record with AddNew, a
' run of AddData calls, then AddUpdate. XlsToMdbInitType writes two fixed format records, and the
' Get* methods hand out fixed sheet and document names.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class XlsReportImporter

    Public Sub GetFileNames(ByRef sFileNames() As String)

        On Error Resume Next
        ' ReDim without Preserve drops any earlier contents, so the array always comes back with
        ' exactly one element, at index 0.
        ReDim sFileNames(0)
        sFileNames(0) = ""

    End Sub

    Public Sub GetSheetNames(ByRef sSheetNames() As String)

        On Error Resume Next
        ' These are the worksheet names the readers open with xlsBook.Worksheets, listed in the
        ' order in which XlsToMdb tests them.
        ReDim sSheetNames(2)
        sSheetNames(0) = "内訳表"
        sSheetNames(1) = "明細書"
        sSheetNames(2) = "単価表"

    End Sub

    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        On Error Resume Next
        ' The caller must pass an array already sized to at least (1, 6). Only columns 4 to 6 are
        ' filled, and every other element is left as it was. Row 0 gets a sheet name and row 1 a
        ' format text; column 4 has no row-1 entry. If the array is smaller, On Error Resume Next
        ' skips each out-of-range assignment instead of raising an error.
        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, 5) = "明細書"
        sDocumentNames(1, 5) = "明細 第,号表"
        sDocumentNames(0, 6) = "単価表"
        sDocumentNames(1, 6) = "施工 第,号表"

    End Sub

    Public Function XlsToMdbInitType() As Integer

        On Error Resume Next
        ' Writes two format records with ReportNo, LineNo and PageNo all set to -1. They use the
        ' report ids that XlsToMdbMeisai and XlsToMdbTanka write under. Each sets Level3 to
        ' "UserCodeFormat" and stores in hName the same text that GetDocumentNames puts in row 1.
        With gclsDbWork
            .AddNew("PdfStreamHead")
            .AddData("ReportId", genumReport.eMeisai)
            .AddData("ReportNo", -1)
            .AddData("LineNo", -1)
            .AddData("PageNo", -1)
            .AddData("Level3", "UserCodeFormat")
            .AddData("hName", "明細 第,号表")
            .AddUpdate()

            .AddNew("PdfStreamHead")
            .AddData("ReportId", genumReport.eDaika1)
            .AddData("ReportNo", -1)
            .AddData("LineNo", -1)
            .AddData("PageNo", -1)
            .AddData("Level3", "UserCodeFormat")
            .AddData("hName", "施工 第,号表")
            .AddUpdate()
        End With

    End Function

    '-------------------------------------------------------------------------------
    '   XlsToMDBメイン処理
    '-------------------------------------------------------------------------------
    Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer

        ' Stays 0 when sSheetName matches none of the three names, so an unknown sheet returns 0
        ' without reading anything.
        Dim lRtn As Integer

        On Error Resume Next
        ' Each reader gets its own slice of the progress range (10 to 30, 30 to 60 and 60 to 90),
        ' all under the same "3/4" step label.
        If sSheetName = "内訳表" Then
            lRtn = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 30)
        ElseIf sSheetName = "明細書" Then
            lRtn = XlsToMdbMeisai(xlsBook, "明細書を読込中...", "3/4", 30, 60)
        ElseIf sSheetName = "単価表" Then
            lRtn = XlsToMdbTanka(xlsBook, "単価表を読込中...", "3/4", 60, 90)
        End If

        ' The value returned is the reader's own Err.Number; any error raised here afterwards is
        ' shown and cleared but not returned.
        XlsToMdb = lRtn

        If (Err.Number <> 0) Then
            ShowError()
        End If
        If (Err.Number <> 0) Then
            Err.Clear()
        End If

    End Function

    '-------------------------------------------------------------------------------
    '   内訳表読込処理
    '-------------------------------------------------------------------------------
    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

        Dim sText As String
        Dim i As Integer
        Dim iSp2 As Integer
        Dim sLineSplitX() As String
        ' Layout of sLine: indexes 20 to 24 are the indentation levels of column 1's first line.
        ' 25 holds that cell's second and third lines, 26 column 3's text and 27 column 2 through
        ' ThatsNullNum. 33 and 34 take the number and kind read from column 6, and 35 its third
        ' line.
        Dim sLine(40) As String
        Dim bFirst As Boolean
        Dim bHyouSai As Boolean
        Dim bKeisen As Boolean
        Dim iCol As genumCol
        Dim sTmp1 As String
        Dim iPos As Integer
        Dim iTmp As Integer
        Dim iPage As Integer
        Dim iLine As Integer
        Dim lMax As Integer
        Dim iRow As Integer

        On Error Resume Next
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        ' lMax is the used range's row count, and the main loop below stops before row lMax.
        Dim objSheet As Object = xlsBook.Worksheets("内訳表")
        lMax = objSheet.UsedRange.Rows.Count

        '単位の最長文字数を取得する
        iSp2 = 0
        ' First pass: for rows whose column 3 is blank, find the longest run of leading spaces in
        ' column 1, capped at 11. The result is the indent that maps to level 23 further down.
        For iRow = 1 To lMax
            If VB.Len(VB.Trim(objSheet.Cells(iRow, 3).Text)) = 0 Then
                sText = objSheet.Cells(iRow, 1).Text
                ' Counting down from 11 still records the longest run, because every shorter
                ' prefix of a space run also matches and iSp2 only ever grows.
                For iPos = 11 To 1 Step -1
                    If VB.Left(sText, iPos) = Space(iPos) Then
                        If iSp2 < iPos Then iSp2 = iPos
                    End If
                Next iPos
            End If
        Next iRow


        ' A floor of 7 keeps iSp2 - 6 at 1 or more. The shallowest indent test therefore never
        ' compares a zero-length prefix, which would match every row, including rows with no
        ' indent.
        If iSp2 < 7 Then iSp2 = 7

        iPage = 1
        iLine = 1
        ' Body rows start at row 4, because rows 1 to 3 of each 13-row page are header rows.
        iRow = 4

        ' bFirst decides whether rows are written. bKeisen makes the next written record carry the
        ' BodyDelimiter cell flag, starting with the very first record.
        bFirst = True
        bKeisen = True
        Do While iRow < lMax
            '罫線でスキップ
            If VB.InStr(objSheet.Cells(iRow, 1).Text, "   直接工事費計") > 0 Then
                ' This test runs before the write below, so writing stops at the 直接工事費計 row
                ' itself.
                bFirst = False
            ElseIf VB.InStr(objSheet.Cells(iRow, 1).Text, "   工事費計") > 0 Then
                ' While bFirst is False the 工事費計 row itself is not written. bHyouSai turns writing
                ' back on once this row is passed, and bKeisen flags the first row written after
                ' it.
                bHyouSai = True
                bKeisen = True
            End If
            If bFirst Then
                ' Every row starts from a cleared array, with the numeric fields and the page kind
                ' preset to "0".
                Array.Clear(sLine, 0, sLine.Length)

                sLine(18) = "0"      '仮設別項計上
                sLine(19) = "0"      '諸雑費計上
                sLine(27) = "0"      '歩掛
                sLine(28) = "0"      '工区
                sLine(29) = "0"      '契約
                sLine(30) = "0"      '契約区分
                sLine(31) = "0"      '契約歩掛
                sLine(32) = "0"      '03年基準価格
                sLine(33) = "0"      '10年基準価格
                sLine(34) = "0"      'ページ区分

                '内訳表情報
                sLineSplitX = Split(objSheet.Cells(iRow, 1).Text, vbLf)
                ' ReDim Preserve makes indexes 1 and 2 exist even when the cell has fewer than
                ' three lines; any lines past the third are dropped. The added elements are
                ' Nothing, which VB Trim and Len treat as empty.
                ReDim Preserve sLineSplitX(2)

                ' The first line's indent selects one level. With iSp2 = 7: 9 or more spaces go to
                ' 24, 7 or 8 to 23, 5 or 6 to 22, 3 or 4 to 21, and 1 or 2 to 20. A line with no
                ' leading space fills no level. The deepest test comes first so that a shallower
                ' test never claims a deep indent.
                If Left$(sLineSplitX(0), iSp2 + 2) = Space(iSp2 + 2) Then
                    sLine(24) = VB.Trim(sLineSplitX(0))
                ElseIf Left$(sLineSplitX(0), iSp2) = Space(iSp2) Then
                    sLine(23) = VB.Trim(sLineSplitX(0))
                ElseIf Left$(sLineSplitX(0), iSp2 - 2) = Space(iSp2 - 2) Then
                    sLine(22) = VB.Trim(sLineSplitX(0))
                ElseIf Left$(sLineSplitX(0), iSp2 - 4) = Space(iSp2 - 4) Then
                    sLine(21) = VB.Trim(sLineSplitX(0))
                ElseIf Left$(sLineSplitX(0), iSp2 - 6) = Space(iSp2 - 6) Then
                    sLine(20) = VB.Trim(sLineSplitX(0))
                End If

                sLineSplitX(1) = VB.Trim(sLineSplitX(1))
                sLineSplitX(2) = VB.Trim(sLineSplitX(2))

                If Len(sLineSplitX(1)) + Len(sLineSplitX(2)) > 0 Then
                    sLine(25) = sLineSplitX(1) & vbCrLf & sLineSplitX(2)
                Else
                    sLine(25) = ""
                End If

                sLine(26) = objSheet.Cells(iRow, 3).Text
                sLine(27) = CStr(ThatsNullNum(objSheet.Cells(iRow, 2).Text, 0))

                sLineSplitX = Split(objSheet.Cells(iRow, 6).Text, vbLf)
                ReDim Preserve sLineSplitX(2)

                ' Only a second line of column 6 that matches one of the two patterns sets indexes
                ' 33 and 34. Otherwise both keep their preset "0", and the Case Else branch below
                ' applies.
                If sLineSplitX(1) Like "明細　第*号表" Then

                    sTmp1 = GetNumInText(sLineSplitX(1)) '明細書ヘッダーインデックス作成用

                    'ページ内明細書ヘッダーインデックス
                    sLine(33) = sTmp1
                    sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Meisaisyo)

                ElseIf sLineSplitX(1) Like "施工　第*号表" Then

                    ' Hyphens are stripped before the number is taken; only the 施工 pattern gets
                    ' this step.
                    sTmp1 = Replace(sLineSplitX(1), "-", "") '明細書ヘッダーインデックス作成用

                    sTmp1 = GetNumInText(sTmp1)

                    'ページ内明細書ヘッダーインデックス
                    sLine(33) = sTmp1
                    sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Syuusei)

                End If
                sLine(35) = sLineSplitX(2)

                ' Places the row's text. Rows with a column-6 reference, or with a column-3 value,
                ' get their name moved up into level 24 from the first filled level among 20 to
                ' 23. A row with only the two-line text appends it to its own level instead, and
                ' iTmp records that level.
                Select Case sLine(34)
                    Case CStr(genumPageKubun.ePdfStreamHead_Meisaisyo), CStr(genumPageKubun.ePdfStreamHead_Syuusei)
                        If VB.Len(sLine(24)) = 0 Then
                            For i = 0 To 3
                                If VB.Len(sLine(20 + i)) > 0 Then
                                    sLine(24) = sLine(20 + i)
                                    sLine(20 + i) = ""
                                    Exit For
                                End If
                            Next
                        End If
                        iTmp = 4

                    Case Else
                        ' When a column-3 value is present and level 24 already has a name, the
                        ' two-line text is flattened to one line with spaces.
                        If VB.Len(sLine(26)) > 0 Then
                            If VB.Len(sLine(24)) > 0 Then
                                sLine(25) = Replace(sLine(25), vbCrLf, " ")
                            Else
                                For i = 0 To 3
                                    If VB.Len(sLine(20 + i)) > 0 Then
                                        sLine(24) = sLine(20 + i)
                                        sLine(20 + i) = ""
                                        Exit For
                                    End If
                                Next
                            End If
                            iTmp = 4

                        ElseIf VB.Len(sLine(25)) > 0 Then
                            For i = 0 To 3
                                If VB.Len(sLine(20 + i)) > 0 Then
                                    sLine(20 + i) = sLine(20 + i) & " " & Replace(sLine(25), vbCrLf, " ")
                                    sLine(25) = ""
                                    iTmp = i
                                    Exit For
                                End If
                            Next
                        End If

                End Select


                If iTmp >= 0 And iTmp <= 4 Then

                    ' i ends at 5 when levels 20 to 24 are all empty, so such rows are not
                    ' written.
                    For i = 0 To 4
                        If VB.Len(sLine(20 + i)) > 0 Then Exit For
                    Next

                    If i <= 4 Then

                        '内訳表処理
                        gclsDbWork.AddNew("PdfStreamHead")
                        ' ReportNo is always 1 for this sheet. LineNo counts every body row
                        ' visited, written or not, and PageNo counts 13-row pages.
                        gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
                        gclsDbWork.AddData("ReportNo", 1)
                        gclsDbWork.AddData("LineNo", iLine)
                        gclsDbWork.AddData("PageNo", iPage)

                        ' Field names come from gsColName, so each genumCol value indexes both the
                        ' name table and sLine. Every column except eUnit is trimmed and has its
                        ' double spaces collapsed.
                        For iCol = (genumCol.eMusi) To (genumCol.eMei)
                            If iCol = genumCol.eUnit Then
                                gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                            Else
                                gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                            End If
                        Next iCol

                        If (bKeisen) Then
                            gclsDbWork.AddData("BodyDelimiter", genumPageKubun.eCell) '明細発生区分 1:セル
                            bKeisen = False '１度だけしかやらない
                        End If
                        gclsDbWork.AddUpdate()

                    End If

                End If
            End If

            iLine = iLine + 1

            iRow = iRow + 1
            ' Page break: after row 13 is handled, iRow is 14 and (14 - 1) Mod 13 = 0. iPage then
            ' goes up and iRow jumps to 17, past the next page's three header rows.
            If (iRow - 1) Mod 13 = 0 Then
                '改頁
                iPage = iPage + 1
                iRow = iRow + 3
                ' Progress is scaled into the caller's range. With range 10 to 30, iRow 17 and
                ' lMax 170, the value is Int(17 / 170 * 20) + 10 = 12.
                gclsXls.ProgressSub(sMsg1, sMsg2, Int(iRow / lMax * (lMsgEnd - lMsgStart)) + lMsgStart)
            End If

            'ヘッダー用処理
            If bHyouSai Then
                ' bFirst turns back on only after the whole 工事費計 row has been passed, so writing
                ' resumes from the next row.
                bFirst = True
                bHyouSai = False
            End If
        Loop
        objSheet = Nothing


        ' On Error Resume Next lets the loop carry on past failing cells, and only the last error
        ' number is returned. That error is shown and then cleared.
        XlsToMdbUtiwake = Err.Number

        If (Err.Number <> 0) Then
            ShowError()
        End If
        If (Err.Number <> 0) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Reads the 明細書 sheet page by page. Each header page writes a header record (LineNo 0) when
    ''' its reference number differs from the previous header's. Each body row then writes a record
    ''' under the current ReportNo, with iPos as LineNo and iLine as PageNo.
    ''' </summary>
    Private Function XlsToMdbMeisai(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer


        Dim sText As String
        Dim i As Integer
        Dim sLine(40) As String
        Dim iCol As genumCol
        Dim sTmp1 As String
        Dim iPos As Integer
        Dim iTmp As Integer
        Dim iReportNo As Integer
        ' Holds the previous header's index 33 as text. Starting it at "" means the first header
        ' always opens a new report.
        Dim iReportNoOld As String
        Dim iPage As Integer
        Dim iLine As Integer
        Dim lMax As Integer
        Dim iRow As Integer
        Dim sSplit() As String

        On Error Resume Next
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        Dim objSheet As Object = xlsBook.Worksheets("明細書")
        lMax = objSheet.UsedRange.Rows.Count

        iPage = 1
        iLine = 1
        iRow = 1

        iReportNoOld = ""
        iReportNo = 0
        Do While iRow < lMax

            ' A total row ends the current report's body on this page. The jump lands on the next
            ' page's first row, where the header branch below reads a new header.
            If InStr(objSheet.Cells(iRow, 1).Text, "　　　　　　　　　　　　計") > 0 Then
                ' Jump to the first row of the next page. For example, row 20 gives Int((20 - 1) / 13) *
                ' 13 + 14 = 27.
                iRow = Int((iRow - 1) / 13) * 13 + 14
                If iRow >= lMax Then Exit Do
            End If

            ' Headers are read only at row 1 and after a total-row jump. The page break at the
            ' bottom of the loop already moves past header rows, so pages reached that way
            ' continue the current report without reading a header.
            If (iRow - 1) Mod 13 = 0 Then
                '改頁
                gclsXls.ProgressSub(sMsg1, sMsg2, Int(iRow / lMax * (lMsgEnd - lMsgStart)) + lMsgStart)

                Array.Clear(sLine, 0, sLine.Length)

                sLine(18) = "0"      '仮設別項計上
                sLine(19) = "0"      '諸雑費計上
                sLine(27) = "0"      '歩掛
                sLine(28) = "0"      '工区
                sLine(29) = "0"      '契約
                sLine(30) = "0"      '契約区分
                sLine(31) = "0"      '契約歩掛
                sLine(32) = "0"      '03年基準価格
                sLine(33) = "0"      '10年基準価格
                sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Meisaisyo)

                ' A header whose column 3 is blank ends the whole read.
                If Len(Trim(objSheet.Cells(iRow, 3).Text)) = 0 Then
                    'ENDページ処理なし
                    Exit Do
                End If

                ' Column 3 is split on single spaces after doubles are collapsed. All tokens
                ' except the last two form the name; the last token, minus 当り, goes to 26, and the
                ' one before it goes to 27. For example, "A B 2 m当り" gives the name "A B", "m" in
                ' 26, and 27 from "2".
                sSplit = Split(DeleteDoubleSpace(Trim(objSheet.Cells(iRow, 3).Text)), " ")

                '内訳書情報
                sText = ""

                ' sText is built with a leading space, which Mid(sText, 2) then drops.
                For i = 0 To UBound(sSplit) - 2
                    sText = sText & " " & sSplit(i)
                Next

                sLine(24) = Mid(sText, 2)    'name
                sLine(26) = Replace(sSplit(UBound(sSplit)), "当り", "")
                sLine(27) = CStr(ThatsNullNum(sSplit(UBound(sSplit) - 1), 0))

                sSplit = Split(Trim(objSheet.Cells(iRow, 1).Text), vbLf)
                sText = ""
                ' Only a first line that matches this pattern, and yields a numeric value, sets
                ' index 33; otherwise index 33 stays "0".
                If sSplit(0) Like "明細　第*号" Then

                    sText = CStr(GetNumInText(sSplit(0)))
                End If
                If IsNumeric(sText) Then

                    'ページ内明細書ヘッダーインデックス
                    sLine(33) = sText

                End If

                ' A header with the same index 33 as the previous one continues that report: no
                ' new header record is written and iPos keeps counting. iLine, which is stored as
                ' PageNo, rises on every header page either way.
                If iReportNoOld = sLine(33) Then
                    iLine = iLine + 1
                Else
                    iLine = iLine + 1
                    iReportNo = iReportNo + 1
                    ' iPos restarts at 1 for the first body row of a new report, since the header
                    ' record itself takes LineNo 0.
                    iPos = 1

                    '明細書処理
                    gclsDbWork.AddNew("PdfStreamHead")
                    gclsDbWork.AddData("ReportId", genumReport.eMeisai)
                    gclsDbWork.AddData("ReportNo", iReportNo)
                    gclsDbWork.AddData("LineNo", 0)
                    gclsDbWork.AddData("PageNo", iLine)

                    For iCol = (genumCol.eMusi) To (genumCol.eMei)
                        If iCol = genumCol.eUnit Then
                            gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                        Else
                            gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                        End If
                    Next iCol
                    gclsDbWork.AddUpdate()

                    iReportNoOld = sLine(33)

                End If
                ' Moves past the three header rows to the first body row.
                iRow = iRow + 3
            End If

            ' Body rows follow the same rules as in XlsToMdbUtiwake, except that the indents are
            ' fixed. 9, 7, 5, 3 and 1 leading spaces select levels 24 down to 20.
            Array.Clear(sLine, 0, sLine.Length)

            sLine(18) = "0"      '仮設別項計上
            sLine(19) = "0"      '諸雑費計上
            sLine(27) = "0"      '歩掛
            sLine(28) = "0"      '工区
            sLine(29) = "0"      '契約
            sLine(30) = "0"      '契約区分
            sLine(31) = "0"      '契約歩掛
            sLine(32) = "0"      '03年基準価格
            sLine(33) = "0"      '10年基準価格
            sLine(34) = "0"      'ページ区分

            '内訳表情報
            sSplit = Split(objSheet.Cells(iRow, 1).Text, vbLf)
            ReDim Preserve sSplit(2)

            If Left$(sSplit(0), 9) = Space(9) Then
                sLine(24) = VB.Trim(sSplit(0))
            ElseIf Left$(sSplit(0), 7) = Space(7) Then
                sLine(23) = VB.Trim(sSplit(0))
            ElseIf Left$(sSplit(0), 5) = Space(5) Then
                sLine(22) = VB.Trim(sSplit(0))
            ElseIf Left$(sSplit(0), 3) = Space(3) Then
                sLine(21) = VB.Trim(sSplit(0))
            ElseIf Left$(sSplit(0), 1) = Space(1) Then
                sLine(20) = VB.Trim(sSplit(0))
            End If

            sSplit(1) = VB.Trim(sSplit(1))
            sSplit(2) = VB.Trim(sSplit(2))

            If Len(sSplit(1)) + Len(sSplit(2)) > 0 Then
                sLine(25) = sSplit(1) & vbCrLf & sSplit(2)
            Else
                sLine(25) = ""
            End If

            sLine(26) = objSheet.Cells(iRow, 3).Text
            sLine(27) = CStr(ThatsNullNum(objSheet.Cells(iRow, 2).Text, 0))

            sSplit = Split(objSheet.Cells(iRow, 6).Text, vbLf)
            ReDim Preserve sSplit(2)

            If sSplit(1) Like "明細　第*号表" Then

                sText = CStr(GetNumInText(sSplit(1))) '明細書ヘッダーインデックス作成用

                'ページ内明細書ヘッダーインデックス
                sLine(33) = sText
                sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Meisaisyo)

            ElseIf sSplit(1) Like "施工　第*号表" Then

                sTmp1 = Replace(sSplit(1), "-", "") '明細書ヘッダーインデックス作成用

                sTmp1 = GetNumInText(sTmp1)

                'ページ内明細書ヘッダーインデックス
                sLine(33) = sTmp1
                sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Syuusei)

            End If
            sLine(35) = sSplit(2)

            Select Case sLine(34)
                Case CStr(genumPageKubun.ePdfStreamHead_Meisaisyo), CStr(genumPageKubun.ePdfStreamHead_Syuusei)
                    If VB.Len(sLine(24)) = 0 Then
                        For i = 0 To 3
                            If VB.Len(sLine(20 + i)) > 0 Then
                                sLine(24) = sLine(20 + i)
                                sLine(20 + i) = ""
                                Exit For
                            End If
                        Next
                    End If
                    iTmp = 4

                Case Else
                    If VB.Len(sLine(26)) > 0 Then
                        If VB.Len(sLine(24)) > 0 Then
                            sLine(25) = Replace(sLine(25), vbCrLf, " ")
                        Else
                            For i = 0 To 3
                                If VB.Len(sLine(20 + i)) > 0 Then
                                    sLine(24) = sLine(20 + i)
                                    sLine(20 + i) = ""
                                    Exit For
                                End If
                            Next
                        End If
                        iTmp = 4

                    ElseIf VB.Len(sLine(25)) > 0 Then
                        For i = 0 To 3
                            If VB.Len(sLine(20 + i)) > 0 Then
                                sLine(20 + i) = sLine(20 + i) & " " & Replace(sLine(25), vbCrLf, " ")
                                sLine(25) = ""
                                iTmp = i
                                Exit For
                            End If
                        Next
                    End If

            End Select


            ' A row is written only when one of levels 20 to 24 has text, as in the breakdown.
            If iTmp >= 0 And iTmp <= 4 And VB.Len(sLine(20) & sLine(21) & sLine(22) & sLine(23) & sLine(24)) > 0 Then

                '内訳表処理
                gclsDbWork.AddNew("PdfStreamHead")
                gclsDbWork.AddData("ReportId", genumReport.eMeisai)
                gclsDbWork.AddData("ReportNo", iReportNo)
                gclsDbWork.AddData("LineNo", iPos)
                gclsDbWork.AddData("PageNo", iLine)

                For iCol = (genumCol.eMusi) To (genumCol.eMei)
                    If iCol = genumCol.eUnit Then
                        gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                    Else
                        gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                    End If
                Next iCol
                gclsDbWork.AddUpdate()

            End If

            ' iPos advances for every body row, written or not, so the LineNo values stored can
            ' skip numbers.
            iPos = iPos + 1

            iRow = iRow + 1
            ' Same 13-row page break as in XlsToMdbUtiwake, except that it advances iLine, the
            ' PageNo counter, and skips the header rows without reading them.
            If (iRow - 1) Mod 13 = 0 Then
                '改頁
                iLine = iLine + 1
                iRow = iRow + 3
                gclsXls.ProgressSub(sMsg1, sMsg2, Int(iRow / lMax * (lMsgEnd - lMsgStart)) + lMsgStart)
            End If


        Loop
        objSheet = Nothing


        ' Returns the last error number after it has been shown and cleared.
        XlsToMdbMeisai = Err.Number

        If (Err.Number <> 0) Then
            ShowError()
        End If
        If (Err.Number <> 0) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Reads the 単価表 sheet under ReportId eDaika1, using the same 13-row paging and new-report rule
    ''' as XlsToMdbMeisai. It differs in its header columns, in taking the body name from the second
    ''' line of column 1, and in skipping pages that begin with totals or merged cells.
    ''' </summary>
    Private Function XlsToMdbTanka(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer


        Dim sText As String
        Dim i As Integer
        Dim sLine(40) As String
        Dim iCol As genumCol
        Dim sTmp1 As String
        Dim iPos As Integer
        Dim iTmp As Integer
        Dim iReportNo As Integer
        Dim iReportNoOld As String
        Dim iPage As Integer
        Dim iLine As Integer
        Dim lMax As Integer
        Dim iRow As Integer
        Dim sSplit() As String

        On Error Resume Next
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        Dim objSheet As Object = xlsBook.Worksheets("単価表")
        lMax = objSheet.UsedRange.Rows.Count

        iPage = 1
        iLine = 1
        iRow = 1

        iReportNoOld = ""
        iReportNo = 0
        Dim bTotal As Boolean
        Do While iRow < lMax

            ' bTotal marks a 合計 row, and a 単位当り row is handled the same way.
            bTotal = InStr(objSheet.Cells(iRow, 1).Text, "  　　　　　　　　　　　合計") > 0
            If (bTotal) Or (InStr(objSheet.Cells(iRow, 1).Text, "  　　　　　　　　　　　単位当り") > 0) Then
                ' Jump to the first row of the next page. For example, row 20 gives Int((20 - 1) / 13) *
                ' 13 + 14 = 27.
                iRow = Int((iRow - 1) / 13) * 13 + 14
                ' After the jump, the new page's first body row (iRow + 3) is checked. If that row
                ' is merged, or is itself a total row, the page is skipped as well. Because iRow
                ' now sits at a page start 13k + 1, Int(iRow / 13) * 13 + 14 is the next page
                ' start; for example, 27 goes to 40.
                Do
                    If objSheet.Range("A" & (iRow + 3)).MergeCells = True Then
                        iRow = Int(iRow / 13) * 13 + 14
                    ElseIf (InStr(objSheet.Cells(iRow + 3, 1).Text, "  　　　　　　　　　　　合計") > 0) _
                     Or (InStr(objSheet.Cells(iRow + 3, 1).Text, "  　　　　　　　　　　　単位当り") > 0) Then
                        iRow = Int(iRow / 13) * 13 + 14
                    Else
                        Exit Do
                    End If
                Loop
                ' Ends the read once the jumps reach or pass lMax.
                If iRow >= lMax Then Exit Do
            End If

            If (iRow - 1) Mod 13 = 0 Then
                '改頁
                gclsXls.ProgressSub(sMsg1, sMsg2, Int(iRow / lMax * (lMsgEnd - lMsgStart)) + lMsgStart)

                Array.Clear(sLine, 0, sLine.Length)

                sLine(18) = "0"      '仮設別項計上
                sLine(19) = "0"      '諸雑費計上
                sLine(27) = "0"      '歩掛
                sLine(28) = "0"      '工区
                sLine(29) = "0"      '契約
                sLine(30) = "0"      '契約区分
                sLine(31) = "0"      '契約歩掛
                sLine(32) = "0"      '03年基準価格
                sLine(33) = "0"      '10年基準価格
                sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Syuusei)

                '内訳書情報
                sLine(24) = VB.Trim(objSheet.Cells(iRow, 3).Text)    'name
                sLine(25) = Replace(TrimMultiline(objSheet.Cells(iRow, 5).Text), vbLf, vbCrLf)

                sSplit = Split(DeleteDoubleSpace(Trim(objSheet.Cells(iRow, 7).Text)), " ")
                ' ReDim Preserve keeps indexes 0 to 2 valid when column 7 has fewer tokens.
                ReDim Preserve sSplit(2)

                sLine(26) = Replace(sSplit(1), "当り", "")
                sLine(27) = CStr(ThatsNullNum(sSplit(0), 0))

                '明細書情報
                sSplit = Split(VB.Trim(objSheet.Cells(iRow, 1).Text), vbLf)

                sText = ""

                ' Hyphens are stripped from the first line of column 1 before its number is taken.
                ' A line that does not match leaves index 33 at "0".
                If sSplit(0) Like "施工　第*号" Then

                    sText = CStr(GetNumInText(Replace(sSplit(0), "-", "")))

                End If
                If IsNumeric(sText) Then

                    'ページ内明細書ヘッダーインデックス
                    sLine(33) = sText

                End If

                ' Same rule as in XlsToMdbMeisai: a header record with LineNo 0 is written only
                ' when index 33 differs from the previous header's.
                If iReportNoOld = sLine(33) Then
                    iLine = iLine + 1
                Else
                    iLine = iLine + 1
                    iReportNo = iReportNo + 1
                    iPos = 1

                    '明細書処理
                    gclsDbWork.AddNew("PdfStreamHead")
                    gclsDbWork.AddData("ReportId", genumReport.eDaika1)
                    gclsDbWork.AddData("ReportNo", iReportNo)
                    gclsDbWork.AddData("LineNo", 0)
                    gclsDbWork.AddData("PageNo", iLine)

                    For iCol = (genumCol.eMusi) To (genumCol.eMei)
                        If iCol = genumCol.eUnit Then
                            gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                        Else
                            gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                        End If
                    Next iCol
                    gclsDbWork.AddUpdate()

                    iReportNoOld = sLine(33)

                End If

                iRow = iRow + 3

            End If
            Array.Clear(sLine, 0, sLine.Length)

            sLine(18) = "0"      '仮設別項計上
            sLine(19) = "0"      '諸雑費計上
            sLine(27) = "0"      '歩掛
            sLine(28) = "0"      '工区
            sLine(29) = "0"      '契約
            sLine(30) = "0"      '契約区分
            sLine(31) = "0"      '契約歩掛
            sLine(32) = "0"      '03年基準価格
            sLine(33) = "0"      '10年基準価格
            sLine(34) = "0"      'ページ区分

            '内訳表情報
            sSplit = Split(objSheet.Cells(iRow, 1).Text, vbLf)
            ' Column 1 is read as up to four lines: the second is the name in level 24, and the
            ' third and fourth become the two-line text. The first line and levels 20 to 23 are
            ' not used, so only rows with a name are written.
            ReDim Preserve sSplit(3)

            sLine(24) = VB.Trim(sSplit(1))
            sSplit(2) = VB.Trim(sSplit(2))
            sSplit(3) = VB.Trim(sSplit(3))

            If Len(sSplit(2)) + Len(sSplit(3)) > 0 Then
                sLine(25) = sSplit(2) & vbCrLf & sSplit(3)
            Else
                sLine(25) = ""
            End If

            sLine(26) = objSheet.Cells(iRow, 3).Text
            sLine(27) = CStr(ThatsNullNum(objSheet.Cells(iRow, 2).Text, 0))

            sSplit = Split(objSheet.Cells(iRow, 6).Text, vbLf)
            ReDim Preserve sSplit(2)

            If sSplit(1) Like "明細　第*号表" Then

                sText = CStr(GetNumInText(sSplit(1))) '明細書ヘッダーインデックス作成用

                'ページ内明細書ヘッダーインデックス
                sLine(33) = sText
                sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Meisaisyo)

            ElseIf sSplit(1) Like "施工　第*号表" Then

                sTmp1 = Replace(sSplit(1), "-", "") '明細書ヘッダーインデックス作成用

                sTmp1 = GetNumInText(sTmp1)

                'ページ内明細書ヘッダーインデックス
                sLine(33) = sTmp1
                sLine(34) = CStr(genumPageKubun.ePdfStreamHead_Syuusei)

            End If
            sLine(35) = sSplit(2)

            Select Case sLine(34)
                Case CStr(genumPageKubun.ePdfStreamHead_Meisaisyo), CStr(genumPageKubun.ePdfStreamHead_Syuusei)
                    If VB.Len(sLine(24)) = 0 Then
                        For i = 0 To 3
                            If VB.Len(sLine(20 + i)) > 0 Then
                                sLine(24) = sLine(20 + i)
                                sLine(20 + i) = ""
                                Exit For
                            End If
                        Next
                    End If
                    iTmp = 4

                Case Else
                    If VB.Len(sLine(26)) > 0 Then
                        If VB.Len(sLine(24)) > 0 Then
                            sLine(25) = Replace(sLine(25), vbCrLf, " ")
                        Else
                            For i = 0 To 3
                                If VB.Len(sLine(20 + i)) > 0 Then
                                    sLine(24) = sLine(20 + i)
                                    sLine(20 + i) = ""
                                    Exit For
                                End If
                            Next
                        End If
                        iTmp = 4

                    ElseIf VB.Len(sLine(25)) > 0 Then
                        For i = 0 To 3
                            If VB.Len(sLine(20 + i)) > 0 Then
                                sLine(20 + i) = sLine(20 + i) & " " & Replace(sLine(25), vbCrLf, " ")
                                sLine(25) = ""
                                iTmp = i
                                Exit For
                            End If
                        Next
                    End If

            End Select


            ' A row is written only when one of levels 20 to 24 has text, as in the breakdown.
            If iTmp >= 0 And iTmp <= 4 And VB.Len(sLine(20) & sLine(21) & sLine(22) & sLine(23) & sLine(24)) > 0 Then

                '内訳表処理
                gclsDbWork.AddNew("PdfStreamHead")
                gclsDbWork.AddData("ReportId", genumReport.eDaika1)
                gclsDbWork.AddData("ReportNo", iReportNo)
                gclsDbWork.AddData("LineNo", iPos)
                gclsDbWork.AddData("PageNo", iLine)

                For iCol = (genumCol.eMusi) To (genumCol.eMei)
                    If iCol = genumCol.eUnit Then
                        gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                    Else
                        gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                    End If
                Next iCol
                gclsDbWork.AddUpdate()

            End If

            iPos = iPos + 1

            iRow = iRow + 1
            ' Page break as in XlsToMdbMeisai: iLine advances and the header rows are skipped
            ' unread.
            If (iRow - 1) Mod 13 = 0 Then
                '改頁
                iLine = iLine + 1
                iRow = iRow + 3
            End If

        Loop
        objSheet = Nothing


        ' Returns the last error number after it has been shown and cleared.
        XlsToMdbTanka = Err.Number

        If (Err.Number <> 0) Then
            ShowError()
        End If
        If (Err.Number <> 0) Then
            Err.Clear()
        End If

    End Function


End Class

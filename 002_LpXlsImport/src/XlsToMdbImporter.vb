' Reads the "金抜設計書" worksheet of an Excel workbook and stores its lines as PdfStreamHead rows
' through gclsDbWork. XlsToMdb passes that sheet to XlsToMdb2, which walks it in pages of 43 rows
' from row 87 and sorts each page by the report code in column 3, two rows below the page start.
' Each page goes to XlsToMdbUtiwake, XlsToMdbDaika or XlsToMdbKousyu. These readers share state
' through ByRef arguments: a running line counter, report counters, the report code carried onto
' continuation pages, and two flags. Each line is built in a string array indexed by genumCol
' values and written column by column under the names in gsColName.
Option Strict Off
Option Explicit On

Public Class XlsToMdbImporter

    ''' <summary>
    ''' Fills the caller's array with a single empty entry. ReDim discards whatever the array held
    ''' before.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ReDim sFileNames(0)
        sFileNames(0) = ""

    End Sub

    ''' <summary>
    ''' Returns exactly one sheet name. It is the only name XlsToMdb acts on.
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)
        sSheetNames(0) = "金抜設計書"

    End Sub

    ''' <summary>
    ''' The caller must already have sized the array so that its second dimension covers the
    ''' genumReport values used here. There is no ReDim, and On Error Resume Next would silently
    ''' skip any out-of-range write. Row 0 holds display names and row 1 holds the same code formats
    ''' that XlsToMdbInitType stores as UserCodeFormat rows.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        sDocumentNames(0, genumReport.eMeisaiNo) = "本工事費内訳書"
        sDocumentNames(0, genumReport.eMeisai) = "内訳書"
        sDocumentNames(1, genumReport.eMeisai) = "第,号内訳書"
        sDocumentNames(0, genumReport.eDaika1) = "代価表"
        sDocumentNames(1, genumReport.eDaika1) = "第,号代価表"

    End Sub

    ''' <summary>
    ''' Writes one UserCodeFormat row for 内訳書 and one for 代価表. ReportNo, LineNo and PageNo are -1,
    ''' which sets these rows apart from sheet rows, where ReportNo starts at 1 and PageNo at 1.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        With gclsDbWork
            .AddNew("PdfStreamHead")
            .AddData("ReportId", genumReport.eMeisai)
            .AddData("ReportNo", -1)
            .AddData("LineNo", -1)
            .AddData("PageNo", -1)
            .AddData("Level3", "UserCodeFormat")
            .AddData("hName", "第,号内訳書")
            .AddUpdate()
        End With

        With gclsDbWork
            .AddNew("PdfStreamHead")
            .AddData("ReportId", genumReport.eDaika1)
            .AddData("ReportNo", -1)
            .AddData("LineNo", -1)
            .AddData("PageNo", -1)
            .AddData("Level3", "UserCodeFormat")
            .AddData("hName", "第,号代価表")
            .AddUpdate()
        End With

    End Function

    ''' <summary>
    ''' Returns 0 for unknown sheet names. For the known sheet the result is also 0, because
    ''' XlsToMdb2 never assigns its return value; failures surface only through ShowError.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer
        On Error Resume Next

        XlsToMdb = 0

        ' Names are matched exactly, so any other sheet name writes nothing.
        Select Case sSheetName
        Case "金抜設計書"
            XlsToMdb = XlsToMdb2(xlsBook, "金抜設計書を読込中...", "3/4", 10, 90)
        End Select

        ' This catches errors raised in this method after XlsToMdb2 returns. The readers already
        ' report and clear their own errors.
        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()

    End Function

#Region "***** 金抜設計書 ************************************************************************************"

    'V1.2.5 全て最新ソースにOK 転記元シート違い------------------------
    Private Function XlsToMdb2(ByRef xlsBook As Object, sMsg1 As String, sMsg2 As String, lMsgStart As Long, lMsgEnd As Long) As Long
        ' Locates the sheet and then steps through it one page at a time. The row count from
        ' UsedRange is both the loop bound and the divisor for the progress bar. lPageNo and lRow
        ' go to the readers ByVal, so the readers' own row arithmetic never moves this loop.
        On Error Resume Next

        Dim bEndKousyu As Boolean
        Dim bEndDaika1 As Boolean
        Dim xlsSheet As Object
        Dim lPageNo As Long
        Dim lUtiwakeNo As Long
        Dim lLineNo As Long
        Dim lDaika1No As Long
        Dim lRowEnd As Long
        Dim lRow As Long
        Dim sUserCode As String

        sUserCode = ""
        With gclsXls
            .ProgressSub(sMsg1, sMsg2, lMsgStart)

            With xlsBook
                xlsSheet = .Worksheets("金抜設計書")
            End With
            With xlsSheet
                lRowEnd = .UsedRange.Rows.Count
            End With

            lPageNo = 1
            lUtiwakeNo = 1
            ' The first page starts at row 87 and each page is 43 rows long. The header code for a
            ' page is read from column 3, row lRow + 2 (row 89 on the first page).
            lRow = 87
            bEndKousyu = False
            bEndDaika1 = False
            lLineNo = 0
            lDaika1No = 0

            For lRow = 87 To lRowEnd Step 43
                ' A page whose header cell is empty continues the previous report when sUserCode
                ' still holds a 内訳書 or 代価表 code. For example, "第3号内訳書" on one page and an empty
                ' header on the next sends both pages to XlsToMdbUtiwake. Once a reader sets
                ' sUserCode to "END", an empty header no longer matches either pattern and the
                ' page falls to the last branch.
                If ThatsNull(xlsSheet.Cells(lRow + 2, 3).Text) Like "第*号内訳書" Or
                        (xlsSheet.Cells(lRow + 2, 3).Text = "" And sUserCode Like "第*号内訳書") Then
                    ' lUtiwakeNo is passed as the reader's line counter, and this method's lLineNo
                    ' is passed as its report counter. lLineNo therefore counts 内訳書 reports, not
                    ' lines.
                    XlsToMdbUtiwake(xlsSheet, lRow, lPageNo, lUtiwakeNo, lLineNo, sUserCode)
                ElseIf xlsSheet.Cells(lRow + 2, 3).Text Like "第*号代価表" Or
                        (xlsSheet.Cells(lRow + 2, 3).Text = "" And sUserCode Like "第*号代価表") Then
                    ' lDaika1No counts 代価表 reports. bEndDaika1 is passed as the reader's
                    ' bValUnitIsNull flag, so the flag carries over to continuation pages.
                    XlsToMdbDaika(xlsSheet, lRow, lPageNo, lUtiwakeNo, lDaika1No, sUserCode, bEndDaika1)
                Else
                    ' Pages that are neither 内訳書 nor 代価表 are read only until XlsToMdbKousyu finds
                    ' its end marker. Later pages of that kind are skipped.
                    If bEndKousyu = False Then XlsToMdbKousyu(xlsSheet, lRow, lPageNo, lUtiwakeNo, bEndKousyu)
                End If
                lPageNo = lPageNo + 1
                ' Progress scales the page start row into the lMsgStart to lMsgEnd range. Example:
                ' row 87 of 500 with a range of 10 to 90 gives Int(87/500*80) + 10 = 13 + 10 = 23.
                .ProgressSub(sMsg1, sMsg2, Int(lRow / lRowEnd * (lMsgEnd - lMsgStart)) + lMsgStart)
            Next

        End With

    End Function

    ''' <summary>
    ''' Reads up to 9 lines of 4 rows each and writes them as eUtiwake rows under ReportNo 1. The
    ''' line counter is shared with the other readers. lSheetRow is ByVal, so the offsets it
    ''' accumulates here stay local.
    ''' </summary>
    Private Function XlsToMdbKousyu(ByRef xlsSheet As Object, lSheetRow As Long, lPageNo As Long, _
                                       ByRef lLineNo As Long, ByRef bEndKousyu As Boolean) As Long
        Dim eCol As genumCol
        Dim lRowOffset As Long
        Dim lKinkoLine As Long
        Dim sReportNo2 As String
        Dim sText(40) As String

        With xlsSheet

            ' Lines begin 6 rows below the page start. On the first page that is rows 93, 97, and
            ' so on up to 125.
            lSheetRow = lSheetRow + 6

            For lRowOffset = 0 To 8

                ' The marker in column 1 ends this line loop. It also sets bEndKousyu, so
                ' XlsToMdb2 stops sending pages here.
                If xlsSheet.Cells(lSheetRow, 1).Text = "＊直接工事費＊" Then
                    bEndKousyu = True
                    Exit For
                End If

                ' The array is reused for each line. Clearing it and then seeding the numeric
                ' columns with "0" means that no value from the previous line leaks through and
                ' that numeric fields are never empty.
                Array.Clear(sText, 0, sText.Length)
                sText(18) = "0"
                sText(19) = "0"
                sText(27) = "0"
                sText(28) = "0"
                sText(29) = "0"
                sText(30) = "0"
                sText(31) = "0"
                sText(32) = "0"
                sText(33) = "0"
                sText(34) = "0"

                sText(23) = xlsSheet.Cells(lSheetRow, 1).Text '明細書名

                ' lKinkoLine is reset per line, so a line with columns 1 and 2 both empty is
                ' skipped. 3 marks a heading line (column 1 only) and 4 marks a named item.
                lKinkoLine = -1
                If Len(sText(23)) > 0 Then
                    lKinkoLine = 3
                End If

                ' This test only matches when lKinkoLine is 3, and then it checks the heading just
                ' read. A heading starting with "＊" sets -1, so this line is skipped. Other values
                ' point at cells already cleared or set to "0",
                ' which never match.
                If Left(sText(20 + lKinkoLine), 1) = "＊" Then
                    lKinkoLine = -1
                End If

                sText(24) = xlsSheet.Cells(lSheetRow, 2).Text '名称

                If Len(sText(24)) > 0 Then
                    lKinkoLine = 4
                End If

                ' The spec text gathers column 7 from the three rows below the line. The first two
                ' rows are joined by a line break; the third is joined by a line break only if
                ' there is none yet, otherwise by a space. So "A","B","C" gives "A" CrLf "B C",
                ' and "A","","C" gives "A" CrLf "C".
                sText(25) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 1, 7).Text)
                If Len(xlsSheet.Cells(lSheetRow + 2, 7).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 2, 7).Text
                    Else
                        sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 2, 7).Text
                    End If
                End If
                If Len(xlsSheet.Cells(lSheetRow + 3, 7).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 3, 7).Text
                    Else
                        If InStr(sText(25), vbCrLf) = 0 Then
                            sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 3, 7).Text
                        Else
                            sText(25) = sText(25) & " " & xlsSheet.Cells(lSheetRow + 3, 7).Text
                        End If
                    End If
                End If

                ' A heading line (lKinkoLine 3) has no separate spec column. Its spec is folded
                ' into the heading text, with line breaks turned into spaces.
                If lKinkoLine < 4 And Len(sText(25)) > 0 Then
                    sText(23) = sText(23) & " " & Replace(sText(25), vbCrLf, " ")
                    sText(25) = ""
                End If

                ' Heading lines get a unit of 式 and a quantity of 1. Named items read unit and
                ' quantity from the sheet. A blank unit becomes a full-width space, and a
                ' non-numeric quantity becomes "0".
                If lKinkoLine < 4 Then
                    sText(26) = "式"
                    sText(27) = "1"
                Else
                    sText(26) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 3, 29).Text)
                    If Len(sText(26)) = 0 Then
                        sText(26) = "　"
                    End If
                    sText(27) = Format(xlsSheet.Cells(lSheetRow + 3, 23).Text) '数量
                    If Not IsNumeric(sText(27)) Then sText(27) = "0"
                End If

                ' A cross-reference in column 52 sets the referenced number in sText(33) and the
                ' report kind in sText(34): 5 for 内訳書, 6 for 代価表. Both are set only when the
                ' extracted number is numeric; otherwise they keep "0".
                sReportNo2 = xlsSheet.Cells(lSheetRow + 3, 52).Text
                If sReportNo2 Like "第*号内訳書" Then
                    sReportNo2 = GetNumInText(sReportNo2)
                    If IsNumeric(sReportNo2) Then
                        sText(33) = sReportNo2
                        sText(34) = 5 '内訳書
                    End If
                ElseIf sReportNo2 Like "第*号代価表" Then
                    ' Hyphens are removed before GetNumInText runs, so "第1-2号代価表" is read as
                    ' "第12号代価表".
                    sReportNo2 = Replace(sReportNo2, "-", "")
                    sReportNo2 = GetNumInText(sReportNo2)
                    If IsNumeric(sReportNo2) Then
                        sText(33) = sReportNo2
                        sText(34) = 6 '代価表
                    End If
                Else
                    sReportNo2 = ""
                End If

                sText(35) = xlsSheet.Cells(lSheetRow + 3, 45).Text

                ' Only 3 or 4 can reach this point besides -1, so lines with neither a heading nor
                ' a name are not written.
                If lKinkoLine >= 0 And lKinkoLine <= 4 Then
                    With gclsDbWork
                        .AddNew("PdfStreamHead")
                        .AddData("ReportId", genumReport.eUtiwake)
                        .AddData("ReportNo", 1)
                        .AddData("LineNo", lLineNo)
                        .AddData("PageNo", lPageNo)
                        ' The unit column is stored exactly as read, so its full-width-space
                        ' placeholder is kept. Every other column is trimmed and passed through
                        ' DeleteDoubleSpace.
                        For eCol = genumCol.eMusi To genumCol.eHiMoku
                            If eCol = genumCol.eUnit Then
                                .AddData(gsColName(eCol), sText(eCol))
                            Else
                                .AddData(gsColName(eCol), DeleteDoubleSpace(Trim(sText(eCol))))
                            End If
                        Next
                        .AddUpdate()
                    End With
                End If

                ' The counter advances even for skipped lines, so LineNo values can have gaps.
                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 4

            Next

        End With

        ' Returns the last error number, reports it, and then clears it so the caller's error
        ' checks start clean.
        XlsToMdbKousyu = Err.Number
        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Handles one 内訳書 page. When the header cell holds a code, it first writes the report's header
    ''' row with LineNo 0. It then reads up to 9 item lines of 4 rows each, until a line whose
    ''' column 7 starts with "＊＊".
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsSheet As Object, lSheetRow As Long, lPageNo As Long, _
                                       ByRef lLineNo As Long, ByRef lReportNo As Long, ByRef sUserCode As String) As Long
        On Error Resume Next

        Dim eCol As genumCol
        Dim lRowOffset As Long
        Dim sReportNo2 As String
        Dim sText(40) As String

        sReportNo2 = ""

        With xlsSheet

            If sUserCode = "END" And xlsSheet.Cells(lSheetRow + 2, 3).Text = "" Then Exit Function

            ' A non-empty header starts a new report. On a continuation page this block is
            ' skipped, and the items keep the current report number and line counter.
            If Len(xlsSheet.Cells(lSheetRow + 2, 3).Text) > 0 Then
                Array.Clear(sText, 0, sText.Length)
                sText(18) = "0"
                sText(19) = "0"
                sText(27) = "0"
                sText(28) = "0"
                sText(29) = "0"
                sText(30) = "0"
                sText(31) = "0"
                sText(32) = "0"
                sText(33) = "0"
                sText(34) = 5 '内訳書

                ' The header name comes from column 17 and defaults to a full-width space. The
                ' spec text comes from column 34, merged with the same at-most-one-line-break rule
                ' used for items.
                sText(24) = xlsSheet.Cells(lSheetRow + 1, 17).Text
                If sText(24) = "" Then sText(24) = "　"
                sText(25) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 1, 34).Text)

                If Len(xlsSheet.Cells(lSheetRow + 2, 34).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 2, 34).Text
                    Else
                        sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 2, 34).Text
                    End If
                End If
                If Len(xlsSheet.Cells(lSheetRow + 3, 34).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 3, 34).Text
                    Else
                        If InStr(sText(25), vbCrLf) = 0 Then
                            sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 3, 34).Text
                        Else
                            sText(25) = sText(25) & " " & xlsSheet.Cells(lSheetRow + 3, 34).Text
                        End If
                    End If
                End If
                ' The code is kept in sUserCode so that later pages with an empty header cell are
                ' recognised as part of this report.
                sUserCode = xlsSheet.Cells(lSheetRow + 2, 3).Text
                If sUserCode Like "第*号内訳書" Then sReportNo2 = GetNumInText(sUserCode)
                If IsNumeric(sReportNo2) Then sText(33) = sReportNo2
                sText(27) = 1
                sText(26) = "式"

                ' The report counter is incremented before use, so the first 内訳書 is ReportNo 1.
                ' Item numbering restarts at 1 under the header row's 0.
                lReportNo = lReportNo + 1 'V121
                lLineNo = 1

                With gclsDbWork
                    .AddNew("PdfStreamHead")
                    .AddData("ReportId", genumReport.eMeisai)
                    .AddData("ReportNo", lReportNo)
                    .AddData("LineNo", 0)
                    .AddData("PageNo", lPageNo)
                    For eCol = genumCol.eMusi To genumCol.eHiMoku
                        If eCol = genumCol.eUnit Then
                            .AddData(gsColName(eCol), sText(eCol))
                        Else
                            .AddData(gsColName(eCol), DeleteDoubleSpace(Trim(sText(eCol))))
                        End If
                    Next
                    .AddUpdate()
                End With

            End If

            ' Items start 6 rows below the page start, 4 rows apart, for at most 9 per page.
            lSheetRow = lSheetRow + 6

            For lRowOffset = 0 To 8

                ' The end marker sets sUserCode to "END". A following page with an empty header is
                ' then no longer treated as part of this report.
                If Left(xlsSheet.Cells(lSheetRow + 2, 7).Text, 2) = "＊＊" Then
                    sUserCode = "END"
                    Exit For
                End If

                Array.Clear(sText, 0, sText.Length)
                sText(18) = "0"
                sText(19) = "0"
                sText(27) = "0"
                sText(28) = "0"
                sText(29) = "0"
                sText(30) = "0"
                sText(31) = "0"
                sText(32) = "0"
                sText(33) = "0"
                sText(34) = "0"

                ' Item specs use only two rows of column 3, joined by a line break.
                sText(24) = xlsSheet.Cells(lSheetRow, 2).Text '名称
                sText(25) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 1, 3).Text)
                If Len(xlsSheet.Cells(lSheetRow + 2, 3).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 2, 3).Text
                    Else
                        sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 2, 3).Text
                    End If
                End If

                sText(26) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 3, 29).Text) '単位
                If Len(sText(26)) = 0 Then
                    sText(26) = "　"
                End If
                sText(27) = Format(xlsSheet.Cells(lSheetRow + 3, 23).Text) '数量
                If Not IsNumeric(sText(27)) Then sText(27) = "0"

                sReportNo2 = xlsSheet.Cells(lSheetRow + 3, 52).Text
                If sReportNo2 Like "第*号内訳書" Then
                    sReportNo2 = GetNumInText(sReportNo2)
                    If IsNumeric(sReportNo2) Then
                        sText(33) = sReportNo2
                        sText(34) = 5 '内訳書
                    End If
                ElseIf sReportNo2 Like "第*号代価表" Then
                    sReportNo2 = Replace(sReportNo2, "-", "")
                    sReportNo2 = GetNumInText(sReportNo2)
                    If IsNumeric(sReportNo2) Then
                        sText(33) = sReportNo2
                        sText(34) = 6 '代価表
                    End If
                Else
                    ' Items without a cross-reference have their spec flattened to one line.
                    sText(25) = Replace(sText(25), vbCrLf, " ") 'V121 追加
                End If

                sText(35) = xlsSheet.Cells(lSheetRow + 3, 47).Text '備考

                ' Rows with no name are not written, but LineNo still advances below.
                If Len(sText(24)) > 0 Then 'V121
                    With gclsDbWork
                        .AddNew("PdfStreamHead")
                        .AddData("ReportId", genumReport.eMeisai)
                        .AddData("ReportNo", lReportNo)
                        .AddData("LineNo", lLineNo)
                        .AddData("PageNo", lPageNo)
                        For eCol = genumCol.eMusi To genumCol.eHiMoku
                            If eCol = genumCol.eUnit Then
                                .AddData(gsColName(eCol), sText(eCol))
                            Else
                                .AddData(gsColName(eCol), DeleteDoubleSpace(Trim(sText(eCol))))
                            End If
                        Next
                        .AddUpdate()
                    End With
                End If

                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 4

            Next

        End With

        XlsToMdbUtiwake = Err.Number
        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Handles one 代価表 page. On a new report it writes a header row whose quantity and unit come
    ''' from the report's total row, which may be on a later page. It then reads 12 item lines of 3
    ''' rows each. bValUnitIsNull persists across calls through the caller's variable.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsSheet As Object, lSheetRow As Long, lPageNo As Long, _
                                       ByRef lLineNo As Long, ByRef lReportNo As Long, ByRef sUserCode As String, _
                                       ByRef bValUnitIsNull As Boolean) As Long
        On Error Resume Next

        Dim eCol As genumCol
        Dim lRowOffset As Long
        Dim lRowOffset2 As Long
        Dim sReportNo2 As String
        Dim sText(40) As String

        sReportNo2 = ""

        With xlsSheet

            If sUserCode = "END" And xlsSheet.Cells(lSheetRow + 2, 3).Text = "" Then Exit Function

            ' The flag is reset only when a new 代価表 starts, so it applies to that report's
            ' continuation pages too.
            If Len(xlsSheet.Cells(lSheetRow + 2, 3).Text) > 0 Then
                bValUnitIsNull = False
                Array.Clear(sText, 0, sText.Length)
                sText(18) = "0"
                sText(19) = "0"
                sText(27) = "0"
                sText(28) = "0"
                sText(29) = "0"
                sText(30) = "0"
                sText(31) = "0"
                sText(32) = "0"
                sText(33) = "0"
                sText(34) = 6 '代価表

                ' The name here comes from column 16, not column 17 as in the 内訳書 reader.
                sText(24) = xlsSheet.Cells(lSheetRow + 1, 16).Text
                sText(25) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 1, 34).Text)
                If Len(xlsSheet.Cells(lSheetRow + 2, 34).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 2, 34).Text
                    Else
                        sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 2, 34).Text
                    End If
                End If

                ' The third spec row comes from column 53, not column 34.
                If Len(xlsSheet.Cells(lSheetRow + 3, 53).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 3, 53).Text
                    Else
                        If InStr(sText(25), vbCrLf) = 0 Then
                            sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 3, 53).Text
                        Else
                            sText(25) = sText(25) & " " & xlsSheet.Cells(lSheetRow + 3, 53).Text
                        End If
                    End If
                End If

                sUserCode = xlsSheet.Cells(lSheetRow + 2, 3).Text
                If sUserCode Like "第*号代価表" Then
                    sReportNo2 = Replace(sUserCode, "-", "")
                    sReportNo2 = GetNumInText(sReportNo2)
                End If
                If IsNumeric(sReportNo2) Then sText(33) = sReportNo2
                sText(27) = 1
                sText(26) = "　"

                ' Looks for the total or per-unit marker in column 2, on every third row from
                ' lSheetRow + 7 to + 40. A total sets the quantity from column 20, or sets the
                ' flag when that cell is blank. Either marker sets the unit from column 26; a
                ' per-unit marker keeps the quantity at 1.
                For lRowOffset = 7 To 3 + 38 Step 3
                    If xlsSheet.Cells(lSheetRow + lRowOffset, 2).Text = "＊＊＊合計＊＊＊" Then
                        If xlsSheet.Cells(lSheetRow + lRowOffset, 20).Text <> "" Then
                            sText(27) = xlsSheet.Cells(lSheetRow + lRowOffset, 20).Text
                        Else
                            bValUnitIsNull = True
                        End If
                        sText(26) = Trim(xlsSheet.Cells(lSheetRow + lRowOffset, 26).Text) '単位
                        Exit For
                    ElseIf xlsSheet.Cells(lSheetRow + lRowOffset, 2).Text = "＊＊単位当り＊＊" Then
                        sText(26) = Trim(xlsSheet.Cells(lSheetRow + lRowOffset, 26).Text) '単位
                        Exit For
                    End If
                Next

                ' If no marker was found, the For variable ends at 43. The search then repeats on
                ' each of the next 5 pages, 43 rows apart; for a page at row 87, that starts with
                ' rows 137 to 170.
                If lRowOffset > 3 + 38 Then
                    For lRowOffset2 = 43 To 215 Step 43
                        For lRowOffset = 7 To 3 + 38 Step 3
                            If xlsSheet.Cells(lSheetRow + lRowOffset2 + lRowOffset, 2).Text = "＊＊＊合計＊＊＊" Then
                                If xlsSheet.Cells(lSheetRow + lRowOffset2 + lRowOffset, 20).Text <> "" Then
                                    sText(27) = Format(xlsSheet.Cells(lSheetRow + lRowOffset2 + lRowOffset, 20).Text) '数量
                                Else
                                    bValUnitIsNull = True
                                End If
                                sText(26) = Trim(xlsSheet.Cells(lSheetRow + lRowOffset2 + lRowOffset, 26).Text) '単位
                                Exit For
                            ElseIf xlsSheet.Cells(lSheetRow + lRowOffset2 + lRowOffset, 2).Text = "＊＊単位当り＊＊" Then
                                sText(26) = Trim(xlsSheet.Cells(lSheetRow + lRowOffset2 + lRowOffset, 26).Text) '単位
                                Exit For
                            End If
                        Next
                        ' A break in the inner loop leaves lRowOffset at 40 or less, which ends
                        ' the page search.
                        If lRowOffset <= 3 + 38 Then Exit For
                    Next
                End If
                ' Counters work as in the 内訳書 reader: this report's number goes up by one, and its
                ' items start at LineNo 1.
                lReportNo = lReportNo + 1 'V121
                lLineNo = 1

                With gclsDbWork
                    .AddNew("PdfStreamHead")
                    .AddData("ReportId", genumReport.eDaika1)
                    .AddData("ReportNo", lReportNo)
                    .AddData("LineNo", 0)
                    .AddData("PageNo", lPageNo)
                    For eCol = genumCol.eMusi To genumCol.eHiMoku
                        If eCol = genumCol.eUnit Then
                            .AddData(gsColName(eCol), sText(eCol))
                        Else
                            .AddData(gsColName(eCol), DeleteDoubleSpace(Trim(sText(eCol))))
                        End If
                    Next
                    .AddUpdate()
                End With

            End If

            ' There is no end marker here. All 12 slots, 3 rows apart and starting 6 rows below
            ' the page, are read every time.
            lSheetRow = lSheetRow + 6

            For lRowOffset = 0 To 11

                Array.Clear(sText, 0, sText.Length)
                sText(18) = "0"
                sText(19) = "0"
                sText(27) = "0"
                sText(28) = "0"
                sText(29) = "0"
                sText(30) = "0"
                sText(31) = "0"
                sText(32) = "0"
                sText(33) = "0"
                sText(34) = "0"

                sText(24) = xlsSheet.Cells(lSheetRow, 2).Text '名称
                sText(25) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 1, 3).Text)
                If Len(xlsSheet.Cells(lSheetRow + 2, 3).Text) > 0 Then
                    If Len(sText(25)) = 0 Then
                        sText(25) = xlsSheet.Cells(lSheetRow + 2, 3).Text
                    Else
                        sText(25) = sText(25) & vbCrLf & xlsSheet.Cells(lSheetRow + 2, 3).Text
                    End If
                End If
                sText(26) = DeleteDoubleSpace(xlsSheet.Cells(lSheetRow + 1, 26).Text)
                If Len(sText(26)) = 0 Then
                    sText(26) = "　"
                End If
                ' Quantity and unit come from the row under the name, in columns 20 and 26.
                sText(27) = Format(xlsSheet.Cells(lSheetRow + 1, 20).Text) '数量
                If Not IsNumeric(sText(27)) Then sText(27) = "0"
                ' When this report's total quantity cell was blank, every item quantity is stored
                ' as "0".
                If bValUnitIsNull Then sText(27) = "0"

                ' The cross-reference is read from column 51 on the name row itself.
                sReportNo2 = xlsSheet.Cells(lSheetRow, 51).Text
                If sReportNo2 Like "第*号内訳書" Then
                    sReportNo2 = GetNumInText(sReportNo2)
                    If IsNumeric(sReportNo2) Then
                        sText(33) = sReportNo2
                        sText(34) = 5 '内訳書
                    End If
                ElseIf sReportNo2 Like "第*号代価表" Then
                    sReportNo2 = Replace(sReportNo2, "-", "")
                    sReportNo2 = GetNumInText(sReportNo2)
                    If IsNumeric(sReportNo2) Then
                        sText(33) = sReportNo2
                        sText(34) = 6 '代価表
                    End If
                Else
                    sText(25) = Replace(sText(25), vbCrLf, " ")
                End If

                ' Remarks come from column 45, two rows below the name.
                sText(35) = xlsSheet.Cells(lSheetRow + 2, 45).Text '備考

                If Len(sText(24)) > 0 Then 'V121
                    With gclsDbWork
                        .AddNew("PdfStreamHead")
                        .AddData("ReportId", genumReport.eDaika1)
                        .AddData("ReportNo", lReportNo)
                        .AddData("LineNo", lLineNo)
                        .AddData("PageNo", lPageNo)
                        For eCol = genumCol.eMusi To genumCol.eHiMoku
                            If eCol = genumCol.eUnit Then
                                .AddData(gsColName(eCol), sText(eCol)) 'V121
                            Else
                                .AddData(gsColName(eCol), DeleteDoubleSpace(Trim(sText(eCol)))) 'V121
                            End If
                        Next
                        .AddUpdate()
                    End With
                End If

                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 3

            Next

        End With

        ' Reports and clears any error, returning its number as the other readers do.
        XlsToMdbDaika = Err.Number
        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()

    End Function

#End Region

End Class

' Imports two worksheets of an Excel workbook, reached late-bound through an Object (which Option
' Strict Off permits), into records of the PdfStreamHead table. Each record is built with AddNew,
' AddData and AddUpdate on the shared gclsDbWork. The Get methods supply fixed file, sheet and
' document names. XlsToMdbInitType writes two title-format records, and XlsToMdb sends each sheet
' name to one of two readers. Both readers walk the sheet in fixed 13-row pages, decode each row
' into a 41-slot sLine buffer whose indexes are turned into column names by gsColName, and report
' progress through gclsXls. Every method runs under On Error Resume Next, so failing statements
' are skipped rather than stopping the import.
Option Strict Off
Option Explicit On
Public Class XlsToMdbConverter3
	
	Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next
        ' ReDim without Preserve replaces the caller's array, so the result always holds exactly
        ' one name whatever was passed in.
        ReDim sFileNames(0)
        sFileNames(0) = "Ｌｐ１'14"
	End Sub
	
	Public Sub GetSheetNames(ByRef sSheetNames() As String)
		
        On Error Resume Next
        ' XlsToMdb compares against these same literals, so a renamed entry here would make that
        ' sheet import nothing.
        ReDim sSheetNames(1)
        sSheetNames(0) = "内訳表"
        sSheetNames(1) = "明細書"
	End Sub
    '---------------------------------------------------------------------
    ' 書類名セルの指定
    '---------------------------------------------------------------------
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        ' The array is not resized here, so the caller must allocate at least (1, 6); under On
        ' Error Resume Next an undersized array just leaves the out-of-range assignments undone.
        ' Row 1 holds the same numbered-title patterns that XlsToMdbInitType stores in hName.
        On Error Resume Next
        '内訳表
        sDocumentNames(0, 4) = "内訳表"
        '明細書
        sDocumentNames(0, 5) = "明細書"
        sDocumentNames(1, 5) = "明細 第,号表"
        '代価表
        sDocumentNames(0, 6) = "代価表"
        sDocumentNames(1, 6) = "施工 第,号表"
    End Sub
    ''' <summary>
    ''' ReportNo, LineNo and PageNo are -1, which no imported record uses, since the readers number
    ''' from 0 or 1. No return value is assigned, so the function yields 0.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "明細 第,号表")
        gclsDbWork.AddUpdate()
        '
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "施工 第,号表")
        gclsDbWork.AddUpdate()
        '
    End Function
	
	
	''' <summary>
	''' Progress ranges 10–50 and 50–90 are passed on as each reader's start and end. A sheet name
	''' other than the two literals leaves lRet at 0, so the caller gets 0 and nothing is imported.
	''' </summary>
	Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer
		
        On Error Resume Next
        Dim lRet As Integer
        If sSheetName = "内訳表" Then
            gclsXls.ProgressSub("内訳表を読込中...", "3/4", 10)
            '内訳表
            lRet = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 50)
        ElseIf sSheetName = "明細書" Then
            gclsXls.ProgressSub("明細書を読込中...", "3/4", 50)
            lRet = XlsToMdbMeisai(xlsBook, "明細書を読込中...", "3/4", 50, 90)
        End If
        XlsToMdb = lRet
        '
        If Err.Number <> 0 Then
            ShowError()
        End If
        '
        If Err.Number <> 0 Then
            Err.Clear()
        End If
	End Function
    ''' <summary>
    ''' Reads the sheet from row 4 and writes one eUtiwake record, always with ReportNo 1, for each
    ''' row that yields a level name. Stops at the row whose column 1 contains the 直接工事費計 total, or
    ''' at the used-range row count.
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, _
                                ByVal sMsg1 As String, ByVal sMsg2 As String, _
                                ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        Dim lRow, lCol, lRowPdf, lPagePdf, lLevel, lRowPage, lRowMax As Integer
        Dim sLine(40) As String
        Dim iCol As genumCol
        Dim sRow As String
        Dim sBuff() As String
        '
        On Error Resume Next
        '
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)
        '内訳表
        With xlsBook.Worksheets("内訳表")
            lRowMax = .UsedRange.Rows.Count
            lRowPdf = 1
            lPagePdf = 1
            lRow = 4
            Do Until lRow >= lRowMax  '->LineCnt
                'End Of Page
                If InStr(.Cells(lRow, 1).Text, "直接工事費計") > 0 Then Exit Do
                ' The buffer is reset per row so no text carries over; slots 18, 19 and 27–34
                ' start as "0" instead of an empty string.
                Array.Clear(sLine, 0, sLine.Length)
                sLine(18) = "0"
                sLine(19) = "0"
                sLine(27) = "0"
                sLine(28) = "0"
                sLine(29) = "0"
                sLine(30) = "0"
                sLine(31) = "0"
                sLine(32) = "0"
                sLine(33) = "0"
                sLine(34) = "0"
                '名称
                sBuff = Split(.Cells(lRow, 1).Text, vbLf)
                ' Pads the split to exactly three lines so indexes 1 and 2 exist even for a
                ' one-line cell; lines beyond the third are dropped.
                ReDim Preserve sBuff(2)
                sBuff(1) = Trim$(sBuff(1))
                sBuff(2) = Trim$(sBuff(2))
                '名称
                'Level
                If Left(sBuff(0), 9) = Space(9) Then
                    sLine(24) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 7) = Space(7) Then
                    sLine(23) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 5) = Space(5) Then
                    sLine(22) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 3) = Space(3) Then
                    sLine(21) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 1) = Space(1) Then
                    sLine(20) = Trim(sBuff(0))
                End If
                '他名称
                If (Len(sBuff(1)) + Len(sBuff(2))) > 0 Then
                    sLine(25) = sBuff(1) & vbCrLf & sBuff(2)
                Else
                    sLine(25) = ""
                End If
                sLine(26) = .Cells(lRow, 3).Text
                sLine(27) = ThatsNullNum(.Cells(lRow, 2).Text, 0)
                '
                '摘要
                sBuff = Split(.Cells(lRow, 6).Text, vbLf)
                ReDim Preserve sBuff(2)
                ' Only the second line of column 6 is matched, and both patterns use a full-width
                ' space. A match stores the reference number in slot 33 and type "5" or "6" in
                ' slot 34; otherwise both stay "0". The 施工 form has its hyphens removed before
                ' GetNumInText.
                If sBuff(1) Like "明細　第*号表" Then
                    sRow = GetNumInText(sBuff(1))
                    sLine(33) = sRow
                    sLine(34) = "5"
                ElseIf sBuff(1) Like "施工　第*号表" Then
                    sRow = Replace(sBuff(1), "-", "")
                    sRow = GetNumInText(sRow)
                    sLine(33) = sRow
                    sLine(34) = "6"
                End If
                sLine(35) = sBuff(2)
                '積上式に、積上単位は書かれていないので、ここで。
                Select Case sLine(34)
                    ' For referenced rows the name must sit in slot 24: if empty, the first filled
                    ' level among 20–23, lowest index first, is moved there.
                    Case "5", "6"           '明細(5)、施工(6)
                        If Len(sLine(24)) = 0 Then
                            For lLevel = 0 To 3           'Level3 -> 0
                                If Len(sLine(20 + lLevel)) > 0 Then
                                    sLine(24) = sLine(20 + lLevel)
                                    sLine(20 + lLevel) = ""
                                    Exit For
                                End If
                            Next
                        End If
                        lCol = 4
                    ' If the unit column (26) has text, the name again ends up in slot 24.
                    ' Otherwise a non-empty extra name is appended to the first filled level and
                    ' lCol records that level. When neither applies, lCol keeps its value from an
                    ' earlier row, 0 on the first.
                    Case Else               '全体工事表
                        If Len(sLine(26)) > 0 Then    '品名が、単位所にあるとき
                            If Len(sLine(24)) > 0 Then    'Level3にコードがある場合、品名は特記事項へ
                                sLine(25) = Replace(sLine(25), vbCrLf, " ") '特記事項にくっつける
                            Else                        '無ければ、Levelの空白所にいれておく。
                                For lLevel = 0 To 3           'Level3 -> 0
                                    If Len(sLine(20 + lLevel)) > 0 Then
                                        sLine(24) = sLine(20 + lLevel)
                                        sLine(20 + lLevel) = ""
                                        Exit For
                                    End If
                                Next
                            End If
                            lCol = 4
                        ElseIf Len(sLine(25)) > 0 Then
                            For lLevel = 0 To 3           'Level3 -> 0
                                If Len(sLine(20 + lLevel)) > 0 Then
                                    sLine(20 + lLevel) &= " " & sLine(25)
                                    sLine(25) = ""
                                    lCol = lLevel
                                    Exit For
                                End If
                            Next
                        End If
                End Select
                ' A row is written only when one of levels 20 to 24 has text.
                If lCol >= 0 And lCol <= 4 And Len(sLine(20) & sLine(21) & sLine(22) & sLine(23) & sLine(24)) > 0 Then
                    gclsDbWork.AddNew("PdfStreamHead")
                    gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
                    gclsDbWork.AddData("ReportNo", 1)
                    gclsDbWork.AddData("LineNo", lRowPdf)
                    gclsDbWork.AddData("PageNo", lPagePdf)
                    ' Columns from eMusi through 39 are written under their gsColName names. The
                    ' unit column keeps its raw text; every other column is trimmed and passed
                    ' through DeleteDoubleSpace.
                    For iCol = genumCol.eMusi To 39
                        If iCol = genumCol.eUnit Then
                            gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                        Else
                            gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                        End If
                    Next
                    gclsDbWork.AddUpdate()
                End If
                ' LineNo advances for every sheet row, written or not, and is never reset, so it
                ' numbers rows across the whole sheet with gaps.
                lRowPdf += 1
                lRow += 1                       '次へ
                ' Pages are 13 rows long. When the next row is 14, 27, 40 and so on, the page
                ' number advances and 3 heading rows are skipped: page 1 covers rows 4–13, page 2
                ' starts at row 17.
                If ((lRow - 1) Mod 13) = 0 Then
                    lPagePdf += 1
                    lRow += 3
                End If
            Loop
        End With
        ' Err.Number is taken before ShowError and Err.Clear, so the caller still receives the
        ' last error code.
        XlsToMdbUtiwake = Err.Number
        '
        If Err.Number <> 0 Then
            ShowError()
        End If
        '
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function
	''' <summary>
	''' Reads the sheet from row 1 as a series of reports. A title row whose number differs from the
	''' previous one opens a new ReportNo and is written as a LineNo 0 record. The item rows after
	''' it are written as eMeisai records under that ReportNo.
	''' </summary>
	Private Function XlsToMdbMeisai(ByRef xlsBook As Object, _
                                    ByVal sMsg1 As String, ByVal sMsg2 As String, _
                                    ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        Dim sBuff() As String
        Dim lRow, lCol, lRowPdf, lReportNoPdf, lPagePdf, lLevel, lRowMax As Integer
        Dim sLine(40) As String
        Dim iCol As genumCol
        Dim sRow As String
        Dim sReportNoBack As String
        '
        On Error Resume Next
        '
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)
        '明細書
        With xlsBook.Worksheets("明細書")
            lRowMax = .UsedRange.Rows.Count         '印刷領域である最大行数
            lRowPdf = 1
            lPagePdf = 1
            lRow = 1
            sReportNoBack = ""
            lReportNoPdf = 0
            Do Until lRow >= lRowMax  '->LineCnt
                'EndOfPage
                If InStr(.Cells(lRow, 1).Text, "　　　　　　　　　　　　計") > 0 Then
                    '== 次のページ先頭行設定
                    lRow = Int((lRow - 1) / 13) * 13 + 14
                    ' A total row ends the page: lRow jumps to the first row of the next 13-row
                    ' page, so the title block below runs on it. For example, row 10 gives
                    ' Int(9/13)*13+14 = 14, and row 20 gives 27.
                    If lRow >= lRowMax Then Exit Do   '<- lRowMax
                End If
                'LineStart
                If ((lRow - 1) Mod 13) = 0 Then
                    'ProgressBar
                    gclsXls.ProgressSub(sMsg1, sMsg2, Int(lRow / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                    'Title3
                    Array.Clear(sLine, 0, sLine.Length)
                    ' The title block runs only at row 1 and after a total-row jump, because the
                    ' ordinary rollover at the loop end adds 3 and never stops on a page's first
                    ' row. Slot 34 is preset to "5" for the title record.
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"
                    sLine(34) = "5"        '明細
                    '摘要
                    sBuff = Split(DeleteDoubleSpace(Trim(.Cells(lRow, 3).Text)), " ")
                    sRow = ""
                    For lLevel = 0 To UBound(sBuff) - 2
                        sRow = sRow & " " & sBuff(lLevel)
                    Next
                    sLine(24) = Mid(sRow, 2)                                   '部分名
                    sLine(26) = Replace(sBuff(UBound(sBuff)), "当り", "")     '仕様
                    sLine(27) = ThatsNullNum(sBuff(UBound(sBuff) - 1), 0)               '数量
                    sBuff = Split(Trim(.Cells(lRow, 1).Text), vbLf)
                    sRow = ""
                    '名称
                    If sBuff(0) Like "明細　第*号" Then
                        sRow = GetNumInText(sBuff(0)) '数値取出し
                    End If
                    '工事名設定（副のため）
                    If IsNumeric(sRow) Then sLine(33) = sRow
                    ' The page number advances on every title row. Only a new report number also
                    ' raises ReportNo, restarts LineNo at 1 and writes the title record.
                    If sReportNoBack = sLine(33) Then
                        '同一内訳書名称
                        lPagePdf += 1
                    Else
                        lPagePdf += 1
                        lReportNoPdf += 1
                        lRowPdf = 1
                        gclsDbWork.AddNew("PdfStreamHead")
                        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
                        gclsDbWork.AddData("ReportNo", lReportNoPdf)
                        gclsDbWork.AddData("LineNo", 0)
                        gclsDbWork.AddData("PageNo", lPagePdf)
                        For iCol = genumCol.eMusi To 39
                            If iCol = genumCol.eUnit Then
                                gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                            Else
                                gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                            End If
                        Next
                        gclsDbWork.AddUpdate()
                        sReportNoBack = sLine(33)
                    End If
                    ' The page's first three rows are its heading, so item reading resumes at the
                    ' fourth row within this same iteration.
                    lRow += 3
                End If
                '
                Array.Clear(sLine, 0, sLine.Length)
                sLine(18) = "0"
                sLine(19) = "0"
                sLine(27) = "0"
                sLine(28) = "0"
                sLine(29) = "0"
                sLine(30) = "0"
                sLine(31) = "0"
                sLine(32) = "0"
                sLine(33) = "0"
                sLine(34) = "0"
                '名称
                sBuff = Split(.Cells(lRow, 1).Text, vbLf)
                ReDim Preserve sBuff(2)
                sBuff(1) = Trim(sBuff(1))
                sBuff(2) = Trim(sBuff(2))
                '名称
                'Level
                If Left(sBuff(0), 9) = Space(9) Then
                    sLine(24) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 7) = Space(7) Then
                    sLine(23) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 5) = Space(5) Then
                    sLine(22) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 3) = Space(3) Then
                    sLine(21) = Trim(sBuff(0))
                ElseIf Left(sBuff(0), 1) = Space(1) Then
                    sLine(20) = Trim(sBuff(0))
                End If
                '他名称
                If (Len(sBuff(1)) + Len(sBuff(2))) > 0 Then
                    sLine(25) = sBuff(1) & vbCrLf & sBuff(2)
                Else
                    sLine(25) = ""
                End If
                sLine(26) = .Cells(lRow, 3).Text
                sLine(27) = ThatsNullNum(.Cells(lRow, 2).Text, 0)
                '
                '摘要
                sBuff = Split(.Cells(lRow, 6).Text, vbLf)
                ReDim Preserve sBuff(2)
                If sBuff(1) Like "明細　第*号表" Then
                    sRow = GetNumInText(sBuff(1))
                    sLine(33) = sRow
                    sLine(34) = "5"
                ElseIf sBuff(1) Like "施工　第*号表" Then
                    sRow = Replace(sBuff(1), "-", "")
                    sRow = GetNumInText(sRow)
                    sLine(33) = sRow
                    sLine(34) = "6"
                End If
                sLine(35) = sBuff(2)
                '積上式に、積上単位は書かれていないので、ここで。
                Select Case sLine(34)
                    Case "5", "6"           '明細(5)、施工(6)
                        If Len(sLine(24)) = 0 Then
                            For lLevel = 0 To 3           'Level3 -> 0
                                If Len(sLine(20 + lLevel)) > 0 Then
                                    sLine(24) = sLine(20 + lLevel)
                                    sLine(20 + lLevel) = ""
                                    Exit For
                                End If
                            Next
                        End If
                        lCol = 4
                    Case Else               '全体工事表
                        If Len(sLine(26)) > 0 Then    '品名が、単位所にあるとき
                            If Len(sLine(24)) > 0 Then    'Level3にコードがある場合、品名は特記事項へ
                                sLine(25) = Replace(sLine(25), vbCrLf, " ") '特記事項にくっつける
                            Else                        '無ければ、Levelの空白所にいれておく。
                                For lLevel = 0 To 3           'Level3 -> 0
                                    If Len(sLine(20 + lLevel)) > 0 Then
                                        sLine(24) = sLine(20 + lLevel)
                                        sLine(20 + lLevel) = ""
                                        Exit For
                                    End If
                                Next
                            End If
                            lCol = 4
                        ElseIf Len(sLine(25)) > 0 Then
                            For lLevel = 0 To 3           'Level3 -> 0
                                If Len(sLine(20 + lLevel)) > 0 Then
                                    sLine(20 + lLevel) &= " " & sLine(25)
                                    sLine(25) = ""
                                    lCol = lLevel
                                    Exit For
                                End If
                            Next
                        End If
                End Select
                ' A row is written only when one of levels 20 to 24 has text.
                If lCol >= 0 And lCol <= 4 And Len(sLine(20) & sLine(21) & sLine(22) & sLine(23) & sLine(24)) > 0 Then
                    gclsDbWork.AddNew("PdfStreamHead")
                    gclsDbWork.AddData("ReportId", genumReport.eMeisai)
                    gclsDbWork.AddData("ReportNo", lReportNoPdf)
                    gclsDbWork.AddData("LineNo", lRowPdf)
                    gclsDbWork.AddData("PageNo", lPagePdf)
                    For iCol = genumCol.eMusi To 39
                        If iCol = genumCol.eUnit Then
                            gclsDbWork.AddData(gsColName(iCol), sLine(iCol))
                        Else
                            gclsDbWork.AddData(gsColName(iCol), DeleteDoubleSpace(Trim(sLine(iCol))))
                        End If
                    Next
                    gclsDbWork.AddUpdate()
                End If
                '次へ
                lRowPdf += 1
                lRow += 1
                ' This is the same 13-row rollover, plus a progress value scaled into
                ' lMsgStart..lMsgEnd. For example, lRow 100 with lRowMax 400 and range 50–90 gives
                ' Int(100/400*40)+50 = 60.
                If ((lRow - 1) Mod 13) = 0 Then
                    lPagePdf += 1
                    lRow += 3
                    'ProgressBar
                    gclsXls.ProgressSub(sMsg1, sMsg2, Int(lRow / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If
            Loop
        End With
        ' As in XlsToMdbUtiwake, the code is captured before ShowError and Err.Clear.
        XlsToMdbMeisai = Err.Number
        '
        If Err.Number <> 0 Then
            ShowError()
        End If
        '
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function
End Class

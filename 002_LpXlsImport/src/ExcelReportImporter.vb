' Imports the sheets of one Excel workbook into the work database, one sheet per XlsToMdb call.
' Each sheet goes to one of three readers, chosen by the sheet name or by the title in row 4,
' column 7. Every reader walks the sheet in four-row record blocks and fills a 41-slot string
' array l_ with fixed slot positions. It then passes the array to SaveDBLineData with a report id,
' report number, line number and division. The field mlCalcSheetCount counts calls to share out
' the progress bar, so calls must come in sheet order and each instance should serve one workbook.
Option Strict Off
Option Explicit On
Public Class ExcelReportImporter

    ''' <summary>
    ''' Number of XlsToMdb calls made on this instance so far. It starts at 0 and nothing here
    ''' resets it, so it also serves as the index of the sheet now being read.
    ''' </summary>
    Private mlCalcSheetCount As Integer

    Public Sub GetFileNames(ByRef sFileNames() As String)

        On Error Resume Next

        ' ReDim discards whatever the caller passed, so the array always comes back with exactly
        ' one element, an empty string.
        ReDim sFileNames(0)
        sFileNames(0) = ""

    End Sub

    Public Sub GetSheetNames(ByRef sSheetNames() As String)

        On Error Resume Next

        ' The caller's array is replaced by a single element holding "*".
        ReDim sSheetNames(0)
        sSheetNames(0) = "*"

    End Sub

    ''' <summary>
    ''' Fills fixed slots of the caller's array without resizing it, so the array must already span
    ''' at least rows 0 to 1 and columns 0 to 6. Column 4 gets only a row-0 title, while columns 5
    ''' and 6 get a plain title in row 0 and a comma pattern in row 1. Under On Error Resume Next, a
    ''' slot that is out of range is skipped silently.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        On Error Resume Next

        sDocumentNames(0, 4) = "経費計算書"
        sDocumentNames(0, 5) = "内訳書"
        sDocumentNames(1, 5) = "第,号内訳書"
        sDocumentNames(0, 6) = "単価表"
        sDocumentNames(1, 6) = "第,号単価表"

    End Sub

    ''' <summary>
    ''' Writes three PdfStreamHead rows, one each for eMeisai, eDaika1 and eDaika2, with ReportNo,
    ''' LineNo and PageNo set to -1 and Level3 set to "UserCodeFormat". In each hName pattern, the
    ''' comma sits where the readers' Like patterns put their wildcard. The first two patterns
    ''' repeat those in GetDocumentNames.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer

        On Error Resume Next

        ' Each row is built as AddNew on the table, then one AddData per column, then AddUpdate.
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号内訳書")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号単価表")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "共通第,号")
        gclsDbWork.AddUpdate()

    End Function

    Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer
        'XLBookをMDBに変換する本体関数(パターン固有処理)
        '   xlsBook:XLBookオブジェクト
        '   sSheetName:シート名

        Dim lCalcStart As Integer
        Dim lCalcEnd As Integer
        Dim lReturn As Integer

        On Error Resume Next

        'プログレスバーの範囲
        lCalcStart = Int(100 / xlsBook.Worksheets.Count) * mlCalcSheetCount
        ' Each call gets an equal share of 0 to 100 by call order: with 4 sheets the third call
        ' gets 50 to 75. Int truncates, so with 3 sheets each share is 33 wide, and the last call
        ' is extended to end at 100.
        If mlCalcSheetCount + 1 = xlsBook.Worksheets.Count Then
            lCalcEnd = 100
        Else
            lCalcEnd = Int(100 / xlsBook.Worksheets.Count) * (mlCalcSheetCount + 1)
        End If
        ' The counter moves on before the reader runs, so the next call still gets the next slice
        ' if this sheet fails.
        mlCalcSheetCount = mlCalcSheetCount + 1

        ' A sheet named "本工事" is always read as the expense sheet, whatever its title cell says.
        ' Other sheets are matched on row 4, column 7 with ASCII spaces removed, so "内 訳 書" still
        ' matches "内訳書". A sheet that matches neither title reads nothing, and lReturn stays 0.
        If sSheetName = "本工事" Then
            lReturn = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", lCalcStart, lCalcEnd)
        Else
            If Replace(xlsBook.Worksheets(sSheetName).Cells(4, 7).Text, " ", "") = "内訳書" Then
                lReturn = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", lCalcStart, lCalcEnd)

            ElseIf Replace(xlsBook.Worksheets(sSheetName).Cells(4, 7).Text, " ", "") = "単価表" Then

                lReturn = XlsToMdbDaika(xlsBook, sSheetName, "単価表を読込中...", "3/4", lCalcStart, lCalcEnd)
            End If
        End If

        ' This runs after every call, including sheets that were skipped, for the eMeisai and
        ' eDaika1 kinds only. The eDaika2 row from XlsToMdbInitType is not passed here.
        SetMdbStreamHeadUpperStand(genumReport.eMeisai)
        SetMdbStreamHeadUpperStand(genumReport.eDaika1)

        ' Returns the reader's Err.Number: 0 on success or when no reader ran. The readers clear
        ' their own errors, so the check below sees only errors raised in this method.
        XlsToMdb = lReturn

        If Err.Number Then
            ShowError()
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Always reads the sheet "本工事", whatever sheet name was passed to XlsToMdb. Records start at
    ''' row 6 (offset 3 plus 3), and every stored record goes to report eUtiwake, number 1. The bar
    ''' is set once, at lMsgStart.
    ''' </summary>
    Private Function XlsToMdbKeihi(ByRef xlsBook As Object, sMsg1 As String, sMsg2 As String, lMsgStart As Integer, lMsgEnd As Integer) As Integer

        ' Holds one record at indexes 0 to 40. Each slot's meaning comes from the cell it is read
        ' from below, and SaveDBLineData receives the whole array.
        Dim l_(40) As String

        Dim sText As String, xlsWorkSheet As Object

        Dim m_lngDiv As Integer
        Dim m_lngGyou As Integer
        Dim lRowCount As Integer
        Dim lRowOffset As Integer

        On Error Resume Next

        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsWorkSheet = xlsBook.Worksheets("本工事")
        lRowCount = xlsWorkSheet.UsedRange.Rows.Count

        m_lngDiv = 1
        m_lngGyou = 1

        'データ書込み
        lRowOffset = 3
        ' Stops two rows short of the used-range row count. It also stops at the first record
        ' whose column 2 contains "直接工事費計", and that record is not stored.
        Do While (lRowOffset < lRowCount - 2)

            'データ出力開始行から"直接工事費計"を含むレコードまで読込

            If InStr(xlsWorkSheet.Cells(lRowOffset + 3, 2).Text, "直接工事費計") > 0 Then
                Exit Do
            End If

            ' Cleared for every record so no value carries over from the previous one. The numeric
            ' slots 18, 19 and 27 to 34 are then preset to "0".
            Call Array.Clear(l_, 0, l_.Length)

            l_(18) = "0"
            l_(19) = "0"

            l_(27) = "0"
            l_(28) = "0"
            l_(29) = "0"
            l_(30) = "0"

            l_(31) = "0"
            l_(32) = "0"
            l_(33) = "0"
            l_(34) = "0"


            ''名称5
            If xlsWorkSheet.Cells(lRowOffset + 3, 1).Text <> "" Then
                If Replace(xlsWorkSheet.Cells(lRowOffset + 3, 1).Text, " ", "") <> "本工事費" Then

                    l_(22) = xlsWorkSheet.Cells(lRowOffset + 3, 1).Text
                    l_(23) = xlsWorkSheet.Cells(lRowOffset + 3, 1).Text
                    l_(24) = xlsWorkSheet.Cells(lRowOffset + 3, 1).Text

                End If
            ElseIf xlsWorkSheet.Cells(lRowOffset + 3, 2).Text <> "" Then
                l_(23) = xlsWorkSheet.Cells(lRowOffset + 3, 2).Text
                l_(24) = xlsWorkSheet.Cells(lRowOffset + 3, 2).Text

            ElseIf xlsWorkSheet.Cells(lRowOffset + 3, 3).Text <> "" Then
                l_(24) = xlsWorkSheet.Cells(lRowOffset + 3, 3).Text
            End If

            ' The exit test above uses InStr without removing spaces, so a spaced form such as "直接
            ' 工事費計" reaches this point. It is stored under the unspaced name.
            If Replace(l_(23), " ", "") = "直接工事費計" Then
                l_(23) = "直接工事費計"
                l_(24) = "直接工事費計"
            End If

            l_(25) = Trim(xlsWorkSheet.Cells(lRowOffset + 3, 4).Text)

            ''仕様1
            l_(26) = Trim(xlsWorkSheet.Cells(lRowOffset + 3, 6).Text)

            ''数量7
            l_(27) = ThatsNullNum(xlsWorkSheet.Cells(lRowOffset + 3, 5).Text, 0)

            ''備考1
            sText = Replace(Trim(xlsWorkSheet.Cells(lRowOffset + 3, 9).Text), " ", "")

            ' Column 9 with spaces removed decides the reference. "第12号内訳書" puts the number from
            ' GetNumInText in slot 33 and eMeisai in slot 34. For "単価表" references, hyphens are
            ' removed first, so "第1-2号単価表" is read as "第12号単価表". A "(夜間)" in column 5 of the row
            ' above adds a night suffix to slot 25 unless it already contains "夜間".
            If sText Like "第*号内訳書" Then
                ''参照書類名11_内訳書
                sText = GetNumInText(sText)
                l_(33) = sText
                l_(34) = genumReport.eMeisai
            ElseIf sText Like "第*号単価表" Then
                ''参照書類名11_単価表
                sText = Replace(sText, "-", "")
                sText = GetNumInText(sText)
                l_(33) = sText
                l_(34) = genumReport.eDaika1

                If Trim(xlsWorkSheet.Cells(lRowOffset + 2, 5).Text) = "(夜間)" Then
                    If InStr(l_(25), "夜間") = 0 Then
                        l_(25) = l_(25) & " (夜間)"
                    End If
                End If
            ElseIf sText Like "共通第*号" Then
                ''名称5.(夜間)
                If Trim(xlsWorkSheet.Cells(lRowOffset + 2, 5).Text) = "(夜間)" Then
                    l_(25) = l_(25) & " (夜間)"
                End If

                ''名称5
                l_(25) = l_(25) & " " & Trim(xlsWorkSheet.Cells(lRowOffset + 3, 9).Text)
                ''参照書類名11_内訳書
                l_(33) = 0
                ''参照書類名11_単価表
                l_(34) = 0
            End If
            ''代価特記事項
            If l_(35) = "" Then
                ' Slot 35 is never set earlier in a record, so this always copies column 9 of the
                ' row above.
                l_(35) = Trim(xlsWorkSheet.Cells(lRowOffset + 2, 9).Text)
            End If

            If l_(24) <> "" Then
                ' The line number advances even for records that are not stored, so stored line
                ' numbers can have gaps.
                Call SaveDBLineData(genumReport.eUtiwake, 1, m_lngGyou, m_lngDiv, l_)
            End If

            ''行Offset設定
            m_lngGyou = m_lngGyou + 1
            ' Each record spans four rows. When offset minus 1 is a multiple of 42, a page ends:
            ' the division moves up and two more rows are skipped. From offset 3 the offsets run
            ' 7, 11, …, 43; since 43 - 1 = 42, the division becomes 2 and reading resumes at 45.
            lRowOffset = lRowOffset + 4
            If ((lRowOffset - 1) Mod 42 = 0) Then
                m_lngDiv = m_lngDiv + 1
                lRowOffset = lRowOffset + 2
            End If

        Loop

        xlsWorkSheet = Nothing

        ' Err.Number is captured as the result before it is cleared below.
        XlsToMdbKeihi = Err.Number

        If Err.Number Then
            ShowError()
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByRef sSheetName As String, sMsg1 As String, sMsg2 As String, lMsgStart As Integer, lMsgEnd As Integer) As Integer

        Dim sBuf As String
        Dim lRowCount As Integer

        Dim l_(40) As String

        Dim sPrevKumiawase As String
        Dim xlsWorkSheet As Object

        Dim m_lngDiv As Integer
        Dim m_lngGyou As Integer
        Dim lProcessCnt As Integer

        On Error Resume Next

        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsWorkSheet = xlsBook.Worksheets(sSheetName)
        lRowCount = xlsWorkSheet.UsedRange.Rows.Count

        m_lngDiv = 1
        m_lngGyou = 1

        Dim vletPdfStreamHeadCount As Integer
        Dim lRows As Integer

        lRows = 4

        sPrevKumiawase = ""

        ' Numbering continues after any existing eMeisai reports, so several sheets get distinct
        ' report numbers.
        vletPdfStreamHeadCount =
            gclsDbWork.ExecuteScalarNum(
                "SELECT MAX(ReportNo) FROM PdfStreamHead " &
                "WHERE ReportId=" & genumReport.eMeisai)

        ' A maximum of -1 (for example, when only the XlsToMdbInitType row exists) restarts
        ' numbering at 0, so the first section becomes ReportNo 1.
        If vletPdfStreamHeadCount = -1 Then
            vletPdfStreamHeadCount = 0
        End If

        Do While (lRows < lRowCount)

            ' A "計" row closes the section, and the scan looks for the next "内訳書" title starting
            ' four rows later. If none is found, the For leaves lRows at lRowCount, the test below
            ' catches this, and the jump ends the loop.
            If Replace(xlsWorkSheet.Cells(lRows + 3, 1).Text, " ", "") = "計" Then

                For lRows = lRows + 4 To lRowCount - 1

                    If Replace(xlsWorkSheet.Cells(lRows, 7).Text, " ", "") = "内訳書" Then
                        Exit For
                    End If

                Next

                If lRows >= lRowCount Then
                    GoTo NextWork
                End If

            End If

            '名称5 への書き込み
            If (Replace(xlsWorkSheet.Cells(lRows, 7).Text, " ", "") = "内訳書") Or (Replace(xlsWorkSheet.Cells(lRows + 3, 7).Text, " ", "") = "内訳書") Then

                ' The title can be at lRows or three rows below it. Moving onto the title row
                ' keeps every read that follows relative to the title.
                If Replace(xlsWorkSheet.Cells(lRows + 3, 7).Text, " ", "") = "内訳書" Then _
                    lRows = lRows + 3

                ' Maps the row position into this sheet's slice. With start 50 and end 75, row 40
                ' of 200 gives Int(40 / 200 * 25) + 50 = 55.
                lProcessCnt = Int(lRows / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart
                '指定した数値を最小値0として、プログレスバーを進行する。
                Call gclsXls.ProgressSub(sMsg1, sMsg2, lProcessCnt)

                Call Array.Clear(l_, 0, l_.Length)

                l_(18) = "0"
                l_(19) = "0"

                l_(27) = "0"
                l_(28) = "0"
                l_(29) = "0"
                l_(30) = "0"

                l_(31) = "0"
                l_(32) = "0"
                l_(33) = "0"

                l_(34) = genumReport.eMeisai

                If InStr(xlsWorkSheet.Cells(lRows, 1).Text, "号") > 0 Then

                    ' Mid starts two characters past "号", skipping the separator. In "第3号 配管工",
                    ' "号" is at position 3, so slot 24 gets "配管工".
                    l_(24) = Trim(Mid(xlsWorkSheet.Cells(lRows, 1).Text, InStr(xlsWorkSheet.Cells(lRows, 1).Text, "号") + 2))

                End If


                l_(25) = Trim(xlsWorkSheet.Cells(lRows + 2, 2).Text)

                l_(26) = "式"
                l_(27) = "1"

                If InStr(xlsWorkSheet.Cells(lRows, 1).Text, "号") > 0 Then

                    ' The text before "号", such as "第3", goes to GetNumInText, and the section
                    ' number it returns goes in slot 33.
                    l_(33) = GetNumInText(Left(xlsWorkSheet.Cells(lRows, 1).Text, InStr(xlsWorkSheet.Cells(lRows, 1).Text, "号") - 1))

                End If

                ' A repeated number is a continuation page of the same section, so no header is
                ' written. Division starts at 1 and moves up before any header is saved, so the
                ' first section's header goes to division 2.
                If sPrevKumiawase = l_(33) Then
                    m_lngDiv = m_lngDiv + 1
                Else
                    m_lngDiv = m_lngDiv + 1
                    vletPdfStreamHeadCount = vletPdfStreamHeadCount + 1
                    m_lngGyou = 1
                    Call SaveDBLineData(genumReport.eMeisai, vletPdfStreamHeadCount, 0, m_lngDiv, l_)
                    sPrevKumiawase = l_(33)
                End If

                lRows = lRows + 4
            End If

            ' This also runs straight after a title, because lRows has moved four rows past it.
            ' The item therefore sits at lRows + 3: column 1 is the name, 2 and 4 are text, and 3
            ' is the quantity.
            If (Replace(xlsWorkSheet.Cells(lRows + 3, 1).Text, " ", "") <> "計") Then
                Call Array.Clear(l_, 0, l_.Length)

                l_(18) = "0"
                l_(19) = "0"

                l_(27) = "0"
                l_(28) = "0"
                l_(29) = "0"
                l_(30) = "0"

                l_(31) = "0"
                l_(32) = "0"
                l_(33) = "0"
                l_(34) = "0"


                ''名称5
                l_(24) = Trim(xlsWorkSheet.Cells(lRows + 3, 1).Text)
                ''仕様1
                l_(25) = Trim(xlsWorkSheet.Cells(lRows + 3, 2).Text)
                ''名称6
                l_(26) = Trim(xlsWorkSheet.Cells(lRows + 3, 4).Text)

                ''数量7
                l_(27) = ThatsNullNum(xlsWorkSheet.Cells(lRows + 3, 3).Text, 0)
                ''備考1
                sBuf = Replace(xlsWorkSheet.Cells(lRows + 3, 7).Text, " ", "")
                If sBuf Like "第*号内訳書" Then
                    ''参照書類名11_内訳書
                    sBuf = GetNumInText(sBuf)
                    l_(33) = sBuf
                    l_(34) = genumReport.eMeisai
                ElseIf sBuf Like "第*号単価表" Then
                    ''参照書類名11_単価表
                    sBuf = Replace(sBuf, "-", "")
                    sBuf = GetNumInText(sBuf)
                    l_(33) = sBuf
                    l_(34) = genumReport.eDaika1

                    ''名称5.(夜間) 
                    If Trim(xlsWorkSheet.Cells(lRows + 2, 3).Text) = "(夜間)" Then
                        If InStr(l_(25), "夜間") = 0 Then
                            l_(25) = l_(25) & " (夜間)"
                        End If
                    End If
                ElseIf sBuf Like "共通第*号" Then
                    ''名称5.(夜間) 
                    If Trim(xlsWorkSheet.Cells(lRows + 2, 5).Text) = "(夜間)" Then
                        l_(25) = l_(25) & " (夜間)"
                    End If

                    ''名称5 名称
                    l_(25) = l_(25) & " " & Trim(xlsWorkSheet.Cells(lRows + 3, 7).Text)
                    ''参照書類名11_内訳書
                    l_(33) = 0
                    ''参照書類名11_単価表
                    l_(34) = 0
                End If
                ''代価特記事項
                If l_(35) = "" Then
                    l_(35) = Trim(xlsWorkSheet.Cells(lRows + 2, 7).Text)
                End If
                ' Items with an empty name are not stored, but the line number still advances.
                Select Case l_(24)
                    Case "", "計"
                    Case Else
                        Call SaveDBLineData(genumReport.eMeisai, vletPdfStreamHeadCount, m_lngGyou, m_lngDiv, l_)
                End Select
                m_lngGyou = m_lngGyou + 1
                lRows = lRows + 4
            End If
        Loop

' Reached when no further title exists, or after the loop ends normally.
NextWork:

        xlsWorkSheet = Nothing

        XlsToMdbUtiwake = Err.Number

        If Err.Number Then
            ShowError()
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Works like XlsToMdbUtiwake, but for unit-price sheets titled "単価表". A section closes at
    ''' either "計" or "諸雑費" in column 1, and every record is stored under eDaika1 with numbering
    ''' continued from that kind's maximum ReportNo.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsBook As Object, ByRef sSheetName As String, sMsg1 As String, sMsg2 As String, lMsgStart As Integer, lMsgEnd As Integer) As Integer

        Dim l_(40) As String

        Dim sText As String, xlsWorkSheet As Object
        Dim sWork As String

        Dim m_lngDiv As Integer
        Dim m_lngGyou As Integer
        Dim lProcessCnt As Integer
        Dim lRowCount As Integer
        Dim lRowOffset As Integer
        Dim bFirst As Boolean
        Dim vletPdfStreamHeadCount As Integer

        On Error Resume Next

        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsWorkSheet = xlsBook.Worksheets(sSheetName)
        lRowCount = xlsWorkSheet.UsedRange.Rows.Count

        m_lngDiv = 1
        m_lngGyou = 1

        lRowOffset = 4

        sWork = ""

        vletPdfStreamHeadCount =
            gclsDbWork.ExecuteScalarNum(
                "SELECT MAX(ReportNo) FROM PdfStreamHead " &
                "WHERE ReportId=" & genumReport.eDaika1)

        If vletPdfStreamHeadCount = -1 Then
            vletPdfStreamHeadCount = 0
        End If

        bFirst = True
        Do While (lRowOffset < lRowCount)

            ' "計" か "諸雑費" があれば次の"号単価表"へ飛ばす。
            If (Replace(xlsWorkSheet.Cells(lRowOffset + 3, 1).Text, " ", "") = "計") _
                    Or (Replace(xlsWorkSheet.Cells(lRowOffset + 3, 1).Text, " ", "") = "諸雑費") Then

                ' Rows after a "諸雑費" row are not read as items; the scan jumps straight to the
                ' next "単価表" title.
                For lRowOffset = lRowOffset + 4 To lRowCount - 1

                    If Replace(xlsWorkSheet.Cells(lRowOffset, 7).Text, " ", "") = "単価表" Then
                        Exit For
                    End If

                Next

                If lRowOffset >= lRowCount Then
                    GoTo NextWork
                End If

            End If

            If (Replace(xlsWorkSheet.Cells(lRowOffset, 7).Text, " ", "") = "単価表") _
                    Or (Replace(xlsWorkSheet.Cells(lRowOffset + 3, 7).Text, " ", "") = "単価表") Then

                If Replace(xlsWorkSheet.Cells(lRowOffset + 3, 7).Text, " ", "") = "単価表" Then _
                    lRowOffset = lRowOffset + 3

                lProcessCnt = Int(lRowOffset / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart
                '指定した数値を最小値0として、プログレスバーを進行する。
                Call gclsXls.ProgressSub(sMsg1, sMsg2, lProcessCnt)

                Call Array.Clear(l_, 0, l_.Length)

                l_(18) = "0"
                l_(19) = "0"

                l_(27) = "0"
                l_(28) = "0"
                l_(29) = "0"
                l_(30) = "0"

                l_(31) = "0"
                l_(32) = "0"
                l_(33) = "0"

                l_(34) = genumReport.eDaika1

                If InStr(xlsWorkSheet.Cells(lRowOffset, 1).Text, "号") > 0 Then
                    l_(24) = Trim(Mid(xlsWorkSheet.Cells(lRowOffset, 1).Text, InStr(xlsWorkSheet.Cells(lRowOffset, 1).Text, "号") + 2))
                End If

                l_(25) = Trim(xlsWorkSheet.Cells(lRowOffset + 2, 2).Text)
                ' Unlike breakdown headers, which use a fixed "式" and 1, these headers take the
                ' unit from row + 1, column 7 with "当り" removed, and the quantity from row + 1,
                ' column 6.
                l_(26) = Trim(Replace(xlsWorkSheet.Cells(lRowOffset + 1, 7).Text, "当り", ""))
                l_(27) = ThatsNullNum(xlsWorkSheet.Cells(lRowOffset + 1, 6).Text, 0)

                If InStr(xlsWorkSheet.Cells(lRowOffset, 1).Text, "号") > 0 Then
                    l_(33) = GetNumInText(Left(xlsWorkSheet.Cells(lRowOffset, 1).Text, InStr(xlsWorkSheet.Cells(lRowOffset, 1).Text, "号") - 1))
                End If

                If sWork = l_(33) Then
                    m_lngDiv = m_lngDiv + 1
                Else
                    m_lngDiv = m_lngDiv + 1
                    vletPdfStreamHeadCount = vletPdfStreamHeadCount + 1
                    m_lngGyou = 1
                    Call SaveDBLineData(genumReport.eDaika1, vletPdfStreamHeadCount, 0, m_lngDiv, l_)
                    sWork = l_(33)
                End If
                lRowOffset = lRowOffset + 4
            End If

            ' Both closing words are compared with spaces removed, the same way the
            ' section-closing test at the top of the loop compares them.
            If Replace(xlsWorkSheet.Cells(lRowOffset + 3, 1).Text, " ", "") <> "計" And Replace(xlsWorkSheet.Cells(lRowOffset + 3, 1).Text, " ", "") <> "諸雑費" Then

                Call Array.Clear(l_, 0, l_.Length)

                l_(18) = "0"
                l_(19) = "0"

                l_(27) = "0"
                l_(28) = "0"
                l_(29) = "0"
                l_(30) = "0"

                l_(31) = "0"
                l_(32) = "0"
                l_(33) = "0"
                l_(34) = "0"

                l_(24) = Trim(xlsWorkSheet.Cells(lRowOffset + 3, 1).Text)
                l_(25) = Trim(xlsWorkSheet.Cells(lRowOffset + 3, 2).Text)
                l_(26) = Trim(xlsWorkSheet.Cells(lRowOffset + 3, 4).Text)
                l_(27) = ThatsNullNum(xlsWorkSheet.Cells(lRowOffset + 3, 3).Text, 0)


                ' Applies the same reference rules as the breakdown items: hyphens are removed for
                ' "単価表" numbers, and "共通" rows get both reference slots zeroed.
                sText = Trim(Replace(xlsWorkSheet.Cells(lRowOffset + 3, 7).Text, " ", ""))

                If sText Like "第*号内訳書" Then
                    sText = GetNumInText(sText)
                    l_(33) = sText
                    l_(34) = genumReport.eMeisai
                ElseIf sText Like "第*号単価表" Then
                    sText = Replace(sText, "-", "")
                    sText = GetNumInText(sText)
                    l_(33) = sText
                    l_(34) = genumReport.eDaika1

                    If Trim(xlsWorkSheet.Cells(lRowOffset + 2, 3).Text) = "(夜間)" Then
                        If InStr(l_(25), "夜間") = 0 Then
                            l_(25) = l_(25) & " (夜間)"
                        End If
                    End If
                ElseIf sText Like "共通第*号" Then
                    If Trim(xlsWorkSheet.Cells(lRowOffset + 2, 5).Text) = "(夜間)" Then
                        l_(25) = l_(25) & " (夜間)"
                    End If
                    l_(25) = l_(25) & " " & Trim(xlsWorkSheet.Cells(lRowOffset + 3, 7).Text)
                    l_(33) = 0
                    l_(34) = 0
                End If
                If l_(35) = "" Then
                    l_(35) = Trim(xlsWorkSheet.Cells(lRowOffset + 2, 7).Text)
                End If

                ' Only items with a name in column 1 are stored, and skipped rows still use up a
                ' line number.
                If l_(24) <> "" Then
                    Call SaveDBLineData(genumReport.eDaika1, vletPdfStreamHeadCount, m_lngGyou, m_lngDiv, l_)
                End If
                m_lngGyou = m_lngGyou + 1
                lRowOffset = lRowOffset + 4
            End If

        Loop

NextWork:

        xlsWorkSheet = Nothing

        ' Returns the error number before clearing it, or 0 when the sheet was read without error.
        XlsToMdbDaika = Err.Number

        If Err.Number Then
            ShowError()
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Function

End Class

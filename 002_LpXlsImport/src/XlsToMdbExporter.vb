' Imports worksheets of an Excel workbook, reached late-bound through Object, into the
' PdfStreamHead table through the shared gclsDbWork writer. XlsToMdb is the entry point: it finds
' the sheet's index, reports progress through gclsXls and picks a reader by the sheet name.
' XlsToMdbUtiwake reads the breakdown sheet, XlsToMdbMeisai reads Ａ sheets, and XlsToMdbDaika
' reads the other price and unit-price sheets under a report id passed in. Each reader fills a
' 41-slot string array per record and writes columns by name from gsColName. Records are numbered
' on from the current MAX in the table, so sheets imported one after another extend earlier
' numbering. XlsToMdbInitType writes placeholder header rows for six report ids, and the Get*Names
' methods hand callers fixed name tables.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Public Class XlsToMdbExporter
    ''' <summary>
    ''' Replaces the caller's array with a single slot whose only file name is the empty string.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next
        'オリジナルのインポートファイル名称を設定
        ReDim sFileNames(0)
        sFileNames(0) = ""
    End Sub
    '
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        ' Resizes the caller's array to three slots and puts the wildcard "*" in slot 0.
        On Error Resume Next
        'オリジナルのシート名称を設定
        ReDim sSheetNames(2)
        sSheetNames(0) = "*"

    End Sub
    '
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        ' The caller must size the array to at least 2 rows by 11 columns, since out-of-range
        ' writes are skipped one by one under On Error Resume Next. Row 0 holds a title per column
        ' and row 1 the "prefix,号" text for columns 5 to 10. These are the same numbers the
        ' readers store in sData(34) for the Ａ, Ｂ, Ｃ, 特, 単 and J prefixes.
        On Error Resume Next
        '
        'オリジナルの検索帳票名を設定
        '
        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, 5) = "Ａ代価"
        sDocumentNames(1, 5) = "Ａ,号"
        sDocumentNames(0, 6) = "Ｂ代価"
        sDocumentNames(1, 6) = "Ｂ,号"
        sDocumentNames(0, 7) = "Ｃ代価"
        sDocumentNames(1, 7) = "Ｃ,号"
        sDocumentNames(0, 8) = "特殊単価表"
        sDocumentNames(1, 8) = "特,号"
        sDocumentNames(0, 9) = "施工単価表"
        sDocumentNames(1, 9) = "単,号"
        ' Columns 9 and 10 share one title and differ only in the code prefix held in row 1.
        sDocumentNames(0, 10) = "施工単価表"
        sDocumentNames(1, 10) = "J,号"


    End Sub

    '---------------------------------------------------------------------------------------
    ' 関数        : Function XlsToMdbInitType()
    ' 機能        : 初期設定（ファイルファーストでインポートが想定されるときのみ使用）
    '
    ' 返り値      : Integer
    ' 機能        : 0:正常
    '
    ' 備考        : マスターは既に読み込まれている,特殊処理
    '---------------------------------------------------------------------------------------
    Public Function XlsToMdbInitType() As Integer
        ' Writes one PdfStreamHead row per report id, each tagged Level3 "UserCodeFormat" with the
        ' code prefix of that report's items, matching row 1 of GetDocumentNames. The function
        ' never assigns its result, so it returns 0.
        On Error Resume Next

        '直接工事費内訳書ヘッダレコードの追加
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        ' ReportNo, LineNo and PageNo of -1 keep these rows below the 1-based numbers the readers
        ' assign: with only this row stored, MAX(ReportNo) for eMeisai is -1, and XlsToMdbMeisai
        ' treats any value ≤ 0 as no earlier report.
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "Ａ,号")
        ' Every record follows the same sequence: AddNew names the table, AddData sets the
        ' columns, AddUpdate stores the row.
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "Ｂ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "Ｃ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika3)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "特,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika4)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "単,号")
        gclsDbWork.AddUpdate()

        ' eDaika5 pairs with the J prefix, the same report id XlsToMdb uses for unit-price sheets
        ' whose name contains "Jxxx".
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika5)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "J,号")
        gclsDbWork.AddUpdate()

    End Function
    '---------------------------------------------------------------------------------------
    ' メソッド  : XlsToMdb
    ' 機能      : 指定されたExcelファイルのデータをデータベースに取り込む
    '
    ' 返り値    : Integer型
    '               0  : 正常　それ以外: エラー番号
    ' 機能      : 指定されたExcelファイルのデータを変換し、データベースに取り込む
    '---------------------------------------------------------------------------------------
    Public Function XlsToMdb(ByRef xlsBook As Object, ByVal sSheetName As String) As Integer
        ' Returns 0 when the sheet name is empty, contains "一覧" or matches no reader; otherwise it
        ' returns the chosen reader's Err.Number, captured before that reader showed and cleared
        ' the error.
        On Error Resume Next

        Dim lSheetMax As Integer
        Dim lSheet As Integer

        If sSheetName.Length = 0 Then Exit Function

        ' List sheets carry no import data and are left before the workbook is touched.
        If sSheetName.IndexOf("一覧") > -1 Then Exit Function

        ' Worksheets are 1-based. If no sheet has the name, the loop ends with lSheet = lSheetMax
        ' + 1, which then feeds the progress figure and the page number. Progress runs between 10
        ' and 90: sheet 3 of 4 gives 10 + Int(0.75 × 80) = 70.
        lSheetMax = xlsBook.Worksheets.Count ' 総シート数
        For lSheet = 1 To lSheetMax
            If xlsBook.Worksheets(lSheet).Name = sSheetName Then Exit For
        Next

        'D-Starﾃﾞｰﾀの取り込み
        gclsXls.ProgressSub(lSheet.ToString & "シート目を読込中...", "", (10 + Int(lSheet / lSheetMax * 80)))

        ' Tests run in order and the first match wins. "施工単価表" sheets also need "Sxxx" or "Jxxx"
        ' in the name. A name matching nothing still reaches the upper-casing steps without
        ' importing anything.
        If (sSheetName.IndexOf("本工事費内訳書") > -1) Then

            ' The breakdown reader takes no report id and always writes under
            ' genumReport.eUtiwake.
            XlsToMdb = XlsToMdbUtiwake(xlsBook, sSheetName, lSheet)

        ElseIf (sSheetName.IndexOf("Ａ代価") > -1) Then

            ' Ａ sheets use their own reader, which fixes the header's sData(34) at 5 and reads no
            ' bracketed subtitle; other price sheets share XlsToMdbDaika.
            XlsToMdb = XlsToMdbMeisai(xlsBook, sSheetName, lSheet)

        ElseIf (sSheetName.IndexOf("Ｂ代価") > -1) Then

            XlsToMdb = XlsToMdbDaika(xlsBook, sSheetName, lSheet, genumReport.eDaika1)

        ElseIf (sSheetName.IndexOf("Ｃ代価") > -1) Then

            XlsToMdb = XlsToMdbDaika(xlsBook, sSheetName, lSheet, genumReport.eDaika2)

        ElseIf (sSheetName.IndexOf("特殊単価表") > -1) Then

            XlsToMdb = XlsToMdbDaika(xlsBook, sSheetName, lSheet, genumReport.eDaika3)

        ElseIf (sSheetName.IndexOf("施工単価表") > -1 _
             AndAlso sSheetName.IndexOf("Sxxx") > -1) Then

            XlsToMdb = XlsToMdbDaika(xlsBook, sSheetName, lSheet, genumReport.eDaika4)

        ElseIf (sSheetName.IndexOf("施工単価表") > -1 _
             AndAlso sSheetName.IndexOf("Jxxx") > -1) Then

            XlsToMdb = XlsToMdbDaika(xlsBook, sSheetName, lSheet, genumReport.eDaika5)

        End If

        'MDBﾃﾞｰﾀを大文字に変換
        SetMdbStreamHeadUpperStand(genumReport.eMeisai)
        ' Upper-casing runs for all six item report ids after every call, whichever reader ran;
        ' eUtiwake is not among them.
        SetMdbStreamHeadUpperStand(genumReport.eDaika1)
        SetMdbStreamHeadUpperStand(genumReport.eDaika2)
        SetMdbStreamHeadUpperStand(genumReport.eDaika3)
        SetMdbStreamHeadUpperStand(genumReport.eDaika4)
        SetMdbStreamHeadUpperStand(genumReport.eDaika5)

        ' Each reader shows and clears its own errors, so Err here reflects only failures after
        ' the reader returned, such as in the upper-casing calls.
        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Function
    '
    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByVal sSheetName As String, ByVal lSheetNumber As Integer) As Integer
        ' Reads the breakdown sheet in two passes. The first pass measures how deeply item names
        ' are indented in column A. The second pass walks three-row blocks from row 4 and writes
        ' one record per block, placing the block's name by its leading spaces. It returns
        ' Err.Number, read before the error is shown and cleared.
        On Error Resume Next

        Dim sBfHeader As Boolean
        Dim NF_COL As genumCol

        Dim iPos As Integer
        Dim iKingaku As Integer

        Dim lRecNo As Integer
        Dim lPageNo As Integer
        Dim lReportNo As Integer
        Dim lRowNo As Integer
        Dim lRowMax As Integer

        Dim sData(40) As String

        Dim sRowData As String
        Dim xlsSheet As Object
        Dim sNukigaku2 As String

        xlsSheet = xlsBook.Worksheets(sSheetName)

        With xlsSheet
            ' Excel総行数を取得
            lRowMax = .UsedRange.Rows.Count
            iKingaku = 0
            For lRowNo = 1 To lRowMax
                'Excelデータの取り込み
                'A列の項目名称が存在すれば
                sRowData = .Cells(lRowNo, 1).Text

                ' The direct-cost total row ends the scan, so rows below it never affect the
                ' indent depth.
                If InStr(sRowData, "直接工事費計") > 0 Then
                    Exit For
                End If

                ' Counting down from 11, iKingaku keeps the largest leading-space run seen, capped
                ' at 11: a row starting with 8 spaces makes Left(s, 8) all spaces, so iKingaku
                ' becomes at least 8.
                For iPos = 11 To 1 Step -1
                    If Left(sRowData, iPos) = Space(iPos) Then
                        If iKingaku < iPos Then iKingaku = iPos
                    End If
                Next

            Next lRowNo

            lReportNo = 1
            lPageNo = lSheetNumber

            ' LineNo continues from the largest already stored for eUtiwake, so a second breakdown
            ' sheet carries on the first one's numbering; any result ≤ 0 restarts at 1.
            lRecNo = gclsDbWork.ExecuteScalarNum("SELECT MAX(LineNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eUtiwake) + 1
            If lRecNo <= 0 Then lRecNo = 1

            ' Each block spans rows lRowNo to lRowNo + 2, with its name in column A of lRowNo + 1
            ' and details on lRowNo + 2. The loop stops once the total row sits at lRowNo + 1.
            ' sBfHeader marks the first record written by this call.
            lRowNo = 4
            sBfHeader = True

            ' 行数のカウント
            Do While (lRowNo < lRowMax)

                'Excelデータの取り込み
                If InStr(.Cells(lRowNo + 1, 1).Text, "直接工事費計") > 0 Then
                    Exit Do
                End If

                'Excelデータをクリア
                Array.Clear(sData, 0, sData.Length)

                ' After Array.Clear resets every slot to Nothing, these slots are set to "0" so
                ' they are written as "0" whenever the block leaves them unset.
                sData(18) = "0"
                sData(19) = "0"
                sData(27) = "0"
                sData(28) = "0"
                sData(29) = "0"
                sData(30) = "0"
                sData(31) = "0"
                sData(32) = "0"
                sData(33) = "0"
                sData(34) = "0"

                sRowData = .Cells(lRowNo + 1, 1).Text

                ' The indent picks the name slot: iKingaku or more leading spaces go to 24, then 6
                ' to 23, 4 to 22, 2 to 21 and none to 20. Any other count, such as 1, 3 or 5,
                ' falls to 24. With iKingaku = 8, a 6-space row lands in 23. If iKingaku stayed 0,
                ' Left(s, 0) equals Space(0), so every row goes to 24.
                If Left(sRowData, iKingaku) = Space(iKingaku) Then
                    sData(24) = Trim(sRowData)
                Else
                    If Left(sRowData, 6) = Space(6) Then
                        sData(23) = Trim(sRowData)
                    Else
                        If Left(sRowData, 4) = Space(4) Then
                            sData(22) = Trim(sRowData)
                        Else
                            If Left(sRowData, 2) = Space(2) Then
                                sData(21) = Trim(sRowData)
                            Else
                                If Left(sRowData, 1) <> Space(1) Then
                                    sData(20) = Trim(sRowData)
                                Else
                                    sData(24) = Trim(sRowData)
                                End If
                            End If
                        End If
                    End If

                End If

                '工事費計    **************************************************************************

                'Excelデータの取り込み
                sData(25) = Trim(.Cells(lRowNo + 2, 1).Text)
                sData(26) = .Cells(lRowNo + 2, 3).Text

                ' Column B of the detail row goes through ThatsNullNum with 0 as the fallback.
                sData(27) = ThatsNullNum(.Cells(lRowNo + 2, 2).Text, 0)

                ' Column G of all three block rows is joined with single spaces into one text,
                ' trimmed at both ends.
                sData(35) = Trim(.Cells(lRowNo, 7).Text & " " & .Cells(lRowNo + 1, 7).Text & " " & .Cells(lRowNo + 2, 7).Text)

                ' Column F may hold a cross-reference such as "Ｂ12-3号". Its prefix picks the code
                ' in sData(34): Ａ 5 through J 10, accepting half- or full-width J. GetValNumber
                ' packs its numbers into sData(33). Text matching no pattern leaves both slots at
                ' "0".
                sRowData = ThatsNull(.Cells(lRowNo + 2, 6).Text)
                If sRowData.Length > 0 Then
                    sNukigaku2 = GetValNumber(sRowData)
                    If sRowData Like "Ａ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 5

                    ElseIf sRowData Like "Ｂ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 6
                    ElseIf sRowData Like "Ｃ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 7
                    ElseIf sRowData Like "特*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 8
                    ElseIf sRowData Like "単*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 9
                    ElseIf sRowData Like "[JＪ]*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 10
                    End If
                End If

                ' ReportNo is always 1 for breakdown records, and PageNo is the sheet's index in
                ' the workbook.
                gclsDbWork.AddNew("PdfStreamHead")
                gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
                gclsDbWork.AddData("ReportNo", lReportNo)
                gclsDbWork.AddData("LineNo", lRecNo)
                gclsDbWork.AddData("PageNo", lPageNo)

                ' Columns from eMusi through 39 are written by name from gsColName. Every column
                ' except eUnit is trimmed and passed through DeleteDoubleSpace; eUnit goes in as
                ' read.
                For NF_COL = genumCol.eMusi To 39
                    If NF_COL = genumCol.eUnit Then
                        gclsDbWork.AddData(gsColName(NF_COL), sData(NF_COL))
                    Else
                        gclsDbWork.AddData(gsColName(NF_COL), DeleteDoubleSpace(Trim(sData(NF_COL))))
                    End If
                Next

                ' Only the first record written by this call carries BodyDelimiter 1.
                If sBfHeader = True Then
                    gclsDbWork.AddData("BodyDelimiter", 1)
                    sBfHeader = False
                End If
                gclsDbWork.AddUpdate()

                lRecNo = lRecNo + 1
                ' Blocks advance by three rows, with a jump of four more whenever the next start
                ' is a multiple of 40: starting at 4 gives 4, 7, …, 37, then 44, …, 77, then 84.
                lRowNo = lRowNo + 3
                If lRowNo Mod 40 = 0 Then
                    lRowNo = lRowNo + 4
                End If
            Loop
        End With

        xlsSheet = Nothing

        ' Err.Number is read before ShowError and Err.Clear, so the caller still receives the
        ' error number.
        XlsToMdbUtiwake = Err.Number

        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Function
    '
    'Ａ代価表の読み込み
    Private Function XlsToMdbMeisai(ByRef xlsBook As Object, ByVal sSheetName As String, ByVal lSheetNumber As Integer) As Integer
        ' Reads an Ａ sheet laid out in 42-row pages. Each page opens with a header block carrying
        ' an item number; a new report starts only when that number differs from the previous
        ' page's, so continuation pages append to the same report. Detail lines follow in
        ' three-row blocks with LineNo counted from 1 within each report.
        On Error Resume Next

        Dim NF_COL As genumCol
        Dim lLineNo As Integer   '行番号
        Dim lPageNo As Integer   'ページNo
        Dim lReportNo As Integer 'レポートNo
        Dim lRowNo As Integer

        Dim sSyakei As String   '社系

        Dim xlsSheet As Object
        Dim lRowMax As Integer
        Dim sCellData As String
        Dim sNukigaku2 As String

        Dim sData(40) As String

        '代価表データ
        Const SIZE_ROW1 = 42

        xlsSheet = xlsBook.Worksheets(sSheetName)

        With xlsSheet
            ' Excel総行数を取得
            lRowMax = .UsedRange.Rows.Count

            ' ReportNo continues past the largest stored for eMeisai, and a result ≤ 0 counts as
            ' no earlier report.
            lReportNo = gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & ThatsNullNum(genumReport.eMeisai, 0).ToString)

            If lReportNo <= 0 Then
                lReportNo = 1
            Else
                lReportNo = lReportNo + 1
            End If

            lPageNo = lSheetNumber
            lLineNo = 1

            ' 行数のカウント
            lRowNo = 1
            sSyakei = ""
            Do While (lRowNo < lRowMax)

                'Excelデータの取り込み
                If InStr(.Cells(lRowNo + 1, 1).Text, "        計") > 0 Then
                    '最後に合計行があるので合計行以降は継続とする
                    lRowNo = VB.Int((lRowNo) / SIZE_ROW1) * SIZE_ROW1 + SIZE_ROW1 + 1
                    ' A total row ends the page, and lRowNo jumps to the first row of the next
                    ' 42-row page: lRowNo 30 gives Int(30 / 42) × 42 + 43 = 43, which then passes
                    ' the header test below. A jump past the used range ends the loop.
                    If lRowNo >= lRowMax Then
                        Exit Do
                    End If
                End If

                ' Rows 1, 43, 85, and so on open a page and carry the header block.
                If ((lRowNo - 1) Mod SIZE_ROW1 = 0) Then

                    'Excelデータのクリア
                    Array.Clear(sData, 0, sData.Length)

                    sData(18) = "0"
                    sData(19) = "0"
                    sData(27) = "0"
                    sData(28) = "0"
                    sData(29) = "0"
                    sData(30) = "0"
                    sData(31) = "0"
                    sData(32) = "0"
                    sData(33) = "0"
                    sData(34) = 5

                    ' 単価名
                    sData(24) = Trim(.Cells(lRowNo + 2, 1).Text)

                    ' Column G of the header's second row is squeezed to single spaces and split;
                    ' its second word goes to sData(26). GetNumInText reads a number from the
                    ' whole cell for sData(27).
                    sCellData = ThatsNull(.Cells(lRowNo + 2, 7).Text)
                    Dim s2() As String
                    Do While sCellData.IndexOf("  ") > -1
                        sCellData = Replace(sCellData, "  ", " ")
                    Loop

                    s2 = Split(Trim(sCellData), " ")

                    ' ReDim Preserve s2(2) guarantees indexes 0 to 2, so a cell with fewer than
                    ' two words leaves s2(1) as Nothing instead of failing.
                    ReDim Preserve s2(2)
                    sData(26) = s2(1)
                    sData(27) = GetNumInText(.Cells(lRowNo + 2, 7).Text)

                    ' The item number comes from column A of the header's first row, through
                    ' GetValNumber, and decides whether this page starts a new report.
                    sData(33) = GetValNumber(Trim(.Cells(lRowNo + 1, 1).Text))

                    ' An equal number marks a continuation page: no header record is written and
                    ' LineNo keeps counting. A different number opens a new ReportNo, resets
                    ' LineNo to 1 and writes the header with LineNo 0, below the detail lines that
                    ' start at 1.
                    If sSyakei = sData(33) Then
                    Else
                        lReportNo = lReportNo + 1
                        lLineNo = 1
                        gclsDbWork.AddNew("PdfStreamHead")
                        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
                        gclsDbWork.AddData("ReportNo", lReportNo)
                        gclsDbWork.AddData("LineNo", 0)
                        gclsDbWork.AddData("PageNo", lPageNo)

                        For NF_COL = genumCol.eMusi To 39
                            If NF_COL = genumCol.eUnit Then
                                gclsDbWork.AddData(gsColName(NF_COL), sData(NF_COL))
                            Else
                                gclsDbWork.AddData(gsColName(NF_COL), DeleteDoubleSpace(Trim(sData(NF_COL))))
                            End If
                        Next
                        gclsDbWork.AddUpdate()

                        sSyakei = sData(33)
                    End If

                    ' Skips the five header rows, so detail reading on a page starting at row 1
                    ' begins at row 6.
                    lRowNo = lRowNo + 5

                End If

                'Excelデータをクリア
                Array.Clear(sData, 0, sData.Length)
                sData(18) = "0"
                sData(19) = "0"
                sData(27) = "0"
                sData(28) = "0"
                sData(29) = "0"
                sData(30) = "0"
                sData(31) = "0"
                sData(32) = "0"
                sData(33) = "0"
                sData(34) = "0"

                ' Each detail block spans lRowNo to lRowNo + 2. The name comes from column A of
                ' lRowNo + 1, and columns A, C and B of lRowNo + 2 fill slots 25, 26 and 27.
                sData(24) = Trim(.Cells(lRowNo + 1, 1).Text)
                sData(25) = Trim(.Cells(lRowNo + 2, 1).Text)
                sData(26) = Trim(.Cells(lRowNo + 2, 3).Text)
                sData(27) = ThatsNullNum(Trim(.Cells(lRowNo + 2, 2).Text), 0)

                sData(35) = Trim(.Cells(lRowNo, 7).Text & " " & .Cells(lRowNo + 1, 7).Text & " " & .Cells(lRowNo + 2, 7).Text)

                ' The same column F cross-reference rule as the breakdown reader sets sData(33)
                ' and sData(34).
                sCellData = ThatsNull(.Cells(lRowNo + 2, 6).Text)
                If sCellData.Length > 0 Then
                    sNukigaku2 = GetValNumber(sCellData)
                    If sCellData Like "Ａ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 5

                    ElseIf sCellData Like "Ｂ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 6
                    ElseIf sCellData Like "Ｃ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 7
                    ElseIf sCellData Like "特*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 8
                    ElseIf sCellData Like "単*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 9
                    ElseIf sCellData Like "[JＪ]*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 10
                    End If
                End If

                gclsDbWork.AddNew("PdfStreamHead")
                gclsDbWork.AddData("ReportId", genumReport.eMeisai)
                gclsDbWork.AddData("ReportNo", lReportNo)
                gclsDbWork.AddData("LineNo", lLineNo)
                gclsDbWork.AddData("PageNo", lPageNo)

                For NF_COL = genumCol.eMusi To 39
                    If NF_COL = genumCol.eUnit Then
                        gclsDbWork.AddData(gsColName(NF_COL), sData(NF_COL))
                    Else
                        gclsDbWork.AddData(gsColName(NF_COL), DeleteDoubleSpace(Trim(sData(NF_COL))))
                    End If
                Next

                gclsDbWork.AddUpdate()
                lLineNo = lLineNo + 1
                ' Detail blocks advance by three rows; one extra row is added only when a step
                ' lands exactly on a page's first row.
                lRowNo = lRowNo + 3
                If (lRowNo - 1) Mod SIZE_ROW1 = 0 Then
                    lRowNo = lRowNo + 1
                End If
            Loop
        End With

        xlsSheet = Nothing

        ' Err.Number is read before ShowError and Err.Clear, so the caller still receives the
        ' error number.
        XlsToMdbMeisai = Err.Number

        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Function
    '
    '代価表・単価表の読み込み
    Private Function XlsToMdbDaika(ByRef xlsBook As Object, ByVal sSheetName As String, ByVal lSheetNumber As Integer, ByVal eReport As genumReport) As Integer

        ' Walks 42-row pages exactly as XlsToMdbMeisai does, except that records carry eReport as
        ' their report id. The header's sData(34) holds that id, and the header's third row
        ' supplies a subtitle.
        On Error Resume Next

        Dim NF_COL As genumCol
        Dim lRowNo As Integer
        Dim lReportNo As Integer
        Dim lLineNo As Integer
        Dim lPageNo As Integer
        Dim xlsSheet As Object
        Dim lRowMax As Integer
        Dim sSyakei As String   '性格
        Dim sNukigaku2 As String

        Dim sCellData As String
        Dim sData(40) As String
        '代価表データ
        Const SIZE_ROW1 = 42

        xlsSheet = xlsBook.Worksheets(sSheetName)

        With xlsSheet
            ' Excel総行数を取得
            lRowMax = .UsedRange.Rows.Count

            ' ReportNo continues past the largest already stored for this eReport, so each report
            ' id numbers independently.
            lReportNo = gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & ThatsNullNum(eReport, 0).ToString)

            If lReportNo <= 0 Then
                lReportNo = 1
            Else
                lReportNo = lReportNo + 1
            End If

            lPageNo = lSheetNumber
            lLineNo = 1

            ' 行数のカウント
            lRowNo = 1
            sSyakei = ""
            Do While (lRowNo < lRowMax)

                'Excelデータの取り込み
                If InStr(.Cells(lRowNo + 1, 1).Text, "        計") > 0 Then
                    '最後に合計行があるので合計行以降は継続とする
                    lRowNo = VB.Int((lRowNo) / SIZE_ROW1) * SIZE_ROW1 + SIZE_ROW1 + 1
                    If lRowNo >= lRowMax Then
                        Exit Do
                    End If
                End If

                If ((lRowNo - 1) Mod SIZE_ROW1 = 0) Then

                    'Excelデータのクリア
                    Array.Clear(sData, 0, sData.Length)
                    sData(18) = "0"
                    sData(19) = "0"
                    sData(27) = "0"
                    sData(28) = "0"
                    sData(29) = "0"
                    sData(30) = "0"
                    sData(31) = "0"
                    sData(32) = "0"
                    sData(33) = "0"
                    ' sData(34) holds the report id itself here, where XlsToMdbMeisai uses the
                    ' fixed 5.
                    sData(34) = eReport
                    ' 単価名
                    sData(24) = Trim(.Cells(lRowNo + 2, 1).Text)

                    ' A subtitle written in full-width brackets is stored without them and without
                    ' a trailing comma: "（a,）" becomes "a". Text lacking either bracket is stored
                    ' as read after trimming.
                    sCellData = Trim(.Cells(lRowNo + 3, 1).Text)
                    If sCellData.Length > 0 _
                            AndAlso sCellData.Substring(0, 1) = "（" _
                            AndAlso sCellData.Substring(sCellData.Length - 1, 1) = "）" Then
                        sCellData = Trim(sCellData.Substring(1, sCellData.Length - 2))
                        If sCellData.Substring(sCellData.Length - 1, 1) = "," Then    'a,に対応
                            sCellData = Trim(sCellData.Substring(0, sCellData.Length - 1))
                        End If
                    End If
                    sData(25) = sCellData

                    sCellData = ThatsNull(.Cells(lRowNo + 2, 7).Text)
                    Dim s2() As String
                    Do While sCellData.IndexOf("  ") > -1
                        sCellData = Replace(sCellData, "  ", " ")
                    Loop

                    s2 = Split(Trim(sCellData), " ")

                    ' ReDim Preserve keeps s2(1) addressable when column G holds fewer than two
                    ' words.
                    ReDim Preserve s2(2)
                    sData(26) = s2(1)
                    sData(27) = GetNumInText(.Cells(lRowNo + 2, 7).Text)

                    sData(33) = GetValNumber(Trim(.Cells(lRowNo + 1, 1).Text))

                    ' An equal item number marks a continuation page and adds no header. A new
                    ' number starts a ReportNo whose header row has LineNo 0 and resets detail
                    ' lines to start at 1.
                    If sSyakei = sData(33) Then
                    Else
                        lReportNo = lReportNo + 1
                        lLineNo = 1
                        gclsDbWork.AddNew("PdfStreamHead")
                        gclsDbWork.AddData("ReportId", eReport)
                        gclsDbWork.AddData("ReportNo", lReportNo)
                        gclsDbWork.AddData("LineNo", 0)
                        gclsDbWork.AddData("PageNo", lPageNo)

                        For NF_COL = genumCol.eMusi To 39
                            If NF_COL = genumCol.eUnit Then
                                gclsDbWork.AddData(gsColName(NF_COL), sData(NF_COL))
                            Else
                                gclsDbWork.AddData(gsColName(NF_COL), DeleteDoubleSpace(Trim(sData(NF_COL))))
                            End If
                        Next
                        gclsDbWork.AddUpdate()

                        sSyakei = sData(33)

                    End If
                    ' Skips the five header rows of the page before detail reading.
                    lRowNo = lRowNo + 5

                End If

                'Excelデータをクリア
                Array.Clear(sData, 0, sData.Length)
                sData(18) = "0"
                sData(19) = "0"
                sData(27) = "0"
                sData(28) = "0"
                sData(29) = "0"
                sData(30) = "0"
                sData(31) = "0"
                sData(32) = "0"
                sData(33) = "0"
                sData(34) = "0"

                sData(24) = Trim(.Cells(lRowNo + 1, 1).Text)
                sData(25) = Trim(.Cells(lRowNo + 2, 1).Text)
                sData(26) = Trim(.Cells(lRowNo + 2, 3).Text)
                sData(27) = ThatsNullNum(Trim(.Cells(lRowNo + 2, 2).Text), 0)

                sData(35) = Trim(.Cells(lRowNo, 7).Text & " " & .Cells(lRowNo + 1, 7).Text & " " & .Cells(lRowNo + 2, 7).Text)

                ' Column F cross-references map to codes 5 through 10 by prefix, independent of
                ' eReport.
                sCellData = ThatsNull(.Cells(lRowNo + 2, 6).Text)
                If sCellData.Length > 0 Then
                    sNukigaku2 = GetValNumber(sCellData)
                    If sCellData Like "Ａ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 5

                    ElseIf sCellData Like "Ｂ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 6
                    ElseIf sCellData Like "Ｃ*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 7
                    ElseIf sCellData Like "特*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 8
                    ElseIf sCellData Like "単*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 9
                    ElseIf sCellData Like "[JＪ]*号" Then
                        sData(33) = sNukigaku2
                        sData(34) = 10
                    End If
                End If

                gclsDbWork.AddNew("PdfStreamHead")
                gclsDbWork.AddData("ReportId", eReport)
                gclsDbWork.AddData("ReportNo", lReportNo)
                gclsDbWork.AddData("LineNo", lLineNo)
                gclsDbWork.AddData("PageNo", lPageNo)

                For NF_COL = genumCol.eMusi To 39
                    If NF_COL = genumCol.eUnit Then
                        gclsDbWork.AddData(gsColName(NF_COL), sData(NF_COL))
                    Else
                        gclsDbWork.AddData(gsColName(NF_COL), DeleteDoubleSpace(Trim(sData(NF_COL))))
                    End If
                Next

                gclsDbWork.AddUpdate()

                lLineNo = lLineNo + 1

                lRowNo = lRowNo + 3
                ' One extra row is added only when the three-row step lands exactly on a page's
                ' first row.
                If (lRowNo - 1) Mod SIZE_ROW1 = 0 Then
                    lRowNo = lRowNo + 1
                End If
            Loop
        End With

        xlsSheet = Nothing

        ' Err.Number is taken before the error is shown and cleared, so the caller receives it.
        XlsToMdbDaika = Err.Number

        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Function
    '
    '
    Private Function GetValNumber(ByVal s As String) As String

        ' Packs a code of the form "left-right" into left × 1000 + right: if GetNumInText reads 12
        ' from "Ｂ12" and 3 from "3号", "Ｂ12-3号" gives 12003. ReDim Preserve ss(1) keeps ss(1)
        ' addressable when there is no hyphen, and only the first two hyphen parts count. The
        ' Integer sum is returned as a String, and errors here fall to the caller's On Error
        ' Resume Next.
        Dim ss() As String
        Dim i As Integer, j As Integer

        ss = Split(s, "-")

        ReDim Preserve ss(1)
        i = GetNumInText(ss(0))
        j = GetNumInText(ss(1))

        GetValNumber = i * 1000 + j

    End Function

End Class

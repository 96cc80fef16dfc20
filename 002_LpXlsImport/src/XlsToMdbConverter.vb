' Converts the worksheets of an Excel workbook into rows of the work database through gclsDbWork,
' with one 40-slot string array per output line that is filled from cells and passed to
' SaveDBLineData. XlsToMdbInitType first registers three PdfStreamHead rows, then XlsToMdb is
' called per sheet and dispatches to XlsToMdbKeihi, XlsToMdbUtiwake or XlsToMdbDaika based on the
' sheet name or the heading in cell (4,7). The two sheet readers continue the report numbering
' already stored for their report id, so earlier sheets and this call order matter. A per-instance
' counter of processed sheets splits the 0 to 100 progress range across calls.
Option Strict Off
Option Explicit On
Public Class XlsToMdbConverter
    ''' <summary>
    ''' Number of XlsToMdb calls made on this instance; it is set to 0 only in the constructor and
    ''' is used to give each sheet its slice of the progress bar.
    ''' </summary>
    Private mlCalcSheetCount As Integer

    '****************************************************************
    '*  Excelファイルをデータベースに変換する                       *
    '****************************************************************

    Public Sub GetFileNames(ByRef sFileNames() As String)
        ' Hands back a single empty file name, so the caller gets a one-element array rather than
        ' a list of files.
        On Error Resume Next
        ReDim sFileNames(0)
        sFileNames(0) = ""
    End Sub

    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next
        '自動検索モード
        ReDim sSheetNames(0)
        ' The single "*" entry selects the automatic search mode, in which XlsToMdb decides how to
        ' read each sheet from its name or heading.
        sSheetNames(0) = "*"

    End Sub

    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        ' The caller's array must already be sized to at least (1, 6); under On Error Resume Next
        ' any write outside that range is skipped without a message.
        On Error Resume Next
        ' Column 4 holds the cost statement; columns 5 and 6 match the kind values 5 and 6 that
        ' the readers store in sLineData(34) for "第*号内訳書" and "第*号単価表" links, and row 1 holds the
        ' matching "第,号" name format.
        sDocumentNames(0, 4) = "経費計算書"
        sDocumentNames(0, 5) = "内訳書"
        sDocumentNames(1, 5) = "第,号内訳書"
        sDocumentNames(0, 6) = "単価表"
        sDocumentNames(1, 6) = "第,号単価表"
    End Sub

    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next
        'ブックマーク用テーブルへの登録処理

        'ブックマーク設定(内訳明細書)
        gclsDbWork.AddNew("PdfStreamHead")
        ' Each of the three rows uses -1 for ReportNo, LineNo and PageNo, which sets it apart from
        ' the numbered rows the readers save, and stores the name format for one kind of reference
        ' in hName.
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号内訳書")
        gclsDbWork.AddUpdate()

        'ブックマーク設定(単価表)
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号単価表")
        gclsDbWork.AddUpdate()

        'ブックマーク設定(共通)
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        ' The third format, "共通第,号", belongs to eDaika2 and matches the "共通第*号" links that the
        ' readers give kind 7.
        gclsDbWork.AddData("hName", "共通第,号")
        gclsDbWork.AddUpdate()
    End Function

    Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer
        On Error Resume Next
        Dim lMsgStart As Integer
        Dim lMsgEnd As Integer
        Dim lReturn As Integer

        ' Integer division of 100 by the sheet count gives each call a slice: with 4 sheets the
        ' second call gets 25 to 50, and with 3 sheets the third call gets 66 to 100.
        lMsgStart = Int(100 / xlsBook.Worksheets.Count) * mlCalcSheetCount
        ' The last sheet always ends at 100 so that the rounding down above does not leave the bar
        ' short; this assumes one call per worksheet of the same book, in order.
        If mlCalcSheetCount + 1 = xlsBook.Worksheets.Count Then
            lMsgEnd = 100
        Else
            lMsgEnd = Int(100 / xlsBook.Worksheets.Count) * (mlCalcSheetCount + 1)
        End If
        mlCalcSheetCount = mlCalcSheetCount + 1

        '経費計算書
        If sSheetName = "本工事" Then
            ' A sheet named "本工事" is always read as the cost statement, whatever its heading cell
            ' holds.
            lReturn = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", lMsgStart, lMsgEnd)

            '内訳書
        ElseIf Replace(xlsBook.Worksheets(sSheetName).Cells(4, 7).Text, " ", "") = "内訳書" Then
            lReturn = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", lMsgStart, lMsgEnd)

            '単価表
        ElseIf Replace(xlsBook.Worksheets(sSheetName).Cells(4, 7).Text, " ", "") = "単価表" Then
            lReturn = XlsToMdbDaika(xlsBook, sSheetName, "単価表を読込中...", "3/4", lMsgStart, lMsgEnd)
        End If

        ' These run after every sheet, including sheets that were not read.
        Call SetMdbStreamHeadUpperStand(genumReport.eMeisai)
        Call SetMdbStreamHeadUpperStand(genumReport.eDaika1)

        XlsToMdb = lReturn

        ' Because of On Error Resume Next, the first pending error is shown once here and then
        ' cleared, so the caller only sees it through the return value.
        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Function XlsToMdbKeihi(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim j As Integer
        Dim sGyoNo As String
        Dim lRowCount As Integer
        Dim lReportNo As Integer
        Dim lLineNo As Integer
        ' Slots 0 to 40 hold one output line; the readers set slots 18, 19, 22 to 35, and a
        ' cleared slot stays Nothing.
        Dim sLineData(40) As String
        Dim xlsSheet As Object

        '進捗状況表示
        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Worksheets("本工事")
        ' The row count of the used range bounds the loop, so blank rows above the used range
        ' shift the limit.
        lRowCount = xlsSheet.UsedRange.Rows.Count

        lReportNo = 1
        lLineNo = 1
        ' Data items sit four rows apart and are read at row j + 3, so the first item is on row 6.
        j = 3


        Do While j < (lRowCount - 2)

            '直接工事費計が出現したら終了
            If InStr(xlsSheet.Cells(j + 3, 2).Text, "直接工事費計") > 0 Then
                Exit Do
            End If

            'データクリア
            Call Array.Clear(sLineData, 0, sLineData.Length)

            '初期設定(桁数・種類)
            sLineData(18) = "0"
            sLineData(19) = "0"
            sLineData(27) = "0"
            sLineData(28) = "0"
            sLineData(29) = "0"
            sLineData(30) = "0"
            sLineData(31) = "0"
            sLineData(32) = "0"
            sLineData(33) = "0"
            sLineData(34) = "0"

            '名称
            If xlsSheet.Cells(j + 3, 1).Text <> "" Then
                If Replace(xlsSheet.Cells(j + 3, 1).Text, " ", "") <> "本工事費" Then
                    sLineData(22) = xlsSheet.Cells(j + 3, 1).Text
                    sLineData(23) = xlsSheet.Cells(j + 3, 1).Text
                    sLineData(24) = xlsSheet.Cells(j + 3, 1).Text
                End If
            Else
                If xlsSheet.Cells(j + 3, 2).Text <> "" Then
                    sLineData(23) = xlsSheet.Cells(j + 3, 2).Text
                    sLineData(24) = xlsSheet.Cells(j + 3, 2).Text
                Else
                    If xlsSheet.Cells(j + 3, 3).Text <> "" Then
                        sLineData(24) = xlsSheet.Cells(j + 3, 3).Text
                    End If
                End If
            End If

            '合計欄が直接工事費の場合に名称を統一
            If Replace(sLineData(23), " ", "") = "直接工事費計" Then
                sLineData(23) = "直接工事費計"
                sLineData(24) = "直接工事費計"
            End If

            sLineData(25) = Trim(xlsSheet.Cells(j + 3, 4).Text)

            sLineData(26) = Trim(xlsSheet.Cells(j + 3, 6).Text)

            ' Column 5 holds the quantity; ThatsNullNum is given 0 as its fallback for blank
            ' cells.
            sLineData(27) = ThatsNullNum(xlsSheet.Cells(j + 3, 5).Text, 0)


            '行数定義
            sGyoNo = Replace(Trim(xlsSheet.Cells(j + 3, 9).Text), " ", "")

            '内訳書
            If sGyoNo Like "第*号内訳書" Then

                ' Column 9 holds the link text, for example "第3号内訳書", whose number becomes slot 33
                ' and whose kind, 5, becomes slot 34.
                sGyoNo = GetNumInText(sGyoNo)

                sLineData(33) = sGyoNo
                sLineData(34) = 5

                '単価表
            ElseIf sGyoNo Like "第*号単価表" Then

                ' Hyphens are removed before the number is taken, so "第2-1号単価表" is passed on as
                ' "第21号単価表".
                sGyoNo = Replace(sGyoNo, "-", "")
                sGyoNo = GetNumInText(sGyoNo)

                sLineData(33) = sGyoNo
                sLineData(34) = 6

                '夜間対応
                If Trim(xlsSheet.Cells(j + 2, 5).Text) = "(夜間)" Then
                    If InStr(sLineData(25), "夜間") = 0 Then
                        sLineData(25) = sLineData(25) & " (夜間)"
                    End If
                End If

                '共通の場合
            ElseIf sGyoNo Like "共通第*号" Then
                sGyoNo = Replace(sGyoNo, "-", "")
                ' "共通第3-2号" becomes "共通第32号" and then "132号", so the leading 1 keeps these numbers
                ' apart from plain numbers; a night item also gets a trailing "1" and its suffix
                ' is added without the duplicate check.
                sGyoNo = Replace(sGyoNo, "共通第", "1")
                sGyoNo = GetNumInText(sGyoNo)
                If Trim(xlsSheet.Cells(j + 2, 5).Text) = "(夜間)" Then
                    sLineData(25) = sLineData(25) & " (夜間)"
                    sGyoNo = sGyoNo & "1"
                End If
                sLineData(33) = sGyoNo
                sLineData(34) = 7
                ' Only links of this kind store the raw link text; for other rows slot 35 falls
                ' back to column 9 of the row above.
                sLineData(35) = Trim(xlsSheet.Cells(j + 3, 9).Text)
            End If

            If sLineData(35) = "" Then
                sLineData(35) = Trim(xlsSheet.Cells(j + 2, 9).Text)
            End If

            If sLineData(24) <> "" Then
                ' Unlike the other readers, this call passes 1, then lReportNo, then lLineNo, and
                ' lReportNo counts every item slot, saved or not.
                Call SaveDBLineData(genumReport.eUtiwake, 1, lReportNo, lLineNo, sLineData)
            End If

            lReportNo = lReportNo + 1
            j = j + 4

            '内訳書の印刷不要の判定(一枚めくったら改行追加)
            If (j - 1) Mod (14 * 3) = 0 Then
                lLineNo = lLineNo + 1
                j = j + 2
            End If
        Loop

        xlsSheet = Nothing

        XlsToMdbKeihi = Err.Number

        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim lRowCount As Integer
        Dim sGyoNoTmp As String
        Dim sGyoNo As String
        Dim lReportNo As Integer
        Dim lLineNo As Integer
        Dim sLineData(40) As String
        Dim xlsSheet As Object

        Dim ws As Object

        '進捗状況表示
        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Worksheets(sSheetName)
        ws = xlsSheet
        lRowCount = ws.UsedRange.Rows.Count

        lReportNo = 1
        lLineNo = 1
        j = 4
        sGyoNoTmp = ""

        '現在登録されている内訳書の数を取得
        i = gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eMeisai)
        If i = -1 Then i = 0

        Do While j < lRowCount
            ' A "計" total row ends the current breakdown, and the For loop then looks in column 7
            ' for the next "内訳書" heading from four rows on.
            If Replace(ws.Cells(j + 3, 1).Text, " ", "") = "計" Then
                '次の内訳書が出現するまでスキップ
                For j = j + 4 To lRowCount - 1
                    If Replace(ws.Cells(j, 7).Text, " ", "") = "内訳書" Then
                        Exit For
                    End If
                Next j
                ' If no heading is found the For loop leaves j equal to lRowCount, which ends the
                ' sheet.
                If j >= lRowCount Then
                    Exit Do
                End If
            End If
            ' The heading may be on row j or three rows lower; in the second case j moves onto it
            ' so that the header cells below are read from the heading row.
            If Replace(ws.Cells(j, 7).Text, " ", "") = "内訳書" Or Replace(ws.Cells(j + 3, 7).Text, " ", "") = "内訳書" Then
                If Replace(ws.Cells(j + 3, 7).Text, " ", "") = "内訳書" Then
                    j = j + 3
                End If
                ' Progress moves within this sheet's slice: row 50 of 200 in the slice 25 to 50
                ' gives Int(0.25 × 25) + 25 = 31.
                Call gclsXls.ProgressSub(sMsg1, sMsg2, Int(j / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart)

                'データクリア
                Call Array.Clear(sLineData, 0, sLineData.Length)

                'データ設定
                sLineData(18) = "0"
                sLineData(19) = "0"
                sLineData(27) = "0"
                sLineData(28) = "0"
                sLineData(29) = "0"
                sLineData(30) = "0"
                sLineData(31) = "0"
                sLineData(32) = "0"
                sLineData(33) = "0"
                sLineData(34) = 5

                '工事種別
                If InStr(ws.Cells(j, 1).Text, "号") > 0 Then
                    ' The title is the text from two characters after "号"; for "第1号 舗装工" that is
                    ' "舗装工", and the space after "号" is skipped.
                    sLineData(24) = Trim(Mid(ws.Cells(j, 1).Text, InStr(ws.Cells(j, 1).Text, "号") + 2))
                End If

                sLineData(25) = Trim(ws.Cells(j + 2, 2).Text)

                ' The header line is saved as one lump-sum unit, quantity 1, with kind 5.
                sLineData(26) = "式"

                sLineData(27) = "1"

                If InStr(ws.Cells(j, 1).Text, "号") > 0 Then
                    ' The text before "号", for example "第1", gives the breakdown number in slot
                    ' 33.
                    sLineData(33) = GetNumInText(Left(ws.Cells(j, 1).Text, InStr(ws.Cells(j, 1).Text, "号") - 1))
                End If

                If sGyoNoTmp = sLineData(33) Then
                    lReportNo = lReportNo + 1
                Else
                    lReportNo = lReportNo + 1
                    i = i + 1
                    lLineNo = 1
                    Call SaveDBLineData(genumReport.eMeisai, i, 0, lReportNo, sLineData)
                    sGyoNoTmp = sLineData(33)
                End If
                ' After a heading the same pass goes on to read the first item four rows further
                ' down.
                j = j + 4
            End If
            'データクリア
            Call Array.Clear(sLineData, 0, sLineData.Length)

            '初期設定(桁数・種類)
            sLineData(18) = "0"
            sLineData(19) = "0"
            sLineData(27) = "0"
            sLineData(28) = "0"
            sLineData(29) = "0"
            sLineData(30) = "0"
            sLineData(31) = "0"
            sLineData(32) = "0"
            sLineData(33) = "0"
            sLineData(34) = "0"

            '名称
            sLineData(24) = Trim(ws.Cells(j + 3, 1).Text)
            sLineData(25) = Trim(ws.Cells(j + 3, 2).Text)
            sLineData(26) = Trim(ws.Cells(j + 3, 4).Text)
            ' Column 3 holds the quantity here, not column 5 as on the cost statement.
            sLineData(27) = ThatsNullNum(ws.Cells(j + 3, 3).Text, 0)

            '行数定義
            sGyoNo = Replace(ws.Cells(j + 3, 7).Text, " ", "")

            If sGyoNo Like "第*号内訳書" Then

                sGyoNo = GetNumInText(sGyoNo)

                sLineData(33) = sGyoNo
                sLineData(34) = 5

                '単価表
            ElseIf sGyoNo Like "第*号単価表" Then

                sGyoNo = Replace(sGyoNo, "-", "")
                sGyoNo = GetNumInText(sGyoNo)

                sLineData(33) = sGyoNo
                sLineData(34) = 6

                '夜間対応
                If Trim(ws.Cells(j + 2, 3).Text) = "(夜間)" Then
                    If InStr(sLineData(25), "夜間") = 0 Then
                        sLineData(25) = sLineData(25) & " (夜間)"
                    End If
                End If

                '共通の場合
            ElseIf sGyoNo Like "共通第*号" Then
                sGyoNo = Replace(sGyoNo, "-", "")
                sGyoNo = Replace(sGyoNo, "共通第", "1")
                sGyoNo = GetNumInText(sGyoNo)
                If Trim(ws.Cells(j + 2, 3).Text) = "(夜間)" Then
                    sLineData(25) = sLineData(25) & " (夜間)"
                    sGyoNo = sGyoNo & "1"
                End If
                sLineData(33) = sGyoNo
                sLineData(34) = 7
                sLineData(35) = Trim(ws.Cells(j + 3, 7).Text)
            End If

            If sLineData(35) = "" Then
                sLineData(35) = Trim(ws.Cells(j + 2, 7).Text)
            End If

            'データ保存
            Select Case sLineData(24)
                Case "", "計"
                Case Else
                    Call SaveDBLineData(genumReport.eMeisai, i, lLineNo, lReportNo, sLineData)
            End Select

            lLineNo = lLineNo + 1
            j = j + 4
        Loop

        ws = Nothing
        xlsSheet = Nothing

        XlsToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Function XlsToMdbDaika(ByRef xlsBook As Object, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim lRowCount As Integer
        Dim sGyoNoTmp As String
        Dim sGyoNo As String
        Dim sMeisaiFlg As Boolean
        Dim lReportNo As Integer
        Dim lLineNo As Integer
        Dim sLineData(40) As String
        Dim xlsSheet As Object

        Dim ws As Object

        '進捗状況表示
        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Worksheets(sSheetName)
        ws = xlsSheet
        lRowCount = ws.UsedRange.Rows.Count

        lReportNo = 1
        lLineNo = 1
        j = 4
        sGyoNoTmp = ""

        '現在登録されている単価表の数を取得
        i = gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eDaika1)
        If i = -1 Then i = 0
        sMeisaiFlg = True

        Do While j < lRowCount
            '計 又は、諸雑費が出現したら
            If Replace(ws.Cells(j + 3, 1).Text, " ", "") = "計" Or Replace(ws.Cells(j + 3, 1).Text, " ", "") = "諸雑費" Then
                '次の単価表が出現するまでスキップ
                For j = j + 4 To lRowCount - 1
                    If Replace(ws.Cells(j, 7).Text, " ", "") = "単価表" Then
                        Exit For
                    End If
                Next j
                If j >= lRowCount Then
                    Exit Do
                End If
            End If
            If Replace(ws.Cells(j, 7).Text, " ", "") = "単価表" Or Replace(ws.Cells(j + 3, 7).Text, " ", "") = "単価表" Then
                If Replace(ws.Cells(j + 3, 7).Text, " ", "") = "単価表" Then
                    j = j + 3
                End If
                Call gclsXls.ProgressSub(sMsg1, sMsg2, Int(j / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart)

                'データクリア
                Call Array.Clear(sLineData, 0, sLineData.Length)

                'データ設定
                sLineData(18) = "0"
                sLineData(19) = "0"
                sLineData(27) = "0"
                sLineData(28) = "0"
                sLineData(29) = "0"
                sLineData(30) = "0"
                sLineData(31) = "0"
                sLineData(32) = "0"
                sLineData(33) = "0"
                sLineData(34) = 6

                If InStr(ws.Cells(j, 1).Text, "号") > 0 Then
                    sLineData(24) = Trim(Mid(ws.Cells(j, 1).Text, InStr(ws.Cells(j, 1).Text, "号") + 2))
                End If

                sLineData(25) = Trim(ws.Cells(j + 2, 2).Text)
                ' The unit comes from row j + 1, column 7 with "当り" removed, so "10m当り" becomes
                ' "10m"; the quantity comes from column 6 of that row.
                sLineData(26) = Trim(Replace(ws.Cells(j + 1, 7).Text, "当り", ""))
                sLineData(27) = ThatsNullNum(ws.Cells(j + 1, 6).Text, 0)

                If InStr(ws.Cells(j, 1).Text, "号") > 0 Then
                    sLineData(33) = GetNumInText(Left(ws.Cells(j, 1).Text, InStr(ws.Cells(j, 1).Text, "号") - 1))
                End If

                If sGyoNoTmp = sLineData(33) Then
                    lReportNo = lReportNo + 1
                Else
                    lReportNo = lReportNo + 1
                    i = i + 1
                    lLineNo = 1
                    Call SaveDBLineData(genumReport.eDaika1, i, 0, lReportNo, sLineData)
                    sGyoNoTmp = sLineData(33)
                End If
                j = j + 4
            End If
            'データクリア
            Call Array.Clear(sLineData, 0, sLineData.Length)

            '初期設定(桁数・種類)
            sLineData(18) = "0"
            sLineData(19) = "0"
            sLineData(27) = "0"
            sLineData(28) = "0"
            sLineData(29) = "0"
            sLineData(30) = "0"
            sLineData(31) = "0"
            sLineData(32) = "0"
            sLineData(33) = "0"
            sLineData(34) = "0"

            sLineData(24) = Trim(ws.Cells(j + 3, 1).Text)
            sLineData(25) = Trim(ws.Cells(j + 3, 2).Text)
            sLineData(26) = Trim(ws.Cells(j + 3, 4).Text)
            sLineData(27) = ThatsNullNum(ws.Cells(j + 3, 3).Text, 0)

            sGyoNo = Trim(Replace(ws.Cells(j + 3, 7).Text, " ", ""))

            If sGyoNo Like "第*号内訳書" Then

                sGyoNo = GetNumInText(sGyoNo)

                sLineData(33) = sGyoNo
                sLineData(34) = 5

                '単価表
            ElseIf sGyoNo Like "第*号単価表" Then

                sGyoNo = Replace(sGyoNo, "-", "")
                sGyoNo = GetNumInText(sGyoNo)

                sLineData(33) = sGyoNo
                sLineData(34) = 6

                '夜間対応
                If Trim(ws.Cells(j + 2, 3).Text) = "(夜間)" Then
                    If InStr(sLineData(25), "夜間") = 0 Then
                        sLineData(25) = sLineData(25) & " (夜間)"
                    End If
                End If

                '共通の場合
            ElseIf sGyoNo Like "共通第*号" Then
                sGyoNo = Replace(sGyoNo, "-", "")
                sGyoNo = Replace(sGyoNo, "共通第", "1")
                sGyoNo = GetNumInText(sGyoNo)
                If Trim(ws.Cells(j + 2, 3).Text) = "(夜間)" Then
                    sLineData(25) = sLineData(25) & " (夜間)"
                    sGyoNo = sGyoNo & "1"
                End If
                sLineData(33) = sGyoNo
                sLineData(34) = 7
                sLineData(35) = Trim(ws.Cells(j + 3, 7).Text)
            End If

            If sLineData(35) = "" Then
                sLineData(35) = Trim(ws.Cells(j + 2, 7).Text)
            End If

            ' Spaces are removed before comparing, so "計" and "諸雑費" rows with spaces in them are
            ' also left out, but each still uses up a line number.
            If sLineData(24) <> "" And Replace(sLineData(24), " ", "") <> "計" And Replace(sLineData(24), " ", "") <> "諸雑費" Then
                Call SaveDBLineData(genumReport.eDaika1, i, lLineNo, lReportNo, sLineData)
            End If

            lLineNo = lLineNo + 1
            j = j + 4
        Loop

        ws = Nothing
        xlsSheet = Nothing

        XlsToMdbDaika = Err.Number

        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Sub Class_Initialize_Renamed()
        mlCalcSheetCount = 0
    End Sub
    Public Sub New()
        MyBase.New()
        ' Resets the sheet counter, so each new converter starts its progress slices from the
        ' first sheet.
        Class_Initialize_Renamed()
    End Sub
End Class

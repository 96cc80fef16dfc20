' Reads a design-sheet workbook into the PdfStreamHead work table in two passes over the same
' sheet. The first pass writes the breakdown pages (内訳書) as eUtiwake rows, and the second writes
' the unit price tables (代価表) as eDaika1 reports. Both passes walk the sheet in fixed 43-row pages
' and fill a 41-slot string array, ItemLine, from fixed cell positions. They pass it to
' SaveDBLineData with a report number, a line number and a page counter. Wherever a "第…号代価表"
' reference appears, in either pass, it is turned into the same numeric key in slot 33, and
' XlsToMdbInitType's marker row affects how the second pass numbers its reports.
Option Strict Off
Option Explicit On

Public Class SheetImporter

    ''' <summary>
    ''' Counts XlsToMdb calls on this instance; it only grows and is never reset in this class.
    ''' </summary>
    Private mlCalcSheetCount As Integer = 0 'XLS読込シート数(計算用)

    ''' <summary>
    ''' Replaces the caller's array with a one-element array holding an empty file name.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames As String())
        'XLSファイル名の取得(継承メソッド)
        On Error Resume Next

        ReDim sFileNames(0)

        'XLSファイル名を返す
        sFileNames(0) = ""

    End Sub

    ''' <summary>
    ''' Replaces the caller's array with a one-element array holding the single fixed sheet name
    ''' this importer handles.
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames As String())
        'XLSシート名の取得(継承メソッド)
        On Error Resume Next

        ReDim sSheetNames(0)

        'シート名を返す
        sSheetNames(0) = "金抜設計書"

    End Sub

    ''' <summary>
    ''' Writes fixed slots of a caller-sized 2-D array: row 0 gets the breakdown and price table
    ''' names in columns 4 and 6, and row 1 column 6 gets the numbered price table pattern. The
    ''' array must already reach index (1, 6); under On Error Resume Next an out-of-range write is
    ''' skipped without notice.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        'XLS文書名の取得(継承メソッド)
        On Error Resume Next

        '文書名を返す
        sDocumentNames(0, 4) = "内訳書"
        sDocumentNames(0, 6) = "代価表"

        'フォームの場合、XLSのシート数+1の文書を定義する
        sDocumentNames(1, 6) = "第,号代価表"

    End Sub

    ''' <summary>
    ''' Adds one marker row to PdfStreamHead with ReportNo, LineNo and PageNo all -1, the
    ''' "UserCodeFormat" key in Level3 and the same title pattern as GetDocumentNames. The return
    ''' value is never assigned, so the function returns 0.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        'XLS読込時の初期処理
        On Error Resume Next

        'データベースの必要な情報を更新
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        ' The -1 values keep this row apart from imported rows, which this class numbers 0 for the
        ' breakdown and upward from the current maximum for price tables.
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat") 'コード体系を変更する場合、識別用キーを保存
        gclsDbWork.AddData("hName", "第,号代価表")
        gclsDbWork.AddUpdate()

    End Function

    ''' <summary>
    ''' Imports one sheet, breakdown pass first and price table pass second, with both showing
    ''' progress over the same 0 to 100 range and step label. Only the second pass's error number is
    ''' returned, because the first result is overwritten; each pass shows and clears its own
    ''' errors.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As Object, ByVal sSheetName As String) As Integer
        'XLSを開いてMDBに書き込む
        On Error Resume Next

        Dim lReturn As Integer
        Dim lMsgStart As Integer
        Dim lMsgEnd As Integer

        lMsgStart = 0
        lMsgEnd = 100

        mlCalcSheetCount = mlCalcSheetCount + 1

        lReturn = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", lMsgStart, lMsgEnd)
        lReturn = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", lMsgStart, lMsgEnd)

        XlsToMdb = lReturn

        ' Shows and clears any error raised here outside the two passes.
        If Err.Number Then
            ShowError()
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Reads breakdown pages. Each 43-row page whose third row, column 2, holds a construction or
    ''' commission cost heading is split into nine 4-row blocks. Column 1 of a block's first row
    ''' gives its level: 1 to 4 are headings and 6 is an item. The pass stops for good at the first
    ''' direct-cost marker. lLine counts blocks, lCol counts pages, and every saved row goes to
    ''' report 0 of eUtiwake.
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByVal sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        'XLSを開いてMDBに書き込む
        On Error Resume Next

        Dim lLine As Integer
        Dim lRow As Integer
        Dim lCol As Integer
        Dim lSheetCnt As Integer
        Dim bRead As Boolean
        Dim sLine As String
        Dim sNowLine As String
        Dim xlsSheet As Object
        Dim ItemLine(40) As String
        Dim sTmp As String

        Dim SplitStr() As String
        Dim hSheet As Integer
        Dim bSheet As Integer
        Dim lHinbanCount As Integer

        Dim dblKosu As Decimal
        Dim dblSekisan As Decimal
        Dim enuReport As genumReport
        Dim lReportNo As Integer

        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Worksheets(sSheetName)
        With xlsSheet

            lSheetCnt = .UsedRange.Rows.Count

            '変数のリセット
            lCol = 1 'チェック用(列固定)
            lLine = 1
            lRow = 1
            sNowLine = ""

            '積算数量・金額処理
            dblKosu = 1
            bRead = False

            ' Pages start at rows 1, 44, 87 and so on, and a page's heading sits at lRow + 2.
            For lRow = 1 To lSheetCnt Step 43

                '空白判定処理
                If .Cells(lRow + 2, 2).Text = "＊＊本工事費＊＊" Or .Cells(lRow + 2, 2).Text = "＊＊委託費＊＊" Then

                    ' Blocks start at lRow + 6, 10, ..., 38, giving nine blocks of four rows.
                    For lHinbanCount = lRow + 6 To lRow + 38 Step 4

                        ' Slot 26, the unit, is reset to empty for each block, and whether a case
                        ' below fills it decides whether the block is saved.
                        Array.Clear(ItemLine, 0, ItemLine.Length)

                        ItemLine(18) = "0"
                        ItemLine(19) = "0"

                        '追加
                        ItemLine(26) = ""
                        ItemLine(27) = "0"
                        ItemLine(28) = "0"
                        ItemLine(29) = "0"
                        ItemLine(30) = "0"
                        ItemLine(31) = "0"
                        ItemLine(32) = "0"
                        ItemLine(33) = "0"
                        ItemLine(34) = "0"

                        sLine = .Cells(lHinbanCount, 1).Text
                        Select Case sLine

                            '直接工事費、直接委託費で終わり
                            Case "＊直接工事費＊", "＊直接委託費＊"
                                ' Setting bRead ends the outer page loop too, so nothing after the
                                ' direct-cost marker is read, including later pages.
                                bRead = True
                                Exit For
                            Case Else

                                '積上数量用処理
                                If IsNumeric(sLine) Then
                                    ' Levels 0, 5 and any value not listed set no unit, so those
                                    ' blocks are not saved.
                                    Select Case ThatsNullNum(sLine, 0)
                                        Case 0
                                            '項名用

                                        Case 1
                                            '名称
                                            ItemLine(20) = Trim(Trim(.Cells(lHinbanCount, 2).Text & " " & .Cells(lHinbanCount + 1, 7).Text) & " " & .Cells(lHinbanCount + 2, 7).Text)
                                            ' Levels 1 to 4 store the heading text, taken from
                                            ' columns 2 to 5 by level plus column 7 of the next
                                            ' two rows, in slots 20 to 23. Each is saved as one
                                            ' lot ("式", quantity 1).
                                            ItemLine(26) = "式"
                                            ItemLine(27) = 1
                                        Case 2
                                            ItemLine(21) = Trim(Trim(.Cells(lHinbanCount, 3).Text & " " & .Cells(lHinbanCount + 1, 7).Text) & " " & .Cells(lHinbanCount + 2, 7).Text)
                                            ItemLine(26) = "式"
                                            ItemLine(27) = 1
                                        Case 3
                                            ItemLine(22) = Trim(Trim(.Cells(lHinbanCount, 4).Text & " " & .Cells(lHinbanCount + 1, 7).Text) & " " & .Cells(lHinbanCount + 2, 7).Text)
                                            ItemLine(26) = "式"
                                            ItemLine(27) = 1

                                        Case 4
                                            ItemLine(23) = Trim(Trim(.Cells(lHinbanCount, 5).Text & " " & .Cells(lHinbanCount + 1, 7).Text) & " " & .Cells(lHinbanCount + 2, 7).Text)
                                            ItemLine(26) = "式"
                                            ItemLine(27) = 1

                                            ' The multiplier is the amount in column 23 of the
                                            ' block's fourth row divided by the bracketed figure
                                            ' in column 57 of its third row. A figure of 0 or 1
                                            ' leaves the amount unchanged; for example, 200 and
                                            ' "(50)" give 4.
                                            dblKosu = ThatsNullNum(Trim(.Cells(lHinbanCount + 3, 23).Text), 0)
                                            dblSekisan = ThatsNullNum(Replace(Replace(Trim(.Cells(lHinbanCount + 2, 57).Text), "(", ""), ")", ""), 0)
                                            If dblSekisan = 0 Or dblSekisan = 1 Then
                                            Else
                                                dblKosu = dblKosu / dblSekisan
                                            End If

                                        Case 6
                                            '項 目
                                            ItemLine(24) = .Cells(lHinbanCount, 7).Text
                                            ItemLine(25) = .Cells(lHinbanCount + 1, 7).Text & vbCrLf & .Cells(lHinbanCount + 2, 7).Text
                                            '単位
                                            ItemLine(26) = .Cells(lHinbanCount + 3, 29).Text
                                            '単価
                                            dblSekisan = ThatsNullNum(Trim(.Cells(lHinbanCount + 3, 23).Text), 0)
                                            ' An item's quantity is the amount in column 23 times
                                            ' the multiplier, rounded to 4 decimals; for example,
                                            ' 2.5 with a multiplier of 4 gives 10.
                                            If dblKosu = 1 Then
                                                ItemLine(27) = dblSekisan
                                            Else
                                                ItemLine(27) = Math.Round(dblSekisan * dblKosu, 4)
                                            End If
                                            '数量
                                            sTmp = .Cells(lHinbanCount + 3, 52).Text
                                            ' A "代価表" reference in column 52 becomes a key in slot
                                            ' 33, with slot 34 set to 6; the text between the
                                            ' first character and "号" is split on "-".
                                            If InStr(sTmp, "代価表") Then
                                                sTmp = Mid(sTmp, 2, InStr(sTmp, "号") - 2)
                                                SplitStr = Split(sTmp, "-")
                                                hSheet = 0
                                                ' Each segment is weighted by 1000 raised to its
                                                ' distance from the last segment. A non-numeric
                                                ' segment counts as the code of its first letter
                                                ' minus 65 plus 100. So "第3-2号代価表" gives 3×1000 + 2
                                                ' = 3002, and "第A-1号代価表" gives 100×1000 + 1 =
                                                ' 100001.
                                                For bSheet = UBound(SplitStr) To 0 Step -1
                                                    If IsNumeric(SplitStr(bSheet)) Then
                                                        hSheet = hSheet + (ThatsNullNum(SplitStr(bSheet), 0) * 1000 ^ Math.Abs(bSheet - UBound(SplitStr)))
                                                    Else
                                                        hSheet = hSheet + ((Asc(UCase(SplitStr(bSheet))) - 65 + 100) * 1000 ^ Math.Abs(bSheet - UBound(SplitStr)))
                                                    End If
                                                Next
                                                ItemLine(33) = hSheet
                                                ItemLine(34) = 6
                                            End If
                                    End Select
                                    ' Only blocks that got a unit are saved. Blocks whose column 1
                                    ' is not numeric, and item rows with an empty unit cell, are
                                    ' skipped.
                                    If Len(ItemLine(26)) > 0 Then
                                        enuReport = genumReport.eUtiwake
                                        lReportNo = 0
                                        SaveDBLineData(enuReport, lReportNo, lLine, lCol, ItemLine)
                                    End If
                                End If

                        End Select

                        ' lLine advances once per block whether or not the block was saved, so the
                        ' line number reflects the block position across pages.
                        lLine = lLine + 1 '中項目
                    Next
                End If

                '単位当り項目判定
                If bRead Then Exit For

                'ステップ用カウントアップ
                lCol = lCol + 1
                'プログレス処理
                gclsXls.ProgressSub(sMsg1, sMsg2, Int(lRow / lSheetCnt * (lMsgEnd - lMsgStart)) + lMsgStart)

            Next lRow

        End With

        xlsSheet = Nothing
        ' The result is the last error number left under On Error Resume Next, or 0 if none was
        ' raised.
        XlsToMdbUtiwake = Err.Number

        If Err.Number Then
            ShowError()
            Err.Clear()
        End If

    End Function

    Private Function XlsToMdbDaika(ByRef xlsBook As Object, ByVal sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        'XLSを開いてMDBに書き込む
        On Error Resume Next

        Dim lLine As Integer
        Dim lRow As Integer
        Dim lCol As Integer
        Dim lSheetCnt As Integer
        Dim bRead As Boolean
        Dim xlsSheet As Object
        Dim ItemLine(40) As String
        Dim sKasanMeisyo As String
        Dim sTmp As String

        Dim SplitStr() As String
        Dim hSheet As Integer
        Dim bSheet As Integer
        Dim lHinbanCount As Integer

        Dim dblKosu As Decimal
        Dim dblSekisan As Decimal
        Dim enuReport As genumReport
        Dim lReportNo As Integer
        Dim sKname As String
        Dim sTitle As String

        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Worksheets(sSheetName)


        With xlsSheet

            lSheetCnt = .UsedRange.Rows.Count

            '変数のリセット
            lCol = 1 'チェック用(列固定)
            lLine = 1
            lRow = 1
            ' Holds the previous table's key as text. It starts empty and a computed key is never
            ' empty, so the first table always opens a new report.
            sKasanMeisyo = ""

            '積算数量・金額処理

            '最大のレポート番号を取得
            lReportNo = gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eDaika1)
            If lReportNo = -1 Then lReportNo = 0

            bRead = False

            For lRow = 1 To lSheetCnt Step 43

                '単位の項目として「数量」が記載されている帳票を対象とする

                '空白判定処理
                If InStr(.Cells(lRow + 2, 3).Text, "代価表") Then

                    ' Header row defaults; slot 34 is 6, the same value the breakdown pass gives
                    ' rows that reference a table.
                    Array.Clear(ItemLine, 0, ItemLine.Length)

                    ItemLine(18) = "0"
                    ItemLine(19) = "0"

                    '追加
                    ItemLine(27) = "0"
                    ItemLine(28) = "0"
                    ItemLine(29) = "0"
                    ItemLine(30) = "0"
                    ItemLine(31) = "0"
                    ItemLine(32) = "0"
                    ItemLine(33) = "0"
                    ItemLine(34) = 6

                    '品名
                    ItemLine(24) = .Cells(lRow + 1, 16).Text
                    '規格
                    ItemLine(25) = .Cells(lRow + 1, 34).Text & vbCrLf & .Cells(lRow + 2, 34).Text

                    dblKosu = 0.0#
                    dblSekisan = 0.0#
                    sKname = ""
                    sTitle = ""

                    ' This first scan over blocks at lRow + 6, 9, ..., 39 finds the header's
                    ' quantity and unit. The scan stops at the per-unit line, so a total after it
                    ' is not seen.
                    For lHinbanCount = lRow + 6 To lRow + 39 Step 3
                        '数量'単位

                        If .Cells(lHinbanCount + 1, 2).Text = "＊＊＊合計＊＊＊" Then
                            dblSekisan = ThatsNullNum(.Cells(lHinbanCount + 1, 20).Text, 0)
                            sKname = .Cells(lHinbanCount + 1, 26).Text
                        ElseIf .Cells(lHinbanCount + 1, 2).Text = "＊＊単位当り＊＊" Then
                            dblKosu = ThatsNullNum(.Cells(lHinbanCount + 1, 20).Text, 0)
                            sTitle = .Cells(lHinbanCount + 1, 26).Text
                            '単位
                            Exit For
                        End If
                    Next
                    ' A nonzero total wins over the per-unit figure, which wins over the one-lot
                    ' default. For example, a total of 12 m and a per-unit of 1 m give 12 m; with
                    ' neither, the table is "式" with quantity 1.
                    If dblSekisan <> 0 Then
                        ItemLine(26) = sKname
                        ItemLine(27) = dblSekisan
                    ElseIf dblKosu <> 0 Then
                        ItemLine(26) = sTitle
                        ItemLine(27) = dblKosu
                    Else
                        ItemLine(26) = "式"
                        ItemLine(27) = "1"
                    End If

                    '数量
                    sTmp = Trim(.Cells(lRow + 2, 3).Text)
                    ' The key is built the same way as in the breakdown pass, so a title
                    ' "第3-2号代価表" keys as 3002.
                    sTmp = Mid(sTmp, 2, InStr(sTmp, "号") - 2)


                    SplitStr = Split(sTmp, "-")

                    hSheet = 0
                    For bSheet = UBound(SplitStr) To 0 Step -1
                        If IsNumeric(SplitStr(bSheet)) Then
                            hSheet = hSheet + (ThatsNullNum(SplitStr(bSheet), 0) * 1000 ^ Math.Abs(bSheet - UBound(SplitStr)))
                        Else
                            hSheet = hSheet + ((Asc(UCase(SplitStr(bSheet))) - 65 + 100) * 1000 ^ Math.Abs(bSheet - UBound(SplitStr)))
                        End If
                    Next

                    ItemLine(33) = hSheet

                    If sKasanMeisyo = ItemLine(33) Then
                        lCol = lCol + 1
                    Else
                        lCol = lCol + 1
                        lReportNo = lReportNo + 1
                        lLine = 1
                        enuReport = genumReport.eDaika1
                        SaveDBLineData(enuReport, lReportNo, 0, lCol, ItemLine)
                        sKasanMeisyo = ItemLine(33)
                    End If

                    '代価表項目用
                    For lHinbanCount = lRow + 6 To lRow + 39 Step 3

                        Select Case .Cells(lHinbanCount + 1, 2).Text
                            Case "＊＊＊合計＊＊＊"
                                Exit For
                            Case "＊＊単位当り＊＊"
                                Exit For
                            Case Else
                                Array.Clear(ItemLine, 0, ItemLine.Length)

                                ItemLine(18) = "0"
                                ItemLine(19) = "0"

                                '追加
                                ItemLine(27) = "0"
                                ItemLine(28) = "0"
                                ItemLine(29) = "0"
                                ItemLine(30) = "0"
                                ItemLine(31) = "0"
                                ItemLine(32) = "0"
                                ItemLine(33) = "0"
                                ItemLine(34) = "0"

                                '品名
                                ItemLine(24) = .Cells(lHinbanCount, 2).Text
                                '規格
                                ItemLine(25) = .Cells(lHinbanCount + 1, 3).Text & vbCrLf & .Cells(lHinbanCount + 2, 3).Text
                                '単位
                                ItemLine(26) = Trim(.Cells(lHinbanCount + 1, 26).Text)
                                '数量
                                ItemLine(27) = ThatsNullNum(.Cells(lHinbanCount + 1, 20).Text, 0)

                                sTmp = .Cells(lHinbanCount, 51).Text
                                ' A nested table reference in column 51 gets the same key and slot
                                ' 34 is set to 6; otherwise both slots stay "0".
                                If InStr(sTmp, "代価表") Then
                                    sTmp = Mid(sTmp, 2, InStr(sTmp, "号") - 2)
                                    SplitStr = Split(sTmp, "-")
                                    hSheet = 0
                                    For bSheet = UBound(SplitStr) To 0 Step -1
                                        If IsNumeric(SplitStr(bSheet)) Then
                                            hSheet = hSheet + (ThatsNullNum(SplitStr(bSheet), 0) * 1000 ^ Math.Abs(bSheet - UBound(SplitStr)))
                                        Else
                                            hSheet = hSheet + ((Asc(UCase(SplitStr(bSheet))) - 65 + 100) * 1000 ^ Math.Abs(bSheet - UBound(SplitStr)))
                                        End If
                                    Next
                                    ItemLine(33) = hSheet
                                    ItemLine(34) = 6
                                End If

                                ItemLine(35) = .Cells(lHinbanCount + 2, 45).Text

                                ' Blocks without a name are not saved, but lLine still advances,
                                ' so later rows keep their block positions.
                                If ItemLine(24) <> "" Then
                                    enuReport = genumReport.eDaika1
                                    SaveDBLineData(enuReport, lReportNo, lLine, lCol, ItemLine)
                                End If
                                lLine = lLine + 1 '中項目

                        End Select
                    Next lHinbanCount
                End If


                'プログレス処理
                gclsXls.ProgressSub(sMsg1, sMsg2, Int(lRow / lSheetCnt * (lMsgEnd - lMsgStart)) + lMsgStart)
            Next lRow

        End With

        xlsSheet = Nothing
        ' As in the breakdown pass, the result is the last error number, or 0 when none occurred.
        XlsToMdbDaika = Err.Number

        If Err.Number Then
            ShowError()
            Err.Clear()
        End If

    End Function


End Class

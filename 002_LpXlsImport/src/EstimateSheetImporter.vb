' Reads an estimate workbook through late-bound Excel objects and turns each cost-summary sheet
' ("費目"), breakdown sheet (内訳書) and unit-price sheet (代価表) into line records passed to
' SaveDBLineData. XlsToMdb is called once per sheet; it picks the importer from the sheet name or
' title cell and derives that sheet's progress band from mlCalcSheetCount, so sheets must be fed
' in order to one instance. Each importer rebuilds a 41-slot string array per sheet row and saves
' it with a report id, document number, line number and page number. Document numbers continue
' from the highest ReportNo already in PdfStreamHead, and 代価表 numbers such as "1-A-3" are packed
' base-1000 by GetDaikaNum or its inline copies. Option Strict Off permits the late binding and
' the implicit number-to-string assignments, and errors are swallowed by On Error Resume Next and
' reported through ShowError.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class EstimateSheetImporter

    ''' <summary>
    ''' Counts the sheets already passed to XlsToMdb; it is reset to 0 only by the constructor and
    ''' sets where each sheet's progress band starts.
    ''' </summary>
    Private mlCalcSheetCount As Integer
	'         0         1         2         3         4         5         6         7
	'         01234567890123456789012345678901234567890123456789012345678901234567890123456789
	
	'**********************************************************************************
	'  関数名   :GetFileNames
	'  機能説明 :
	'  引数説明 :
	'	  名前        型  I/O  内容
	'     sFileNames  s   O    ファイル名称(拡張子除く)
	'  戻り値   :
	'  挙動説明 :
	'**********************************************************************************
	Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ' Resizes the caller's array to one element, so the caller always sees exactly one file
        ' name.
        ReDim sFileNames(0)
        sFileNames(0) = ""          '単数の場合
    End Sub

    '**********************************************************************************
    '  関数名   :GetSheetNames
    '  機能説明 :
    '  引数説明 :
    '	  名前        型  I/O  内容
    '     sSheetNames s   O    シート名
    '  戻り値   :
    '  挙動説明 :
    '**********************************************************************************
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ' Hands back a one-element array holding "*".
        ReDim sSheetNames(0)
        sSheetNames(0) = "*"
    End Sub

    '**********************************************************************************
    '  関数名   :GetDocumentNames
    '  機能説明 :
    '  引数説明 :
    '	  名前           型  I/O  内容
    '     sDocumentNames s   O    文書名
    '  戻り値   :
    '  挙動説明 :
    '**********************************************************************************
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        ' The caller must size the array to at least (1, 7). Columns 6 and 7 match the kind codes
        ' 6 and 7 that the importers write into slot 34, and row 1 holds the same formats
        ' XlsToMdbInitType stores.
        sDocumentNames(0, 4) = "経費計算書"
        sDocumentNames(0, 6) = "内訳書"
        sDocumentNames(1, 6) = "第,号内訳書"

        sDocumentNames(0, 7) = "代価表"
        sDocumentNames(1, 7) = "第,号代価表"
    End Sub

    '**********************************************************************************
    '  関数名   :XlsToMdbInitType
    '  機能説明 :内訳書・代価表の番号書式をＭＤＢに登録する
    '  引数説明 :
    '  挙動説明 :
    '**********************************************************************************
    Public Function XlsToMdbInitType() As Integer
        ' Writes one format row per report through the AddNew, AddData, AddUpdate sequence;
        ' ReportNo, LineNo and PageNo are -1 so these rows stay apart from real document lines.
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号内訳書")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号代価表")
        gclsDbWork.AddUpdate()
    End Function

    '**********************************************************************************
    '  関数名   :XlsToMdb
    '  機能説明 :Xlsの内容をMdbに格納する
    '  引数説明 :
    '	  名前        型  I/O  内容
    '     xlsBook     v   I    xls操作オブジェクト
    '     sSheetName  s   O    シート名
    '  戻り値   :
    '  挙動説明 :Xlsの内容のケース構文書き
    '**********************************************************************************
    Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer
        On Error Resume Next
        Dim i As Integer, j As Integer, lStart As Integer

        '読めない文字を置換
        ReplaceNotReadUnicode(xlsBook.Worksheets(sSheetName), 13221, "m3")

        '読めない文字を置換
        ReplaceNotReadUnicode(xlsBook.Worksheets(sSheetName), 8467, "L")

        '現在のシートの進行率算出(現在処理シートカウント / 全体シート数)
        lStart = VB.Int(100 / xlsBook.Worksheets.Count) * mlCalcSheetCount
        ' With 3 sheets, Int(100 / 3) is 33, so the bands are 0–33 and 33–66. The last band is
        ' forced to end at 100 because 33 * 3 would stop at 99.
        If mlCalcSheetCount + 1 = xlsBook.Worksheets.Count Then
            i = 100
        Else
            i = VB.Int(100 / xlsBook.Worksheets.Count) * (mlCalcSheetCount + 1)
        End If

        ' Advanced before dispatch, so a sheet that matches no importer still uses up its share of
        ' the progress bar.
        mlCalcSheetCount = mlCalcSheetCount + 1

        ' The cost summary is picked by sheet name, but the other two kinds are picked by the
        ' title in column 10 with spaces removed, so "内 訳 書" also matches.
        If sSheetName = "費目" Then
            j = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", lStart, i)
        Else

            If VB.Replace(xlsBook.Worksheets(sSheetName).Cells(2, 10).Text, " ", "") = "内訳書" Then
                j = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", lStart, i)
            ElseIf VB.Replace(xlsBook.Worksheets(sSheetName).Cells(2, 10).Text, " ", "") = "代価表" Then
                j = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", lStart, i)
            ElseIf VB.Replace(xlsBook.Worksheets(sSheetName).Cells(3, 10).Text, " ", "") = "代価表" Then
                ' Some 代価表 sheets carry their title one row lower, in row 3.
                j = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", lStart, i)
            End If

        End If

        ' Runs after every sheet, including one that matched no importer.
        SetMdbStreamHeadUpperStand(genumReport.eDaika1)
        SetMdbStreamHeadUpperStand(genumReport.eDaika2)

        ' j stays 0 when no importer ran; otherwise it is the error number the importer returned.
        XlsToMdb = j

        'ｴﾗｰの表示
        If VB.Err.Number <> 0 Then ShowError()

        If VB.Err.Number <> 0 Then VB.Err.Clear()
    End Function

    '**********************************************************************************
    '  関数名   :XlsToMdbKeihi
    '  機能説明 :Xlsの内容をMdbに格納する
    '  引数説明 :
    '	  名前        型  I/O  内容
    '     xlsBook     v   I    xls操作オブジェクト
    '     iMsgStart   i   I    メッセージ開始%（ｶｳﾝﾀ書きには通常0）
    '     iMsgEnd     i   I    メッセージ終了%（100%はなし）
    '  戻り値   :
    '  挙動説明 :Xlsの内容のケース構文書き
    '**********************************************************************************
    Private Function XlsToMdbKeihi(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim i As Integer, j As Integer
        Dim l As Integer, lNow As Integer
        Dim sWork As String
        Dim vwork As Object

        ' Data starts at row 3, and every 32 rows a 4-row page header is skipped.
        Const GYOU_FIRST As Short = 3
        Const LOOP_LIMIT As Short = 32
        Const LOOP_ADDROW As Short = 4
        Dim saData(40) As String

        'メッセージ
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        ' The sheet named "費目" is always read here, whatever name XlsToMdb was given.
        vwork = xlsBook.Worksheets("費目")
        With vwork
            l = .UsedRange.Rows.Count

            j = 1 'ＤＢ書込行インデックス
            lNow = 1 '読込行インデックス
            i = GYOU_FIRST

            ' Items take two rows each, so the loop stops before the last two used rows.
            Do While i < l - 2
                ' The summary ends at the first item whose column 2 text across both rows contains
                ' "共通仮設費"; that item and all later ones are not read.
                If VB.InStr(VB.Replace(.Cells(i, 2).Text & .Cells(i + 1, 2).Text, " ", ""), "共通仮設費") > 0 Then Exit Do

                ' Cleared for every item so nothing carries over; the numeric slots start as "0"
                ' rather than empty.
                Array.Clear(saData, 0, saData.Length)
                saData(18) = "0"
                saData(19) = "0"
                saData(27) = "0"
                saData(28) = "0"
                saData(29) = "0"
                saData(30) = "0"
                saData(31) = "0"
                saData(32) = "0"
                saData(33) = "0"
                saData(34) = "0"

                ' A column 1 title takes precedence; a column 2 mid-title is read only when column
                ' 1 is blank on both rows.
                If .Cells(i, 1).Text & .Cells(i + 1, 1).Text <> "" Then
                    ' タイトルあり
                    saData(21) = VB.Trim(.Cells(i, 1).Text & " " & .Cells(i + 1, 1).Text)
                Else
                    If .Cells(i, 2).Text & .Cells(i + 1, 2).Text <> "" Then
                        ' 中タイトルあり
                        saData(24) = VB.Trim(.Cells(i, 2).Text & " " & .Cells(i + 1, 2).Text)
                    End If
                End If
                ' The overall "本工事費" title is dropped, and "直接工事費" is stored without the spaces it
                ' may have on the sheet.
                If VB.Replace(saData(21), " ", "") = "本工事費" Then
                    saData(21) = ""
                End If
                If VB.Replace(saData(24), " ", "") = "直接工事費" Then
                    saData(24) = "直接工事費"
                End If
                saData(25) = VB.Trim(.Cells(i, 3).Text & " " & .Cells(i + 1, 3).Text)
                saData(26) = VB.Trim(.Cells(i + 1, 4).Text)
                saData(27) = ThatsNullNum(.Cells(i + 1, 6).Text, 0)
                ' Column 13 on the second row may refer to another document, and slot 34 then
                ' records its kind: 6 for 内訳書, 7 for 代価表.
                sWork = VB.Replace(VB.Trim(.Cells(i + 1, 13).Text), " ", "")
                If sWork Like "第*号内訳書参照" Then
                    sWork = GetNumInText(sWork)
                    saData(33) = sWork
                    saData(34) = CStr(6)
                ElseIf sWork Like "第*号代価表参照" Then
                    ' For "第1-A-3号代価表参照", "号" is at position 7, so Mid from position 2 with length
                    ' 5 gives "1-A-3", which GetDaikaNum turns into 1100003.
                    saData(33) = GetDaikaNum(VB.Mid(sWork, 2, InStr(sWork, "号") - 2))
                    saData(34) = CStr(7)
                End If
                saData(35) = ""
                ' Only rows with a mid-title are saved, all under document number 1, with j as the
                ' page.
                If saData(24) <> "" Then SaveDBLineData(genumReport.eUtiwake, 1, lNow, j, saData)

                ' Counted for every item, saved or not, so line numbers follow the item's position
                ' on the sheet.
                lNow = lNow + 1

                i = i + 2

                ' Starting at row 3, rows 3–32 give 15 items; i then reaches 33, (33 - 1) Mod 32
                ' is 0, so the page number goes up and reading resumes at row 37.
                If (i - 1) Mod LOOP_LIMIT = 0 Then
                    j = j + 1
                    i = i + LOOP_ADDROW
                End If
            Loop
        End With
        vwork = Nothing


        XlsToMdbKeihi = VB.Err.Number


        'ｴﾗｰの表示
        If VB.Err.Number <> 0 Then ShowError()


        '.........................クリア
        If VB.Err.Number <> 0 Then VB.Err.Clear()
    End Function

    '**********************************************************************************
    '  関数名   :XlsToMdbUtiwake
    '  機能説明 :Xlsの内容をMdbに格納する
    '  引数説明 :
    '	  名前        型  I/O  内容
    '     xlsBook     v   I    xls操作オブジェクト
    '     sSheetName  s   O    シート名
    '     iMsgStart   i   I    メッセージ開始%（ｶｳﾝﾀ書きには通常0）
    '     iMsgEnd     i   I    メッセージ終了%（100%はなし）
    '  戻り値   :
    '  挙動説明 :Xlsの内容のケース構文書き
    '**********************************************************************************
    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim i As Integer, j As Integer, k As String
        Dim l As Integer, lNow As Integer, lKeihiCode As Integer
        Dim p As Integer, xIdx As Integer
        Dim sWork As String
        Dim vwork As Object
        Dim work() As String

        Const GYOU_FIRST As Short = 1
        Dim saData(40) As String
        Dim sRhF As String = ""

        'メッセージ
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        vwork = xlsBook.Worksheets(sSheetName)
        With vwork
            l = .UsedRange.Rows.Count

            j = 1
            lNow = 1
            i = GYOU_FIRST '読込行インデックス
            k = ""

            ' Numbering continues from documents already stored by earlier sheets. A maximum of
            ' -1, the ReportNo used by the format rows XlsToMdbInitType writes, is treated as
            ' zero, so numbering starts at 1.
            lKeihiCode = Convert.ToInt32(gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & 6))
            If lKeihiCode = -1 Then lKeihiCode = 0

            ' i walks two-row items, and each 内訳書 page header found on the way starts or continues
            ' a document.
            Do While i < l
                If VB.Replace(.Cells(i, 10).Text, " ", "") = "内訳書" _
                    Or VB.Replace(.Cells(i + 1, 10).Text, " ", "") = "内訳書" _
                    Then
                    ' Moves i onto the row that holds the title, so the offsets below are counted
                    ' from it.
                    If VB.Replace(.Cells(i + 1, 10).Text, " ", "") = "内訳書" Then
                        i = i + 1
                    End If
                    ' Example: with band 25 to 50, l = 200 and i = 100, Int(0.5 * 25) + 25 gives
                    ' 37.
                    gclsXls.ProgressSub(sMsg1, sMsg2, Int(i / l * (lMsgEnd - lMsgStart)) + lMsgStart)

                    Array.Clear(saData, 0, saData.Length)
                    saData(18) = "0"
                    saData(19) = "0"
                    saData(27) = "0"
                    saData(28) = "0"
                    saData(29) = "0"
                    saData(30) = "0"
                    saData(31) = "0"
                    saData(32) = "0"
                    saData(33) = "0"
                    saData(34) = CStr(6)

                    ' The header record takes its name from column 5 two rows below the title,
                    ' column 23 three rows below into slot 26, column 22 three rows below into
                    ' slot 27, and the document number from column 3 of the title row.
                    saData(24) = .Cells(i + 2, 5).Text
                    saData(26) = .Cells(i + 3, 23).Text
                    saData(27) = ThatsNullNum(.Cells(i + 3, 22).Text, 0)
                    saData(33) = ThatsNullNum(.Cells(i, 3).Text, 0)

                    ' k holds the last document number seen. The same number again means a
                    ' continuation page, so only the page count j grows.
                    If k = saData(33) Then
                        j = j + 1
                    Else
                        j = j + 1
                        lKeihiCode = lKeihiCode + 1
                        lNow = 1
                        SaveDBLineData(genumReport.eDaika1, lKeihiCode, 0, j, saData)

                        k = saData(33)
                    End If
                    ' Skips the 6-row header block to the first item.
                    i = i + 6
                End If

                ' The column-heading row must match this text exactly, spaces included; when it
                ' sits just below, two more rows are skipped.
                If .Cells(i + 1, 5).Text = "種     別  ･  細     別" Then
                    i = i + 2
                End If

                Array.Clear(saData, 0, saData.Length)
                saData(18) = "0"
                saData(19) = "0"
                saData(27) = "0"
                saData(28) = "0"
                saData(29) = "0"
                saData(30) = "0"
                saData(31) = "0"
                saData(32) = "0"
                saData(33) = "0"
                saData(34) = "0"

                saData(24) = VB.Trim(.Cells(i, 5).Text & " " & .Cells(i + 1, 5).Text)

                ' Keeps the last non-blank name so that a following row with only spec text can be
                ' saved under it.
                If saData(24) <> "" Then sRhF = saData(24)
                ' StrConv to narrow width lets full-width "ＨＣＷ" headings match too. Under such
                ' headings the spec is rebuilt as "H… C… W…" from the second row's columns 9–11.
                If VB.Replace(StrConv(.Cells(i, 9).Text & .Cells(i, 10).Text & .Cells(i, 11).Text, VbStrConv.Narrow), " ", "") = "HCW" Then
                    saData(25) = "H" & VB.Trim(.Cells(i + 1, 9).Text & " C" & .Cells(i + 1, 10).Text & " W" & .Cells(i + 1, 11).Text)
                Else
                    saData(25) = VB.Trim(.Cells(i, 9).Text & " " & .Cells(i + 1, 9).Text & " " & .Cells(i + 1, 10).Text & " " & .Cells(i + 1, 11).Text)
                End If
                saData(26) = VB.Trim(.Cells(i + 1, 12).Text)
                saData(27) = ThatsNullNum(.Cells(i, 14).Text, 0)

                ' The reference is read from column 21 on the second row, and slot 35 takes column
                ' 21 from the first row.
                sWork = VB.Replace(.Cells(i + 1, 21).Text, " ", "")
                If InStr(sWork, "内訳書") Then
                    sWork = GetNumInText(sWork)
                    saData(33) = sWork
                    saData(34) = CStr(6)
                Else
                    If InStr(VB.Replace(.Cells(i + 1, 21).Text, " ", ""), "代価表") Then
                        ' Same packing as GetDaikaNum: "1-A-3" gives 3 + 100 * 1000 + 1 * 1000000
                        ' = 1100003.
                        sWork = VB.Mid(sWork, 2, InStr(sWork, "号") - 2)
                        work = VB.Split(sWork, "-")
                        xIdx = 0
                        For p = UBound(work) To 0 Step -1
                            If IsNumeric(work(p)) Then
                                xIdx = xIdx + (ThatsNullNum(work(p), 0)) * (1000 ^ Math.Abs(p - UBound(work)))
                            Else
                                xIdx = xIdx + (Asc(UCase(work(p))) - Asc("A") + 100) * (1000 ^ Math.Abs(p - UBound(work)))
                            End If
                        Next

                        saData(33) = xIdx
                        saData(34) = CStr(7)
                    End If
                End If
                saData(35) = .Cells(i, 21).Text

                ' Rows blank in both name and spec are not saved. A row with only spec text takes
                ' the carried name.
                If saData(24) & saData(25) <> "" Then
                    If saData(24) = "" Then
                        saData(24) = sRhF
                    End If
                    SaveDBLineData(genumReport.eDaika1, lKeihiCode, lNow, j, saData)
                End If

                ' Counted even for unsaved rows, so line numbers keep the sheet's row spacing.
                lNow = lNow + 1

                i = i + 2
            Loop
        End With
        vwork = Nothing

        XlsToMdbUtiwake = VB.Err.Number

        'ｴﾗｰの表示
        If VB.Err.Number <> 0 Then ShowError()

        '.........................クリア
        If VB.Err.Number <> 0 Then VB.Err.Clear()
    End Function

    '**********************************************************************************
    '  関数名   :XlsToMdbDaika
    '  機能説明 :Xlsの内容をMdbに格納する
    '  引数説明 :
    '	  名前        型  I/O  内容
    '     xlsBook     v   I    xls操作オブジェクト
    '     sSheetName  s   O    シート名
    '     iMsgStart   i   I    メッセージ開始%（ｶｳﾝﾀ書きには通常0）
    '     iMsgEnd     i   I    メッセージ終了%（100%はなし）
    '  戻り値   :
    '  挙動説明 :Xlsの内容のケース構文書き
    '**********************************************************************************
    Private Function XlsToMdbDaika(ByRef xlsBook As Object, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim j As Integer, k As String, l As Integer
        Dim p As Integer, q As Integer
        Dim lNow As Integer, lKeihiCode As Integer, xIdx As Integer
        Dim sWork As String
        Dim vwork As Object
        Dim work() As String
        Dim bFound As Boolean

        Const GYOU_FIRST As Short = 1
        Dim saData(40) As String
        Dim sZairyoDaiKukan As String = ""

        'メッセージ
        gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)


        vwork = xlsBook.Worksheets(sSheetName)
        With vwork
            l = .UsedRange.Rows.Count


            q = 1
            lNow = 1
            j = GYOU_FIRST '読込行インデックス
            k = ""

            ' Same continuation of numbering as the 内訳書 import, here for ReportId 7.
            lKeihiCode = Convert.ToInt32(gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & 7))
            If lKeihiCode = -1 Then lKeihiCode = 0

            ' Starting True makes the first pass scan forward to the first 代価表 title before any
            ' item is read.
            bFound = True
            Do While j < l
                ' Once an item named "諸雑費" is reached, the loop jumps ahead to the next row whose
                ' column 10 reads 代価表, passing over any rows in between.
                If VB.Replace(.Cells(j + 1, 5).Text, " ", "") = "諸雑費" Then
                    bFound = True
                End If

                If bFound Then
                    ' When no title is found, the For loop finishes with j = l, which the check
                    ' below uses to end the import.
                    For j = j To l - 1
                        If VB.Replace(.Cells(j, 10).Text, " ", "") = "代価表" Then
                            Exit For
                        End If
                    Next
                    If j >= l Then
                        Exit Do
                    End If
                    bFound = False
                End If

                ' Only the scan can place j on a title row, so this block runs only right after a
                ' jump.
                If VB.Replace(.Cells(j, 10).Text, " ", "") = "代価表" Then
                    gclsXls.ProgressSub(sMsg1, sMsg2, Int(j / l * (lMsgEnd - lMsgStart)) + lMsgStart)

                    Array.Clear(saData, 0, saData.Length)
                    saData(18) = "0"
                    saData(19) = "0"
                    saData(27) = "0"
                    saData(28) = "0"
                    saData(29) = "0"
                    saData(30) = "0"
                    saData(31) = "0"
                    saData(32) = "0"
                    saData(33) = "0"
                    saData(34) = CStr(7)

                    ' The header's name joins column 5 from the two rows below the title, and the
                    ' document number comes from column 3 of the title row, packed as in
                    ' GetDaikaNum.
                    saData(24) = VB.Trim(.Cells(j + 1, 5).Text & " " & .Cells(j + 2, 5).Text)
                    saData(25) = ""
                    saData(26) = .Cells(j + 3, 23).Text
                    saData(27) = ThatsNullNum(.Cells(j + 3, 22).Text, 0)
                    sWork = Trim(.Cells(j, 3).Text)
                    work = VB.Split(sWork, "-")
                    xIdx = 0
                    For p = UBound(work) To 0 Step -1
                        If IsNumeric(work(p)) Then
                            xIdx = xIdx + (ThatsNullNum(work(p), 0)) * (1000 ^ Math.Abs(p - UBound(work)))
                        Else
                            xIdx = xIdx + (Asc(UCase(work(p))) - Asc("A") + 100) * (1000 ^ Math.Abs(p - UBound(work)))
                        End If
                    Next
                    saData(33) = xIdx

                    ' Same rule as the 内訳書 import: a repeated number only advances the page q,
                    ' while a new number gets the next ReportNo and a line-0 header record.
                    If k = saData(33) Then
                        q = q + 1
                    Else
                        q = q + 1
                        lKeihiCode = lKeihiCode + 1
                        lNow = 1
                        SaveDBLineData(genumReport.eDaika2, lKeihiCode, 0, q, saData)

                        k = saData(33)
                    End If
                    j = j + 6
                End If

                Array.Clear(saData, 0, saData.Length)
                saData(18) = "0"
                saData(19) = "0"
                saData(27) = "0"
                saData(28) = "0"
                saData(29) = "0"
                saData(30) = "0"
                saData(31) = "0"
                saData(32) = "0"
                saData(33) = "0"
                saData(34) = "0"
                ' The column 5 group name is carried forward until another non-blank one appears;
                ' a new 代価表 header does not clear it.
                If .Cells(j + 1, 5).Text <> "" Then
                    sZairyoDaiKukan = .Cells(j + 1, 5).Text
                End If
                ' The stored name is the carried group name plus column 7 of the second row, and
                ' it is set only when that row has text in column 5 or 7.
                If .Cells(j + 1, 5).Text <> "" _
                    Or .Cells(j + 1, 7).Text <> "" _
                    Then
                    saData(24) = VB.Trim(sZairyoDaiKukan & " " & .Cells(j + 1, 7).Text)
                End If
                ' Spec, unit, amount and reference are read exactly as in the 内訳書 detail rows.
                If VB.Replace(StrConv(.Cells(j, 9).Text & .Cells(j, 10).Text & .Cells(j, 11).Text, VbStrConv.Narrow), " ", "") = "HCW" Then
                    saData(25) = "H" & VB.Trim(.Cells(j + 1, 9).Text & " C" & .Cells(j + 1, 10).Text & " W" & .Cells(j + 1, 11).Text)
                Else
                    saData(25) = VB.Trim(.Cells(j, 9).Text & " " & .Cells(j + 1, 9).Text & " " & .Cells(j + 1, 10).Text & " " & .Cells(j + 1, 11).Text)
                End If
                saData(26) = VB.Trim(.Cells(j + 1, 12).Text)
                saData(27) = ThatsNullNum(.Cells(j, 14).Text, 0)

                sWork = VB.Replace(.Cells(j + 1, 21).Text, " ", "")
                If InStr(sWork, "内訳書") Then
                    sWork = GetNumInText(sWork)
                    saData(33) = sWork
                    saData(34) = CStr(6)
                Else
                    If InStr(VB.Replace(.Cells(j + 1, 21).Text, " ", ""), "代価表") Then
                        sWork = VB.Mid(sWork, 2, InStr(sWork, "号") - 2)
                        work = VB.Split(sWork, "-")
                        xIdx = 0
                        For p = UBound(work) To 0 Step -1
                            If IsNumeric(work(p)) Then
                                xIdx = xIdx + (ThatsNullNum(work(p), 0)) * (1000 ^ Math.Abs(p - UBound(work)))
                            Else
                                xIdx = xIdx + (Asc(UCase(work(p))) - Asc("A") + 100) * (1000 ^ Math.Abs(p - UBound(work)))
                            End If
                        Next

                        saData(33) = xIdx
                        saData(34) = CStr(7)
                    End If
                End If
                saData(35) = .Cells(j, 21).Text


                ' Saved under the current document's ReportNo with q as the page; lNow still
                ' counts every item, including unsaved ones.
                If saData(24) & saData(25) <> "" Then
                    SaveDBLineData(genumReport.eDaika2, lKeihiCode, lNow, q, saData)
                End If

                lNow = lNow + 1

                j = j + 2
            Loop
        End With
        vwork = Nothing

        XlsToMdbDaika = VB.Err.Number


        'ｴﾗｰの表示
        If VB.Err.Number <> 0 Then ShowError()


        '.........................クリア
        If VB.Err.Number <> 0 Then VB.Err.Clear()
    End Function
    ' The base-1000 number of a 代価表, as its page header and the breakdown references compute it.
    ' For example, "1-A-3" gives 1100003.
    Private Function GetDaikaNum(ByVal sText As String) As Integer
        ' Each part is weighted by 1000 to the power of its distance from the right end. A part
        ' that is not a number counts as its first letter's offset from "A" plus 100, so "B" gives
        ' 101. With at most three parts, each under 1000, the sum stays within Integer range.
        Dim work() As String = VB.Split(sText, "-")
        Dim xIdx As Integer = 0
        For p As Integer = UBound(work) To 0 Step -1
            If IsNumeric(work(p)) Then
                xIdx = xIdx + (ThatsNullNum(work(p), 0)) * (1000 ^ Math.Abs(p - UBound(work)))
            Else
                xIdx = xIdx + (Asc(UCase(work(p))) - Asc("A") + 100) * (1000 ^ Math.Abs(p - UBound(work)))
            End If
        Next
        Return xIdx
    End Function

    Private Sub Class_Initialize_Renamed()
        mlCalcSheetCount = 0
    End Sub
    ''' <summary>
    ''' The counter is set to zero here, so each new instance starts its progress bands at 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class

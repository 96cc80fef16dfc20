''' <summary>
''' Reads the breakdown sheet of an Excel workbook and writes its rows as records into the
''' PdfStreamHead table through gclsDbWork. The Get methods hand fixed file, sheet and document
''' names to the caller. XlsToMdbInitType writes one header record marked with -1 numbers, and
''' XlsToMdb routes the matching sheet name to XlsToMdbUtiwake. That private method walks the sheet
''' from row 4, carries the current level, line number and page number from row to row, and reports
''' progress through gclsXls between 10 and 90. Each method runs under On Error Resume Next, and the
''' converters show and clear any pending error before returning.
''' </summary>
Public Class XlsBreakdownImporter

  Public Sub GetFileNames(ByRef sFileNames() As String)

    On Error Resume Next

    ' The array is resized to a single empty entry, so the caller gets exactly one element.
    ReDim sFileNames(0)
    sFileNames(0) = ""

  End Sub

  Public Sub GetSheetNames(ByRef sSheetNames() As String)

    On Error Resume Next

    ReDim sSheetNames(0)
    sSheetNames(0) = "工事数量総括表"

  End Sub

  Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

    On Error Resume Next

    ' Only these slots are written, so the caller must pass an array with at least two rows and
    ' seven columns; otherwise the assignments fail silently under On Error Resume Next.
    sDocumentNames(0, 4) = "工事数量総括表"
    sDocumentNames(0, 6) = "単価表"
    sDocumentNames(1, 6) = "施工第,号表"

  End Sub


  '変換初期化 MDBにヘッダ行を追加します。
  Public Function XlsToMdbInitType() As Integer

    On Error Resume Next

    ' The -1 ReportNo, LineNo and PageNo set this header record apart from sheet rows; the
    ' function never assigns its result, so it returns 0.
    With gclsDbWork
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
  '工事数量総括表Xls->MDB変換
  Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer

    On Error Resume Next

    ' Any other sheet name leaves the result at 0 and writes nothing.
    If sSheetName = "工事数量総括表" Then
      '工事数量総括表
      XlsToMdb = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 90)
    End If

    'エラー処理
    If Err.Number <> 0 Then
      Call ShowError()
    End If
    '情報クリア
    If Err.Number <> 0 Then
      Call Err.Clear()
    End If

  End Function

  '内訳表Xls->MDB変換
  Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

    On Error Resume Next

    Dim eCol As genumCol
    Dim iRow As Integer
    Dim sBuff As String
    Dim lTotalRow As Integer
    Dim iLineNo As Integer
    Dim lPageNo As Integer
    Dim bData As Boolean

    Dim xlsSheet As Object
    Dim sData(40) As String
    Dim lTeatCnt As Integer
    Dim bTokiFirst As Boolean
    Dim iCol As Integer
    Dim lLineCnt As Integer
    Dim bEnd As Boolean
    Dim sWork() As String
    Dim lLv As Integer

    'プログレスバー表示
    Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

    'Xlsから読込開始
    xlsSheet = xlsBook.Worksheets("工事数量総括表")
    lTotalRow = xlsSheet.UsedRange.Rows.Count

    '項目名欄の先頭スペース数を計算する
    lLineCnt = 0
    lTeatCnt = 0
    For iRow = 1 To lTotalRow
      ' Only rows with an empty third column and a non-empty first column are measured.
      If Len(Trim(xlsSheet.Cells(iRow, 3).Text)) = 0 Then

        If Len(Trim(xlsSheet.Cells(iRow, 1).Text)) > 0 Then
          sBuff = (xlsSheet.Cells(iRow, 1).Text)

          '先頭のスペース数(最大11)を調べる
          For iCol = 11 To 1 Step -1
            If Left(sBuff, iCol) = Space(iCol) Then
              '見つけたスペース数が多ければlTeatCntへコピー
              If lTeatCnt < iCol Then lTeatCnt = iCol
            End If
          Next
        End If

      End If
    Next

    ' The count is never below 7, even when no row is indented.
    If lTeatCnt < 7 Then
      lTeatCnt = 7
    End If

    lLineCnt = 1 '  更新行番号
    lPageNo = 1  'ページ番号
    ' Breakdown rows start at row 4. The loop reads through the last used row.
    iRow = 4
    bData = True
    bTokiFirst = True
    iLineNo = 1

    '内訳表行を検索する
    While iRow <= lTotalRow

      ' A direct-cost total row stops reading until a ≪本工事費≫ row is found; that row is skipped
      ' too, but it sets bEnd so reading resumes on the next row.
      If InStr(xlsSheet.Cells(iRow, 1).Text, " 直接工事費計") > 0 Then
        bData = False
      Else
        If InStr(xlsSheet.Cells(iRow, 1).Text, "≪本工事費≫") > 0 Then
          bEnd = True
          bData = False
        End If
      End If

      If bData Then
        ' Each data row starts from a cleared array with the numeric slots reset to "0", so no
        ' value carries over from the previous row.
        System.Array.Clear(sData, 0, sData.Length)

        '項目を初期化
        sData(18) = "0"
        sData(19) = "0"
        sData(27) = "0"        '数量
        sData(28) = "0"        '単位
        sData(29) = "0"
        sData(30) = "0"
        sData(31) = "0"         '摘要
        sData(32) = "0"         '摘要1
        sData(33) = "0"
        sData(34) = "0"

        sWork = Split(xlsSheet.Cells(iRow, 1).Text, vbLf)
        ' Padding to four lines lets sWork(0) to sWork(3) be read even when the cell has fewer
        ' lines; lines after the fourth are dropped.
        ReDim Preserve sWork(3)

        ' The level digit is the single character one position after the ﾚﾍﾞﾙ marker; a row
        ' without the marker keeps the previous row's level.
        If InStr(sWork(3), "ﾚﾍﾞﾙ") > 0 Then
          'Lv番号を取得する
          lLv = ThatsNullNum(Mid(sWork(3), InStr(sWork(3), "ﾚﾍﾞﾙ") + Len("ﾚﾍﾞﾙ") + 1, 1), 0)
        End If

        Select Case lLv
          Case 1 '工事区分
            sData(21) = Trim(sWork(0) & sWork(1))

          Case 2 '工種
            sData(22) = Trim(sWork(0) & sWork(1))

          Case 3 '種別
            sData(23) = Trim(sWork(0) & sWork(1))

          Case 4 '細別
            sData(24) = Trim(sWork(0))
            sWork(1) = Trim(sWork(1))
            sWork(2) = Trim(sWork(2))

            ' Lines two and three are joined by CRLF, or the slot stays empty if both are blank.
            If Len(sWork(1)) + Len(sWork(2)) > 0 Then
              sData(25) = sWork(1) & vbCrLf & sWork(2)
            Else
              sData(25) = ""
            End If

            sData(33) = CStr(lLineCnt)
            sData(34) = CStr(6) '摘要を追加
            lLineCnt = lLineCnt + 1

        End Select

        sData(26) = Trim(xlsSheet.Cells(iRow, 3).Text)          '規格

        sData(27) = ThatsNullNum(xlsSheet.Cells(iRow, 2).Text, 0)  '数量

        sData(35) = Trim(xlsSheet.Cells(iRow, 4).Text)          '摘要1

        ' A record is written only if one of slots 20 to 24 holds text; level 0 rows set none of
        ' them and are skipped, and levels above 4 are also skipped.
        If lLv >= 0 And lLv <= 4 Then
          For iCol = 0 To 4
            If Len(sData(20 + iCol)) > 0 Then Exit For
          Next

          If iCol <= 4 Then
            With gclsDbWork
              .AddNew("PdfStreamHead")
              .AddData("ReportId", genumReport.eUtiwake)
              .AddData("ReportNo", 1)
              .AddData("LineNo", iLineNo)
              .AddData("PageNo", lPageNo)
              ' The unit column is written as read; every other column is trimmed and passed
              ' through DeleteDoubleSpace.
              For eCol = genumCol.eMusi To 39
                If eCol = genumCol.eUnit Then
                  .AddData(gsColName(eCol), sData(eCol))
                Else
                  .AddData(gsColName(eCol), DeleteDoubleSpace(Trim(sData(eCol))))
                End If
              Next eCol
              ' Only the first record written gets BodyDelimiter 1.
              If bTokiFirst Then
                .AddData("BodyDelimiter", 1)
                bTokiFirst = False
              End If
              .AddUpdate()
            End With
          End If
        End If

      End If

      ' iLineNo counts every row visited, whether written or not, and is not reset per page.
      iLineNo = iLineNo + 1
      iRow = iRow + 1

      ' Each page is 13 rows, with 3 header rows: after row 13 iRow is 14, so the page advances
      ' and iRow jumps to 17, and the next break follows row 26. Progress is scaled into the
      ' start-end range; for example, iRow 17 of 100 rows gives Int(0.17*80)+10 = 23.
      If (iRow - 1) Mod 13 = 0 Then
        lPageNo = lPageNo + 1
        iRow = iRow + 3

        'プログレスバー表示
        Call gclsXls.ProgressSub(sMsg1, sMsg2, Int(iRow / lTotalRow * (lMsgEnd - lMsgStart)) + lMsgStart)
      End If

      If bEnd = True Then
        bData = True
        bEnd = False
      End If

    End While

    xlsSheet = Nothing

    ' The result is the pending error number, 0 on success.
    XlsToMdbUtiwake = Err.Number

    'エラー処理
    If Err.Number <> 0 Then
      Call ShowError()
    End If
    '情報クリア
    If Err.Number <> 0 Then
      Call Err.Clear()
    End If

  End Function

End Class

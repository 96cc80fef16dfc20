''' <summary>
''' Imports the breakdown section of a Shift_JIS CSV export and saves each level row to the database
''' through SaveDBLineData. ImportCsv is the entry point and forwards to CsvToMdbUtiwake with a
''' progress range of 10 to 90. CsvToMdbInitType writes a header record marked with -1 numbers. The
''' parser reads lines in order, switching reading on at the column title row and off at the
''' direct-cost and completion rows. One item can span up to three CSV lines, which the converter
''' consumes with extra reads inside its loop.
''' </summary>
Public Class cls1010013Csv

  Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

    On Error Resume Next

    ' Only slot (0, 4) is written, so the array must have at least one row and five columns.
    sDocumentNames(0, 4) = "工事数量総括表"

  End Sub

  Public Function CsvToMdbInitType() As Integer

    On Error Resume Next

    ' The -1 numbers mark this header record; the function never assigns its result, so it returns
    ' 0.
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

  Public Function ImportCsv(ByVal sFileName As String) As Integer

    On Error Resume Next

    Dim iRtn As Integer

    '内訳表
    iRtn = CsvToMdbUtiwake(sFileName, "内訳表を読込中...", "3/4", 10, 90)
    ImportCsv = iRtn

    'エラー処理
    If Err.Number <> 0 Then
      Call ShowError()
    End If
    '情報クリア
    If Err.Number <> 0 Then
      Call Err.Clear()
    End If

  End Function

  '内訳表Csv->MDB変換
  Private Function CsvToMdbUtiwake(ByVal sFileName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

    On Error Resume Next

    Dim iLevel As Integer
    Dim iPageNo As Integer
    Dim bData As Boolean
    Dim lLineCnt As Integer
    Dim iLevelCnt As Integer
    Dim sData(40) As String
    Dim sValue() As String

    lLineCnt = 1

    'プログレスバー表示
    Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)
    Using tp = New FileIO.TextFieldParser(sFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
      'カンマでフィールドが分かれたファイルがインポートできる設定にする
      tp.TextFieldType = FileIO.FieldType.Delimited
      tp.SetDelimiters(",")
      '最初と最後のスペースは削除しない
      tp.TrimWhiteSpace = False

      iPageNo = 1
      iLevel = 1
      bData = False

      While Not tp.EndOfData
        '各行を読取る
        sValue = tp.ReadFields()
        ' Padding to seven fields lets sValue(0) to sValue(6) be indexed even on short lines.
        ReDim Preserve sValue(6)

        ' Marker rows are matched on the whole first field: the title row turns reading on, and
        ' the direct-cost and completion banner rows turn it off.
        Select Case sValue(0)
          Case "*******************************ＣＳＶ出力正常終了*******************************"
            bData = False
          Case "直接工事費"
            bData = False
          Case "工事区分・工種・種別・細別"
            bData = True
          Case Else
            '本文の始まり以降で、0番目の列に文字があれば読み込む⇒工事区分・工種・種別・細別
            If bData AndAlso sValue(0).Length > 0 Then

              ' The whole array is cleared and the numeric slots reset to "0" for each item, so
              ' nothing carries over from the previous item.
              System.Array.Clear(sData, LBound(sData), UBound(sData) - LBound(sData) + 1)

              '項目を初期化
              sData(18) = "0"
              sData(19) = "0"
              sData(27) = "0"         '数量
              sData(28) = "0"         '単位
              sData(29) = "0"
              sData(30) = "0"
              sData(31) = "0"         '摘要
              sData(32) = "0"         '摘要1
              sData(33) = "0"
              sData(34) = "0"

              ' TrimStart with an empty array trims whitespace, so the level is the leading
              ' whitespace count plus one; for example, "  AB" has length 4 and trimmed length 2,
              ' which gives level 3 and slot 23.
              iLevelCnt = sValue(0).Length - sValue(0).TrimStart(New Char() {}).Length + 1 '先頭のスペース数+1
              Select Case iLevelCnt
                '<工事区分><工種>
                Case 1 To 3

                  Select Case iLevelCnt
                    Case 1
                      sData(21) = Trim(sValue(0))
                    Case 2
                      sData(22) = Trim(sValue(0))
                    Case 3
                      sData(23) = Trim(sValue(0))
                  End Select
                  ' A level 1 to 3 item spans three lines: the name line plus two more whose
                  ' seventh field is appended to the remarks; at end of file the extra reads are
                  ' skipped.
                  If Not tp.EndOfData Then
                    sValue = tp.ReadFields()
                    ReDim Preserve sValue(6)
                    sData(35) = sData(35) & Trim(sValue(6))  '摘要1
                  End If
                  '空白行を読み飛ばす
                  If Not tp.EndOfData Then
                    sValue = tp.ReadFields()
                    ReDim Preserve sValue(6)
                    sData(35) = sData(35) & Trim(sValue(6))  '摘要1
                  End If
                Case 4
                  '<種別・細別><コード><数量><単位>
                  sData(24) = Trim(sValue(0))     '種別・細別
                  sData(25) = Trim(sValue(1))     'コード
                  sData(35) = sData(35) & Trim(sValue(6))  '摘要1
                  ' A level 4 item spans three lines: the second continues the name, joined with a
                  ' space, and the third carries the spec in field 2, the unit in field 3 and the
                  ' quantity in field 4.
                  If Not tp.EndOfData Then
                    sValue = tp.ReadFields()
                    ReDim Preserve sValue(6)
                    sData(24) = Trim(sData(24) & " " & sValue(0))  '種別・細別
                    sData(35) = sData(35) & Trim(sValue(6))  '摘要1
                  End If
                  If Not tp.EndOfData Then
                    sValue = tp.ReadFields()
                    ReDim Preserve sValue(6)
                    sData(26) = Trim(sValue(2))   '規格
                    sData(27) = Trim(sValue(4))
                    sData(28) = Trim(sValue(3))
                    sData(35) = sData(35) & Trim(sValue(6))  '摘要1
                  End If
                  sData(33) = CStr(lLineCnt)      '更新行番号
                  sData(34) = CStr(6) '摘要を追加
                  lLineCnt = lLineCnt + 1
              End Select

              ' Levels above 4, which come from four or more leading spaces, are not saved.
              If iLevelCnt >= 1 And iLevelCnt <= 4 Then
                '工事区分・工種・種別・細別をDBへ書込む
                Call SaveDBLineData(genumReport.eUtiwake, 1, iLevel, 1, sData)
              End If


            End If
        End Select

        ' iLevel advances once per loop pass, not once per physical line, so lines consumed by the
        ' extra reads do not count; it is passed as the third argument of SaveDBLineData.
        iLevel = iLevel + 1

      End While
    End Using

    ' Returns the pending error number, 0 when the import ran without error.
    CsvToMdbUtiwake = Err.Number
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

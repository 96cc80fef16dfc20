' Handles formSpe's price-table grids (gridCri) and numeric combo boxes (cboText), writing each
' user change into the shared mcCtr table and then calling RefreshCtr. Every grid and combo
' carries in its Tag the first index into mcCtr. The second index is a property number. LoadCtr
' allocates and fills that table from SpeExe rows. Grid input passes through ValidateEdit and then
' AfterEdit, which records EDIT flag bits. UpdateGridPrice later turns flagged rows into
' registered price entries, asking GetNewCriCode for a fresh code when bit 2 is set.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class formSpe
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Records a finished cell edit. Columns 2 to 5 set EDIT bit 2 and recolour columns 2 to 6 with
  ''' the hand-input colour. Column 6 (price) sets bit 1 only and normalises the number. In every
  ''' case the new value is copied into each stored entry of the matching mcCtr property.
  ''' </summary>
  Private Sub gridCri_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
    Dim ePrp As genmProperty

    Dim sCtr As Object
    Dim gridThis As C1.Win.C1FlexGrid.C1FlexGrid

    '変更された場合のみ
    gridThis = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

    gsProcName = "formSpe.gridCri_AfterEdit"
    Dim i As Short, s1 As Short, s As String
    With gridThis
      s = .Item(e.Row, e.Col)
      ' msBeforeText holds the text from before editing, so an edit that ends with the same text
      ' flags nothing but still resets the IME.
      If msBeforeText = s Then
        'IME入れたけど、変化なし
        '変化なし
        GoTo ENDSUB
      End If

      Select Case e.Col
        Case 2
          ePrp = genmProperty.ecCode
          ' OR keeps bits already set, so a row with EDIT 1 (price edited) becomes 3 after a name
          ' edit; a null EDIT counts as 0.
          .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2
          '色の再設定（手入力:2）
          SetGridForeColorOLE(gridThis, e.Row, 2, e.Row, 6, glColorHand)
        Case 3
          ePrp = genmProperty.eCName
          .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2
          '色の再設定（手入力:2）
          SetGridForeColorOLE(gridThis, e.Row, 2, e.Row, 6, glColorHand)
        Case 4
          ePrp = genmProperty.ecStand
          .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2
          '色の再設定（手入力:2）
          SetGridForeColorOLE(gridThis, e.Row, 2, e.Row, 6, glColorHand)
        Case 5
          ePrp = genmProperty.eCUnit
          .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2
          '色の再設定（手入力:2）
          SetGridForeColorOLE(gridThis, e.Row, 2, e.Row, 6, glColorHand)
        Case 6
          ePrp = genmProperty.eCPrice
          .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 1
          '入っていた文字列は数字のはずなのをnumericに直す
          .Item(e.Row, e.Col) = GetNumFormat(VB6.Format(s, ""))
          s = ThatsNullCur(s, 0)
      End Select

      s1 = CShort(.Tag)
      ' The loop runs 0 To Count inclusive because LoadCtr leaves Count at the index of the last
      ' stored entry, not at the number of entries.
      For i = 0 To mcCtr(s1, ePrp).Count '----For i
        mcCtr(s1, ePrp).RealValue(i) = s
      Next i                      '----For i
      ' Property 42 of the same group receives column 0 of the edited row.
      For i = 0 To mcCtr(s1, 42).Count '----For i
        mcCtr(s1, 42).RealValue(i) = .Item(e.Row, 0)
      Next i                      '----For i

      '共通値更新
      RefreshCtr(s1, ePrp)
    End With

ENDSUB:
    HandleGridIME(gridThis)
  End Sub

  ''' <summary>
  ''' Builds a code one above the highest used code sharing the old code's 10-character prefix, e.g.
  ''' prefix ABCDEFGHIJ with used code ABCDEFGHIJ004 gives ABCDEFGHIJ005, and with no longer used
  ''' code gives ABCDEFGHIJ001.
  ''' </summary>
  Private Function GetNewCriCode(ByRef sOldCode As String) As String
    Dim sNew As String
    Dim sHead As String
    Dim sMax As String

    Dim iCol As Integer

    '----v0.15
    '2013/03/12
    gsProcName = "formSpe.GetNewCriCode"
    gClsSpe.G_ProgressProc(gsSpeCode, "新しい単価コードを作成中...")

    sHead = sOldCode

    ' Only 13- or 14-character codes are cut to their first 10 characters; other lengths are used
    ' whole as the prefix.
    If Len(sHead) = 14 Or Len(sHead) = 13 Then
      sHead = Strings.Left(sHead, 10)
    End If
    sMax = sHead

    For iCol = 0 To gdtUsedCri.Rows.Count - 1
      If Strings.Left(gdtUsedCri.Rows(iCol).Item("Code"), Len(sHead)) = sHead Then
        ' Codes are compared as strings, so the greatest in text order wins.
        If sMax < gdtUsedCri.Rows(iCol).Item("Code") Then
          sMax = gdtUsedCri.Rows(iCol).Item("Code")
        End If
      End If
    Next iCol

    If sHead <> sMax Then
      sHead = sMax
    End If

    ' Padding with zeros and cutting to 13 characters makes a bare 10-character prefix end in 000
    ' before the increment.
    sNew = Strings.Left(sHead & "0000", 13)
    ' With Option Strict Off the three-character string is added to 1 numerically, so "004"
    ' becomes 5 and is formatted back to "005".
    sNew = Strings.Left(sNew, 10) & VB6.Format(CShort(Strings.Right(sNew, 3) + 1), "000")

    GetNewCriCode = sNew

    gClsSpe.G_ProgressProc(gsSpeCode, "")

  End Function

  ''' <summary>
  ''' Looks only at the current row of each grid from index 1 upward. A row whose EDIT flags are
  ''' nonzero is passed to AddUsedCri. Bit 2 gets a new code, and a price-only edit (bit 1) keeps
  ''' the row's code.
  ''' </summary>
  Public Sub UpdateGridPrice()
    '単価確定の際、グリッドで打ち変えられていた単価を取得する
    Dim s As Short, l As Integer, iFixed As Integer
    Dim iEdit As Integer, i As Short, iCnt As Short
    Dim sCode As String, sName As String, sUnit As String, sStand As String, sPrice As String

    gsProcName = "formSpe.UpdateGridPrice"
    gClsSpe.G_ProgressProc(gsSpeCode, "グリッドでの単価打ち変えを反映中...")

    For i = 1 To gridCri.GetUpperBound(0)
      If gridCri(i) IsNot Nothing Then
        With gridCri(i)
          l = .Row
          ' Skips grids whose current row is a header row or outside the row range.
          If l >= .Rows.Fixed And l < .Rows.Count Then
            '最新識別行かどうか
            If ThatsNullInt(.Item(l, "EDIT"), 0) = 0 Then GoTo NEXT_I
            s = CShort(.Tag)
            iEdit = ThatsNullInt(.Item(l, "EDIT"), 0)

            If iEdit And 2 Then
              sCode = GetNewCriCode(.Item(l, "CODE"))
            Else
              sCode = .Item(l, "CODE")
            End If

            For iCnt = 0 To mcCtr(s, genmProperty.ecCode).Count
              mcCtr(s, genmProperty.ecCode).RealValue(iCnt) = sCode
            Next iCnt
            ' The code is written to every entry and read back through TrueValue, so AddUsedCri
            ' gets the value as clsCtr resolves it.
            sCode = mcCtr(s, genmProperty.ecCode).TrueValue

            '_v0.5.A
            sName = .Item(l, "NAME")
            sStand = .Item(l, "STAND")
            sUnit = .Item(l, "UNIT")
            sPrice = ThatsNullNum(.Item(l, "PRICE"), 0)

            AddUsedCri(sCode, sName, sStand, sUnit, sPrice)

          End If
        End With
      End If

NEXT_I:
    Next i
  End Sub

  ''' <summary>
  ''' When bit 1 or 2 of property 24 is set, opens formIntoCri for the current row and fills the row
  ''' from the chosen entry. The returned string splits on gsSep into code, name, standard, unit and
  ''' price in that order. An empty return means nothing changes.
  ''' </summary>
  Private Sub gridCri_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)

    '----v0.13B
    '単価表の各項目値をセットする


    Dim str1() As String

    Dim i As Short, s As Short, lDisp As Integer
    Dim sCode As String, sRtn As String
    Dim sSearchUnit As String, sForeColor As Integer

    Dim gridThis As C1.Win.C1FlexGrid.C1FlexGrid
    Dim fCriRslt As formIntoCri

    gridThis = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

    gsProcName = "formSpe.gridCri_DblClick"

    With gridThis
      If .MouseRow < .Rows.Fixed Then
        Exit Sub
      End If

      s = CShort(.Tag)
      lDisp = ThatsNullInt(mcCtr(s, 24).TrueValue, 0)

      '表示が必要なら表示する
      If (lDisp And 1) <> 0 OrElse (lDisp And 2) <> 0 Then
        ' Commits any open edit before the row is read and overwritten.
        .FinishEditing()


        ' Bit 8 of property 24 passes the row's unit as a search filter; without it the dialog
        ' searches with an empty unit.
        If (lDisp And 8) = 0 Then
          sSearchUnit = ""
        Else
          sSearchUnit = .Item(.Row, "UNIT")
        End If

        fCriRslt = New formIntoCri
        ' Using disposes the dialog once ShowCriDetail has returned its result.
        Using fCriRslt
          sRtn = fCriRslt.ShowCriDetail(CStr(.Item(.Row, "CODE")), sSearchUnit)
        End Using


        If Len(sRtn) = 0 Then
          Exit Sub
        End If

        str1 = Split(sRtn, gsSep)
        'グリッドの値をセット
        sCode = .Item(.Row, "CODE")
        .Item(.Row, "CODE") = str1(0)
        .Item(.Row, "NAME") = str1(1)
        .Item(.Row, "STAND") = str1(2)
        .Item(.Row, "UNIT") = str1(3)
        .Item(.Row, "PRICE") = GetNumFormat(str1(4))

        If lDisp And 4 Then
          '単価表名称フォーマットが再規定の場合
          .Item(.Row, "EDIT") = genumGridCriEdited.eTrue
        Else
          .Item(.Row, "EDIT") = genumGridCriEdited.eFalse
        End If

        ' Colour follows the length of the returned code; e.g. an 11-character code whose standard
        ' contains ⇒ gets glColorArrow, while 13 characters or any unlisted length gets
        ' glColorHand.
        Select Case Len(str1(0))
          Case 10
            sForeColor = 0 '黒
          Case 11
            If InStr(.Item(.Row, "STAND"), "⇒") Then
              sForeColor = glColorArrow
            Else
              sForeColor = glColorLand
            End If
          Case 12
            sForeColor = glColorUser
          Case 14
            sForeColor = glColorKen
          Case Else
            sForeColor = glColorHand
        End Select
        '色の再設定
        SetGridForeColorOLE(gridThis, .Row, 2, .Row, 6, sForeColor)

        ' Shared values change only when the chosen code differs from the row's earlier code;
        ' re-picking the same code updates cells and colour but leaves mcCtr untouched.
        If str1(0) <> sCode Then
          For i = 0 To mcCtr(s, genmProperty.ecCode).Count
            mcCtr(s, genmProperty.ecCode).RealValue(i) = str1(0)
            mcCtr(s, genmProperty.eCName).RealValue(i) = str1(1)
            mcCtr(s, genmProperty.ecStand).RealValue(i) = str1(2)
            mcCtr(s, genmProperty.eCUnit).RealValue(i) = str1(3)
            mcCtr(s, genmProperty.eCPrice).RealValue(i) = str1(4)
            mcCtr(s, 42).RealValue(i) = .Item(.Row, "EDIT")
          Next i
          RefreshCtr(s, genmProperty.ecCode)
        End If
      End If
    End With  '----With
  End Sub

  Private Sub gridCri_Enter(ByVal sender As Object, ByVal e As EventArgs)
    Dim gridThis As C1.Win.C1FlexGrid.C1FlexGrid
    gridThis = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

    HandleGridIME(gridThis)
  End Sub

  ''' <summary>
  ''' Ctrl+X sets both copy and delete, and copy runs first so the selection reaches the clipboard
  ''' before the cell is cleared. Errors are swallowed by Resume Next and cleared at the end.
  ''' </summary>
  Private Sub gridCri_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
    Dim bCopy As Boolean, bDelete As Boolean, bPaste As Boolean
    Dim gridThis As C1.Win.C1FlexGrid.C1FlexGrid

    gridThis = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
    On Error Resume Next

    'Cut:X Copy:C Paste:V
    'ShiftInsert

    'Copy系
    If e.KeyCode = System.Windows.Forms.Keys.C And e.Control Then bCopy = True
    If e.KeyCode = System.Windows.Forms.Keys.X And e.Control Then bCopy = True
    If e.KeyCode = System.Windows.Forms.Keys.Insert And e.Control Then bCopy = True

    'Paste系
    If e.KeyCode = System.Windows.Forms.Keys.V And e.Control Then bPaste = True
    If e.KeyCode = System.Windows.Forms.Keys.Insert And e.Shift Then bPaste = True

    'Del系
    If e.KeyCode = System.Windows.Forms.Keys.Delete Then bDelete = True
    If e.KeyCode = System.Windows.Forms.Keys.X And e.Control Then bDelete = True

    'Copy処理
    If bCopy Then
      My.Computer.Clipboard.Clear()
      My.Computer.Clipboard.SetText(gridThis.Clip)
    End If

    'Paste処理
    If bPaste Then
      If Len(My.Computer.Clipboard.GetText) Then
        ' Paste only opens the editor, and only when the clipboard holds text.
        gridThis.StartEditing()
      End If
    End If

    'Delete処理
    If bDelete Then
      ' Clearing goes through the editor, so when it closes ValidateEdit checks the empty text
      ' like typed input, e.g. a blank name is rejected.
      gridThis.StartEditing()
      gridThis.Editor.Text = ""
    End If

    If Err.Number Then Err.Clear()
  End Sub

  ''' <summary>
  ''' Acts only when property 24 of the grid's group has bit 2 set: price column 6 turns the IME
  ''' off, other columns switch to Hiragana. Any error, such as a non-numeric Tag, is cleared and
  ''' leaves the IME as it was.
  ''' </summary>
  Private Sub HandleGridIME(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
    Dim s As Short
    On Error GoTo ENDSUB

    s = CShort(gridTarget.Tag)

    If ThatsNullInt(mcCtr(s, 24).TrueValue, 0) And 2 Then
      Select Case gridTarget.Col
        Case 6
          gridTarget.ImeMode = Windows.Forms.ImeMode.Off
        Case Else
          gridTarget.ImeMode = Windows.Forms.ImeMode.Hiragana
      End Select
    End If

    Exit Sub
ENDSUB:
    Err.Clear()

  End Sub

  ''' <summary>
  ''' Checks the editor text before it is committed. Lengths are byte counts from GetLenB: 128 for
  ''' name and standard, 8 for unit. Setting e.Cancel keeps the editor open with the message shown.
  ''' </summary>
  Private Sub gridCri_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs)
    Dim sErr As String, sValue As String
    Dim gridThis As C1.Win.C1FlexGrid.C1FlexGrid

    gridThis = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

    sErr = ""

    On Error Resume Next

    sValue = gridThis.Editor.Text

    Select Case e.Col
      Case 3
        '名称
        If Len(Trim(sValue)) = 0 Then
          sErr = "名称を入力して下さい。"
        End If
        If GetLenB((sValue)) > 128 Then
          sErr = "名称が長すぎます。"
        End If
      Case 4
        '規格
        If GetLenB((sValue)) > 128 Then
          sErr = "規格が長すぎます。"
        End If

      Case 5
        '単位
        If GetLenB((sValue)) > 8 Then
          sErr = "単位が長すぎます。"
        End If

      Case 6
        '単価
        sErr = CheckPriceErr(sValue)
      Case Else
        'エラーチェックの必要なし
    End Select

    If Len(sErr) Then
      MsgBox(sErr, MsgBoxStyle.Critical, "入力エラー")
      e.Cancel = True
      GoTo ENDSUB
    End If

ENDSUB:
    If Err.Number Then Err.Clear()
  End Sub

  ''' <summary>
  ''' Returns an empty string for an acceptable price, otherwise the message to show.
  ''' </summary>
  Private Function CheckPriceErr(ByRef sValue As String) As String
    Dim i As Integer, sErr As String

    sErr = ""

    On Error Resume Next
    If IsNumeric(sValue) Then
      ' CInt rounds, so "100000000.4" passes the limit while "100000001" fails. Values beyond
      ' Integer range raise error 6 (overflow), which Resume Next carries to the check below.
      i = CInt(sValue)
      If i > 100000000 Then
        sErr = "金額が大きすぎます。"
      End If
      If CDbl(sValue) < 0 Then
        sErr = "０以上の値を入力して下さい。"
      End If
      ' Later checks overwrite earlier messages: "-5000000000" overflows, is also negative, and
      ' ends with the too-large message.
      If Err.Number = 6 Then
        sErr = "値が大きすぎます。"
      End If
      If Len(sErr) = 0 Then
        ' "12.345" has its dot at 3, leaving 6-3=3 decimals and an error; "12.34" passes.
        i = InStr(sValue, ".")

        If i Then
          '小数があれば2桁まで
          If Len(sValue) - i > 2 Then
            sErr = "小数点以下は２桁までで入力して下さい。"
          End If
        End If
      End If
    Else
      sErr = "数値を入力して下さい。"
    End If
    If Err.Number > 0 And sErr = "" Then
      ' Any other error without a message of its own returns the runtime error description.
      sErr = Err.Description
    End If

    CheckPriceErr = sErr
    If Err.Number Then Err.Clear()
  End Function

  ''' <summary>
  ''' Keeps a combo's text valid while typing and copies it into every eText entry of the combo's
  ''' mcCtr group. When property 8 is true, the text must be numeric, and property 7 (through
  ''' GetInNum, value mod 10) limits its decimals.
  ''' </summary>
  Private Sub cboText_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboText.TextChanged
    Dim s As Short, iIndex As Short, sText As String
    Dim iInNum As Short, iDecimal As Short, iSPos As Short
    Dim bPassEveInner As Boolean, bSelectAll As Boolean

    iIndex = cboText.GetIndex(CType(eventSender, System.Windows.Forms.ComboBox))

    gsProcName = "formSpe.cboText_Change"
    ' mbEventPass makes nested TextChanged calls return at once.
    If mbEventPass Then Exit Sub

    s = CShort(cboText(iIndex).Tag)
    sText = cboText(iIndex).Text
    iSPos = cboText(iIndex).SelectionStart

    If GetToBln(mcCtr(s, 8).TrueValue) = True Then
      '数値での入力を要求されている場合
      '数値以外を入力していたらPrevに戻す
      If IsNumeric(sText) = False Then
        ' "12a" becomes "12" at the first step. "abc" never parses, so the loop ends at 0, the
        ' text is empty, and it is fully selected.
        For iDecimal = Len(sText) To 1 Step -1
          sText = Strings.Left(sText, iDecimal - 1)
          If IsNumeric(sText) = True Then Exit For
        Next iDecimal
        If iDecimal <= 0 Then bSelectAll = True
      End If

      'もし小数点以下の桁数制限があれば取得
      If Not mcCtr(s, 7).TrueValue Is Nothing Then
        iInNum = GetInNum(mcCtr(s, 7).TrueValue)
        If iInNum > 0 Then
          ' iDecimal becomes the count of digits after the dot, 0 without one; "1.2345" with limit
          ' 2 has 4 digits and is cut to Left(6-4+2) = "1.23".
          iDecimal = InStr(sText, ".")
          If iDecimal Then
            iDecimal = Len(sText) - iDecimal
          End If
          If iDecimal > iInNum Mod 10 Then
            sText = Strings.Left(sText, Len(sText) - iDecimal + iInNum Mod 10)
          End If
          ' Empty text becomes "0", and with iInNum below 10 also gets a dot plus iInNum zeros,
          ' e.g. 2 gives "0.00".
          If Len(sText) = 0 Then
            sText = "0"
            '右に空白があるときはフォーマットを通す
            If iInNum < 10 Then
              sText = sText & "." & New String("0"c, iInNum)
            End If
          End If
        Else
          ' A limit of 0 or less keeps integers only via ThatsNullInt; with no property 7,
          ' ThatsNullNum is used.
          sText = ThatsNullInt(sText, 0)
        End If
      Else
        sText = ThatsNullNum(sText, 0)
      End If
      '初期化時にセットする値と同じタイミングで、テキストボックス含め更新するとエラー
      bPassEveInner = mbEventPass
      ' Assigning Text raises TextChanged again. The flag stops that nested call and is restored
      ' to its prior value rather than False.
      mbEventPass = True
      cboText(iIndex).Text = sText
      If bSelectAll = True Then
        cboText(iIndex).SelectionStart = 0
        cboText(iIndex).SelectionLength = Len(sText)
      Else
        ' Restores the caret so correcting the text does not move the insertion point.
        cboText(iIndex).SelectionStart = iSPos
      End If
      mbEventPass = bPassEveInner

      'テキストフォーマット操作
      sText = ThatsNullCur(sText, 0)
    End If

    For iDecimal = 0 To mcCtr(s, genmProperty.eText).Count
      mcCtr(s, genmProperty.eText).RealValue(iDecimal) = sText
    Next iDecimal

    '共通値更新
    RefreshCtr(s, genmProperty.eText)

  End Sub


  ''' <summary>
  ''' Rows are read in No order, and each row whose No is a multiple of 100000 opens the next group,
  ''' so No 0, 7, 100000, 100003 give groups 0 and 1 with two rows each. The Property column picks
  ''' the second index, and repeated properties fill successive entries.
  ''' </summary>
  Private Sub LoadCtr(ByRef sSpeCode As String)
    '----v1.2.1

    Dim rsL As Object
    Dim dtL As Data.DataTable

    Dim dr As Integer
    Dim cProp As genmProperty
    Dim sCommand As String
    Dim s As Short, l As Short
    Dim iRslt As Integer
    Dim iUsedCnt(,) As Short

    gsProcName = "formSpe.LoadCtr"
    gClsSpe.G_ProgressProc(gsSpeCode, "データベースの値を読み込み中...")

    ' The count of group-start rows sizes the first dimension; the second dimension covers
    ' property numbers 0 to 45.
    iRslt = gclsDbVal.ExecuteScalarInteger("SELECT COUNT(Special) AS Cnt FROM SpeExe WHERE [Special]='" & Replace(sSpeCode, "'", "''") & "' AND [No] MOD 100000=0;")
    If iRslt > 0 Then
      ReDim mcCtr(iRslt - 1, 45)
      ReDim iUsedCnt(iRslt - 1, 45)
    End If
    Dim iLCtr As Integer

    ' Every slot gets its own clsCtr, so properties with no rows still hold an object.
    For s = 0 To mcCtr.GetUpperBound(0)
      For l = 0 To 45
        mcCtr(s, l) = New clsCtr
      Next l
    Next s

    sCommand = "SELECT [No],[Property],[Value],[Condition] FROM SpeExe WHERE [Special]='" & Replace(sSpeCode, "'", "''") & "' ORDER BY [No];"

    ' The lowest No must be a multiple of 100000, since only such a row moves s from -1 to group
    ' 0.
    s = -1 '開始は必ず0からだからこうしておく

    dtL = gclsDbVal.DataTable(sCommand)

    If Not dtL Is Nothing Then
      For dr = 0 To dtL.Rows.Count - 1
        If ThatsNullInt(dtL.Rows(dr).Item(0), 0) Mod 100000 = 0 Then
          s = s + 1
        End If
        cProp = CType(ThatsNullInt(dtL.Rows(dr).Item(1), 0), genmProperty)
        ' Count is set to the index about to be filled, so a property with three rows ends with
        ' Count 2.
        mcCtr(s, cProp).Count = iUsedCnt(s, cProp)
        'NULL値が空文字列のとき全角の引用符が入っている場合があるのでその除去
        If ThatsNull(dtL.Rows(dr).Item(2)) = CStr(Chr(33128)) & CStr(Chr(33128)) Then dtL.Rows(dr).Item(2) = """"""
        If ThatsNull(dtL.Rows(dr).Item(3)) = CStr(Chr(33128)) & CStr(Chr(33128)) Then dtL.Rows(dr).Item(3) = """"""

        mcCtr(s, cProp)(iUsedCnt(s, cProp)) = ThatsNull(dtL.Rows(dr).Item(2))
        mcCtr(s, cProp).FancyCondition(iUsedCnt(s, cProp)) = ThatsNull(dtL.Rows(dr).Item(3))

        ' SetLink receives both the value and the condition of each row, after they are stored.
        SetLink(s, cProp, ThatsNull(dtL.Rows(dr).Item(2)))
        SetLink(s, cProp, ThatsNull(dtL.Rows(dr).Item(3)))

        iUsedCnt(s, cProp) = iUsedCnt(s, cProp) + 1

      Next dr
      dtL.Dispose()
      dtL = Nothing
    End If

    gClsSpe.G_ProgressProc(gsSpeCode, "")

  End Sub
End Class

' Fills the summary cells of a head grid row pair from wider source columns on the same upper row.
' The first combo choice's value goes into the upper row and the second choice's value into the
' row directly below. Each LetGridHead routine finds its two source columns through GetColHead1 or
' GetColHead2, passing gCboItem(0) and gCboItem(1) minus one, so gCboItem must be set before any
' of them runs. When gMoveWay(27) is 0, the lower row is blanked wherever the two source values
' are equal, so only differences show; otherwise both values are always written. Every routine
' runs under On Error Resume Next and clears Err at the end, so a failing cell read or write is
' passed over and the rest of the fill continues.
Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

#Region "Load"

    ''' <summary>
    ''' Writes prices into column 2 of lRowUpper and lRowUpper + 1 and copies both into column 58.
    ''' It then marks column 2 red where the price and its eSPrice1 counterpart are both 0. The
    ''' caller must leave a row free below lRowUpper, because that row is overwritten.
    ''' </summary>
    Public Sub LetGridHeadPrice(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, _
            ByVal lRowUpper As Integer)
        '-----------------------------------------------------------------------------------
        'プロシージャ:
        '機能        :価格項目に値設定
        'Input       :
        'Output      :
        '----------------------------------------------------------------------------------------
        On Error Resume Next

        Dim lCol2 As Integer        'お客様指定コンボ変更列
        Dim lCol1 As Integer        '材料所有区分コンボ変更列
        ' Despite the name, this holds a row index: the lower row of the pair.
        Dim lColIndex As Integer    '行インデックス

        '行インデックス設定
        lColIndex = lRowUpper + 1

        '列番号取得
        lCol2 = GetColHead1(genumColHead1Index.ePrice1, gCboItem(0) - 1)
        ' Offsets are the combo values minus one; for example, gCboItem(1) = 3 passes offset 2 to
        ' GetColHead1.
        lCol1 = GetColHead1(genumColHead1Index.ePrice1, gCboItem(1) - 1)

        With vsgTarget
            ' The upper row always receives the first choice's value, whatever gMoveWay(27) holds.
            .Item(lRowUpper, 2) = TenChaun(ThatsNull(.Item(lRowUpper, lCol2)))
            If gMoveWay(27) = 0 Then
                ' Both sides go through ThatsNull before comparing. If both columns hold 1200, the
                ' lower cell becomes "" and only the upper row shows 1200.
                If ThatsNull(.Item(lRowUpper, lCol2)) <> ThatsNull(.Item(lRowUpper, lCol1)) Then
                    .Item(lColIndex, 2) = TenChaun(.Item(lRowUpper, lCol1))
                Else
                    .Item(lColIndex, 2) = ""
                End If
            Else
                .Item(lColIndex, 2) = TenChaun(.Item(lRowUpper, lCol1))
            End If
            ' Must come after the branch above so that column 58 copies the final column 2 values,
            ' including a blanked lower cell.
            .Item(lRowUpper, 58) = .Item(lRowUpper, 2)
            .Item(lColIndex, 58) = .Item(lColIndex, 2)

            '前回との違いをチェック 2004/11/11
            'チェック①
            SetGridForeColor(vsgTarget, lRowUpper, 2, System.Drawing.Color.Black)
            ' A cell turns red only when ThatsNullNum gives 0 for both the price and the eSPrice1
            ' column at the same offset. A price of 0 with an eSPrice1 of 500 stays black.
            If ThatsNullNum(.Item(lRowUpper, lCol2), 0) = 0 Then
                If ThatsNullNum(.Item(lRowUpper, GetColHead1(genumColHead1Index.eSPrice1, gCboItem(0) - 1)), 0) = 0 Then
                    SetGridForeColor(vsgTarget, lRowUpper, 2, System.Drawing.Color.Red)
                End If
            End If
            If ThatsNullNum(.Item(lRowUpper, lCol1), 0) = 0 Then
                If ThatsNullNum(.Item(lRowUpper, GetColHead1(genumColHead1Index.eSPrice1, gCboItem(1) - 1)), 0) = 0 Then
                    ' The lower row is checked against the second choice's columns and coloured in
                    ' its own cell.
                    SetGridForeColor(vsgTarget, lColIndex, 2, System.Drawing.Color.Red)
                End If
            End If

        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Follows the same upper/lower pattern as LetGridHeadPrice, using the eTotal1 block and
    ''' writing to column 3. There is no column 58 copy and no colour check here.
    ''' </summary>
    Public Sub LetGridHeadTotal(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, _
            ByVal lRowUpper As Integer)
        '-----------------------------------------------------------------------------------
        'プロシージャ:
        '機能        :金額項目に値設定
        'Input       :
        'Output      :
        '----------------------------------------------------------------------------------------
        On Error Resume Next

        Dim lCol2 As Integer        'お客様指定コンボ変更列
        Dim lCol1 As Integer        '材料所有区分コンボ変更列
        Dim lColIndex As Integer    '行インデックス

        '行インデックス設定
        lColIndex = lRowUpper + 1

        '列番号取得
        lCol2 = GetColHead1(genumColHead1Index.eTotal1, gCboItem(0) - 1)
        lCol1 = GetColHead1(genumColHead1Index.eTotal1, gCboItem(1) - 1)

        With vsgTarget
            .Item(lRowUpper, 3) = TenChaun(ThatsNull(.Item(lRowUpper, lCol2)))
            If gMoveWay(27) = 0 Then
                If ThatsNull(.Item(lRowUpper, lCol2)) <> ThatsNull(.Item(lRowUpper, lCol1)) Then
                    .Item(lColIndex, 3) = TenChaun(ThatsNull(.Item(lRowUpper, lCol1)))
                Else
                    .Item(lColIndex, 3) = ""
                End If
            Else
                .Item(lColIndex, 3) = TenChaun(ThatsNull(.Item(lRowUpper, lCol1)))
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Repeats the upper/lower fill for four source blocks, each written to its own target column.
    ''' </summary>
    Public Sub LetGridHeadUnitPrice(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, _
            ByVal lRowUpper As Integer)
        '-----------------------------------------------------------------------------------
        'プロシージャ:
        '機能        :金額項目に値設定
        'Input       :
        'Output      :
        '----------------------------------------------------------------------------------------
        On Error Resume Next

        Dim lIndexC As Integer      '加工個数ループ用
        Dim lColIndex As Integer    '行インデックス
        Dim lUnitCol As Integer     '加工個数列
        Dim lCol2 As Integer        'お客様指定コンボ変更列
        Dim lCol1 As Integer        '材料所有区分コンボ変更列
        Dim lItemCol As Integer     '設定先列

        '行インデックス設定
        lColIndex = lRowUpper + 1

        With vsgTarget
            For lIndexC = 1 To 4

                ' Choose maps the loop counter to parallel source and target entries. For example,
                ' lIndexC = 3 reads the eUUPrice1 block and writes to the eUUPrice column.
                lUnitCol = Choose(lIndexC, genumColHead1Index.eUKPrice1, genumColHead1Index.eUGPrice1, genumColHead1Index.eUUPrice1, genumColHead1Index.eUUTotal1)
                ' The enum value itself serves as the grid column index for the target.
                lItemCol = Choose(lIndexC, genumColHead1Index.eUKPrice, genumColHead1Index.eUGPrice, genumColHead1Index.eUUPrice, genumColHead1Index.eUUTotal)

                '列番号取得
                lCol2 = GetColHead1(lUnitCol, gCboItem(0) - 1)
                lCol1 = GetColHead1(lUnitCol, gCboItem(1) - 1)

                .Item(lRowUpper, lItemCol) = _
                TenChaun(ThatsNull(.Item(lRowUpper, lCol2)))
                If gMoveWay(27) = 0 Then
                    If ThatsNull(.Item(lRowUpper, lCol2)) <> ThatsNull(.Item(lRowUpper, lCol1)) Then
                        .Item(lColIndex, lItemCol) = _
                        TenChaun(.Item(lRowUpper, lCol1))
                    Else
                        .Item(lColIndex, lItemCol) = ""
                    End If
                Else
                    .Item(lColIndex, lItemCol) = _
                    TenChaun(.Item(lRowUpper, lCol1))
                End If
            Next lIndexC
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fills column 0 from the eOut1 block of GetColHead2. Values are copied as they are, without
    ''' TenChaun or ThatsNull.
    ''' </summary>
    Public Sub LetGridHeadOutline1(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, _
          ByVal lRowUpper As Integer)
        '概要欄の設定（１行目）
        On Error Resume Next


        Dim lCol2 As Integer        'お客様指定コンボ変更列
        Dim lCol1 As Integer        '材料所有区分コンボ変更列
        Dim lColIndex As Integer    '行インデックス

        '行インデックス設定
        lColIndex = lRowUpper + 1

        '列番号取得
        lCol2 = GetColHead2(genumColHead2Index.eOut1, gCboItem(0) - 1)
        lCol1 = GetColHead2(genumColHead2Index.eOut1, gCboItem(1) - 1)

        With vsgTarget
            .Item(lRowUpper, 0) = .Item(lRowUpper, lCol2)
            If gMoveWay(27) = 0 Then
                ' Compares the raw cell values, so two cells are treated as equal only by direct
                ' comparison of their contents.
                If .Item(lRowUpper, lCol2) <> .Item(lRowUpper, lCol1) Then
                    .Item(lColIndex, 0) = .Item(lRowUpper, lCol1)
                Else
                    .Item(lColIndex, 0) = ""
                End If
            Else
                .Item(lColIndex, 0) = .Item(lRowUpper, lCol1)
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Fills column 1 from the eOut2 block, following the same rules as LetGridHeadOutline1.
    ''' </summary>
    Public Sub LetGridHeadOutline2(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, _
          ByVal lRowUpper As Integer)
        '概要欄の設定（２行目）
        On Error Resume Next


        Dim lCol2 As Integer        'お客様指定コンボ変更列
        Dim lCol1 As Integer        '材料所有区分コンボ変更列
        Dim lColIndex As Integer    '行インデックス

        '行インデックス設定
        lColIndex = lRowUpper + 1

        '列番号取得
        lCol2 = GetColHead2(genumColHead2Index.eOut2, gCboItem(0) - 1)
        lCol1 = GetColHead2(genumColHead2Index.eOut2, gCboItem(1) - 1)

        With vsgTarget
            .Item(lRowUpper, 1) = .Item(lRowUpper, lCol2)
            If gMoveWay(27) = 0 Then
                If .Item(lRowUpper, lCol2) <> .Item(lRowUpper, lCol1) Then
                    .Item(lColIndex, 1) = .Item(lRowUpper, lCol1)
                Else
                    .Item(lColIndex, 1) = ""
                End If
            Else
                .Item(lColIndex, 1) = .Item(lRowUpper, lCol1)
            End If
            ' Runs after column 1 is set, so it appends to the value just written. When
            ' gMoveWay(12) is 0 and column 13 is not empty, "A" and "B" become "A", a line break,
            ' then "B". Only the upper row is extended.
            If gMoveWay(12) = 0 Then
                If Len(.Item(lRowUpper, 13)) > 0 Then
                    .Item(lRowUpper, 1) = .Item(lRowUpper, 1) & vbCrLf & .Item(lRowUpper, 13)
                End If
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Removes the sixteen keys in arrIndex from gclsDataPublic and then adds back only keys 100 to
    ''' 400. The other twelve keys stay removed after this runs.
    ''' </summary>
    Private Sub SetDBPrice()

        On Error Resume Next
        Dim strBCode(4, 3) As Decimal
        Dim Bprice(3) As Decimal
        Dim UnitPrice(3) As Decimal
        Dim arrIndex() As Integer = {100, 200, 300, 400, _
                                 500, 501, 502, 503, _
                                 600, 601, 602, 603, _
                                 645, 646, 647, 648}

        '過去データを削除する
        gclsDataPublic.DeleteTarget(arrIndex)
        '価格マスターへ追加
        gclsDataPublic.Add(100, geExp, strBCode(0, 0), Bprice(0), "-999999", "-999999", "-999999")     '活単
        ' Keys 200, 300 and 400 take the next column of strBCode and the next element of Bprice,
        ' in the same way as key 100.
        gclsDataPublic.Add(200, geExp, strBCode(0, 1), Bprice(1), "-999999", "-999999", "-999999")     '活単
        gclsDataPublic.Add(300, geExp, strBCode(0, 2), Bprice(2), "-999999", "-999999", "-999999")     '活単
        gclsDataPublic.Add(400, geExp, strBCode(0, 3), Bprice(3), "-999999", "-999999", "-999999")     '活単

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub
    ''' <summary>
    ''' Empties the data cells of the three head grids and resets gSetPos(1) to 1.
    ''' </summary>
    Public Sub ClearGridHead()

        On Error Resume Next

        gSetPos(1) = 1

        ' The range starts at Rows.Fixed and Cols.Fixed, so the fixed header rows and columns keep
        ' their captions. ClearFlags.Content limits the clear to cell content.
        _GridHead_0.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, _
            _GridHead_0.Rows.Fixed, _
            _GridHead_0.Cols.Fixed, _
            _GridHead_0.Rows.Count - 1, _
            _GridHead_0.Cols.Count - 1)

        _GridHead_1.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, _
            _GridHead_1.Rows.Fixed, _
            _GridHead_1.Cols.Fixed, _
            _GridHead_1.Rows.Count - 1, _
            _GridHead_1.Cols.Count - 1)

        _GridHead_2.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, _
            _GridHead_2.Rows.Fixed, _
            _GridHead_2.Cols.Fixed, _
            _GridHead_2.Rows.Count - 1, _
            _GridHead_2.Cols.Count - 1)

        ' Merged ranges are removed only from _GridHead_0. The other two grids keep theirs.
        _GridHead_0.MergedRanges.Clear()

        If Err.Number <> 0 Then
            Err.Clear()
            Exit Sub
        End If

    End Sub
#End Region

End Class

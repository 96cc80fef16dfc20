' Builds the head screen's grids: a one-row title grid whose neighbouring equal titles merge into
' shared headings, placed over three detail grids that hold code and name columns, quantity, price
' and amount columns, and remarks columns. The detail grids act as one table split by columns:
' _GridHead_0 sets the number of lines, _GridHead_1 keeps two rows for each of those lines, and
' _GridHead_2 copies _GridHead_1's row count, so DispInit_GridHead_1 has to run before
' DispInit_GridHead_2. ReSize_工種内訳書 then places the grids inside _fraMain_1, each after the grids
' whose positions it reads, and the Shown handler raises the title grid once more. Every setup
' routine runs with On Error Resume Next and clears Err at its end.
Option Strict Off
Option Explicit On
Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

    '頭名設定
    Private Sub DispInit_Hedar(ByVal enTaget As genumOptMain)

        ' With Resume Next, a grid call that fails is skipped and setup goes on with the next
        ' statement, so one bad column or style setting does not stop the rest of the layout.
        On Error Resume Next        'エラーの場合次へ

        Const cnTitle As Short = 0

        With _vsgHeder_1
            .Rows.Count = cnTitle + 1                           '行数
            .Rows(cnTitle).Height = gGridHeight * 2              'SGのサイズ
            ' RestrictRows, with merging switched on for the title row, joins neighbouring cells
            ' that hold equal text into one heading. That is why 工種名 is written into columns 1 to
            ' 4 and 数 量 into columns 8 and 9: each shows as a single merged title.
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictRows     '結合モード
            .Rows(cnTitle).AllowMerging = True                   '行ごとに変更できる
            .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter   '固定数列の書式を設定する 中央
            'タイトル表示
            '再設定
            .Item(0, 0) = ""
            .Item(0, 1) = "工種名"
            .Item(0, 2) = "工種名"
            .Item(0, 3) = "工種名"
            .Item(0, 4) = "工種名"
            .Item(0, 5) = "名　　　称"
            .Item(0, 6) = "規　　　格"
            .Item(0, 7) = "単位"
            '積算値
            .Item(0, 8) = "数 量"
            .Item(0, 9) = "数 量"
            .Item(0, 10) = "単　価"
            .Item(0, 11) = "金　額"
            '備考
            .Item(0, 17) = "摘 要1"
            .Item(0, 18) = "摘　要"
            .Item(0, 19) = "雑費"

            .Item(0, 12) = "ﾕﾆｯﾄﾌﾟﾗｲｽ"
            .Item(0, 13) = "金　額"
            .Item(0, 14) = "直接工事費"
            ' The vbCrLf splits this title over two lines, and the double-height title row set
            ' above has room for both.
            .Item(0, 15) = "共通仮設費" & vbCrLf & "(一部)"
            .Item(0, 16) = "現場管理費"

            ' Column 19 is shown only when the target is eVal or eValInp. Columns 12 to 16 below
            ' are hidden for every target, even though titles are written for them above.
            .Cols(19).Visible = enTaget = genumOptMain.eVal Or enTaget = genumOptMain.eValInp
            'タイトル体系で設定
            .Cols(12).Visible = False    'ユニットプライス
            .Cols(13).Visible = False    '金額
            .Cols(14).Visible = False    '直接工事費
            .Cols(15).Visible = False    '共通仮設費
            .Cols(16).Visible = False    '現場管理費
            'タイトルサイズの設定
            Call StartColWidthSet(enTaget)
            Call StartColSizeSet(enTaget)

            '配置を設定
            Dim nCol As Short
            ' Alignment is chosen by column Name, not by position, so a column whose Name is not
            ' in these lists is left aligned. Quantity, price and total columns go right, and the
            ' unit column goes to the centre.
            For nCol = 0 To .Cols.Count - 1
                Select Case .Cols(nCol).Name
                    Case "No", "IntQuant", "ReQuant", "Price", "Total", "Quant1", "Price1", "Total1", "Quant2", "Price2", "Total2", "Quant3", "Price3", "Total3", "Quant4", "Price4", "Total4", "FPrice"   '右寄せ
                        .Cols(nCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                    Case "Unit"
                        .Cols(nCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    Case Else
                        .Cols(nCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                End Select
            Next

        End With

        '明細設定
        Call vsgHeder_AfterUserResize(_vsgHeder_1, New C1.Win.C1FlexGrid.RowColEventArgs(0, 0))

        ' Clearing here drops any error raised by the steps above, including the AfterUserResize
        ' call, so a stale Err.Number does not reach the caller.
        If Err.Number Then Call Err.Clear()

    End Sub

    '頭名設定
    Private Sub DispInit_GridHead_0(ByRef enTaget As genumOptMain, ByRef nIndex As Short)

        On Error Resume Next        'エラーの場合次へ

        ' This grid's row count, gGridRows(enTaget), sets how many detail lines the form shows.
        ' GridHead_1 derives its own row count from the same value.
        With _GridHead_0
            '行数/列数
            .Rows.Count = gGridRows(enTaget)    '行数
            '名前
            .Item(0, 0) = "" : .Cols(0).Name = "No"
            ' The alignment loop below finds columns by these Names, so renaming a column changes
            ' how it is aligned.
            .Item(0, 1) = "Code" : .Cols(1).Name = "Code"
            .Item(0, 2) = "ReCode" : .Cols(2).Name = "ReCode"
            .Item(0, 3) = "NowCode" : .Cols(3).Name = "NowCode"
            .Item(0, 4) = "工種名" : .Cols(4).Name = "Level1"
            .Item(0, 5) = "工種名" : .Cols(5).Name = "Level2"
            .Item(0, 6) = "工種名" : .Cols(6).Name = "Level3"
            .Item(0, 7) = "工種名" : .Cols(7).Name = "Level4"
            .Item(0, 8) = "名　　　称" : .Cols(8).Name = "Name"
            .Item(0, 9) = "規　　　格" : .Cols(9).Name = "Stand"
            .Item(0, 10) = "単位" : .Cols(10).Name = "Unit"

            'サイズの設定
            Call SetGridAllColWidth(.Cols, 0)  '列幅の設定
            ' Every row, the title row included, gets double height. GridHead_1 and GridHead_2
            ' size their rows so that they add up to this height for each line.
            Call SetGridAllRowHeight(.Rows, gGridHeight * 2)    '行の高さの設定
            ' The grid is passed to NumberSet through a local variable, and the local is then
            ' stored back. If NumberSet leaves the variable pointing at another grid object, that
            ' object becomes _GridHead_0.
            Dim objSet As C1.Win.C1FlexGrid.C1FlexGrid
            objSet = _GridHead_0
            Call NumberSet(objSet)  '見出し版の設定
            _GridHead_0 = objSet

            Call SetGridHeadBackColor(1, 0, 0, enTaget) '色設定
            .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter    '固定数列の書式を設定する 中央

            '配置を設定
            Dim nCol As Short
            For nCol = 0 To .Cols.Count - 1
                Select Case .Cols(nCol).Name
                    Case "Name", "Stand"   '左寄せ
                        ' Name and Stand sit at the top of their double-height cells instead of
                        ' being centred.
                        .Cols(nCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                    Case "Unit"                '中央
                        .Cols(nCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    Case "No"   '右寄せ
                        .Cols(nCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                    Case Else
                        .Cols(nCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                End Select
            Next
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom    '結合モード

        End With

        '例外ヘルプ
        If Err.Number Then Call Err.Clear()

    End Sub
    '頭名設定
    Private Sub DispInit_GridHead_1(ByRef enTaget As genumOptMain, ByRef nIndex As Short)

        On Error Resume Next        'エラーの場合次へ

        Dim nRow As Short
        Dim nIdx As Short       'ｶﾗﾑ index

        ' This grid has two rows for each detail line of GridHead_0. With gGridRows = 11,
        ' GridHead_0 has the title row plus 10 lines, and this grid gets 11*2-1 = 21 rows: the
        ' title row plus 20.
        With _GridHead_1
            '行数/列数
            .Rows.Count = gGridRows(enTaget) * 2 - 1   '行数
            '先頭固定部分
            '名前
            nIdx = 0
            ' Columns are numbered by counting up nIdx, so inserting one here shifts the index of
            ' every column after it. Lookups by Name, such as Cols("ReQuant") below, are not
            ' affected.
            .Item(0, nIdx) = "数 量" : .Cols(nIdx).Name = "IntQuant"    '数量

            nIdx = nIdx + 1
            .Item(0, nIdx) = "数 量" : .Cols(nIdx).Name = "ReQuant"    '数量

            nIdx = nIdx + 1
            .Item(0, nIdx) = "単　価" : .Cols(nIdx).Name = "Price"    '単価

            nIdx = nIdx + 1
            .Item(0, nIdx) = "金　額" : .Cols(nIdx).Name = "Total"

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(標準)数量" : .Cols(nIdx).Name = "Quant1"    '数量

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(標準)単価" : .Cols(nIdx).Name = "Price1"    '単価

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(標準)金額" : .Cols(nIdx).Name = "Total1"

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(実行)数量" : .Cols(nIdx).Name = "Quant2"    '数量

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(実行)単価" : .Cols(nIdx).Name = "Price2"    '単価

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(実行)金額" : .Cols(nIdx).Name = "Total2"


            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備1)数量" : .Cols(nIdx).Name = "Quant3"    '数量

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備1)単価" : .Cols(nIdx).Name = "Price3"    '単価

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備1)金額" : .Cols(nIdx).Name = "Total3"


            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備2)数量" : .Cols(nIdx).Name = "Quant4"    '数量

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備2)単価" : .Cols(nIdx).Name = "Price4"    '単価

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備2)金額" : .Cols(nIdx).Name = "Total4"


            'サイズの設定
            Select Case gMoveWay(enSeisanWaySelect.eshoMoveRow) 'カーソル移動法
                ' In horizontal-move mode only the odd rows are shown, each at double height, and
                ' the even rows are collapsed to zero height. Row 2k-1 then lines up with line k
                ' of GridHead_0. Otherwise both rows of a pair are single height, and together
                ' they match one double-height line.
                Case genumOTMoveWay.eColMove    '横移動
                    For nRow = 1 To .Rows.Count - 1    '行数,明細行数,
                        Select Case nRow Mod 2
                            Case 1      '標準数量行
                                .Rows(nRow).Height = gGridHeight * 2    '行の高さの設定
                            Case Else   '標準以外行
                                .Rows(nRow).Height = 0    '行の高さの設定
                        End Select
                    Next nRow
                Case Else
                    Call SetGridAllRowHeight(.Rows, gGridHeight)  '行の高
            End Select
            Call SetGridAllColWidth(.Cols, 0)  '列幅の設定
            ' This is set after the row heights above, so the title row ends at double height and
            ' matches GridHead_0's title row, whichever branch ran.
            .Rows(0).Height = gGridHeight * 2     '行の高さの設定


            .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter    '固定数列の書式を設定する 中央
            ' Every cell defaults to right alignment. Only ReQuant is switched back to left below.
            .Styles.Normal.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter   '数値の書式を設定する 右寄せ

            .Cols("ReQuant").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            ' With this .NET pattern, 1234567.8 shows as 1,234,568 and a zero total shows as an
            ' empty cell. Only the display is changed.
            .Cols("Total").Format = "#,###"  '頭画面の金額のみ４捨５入
        End With

        '例外ヘルプ
        If Err.Number Then Call Err.Clear()

    End Sub

    '頭名設定
    Private Sub DispInit_GridHead_2(ByRef enTaget As genumOptMain, ByRef nIndex As Short)

        On Error Resume Next        'エラーの場合次へ

        Dim nRow As Short
        Dim nIdx As Short       'ｶﾗﾑ index

        With _GridHead_2
            '行数/列数
            .Rows.Count = _GridHead_1.Rows.Count    '行数
            .Styles.Normal.WordWrap = False    'フォントをラップしない
            ' Long remarks stay on one line, and the last column stretches over any width left in
            ' the grid.
            .ExtendLastCol = True   '最後のコラムを拡張する

            '先頭固定部分
            '名前
            nIdx = 0
            .Item(0, nIdx) = "摘 要1" : .Cols(nIdx).Name = "OutLine1"    '摘要１

            nIdx = nIdx + 1
            .Item(0, nIdx) = "摘 要2" : .Cols(nIdx).Name = "OutLine2"    '摘要２

            nIdx = nIdx + 1
            .Item(0, nIdx) = "予備" : .Cols(nIdx).Name = "Yobi"    '予備

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(標準)摘要1" : .Cols(nIdx).Name = "Out1"    '摘要１

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(標準)摘要2" : .Cols(nIdx).Name = "Out2"    '摘要２

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(実行)摘要1" : .Cols(nIdx).Name = "Out3"    '摘要１

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(実行)摘要2" : .Cols(nIdx).Name = "Out4"    '摘要２


            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備1)摘要1" : .Cols(nIdx).Name = "Out5"    '摘要１

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備1)摘要2" : .Cols(nIdx).Name = "Out6"    '摘要２

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備2)摘要1" : .Cols(nIdx).Name = "Out7"    '摘要１

            nIdx = nIdx + 1
            .Item(0, nIdx) = "(予備2)摘要2" : .Cols(nIdx).Name = "Out8"    '摘要２


            nIdx = nIdx + 1
            .Item(0, nIdx) = "規格1" : .Cols(nIdx).Name = "Stand1"    '規格


            nIdx = nIdx + 1
            .Item(0, nIdx) = "規格2" : .Cols(nIdx).Name = "Stand2"    '規格

            nIdx = nIdx + 1
            .Item(0, nIdx) = "ﾕｰｻﾞｰｺｰﾄﾞ" : .Cols(nIdx).Name = "User"    'ユーザーコード

            nIdx = nIdx + 1
            .Item(0, nIdx) = "参考文献" : .Cols(nIdx).Name = "Book"

            nIdx = nIdx + 1
            .Item(0, nIdx) = "複合単価" : .Cols(nIdx).Name = "FPrice"

            nIdx = nIdx + 1
            .Item(0, nIdx) = "更新日付" : .Cols(nIdx).Name = "KDate"    '更新日付

            '配置
            .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter    '固定数列の書式を設定する 中央
            .Styles.Normal.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter     '左詰め

            'サイズの設定
            Call SetGridAllColWidth(.Cols, 0)  '列幅の設定
            ' This uses the same odd and even row-height scheme as GridHead_1, so rows in the two
            ' grids stay level side by side.
            Select Case gMoveWay(enSeisanWaySelect.eshoMoveRow) 'カーソル移動法
                Case genumOTMoveWay.eColMove    '横移動
                    For nRow = 1 To .Rows.Count - 1    '行数,明細行数,
                        Select Case nRow Mod 2
                            Case 1      '標準数量行
                                .Rows(nRow).Height = gGridHeight * 2    '行の高さの設定
                            Case Else   '標準以外行
                                .Rows(nRow).Height = 0    '行の高さの設定
                        End Select
                    Next nRow
                Case Else
                    Call SetGridAllRowHeight(.Rows, gGridHeight)  '行の高
            End Select
            ' This is set after the scheme above, so the title row ends at double height.
            .Rows(0).Height = gGridHeight * 2     '行の高さの設定
        End With

        '例外ヘルプ
        If Err.Number Then Call Err.Clear()

    End Sub

    'その他設定（１ｃｏｌ）
    Private Sub ReSize_工種内訳書(ByRef enTaget As genumOptMain, ByRef nIndex As Short)

        On Error Resume Next        'エラーの場合次へ

        Dim Rect As System.Drawing.Rectangle

        '品名・数量
        Rect.X = 0
        Rect.Y = 0
        Rect.Width = 0
        ' GridHead_0 gets zero width and the full height of the frame. Its height is then used as
        ' the height of the other two grids.
        Rect.Height = _fraMain_1.Height - Rect.Y
        _GridHead_0.SetBounds(Rect.X, Rect.Y, Rect.Width, Rect.Height)
        '単価・金額
        Rect.X = 0
        ' This reads GridHead_0's position right after it was set, so these blocks must stay in
        ' this order.
        Rect.Y = _GridHead_0.Top
        Rect.Width = 0
        Rect.Height = _GridHead_0.Height
        _GridHead_1.SetBounds(Rect.X, Rect.Y, Rect.Width, Rect.Height)
        '備考
        Rect.X = _GridHead_1.Left
        Rect.Y = _GridHead_0.Top
        Rect.Width = _fraMain_1.Width - _GridHead_1.Left
        Rect.Height = _GridHead_0.Height
        _GridHead_2.SetBounds(Rect.X, Rect.Y, Rect.Width, Rect.Height)
        '頭
        Rect.X = 0
        Rect.Y = _GridHead_0.Top
        ' The title grid stops one scroll-bar width short of the frame's right edge. Its height is
        ' its single title row, gGridHeight*2 as set in DispInit_Hedar, which equals the title
        ' rows of the detail grids.
        Rect.Width = _fraMain_1.Width - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        Rect.Height = _vsgHeder_1.Rows(0).Height
        _vsgHeder_1.SetBounds(Rect.X, Rect.Y, Rect.Width, Rect.Height)
        ' Raising it puts the merged titles in front of its sibling controls.
        _vsgHeder_1.BringToFront()  '最前面へ

        '例外ヘルプ
        If Err.Number Then Call Err.Clear()

    End Sub

    ' Under Mono the raise above, made while the form loads, does not reach the shown window; it is made again once shown.
    Private Sub frmHead_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Sending it to the back and then raising it again leaves the title grid in front, where
        ' ReSize_工種内訳書 placed it.
        _vsgHeder_1.SendToBack()
        _vsgHeder_1.BringToFront()
    End Sub

End Class

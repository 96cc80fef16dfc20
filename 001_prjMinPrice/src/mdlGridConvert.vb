' Helper routines for C1FlexGrid cells, columns and rows. Most cell setters take a range
' r1,c1,r2,c2 in which a 0 end means the start cell, swap reversed corners, then visit each cell.
' Colors and text alignment are not set on cells directly. They become elements of a style name
' joined by "_" (LEVEL1 to LEVEL4, NIDAN, BC:, RED, FC:, TA:); SetGridStyle merges these with the
' cell's current style name, SortStyleName puts them into one canonical order, and MakeGridStyle
' turns that name into a grid style shared by every cell with the same name. The other routines
' read back colors and user data, size the grid from its visible rows and columns, handle edit and
' clipboard keys, and paint extra lines during owner drawing; many of them swallow exceptions and
' stop without telling the caller.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Drawing

''' <summary>
''' Holds no fields of its own; all state lives in the grids and collections passed in, chiefly in
''' each grid's Styles collection.
''' </summary>
Module mdlGridConvert

    '-----------------------------------------------------
    '機能:指定された名前のカラムが存在するかチェックする
    '引数:colsTarget＝　チェック対象とするカラムコレクション
    '    :sName ＝ チェックするカラム名
    '戻値:カラムが存在する場合True,それ以外の場合False
    '備考:
    'cols.Item(カラム名)がエラーにならないかチェックする関数
    Public Function CheckExistColName(ByVal colsTarget As ColumnCollection, ByVal sName As String) As Boolean
        ' Starts False, so an empty collection, or one with no column of that name, gives False.
        Dim bResult As Boolean = False          '戻り値

        Dim tCol As Column                      '操作対象カラム

        ' Linear scan comparing each column's Name with sName through the = operator; the first
        ' match ends the loop.
        For Each tCol In colsTarget
            If tCol.Name = sName Then
                bResult = True
                Exit For
            End If
        Next   'tCol

        CheckExistColName = bResult
    End Function

    '-----------------------------------------------------
    '機能:指定した位置にカーソルが移動可能か判定する（例外のおそれあり）
    '引数:gridTarget＝　判定対象エリア
    '    :lRow ＝ 判定位置の行
    '    :lCol ＝ 判定位置の列
    '戻値:判定位置が有効範囲の場合True,範囲外の場合False
    '備考:例外が発生した場合はFalseが戻る
    '
    Public Function CheckGridEnablePos(ByVal gridTarget As C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As Boolean
        Dim bResult As Boolean = False      '戻値

        Try
            ' Accepts rows from Rows.Fixed up to Rows.Count - 2, and columns likewise, so the last
            ' row and the last column are excluded: with 10 rows and 1 fixed row, rows 1 to 8 pass
            ' and row 9 fails. And does not short-circuit, so all four comparisons run.
            bResult = (lRow >= gridTarget.Rows.Fixed And lRow < gridTarget.Rows.Count - 1) And (lCol >= gridTarget.Cols.Fixed And lCol < gridTarget.Cols.Count - 1)
        Catch ex As Exception
            ' Any exception, such as one from a Nothing grid, yields False instead of propagating.
            bResult = False
            Err.Clear()
        End Try

        CheckGridEnablePos = bResult
    End Function

    Public Sub SetGridForeColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        ' The OLE overloads convert an OLE color integer with ColorTranslator.FromOle and pass it
        ' on; the shorter overload targets the single cell r1,c1.
        SetGridForeColor(grid, r1, c1, r2, c2, ColorTranslator.FromOle(oleColor))
    End Sub
    Public Sub SetGridForeColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal oleColor As Integer)
        SetGridForeColor(grid, r1, c1, r1, c1, ColorTranslator.FromOle(oleColor))
    End Sub

    '機能: 指定セルの前景色を設定する。r2,c2に0が渡された場合は単セル
    Public Sub SetGridForeColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As Color)
        ' A 0 end means the range ends at its start cell, so row 0 or column 0 can never be a
        ' range end: r1 = 3 with r2 = 0 touches row 3 only, not rows 0 to 3.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sr, sc As Integer

        ' Reversed corners are swapped so the ascending For loops below still run; sr and sc serve
        ' as swap temporaries before they become loop counters.
        If r1 > r2 Then
            sr = r1
            r1 = r2
            r2 = sr
        End If
        If c1 > c2 Then
            sc = c1
            c1 = c2
            c2 = sc
        End If

        For sr = r1 To r2
            For sc = c1 To c2
                ' Each cell gets a one-element name such as "_FC:255" for Color.Red, whose OLE
                ' value is 255. SetGridStyle merges it with the cell's existing elements, and the
                ' new fore color replaces any older RED or FC: element. There is no Try here, but
                ' SetGridStyle catches its own errors.
                SetGridStyle(grid, sr, sc, "_FC:" & ColorTranslator.ToOle(systemColor))
            Next
        Next

    End Sub
    Public Sub SetGridForeColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal systemColor As Color)
        SetGridForeColor(grid, r1, c1, r1, c1, systemColor)
    End Sub

    Public Sub SetGridForeColorClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        Dim sr, sc As Integer
        Dim cr As C1.Win.C1FlexGrid.CellRange

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            sr = r1
            r1 = r2
            r2 = sr
        End If
        If c1 > c2 Then
            sc = c1
            c1 = c2
            c2 = sc
        End If

        Try
            For sr = r1 To r2
                For sc = c1 To c2
                    ' Clear acts on the CellStyle object itself. SetGridStyle gives every cell
                    ' with the same style name that same object, so cells sharing it lose their
                    ' fore color too, and the style's name still holds its FC: or RED element.
                    cr = grid.GetCellRange(sr, sc)
                    If Not cr.Style Is Nothing Then
                        cr.Style.Clear(StyleElementFlags.ForeColor)
                    End If
                Next
            Next
        Catch ex As Exception
            ' An exception ends the loop at that cell; cells already processed keep the change and
            ' the caller is not told.
            Err.Clear()
        End Try
    End Sub

    Public Sub SetGridBackColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        SetGridBackColor(grid, r1, c1, r2, c2, ColorTranslator.FromOle(oleColor))
    End Sub
    Public Sub SetGridBackColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal oleColor As Integer)
        SetGridBackColor(grid, r1, c1, r1, c1, ColorTranslator.FromOle(oleColor))
    End Sub

    '機能: 指定セルの背景色を設定する。r2,c2に0が渡された場合は単セル
    Public Sub SetGridBackColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As Color)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sr, sc As Integer

        If r1 > r2 Then
            sr = r1
            r1 = r2
            r2 = sr
        End If
        If c1 > c2 Then
            sc = c1
            c1 = c2
            c2 = sc
        End If

        Try
            For sr = r1 To r2
                For sc = c1 To c2
                    ' The "_BC:" element is in the same group as LEVEL1 to LEVEL4 and NIDAN in
                    ' SortStyleName, so it replaces whichever of those the cell had: a
                    ' "LEVEL1_RED" cell becomes "BC:255_RED" for Color.Red.
                    SetGridStyle(grid, sr, sc, "_BC:" & ColorTranslator.ToOle(systemColor))
                Next
            Next
        Catch ex As Exception
            Err.Clear()
        End Try
    End Sub

    Public Sub SetGridBackColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal systemColor As Color)
        SetGridBackColor(grid, r1, c1, r1, c1, systemColor)
    End Sub

    Public Sub SetGridBackColorClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        Dim sr, sc As Integer
        Dim cr As C1.Win.C1FlexGrid.CellRange

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            sr = r1
            r1 = r2
            r2 = sr
        End If
        If c1 > c2 Then
            sc = c1
            c1 = c2
            c2 = sc
        End If

        Try
            For sr = r1 To r2
                For sc = c1 To c2
                    cr = grid.GetCellRange(sr, sc)
                    If Not cr.Style Is Nothing Then
                        ' Styles are shared by name, so the cell is given the style named by its
                        ' other elements instead of clearing the shared one.
                        Dim sCellStyleName As String = ""
                        ' Drops every background element (LEVEL*, NIDAN, BC:) and keeps the rest;
                        ' for "LEVEL2_RED_TA:RC" the loop builds "_RED_TA:RC", which SortStyleName
                        ' turns into "RED_TA:RC".
                        For Each sElement As String In Split(cr.Style.Name.ToUpper, "_")
                            Select Case True
                                Case sElement.StartsWith("LEVEL"), sElement = "NIDAN", sElement.StartsWith("BC:")
                                Case Else
                                    sCellStyleName = sCellStyleName & "_" & sElement
                            End Select
                        Next
                        sCellStyleName = SortStyleName(sCellStyleName)
                        ' The cell first loses its style, so SetGridStyle finds no existing style
                        ' and takes only the reduced name instead of merging the background back
                        ' in. When nothing is left, as for "LEVEL1" alone, the cell stays without
                        ' a style.
                        cr.Style = Nothing
                        If sCellStyleName.Length > 0 Then SetGridStyle(grid, sr, sc, sCellStyleName)
                    End If
                Next
            Next
        Catch ex As Exception
            Err.Clear()
        End Try
    End Sub

    Public Sub SetGridBackColorClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer)
        SetGridBackColorClear(grid, r1, c1, r1, c1)
    End Sub

    '機能:FlexGridのセルに金額や数量などをセットする。
    '    ：右寄せ、1000円区切り
    '引数:grid＝　セル範囲を含むフレックスグリッド
    '    :r1,c1,r2,c2=セル範囲（r2,c2が0の場合は単セル）
    '戻値:なし
    '備考:コンマ区切りのデータ型
    '
    Public Sub SetGridNumeric(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal c As Decimal)
        'パラメータ指定がなければ単セル
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sx, sy As Integer      'セル移動用カウンタ

        'ソートしておく
        If r1 > r2 Then
            sy = r1
            r1 = r2
            r2 = sy
        End If
        If c1 > c2 Then
            sx = c1
            c1 = c2
            c2 = sx
        End If

        'セル範囲ループ
        For sy = r1 To r2
            For sx = c1 To c2
                ' Every cell in the range receives the same Decimal through Item; there is no Try,
                ' so an index outside the grid raises to the caller.
                grid.Item(sy, sx) = c
            Next    'x
        Next    'y
    End Sub

    ''' <summary>
    ''' Same range handling as SetGridNumeric, writing the same String to each cell, with no Try
    ''' either.
    ''' </summary>
    Public Sub SetGridText(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal s As String)
        'パラメータ指定がなければ単セル
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sx, sy As Integer      'セル移動用カウンタ

        'ソートしておく
        If r1 > r2 Then
            sy = r1
            r1 = r2
            r2 = sy
        End If
        If c1 > c2 Then
            sx = c1
            c1 = c2
            c2 = sx
        End If

        'セル範囲ループ
        For sy = r1 To r2
            For sx = c1 To c2
                grid.Item(sy, sx) = s
            Next    'x
        Next    'y
    End Sub

    '機能:FlexGridの指定されたセルにテキストのアライメントを設定する
    '引数:grid＝　FlexGrid
    '    textAlignValue ＝ アライメント
    '    :r1, c1 ＝ アライメントを設定するセル。範囲指定の場合には左上端
    '    :r2, c2 ＝ 範囲の右下端のセル。0の場合は単セル
    '戻値:なし
    '備考:未対応のアライメントが指定された場合は何もしない
Public Sub SetGridTextAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal textAlignValue As TextAlignEnum)
    SetGridTextAlign(grid, r1, c1, r1, c1, textAlignValue)
End Sub
Public Sub SetGridTextAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal textAlignValue As TextAlignEnum)
    Dim sx, sy As Integer      'セル移動用カウンタ

    Dim sTextAlign As String = ""

    ' The alignment is reduced to a two-letter code that MakeGridStyle maps back in its TA:
    ' branch; a value outside these twelve leaves every cell untouched.
    Select Case textAlignValue
        Case TextAlignEnum.CenterBottom
            sTextAlign = "CB"
        Case TextAlignEnum.CenterCenter
            sTextAlign = "CC"
        Case TextAlignEnum.CenterTop
            sTextAlign = "CT"
        Case TextAlignEnum.GeneralBottom
            sTextAlign = "GB"
        Case TextAlignEnum.GeneralCenter
            sTextAlign = "GC"
        Case TextAlignEnum.GeneralTop
            sTextAlign = "GT"
        Case TextAlignEnum.LeftBottom
            sTextAlign = "LB"
        Case TextAlignEnum.LeftCenter
            sTextAlign = "LC"
        Case TextAlignEnum.LeftTop
            sTextAlign = "LT"
        Case TextAlignEnum.RightBottom
            sTextAlign = "RB"
        Case TextAlignEnum.RightCenter
            sTextAlign = "RC"
        Case TextAlignEnum.RightTop
            sTextAlign = "RT"
        Case Else
            Exit Sub
    End Select

    'パラメータ指定がなければ単セル
    If r2 = 0 Then r2 = r1
    If c2 = 0 Then c2 = c1

    'ソートしておく
    If r1 > r2 Then
        sy = r1
        r1 = r2
        r2 = sy
    End If
    If c1 > c2 Then
        sx = c1
        c1 = c2
        c2 = sx
    End If

    'セル範囲ループ
    For sy = r1 To r2
        For sx = c1 To c2
            ' SetGridStyle puts the new element before the old ones, and SortStyleName keeps the
            ' first TA: it meets, so the new code replaces the old: an existing "TA:LC" plus
            ' "_TA:RC" ends as "TA:RC".
            SetGridStyle(grid, sy, sx, "_TA:" & sTextAlign)
        Next    'x
    Next    'y
End Sub

    '機能:FlexGridの指定されたセルに文字効果を設定する
    '引数:grid＝　FlexGrid
    '   :r1, c1 ＝ 文字属性を設定するセル。範囲指定の場合には左上端
    '   :r2, c2 ＝ 範囲の右下端のセル
    Public Sub SetGridTextEffect(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal textEffectValue As TextEffectEnum)
        SetGridTextEffect(grid, r1, c1, r1, c1, textEffectValue)
    End Sub
    Public Sub SetGridTextEffect(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal textEffectValue As TextEffectEnum)
        'パラメータ指定がなければ単セル
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sx, sy As Integer      'セル移動用カウンタ
        Dim cr As C1.Win.C1FlexGrid.CellRange

        'ソートしておく
        If r1 > r2 Then
            sy = r1
            r1 = r2
            r2 = sy
        End If
        If c1 > c2 Then
            sx = c1
            c1 = c2
            c2 = sx
        End If

        Try
            'セル範囲ループ
            For sy = r1 To r2
                For sx = c1 To c2
                    cr = grid.GetCellRange(sy, sx)
                    ' TextEffect goes straight onto the style returned by StyleNew instead of
                    ' becoming a style-name element, so SortStyleName and MakeGridStyle never see
                    ' it.
                    cr.StyleNew.TextEffect = textEffectValue
                Next    'x
            Next    'y
        Catch ex As Exception
            Err.Clear()
        End Try
    End Sub


    '機能:FlexGridの指定されたセルにイメージアラインメント属性を設定する
    '引数:grid＝　FlexGrid
    '   :r1, c1 ＝ 表示スタイルを設定するセル。範囲指定の場合には左上端
    '   :r2, c2 ＝ 範囲の右下端のセル
    Public Sub SetGridImageAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal ImageAlignValue As ImageAlignEnum)
        SetGridImageAlign(grid, r1, c1, r1, c1, ImageAlignValue)
    End Sub
    Public Sub SetGridImageAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal ImageAlignValue As ImageAlignEnum)
        'パラメータ指定がなければ単セル
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sx, sy As Integer      'セル移動用カウンタ
        Dim cr As C1.Win.C1FlexGrid.CellRange

        'ソートしておく
        If r1 > r2 Then
            sy = r1
            r1 = r2
            r2 = sy
        End If
        If c1 > c2 Then
            sx = c1
            c1 = c2
            c2 = sx
        End If

        Try
            'セル範囲ループ
            For sy = r1 To r2
                For sx = c1 To c2
                    cr = grid.GetCellRange(sy, sx)
                    ' As in SetGridTextEffect, the property is set through StyleNew and is not
                    ' carried in any style name.
                    cr.StyleNew.ImageAlign = ImageAlignValue
                Next    'x
            Next    'y
        Catch ex As Exception
            Err.Clear()
        End Try
    End Sub

    '機能:グリッドのフォントを設定する
    '引数:grid＝　FlexGrid
    '   :r1, c1 ＝ 表示スタイルを設定するセル。範囲指定の場合には左上端
    '   :r2, c2 ＝ 範囲の右下端のセル
    '   :sFontName, wFontSize, nFontStyle = フォントの属性
    '       　値の入っていないものには元のスタイルが適用される
    Public Sub SetGridFont(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, _
                           Optional ByVal sFontName As String = "", _
                           Optional ByVal wFontSize As Single = -1, _
                           Optional ByVal nFontStyle As Drawing.FontStyle = -1)
        SetGridFont(grid, r1, c1, r1, c1, sFontName, wFontSize, nFontStyle)
    End Sub
    Public Sub SetGridFont(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, _
                           Optional ByVal sFontName As String = "", _
                           Optional ByVal wFontSize As Single = -1, _
                           Optional ByVal nFontStyle As Drawing.FontStyle = -1)
        Dim cr As C1.Win.C1FlexGrid.CellRange
        Dim ft As Font

        'パラメータ指定がなければ単セル
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sx, sy As Integer      'セル移動用カウンタ

        'ソートしておく
        If r1 > r2 Then
            sy = r1
            r1 = r2
            r2 = sy
        End If
        If c1 > c2 Then
            sx = c1
            c1 = c2
            c2 = sx
        End If

        ' Missing font parts come from the displayed font of the top-left cell only. These lines
        ' sit outside the Try, so a bad r1,c1 or a failing Font constructor reaches the caller.
        cr = grid.GetCellRange(r1, c1)

        ' "" and -1 mean "not given": SetGridFont(grid, 2, 3, wFontSize:=12) takes the name and
        ' style from cell (2,3)'s StyleDisplay.Font and changes only the size, to 12.
        If sFontName = "" Then sFontName = cr.StyleDisplay.Font.Name
        If wFontSize = -1 Then wFontSize = cr.StyleDisplay.Font.Size
        If nFontStyle = -1 Then nFontStyle = cr.StyleDisplay.Font.Style
        ft = New Font(sFontName, wFontSize, nFontStyle)

        Try
            'セル範囲ループ
            For sy = r1 To r2
                For sx = c1 To c2
                    cr = grid.GetCellRange(sy, sx)
                    ' Every cell in the range receives the same Font instance, and this routine
                    ' does not dispose it; like text effects, the font is not part of any style
                    ' name.
                    cr.StyleNew.Font = ft
                Next    'x
            Next    'y
        Catch ex As Exception
            Err.Clear()
        End Try
    End Sub

    '機能:FlexGridの指定されたセルに枠線（ボーダー）を設定する
    '引数:grid＝　FlexGrid
    '    color   ＝ ラインカラー
    '    left　＝　左枠の幅。0の場合枠なし
    '    top　＝　上枠の幅。0の場合枠なし
    '    right　＝　右枠の幅。0の場合枠なし
    '    bottom　＝　下枠の幅。0の場合枠なし
    '    vertical = 枠内の垂直罫線の幅。0の場合表示なし
    '    horizontal = 枠内の水平罫線の幅。0の場合表示なし
    '   :r1, c1 ＝ 枠属性を設定するセル。範囲指定の場合には左上端
    '   :r2, c2 ＝ 範囲の右下端のセル
    '備考:処理は未実装
    Public Sub SetGridCellBorder(ByVal grid As C1FlexGrid, ByVal Color As System.Drawing.Color, _
        ByVal Left As Short, ByVal Top As Short, ByVal Right As Short, ByVal Bottom As Short, _
        ByVal Vertical As Short, ByVal Horizontal As Short, _
        Optional ByVal r1 As Integer = -1, Optional ByVal c1 As Integer = -1, _
        Optional ByVal r2 As Integer = -1, Optional ByVal c2 As Integer = -1)
    End Sub

    '機能:grid要素にユーザーデータを設定する
    '引数:grid＝　対象のグリッド
    '   :r1, c1 ＝ 属性を設定するセル。範囲指定の場合には左上端
    '   :r2, c2 ＝ 範囲の右下端のセル
    '   :sUserData = 設定する文字列データ
    Public Sub SetGridUserData(ByVal grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal sUserData As String)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim cr As C1.Win.C1FlexGrid.CellRange

        ' Unlike the other range setters, the corners are not swapped and there is no Try; the
        ' value is assigned once to the CellRange spanning r1,c1 to r2,c2 rather than cell by
        ' cell.
        cr = grid.GetCellRange(r1, c1, r2, c2)
        cr.UserData = sUserData
    End Sub
    Public Sub SetGridUserData(ByVal grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal sUserData As String)
        Call SetGridUserData(grid, r1, c1, r1, c1, sUserData)
    End Sub

    '機能:ユーザーデータを検索して最初にマッチした行位置を戻す
    '引数:grid＝検索対象のグリッド
    ' :strFind = 探したい文字列
    ' :rowStart = 開始行
    ' :caseSensitive =  大小文字を区別する場合True,しない場合False
    ' :fullMatch =  True の場合、文字列全体を検索する。False の場合、文字列の先頭部分だけ検索。
    ' :wrap = 折り返し検索の指定（未対応。True の場合はメッセージを表示する）
    '戻値:見つかった行位置。見つからなかった場合、-1が戻る
    Public Function FindRowUserData(ByVal grid As C1FlexGrid, ByVal strFind As String, ByVal rowStart As Integer, ByVal caseSensitive As Boolean, ByVal fullMatch As Boolean, ByVal wrap As Boolean) As Integer
        Dim iAns As Integer
        Dim i As Integer
        Dim strData As String

        ' With wrap set, a message box is shown, and the search still runs only from rowStart to
        ' the last row.
        If wrap = True Then
            MsgBox("wrap未作成")
        End If

        ' A negative start is clamped to row 0, so fixed rows are searched too unless rowStart
        ' skips them.
        If rowStart < 0 Then rowStart = 0

        For i = rowStart To grid.Rows.Count - 1
            ' Reads the row's own UserData through Rows(i), not the cell UserData that
            ' SetGridUserData writes and GetGridCellUserData reads.
            strData = ThatsNull(grid.Rows(i).UserData)
            If caseSensitive = False Then
                ' Both strings are uppercased on each pass; repeating this on strFind changes
                ' nothing after the first time.
                strData = strData.ToUpper
                strFind = strFind.ToUpper
            End If
            If fullMatch = False Then
                ' Prefix mode cuts the data to the search length, so "ABC" matches "ABCDEF"; data
                ' shorter than strFind is compared whole and cannot match. An empty strFind in
                ' prefix mode matches the first row searched.
                If strData.Length > strFind.Length Then
                    strData = Left(strData, strFind.Length)
                End If
            End If
            If strData = strFind Then
                Exit For
            End If
        Next

        ' With no match, the For loop leaves i at Rows.Count, or at rowStart when rowStart is
        ' already past the end, and both become -1: with 10 rows and no match, i ends at 10 and -1
        ' is returned.
        If i > grid.Rows.Count - 1 Then i = -1

        iAns = i

        FindRowUserData = iAns
    End Function

    '機能:grid列コレクションの各列にAllowMergingプロパティを設定する
    '引数:colCollection＝　設定の対象とする列コレクション
    '   :bColAllowMerging = 設定する値
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllColAllowMerging(ByVal colCollection As ColumnCollection, ByVal bColAllowMerging As Boolean)
        If Not colCollection Is Nothing Then
            Dim i As Integer

            ' Columns are set by index from 0, so fixed columns receive the value as well; a
            ' Nothing collection is skipped without error.
            For i = 0 To colCollection.Count - 1
                colCollection(i).AllowMerging = bColAllowMerging
            Next    'i
        End If
    End Sub

    '機能:grid列コレクションの各列にSortプロパティを設定する
    Public Sub SetGridAllColSort(ByVal colCollection As ColumnCollection, ByVal e As SortFlags)
        '置き換え済 

        If Not colCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To colCollection.Count - 1
                ' Each column, fixed ones included, gets the same SortFlags value.
                colCollection(i).Sort = e
            Next    'i
        End If
    End Sub

    '機能:grid列コレクションの各列にFixedAlignmentプロパティを設定する
    '引数:colCollection＝　設定の対象とする列コレクション
    '   :e = 設定する値
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllColTextAlignFixed(ByVal colCollection As ColumnCollection, ByVal e As TextAlignEnum)
        '置き換え済
        If Not colCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To colCollection.Count - 1
                ' TextAlignFixed is set on every column; it is a separate property from TextAlign,
                ' which SetGridAllColTextAlign sets.
                colCollection(i).TextAlignFixed = e
            Next    'i
        End If
    End Sub

    Public Sub SetGridAllColTextAlign(ByVal colCollection As ColumnCollection, ByVal e As TextAlignEnum)

        If Not colCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To colCollection.Count - 1
                colCollection(i).TextAlign = e
            Next    'i
        End If
    End Sub

    '機能:grid列コレクションの各列にWidthプロパティを設定する
    '引数:colCollection＝　設定の対象とする列コレクション
    '   :lColWidth = 設定する列幅
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllColWidth(ByVal colCollection As ColumnCollection, ByVal lColWidth As Integer)
        If Not colCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To colCollection.Count - 1
                ' Every column gets the same Width, fixed columns included.
                colCollection(i).Width = lColWidth
            Next    'i
        End If
    End Sub

    '機能:grid列コレクションの各列にVisibleプロパティを設定する
    '引数:colCollection＝　設定の対象とする列コレクション
    '   :bColVisible=　表示の可否
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllColVisible(ByVal colCollection As ColumnCollection, ByVal bColVisible As Boolean)
        If Not colCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To colCollection.Count - 1
                ' Hidden columns drop out of GetGridTotalColWidth, which sums only visible
                ' columns.
                colCollection(i).Visible = bColVisible
            Next    'i
        End If
    End Sub

    '機能:grid行コレクションの各行にAllowMergingプロパティを設定する
    '引数:rowCollection＝　設定の対象とする行コレクション
    '   :bRowAllowMerging = 設定する値
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllRowAllowMerging(ByVal rowCollection As RowCollection, ByVal bRowAllowMerging As Boolean)
        If Not rowCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To rowCollection.Count - 1
                ' Rows are visited by index from 0, fixed rows included; a Nothing collection is
                ' skipped.
                rowCollection(i).AllowMerging = bRowAllowMerging
            Next    'i
        End If
    End Sub

    '機能:grid行コレクションの各列にHeightプロパティを設定する
    '引数:rowCollection＝　設定の対象とする行コレクション
    '   :lRowHeight = 設定する行高さ
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllRowHeight(ByVal rowCollection As RowCollection, ByVal lRowHeight As Integer)
        If Not rowCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To rowCollection.Count - 1
                ' Every row gets the same Height; GetGridHeight later sums HeightDisplay of the
                ' visible rows.
                rowCollection(i).Height = lRowHeight
            Next    'i
        End If
    End Sub

    '機能:grid行コレクションの各行にIsNode プロパティを設定する
    '引数:rowCollection＝　設定の対象とする行コレクション
    '   :bRowIsNode = 設定する値
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllRowIsNode(ByVal rowCollection As RowCollection, ByVal bRowIsNode As Boolean)
        If Not rowCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To rowCollection.Count - 1
                rowCollection(i).IsNode = bRowIsNode
            Next    'i
        End If
    End Sub

    '機能:grid行コレクションの各列にVisibleプロパティを設定する
    '引数:rowCollection＝　設定の対象とする行コレクション
    '   :bRowVisible = 設定する値
    '戻値:
    '備考:あらかじめコレクション参照を作成しておかないと、グリッドから参照した場合、ロックがかかる
    Public Sub SetGridAllRowVisible(ByVal rowCollection As RowCollection, ByVal bRowVisible As Boolean)
        If Not rowCollection Is Nothing Then
            Dim i As Integer

            For i = 0 To rowCollection.Count - 1
                ' Hidden rows drop out of GetGridHeight, which counts only visible rows.
                rowCollection(i).Visible = bRowVisible
            Next    'i
        End If
    End Sub

    '機能:指定されたセルの背景色を取得する
    '引数:gridTarget＝　判定対象エリア
    '    :lRow ＝ 対象位置の行
    '    :lCol ＝ 対象位置の列
    '戻値:指定セルの背景色
    '備考：スタイルが設定されていない場合、デフォルトの背景色として通常色が戻される
    Public Function GetGridCellBackColor(ByRef gridTarget As C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As Color
        Dim colorResult As Color
        Dim cr As C1.Win.C1FlexGrid.CellRange

        '指定されたブロックを参照する
        Try
            cr = gridTarget.GetCellRange(lRow, lCol)
            ' A cell with its own style reports StyleDisplay.BackColor, the color it is drawn
            ' with; a cell without one reports the Normal style's color, without looking at any
            ' row or column style. Any exception returns White.
            If Not cr.Style Is Nothing Then
                colorResult = cr.StyleDisplay.BackColor
            Else
                colorResult = gridTarget.Styles.Normal.BackColor
            End If
        Catch ex As Exception
            colorResult = System.Drawing.Color.White
            Err.Clear()
        End Try

        Return colorResult
    End Function
    '機能:指定されたセルの前景色を取得する
    '引数:gridTarget＝　判定対象エリア
    '    :lRow ＝ 対象位置の行
    '    :lCol ＝ 対象位置の列
    '戻値:指定セルの前景色
    '備考：スタイルが設定されていない場合、デフォルトの前景色として通常色が戻される
    Public Function GetGridCellForeColor(ByRef gridTarget As C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As Color
        Dim colorResult As Color        '戻り値
        Dim cr As C1.Win.C1FlexGrid.CellRange

        '指定されたブロックを参照する
        cr = gridTarget.GetCellRange(lRow, lCol)
        ' Same rule as GetGridCellBackColor, but with no Try, so an invalid cell raises to the
        ' caller.
        If Not cr.Style Is Nothing Then
            colorResult = cr.StyleDisplay.ForeColor
        Else
            colorResult = gridTarget.Styles.Normal.ForeColor
        End If

        GetGridCellForeColor = colorResult
    End Function

    '機能:セルに設定されているユーザーデータを取得する
    '引数:grid=対象となるグリッドオブジェクト
    '   :lRow = セルの行位置
    '   :lCol = セルの列位置
    '戻値:ユーザーデータの値
    '備考:例外発生時、空の文字列が戻る
    Public Function GetGridCellUserData(ByRef grid As C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As String
        Dim sResult As String = ""

        Try
            ' Any exception gives an empty string instead of reaching the caller.
            sResult = ThatsNull(grid.GetCellRange(lRow, lCol).UserData)
        Catch ex As Exception
            sResult = ""
        End Try

        GetGridCellUserData = sResult
    End Function

    Public Function GetGridEdgeWidth(ByRef gridTarget As C1FlexGrid) As Integer
        Dim lResult As Integer          '関数の戻り値
        On Error Resume Next

        Dim gridProp As C1.Win.C1FlexGrid.Util.BaseControls.ScrollableControl

        ' The grid is read through its ScrollableControl base type to get BorderStyle; None counts
        ' 0, Fixed3D counts 2 and any other style 1, per edge.
        gridProp = gridTarget

        '枠線を含んだ表示領域の幅を取得
        Select Case gridProp.BorderStyle
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                lResult = 0
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                lResult = 2
            Case Else
                lResult = 1
        End Select

        Return lResult
    End Function

    Public Function GetGridEdgeHeight(ByRef gridTarget As C1FlexGrid) As Integer
        Dim lResult As Integer          '関数の戻り値
        On Error Resume Next

        Dim gridProp As C1.Win.C1FlexGrid.Util.BaseControls.ScrollableControl

        ' Same border rule as GetGridEdgeWidth, so both give the same value for a given grid.
        gridProp = gridTarget

        '枠線を含んだ表示領域の高さを取得
        Select Case gridProp.BorderStyle
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                lResult = 0
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                lResult = 2
            Case Else
                lResult = 1
        End Select

        Return lResult
    End Function

    Public Function GetGridHeight(ByRef gridTarget As C1FlexGrid) As Integer
        Dim lResult As Integer          '関数の戻り値
        On Error Resume Next

        Dim i As Integer                '数値カウンタ
        Dim c As Integer                '表示行の高さ合計

        With gridTarget
            For i = 0 To .Rows.Count - 1
                If .Rows(i).Visible Then
                    ' Only visible rows count, each through HeightDisplay.
                    c = c + .Rows(i).HeightDisplay
                End If
            Next
        End With
        ' The border is added for both top and bottom: 5 visible rows of 20 with a Fixed3D border
        ' give 100 + 2 * 2 = 104.
        lResult = c + GetGridEdgeHeight(gridTarget) * 2

        Return lResult
    End Function

    Public Function GetGridTotalColWidth(ByRef gridTarget As C1FlexGrid) As Integer
        Dim lResult As Integer          '関数の戻り値
        Dim i As Integer                '数値カウンタ
        Dim c As Integer                '表示列の幅合計

        On Error Resume Next

        With gridTarget
            For i = 0 To .Cols.Count - 1
                If .Cols(i).Visible Then
                    c = c + .Cols(i).WidthDisplay
                End If
            Next
        End With

        ' Built the same way from the visible columns' WidthDisplay, plus the border on the left
        ' and right sides.
        lResult = c + GetGridEdgeWidth(gridTarget) * 2
        Return lResult
    End Function

    '機能:クリップボードの取り扱い
    '引数:gridTarget=対象となるグリッドオブジェクト
    '   :e = キーイベントでやってきたKeyEventArgs
    '   :bAllowTab = TAB区切りのテキストの先頭要素だけを貼り付ける場合True
    '         : False の場合は分割を行わない。
    '戻値:なし
    '備考:
    Public Sub HandleGridClipBoard(ByVal gridTarget As C1FlexGrid, ByVal e As KeyEventArgs, Optional ByVal bAllowTab As Boolean = False)
        Dim bInputEnable As Boolean = False     '戻値
        Dim sWork As String                     '一時保存用文字列
        Dim bk As System.Windows.Forms.TextBox      '編集用ボックス
        Dim tCombo As System.Windows.Forms.ComboBox     'コンボボックス操作用
        Dim i As Integer                        'カウンタ用
        Dim strList As String() = Nothing       '文字列分割用

        ' Despite its name, bInputEnable set to True means the key is ignored: editing is off, or
        ' the cursor row or column lies in the fixed area or outside the grid.
        If gridTarget.AllowEditing = False Then bInputEnable = True
        If gridTarget.Row < gridTarget.Rows.Fixed Or gridTarget.Row >= gridTarget.Rows.Count Then bInputEnable = True
        If gridTarget.Col < gridTarget.Cols.Fixed Or gridTarget.Col >= gridTarget.Cols.Count Then bInputEnable = True

        If bInputEnable = False Then
            ' Return on a cell without a ComboList sends an End key through SendKeys, which goes
            ' to the active application rather than to this grid specifically.
            If e.KeyCode = Keys.Return AndAlso ThatsNull(gridTarget.ComboList).Length = 0 Then
                SendKeys.Send("{END}")
            ElseIf e.KeyCode = Keys.Delete And e.Shift = False Then
                '編集開始
                gridTarget.StartEditing()
                ' Delete without Shift opens the editor on the current cell and empties its text.
                gridTarget.Editor.Text = ""
            ElseIf e.KeyCode = Keys.C And e.Control Then
                ' The clipboard is cleared first, so copying an empty cell leaves the clipboard
                ' empty instead of keeping older text.
                Clipboard.Clear()
                'セルの値をコピー
                If Len(ThatsNull(gridTarget.Item(gridTarget.Row, gridTarget.Col))) > 0 Then
                    Clipboard.SetText(ThatsNull(gridTarget.Item(gridTarget.Row, gridTarget.Col)))
                End If
            ElseIf e.KeyCode = Keys.V And e.Control Then
                'クリップボードから取り出せる値の数は一つだけ
                sWork = Clipboard.GetText
                ' With bAllowTab, only the text before the first tab is pasted, so "A<tab>B<tab>C"
                ' becomes "A". Text whose only tab is at index 0 fails the > 0 test and is kept
                ' whole.
                If bAllowTab AndAlso sWork.LastIndexOf(vbTab) > 0 Then
                    strList = sWork.Split(vbTab)
                    sWork = strList(0)
                End If
                ' Nothing is pasted when the resulting text is empty.
                If Len(sWork) > 0 Then
                    gridTarget.StartEditing()
                    ' The editor's type decides how the text lands: a TextBox gets it whole with
                    ' the caret at the end, a ComboBox matches it against its items, and any other
                    ' editor receives nothing.
                    If TypeOf gridTarget.Editor Is System.Windows.Forms.TextBox Then
                        'TEXTBOX
                        bk = gridTarget.Editor
                        bk.Text = sWork
                        bk.SelectionStart = sWork.Length
                    ElseIf TypeOf gridTarget.Editor Is System.Windows.Forms.ComboBox Then
                        'コンボボックス
                        tCombo = gridTarget.Editor
                        '「ユーザー入力に対応していて、指定された値の設定」のサポートは必須要件
                        For i = 0 To tCombo.Items.Count - 1         'コンボボックス要素数分ループ
                            ' Matching is exact and compares each item's ToString with the pasted
                            ' text.
                            If tCombo.Items(i).ToString = sWork Then
                                Exit For            '要素が存在した場合ループ終了
                            End If
                        Next     '要素が見当たらなければi = tCombo.Items.Count
                        If tCombo.DropDownStyle = ComboBoxStyle.DropDownList Then
                            '要素が存在し、かつDropDownListだった場合、(DropDownList以外は入力可)
                            '指定のデータを表示する
                            If i < tCombo.Items.Count Then tCombo.SelectedIndex = i
                        Else
                            'DropDownListではなかった場合
                            '要素が存在するならば、それを選択する
                            If i < tCombo.Items.Count Then
                                tCombo.SelectedIndex = i
                            Else
                                'なかった場合、必ず値を表示する
                                tCombo.SelectedIndex = -1       '選択状態を解除
                                tCombo.Text = sWork
                                tCombo.SelectionStart = sWork.Length        '末尾にカーソル
                            End If
                        End If
                    End If

                End If

            ElseIf e.KeyCode = Keys.X And e.Control Then
                ' Cut is a Copy followed by a Delete, built as key events and run through this
                ' same routine; the Keys.Control flag makes e.Control True for the first call.
                HandleGridClipBoard(gridTarget, New System.Windows.Forms.KeyEventArgs(Keys.C Or Keys.Control), False)
                HandleGridClipBoard(gridTarget, New System.Windows.Forms.KeyEventArgs(Keys.Delete), False)
            End If
        End If

    End Sub

    '機能:OwnerDrawCellイベントの処理として、点線を描画する
    '引数:gridTarget ＝　判定対象エリア
    '    e ＝ イベントに引き渡されたOwnerDrawCellイベント引数
    '   :lColTarget = 点線を設定する列
    '戻値:なし
    '備考：OwnerDrawの処理を行っているかチェックしてから呼び出す
    Public Sub DrawGridQuantDotedLine(ByVal gridTarget As C1FlexGrid, ByVal e As OwnerDrawCellEventArgs, ByVal lColTarget As Integer)

        'パラメータの更新行が範囲内であることが確認されている
        e.DrawCell()
        ' Only the target column in non-fixed rows gets the pattern; every other cell keeps the
        ' default drawing from DrawCell.
        If e.Col = lColTarget And e.Row >= gridTarget.Rows.Fixed Then
            Dim mx As Integer       '垂直ラインの水平方向オフセット位置
            Dim my As Integer       '垂直ラインの垂直方向オフセット位置（始点）
            Dim y1 As Integer       '垂直ラインのオフセット距離

            '専用のGDIオブジェクトを作成
            Dim cGDICustomTool As Pen

            ' The pen uses the cell's displayed background color, so each dash covers part of what
            ' DrawCell painted on the right edge, and that drawing shows only in the gaps.
            cGDICustomTool = New Pen(gridTarget.GetCellRange(e.Row, e.Col).StyleDisplay.BackColor, 1)
            ' Rectangle.Right is one past the last pixel, so Right minus the 1-pixel pen width is
            ' the cell's rightmost pixel column.
            mx = e.Bounds.Right - cGDICustomTool.Width  '描画開始ｘ座標設定

            ' Dash length and gap are both one eighth of the cell height, stored as an Integer, and
            ' at least 1 pixel. Example: a 24 px row gives 3, so dashes cover Top+3 to 6, Top+9 to
            ' 12, and so on.
            y1 = (e.Bounds.Bottom - e.Bounds.Top) / 8          '描画周期
            If y1 < 1 Then y1 = 1
            my = e.Bounds.Top + y1                                          '描画開始Y座標設定

            '縦ドット線の描画
            Do Until my >= e.Bounds.Bottom
                ' Each pass draws one dash of y1 and skips another y1; the last dash can end below
                ' Bottom when the height is not a multiple of 2 * y1.
                e.Graphics.DrawLine(cGDICustomTool, mx, my, mx, my + y1)   '縦ラインの描画
                my = my + y1 * 2                                           '次の縦ラインの描画開始Y座標設定
            Loop
            cGDICustomTool.Dispose()
        End If
        ' Handled is set for every cell; DrawCell has already painted each one, and Handled stops
        ' the grid's own drawing from running again.
        e.Handled = True
    End Sub

    '機能:OwnerDrawCellイベントの処理として、セルの上下左右に線を描画する
    '引数:gridTarget ＝　判定対象エリア
    '    e ＝ イベントに引き渡されたOwnerDrawCellイベント引数
    '   :lineColor = 線の色
    '   :lineWidthTop, lineWidthLeft, lineWidthBottom, lineWidthRight = 各辺の線の幅。0の場合描画しない
    '戻値:なし
    Public Sub DrawGridLine(ByVal gridTarget As C1FlexGrid, ByVal e As OwnerDrawCellEventArgs, ByVal lineColor As Color, ByVal lineWidthTop As Integer, ByVal lineWidthLeft As Integer, ByVal lineWidthBottom As Integer, ByVal lineWidthRight As Integer)
        e.DrawCell()
        ' Every cell inside the grid, fixed ones included, passes this check; other cells keep
        ' only the default drawing.
        If e.Col >= 0 AndAlso e.Col <= gridTarget.Cols.Count - 1 AndAlso e.Row >= 0 AndAlso e.Row <= gridTarget.Rows.Count - 1 Then
            Dim x1, x2, y1, y2 As Single        '描画座標
            Dim penTop, penLeft, penBottom, penRight As Pen

            '上線
            If lineWidthTop > 0 Then
                penTop = New Pen(lineColor, lineWidthTop)
                x1 = e.Bounds.Left
                x2 = e.Bounds.Left + e.Bounds.Width
                ' Top and left lines run along the bounds' first pixel row or column, and a wider
                ' pen is centred on that line.
                y1 = e.Bounds.Top
                y2 = e.Bounds.Top
                e.Graphics.DrawLine(penTop, x1, y1, x2, y2)
                penTop.Dispose()
            End If

            '左線
            If lineWidthLeft > 0 Then
                penLeft = New Pen(lineColor, lineWidthLeft)
                x1 = e.Bounds.Left
                x2 = e.Bounds.Left
                y1 = e.Bounds.Top
                y2 = e.Bounds.Top + e.Bounds.Height
                e.Graphics.DrawLine(penLeft, x1, y1, x2, y2)
                penLeft.Dispose()
            End If

            '下線
            If lineWidthBottom > 0 Then
                penBottom = New Pen(lineColor, lineWidthBottom)
                x1 = e.Bounds.Left
                x2 = e.Bounds.Left + e.Bounds.Width
                ' Bottom and right lines are moved in by the pen width: with Top 40, Height 20 and
                ' width 2, the bottom line is drawn at y = 58.
                y1 = (e.Bounds.Top + e.Bounds.Height) - penBottom.Width
                y2 = (e.Bounds.Top + e.Bounds.Height) - penBottom.Width
                e.Graphics.DrawLine(penBottom, x1, y1, x2, y2)
                penBottom.Dispose()
            End If

            '右線
            If lineWidthRight > 0 Then
                penRight = New Pen(lineColor, lineWidthRight)
                ' Same inward shift as the bottom line, applied on the x axis from the cell's
                ' right edge.
                x1 = (e.Bounds.Left + e.Bounds.Width) - penRight.Width
                x2 = (e.Bounds.Left + e.Bounds.Width) - penRight.Width
                y1 = e.Bounds.Top
                y2 = e.Bounds.Top + e.Bounds.Height
                e.Graphics.DrawLine(penRight, x1, y1, x2, y2)
                penRight.Dispose()
            End If
        End If
        ' As in DrawGridQuantDotedLine, Handled is set for every cell after DrawCell has painted
        ' it.
        e.Handled = True
    End Sub

    '機能:指定されたセルにスタイルを設定する
    '引数:grid＝　判定対象エリア
    '   :r1,c1,r2,c2 ＝設定範囲。r2,c2が0の場合は単セル
    '   :sStyleName ＝ スタイル名。"_"区切りで要素を指定する
    '    :"INIT_"を含まない場合、既存スタイルの要素と合成する
    Public Sub SetGridStyle(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal sStyleName As String)
        Dim cr As C1.Win.C1FlexGrid.CellRange

        'パラメータ指定がなければ単セル
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim sx, sy As Integer      'セル移動用カウンタ

        'ソートしておく
        If r1 > r2 Then
            sy = r1
            r1 = r2
            r2 = sy
        End If
        If c1 > c2 Then
            sx = c1
            c1 = c2
            c2 = sx
        End If

        Try
            Dim cs As CellStyle
            Dim sCellStyleName As String      'セルごとのスタイル名
            'セル範囲ループ
            For sy = r1 To r2
                For sx = c1 To c2
                    cr = grid.GetCellRange(sy, sx)
                    ' A name containing "INIT_" in any case skips merging and sorting, and
                    ' replaces the cell's old style as is; any other name is rebuilt per cell from
                    ' that cell's own current style.
                    sCellStyleName = sStyleName

                    'INIT_指定がない場合は既存スタイルと合成する
                    If sCellStyleName.ToUpper.IndexOf("INIT_") = -1 Then
                        '既存スタイルがある場合
                        If Not cr.Style Is Nothing Then
                            ' The new elements come first and the current style name follows:
                            ' "_BC:255" on a "LEVEL1_RED" cell gives "_BC:255_LEVEL1_RED", which
                            ' SortStyleName reduces to "BC:255_RED", so the new element wins.
                            sCellStyleName = sCellStyleName & "_" & GetStyleName(sCellStyleName, cr.Style, grid)
                        End If
                        ' Sorting also drops unknown elements, such as NORMAL or the name of a
                        ' style not built here, so the same element set always yields one style
                        ' name that cells share.
                        sCellStyleName = SortStyleName(sCellStyleName)
                    End If
                    ' When the lookup yields Nothing, the style is built from the name's elements.
                    ' The lookup is then repeated for the assignment, so the cell gets whatever
                    ' style the collection holds under that name.
                    cs = grid.Styles(sCellStyleName)
                    If cs Is Nothing Then
                        cs = MakeGridStyle(grid, sCellStyleName)
                    End If
                    cr.Style = grid.Styles(sCellStyleName)

                Next    'x
            Next    'y
        Catch ex As Exception
            ' An exception leaves the remaining cells unchanged and is not reported.
            Err.Clear()
        End Try
    End Sub

    Public Sub SetGridStyle(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal sStyleName As String)
        SetGridStyle(grid, r1, c1, r1, c1, sStyleName)
    End Sub

    Public Sub SetGridStyleClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        '機能:指定されたセルのスタイルをクリアする
        '引数:grid＝　判定対象エリア
        '   :r1,c1,r2,c2 ＝対象範囲。r2,c2が0の場合は単セル

        Dim sr, sc As Integer
        Dim cr As C1.Win.C1FlexGrid.CellRange

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            sr = r1
            r1 = r2
            r2 = sr
        End If
        If c1 > c2 Then
            sc = c1
            c1 = c2
            c2 = sc
        End If

        Try
            For sr = r1 To r2
                For sc = c1 To c2
                    ' Cells without their own style are skipped; for the others, only this cell's
                    ' reference is removed.
                    cr = grid.GetCellRange(sr, sc)
                    If Not cr.Style Is Nothing Then
                        ' cr.Style can be a named style shared with other cells through
                        ' SetGridStyle, so only this cell lets go of it.
                        cr.Style = Nothing
                    End If
                Next
            Next
        Catch ex As Exception
            Err.Clear()
        End Try
    End Sub
    Public Sub SetGridStyleClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer)
        SetGridStyleClear(grid, r1, c1, r1, c1)
    End Sub

    Private Function MakeGridStyle(ByVal gridTarget As C1FlexGrid, ByVal sStyleName As String) As CellStyle
        Dim csResult As CellStyle = Nothing

        ' The first style with the same name, ignoring case, is removed, so Add starts from a
        ' style with no leftover settings.
        For i As Integer = 0 To gridTarget.Styles.Count() - 1
            If gridTarget.Styles(i).Name.ToUpper() = sStyleName.ToUpper Then
                gridTarget.Styles.Remove(i)
                Exit For
            End If
        Next

        csResult = gridTarget.Styles.Add(sStyleName)

        Dim ar() As String
        ' Elements are applied in order, so when two set the same property, as can happen in an
        ' unsorted INIT_ name, the later one wins; unknown elements such as INIT are ignored.
        ar = Split(sStyleName, "_")

        'スタイル名分解ディスパッチ
        For i1 As Integer = 0 To ar.Length - 1
            Select Case ar(i1).ToUpper
                'レベル1
                Case "LEVEL1"
                    ' LEVEL1 to LEVEL4 and NIDAN take OLE color values from Color_Value and
                    ' mdlMe.Color_Value and set only the background.
                    csResult.BackColor = ColorTranslator.FromOle(Color_Value.工種の背景色.Level1)

                    'レベル2
                Case "LEVEL2"
                    csResult.BackColor = ColorTranslator.FromOle(Color_Value.工種の背景色.Level2)

                    'レベル3
                Case "LEVEL3"
                    csResult.BackColor = ColorTranslator.FromOle(Color_Value.工種の背景色.Level3)

                    'レベル4
                Case "LEVEL4"
                    csResult.BackColor = ColorTranslator.FromOle(Color_Value.工種の背景色.Level4)

                    '内訳書背景色
                Case "NIDAN"
                    csResult.BackColor = ColorTranslator.FromOle(mdlMe.Color_Value.内訳書下段背景色)

                    '文字赤
                Case "RED"
                    csResult.ForeColor = System.Drawing.Color.Red

                Case "NORMAL", ""

                ' FC:, BC: and TA: are tested on the element as written, not uppercased, so these
                ' prefixes must be uppercase; SortStyleName uppercases them, but an INIT_ name
                ' with "fc:" gets no color.
                Case Else
                    '前景色
                    If Left(ar(i1), 3) = "FC:" Then
                        ' The text after the prefix goes through ThatsNullNum with 0 as its second
                        ' argument and is read as an OLE color.
                        Dim itemp As Integer = ThatsNullNum(Mid(ar(i1), 4), 0)
                        csResult.ForeColor = System.Drawing.ColorTranslator.FromOle(itemp)

                        '背景色
                    ElseIf Left(ar(i1), 3) = "BC:" Then
                        Dim itemp As Integer = CInt(ThatsNullNum(Mid(ar(i1), 4), 0))
                        csResult.BackColor = System.Drawing.ColorTranslator.FromOle(itemp)
                        '文字並び
                    ElseIf Left(ar(i1), 3) = "TA:" Then
                        Dim itemp As TextAlignEnum
                        ' Only the two letters after "TA:" are read; an unknown code sets -1, and
                        ' the alignment is left alone.
                        Select Case Mid(ar(i1), 4, 2)
                            Case "CB"
                                itemp = TextAlignEnum.CenterBottom
                            Case "CC"
                                itemp = TextAlignEnum.CenterCenter
                            Case "CT"
                                itemp = TextAlignEnum.CenterTop
                            Case "GB"
                                itemp = TextAlignEnum.GeneralBottom
                            Case "GC"
                                itemp = TextAlignEnum.GeneralCenter
                            Case "GT"
                                itemp = TextAlignEnum.GeneralTop
                            Case "LB"
                                itemp = TextAlignEnum.LeftBottom
                            Case "LC"
                                itemp = TextAlignEnum.LeftCenter
                            Case "LT"
                                itemp = TextAlignEnum.LeftTop
                            Case "RB"
                                itemp = TextAlignEnum.RightBottom
                            Case "RC"
                                itemp = TextAlignEnum.RightCenter
                            Case "RT"
                                itemp = TextAlignEnum.RightTop
                            Case Else
                                itemp = -1
                        End Select
                        If itemp > -1 Then
                            csResult.TextAlign = itemp
                        End If
                    End If
            End Select
        Next
        Return csResult
    End Function

    Private Function SortStyleName(ByVal sStyleName As String) As String
        Dim result As String = ""
        Dim sRet As String = ""
        Dim nfIndex As Integer

        ' One flag per group: 0 for background (LEVEL1 to LEVEL4, NIDAN, BC:), 1 for fore color
        ' (RED, FC:), 2 for alignment (TA:). Once a group has an element, later elements of that
        ' group are skipped.
        Dim bFlag(2) As Boolean
        Dim ar() As String


        bFlag(0) = False
        bFlag(1) = False
        bFlag(2) = False

        ar = Split(sStyleName, "_")
        For i0 As Integer = 0 To ar.Length - 1

            ' The 0 to 100 range only bounds the loop; Case Else leaves it after the nine keys. An
            ' element equal to a key is kept as the key, one starting with a key (a value after
            ' BC:, FC: or TA:) is kept uppercased, and any other element, including the empty one
            ' before a leading "_", is dropped.
            For i1 As Integer = 0 To 100
                Select Case i1
                    Case 0
                        nfIndex = 0
                        sRet = "LEVEL1"
                    Case 1
                        nfIndex = 0
                        sRet = "LEVEL2"
                    Case 2
                        nfIndex = 0
                        sRet = "LEVEL3"
                    Case 3
                        nfIndex = 0
                        sRet = "LEVEL4"
                    Case 4
                        nfIndex = 0
                        sRet = "NIDAN"
                    Case 5
                        nfIndex = 0
                        sRet = "BC:"
                    Case 6
                        nfIndex = 1
                        sRet = "RED"
                    Case 7
                        nfIndex = 1
                        sRet = "FC:"
                    Case 8
                        nfIndex = 2
                        sRet = "TA:"
                    Case Else
                        Exit For
                End Select

                If bFlag(nfIndex) = False Then
                    ' For "_TA:RC_TA:LC", the first pass keeps "TA:RC" and skips "TA:LC", because
                    ' group 2 is already set.
                    If ar(i0).ToUpper = sRet Then
                        result = result & "_" & sRet
                        bFlag(nfIndex) = True
                    ElseIf Left(ar(i0).ToUpper, sRet.Length) = sRet Then
                        result = result & "_" & ar(i0).ToUpper
                        bFlag(nfIndex) = True
                    End If
                End If

            Next
        Next

        ' The second pass rewrites the kept elements in the fixed key order LEVEL1, LEVEL2,
        ' LEVEL3, LEVEL4, NIDAN, BC:, RED, FC:, TA:, so "RED_BC:255" and "BC:255_RED" both come
        ' out as "BC:255_RED".
        ar = Split(result, "_")
        result = ""
        For i0 As Integer = 0 To 100
            Select Case i0
                Case 0
                    sRet = "LEVEL1"
                Case 1
                    sRet = "LEVEL2"
                Case 2
                    sRet = "LEVEL3"
                Case 3
                    sRet = "LEVEL4"
                Case 4
                    sRet = "NIDAN"
                Case 5
                    sRet = "BC:"
                Case 6
                    sRet = "RED"
                Case 7
                    sRet = "FC:"
                Case 8
                    sRet = "TA:"
                Case Else
                    ' The GoTo leaves the loop once the nine keys have been tried.
                    GoTo RESULT1
            End Select
            For i1 As Integer = 0 To ar.Length - 1
                If ar(i1).ToUpper = sRet Then
                    result = result & ar(i1) & "_"
                    Exit For
                ElseIf Left(ar(i1).ToUpper, sRet.Length) = sRet Then
                    result = result & ar(i1).ToUpper & "_"
                    Exit For
                End If
            Next
        Next
RESULT1:
        ' Every kept element was followed by "_", so the last one is trimmed; a name with no known
        ' element gives "".
        If result.Length > 0 Then result = result.Substring(0, result.Length - 1)

        SortStyleName = result
    End Function

    Private Function GetStyleName(ByVal sStyleName As String, ByVal cs As CellStyle, ByVal grid As C1FlexGrid) As String

        ' Returns the name of the cell's current style, or "" when it has none; SetGridStyle
        ' appends this after the new elements.
        If cs Is Nothing Then
            Return ""
        Else
            Return cs.Name
        End If

    End Function

End Module

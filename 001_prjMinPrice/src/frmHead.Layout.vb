' Lays out the form's price grids: a one-row header grid, _vsgHeder_1, whose column widths act as
' the master, and three body grids, _GridHead_0, _GridHead_1 and _GridHead_2, placed side by side
' below it that show parts of the same rows. Widths flow from the header into mnColSizeKHead and
' from there into the body grids' columns. That happens when the user drags a header column, or
' when frmHead_Resize rescales every control from its recorded original place and then calls
' vsgHeder_AfterUserResize itself. The body grids scroll vertically as one, and neither they nor
' the header may scroll sideways. Most methods run under On Error Resume Next, so a failing
' statement is skipped and the error is cleared on exit rather than raised to the caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------
    '   プライベートメンバー
    '--------------------------------------------------------------------------------
    'サイズ可変時の位置指定調整のための構造体配列

    '--------------------------------------------------------------------------------
    '   フォームサイズを画面に合わせ可変させる
    '   作成 2001/10/21
    '   修正 2001/11/22
    '--------------------------------------------------------------------------------
    Public Sub ResizeForm(ByRef GetTaget As genumOptMain)

        On Error Resume Next

        Dim lNowObject As Short
        Dim lTotalWidth As Integer

        '   値取得と指定値比較

        Dim Grid0, Grid1 As C1FlexGrid
        Dim Grid2 As C1FlexGrid

        ' Only genumOptMain.eKousyu has grids to lay out; any other value returns without changing
        ' anything.
        Select Case GetTaget
            Case genumOptMain.eKousyu
                Grid0 = _GridHead_0
                Grid1 = _GridHead_1
                Grid2 = _GridHead_2
            Case Else
                Exit Sub
        End Select

        Grid0.ScrollBars = ScrollBars.Vertical
        Grid1.ScrollBars = ScrollBars.Vertical

        lTotalWidth = 0
        ' Sums only visible columns, using WidthDisplay; vsgHeder_AfterUserResize puts Grid0 at
        ' Left 0, so this sum is also where Grid0's columns end.
        For lNowObject = 0 To Grid0.Cols.Count - 1
            If Grid0.Cols(lNowObject).Visible Then
                lTotalWidth = lTotalWidth + Grid0.Cols(lNowObject).WidthDisplay
            End If
        Next lNowObject

        ' Grid1 starts where Grid0's columns end while Grid0 is made one scroll bar wider, so
        ' Grid1 covers Grid0's scroll bar strip; e.g. columns summing to 300 with a 17-pixel bar
        ' give Grid1.Left 300 and Grid0.Width 317.
        Grid1.Left = lTotalWidth
        Grid0.Width = lTotalWidth + SystemInformation.VerticalScrollBarWidth

        lTotalWidth = 0
        For lNowObject = 0 To Grid1.Cols.Count - 1
            If Grid1.Cols(lNowObject).Visible Then
                lTotalWidth = lTotalWidth + Grid1.Cols(lNowObject).WidthDisplay
            End If
        Next lNowObject

        ' The same pattern one step to the right: Grid2 starts after Grid1's visible columns and
        ' covers Grid1's scroll bar strip.
        Grid2.Left = Grid1.Left + lTotalWidth
        Grid1.Width = lTotalWidth + SystemInformation.VerticalScrollBarWidth
        ' All three body grids take the height left in _fraMain_1 below Grid0's top, so their rows
        ' line up for the shared vertical scrolling in GridHead_AfterScroll.
        Grid0.Height = _fraMain_1.Height - Grid0.Top      '2005/03/28
        Grid1.Height = Grid0.Height
        Grid2.Height = Grid0.Height     '2005/03/28
        Grid1.Visible = True

        Grid0.ScrollBars = ScrollBars.Vertical
        Grid1.ScrollBars = ScrollBars.Vertical

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '--------------------------------------------------------------------------------
    '   グリッドコントロール（幅）初期設定
    '   作成 2001/10/08
    '   修正 2001/11/22
    '--------------------------------------------------------------------------------
    Private Sub StartColWidthSet(ByVal enTaget As genumOptMain)

        On Error Resume Next

        Dim lNowCol As Short
        Dim lTotalWidth As Integer

        Dim Grid As C1FlexGrid
        ' Only the header grid is sized here; the body grids get their widths later from
        ' mnColSizeKHead in vsgHeder_AfterUserResize.
        Grid = _vsgHeder_1

        Call SetGridAllColWidth(Grid.Cols, 0)

        '   値取得と指定値比較
        Select Case enTaget

            ' eVal and eSVal get a narrower eNo column and a wider eSoukesu column, with eNouki,
            ' eKakaku, eKaisu, eSyouhin, eBaika, eSiiresaki and es3No hidden; every other value,
            ' eKousyu included, takes the Case Else layout.
            Case genumOptMain.eVal, genumOptMain.eSVal

                ' Widths scaled by gDispMagW follow the frame size set in frmHead_Resize; e.g. at
                ' gDispMagW 1.5 this gives 26.4, stored as the integer width 26.
                Grid.Cols(eGHPrice.eNo).Width = 17.6 * gDispMagW

                Grid.Cols(eGHPrice.eNouki).Visible = False
                Grid.Cols(eGHPrice.eKakaku).Visible = False
                Grid.Cols(eGHPrice.eKaisu).Visible = False
                Grid.Cols(eGHPrice.eSyouhin).Visible = False

                Grid.Cols(eGHPrice.eSoukesu).Width = 133.3 * gDispMagW

                Grid.Cols(eGHPrice.eBaika).Visible = False
                Grid.Cols(eGHPrice.eSiiresaki).Visible = False
                Grid.Cols(eGHPrice.es3No).Visible = False


            Case Else
                ' In this layout the four middle columns get a flat 13 that does not grow with
                ' gDispMagW, while eNo and eSoukesu scale.
                Grid.Cols(eGHPrice.eNo).Width = 21.6 * gDispMagW
                Grid.Cols(eGHPrice.eNouki).Width = 13
                Grid.Cols(eGHPrice.eKakaku).Width = 13
                Grid.Cols(eGHPrice.eKaisu).Width = 13
                Grid.Cols(eGHPrice.eSyouhin).Width = 13
                Grid.Cols(eGHPrice.eSoukesu).Width = 110 * gDispMagW

                Grid.Cols(eGHPrice.eBaika).Visible = False
                Grid.Cols(eGHPrice.eSiiresaki).Visible = False
        End Select

        SetGridColHiddenUnitPrice(True)

        ' These three columns stay hidden in the header in every layout; vsgHeder_AfterUserResize
        ' also skips them when recording widths.
        Grid.Cols(eGHPrice.eKeisuu).Visible = False
        Grid.Cols(eGHPrice.ekKeisu).Visible = False
        Grid.Cols(eGHPrice.eStandard).Visible = False

        Grid.Cols(eGHPrice.eHead1).Width = 60 * gDispMagW

        '   不足幅最後のスパンカラムで埋める（１行目）
        lTotalWidth = 0
        ' First pass measures the width already taken by visible columns. Ekumiawase is hidden
        ' only after this sum, so any width it still shows here is counted.
        For lNowCol = 0 To Grid.Cols.Count - 1
            If Grid.Cols(lNowCol).Visible Then
                lTotalWidth = lTotalWidth + Grid.Cols(lNowCol).WidthDisplay
            End If
        Next lNowCol

        Grid.Cols(eGHPrice.Ekumiawase).Visible = False

        ' ekumiawase2 first gets half of what is left after the visible columns and one scroll
        ' bar; e.g. gDispWidth 646, a sum of 400 and a 17-pixel bar give (646 - 400 - 17) / 2 =
        ' 114.5, stored as 114.
        Grid.Cols(eGHPrice.ekumiawase2).Width = (gDispWidth - lTotalWidth - SystemInformation.VerticalScrollBarWidth) / 2

        ' The rest, 646 - 400 - 114 = 132 in that example, is split into thirds of 44 each for
        ' eSoukesu, eHead1 and ekumiawase2; this leftover no longer subtracts the scroll bar.
        lTotalWidth = gDispWidth - lTotalWidth - Grid.Cols(eGHPrice.ekumiawase2).WidthDisplay

        Grid.Cols(eGHPrice.eSoukesu).Width = Grid.Cols(eGHPrice.eSoukesu).WidthDisplay + lTotalWidth / 3
        Grid.Cols(eGHPrice.eHead1).Width = Grid.Cols(eGHPrice.eHead1).WidthDisplay + lTotalWidth / 3
        Grid.Cols(eGHPrice.ekumiawase2).Width = Grid.Cols(eGHPrice.ekumiawase2).WidthDisplay + lTotalWidth / 3

        ' Second pass measures the result so that rounding from the divisions can be corrected.
        lTotalWidth = 0
        For lNowCol = 0 To Grid.Cols.Count - 1
            If Grid.Cols(lNowCol).Visible Then
                lTotalWidth = lTotalWidth + Grid.Cols(lNowCol).WidthDisplay
            End If
        Next lNowCol

        ' Any remainder, positive or negative, goes to ekumiawase2, so the visible header columns
        ' add up to exactly gDispWidth.
        Grid.Cols(eGHPrice.ekumiawase2).Width = Grid.Cols(eGHPrice.ekumiawase2).WidthDisplay + gDispWidth - lTotalWidth

        Grid = Nothing

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '--------------------------------------------------------------------------------
    '   グリッドコントロール（幅）初期設定
    '   作成 2001/10/15
    '   修正 2001/11/07
    '--------------------------------------------------------------------------------
    Private Sub StartColSizeSet(ByVal enTaget As genumOptMain)

        On Error Resume Next

        Dim Grid As C1FlexGrid
        Grid = _vsgHeder_1

        '   値取得と指定値比較
        Select Case enTaget
            ' Only eKousyu records a snapshot; for any other value mnColSizeKHead is left as it
            ' was.
            Case genumOptMain.eKousyu

                '   中央価格ヘッダ
                mnColSizeKHead(0) = Grid.Cols(eGHPrice.eNo).WidthDisplay
                ' The literal indices must match the eGHPrice values that vsgHeder_AfterUserResize
                ' uses to read the array, since that method copies these entries straight into the
                ' body grids' columns.
                mnColSizeKHead(1) = Grid.Cols(eGHPrice.eNouki).WidthDisplay
                mnColSizeKHead(2) = Grid.Cols(eGHPrice.eKakaku).WidthDisplay
                mnColSizeKHead(3) = Grid.Cols(eGHPrice.eKaisu).WidthDisplay
                mnColSizeKHead(4) = Grid.Cols(eGHPrice.eSyouhin).WidthDisplay
                mnColSizeKHead(5) = Grid.Cols(eGHPrice.eSoukesu).WidthDisplay
                ' Entries 6 to 10 and 17 are recorded as 0, so the body columns fed from them
                ' start closed; entries 12 to 16 are not touched here.
                mnColSizeKHead(6) = 0
                mnColSizeKHead(7) = 0
                mnColSizeKHead(8) = 0
                mnColSizeKHead(9) = 0

                mnColSizeKHead(10) = 0
                mnColSizeKHead(11) = Grid.Cols(eGHPrice.eHead1).WidthDisplay
                mnColSizeKHead(17) = 0
                mnColSizeKHead(18) = Grid.Cols(eGHPrice.ekumiawase2).WidthDisplay

        End Select

        Grid = Nothing

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '--------------------------------------------------------------------------------
    '   フォームクローズ
    '   作成 2001/08/21
    '   修正 2001/11/09
    '--------------------------------------------------------------------------------
    Private Sub frmHead_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        '   入力情報破棄チェック
        If mbEdited Then
            ' Asked only when mbEdited is set, which vsgExplain_DoubleClick does after a
            ' recalculation; answering No cancels the close and returns before the instances are
            ' disposed.
            Select Case MsgBox("入力した情報を破棄してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
                Case MsgBoxResult.No
                    e.Cancel = True
                    Exit Sub
            End Select
        End If

        ' Reached when nothing was edited or the user agreed to discard, so disposal runs only
        ' when the form really closes.
        Call DisposeInstanceClassDB()
        Call DisposeInstanceClassWork()

    End Sub


    '--------------------------------------------------------------------------------
    '   フォームサイズ変更
    '   作成 2001/09/19
    '   修正 2001/11/22
    '--------------------------------------------------------------------------------
    Private Sub frmHead_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        On Error Resume Next

        ' A minimized form has an empty client area, which would give zero ratios and collapse
        ' every control.
        If WindowState = FormWindowState.Minimized Then Exit Sub
        ' mlFormWidth holds the recorded original client width; while it is still 0 the division
        ' below cannot be done, so resizing waits until it has been stored.
        If mlFormWidth = 0 Then Exit Sub '   イニシャライズ中はリサイズしない

        Dim lNowObject As Integer

        Dim lResizeRateH As Double
        '   倍率（高さ）
        Dim lResizeRateW As Double
        '   倍率（幅）

        With Me.ClientRectangle
            '   倍率（幅）取得
            lResizeRateW = .Width / mlFormWidth
            '   倍率（高さ）取得
            lResizeRateH = .Height / mlFormHeight
        End With

        ' Each control is placed from its recorded original place times the ratio, not from its
        ' current size, so repeated resizes do not pile up rounding. mtCtlPlace is matched by
        ' position in Me.Controls, so that order must be the one in which the places were
        ' recorded; the control named "cdg" keeps its own place.
        For lNowObject = 0 To Me.Controls.Count - 1
            If Not Me.Controls.Item(lNowObject).Name = "cdg" Then
                Me.Controls.Item(lNowObject).Left = mtCtlPlace(lNowObject).Left_Renamed * lResizeRateW
                Me.Controls.Item(lNowObject).Top = mtCtlPlace(lNowObject).Top_Renamed * lResizeRateH
                Me.Controls.Item(lNowObject).Width = mtCtlPlace(lNowObject).Width_Renamed * lResizeRateW
                Me.Controls.Item(lNowObject).Height = mtCtlPlace(lNowObject).Height_Renamed * lResizeRateH
            End If
        Next lNowObject

        '   小分類グリッドサイズ変更
        gDispMagH = _fraMain_1.Height / 460
        ' Scale factors against a 646 x 460 base frame; e.g. a frame 969 wide gives gDispMagW 1.5,
        ' which StartColWidthSet uses for its scaled columns.
        gDispMagW = _fraMain_1.Width / 646    '   拡大率を取得

        gDispWidth = _fraMain_1.Width

        ' Places the body grids against the new frame height before the header and column widths
        ' are redone below.
        ResizeForm(genumOptMain.eKousyu)

        '   ヘッダーグリッド調整
        With _vsgHeder_1

            ' The header shows only its first row, so its height follows that row.
            .Height = .Rows(0).Height

            Dim lWidth As Integer

            lWidth = 0

            ' The header sits in the frame, which the loop above resized, so it takes its new width
            ' before its columns are scaled by it.
            .Width = _fraMain_1.Width - SystemInformation.VerticalScrollBarWidth
            For lNowObject = 0 To .Cols.Count - 1
                ' Every header column is scaled by the header's growth since the last resize; e.g.
                ' a header that went from 600 to 900 wide multiplies each column by 1.5.
                ' mlGridHeaderWidthBefore must already hold a nonzero width.
                .Cols(lNowObject).Width = .Cols(lNowObject).WidthDisplay * (.Width / mlGridHeaderWidthBefore)
                lWidth = lWidth + .Cols(lNowObject).WidthDisplay
            Next lNowObject

            ' Reuses the column-drag handler to copy the new header widths into mnColSizeKHead and
            ' place the three body grids again; that handler does not read the column passed.
            Call vsgHeder_AfterUserResize(_vsgHeder_1, New RowColEventArgs(0, 18))
            ' Stored after scaling, so the next resize scales relative to this width.
            mlGridHeaderWidthBefore = .Width
        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '--------------------------------------------------------------------------------
    '   グリッドスクロール
    '   作成 2001/09/19
    '   修正 2001/11/22
    '--------------------------------------------------------------------------------
    Public Sub GridHead_AfterScroll(sender As Object, e As RangeEventArgs) Handles _GridHead_2.AfterScroll, _GridHead_1.AfterScroll, _GridHead_0.AfterScroll
        Dim pt As Point
        ' Static, so it keeps its value across calls and is shared by all three grids' events.
        ' Setting the other grids' ScrollPosition may raise their AfterScroll, and the flag makes
        ' those nested calls do nothing instead of echoing back.
        Static bInEvent As Boolean

        pt = New Point

        If sender.Equals(_GridHead_0) Then
            If Not bInEvent Then

                Try
                    ' The sideways offset is forced back to 0 before the flag is set, so any event
                    ' this raises on the same grid runs the sync with X already 0.
                    If _GridHead_0.ScrollPosition.X <> 0 Then
                        '   横スクロールは禁止
                        pt = New Point(0, _GridHead_0.ScrollPosition.Y)
                        _GridHead_0.ScrollPosition = pt
                    End If

                    bInEvent = True
                    ' Copies the whole position, so the other two grids get the same row offset
                    ' and an X of 0.
                    _GridHead_1.ScrollPosition = _GridHead_0.ScrollPosition
                    _GridHead_2.ScrollPosition = _GridHead_0.ScrollPosition
                Finally
                    ' Finally clears the flag even if an assignment throws; a flag left set would
                    ' make every later scroll be ignored.
                    bInEvent = False
                End Try
            End If

        ElseIf sender.Equals(_GridHead_1) Then
            If Not bInEvent Then

                Try
                    If _GridHead_1.ScrollPosition.X <> 0 Then
                        '   横スクロールは禁止
                        pt = New Point(0, _GridHead_1.ScrollPosition.Y)
                        _GridHead_1.ScrollPosition = pt
                    End If

                    bInEvent = True
                    _GridHead_0.ScrollPosition = _GridHead_1.ScrollPosition
                    _GridHead_2.ScrollPosition = _GridHead_1.ScrollPosition
                Finally
                    bInEvent = False
                End Try
            End If

        ElseIf sender.Equals(_GridHead_2) Then
            If Not bInEvent Then

                Try
                    If _GridHead_2.ScrollPosition.X <> 0 Then
                        '   横スクロールは禁止
                        pt = New Point(0, _GridHead_2.ScrollPosition.Y)
                        _GridHead_2.ScrollPosition = pt
                    End If

                    bInEvent = True
                    _GridHead_0.ScrollPosition = _GridHead_2.ScrollPosition
                    _GridHead_1.ScrollPosition = _GridHead_2.ScrollPosition
                Finally
                    bInEvent = False
                End Try
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '--------------------------------------------------------------------------------
    '   計算根拠ダブルクリック
    '   作成 2001/11/01
    '   修正 2001/12/07
    '--------------------------------------------------------------------------------
    Private Sub vsgExplain_DoubleClick(sender As Object, e As EventArgs) Handles vsgExplain.DoubleClick

        On Error Resume Next

        Using dlgEdit As New DlgExpMinPriceEdit
            ' A non-empty result from ShowForm means the edit was accepted; only then is the
            ' minimum price recalculated, the labels refreshed and mbEdited set for the close
            ' check. The Using block disposes the dialog either way.
            If dlgEdit.ShowForm(mlMinPriceBigIndex) <> "" Then
                '最低価格計算の実行
                CalcMinPrice()

                '   画面の更新
                Call SetLabelInfomation()

                mbEdited = True
            End If
        End Using

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '--------------------------------------------------------------------------------
    '   ヘッダグリッドスクロール終了
    '   作成 2001/09/19
    '   修正 2001/11/22
    '--------------------------------------------------------------------------------
    Private Sub vsgHeder1_AfterScroll(sender As Object, e As RangeEventArgs) Handles _vsgHeder_1.AfterScroll

        On Error Resume Next
        Dim pt As Point
        pt = New Point()

        With _vsgHeder_1
            ' The header only scrolls vertically; a sideways offset would put its titles out of
            ' line with the body grids.
            If .ScrollPosition.X <> 0 Then
                '   横スクロールは禁止
                pt = New Point(0, .ScrollPosition.Y)
                .ScrollPosition = pt
            End If
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '--------------------------------------------------------------------------------
    '   先頭グリッド行のユーザー幅リサイズ終了
    '   作成 2001/09/19
    '   修正 2001/11/22
    '--------------------------------------------------------------------------------
    Public Sub vsgHeder_AfterUserResize(sender As Object, e As RowColEventArgs) Handles _vsgHeder_1.AfterResizeColumn

        On Error Resume Next

        Dim lNowCol As Short
        Dim lTotalWidth As Integer
        Dim lRelayPos As Integer
        Dim lNowRow As Integer

        Dim lMovableCount As Short
        '   平均化させる処理のカウント
        Dim lCol As Short
        Dim lColSel As Short

        lMovableCount = 3

        Dim Grid As C1FlexGrid
        Grid = _vsgHeder_1

        '   ヘッダー
        Grid.Top = _GridHead_0.Top
        ' The header is two grid rows tall, shown as a single row filling that height, and placed
        ' level with the top of _GridHead_0.
        Grid.Height = gGridHeight * 2
        Grid.Rows(0).Height = Grid.Height

        lTotalWidth = 0

        ' Walks header columns 0 to Ekumiawase. eKeisuu, ekKeisu, eStandard and Ekumiawase are not
        ' recorded, so their entries keep whatever mnColSizeKHead already held.
        For lNowCol = 0 To eGHPrice.Ekumiawase

            Select Case lNowCol
                Case eGHPrice.eKeisuu, eGHPrice.ekKeisu
                Case eGHPrice.eStandard, eGHPrice.Ekumiawase

                Case Else

                    '   ドラッグして幅を変える以前に記憶している部分を書き換える
                    mnColSizeKHead(lNowCol) = Grid.Cols(lNowCol).WidthDisplay
                    ' Recorded widths never go below 6; a column dragged to 2 is stored as 6, so
                    ' its body column stays visible even though the header column stays at 2.
                    If mnColSizeKHead(lNowCol) < 6 Then
                        mnColSizeKHead(lNowCol) = 6
                    End If

            End Select

            lTotalWidth = lTotalWidth + Grid.Cols(lNowCol).WidthDisplay
        Next lNowCol

        Grid = Nothing

        ' Scroll bars are off and redraw is stopped while widths change; both are restored after
        ' all three grids are placed.
        _GridHead_0.ScrollBars = ScrollBars.None
        _GridHead_1.ScrollBars = ScrollBars.None
        _GridHead_2.ScrollBars = ScrollBars.None

        Call RedrawOFF(0)

        With _GridHead_0
            .Left = 0
            ' Body columns are tied to stored header widths by fixed numbers: 0 and 4 to 8 here,
            ' with 9 and 10 closed; columns 1 to 3 are left as they are.
            .Cols(0).Width = mnColSizeKHead(eGHPrice.eNo)
            .Cols(4).Width = mnColSizeKHead(eGHPrice.eNouki)
            .Cols(5).Width = mnColSizeKHead(eGHPrice.eKakaku)
            .Cols(6).Width = mnColSizeKHead(eGHPrice.eKaisu)
            .Cols(7).Width = mnColSizeKHead(eGHPrice.eSyouhin)
            .Cols(8).Width = mnColSizeKHead(eGHPrice.eSoukesu)      '2005/02/22 １次近似棒状図対応
            .Cols(9).Width = 0
            .Cols(10).Width = 0

            lTotalWidth = 0
            ' Columns 0 to 10 are summed, 1 to 3 included, to find where _GridHead_1 starts.
            For lNowCol = 0 To 10
                lTotalWidth = lTotalWidth + .Cols(lNowCol).WidthDisplay
            Next lNowCol

            ' _GridHead_0 stretches to the frame's right edge, running under the grids placed to
            ' its right.
            .Width = _fraMain_1.Width - .Left
        End With

        With _GridHead_1
            .Left = _GridHead_0.Left + lTotalWidth

            .Cols(0).Width = mnColSizeKHead(eGHPrice.eKeisuu)
            .Cols(1).Width = mnColSizeKHead(eGHPrice.ekKeisu)
            .Cols(2).Width = mnColSizeKHead(eGHPrice.eStandard)
            .Cols(3).Width = mnColSizeKHead(eGHPrice.eHead1)

            lTotalWidth = .Cols(0).WidthDisplay + .Cols(1).WidthDisplay + .Cols(2).WidthDisplay + .Cols(3).WidthDisplay

            ' If _GridHead_1 would start past the frame edge, its width is held at 0 instead of
            ' going negative.
            If _fraMain_1.Width - .Left > 0 Then
                .Width = _fraMain_1.Width - .Left
            Else
                .Width = 0
            End If
        End With

        With _GridHead_2
            ' When _GridHead_1's columns would reach into the last scroll-bar-wide strip of the
            ' frame, _GridHead_2 is pinned to that strip with the scroll bar's width; e.g. frame
            ' 646, bar 17 and columns ending at 700 give Left 629 and Width 17. Otherwise it
            ' starts where those columns end and fills to the edge.
            If _fraMain_1.Width - SystemInformation.VerticalScrollBarWidth < _GridHead_1.Left + lTotalWidth Then
                .Width = _fraMain_1.Width - (_fraMain_1.Width - SystemInformation.VerticalScrollBarWidth)
                .Left = _fraMain_1.Width - SystemInformation.VerticalScrollBarWidth
            Else
                .Width = _fraMain_1.Width - (_GridHead_1.Left + lTotalWidth)
                .Left = _GridHead_1.Left + lTotalWidth
            End If

            .Cols(0).Width = mnColSizeKHead(eGHPrice.Ekumiawase)
            .Cols(1).Width = mnColSizeKHead(eGHPrice.ekumiawase2)
        End With

        _GridHead_0.ScrollBars = ScrollBars.Vertical
        _GridHead_1.ScrollBars = ScrollBars.Vertical
        _GridHead_2.ScrollBars = ScrollBars.Vertical

        Call RedrawON(1)

        With _GridHead_1

            ' With no rows beyond the fixed ones there is no selection to restore, so the method
            ' jumps to the exit.
            If .Rows.Count - 1 < .Rows.Fixed Then
                GoTo EXIT_Renamed
            End If

            ' The current selection is read and then written back unchanged after the layout
            ' change.
            lNowRow = .Row
            lRelayPos = .RowSel
            lCol = .Col
            lColSel = .ColSel

            .Row = lNowRow
            .RowSel = lRelayPos
            .Col = lCol
            .ColSel = lColSel
        End With

EXIT_Renamed:

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '--------------------------------------------------------------------------------
    '   グリッドコントロールの単位価格表示・非表示
    '   作成 2001/11/22
    '   修正 2001/11/22
    '--------------------------------------------------------------------------------
    Private Sub SetGridColHiddenUnitPrice(ByRef bValue As Boolean)

        On Error Resume Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '--------------------------------------------------------------------------------
    '   指定種別の数量まとめセット（全件）
    '   作成 2001/12/04
    '   修正 2001/12/04
    '--------------------------------------------------------------------------------
    Public Sub LetGridHeadQuantAll()

        On Error Resume Next

        Dim lRow As Integer

        '   数量のまとめ
        With _GridHead_0

            ' The row range comes from _GridHead_0 but the cells are written into _GridHead_1 and
            ' _GridHead_2, so all three grids must hold the same rows; fixed rows are skipped.
            For lRow = .Rows.Fixed To .Rows.Count - 1
                ' For each row the three _GridHead_1 helpers run before the two _GridHead_2 ones;
                ' under On Error Resume Next a failing call moves on to the next call instead of
                ' stopping the loop.
                LetGridHeadPrice(_GridHead_1, lRow)       '   価格
                LetGridHeadTotal(_GridHead_1, lRow)       '   合計
                LetGridHeadUnitPrice(_GridHead_1, lRow)       '   単価
                LetGridHeadOutline1(_GridHead_2, lRow)        '   規格統一数量
                LetGridHeadOutline2(_GridHead_2, lRow)        '   規格統一金額
            Next lRow

        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class

' Lays out the expense-calculation form's group boxes, grids, rounding combo rows and buttons for
' several calculation profiles, and loads or stores the 施工時期補正 settings held in mn施工時期補正. Each
' Resize_ routine places frames at fixed sizes or relative to frames already placed, so the order
' of steps matters. ReSize_grid fits a grid inside its frame and can shrink rows through
' grid_RowHeightの自動調整. ReSize_fra切捨_子 lays out a rounding frame's rows and then resets that
' frame's height, which later steps read. StartSet_施工時期補正 fills mn施工時期補正 from defaults, the
' Exp_Marume table and gclsDataExp records, while Set_施工時期補正 fills it from a DlgExpCalcTouki
' dialog.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports C1.Win.C1FlexGrid

Imports System.collections.Generic

Imports System.Resources


Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

#Region " サイズ変更 "

    '国土交通省ユニットプライスのWindowsサイズ再設定
    Private Sub Resize_国土交通省ユニットプライス()
        ' RectW is only a scratch holder for the X, Y, Width and Height passed to each SetBounds
        ' call, and it is overwritten for every control.
        Dim RectW As Rectangle       '大きさ調整用

        ' A failing step is skipped and the next one still runs, so one bad control does not stop
        ' the rest of the layout; the error is cleared at the end so the caller never sees it.
        On Error Resume Next

        '//////////////////////////
        '工事区分
        '//////////////////////////
        RectW.X = 10
        RectW.Y = 8
        RectW.Height = 406
        RectW.Width = 226
        ' The height of 406 is provisional. The frame is placed now only so the right column can
        ' use its Left and Width; its height is recalculated further down, once the rounding
        ' frame's bottom is known.
        fra工種区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        '/////////////////////////////////////
        '前払金割合区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = fra工種区分.Left + fra工種区分.Width + 10
        RectW.Y = fra工種区分.Top
        RectW.Width = fraMain0.Width - RectW.X - 10
        RectW.Height = 113
        fra前払金割合区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra前払金割合区分, grid前払金割合区分, True)

        '//////////////////////////
        '契約保証グリッドのフレーム設定
        '//////////////////////////
        RectW.X = fra前払金割合区分.Left
        ' Each right-column frame is stacked 10 px below the previous one and takes its Left and
        ' Width.
        RectW.Y = fra前払金割合区分.Top + fra前払金割合区分.Height + 10
        RectW.Width = fra前払金割合区分.Width
        RectW.Height = 80
        fra契約保障.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra契約保障, grid契約保障, True)

        '//////////////////////////
        '切捨設定グリッドのフレーム設定
        '//////////////////////////
        RectW.X = fra契約保障.Left
        RectW.Y = fra契約保障.Top + fra契約保障.Height + 10
        RectW.Width = fra契約保障.Width
        RectW.Height = 73
        ' The height of 73 is only a starting value, because ReSize_fra切捨_子 recomputes
        ' fraRound0.Height from its rows.
        fraRound0.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        ' This call must follow the SetBounds above, since it reads fraRound0.Width. It must also
        ' come before the left frame is stretched, because that step reads fraRound0's final
        ' height.
        ReSize_fra切捨_子(0)

        '/////////////////////////////////////
        '工種区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = 10
        RectW.Y = 8
        ' The left frame is stretched so its bottom lines up with the rounding frame's bottom. For
        ' example, the frames stack at Y=8 (113 high), Y=131 (80 high) and Y=221. If fraRound0
        ' becomes 90 high, its bottom is 311 and the height here is 311-8=303.
        RectW.Height = (fraRound0.Top + fraRound0.Height) - RectW.Y
        RectW.Width = fra工種区分.Width
        fra工種区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra工種区分, grid工種区分, True)

        RectW.X = fra工種区分.Left
        RectW.Y = (fra工種区分.Top + fra工種区分.Height) + 6
        RectW.Width = fra工種区分.Width
        RectW.Height = 16

        '/////////////////////////////////////
        '冬季割増区分
        '/////////////////////////////////////
        RectW.Width = 96
        ' The 96×23 button is right-aligned with the rounding frame and sits 10 px below it.
        RectW.X = fraRound0.Left + fraRound0.Width - RectW.Width
        RectW.Height = 23
        RectW.Y = fraRound0.Top + fraRound0.Height + 10
        cmd冬季.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        gridOther.Visible = False

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '土地改良のWindowsサイズ再設定
    Private Sub Resize_土地改良()
        ' All layout is delegated to Resize_国土交通省, and any error that propagates out of it is
        ' swallowed and cleared here.
        On Error Resume Next

        '国土交通省と同じ
        Resize_国土交通省()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '森林整備のWindowsサイズ再設定
    Private Sub Resize_森林整備()
        ' Shares the 土地改良 layout by delegating to Resize_国土交通省, with errors cleared the same way.
        On Error Resume Next

        '国土交通省と同じ
        Resize_国土交通省()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '水道のWindowsサイズ再設定
    Private Sub Resize_水道()
        ' In this profile the left and right columns both use fixed widths (254 and 243) rather
        ' than filling fraMain0.
        Dim RectW As Rectangle       '大きさ調整用
        On Error Resume Next

        '/////////////////////////////////////
        '工種区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = 10
        RectW.Y = 8
        RectW.Width = 254
        RectW.Height = 127
        fra工種区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra工種区分, grid工種区分, True)

        '/////////////////////////////////////
        '工事場所区分
        '/////////////////////////////////////
        RectW.X = fra工種区分.Left
        ' The 工事場所区分 frame is stacked 10 px under 工種区分 with the same left edge and width.
        RectW.Y = fra工種区分.Top + fra工種区分.Height + 10
        RectW.Width = fra工種区分.Width
        RectW.Height = 130
        fra工事場所区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra工事場所区分, grid工事場所区分, True)

        '/////////////////////////////////////
        '前払金割合区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = fra工種区分.Left + fra工種区分.Width + 10
        RectW.Y = fra工種区分.Top
        RectW.Width = 243
        RectW.Height = 120
        fra前払金割合区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra前払金割合区分, grid前払金割合区分, True)

        '/////////////////////////////////////
        '契約保証グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = fra前払金割合区分.Left
        RectW.Y = fra前払金割合区分.Top + fra前払金割合区分.Height + 10
        RectW.Width = fra前払金割合区分.Width
        RectW.Height = 60
        fra契約保障.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra契約保障, grid契約保障, True)

        '/////////////////////////////////////
        '切捨設定グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = fra契約保障.Left
        RectW.Y = fra契約保障.Top + fra契約保障.Height + 10
        RectW.Width = fra契約保障.Width
        RectW.Height = 66
        fraRound0.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        ' The rounding frame's final height comes from this call and is read below to place cmd冬季
        ' and size the tab.
        ReSize_fra切捨_子(0)

        '欄外補正
        '/////////////////////////////////////
        '工事場所区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.Y = fra工事場所区分.Top + fra工事場所区分.Height + 6
        RectW.X = fra工事場所区分.Left
        RectW.Width = fra工事場所区分.Width
        RectW.Height = 16
        '//////////////////////////////////////////////////////////
        If chkSabou.Tag = "1" Then
            chkSabou.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
            RectW.Y = RectW.Y + RectW.Height + 3
        End If
        If chk輸送.Tag = "1" Then
            chk輸送.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
            RectW.Y = RectW.Y + RectW.Height + 3
        End If

        '/////////////////////////////////////
        '冬季割増区分
        '/////////////////////////////////////
        RectW.Width = 96
        RectW.X = fraRound0.Left + fraRound0.Width - RectW.Width
        RectW.Height = 23
        RectW.Y = fraRound0.Top + fraRound0.Height + 10
        cmd冬季.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        ' Order matters here. The tab width (rounding frame's right edge + 16) is set first, then
        ' every button is moved 10 px right of the tab, and the form width is taken last from
        ' cmdOK's right edge + 10.
        vsTab.Width = fraRound0.Left + fraRound0.Width + 16
        cmdOK.Left = vsTab.Left + vsTab.Width + 10
        cmdCancel.Left = vsTab.Left + vsTab.Width + 10
        cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
        cmdHosei.Left = vsTab.Left + vsTab.Width + 10

        Me.Width = cmdOK.Left + cmdOK.Width + 10

        gridOther.Visible = False

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '水道災害のWindowsサイズ再設定
    Private Sub Resize_水道災害()
        Dim RectW As Rectangle       '大きさ調整用
        Dim i As Integer

        On Error Resume Next

        '/////////////////////////////////////
        '工種区分グリッドのフレーム設定
        'fra工種区分/////////////////////////
        RectW.X = 10
        RectW.Y = 8
        RectW.Width = 240
        RectW.Height = 80
        fra工種区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra工種区分, grid工種区分, True)

        '////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        'fra工事場所区分(工事場所区分)
        RectW.X = fra工種区分.Left
        RectW.Y = fra工種区分.Top + fra工種区分.Height + 10
        RectW.Width = fra工種区分.Width
        RectW.Height = 80
        fra工事場所区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra工事場所区分, grid工事場所区分, True)

        RectW.X = fra工事場所区分.Left
        RectW.Y = fra工事場所区分.Top + fra工事場所区分.Height + 10
        RectW.Width = 240
        RectW.Height = 73
        ' The rounding frame sits 10 px under the location frame at a fixed 240 px width; its
        ' height is then reset by ReSize_fra切捨_子(0).
        fraRound0.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        ReSize_fra切捨_子(0)
        '////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        '////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        RectW.X = 10
        RectW.Y = 8
        RectW.Width = 240
        ' The frame is sized to show every row at row 0's displayed height. The extra 23 covers
        ' the 16 px top and 6 px bottom that ReSize_grid takes off, plus one pixel; for example, 5
        ' rows of 20 px give 123.
        RectW.Height = gridRitu1.Rows(0).HeightDisplay * gridRitu1.Rows.Count + 23
        fraRitu1.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fraRitu1, gridRitu1, True)

        fraRitu1.Visible = True

        ' After the column-width call, Name takes the client width minus 66 and Per is narrowed to
        ' 1 px.
        With gridRitu1
            SetGridAllColWidth(.Cols, 0)
            .Cols.Item("Name").Width = .ClientSize.Width - 66
            .Cols.Item("Per").Width = 1
        End With
        RectW.X = fraRitu1.Left
        RectW.Y = fraRitu1.Top + fraRitu1.Height + 16
        RectW.Width = 240
        RectW.Height = 73

        '--------------------------------------------------------------------------------------------------------------------------------
        fraRound1.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        ReSize_fra切捨_子(1)

        '--------------------------------------------------------------------------------------------------------------------------------

        RectW.Y = 3
        RectW.X = 3
        RectW.Width = fraRound1.Left + fraRound1.Width + fraRound1.Left + 6
        RectW.Height = fraRound1.Top + fraRound1.Height + 13 + fraMain1.Top
        vsTab.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        cmdOK.Left = vsTab.Left + vsTab.Width + 10
        cmdCancel.Left = vsTab.Left + vsTab.Width + 10
        cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
        ' cmdHosei is hidden in this profile rather than moved beside the tab.
        cmdHosei.Visible = False

        '--------------------------------------------------------------------------------------------------------------------------------
        RectW.Y = vsTab.Top + vsTab.Height + 6
        ' BoundsSpecified X|Y changes only the location, so the zero width and height are ignored
        ' and each check box keeps its own size. They stack under the tab with 3 px gaps.
        RectW.X = 6
        chkImageUp.SetBounds(RectW.X, RectW.Y, 0, 0, Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.X)
        RectW.Y = chkImageUp.Top + chkImageUp.Height + 3
        RectW.X = 6
        chkExpDisp.SetBounds(RectW.X, RectW.Y, 0, 0, Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.X)
        RectW.Y = chkExpDisp.Top + chkExpDisp.Height + 3
        RectW.X = 6
        chkTax.SetBounds(RectW.X, RectW.Y, 0, 0, Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.X)
        ' The form height is the bottom of chkTax plus gTitleHeight plus 3, so it depends on the
        ' check boxes having been placed first.
        Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 3

        Me.Width = cmdOK.Left + cmdOK.Width + 12
        txtToolTip.Visible = False
        gridOther.Visible = False

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '環境省のWindowsサイズ再設定
    Private Sub Resize_環境省()
        Dim RectW As Rectangle       '大きさ調整用

        On Error Resume Next

        '/////////////////////////////////////
        '工種区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = 10
        RectW.Y = 8
        ' In this profile the category frame is only 60 px high and the location frame 120 px,
        ' both at a fixed 253 px width.
        RectW.Width = 253
        RectW.Height = 60
        fra工種区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra工種区分, grid工種区分, True)

        '/////////////////////////////////////
        '工事場所区分
        '/////////////////////////////////////
        RectW.X = fra工種区分.Left
        RectW.Y = fra工種区分.Top + fra工種区分.Height + 10
        RectW.Width = fra工種区分.Width
        RectW.Height = 120
        fra工事場所区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra工事場所区分, grid工事場所区分, True)

        '/////////////////////////////////////
        '前払金割合区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = fra工種区分.Left + fra工種区分.Width + 10
        RectW.Y = fra工種区分.Top
        RectW.Width = 243
        RectW.Height = 120
        fra前払金割合区分.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra前払金割合区分, grid前払金割合区分, True)

        '/////////////////////////////////////
        '契約保証グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = fra前払金割合区分.Left
        RectW.Y = fra前払金割合区分.Top + fra前払金割合区分.Height + 10
        RectW.Width = fra前払金割合区分.Width
        RectW.Height = 80
        fra契約保障.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
        ReSize_grid(fra契約保障, grid契約保障, True)

        '/////////////////////////////////////
        '切捨設定グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.X = fra契約保障.Left
        RectW.Y = fra契約保障.Top + fra契約保障.Height + 10
        RectW.Width = fra契約保障.Width
        RectW.Height = 66
        fraRound0.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        ReSize_fra切捨_子(0)

        '欄外補正
        '/////////////////////////////////////
        '工事場所区分グリッドのフレーム設定
        '/////////////////////////////////////
        RectW.Y = fraRound0.Top + fraRound0.Height + 10
        RectW.X = fra工事場所区分.Left
        RectW.Width = fra工事場所区分.Width
        RectW.Height = 16
        '//////////////////////////////////////////////////////////
        If chkHisaiRoumu.Tag = "1" Then
            chkHisaiRoumu.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)
            RectW.Y = RectW.Y + RectW.Height + 3
        End If

        ' Only cmd冬季's Top changes, so it sits directly on the rounding frame's bottom edge with
        ' no gap.
        cmd冬季.Top = fraRound0.Top + fraRound0.Height

        ' The tab, buttons and form width follow the same order as in the 水道 layout.
        vsTab.Width = fraRound0.Left + fraRound0.Width + 16
        cmdOK.Left = vsTab.Left + vsTab.Width + 10
        cmdCancel.Left = vsTab.Left + vsTab.Width + 10
        cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
        cmdHosei.Left = vsTab.Left + vsTab.Width + 10

        Me.Width = cmdOK.Left + cmdOK.Width + 10

        gridOther.Visible = False

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Fits the grid inside its group box with 10 px side margins, 16 px at the top below the
    ''' caption and 6 px at the bottom. For example, a 226×406 frame gives a grid at (10,16) sized
    ''' 206×384. Row fitting runs only when the flag is True. All three parameters are only read.
    ''' </summary>
    Private Sub ReSize_grid(ByRef fra As System.Windows.Forms.GroupBox, ByRef grid As C1FlexGrid, ByRef AutoSize_Renamed As Boolean)
        Dim RectW As Rectangle
        On Error Resume Next

        RectW.X = 10
        RectW.Y = 16
        RectW.Height = fra.Height - RectW.Y - 6
        RectW.Width = fra.Width - (RectW.X * 2)
        grid.SetBounds(RectW.X, RectW.Y, RectW.Width, RectW.Height)

        If AutoSize_Renamed = True Then grid_RowHeightの自動調整(grid)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Splits the grid's client height evenly across its rows, truncating. For example, a client
    ''' height of 100 with 3 rows gives 33.
    ''' </summary>
    Private Sub grid_RowHeightの自動調整(ByRef grid As C1FlexGrid)
        Dim GridRowH As Integer
        On Error Resume Next

        With grid
            ' An empty grid is skipped entirely, which also avoids dividing by zero.
            If .Rows.Count > 0 Then
                GridRowH = Int(.ClientSize.Height / .Rows.Count)
                .Rows.Item(0).Height = GridRowH
                ' If row 0 displays taller than requested, the requested height steps down by 1
                ' until the displayed height fits. If no value down to 1 fits, the loop leaves
                ' GridRowH at 0.
                If .Rows.Item(0).HeightDisplay > GridRowH Then
                    For GridRowH = GridRowH To 1 Step -1
                        .Rows.Item(0).Height = GridRowH
                        If .Rows.Item(0).HeightDisplay <= GridRowH Then
                            Exit For
                        End If
                    Next
                End If

                ' The final per-row value is passed to SetGridAllRowHeight for the whole row
                ' collection.
                SetGridAllRowHeight(.Rows, GridRowH)
            End If
        End With
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    '切捨てフレーム内
    Private Sub ReSize_fra切捨_子(ByVal Index As Integer)
        On Error Resume Next

        Dim pWidth As Double
        Dim YClm As Integer
        Dim XClm As Integer
        Dim YPos As Integer
        Dim XPos As Integer
        Dim fraRoundW As System.Windows.Forms.GroupBox
        Dim lblRoundTyoku, lblRoundKyoty, lblRoundGenba, lblRoundTotal As System.Windows.Forms.Label
        Dim cboKeta As Integer
        Dim cboKind As Integer

        Dim RectW As Rectangle       '大きさ調整用

        fraRoundW = VB.Choose(Index + 1, _
                              fraRound0, _
                              fraRound1)
        lblRoundTyoku = VB.Choose(Index + 1, _
                              lblRoundTyoku0, _
                              lblRoundTyoku1)

        lblRoundKyoty = VB.Choose(Index + 1, _
                              lblRoundKyotu0, _
                              lblRoundKyotu1)

        lblRoundGenba = VB.Choose(Index + 1, _
                              lblRoundGenba0, _
                              lblRoundGenba1)

        lblRoundTotal = VB.Choose(Index + 1, _
                              lblRoundTotal0, _
                              lblRoundTotal1)

        ' YClm (3) is used both as the vertical gap between rows and as the horizontal gap between
        ' the two combos of a row.
        YClm = 3

        lblRoundTyoku.AutoSize = True
        RectW.X = 10
        ' The first label is centred against its combo, with 15 px added to clear the frame
        ' caption. For example, a 21 px combo and a 13 px label give 3+(21-13)/2+15=22, while the
        ' combo top is 18.
        RectW.Y = CInt(YClm + (GetCboTyokuRoundPosObject(Index).Height - lblRoundTyoku.Height) / 2 + 15)
        lblRoundTyoku.SetBounds(RectW.X, RectW.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        RectW.Y = YClm + 15
        ' The combos start right after the label's auto-sized width, so a longer caption narrows
        ' them.
        RectW.X = lblRoundTyoku.Left + lblRoundTyoku.Width

        ' The width left after the label, minus 8, is split 53/47 between the position and kind
        ' combos. For example, a 240 px frame with the label ending at 60 leaves 172, giving 91
        ' and 81.
        cboKeta = CInt((fraRoundW.Width - RectW.X - 8) * 0.53)
        cboKind = CInt((fraRoundW.Width - RectW.X - 8) * 0.47)

        ' Height is not in BoundsSpecified, so the combo keeps its own height. The following rows
        ' start at this combo's bottom plus YClm.
        GetCboTyokuRoundPosObject(Index).SetBounds(RectW.X, RectW.Y, cboKeta, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        YPos = GetCboTyokuRoundPosObject(Index).Top + GetCboTyokuRoundPosObject(Index).Height + YClm
        XPos = GetCboTyokuRoundPosObject(Index).Left
        ' cboKeta is re-read from the width the combo actually took, so every row's position combo
        ' and kind offset match the first row.
        cboKeta = GetCboTyokuRoundPosObject(Index).Width
        RectW.X = RectW.X + (cboKeta + YClm)
        GetCboTyokuRoundKindObject(Index).SetBounds(RectW.X, RectW.Y, cboKind, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        ' A Tag of "1" on the label turns the 共通 row on. Only rows that are placed advance YPos,
        ' so a hidden row leaves no gap.
        If lblRoundKyoty.Tag = "1" Then
            RectW.Y = YPos
            RectW.X = XPos
            GetcboKyotuRoundPosObject(Index).SetBounds(RectW.X, RectW.Y, cboKeta, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
            YPos = GetcboKyotuRoundPosObject(Index).Top + GetcboKyotuRoundPosObject(Index).Height + YClm
            RectW.X = RectW.X + (cboKeta + YClm)
            GetcboKyotuRoundKindObject(Index).SetBounds(RectW.X, RectW.Y, cboKind, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

            lblRoundKyoty.AutoSize = True
            RectW.X = lblRoundTyoku.Left
            ' Each extra label is left-aligned with the first label and vertically centred on its
            ' own combo.
            RectW.Y = CInt(GetcboKyotuRoundPosObject(Index).Top + (GetcboKyotuRoundPosObject(Index).Height - lblRoundKyoty.Height) / 2)
            lblRoundKyoty.SetBounds(RectW.X, RectW.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        End If

        If lblRoundGenba.Tag = "1" Then
            RectW.Y = YPos
            RectW.X = XPos
            GetcboGenbaRoundPosObject(Index).SetBounds(RectW.X, RectW.Y, cboKeta, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
            YPos = GetcboGenbaRoundPosObject(Index).Top + GetcboGenbaRoundPosObject(Index).Height + YClm
            RectW.X = RectW.X + (cboKeta + YClm)
            GetcboGenbaRoundKindObject(Index).SetBounds(RectW.X, RectW.Y, cboKind, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

            lblRoundGenba.AutoSize = True
            RectW.X = lblRoundTyoku.Left
            RectW.Y = CInt(GetcboGenbaRoundPosObject(Index).Top + (GetcboGenbaRoundPosObject(Index).Height - lblRoundGenba.Height) / 2)
            lblRoundGenba.SetBounds(RectW.X, RectW.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        End If

        RectW.Y = YPos
        RectW.X = XPos
        ' The total row always goes last, at whatever YPos the optional rows left.
        GetCboTotalRoundPosObject(Index).SetBounds(RectW.X, RectW.Y, cboKeta, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        RectW.X = RectW.X + (cboKeta + YClm)
        GetCboTotalRoundKindObject(Index).SetBounds(RectW.X, RectW.Y, cboKind, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        lblRoundTotal.AutoSize = True
        RectW.X = lblRoundTyoku.Left
        RectW.Y = CInt(GetCboTotalRoundPosObject(Index).Top + (GetCboTotalRoundPosObject(Index).Height - lblRoundTotal.Height) / 2)
        lblRoundTotal.SetBounds(RectW.X, RectW.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        ' The frame's height becomes the total row's bottom plus half of the first combo's top as
        ' bottom padding. For example, a bottom of 100 and a top of 18 give 109. Callers read this
        ' height after the call.
        fraRoundW.Height = CInt((GetCboTotalRoundPosObject(Index).Top + GetCboTotalRoundPosObject(Index).Height) + (GetCboTyokuRoundPosObject(Index).Top / 2))

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Changing the selected cell and clicking both route to gridOpt_Change with the same grid.
    ''' </summary>
    Private Sub grid前払金割合区分_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid前払金割合区分.AfterRowColChange
        On Error Resume Next
        gridOpt_Change(grid前払金割合区分)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub grid前払金割合区分_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid前払金割合区分.Click
        On Error Resume Next
        gridOpt_Change(grid前払金割合区分)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

    ''' <summary>
    ''' Values are applied in layers: defaults first, then Exp_Marume rows with Mdl 21, then
    ''' matching gclsDataExp records, with each later layer overriding the earlier ones.
    ''' </summary>
    Private Sub StartSet_施工時期補正()
        Dim StrSQL As String
        Dim DrW As DataRow
        Dim i As Integer
        Dim Snum As Decimal
        Dim Index As Integer

        ' Any error jumps to L1 and abandons the rest of the loading, leaving whatever values had
        ' already been set.
        On Error GoTo L1

        mn施工時期補正.cboTiiki_ItemData = 0
        mn施工時期補正.cboHosei_ItemData = 0
        mn施工時期補正.DTPic0 = Today
        mn施工時期補正.DTPic1 = Today
        mn施工時期補正.補正.補正Title = "施工時期補正"
        mn施工時期補正.補正.補正方法 = ""
        mn施工時期補正.補正.補正率 = 0
        mn施工時期補正.補正.補正Index = 0

        ' Rows are read in ID order, so if several rows share an Sml value, the last one wins.
        StrSQL = "SELECT * FROM Exp_Marume WHERE ([Mdl] = 21) ORDER BY [Mdl], [ID] ;"
        Using DtW As DataTable = gclsDbExp.DataTable(StrSQL)
            If Not IsNothing(DtW) Then
                If DtW.Rows.Count > 0 Then
                    For Index = 0 To DtW.Rows.Count - 1
                        Snum = ThatsNullNum(DtW.Rows.Item(Index).Item("Sml"), 0)
                        ' An Sml of -1 supplies the title and 0 supplies the method; rows with any
                        ' other Sml are ignored.
                        If Snum = -1 Then
                            mn施工時期補正.補正.補正Title = ThatsNull(DtW.Rows.Item(Index).Item("Value"))
                        ElseIf Snum = 0 Then
                            mn施工時期補正.補正.補正方法 = ThatsNull(DtW.Rows.Item(Index).Item("Value"))
                        End If
                    Next
                End If
            End If
        End Using

        ' The records for meExpTemp are walked with FindFirst and FindNext until NoMatch becomes
        ' True.
        gclsDataExp.FindFirst(meExpTemp, -999999, -999999, -999999, 0)
        'それぞれの場合での設定
        While gclsDataExp.NoMatch = False

            ' Only records with Mdl 9 and 21 to 26 are read, under the keys Save_施工時期補正 writes them.
            If gclsDataExp.Mdl = 9 Or (gclsDataExp.Mdl >= 21 And gclsDataExp.Mdl <= 26) Then

                ' Mdl 23 passes the filter above but matches no Case, so it changes nothing.
                Select Case gclsDataExp.Mdl
                    Case 21
                        mn施工時期補正.補正.補正率 = gclsDataExp.Result
                        mn施工時期補正.補正.補正Title = gclsDataExp.LclStr1
                        mn施工時期補正.補正.補正方法 = gclsDataExp.LclStr2
                    Case 22
                        mn施工時期補正.補正.補正Index = gclsDataExp.Result
                    Case 9
                        mn施工時期補正.cboTiiki_ItemData = gclsDataExp.Result
                    Case 24
                        ' A stored date string that CDate cannot convert raises an error, which
                        ' jumps to L1 and stops loading the records that remain.
                        mn施工時期補正.DTPic0 = CDate(gclsDataExp.LclStr1)
                    Case 25
                        mn施工時期補正.DTPic1 = CDate(gclsDataExp.LclStr1)
                    Case 26
                        mn施工時期補正.cboHosei_ItemData = gclsDataExp.Result
                End Select
            End If
            ' The loop advances only through FindNext, so leaving this call out would repeat the
            ' same record without end.
            gclsDataExp.FindNext(meExpTemp, -999999, -999999, -999999)
        End While

L1:
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Copies the dialog's current choices into mn施工時期補正, the same fields that StartSet_施工時期補正
    ''' fills from stored records.
    ''' </summary>
    Public Sub Set_施工時期補正(ByRef dlgExpCalcToukiTemp As DlgExpCalcTouki)

        On Error Resume Next

        With dlgExpCalcToukiTemp
            ' If a combo has no selection, SelectedIndex is -1 and the item lookup raises an
            ' error. Resume Next then skips the assignment, so the previous value stays.
            mn施工時期補正.cboTiiki_ItemData = CInt(.cboTiiki.Items.Item(.cboTiiki.SelectedIndex).ItemData)
            mn施工時期補正.cboHosei_ItemData = CInt(.Cbohosei.Items.Item(.Cbohosei.SelectedIndex).ItemData)
            mn施工時期補正.DTPic0 = .dtp0.Value
            mn施工時期補正.DTPic1 = .dtp1.Value
            mn施工時期補正.補正.補正Title = .fra施工時期.Text

            ' The checked option sets the method text and the index (0, 1 or 2). Option 0 forces
            ' the rate to 0, option 1 takes the typed percentage, and any other case takes the
            ' rate from Set_施工時期補正_緊急工事.
            If ._Opt_0.Checked = True Then
                mn施工時期補正.補正.補正方法 = ._Opt_0.Text
                mn施工時期補正.補正.補正率 = 0
                mn施工時期補正.補正.補正Index = 0
            ElseIf ._Opt_1.Checked = True Then
                mn施工時期補正.補正.補正方法 = ._Opt_1.Text
                ' The typed percentage is passed through ThatsNullNum with 0 as its fallback
                ' argument.
                mn施工時期補正.補正.補正率 = ThatsNullNum(.TxtPer.Text, 0)
                mn施工時期補正.補正.補正Index = 1
            Else
                mn施工時期補正.補正.補正方法 = ._Opt_2.Text
                mn施工時期補正.補正.補正率 = Set_施工時期補正_緊急工事()
                mn施工時期補正.補正.補正Index = 2
            End If
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class

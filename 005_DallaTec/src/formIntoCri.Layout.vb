' Positions and sizes the form's controls in code each time the form is resized. It also handles
' clipboard copy from two grids, turns a double-click in gridMade into the OK action, shows the
' 県コード of the selected gridMade row, and fills the two find combos from saved history rows. The
' layout runs top-down in a fixed order because later steps read the bounds set by earlier ones:
' tab first, then buttons, frames, the group grids and split bar, and then each frame's contents.
' GetGridCriGroup lets that layout loop reach the four group grids by index.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports LpSpeInfo2015

Partial Friend Class formIntoCri
    Inherits System.Windows.Forms.Form

    Private d As Integer

#Region "画面の位置やサイズを変更されたときだけ発生するイベント。"
    ''' <summary>
    ''' 画面の位置やサイズを変更されたときだけ発生するイベント。 
    ''' </summary>
    ''' <remarks>
    ''' 画面の位置やサイズを変更されたときだけ発生するイベント。
    ''' </remarks>
    Private Sub formIntoCri_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        ' Resize can fire before the load handler has run. An empty name on gridCriList's first
        ' column is taken as that sign, so the handler is called directly before any column is
        ' looked up by name below.
        If mdlProc.ThatsNull(gridCriList.Cols.Item(0).Name).Length = 0 Then
            Call formIntoCri_Load(Me, New System.EventArgs())
        End If

        ' From here a failing step is skipped and layout goes on with the next line; the error is
        ' cleared at the end.
        On Error Resume Next

        Dim lLeft As Integer, lTop As Integer, lWidth As Integer, lHeight As Integer

        '一番上と一番左に残す幅。
        lLeft = 4
        lTop = 4

        'タブコントロールのサイズ変更。
        lWidth = Me.ClientRectangle.Width - 8
        ' The tab's height leaves room below it for a 4-pixel gap, the button row and a 4-pixel
        ' bottom margin.
        lHeight = Me.ClientRectangle.Height - lTop - cmdOK.Height - 8
        Call ToZeroIjou(lWidth, lHeight)
        tabPage.SetBounds(lLeft, lTop, lWidth, lHeight)

        'ＯＫボタン・キャンセルボタンの移動。
        '横位置（左に残す幅）Ｙ座標
        lLeft = Me.ClientRectangle.Width - cmdOK.Width - cmdCancel.Width - 8
        ' Both buttons sit 4 pixels below the tab. For example, a client width of 600 with two
        ' 75-pixel buttons puts OK at x = 442 and Cancel at 521, ending 4 pixels from the right
        ' edge.
        lTop = tabPage.Top + tabPage.Height + 4
        Call ToZeroIjou(lLeft)
        cmdOK.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        lLeft = cmdOK.Left + cmdOK.Width + 4
        lTop = cmdOK.Top
        Call ToZeroIjou(lLeft)
        cmdCancel.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        '県コード ラベルの移動。
        lLeft = 4
        ' The label is anchored to the bottom-left corner, level with the button row.
        lTop = Me.ClientRectangle.Height - lblKenCode.Height - 4
        lblKenCode.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        'タブページのクライアント領域に設定されるコントロールのサイズ変更。
        lLeft = 0
        lTop = 4
        lWidth = tabPage.Width - 8
        ' The tab header strip height (ItemSize.Height) is taken off so that the three frames,
        ' which share one set of bounds, fit inside the page area.
        lHeight = tabPage.Height - lTop - 4 - tabPage.ItemSize.Height
        Call ToZeroIjou(lWidth, lHeight)
        fra0.SetBounds(lLeft, lTop, lWidth, lHeight)
        fra1.SetBounds(lLeft, lTop, lWidth, lHeight)
        fra2.SetBounds(lLeft, lTop, lWidth, lHeight)

        '-----
        '0. 登録済み検索条件のサイズ変更。
        lLeft = 0
        lTop = 0
        ' Four equal widths with three 4-pixel gaps. For example, fra0.Width 412 gives 100 each at
        ' lefts 0, 104, 208 and 312. Assigning the Double quotient to an Integer rounds rather
        ' than truncates.
        lWidth = (fra0.Width - 12) / 4
        ' A group grid keeps its current height unless that height would leave less than 53 pixels
        ' of fra0 below it.
        If gridCriGroup0.Height > fra0.Height - 53 Then
            lHeight = fra0.Height - 53
        Else
            lHeight = gridCriGroup0.Height
        End If
        '0以下にならないようにする。
        Call ToZeroIjou(lWidth, lHeight)
        Dim nGroup As Short
        For nGroup = 0 To 3
            GetGridCriGroup(nGroup).SetBounds(lLeft, lTop, lWidth, lHeight)
            lLeft = lLeft + lWidth + 4
        Next

        '上位階層グリッド下部スプリット バーの移動。
        lLeft = 0
        ' The split bar goes directly under the first group grid at full frame width, and its own
        ' height is left unchanged.
        lTop = gridCriGroup0.Height
        lWidth = fra0.Width
        picCriSplit.SetBounds(lLeft, lTop, lWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        '検索条件リスト。
        lLeft = 0
        ' The list fills from the split bar's bottom edge down to 4 pixels above the frame's
        ' bottom.
        lTop = picCriSplit.Top + picCriSplit.Height
        lWidth = fra0.Width
        lHeight = fra0.Height - lTop - 4
        Call ToZeroIjou(lHeight)
        gridCriList.SetBounds(lLeft, lTop, lWidth, lHeight)
        'NAME,STANDカラムの幅を調整。
        With gridCriList
            ' NAME and STAND split the client width left over after UNIT, PRICE and the scroll
            ' bar. For example, (500 - 60 - 80 - 20) / 2 - 1 = 169.
            lWidth = ((.ClientSize.Width - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth) _
                    / 2) - 1
            ' 33 pixels is the floor, so a narrow grid can produce NAME and STAND columns wider
            ' than the space left.
            If lWidth < 33 Then lWidth = 33
            Call ToZeroIjou(lWidth)
            .Cols("NAME").Width = lWidth
            .Cols("STAND").Width = lWidth
        End With

        '-----
        '1. 作成グリッドサイズ変更。

        Dim nVcount As Integer  'グリッドの変更後の縦に表示されている行数。
        ' The name suggests rows, but this is how many radio buttons fit side by side in one row,
        ' never fewer than 1. For example, width 416 with 100-pixel buttons gives Int(4) = 4.
        nVcount = Int((fra2.Width - 16) / optMade0.Width)
        If nVcount < 1 Then nVcount = 1

        Dim nCnt1 As Integer
        Dim i As Integer, rdoTmp As System.Windows.Forms.RadioButton
        nCnt1 = 0
        lLeft = 16
        lTop = 4
        lWidth = 0  '基準のサイズが必要にな為確保。
        For i = 0 To 4
            ' Each time the count reaches a multiple of nVcount, a new row starts at x = 16.
            ' Otherwise the button goes 4 pixels right of the previous button's width. With 4 per
            ' row, buttons 0 to 3 share the first row and button 4 wraps.
            If nCnt1 Mod nVcount = 0 Then
                lLeft = 16
                lTop = lTop + optMade0.Height + 4
            Else
                lLeft = lLeft + lWidth + 4
            End If
            Select Case i
            Case 0 : rdoTmp = optMade0
            Case 1 : rdoTmp = optMade1
            Case 2 : rdoTmp = optMade2
            Case 3 : rdoTmp = optMade3
            Case Else : rdoTmp = optMade4
            End Select
            rdoTmp.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            lWidth = rdoTmp.Width
            nCnt1 = nCnt1 + 1
        Next

        ' lTop is still the top of the last row here, so adding the button height plus 8 gives
        ' fraMade's height.
        lTop = lTop + optMade0.Height + 8
        fraMade.SetBounds(0, 0, fra2.Width, lTop)
        lTop = lTop + 4

        lHeight = fra2.Height - lTop
        Call ToZeroIjou(lHeight)
        gridMade.SetBounds(0, lTop, fra2.Width, lHeight)
        'NAME,STANDカラムの幅を調整。
        With gridMade
            lWidth = ((.ClientSize.Width - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth) _
                    / 2) - 1
            If lWidth < 33 Then lWidth = 33
            Call ToZeroIjou(lWidth)
            .Cols("NAME").Width = lWidth
            .Cols("STAND").Width = lWidth
        End With

        '-----
        '2. 検索グリッドサイズ変更
        lLeft = 0
        ' Centers the combos vertically against the find button. For example, (30 - 22) / 2 = 4.
        lTop = (cmdFind0.Height - cboFind0.Height) / 2
        ' The two find combos share the width left after the find button, cboCase and three
        ' 4-pixel gaps.
        lWidth = (fra2.Width - cmdFind0.Width - cboCase.Width - 12) / 2
        Call ToZeroIjou(lTop, lWidth)
        cboFind0.SetBounds(lLeft, lTop, lWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        lLeft = cboFind0.Left + cboFind0.Width + 4
        cboCase.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        lLeft = cboCase.Left + cboCase.Width + 4
        cboFind1.SetBounds(lLeft, lTop, lWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        lLeft = cboFind1.Left + cboFind1.Width + 4
        lTop = 0
        cmdFind0.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        ' Both find buttons get the same position, so they occupy one slot.
        cmdFind1.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        '検索方法説明のサイズ変更
        lLeft = 0
        lTop = fra2.Height - lblHelp.Height - 4
        Call ToZeroIjou(lTop)
        lblHelp.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        'グリッドサイズ変更
        lLeft = 0
        lTop = cmdFind0.Top + cmdFind0.Height + 4
        lWidth = fra1.Width
        ' The 12 pixels are the gaps above the grid, above the help label and below it.
        lHeight = fra1.Height - cmdFind0.Top - cmdFind0.Height - lblHelp.Height - 12
        Call ToZeroIjou(lWidth, lHeight)
        gridFind.SetBounds(lLeft, lTop, lWidth, lHeight)
        'NAME,STANDカラムの幅を調整。
        With gridFind
            ' In staff mode the ID and CODE columns also take space, so NAME and STAND become
            ' narrower.
            If gbStaffMode Then
                'IDとCODEとUNIT、PRICEを含めて計算。
                lWidth = ((.ClientSize.Width - .Cols("ID").Width - .Cols("CODE").Width _
                        - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth) _
                        / 2) - 1
            Else
                'UNIT、PRICEを含めて計算。
                lWidth = ((.ClientSize.Width - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth) _
                        / 2) - 1
            End If
            Call ToZeroIjou(lWidth)
            .Cols("NAME").Width = lWidth
            .Cols("STAND").Width = lWidth
        End With

        ' Clears any error skipped by On Error Resume Next so it does not stay in Err after the
        ' handler returns.
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

#Region "グリッドのキーを押したときに発生するイベント（OnKeyDownに相当)。"
    Private Sub gridCriList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridCriList.KeyDown
        On Error Resume Next
        'Ctrl＋Xキーでセル内容を切り取り + Ctrl＋C キーでセル内容をコピー
        Select Case e.KeyCode
        Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.X
            If e.Control = True Then
                My.Computer.Clipboard.Clear()
                ' Ctrl+X copies exactly as Ctrl+C does, and the cell is not emptied.
                ' Clipboard.SetText throws on empty text, so for an empty cell the error is
                ' swallowed and the clipboard stays cleared.
                My.Computer.Clipboard.SetText(ThatsNull(gridCriList.Item(gridCriList.Row, gridCriList.Col)))
            End If
        End Select

        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

#Region " 履歴検索内容を読み込み "
    ''' <summary>
    ''' 履歴検索内容を読み込み  
    '''    [ID]= 851 Find0履歴０ LclStr1=前回検索内容０
    '''    [ID]= 901 Find1履歴０ LclStr1=前回検索内容１
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadFindHistory()

        On Error GoTo PROC_ERR

        ' Both combos are emptied first so that repeated calls do not duplicate entries.
        cboFind0.Items.Clear()
        cboFind1.Items.Clear()

        Dim sSQL As String
        ' Row 900 is fetched by this range but matches neither branch below, so it is ignored.
        ' ORDER BY [ID] keeps each combo in ID order.
        sSQL = "SELECT * FROM _Public WHERE [ID] BETWEEN 851 AND 949 ORDER BY [ID];"

        Using tblCheck As DataTable = gclsDbWork.DataTable(sSQL)
            If Not tblCheck Is Nothing AndAlso tblCheck.Rows.Count > 0 Then
                Dim iRow As Integer
                For iRow = 0 To tblCheck.Rows.Count - 1
                    Dim iId As Integer
                    iId = ThatsNullInt(tblCheck.Rows(iRow).Item("Id"), 0)
                    If iId >= 851 AndAlso iId <= 899 Then
                        cboFind0.Items.Add(ThatsNull(tblCheck.Rows(iRow).Item("LclStr1")))
                    ElseIf iId >= 901 AndAlso iId <= 949 Then
                        cboFind1.Items.Add(ThatsNull(tblCheck.Rows(iRow).Item("LclStr1")))
                    End If
                Next
            End If
        End Using

' Normal completion also falls through to this label, and Err.Clear is harmless then.
PROC_ERR:
        Err.Clear()
    End Sub
#End Region

#Region " 選択されているセルの内容から県コードを求めて画面に表示する "
    ''' <summary>
    ''' 選択されているセルの内容から県コードを求めて画面に表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub gridMade_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridMade.AfterRowColChange

        Dim sKenCode As String
        sKenCode = ""
        On Error GoTo PROC_ERR

        With gridMade
            ' Fixed header rows and positions past the last row leave sKenCode empty, which blanks
            ' the label.
            If e.NewRange.r1 >= .Rows.Fixed And e.NewRange.r1 <= .Rows.Count - 1 Then
                sKenCode = GetCodeToKenCode(ThatsNull(.Item(e.NewRange.r1, "CODE")))
            End If
        End With
        If sKenCode.Length > 0 Then
            lblKenCode.Text = "県コード ： " & sKenCode
        Else
            lblKenCode.Text = ""
        End If
        ' Refresh repaints the label right away rather than at the next idle paint.
        lblKenCode.Refresh()
        Exit Sub

' On any error the label is blanked so that it never shows the code of a previous row.
PROC_ERR:
        lblKenCode.Text = ""
        lblKenCode.Refresh()
        Err.Clear()
    End Sub
#End Region

#Region "グリッド上でマウス ボタンがダブルクリックされたときに発生するイベント。"

    Private Sub gridMade_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMade.DoubleClick
        On Error GoTo PROC_ERR

        ' MouseRow is checked so that double-clicks on fixed header rows or on empty space below
        ' the rows are ignored.
        If gridMade.MouseRow >= gridMade.Rows.Fixed And gridMade.MouseRow < gridMade.Rows.Count Then
            'セルがクリックされていて、かつダブルクリックされた場合。
            gridMade.Row = gridMade.MouseRow
            ' The clicked row is selected first, so the OK handler acts on that row as though OK
            ' had been pressed.
            cmdOK_Click(cmdOK, New System.EventArgs())
        End If

        Exit Sub
PROC_ERR:
        Err.Clear()
    End Sub
#End Region

#Region "グリッドのキーを押したときに発生するイベント（OnKeyDownに相当)。"
    Private Sub gridMade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridMade.KeyDown
        On Error Resume Next
        'Ctrl＋Xキーでセル内容を切り取り + Ctrl＋C キーでセル内容をコピー
        Select Case e.KeyCode
        Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.X
            If e.Control = True Then
                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(ThatsNull(gridMade.Item(gridMade.Row, gridMade.Col)))
            End If
        End Select

        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

#Region " 上位階層グリッドのインスタンスを設定するプロパティー（イジリは不可）"

    ''' <summary>
    ''' Maps indexes 0 to 3 to the four group grids; any other index returns Nothing. The resize
    ''' layout loop relies on this mapping.
    ''' </summary>
    Public Function GetGridCriGroup(ByVal nIndex As Short) As C1.Win.C1FlexGrid.C1FlexGrid
        On Error Resume Next

        Select Case nIndex
        Case 0
            GetGridCriGroup = gridCriGroup0
        Case 1
            GetGridCriGroup = gridCriGroup1
        Case 2
            GetGridCriGroup = gridCriGroup2
        Case 3
            GetGridCriGroup = gridCriGroup3
        Case Else
            GetGridCriGroup = Nothing
        End Select

        If Err.Number <> 0 Then Err.Clear()
    End Function

#End Region

#Region " C1FlexGrid のインスタンスを設定するプロパティー（イジリは不可） "

    ''' <summary>
    ''' Reverse of GetGridCriGroup. The argument's GetHashCode is compared with each group grid's in
    ''' order 0 to 3, the first match gives the index, and no match gives -1.
    ''' </summary>
    Public Function GetGridCriGroupIndex(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Short
        On Error Resume Next

        Select Case gridTarget.GetHashCode
        Case gridCriGroup0.GetHashCode : GetGridCriGroupIndex = 0
        Case gridCriGroup1.GetHashCode : GetGridCriGroupIndex = 1
        Case gridCriGroup2.GetHashCode : GetGridCriGroupIndex = 2
        Case gridCriGroup3.GetHashCode : GetGridCriGroupIndex = 3
        Case Else : GetGridCriGroupIndex = -1
        End Select

        If Err.Number <> 0 Then Err.Clear()
    End Function
#End Region
End Class

' Builds the head-grid row layout, feeds cost rows from the head grids into mclsMinPrice, runs its
' calculation and lays the result out in vsgExplain, where input rows can be edited and sent back
' for recalculation. AddGridHeadRow keeps grid 0 and the paired rows of grids 1 and 2 in step and
' advances gSetPos(1), the row bound CalcMinPrice scans. CalcMinPrice must set BigIndex and call
' SetHeadData before Calc, and Calc before SetResultMinPrice. SetResultMinPrice tags each input
' row with a "sub,input" UserData string, which AfterEdit parses to write edits back and
' SetEnabledGrid uses to decide editability. Every routine runs under On Error Resume Next, and
' the block at its end clears any error left.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports system.Math
Imports C1.Win.C1FlexGrid

Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

    '****************************************************************************************************
    '*   機能概略   : グリッドの初期処理を行う
    '*   パラメータ : lRow      ：グリッド追加行
    '****************************************************************************************************
    Private Sub AddGridHeadRow(ByVal lRow As Integer)
        ' With Resume Next a failing step is skipped and the following steps still run, so a
        ' partly built row is possible.
        On Error Resume Next
        Dim lLoopCount As Integer

        ' Head row lRow in grid 0 maps to a pair of rows in grids 1 and 2 at 2*lRow-1 and 2*lRow;
        ' inserting twice at the same index adds both, e.g. lRow=3 gives rows 5 and 6.
        _GridHead_0.AddItem("", lRow)
        _GridHead_1.AddItem("", (lRow * 2) - 1)
        _GridHead_1.AddItem("", (lRow * 2) - 1)
        _GridHead_2.AddItem("", (lRow * 2) - 1)
        _GridHead_2.AddItem("", (lRow * 2) - 1)

        With _GridHead_0
            ' Double height so one grid 0 row lines up with the two-row pair beside it.
            .Rows(lRow).Height = gGridHeight * 2
            ' Alignment is reapplied to every column on each added row; columns with other names
            ' fall to left alignment.
            For lLoopCount = 0 To .Cols.Count - 1
                Select Case .Cols(lLoopCount).Name
                    Case "Name", "Stand"
                        .Cols(lLoopCount).TextAlign = TextAlignEnum.LeftCenter
                    Case "Unit"
                        .Cols(lLoopCount).TextAlign = TextAlignEnum.CenterCenter
                    Case "No"
                        .Cols(lLoopCount).TextAlign = TextAlignEnum.RightCenter
                    Case Else
                        .Cols(lLoopCount).TextAlign = TextAlignEnum.LeftCenter
                End Select
            Next
        End With

        With _GridHead_1
            ' In eRow mode the upper row of the pair takes the full double height and the lower is
            ' hidden at height 0; otherwise both show at single height. Either way the pair totals
            ' 2*gGridHeight, matching grid 0.
            Select Case gMoveWay(EnmColNumber.eCalcReCodeOrder)
                Case EnmPosition_Wf.eRow
                    .Rows((lRow * 2) - 1).Height = gGridHeight * 2
                    .Rows((lRow * 2) - 0).Height = 0
                Case Else
                    .Rows((lRow * 2) - 1).Height = gGridHeight
                    .Rows((lRow * 2) - 0).Height = gGridHeight
            End Select
            .Cols("ReQuant").TextAlign = TextAlignEnum.LeftCenter
        End With

        With _GridHead_2
            .Styles.Normal.TextAlign = TextAlignEnum.LeftCenter
            Select Case gMoveWay(EnmColNumber.eCalcReCodeOrder)
                Case EnmPosition_Wf.eRow
                    .Rows((lRow * 2) - 1).Height = gGridHeight * 2
                    .Rows((lRow * 2) - 0).Height = 0
                Case Else
                    .Rows((lRow * 2) - 1).Height = gGridHeight
                    .Rows((lRow * 2) - 0).Height = gGridHeight
            End Select

        End With

        SetGridHeadBackColor(1, 0, 0, genumOptMain.eKousyu)

        ' gSetPos(1) is the exclusive upper bound CalcMinPrice scans, so this increment is what
        ' brings the new row into the calculation.
        gSetPos(1) = gSetPos(1) + 1

ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    '****************************************************************************************************
    '*   機能概略   : 値段決定表示内容をセットする．
    '*   パラメータ : 
    '****************************************************************************************************
    Private Sub SetResultMinPrice()
        On Error Resume Next
        Dim lLoopCount2 As Integer
        Dim lLoopCount3 As Integer
        Dim lTargetRow(0) As Integer
        Dim lTargetCount As Integer
        Dim sSubName As String
        Dim sDummySplit() As String
        Dim sWorkValue As String
        Dim cTargetPrice As Decimal
        Dim cCalcPrice As Decimal
        Dim cCalcPrice2 As Decimal

        With vsgExplain
            .BeginUpdate()
            ' Dropping all non-fixed rows makes each call a full rebuild, so it can be rerun after
            ' every Calc without leaving stale rows.
            .Rows.Count = .Rows.Fixed       '配列以外クリア

            ' With no set selected (BigIndex -1) the list stays empty after the clear above.
            If mclsMinPrice.BigIndex > -1 Then
                .Rows.Count = .Rows.Count + 1
                sWorkValue = mclsMinPrice.GetData("MainName", 0)
                .Item(.Rows.Count - 1, 0) = "名称"
                .Item(.Rows.Count - 1, 1) = sWorkValue
                For lLoopCount2 = 1 To mclsMinPrice.SubCount

                    .Rows.Count = .Rows.Count + 1
                    sSubName = mclsMinPrice.GetData("SubName", lLoopCount2)
                    .Item(.Rows.Count - 1, 0) = "基準名"
                    .Item(.Rows.Count - 1, 1) = sSubName

                    sWorkValue = mclsMinPrice.GetData("CompareTargetRecode", lLoopCount2)
                    GetTargetRow(sWorkValue, lTargetRow, lTargetCount)

                    ' Each sub entry holds up to three inputs, each as
                    ' "label<TAB>value<TAB>description"; the ReDim gives the split three slots so
                    ' missing parts read as empty, e.g. "A<TAB>10" yields a blank description. The
                    ' first empty label stops the loop, so later inputs are not shown.
                    For lLoopCount3 = 1 To 3
                        sWorkValue = mclsMinPrice.GetData("InputValue" & lLoopCount3, lLoopCount2)
                        sDummySplit = Split(sWorkValue, vbTab)
                        ReDim Preserve sDummySplit(2)
                        If VB.Len(sDummySplit(0)) = 0 Then
                            Exit For
                        End If

                        .Rows.Count = .Rows.Count + 1
                        .Item(.Rows.Count - 1, 0) = sDummySplit(0)
                        .Item(.Rows.Count - 1, 1) = sDummySplit(1)
                        ' Zero-based "sub,input" tag, e.g. sub 2 input 3 becomes "1,2"; only
                        ' tagged rows become editable and get written back on edit.
                        .Rows(.Rows.Count - 1).UserData = (lLoopCount2 - 1) & "," & (lLoopCount3 - 1)
                        SetGridBackColorOLE(vsgExplain, .Rows.Count - 1, 1, Color_Value.内訳書下段背景色)
                        ' The description row carries no UserData, so it stays read-only.
                        If VB.Len(sDummySplit(2)) > 0 Then
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, 0) = "説明"
                            .Item(.Rows.Count - 1, 1) = sDummySplit(2)
                        End If
                    Next
                    cTargetPrice = ThatsNullNum(mclsMinPrice.GetData("TargetPrice", lLoopCount2), 0)
                    cCalcPrice = ThatsNullNum(mclsMinPrice.GetData("CalcPrice", lLoopCount2), 0)
                    cCalcPrice2 = ThatsNullNum(mclsMinPrice.GetData("CalcPrice2", lLoopCount2), 0)

                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "基準額"
                    '--- 倍率入りの価格計算式 ---
                    .Item(.Rows.Count - 1, 1) = mclsMinPrice.GetData("CompareTarget", lLoopCount2) & " = " & TenChaun(CStr(cCalcPrice)) & "　"
                    '--- 倍率入りの価格計算式(Step.2-2) ---
                    If (cCalcPrice2 <> 0) Then
                        .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & "  " & mclsMinPrice.GetData("CompareTarget2", lLoopCount2) & " = " & TenChaun(cCalcPrice2) & "　"
                    End If

                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "計算式"
                    .Item(.Rows.Count - 1, 1) = mclsMinPrice.GetData("FormulaCalc", lLoopCount2)
                    ' The base formula is followed by up to nine extra lines indexed 1 to 9, each
                    ' on a new line; empty ones are skipped.
                    For lLoopCount3 = 1 To 9
                        sWorkValue = mclsMinPrice.GetData("FormulaCalc", lLoopCount2, lLoopCount3)
                        If VB.Len(sWorkValue) > 0 Then
                            .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & vbCrLf & sWorkValue
                        End If
                    Next

                Next
            End If

            ' Sizing runs after EndUpdate so it measures the final text; AutoSizeRows covers all
            ' rows on column 1, so multi-line formulas grow their row.
            .EndUpdate()

            .AutoSizeCol(0)
            .AutoSizeRows(0, 1, .Rows.Count - 1, 1, 2, AutoSizeFlags.None)
        End With

ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    '****************************************************************************************************
    '*   機能概略   : 最安値ランキングのターゲット行を求める
    '*   パラメータ : sValue      ： 値（以上の形式で表す "1,3,5,7,8,9,10,12")
    '*              : lTargetRow()： 対象行番号
    '*              : lTargetCount: 対象件数
    '****************************************************************************************************
    Private Sub GetTargetRow(ByVal sValue As String, ByRef lTargetRow() As Integer, ByRef lTargetCount As Integer)
        On Error Resume Next
        Dim lcountLoop As Integer
        Dim lret As Integer
        Dim stmp() As String

        ' Outputs are reset on each call; the array keeps at least one element even with no hits,
        ' so lTargetCount is the real count.
        lTargetCount = 0
        ReDim lTargetRow(0)
        stmp = Split(sValue, ",")

        For lcountLoop = 0 To UBound(stmp)
            ' Exact, case-sensitive match in column 2 of grid 0 starting at row 0; codes not found
            ' are skipped, e.g. "1,3,5" with 3 absent gives a count of 2.
            lret = _GridHead_0.FindRow(CStr(stmp(lcountLoop)), 0, 2, True, True, False)
            If lret > -1 Then
                lTargetCount = lTargetCount + 1
                ' The array grows by one slot per hit, keeping hits in the order of the input
                ' list.
                ReDim Preserve lTargetRow(lTargetCount - 1)
                lTargetRow(lTargetCount - 1) = lret
            End If
        Next

ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    '****************************************************************************************************
    '*   機能概略   : 最低制限価格を表示する
    '*   パラメータ : 
    '****************************************************************************************************
    Private Sub CalcMinPrice()
        On Error Resume Next
        Dim lCountLoop As Integer
        Dim sCode As String

        ' Without code 4000 in column 2 of grid 0 nothing is calculated and the list is emptied.
        If _GridHead_0.FindRow(CStr(4000), 0, 2, True, True, False) = -1 Then
            vsgExplain.Rows.Count = vsgExplain.Rows.Fixed
        Else
            If mlMinPriceBigIndex > -1 Then                           '最低制限価格母体「何かしら」が作成されていること
                ' The selected set index is copied in before any head data is passed.
                mclsMinPrice.BigIndex = mlMinPriceBigIndex
                ' Scans data rows up to the count kept by AddGridHeadRow.
                For lCountLoop = _GridHead_0.Rows.Fixed To gSetPos(1) - 1
                    sCode = _GridHead_0.Item(lCountLoop, 1)
                    ' Only codes whose length equals Code桁数.経費, that start with "5" and are not
                    ' "50001" are passed on.
                    If VB.Len(sCode) = Code桁数.経費 And VB.Left(sCode, 1) = "5" And sCode <> "50001" Then
                        ' Values for head row r come from the upper row 2r-1 of its pair in grid
                        ' 1, columns 6, 9, 12 and 15, e.g. r=4 reads row 7.
                        mclsMinPrice.SetHeadData(_GridHead_0.Item(lCountLoop, genumColHead0Index.eReCode), ThatsNullNum(_GridHead_1.Item((lCountLoop * 2) - 1, 6), 0), ThatsNullNum(_GridHead_1.Item((lCountLoop * 2) - 1, 9), 0), ThatsNullNum(_GridHead_1.Item((lCountLoop * 2) - 1, 12), 0), ThatsNullNum(_GridHead_1.Item((lCountLoop * 2) - 1, 15), 0))
                    End If
                Next
                ' Calc must follow all SetHeadData calls, and SetResultMinPrice reads what it
                ' produces.
                mclsMinPrice.Calc()
                SetResultMinPrice()
            Else
                vsgExplain.Rows.Count = vsgExplain.Rows.Fixed
            End If
        End If
ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    Private Sub vsgExplain_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsgExplain.AfterEdit
        On Error Resume Next
        Dim sUserData As String
        Dim sDummySplit() As String
        Dim lGridRow As Integer
        Dim lGridTopRow As Integer

        With vsgExplain
            sUserData = .Rows(e.Row).UserData
            ' Label, formula and description rows carry no tag and are ignored here.
            If sUserData <> "" Then

                lGridRow = e.Row
                lGridTopRow = .TopRow

                sDummySplit = Split(sUserData, ",")
                ' Forces two slots before both indices go to Short, so the cell text is stored at
                ' (sub, input), e.g. "1,2".
                ReDim Preserve sDummySplit(1)
                mclsMinPrice(CShort(ThatsNullNum(sDummySplit(0), 0)), CShort(ThatsNullNum(sDummySplit(1), 0))) = .Item(e.Row, 1)
                ' The rebuild resets scrolling and selection, so the saved top row and row are
                ' restored; rows come back in the same order, so e.Row again points at the edited
                ' input.
                mclsMinPrice.Calc()
                SetResultMinPrice()

                .TopRow = lGridTopRow
                .Select(lGridRow, 1)
                .Focus()
            End If
        End With
        ' IME is forced off and editability refreshed for wherever the cursor now is.
        vsgExplain.ImeMode = Windows.Forms.ImeMode.Off
        SetEnabledGrid()

ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    ''' <summary>
    ''' Enter, MouseDown and RowColChange all turn IME off and re-run SetEnabledGrid so AllowEditing
    ''' follows the current row.
    ''' </summary>
    Private Sub vsgExplain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsgExplain.Enter
        On Error Resume Next
        vsgExplain.ImeMode = Windows.Forms.ImeMode.Off
        SetEnabledGrid()
ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    Private Sub vsgExplain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles vsgExplain.KeyDown
        On Error Resume Next
        Dim sClip As String
        With vsgExplain
            ' Key handling only applies while the current row is editable.
            If .AllowEditing Then
                ' Delete without Shift opens the editor with empty text rather than clearing the
                ' cell directly, so the value still passes through ValidateEdit and AfterEdit.
                If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
                    .StartEditing()
                    .Editor.Text = ""
                ElseIf e.KeyCode = System.Windows.Forms.Keys.C And e.Modifiers = System.Windows.Forms.Keys.Control Then     '（小）C,Ctrl
                    ' Ctrl+C copies the current cell's text.
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(.Text)
                ElseIf e.KeyCode = System.Windows.Forms.Keys.V And e.Modifiers = System.Windows.Forms.Keys.Control Then     '（小）V,Ctrl

                    'Excelの改行ままコピペによるゴミの抜取り
                    sClip = My.Computer.Clipboard.GetText
                    ' Only the first cell is kept: the text up to the first tab or line break.
                    sClip = Split(Replace(Replace(sClip, vbCr, vbTab), vbLf, vbTab), vbTab)(0)

                    ' Editing starts, with the pasted text, only when something is left after trimming.
                    If Len(sClip) > 0 Then
                        .StartEditing()
                        .Editor.Text = sClip
                    End If
                ElseIf e.KeyCode = System.Windows.Forms.Keys.X And e.Modifiers = System.Windows.Forms.Keys.Control Then     '（小）X,Ctrl
                    ' Ctrl+X copies like Ctrl+C, then empties the editor like Delete.
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(.Text)
                    .StartEditing()
                    .Editor.Text = ""
                End If
            End If
        End With
ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    Private Sub vsgExplain_MouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vsgExplain.MouseDown
        On Error Resume Next
        vsgExplain.ImeMode = Windows.Forms.ImeMode.Off
        SetEnabledGrid()
ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    Private Sub vsgExplain_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsgExplain.RowColChange
        On Error Resume Next
        vsgExplain.ImeMode = Windows.Forms.ImeMode.Off
        SetEnabledGrid()

ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    Private Sub vsgExplain_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles vsgExplain.ValidateEdit
        On Error Resume Next

        With vsgExplain
            ' Non-numeric text beeps and keeps the editor open; empty text also fails IsNumeric,
            ' so an edit emptied by Delete or Ctrl+X cannot be committed.
            If Not IsNumeric(.Editor.Text) Then
                Beep()
                e.Cancel = True
            End If
        End With


ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    Private Sub SetEnabledGrid()
        On Error Resume Next

        With vsgExplain
            ' With the cursor out of range (e.g. row -1) AllowEditing is left as it was.
            If (.Row < 0 Or .Row > .Rows.Count - 1) Then
                Exit Sub
            ElseIf (.Col < 0 Or .Col > .Cols.Count - 1) Then
                Exit Sub
            ElseIf ThatsNull(.Rows(.Row).UserData) <> "" Then
                .AllowEditing = True
            Else
                .AllowEditing = False
            End If
        End With


ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub

    Private Sub SetEnabledButton()
        On Error Resume Next

        ' The main button depends on mcConstPrice being nonzero; the other four are enabled
        ' together whenever geExp is not eNone.
        cmdExpMain.Enabled = mcConstPrice <> 0
        cmdExpTumiage.Enabled = geExp <> genumExpDisp.eNone
        cmdExpHosei.Enabled = geExp <> genumExpDisp.eNone
        cmdMinPrice.Enabled = geExp <> genumExpDisp.eNone
        cmdExpItiran.Enabled = geExp <> genumExpDisp.eNone

ErrorHandler:

        If Err.Number Then
            Err.Clear()
            'COMエラー時の回避処理
        End If
    End Sub


End Class

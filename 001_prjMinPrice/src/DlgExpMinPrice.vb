' A modal dialog that copies expense rows from frmHead's two head grids into its own grid and
' sends each row's four price-head amounts to mclsMinPrice. The user picks which price-head column
' each of the two combos shows (Price1 and Price2), picks a rule set (BigIndex) through
' DlgExpMinPriceList, and edits rule inputs in gridExplain. Each accepted change is stored in
' mclsMinPrice and followed by Calc and then SetResult. SetResult rebuilds gridExplain from
' GetData and marks the grid rows that fail a rule in red. LoadForm is the entry point, and it
' must build the grid and the combos before any Calc runs.
Option Strict Off
Option Explicit On
Friend Class DlgExpMinPrice

    ''' <summary>
    ''' The one calculation object for the dialog. It receives head data from InitGrid and
    ''' CheckSyouhizei, the two MitIndex values from the combos, BigIndex from the settings or the
    ''' rule dialog, and input values from gridExplain edits.
    ''' </summary>
    Private mclsMinPrice As New ClassMinPrice

    ''' <summary>
    ''' Runs InitGrid first, so every row has reached SetHeadData before anything calculates.
    ''' InitCombo then sets the combo selections, which raise the combo handler to fill Price1 and
    ''' Price2. Only after that is the stored rule restored and the form shown.
    ''' </summary>
    Public Sub LoadForm()

        On Error Resume Next

        Call InitGrid()

        Call InitCombo()

        Dim lBigIndex As Long
        ' The stored setting falls back to -1 when none is saved. With -1, no rule is applied, and
        ' gridExplain stays empty until the user picks one with cmdRule.
        lBigIndex = CLng(GetDBSettingNumValue(genumSettingType.glngSETTING_LONG, "制限価格BigIndex", True, -1))
        If lBigIndex > -1 Then
            mclsMinPrice.BigIndex = CInt(lBigIndex)
            mclsMinPrice.Calc()
            Call SetResult()
        End If

        ' Blocks until cmdOK sets DialogResult or the user closes the form. The Err clear below
        ' keeps any swallowed error from reaching the caller's Err object.
        Me.ShowDialog()

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Both combos share this handler, and the sender decides the slot: _cboMit_0 drives
    ''' MitIndex(0) and the Price1 column, and _cboMit_1 drives MitIndex(1) and Price2.
    ''' </summary>
    Private Sub cboMit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cboMit_1.SelectedIndexChanged, _cboMit_0.SelectedIndexChanged

        On Error Resume Next

        Dim cbo As ComboBox = CType(sender, ComboBox)
        Dim lMitIndex As Short = CShort(IIf(cbo Is _cboMit_0, 0, 1))
        Dim lPriceHead As Integer
        With grid
            ' SelectedIndex is -1 when nothing is selected, and then nothing is copied or
            ' recalculated.
            If cbo.SelectedIndex >= 0 Then
                ' ItemData (0 to 3) is an offset from the PriceHead1 column, so PriceHead1 to
                ' PriceHead4 must stay adjacent and in order. For example, item " 実行予算書 " has
                ' ItemData 1, giving column 11 + 1 = 12, which is PriceHead2.
                lPriceHead = .Cols.Item("PriceHead1").Index + cbo.Items.Item(cbo.SelectedIndex).ItemData
                Dim lPrice As Integer = CInt(IIf(lMitIndex = 0, .Cols.Item("Price1").Index, .Cols.Item("Price2").Index))
                Dim i As Integer
                ' Starts at Rows.Fixed so the caption row is never overwritten. The raw amount
                ' stays in the hidden PriceHead column, and only the TenChaun result is shown.
                For i = .Rows.Fixed To .Rows.Count - 1
                    .Item(i, lPrice) = TenChaun(.Item(i, lPriceHead))
                Next i
                ' Stores the ItemData and not SelectedIndex, because the optional items can sit at
                ' a position that differs from their ItemData.
                mclsMinPrice.MitIndex(lMitIndex) = CShort(cbo.Items.Item(cbo.SelectedIndex).ItemData)
                mclsMinPrice.Calc()
                Call SetResult()
            End If
        End With

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        On Error Resume Next

        ' Setting DialogResult on a form shown with ShowDialog closes it and returns OK to
        ' LoadForm.
        DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Opens the rule list seeded with the current BigIndex. A returned value above -1 replaces the
    ''' rule, triggers a recalculation and is saved under the same key LoadForm reads, so the next
    ''' LoadForm restores it.
    ''' </summary>
    Private Sub cmdRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRule.Click

        On Error Resume Next

        Using dlg As New DlgExpMinPriceList

            dlg.BigIndex = mclsMinPrice.BigIndex

            dlg.ShowDialog()

            ' A value of -1 from the list dialog leaves the previous rule and the saved setting
            ' unchanged.
            If dlg.BigIndex > -1 Then
                mclsMinPrice.BigIndex = dlg.BigIndex
                mclsMinPrice.Calc()
                Call SetResult()
                SaveDBSetting(genumSettingType.glngSETTING_LONG, "制限価格BigIndex", vbTab & "NotSave" & vbTab, CDec(mclsMinPrice.BigIndex), True)
            End If
            dlg.Dispose()

        End Using

    End Sub

    ''' <summary>
    ''' Intentionally empty; all setup runs in LoadForm before ShowDialog.
    ''' </summary>
    Private Sub DlgExpMinPrice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Builds a fixed 16-column layout that other code reaches by column name. The combo handler
    ''' also relies on the column order (PriceHead1 to PriceHead4 in a row), and so does SetResult,
    ''' which colours the range from Price1 to Price2 that includes Sep2.
    ''' </summary>
    Private Sub InitGrid()

        On Error Resume Next
        With grid
            .Rows.Count = 1
            .Cols.Count = 16
            .Rows.Fixed = 1
            .Cols.Fixed = 0
            .Cols.Item(0).Name = "Code"
            .Cols.Item(1).Name = "Recode"
            .Cols.Item(2).Name = "Level1"
            .Cols.Item(3).Name = "Level2"
            .Cols.Item(4).Name = "Level3"
            .Cols.Item(5).Name = "Level4"
            .Cols.Item(6).Name = "Name"
            .Cols.Item(7).Name = "Sep1"
            .Cols.Item(8).Name = "Price1"
            .Cols.Item(9).Name = "Sep2"
            .Cols.Item(10).Name = "Price2"
            .Cols.Item(11).Name = "PriceHead1"
            .Cols.Item(12).Name = "PriceHead2"
            .Cols.Item(13).Name = "PriceHead3"
            .Cols.Item(14).Name = "PriceHead4"
            .Cols.Item(15).Name = "Outline"
            '--制限価格計算書で使用する部分のみを取得
            .Item(0, .Cols.Item("Code").Index) = "Code"
            .Item(0, .Cols.Item("Recode").Index) = "Recode"
            .Item(0, .Cols.Item("Level1").Index) = "経費名"
            .Item(0, .Cols.Item("Level2").Index) = "経費名"
            .Item(0, .Cols.Item("Level3").Index) = "経費名"
            .Item(0, .Cols.Item("Level4").Index) = "経費名"
            .Item(0, "Name") = "経費名"
            .Item(0, .Cols.Item("Price1").Index) = "予定価格"
            .Item(0, .Cols.Item("Price2").Index) = "入札価格"
            .Item(0, .Cols.Item("Outline").Index) = "摘 要"
            ' Hidden columns still hold data. Recode is what FindRow searches in CheckSyouhizei
            ' and GetTargetRow, and the PriceHead columns keep the raw amounts.
            .Cols.Item("Code").Visible = False
            .Cols.Item(.Cols.Item("Recode").Index).Visible = False
            .Cols.Item(.Cols.Item("Sep1").Index).Visible = False
            .Cols.Item(.Cols.Item("Sep2").Index).Visible = False
            .Cols.Item(.Cols.Item("PriceHead1").Index).Visible = False
            .Cols.Item(.Cols.Item("PriceHead2").Index).Visible = False
            .Cols.Item(.Cols.Item("PriceHead3").Index).Visible = False
            .Cols.Item(.Cols.Item("PriceHead4").Index).Visible = False
            ' Narrow columns that SetGridBackColorOLE later fills with a per-level background
            ' colour.
            .Cols.Item(.Cols.Item("Level1").Index).Width = 13
            .Cols.Item(.Cols.Item("Level2").Index).Width = 13
            .Cols.Item(.Cols.Item("Level3").Index).Width = 13
            .Cols.Item(.Cols.Item("Level4").Index).Width = 13
            .Cols.Item("Name").Width = 130
            .Cols.Item(.Cols.Item("Price1").Index).Width = 80
            .Cols.Item(.Cols.Item("Price2").Index).Width = 80
            Call SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
            .Cols.Item(.Cols.Item("Level1").Index).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols.Item(.Cols.Item("Level2").Index).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols.Item(.Cols.Item("Level3").Index).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols.Item(.Cols.Item("Level4").Index).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols.Item("Name").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols.Item(.Cols.Item("Price1").Index).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols.Item(.Cols.Item("Price2").Index).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols.Item(.Cols.Item("Outline").Index).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        End With

        ' Copies rows from the fixed rows up to gSetPos(1) - 1 of _GridHead_0, taking only codes
        ' whose length equals Code桁数.経費, that start with "5" and are not "50001".
        With My.Forms.frmHead._GridHead_0
            Dim i As Integer
            Dim c As C1.Win.C1FlexGrid.C1FlexGrid = My.Forms.frmHead._GridHead_1
            For i = .Rows.Fixed To gSetPos(1) - 1
                Dim strC1 As String = CStr(.Item(i, 1))
                If Len(strC1) = Code桁数.経費 And Strings.Left(strC1, 1) = "5" And strC1 <> "50001" Then
                    grid.Rows.Count = grid.Rows.Count + 1
                    grid.Item(grid.Rows.Count - 1, "Code") = .Item(i, 1)            'Code
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("Recode").Index) = .Item(i, 2)        'Recode
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("Level1").Index) = .Item(i, 4)        '経費Level1
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("Level2").Index) = .Item(i, 5)        '経費Level2
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("Level3").Index) = .Item(i, 6)        '経費Level3
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("Level4").Index) = .Item(i, 7)        '経費Level4
                    grid.Item(grid.Rows.Count - 1, "Name") = .Item(i, 8)          '名称
                    ' _GridHead_1 holds two rows per head row, so head row i reads row 2i - 1 (for
                    ' example, i = 3 reads row 5). The four amounts sit in every third column: 6,
                    ' 9, 12 and 15.
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead1").Index) = c.Item(i * 2 - 1, 6)    '内訳書名1
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead2").Index) = c.Item(i * 2 - 1, 9)    '内訳書名2
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead3").Index) = c.Item(i * 2 - 1, 12)    '内訳書名3
                    grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead4").Index) = c.Item(i * 2 - 1, 15)    '内訳書名4
                    ' Registers the row with the calculator keyed by its Recode. Empty amounts
                    ' become 0 through ThatsNullNum.
                    Call mclsMinPrice.SetHeadData(grid.Item(grid.Rows.Count - 1, grid.Cols.Item("Recode").Index), _
                            ThatsNullNum(grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead1").Index), 0), _
                            ThatsNullNum(grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead2").Index), 0), _
                            ThatsNullNum(grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead3").Index), 0), _
                            ThatsNullNum(grid.Item(grid.Rows.Count - 1, grid.Cols.Item("PriceHead4").Index), 0))
                    ' Copies the source row's visibility. SetResult may later make a hidden row
                    ' visible when a rule flags it.
                    grid.Rows.Item(grid.Rows.Count - 1).Visible = .Rows.Item(i).Visible
                End If
            Next i
        End With

        ' Must run after all rows are copied, because it finds rows by Recode in the finished
        ' grid.
        Call CheckSyouhizei()

        Call SetGridBackColorOLE(grid, grid.Rows.Fixed, grid.Cols.Item("Level1").Index, grid.Rows.Count - 1, grid.Cols.Item("Level1").Index, mdlMe.Color_Value.工種の背景色.Level1)
        Call SetGridBackColorOLE(grid, grid.Rows.Fixed, grid.Cols.Item("Level2").Index, grid.Rows.Count - 1, grid.Cols.Item("Level2").Index, mdlMe.Color_Value.工種の背景色.Level2)
        Call SetGridBackColorOLE(grid, grid.Rows.Fixed, grid.Cols.Item("Level3").Index, grid.Rows.Count - 1, grid.Cols.Item("Level3").Index, mdlMe.Color_Value.工種の背景色.Level3)
        Call SetGridBackColorOLE(grid, grid.Rows.Fixed, grid.Cols.Item("Level4").Index, grid.Rows.Count - 1, grid.Cols.Item("Level4").Index, mdlMe.Color_Value.工種の背景色.Level4)
        Call SetGridText(grid, grid.Rows.Fixed, grid.Cols.Item("Sep1").Index, grid.Rows.Count - 1, grid.Cols.Item("Sep1").Index, "@@@")
        Call SetGridText(grid, grid.Rows.Fixed, grid.Cols.Item("Sep2").Index, grid.Rows.Count - 1, grid.Cols.Item("Sep2").Index, "@@@")
        Call SetGridAllRowAllowMerging(grid.Rows, True)

        ' gridExplain has no fixed rows and one fixed label column. ExtendLastCol stretches the
        ' value column to the grid width.
        With gridExplain
            .Rows.Count = 0
            .Cols.Count = 2
            .Cols.Fixed = 1
            .Cols.Item(0).Width = 80
            .ExtendLastCol = True
            .Cols.Item(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols.Item(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        End With

    End Sub

    ''' <summary>
    ''' Takes the four amounts of the row with Recode "4000" and recomputes rows "4001"
    ''' (CalcSyouhizei with False) and "5000" (with True) from them. A target row is overwritten and
    ''' re-sent to SetHeadData only when at least one of its four values differs. Without a "4000"
    ''' row nothing changes, and a missing "4001" row does not stop the "5000" check.
    ''' </summary>
    Private Sub CheckSyouhizei()

        On Error Resume Next

        ' Elements 0 to 3 line up with PriceHead1 to PriceHead4.
        Dim curSyouhizeiKazei(3) As Decimal
        With grid
            'rowindexは消費税を抜いたいる行を捜す
            Dim lRowIndex As Integer = grid.FindRow("4000", 0, .Cols.Item("Recode").Index, True, True, False)
            If lRowIndex > -1 Then
                curSyouhizeiKazei(0) = ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead1").Index), 0)
                curSyouhizeiKazei(1) = ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead2").Index), 0)
                curSyouhizeiKazei(2) = ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead3").Index), 0)
                curSyouhizeiKazei(3) = ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead4").Index), 0)
                '---2008/05/09
                lRowIndex = .FindRow("4001", 0, .Cols.Item("Recode").Index, True, True, False)
                If lRowIndex > -1 Then
                    If ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead1").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(0), False) _
                        Or ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead2").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(1), False) _
                        Or ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead3").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(2), False) _
                        Or ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead4").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(3), False) _
                        Then
                        .Item(lRowIndex, .Cols.Item("PriceHead1").Index) = CalcSyouhizei(curSyouhizeiKazei(0), False)
                        .Item(lRowIndex, .Cols.Item("PriceHead2").Index) = CalcSyouhizei(curSyouhizeiKazei(1), False)
                        .Item(lRowIndex, .Cols.Item("PriceHead3").Index) = CalcSyouhizei(curSyouhizeiKazei(2), False)
                        .Item(lRowIndex, .Cols.Item("PriceHead4").Index) = CalcSyouhizei(curSyouhizeiKazei(3), False)
                        Call mclsMinPrice.SetHeadData(.Item(lRowIndex, "ReCode"), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead1").Index), 0), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead2").Index), 0), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead3").Index), 0), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead4").Index), 0))
                    End If
                End If
                '-------------------
                lRowIndex = .FindRow("5000", 0, .Cols.Item("Recode").Index, True, True, False)
                If lRowIndex > -1 Then
                    If ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead1").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(0), True) _
                        Or ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead2").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(1), True) _
                        Or ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead3").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(2), True) _
                        Or ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead4").Index), 0) <> _
                        CalcSyouhizei(curSyouhizeiKazei(3), True) _
                        Then
                        .Item(lRowIndex, .Cols.Item("PriceHead1").Index) = CalcSyouhizei(curSyouhizeiKazei(0), True)
                        .Item(lRowIndex, .Cols.Item("PriceHead2").Index) = CalcSyouhizei(curSyouhizeiKazei(1), True)
                        .Item(lRowIndex, .Cols.Item("PriceHead3").Index) = CalcSyouhizei(curSyouhizeiKazei(2), True)
                        .Item(lRowIndex, .Cols.Item("PriceHead4").Index) = CalcSyouhizei(curSyouhizeiKazei(3), True)
                        Call mclsMinPrice.SetHeadData(.Item(lRowIndex, "ReCode"), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead1").Index), 0), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead2").Index), 0), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead3").Index), 0), _
                                ThatsNullNum(.Item(lRowIndex, .Cols.Item("PriceHead4").Index), 0))
                    End If
                End If
            End If
        End With

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Both combos get the same list, with ItemData as the price-head offset. Items 2 and 3 appear
    ''' only when gMoveWay(20) or gMoveWay(21) is set. For example, with only gMoveWay(21) set,
    ''' ItemData 3 sits at position 2.
    ''' </summary>
    Private Sub InitCombo()

        On Error Resume Next

        _cboMit_0.Items.Add(New classComboBoxItem(" 標準見積書 ", 0))
        _cboMit_0.Items.Add(New classComboBoxItem(" 実行予算書 ", 1))
        If gMoveWay(20) Then _cboMit_0.Items.Add(New classComboBoxItem(" 予備見積書.1 ", 2))
        If gMoveWay(21) Then _cboMit_0.Items.Add(New classComboBoxItem(" 予備見積書.2 ", 3))
        _cboMit_1.Items.Add(New classComboBoxItem(" 標準見積書 ", 0))
        _cboMit_1.Items.Add(New classComboBoxItem(" 実行予算書 ", 1))
        If gMoveWay(20) Then _cboMit_1.Items.Add(New classComboBoxItem(" 予備見積書.1 ", 2))
        If gMoveWay(21) Then _cboMit_1.Items.Add(New classComboBoxItem(" 予備見積書.2 ", 3))

        ' Both combos start on ItemData 0, so Price1 and Price2 both begin from PriceHead1.
        _cboMit_0.SelectedIndex = 0
        _cboMit_1.SelectedIndex = 0

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Only rows that SetResult tagged with UserData are written back.
    ''' </summary>
    Private Sub gridExplain_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridExplain.AfterEdit

        On Error Resume Next

        With gridExplain

            ' The tag has the form "sub,input" with zero-based indexes. For example, "0,2"
            ' addresses the third InputValue of the first sub-rule.
            Dim strUserData As String = ThatsNull(.Rows.Item(e.Row).UserData)

            If strUserData <> "" Then
                ' The scroll position and the row are saved because SetResult clears and rebuilds
                ' gridExplain. They are restored afterwards so the user stays on the edited row.
                Dim lBackR As Integer = e.Row
                Dim lBackT As Integer = .TopRow

                ' ReDim Preserve pads the split to two elements, so a tag without a comma still
                ' yields a second index of 0.
                Dim statUserData() As String = Split(strUserData, ",")
                ReDim Preserve statUserData(1)
                mclsMinPrice(CShort(ThatsNullNum(statUserData(0), 0)), CShort(ThatsNullNum(statUserData(1), 0))) = CStr(.Item(e.Row, 1))

                mclsMinPrice.Calc()
                Call SetResult()

                .TopRow = lBackT
                .Select(lBackR, 1)
                .Focus()
            End If

        End With

        ' Input is numeric, so the IME is switched off, and editability is re-evaluated for the
        ' current row.
        gridExplain.ImeMode = Windows.Forms.ImeMode.Off
        Call SetEnabledGrid()

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub gridExplain_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridExplain.Enter

        On Error Resume Next

        gridExplain.ImeMode = Windows.Forms.ImeMode.Off
        Call SetEnabledGrid()

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub gridExplain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridExplain.KeyDown

        On Error Resume Next

        ' Clipboard keys go to the shared HandleGridClipBoard helper.
        Call HandleGridClipBoard(CType(sender, C1.Win.C1FlexGrid.C1FlexGrid), e, False)

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub gridExplain_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridExplain.MouseDown

        On Error Resume Next

        gridExplain.ImeMode = Windows.Forms.ImeMode.Off
        Call SetEnabledGrid()

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub gridExplain_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridExplain.RowColChange

        On Error Resume Next

        gridExplain.ImeMode = Windows.Forms.ImeMode.Off
        Call SetEnabledGrid()

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Rejects any non-numeric text, including an empty cell, by cancelling with a beep. AfterEdit
    ''' therefore only ever sees numeric text.
    ''' </summary>
    Private Sub gridExplain_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridExplain.ValidateEdit

        With gridExplain
            If Not (IsNumeric(.Editor.Text)) Then
                Beep()
                e.Cancel = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' Only rows carrying UserData, which are the input rows, are editable. Label, result and
    ''' separator rows stay read-only. The bounds checks cover the -1 row or column used when there
    ''' is no selection.
    ''' </summary>
    Private Sub SetEnabledGrid()

        On Error Resume Next

        With gridExplain
            If .Row < 0 Or .Row > .Rows.Count - 1 Then Exit Sub
            If .Col < 0 Or .Col > .Cols.Count - 1 Then Exit Sub

            If ThatsNull(.Rows.Item(.Row).UserData) <> "" Then
                .AllowEditing = True
            Else
                .AllowEditing = False
            End If
        End With

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' First clears every Outline note and resets Price1 to Price2 to the default colour. It then
    ''' rebuilds gridExplain from scratch: a name row and a separator, then for each sub-rule a 基準名
    ''' row, up to three input rows (each possibly followed by 説明), then 基準額, 判断基準, 計算式 and a thin
    ''' black separator.
    ''' </summary>
    Private Sub SetResult()

        On Error Resume Next

        With Me.grid
            Call SetGridText(grid, .Rows.Fixed, .Cols.Item("Outline").Index, .Rows.Count - 1, .Cols.Item("Outline").Index, "")
            Call SetGridForeColor(grid, .Rows.Fixed, .Cols.Item("Price1").Index, .Rows.Count - 1, .Cols.Item("Price2").Index, .ForeColor)
        End With
        With gridExplain
            Dim lTargetCount As Integer
            Dim lTargetRow() As Integer = Nothing
            Dim sRet As String
            Dim i As Integer
            Dim btmp As Decimal
            Dim atmp As Decimal
            Dim j As Integer
            Dim sValue As String
            Dim statValue() As String

            .BeginUpdate()
            Dim lBackT As Integer = .TopRow

            ' gridExplain has no fixed rows, so this empties it completely.
            .Rows.Count = .Rows.Fixed

            ' With no rule chosen, gridExplain stays empty and lblRule keeps its previous text.
            If mclsMinPrice.BigIndex > -1 Then
                .Rows.Count = .Rows.Count + 1
                sRet = mclsMinPrice.GetData("MainName", 0, 0)
                lblRule.Text = sRet
                .Item(.Rows.Count - 1, 0) = "名称"
                .Item(.Rows.Count - 1, 1) = sRet
                .AutoSizeRow(.Rows.Count - 1)
                .Rows.Count = .Rows.Count + 1
                Call SetGridBackColor(gridExplain, .Rows.Count - 1, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.Color.Black)
                .Rows.Item(.Rows.Count - 1).Height = 2
                For i = 1 To mclsMinPrice.SubCount
                    .Rows.Count = .Rows.Count + 1
                    Dim lName As String = mclsMinPrice.GetData("SubName", i, 0)
                    .Item(.Rows.Count - 1, 0) = "基準名"
                    .Item(.Rows.Count - 1, 1) = lName
                    sRet = mclsMinPrice.GetData("CompareTargetRecode", i, 0)
                    ' Resolves the sub-rule's comma-separated Recode list to row numbers in grid.
                    ' These rows are marked below if the rule fails.
                    Call GetTargetRow(sRet, lTargetRow, lTargetCount)
                    For j = 1 To 3
                        sValue = mclsMinPrice.GetData("InputValue" & j, i, 0)
                        ' An input value is tab-separated into label, value and explanation. ReDim
                        ' Preserve pads the result to three parts, so "A" & vbTab & "10" gives
                        ' label A, value 10 and an empty explanation.
                        statValue = Split(sValue, vbTab)
                        ReDim Preserve statValue(2)
                        ' An empty label ends the inputs for this sub-rule, so later InputValue
                        ' slots are not read.
                        If Len(statValue(0)) = 0 Then Exit For
                        .Rows.Count = .Rows.Count + 1
                        .Item(.Rows.Count - 1, 0) = statValue(0)
                        .Item(.Rows.Count - 1, 1) = statValue(1)
                        ' Stores zero-based indexes that gridExplain_AfterEdit parses back into
                        ' mclsMinPrice's indexer.
                        .Rows(.Rows.Count - 1).UserData = CStr(i - 1) & "," & CStr(j - 1)
                        Call SetGridStyle(gridExplain, .Rows.Count - 1, 1, "Nidan")
                        If Len(statValue(2)) > 0 Then
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, 0) = "説明"
                            .Item(.Rows.Count - 1, 1) = statValue(2)
                        End If
                    Next j
                    .AutoSizeRow(.Rows.Count - 1)
                    btmp = ThatsNullNum(mclsMinPrice.GetData("TargetPrice", i, 0), 0)
                    atmp = ThatsNullNum(mclsMinPrice.GetData("CalcPrice", i, 0), 0)
                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "基準額"
                    .Item(.Rows.Count - 1, 1) = mclsMinPrice.GetData("CompareTarget", i, 0) & " = " & TenChaun(atmp) & "　"
                    .AutoSizeRow(.Rows.Count - 1)
                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "判断基準"
                    Dim sAns As String = mclsMinPrice.GetData("Answer", i, 0)
                    ' An empty Answer is shown as ◎. Otherwise the answer is shown in red, each
                    ' target row in grid is made visible, the row gets the answer and sub-rule
                    ' name as its Outline, and its prices turn red.
                    If Len(sAns) = 0 Then
                        .Item(.Rows.Count - 1, 1) = "◎"
                    Else
                        .Item(.Rows.Count - 1, 1) = sAns
                        Call SetGridForeColor(gridExplain, .Rows.Count - 1, 1, 0, 0, System.Drawing.Color.Red)
                        For j = 0 To lTargetCount - 1
                            Me.grid.Rows.Item(lTargetRow(j)).Visible = True
                            Me.grid.Item(lTargetRow(j), Me.grid.Cols.Item("Outline").Index) = sAns & " " & lName
                            Call SetGridForeColor(grid, lTargetRow(j), Me.grid.Cols.Item("Price1").Index, lTargetRow(j), Me.grid.Cols.Item("Price2").Index, System.Drawing.Color.Red)
                        Next j
                    End If
                    ' Appends the comparison of TargetPrice (btmp) against CalcPrice (atmp). For
                    ' example, btmp 900 and atmp 1000 give " < 基準額", and equal values give " =
                    ' 基準額".
                    .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & _
                        "　入札用見積書:" & TenChaun(btmp) & "　" & _
                        IIf(btmp < atmp, " < 基準額", IIf(btmp > atmp, " > 基準額", " = 基準額")) & ":" & TenChaun(atmp)
                    .AutoSizeRow(.Rows.Count - 1)
                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "計算式"
                    .Item(.Rows.Count - 1, 1) = mclsMinPrice.GetData("FormulaCalc", i, 0)
                    ' Slot 0 of FormulaCalc is the first line. Non-empty slots 1 to 9 are added as
                    ' further lines in the same cell, and AutoSizeRow then fits them.
                    For j = 1 To 9
                        sRet = mclsMinPrice.GetData("FormulaCalc", i, j)
                        If Len(sRet) > 0 Then
                            .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & vbNewLine & sRet
                        End If
                    Next j
                    .AutoSizeRow(.Rows.Count - 1)
                    .Rows.Count = .Rows.Count + 1
                    Call SetGridBackColor(gridExplain, .Rows.Count - 1, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.Color.Black)
                    .Rows.Item(.Rows.Count - 1).Height = 2
                Next i
                ' Restores the scroll position saved before the rebuild.
                .TopRow = lBackT
            End If

            .EndUpdate()

            ' Runs after EndUpdate so the label column fits the new contents.
            .AutoSizeCol(0)

        End With

    End Sub

    ''' <summary>
    ''' Resets the count to 0 and the array to a single element, then grows the array by one for
    ''' each Recode found in grid. Recodes not found are skipped, so callers must loop over
    ''' lTargetCount and not over the array length.
    ''' </summary>
    Private Sub GetTargetRow(ByVal sValue As String, ByRef lTargetRow() As Integer, ByRef lTargetCount As Integer)

        On Error Resume Next

        lTargetCount = 0
        ReDim lTargetRow(0)

        Dim rowtmp As Integer
        Dim i As Integer
        Dim sValues() As String = Split(sValue, ",")
        For i = 0 To UBound(sValues)
            rowtmp = Me.grid.FindRow(sValues(i), 0, Me.grid.Cols.Item("Recode").Index, True, True, False)
            If rowtmp > -1 Then
                lTargetCount = lTargetCount + 1
                ReDim Preserve lTargetRow(lTargetCount - 1)
                lTargetRow(lTargetCount - 1) = rowtmp
            End If
        Next i

    End Sub

End Class

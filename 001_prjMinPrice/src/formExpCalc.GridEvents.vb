' Keeps the rate grids (gridRitu0, gridRitu1) and the single-choice option grids (grid契約保障,
' grid工事場所区分, grid工種区分) of formExpCalc in step with user input. Each option grid holds a "Value"
' column in which exactly one data row is marked 1, and gridOpt_Change moves that mark to the
' cursor row, shows the row's "ToolTip" text and refreshes images via Set_ColImage. A change of
' grid工種区分 then drives grid工事場所区分_Enabled, which greys or enables dependent grids and controls
' according to meExpTemp. Every handler swallows its own errors, and any real change of a value
' enables cmdRenewal.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form
    
    '************************************************************************************************
    ' ﾒﾝﾊﾞ定数宣言
    '************************************************************************************************
    
	'************************************************************************************************
	' gridRitu イベントプロシージャ
	'************************************************************************************************
    Private Sub gridRitu_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridRitu0.MouseDown, gridRitu1.MouseDown
        ' Shared by both rate grids: IMEONOFF_gridRitu and then EditChk_gridRitu are run on the
        ' grid that raised the event, and any error they raise is cleared rather than shown.
        On Error Resume Next
        IMEONOFF_gridRitu(sender)
        EditChk_gridRitu(sender)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Handles only gridRitu0. A separator line is requested through DrawGridLine on rows whose
    ''' "Result2" is 99, and on the first row of each new "Kind" group.
    ''' </summary>
    Private Sub gridRitu_OwnerDrawCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles gridRitu0.OwnerDrawCell
        On Error Resume Next
        Dim intMyKind As Integer
        With gridRitu0
            ' If the grid has no "Result2" column, no lines are drawn at all.
            If Not .Cols.Item("Result2") Is Nothing Then
                If ThatsNullNum(.Item(e.Row, "Result2")) = 99 Then
                    ' 目標単価行・計上利益行の場合には罫線を引く
                    DrawGridLine(gridRitu0, e, System.Drawing.SystemColors.ControlText, 1, 0, 0, 0)
                End If

                ' Row 0 has no row above to compare, so the Kind test starts at row 1. For
                ' example, Kind values 1,1,2 in rows 1–3 get a line only at row 3.
                If e.Row > 0 Then
                    intMyKind = CInt(ThatsNullNum(.Item(e.Row - 1, "Kind")))
                    If intMyKind <> ThatsNullNum(.Item(e.Row, "Kind")) Then
                        ' 目標単価行・計上利益行の場合には罫線を引く
                        DrawGridLine(gridRitu0, e, System.Drawing.SystemColors.ControlText, 1, 0, 0, 0)
                    End If
                End If

            End If
        End With

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' The cursor moving to another cell repeats the same IME and edit checks as a mouse click, so
    ''' keyboard navigation behaves like clicking.
    ''' </summary>
    Private Sub gridRitu_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridRitu0.RowColChange, gridRitu1.RowColChange
        On Error Resume Next
        IMEONOFF_gridRitu(sender)
        EditChk_gridRitu(sender)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Any error jumps to EventErr, which cancels the edit, so a failing conversion keeps the
    ''' editor open instead of storing bad text.
    ''' </summary>
    Private Sub gridRitu_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridRitu0.ValidateEdit, gridRitu1.ValidateEdit
        On Error GoTo EventErr
        ' The editor text is cut with CarefulLeftB to 20 before it is checked, so the stored value
        ' never exceeds that limit.
        sender.Editor.Text = CarefulLeftB(sender.Editor.Text, 20)
        ' ValidateEditQuant returning True rejects the entry. Rounding is then skipped, but the
        ' change test below still runs.
        e.Cancel = ValidateEditQuant(sender.Editor.Text)
        If Not e.Cancel Then
            ' The number of decimals depends on the form mode: 0 for eKoukyo and 4 for every other
            ' mode.
            Select Case meExpTemp
                Case genumExpDisp.eKoukyo
                    sender.Editor.Text = CStr(GW_RoundDown(ThatsNullNum(sender.Editor.Text), 0))
                Case Else
                    sender.Editor.Text = CStr(GW_RoundDown(ThatsNullNum(sender.Editor.Text), 4))
            End Select
        End If
        With sender
            ' cmdRenewal is enabled only when the edited number differs from the cell's current
            ' value, so re-entering the same number leaves it unchanged.
            If ThatsNullNum(.Item(e.Row, e.Col)) <> ThatsNullNum(VB6.Format(sender.Editor.Text)) Then
                cmdRenewal.Enabled = True
            End If
        End With
EventErr:
        If Err.Number Then
            Err.Clear()
            e.Cancel = True
        End If
    End Sub
    '************************************************************************************************
    ' grid契約保証 イベントプロシージャ
    '************************************************************************************************
    Private Sub grid契約保障_AfterRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid契約保障.AfterRowColChange
        ' Selecting a cell, by mouse or keyboard, makes that row the checked option of grid契約保障.
        On Error Resume Next
        Call gridOpt_Change(grid契約保障)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Click repeats the selection so that clicking the already current row still marks it and
    ''' refreshes its tooltip.
    ''' </summary>
    Private Sub grid契約保障_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid契約保障.Click
        On Error Resume Next
        Call gridOpt_Change(grid契約保障)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    '************************************************************************************************
    ' grid工事場所区分 イベントプロシージャ
    '************************************************************************************************
    Private Sub grid工事場所区分_AfterRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid工事場所区分.AfterRowColChange
        ' After moving the mark, the SetComboDaitoshiEnabled state is refreshed, because it
        ' depends on the chosen location row.
        On Error Resume Next
        Call gridOpt_Change(grid工事場所区分)
        ' 都市加算の設定
        SetComboDaitoshiEnabled()
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Unlike AfterRowColChange, Click does not call SetComboDaitoshiEnabled.
    ''' </summary>
    Private Sub grid工事場所区分_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid工事場所区分.Click
        On Error Resume Next
        Call gridOpt_Change(grid工事場所区分)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    '************************************************************************************************
    ' grid工種区分 イベントプロシージャ
    '************************************************************************************************
    Private Sub grid工種区分_AfterRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid工種区分.AfterRowColChange
        ' The chosen row index from GetGridOptIndex decides which location rows and extra controls
        ' stay usable.
        On Error Resume Next
        Call gridOpt_Change(grid工種区分)
        Call grid工事場所区分_Enabled(GetGridOptIndex(grid工種区分))
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Only eKokudo, eTotikairyo, eDouro, eTosi and eRindou change anything here. Other modes leave
    ''' every control as it is. In eKokudo, index 19 or 20 disables the whole location grid, and
    ''' index 10 keeps only rows 0 and 3 normal while rows 1–2 are drawn inset and dark. If the
    ''' cursor was on row 1 or 2, it is moved to row 3 and gridOpt_Change is run again, so the
    ''' checked mark never stays on a greyed row. chkSabou is enabled only for index 8 with a
    ''' current Value of 1. SetComboDaitoshiData gets 1 for index 5, 3 for 7, 10 or 11 (both only
    ''' when Value is 1), and 0 otherwise. eTotikairyo disables the location grid for 11 or 12, and
    ''' eTosi for 7. eDouro enables cboDouroIji only for 7, and eRindou enables chkSabou only for 3
    ''' with Value 1.
    ''' </summary>
    Private Sub grid工事場所区分_Enabled(ByRef nOpt As Integer)
        On Error Resume Next
        Select Case meExpTemp
            Case genumExpDisp.eKokudo
                With grid工事場所区分
                    Select Case nOpt
                        Case 19, 20
                            .Enabled = False
                            Call SetGridTextEffect(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Inset)
                            Call SetGridForeColor(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                            fra工事場所区分.Enabled = False
                        Case 10
                            .Enabled = True
                            Call SetGridTextEffect(grid工事場所区分, 0, 0, 0, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
                            Call SetGridForeColor(grid工事場所区分, 0, 0, 0, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            Call SetGridTextEffect(grid工事場所区分, 1, 0, 2, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Inset)
                            Call SetGridForeColor(grid工事場所区分, 1, 0, 2, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                            Call SetGridTextEffect(grid工事場所区分, 3, 0, 3, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
                            Call SetGridForeColor(grid工事場所区分, 3, 0, 3, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            If grid工事場所区分.Row = 1 OrElse grid工事場所区分.Row = 2 Then
                                .Row = 3
                                Call gridOpt_Change(grid工事場所区分)
                            End If
                            fra工事場所区分.Enabled = True
                        Case Else
                            .Enabled = True
                            Call SetGridTextEffect(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
                            Call SetGridForeColor(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            fra工事場所区分.Enabled = True
                    End Select
                    Call Set_ColImage(grid工事場所区分)
                End With
                ' 都市加算の設定
                With grid工種区分
                    Select Case nOpt
                        Case 8
                            Select Case .Item(.Row, .Cols("Value").Index)
                                Case 1
                                    chkSabou.Enabled = True
                                Case Else
                                    chkSabou.Enabled = False
                            End Select
                        Case Else
                            chkSabou.Enabled = False
                    End Select
                    SetComboDaitoshiEnabled()
                    Select Case nOpt
                        Case 5, 7, 10, 11
                            If ThatsNullInt(.Item(.Row, .Cols("Value").Index)) = 1 Then
                                If nOpt = 5 Then
                                    SetComboDaitoshiData(1)
                                Else
                                    SetComboDaitoshiData(3)
                                End If
                            Else
                                SetComboDaitoshiData(0)
                            End If
                        Case Else
                            SetComboDaitoshiData(0)
                    End Select
                End With
            Case genumExpDisp.eTotikairyo
                With grid工事場所区分
                    Select Case nOpt
                        Case 11, 12
                            .Enabled = False
                            Call SetGridTextEffect(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Inset)
                            Call SetGridForeColor(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                            fra工事場所区分.Enabled = False
                        Case Else
                            .Enabled = True
                            Call SetGridTextEffect(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
                            Call SetGridForeColor(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            fra工事場所区分.Enabled = True
                    End Select
                    Call Set_ColImage(grid工事場所区分)
                End With
            Case genumExpDisp.eDouro
                Select Case nOpt
                    Case 7
                        '道路以遠割増
                        lblDouroIji.Enabled = True
                        cboDouroIji.Enabled = True
                        cboDouroIji.ForeColor = System.Drawing.SystemColors.WindowText
                        cboDouroIji.BackColor = System.Drawing.SystemColors.Window
                    Case Else
                        lblDouroIji.Enabled = False
                        cboDouroIji.Enabled = False
                        cboDouroIji.ForeColor = System.Drawing.SystemColors.ControlDark
                        cboDouroIji.BackColor = System.Drawing.SystemColors.Control
                End Select
            Case genumExpDisp.eTosi
                With grid工事場所区分
                    Select Case nOpt
                        Case 7
                            .Enabled = False
                            Call SetGridTextEffect(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Inset)
                            Call SetGridForeColor(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                            fra工事場所区分.Enabled = False
                        Case Else
                            .Enabled = True
                            Call SetGridTextEffect(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
                            Call SetGridForeColor(grid工事場所区分, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            fra工事場所区分.Enabled = True
                    End Select
                    Call Set_ColImage(grid工事場所区分)
                End With
            Case genumExpDisp.eRindou
                With grid工種区分
                    Select Case nOpt
                        Case 3
                            Select Case ThatsNullNum(.Item(.Row, .Cols("Value").Index))
                                Case 1
                                    chkSabou.Enabled = True
                                Case Else
                                    chkSabou.Enabled = False
                            End Select
                        Case Else
                            chkSabou.Enabled = False
                    End Select
                End With
        End Select

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    
    ''' <summary>
    ''' Clicking a kind row only moves the mark. The dependent controls are refreshed by
    ''' AfterRowColChange, not here.
    ''' </summary>
    Private Sub grid工種区分_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid工種区分.Click
        On Error Resume Next
        Call gridOpt_Change(grid工種区分)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    
    
    '************************************************************************************************
    ' ルーチン名　：　gridOpt_Change
    ' 機能　：　gridOpt変更処理プロシージャ
    ' 返り値　：　なし
    '************************************************************************************************
    Private Sub gridOpt_Change(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid)
        ' The grid is used as a radio list. The row currently holding Value 1 is found first, and
        ' if it is not the cursor row a real change happened, so cmdRenewal is enabled. Then the
        ' cursor row alone is set to 1. For example, with one fixed row, five rows, the mark on
        ' row 2 and the cursor on row 3, cmdRenewal is enabled and rows 1–4 end as 0,0,1,0. If no
        ' row held 1 before, cmdRenewal is left as it was. When the grid has no data rows, only
        ' the tooltip is cleared. BeginUpdate and EndUpdate wrap the changes, and because errors
        ' resume, EndUpdate still runs after a failure.
        On Error Resume Next
        Dim i As Integer
        With grid
            .BeginUpdate()
            txtToolTip.Text = ""
            If .Rows.Fixed <= .Rows.Count - 1 Then
                For i = .Rows.Fixed To .Rows.Count - 1
                    If .Item(i, .Cols("Value").Index) = 1 Then
                        If .Row <> i Then
                            cmdRenewal.Enabled = True
                        End If
                        Exit For
                    End If
                Next i

                For i = .Rows.Fixed To .Rows.Count - 1
                    Select Case i
                        Case .Row
                            .Item(i, .Cols("Value").Index) = 1
                        Case Else
                            .Item(i, .Cols("Value").Index) = 0
                    End Select
                Next

                txtToolTip.Text = .Item(.Row, .Cols("ToolTip").Index)
                Call Set_ColImage(grid)
            End If
            txtToolTip.BringToFront()
            .EndUpdate()
        End With

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    
End Class

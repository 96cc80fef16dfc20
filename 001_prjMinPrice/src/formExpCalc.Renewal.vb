' Saves the settings shown on the form back into the ExpOption table, one UPDATE per setting. Each
' row is picked by Big (the template in meExpTemp or the passed eExpDisp), by Mdl (which setting)
' and, in most cases, by Kind. Each template procedure writes its own grid, combo and check box
' values under Kind -1. It then calls the shared data-set procedures for the rate grids, the
' rounding combos and the chkImageUp, chkTax and chkExpDisp check boxes. The rate grids' AfterEdit
' and Enter handlers tidy gridRitu0 and gridRitu1 between saves. FormClosing resets meExpTemp when
' the user closes without OK.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

#Region "テンプレート毎実行プロシージャー"
    Private Sub Cmd_Renewal_その他()
        ' With On Error GoTo L0, the first failing UPDATE skips every later statement, the shared
        ' calls at the end included. The error is then cleared, so the caller never sees it.
        On Error GoTo L0
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
            & GetGridOptIndex(grid工種区分) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 2 & " And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
            & GetGridOptIndex(grid工事場所区分) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 5 & " And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
            & GetGridOptIndex(grid前払金割合区分) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 7 & " And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
            & GetGridOptIndex(grid契約保障) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 10 & " And [Kind]=-1")
        ' Template-specific rows: only the case matching meExpTemp writes extra settings, and any
        ' other template writes none here.
        Select Case meExpTemp
            Case mdlMe.genumExpDisp.eKokudo
                ' IIf stores 1 only for Checked, so Unchecked and Indeterminate both store 0.
                ' Cmd_Renewal_ImageUp and the procedures after it write the raw CheckState
                ' instead.
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                                & IIf(chkSabou.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 13 & " And [Kind]=-1")
                ' Mdl 27 and 28 both receive the same combo item data. With no item selected, the
                ' fallback 0 is written.
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                    & mdlProc.GetComboSelectItemData(cboDaitoshi, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 27 & " And [Kind]=-1")
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                    & mdlProc.GetComboSelectItemData(cboDaitoshi, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 28 & " And [Kind]=-1")
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                                & IIf(chk機器間接費.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 29 & " And [Kind]=-1")

            Case mdlMe.genumExpDisp.eKouwan
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                                & IIf(chk輸送.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 11 & " And [Kind]=-1")

            Case mdlMe.genumExpDisp.eDouro
                ' With nothing selected, 0 is saved, as for cboDaitoshi above.
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                    & mdlProc.GetComboSelectItemData(cboDouroIji, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 14 & " And [Kind]=-1")
        End Select
        ' Rows 33 and 34 are written only when the check box's Tag is "1", and both get the same
        ' checked state. Otherwise both rows keep their old values.
        If chkHisaiRoumu.Tag = "1" Then
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                            & IIf(chkHisaiRoumu.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 33 & " And [Kind]=-1")
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                            & IIf(chkHisaiRoumu.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 34 & " And [Kind]=-1")
        End If

        ' Shared steps, in the same order as in the other template procedures. Here only Index 1
        ' is saved, which takes its values from gridRitu1.
        Cmd_Renewal_実行Tab(meExpTemp, 1)
        Cmd_Renewal_丸め(meExpTemp)
        Cmd_Renewal_ImageUp(meExpTemp)
        Cmd_Renewal_消費税(meExpTemp)
        Cmd_Renewal_内訳記載(meExpTemp)
L0:
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Same pattern as Cmd_Renewal_その他 for the three grids they share. It writes no Mdl 5 row, no
    ''' template-specific rows and no image-up setting.
    ''' </summary>
    Private Sub Cmd_Renewal_公共建築()
        On Error GoTo L0
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
            & GetGridOptIndex(grid工種区分) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 2 & " And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
            & GetGridOptIndex(grid前払金割合区分) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 7 & " And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
            & GetGridOptIndex(grid契約保障) & " WHERE [Big] = " & meExpTemp & " AND [Mdl]=" & 10 & " And [Kind]=-1")
        Cmd_Renewal_実行Tab(meExpTemp, 1)
        Cmd_Renewal_丸め(meExpTemp)
        Cmd_Renewal_消費税(meExpTemp)
        Cmd_Renewal_内訳記載(meExpTemp)
L0:
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Writes no template rows of its own, only the shared settings, image-up included.
    ''' </summary>
    Private Sub Cmd_Renewal_User()
        On Error GoTo L0
        Cmd_Renewal_実行Tab(meExpTemp, 1)
        Cmd_Renewal_丸め(meExpTemp)
        Cmd_Renewal_ImageUp(meExpTemp)
        Cmd_Renewal_消費税(meExpTemp)
        Cmd_Renewal_内訳記載(meExpTemp)
L0:
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Unlike the other template procedures here, this one saves both rate grids: Index 0 from
    ''' gridRitu0 and Index 1 from gridRitu1. It has no image-up step.
    ''' </summary>
    Private Sub Cmd_Renewal_民間()
        On Error GoTo L0
        Cmd_Renewal_実行Tab(meExpTemp, 0)
        Cmd_Renewal_実行Tab(meExpTemp, 1)
        Cmd_Renewal_丸め(meExpTemp)
        Cmd_Renewal_消費税(meExpTemp)
        Cmd_Renewal_内訳記載(meExpTemp)
L0:
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

#Region "データセットプロシージャー"
    ''' <summary>
    ''' Saves the rounding settings for Kind 0 and 1. Each position combo's text goes to Result and
    ''' the matching kind combo's selected index to LclStr1, with Mdl 15 for Tyoku, 16 for Total,
    ''' 201 for Kyotu and 202 for Genba.
    ''' </summary>
    Private Sub Cmd_Renewal_丸め(ByVal eExpDisp As mdlMe.genumExpDisp)
        On Error Resume Next
        Dim i As Integer
        For i = 0 To 1
            ' An empty selection is first set to the first entry, so the saved text and index are
            ' those of entry 0 rather than blank text and -1.
            If GetCboTotalRoundPosObject(i).SelectedIndex < 0 Then GetCboTotalRoundPosObject(i).SelectedIndex = 0
            If GetCboTyokuRoundPosObject(i).SelectedIndex < 0 Then GetCboTyokuRoundPosObject(i).SelectedIndex = 0
            ' Kyotu and Genba combos take part only when their Tag is "1". Otherwise neither their
            ' selection nor their rows are touched.
            If GetcboKyotuRoundPosObject(i).Tag = "1" Then
                If GetcboKyotuRoundPosObject(i).SelectedIndex < 0 Then GetcboKyotuRoundPosObject(i).SelectedIndex = 0
            End If
            If GetcboGenbaRoundPosObject(i).Tag = "1" Then
                If GetcboGenbaRoundPosObject(i).SelectedIndex < 0 Then GetcboGenbaRoundPosObject(i).SelectedIndex = 0
            End If
            If GetCboTotalRoundKindObject(i).SelectedIndex < 0 Then GetCboTotalRoundKindObject(i).SelectedIndex = 0
            If GetCboTyokuRoundKindObject(i).SelectedIndex < 0 Then GetCboTyokuRoundKindObject(i).SelectedIndex = 0
            If GetcboKyotuRoundKindObject(i).Tag = "1" Then
                If GetcboKyotuRoundKindObject(i).SelectedIndex < 0 Then GetcboKyotuRoundKindObject(i).SelectedIndex = 0
            End If
            If GetcboGenbaRoundKindObject(i).Tag = "1" Then
                If GetcboGenbaRoundKindObject(i).SelectedIndex < 0 Then GetcboGenbaRoundKindObject(i).SelectedIndex = 0
            End If

            ' Under On Error Resume Next, when FormatSqlNumber raises on non-numeric text the
            ' whole Execute statement is skipped. The loop goes on with the next row, so only that
            ' setting keeps its old value.
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                              & FormatSqlNumber(GetCboTyokuRoundPosObject(i).Text) _
                              & ",LclStr1=" & VB6.Format(GetCboTyokuRoundKindObject(i).SelectedIndex) _
                              & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & 15 & " And [Kind]=" & i)
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                              & FormatSqlNumber(GetCboTotalRoundPosObject(i).Text) _
                              & ",LclStr1=" & VB6.Format(GetCboTotalRoundKindObject(i).SelectedIndex) _
                              & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & 16 & " And [Kind]=" & i)
            If GetcboKyotuRoundPosObject(i).Tag = "1" Then
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                                   & FormatSqlNumber(GetcboKyotuRoundPosObject(i).Text) _
                                   & ",LclStr1=" & VB6.Format(GetcboKyotuRoundKindObject(i).SelectedIndex) _
                                   & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & 201 & " And [Kind]=" & i)
            End If
            If GetcboGenbaRoundPosObject(i).Tag = "1" Then
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                                   & FormatSqlNumber(GetcboGenbaRoundPosObject(i).Text) _
                                   & ",LclStr1=" & VB6.Format(GetcboGenbaRoundKindObject(i).SelectedIndex) _
                                   & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & 202 & " And [Kind]=" & i)
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Saves the Per value for Mdl 51 to 55 from one rate grid. Any Mdl with no row in the grid is
    ''' skipped.
    ''' </summary>
    Private Sub Cmd_Renewal_実行Tab(ByVal eExpDisp As mdlMe.genumExpDisp, ByVal Index As Integer)
        On Error Resume Next
        Cmd_Renewal_実行Tab_Detail(eExpDisp, 51, Index)
        Cmd_Renewal_実行Tab_Detail(eExpDisp, 52, Index)
        Cmd_Renewal_実行Tab_Detail(eExpDisp, 53, Index)
        Cmd_Renewal_実行Tab_Detail(eExpDisp, 54, Index)
        Cmd_Renewal_実行Tab_Detail(eExpDisp, 55, Index)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub Cmd_Renewal_実行Tab_Detail(ByVal eExpDisp As mdlMe.genumExpDisp, ByVal Mdl As Integer, ByVal Index As Integer)
        '実行Tabに於ける内訳率サイン(Index = 0(実行Tab=新設工事の集計), 1(実行Tab=改修工事の集計)
        On Error Resume Next
        Dim r As Integer
        Dim [of] As Object
        ' Choose is 1-based, so Index 0 picks gridRitu0 and 1 picks gridRitu1. Any other Index
        ' yields Nothing, and the next line's error is swallowed, so nothing is written.
        [of] = Choose(Index + 1, gridRitu0, gridRitu1)
        ' Searches the Mdl column from row 0 for an exact, case-sensitive match without wrapping.
        ' The result -1 means no row holds this Mdl.
        r = [of].FindRow(Mdl, 0, [of].Cols("Mdl").Index, True, True, False)
        If r > -1 Then
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                              & FormatSqlNumber([of].Item(r, [of].Cols("Per").Index)) _
                              & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & Mdl & " And [Kind]=" & Index)
        End If
        [of] = Nothing
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Turns a cell or combo value into number text for the SQL, e.g. "2.50" gives "2.5" and "03"
    ''' gives "3". Non-numeric input raises error 13 (type mismatch) into the caller's handler
    ''' instead of returning text.
    ''' </summary>
    Private Function FormatSqlNumber(ByVal value As Object) As String
        If Not IsNumeric(value) Then Err.Raise(13)
        Return CStr(CDbl(value))
    End Function

    Private Sub Cmd_Renewal_ImageUp(ByVal eExpDisp As mdlMe.genumExpDisp)
        On Error Resume Next
        ' The raw CheckState integer is written: 0, 1, or 2 for Indeterminate. The WHERE clause
        ' has no Kind, so every Kind row of this Big and Mdl is updated.
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                          & chkImageUp.CheckState _
                          & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & 17)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub Cmd_Renewal_消費税(ByVal eExpDisp As mdlMe.genumExpDisp)
        On Error Resume Next
        ' As in Cmd_Renewal_ImageUp, the raw CheckState goes to every Kind row of Mdl 18.
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                          & chkTax.CheckState _
                          & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & 18)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub Cmd_Renewal_内訳記載(ByVal eExpDisp As mdlMe.genumExpDisp)
        On Error Resume Next
        ' As in Cmd_Renewal_ImageUp, the raw CheckState goes to every Kind row of Mdl 19.
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" _
                          & chkExpDisp.CheckState _
                          & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & 19)
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

#Region "形式的に配置"
    Private Sub DlgExpCalc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Only a user close clears the template. Closing from code leaves meExpTemp unchanged (Mono reports
        ' UserClosing also for the close that DialogResult OK makes).
        If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult <> DialogResult.OK Then meExpTemp = mdlMe.genumExpDisp.eNone
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

#Region "GridRitu関連"
    Private Sub gridRitu_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridRitu1.AfterEdit, gridRitu0.AfterEdit
        On Error Resume Next
        ' The edited cell is replaced with mdlProc.TenChaun's result before anything reads it. The
        ' recalculation below and a later save of the Per column both see the converted value.
        sender.Item(e.Row, e.Col) = mdlProc.TenChaun(sender.Item(e.Row, e.Col))
        ' Only the eKoukyo template recalculates after a rate edit.
        Select Case meExpTemp
            Case Is = mdlMe.genumExpDisp.eKoukyo
                Sum公共建築直接工事費()
        End Select
        ' Enter and AfterEdit both run these two steps, in this order, on the grid that raised the
        ' event.
        IMEONOFF_gridRitu(sender)
        EditChk_gridRitu(sender)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub gridRitu_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRitu1.Enter, gridRitu0.Enter
        On Error Resume Next
        IMEONOFF_gridRitu(sender)
        EditChk_gridRitu(sender)
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

End Class

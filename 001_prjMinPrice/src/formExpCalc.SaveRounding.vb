' Holds the save and refresh logic of the expense calculation dialog. The Save_ routines copy the
' dialog's current settings into gclsDataExp: each entry is opened with Add(meExpTemp, Mdl, x,
' Kind), and its Result, LclStr1 and LclStr2 are set right after that Add call. GetExpDetailValue
' and GetGridOptIndex turn the grids, checkboxes and combos into numbers; 0 means no grid row is
' flagged, and -1 means the control's Tag is not "1". The renewal button picks a routine by
' meExpTemp. That routine writes grid choices into the ExpOption table with SQL and then calls the
' shared renewal steps in a fixed order. Routines using Resume Next carry on past a failing line,
' while those using GoTo Err00 skip their remaining steps.
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

#Region " Save Method (Moved from form_Calc.vb) "
    '------------------------------------------------------------------------------------
    '       データ保存
    '------------------------------------------------------------------------------------

    '   消費税：GridValue(18)
    Private Sub Save_消費税()
        ' Resume Next lets every later assignment run even if one fails, and the final Err.Clear
        ' keeps any error from reaching the caller.
        On Error Resume Next

        ' GetExpDetailValue(18) returns chkTax.CheckState, so the stored value is 0 when unchecked
        ' and 1 when checked; it is kept in mValue and also copied into Result.
        mValue.消費税.Value = GetExpDetailValue(18)
        gclsDataExp.Add(meExpTemp, 18, -1, -1)
        gclsDataExp.Result = mValue.消費税.Value
        gclsDataExp.LclStr1 = mValue.消費税.Name1
        gclsDataExp.LclStr2 = mValue.消費税.Name2

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '   経費内訳記載:lblExpDisp
    Private Sub Save_経費内訳記載()
        On Error Resume Next
        ' Result holds the CheckState of chkExpDisp and LclStr1 holds its caption.
        gclsDataExp.Add(meExpTemp, 19, -1, -1)      'lblExpDisp
        gclsDataExp.Result = chkExpDisp.CheckState
        gclsDataExp.LclStr1 = chkExpDisp.Text
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '   経費内訳記載:施工時期補正
    Private Sub Save_施工時期補正()
        On Error Resume Next
        Dim i As Integer
        ' The four entries get Kind 0 to 3, but all four receive the same 補正 rate, title and
        ' method, because i only changes the entry key.
        For i = 0 To 3
            gclsDataExp.Add(meExpTemp, 21, 0, i)
            gclsDataExp.Result = mn施工時期補正.補正.補正率
            gclsDataExp.LclStr1 = mn施工時期補正.補正.補正Title
            gclsDataExp.LclStr2 = mn施工時期補正.補正.補正方法
        Next i
        gclsDataExp.Add(meExpTemp, 22, -1, -1)      '補正Index
        gclsDataExp.Result = mn施工時期補正.補正.補正Index
        ' LclStr1 is the correction title with "Index" appended, which separates this entry from
        ' the Mdl 21 ones.
        gclsDataExp.LclStr1 = mn施工時期補正.補正.補正Title & "Index"

        '   経費内訳記載:施工時期補正:cboTiiki.ItemData
        gclsDataExp.Add(meExpTemp, 9, -1, -1)
        gclsDataExp.Result = mn施工時期補正.cboTiiki_ItemData
        gclsDataExp.LclStr1 = "cboTiiki_ItemData"

        '   経費内訳記載:施工時期補正:ﾋﾟｯｸ
        gclsDataExp.Add(meExpTemp, 24, -1, -1)      'ﾋﾟｯｸﾃﾞｰﾀは Str
        ' The date entries set no Result; the picked value is kept as a string in LclStr1 and the
        ' control's name in LclStr2.
        gclsDataExp.LclStr1 = mn施工時期補正.DTPic0
        gclsDataExp.LclStr2 = "DTPic0"

        gclsDataExp.Add(meExpTemp, 25, -1, -1)      'ﾋﾟｯｸﾃﾞｰﾀは Str
        gclsDataExp.LclStr1 = mn施工時期補正.DTPic1
        gclsDataExp.LclStr2 = "DTPic1"

        gclsDataExp.Add(meExpTemp, 26, -1, -1)      '補正方法
        gclsDataExp.Result = mn施工時期補正.cboHosei_ItemData
        gclsDataExp.LclStr1 = "Cbohosei_ItemData"

        If Err.Number <> 0 Then Err.Clear()
    End Sub


    '   丸め処理
    Private Sub Save_丸め()
        On Error Resume Next
        ' dNum selects which set of rounding combos to read: set 1 for i = 1, and set 0 for every
        ' other i.
        Dim dNum As Integer

        '   直接工事費の丸めの単位
        gclsDataExp.Add(meExpTemp, 15, -1, -1)
        gclsDataExp.LclStr1 = lblRoundTyoku0.Text
        gclsDataExp.LclStr2 = ""

        '   直接工事費の丸めの単位
        gclsDataExp.Add(meExpTemp, 16, -1, -1)
        gclsDataExp.LclStr1 = lblRoundTotal0.Text
        gclsDataExp.LclStr2 = ""

        '   共通仮設費―工種区分別：”
        If lblRoundKyotu0.Tag = "1" Then
            gclsDataExp.Add(meExpTemp, 201, -1, -1)
            gclsDataExp.LclStr1 = lblRoundKyotu0.Text
            gclsDataExp.LclStr2 = ""
        End If

        '   工種区分別：直接計上
        If lblRoundGenba0.Tag = "1" Then
            gclsDataExp.Add(meExpTemp, 202, -1, -1)
            gclsDataExp.LclStr1 = lblRoundGenba0.Text
            gclsDataExp.LclStr2 = ""
        End If

        '直接工事費の丸めの方法
        '共通仮設費等の丸めの方法”
        '   工種区分別：”

        Dim i As Integer '直工-共仮
        ' For each Kind 0 to 3 the loop writes Mdl 15 and 16, plus 201 and 202 when enabled. For
        ' example, i = 2 gives dNum 0, so Kinds 0, 2 and 3 all copy the set 0 combos.
        For i = 0 To 3
            '   直接工事費の丸めの方法
            Select Case i
                Case 1 : dNum = 1
                Case Else : dNum = 0
            End Select

            gclsDataExp.Add(meExpTemp, 15, -1, i) '直接工事費の丸めの位置
            ' Result is the position combo's text formatted with "0" as a whole number; LclStr1 is
            ' the kind combo's SelectedIndex as text, which is "-1" when nothing is selected.
            gclsDataExp.Result = VB6.Format(GetCboTyokuRoundPosObject(dNum).Text, "0")
            gclsDataExp.LclStr1 = CStr(GetCboTyokuRoundKindObject(dNum).SelectedIndex)  '直接工事費の丸めの方法

            gclsDataExp.Add(meExpTemp, 16, -1, i) '共通仮設費その他等の丸めの位置
            gclsDataExp.Result = VB6.Format(GetCboTotalRoundPosObject(dNum).Text, "0")
            gclsDataExp.LclStr1 = CStr(GetCboTotalRoundKindObject(dNum).SelectedIndex)  '共通仮設費その他等の丸めの方法

            If GetcboKyotuRoundPosObject(dNum).Tag = "1" Then
                gclsDataExp.Add(meExpTemp, 201, -1, i)
                gclsDataExp.Result = VB6.Format(GetcboKyotuRoundPosObject(dNum).Text, "0")
                gclsDataExp.LclStr1 = CStr(GetcboKyotuRoundKindObject(dNum).SelectedIndex)
            End If
            If GetcboGenbaRoundPosObject(dNum).Tag = "1" Then
                gclsDataExp.Add(meExpTemp, 202, -1, i)
                gclsDataExp.Result = VB6.Format(GetcboGenbaRoundPosObject(dNum).Text, "0")
                gclsDataExp.LclStr1 = CStr(GetcboGenbaRoundKindObject(dNum).SelectedIndex)
            End If
        Next i

        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

    ''' <summary>
    ''' Maps a Mdl number to a stored option value, starting from 0, so any Mdl not listed returns
    ''' 0. The grid-backed cases return the Sml of the first non-fixed row whose Value cell equals
    ''' 1; the control cases return a CheckState or ItemData, or -1 when the control's Tag is not
    ''' "1".
    ''' </summary>
    Private Function GetExpDetailValue(ByVal nMdl As Integer) As Integer
        On Error Resume Next
        Dim grd As C1FlexGrid
        Dim n As Integer
        GetExpDetailValue = 0
        Select Case nMdl
            ' In the inner Select, Case Else covers only 10, so for example nMdl 5 reads
            ' grid工事場所区分 and nMdl 10 reads grid契約保障.
            Case 1, 2, 4, 5, 6, 7, 10 '工種・場所・保証などの大分類
                Select Case nMdl
                    Case 1, 2 : grd = grid工種区分
                    Case 4, 5, 6 : grd = grid工事場所区分
                    Case 7 : grd = grid前払金割合区分
                    Case Else : grd = grid契約保障
                End Select
                With grd
                    For n = .Rows.Fixed To .Rows.Count - 1
                        ' Exit For makes the first flagged row win when more than one row holds 1.
                        If .Item(n, .Cols("Value").Index) = 1 Then
                            GetExpDetailValue = .Item(n, .Cols("Sml").Index)
                            Exit For
                        End If
                    Next n
                End With
                grd = Nothing

                ' For Mdl 6 the grid result is replaced by 1 when cboDaitoshi is enabled (Tag "1")
                ' and its selected item data is above 0.
                If nMdl = 6 Then
                    If ThatsNull(cboDaitoshi.Tag) = "1" Then
                        If GetComboSelectItemData(cboDaitoshi, 0) > 0 Then
                            GetExpDetailValue = 1
                        End If
                    End If
                End If

            Case 17 : GetExpDetailValue = chkImageUp.CheckState '改訂履歴 チェックボックス
            Case 18 : GetExpDetailValue = chkTax.CheckState '消費税
            Case 11 '輸送
                ' A Tag other than "1" returns -1 instead of a CheckState, so callers can tell an
                ' unused control from one that is unchecked.
                Select Case chk輸送.Tag
                    Case "1" : GetExpDetailValue = chk輸送.CheckState
                    Case Else : GetExpDetailValue = -1
                End Select

            Case 13 '産出数量表
                Select Case chkSabou.Tag
                    Case "1" : GetExpDetailValue = chkSabou.CheckState
                    Case Else : GetExpDetailValue = -1
                End Select

            Case 14 '道路移管調書の添付資料
                Select Case lblDouroIji.Tag
                    ' If nothing is selected, the Items lookup fails and Resume Next leaves the
                    ' earlier 0 as the result.
                    Case "1" : GetExpDetailValue = cboDouroIji.Items(cboDouroIji.SelectedIndex).ItemData
                    Case Else : GetExpDetailValue = -1
                End Select

            Case 27 '代替工法１
                Select Case cboDaitoshi.Tag
                    Case "1" : GetExpDetailValue = GetComboSelectItemData(cboDaitoshi, 0)
                    Case Else : GetExpDetailValue = -1
                End Select

            ' Mdl 27 and 28 read the same combo the same way, so both give identical values.
            Case 28 '代替工法１
                Select Case cboDaitoshi.Tag
                    Case "1" : GetExpDetailValue = GetComboSelectItemData(cboDaitoshi, 0)
                    Case Else : GetExpDetailValue = -1
                End Select

            Case 29 '機器回収費  が増えた
                Select Case chk機器間接費.Tag
                    Case "1" : GetExpDetailValue = chk機器間接費.CheckState
                    Case Else : GetExpDetailValue = -1 '設定の可能性のない呼び出し
                End Select

            Case 33 '単価表  被災地工事数量算出方法
                Select Case chkHisaiRoumu.Tag
                    Case "1" : GetExpDetailValue = chkHisaiRoumu.CheckState
                    Case Else : GetExpDetailValue = -1
                End Select

            ' Mdl 33 and 34 both read chkHisaiRoumu.
            Case 34 '単価表  表紙出力方法
                Select Case chkHisaiRoumu.Tag
                    Case "1" : GetExpDetailValue = chkHisaiRoumu.CheckState
                    Case Else : GetExpDetailValue = -1
                End Select

            Case 38, 39 '機械経費
                ' When Expenses has no rows for this Big and Mdl, the result is -1. Otherwise it
                ' is 1 only if cboDaitoshi is not in use, 工事場所 is 1, and the category and 工種区分
                ' match a listed pair. Example: eRindou with 工種区分 10 gives 1, while eKokudo with
                ' 工種区分 8 gives 0.
                If gclsDbExp.ExecuteScalarNum("SELECT COUNT(Mdl) FROM Expenses WHERE [Big] = " & CStr(meExpTemp) & " And [Mdl] = " & CStr(nMdl) & ";") = 0 Then
                    GetExpDetailValue = -1
                Else
                    GetExpDetailValue = 0
                    ' OrElse skips reading the combo whenever its Tag is not "1".
                    If ThatsNull(cboDaitoshi.Tag) <> "1" OrElse GetComboSelectItemData(cboDaitoshi, -1) <= 0 Then
                        If mValue.工事場所.Value = 1 Then
                            If meExpTemp = genumExpDisp.eKokudo Then
                                Select Case mValue.工種区分.Value
                                    Case 5, 7, 10, 11, 22 '「国土交通省建設機械等損料」を表示
                                        GetExpDetailValue = 1
                                End Select
                            ElseIf meExpTemp = genumExpDisp.eRindou Then '厚労省建設機械等損料」を表示
                                Select Case mValue.工種区分.Value
                                    Case 8, 10, 12 '共通
                                        GetExpDetailValue = 1
                                End Select
                            End If
                        End If
                    End If

                End If

        End Select

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Uses the same first-flagged-row scan as the grid cases of GetExpDetailValue, passing both
    ''' cells through ThatsNullInt, and returns 0 when no row is flagged. The renewal routines use
    ''' it to build their UPDATE statements.
    ''' </summary>
    Private Function GetGridOptIndex(ByRef grid As C1FlexGrid) As Integer
        On Error Resume Next
        Dim r As Integer
        GetGridOptIndex = 0
        With grid
            For r = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(r, .Cols("Value").Index)) = 1 Then
                    GetGridOptIndex = ThatsNullInt(.Item(r, .Cols("Sml").Index))
                    Exit For
                End If
            Next r
        End With
        If Err.Number <> 0 Then Err.Clear()
    End Function

#Region " cmd_Click "
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        ' Clears the category before closing the dialog with Cancel.
        meExpTemp = genumExpDisp.eNone
        DialogResult = DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub CmdRenewal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRenewal.Click
        On Error Resume Next

        '工事区分    :grid工種区分
        '内訳記載      :chkExpDisp.State = 1(CheckState)
        '消費税           :chkTax.state=1

        Select Case meExpTemp
            ' Each category has its own renewal routine; the five user categories share one, and
            ' any category not listed falls through to その他.
            Case genumExpDisp.eDenki
                Cmd_Renewal_電力()
            Case genumExpDisp.eMinkan
                Cmd_Renewal_民間()
            Case genumExpDisp.eKoukyo
                Cmd_Renewal_公共建築()
            Case genumExpDisp.eSuidouSai
                Cmd_Renewal_水道災害()
            Case genumExpDisp.eUser1, genumExpDisp.eUser2, genumExpDisp.eUser3, genumExpDisp.eUser4, genumExpDisp.eUser5
                Cmd_Renewal_User()

            Case Else
                Cmd_Renewal_その他()

        End Select
        ' Runs after every branch: focus moves to OK and the renewal button is disabled.
        cmdOK.Focus()
        cmdRenewal.Enabled = False

        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region

#Region " Cmd_Renewal "


#Region " 電力 "
    Private Sub Cmd_Renewal_電力()
        ' GoTo Err00 means the first failing step skips every later one, and Err00 clears the
        ' error so the click handler still reaches its focus and disable steps. First the grid's
        ' selected Sml is written into ExpOption as Mdl 2, Kind -1.
        On Error GoTo Err00

        '   施工区分   :grid工種区分   → 内訳記載
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(grid工種区分) & " WHERE [Big] = " & CStr(meExpTemp) & " AND [Mdl] = 2 And [Kind] = -1")

        ' The steps then run in order: tab renewal, tax, and finally the breakdown display.
        Call Cmd_Renewal_実行Tab(meExpTemp, 1)

        Call Cmd_Renewal_消費税(meExpTemp)

        Call Cmd_Renewal_内訳記載(meExpTemp)

        Exit Sub
Err00:
        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

#Region " 水道災害 "
    ''' <summary>
    ''' Writes two grid selections into ExpOption (工種区分 as Mdl 2, 工事場所区分 as Mdl 5), then runs the
    ''' detail, rounding, image, tax and breakdown steps in that order. Under GoTo Err00, a failure
    ''' anywhere skips everything after it.
    ''' </summary>
    Private Sub Cmd_Renewal_水道災害()
        On Error GoTo Err00

        '   工種区分:grid工種区分
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(grid工種区分) & " WHERE [Big] = " & CStr(meExpTemp) & " AND [Mdl]=2 And [Kind]=-1")

        '   工事場所区分:grid工事場所区分
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(grid工事場所区分) & " WHERE [Big] = " & CStr(meExpTemp) & " AND [Mdl]=5 And [Kind]=-1")

        ' One detail renewal call is made for each id from 51 to 58, all with the same final
        ' argument 1.
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 51, 1)
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 52, 1)
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 53, 1)
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 54, 1)
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 55, 1)
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 56, 1)
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 57, 1)
        Call Cmd_Renewal_実行Tab_Detail(meExpTemp, 58, 1)

        ' Rounding, image, tax and breakdown run only after all eight detail calls succeed.
        Call Cmd_Renewal_丸め(meExpTemp)

        Call Cmd_Renewal_ImageUp(meExpTemp)

        Call Cmd_Renewal_消費税(meExpTemp)

        Call Cmd_Renewal_内訳記載(meExpTemp)

        Exit Sub
Err00:
        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

#End Region

End Class

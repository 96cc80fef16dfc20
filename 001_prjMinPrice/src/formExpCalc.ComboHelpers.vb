' Fills a two-column reference grid of automatically totalled expense correction amounts, and
' supplies combo-box helpers and handlers for the form. The grid routine first builds nine rows
' with labels and zero amounts and hides every data row. It then shows rows according to the
' Exp_Marume records that pass their NOT/ONLY filters against meExpTemp, and writes amounts from
' the gclsDataExp records into fixed rows. The combo handlers load tooltip text from the Expenses
' table keyed by Big = meExpTemp plus Mdl and Sml, and enable cmdRenewal when a selection differs
' from its stored index. cboDaitoshi is rebuilt from a bitmask and enabled from the current rows
' of two grids.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class formExpCalc
	Inherits System.Windows.Forms.Form

    ' 経費データをGridに表示
    Private Sub DispInit_OtherTotalPrice()
        ' Any runtime error, such as a failed query, falls through to the next statement, so the
        ' grid can be left partly filled; the error is cleared on exit.
        On Error Resume Next

        Dim bFlag As Boolean
        Dim i As Long, j As Long
        Dim instrTemp() As String
        Dim instrTemp2() As String
        Dim sqlMarume As String
        Dim p As Integer
        With gridOther
            ' Row 0 is the header and rows 1 to 8 are data rows; column 0 holds labels and column
            ' 1 holds amounts. Cols.Fixed = 0 leaves the label column as an ordinary cell.
            .Rows.Count = 8 + 1
            .Cols.Count = 1 + 1
            .Rows.Fixed = 1
            .Cols.Fixed = 0
            .Enabled = True

            ' Row 0's displayed height is read again after the helper runs, so the header's final
            ' height is 1.2 times whatever height row 0 has by then.
            Call SetGridAllRowHeight(.Rows, .Rows(0).HeightDisplay * 1.1)
            .Rows(0).Height = .Rows(0).HeightDisplay * 1.2

            ' Both header cells get the same text so that merging on row 0 joins them into one
            ' caption.
            .SetData(0, 0, "(参考)自動集計経費補正額")
            .SetData(0, 1, "(参考)自動集計経費補正額")

            .SetData(1, 0, gLpWord(7))
            .SetData(2, 0, gLpWord(8))
            .SetData(3, 0, gLpWord(9))
            .SetData(4, 0, gLpWord(10))
            .SetData(5, 0, gLpWord(11))
            .SetData(6, 0, gLpWord(12))
            .SetData(7, 0, gLpWord(13))
            .SetData(8, 0, gLpWord(14))

            ' Every amount starts at 0, so a row that later becomes visible but has no matching
            ' result record still shows zero.
            .SetData(1, 1, 0)
            .SetData(2, 1, 0)
            .SetData(3, 1, 0)
            .SetData(4, 1, 0)
            .SetData(5, 1, 0)
            .SetData(6, 1, 0)
            .SetData(7, 1, 0)
            .SetData(8, 1, 0)

            Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)

            .Cols(0).Width = 86
            .Cols(1).Width = 1

            .AllowMergingFixed = AllowMergingEnum.Free
            .Rows(0).AllowMerging = True
            ' All rows are hidden and only the header is shown again; a data row becomes visible
            ' only when the Exp_Marume loop below maps an accepted record to it.
            Call SetGridAllRowVisible(.Rows, False)
            .Rows(0).Visible = True

            ' Only Mdl values 80, 81 and 82 are mapped to rows below; Mdl 83 records are read and
            ' filtered but choose no row.
            sqlMarume = "SELECT * FROM Exp_Marume WHERE ([Mdl] BetWeen 80 And 83) ORDER BY [Mdl], [Sml];"
            Using dt_marume As DataTable = gclsDbExp.DataTable(sqlMarume)
                If Not dt_marume Is Nothing Then
                    If dt_marume.Rows.Count > 0 Then
                        For p = 0 To dt_marume.Rows.Count - 1
                            ' Each record starts accepted and is dropped if any rule in LclStr4
                            ' fails.
                            bFlag = True
                            ' LclStr4 holds comma-separated rules written KIND:value. A NOT rule
                            ' drops the record when meExpTemp equals the value, and an ONLY rule
                            ' drops it when meExpTemp differs. The rules combine as AND: for
                            ' "ONLY:3,NOT:5" with meExpTemp 3 the record is kept, and with
                            ' meExpTemp 5 it is dropped. Empty tokens and unknown kinds are
                            ' ignored.
                            If Len(ThatsNull(dt_marume.Rows(p).Item("LclStr4"))) > 0 Then
                                instrTemp = Split(ThatsNull(dt_marume.Rows(p).Item("LclStr4")), ",")
                                For i = 0 To UBound(instrTemp)
                                    If Len(instrTemp(i)) > 0 Then
                                        instrTemp2 = Split(instrTemp(i), ":")
                                        ' Resizing to two elements gives a token with no colon,
                                        ' such as "NOT", a value slot at index 1 instead of
                                        ' raising an index error.
                                        ReDim Preserve instrTemp2(1)
                                        Select Case UCase(instrTemp2(0))
                                            Case "NOT"    'NOT
                                                If meExpTemp = ThatsNullNum(instrTemp2(1), 0) Then
                                                    bFlag = False
                                                End If
                                            Case "ONLY"    'ONLY
                                                If meExpTemp <> ThatsNullNum(instrTemp2(1), 0) Then
                                                    bFlag = False
                                                End If
                                        End Select
                                    End If
                                Next
                            End If

                            If bFlag Then
                                ' -1 means no row, so an Mdl/Sml pair not listed below leaves
                                ' every row unchanged. Several pairs share a row; for example, Mdl
                                ' 80 Sml 1, Mdl 81 Sml 1 and the Sml 1 case above all target row
                                ' 2. A row is shown if any accepted record maps to it.
                                j = -1
                                Select Case dt_marume.Rows(p).Item("Mdl")
                                    Case 80 '率項目
                                        Select Case dt_marume.Rows(p).Item("Sml")
                                            Case 1 '                      ------------ 端数処理①現場管理費
                                                j = 2
                                            Case 2 '                      ------------ 端数処理②共通仮設費
                                                j = 1
                                            Case 5 '                      ------------ 端数処理⑤直接工事費
                                                j = 3
                                            Case 7 '                      ------------ 端数処理⑦一般管理費等※
                                                j = 4
                                            Case 8 '                      ------------ 端数処理⑧工事価格
                                                j = 5
                                            Case 9 '                      ------------ 端数処理⑨工事原価
                                                j = 7
                                            Case 10 '                      ------------ 端数処理⑩⑪消費税相当額補正
                                                j = 8
                                            Case 11 '                      ------------ 端数処理①現場管理費
                                                j = 6
                                        End Select
                                    Case 81 '金額項目
                                        Select Case dt_marume.Rows(p).Item("Sml")
                                            Case 1                      ' 機械経費
                                                j = 2
                                            Case 3                      ' 動植物管理費
                                                j = 3
                                            Case 4                      ' 機器の運転
                                                j = 4
                                            Case 5                      ' 工事敷地
                                                j = 5
                                            Case 6                      ' 電力基本料
                                                j = 6
                                            Case 7                      ' 機械経費補正額
                                                j = 7
                                            Case 8                      ' 機器の運転補正額
                                                j = 8
                                        End Select
                                    Case 82 '日数項目
                                        Select Case dt_marume.Rows(p).Item("Sml")
                                            Case 2                      ' 仮設ブロック
                                                j = 3
                                            Case 3                      ' 買収建物
                                                j = 4
                                            Case 4                      ' 電力設備費
                                                j = 6
                                            Case 5                      ' 建築経費
                                                j = 7
                                        End Select
                                End Select
                                ' Rows are only ever switched on here, never hidden again, so the
                                ' order of the records does not matter.
                                If j > -1 Then .Rows(j).Visible = True
                            End If
                        Next
                    End If
                End If
            End Using

            ' Walks the result records from FindFirst until NoMatch. FindNext receives the same
            ' criteria, so the walk continues the same search.
            Call gclsDataExp.FindFirst(-1, -999999, -999999, gCboItem(0) - 1, 0)
            Do While Not gclsDataExp.NoMatch
                ' Amounts are written whether or not the row was made visible above. For Mdl 80
                ' the target rows are Sml 2 to row 1, 1 to 2, 7 to 4, 8 to 5, 11 to 6, 9 to 7 and
                ' 10 to 8. These rows are overwritten, so the last matching record wins.
                If (gclsDataExp.Mdl >= 80 And gclsDataExp.Mdl <= 83) Then
                    If gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 2 Then ' 共通仮設費
                        .SetData(1, 1, TenChaun(gclsDataExp.Result))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 1 Then ' 現場管理費
                        .SetData(2, 1, TenChaun(gclsDataExp.Result))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 83 And gclsDataExp.Sml = 0 Then
                        ' Mdl 83 with Sml 0 or 1 accumulates into row 3 instead of overwriting it.
                        ' With row 3 at 0, a result of 120 gives TenChaun(120), and a later result
                        ' of 30 adds to that stored value before TenChaun is applied again.
                        .SetData(3, 1, TenChaun(ThatsNullNum(.GetData(3, 1), 0) + ThatsNullNum(gclsDataExp.Result, 0)))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 83 And gclsDataExp.Sml = 1 Then
                        .SetData(3, 1, TenChaun(ThatsNullNum(.GetData(3, 1), 0) + ThatsNullNum(gclsDataExp.Result, 0)))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 7 Then
                        .SetData(4, 1, TenChaun(gclsDataExp.Result))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 8 Then
                        .SetData(5, 1, TenChaun(gclsDataExp.Result))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 9 Then
                        .SetData(7, 1, TenChaun(gclsDataExp.Result))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 10 Then
                        .SetData(8, 1, TenChaun(gclsDataExp.Result))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 11 Then
                        .SetData(6, 1, TenChaun(gclsDataExp.Result))       ' 経費の選択(現在4種類）の内で該当する場合の集計表の該当位置へ補正額を表示する
                    End If
                End If
                Call gclsDataExp.FindNext(-1, -999999, -999999, gCboItem(0) - 1)
            Loop
        End With

        If (Err.Number <> 0) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Each field groups three name strings and an integer value of type TypemValue_Detail, one per
    ''' named setting on the form.
    ''' </summary>
    Private Structure TypemValue
        Public 工種区分 As TypemValue_Detail
        Public 工事場所 As TypemValue_Detail
        Public 前払割合 As TypemValue_Detail
        Public 契約保障 As TypemValue_Detail
        Public ImageUp As TypemValue_Detail
        Public 砂防補正 As TypemValue_Detail
        Public 大都市補正 As TypemValue_Detail
        Public 機器間接費 As TypemValue_Detail
        Public 海上輸送 As TypemValue_Detail
        Public 消費税 As TypemValue_Detail
        Public 一般管理費率 As TypemValue_Detail
        Public 維持補正 As TypemValue_Detail
        Public 被災地労働 As TypemValue_Detail
        ''2016/06/20 add
        Public 市街地特別 As TypemValue_Detail
    End Structure
    Private Structure TypemValue_Detail
        Public Name1 As String
        Public Name2 As String
        Public Name3 As String
        Public Value As Integer
    End Structure

    ''' <summary>
    ''' Holds two combo ItemData values, two dates and a nested record with a title, a method
    ''' string, an index and a decimal rate.
    ''' </summary>
    Private Structure Typemn施工時期補正
        Public cboTiiki_ItemData As Integer
        Public cboHosei_ItemData As Integer
        Public DTPic0 As Date
        Public DTPic1 As Date
        Public 補正 As Typemn施工時期補正_補正
    End Structure

    Private Structure Typemn施工時期補正_補正
        Public 補正Title As String
        Public 補正方法 As String
        Public 補正Index As Integer
        Public 補正率 As Decimal
    End Structure

    ''' <summary>
    ''' Holds two indices, string arrays of codes, decimal arrays of quantities, a decimal
    ''' correction value and a flag recording whether the record has been filled.
    ''' </summary>
    Private Structure mudtypeKiki
        Public lSetubiIndex As Integer
        Public lKikiIndex As Integer
        Public sCode As String()
        Public sCodeSI As String()
        Public cKikiHosei As Decimal
        Public cQuantA As Decimal()
        Public cQuantSIA As Decimal()
        Public cQuantB As Decimal()
        Public cQuantSIB As Decimal()
        Public bInit As Boolean
    End Structure

    ''' <summary>
    ''' Maps a pair of combo boxes to an index: 0 only for the "0" control and 1 for any other
    ''' object, including unrelated ones. obj must not be Nothing, because Equals is called on it.
    ''' The pairs below follow the same pattern.
    ''' </summary>
    Private Function GetCboTotalRoundPosIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboTotalRoundPos0) Then Return 0
        Return 1
    End Function

    ''' <summary>
    ''' Reverse of the Index helper: 0 returns the "0" control and every other value, for example -1
    ''' or 5, returns the "1" control.
    ''' </summary>
    Private Function GetCboTotalRoundPosObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboTotalRoundPos0
            Case Else
                Return cboTotalRoundPos1
        End Select
    End Function

    ''' <summary>
    ''' Same 0/1 mapping as the total-position pair, for the cboTyokuRoundPos controls.
    ''' </summary>
    Private Function GetCboTyokuRoundPosIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboTyokuRoundPos0) Then Return 0
        Return 1
    End Function

    Private Function GetCboTyokuRoundPosObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboTyokuRoundPos0
            Case Else
                Return cboTyokuRoundPos1
        End Select
    End Function

    Private Function GetcboKyotuRoundPosIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboKyotuRoundPos0) Then Return 0
        Return 1
    End Function

    Private Function GetcboKyotuRoundPosObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboKyotuRoundPos0
            Case Else
                Return cboKyotuRoundPos1
        End Select
    End Function

    Private Function GetcboGenbaRoundPosIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboGenbaRoundPos0) Then Return 0
        Return 1
    End Function

    Private Function GetcboGenbaRoundPosObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboGenbaRoundPos0
            Case Else
                Return cboGenbaRoundPos1
        End Select
    End Function

    ''' <summary>
    ''' Same 0/1 mapping, for the rounding-kind combo pairs that follow.
    ''' </summary>
    Private Function GetCboTotalRoundKindIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboTotalRoundKind0) Then Return 0
        Return 1
    End Function

    Private Function GetCboTotalRoundKindObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboTotalRoundKind0
            Case Else
                Return cboTotalRoundKind1
        End Select
    End Function

    Private Function GetCboTyokuRoundKindIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboTyokuRoundKind0) Then Return 0
        Return 1
    End Function

    Private Function GetCboTyokuRoundKindObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboTyokuRoundKind0
            Case Else
                Return cboTyokuRoundKind1
        End Select
    End Function

    Private Function GetcboKyotuRoundKindIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboKyotuRoundKind0) Then Return 0
        Return 1
    End Function

    Private Function GetcboKyotuRoundKindObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboKyotuRoundKind0
            Case Else
                Return cboKyotuRoundKind1
        End Select
    End Function

    Private Function GetcboGenbaRoundKindIndex(ByVal obj As Object) As Integer
        If obj.Equals(cboGenbaRoundKind0) Then Return 0
        Return 1
    End Function

    Private Function GetcboGenbaRoundKindObject(ByVal Index As Integer) As System.Windows.Forms.ComboBox
        Select Case Index
            Case 0
                Return cboGenbaRoundKind0
            Case Else
                Return cboGenbaRoundKind1
        End Select
    End Function

    ''' <summary>
    ''' Only enables cmdRenewal; choosing the stored index again does not disable it.
    ''' </summary>
    Private Sub cboDouroIji_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDouroIji.SelectedIndexChanged
        On Error Resume Next
        If mnCboDouroIjiIndex <> cboDouroIji.SelectedIndex Then
            cmdRenewal.Enabled = True
        End If
        If (Err.Number <> 0) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Loads the general tooltip entry, Sml -1, for Mdl 14 when the combo gains focus. An error
    ''' jumps to the handler and leaves the previous tooltip text in place.
    ''' </summary>
    Private Sub cboDouroIji_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDouroIji.Enter
        On Error GoTo ErrorHandle

        Me.txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(Me.meExpTemp) & " And [Mdl] = 14 And [Sml] = -1;")
ErrorHandle:
        If (Err.Number <> 0) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The selected item's ItemData is used as Sml for the tooltip lookup; if that returns an empty
    ''' string, the general Sml -1 entry for Mdl 27 is used instead. With no selection the tooltip
    ''' is left unchanged, but the index comparison below still runs.
    ''' </summary>
    Private Sub cboDaitoshi_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDaitoshi.SelectedIndexChanged
        On Error Resume Next

        If cboDaitoshi.SelectedIndex > -1 Then
            Me.txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(Me.meExpTemp) & " And [Mdl] = 27 And [Sml] = " & ThatsNullInt(cboDaitoshi.Items(cboDaitoshi.SelectedIndex).ItemData).ToString & ";")
            If Me.txtToolTip.Text = "" Then
                Me.txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(Me.meExpTemp) & " And [Mdl] = 27 And [Sml] = -1;")
            End If
        End If

        If mnCboDaitoshiIndex <> cboDaitoshi.SelectedIndex Then
            cmdRenewal.Enabled = True
        End If
        If (Err.Number <> 0) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Same tooltip lookup and fallback as the SelectedIndexChanged handler, without touching
    ''' cmdRenewal.
    ''' </summary>
    Private Sub cboDaitoshi_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDaitoshi.Enter
        On Error Resume Next

        If cboDaitoshi.SelectedIndex > -1 Then
            Me.txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(Me.meExpTemp) & " And [Mdl] = 27 And [Sml] = " & ThatsNullInt(cboDaitoshi.Items(cboDaitoshi.SelectedIndex).ItemData).ToString & ";")
            If Me.txtToolTip.Text = "" Then
                Me.txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(Me.meExpTemp) & " And [Mdl] = 27 And [Sml] = -1;")
            End If
        End If
        If (Err.Number <> 0) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds cboDaitoshi from the Mdl 27 Expenses rows in ID order. It keeps a row whose Sml is
    ''' 0 or whose Sml bits are all set in nValue. With nValue 6 (binary 110), Sml 2, 4 and 6 are
    ''' kept, while Sml 1 and 3 are dropped because 6 And 1 = 0 and 6 And 3 = 2.
    ''' </summary>
    Private Sub SetComboDaitoshiData(ByVal nValue As Integer)
        On Error Resume Next

        Dim nIdData As Integer = -1
        Dim sqlExp As String
        Dim i As Integer

        Dim nSmlTemp As Integer
        Dim sStr As String

        ' The previous selection's ItemData is captured before Clear, so it can be restored after
        ' reloading.
        If cboDaitoshi.SelectedIndex > -1 Then
            nIdData = ThatsNullInt(cboDaitoshi.Items(cboDaitoshi.SelectedIndex).ItemData)
        End If

        cboDaitoshi.Items.Clear()
        sqlExp = "SELECT Mdl, 経費Name, 経費ToolTip, Sml FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 27 And [Sml] > -1 ORDER BY [ID] ;"
        Using dtExp As DataTable = gclsDbExp.DataTable(sqlExp)
            If Not dtExp Is Nothing Then
                If dtExp.Rows.Count > 0 Then
                    For i = 0 To dtExp.Rows.Count - 1
                        nSmlTemp = ThatsNullInt(dtExp.Rows(i).Item("Sml"))
                        If nSmlTemp = 0 OrElse (nValue And nSmlTemp) = nSmlTemp Then
                            sStr = ThatsNull(dtExp.Rows(i).Item("経費Name"))
                            ' The names あり and なし are shown as 大都市 and 大都市以外; any other name is
                            ' shown unchanged.
                            If sStr = "あり" Then
                                sStr = "大都市"
                            ElseIf sStr = "なし" Then
                                sStr = "大都市以外"
                            End If
                            cboDaitoshi.Items.Add(New classComboBoxItem(sStr, Convert.ToInt32(ThatsNullNum(dtExp.Rows(i).Item("Sml"), 0))))
                            ' Reselects the previously chosen Sml if it is still offered; if
                            ' several rows share that Sml, the last one added stays selected.
                            If nIdData > -1 AndAlso nSmlTemp = nIdData Then
                                cboDaitoshi.SelectedIndex = cboDaitoshi.Items.Count - 1
                            End If
                        End If
                    Next
                End If
            End If
        End Using

        ' With nothing reselected, SelectComboIndex is tried first and the first item is forced if
        ' that still leaves no selection. Each SelectedIndex assignment raises
        ' cboDaitoshi_SelectedIndexChanged, which can reload the tooltip and enable cmdRenewal.
        If cboDaitoshi.Items.Count > 0 AndAlso cboDaitoshi.SelectedIndex = -1 Then
            Call SelectComboIndex(cboDaitoshi, 0)
            If cboDaitoshi.SelectedIndex = -1 Then cboDaitoshi.SelectedIndex = 0
        End If
        If (Err.Number <> 0) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Enables cboDaitoshi only when its Tag is "1", the current 工種区分 row has Sml 5, 7, 10 or 11,
    ''' and the current 工事場所区分 row has Sml 1. Every other case, including no current row, leaves
    ''' bFlag False and disables it.
    ''' </summary>
    Private Sub SetComboDaitoshiEnabled()
        On Error Resume Next

        Dim bFlag As Boolean

        If cboDaitoshi.Tag = "1" Then
            If grid工種区分.Row > -1 Then
                Select Case ThatsNullInt(grid工種区分.GetData(grid工種区分.Row, "Sml"))
                    Case 5, 7, 10, 11
                        If grid工事場所区分.Row > -1 Then
                            bFlag = (ThatsNullInt(grid工事場所区分.GetData(grid工事場所区分.Row, "Sml")) = 1)
                        End If
                End Select
            End If
        End If
        ' This assignment runs even after an earlier error, so a failed lookup disables the combo
        ' rather than leaving its old state.
        cboDaitoshi.Enabled = bFlag
        If (Err.Number <> 0) Then Err.Clear()
    End Sub

End Class

' Builds the cost-calculation form for one kind of price table and then shows it. LoadForm stores
' the kind in meExpTemp and resets the print structure. It then runs DispInit, which removes the
' fraMain1 tab and dispatches on meExpTemp to a per-kind routine; each routine calls its own
' subset of the shared builders, in its own order. The builders read the Expenses and ExpOption
' rows whose Big equals meExpTemp, then caption, show and mark controls, using Tag "1" as the
' mark. Set_gridOpt later selects an option row in one of these grids by its Sml value, and every
' routine traps errors and clears Err before returning.
Option Strict Off
Option Explicit On

Partial Friend Class formExpCalc
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Selects the row whose hidden Sml column equals nValue, then runs gridOpt_Change for that
	''' grid, so a selection made here gets the same follow-up as a user change. Grids other than
	''' the four named ones only get Row moved. nValue is ByRef, so clamping a negative value to 0
	''' also changes the caller's variable.
	''' </summary>
	Private Sub Set_gridOpt(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByRef nValue As Integer)

		' @@@グリットの値を変える

		On Error Resume Next

        With grid

            ' Example: nValue -3 becomes 0. grid工種区分 only receives rows with Sml 1 to 98, so 0
            ' matches nothing there and the fallback below picks the Sml 1 row.
            If (nValue < 0) Then nValue = 0

            Dim bFind As Boolean = False
            Dim i As Integer
            ' The search starts at Rows.Fixed, which DispInit_工種区分 sets to 0, and stops at the
            ' first match, so with duplicate Sml values the topmost row wins.
            For i = .Rows.Fixed To (.Rows.Count - 1)
                If (.Item(i, .Cols("Sml").Index) = nValue) Then
                    bFind = True
                    .Row = i
                    If grid Is grid工種区分 Then
                        Call gridOpt_Change(grid工種区分)

                    ElseIf grid Is grid工事場所区分 Then

                        Call gridOpt_Change(grid工事場所区分)

                    ElseIf grid Is grid前払金割合区分 Then

                        Call gridOpt_Change(grid前払金割合区分)

                    ElseIf grid Is grid契約保障 Then
                        Call gridOpt_Change(grid契約保障)
                    End If
                    Exit For

                End If

            Next
            ' The fallback looks for the row whose Sml is 1, not simply the first row. If no row
            ' has Sml 1, Row is left where it was and no change handler runs.
            If (bFind = False) Then ' ナッシングだったら先頭を選択する

                For i = .Rows.Fixed To (.Rows.Count - 1)

                    If (.Item(i, .Cols("Sml").Index) = 1) Then
                        .Row = i

                        If grid Is grid工種区分 Then
                            Call gridOpt_Change(grid工種区分)
                        ElseIf grid Is grid工事場所区分 Then
                            Call gridOpt_Change(grid工事場所区分)
                        ElseIf grid Is grid前払金割合区分 Then
                            Call gridOpt_Change(grid前払金割合区分)
                        ElseIf grid Is grid契約保障 Then
                            Call gridOpt_Change(grid契約保障)
                        End If

                        Exit For

                    End If

                Next

            End If

        End With

		' Resume Next skips any failing statement, and the error is cleared here, so callers never
		' see a failure from this method.
		If Err.Number Then
			Err.Clear()
		End If

	End Sub

    ''' <summary>
    ''' Builds the form for FormType and shows it modally unless bHideMode is True; in hidden mode
    ''' the form is only built and loaded. The result is meExpTemp read after the dialog closes, so
    ''' it equals FormType unless that field is changed while the form is open.
    ''' </summary>
    Public Function LoadForm(ByRef FormType As genumExpDisp, ByRef sCaption As String, ByVal bHideMode As Boolean) As genumExpDisp
        On Error Resume Next
        meExpTemp = FormType
        Me.Text = sCaption
        mbHideMode = bHideMode

        ' 印刷構造体の初期化
        ReDim mudtKiki.sCode(0), mudtKiki.cQuantA(0), mudtKiki.cQuantB(0)
        ' Each print array is cut back to one element and bInit is set, so a reused form carries
        ' no entries over from an earlier load.
        ReDim mudtKiki.sCodeSI(0), mudtKiki.cQuantSIA(0), mudtKiki.cQuantSIB(0)
        mudtKiki.bInit = True

        ' Order matters: meExpTemp must already be set, because DispInit builds the controls for
        ' that kind, and that build runs before Resize_Main and ReadData.
        StartSet_施工時期補正()         ' 施工時期補正

        Call DispInit()                 ' 画面表示の初期化
        Call Resize_Main()              ' リサイズ
        Call ReadData()                 ' データ呼び出し
        ' The check-changed handlers are called directly with empty EventArgs, so whatever they
        ' update follows the check states present after ReadData.
        chkImageUp_CheckStateChanged(chkImageUp, New System.EventArgs())
        chk機器間接費_CheckStateChanged(chk機器間接費, New System.EventArgs())
        cmdRenewal.Enabled = False    ' 更新ボタンはデータ確定まで不可とする

        If (bHideMode = False) Then
            Me.ShowDialog()
        End If

        If (Err.Number) Then Err.Clear()
        Return meExpTemp
    End Function


    ''' <summary>
    ''' Removes the fraMain1 tab page and hides it before building. The five user kinds share one
    ''' builder, and any kind not listed falls through to DispInit_その他.
    ''' </summary>
    Private Sub DispInit()
        On Error Resume Next

        Me.vsTab.TabPages.Remove(Me.fraMain1)
        Me.fraMain1.Visible = False

        Select Case meExpTemp   ' 各種類ごとの選択をする

            Case genumExpDisp.eKoukyo       ' 公共建築単価表
                Call DispInit_公共建築()    ' 公共建築単価表の初期化　そこから各項目ごとの初期化

            Case genumExpDisp.eMinkan       ' 民間土木工事標準書
                Call DispInit_民間()        ' 民間土木工事標準書

            Case genumExpDisp.eUser1 _
            , genumExpDisp.eUser2 _
            , genumExpDisp.eUser3 _
            , genumExpDisp.eUser4 _
            , genumExpDisp.eUser5           ' ユーザ（その他）工事

                Call DispInit_User()        ' ユーザ（その他）単価入力

            Case genumExpDisp.eDenki        ' 電力工事工程
                Call DispInit_電力()

            Case genumExpDisp.eSuidouSai    ' 水道耐震・立て替え標準書
                Call DispInit_水道災害()

            Case genumExpDisp.eOkugai       ' 屋外整備
                Call DispInit_屋外整備()

            Case Else                       ' その他

                Call DispInit_その他()

        End Select

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The only builder that also calls DispInit_GridRitu_公共建築; unlike most kinds, it runs
    ''' DispInit_ChkBox before the option categories.
    ''' </summary>
    Private Sub DispInit_公共建築()
        On Error Resume Next

        Call DispInit_ChkBox()                  ' チェックボックス関連
        Call DispInit_GridRitu_公共建築()       ' グリッド　（率）の表示
        Call DispInit_工種区分()                ' 工種区分
        Call DispInit_前払金割合区分()          ' 前払金割合区分
        Call DispInit_契約保障()                ' 契約保証金
        Call DispInit_切捨単位の取得()          ' 切捨て単位の取得
        Call DispInit_GridRitu(1)               ' グリッド　（率）の表示
        Call 直接工事費の取得_公共建築()        ' 直接工事費の詳細を取得する　@@@隠しフィールドにする

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' No option categories are built for this kind, and DispInit_GridRitu is called with 0 and
    ''' then with 1.
    ''' </summary>
    Private Sub DispInit_民間()
        On Error Resume Next

        Call DispInit_ChkBox()                ' チェックボックス関連
        Call DispInit_GridRitu(0)               ' グリッド　（率）の表示
        Call DispInit_GridRitu(1)
        Call DispInit_切捨単位の取得()          ' 切捨て単位の取得

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The fallback kind calls the builders for all four option categories handled by Set_gridOpt,
    ''' all before the check boxes. It is the only builder that also calls DispInit_OtherTotalPrice.
    ''' </summary>
    Private Sub DispInit_その他()
        On Error Resume Next

        Call DispInit_工種区分()                ' 工種区分
        Call DispInit_工事場所区分()            ' 工事場所区分
        Call DispInit_前払金割合区分()          ' 前払金割合区分
        Call DispInit_契約保障()                ' 契約保証金
        Call DispInit_ChkBox()                ' チェックボックス関連

        Call DispInit_GridRitu(1)               ' グリッド　（率）の表示
        Call DispInit_切捨単位の取得()          ' 切捨て単位の取得
        Call DispInit_OtherTotalPrice()     ' 一般管理費等を含めた額

        If (Err.Number) Then Err.Clear()
    End Sub

    Private Sub DispInit_電力()
        On Error Resume Next

        Call DispInit_工種区分()            ' 工種区分
        Call DispInit_ChkBox()                ' チェックボックス関連
        Call DispInit_GridRitu(1)               ' グリッド　（率）の表示
        Call DispInit_切捨単位の取得()          ' 切捨て単位の取得

        If (Err.Number) Then Err.Clear()
    End Sub

    Private Sub DispInit_User()
        On Error Resume Next

        Call DispInit_ChkBox()                ' チェックボックス関連
        Call DispInit_GridRitu(1)               ' グリッド　（率）の表示
        Call DispInit_切捨単位の取得()          ' 切捨て単位の取得

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Builds three option categories but not 契約保障.
    ''' </summary>
    Private Sub DispInit_水道災害()
        On Error Resume Next

        Call DispInit_工種区分()                  ' 工種区分
        Call DispInit_工事場所区分()            ' 工事場所区分
        Call DispInit_前払金割合区分()          ' 前払金割合区分
        Call DispInit_ChkBox()                ' チェックボックス関連
        Call DispInit_GridRitu(1)               ' グリッド　（率）の表示
        Call DispInit_切捨単位の取得()          ' 切捨て単位

        If (Err.Number) Then Err.Clear()
    End Sub

    Private Sub DispInit_屋外整備()
        On Error Resume Next

        Call DispInit_工種区分()            ' 工種区分
        Call DispInit_ChkBox()                ' チェックボックス関連
        Call DispInit_GridRitu(1)               ' グリッド　（率）の表示
        Call DispInit_切捨単位の取得()          ' 切捨て単位の取得

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Shows and captions the optional check boxes, labels and buttons defined for the current
    ''' kind, marking each one found with Tag "1". Further down, those Tags decide whether
    ''' cboDouroIji is filled and whether cboDaitoshi is shown.
    ''' </summary>
    Private Sub DispInit_ChkBox()
        On Error GoTo ErrorHandle

        Dim i As Integer

        Me.cmdHosei.Visible = False
        Me.chk輸送.Visible = False
        Me.chkSabou.Visible = False
        Me.lblDouroIji.Visible = False
        Me.cboDouroIji.Visible = False
        Me.cboDaitoshi.Visible = False
        Me.chk機器間接費.Visible = False
        Me.cmd機器間接費.Visible = False
        Me.chkHisaiRoumu.Visible = False
        Me.cmd冬季.Visible = False
        ' The form is reused for each kind, so the marks of the kind shown before are cleared too.
        Me.chk輸送.Tag = "" : Me.chkSabou.Tag = "" : Me.lblDouroIji.Tag = "" : Me.cboDaitoshi.Tag = ""
        Me.chk機器間接費.Tag = "" : Me.chkHisaiRoumu.Tag = "" : Me.chkImageUp.Tag = "" : Me.chkTax.Tag = ""

        Dim sSQL As String
        ' Only the Sml -1 row of each listed Mdl is read, since it supplies the caption and
        ' tooltip; rows come back in ID order.
        sSQL = "SELECT Mdl, 経費Name, 経費ToolTip FROM Expenses" _
             & " WHERE [Big] = " & meExpTemp _
             & " And ([Mdl] = 8" _
             & " OR [Mdl] = 11" _
             & " OR [Mdl] = 13" _
             & " OR [Mdl] = 14" _
             & " OR [Mdl] = 27" _
             & " OR [Mdl] = 29" _
             & " OR [Mdl] = 33)" _
             & " And [Sml] = -1" _
             & " ORDER BY [ID] ;"

        Using dtLoad As DataTable = gclsDbExp.DataTable(sSQL)
            If (Not dtLoad Is Nothing) AndAlso (dtLoad.Rows.Count > 0) Then

                For i = 0 To (dtLoad.Rows.Count - 1)

                    ' A null Mdl reads as 0 and matches no case, and a Mdl with no case here is
                    ' ignored.
                    Select Case ThatsNullNum(dtLoad.Rows(i).Item("Mdl"), 0)

                        Case 9
                            With Me.cmdHosei
                                .Visible = True
                            End With

                        Case 11
                            With Me.chk輸送
                                .Visible = True
                                .Text = ThatsNull(dtLoad.Rows(i).Item("経費Name"))
                                Me.ToolTip1.SetToolTip(Me.chk輸送, ThatsNull(dtLoad.Rows(i).Item("経費ToolTip")))
                                .Tag = "1"
                            End With

                        Case 13
                            With Me.chkSabou
                                .Visible = True
                                .Text = ThatsNull(dtLoad.Rows(i).Item("経費Name"))
                                Me.ToolTip1.SetToolTip(Me.chkSabou, ThatsNull(dtLoad.Rows(i).Item("経費ToolTip")))
                                .Tag = "1"
                            End With

                        Case 14
                            Me.lblDouroIji.Visible = True
                            Me.lblDouroIji.Text = ThatsNull(dtLoad.Rows(i).Item("経費Name"))
                            Me.lblDouroIji.Tag = "1"

                        ' Mdl 27 only marks cboDaitoshi and sets its tooltip here; the combo is
                        ' made visible at the end, after the ExpOption pass.
                        Case 27
                            Me.cboDaitoshi.Tag = "1"
                            Me.ToolTip1.SetToolTip(Me.cboDaitoshi, ThatsNull(dtLoad.Rows(i).Item("経費ToolTip")))

                        Case 29
                            With Me.chk機器間接費
                                .Visible = True
                                .Text = ThatsNull(dtLoad.Rows(i).Item("経費Name"))
                                Me.ToolTip1.SetToolTip(Me.chk機器間接費, ThatsNull(dtLoad.Rows(i).Item("経費ToolTip")))
                                .Tag = "1"
                            End With
                            Me.cmd機器間接費.Visible = True

                        Case 33      ' 被災者雇用
                            With Me.chkHisaiRoumu
                                .Visible = True
                                .Text = ThatsNull(dtLoad.Rows(i).Item("経費Name"))
                                Me.ToolTip1.SetToolTip(Me.chkHisaiRoumu, ThatsNull(dtLoad.Rows(i).Item("経費ToolTip")))
                                .Tag = "1"
                            End With

                    End Select

                Next i

            End If

        End Using

        Dim nTemp As Integer
        ' Example: when Mdl 14 has a Sml -1 row, every Mdl 14 row with Sml 0 or above becomes a
        ' combo item holding its name and Sml, and the first item is selected. With no such rows,
        ' the combo is shown empty with no selection.
        If (Me.lblDouroIji.Tag = "1") Then     ' 道路転移機械　の該当移設先
            Me.cboDouroIji.Items.Clear()
            Me.cboDouroIji.Visible = True
            sSQL = "SELECT Mdl, 経費Name, 経費ToolTip, Sml FROM Expenses" _
                 & " WHERE [Big] = " & meExpTemp _
                 & " And [Mdl] = 14" _
                 & " And [Sml] > -1" _
                 & " ORDER BY [ID] ;"

            Using dt As DataTable = gclsDbExp.DataTable(sSQL)
                If Not (dt Is Nothing) AndAlso (dt.Rows.Count > 0) Then
                    For nTemp = 0 To dt.Rows.Count - 1
                        Me.cboDouroIji.Items.Add(New classComboBoxItem _
                                         (ThatsNull(dt.Rows(nTemp).Item("経費Name")), _
                                          ThatsNullNum(dt.Rows(nTemp).Item("Sml"), 0)))   ' コンボボックスに追加
                    Next nTemp
                End If
            End Using

            If (Me.cboDouroIji.Items.Count > 0) Then
                Me.cboDouroIji.SelectedIndex = 0
            End If

        End If

        ' These three are hidden unconditionally. The ExpOption rows below can show chkImageUp and
        ' chkTax again, but chkExpDisp stays hidden.
        Me.chkImageUp.Visible = False           ' @@@隠し扱い
        Me.chkTax.Visible = False
        Me.chkExpDisp.Visible = False

        ' ボタンの追加＆印刷
        sSQL = "SELECT * FROM ExpOption" _
                      & " WHERE [Big] = " & meExpTemp _
                      & " And ([Mdl] = 9" _
                      & " OR [Mdl] BetWeen 17" _
                      & " And 19) ORDER BY [Mdl] ;"
        ' Reads the ExpOption rows with Mdl 9 or 17 to 19, ordered by Mdl; their captions come
        ' from the Comment column, and Mdl 19 matches a case that changes nothing.
        Using dt As DataTable = gclsDbExp.DataTable(sSQL)

            If (Not dt Is Nothing) AndAlso (dt.Rows.Count > 0) Then

                For i = 0 To dt.Rows.Count - 1

                    Select Case dt.Rows(i).Item("Mdl")

                        Case 9       ' 冬期施工補正
                            Me.cmd冬季.Visible = True

                        Case 17
                            Me.chkImageUp.Visible = True
                            Me.chkImageUp.Text = ThatsNull(dt.Rows(i).Item("Comment"))
                            Me.chkImageUp.Tag = "1"

                        Case 18
                            Me.chkTax.Visible = True
                            Me.chkTax.Text = ThatsNull(dt.Rows(i).Item("Comment"))
                            Me.chkTax.Tag = "1"

                        Case 19
                    End Select

                Next

            End If

        End Using

        If (Me.cboDaitoshi.Tag = "1") Then
            Me.cboDaitoshi.Visible = True        ' 東京都財務局の単価での呼び出し時用
        End If

' Reached both on error and by falling through after success. An error skips every step after it,
' so controls not yet handled keep the hidden state set at the top.
ErrorHandle:
        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds grid工種区分 from scratch as a five-column list with no fixed rows and two fixed
    ''' columns, filled from the current kind's Expenses rows with Mdl 2. Set_gridOpt later finds
    ''' rows by the Sml column.
    ''' </summary>
    Private Sub DispInit_工種区分()
        On Error GoTo ErrorHandle

        With Me.grid工種区分
            ' Count and Fixed are reset to 0, so a reused form starts with an empty grid and data
            ' rows begin at index 0.
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None

            ' Only Opt and Name get a width. Sml, Value and ToolTip are zero-width columns that
            ' carry data with each row.
            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0

            Dim nMdl As Integer = 2       ' 工種区分

            Dim sSQL As String = "SELECT Sml, 経費Name, 経費ToolTip FROM Expenses" _
                               & " WHERE [Big] = " & meExpTemp _
                               & " And [Mdl] = " & nMdl _
                               & " ORDER BY [ID] ;"

            Using dt As DataTable = gclsDbExp.DataTable(sSQL)
                If (Not dt Is Nothing) AndAlso (dt.Rows.Count > 0) Then

                    Dim i As Integer
                    For i = 0 To dt.Rows.Count - 1

                        Select Case ThatsNullNum(dt.Rows(i).Item("Sml"), 0)

                            ' The Sml -1 row captions, tooltips and shows fra工種区分; it is not added
                            ' as a grid row.
                            Case -1
                                Me.fra工種区分.Text = ThatsNull(dt.Rows(i).Item("経費Name"))
                                Me.ToolTip1.SetToolTip(Me.fra工種区分, ThatsNull(dt.Rows(i).Item("経費ToolTip")))
                                Me.fra工種区分.Visible = True

                            ' Only Sml 1 to 98 become rows, each starting with Value 0. Sml 0, 99
                            ' and above, other negatives, and null (read as 0) are skipped.
                            Case 1 To 98
                                ' 追加
                                .Rows.Count = .Rows.Count + 1
                                .Item(.Rows.Count - 1, .Cols("Sml").Index) = ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                                .Item(.Rows.Count - 1, .Cols("Value").Index) = 0

                                .Item(.Rows.Count - 1, "Name") = ThatsNull(dt.Rows(i).Item("経費Name"))
                                .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = ThatsNull(dt.Rows(i).Item("経費ToolTip"))
                        End Select
                    Next i
                End If
            End Using

            ' 工種区分があれば、オプション（パラメータ）イメージ表示
            If (.Rows.Count - 1 > .Rows.Fixed) Then
                ' Image alignment is set only when Rows.Count - 1 exceeds Rows.Fixed (0). Three
                ' rows give 2 > 0, so rows 0 to 2 of Opt are centred; a single row gives 0 > 0 and
                ' is left unchanged.
                Call SetGridImageAlign(Me.grid工種区分, .Rows.Fixed, .Cols("Opt").Index, .Rows.Count - 1, _
                                       .Cols("Opt").Index, C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter)
            End If

            Call SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
        End With

' As in DispInit_ChkBox, an error jumps here and leaves the grid holding whatever rows were added
' before it.
ErrorHandle:
        If (Err.Number) Then Err.Clear()
    End Sub

End Class

' Builds the rounding-unit controls of the expense calculation form and lays out the form for the
' expense template held in meExpTemp. DispInit_切捨単位の取得 reads ExpOption to decide which rounding
' controls are shown and marked with Tag "1". It then fills their captions and combo lists from
' Exp_Marume and picks default selections. Resize_Main hands off to a layout routine for the
' template, runs ReSize_Main_その他 and then Resize_実行 for templates that use the grid, and centres
' the form unless mbHideMode is set. Each routine clears its own runtime errors instead of letting
' them reach the caller.
Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

#Region "切捨単位の取得"
    ''' <summary>
    ''' Resets and refills the rounding controls on every call. Lists are cleared first so repeated
    ''' calls do not append duplicate entries, and Tags are reset to an empty string so that only
    ''' the modules found for the current template end up marked with "1".
    ''' </summary>
    Private Sub DispInit_切捨単位の取得()
        'コンボボックス
        On Error GoTo Err_Renamed
        cboTyokuRoundPos0.Items.Clear()
        cboTyokuRoundPos1.Items.Clear()
        cboTotalRoundPos0.Items.Clear()
        cboTotalRoundPos1.Items.Clear()
        cboKyotuRoundPos0.Items.Clear()
        cboKyotuRoundPos1.Items.Clear()
        cboGenbaRoundPos0.Items.Clear()
        cboGenbaRoundPos1.Items.Clear()
        cboTyokuRoundKind0.Items.Clear()
        cboTyokuRoundKind1.Items.Clear()
        cboTotalRoundKind0.Items.Clear()
        cboTotalRoundKind1.Items.Clear()
        cboKyotuRoundKind0.Items.Clear()
        cboKyotuRoundKind1.Items.Clear()
        cboGenbaRoundKind0.Items.Clear()
        cboGenbaRoundKind1.Items.Clear()

        ' Tag "1" is the marker this form uses for controls enabled by the current template.
        ' ReSize_Main_その他 reads the same marker on chkHisaiRoumu and chkImageUp to decide whether
        ' they take up space.
        cboTyokuRoundKind0.Tag = ""
        cboTyokuRoundKind1.Tag = ""
        cboTotalRoundKind0.Tag = ""
        cboTotalRoundKind1.Tag = ""
        lblRoundKyotu0.Tag = ""
        lblRoundKyotu1.Tag = ""
        cboKyotuRoundPos0.Tag = ""
        cboKyotuRoundPos1.Tag = ""
        cboKyotuRoundKind0.Tag = ""
        cboKyotuRoundKind1.Tag = ""
        lblRoundGenba0.Tag = ""
        lblRoundGenba1.Tag = ""
        cboGenbaRoundPos0.Tag = ""
        cboGenbaRoundPos1.Tag = ""
        cboGenbaRoundKind0.Tag = ""
        cboGenbaRoundKind1.Tag = ""

        Dim stSQLMaster As String
        ' meExpTemp is concatenated into the SQL as its value. Only the four module numbers
        ' handled below are fetched, so each returned row switches on one group of controls.
        stSQLMaster = "SELECT * FROM ExpOption WHERE [Big] = " & meExpTemp & " AND ([Mdl]=15 OR [Mdl]=16 OR [Mdl] = 201 OR [Mdl] =202);"

        Dim i As Integer
        Dim j As Integer

        Using dtOption As DataTable = gclsDbExp.DataTable(stSQLMaster)
            With dtOption
                If Not dtOption Is Nothing AndAlso .Rows.Count > 0 Then
                    For i = 0 To .Rows.Count - 1
                        ' Visibility is only set to True here, never to False, so a control keeps
                        ' its earlier state when its module has no row. Each case treats the 0 and
                        ' 1 copies identically.
                        Select Case .Rows(i).Item("Mdl")
                            Case 15
                                cboTyokuRoundKind0.Visible = True
                                cboTyokuRoundKind0.Tag = "1"
                                cboTyokuRoundKind1.Visible = True
                                cboTyokuRoundKind1.Tag = "1"
                            Case 16
                                cboTotalRoundKind0.Visible = True
                                cboTotalRoundKind0.Tag = "1"
                                cboTotalRoundKind1.Visible = True
                                cboTotalRoundKind1.Tag = "1"

                            Case 201
                                lblRoundKyotu0.Visible = True
                                lblRoundKyotu0.Tag = "1"
                                lblRoundKyotu1.Visible = True
                                lblRoundKyotu1.Tag = "1"
                                cboKyotuRoundPos0.Visible = True
                                cboKyotuRoundPos0.Tag = "1"
                                cboKyotuRoundPos1.Visible = True
                                cboKyotuRoundPos1.Tag = "1"
                                cboKyotuRoundKind0.Visible = True
                                cboKyotuRoundKind0.Tag = "1"
                                cboKyotuRoundKind1.Visible = True
                                cboKyotuRoundKind1.Tag = "1"

                            Case 202
                                lblRoundGenba0.Visible = True
                                lblRoundGenba0.Tag = "1"
                                lblRoundGenba1.Visible = True
                                lblRoundGenba1.Tag = "1"
                                cboGenbaRoundPos0.Visible = True
                                cboGenbaRoundPos0.Tag = "1"
                                cboGenbaRoundPos1.Visible = True
                                cboGenbaRoundPos1.Tag = "1"
                                cboGenbaRoundKind0.Visible = True
                                cboGenbaRoundKind0.Tag = "1"
                                cboGenbaRoundKind1.Visible = True
                                cboGenbaRoundKind1.Tag = "1"
                        End Select
                    Next
                End If
            End With
        End Using

        ' Ordering by ID fixes the order in which rows are applied. Position entries are appended
        ' in ID order, and when several rows write the same caption, the row with the highest ID
        ' wins.
        stSQLMaster = "SELECT * FROM Exp_Marume WHERE [Mdl]=15 OR [Mdl]=16 OR [Mdl]=201 OR [Mdl]=202 ORDER BY [ID];"
        Using dtMarume As DataTable = gclsDbExp.DataTable(stSQLMaster)
            With dtMarume
                If Not dtMarume Is Nothing AndAlso .Rows.Count > 0 Then
                    For i = 0 To .Rows.Count - 1
                        ' Within a module, Sml picks the role of the row: -2 supplies the frame
                        ' caption, -1 supplies the row label plus up to three kind entries, and 1
                        ' supplies one position entry. Rows with any other Sml value are ignored.
                        Select Case ThatsNullNum(.Rows(i).Item("Mdl"), 0)
                            Case 15
                                Select Case ThatsNullNum(.Rows(i).Item("Sml"), 0)
                                    Case -2 '全部署で使用する項目設定
                                        ' Modules 15 and 16 both write these same frame captions,
                                        ' so whichever of their -2 rows has the larger ID decides
                                        ' the text shown.
                                        fraRound0.Text = ThatsNull(.Rows(i).Item("Value"))
                                        fraRound1.Text = ThatsNull(.Rows(i).Item("Value"))
                                    Case -1 '全
                                        lblRoundTyoku0.Text = ThatsNull(.Rows(i).Item("Value"))
                                        lblRoundTyoku1.Text = ThatsNull(.Rows(i).Item("Value"))
                                        ' LclStr1 to LclStr3 are tried in order and blank ones are
                                        ' skipped. For example, with LclStr1 and LclStr3 filled
                                        ' and LclStr2 empty, the list has two items and its second
                                        ' entry comes from LclStr3.
                                        For j = 1 To 3
                                            If ThatsNull(.Rows(i).Item("LclStr" & CStr(j))).Length > 0 Then
                                                cboTyokuRoundKind0.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                                cboTyokuRoundKind1.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                            End If
                                        Next
                                    Case 1 '全
                                        ' Each Sml 1 row adds one entry, so the length of the
                                        ' position list equals the number of such rows for the
                                        ' module.
                                        cboTyokuRoundPos0.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                        cboTyokuRoundPos1.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                End Select
                            Case 16
                                Select Case ThatsNullNum(.Rows(i).Item("Sml"), 0)
                                    Case -2 '全部署で使用する項目設定
                                        fraRound0.Text = ThatsNull(.Rows(i).Item("Value"))
                                        fraRound1.Text = ThatsNull(.Rows(i).Item("Value"))
                                    Case -1 '全
                                        lblRoundTotal0.Text = ThatsNull(.Rows(i).Item("Value"))
                                        lblRoundTotal1.Text = ThatsNull(.Rows(i).Item("Value"))
                                        For j = 1 To 3
                                            If ThatsNull(.Rows(i).Item("LclStr" & CStr(j))).Length > 0 Then
                                                cboTotalRoundKind0.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                                cboTotalRoundKind1.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                            End If
                                        Next
                                    Case 1 '全
                                        cboTotalRoundPos0.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                        cboTotalRoundPos1.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                End Select

                            Case 201
                                Select Case ThatsNullNum(.Rows(i).Item("Sml"), 0)
                                    ' Modules 201 and 202 have no -2 case, so their rows never
                                    ' change the frame captions.
                                    Case -1 '全
                                        lblRoundKyotu0.Text = ThatsNull(.Rows(i).Item("Value"))
                                        lblRoundKyotu1.Text = ThatsNull(.Rows(i).Item("Value"))
                                        For j = 1 To 3
                                            If ThatsNull(.Rows(i).Item("LclStr" & CStr(j))).Length > 0 Then
                                                cboKyotuRoundKind0.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                                cboKyotuRoundKind1.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                            End If
                                        Next
                                    Case 1 '全
                                        cboKyotuRoundPos0.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                        cboKyotuRoundPos1.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                End Select
                            Case 202
                                Select Case ThatsNullNum(.Rows(i).Item("Sml"), 0)
                                    Case -1 '全
                                        lblRoundGenba0.Text = ThatsNull(.Rows(i).Item("Value"))
                                        lblRoundGenba1.Text = ThatsNull(.Rows(i).Item("Value"))
                                        For j = 1 To 3
                                            If ThatsNull(.Rows(i).Item("LclStr" & CStr(j))).Length > 0 Then
                                                cboGenbaRoundKind0.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                                cboGenbaRoundKind1.Items.Add(.Rows(i).Item("LclStr" & CStr(j)))
                                            End If
                                        Next
                                    Case 1 '全
                                        cboGenbaRoundPos0.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                        cboGenbaRoundPos1.Items.Add(ThatsNull(.Rows(i).Item("Value")))
                                End Select
                        End Select
                    Next
                End If
            End With
        End Using

        ' Defaults are applied after both queries so that they refer to the final lists. The Count
        ' check skips empty lists, where any index would fail.
        If cboTyokuRoundPos0.Items.Count > 0 Then cboTyokuRoundPos0.SelectedIndex = 0
        If cboTyokuRoundPos1.Items.Count > 0 Then cboTyokuRoundPos1.SelectedIndex = 0
        ' Index 3 selects the fourth position entry, so these lists need at least four Sml 1 rows.
        ' With fewer, the assignment raises an error that jumps to Err_Renamed, leaving this
        ' default and every later one unset.
        If cboTotalRoundPos0.Items.Count > 0 Then cboTotalRoundPos0.SelectedIndex = 3
        If cboTotalRoundPos1.Items.Count > 0 Then cboTotalRoundPos1.SelectedIndex = 3
        If cboKyotuRoundPos0.Items.Count > 0 Then cboKyotuRoundPos0.SelectedIndex = 3
        If cboKyotuRoundPos1.Items.Count > 0 Then cboKyotuRoundPos1.SelectedIndex = 3
        If cboGenbaRoundPos0.Items.Count > 0 Then cboGenbaRoundPos0.SelectedIndex = 3
        If cboGenbaRoundPos1.Items.Count > 0 Then cboGenbaRoundPos1.SelectedIndex = 3

        ' Kind lists default to their first entry, which comes from LclStr1 when that column is
        ' filled.
        If cboTyokuRoundKind0.Items.Count > 0 Then cboTyokuRoundKind0.SelectedIndex = 0
        If cboTyokuRoundKind1.Items.Count > 0 Then cboTyokuRoundKind1.SelectedIndex = 0
        If cboTotalRoundKind0.Items.Count > 0 Then cboTotalRoundKind0.SelectedIndex = 0
        If cboTotalRoundKind1.Items.Count > 0 Then cboTotalRoundKind1.SelectedIndex = 0
        If cboKyotuRoundKind0.Items.Count > 0 Then cboKyotuRoundKind0.SelectedIndex = 0
        If cboKyotuRoundKind1.Items.Count > 0 Then cboKyotuRoundKind1.SelectedIndex = 0
        If cboGenbaRoundKind0.Items.Count > 0 Then cboGenbaRoundKind0.SelectedIndex = 0
        If cboGenbaRoundKind1.Items.Count > 0 Then cboGenbaRoundKind1.SelectedIndex = 0

' A nonzero Err.Number counts as True, so the error is cleared and the method returns normally.
' When no error occurred, execution simply falls through to this point.
Err_Renamed:
        If Err.Number Then Err.Clear()


    End Sub
#End Region

#Region "フォーム表示リサイズ"
    ''' <summary>
    ''' Layout depends entirely on meExpTemp. A template missing from the first Select gets no
    ''' layout of its own, but it still goes through the second Select and the centring.
    ''' </summary>
    Private Sub Resize_Main()
        'Me経費コメント計算(グリッドに表示)のリサイズイベント
        On Error Resume Next

        Select Case meExpTemp
            Case genumExpDisp.eDenki
                Resize_電力()
            Case genumExpDisp.eMinkan
                Resize_民間()
            Case genumExpDisp.eUser1, genumExpDisp.eUser2, genumExpDisp.eUser3, genumExpDisp.eUser4, genumExpDisp.eUser5
                Resize_User()
            Case genumExpDisp.eKokudo
                Resize_国土交通省()
            Case genumExpDisp.eTotikairyo
                Resize_土地改良()
            Case genumExpDisp.eRindou
                Resize_森林整備()
            Case genumExpDisp.eDouro
                Resize_道路公団()
            Case genumExpDisp.eTosi
                Resize_都市基盤整備()
            Case genumExpDisp.eKouwan
                Resize_港湾土木()
            Case genumExpDisp.eKoukyo
                Resize_公共建築()
            Case genumExpDisp.eOkugai
                Resize_屋外整備()
            Case genumExpDisp.eSuidou
                Resize_水道()
            Case genumExpDisp.eSuidouSai
                Resize_水道災害()
            ' eUserPublic reuses the 土地改良 layout, and eUserUnit reuses the same ユニットプライス layout as
            ' eKokudoUnit.
            Case genumExpDisp.eUserPublic
                Resize_土地改良()
            Case genumExpDisp.eKokudoUnit
                Resize_国土交通省ユニットプライス()
            Case genumExpDisp.eUserUnit
                Resize_国土交通省ユニットプライス()
            Case genumExpDisp.eJyosen
                Resize_環境省()
        End Select

        ' The templates in the first case, eDenki among them, skip the grid sizing. All other
        ' templates run ReSize_Main_その他 and then Resize_実行, in that order.
        Select Case meExpTemp
            Case genumExpDisp.eMinkan, genumExpDisp.eKoukyo, genumExpDisp.eUser1, genumExpDisp.eUser2, genumExpDisp.eUser3, genumExpDisp.eUser4, genumExpDisp.eUser5, genumExpDisp.eDenki, genumExpDisp.eSuidouSai, genumExpDisp.eOkugai
                'モードSET(グリッドをOFF)
            Case Else
                'グリッドのリサイズ
                ReSize_Main_その他()
                '経費実行フレームのリサイズ
                Resize_実行()
        End Select

        ' Centring uses the working area of the screen the form is on. For example, a working
        ' width of 1920 starting at 0 and a form width of 500 give Left = 710.
        If mbHideMode = False Then
            Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Left + (System.Windows.Forms.Screen.GetWorkingArea(Me).Width - Me.Width) / 2
            Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Top + (System.Windows.Forms.Screen.GetWorkingArea(Me).Height - Me.Height) / 2
        End If

Err_Renamed:
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Stacks vsTab, the optional chkImageUp and chkTax from the top, and fits the form height to
    ''' end just below chkTax. It then fills the area right of chkImageUp and below vsTab with
    ''' txtToolTip and sets the form width from cmdOK.
    ''' </summary>
    Private Sub ReSize_Main_その他()
        'Me経費コメント計算(グリッドに表示)のリサイズイベント
        On Error Resume Next

        Dim stRct As System.Drawing.Rectangle
        Dim 高っさの合計 As Integer
        Dim i As Integer

        '見出し変更1
        stRct.Y = 3 '開始位置
        stRct.X = 3 '開始位置

        '幅設定
        stRct.Width = vsTab.Width

        '高さ設定
        ' Mono puts the tab page below the tab row (fraMain0.Top) only once the tab control has its handle. The form has
        ' none yet here, so vsTab.CreateControl() would do nothing; asking for the handle makes it.
        vsTab.Handle.ToInt64()
        ' vsTab is made tall enough to show cmd冬季 with a 10-pixel margin plus the tab row. For
        ' example, cmd冬季.Top 200, Height 25 and fraMain0.Top 22 give a height of 257.
        stRct.Height = cmd冬季.Top + cmd冬季.Height + 10 + fraMain0.Top   '１Line 分

        ' When chkHisaiRoumu is enabled and reaches lower than cmd冬季, the height grows to fit
        ' chkHisaiRoumu instead.
        If chkHisaiRoumu.Tag = "1" Then
            If stRct.Height < chkHisaiRoumu.Top + chkHisaiRoumu.Height + 10 + fraMain0.Top Then
                stRct.Height = chkHisaiRoumu.Top + chkHisaiRoumu.Height + 10 + fraMain0.Top
            End If
        End If

        vsTab.SetBounds(stRct.X, stRct.Y, stRct.Width, stRct.Height)

        stRct.Y = vsTab.Top + vsTab.Height + 6

        With chkImageUp
            stRct.X = 6
            ' A chkImageUp without Tag "1" takes no vertical space, so chkTax moves up into its
            ' place.
            If .Tag = "1" Then
                ' BoundsSpecified X Or Y moves the control without touching its size, so the zero
                ' width and height are ignored.
                .SetBounds(stRct.X, stRct.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
                '高さの取得
                stRct.Y = .Top + .Height + 3
            End If
        End With

        stRct.X = 6
        chkTax.SetBounds(stRct.X, stRct.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        ' The form height is set here first so that ClientRectangle, read below, reflects the new
        ' layout when txtToolTip is sized.
        Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 3

        高っさの合計 = 0
        For i = 0 To gridOther.Rows.Count - 1
            If gridOther.Rows(i).Visible = True Then
                高っさの合計 = 高っさの合計 + gridOther.Rows(i).HeightDisplay
            End If
        Next

        ' txtToolTip starts 3 pixels right of chkImageUp's current right edge and 3 pixels below
        ' vsTab.
        stRct.X = chkImageUp.Left + chkImageUp.Width + 3
        stRct.Y = vsTab.Top + vsTab.Height + 3

        stRct.Width = Me.ClientRectangle.Width - stRct.Left - 3
        stRct.Height = Me.ClientRectangle.Height - stRct.Top - 3
        ' The clamps keep SetBounds from receiving a negative size when the client area ends
        ' before the tooltip's origin.
        If stRct.Width < 0 Then stRct.Width = 0
        If stRct.Height < 0 Then stRct.Height = 0

        txtToolTip.SetBounds(stRct.Left, stRct.Top, stRct.Width, stRct.Height)

        'OK、再計算ボタン
        Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 2
        ' The form width ends 12 pixels past the right edge of cmdOK.
        Me.Width = cmdOK.Left + cmdOK.Width + 12

Err_ReSize_Main_その他:
        If Err.Number Then Err.Clear()


    End Sub
    ''' <summary>
    ''' Places the rate frame fraRitu1 at the top left and sizes its grid columns. It then puts the
    ''' rounding frame fraRound1 beneath it and calls ReSize_fra切捨_子 with 1.
    ''' </summary>
    Private Sub Resize_実行()
        Dim stRct As System.Drawing.Rectangle

        On Error Resume Next


        '経費計算
        stRct.X = 10
        stRct.Y = 8
        stRct.Width = 243
        ' The frame fits every grid row, measured by the display height of the first row, plus 23
        ' pixels. For example, 5 rows of 20 pixels give 123.
        stRct.Height = gridRitu1.Rows(0).HeightDisplay * gridRitu1.Rows.Count + 23
        fraRitu1.SetBounds(stRct.X, stRct.Y, stRct.Width, stRct.Height)
        '***グリッドサイズ変更時に購入額のサイズを計算**
        ReSize_grid(fraRitu1, gridRitu1, True)
        '*********************************************
        With gridRitu1
            ' SetGridAllColWidth is called with 0 before Name and Per are set, so those two widths
            ' are applied last. Name fills the client width less 66 pixels, so a 240-pixel client
            ' gives 174.
            SetGridAllColWidth(.Cols, 0)
            .Cols.Item("Name").Width = .ClientSize.Width - 66
            .Cols.Item("Per").Width = 1
        End With

        '切捨単位設定
        stRct.X = fraRitu1.Left
        ' fraRound1 sits 16 pixels below fraRitu1 and borrows fraRound0's height, so fraRound0
        ' needs its final height before this runs.
        stRct.Y = fraRitu1.Top + fraRitu1.Height + 16
        stRct.Width = 243
        stRct.Height = fraRound0.Height
        fraRound1.SetBounds(stRct.X, stRct.Y, stRct.Width, stRct.Height)

        '切捨単位
        ReSize_fra切捨_子(1)

Err_Renamed:
        If Err.Number Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Builds the complete layout for eDenki without ReSize_Main_その他. fra工種区分 and fraRitu1 receive
    ''' identical bounds, vsTab is sized around fraRitu1, and the buttons and check boxes are placed
    ''' relative to vsTab.
    ''' </summary>
    Private Sub Resize_電力()
        Dim stRct As System.Drawing.Rectangle

        On Error Resume Next

        stRct.X = 10
        stRct.Y = 8
        stRct.Height = 160
        stRct.Width = 226
        fra工種区分.SetBounds(stRct.X, stRct.Y, stRct.Width, stRct.Height)
        '***グリッドサイズ変更時に購入額のサイズを計算**
        ReSize_grid(fra工種区分, grid工種区分, True)
        '*********************************************

        stRct.X = 10
        stRct.Y = 8
        stRct.Width = 226
        stRct.Height = 160
        fraRitu1.SetBounds(stRct.X, stRct.Y, stRct.Width, stRct.Height)
        '***グリッドサイズ変更時に購入額のサイズを計算**
        ReSize_grid(fraRitu1, gridRitu1, True)
        '*********************************************
        fraRitu1.Visible = True
        With gridRitu1
            SetGridAllColWidth(.Cols, 0)
            .Cols.Item("Name").Width = .ClientSize.Width - 66
            .Cols.Item("Per").Width = 1
        End With

        stRct.Y = 3
        stRct.X = 3
        ' The width repeats fraRitu1's left margin on its right side and adds 6: Left 10 and Width
        ' 226 give 252.
        stRct.Width = fraRitu1.Left + fraRitu1.Width + fraRitu1.Left + 6
        ' The height is fraRitu1's bottom edge (8 + 160 = 168) plus 12 plus fraMain1.Top.
        stRct.Height = fraRitu1.Top + fraRitu1.Height + 12 + fraMain1.Top
        vsTab.SetBounds(stRct.X, stRct.Y, stRct.Width, stRct.Height)

        '計算ボタンは必ず表示
        cmdOK.Left = vsTab.Left + vsTab.Width + 10
        cmdCancel.Left = cmdOK.Left
        cmdRenewal.Left = cmdOK.Left
        cmdHosei.Left = cmdOK.Left
        cmdHosei.Text = "積上経費"

        stRct.Y = vsTab.Top + vsTab.Height + 6
        stRct.X = 6
        ' chkExpDisp goes 6 pixels under vsTab and chkTax 3 pixels under chkExpDisp. The form
        ' height then ends 3 pixels below chkTax.
        chkExpDisp.SetBounds(stRct.X, stRct.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        stRct.Y = chkExpDisp.Top + chkExpDisp.Height + 3
        stRct.X = 6
        chkTax.SetBounds(stRct.X, stRct.Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 3
        Me.Width = cmdOK.Left + cmdOK.Width + 12

        ' txtToolTip and gridOther have no place in this layout, so they are hidden rather than
        ' sized.
        txtToolTip.Visible = False
        gridOther.Visible = False

Err_Renamed:
        If Err.Number Then Err.Clear()
    End Sub

#End Region

End Class

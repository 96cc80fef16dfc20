' Builds the rate-entry grids on the expense calculation form from ExpOption records chosen by the
' current expense template meExpTemp. DispInit_GridRitu_公共建築 lays out gridRitu0 as two
' side-by-side lists: direct-cost items on the left and deduction items on the right. It then
' colours cells by each row's Result code and hides rows by Kind according to gMoveWay flags.
' DispInit_GridRitu fills gridRitu0 or gridRitu1 with one expense-rate row per record of the
' matching Kind. Each routine resets its grid's rows and columns first, so calling it again
' rebuilds the grid from the database.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class formExpCalc
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Passed to SetGridBackColorOLE to mark editable total cells; all three channel bytes are
    ''' equal, so the colour is the same grey whatever the byte order.
    ''' </summary>
    Private Const mlEditBackColor As Integer = &HE0E0E0

#Region "コントロールイベント"
#Region "共通 表示設定"
    Private Sub DispInit_GridRitu_公共建築()
        ' Any error jumps to LL_EXIT and is cleared there, so a failure leaves the grid partly
        ' built and raises nothing to the caller.
        On Error GoTo LL_EXIT

        Me.fraRitu0.Text = " 直接工事費 の 内訳入力 "

#Region " 直接工事費の内訳行表の表示 "
        '直接工事費の内訳行表の読み込み

        With Me.gridRitu0
            ' Resetting to the header row alone drops every earlier data row, which makes a second
            ' call rebuild the grid rather than append to it.
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols.Count = 10
            .Cols.Fixed = 2
            .ExtendLastCol = True

            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Flat
            .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
            .ScrollBars = System.Windows.Forms.ScrollBars.None

            ' Columns are addressed by these names from here on. Kind, Fix, Mdl and Result columns
            ' have width 0, so they hold data for the code without being shown.
            .Cols(0).Name = "Kind"
            .Item(0, "Kind") = "Kind"
            .Cols("Kind").Width = 0
            .Cols(1).Name = "Fix"
            .Item(0, "Fix") = "見 積 書"
            .Cols("Fix").Width = 0
            .Cols(2).Name = "Mdl1"
            .Item(0, "Mdl1") = "Mdl1"
            .Cols("Mdl1").Width = 0
            .Cols(3).Name = "Result1"
            .Item(0, "Result1") = "Result1"
            .Cols("Result1").Width = 0
            .Cols(4).Name = "Name1"
            .Item(0, "Name1") = "直接工事費 項目"
            .Cols("Name1").Width = 186
            .Cols(5).Name = "Total1"
            .Item(0, "Total1") = "直接工事費 項目"
            .Cols("Total1").Width = 1
            .Cols(6).Name = "Mdl2"
            .Item(0, "Mdl2") = "Mdl2"
            .Cols("Mdl2").Width = 0
            .Cols(7).Name = "Result2"
            .Item(0, "Result2") = "Result2"
            .Cols("Result2").Width = 0
            .Cols(8).Name = "Name2"
            .Item(0, "Name2") = "控 除 項 目"
            .Cols("Name2").Width = 186
            .Cols(9).Name = "Total2"
            .Item(0, "Total2") = "控 除 項 目"
            .Cols("Total2").Width = 1

            Dim lngRow As Integer
            Dim strSQL As String
            Dim dtExp As DataTable
            Dim lngCount As Integer

            lngRow = .Rows.Fixed
            ' The query spans Mdl 150 to 169, but only 150–153 become direct-cost rows and 160–163
            ' deduction entries; other Mdl values in the range are read and skipped. Ordering by
            ' Kind, then Mdl, fixes the row order.
            strSQL = "SELECT * FROM ExpOption " & _
                     "WHERE [Big] = " & CStr(meExpTemp) & " And " & _
                     "[Mdl] BetWeen 150 And 169 ORDER BY [Kind], [Mdl] ;"
            dtExp = gclsDbExp.DataTable(strSQL)
            Using dtExp
                If Not dtExp Is Nothing Then
                    If dtExp.Rows.Count > 0 Then
                        Dim lngMdl As Object
                        Dim lngTowhatTprice As Object
                        For lngCount = 0 To dtExp.Rows.Count - 1
                            lngMdl = dtExp.Rows(lngCount).Item("Mdl")
                            '直工
                            'UPGRADE_WARNING: オブジェクト lngMdl の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            If _
                            Not (lngMdl >= 150) OrElse lngMdl > 153 Then
                            Else
                                ' Each direct-cost record appends its own grid row, so these rows
                                ' follow the query order.
                                .Rows.Count = .Rows.Count + 1
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(.Rows.Count - 1, .Cols("Mdl1").Index) = ThatsNullNum(dtExp.Rows(lngCount).Item("Mdl"), 0)
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(.Rows.Count - 1, .Cols("Name1").Index) = ThatsNull(dtExp.Rows(lngCount).Item("Comment"))
                                .Item(.Rows.Count - 1, .Cols("Total1").Index) = 0
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(.Rows.Count - 1, .Cols("Result1").Index) = ThatsNullNum(dtExp.Rows(lngCount).Item("Result"), 0)
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(.Rows.Count - 1, .Cols("Kind").Index) = ThatsNullNum(dtExp.Rows(lngCount).Item("Kind"), 0)
                                'UPGRADE_WARNING: オブジェクト lngTowhatTprice の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                lngTowhatTprice = .Item(.Rows.Count - 1, .Cols("Kind").Index)

                                ' Kind picks the estimate title shown in the Fix column: 0, 2 and
                                ' 3 map to gsMitTitle1, 3 and 4. Any other Kind leaves Fix empty.
                                Select Case lngTowhatTprice
                                    Case 0
                                        .Item(.Rows.Count - 1, .Cols("Fix").Index) = gsMitTitle1
                                    Case 2
                                        .Item(.Rows.Count - 1, .Cols("Fix").Index) = gsMitTitle3
                                    Case 3
                                        .Item(.Rows.Count - 1, .Cols("Fix").Index) = gsMitTitle4
                                End Select
                            End If


                            '控除
                            'UPGRADE_WARNING: オブジェクト lngMdl の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            If _
                            Not (lngMdl >= 160) OrElse lngMdl > 163 Then
                            Else

                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(lngRow, "Mdl2") = ThatsNullNum(dtExp.Rows(lngCount).Item("Mdl"), 0)
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(lngRow, .Cols("Name2").Index) = ThatsNull(dtExp.Rows(lngCount).Item("Comment"))
                                ' Deduction entries do not add rows; they fill the right-hand
                                ' columns of rows already created. lngRow starts at the first data
                                ' row, so the n-th deduction record lands on row n whatever its
                                ' Kind. For example, records (Kind 0, Mdl 150), (0, 151), (0, 160)
                                ' give rows 1 and 2 for 150 and 151, and 160 goes to row 1 beside
                                ' 150.
                                .Item(lngRow, "Total2") = 0
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(lngRow, "Result2") = ThatsNullNum(dtExp.Rows(lngCount).Item("Result"), 0)

                                lngRow = lngRow + 1
                            End If
                        Next
                    End If
                End If
            End Using

            ' Fixed header cells are centred and the rest right-aligned; the loop below then
            ' left-aligns the text columns and gives the totals a thousands-separated number
            ' format.
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
            SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.RightCenter)

            Dim lngCol As Integer
            For lngCol = 0 To .Cols.Count - 1
                Select Case .Cols(lngCol).Name
                    Case "Fix", "Name1", "Name2"
                        .Cols(lngCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                    Case "Total1", "Total2"
                        .Cols(lngCol).Format = "#,##0"
                End Select
            Next

            ' Paints every data row from Mdl1 through Name1, and then Mdl2 through Name2, in the
            ' header colour, so item names read as labels and only the total cells can stand out.
            SetGridBackColor(Me.gridRitu0, .Rows.Fixed, .Cols("Mdl1").Index, .Rows.Count - 1, .Cols("Name1").Index, .Styles.Fixed.BackColor)
            SetGridBackColor(Me.gridRitu0, .Rows.Fixed, .Cols("Mdl2").Index, .Rows.Count - 1, .Cols("Name2").Index, .Styles.Fixed.BackColor)

#Region "   DispInit_GridRitu_公共建築 : 入力可能類の色設定"
            'リスト
            For lngRow = .Rows.Fixed To .Rows.Count - 1
                Dim lngRes1 As Decimal
                Dim lngRes2 As Decimal
                ' The Result code picks how a total cell is shown. 1 gets the edit colour, 98
                ' blanks the total, and 99 paints name and total in the Level4 colour. Any other
                ' code, including a missing one read as 0, leaves the cell as set above.
                lngRes1 = ThatsNullNum(.Item(lngRow, "Result1"), 0)
                Select Case lngRes1
                    Case 1
                        SetGridBackColorOLE(Me.gridRitu0, lngRow, .Cols("Total1").Index, 0, 0, mlEditBackColor)
                    Case 98
                        '-- 表示なぢ
                        .Item(lngRow, "Total1") = ""
                    Case 99
                        SetGridBackColorOLE(Me.gridRitu0, lngRow, .Cols("Name1").Index, lngRow, .Cols("Total1").Index, Color_Value.工種の背景色.Level4)
                        ' Under Result1 = 99 this colours Total1 on the same row.
                        SetGridBackColor(Me.gridRitu0, lngRow, .Cols("Total1").Index, lngRow, .Cols("Total1").Index, .Styles.Fixed.BackColor)
                End Select
                ' The same Result rules apply to the deduction side, independently of the
                ' direct-cost code on that row.
                lngRes2 = ThatsNullNum(.Item(lngRow, "Result2"), 0)
                Select Case lngRes2
                    Case 1
                        SetGridBackColorOLE(Me.gridRitu0, lngRow, .Cols("Total2").Index, 0, 0, mlEditBackColor)
                    Case 98
                        .Item(lngRow, "Total2") = ""
                    Case 99
                        SetGridBackColorOLE(Me.gridRitu0, lngRow, .Cols("Name2").Index, lngRow, .Cols("Total2").Index, Color_Value.工種の背景色.Level4)
                        SetGridBackColor(Me.gridRitu0, lngRow, .Cols("Total2").Index, lngRow, .Cols("Total2").Index, .Styles.Fixed.BackColor)
                End Select
            Next
#End Region

            '見積書 と 請求書 のグリッドによって、内訳行を範囲指定する必要がある
            For lngRow = .Rows.Fixed To .Rows.Count - 1
                ' The flags at gMoveWay(20) and (21) hide Kind 2 and Kind 3 rows. A hidden row
                ' also hides any deduction entry that was placed on it.
                If (gMoveWay(20) = 0) Then
                    If (.Item(lngRow, "Kind") = 2) Then .Rows(lngRow).Visible = False
                End If
                If (gMoveWay(21) = 0) Then
                    If (.Item(lngRow, "Kind") = 3) Then .Rows(lngRow).Visible = False
                End If
            Next

            ' With Free merging, adjacent cells holding equal text combine. Repeated Fix titles
            ' for one Kind therefore show as a single block, and header pairs with the same
            ' caption join.
            SetGridAllRowHeight(.Rows, 17)
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
            SetGridAllRowAllowMerging(.Rows, True)
            .Cols("Fix").AllowMerging = True
        End With
#End Region

LL_EXIT:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Index 0 selects gridRitu0 and 1 selects gridRitu1 through Choose. Any other value yields no
    ''' grid, so the first member access errors and ErrExit ends the setup. Index also filters the
    ''' records by Kind.
    ''' </summary>
    Private Sub DispInit_GridRitu(ByRef Index As Integer)
        On Error GoTo ErrExit

        Dim lclGrid             As C1.Win.C1FlexGrid.C1FlexGrid

        Dim strSQL              As String
        Dim dtExp               As DataTable
        Dim lngCount            As Integer

        With Me

            '経費率
            lclGrid = Choose(Index + 1, Me.gridRitu0, Me.gridRitu1)

            With lclGrid
                '行列クリア(ヘッダー行を含まない　Cols(Col).Name 利用のため)
                .Rows.Count = 1
                .Rows.Fixed = 1
                .Cols.Count = 3
                .Cols.Fixed = 1
                .ExtendLastCol = True

                .ScrollBars = System.Windows.Forms.ScrollBars.None
                .Cols(0).Name = "Mdl"
                .Item(0, "Mdl") = "Mdl"
                .Cols("Mdl").Width = 0
                .Cols(1).Name = "Name"
                .Item(0, "Name") = "経 費 項 目"
                .Cols("Name").Width = 186
                .Cols(2).Name = "Per"
                .Item(0, "Per") = "経費率(%)"
                ' Per gets width 1 and, as the last column, is stretched by ExtendLastCol to fill
                ' the remaining width.
                .Cols("Per").Width = 1
                ' For the eDenki template only records flagged LclStr1 = '1' are listed; every
                ' other template takes all records with Mdl 50–59 of this Kind.
                Select Case meExpTemp
                    Case genumExpDisp.eDenki
                        strSQL = "SELECT * FROM ExpOption " & _
                                "WHERE [Big] = " & CStr(meExpTemp) & " And " & _
                                "[Mdl] BetWeen 50 And 59 And [Kind] = " & CStr(Index) & " And " & _
                                "[LclStr1] = '1' ORDER BY [Mdl] ;"
                    Case Else
                        strSQL = "SELECT * FROM ExpOption " & _
                                "WHERE [Big] = " & CStr(meExpTemp) & " And " & _
                                "[Mdl] BetWeen 50 And 59 And [Kind] = " & CStr(Index) & " ORDER BY [Mdl] ;"
                End Select
                dtExp = gclsDbExp.DataTable(strSQL)
                Using dtExp
                    If Not dtExp Is Nothing Then
                        If dtExp.Rows.Count > 0 Then
                            For lngCount = 0 To dtExp.Rows.Count - 1
                                .Rows.Count = .Rows.Count + 1
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(.Rows.Count - 1, .Cols("Mdl").Index) = ThatsNullNum(dtExp.Rows(lngCount).Item("Mdl"), 0)
                                'UPGRADE_WARNING: オブジェクト dtExp.Rows().Item() の既定プロパティを解決できませんでした。詳細についてはクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Item(.Rows.Count - 1, "Name") = ThatsNull(dtExp.Rows(lngCount).Item("Comment"))
                                ' Rates start at 0 for each row; no stored rate is read here.
                                .Item(.Rows.Count - 1, .Cols("Per").Index) = 0
                            Next
                        End If
                    End If
                End Using

                SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
                SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.RightCenter)
                .Cols("Name").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                ' Only Name is left-aligned, so names read as text while Mdl and Per stay
                ' right-aligned like numbers.
                SetGridAllRowHeight(.Rows, 20)

            End With

        End With

' Errors reach here silently and are cleared, so an empty or failed query leaves just the header
' row with no message.
ErrExit:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
#End Region
#End Region

End Class

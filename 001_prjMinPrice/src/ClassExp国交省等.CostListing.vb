' Fills the expense-summary rows of the cost statement for four columns (indices 0 to 3), and
' adjusts the direct construction cost of one column for disposal expenses. Set_経費記載 walks the
' list rows from Get_nStartRow to Get_nEndRow and picks an amount by each row's code. It writes
' that amount to the frmHead header grids when mnSumFlg is 0, and to dlgExpRateTemp's GridWord
' cells otherwise. It only reads class-wide arrays (mtExpPrice, mtTargetPrice, mtExpPer, m積上,
' mDisp), which must already hold computed values, and ends by passing the row with code 4000 to
' Write_金額訂正の調整費を書く. Get_処分費_共通仮設費 updates mtTargetPriceGassan and mtTargetPrice for one column,
' using the 共通仮設費 corrections and a capped disposal amount kept in m補正.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class ClassExp国交省等

    '一式毎の経費

    Public Sub Set_経費記載()
        ' Any failing statement is skipped and the pass continues; the error number is cleared
        ' before returning, so the caller is not told of a failure.
        On Error Resume Next
        Dim i As Short

        Dim j As Integer
        Dim k As Integer

        Dim nListRow As Integer '要素
        Dim b As Boolean
        Dim c As Decimal
        Dim t As Integer
        Dim d As Decimal

        Dim intI As Integer

        i = Get_nStartRow()

        ' Both bounds are evaluated once, when the loop starts. In header mode the loop can end
        ' early at the 工事価格 row.
        For j = i To Get_nEndRow()
            ' The row code from Get_ReCode, passed through ThatsNullNum, chooses which amount is
            ' written; codes not listed fall to Case Else and the row is left unchanged.
            Select Case ThatsNullNum(Get_ReCode(j))
                Case 1000 '直接工事費
                    '必要項目ならば記載
                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                ' In header mode, list row j maps to grid row j*2-1 (row 3 goes to
                                ' grid row 5). The amount goes to the eTotal1 column for index k,
                                ' and a note goes to the eOut2 column of _GridHead_2 on the same
                                ' row.
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).直接工事費
                                t = k
                                ' When the shown amount differs from the target amount, the target
                                ' is shown through TenChaun inside full-width parentheses.
                                ' Otherwise the note cell is set to an empty string, so no earlier
                                ' note remains.
                                If (mtExpPrice(k).直接工事費 <> mtTargetPrice(k).直接工事費) Then
                                    frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = "（" & TenChaun(mtTargetPrice(k).直接工事費) & "）"
                                Else
                                    frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, t)) = ""
                                End If

                            ' Any nonzero mnSumFlg writes to dlgExpRateTemp instead, addressed by
                            ' list row j and a key from "Total0" to "Total3"; rate cells use
                            ' "Ritu" plus k.
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).直接工事費
                        End Select
                    Next

                    '以下は経費率に関する部分

                Case 1001
                    '共通仮設費
                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).共通仮設費
                                ' The overall rate is formatted with two decimals and padded on
                                ' the left to six characters before the percent sign, so 5.3
                                ' becomes "  5.30％". Right keeps only the last six characters.
                                frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = Right("      " & VB6.Format(mtExpPer(k).共通仮設費.全体率, "0.00"), 6) & "％"
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).共通仮設費
                                dlgExpRateTemp.GridWord(j, "Ritu" & k) = VB6.Format(mtExpPer(k).共通仮設費.全体率, "0.00")
                        End Select
                    Next k

                Case 1002
                    Select Case mnSumFlg
                        Case 0
                            '当初で、IMAGEUPが表示しないならば、この行はまるごと、非表示
                            Select Case mDisp.ImageUp.Value
                                Case True
                                    b = False
                                Case Else
                                    b = True
                            End Select
                            View_経費項目の非表示((j), b)
                    End Select

                    ' Amounts and rates are written only when ImageUp is on; otherwise these cells
                    ' are not touched in either mode.
                    Select Case mDisp.ImageUp.Value
                        Case True
                            For k = 0 To 3
                                Select Case mnSumFlg
                                    Case 0
                                        frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).ImageUp
                                        ' Uses the same six-character rate format as 共通仮設費,
                                        ' followed by an extra trailing space.
                                        frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = Right("      " & VB6.Format(mtExpPer(k).ImageUp.全体率, "0.00"), 6) & "％ "
                                    Case Else
                                        dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).ImageUp
                                        dlgExpRateTemp.GridWord(j, "Ritu" & k) = VB6.Format(mtExpPer(k).ImageUp.全体率, "0.00")
                                End Select
                            Next k
                        Case Else
                    End Select

                ' Adjustment rows show only the m積上 amount for the matching expense, with no rate
                ' note.
                Case 1003 '増減額（共通仮設費）
                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = m積上(k).共通仮設費
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = m積上(k).共通仮設費
                        End Select
                    Next k

                ' The 共通仮設費 total is the rate-based amount plus the m積上 adjustment plus ImageUp;
                ' for example 1,000,000 + 50,000 + 20,000 = 1,070,000.
                Case 1999 '共通仮設費総額

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).共通仮設費 + m積上(k).共通仮設費 + mtExpPrice(k).ImageUp
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).共通仮設費 + m積上(k).共通仮設費 + mtExpPrice(k).ImageUp
                        End Select
                    Next

                ' Uses the same difference check as code 1000: the target 純工事費 appears in
                ' parentheses only when it differs from the shown amount.
                Case 2000 '純工事費

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                '必要項目ならば記載
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).純工事費

                                t = k
                                If (mtExpPrice(k).純工事費 <> mtTargetPrice(k).純工事費) Then
                                    frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = "（" & TenChaun(mtTargetPrice(k).純工事費) & "）"
                                Else
                                    frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, t)) = ""
                                End If

                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).純工事費
                        End Select
                    Next k

                Case 2001 '現場管理費
                    For k = 0 To 3
                        ' The rate is read once per column and then used by both output modes.
                        c = mtExpPer(k).現場管理費.全体率
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).現場管理費
                                frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = Right("      " & VB6.Format(c, "0.00"), 6) & "％"
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).現場管理費
                                dlgExpRateTemp.GridWord(j, "Ritu" & k) = VB6.Format(c, "0.00")

                        End Select
                    Next k

                Case 2003 '増減額（現場管理費）
                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = m積上(k).現場管理費
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = m積上(k).現場管理費

                        End Select
                    Next k

                Case 2010 '機械経費

                    ' In header mode, rows 2010, 2011 and 2012 are all hidden when 機器間接費 is off in
                    ' mDisp. Their amounts are still written in both modes.
                    If (mnSumFlg = 0) Then
                        b = Not mDisp.機器間接費.Value
                        View_経費項目の非表示((j), b)
                    End If

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).機器間接費

                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).機器間接費
                        End Select
                    Next k

                Case 2011 '技術管理費

                    ' Uses the same visibility rule as code 2010.
                    If (mnSumFlg = 0) Then
                        b = Not mDisp.機器間接費.Value
                        View_経費項目の非表示((j), b)
                    End If

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).技術者間接費

                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).技術者間接費
                        End Select
                    Next k

                Case 2012 '機械保管費

                    ' Uses the same visibility rule as code 2010.
                    If (mnSumFlg = 0) Then
                        b = Not mDisp.機器間接費.Value
                        View_経費項目の非表示((j), b)
                    End If

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).機器管理費

                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).機器管理費
                        End Select
                    Next k

                ' This total adds the m積上 adjustment to the rate-based 現場管理費; no rate note is
                ' written for it.
                Case 2999 '現場管理費

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).現場管理費 + m積上(k).現場管理費
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).現場管理費 + m積上(k).現場管理費
                        End Select
                    Next

                Case 3000 '工事原価

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                '必要項目ならば記載
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).工事原価
                                t = k
                                ' A difference from the target 工事原価 is marked the same way as for
                                ' codes 1000 and 2000.
                                If (mtExpPrice(k).工事原価 <> mtTargetPrice(k).工事原価) Then
                                    frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = "（" & TenChaun(mtTargetPrice(k).工事原価) & "）"
                                Else
                                    frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, t)) = ""
                                End If

                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).工事原価
                        End Select
                    Next k

                Case 3001 '一般管理費

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                '　増減額は現場管理費に関するもの，一般管理費の増減は無し

                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).一般管理費 + d
                                ' The note column shows the overall 一般管理費 rate in the same
                                ' six-character format.
                                frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = Right("      " & VB6.Format(mtExpPer(k).一般管理費.全体率, "0.00"), 6) & "％"
                            Case Else
                                '　増減額は現場管理費に関するもの，一般管理費の増減は無し

                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).一般管理費 + d
                                dlgExpRateTemp.GridWord(j, "Ritu" & k) = VB6.Format(mtExpPer(k).一般管理費.全体率, "0.00")
                        End Select
                    Next k

                Case 3003 '増減額（一般管理費）

                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = m積上(k).一般管理費
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = m積上(k).一般管理費
                        End Select
                    Next k

                Case 3004 '消費税以外の外税
                    Select Case mnSumFlg
                        Case 0
                            ' b starts as True and becomes False if any of the four columns uses
                            ' 消費税前値引き. In header mode the row is therefore hidden only when all
                            ' four are unused.
                            b = True
                            For intI = 0 To 3
                                Select Case mDisp.消費税前値引き(intI).IsUsed
                                    Case True
                                        b = False
                                    Case Else
                                End Select
                            Next

                            View_経費項目の非表示((j), b)

                    End Select

                    ' For a used column, the amount is AllowCur passed through TenChaun. In header
                    ' mode, the note is the item's sStr after eight spaces; dialog mode gets only
                    ' the amount.
                    For k = 0 To 3
                        Select Case mDisp.消費税前値引き(k).IsUsed
                            Case True
                                Select Case mnSumFlg
                                    Case 0
                                        frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = TenChaun(mDisp.消費税前値引き(k).AllowCur)
                                        frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = Space(8) & mDisp.消費税前値引き(k).sStr

                                    Case Else
                                        dlgExpRateTemp.GridWord(j, "Total" & k) = TenChaun(mDisp.消費税前値引き(k).AllowCur)
                                End Select
                            ' Unused columns get 0 and an empty note, which overwrites whatever
                            ' those cells held before.
                            Case Else
                                Select Case mnSumFlg
                                    Case 0
                                        frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = 0
                                        frmHead._GridHead_2(j * 2 - 1, GetColHead2(genumColHead2Index.eOut2, k)) = ""
                                    Case Else
                                        dlgExpRateTemp.GridWord(j, "Total" & k) = 0
                                End Select
                        End Select

                    Next k


                ' The total adds the m積上 adjustment to the rate-based 一般管理費.
                Case 3999 '一般管理費（合計額）
                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).一般管理費 + m積上(k).一般管理費
                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).一般管理費 + m積上(k).一般管理費
                        End Select
                    Next k

                Case 4000 '工事価格

                    ' nListRow keeps this row for the adjustment writer that runs after the loop.
                    ' It stays 0 when no row in the range has code 4000.
                    nListRow = j
                    For k = 0 To 3
                        Select Case mnSumFlg
                            Case 0
                                frmHead._GridHead_1(j * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, k)) = mtExpPrice(k).工事価格

                            Case Else
                                dlgExpRateTemp.GridWord(j, "Total" & k) = mtExpPrice(k).工事価格
                        End Select
                    Next k

                    If (mnSumFlg = 0) Then
                        ' In header mode, gSetPos(1) is set to the row after 工事価格 and the scan
                        ' stops, so later rows are not processed. Dialog mode keeps scanning up to
                        ' Get_nEndRow.
                        gSetPos(1) = j + 1
                        Exit For
                    End If

                Case Else


            End Select
        Next j
        ' For each of the four columns, the Used, 調整方法 and 金額 settings from mn金額訂正の方法 are passed
        ' together with the 工事価格 row. This step therefore depends on the loop above having found
        ' that row.
        For k = 0 To 3

            Write_金額訂正の調整費を書く(nListRow, k, mn金額訂正の方法(k).Used, mn金額訂正の方法(k).調整方法, mn金額訂正の方法(k).金額)
        Next


        ' Clears any error left by statements that were skipped under On Error Resume Next.
        If (Err.Number) Then
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Works on one column, nMit. mtExpPrice, mtTargetPriceGassan and m補正 must already be filled
    ''' for that column, because both direct-cost figures are built from them.
    ''' </summary>
    Private Sub Get_処分費_共通仮設費(ByVal nMit As Integer)
        '18 処分費の計上
        On Error Resume Next
        Dim Sin As Decimal
        Dim i As Integer


        i = nMit


        ' The ten 共通仮設費 correction items, including 共仮内処分費, are added onto the existing combined
        ' direct cost, so each call adds them again.
        mtTargetPriceGassan(nMit).直接工事費 = mtTargetPriceGassan(nMit).直接工事費 + m補正(i).共通仮設費.桁等購入 + m補正(i).共通仮設費.支給品 + m補正(i).共通仮設費.事業損失防止費 + _
                                                          m補正(i).共通仮設費.補正額 + m補正(nMit).処分費.共仮内処分費 + m補正(i).共通仮設費.機器単体費 + m補正(i).共通仮設費.工場製作原価 + _
                                                          m補正(i).共通仮設費.土壌調査等費 + m補正(i).共通仮設費.現場発生材 + m補正(i).共通仮設費.管材費
        ' The per-column target is rebuilt from mtExpPrice instead of being accumulated, using the
        ' same ten items.
        mtTargetPrice(nMit).直接工事費 = mtExpPrice(nMit).直接工事費 + m補正(i).共通仮設費.桁等購入 + m補正(i).共通仮設費.支給品 + m補正(i).共通仮設費.事業損失防止費 + _
                                                  m補正(i).共通仮設費.補正額 + m補正(nMit).処分費.共仮内処分費 + m補正(i).共通仮設費.機器単体費 + m補正(i).共通仮設費.工場製作原価 + _
                                                  m補正(i).共通仮設費.土壌調査等費 + m補正(i).共通仮設費.現場発生材 + m補正(i).共通仮設費.管材費

        ' In eOkugai mode no disposal cost is counted: both disposal parts are removed from both
        ' direct-cost figures, and 処分費額 is set to 0.
        If (geExp = genumExpDisp.eOkugai) Then
            m補正(nMit).処分費.処分費額 = 0
            mtTargetPriceGassan(nMit).直接工事費 = mtTargetPriceGassan(nMit).直接工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費)
            mtTargetPrice(nMit).直接工事費 = mtTargetPrice(nMit).直接工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費)
            ' Here Sin equals 直工内処分費 alone, because 処分費額 was just set to 0.
            Sin = m補正(nMit).処分費.直工内処分費 - m補正(nMit).処分費.処分費額
        Else

            '処分費

            m補正(nMit).処分費.処分費額 = m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費

            ' The base for the limit is the combined direct cost after the additions above, so it
            ' already includes 共仮内処分費.
            m補正(nMit).処分費.対象額 = mtTargetPriceGassan(nMit).直接工事費
            ' Worked case: 直工内 of 2,000,000 and 共仮内 of 500,000, with 対象額 of 50,000,000, give a
            ' limit of 1,500,000. Since 2,500,000 is at least that, 処分費額 becomes 1,500,000. With
            ' 対象額 of 100,000,000 the limit is 3,000,000, so the full 2,500,000 stays. A 処分費額 of
            ' zero or less skips this check.
            If (m補正(nMit).処分費.処分費額 > 0) Then
                '①処分費額が目安額の3％未満の場合は,処分費額で計上。
                '②処分費額が目安額の3％以上の場合は,目安額の3%を処分費額として計上する。
                If (m補正(nMit).処分費.処分費額 >= m補正(nMit).処分費.対象額 * 0.03) Then
                    ' The Decimal literal 0.03D keeps the 3% product in Decimal before
                    ' GW_RoundDown is applied with 0.
                    m補正(nMit).処分費.処分費額 = GW_RoundDown(m補正(nMit).処分費.対象額 * 0.03D, 0)
                Else
                    m補正(nMit).処分費.処分費額 = m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費
                End If
            End If

            ' A further upper limit of 30,000,000 applies, whichever branch set 処分費額.
            If (m補正(nMit).処分費.処分費額 > 30000000) Then
                m補正(nMit).処分費.処分費額 = 30000000
            End If

            ' The raw disposal parts are replaced by the allowed 処分費額 in both figures. In the
            ' example above, both fall by 1,000,000.
            mtTargetPriceGassan(nMit).直接工事費 = mtTargetPriceGassan(nMit).直接工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額
            mtTargetPrice(nMit).直接工事費 = mtTargetPrice(nMit).直接工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額
            ' Sin is the part of the disposal cost removed by the limits: 1,000,000 in that
            ' example, and 0 when no limit applied.
            Sin = (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) - m補正(nMit).処分費.処分費額
        End If

        ' Only in header mode are the removed amount and this column's direct cost saved, through
        ' SaveWorkDbExpHoseiAPrice with gclsDataExp and the fixed arguments 80/5 and 80/0.
        If (mnSumFlg = 0) Then
            SaveWorkDbExpHoseiAPrice(gclsDataExp, 80, 5, nMit, Sin)
            SaveWorkDbExpHoseiAPrice(gclsDataExp, 80, 0, nMit, mtExpPrice(nMit).直接工事費)
        End If

        ' Clears any error left by statements that were skipped, so the caller sees none.
        If (Err.Number) Then
            Err.Clear()
        End If
    End Sub


End Class

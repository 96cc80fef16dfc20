' Turns overhead-cost results that were already computed elsewhere into readable formula text and
' explanation text, for each of four slots, indices 0 to 3. For every slot it reads three parallel
' arrays: the base amounts in mtTargetPrice, the rates and correction factors in mtExpPer, and the
' final amounts in mtExpPrice. Each number is converted with TenChaun and the pieces are
' concatenated into mn式(i). Nothing is recalculated here, so those arrays must be filled before
' the call. The display mode geExp and the Used flags on mnExp's items choose which formula shape
' is written. The mDisp flags decide whether the ImageUp and equipment sections are built at all.
Partial Class ClassExp国交省等

    ''' <summary>
    ''' Writes 計算式 (the formula line) and 説明 (the list of "name = value" pairs) for 共通仮設費, 現場管理費 and
    ''' 一般管理費 in every slot. It also writes ImageUp, 技術者間接費 and 機器管理費 when their display flags are
    ''' on. Percent-type rates are multiplied by 0.01 before display, so a stored 5 appears as 0.05.
    ''' Multiplier-type factors such as 維持補正, 被災地労働, 大都市補正, 市街地特別, 前払金 and 機器管理補正 are shown as
    ''' stored.
    ''' </summary>
    Public Sub Get_経費の式の取得()

        ' Any failing statement is skipped and the next one runs. A failed assignment therefore
        ' leaves that field of mn式(i) holding whatever it held before, and no error reaches the
        ' caller.
        On Error Resume Next

        ' Runs once, before any formula text is built, so whatever it sets in the shared state is
        ' already in place when the loop reads mnExp and writes mn式.
        Call Get_経費の式の説明の取得()

        Dim i As Integer
        ' Four slots are always processed. All of mn式, mtTargetPrice, mtExpPer and mtExpPrice must
        ' accept indices 0 through 3. An out-of-range index fails only the statement that uses it,
        ' because errors are resumed.
        For i = 0 To 3

            '　共通仮設費
            Select Case geExp
                ' The simplest shape: the direct construction cost times the single 工種区分 rate. For
                ' a cost of 1,000,000 and a stored rate of 5, the text reads 1,000,000 × 0.05
                ' followed by the stored result.
                Case genumExpDisp.eOkugai
                    mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                    mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01)

                ' Three percent rates are added inside the brackets, 工種区分, 工事場所区分 and 海上輸送, and
                ' the direct cost multiplies their sum. The explanation lists the same three items
                ' in the same order.
                Case genumExpDisp.eKouwan
                    mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × ( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.海上輸送 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                    mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                    mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & ", "
                    mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.海上輸送.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.海上輸送 * 0.01)

                Case genumExpDisp.eDouro
                    ' The choice depends on the selected value of the 工種区分 item, not on a Used
                    ' flag.
                    Select Case mnExp.共通仮設費.工種区分.Value
                        ' Only for selection value 7 is the sum of the two percent rates
                        ' multiplied by 維持補正. That factor is shown without the 0.01 scaling.
                        Case 7
                            mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × ( ( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i).共通仮設費.維持補正) & " ) ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                            mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                            mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & ", "
                            mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.維持補正.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.維持補正)
                        Case Else
                            mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × ( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                            mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                            mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01)
                    End Select

                ' Every mode not named above falls through to here. Three Used flags select one of
                ' eight possible shapes. When 大都市補正 is unused and 被災地労働 is also unused, 市街地特別 is
                ' never consulted, so its flag has no effect on that path.
                Case Else
                    If mnExp.共通仮設費.大都市補正.Used = False Then
                        If mnExp.共通仮設費.被災地労働.Used = False Then
                            mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × ( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                            mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                            mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01)
                        Else
                            If mnExp.共通仮設費.市街地特別.Used = False Then
                                ' 被災地労働 multiplies the whole bracketed sum, and the curly braces
                                ' mark that outer grouping. With rates 10 and 2 and a factor of
                                ' 1.1, the text reads (0.1 ＋ 0.02) × 1.1.
                                mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × {( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i).共通仮設費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                                mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                                ' A line break is placed after the second pair so that the
                                ' explanation of a longer formula wraps onto two lines.
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & ", " & vbCrLf
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.被災地労働)
                            Else
                                ' 市街地特別 scales only the 工種区分 rate, not the 工事場所区分 rate. The result
                                ' is then multiplied by 被災地労働 as in the shape above.
                                mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × {( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).共通仮設費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i).共通仮設費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                                mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.市街地特別) & ", " & vbCrLf
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.被災地労働)
                            End If
                        End If
                    Else
                        ' Inside this branch 大都市補正 is in use. It always multiplies just the 工種区分
                        ' rate, and the nested flags decide whether 市街地特別 and 被災地労働 are also
                        ' applied.
                        If mnExp.共通仮設費.被災地労働.Used = False Then
                            If mnExp.共通仮設費.市街地特別.Used = False Then
                                ' Example: 工種区分 10, 大都市補正 1.05 and 工事場所区分 3 produce ( 0.1 × 1.05 ＋
                                ' 0.03 ).
                                mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × ( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                                mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01)
                            Else
                                ' When both multipliers apply they are chained on the 工種区分 rate,
                                ' in the order 大都市補正 then 市街地特別. The place rate stays additive.
                                mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × ( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i).共通仮設費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                                mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.市街地特別) & ", " & vbCrLf
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01)
                            End If
                        Else
                            If mnExp.共通仮設費.市街地特別.Used = False Then
                                ' This is the same inner shape as the 大都市補正-only case, wrapped in
                                ' braces and multiplied by 被災地労働.
                                mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × {( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i).共通仮設費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                                mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & ", " & vbCrLf
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.被災地労働)
                            Else
                                ' The fullest 共通仮設費 shape: both multipliers on 工種区分, the place
                                ' rate added, and the sum multiplied by 被災地労働. The explanation
                                ' breaks lines after the third and fifth items.
                                mn式(i).共通仮設費.計算式 = TenChaun(mtTargetPrice(i).直接工事費) & " × {( " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i).共通仮設費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i).共通仮設費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).共通仮設費)
                                mn式(i).共通仮設費.説明 = mnExp.共通仮設費.工種区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工種区分 * 0.01) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.大都市補正) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.市街地特別) & ", " & vbCrLf
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.工事場所区分 * 0.01) & ", "
                                mn式(i).共通仮設費.説明 = mn式(i).共通仮設費.説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).共通仮設費.被災地労働)
                            End If
                        End If
                    End If

            End Select

            'ImageUp 一般建設業
            If mDisp.ImageUp.Value Then
                ' Uses its own base amount, mtTargetPrice(i).ImageUp, not the direct cost. It
                ' shows the sum of two percent rates. When the flag is off, mn式(i).ImageUp is not
                ' touched and keeps any earlier text.
                mn式(i).ImageUp.計算式 = TenChaun(mtTargetPrice(i).ImageUp) & " × ( " & TenChaun(mtExpPer(i).ImageUp.基本率 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).ImageUp.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).ImageUp)
                mn式(i).ImageUp.説明 = mnExp.ImageUp.基本率.Name & " = " & TenChaun(mtExpPer(i).ImageUp.基本率 * 0.01) & ", "
                mn式(i).ImageUp.説明 = mn式(i).ImageUp.説明 & mnExp.ImageUp.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).ImageUp.工事場所区分 * 0.01)
            End If

            '　現場管理費
            Select Case geExp
                Case genumExpDisp.eOkugai
                    ' 現場管理費 is based on 純工事費 rather than 直接工事費. In this mode only the 工種区分 rate
                    ' appears.
                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01)

                ' In this mode 被災地労働 is always written into both the formula and the explanation,
                ' whatever its Used flag says.
                Case genumExpDisp.eJyosen
                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × {( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i).現場管理費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", " & vbCrLf
                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).現場管理費.被災地労働)

                Case Else
                    ' In every non-special mode 時期補正 is always included as an added percent rate.
                    ' The 砂防補正 flag decides whether a fourth additive rate joins the sum.
                    If mnExp.現場管理費.砂防補正.Used = False Then
                        If mnExp.現場管理費.被災地労働.Used = False Then
                            mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × ( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                            mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                            mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", "
                            mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01)
                        Else
                            ' Example: rates 30, 5 and 1 with 被災地労働 1.2 produce {( 0.3 ＋ 0.05 ＋
                            ' 0.01 ) × 1.2}.
                            mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × {( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i).現場管理費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                            mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                            mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", "
                            mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", " & vbCrLf
                            mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).現場管理費.被災地労働)
                        End If
                    Else
                        ' The nesting order differs from 共通仮設費: 砂防補正 is tested first, and 大都市補正
                        ' only inside it. When 砂防補正 is unused, neither 大都市補正 nor 市街地特別 affects the
                        ' text.
                        If mnExp.現場管理費.大都市補正.Used = False Then
                            If mnExp.現場管理費.被災地労働.Used = False Then
                                ' 砂防補正 is a percent rate, scaled by 0.01 like the other additive
                                ' terms, and it is added after 時期補正.
                                mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × ( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                                mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                                mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", "
                                mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", " & vbCrLf
                                mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.砂防補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01)
                            Else
                                If mnExp.現場管理費.市街地特別.Used = False Then
                                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × {( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i).現場管理費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.砂防補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).現場管理費.被災地労働)
                                Else
                                    ' 市街地特別 multiplies only the 工種区分 rate. The place, period and
                                    ' 砂防 rates are added unscaled by it, and the total is
                                    ' multiplied by 被災地労働.
                                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × {( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).現場管理費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i).現場管理費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i).現場管理費.市街地特別) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.砂防補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).現場管理費.被災地労働)
                                End If
                            End If
                        Else
                            If mnExp.現場管理費.被災地労働.Used = False Then
                                If mnExp.現場管理費.市街地特別.Used = False Then
                                    ' 大都市補正 multiplies just the 工種区分 rate. Example: 30 × 0.01 ×
                                    ' 1.1 gives 0.33, plus the three other rates.
                                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × ( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.砂防補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01)
                                Else
                                    ' The chained order matches the 共通仮設費 section: 工種区分 × 大都市補正 ×
                                    ' 市街地特別, then the additive rates.
                                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × ( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i).現場管理費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i).現場管理費.市街地特別) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.砂防補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01)
                                End If
                            Else
                                If mnExp.現場管理費.市街地特別.Used = False Then
                                    ' This adds the outer 被災地労働 multiplier to the 大都市補正 shape,
                                    ' with braces around the product.
                                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × {( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i).現場管理費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.砂防補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).現場管理費.被災地労働)
                                Else
                                    ' The fullest 現場管理費 shape uses all seven inputs. Its
                                    ' explanation spans three lines, with breaks after the third
                                    ' and fifth pairs.
                                    mn式(i).現場管理費.計算式 = TenChaun(mtTargetPrice(i).純工事費) & " × {( " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i).現場管理費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i).現場管理費.被災地労働) & "} ＝ " & TenChaun(mtExpPrice(i).現場管理費)
                                    mn式(i).現場管理費.説明 = mnExp.現場管理費.工種区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工種区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.大都市補正) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i).現場管理費.市街地特別) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i).現場管理費.工事場所区分 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.時期補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.時期補正 * 0.01) & ", " & vbCrLf
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.砂防補正.Name & " = " & TenChaun(mtExpPer(i).現場管理費.砂防補正 * 0.01) & ", "
                                    mn式(i).現場管理費.説明 = mn式(i).現場管理費.説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i).現場管理費.被災地労働)
                                End If
                            End If
                        End If
                    End If
            End Select

            '　一般管理費
            Select Case geExp
                Case genumExpDisp.eOkugai
                    ' 一般管理費 is based on 工事原価. In this mode only the base rate appears.
                    mn式(i).一般管理費.計算式 = TenChaun(mtTargetPrice(i).工事原価) & " × " & TenChaun(mtExpPer(i).一般管理費.基本率 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i).一般管理費)
                    mn式(i).一般管理費.説明 = mnExp.一般管理費.基本率.Name & " = " & TenChaun(mtExpPer(i).一般管理費.基本率 * 0.01)
                Case Else
                    ' The base rate is scaled by the 前払金 multiplier, and the 契約保証 percent is then
                    ' added. Example: base 20, 前払金 1.02 and 契約保証 0.04 produce ( 0.2 × 1.02 ＋
                    ' 0.0004 ).
                    mn式(i).一般管理費.計算式 = TenChaun(mtTargetPrice(i).工事原価) & " × ( " & TenChaun(mtExpPer(i).一般管理費.基本率 * 0.01) & " × " & TenChaun(mtExpPer(i).一般管理費.前払金) & " ＋ " & TenChaun(mtExpPer(i).一般管理費.契約保証 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i).一般管理費)
                    mn式(i).一般管理費.説明 = mnExp.一般管理費.基本率.Name & " = " & TenChaun(mtExpPer(i).一般管理費.基本率 * 0.01) & ", "
                    mn式(i).一般管理費.説明 = mn式(i).一般管理費.説明 & mnExp.一般管理費.前払金.Name & " = " & TenChaun(mtExpPer(i).一般管理費.前払金) & ", "
                    mn式(i).一般管理費.説明 = mn式(i).一般管理費.説明 & mnExp.一般管理費.契約保証.Name & " = " & TenChaun(mtExpPer(i).一般管理費.契約保証 * 0.01)
            End Select

            '機器間接費
            If mDisp.機器間接費.Value Then
                ' The technician formula is built step by step as two bracketed sums of quantity ×
                ' price. The first comes from mclsGijyutusya and the second from mclsGijyutusyaSI,
                ' and each sum carries its own rate.
                With mn式(i)
                    .技術者間接費.計算式 = "( "

                    ' The record cursor is shared state that the loop below leaves at EOF.
                    ' Resetting it with MoveFirst for every slot i is what lets slots 1 to 3 list
                    ' the rows again.
                    mclsGijyutusya.MoveFirst()
                    ' The first row is written unconditionally, even when both values are zero, so
                    ' the bracket never begins with ＋.
                    .技術者間接費.計算式 = .技術者間接費.計算式 & TenChaun(mclsGijyutusya.Quant(i)) & " × " & TenChaun(mclsGijyutusya.Price(i))
                    mclsGijyutusya.MoveNext()
                    Do Until mclsGijyutusya.EOF
                        ' A later row is listed when either value is nonzero. Quantity 0 with
                        ' price 5,000 still appears as 0 × 5,000, and only rows where both are
                        ' zero are dropped.
                        If mclsGijyutusya.Price(i) <> 0 OrElse mclsGijyutusya.Quant(i) <> 0 Then
                            .技術者間接費.計算式 = .技術者間接費.計算式 & " ＋ " & TenChaun(mclsGijyutusya.Quant(i)) & " × " & TenChaun(mclsGijyutusya.Price(i))
                        End If
                        mclsGijyutusya.MoveNext()
                    Loop
                    ' The first bracketed sum is multiplied by the 技術者間接費 percent rate, for
                    ' example ( 2 × 40,000 ＋ 1 × 30,000 ) × 0.1.
                    .技術者間接費.計算式 = .技術者間接費.計算式 & " ) × " & TenChaun(mtExpPer(i).機器間接費.技術者間接費 * 0.01)

                    .技術者間接費.計算式 = .技術者間接費.計算式 & " ＋ ( "
                    ' The second record set is walked the same way, with the same first-row and
                    ' zero-skip rules.
                    mclsGijyutusyaSI.MoveFirst()
                    .技術者間接費.計算式 = .技術者間接費.計算式 & TenChaun(mclsGijyutusyaSI.Quant(i)) & " × " & TenChaun(mclsGijyutusyaSI.Price(i))
                    mclsGijyutusyaSI.MoveNext()
                    Do Until mclsGijyutusyaSI.EOF
                        If mclsGijyutusyaSI.Price(i) <> 0 OrElse mclsGijyutusyaSI.Quant(i) <> 0 Then
                            .技術者間接費.計算式 = .技術者間接費.計算式 & " ＋ " & TenChaun(mclsGijyutusyaSI.Quant(i)) & " × " & TenChaun(mclsGijyutusyaSI.Price(i))
                        End If
                        mclsGijyutusyaSI.MoveNext()
                    Loop
                    ' The SI group uses its own rate, 技術者間接費SI, so the two groups can carry
                    ' different percentages.
                    .技術者間接費.計算式 = .技術者間接費.計算式 & " ) × " & TenChaun(mtExpPer(i).機器間接費.技術者間接費SI * 0.01)

                    ' Only one total is appended, after both groups: the stored 技術者間接費 amount for
                    ' this slot.
                    .技術者間接費.計算式 = .技術者間接費.計算式 & " ＝ " & TenChaun(mtExpPrice(i).技術者間接費)

                    ' Both rates are listed under the single 技術者間接費 name, with the SI rate in
                    ' parentheses. The appended note tells the reader that the parenthesised
                    ' figures are the system integrator data.
                    .技術者間接費.説明 = mnExp.機器間接費.技術者間接費.Name & " = " & TenChaun(mtExpPer(i).機器間接費.技術者間接費 * 0.01) & " ( " & TenChaun(mtExpPer(i).機器間接費.技術者間接費SI * 0.01) & " ), " & vbCrLf
                    .技術者間接費.説明 = .技術者間接費.説明 & "( 括弧内はシステム・インテグレータのデータ )"
                End With

                With mn式(i)
                    ' The equipment unit cost is multiplied by the base percent rate, and then by
                    ' the 機器管理補正 factor, which is not scaled by 0.01.
                    .機器管理費.計算式 = TenChaun(mtTargetPrice(i).機器単体費) & " × ( " & TenChaun(mtExpPer(i).機器間接費.機器管理費基本 * 0.01) & " × " & TenChaun(mtExpPer(i).機器間接費.機器管理補正) & " ) ＝ " & TenChaun(mtExpPrice(i).機器管理費)
                    .機器管理費.説明 = mnExp.機器間接費.機器管理費.Name & " = " & TenChaun(mtExpPer(i).機器間接費.機器管理費基本 * 0.01) & ", "
                    .機器管理費.説明 = .機器管理費.説明 & mnExp.機器間接費.機器管理補正.Name & " = " & TenChaun(mtExpPer(i).機器間接費.機器管理補正)
                End With
            End If
        Next i
        ' After the loop, any error left over from the resumed statements is cleared, so the
        ' caller finds Err empty whichever statements failed.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub


End Class

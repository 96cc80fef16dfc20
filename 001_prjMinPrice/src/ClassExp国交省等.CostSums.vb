' Computes, for each estimate index nMit, a chain of overhead amounts and subtotals: the ImageUp
' fee, the net construction cost, the site management cost, the equipment indirect cost and the
' construction cost total. Every routine reads and writes shared per-index arrays. mtExpPrice
' holds individual amounts, m合算 holds combined amounts used when its 合算 flag is True, mtExpPer
' holds rates, and mtTargetPrice and mtTargetPriceGassan hold bases, with m補正 and m積上 supplying
' corrections and stacked amounts. Rates come from the 経費範囲 tables (Field1 to Field6) under the
' standard in geExp and the mode in mtExpCalcMode. Each step reads earlier results, so ImageUp
' must run before 純工事費, 純工事費 before 現場管理費, and 工事原価 last.
Option Strict Off
Option Explicit On

Imports System.math
Partial Friend Class ClassExp国交省等
	
	'
	'
	
	Private Sub Sum_Exp_ImageUp(ByVal nMit As Integer)
		
		' Builds a base from direct cost plus the correction items and picks a rate when the mode
		' is eCalc. It then turns base and rate into a fee truncated to thousands, or, in
		' fixed-price mode, works the rate back from the entered fee. KanriHi_S holds the amount
		' the rate bands are compared against.
		Dim KanriHi_S As Decimal
		
		' With Resume Next a failing statement is skipped and the rest still runs, so later fields
		' can keep earlier values instead of the calculation stopping.
		On Error Resume Next
		
		' When the item is off nothing is touched, so the ImageUp fields of mtExpPrice and m合算
		' keep whatever they held before.
		If mDisp.ImageUp.Value = False Then Exit Sub
		
        '純工事費の取得
        Select Case m合算(nMit).合算
            ' With combining on, the rate base starts from the combined direct cost, so the rate
            ' band reflects the combined total even though the fee below is taken on the
            ' individual base.
            Case True
                mtTargetPriceGassan(nMit).ImageUp = m合算(nMit).直接工事費
            Case Else
                mtTargetPriceGassan(nMit).ImageUp = mtExpPrice(nMit).直接工事費
        End Select
        ' Each correction item is added in turn and the in-direct-cost disposal amount is taken
        ' off. The same sum is rebuilt below for mtTargetPrice and m合算 outside the eKouwan branch,
        ' so a new item has to be added in all three places.
        With m補正(nMit)
            '桁等購入品 2004/10/8
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.桁等購入
            '支給品
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.支給品
            '機器単体
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.機器単体費
            '工場製作
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.工場製作原価
            '土壌調査
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.土壌調査等費
            '現場発生
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.現場発生材
            '管材費
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.管材費
            '注)掛け算の時に小数点これよりも下桁が出た場合小数で扱われ、
            '  端数計算が行なわれなくなるため補正額の場合もここは切り捨てにしておかないとだめ
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + .共通仮設費.補正額
            '処分費直0160内外の直工内を減じる
            mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp - m補正(nMit).処分費.直工内処分費
        End With

        ' Only eCalc derives a rate here; any other non-fixed mode keeps the 基本率 already stored in
        ' mtExpPer.
        If mDisp.ImageUp.Value = True And mtExpCalcMode(nMit).ImageUp <> genumExpCalcMode.eFixedPrice Then
            Select Case mtExpCalcMode(nMit).ImageUp
                Case genumExpCalcMode.eCalc
                    Select Case geExp
                        ' User standards take the flat Field4 rate whatever the amount. The jump
                        ' to NEXT_CALC lands just after the If block, so it has the same effect as
                        ' falling through.
                        Case genumExpDisp.eUser1, genumExpDisp.eUser2, genumExpDisp.eUser3, genumExpDisp.eUser4, genumExpDisp.eUser5
                            mtExpPer(nMit).ImageUp.基本率 = 経費範囲.ImageUp.Field4
                            GoTo NEXT_CALC
                        Case genumExpDisp.eKouwan
                            ' For eKouwan the band test also counts 事業損失防止費, which is not part of
                            ' the base built above.
                            KanriHi_S = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.事業損失防止費
                            ' Bands: up to Field5 the flat Field1 rate, up to Field6 a curve,
                            ' above Field6 the flat Field4 rate.
                            Select Case KanriHi_S
                                Case Is <= 経費範囲.ImageUp.Field5
                                    mtExpPer(nMit).ImageUp.基本率 = 経費範囲.ImageUp.Field1
                                Case Is <= 経費範囲.ImageUp.Field6
                                    ' ^ binds tighter than *, so this is KanriHi_S to the power
                                    ' Field3, times Field2, rounded to two places; e.g. with
                                    ' KanriHi_S 10,000, Field3 0.5 and Field2 0.1 the rate is 100
                                    ' × 0.1 = 10.00.
                                    mtExpPer(nMit).ImageUp.基本率 = Round((KanriHi_S ^ 経費範囲.ImageUp.Field3 * 経費範囲.ImageUp.Field2), 2)
                                Case Else
                                    mtExpPer(nMit).ImageUp.基本率 = 経費範囲.ImageUp.Field4
                            End Select
                        Case Else
                            ' Other standards have no lower flat band: a base of zero or less
                            ' gives a zero rate, and anything up to Field6 goes to the curve.
                            KanriHi_S = mtTargetPriceGassan(nMit).ImageUp
                            Select Case KanriHi_S
                                Case Is <= 0
                                    mtExpPer(nMit).ImageUp.基本率 = 0
                                Case Is <= 経費範囲.ImageUp.Field6
                                    mtExpPer(nMit).ImageUp.基本率 = Round((KanriHi_S ^ 経費範囲.ImageUp.Field3 * 経費範囲.ImageUp.Field2), 2)
                                Case Else
                                    mtExpPer(nMit).ImageUp.基本率 = 経費範囲.ImageUp.Field4
                            End Select
                    End Select
            End Select
        End If

NEXT_CALC: 
        
		'工種区分が求まる
		Select Case mtExpCalcMode(nMit).ImageUp
			' In fixed-price mode the fee in mtExpPrice is taken as given and the rate is worked
			' back from it.
			Case genumExpCalcMode.eFixedPrice 
				'費額固定
				'対象金額は計算によって求まった値
				mtTargetPrice(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp
				
				'費率が求まる
				If mnExp.ImageUp.基本率.Value = 1 And mtTargetPrice(nMit).ImageUp > 0 Then
					mtExpPer(nMit).ImageUp.全体率 = MdlProc.RoundUp(mtExpPrice(nMit).ImageUp / mtTargetPrice(nMit).ImageUp * 100, 2)
				Else
					mtExpPer(nMit).ImageUp.全体率 = 0
				End If
				' 基本率 mirrors 全体率 and the location component is zeroed, so the parts still add up
				' to the total rate.
				mtExpPer(nMit).ImageUp.基本率 = mtExpPer(nMit).ImageUp.全体率
				mtExpPer(nMit).ImageUp.工事場所区分 = 0
			Case Else
				'費率固定又は計算
				Select Case mnExp.ImageUp.基本率.Value
                    ' A 基本率 value of zero on mnExp means no fee: the Case Else below zeroes both
                    ' amounts.
                    Case Is <> 0
						'費率固定又は計算      → 費額計算
						mtExpPer(nMit).ImageUp.全体率 = mtExpPer(nMit).ImageUp.基本率 + mtExpPer(nMit).ImageUp.工事場所区分
						'工種と工事場所区分が得られる
						Select Case geExp
							' eKouwan takes the fee on direct cost minus in-direct-cost disposal
							' only, without the correction items or 事業損失防止費 used for its rate
							' band.
							Case genumExpDisp.eKouwan 
								mtTargetPrice(nMit).ImageUp = mtExpPrice(nMit).直接工事費 - m補正(nMit).処分費.直工内処分費
								m合算(nMit).ImageUp = m合算(nMit).直接工事費 - m補正(nMit).処分費.直工内処分費
							Case Else
								' The individual base is rebuilt from mtExpPrice's direct cost
								' rather than copied from mtTargetPriceGassan, which may hold the
								' combined figure.
								mtTargetPrice(nMit).ImageUp = mtExpPrice(nMit).直接工事費
								'桁等購入品 2004/10/8
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.桁等購入
								'支給品
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.支給品
								'機器単体
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.機器単体費
								'工場製作
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.工場製作原価
								'土壌調査
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.土壌調査等費
								'現場発生
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.現場発生材
								'管材費
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.管材費
								'注)掛け算の時に小数点これよりも下桁が出た場合小数で扱われ、
								'  端数計算が行なわれなくなるため補正額の場合もここは切り捨てにしておかないとだめ
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.補正額
								'処分費直0160内外の直工内を減じる
								mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp - m補正(nMit).処分費.直工内処分費
								
								'2003/8/1 上限設定
								m合算(nMit).ImageUp = m合算(nMit).直接工事費
								'桁等購入品 2004/10/8
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.桁等購入
								'支給品
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.支給品
								'機器単体
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.機器単体費
								'工場製作
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.工場製作原価
								'土壌調査
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.土壌調査等費
								'現場発生
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.現場発生材
								'管材費
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.管材費
								'注)掛け算の時に小数点これよりも下桁が出た場合小数で扱われ、
								'  端数計算が行なわれなくなるため補正額の場合もここは切り捨てにしておかないとだめ
								m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.補正額
								'処分費直0160内外の直工内を減じる
								m合算(nMit).ImageUp = m合算(nMit).ImageUp - m補正(nMit).処分費.直工内処分費
						End Select
						'
						'経費範囲制限
						Select Case geExp
							' For these standards both bases are capped at Field6, the same limit
							' above which the rate bands switch to the flat Field4 rate.
							Case genumExpDisp.eKokudo , genumExpDisp.eTosi , genumExpDisp.eTotikairyo , genumExpDisp.eRindou , genumExpDisp.eSuidou
								'経費範囲定数考慮（上限）
								If mtTargetPrice(nMit).ImageUp > 経費範囲.ImageUp.Field6 Then
									mtTargetPrice(nMit).ImageUp = 経費範囲.ImageUp.Field6
								End If
								If m合算(nMit).ImageUp > 経費範囲.ImageUp.Field6 Then
									m合算(nMit).ImageUp = 経費範囲.ImageUp.Field6
								End If
						End Select
						
						'経費を求まる
						If mtTargetPrice(nMit).ImageUp > 0 Then
							' The combined fee is computed only when the individual base is
							' positive; a positive combined base next to a non-positive individual
							' base still gives a combined fee of zero.
							Select Case m合算(nMit).合算
								Case True
									mtExpPrice(nMit).ImageUp = MdlProc.RoundDown(mtTargetPrice(nMit).ImageUp * (mtExpPer(nMit).ImageUp.全体率 / 100), - 3)
									m合算(nMit).ImageUp = MdlProc.RoundDown(m合算(nMit).ImageUp * (mtExpPer(nMit).ImageUp.全体率 / 100), - 3)
								Case Else
									mtExpPrice(nMit).ImageUp = MdlProc.RoundDown(mtTargetPrice(nMit).ImageUp * (mtExpPer(nMit).ImageUp.全体率 / 100), - 3)
							End Select
						Else
							Select Case m合算(nMit).合算
								Case True
									mtExpPrice(nMit).ImageUp = 0
									m合算(nMit).ImageUp = 0
								Case Else
									mtExpPrice(nMit).ImageUp = 0
							End Select
						End If
					Case Else
						Select Case m合算(nMit).合算
							Case True
								mtExpPrice(nMit).ImageUp = 0
								m合算(nMit).ImageUp = 0
							Case Else
								mtExpPrice(nMit).ImageUp = 0
						End Select
				End Select
		End Select
		' Clearing Err means the caller sees no error from this routine even when a step was
		' skipped.
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' The sum runs once on mtExpPrice's fields and, with combining on, once more on m合算's own
	''' fields. It includes the ImageUp fee, so Sum_Exp_ImageUp must already have run; both totals
	''' add the same m積上 common temporary cost.
	''' </summary>
	Private Sub Sum_Exp_純工事費(ByVal nMit As Integer)
		
		On Error Resume Next
		
		'小計の工事原価を求める
		Select Case m合算(nMit).合算
			Case True
				mtExpPrice(nMit).純工事費 = _
                    mtExpPrice(nMit).直接工事費 + _
                    mtExpPrice(nMit).共通仮設費 + _
                    m積上(nMit).共通仮設費 + mtExpPrice(nMit).ImageUp
				
				m合算(nMit).純工事費 = _
                    m合算(nMit).直接工事費 + _
                    m合算(nMit).共通仮設費 + _
                    m積上(nMit).共通仮設費 + m合算(nMit).ImageUp
			Case Else
				mtExpPrice(nMit).純工事費 = _
                    mtExpPrice(nMit).直接工事費 + _
                    mtExpPrice(nMit).共通仮設費 + _
                    m積上(nMit).共通仮設費 + mtExpPrice(nMit).ImageUp
		End Select
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Sets the rate base and calls Get_処分費_現場管理費, then derives the category rate from bands in
	''' eCalc mode. It then composes the total rate from the correction factors and either works the
	''' rate back from a fixed fee or applies it using the per-index rounding in mDisp.
	''' </summary>
	Private Sub Sum_Exp_現場管理費(ByVal nMit As Integer)
		
		Dim KanriHi_S As Decimal
		
		On Error Resume Next
		
        Select Case m合算(nMit).合算
            Case True
                ' The band lookup uses the combined net cost when combining is on. The individual
                ' fee below uses mtTargetPrice.純工事費, which this method reads but does not assign.
                mtTargetPriceGassan(nMit).純工事費 = m合算(nMit).純工事費
            Case Else
                mtTargetPriceGassan(nMit).純工事費 = mtExpPrice(nMit).純工事費
        End Select

        ' Called after the rate base is set and before any rate is read.
        Get_処分費_現場管理費(nMit)

        If mtExpCalcMode(nMit).現場管理費 = genumExpCalcMode.eCalc Then
            Select Case geExp
                ' eDouro has no upper band: everything above Field5 goes to the curve, with no
                ' flat Field4 cap.
                Case genumExpDisp.eDouro
                    Select Case mtTargetPriceGassan(nMit).純工事費
                        Case Is <= 経費範囲.現場管理費.Field5
                            mtExpPer(nMit).現場管理費.工種区分 = 経費範囲.現場管理費.Field1
                        Case Else
                            mtExpPer(nMit).現場管理費.工種区分 = Round((mtTargetPriceGassan(nMit).純工事費 ^ 経費範囲.現場管理費.Field3 * 経費範囲.現場管理費.Field2), 2)
                    End Select
                Case genumExpDisp.eOkugai
                    KanriHi_S = mtTargetPriceGassan(nMit).純工事費
                    Select Case KanriHi_S
                        Case Is <= 経費範囲.現場管理費.Field5
                            mtExpPer(nMit).現場管理費.工種区分 = 経費範囲.現場管理費.Field1
                        Case Is <= 経費範囲.現場管理費.Field6
                            ' eOkugai feeds the curve the net cost in thousands (× 0.001); e.g. a
                            ' net cost of 50,000,000 enters the power as 50,000.
                            mtExpPer(nMit).現場管理費.工種区分 = Round(((mtTargetPriceGassan(nMit).純工事費 * 0.001#) ^ 経費範囲.現場管理費.Field3 * 経費範囲.現場管理費.Field2), 2)
                        Case Else
                            mtExpPer(nMit).現場管理費.工種区分 = 経費範囲.現場管理費.Field4
                    End Select
                Case Else
                    KanriHi_S = mtTargetPriceGassan(nMit).純工事費
                    Select Case KanriHi_S
                        Case Is <= 経費範囲.現場管理費.Field5
                            mtExpPer(nMit).現場管理費.工種区分 = 経費範囲.現場管理費.Field1
                        ' Same bands as eOkugai, but the curve takes the net cost unscaled.
                        Case Is <= 経費範囲.現場管理費.Field6
                            mtExpPer(nMit).現場管理費.工種区分 = Round(((mtTargetPriceGassan(nMit).純工事費) ^ 経費範囲.現場管理費.Field3 * 経費範囲.現場管理費.Field2), 2)
                        Case Else
                            mtExpPer(nMit).現場管理費.工種区分 = 経費範囲.現場管理費.Field4
                    End Select
            End Select
        End If


        Select Case geExp
            Case genumExpDisp.eKokudo
                ' A zero in a multiplicative factor is replaced by 1 so that it leaves the product
                ' unchanged.
                If mtExpPer(nMit).現場管理費.大都市補正 = 0 Then mtExpPer(nMit).現場管理費.大都市補正 = 1
                If mtExpPer(nMit).現場管理費.被災地労働 = 0 Then mtExpPer(nMit).現場管理費.被災地労働 = 1
                If mtExpPer(nMit).現場管理費.市街地特別 = 0 Then mtExpPer(nMit).現場管理費.市街地特別 = 1
                ' When 大都市補正 or 市街地特別 is in effect, the additive 工事場所区分 is dropped, so the
                ' multiplicative and additive location adjustments are never both applied.
                If mtExpPer(nMit).現場管理費.大都市補正 <> 1 OrElse mtExpPer(nMit).現場管理費.市街地特別 <> 1 Then mtExpPer(nMit).現場管理費.工事場所区分 = 0
                ' Total = Round((Round(工種区分 × 大都市補正 × 市街地特別, 2) + 工事場所区分 + 時期補正 + 砂防補正) × 被災地労働,
                ' 2); e.g. 30 × 1.1 × 1 = 33.00, plus three zeros, times 1, gives 33.00.
                mtExpPer(nMit).現場管理費.全体率 = _
                    Round(((Round((mtExpPer(nMit).現場管理費.工種区分 * mtExpPer(nMit).現場管理費.大都市補正 * mtExpPer(nMit).現場管理費.市街地特別), 2) + _
                      mtExpPer(nMit).現場管理費.工事場所区分 + _
                      mtExpPer(nMit).現場管理費.時期補正 + _
                      mtExpPer(nMit).現場管理費.砂防補正) * _
                      mtExpPer(nMit).現場管理費.被災地労働), 2)
            Case genumExpDisp.eRindou
                If mtExpPer(nMit).現場管理費.被災地労働 = 0 Then mtExpPer(nMit).現場管理費.被災地労働 = 1
                If mtExpPer(nMit).現場管理費.市街地特別 = 0 Then mtExpPer(nMit).現場管理費.市街地特別 = 1
                If mtExpPer(nMit).現場管理費.市街地特別 <> 1 Then
                    ' eRindou keeps whichever of 市街地特別 and 工事場所区分 gives the higher rate. E.g. 工種区分
                    ' 20 with 市街地特別 1.1 gives 22.00 against 20 + 1.5 = 21.5, so 工事場所区分 is zeroed;
                    ' with 工事場所区分 3, or on a tie, 市街地特別 is reset to 1.
                    If Round((mtExpPer(nMit).現場管理費.工種区分 * mtExpPer(nMit).現場管理費.市街地特別), 2) > mtExpPer(nMit).現場管理費.工種区分 + mtExpPer(nMit).現場管理費.工事場所区分 Then
                        mtExpPer(nMit).現場管理費.工事場所区分 = 0
                    Else
                        mtExpPer(nMit).現場管理費.市街地特別 = 1
                    End If
                End If
                mtExpPer(nMit).現場管理費.全体率 = _
                    Round(((Round((mtExpPer(nMit).現場管理費.工種区分 * mtExpPer(nMit).現場管理費.市街地特別), 2) + _
                      mtExpPer(nMit).現場管理費.工事場所区分 + _
                      mtExpPer(nMit).現場管理費.時期補正 + _
                      mtExpPer(nMit).現場管理費.砂防補正) * _
                      mtExpPer(nMit).現場管理費.被災地労働), 2)
            Case Else
                If mtExpPer(nMit).現場管理費.被災地労働 = 0 Then mtExpPer(nMit).現場管理費.被災地労働 = 1
                ' Other standards leave 砂防補正, 大都市補正 and 市街地特別 out of the total rate.
                mtExpPer(nMit).現場管理費.全体率 = _
                    Round(((mtExpPer(nMit).現場管理費.工種区分 + _
                      mtExpPer(nMit).現場管理費.工事場所区分 + _
                      mtExpPer(nMit).現場管理費.時期補正) * _
                      mtExpPer(nMit).現場管理費.被災地労働), 2)
        End Select

        ' The rate composition above runs in every mode; in fixed-price mode its result is
        ' overwritten here.
        Select Case mtExpCalcMode(nMit).現場管理費
            Case genumExpCalcMode.eFixedPrice
                ' A rate is worked back from the fixed fee only when the base is still positive
                ' after GW_RoundDown to 0 places.
                Select Case GW_RoundDown(mtTargetPrice(nMit).純工事費, 0)
                    Case Is > 0
                        mtExpPer(nMit).現場管理費.工種区分 = MdlProc.RoundUp(mtExpPrice(nMit).現場管理費 / mtTargetPrice(nMit).純工事費 * 100, 2)
                    Case Else
                        mtExpPer(nMit).現場管理費.工種区分 = MdlProc.ThatsNullNum("0", 0)
                End Select
                ' Additive corrections are set to 0 and multiplicative ones to 1, so the displayed
                ' parts agree with the worked-back total.
                mtExpPer(nMit).現場管理費.全体率 = mtExpPer(nMit).現場管理費.工種区分
                mtExpPer(nMit).現場管理費.工事場所区分 = 0
                mtExpPer(nMit).現場管理費.砂防補正 = 0
                mtExpPer(nMit).現場管理費.時期補正 = 0
                mtExpPer(nMit).現場管理費.大都市補正 = 1
                mtExpPer(nMit).現場管理費.被災地労働 = 1
                mtExpPer(nMit).現場管理費.市街地特別 = 1
            Case Else
                Select Case m合算(nMit).合算
                    Case True
                        ' The rounding position from mDisp is passed negated, like the -3 used for
                        ' thousands elsewhere in this file, and the rounding kind is chosen per
                        ' index. The combined fee uses mtTargetPriceGassan.純工事費, the same base the
                        ' rate was looked up on.
                        mtExpPrice(nMit).現場管理費 = MdlExpCalc.RoundExpPrice(mtTargetPrice(nMit).純工事費 * (mtExpPer(nMit).現場管理費.全体率 / 100), -mDisp.現場管理費の切捨.Pos(nMit), mDisp.現場管理費の切捨.Kind(nMit))
                        m合算(nMit).現場管理費 = MdlExpCalc.RoundExpPrice(mtTargetPriceGassan(nMit).純工事費 * (mtExpPer(nMit).現場管理費.全体率 / 100), -mDisp.現場管理費の切捨.Pos(nMit), mDisp.現場管理費の切捨.Kind(nMit))
                    Case Else
                        mtExpPrice(nMit).現場管理費 = MdlExpCalc.RoundExpPrice(mtTargetPrice(nMit).純工事費 * (mtExpPer(nMit).現場管理費.全体率 / 100), -mDisp.現場管理費の切捨.Pos(nMit), mDisp.現場管理費の切捨.Kind(nMit))
                End Select
        End Select

        If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Runs only for eKokudo with the item shown. It adds technician indirect cost from two
	''' collections to equipment management cost from a banded rate on the equipment-only amount.
	''' </summary>
	Private Sub Sum_Exp_機器間接費(ByVal nMit As Integer)
		
		Dim kanrihi_Renamed As Decimal
		Dim tmpOutput, tmpHiyou As Decimal
		
		On Error Resume Next


        '追加部分
        If geExp = genumExpDisp.eKokudo Then
            '機器間接費の項目が必要かを判断
            If mDisp.機器間接費.Value Then
                ' In fixed-price mode the 技術者間接費 already in mtExpPrice is kept and only enters the
                ' sum at the end.
                Select Case mtExpCalcMode(nMit).技術者間接費
                    '費額固定の場合は直接入力金額をそのまま使用するため、計算は行なわない。
                    Case genumExpCalcMode.eFixedPrice
                    Case Else
                        '一般機械,SI・システム,積上のタグが立っていないもの
                        kanrihi_Renamed = 0
                        ' Each collection is walked from MoveFirst to EOF, summing Quant(nMit)
                        ' times the item's value for nMit. The sum times its percentage rate (×
                        ' 0.01) is added to the running total.
                        tmpOutput = 0
                        mclsGijyutusya.MoveFirst()
                        Do Until mclsGijyutusya.EOF
                            tmpOutput = tmpOutput + (mclsGijyutusya.Quant(nMit) * mclsGijyutusya(nMit))
                            mclsGijyutusya.MoveNext()
                        Loop
                        ' e.g. 2,000,000 of labour at 20 gives 400,000, and SI labour of 500,000
                        ' at 30 adds 150,000.
                        kanrihi_Renamed = kanrihi_Renamed + (tmpOutput * mtExpPer(nMit).機器間接費.技術者間接費 * 0.01D)

                        'SI・システムの技術者
                        tmpOutput = 0
                        mclsGijyutusyaSI.MoveFirst()
                        Do Until mclsGijyutusyaSI.EOF
                            tmpOutput = tmpOutput + (mclsGijyutusyaSI.Quant(nMit) * mclsGijyutusyaSI(nMit))
                            mclsGijyutusyaSI.MoveNext()
                        Loop
                        kanrihi_Renamed = kanrihi_Renamed + (tmpOutput * mtExpPer(nMit).機器間接費.技術者間接費SI * 0.01D)

                        ' Truncated to thousands only after both parts are added; the 550,000 from
                        ' the example stays 550,000.
                        kanrihi_Renamed = RoundDown(kanrihi_Renamed, - 3)

                        '合算集計のチェック
                        Select Case m合算(nMit).合算
                            Case True
                                mtExpPrice(nMit).技術者間接費 = kanrihi_Renamed
                                m合算(nMit).技術者間接費 = kanrihi_Renamed
                            Case Else
                                mtExpPrice(nMit).技術者間接費 = kanrihi_Renamed
                        End Select
                End Select

                ' The correction amount is negated to form this base, while the ImageUp base adds
                ' the same field unnegated.
                mtTargetPrice(nMit).機器単体費 = m補正(nMit).共通仮設費.機器単体費 * - 1
                If mtExpCalcMode(nMit).機器管理費 = genumExpCalcMode.eCalc Then
                    ' Above Field6 takes the flat Field4 rate before the curve is tried, so the
                    ' curve applies only between Field5 and Field6.
                    Select Case mtTargetPrice(nMit).機器単体費
                        Case Is <= 経費範囲.機器管理費.Field5
                            mtExpPer(nMit).機器間接費.機器管理費基本 = 経費範囲.機器管理費.Field1
                        Case Is > 経費範囲.機器管理費.Field6
                            mtExpPer(nMit).機器間接費.機器管理費基本 = 経費範囲.機器管理費.Field4
                        Case Else
                            mtExpPer(nMit).機器間接費.機器管理費基本 = Round((mtTargetPrice(nMit).機器単体費 ^ 経費範囲.機器管理費.Field3 * 経費範囲.機器管理費.Field2), 2)
                    End Select
                End If

                ' Base rate × 機器管理補正, rounded to two places. It is computed before the mode check,
                ' so in fixed-price mode it reflects the values in place before the override
                ' below.
                mtExpPer(nMit).機器間接費.機器管理費全体 = Round(mtExpPer(nMit).機器間接費.機器管理費基本 * mtExpPer(nMit).機器間接費.機器管理補正, 2)

                Select Case mtExpCalcMode(nMit).機器管理費
                    Case genumExpCalcMode.eFixedPrice
                        Select Case GW_RoundDown(mtTargetPrice(nMit).機器単体費, 0)
                            Case Is > 0
                                ' Fixed-price mode works the base rate back from mtExpPrice.機器間接費
                                ' over this base and zeroes the correction factor.
                                mtExpPer(nMit).機器間接費.機器管理費基本 = RoundUp(mtExpPrice(nMit).機器間接費 / mtTargetPrice(nMit).機器単体費 * 100, 2)
                            Case Else
                                mtExpPer(nMit).機器間接費.機器管理費基本 = ThatsNullNum("0", 0)
                        End Select
                        mtExpPer(nMit).機器間接費.機器管理補正 = 0
                    Case Else
                        Select Case m合算(nMit).合算
                            Case True
                                ' Individual and combined management cost use the same individual
                                ' base and rate, so they come out equal.
                                mtExpPrice(nMit).機器管理費 = RoundDown(mtTargetPrice(nMit).機器単体費 * (mtExpPer(nMit).機器間接費.機器管理費全体 / 100), - 3)
                                m合算(nMit).機器管理費 = RoundDown(mtTargetPrice(nMit).機器単体費 * (mtExpPer(nMit).機器間接費.機器管理費全体 / 100), - 3)
                            Case Else
                                mtExpPrice(nMit).機器管理費 = RoundDown(mtTargetPrice(nMit).機器単体費 * (mtExpPer(nMit).機器間接費.機器管理費全体 / 100), - 3)
                        End Select
                End Select

                ' The indirect cost is the sum of its two parts; the combined side adds m合算's own
                ' copies.
                Select Case m合算(nMit).合算
                    Case True
                        mtExpPrice(nMit).機器間接費 = mtExpPrice(nMit).技術者間接費 + mtExpPrice(nMit).機器管理費
                        m合算(nMit).機器間接費 = m合算(nMit).技術者間接費 + m合算(nMit).機器管理費
                    Case Else
                        mtExpPrice(nMit).機器間接費 = mtExpPrice(nMit).技術者間接費 + mtExpPrice(nMit).機器管理費
                End Select

            End If
        End If

        If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Adds net cost, site management cost, m積上's site management amount and equipment indirect
	''' cost, so it must run after the routines that fill those fields. With combining on, the
	''' combined total reuses the same m積上 amount.
	''' </summary>
	Private Sub Sum_Exp_工事原価(ByVal nMit As Integer)
		
		On Error Resume Next
		
		'小計の工事原価を求める
		Select Case m合算(nMit).合算
			Case True
				mtExpPrice(nMit).工事原価 = mtExpPrice(nMit).純工事費 + mtExpPrice(nMit).現場管理費 + m積上(nMit).現場管理費 + mtExpPrice(nMit).機器間接費
				m合算(nMit).工事原価 = m合算(nMit).純工事費 + m合算(nMit).現場管理費 + m積上(nMit).現場管理費 + m合算(nMit).機器間接費
			Case Else
				mtExpPrice(nMit).工事原価 = mtExpPrice(nMit).純工事費 + mtExpPrice(nMit).現場管理費 + m積上(nMit).現場管理費 + mtExpPrice(nMit).機器間接費
		End Select
		
		If Err.Number Then Err.Clear()
    End Sub
    '####################################################################
End Class

' Holds the expense data for up to several estimate numbers (prices, rates, calculation modes,
' correction amounts and display settings) and exposes parts of it through indexed properties.
' Get_経費環境の取得 fills the class from gclsDataExp records: records with Kind -1 set shared settings,
' and other Kind values index the per-estimate arrays. 補正額 rebuilds m補正(nMit) from the baseline
' m補正_Before, and SumFlg picks meExpData. Most members run under On Error Resume Next and clear
' Err, so failing steps are skipped and no error reaches the caller.
Partial Friend Class ClassExp国交省等
	''' <summary>
	''' Assigning this field directly, rather than through SumFlg, leaves meExpData unchanged.
	''' </summary>
	Friend mnSumFlg As Integer
	Private meExpData As genumExpData

	Private mtExpPrice() As mtypeExpPrice
	Private m合算() As mtype合算

	Private mtTargetPriceGassan() As mtypeExpTargetPrice
	Private mtTargetPrice() As mtypeExpTargetPrice

	Private mnExp As mtypeExp
	Private mtExpPer() As mtypeExpPer
	''' <summary>
	''' Baseline rates; unlike mtExpPer, it is reset but not filled by Get_経費環境の取得.
	''' </summary>
	Private mtExpPerBefore As mtypeExpPer
	Private mtExpCalcMode() As mtypeExpCalcMode

	Private mDisp As mtypeExpDisp

	'経費の範囲

	Private 経費範囲 As mtype経費範囲


	''' <summary>
	''' Baseline that 補正額 multiplies; m補正 holds the scaled per-estimate results.
	''' </summary>
	Private m補正_Before As mtypeExpHosei
	Private m補正() As mtypeExpHosei

	Private m積上() As mtype積上
	Private m積上_Before As mtype積上

	Private mn式() As mtypeExp式
	Private mn金額訂正の方法() As mtype金額訂正の方法

	Private mclsGijyutusya As ClassExp国交省等GijyutusyaCounter
	Private mclsGijyutusyaSI As ClassExp国交省等GijyutusyaCounter

	Public Property SumFlg() As Integer
		Get
			SumFlg = mnSumFlg
		End Get
		Set(ByVal Value As Integer)
			mnSumFlg = Value
			' A value of 0 selects eCurrent, and any other value, negative included, selects
			' eTemp; for example SumFlg = 2 gives eTemp.
			Select Case mnSumFlg
				Case 0
					meExpData = genumExpData.eCurrent
				Case Else
					meExpData = genumExpData.eTemp

			End Select
			If Err.Number Then Err.Clear()
		End Set
	End Property


	''' <summary>
	''' Default property, so instance(n) reads or writes 直接工事費 of estimate n; an out-of-range nMit
	''' makes Get return 0 and Set do nothing.
	''' </summary>
	Default Public Property 直接工事費(ByVal nMit As Integer) As Decimal
		'-----------------------------------------------------------------------
		' プロパティ見積番号の直接工事費の設定
		'-----------------------------------------------------------------------
		Get
			On Error Resume Next
			直接工事費 = mtExpPrice(nMit).直接工事費
			If Err.Number Then Err.Clear()
		End Get

		Set(ByVal Value As Decimal)
			On Error Resume Next
			mtExpPrice(nMit).直接工事費 = Value
			If Err.Number Then Err.Clear()
		End Set
	End Property


	Public ReadOnly Property 工事価格(ByVal nMit As Integer) As Decimal
		'-----------------------------------------------------------------------
		' プロパティ見積番号の工事価格の設定
		'-----------------------------------------------------------------------
		Get
			On Error Resume Next
			工事価格 = mtExpPrice(nMit).工事価格
			If Err.Number Then Err.Clear()
		End Get
	End Property

	''' <summary>
	''' Every field is the matching m補正_Before field times Value, passed to GW_RoundDown with 0;
	''' e.g. baseline 1234 with Value 0.5 gives 617 before rounding. Because the baseline is reused,
	''' calling with 1.1 and then 1.2 gives baseline times 1.2, not a compounded factor.
	''' </summary>
	Public WriteOnly Property 補正額(ByVal nMit As Integer) As Decimal
		Set(ByVal Value As Decimal)
			On Error Resume Next

			With m補正(nMit).共通仮設費
				.支給品 = GW_RoundDown(m補正_Before.共通仮設費.支給品 * Value, 0)
				.桁等購入 = GW_RoundDown(m補正_Before.共通仮設費.桁等購入 * Value, 0)
				.事業損失防止費 = GW_RoundDown(m補正_Before.共通仮設費.事業損失防止費 * Value, 0)
				.補正額 = GW_RoundDown(m補正_Before.共通仮設費.補正額 * Value, 0)
				.機器単体費 = GW_RoundDown(m補正_Before.共通仮設費.機器単体費 * Value, 0)
				.工場製作原価 = GW_RoundDown(m補正_Before.共通仮設費.工場製作原価 * Value, 0)
				.土壌調査等費 = GW_RoundDown(m補正_Before.共通仮設費.土壌調査等費 * Value, 0)
				.現場発生材 = GW_RoundDown(m補正_Before.共通仮設費.現場発生材 * Value, 0)
				.管材費 = GW_RoundDown(m補正_Before.共通仮設費.管材費 * Value, 0)

			End With

			With m補正(nMit).現場管理費
				.支給品 = GW_RoundDown(m補正_Before.現場管理費.支給品 * Value, 0)
				.補正額 = GW_RoundDown(m補正_Before.現場管理費.補正額 * Value, 0)
				.機器単体費 = GW_RoundDown(m補正_Before.現場管理費.機器単体費 * Value, 0)
				.工場製作原価 = GW_RoundDown(m補正_Before.現場管理費.工場製作原価 * Value, 0)
				.土壌調査等費 = GW_RoundDown(m補正_Before.現場管理費.土壌調査等費 * Value, 0)

				.現場発生材 = GW_RoundDown(m補正_Before.現場管理費.現場発生材 * Value, 0)
				.管材費 = GW_RoundDown(m補正_Before.現場管理費.管材費 * Value, 0)

			End With
			' Only these four 一般管理費 fields are rescaled; the other fields of m補正(nMit).一般管理費 keep
			' their previous values.
			With m補正(nMit).一般管理費
				.補正額 = GW_RoundDown(m補正_Before.一般管理費.補正額 * Value, 0)
				.機器単体費 = GW_RoundDown(m補正_Before.一般管理費.機器単体費 * Value, 0)
				.土壌調査等費 = GW_RoundDown(m補正_Before.一般管理費.土壌調査等費 * Value, 0)

				.現場発生材 = GW_RoundDown(m補正_Before.一般管理費.現場発生材 * Value, 0)
			End With

			With m補正(nMit).処分費
				.共仮内処分費 = GW_RoundDown(m補正_Before.処分費.共仮内処分費 * Value, 0)
				.直工内処分費 = GW_RoundDown(m補正_Before.処分費.直工内処分費 * Value, 0)
			End With


			' If nMit is outside m補正, each assignment fails and is skipped, so nothing is written.
			If Err.Number Then Err.Clear()
		End Set
	End Property


	''' <summary>
	''' Copies entries 0–3 into a local array and hands it to Set_直接工事費の設定 with False. The copy back
	''' stores any element changes that call makes. If mtExpPrice has fewer than four elements, the
	''' failing reads leave 0 in the array and the failing writes are skipped.
	''' </summary>
	Public Sub Get_直接工事費の取得()
		'-----------------------------------------------------------------------
		' プロパティ直接工事費の設定
		'-----------------------------------------------------------------------
		On Error Resume Next
		Dim cas直接工事費() As Decimal
		Dim i As Integer
		ReDim cas直接工事費(3)
		For i = 0 To 3
			cas直接工事費(i) = mtExpPrice(i).直接工事費
		Next
		Set_直接工事費の設定(cas直接工事費, False)
		For i = 0 To 3
			mtExpPrice(i).直接工事費 = cas直接工事費(i)
		Next

		If Err.Number Then Err.Clear()

	End Sub


	Public Sub Get_経費環境の取得()
		'-----------------------------------------------------------------------
		'プロセス名    ：Sub 経費環境取得()
		'機能          ：経費環境テーブル内容を取得する
		'引数          ：
		'返り値        ：なし
		'備考          :
		'作成日        ：00/10/16
		'最終変更日    ：00/10/16
		'-----------------------------------------------------------------------

		With gclsDataExp
			'初期化
			mnExp = New mtypeExp
			' Only mtExpPer is cleared, to indexes 0–3; mtExpPrice, mtExpCalcMode and mDisp keep
			' values from earlier loads unless a record overwrites them.
			ReDim mtExpPer(3)

			mtExpPerBefore = New mtypeExpPer


			' Error trapping starts after the reset, so a record whose Kind is outside the arrays
			' only skips that assignment and the loop goes on.
			On Error Resume Next
			.Sort()
			.FindFirst(geExp, -999999, -999999, -999999, 0)
			' The walk moves forward with FindNext at the end of each pass and stops when NoMatch
			' is set.
			Do Until .NoMatch
				Select Case .Kind
					' Shared settings set Used and store Result as an integer through
					' ThatsNullInt; the display flags for 17, 18 and 19 become True for any
					' nonzero Result.
					Case -1
						Select Case .Mdl
							Case 2 : mnExp.共通仮設費.工種区分.Used = True : mnExp.共通仮設費.工種区分.Value = ThatsNullInt(.Result)
							Case 5 : mnExp.共通仮設費.工事場所区分.Used = True : mnExp.共通仮設費.工事場所区分.Value = ThatsNullInt(.Result)
							Case 11 : mnExp.共通仮設費.海上輸送.Used = True : mnExp.共通仮設費.海上輸送.Value = ThatsNullInt(.Result)
							Case 14 : mnExp.共通仮設費.維持補正.Used = True : mnExp.共通仮設費.維持補正.Value = ThatsNullInt(.Result)
							Case 27 : mnExp.共通仮設費.大都市補正.Used = True : mnExp.共通仮設費.大都市補正.Value = ThatsNullInt(.Result)
							Case 34 : mnExp.共通仮設費.被災地労働.Used = True : mnExp.共通仮設費.被災地労働.Value = ThatsNullInt(.Result)
							Case 38 : mnExp.共通仮設費.市街地特別.Used = True : mnExp.共通仮設費.市街地特別.Value = ThatsNullInt(.Result)
							Case 8 : mnExp.ImageUp.基本率.Used = True : mnExp.ImageUp.基本率.Value = ThatsNullInt(.Result)
							Case 6 : mnExp.ImageUp.工事場所区分.Used = True : mnExp.ImageUp.工事場所区分.Value = ThatsNullInt(.Result)
							Case 1 : mnExp.現場管理費.工種区分.Used = True : mnExp.現場管理費.工種区分.Value = ThatsNullInt(.Result)
							Case 4 : mnExp.現場管理費.工事場所区分.Used = True : mnExp.現場管理費.工事場所区分.Value = ThatsNullInt(.Result)
							Case 13 : mnExp.現場管理費.砂防補正.Used = True : mnExp.現場管理費.砂防補正.Value = ThatsNullInt(.Result)
							Case 21 : mnExp.現場管理費.時期補正.Used = True : mnExp.現場管理費.時期補正.Value = ThatsNullInt(.Result)
							Case 28 : mnExp.現場管理費.大都市補正.Used = True : mnExp.現場管理費.大都市補正.Value = ThatsNullInt(.Result)
							Case 33 : mnExp.現場管理費.被災地労働.Used = True : mnExp.現場管理費.被災地労働.Value = ThatsNullInt(.Result)
							Case 39 : mnExp.現場管理費.市街地特別.Used = True : mnExp.現場管理費.市街地特別.Value = ThatsNullInt(.Result)
							Case 3 : mnExp.一般管理費.基本率.Used = True : mnExp.一般管理費.基本率.Value = ThatsNullInt(.Result)
							Case 7 : mnExp.一般管理費.前払金.Used = True : mnExp.一般管理費.前払金.Value = ThatsNullInt(.Result)
							Case 10 : mnExp.一般管理費.契約保証.Used = True : mnExp.一般管理費.契約保証.Value = ThatsNullInt(.Result)
							Case 17 : mDisp.ImageUp.Value = (.Result <> 0)
							Case 18 : mDisp.消費税表示.Value = (.Result <> 0)
							Case 19 : mDisp.内訳記載.Value = (.Result <> 0)

							' Case 29 sets both the display flag and the 機器間接費 rate from the same
							' Result.
							Case 29 : mDisp.機器間接費.Value = (.Result <> 0) : mnExp.機器間接費.機器間接費.Used = True : mnExp.機器間接費.機器間接費.Value = ThatsNullInt(.Result)
							Case 35 : mnExp.機器間接費.技術者間接費.Used = True : mnExp.機器間接費.技術者間接費.Value = ThatsNullInt(.Result)
							' Case 37 marks both 機器管理費 and 機器管理補正 as used but stores a value only
							' in 機器管理補正.
							Case 37 : mnExp.機器間接費.機器管理費.Used = True : mnExp.機器間接費.機器管理補正.Used = True : mnExp.機器間接費.機器管理補正.Value = ThatsNullInt(.Result)
						End Select
					Case Else '見積番号ごと
						Select Case .Mdl
							Case 2 : mtExpPer(.Kind).共通仮設費.工種区分 = .Result
							Case 5 : mtExpPer(.Kind).共通仮設費.工事場所区分 = .Result
							Case 11 : mtExpPer(.Kind).共通仮設費.海上輸送 = .Result
							Case 14 : mtExpPer(.Kind).共通仮設費.維持補正 = .Result
							Case 27 : mtExpPer(.Kind).共通仮設費.大都市補正 = .Result
							Case 34 : mtExpPer(.Kind).共通仮設費.被災地労働 = .Result
							Case 38 : mtExpPer(.Kind).共通仮設費.市街地特別 = .Result

							Case 8 : mtExpPer(.Kind).ImageUp.基本率 = .Result
							Case 6 : mtExpPer(.Kind).ImageUp.工事場所区分 = .Result

							Case 1 : mtExpPer(.Kind).現場管理費.工種区分 = .Result
							Case 4 : mtExpPer(.Kind).現場管理費.工事場所区分 = .Result
							Case 13 : mtExpPer(.Kind).現場管理費.砂防補正 = .Result
							Case 28 : mtExpPer(.Kind).現場管理費.大都市補正 = .Result
							' Besides the per-estimate value, this also marks the shared 時期補正 as
							' used.
							Case 21 : mnExp.現場管理費.時期補正.Used = True : mtExpPer(.Kind).現場管理費.時期補正 = .Result
							Case 33 : mtExpPer(.Kind).現場管理費.被災地労働 = .Result
							Case 39 : mtExpPer(.Kind).現場管理費.市街地特別 = .Result
							Case 3 : mtExpPer(.Kind).一般管理費.基本率 = .Result
							Case 7 : mtExpPer(.Kind).一般管理費.前払金 = .Result
							Case 10 : mtExpPer(.Kind).一般管理費.契約保証 = .Result

							Case 15

								' Pos is the text length of Result minus one; if ThatsNull yields
								' "1000", Pos is 3. Kind comes from LclStr1.
								mDisp.直接工事費の切捨.Pos(.Kind) = Len(ThatsNull(.Result)) - 1
								mDisp.直接工事費の切捨.Kind(.Kind) = ThatsNullInt(.LclStr1)

							Case 16

								mDisp.工事価格の切捨.Pos(.Kind) = Len(ThatsNull(.Result)) - 1
								mDisp.工事価格の切捨.Kind(.Kind) = ThatsNullInt(.LclStr1)

							Case 51
								' Cases 51–54, 58 and 59 follow one pattern: Total is the amount
								' and Move, converted with CInt, is the calculation mode for that
								' estimate.
								mtExpPrice(.Kind).共通仮設費 = .Total
								mtExpCalcMode(.Kind).共通仮設費 = CInt(.Move)
							Case 52
								mtExpPrice(.Kind).ImageUp = .Total
								mtExpCalcMode(.Kind).ImageUp = CInt(.Move)
							Case 53
								mtExpPrice(.Kind).現場管理費 = .Total
								mtExpCalcMode(.Kind).現場管理費 = CInt(.Move)
							Case 54
								mtExpPrice(.Kind).一般管理費 = .Total
								mtExpCalcMode(.Kind).一般管理費 = CInt(.Move)


							Case 71
								mDisp.消費税前値引き(.Kind).IsUsed = True
								mDisp.消費税前値引き(.Kind).Total = .Total
								mDisp.消費税前値引き(.Kind).Per = .Result

								Select Case ThatsNullNum(.LclStr1, 0)
									Case 1
										mDisp.消費税前値引き(.Kind).sStr = "　▲"
									Case Else
										mDisp.消費税前値引き(.Kind).sStr = ""
								End Select

								mDisp.消費税前値引き(.Kind).Method = CInt(ThatsNullNum(.LclStr2, 0))


							Case 73
								' Result becomes 調整方法, and LclStr1 becomes 工事価格 with 0 as the
								' default.
								mn金額訂正の方法(.Kind).Used = True
								mn金額訂正の方法(.Kind).金額 = .Total
								mn金額訂正の方法(.Kind).調整方法 = CInt(.Result)
								mn金額訂正の方法(.Kind).工事価格 = ThatsNullNum(.LclStr1, 0)

							Case 58
								mtExpPrice(.Kind).技術者間接費 = .Total
								mtExpCalcMode(.Kind).技術者間接費 = CInt(.Move)

							Case 59
								mtExpPrice(.Kind).機器管理費 = .Total
								mtExpCalcMode(.Kind).機器管理費 = CInt(.Move)

							' Case 35 keeps two values: Result as the rate and Total as 技術者間接費SI.
							Case 35 : mtExpPer(.Kind).機器間接費.技術者間接費 = .Result : mtExpPer(.Kind).機器間接費.技術者間接費SI = .Total
							Case 36 : mtExpPer(.Kind).機器間接費.機器管理費基本 = .Result
							Case 37 : mtExpPer(.Kind).機器間接費.機器管理補正 = .Result
							Case 201
								mDisp.共通仮設費の切捨.Pos(.Kind) = Len(ThatsNull(.Result)) - 1
								mDisp.共通仮設費の切捨.Kind(.Kind) = ThatsNullInt(.LclStr1)
							Case 202
								mDisp.現場管理費の切捨.Pos(.Kind) = Len(ThatsNull(.Result)) - 1
								mDisp.現場管理費の切捨.Kind(.Kind) = ThatsNullInt(.LclStr1)
						End Select
				End Select
				.FindNext(geExp, -999999, -999999, -999999)
			Loop

		End With
		If Err.Number Then Err.Clear()

	End Sub


	Public Sub Set_用語設定()
		On Error Resume Next

		' Passes the current mnSumFlg with False; any error it raises is cleared here.
		Write_用語設定(mnSumFlg, False)

		If Err.Number Then Err.Clear()

	End Sub


End Class

' Evaluates arithmetic formulas stored per item in the MinPrice table for one set, and checks for
' each item whether a price taken from the estimate header meets a stored condition. Setting
' BigIndex loads the set. Before Calc runs, the caller supplies header prices with SetHeadData,
' chooses price columns with MitIndex and may override inputs. For each item, Calc runs up to
' eleven formulas through CalcFormula. That pipeline tokenizes the text, brackets function
' arguments, strips an assignment target, substitutes header prices, inputs and earlier variables,
' converts to reverse Polish order and evaluates. Variables are shared by the formulas of one item
' only, the result named 答え is compared with the header price, and GetData reads the results back.
Option Strict Off
Option Explicit On

Friend Class ClassMinPrice
	
	
	'オブジェクトのプロパティで使用する変数以外は Private で宣言してください
	
	'ミニ内訳書のメインインデックス
	Private mlBigIndex As Integer
	'メイン工事名
	Private msMainName As String
	
	'小工事名の数っていうかサブスクリプトみたいなもんです
	Private Structure udtSub
		'小工事名
		Dim sSubName As String
		'計算式（10式あり）
		<VBFixedArray(10)> Dim sFormula() As String
		''' <summary>
		''' Holds, per formula slot, the display text built by ConvertConstFomulaString, with known
		''' names replaced by their values; GetData returns it under FormulaCalc.
		''' </summary>
		<VBFixedArray(10)> Dim sFormulaString() As String
		'入力値　入力１〜入力３の名称
		<VBFixedArray(3)> Dim sInputName() As String
		'入力値　入力１〜入力３の値
		'文字列にしておかないと、空白の場合と0の場合の区別がつかないため（黄色セルの出力時）
		<VBFixedArray(3)> Dim sInputData() As String
		'入力値　入力１〜入力３の説明
		<VBFixedArray(3)> Dim sInputExplain() As String
		
		'左の[]の中は工事区分、あとは直観だと思う
		' []
		Dim sCompareIndex As String
		' <=
		Dim sCompareFormula As String
		' 9999
		Dim sCompareAnswer As String
		' 8888
		Dim cCheckPrice As Decimal
		' 計算した判定値
		Dim cCalcPrice As Decimal
		'2番目の工事区分
		Dim sCompareIndex2 As String
		'2番目の工事区分の金額
		Dim cCalcPrice2 As Decimal
		'判定した結果（判定した答えの項目の金額）
		Dim sAnswer As String
		
		''' <summary>
		''' VBFixedArray does not allocate the arrays of a structure, so this must run on each
		''' element before its arrays are used. ReDim n gives slots 0 to n: 11 formula slots, and 4
		''' input slots of which Calc, GetData and SetData use the first three.
		''' </summary>
		Public Sub Initialize()
			ReDim sFormula(10)
			ReDim sFormulaString(10)
			ReDim sInputName(3)
			ReDim sInputData(3)
			ReDim sInputExplain(3)
		End Sub
	End Structure
	''' <summary>
	''' Items of the loaded set; element k holds the rows whose Mdl is k+1. The constructor leaves
	''' one blank item, and LoadData resizes the array to the highest Mdl.
	''' </summary>
	Private muSub() As udtSub
	
	''' <summary>
	''' Number of used slots in muHeadData. The array keeps one placeholder slot even when this is
	''' 0, so loops run to this count rather than to UBound.
	''' </summary>
	Private mlHeadDataCount As Integer
	Private Structure udtHeadData
		'見積書の項目コード（Index）
		Dim sRecode As String
		'見積書の値（0...見積書印刷時の内訳レート,1...内訳Rの内訳区分）
		<VBFixedArray(3)> Dim cPrice() As Decimal
		
		''' <summary>
		''' Allocates the four price columns 0 to 3 that the MitIndex values select.
		''' </summary>
		Public Sub Initialize()
			ReDim cPrice(3)
		End Sub
	End Structure
	''' <summary>
	''' Header prices keyed by item code, written only through SetHeadData and read through
	''' GetHeadData.
	''' </summary>
	Private muHeadData() As udtHeadData
	
	Private mlVariableCount As Integer
	''' <summary>
	''' Variables of the item being calculated. Calc puts 答え into slot 0 before each item,
	''' MakeVariable appends assignment targets, and SetVariable stores their results.
	''' </summary>
	Private Structure udtVariable
		'CSVの[]で囲まれる変数
		Dim sName As String
		'その値(計算結果)
		Dim cAnswer As Decimal
	End Structure
	Private muVariable() As udtVariable
	
	'ミニＩの1行ないにCSVに出力される値(0から)
	'1行目　印刷時の見積書のレート
	' 2行目　内訳書のレート(NndRNum)
	Private mnMitIndex() As Short
	
	'数式が正しいかのチェック
	Private mbErrorFormula As Boolean
	
	Public Property BigIndex() As Integer
		Get
			On Error Resume Next
			BigIndex = mlBigIndex
		End Get
		Set(ByVal Value As Integer)
			On Error Resume Next
			mlBigIndex = Value
			' Setting the index reloads at once, replacing every item, input and result; header
			' data and the MitIndex selectors are kept.
			Call LoadData()
		End Set
	End Property
	Public ReadOnly Property SubCount() As Integer
		Get
			On Error Resume Next
			' An empty item array from LoadData has UBound -1, which gives 0 here.
			SubCount = UBound(muSub) + 1
		End Get
	End Property
	''' <summary>
	''' Overwrites the stored value of one input; both indexes are zero-based. Out-of-range indexes
	''' change nothing because errors are resumed. A value set after BigIndex lasts until the next
	''' load.
	''' </summary>
	Default Public WriteOnly Property InputValue(ByVal nSubIndex As Short, ByVal nInputIndex As Short) As String
		
		Set(ByVal Value As String)
			On Error Resume Next
			muSub(nSubIndex).sInputData(nInputIndex) = Value
		End Set
	End Property
	''' <summary>
	''' Index 0 selects the price column used for header names inside formulas, and index 1 the
	''' column used for the comparison price in Calc. Both start at column 0.
	''' </summary>
	Public WriteOnly Property MitIndex(ByVal nIndex As Short) As Short
		
		Set(ByVal Value As Short)
			On Error Resume Next
			mnMitIndex(nIndex) = Value
		End Set
	End Property
	'見積書の項目コード（Index）
	Public Sub SetHeadData(ByRef sRecode As String, ByVal cPrice1 As Decimal, ByVal cPrice2 As Decimal, ByVal cPrice3 As Decimal, ByVal cPrice4 As Decimal)
		On Error Resume Next
		Dim h As Integer
		' Looks for an entry with the same code so that a repeated code overwrites its prices
		' instead of adding a duplicate; when none is found the loop leaves h equal to the count.
		For h = 0 To mlHeadDataCount - 1
			If muHeadData(h).sRecode = sRecode Then Exit For
		Next h
		
		If h > mlHeadDataCount - 1 Then
			mlHeadDataCount = mlHeadDataCount + 1
			' The array always has at least one slot, so the first add (count 0 to 1) keeps slot 0
			' and reuses it. Each new slot needs Initialize before its price array is written.
			ReDim Preserve muHeadData(mlHeadDataCount - 1)
			h = muHeadData.GetUpperBound(0)
			muHeadData(h).Initialize()
			muHeadData(h).sRecode = sRecode
		End If
		muHeadData(h).cPrice(0) = cPrice1
		muHeadData(h).cPrice(1) = cPrice2
		muHeadData(h).cPrice(2) = cPrice3
		muHeadData(h).cPrice(3) = cPrice4
		
	End Sub
	
	''' <summary>
	''' Rebuilds muSub from the set's rows, whose meaning comes from Mdl and Sml. Mdl 0 with Sml 0
	''' is the main name. For Mdl k of 1 or more, Sml 0 is item k's name, 100 to 110 its formulas,
	''' 200 to 239 its inputs and 300 to 302 its condition. Other Sml values are skipped.
	''' </summary>
	Private Sub LoadData()
		On Error Resume Next
		Dim sSql As String
		Dim lSubIndex As Integer
		Dim lSubSubIndex As Integer
		Dim lSubMax As Integer
		
		'Ｉ行目が存在するかのチェック
		lSubMax = CType(gclsDbExp.ExecuteScalarNum("SELECT MAX(Mdl) FROM MinPrice WHERE Big=" & mlBigIndex), Integer)
		' A set with no item rows (a new one) loads with no items, not with those of the set loaded before.
		If lSubMax < 0 Then lSubMax = 0
		' Cleared first so that a set without a main-name row does not keep the previous set's
		' name.
		msMainName = ""
		
		' With lSubMax 0 this gives an empty array (UBound -1), so SubCount reports 0 and Calc
		' does nothing.
		ReDim muSub(lSubMax - 1)
		For lSubIndex = 0 To muSub.GetUpperBound(0)
			Call muSub(lSubIndex).Initialize()
		Next lSubIndex
		
		sSql = "SELECT * FROM MinPrice WHERE Big=" & mlBigIndex
		'プロパティを使用しないようにあえてこうした・（重い対策）

		Using dtMinPrice As DataTable = gclsDbExp.DataTable(sSql)
			If dtMinPrice IsNot Nothing AndAlso dtMinPrice.Rows.Count > 0 Then
				For i As Integer = 0 To dtMinPrice.Rows.Count - 1
					' A null Mdl or Sml reads as 0, so such a row is only used when both end up 0,
					' as the main name.
					lSubIndex = CInt(ThatsNullNum(dtMinPrice.Rows(i).Item("Mdl"), 0))
					lSubSubIndex = CInt(ThatsNullNum(dtMinPrice.Rows(i).Item("Sml"), 0))
					Select Case lSubIndex
						Case 0
							If lSubSubIndex = 0 Then
								msMainName = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
							End If
						Case Else
							Select Case lSubSubIndex
								Case 0
									'小工事名
									muSub(lSubIndex - 1).sSubName = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
								' Sml 1 to 99 and negative values are ignored.
								Case Is < 100
								Case Is < 200
									'計算式
									If lSubSubIndex - 100 <= UBound(muSub(lSubIndex - 1).sFormula) Then muSub(lSubIndex - 1).sFormula(lSubSubIndex - 100) = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
								Case Is < 300
									'入力
									If Int((lSubSubIndex - 200) * 0.1) <= UBound(muSub(lSubIndex - 1).sInputName) Then
										Select Case (lSubSubIndex Mod 10)
											Case 1
												muSub(lSubIndex - 1).sInputName(Int((lSubSubIndex - 200) * 0.1)) = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
											Case 2
												muSub(lSubIndex - 1).sInputData(Int((lSubSubIndex - 200) * 0.1)) = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
											Case 3
												muSub(lSubIndex - 1).sInputExplain(Int((lSubSubIndex - 200) * 0.1)) = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
										End Select
									End If
								' The target name is normalized so that 工事価格 and 工事費計 match the
								' full names known to GetHeadName2Recode.
								Case 300
									'判定
									muSub(lSubIndex - 1).sCompareIndex = CheckStandardWord(ThatsNull(dtMinPrice.Rows(i).Item("Text1")))
								Case 301
									muSub(lSubIndex - 1).sCompareFormula = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
								Case 302
									muSub(lSubIndex - 1).sCompareAnswer = ThatsNull(dtMinPrice.Rows(i).Item("Text1"))
							End Select
					End Select
				Next i
			End If
		End Using
	End Sub
	
	'中置式のテーブルをとる
	Private Sub GetInfixArray(ByVal sIn As String, ByRef sOut() As String)
		' Splits the formula into tokens: numbers with an optional leading sign, single operators
		' and commas, two-character comparisons, and names. A name runs up to the next operator or
		' comma and may contain digits. Every token is finally passed through CheckStandardWord.
		On Error Resume Next
		'戻り値     　　：なし
		'引数       sin ：中置式
		' sout ：演算子と区切った結果
		'機能       　　：InFix式を変数、演算子で分類する
		
		'1999/03/04　追加：中置式処理の変数区切り部分で小数点（「.」）も追加
		
		Dim i1, i2 As Integer 'Ｌ：ループ用カウンタ・一時
		Dim nPreType As Short '工：直前の文字の種類（1...数値　2...演算子）
		Dim sTemp As String '工：検索対象文字
		Dim sTempWork As String '工：検索対象文字
		Dim nAnsCount As Integer
		
		nAnsCount = 0 '式中のすべての要素の個数
		ReDim sOut(0)
		nPreType = 0
		For i1 = 1 To Len(sIn)
			sTemp = Mid(sIn, i1, 1)
			Select Case sTemp
				Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "."
					nPreType = 1
				Case "=", ")", "+", "-", "*", "/", "(", "<", ">", "^"
					' A minus is a sign when it starts the formula or follows an operator, '(' or
					' ','. After a number, a name or ')' it is subtraction. So 3*-2 gives 3, *,
					' -2, while (1)-2 gives (, 1, ), -, 2.
					If sTemp = "-" Then
						Select Case nPreType
							Case 0
								nPreType = 1
							Case 1
								nPreType = 2
							Case 2
								If nAnsCount > 0 Then
									Select Case Left(sOut(nAnsCount - 1), 1)
										Case "=", "+", "-", "*", "/", "<", ">", "(", ",", "^"
											nPreType = 1
										Case Else
											nPreType = 2
									End Select
								Else
									nPreType = 1
								End If
							Case 3
								nPreType = 2
						End Select
					Else
						nPreType = 2
					End If
				Case ","
					nPreType = 2
				Case Else
					' Any other character starts a name (type 3).
					nPreType = 3
			End Select
			Select Case nPreType
				Case 1
					'数字連結中なのでそのまま
					sTempWork = sTemp
					' Collects the rest of the number. i2 ends on the first non-digit, or one past
					' the end, so i1 = i2 - 1 resumes there after the outer loop's own step.
					For i2 = i1 + 1 To Len(sIn)
						sTemp = Mid(sIn, i2, 1)
						Select Case sTemp
							Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "."
								sTempWork = sTempWork & sTemp
							Case Else
								Exit For
						End Select
					Next i2
					nAnsCount = nAnsCount + 1
					ReDim Preserve sOut(nAnsCount - 1)
					' A sign with no digits after it, as in -(1+2), is kept as a plain minus
					' token.
					If sTempWork = "-" Then
						sOut(nAnsCount - 1) = sTempWork
						nPreType = 2
					Else
						sOut(nAnsCount - 1) = CStr(ThatsNullNum(sTempWork, 0))
					End If
					'ここの計算は内容を見て強制的に数値に直した
					'文字列だとランタイムエラーが発生するため
					i1 = i2 - 1
				Case 2
					sTempWork = sTemp
					' A < or > followed by =, < or > forms one two-character token such as <= or
					' <>, and the extra character is skipped.
					If sTemp = "<" Or sTemp = ">" Then
						If i1 < Len(sIn) Then
							Select Case Mid(sIn, i1 + 1, 1)
								Case "=", ">", "<"
									sTempWork = sTempWork & Mid(sIn, i1 + 1, 1)
									'<=の場合[i]も増やす
									i1 = i1 + 1
							End Select
						End If
					End If
					nAnsCount = nAnsCount + 1
					ReDim Preserve sOut(nAnsCount - 1)
					sOut(nAnsCount - 1) = sTempWork
				Case 3
					sTempWork = sTemp
					' A name stops only at an operator or comma, so digits stay inside it, e.g.
					' 入力1.
					For i2 = i1 + 1 To Len(sIn)
						sTemp = Mid(sIn, i2, 1)
						Select Case sTemp
							Case "=", ")", "+", "-", "*", "/", "(", ",", "<", ">", "^"
								Exit For
						End Select
						sTempWork = sTempWork & sTemp
					Next i2
					nAnsCount = nAnsCount + 1
					ReDim Preserve sOut(nAnsCount - 1)
					sOut(nAnsCount - 1) = sTempWork
					i1 = i2 - 1
			End Select
		Next i1
		
		' Normalizing each token turns 工事価格 into 工事価格（税抜）, which is the form listed in
		' ConvertConstValue.
		For i1 = 0 To UBound(sOut)
			sOut(i1) = CheckStandardWord(sOut(i1))
		Next i1
	End Sub
	
	'演算子の優先順位→小
	Private Function GetRBPriority(ByVal s As String) As Short 'Ｌ：演算子の優先順位
		On Error Resume Next
		' Operators rank from ")" at 10 upward. An "=" here is a comparison, because MakeVariable has
		' already taken the assignment's "NAME =" away.
		'演算子以外（すべて数字とする）の場合
		Select Case UCase(Trim(s))
			' The arriving token pops stack entries of greater or equal priority in
			' ConvertInfix2RP, so equal levels group left to right: 2^3^2 becomes 2 3 ^ 2 ^.
			Case ")"
				GetRBPriority = 10
			Case "OR"
				GetRBPriority = 11
			Case "AND"
				GetRBPriority = 14
			Case "="
				GetRBPriority = 16
			Case "<>"
				GetRBPriority = 15
			Case "<"
				GetRBPriority = 16
			Case ">"
				GetRBPriority = 16
			Case ">="
				GetRBPriority = 16
			Case "<="
				GetRBPriority = 16
			Case "+"
				GetRBPriority = 20
			Case "-"
				GetRBPriority = 20
			Case "*"
				GetRBPriority = 30
			Case "/"
				GetRBPriority = 30
			Case "^"
				GetRBPriority = 32
			Case "("
				GetRBPriority = 40
			Case "INT", "ROUNDDOWN", "ROUNDUP", "ROUND", "IF"
				GetRBPriority = 50
			Case Else
				' Operands and unknown tokens, a stray ',' included, get 99, above every operator.
				' ConvertInfix2RP relies on this to pass them straight to the output when the next
				' token arrives.
				GetRBPriority = 99
		End Select
	End Function
	
	'逆ポーランド順に変換する
	'1999/03/04　処理変更：数式内の「,」に対する処理にバグがあったため訂正
	Private Sub ConvertInfix2RP(ByRef sIn() As String, ByRef sOut() As String)
		' Converts tokens to reverse Polish order with an operator stack. Operands are pushed too,
		' and their priority of 99 makes the next token pop them to the output, so 2+3*4 yields 2
		' 3 4 * +. Function names go on a separate stack with a bracket counter and are written
		' out when their closing bracket arrives, after their arguments.
		On Error Resume Next
		Dim nAnsCount As Integer 'Ｌ：逆ポーランド数式の要素数カウンタ
		Dim i1, i2 As Integer 'Ｌ：ループカウンタ・一時
		Dim nRBPrevious, nRBBefor As Short '工：演算子の優先順位
		Dim sTemp As String '工：検索対象文字
		Dim ClsProcessStack_nProcessStackCount As Integer '工：一時スタック（ClsProcessStack_lTempStack）の数
		Dim ClsProcessStack_lTempStack(,) As String '工：関数名(0)とＩＦ文などのカッコの数(1)を退避する一時スタック
		Dim lTempStack() As String '工：演算子をいったん退避する一時スタック
		Dim nStackCount As Integer '工：上記の一時スタック（lTempStack）の数
		
		ReDim sOut(0)
		nAnsCount = 0
		nStackCount = 0
		ReDim lTempStack(0)
		ClsProcessStack_nProcessStackCount = 0
		ReDim ClsProcessStack_lTempStack(1, 0)
		
		'一時スタックが存在する限り以下の処理を続ける
		For i1 = 0 To UBound(sIn)
			sTemp = Trim(sIn(i1))
			If Len(sTemp) > 0 Then
				'被演算子の時
				If nStackCount > 0 Then
					'一時退避スタックに項目が有る場合の処理

					'一時退避スタックの最後と比べる
					'現在の項目より大きい（優先順位が高い）場合
					nRBPrevious = GetRBPriority(sTemp)
					nRBBefor = GetRBPriority(lTempStack(nStackCount - 1))
					' Pops while the top is not an opening bracket and the new token's priority
					' does not exceed the top's. Brackets are never written to the output.
					Do While Not (lTempStack(nStackCount - 1) = "(") And nRBPrevious <= nRBBefor
						If CBool(Not (lTempStack(nStackCount - 1) = "(")) And Not (lTempStack(nStackCount - 1) = ")") Then
							nAnsCount = nAnsCount + 1
							ReDim Preserve sOut(nAnsCount - 1)
							sOut(nAnsCount - 1) = lTempStack(nStackCount - 1)
						End If
						'一時退避スタックをひとつ減らす
						nStackCount = nStackCount - 1
						' nStackCount, not the array size, marks the top of the stack.
						If nStackCount <= 0 Then Exit Do
						'一時退避スタックのサイズを減らす
						ReDim Preserve lTempStack(nStackCount - 1)
						'末端を比較器にセット
						nRBBefor = GetRBPriority(lTempStack(nStackCount - 1))
					Loop
				End If

				'新しい項目が左（開き）カッコか右（閉じ）カッコだった場合の処理
				'カウンタにより制御されている部分はカウンタが1以上の時（つまりＩＦ文の内に含まれる場合）
				For i2 = 0 To ClsProcessStack_nProcessStackCount - 1
					If Len(ClsProcessStack_lTempStack(0, i2)) > 0 Then
						Select Case sTemp
							Case "("
								ClsProcessStack_lTempStack(1, i2) = ClsProcessStack_lTempStack(1, i2) + 1
							Case ")"
								ClsProcessStack_lTempStack(1, i2) = ClsProcessStack_lTempStack(1, i2) - 1
						End Select
						If ClsProcessStack_lTempStack(1, i2) <= 0 Then
							nAnsCount = nAnsCount + 1
							ReDim Preserve sOut(nAnsCount - 1)
							sOut(nAnsCount - 1) = ClsProcessStack_lTempStack(0, i2)
							'空き領域として初期化する
							'領域数は減らさない
							ClsProcessStack_lTempStack(0, i2) = ""
						End If
					End If
				Next i2
				Select Case UCase(sTemp)
					Case "INT", "ROUNDDOWN", "ROUNDUP", "ROUND", "IF"
						'新しい項目が関数の時の処理
						ClsProcessStack_nProcessStackCount = ClsProcessStack_nProcessStackCount + 1
						ReDim Preserve ClsProcessStack_lTempStack(1, ClsProcessStack_nProcessStackCount - 1)
						ClsProcessStack_lTempStack(0, ClsProcessStack_nProcessStackCount - 1) = sTemp
						ClsProcessStack_lTempStack(1, ClsProcessStack_nProcessStackCount - 1) = "0"
					Case Else
						'新しい項目が右（閉じ）カッコだった場合の処理
						If sTemp <> ")" Then
							'右（閉じ）カッコでない場合（後でまとめてCase Else対象）
							nStackCount = nStackCount + 1
							ReDim Preserve lTempStack(nStackCount - 1)
							lTempStack(nStackCount - 1) = sTemp
						Else
							'右（閉じ）カッコで有る場合（一時スタックに残っている左（開き）カッコを捨てる）
							nStackCount = nStackCount - 1
							If nStackCount > 0 Then
								'一時退避スタックのサイズを減らす
								ReDim Preserve lTempStack(nStackCount - 1)
							End If
						End If
				End Select
			End If
		Next i1

		' Flushes what remains on the stack to the output, top first.
		Do Until nStackCount = 0
			If CBool(Not (lTempStack(nStackCount - 1) = "(")) And Not (lTempStack(nStackCount - 1) = ")") Then
				nAnsCount = nAnsCount + 1
				' This sizes the array one larger than the count, so the output can end with an
				' empty element, which CalcRPN skips.
				ReDim Preserve sOut(nAnsCount)
				sOut(nAnsCount - 1) = lTempStack(nStackCount - 1)
			End If
			nStackCount = nStackCount - 1
			If nStackCount < 1 Then Exit Sub
			'一時退避スタックのサイズを減らす
			ReDim Preserve lTempStack(nStackCount - 1)
		Loop
		
	End Sub
	
	'逆ポーランドを計算する
	Private Function CalcRPN(ByRef sT() As String) As Decimal
		' Evaluates reverse Polish tokens on a stack of number strings; each operator replaces its
		' operands at the top with its result. A token that is neither a number nor a known
		' operator sets mbErrorFormula. An operator with too few operands only stops the loop.
		' Both cases return 0.
		On Error Resume Next
		
		'戻り値     　　　　：与えられた逆ポーランド記法の計算結果
		'引数       　　　　：逆ポーランド配列
		'機能       　　　　：渡された逆ポーランド記法配列の計算を行う
		'ローカル変数
		
		Dim l_sTempStack() As String '工：算出用計算スタック
		Dim l_lStackCount As Integer 'Ｌ：算出用計算スタックの使用数
		Dim i As Short 'Ｂ：ループカウンタ一時
		Dim cWork As Decimal
		
		l_lStackCount = 0
		ReDim l_sTempStack(0)
		'配列の内容についてのループ
		For i = 0 To UBound(sT)
			If Len(sT(i)) > 0 Then
				' Numbers are pushed as text; operators convert them with ThatsNullNum when used.
				If IsNumeric(sT(i)) Then
					cWork = ThatsNullNum(sT(i), 0)
					l_lStackCount = l_lStackCount + 1
					ReDim Preserve l_sTempStack(l_lStackCount - 1)
					l_sTempStack(l_lStackCount - 1) = sT(i)
				Else
					Select Case UCase(Trim(sT(i)))
						Case "/"
							'ここの処理の中のThatsNullNumは内容によって付けている
							'ランタイムエラー306（結果が0の除算）対応
							If l_lStackCount - 2 < 0 Then Exit For
							' Division by zero gives 0 instead of raising an error.
							If ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0) = 0 Then
								l_sTempStack(l_lStackCount - 2) = 0
							Else
								l_sTempStack(l_lStackCount - 2) = ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) / ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)
							End If
							l_lStackCount = l_lStackCount - 1
						Case "*"
							If l_lStackCount - 2 < 0 Then Exit For
							l_sTempStack(l_lStackCount - 2) = ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) * ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)
							l_lStackCount = l_lStackCount - 1
						Case "-"
							If l_lStackCount - 2 < 0 Then Exit For
							l_sTempStack(l_lStackCount - 2) = ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) - ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)
							l_lStackCount = l_lStackCount - 1
						Case "+"
							If l_lStackCount - 2 < 0 Then Exit For
							l_sTempStack(l_lStackCount - 2) = ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) + ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)
							l_lStackCount = l_lStackCount - 1
						Case "^"
							If l_lStackCount - 2 < 0 Then Exit For
							' 0 raised to a negative power gives 0. Other powers are computed in
							' Double, e.g. 2^0.5 gives about 1.414.
							If Not ((ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) = 0) And (ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0) < 0)) Then
								l_sTempStack(l_lStackCount - 2) = CStr(CDbl(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0)) ^ CDbl(ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)))
							Else
								l_sTempStack(l_lStackCount - 2) = 0
							End If
							l_lStackCount = l_lStackCount - 1
						Case "="
							'キーとキーでは無いのに"="が有る場合
							If l_lStackCount - 2 < 0 Then Exit For
							' Comparisons push -1 for true and 0 for false, the Boolean values of
							' Visual Basic, so IF can use them as conditions.
							If (ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) = ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)) Then
								l_sTempStack(l_lStackCount - 2) = -1
							Else
								l_sTempStack(l_lStackCount - 2) = 0
							End If
							l_lStackCount = l_lStackCount - 1
						Case "<>"
							If l_lStackCount - 2 < 0 Then Exit For
							If (ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) <> ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)) Then
								l_sTempStack(l_lStackCount - 2) = -1
							Else
								l_sTempStack(l_lStackCount - 2) = 0
							End If
							l_lStackCount = l_lStackCount - 1
						Case "<"
							If l_lStackCount - 2 < 0 Then Exit For
							If CBool(ThatsNullNum(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) < ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0), 0)) Then
								l_sTempStack(l_lStackCount - 2) = -1
							Else
								l_sTempStack(l_lStackCount - 2) = 0
							End If
							l_lStackCount = l_lStackCount - 1
						Case "<="
							If l_lStackCount - 2 < 0 Then Exit For
							If CBool(ThatsNullNum(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) <= ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0), 0)) Then
								l_sTempStack(l_lStackCount - 2) = -1
							Else
								l_sTempStack(l_lStackCount - 2) = 0
							End If
							l_lStackCount = l_lStackCount - 1
						Case ">"
							If l_lStackCount - 2 < 0 Then Exit For
							If CBool(ThatsNullNum(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) > ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0), 0)) Then
								l_sTempStack(l_lStackCount - 2) = -1
							Else
								l_sTempStack(l_lStackCount - 2) = 0
							End If
							l_lStackCount = l_lStackCount - 1
						Case ">="
							If l_lStackCount - 2 < 0 Then Exit For
							If CBool(ThatsNullNum(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0) >= ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0), 0)) Then
								l_sTempStack(l_lStackCount - 2) = -1
							Else
								l_sTempStack(l_lStackCount - 2) = 0
							End If
							l_lStackCount = l_lStackCount - 1
						Case "INT"
							If l_lStackCount - 1 < 0 Then Exit For
							' INT takes one operand and replaces it in place, so the stack size is
							' unchanged.
							l_sTempStack(l_lStackCount - 1) = Int(ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0))
						Case "ROUND"
							If l_lStackCount - 2 < 0 Then Exit For
							' ROUND, ROUNDDOWN and ROUNDUP take the value first, then the number
							' of digits: ROUND(X,1) arrives as X 1 ROUND.
							l_sTempStack(l_lStackCount - 2) = Round(CDbl(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0)), ThatsNullInt(l_sTempStack(l_lStackCount - 1)))
							l_lStackCount = l_lStackCount - 1
						Case "ROUNDDOWN"
							If l_lStackCount - 2 < 0 Then Exit For
							l_sTempStack(l_lStackCount - 2) = GW_RoundDown(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0), ThatsNullInt(l_sTempStack(l_lStackCount - 1)))
							l_lStackCount = l_lStackCount - 1
						Case "ROUNDUP"
							If l_lStackCount - 2 < 0 Then Exit For
							l_sTempStack(l_lStackCount - 2) = RoundUp(ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0), ThatsNullInt(l_sTempStack(l_lStackCount - 1)))
							l_lStackCount = l_lStackCount - 1
						Case "IF"
							If l_lStackCount - 3 < 0 Then Exit For
							' IF takes the condition, then-value and else-value, and any non-zero
							' condition picks the then-value. IF(2>1,10,20) gives 10. Both values
							' are computed before IF is reached.
							l_sTempStack(l_lStackCount - 3) = IIf(CBool(ThatsNullNum(l_sTempStack(l_lStackCount - 3), 0)), ThatsNullNum(l_sTempStack(l_lStackCount - 2), 0), ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0))
							l_lStackCount = l_lStackCount - 2
						Case Else
							'指定されたファンクションがなかった
							mbErrorFormula = True
							Exit For
					End Select
				End If
			End If
		Next i

		'正常な処理
		If i > UBound(sT) Then
			'答えを返す
			CalcRPN = ThatsNullNum(l_sTempStack(l_lStackCount - 1), 0)
		Else
			'エラー発生（答えとして0を返す）
			CalcRPN = 0
		End If

	End Function
	
	'計算
	Public Function Calc() As String
		' Returns an empty string when every formula evaluates cleanly, otherwise ',式n' for each
		' failing slot n, e.g. ',式0,式3'. For each item it runs the formulas in slot order, reads
		' 答え, compares it with the header price and fills the second-price fields.
		On Error Resume Next
		Dim bSuc As Boolean
		Dim i1, i2 As Integer 'Ｌ：ループカウンタ

		Calc = ""
		For i1 = 0 To UBound(muSub)
			' Each item starts with a fresh table holding only 答え at 0. Variables are therefore
			' shared between one item's formulas but never between items, and an item with no
			' formulas gets a calculated price of 0.
			mlVariableCount = 1
			ReDim muVariable(0)
			muVariable(0).sName = "答え"
			
			For i2 = 0 To 10
				If Len(muSub(i1).sFormula(i2)) > 0 Then
					' The formula is passed by reference, so CalcFormula writes the normalized
					' text (uppercase, narrow, spaces removed, × and ÷ replaced) back into
					' sFormula and fills sFormulaString. mnMitIndex(0) picks the price column for
					' names in the formula.
					If CalcFormula(muSub(i1).sFormula(i2), mnMitIndex(0), i1, muSub(i1).sFormulaString(i2)) Then
						Calc = Calc & ",式" & CStr(i2)
					End If
				End If
			Next i2
			' The comparison price comes from column mnMitIndex(1). For 現場管理費計 (code 2999) the
			' price of code 2010 is added, as in ConvertConstValue.
			muSub(i1).cCheckPrice = GetHeadData(GetHeadName2Recode(muSub(i1).sCompareIndex), IIf(GetHeadName2Recode(muSub(i1).sCompareIndex) = "2999", "2010", ""), mnMitIndex(1))
			muSub(i1).cCalcPrice = GetVariableData("答え")
			bSuc = False
			' The header price is on the left. With '<=', 900000 <= 1000000 holds, so sAnswer
			' takes the stored answer. Any other operator text, including '=' or empty, leaves
			' bSuc False and sAnswer empty.
			Select Case muSub(i1).sCompareFormula
				Case ">="
					bSuc = (muSub(i1).cCheckPrice >= muSub(i1).cCalcPrice)
				Case ">"
					bSuc = (muSub(i1).cCheckPrice > muSub(i1).cCalcPrice)
				Case "<="
					bSuc = (muSub(i1).cCheckPrice <= muSub(i1).cCalcPrice)
				Case "<"
					bSuc = (muSub(i1).cCheckPrice < muSub(i1).cCalcPrice)
			End Select
			If bSuc Then
				muSub(i1).sAnswer = muSub(i1).sCompareAnswer
			Else
				muSub(i1).sAnswer = ""
			End If
			
			' Tax factor from the rate in percent: 10 gives 1.1.
			Dim dSyouhizei As Decimal = CType(1 + gcSyouhizei * 0.01, Decimal)
			Select Case GetHeadName2Recode(muSub(i1).sCompareIndex)
				Case "4000"
					'工事価格(税抜)
					muSub(i1).sCompareIndex2 = GetHeadRecode2Name("5000")
					' For a tax-excluded target, the second price is the truncated tax-included
					' amount: 1,000,000 × 1.1 gives 1,100,000. For targets other than 4000 and
					' 5000 the two second-price fields keep what they held.
					muSub(i1).cCalcPrice2 = Int(muSub(i1).cCalcPrice * dSyouhizei)
				Case "5000"
					'工事費計（税込）
					muSub(i1).sCompareIndex2 = GetHeadRecode2Name("4000")
					' For a tax-included target it divides and truncates, then adds 1 at a time
					' (at most 105 times) until truncating value × factor gives the calculated
					' price exactly. With 1.1 and 1,100,001: the division truncates to 1,000,000,
					' and 1,000,000 × 1.1 = 1,100,000 is short. Then 1,000,001 × 1.1 = 1,100,001.1
					' truncates to the target, so 1,000,001 is kept. If no value matches, the last
					' one tried stays.
					muSub(i1).cCalcPrice2 = Int(muSub(i1).cCalcPrice / dSyouhizei)
					If Int(muSub(i1).cCalcPrice2 * dSyouhizei) < muSub(i1).cCalcPrice Then
						i2 = 1
						Do 
							muSub(i1).cCalcPrice2 = muSub(i1).cCalcPrice2 + 1
							If Int(muSub(i1).cCalcPrice2 * dSyouhizei) = muSub(i1).cCalcPrice Then Exit Do
							i2 = i2 + 1
						Loop While i2 <= 105
					End If
			End Select
		Next i1
		
	End Function
	
	'１式の計算
	Private Function CalcFormula(ByRef sFormula As String, _
	                             ByVal nMitIndex As Integer, _
	                             ByVal lSubIndex As Integer, _
	                             ByRef sFomulaCalced As String _
	                             ) As Boolean
		' Runs one formula through the pipeline, where order matters. MakeVariable must remove
		' 'NAME =' before ConvertConstValue, or a known variable name would already be a number
		' and the assignment would go unseen. It must also precede ConvertInfix2RP, so that any
		' remaining '=' is a comparison. Returns True when an error was raised or flagged.
		On Error Resume Next
		Dim sAnswerVariableName As String
		Dim cAnswer As Decimal
		Dim sIn As String()
		Dim sOut As String()
		
		' Reset for each formula, so a flag from an earlier formula is not reported again.
		mbErrorFormula = False
		sFormula = Replace(sFormula, "×", "*")
		sFormula = Replace(sFormula, "÷", "/")
		' Uppercase plus narrow makes function names, full-width digits, brackets and katakana
		' match the half-width tables, which is why ｲﾒｰｼﾞｱｯﾌﾟ経費 is written in half-width katakana.
		sFormula = Replace(StrConv(sFormula, VbStrConv.Uppercase Or VbStrConv.Narrow), " ", "")
		' Equal lengths after removing every '(' or every ')' mean equal counts. A mismatch is
		' flagged, but evaluation still runs.
		If Len(Replace(sFormula, "(", "")) <> Len(Replace(sFormula, ")", "")) Then
			mbErrorFormula = True
		End If
		Call GetInfixArray(sFormula, sIn)
		Call AddProcBracket(sIn)
		sAnswerVariableName = MakeVariable(sIn)
		Call ConvertConstValue(sIn, nMitIndex, lSubIndex)
		Call ConvertConstFomulaString(sFomulaCalced, sFormula, nMitIndex, lSubIndex)
		Call ConvertInfix2RP(sIn, sOut)
		cAnswer = CalcRPN(sOut)
		Call SetVariable(sAnswerVariableName, cAnswer)
		If (Err.Number Or mbErrorFormula) <> 0 Then
			CalcFormula = True
			Err.Clear()
		End If
	End Function
	
	'関数名の次の括弧が無い場合、関数の名前から次の関数が来るまでの数字を取り出し
	'括弧を付け加える
	Private Sub AddProcBracket(ByRef sIn() As String)
		' Rewrites each ROUND, ROUNDDOWN, ROUNDUP and IF call so that every argument is its own
		' bracket group and the commas disappear: IF(A,B,C) becomes IF ( ( A ) ( B ) ( C ) ). A
		' comma left for ConvertInfix2RP would be treated as an operand and flagged by CalcRPN.
		' INT takes one argument and is left alone.
		On Error Resume Next
		Dim i As Integer = 0
		' UBound is read on every pass because AddProcBracket2 grows the array; nested calls are
		' reached later in the same walk.
		Do While i <= UBound(sIn)
			Select Case sIn(i)
				Case "ROUND", "ROUNDDOWN", "ROUNDUP", "IF"
					Call AddProcBracket2(sIn, i + 1)
			End Select
			i = i + 1
		Loop
	End Sub
	'
	'括弧の補助
	'
	Private Sub AddProcBracket2(ByRef sIn() As String, ByVal lStartCount As Integer)
		' lStartCount is the position just after the function name. It inserts '(' there, then
		' walks the original brackets. At depth 1 each ',' becomes ') (', and when the call's own
		' bracket closes a further ')' is added. Commas at deeper levels are left for the inner
		' call's own pass. If the name is not followed by '(', the walk stops at once.
		On Error Resume Next
		Dim i, j, nBracketCount As Integer
		
		ReDim Preserve sIn(UBound(sIn) + 1)
		For j = UBound(sIn) - 1 To lStartCount Step -1
			sIn(j + 1) = sIn(j)
		Next j
		sIn(lStartCount) = "("
		lStartCount = lStartCount + 1
		i = lStartCount
		Do While i <= UBound(sIn)
			Select Case sIn(i)
				Case ","
					If nBracketCount = 1 Then
						ReDim Preserve sIn(UBound(sIn) + 1)
						For j = UBound(sIn) - 1 To i Step -1
							sIn(j + 1) = sIn(j)
						Next j
						sIn(i) = ")"
						sIn(i + 1) = "("
						i = i + 1
					End If
				Case "("
					nBracketCount = nBracketCount + 1
				Case ")"
					nBracketCount = nBracketCount - 1
					If nBracketCount = 0 Then
						ReDim Preserve sIn(UBound(sIn) + 1)
						For j = UBound(sIn) - 1 To i Step -1
							sIn(j + 1) = sIn(j)
						Next j
						sIn(i + 1) = ")"
						i = i + 1
					End If
			End Select
			If nBracketCount < 1 Then Exit Sub
			i = i + 1
		Loop
		
	End Sub
	
	'変数に値をセットする
	Private Sub SetVariable(ByRef sAnswerVariableName As String, ByVal cAnswer As Decimal)
		' Stores a result under a name that MakeVariable has registered; a name not in the table
		' is dropped. 答え is found in slot 0.
		On Error Resume Next
		Dim i As Integer
		For i = 0 To mlVariableCount - 1
			If muVariable(i).sName = sAnswerVariableName Then
				muVariable(i).cAnswer = cAnswer
				Exit For
			End If
		Next i
		
	End Sub
	
	'左辺の変数名を調べ変数表をつくり
	'変数の項目を省く
	Private Function MakeVariable(ByRef sIn() As String) As String
		' Treats 'NAME = ...' as an assignment when there are at least three tokens, the first is
		' not numeric and the second is '='. For example, X=A+1 returns X and leaves A + 1.
		' Otherwise it returns 答え and leaves the tokens unchanged. A new name is appended with
		' value 0, so X=X+1 gives 1 the first time and then counts up in later formulas of the
		' same item.
		On Error Resume Next
		Dim lVariableIndex As Integer
		MakeVariable = "答え"
		If UBound(sIn) > 1 Then
			If Not (IsNumeric(sIn(0))) And (sIn(1) = "=") Then
				MakeVariable = sIn(0)
				'この変数が既に使用されていないかの調査
				For lVariableIndex = 0 To mlVariableCount - 1
					If muVariable(lVariableIndex).sName = sIn(0) Then Exit For
				Next lVariableIndex
				
				If lVariableIndex > mlVariableCount - 1 Then
					mlVariableCount = mlVariableCount + 1
					ReDim Preserve muVariable(mlVariableCount - 1)
					muVariable(mlVariableCount - 1).sName = sIn(0)
				End If
				
				'変数名と"="を取り除く
				For lVariableIndex = 0 To UBound(sIn) - 2
					sIn(lVariableIndex) = sIn(lVariableIndex + 2)
				Next lVariableIndex
				ReDim Preserve sIn(UBound(sIn) - 2)
			End If
		End If
	End Function
	
	'文字列の置き換え
	'"Recode" = 2.0 "1998/01/31" 文字列　=　単価　見積書行登録工事区分
	Private Sub ConvertConstValue(ByRef sIn() As String, ByVal nMitIndex As Integer, ByVal lSubIndex As Integer)
		' Replaces tokens with numbers in three passes. Header names become their price in column
		' nMitIndex. Input references (入力1 to 入力3, or the input's own narrowed name) become the
		' stored value, with empty giving 0. Variable names become their current value. A token
		' replaced in an earlier pass is a number afterwards, so a header name wins over an input
		' or variable of the same name.
		On Error Resume Next
		Dim i As Integer, ii As Integer 'Ｌ：ループカウンタ
		Dim sTemp As String = ""
		Dim sTemp2 As String = ""
		Dim sTemp3 As String = ""
		
		' The short names 工事価格 and 工事費計 need no entries here because GetInfixArray has already
		' expanded them to the full names.
		For i = 0 To 16
			Select Case i
				Case 0
					'"直接工事費計"
					sTemp = "直接工事費計"
					sTemp2 = "1000"
					sTemp3 = ""
				Case 1
					'"共通仮設費"
					sTemp = "共通仮設費"
					sTemp2 = "1999"
					sTemp3 = ""
				Case 2
					'"共通仮設費積上分"
					sTemp = "共通仮設費積上分"
					sTemp2 = "1003"
					sTemp3 = ""
				Case 3
					'"共通仮設費率分"
					sTemp = "共通仮設費率分"
					sTemp2 = "1001"
					sTemp3 = ""
				Case 4
					'"イメージアップ経費"
					sTemp = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
					sTemp2 = "1002"
					sTemp3 = ""
				Case 5
					'"純工事費"
					sTemp = "純工事費"
					sTemp2 = "2000"
					sTemp3 = ""
				Case 6
					'"現場管理費計"
					sTemp = "現場管理費計"
					sTemp2 = "2999"
					' 現場管理費計 is the sum of codes 2999 and 2010.
					sTemp3 = "2010"
				Case 7
					'"現場管理費積上分"
					sTemp = "現場管理費積上分"
					sTemp2 = "2003"
					sTemp3 = ""
				Case 8
					'"現場管理費"
					sTemp = "現場管理費"
					sTemp2 = "2001"
					sTemp3 = ""
				Case 9
					'"工事原価"
					sTemp = "工事原価"
					sTemp2 = "3000"
					sTemp3 = ""
				Case 10
					'"一般管理費等計"
					sTemp = "一般管理費等計"
					sTemp2 = "3999"
					sTemp3 = ""
				Case 11
					'"一般管理費等積上分"
					sTemp = "一般管理費等積上分"
					sTemp2 = "3003"
					sTemp3 = ""
				Case 12
					'"一般管理費等"
					sTemp = "一般管理費等"
					sTemp2 = "3001"
					sTemp3 = ""
				Case 13
					'"工事価格（税抜）"
					sTemp = "工事価格（税抜）"
					sTemp2 = "4000"
					sTemp3 = ""
				Case 14
					'"消費税相当額"
					sTemp = "消費税相当額"
					sTemp2 = "4001"
					sTemp3 = ""
				Case 15
					'"工事費計（税込）"
					sTemp = "工事費計（税込）"
					sTemp2 = "5000"
					sTemp3 = ""
				Case 16
					'"消費税係数"
					sTemp = "消費税係数"
					sTemp2 = "消費税係数"
					sTemp3 = ""
			End Select
			
			For ii = 0 To UBound(sIn)
				If sIn(ii) = sTemp Then
					sIn(ii) = GetHeadData(sTemp2, sTemp3, nMitIndex)
				End If
			Next ii
		Next i
		
		'"入力１"
		For i = 0 To 2
			sTemp = "入力" & i + 1
			For ii = 0 To UBound(sIn)
				If sIn(ii) = sTemp Then
					sIn(ii) = ThatsNullNum(muSub(lSubIndex).sInputData(i), 0)
				End If
				
				' The input's name is narrowed to match the narrowed formula text.
				If sIn(ii) = StrConv(muSub(lSubIndex).sInputName(i), VbStrConv.Narrow) Then
					sIn(ii) = ThatsNullNum(muSub(lSubIndex).sInputData(i), 0)
				End If
			Next ii
		Next i
		
		'"この行で計算された"変数
		For i = 0 To mlVariableCount - 1
			For ii = 0 To UBound(sIn)
				If sIn(ii) = muVariable(i).sName Then
					sIn(ii) = muVariable(i).cAnswer
				End If
			Next ii
		Next i
		
	End Sub
	
	'文字列の置き換え
	'"Recode" = 2.0 "1998/02/28" 文字列　=　単価　見積書行登録工事区分
	Private Sub ConvertConstFomulaString(ByRef sFomulaCalced As String, ByVal sFomula As String, ByVal nMitIndex As Integer, ByVal lSubIndex As Integer)
		' Builds a readable copy of the formula with each known name replaced by its value, shown
		' through GetData under FormulaCalc. Unlike ConvertConstValue, it works on raw text rather
		' than tokens, so it also lists 工事価格 and 工事費計 and must replace longer names first.
		On Error Resume Next
		Dim i As Integer, ii As Integer 'Ｌ：ループカウンタ
		Dim sTemp As String = ""
		Dim sTemp2 As String = ""
		Dim sTemp3 As String = ""
		
		Dim lNameLength As Integer
		
		Dim sSplit As String
		Dim sBlanks(1) As String
		
		sFomulaCalced = sFomula
		If Len(sFomulaCalced) > 0 Then
			Dim sArray(,) As String
			
			ReDim sArray(1, 18)
			
			For i = 0 To 18
				Select Case i
					Case 0
						'"直接工事費計"
						sTemp = "直接工事費計"
						sTemp2 = "1000"
						sTemp3 = ""
					Case 1
						'"共通仮設費積上分"
						sTemp = "共通仮設費積上分"
						sTemp2 = "1003"
						sTemp3 = ""
					Case 2
						'"共通仮設費率分"
						sTemp = "共通仮設費率分"
						sTemp2 = "1001"
						sTemp3 = ""
					Case 3
						'"共通仮設費"
						sTemp = "共通仮設費"
						sTemp2 = "1999"
						sTemp3 = ""
					Case 4
						'"イメージアップ経費"
						sTemp = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
						sTemp2 = "1002"
						sTemp3 = ""
					Case 5
						'"純工事費"
						sTemp = "純工事費"
						sTemp2 = "2000"
						sTemp3 = ""
					Case 6
						'"現場管理費計"
						sTemp = "現場管理費計"
						sTemp2 = "2999"
						sTemp3 = "2010"
					Case 7
						'"現場管理費積上分"
						sTemp = "現場管理費積上分"
						sTemp2 = "2003"
						sTemp3 = ""
					Case 8
						'"現場管理費"
						sTemp = "現場管理費"
						sTemp2 = "2001"
						sTemp3 = ""
					Case 9
						'"工事原価"
						sTemp = "工事原価"
						sTemp2 = "3000"
						sTemp3 = ""
					Case 10
						'"一般管理費等計"
						sTemp = "一般管理費等計"
						sTemp2 = "3999"
						sTemp3 = ""
					Case 11
						'"一般管理費等積上分"
						sTemp = "一般管理費等積上分"
						sTemp2 = "3003"
						sTemp3 = ""
					Case 12
						'"一般管理費等"
						sTemp = "一般管理費等"
						sTemp2 = "3001"
						sTemp3 = ""
					Case 13
						'"工事価格（税抜）"
						sTemp = "工事価格（税抜）"
						sTemp2 = "4000"
						sTemp3 = ""
					Case 14
						'"消費税相当額"
						sTemp = "消費税相当額"
						sTemp2 = "4001"
						sTemp3 = ""
					Case 15
						'"工事費計（税込）"
						sTemp = "工事費計（税込）"
						sTemp2 = "5000"
						sTemp3 = ""
					Case 16
						'"工事価格"
						sTemp = "工事価格"
						sTemp2 = "4000"
						sTemp3 = ""
					Case 17
						'"工事費計"
						sTemp = "工事費計"
						sTemp2 = "5000"
						sTemp3 = ""
					Case 18
						'"消費税係数"
						sTemp = "消費税係数"
						sTemp2 = "消費税係数"
						sTemp3 = ""
				End Select
				sArray(0, i) = sTemp
				sArray(1, i) = GetHeadData(sTemp2, sTemp3, nMitIndex)
			Next i
			
			'"この行で計算された"変数
			For i = 0 To UBound(muVariable)
				' Adds every variable of the current item, including 答え and the target just
				' registered by MakeVariable, with its value from before this formula runs.
				ReDim Preserve sArray(1, UBound(sArray, 2) + 1)
				sArray(0, UBound(sArray, 2)) = muVariable(i).sName
				sArray(1, UBound(sArray, 2)) = muVariable(i).cAnswer
			Next i
			
			'"入力１"
			For i = 0 To 2
				sTemp = "入力" & i + 1
				ReDim Preserve sArray(1, UBound(sArray, 2) + 1)
				sArray(0, UBound(sArray, 2)) = sTemp
				sArray(1, UBound(sArray, 2)) = ThatsNullNum(muSub(lSubIndex).sInputData(i), 0)
				If Len(muSub(lSubIndex).sInputName(i)) > 0 Then
					'入力値の名称
					ReDim Preserve sArray(1, UBound(sArray, 2) + 1)
					sArray(0, UBound(sArray, 2)) = muSub(lSubIndex).sInputName(i)
					sArray(1, UBound(sArray, 2)) = ThatsNullNum(muSub(lSubIndex).sInputData(i), 0)
				End If
			Next i
			For i = 0 To UBound(sArray, 2)
				' Names are narrowed to match the narrowed formula text, so 工事価格（税抜） becomes
				' 工事価格(税抜).
				sArray(0, i) = StrConv(sArray(0, i), VbStrConv.Narrow)
			Next i
			
			lNameLength = 0
			For i = 0 To UBound(sArray, 2)
				If lNameLength < Len(sArray(0, i)) Then
					lNameLength = Len(sArray(0, i))
				End If
			Next i
			
			If lNameLength > 0 Then
				'"=" で分割
				If InStr(sFomulaCalced, "=") Then
					' Only the text before the first '=' is checked, and it is kept as the left
					' side when it is a known name, so X=A+1 keeps X. For a comparison such as
					' A<=B the part A< matches nothing, so the whole text is substituted.
					sSplit = Split(sFomulaCalced, "=")(0)
					For i = 0 To UBound(sArray, 2)
						If sArray(0, i) = sSplit Then Exit For
					Next i
					If i > UBound(sArray, 2) Then
						sBlanks(0) = ""
						sBlanks(1) = sFomulaCalced
					Else
						sBlanks(0) = sSplit
						sBlanks(1) = Mid(sFomulaCalced, InStr(sFomulaCalced, "=") + 1)
					End If
				Else
					sBlanks(0) = ""
					sBlanks(1) = sFomulaCalced
				End If
				
				' Longer names go first so that a name containing a shorter one, such as 共通仮設費積上分
				' containing 共通仮設費, is replaced whole before the shorter name can cut into it.
				For i = lNameLength To 1 Step -1
					For ii = 0 To UBound(sArray, 2)
						If Len(sArray(0, ii)) = i Then
							sBlanks(1) = Replace(sBlanks(1), sArray(0, ii), sArray(1, ii))
						End If
					Next ii
				Next i
				' A non-zero length means a left side was kept, which gives text such as X =
				' 1500+20.
				If Len(sBlanks(0)) Then
					sFomulaCalced = sBlanks(0) & " = " & sBlanks(1)
				Else
					sFomulaCalced = sBlanks(1)
				End If
			End If
		End If
		
	End Sub
	
	'見積書の項目コード（Index）
	Private Function GetHeadName2Recode(ByVal s As String) As String
		' Maps an item name to its header code, accepting a few bracketed spellings as well. Any
		' other text gives an empty string.
		On Error Resume Next
		GetHeadName2Recode = ""
		Select Case s
			Case "直接工事費計"
				GetHeadName2Recode = "1000"
			Case "共通仮設費"
				GetHeadName2Recode = "1999"
			Case "共通仮設費積上分", "共通仮設費 (積上分)"
				GetHeadName2Recode = "1003"
			Case "共通仮設費率分", "共通仮設費 (率計上)"
				GetHeadName2Recode = "1001"
			Case "ｲﾒｰｼﾞｱｯﾌﾟ経費"
				GetHeadName2Recode = "1002"
			Case "純工事費"
				GetHeadName2Recode = "2000"
			Case "現場管理費計"
				GetHeadName2Recode = "2999"
			Case "現場管理費積上分", "現場管理費（積上分）"
				GetHeadName2Recode = "2003"
			Case "現場管理費"
				GetHeadName2Recode = "2001"
			Case "工事原価"
				GetHeadName2Recode = "3000"
			Case "一般管理費等計"
				GetHeadName2Recode = "3999"
			Case "一般管理費等積上分", "一般管理費等（積上分）"
				GetHeadName2Recode = "3003"
			Case "一般管理費等"
				GetHeadName2Recode = "3001"
			Case "工事価格（税抜）"
				GetHeadName2Recode = "4000"
			Case "消費税相当額"
				GetHeadName2Recode = "4001"
			Case "工事費計（税込）"
				GetHeadName2Recode = "5000"
		End Select
	End Function
	Private Function GetHeadRecode2Name(ByVal sRecode As String) As String
		' Reverse of GetHeadName2Recode, returning only the canonical names; unknown codes give an
		' empty string. Calc uses it for the second target and SetData for TargetRecode.
		On Error Resume Next
		GetHeadRecode2Name = ""
		Select Case sRecode
			Case "1000"
				GetHeadRecode2Name = "直接工事費計"
			Case "1999"
				GetHeadRecode2Name = "共通仮設費"
			Case "1003"
				GetHeadRecode2Name = "共通仮設費積上分"
			Case "1001"
				GetHeadRecode2Name = "共通仮設費率分"
			Case "1002"
				GetHeadRecode2Name = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
			Case "2000"
				GetHeadRecode2Name = "純工事費"
			Case "2999"
				GetHeadRecode2Name = "現場管理費計"
			Case "2003"
				GetHeadRecode2Name = "現場管理費積上分"
			Case "2001"
				GetHeadRecode2Name = "現場管理費"
			Case "3000"
				GetHeadRecode2Name = "工事原価"
			Case "3999"
				GetHeadRecode2Name = "一般管理費等計"
			Case "3003"
				GetHeadRecode2Name = "一般管理費等積上分"
			Case "3001"
				GetHeadRecode2Name = "一般管理費等"
			Case "4000"
				GetHeadRecode2Name = "工事価格（税抜）"
			Case "4001"
				GetHeadRecode2Name = "消費税相当額"
			Case "5000"
				GetHeadRecode2Name = "工事費計（税込）"
		End Select
	End Function
	
	'初期化
	Private Sub Class_Initialize_Renamed()
		' Leaves the object empty but usable: one blank item with allocated arrays, no header
		' data, no variables and set index -1. The field is written directly, so LoadData does not
		' run.
		On Error Resume Next
		mlBigIndex = -1
		ReDim muSub(0)
		Call muSub(0).Initialize()
		mlHeadDataCount = 0
		ReDim muHeadData(0)
		muHeadData(0).Initialize()
		mlVariableCount = 0
		ReDim muVariable(0)
	End Sub
	Public Sub New()
		MyBase.New()
		' Two selectors, indexes 0 and 1, both starting at column 0. They must exist before
		' MitIndex is written.
		ReDim mnMitIndex(1)
		Call Class_Initialize_Renamed()
	End Sub
	
	'見積書の工事項目から値を取出す
	Private Function GetHeadData(ByVal sRecode As String, ByVal sRecode2 As String, ByVal nMitIndex As Long) As Decimal
		' Returns the price of code sRecode in column nMitIndex, plus the price of sRecode2 when
		' one is given. A missing code counts as 0, and a column outside 0 to 3 leaves the price 0
		' because the failing statement is skipped.
		On Error Resume Next
		Dim l As Integer
		Dim cPrice, cPrice2 As Decimal
		
		' 消費税係数 is not a header code; it yields 1 + rate/100, e.g. 1.1 for a rate of 10.
		If sRecode = "消費税係数" Then
			GetHeadData = 1 + gcSyouhizei / 100
			Exit Function
		End If
		
		For l = 0 To mlHeadDataCount - 1
			If muHeadData(l).sRecode = sRecode Then
				cPrice = muHeadData(l).cPrice(nMitIndex)
				Exit For
			End If
		Next l
		
		If Len(sRecode2) > 0 Then
			For l = 0 To mlHeadDataCount - 1
				If muHeadData(l).sRecode = sRecode2 Then
					cPrice = cPrice + muHeadData(l).cPrice(nMitIndex)
					Exit For
				End If
			Next l
		End If
		
		' When tax (4001) or the tax-included total (5000) has no price, it is derived from the
		' tax-excluded price (4000) through CalcSyouhizei, with False for 4001 and True for 5000.
		' If 4000 is also 0, the result stays 0.
		If (cPrice = 0) And ((sRecode = "4001") Or (sRecode = "5000")) Then
			cPrice2 = GetHeadData("4000", "", nMitIndex)
			If cPrice2 <> 0 Then
				Select Case sRecode
					Case "4001"
						cPrice = CalcSyouhizei(cPrice2, False)
					Case "5000"
						cPrice = CalcSyouhizei(cPrice2, True)
				End Select
			End If
		End If
		
		GetHeadData = cPrice
	End Function
	
	'処理中に出現した変数の値の一覧を取り出す[第一当りの計算]
	Private Function GetVariableData(ByRef sName As String) As Decimal
		' Returns the value of a variable of the current item, or 0 for an unknown name.
		On Error Resume Next
		Dim lVariableIndex As Integer
		
		For lVariableIndex = 0 To mlVariableCount - 1
			If muVariable(lVariableIndex).sName = sName Then
				GetVariableData = muVariable(lVariableIndex).cAnswer
				Exit For
			End If
		Next lVariableIndex
		
	End Function
	
	'読込を行う（ミニ内訳重量のデータを返す）
	Public Function GetData(ByRef sCode As String, Optional ByVal lSubIndex As Integer = 0, Optional ByVal lVariableIndex As Integer = 0) As String
		' Item indexes here are 1-based: lSubIndex is reduced by one, so 1 reads the first item.
		' lVariableIndex is used only by FormulaCalc, as the formula slot. Unknown codes and
		' out-of-range items give an empty string, and Decimal fields come back as text.
		On Error Resume Next
		GetData = ""
		lSubIndex = lSubIndex - 1
		Select Case UCase(sCode)
			Case UCase("MainName")
				'MAIN工事名称
				GetData = msMainName
			Case UCase("SubName")
				'小工事名称
				GetData = muSub(lSubIndex).sSubName
			Case UCase("CompareTarget")
				'判定項目コード
				GetData = muSub(lSubIndex).sCompareIndex
			Case UCase("CompareAnswer")
				'判定した答え
				GetData = muSub(lSubIndex).sCompareAnswer
			Case UCase("CompareFormula")
				'判定する条件
				GetData = muSub(lSubIndex).sCompareFormula
			Case UCase("CompareTargetRecode")
				'判定項目コード２行目の値
				GetData = GetHeadName2Recode(muSub(lSubIndex).sCompareIndex)
			Case UCase("FormulaCalc")
				'計算した答え
				GetData = muSub(lSubIndex).sFormulaString(lVariableIndex)
			' Returns name, value and explanation joined by tabs, the same layout that SetData
			' splits.
			Case UCase("InputValue1")
				'入力値
				GetData = muSub(lSubIndex).sInputName(0) & vbTab & muSub(lSubIndex).sInputData(0) & vbTab & muSub(lSubIndex).sInputExplain(0)
			Case UCase("InputValue2")
				'入力値
				GetData = muSub(lSubIndex).sInputName(1) & vbTab & muSub(lSubIndex).sInputData(1) & vbTab & muSub(lSubIndex).sInputExplain(1)
			Case UCase("InputValue3")
				'入力値
				GetData = muSub(lSubIndex).sInputName(2) & vbTab & muSub(lSubIndex).sInputData(2) & vbTab & muSub(lSubIndex).sInputExplain(2)
			Case UCase("TargetPrice")
				'判定した値段
				GetData = muSub(lSubIndex).cCheckPrice
			Case UCase("CalcPrice")
				'計算した値段
				GetData = muSub(lSubIndex).cCalcPrice
			Case UCase("Answer")
				'判定した結果（工事名）
				GetData = muSub(lSubIndex).sAnswer
			Case UCase("CompareTarget2")
				'2番目の工事区分
				GetData = muSub(lSubIndex).sCompareIndex2
			Case UCase("CalcPrice2")
				'2番目の工事区分の金額
				GetData = muSub(lSubIndex).cCalcPrice2
		End Select
	End Function
	
	'書込みを行う（インデックスに対してその値を書き込む）
	Public Sub SetData(ByVal sCode As String, ByVal lSubIndex As Integer, ByVal sValue As String, Optional ByVal lFormulaIndex As Integer = 0)
		' Unlike GetData, lSubIndex is used as given, so 0 writes the first item. lFormulaIndex
		' picks formula slot 0 to 10. Out-of-range indexes and unknown codes change nothing.
		On Error Resume Next
		Dim sTemp() As String
		Select Case UCase(sCode)
			Case UCase("MainName")
				'MAIN工事名称
				msMainName = sValue
			Case UCase("SubName")
				'小工事名称
				muSub(lSubIndex).sSubName = sValue
			Case UCase("Formula")
				'計算式
				muSub(lSubIndex).sFormula(lFormulaIndex) = sValue
			Case UCase("TargetIndex")
				'判定項目コード
				muSub(lSubIndex).sCompareIndex = sValue
			Case UCase("CompareAnswer")
				'判定した答え
				muSub(lSubIndex).sCompareAnswer = sValue
			Case UCase("CompareFormula")
				'判定する条件
				muSub(lSubIndex).sCompareFormula = sValue
			' Stores the name for the given code; an unknown code stores an empty string.
			Case UCase("TargetRecode")
				'判定項目コード２行目の値
				muSub(lSubIndex).sCompareIndex = GetHeadRecode2Name(sValue)
			Case UCase("InputValue1")
				'入力値
				sTemp = Split(sValue, vbTab)
				' VbTabで分割を行う
				ReDim Preserve sTemp(2)
				' ReDim Preserve pads the split result to three parts and drops any beyond. A
				' value with a single tab, such as a name then 120, sets the name and value and
				' leaves the explanation empty.
				muSub(lSubIndex).sInputName(0) = sTemp(0)
				muSub(lSubIndex).sInputData(0) = sTemp(1)
				muSub(lSubIndex).sInputExplain(0) = sTemp(2)
			Case UCase("InputValue2")
				'入力値
				sTemp = Split(sValue, vbTab)
				' VbTabで分割を行う
				ReDim Preserve sTemp(2)
				muSub(lSubIndex).sInputName(1) = sTemp(0)
				muSub(lSubIndex).sInputData(1) = sTemp(1)
				muSub(lSubIndex).sInputExplain(1) = sTemp(2)
			Case UCase("InputValue3")
				'入力値
				sTemp = Split(sValue, vbTab)
				' VbTabで分割を行う
				ReDim Preserve sTemp(2)
				muSub(lSubIndex).sInputName(2) = sTemp(0)
				muSub(lSubIndex).sInputData(2) = sTemp(1)
				muSub(lSubIndex).sInputExplain(2) = sTemp(2)
			Case UCase("TargetPrice")
				'判定した値段
				muSub(lSubIndex).cCheckPrice = ThatsNullNum(sValue, 0)
			Case UCase("CalcPrice")
				'計算した値段
				muSub(lSubIndex).cCalcPrice = ThatsNullNum(sValue, 0)
			Case UCase("Answer")
				'判定した結果（工事名）
				muSub(lSubIndex).sAnswer = sValue
		End Select
	End Sub
	
	'判定文字
	Private Function CheckStandardWord(ByVal s As String) As String
		' Expands the short names 工事価格 and 工事費計 to their full tax-marked names; any other text is
		' returned unchanged.
		On Error Resume Next
		Select Case s
			Case "工事価格"
				s = "工事価格（税抜）"
			Case "工事費計"
				s = "工事費計（税込）"
		End Select
		CheckStandardWord = s
		If Err.Number Then Err.Clear()
	End Function
End Class

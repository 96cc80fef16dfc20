Imports Xunit
Imports C1.Win.C1FlexGrid
Imports prjMinPrice

' The main window's ③積上経費, ④経費補正 and ⑤制限価格基準選択, run from frmHead as a user runs them, after ①工事情報
' (直接工事費 or 予定価格) and ②経費条件 (都市機構 土木工事 as it opens), on the library File\Standard\LpExp.mdb.
Public Class MinPriceJobTests

	''' <summary>
	''' Starts 001 as its My.Application does and runs steps on the UI thread once the window is shown. Each window that then
	''' comes on top gets the next answer (posted, so that a window it opens is answered too); a window no answer expects is
	''' noted in the returned list and closed, and the question on closing (discard the input?) is answered Yes.
	''' </summary>
	Private Shared Function Run(ByVal steps As Action(Of frmHead), ByVal ParamArray answers() As KeyValuePair(Of Type, Action(Of Form))) As List(Of String)
		Dim frm As frmHead = prjMinPrice.My.Forms.frmHead
		Dim queue As New Queue(Of KeyValuePair(Of Type, Action(Of Form)))(answers)
		Dim others As New List(Of String), last As Form = Nothing
		Dim watch As New Timer With {.Interval = 150}
		AddHandler watch.Tick, Sub()
								   Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot frm AndAlso f.Visible)
								   If top Is Nothing OrElse top Is last Then Return
								   last = top
								   If queue.Count > 0 AndAlso queue.Peek().Key.IsInstanceOfType(top) Then
									   Dim act As Action(Of Form) = queue.Dequeue().Value
									   top.BeginInvoke(act, top)
								   ElseIf queue.Count = 0 AndAlso top.Text = "確認メッセージ" AndAlso Press(top, "Yes") Then
								   Else
									   others.Add(top.Text & ":" & String.Join(" ", All(top).Select(Function(c) c.Text)))
									   top.Close()
								   End If
							   End Sub
		watch.Start()
		AddHandler frm.Shown, Sub() frm.BeginInvoke(Sub()
													   steps(frm)
													   frm.Close()
												   End Sub)
		prjMinPrice.My.MyProject.Application.Run(New String() {})
		watch.Stop()
		others.AddRange(queue.Select(Function(a) "not shown: " & a.Key.Name))
		Return others
	End Function

	Private Shared Function A(Of T As Form)(ByVal act As Action(Of T)) As KeyValuePair(Of Type, Action(Of Form))
		Return New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(DirectCast(f, T)))
	End Function

	''' <summary>A message box (or any window) answered with the button of that text.</summary>
	Private Shared Function Answer(ByVal button As String) As KeyValuePair(Of Type, Action(Of Form))
		Return A(Of Form)(Sub(f) Assert.True(Press(f, button)))
	End Function

	Private Shared Function Press(ByVal f As Form, ByVal ParamArray texts() As String) As Boolean
		Dim b As Button = All(f).OfType(Of Button)().FirstOrDefault(Function(x) texts.Contains(x.Text))
		If b IsNot Nothing Then b.PerformClick()
		Return b IsNot Nothing
	End Function

	Private Shared Function All(ByVal c As Control) As IEnumerable(Of Control)
		Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(All(k)))
	End Function

	Private Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
		Return All(f).OfType(Of T)().First(Function(c) c.Name = name)
	End Function

	''' <summary>①: 発注者, 工事名, the price and its method (0 直接工事費, 1 予定価格税抜); ②: the second kind, as it opens.</summary>
	Private Shared Function InfoAndExpense(ByVal price As String, ByVal method As Integer) As KeyValuePair(Of Type, Action(Of Form))()
		Return {A(Of dlgInfo)(Sub(d)
								  d.cboOrder.Text = "発注者" : d.txtName.Text = "工事" : d.txtPrice.Text = price
								  d.optMethod(method).Checked = True : d.optAdjustError(0).Checked = True
								  d.cmdOK.PerformClick()
							  End Sub),
				A(Of DlgExpRateSelect)(Sub(d)
										   d.gridExpSelect.Row = 1
										   d.cmdOK.PerformClick()
									   End Sub),
				A(Of formExpCalc)(Sub(d) d.cmdOK.PerformClick())}
	End Function

	''' <summary>The 内訳 rows: ReCode → "name amount".</summary>
	Private Shared Function Shown(ByVal frm As frmHead) As Dictionary(Of String, String)
		Dim d As New Dictionary(Of String, String)
		For r As Integer = frm._GridHead_0.Rows.Fixed To frm._GridHead_0.Rows.Count - 1
			Dim code As String = CStr(frm._GridHead_0(r, 2))
			If code <> "" Then d(code) = CStr(frm._GridHead_0(r, 8)) & " " & CStr(frm._GridHead_1(r * 2 - 1, 3))
		Next
		Return d
	End Function

	''' <summary>The explanation grid, one "label|text" a row.</summary>
	Private Shared Function Explained(ByVal frm As frmHead) As String()
		Return Enumerable.Range(frm.vsgExplain.Rows.Fixed, frm.vsgExplain.Rows.Count - frm.vsgExplain.Rows.Fixed) _
			.Select(Function(r) CStr(frm.vsgExplain(r, 0)) & "|" & CStr(frm.vsgExplain(r, 1))).ToArray()
	End Function

	''' <summary>Types a value into a grid cell and presses Enter.</summary>
	Private Shared Sub Type(ByVal g As C1FlexGrid, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
		g.Select(row, col)
		Assert.True(g.StartEditing())
		g.Editor.Text = text
		Assert.True(g.FinishEditing())
	End Sub

	''' <summary>A key pressed on the grid: its KeyDown, as the control raises it (no window manager here to route typed keys).</summary>
	Private Shared Sub Press(ByVal g As C1FlexGrid, ByVal key As Keys)
		g.Focus()
		GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New KeyEventArgs(key)})
	End Sub

	<Fact>
	Sub 積上経費_AddsTheAmountsUnderTheirHeadsAndTheReverseCalculationKeepsThePrice()
		Dim first As Dictionary(Of String, String) = Nothing, piled As Dictionary(Of String, String) = Nothing, zeroed As Dictionary(Of String, String) = Nothing
		Dim label As String = Nothing
		Dim others = Run(Sub(frm)
							 frm.cmdConstInfo.PerformClick()
							 frm.cmdExpMain.PerformClick()
							 first = Shown(frm)
							 frm.cmdExpTumiage.PerformClick()
							 piled = Shown(frm)
							 label = frm.lblExpTumiage.Text
							 frm.cmdExpTumiage.PerformClick()
							 zeroed = Shown(frm)
						 End Sub,
						 InfoAndExpense("17051000", 1).Concat({
						 A(Of dlgTumiage)(Sub(d)
											  d.txtKPrice.Text = "500000" : d.txtGPrice.Text = "300000" : d.txtIPrice.Text = "200000"
											  d.cmdOK.PerformClick()
										  End Sub),
						 A(Of dlgTumiage)(Sub(d)
											  Assert.Equal("500,000,300,000,200,000", String.Join(",", d.txtKPrice.Text, d.txtGPrice.Text, d.txtIPrice.Text))
											  d.txtKPrice.Text = "0"
											  d.cmdOK.PerformClick()
										  End Sub)}).ToArray())

		Assert.Empty(others)
		Assert.Equal("直接工事費 10,000,000", first("1000"))
		Assert.Equal("工事価格 17,051,000", first("4000"))
		' Each amount is a row under its head; the direct cost found again keeps 工事価格 at the price entered.
		Assert.Equal("共通仮設費積上分 500,000", piled("1101"))
		Assert.Equal("共通仮設費計 1,243,000", piled("1999"))
		Assert.Equal("現場管理費積上分 300,000", piled("2101"))
		Assert.Equal("一般管理費積上分 200,000", piled("3101"))
		Assert.Equal("直接工事費 9,177,000", piled("1000"))
		Assert.Equal("純工事費 10,420,000", piled("2000"))
		Assert.Equal("工事価格 17,051,000", piled("4000"))
		Assert.Equal({"共通仮設費分：500,000円", "現場管理費分：300,000円", "一般管理費分：200,000円"}, label.Replace(vbCr, "").Trim().Split(CChar(vbLf)))
		' A zero takes its row away, and the direct cost takes its share back.
		Assert.False(zeroed.ContainsKey("1101"))
		Assert.Equal("共通仮設費計 773,000", zeroed("1999"))
		Assert.Equal("直接工事費 9,647,000", zeroed("1000"))
		Assert.Equal("工事価格 17,051,000", zeroed("4000"))
	End Sub

	<Fact>
	Sub 経費補正_SavesTheCorrectionsWithTheirLinkedCellsAndRecalculates()
		Dim before As Dictionary(Of String, String) = Nothing, after As Dictionary(Of String, String) = Nothing
		Dim label As String = Nothing, rows As String = Nothing, linked As String = Nothing, again As String = Nothing
		Dim cell As Func(Of C1FlexGrid, String, String) = Function(g, key) CStr(g(g.FindRow(key, 0, g.Cols("Key").Index, True, True, False), "Mit1"))
		Dim others = Run(Sub(frm)
							 frm.cmdConstInfo.PerformClick()
							 frm.cmdExpMain.PerformClick()
							 before = Shown(frm)
							 frm.cmdExpHosei.PerformClick()
							 after = Shown(frm)
							 label = frm.lblExpHosei.Text
							 frm.cmdExpHosei.PerformClick()
						 End Sub,
						 InfoAndExpense("10000000", 0).Concat({
						 A(Of DlgExpOther)(Sub(d)
											   Dim g As C1FlexGrid = d.gridExp
											   rows = String.Join(",", Enumerable.Range(1, g.Rows.Count - 1).Where(Function(r) g.Rows(r).Visible).Select(Function(r) CStr(g(r, "Title"))))
											   ' 支給品費 goes to the hidden 現場管理費 row too; Ctrl+C / Ctrl+V take it on to 共通仮設費の補正額.
											   Type(g, g.FindRow("80,1", 0, g.Cols("Key").Index, True, True, False), g.Cols("Mit1").Index, "500000")
											   linked = cell(g, "81,1")
											   Press(g, Keys.Control Or Keys.C)
											   g.Select(g.FindRow("80,4", 0, g.Cols("Key").Index, True, True, False), g.Cols("Mit1").Index)
											   Press(g, Keys.Control Or Keys.V)
											   g.FinishEditing()
											   d.cmdOK.PerformClick()
										   End Sub),
						 A(Of DlgExpOther)(Sub(d)
											   again = String.Join(",", cell(d.gridExp, "80,1"), cell(d.gridExp, "81,1"), cell(d.gridExp, "80,4"), cell(d.gridExp, "81,2"))
											   d.cmdCancel.PerformClick()
										   End Sub)}).ToArray())

		Assert.Empty(others)
		' The 機器単体費 rows are ONLY:1 (国土交通省) and 現場管理費's 支給品費 is HIDDEN:ALL.
		Assert.Equal("共通仮設費,支給品費,桁等購入費,共通仮設費の補正額,現場管理費,現場管理費の補正額,一般管理費等,一般管理費等の補正額", rows)
		Assert.Equal("500,000", linked)
		Assert.Equal("500,000,500,000,500,000,0", again)
		Assert.Equal("共通仮設費計 796,000", before("1999"))
		' 共通仮設費: 10,000,000 + 500,000 + 500,000 at 200 × 11,000,000^-0.2 = 7.81%; 現場管理費 on 純工事費 + 支給品費.
		Assert.Equal("共通仮設費計 859,000", after("1999"))
		Assert.Equal("現場管理費計 3,526,000", after("2999"))
		Assert.Equal("工事価格 17,292,000", after("4000"))
		Assert.Equal({"共通仮設費：補正あり", "現場管理費：補正あり"}, label.Replace(vbCr, "").Trim().Split(CChar(vbLf)))
	End Sub

	<Fact>
	Sub 制限価格基準選択_EditsTheRuleSetsAndExplainsTheChosenOneOnTheEstimate()
		Dim seen As New List(Of String), shownFirst As String() = Nothing, edited As String() = Nothing, pasted As String() = Nothing
		Dim afterDoubleClick As String() = Nothing, emptySet As String() = Nothing, copied As String = Nothing, unopenedRule As Decimal
		Dim names As Func(Of DlgExpMinPriceList, String) = Function(d) String.Join(",", Enumerable.Range(1, d.grid.Rows.Count - 1).Select(Function(r) CStr(d.grid(r, 1))))
		Dim pick As Action(Of DlgExpMinPriceList, String) = Sub(d, name) d.grid.Row = d.grid.FindRow(name, 1, 1, True, True, False)
		Dim click As Action(Of Control) = Sub(c) GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
		Dim others = Run(Sub(frm)
							 frm.cmdConstInfo.PerformClick()
							 frm.cmdExpMain.PerformClick()
							 frm.cmdMinPrice.PerformClick()
							 shownFirst = Explained(frm)
							 frm.cmdMinPrice.PerformClick()
							 edited = Explained(frm)
							 ' The inputs are edited in place: typed, copied, pasted from a spreadsheet's cells, cut and retyped.
							 Dim g As C1FlexGrid = frm.vsgExplain
							 Dim rate As Integer = g.FindRow("一般管理費等の率", 1, 0, True, True, False)
							 Dim fail As Integer = g.FindRow("失格とする率", 1, 0, True, True, False)
							 Type(g, rate, 1, "0.6")
							 g.Select(rate, 1) : Press(g, Keys.Control Or Keys.C)
							 copied = Clipboard.GetText()
							 Clipboard.SetText("0.65" & vbTab & "0.9" & vbCrLf & "1" & vbTab & "2" & vbCrLf)
							 g.Select(fail, 1) : Press(g, Keys.Control Or Keys.V)
							 g.FinishEditing()
							 pasted = Explained(frm)
							 g.Select(fail, 1) : Press(g, Keys.Control Or Keys.X)
							 g.Editor.Text = "0.7" : g.FinishEditing()
							 g.Select(fail, 1) : Press(g, Keys.Delete)
							 g.FinishEditing()
							 g.Editor.Text = "0.75" : g.FinishEditing()
							 GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {EventArgs.Empty})
							 afterDoubleClick = Explained(frm)
							 frm.cmdMinPrice.PerformClick()
							 emptySet = Explained(frm)
							 frm.cmdMinPrice.PerformClick()
						 End Sub,
						 InfoAndExpense("10000000", 0).Concat({
						 A(Of DlgExpMinPriceList)(Sub(d)
													  seen.Add(names(d))
													  d.cmdOK.PerformClick()
												  End Sub),
						 A(Of DlgExpMinPriceList)(Sub(d)
													  ' A new set comes last and is selected; 上に and 下に move it.
													  d.cmdAdd.PerformClick()
													  Dim added As String = CStr(d.grid(d.grid.Row, 0))
													  Dim at As Func(Of Integer) = Function() d.grid.FindRow(added, 1, 0, True, True, False)
													  seen.Add(String.Join(",", d.grid.Rows.Count - 1 - at(), d.grid(at(), 1)))
													  d.cmdUpper.PerformClick()
													  seen.Add(CStr(d.grid.Rows.Count - 1 - at()))
													  d.grid.Row = at()
													  d.cmdLower.PerformClick()
													  seen.Add(CStr(d.grid.Rows.Count - 1 - at()))
													  pick(d, "低入札価格調査基準（例）")
													  d.cmdCopy.PerformClick()
													  pick(d, "低入札価格調査基準（例）のコピー")
													  d.cmdEdit.PerformClick()
													  d.grid.Row = at()
													  d.cmdDel.PerformClick()
													  seen.Add(names(d))
													  pick(d, "調査基準（編集）")
													  d.cmdOK.PerformClick()
												  End Sub),
						 Answer("Yes"),
						 A(Of DlgExpMinPriceEdit)(Sub(d)
													  Dim list = Find(Of C1FlexGrid)(d, "gridList"), formula = Find(Of C1FlexGrid)(d, "gridFormula"), input = Find(Of C1FlexGrid)(d, "gridInput")
													  seen.Add(String.Join("|", Find(Of TextBox)(d, "txtMainName").Text, list(1, 1), list(2, 1), formula(0, 0), formula(1, 0), input(1, 1), input(1, 2), Find(Of ComboBox)(d, "cboCompareIndex").Text))
													  Find(Of TextBox)(d, "txtMainName").Text = "調査基準（編集）"
													  Type(input, 1, 2, "0.7")
													  ' A line built from the token labels, left open, is painted red; finished, it is not.
													  formula.Select(2, 0)
													  For Each n As Integer In {27, 12, 15, 28, 9, 31}     ' Y ＝ （ X × 入力1
														  click(Find(Of Label)(d, "_lblPrice_" & n))
													  Next
													  formula.FinishEditing()
													  seen.Add(formula(2, 0) & " " & formula.GetCellStyleDisplay(2, 0).ForeColor.Name)
													  Type(formula, 2, 0, CStr(formula(2, 0)) & "）")
													  seen.Add(formula(2, 0) & " " & formula.GetCellStyleDisplay(2, 0).ForeColor.Name)
													  Find(Of ComboBox)(d, "cboCompareIndex").SelectedItem = "共通仮設費 (率計上)"
													  Find(Of Button)(d, "cmdOK").PerformClick()
												  End Sub),
						 Answer("Yes"),
						 A(Of DlgExpMinPriceEdit)(Sub(d)
													  Find(Of TextBox)(d, "txtMainName").Text = "捨てる名前"
													  Find(Of Button)(d, "cmdCancel").PerformClick()
												  End Sub),
						 Answer("Yes"),
						 A(Of DlgExpMinPriceList)(Sub(d)
													  unopenedRule = gclsDbExp.ExecuteScalarNum("SELECT COUNT(*) FROM MinPrice WHERE Mdl=2 AND Big=(SELECT Big FROM MinPrice WHERE Mdl=0 AND Sml=0 AND Text1='調査基準（編集）')")
													  pick(d, "調査基準（編集）")
													  d.cmdDel.PerformClick()
													  seen.Add(names(d))
													  d.cmdAdd.PerformClick()
													  d.cmdOK.PerformClick()
												  End Sub),
						 Answer("Yes"),
						 A(Of DlgExpMinPriceList)(Sub(d)
													  d.cmdDel.PerformClick()
													  seen.Add(names(d))
													  d.cmdCancel.PerformClick()
												  End Sub),
						 Answer("Yes")}).ToArray())

		Assert.Empty(others)
		Assert.Equal({"低入札価格調査基準（例）", "0,（新しい基準）", "1", "0",
					  "低入札価格調査基準（例）のコピー|調査基準価格|失格基準価格|X=直接工事費計*0.97+共通仮設費*0.9+現場管理費計*0.9+一般管理費等計*入力1|答え=INT(X/1000)*1000|一般管理費等の率|0.68|工事価格（税抜）",
					  "Y＝（X×入力1 Red", "Y＝（X×入力1） Black",
					  "低入札価格調査基準（例）,調査基準（編集）", "低入札価格調査基準（例）", "低入札価格調査基準（例）"}, seen)
		' 調査基準価格: 10,000,000×0.97 + 796,000×0.9 + 3,385,000×0.9 + 2,870,000×0.68 = 15,414,500, to 1,000 down; 税込 × 1.1.
		Assert.Equal({"名称|低入札価格調査基準（例）", "基準名|調査基準価格", "一般管理費等の率|0.68", "説明|一般管理費等計に掛ける率",
					  "基準額|工事価格（税抜） = 15,414,000　  工事費計（税込） = 16,955,400　",
					  "計算式|X = 10000000*0.97+796000*0.9+3385000*0.9+2870000*0.68" & vbCrLf & "答え = INT(15414500.00/1000)*1000",
					  "基準名|失格基準価格", "失格とする率|0.8", "基準額|工事価格（税抜） = 13,640,000　  工事費計（税込） = 15,004,000　",
					  "計算式|答え = INT(17051000*0.8/1000)*1000"}, shownFirst)
		Assert.Equal({"名称|調査基準（編集）", "基準名|調査基準価格", "一般管理費等の率|0.7", "説明|一般管理費等計に掛ける率",
					  "基準額|共通仮設費 (率計上) = 15,471,000　",
					  "計算式|X = 10000000*0.97+796000*0.9+3385000*0.9+2870000*0.7" & vbCrLf & "答え = INT(15471900.00/1000)*1000" & vbCrLf & "Y = (15471900.00*0.7)"},
					 edited.Take(6))
		Assert.Equal("0.6", copied)
		Assert.Equal({"一般管理費等の率|0.6", "基準額|共通仮設費 (率計上) = 15,184,000　"}, pasted.Skip(2).Take(3).Where(Function(x) Not x.StartsWith("説明")))
		Assert.Equal({"失格とする率|0.65", "基準額|工事価格（税抜） = 11,083,000　  工事費計（税込） = 12,191,300　"}, pasted.Skip(7).Take(2))
		' After Ctrl+X, Del (an empty input is refused) and 0.75 typed; the editor opened by the double-click is cancelled.
		Assert.Equal({"名称|調査基準（編集）", "失格とする率|0.75", "基準額|工事価格（税抜） = 12,788,000　  工事費計（税込） = 14,066,800　"},
					 {afterDoubleClick(0), afterDoubleClick(7), afterDoubleClick(8)})
		' A new set has no rules yet, and shows none of the set chosen before.
		Assert.Equal({"名称|（新しい基準）"}, emptySet)
		' The rule not opened in the editor is saved back as one part a cell (an empty 入力3 among them), none added.
		Assert.Equal(8D, unopenedRule)
	End Sub

	<Fact>
	Sub ClassMinPrice_ComparesWithTheTargetAsTheEditorNamesIt()
		Dim c As New ClassMinPrice
		c.SetHeadData("1001", 796000D, 0D, 0D, 0D)
		c.SetData("Formula", 0, "答え=共通仮設費率分*0.9")
		c.SetData("TargetIndex", 0, "共通仮設費 (率計上)")
		c.SetData("CompareFormula", 0, ">=")
		c.SetData("CompareAnswer", 0, "△ 注意")
		Assert.Equal("", c.Calc())
		Assert.Equal({"1001", "796000", "716400.0", "△ 注意"}, {c.GetData("CompareTargetRecode", 1), c.GetData("TargetPrice", 1), c.GetData("CalcPrice", 1), c.GetData("Answer", 1)})
	End Sub

	<Fact>
	Sub ClassMinPrice_ComparesInsideIfAndWithTheWholeSiteManagementTotal()
		Dim c As New ClassMinPrice
		c.SetHeadData("1001", 796000D, 0D, 0D, 0D)
		c.SetHeadData("2999", 3385000D, 0D, 0D, 0D)
		c.SetHeadData("2010", 100000D, 0D, 0D, 0D)
		' = inside the brackets of an IF is a comparison, and so is <>.
		c.SetData("Formula", 0, "答え=IF(共通仮設費率分=796000,1,2)+IF(共通仮設費率分=1,10,20)+IF(共通仮設費率分<>796000,100,200)")
		c.SetData("TargetIndex", 0, "現場管理費計")
		c.SetData("CompareFormula", 0, ">=")
		Assert.Equal("", c.Calc())
		' 現場管理費計 is 2999 and 2010 together, as a formula reads it too.
		Assert.Equal({"221", "3485000"}, {c.GetData("CalcPrice", 1), c.GetData("TargetPrice", 1)})
	End Sub

End Class

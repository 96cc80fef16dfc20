Imports Xunit
Imports C1.Win.C1FlexGrid

' The main window's ①工事情報, ②経費条件 (with 冬季 and 機器間接費) and 経費計算式の確認, run from frmHead as a user
' runs them, on the expense library File\Standard\LpExp.mdb. The amounts expected follow from the input and that
' library's rates (bands: Field1 up to Field5, Field2 × amount^Field3 up to Field6; 一般管理費 Field2 × log10 + Field3).
Public Class ExpenseJobTests

	''' <summary>Answers the windows that open, in the order given; the main window's closing question is answered Yes.</summary>
	Private Class Answers
		''' <summary>
		''' Steps are taken strictly in order; each one holds the form type it expects and the
		''' action to run on that form.
		''' </summary>
		Private ReadOnly mSteps As New Queue(Of KeyValuePair(Of Type, Action(Of Form)))
		''' <summary>
		''' Forms already given their step, so a later call for the same open form is answered
		''' without running another step.
		''' </summary>
		Private ReadOnly mShown As New HashSet(Of Form)

		Friend Sub Add(Of T As Form)(ByVal act As Action(Of T))
			' The typed action is wrapped so that one queue can hold steps for different form
			' types.
			mSteps.Enqueue(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(DirectCast(f, T))))
		End Sub

		''' <summary>
		''' Passed to MainWindow.Run as its answer callback; True means the form was taken.
		''' </summary>
		Friend Function Answer(ByVal f As Form) As Boolean
			' A dialog closed and opened again can be the same Form object. Dropping hidden or
			' disposed forms lets its next showing take the next step instead of being skipped.
			mShown.RemoveWhere(Function(x) x.IsDisposed OrElse Not x.Visible)
			If mShown.Contains(f) Then Return True
			' Once every step is used, only the 確認メッセージ question is answered, with Yes or はい.
			If mSteps.Count = 0 Then Return f.Text = "確認メッセージ" AndAlso MainWindow.Press(f, "Yes", "はい")
			' A form of another type is not taken, and the step stays queued for the form it
			' names.
			If Not mSteps.Peek().Key.IsInstanceOfType(f) Then Return False
			mShown.Add(f)
			Dim act As Action(Of Form) = mSteps.Dequeue().Value
			' BeginInvoke runs the step later on the form's thread, once the form is processing
			' messages, rather than inside this callback.
			f.BeginInvoke(act, f)
			Return True
		End Function
	End Class

	''' <summary>The 内訳 rows shown: ReCode → "name amount rate".</summary>
	Friend Shared Function Shown(ByVal frm As prjMinPrice.frmHead) As Dictionary(Of String, String)
		Dim d As New Dictionary(Of String, String)
		' Starts at the first non-fixed row of _GridHead_0, and rows with no ReCode or that are
		' hidden are skipped.
		For r As Integer = frm._GridHead_0.Rows.Fixed To frm._GridHead_0.Rows.Count - 1
			Dim code As String = CStr(frm._GridHead_0(r, 2))
			If code = "" OrElse Not frm._GridHead_0.Rows(r).Visible Then Continue For
			' _GridHead_1 and _GridHead_2 hold two rows for each row of _GridHead_0, so row r
			' reads their row r × 2 − 1 (row 3 reads row 5). Trim drops the space left when the
			' rate is empty, giving e.g. 直接工事費 10,000,000.
			d(code) = (CStr(frm._GridHead_0(r, 8)) & " " & CStr(frm._GridHead_1(r * 2 - 1, 3)) & " " & Trim(CStr(frm._GridHead_2(r * 2 - 1, 1)))).Trim()
		Next
		Return d
	End Function

	''' <summary>
	''' optMethod and optAdjustError are indexed option buttons, and method and adjust choose which
	''' one is checked.
	''' </summary>
	Private Shared Sub Info(ByVal d As prjMinPrice.dlgInfo, ByVal price As String, ByVal method As Integer, ByVal adjust As Integer)
		d.cboOrder.Text = "発注者" : d.txtName.Text = "工事" : d.txtPrice.Text = price
		d.optMethod(method).Checked = True
		d.optAdjustError(adjust).Checked = True
		d.cmdOK.PerformClick()
	End Sub

	Private Shared Sub Pick(ByVal g As C1FlexGrid, ByVal sml As Integer)
		For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
			' The last row whose Sml equals the value is selected; with no match, the grid keeps
			' its current row.
			If CInt(g(r, "Sml")) = sml Then g.Row = r
		Next
	End Sub

	''' <summary>②: the kind chosen in DlgExpRateSelect, then the given settings in formExpCalc and its OK.</summary>
	Private Shared Sub Expense(ByVal a As Answers, ByVal kindRow As Integer, ByVal settings As Action(Of prjMinPrice.formExpCalc))
		' Queues the two dialogs ② opens in turn: the kind list, picked by row, then formExpCalc
		' with the given settings.
		a.Add(Of prjMinPrice.DlgExpRateSelect)(Sub(d)
												  d.gridExpSelect.Row = kindRow
												  d.cmdOK.PerformClick()
											  End Sub)
		a.Add(Of prjMinPrice.formExpCalc)(Sub(d)
											  settings(d)
											  d.cmdOK.PerformClick()
										  End Sub)
	End Sub

	''' <summary>
	''' The two dlgInfo steps answer the first and second cmdConstInfo clicks.
	''' </summary>
	<Fact>
	Sub 工事情報_KeepsTheEnteredValuesTheTaxRateAndTheOrderersEnteredBefore()
		' A fresh orderer name lets the second opening show it as the first remembered entry,
		' whatever earlier runs stored.
		Dim orderer As String = "発注者" & Guid.NewGuid().ToString("N").Substring(0, 6)
		Dim a As New Answers, labels As String = Nothing, tax As Object = Nothing, again As String = Nothing, afterCancel As String = Nothing, heads As Long
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d)
										  d.cboOrder.Text = orderer : d.txtName.Text = "護岸工事" : d.txtPrice.Text = "12345678"
										  d.optMethod(2).Checked = True
										  d.txtTax.Text = "8"
										  d.cmdOK.PerformClick()
									  End Sub)
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d)
										  ' Captures what dlgInfo shows when opened again: the
										  ' remembered orderer, the entered values and the tax
										  ' rate.
										  again = String.Join(",", d.cboOrder.Items(0), d.txtName.Text, d.txtPrice.Text, d.optMethod(2).Checked, d.txtTax.Text)
										  ' The price is changed and then cancelled, so the label
										  ' read afterwards must match the one before.
										  d.txtPrice.Text = "1"
										  d.cmdCancel.PerformClick()
									  End Sub)
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   labels = frm.lblConstInfo.Text
								   heads = prjMinPrice.gclsDataHead.Count
								   ' SetOption row 7 holds the tax rate, stored as entered (8).
								   tax = prjMinPrice.gclsDbSet.ExecuteScalarNum("SELECT Result FROM SetOption WHERE [ID]=7")
								   frm.cmdConstInfo.PerformClick()
								   afterCancel = frm.lblConstInfo.Text
								   ' Puts the rate back to 10, which the other tests' 消費税相当額
								   ' 10.00％ rows expect.
								   prjMinPrice.gclsDbSet.Execute("UPDATE SetOption SET Result=10 WHERE [ID]=7")
							   End Sub, AddressOf a.Answer)

		Assert.Empty(w.Unanswered)
		' optMethod(2) gives the price labelled 税込, shown with thousands separators.
		Assert.Equal("発注者：" & orderer & vbCrLf & "工事名：護岸工事" & vbCrLf & "予定価格：12,345,678円（税込）", labels)
		Assert.Equal(8D, CDec(tax))
		Assert.Equal(orderer & ",護岸工事,12,345,678,True,8", again)
		Assert.Equal(labels, afterCancel)
		' The breakdown saved after ① holds the grid's rows, and there are none yet.
		Assert.Equal(0L, heads)
	End Sub

	<Fact>
	Sub 経費条件_ShowsTheExpensesOfTheChosenConditionsAndCancelKeepsThem()
		Dim a As New Answers, shownAfterOK As Dictionary(Of String, String) = Nothing, book As String = Nothing, afterCancel As Dictionary(Of String, String) = Nothing
		Dim shownFlags As New List(Of Boolean)
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d) Info(d, "10000000", 0, 0))
		Expense(a, 0, Sub(d)
						  Pick(d.grid工種区分, 2)           ' 道路改良工事: 250 × 10,000,000^-0.2 = 9.95%
						  Pick(d.grid工事場所区分, 1)       ' 市街地: +2.00% (共通仮設費), +1.50% (現場管理費)
						  Pick(d.grid前払金割合区分, 3)     ' × 1.04
						  Pick(d.grid契約保障, 2)           ' + 0.04%
						  d.cboKyotuRoundPos0.SelectedIndex = 4 : d.cboKyotuRoundKind0.SelectedIndex = 1   ' 共通仮設費: 10,000円 四捨五入
					  End Sub)
		' A second ② run: the kind list is accepted, then a different 工種区分 is picked and
		' cancelled.
		a.Add(Of prjMinPrice.DlgExpRateSelect)(Sub(d) d.cmdOK.PerformClick())
		a.Add(Of prjMinPrice.formExpCalc)(Sub(d)
											  Pick(d.grid工種区分, 1)
											  d.cmdCancel.PerformClick()
											  ' The kind list comes back after a cancel; it is cancelled too.
											  Dim sel = Application.OpenForms.OfType(Of prjMinPrice.DlgExpRateSelect)().First()
											  ' Clicked through BeginInvoke so it runs after the
											  ' cancel returns, once the kind list has come back.
											  sel.BeginInvoke(Sub() sel.cmdCancel.PerformClick())
										  End Sub)
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   shownAfterOK = Shown(frm)
								   book = frm.lblExpMain.Text
								   ' The breakdown kept for the target price (head -1) stores each row's visibility as 表示. Its
								   ' search sorts, as the program's own (ExpWordDisp) does after RemainPos.
								   prjMinPrice.gclsDataHead.RemainPos()
								   prjMinPrice.gclsDataHead.FindFirstHeadNo(-1)
								   Do While prjMinPrice.gclsDataHead.NoMatch = 0
									   ' ID is the grid row of each stored breakdown row, so 表示 is
									   ' compared with that row's visibility.
									   shownFlags.Add(prjMinPrice.gclsDataHead.表示 = frm._GridHead_0.Rows(prjMinPrice.gclsDataHead.ID).Visible)
									   prjMinPrice.gclsDataHead.FindNextHeadNo(-1)
								   Loop
								   frm.cmdExpMain.PerformClick()
								   afterCancel = Shown(frm)
							   End Sub, AddressOf a.Answer)

		Assert.Empty(w.Unanswered)
		' Worked through: 9.95% + 2.00% = 11.95%, and 10,000,000 × 11.95% = 1,195,000, rounded
		' half up to 10,000 yen as set, gives 1,200,000. Then 11,200,000 × 36.53% = 4,091,360,
		' shown as 4,091,000; 15,291,000 × 20.92% = 3,198,877, shown as 3,198,000; and 10% of
		' 18,489,000 is 1,848,900.
		Assert.Equal("直接工事費 10,000,000", shownAfterOK("1000"))
		Assert.Equal("共通仮設費（率分） 1,200,000 11.95％", shownAfterOK("1001"))
		Assert.Equal("純工事費 11,200,000", shownAfterOK("2000"))
		Assert.Equal("現場管理費（率分） 4,091,000 36.53％", shownAfterOK("2001"))
		Assert.Equal("工事原価 15,291,000", shownAfterOK("3000"))
		Assert.Equal("一般管理費等（率分） 3,198,000 20.92％", shownAfterOK("3001"))
		Assert.Equal("工事価格 18,489,000", shownAfterOK("4000"))
		Assert.Equal("消費税相当額 1,848,900 10.00％", shownAfterOK("4001"))
		Assert.Equal("合計 20,337,900", shownAfterOK("5000"))
		Assert.StartsWith("工種区分：道路改良工事" & vbCrLf & "工事場所区分：市街地" & vbCrLf & "前払金支出割合区分：0%から25%以下" & vbCrLf & "契約保証：金銭的保証を必要とする場合", book)
		' Cancelling the second run leaves every row as the first run set it.
		Assert.Equal(shownAfterOK, afterCancel)
		' NotEmpty makes sure the search found rows, so that the DoesNotContain below checks
		' something.
		Assert.NotEmpty(shownFlags)
		Assert.DoesNotContain(False, shownFlags)
	End Sub

	<Fact>
	Sub 予定価格_FindsTheDirectCostWhoseTotalIsTheEnteredPriceOrTheNearestAsTheAdjustmentSays()
		Dim a As New Answers, lower As Dictionary(Of String, String) = Nothing, adjusted As Dictionary(Of String, String) = Nothing, taxIn As Dictionary(Of String, String) = Nothing
		' Method 1 works back from the entered price, and adjust 0 leaves the difference out.
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d) Info(d, "20000500", 1, 0))
		' An empty settings action keeps the default conditions.
		Expense(a, 0, Sub(d)
					  End Sub)
		' Same price with adjust 1, which puts what is missing into 一般管理費等.
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d) Info(d, "20000500", 1, 1))
		' Method 2 reads 22,000,000 as tax included: 工事価格 20,000,000 plus 10% tax.
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d) Info(d, "22000000", 2, 0))
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   lower = Shown(frm)
								   frm.cmdConstInfo.PerformClick()
								   adjusted = Shown(frm)
								   frm.cmdConstInfo.PerformClick()
								   taxIn = Shown(frm)
							   End Sub, AddressOf a.Answer)

		Assert.Empty(w.Unanswered)
		' Not reachable to the yen (工事価格 is cut to 1,000): the highest direct cost whose price stays below it ...
		Assert.Equal("直接工事費 11,888,792", lower("1000"))
		Assert.Equal("工事価格 20,000,000", lower("4000"))
		' ... or that one with the difference added to 一般管理費等.
		Assert.Equal("直接工事費 11,888,792", adjusted("1000"))
		' 20,000,500 − 20,000,000 = 500 yen, added to 一般管理費等, so 工事価格 equals the entry to the yen.
		Assert.Equal("一般管理費等（率分） 3,317,708 19.89％", adjusted("3001"))
		Assert.Equal("工事価格 20,000,500", adjusted("4000"))
		Assert.Equal("合計 22,000,000", taxIn("5000"))
		Assert.Equal("工事価格 20,000,000", taxIn("4000"))
	End Sub

	<Fact>
	Sub 冬季_AddsTheWinterCorrectionToTheSiteManagementRateAndKeepsTheChoice()
		Dim y As Integer = Today.Year - 1
		Dim a As New Answers, shownAfter As Dictionary(Of String, String) = Nothing, book As String = Nothing, kept As String = Nothing, rate As String = Nothing
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d) Info(d, "10000000", 0, 0))
		a.Add(Of prjMinPrice.DlgExpRateSelect)(Sub(d) d.cmdOK.PerformClick())
		a.Add(Of prjMinPrice.formExpCalc)(Sub(d)
											  d.cmd冬季.PerformClick()
											  d.cmdOK.PerformClick()
										  End Sub)
		' Answers the dialog opened by cmd冬季 in the step before, ahead of that step's cmdOK.
		a.Add(Of prjMinPrice.DlgExpCalcTouki)(Sub(d)
												  d._Opt_1.Checked = True
												  d.cboTiiki.SelectedIndex = 1            ' 東北: winter 12/01 to 03/01
												  d.dtp0.Value = New Date(y, 11, 2)       ' 91 days, 62 of them in winter: 0.68
												  d.dtp1.Value = New Date(y + 1, 1, 31)
												  d.Cbohosei.SelectedIndex = 0            ' × 1.50
												  rate = d.TxtPer.Text
												  d.cmdOK.PerformClick()
											  End Sub)
		a.Add(Of prjMinPrice.DlgExpRateSelect)(Sub(d) d.cmdOK.PerformClick())
		a.Add(Of prjMinPrice.formExpCalc)(Sub(d)
											  ' Opening the dialog again and cancelling it must
											  ' not clear the choice, which the next
											  ' DlgExpCalcTouki step reads back.
											  d.cmd冬季.PerformClick()
											  d.cmdCancel.PerformClick()
											  ' The kind list comes back after a cancel; it is cancelled too.
											  Dim sel = Application.OpenForms.OfType(Of prjMinPrice.DlgExpRateSelect)().First()
											  sel.BeginInvoke(Sub() sel.cmdCancel.PerformClick())
										  End Sub)
		a.Add(Of prjMinPrice.DlgExpCalcTouki)(Sub(d)
												  kept = String.Join(",", d._Opt_1.Checked, d.cboTiiki.Text, d.dtp0.Value.ToString("yyyy/MM/dd"), d.dtp1.Value.ToString("yyyy/MM/dd"), d.TxtPer.Text)
												  d.cmdCancel.PerformClick()
											  End Sub)
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   shownAfter = Shown(frm)
								   book = frm.lblExpMain.Text
								   frm.cmdExpMain.PerformClick()
							   End Sub, AddressOf a.Answer)

		Assert.Empty(w.Unanswered)
		' 0.68 × 1.50 gives the 1.02 read from TxtPer.
		Assert.Equal("1.02", rate)
		Assert.Equal("現場管理費（率分） 3,495,000 32.38％", shownAfter("2001"))
		Assert.Equal("工事価格 17,180,000", shownAfter("4000"))
		' The conditions text names the winter correction.
		Assert.Contains("施工時期補正：冬期補正", book)
		' The reopened dialog shows the same option, region, dates and rate.
		Assert.Equal(String.Join(",", True, "東北", y & "/11/02", y + 1 & "/01/31", "1.02"), kept)
	End Sub

	<Fact>
	Sub 機器間接費_AddsTheEngineersAndTheEquipmentManagementAndTakesTheEquipmentOutOfTheOtherBases()
		Dim a As New Answers, shownAfter As Dictionary(Of String, String) = Nothing
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d) Info(d, "10000000", 0, 0))
		a.Add(Of prjMinPrice.DlgExpRateSelect)(Sub(d) d.cmdOK.PerformClick())
		a.Add(Of prjMinPrice.formExpCalc)(Sub(d)
											  d.chk機器間接費.CheckState = CheckState.Checked
											  d.cmd機器間接費.PerformClick()
											  d.cmdOK.PerformClick()
										  End Sub)
		a.Add(Of prjMinPrice.DlgExpCalcKiki)(Sub(d)
												 ' 一般機械設備 25% of 2 × 40,000 + 3 × 30,000, S.I. 40% of 1 × 40,000; 機器単体費 2.39%
												 d.txtSetubiMan0.Text = "2" : d.txtSetubiMan1.Text = "3" : d.txtSetubiMan2.Text = "1" : d.txtSetubiMan3.Text = "0"
												 d.txtKikiTantai.Text = "5000000"
												 MainWindow.Press(d, "OK")
											 End Sub)
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   shownAfter = Shown(frm)
							   End Sub, AddressOf a.Answer)

		Assert.Empty(w.Unanswered)
		' Worked through: 共通仮設費 is 8.82% of (10,000,000 − 5,000,000) = 441,000, and 現場管理費 is
		' 34.20% of (10,441,000 − 5,000,000) = 1,860,822, shown as 1,860,000; the equipment cost
		' is left out of both bases.
		Assert.Equal("共通仮設費（率分） 441,000 8.82％", shownAfter("1001"))
		Assert.Equal("現場管理費（率分） 1,860,000 34.20％", shownAfter("2001"))
		Assert.Equal("機器間接費 177,000", shownAfter("2010"))
		' 25% of (2 × 40,000 + 3 × 30,000) = 42,500, plus 40% of 40,000 = 16,000, gives 58,500,
		' shown as 58,000. 2.39% of 5,000,000 = 119,500 gives 119,000, and 機器間接費 is their sum,
		' 177,000.
		Assert.Equal("技術者間接費 58,000", shownAfter("2011"))
		Assert.Equal("機器管理費 119,000", shownAfter("2012"))
		Assert.Equal("工事価格 14,095,000", shownAfter("4000"))
	End Sub

	<Fact>
	Sub 経費計算式の確認_ShowsTheKindTheConditionsAndTheFormulasUsed()
		Dim a As New Answers, kind As String = Nothing, items As New List(Of String), formulas As New List(Of String)
		a.Add(Of prjMinPrice.dlgInfo)(Sub(d) Info(d, "10000000", 0, 0))
		' No conditions are changed, so the list below shows the defaults.
		Expense(a, 0, Sub(d)
					  End Sub)
		a.Add(Of prjMinPrice.DlgExpItiran)(Sub(d)
											   kind = d.Lbl省庁.Text
											   For r As Integer = d.gridExp項目.Rows.Fixed To d.gridExp項目.Rows.Count - 1
												   items.Add(d.gridExp項目(r, 0) & "：" & d.gridExp項目(r, 1))
											   Next
											   For r As Integer = d.gridExp式.Rows.Fixed To d.gridExp式.Rows.Count - 1
												   formulas.Add(d.gridExp式(r, 1) & "：" & d.gridExp式(r, 2))
											   Next
											   d.cmdOK.PerformClick()
										   End Sub)
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   ' Opens DlgExpItiran, the last queued step.
								   frm.cmdExpItiran.PerformClick()
							   End Sub, AddressOf a.Answer)

		Assert.Empty(w.Unanswered)
		Assert.Equal("省庁: 国土交通省 土木工事", kind)
		Assert.Equal({"工種区分：河川工事", "工事場所区分：一般地域", "前払金支出割合区分：35%を超え40%以下", "契約保証：保証がない場合",
					  "山地での砂防工事：なし", "大都市補正：なし", "施工時期補正：補正なし"}, items)
		' 10,000,000 × 0.0796 = 796,000. The fifth formula row, 一般管理費等, is 14,181,000 × 0.2024 =
		' 2,870,234, shown as 2,870,000.
		Assert.Equal("共通仮設費（率分）：10,000,000 × ( 0.0796 × 1 ＋ 0 ) ＝ 796,000", formulas(0))
		Assert.Equal("一般管理費等（率分）：14,181,000 × ( 0.2024 × 1 ＋ 0 ) ＝ 2,870,000", formulas(4))
	End Sub

End Class

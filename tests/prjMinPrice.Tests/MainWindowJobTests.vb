Imports Xunit

' The main window's own jobs (新規作成, 保存, 呼び出し, 設定, 印刷, ヘルプ, closing, resizing, scrolling, the header's
' column widths), run from frmHead as a user runs them, on an estimate made with ①工事情報 and ②経費条件.
Public Class MainWindowJobTests

	''' <summary>①: 発注者A, 工事B, direct cost 10,000,000 (or the price and method given, a difference added to 一般管理費等);
	''' ②: the first kind with its first conditions.</summary>
	Private Shared Function Estimate(ByVal f As Form, Optional ByVal price As String = "10000000", Optional ByVal method As Integer = 0) As Boolean
		' Answers only the three windows that ① and ② open: dlgInfo gets fixed names, the price,
		' the method option and the second adjustment option; the other two are accepted with
		' their defaults. Any other window returns False, so callers can chain it with OrElse or
		' fall back to pressing a button.
		If TypeOf f Is prjMinPrice.dlgInfo Then
			Dim d As prjMinPrice.dlgInfo = DirectCast(f, prjMinPrice.dlgInfo)
			d.cboOrder.Text = "発注者A" : d.txtName.Text = "工事B" : d.txtPrice.Text = price
			d.optMethod(method).Checked = True
			d.optAdjustError(1).Checked = True
			d.cmdOK.PerformClick()
		ElseIf TypeOf f Is prjMinPrice.DlgExpRateSelect Then
			DirectCast(f, prjMinPrice.DlgExpRateSelect).cmdOK.PerformClick()
		ElseIf TypeOf f Is prjMinPrice.formExpCalc Then
			DirectCast(f, prjMinPrice.formExpCalc).cmdOK.PerformClick()
		Else
			' In MainWindow.Run a False answer sets waited to 40, so the next tick closes that
			' window and notes it in Unanswered, which each test asserts is empty.
			Return False
		End If
		Return True
	End Function

	''' <summary>What the main window shows: its five labels, the 内訳 rows and the explanation grid.</summary>
	Private Shared Function Shown(ByVal frm As prjMinPrice.frmHead) As String
		' Rows from the fixed count to Count - 1 are taken; a grid holding only fixed rows gives
		' an empty range. Joined with vbLf, two snapshots are equal only when every label, 内訳 row
		' and explanation line matches.
		Dim rows As IEnumerable(Of String) = ExpenseJobTests.Shown(frm).Select(Function(k) k.Key & "=" & k.Value)
		Dim explain As IEnumerable(Of String) = Enumerable.Range(frm.vsgExplain.Rows.Fixed, frm.vsgExplain.Rows.Count - frm.vsgExplain.Rows.Fixed).Select(Function(r) CStr(frm.vsgExplain(r, 0)) & ":" & CStr(frm.vsgExplain(r, 1)))
		Return String.Join(vbLf, {frm.lblConstInfo.Text, frm.lblExpMain.Text, frm.lblExpTumiage.Text, frm.lblExpHosei.Text, frm.lblMinPrice.Text}.Concat(rows).Concat(explain))
	End Function

	<Fact>
	Sub 新規作成_AsksThenClearsTheEstimateOnAFreshWorkDatabase()
		' These locals are set by the steps on the UI thread and read only after Run has returned.
		Dim questions As New List(Of String), kept As Boolean, cleared As String = Nothing, fresh As Boolean, buttons As String = Nothing
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   Dim before As String = Shown(frm)
								   ' The first question is answered No, so the snapshot must stay
								   ' as before; the second 新規作成 gets Yes and clears.
								   frm.cmdInit.PerformClick()
								   kept = Shown(frm) = before
								   frm.cmdInit.PerformClick()
								   cleared = Shown(frm)
								   buttons = String.Join(",", frm.cmdExpMain.Enabled, frm.cmdExpTumiage.Enabled, frm.cmdMinPrice.Enabled)
								   ' Fresh means the work database is byte-for-byte the empty
								   ' template after the clear.
								   fresh = IO.File.ReadAllBytes(IO.Path.Combine(MainWindow.FileDir, "LpWorkMinPrice.mdb")).SequenceEqual(IO.File.ReadAllBytes(IO.Path.Combine(MainWindow.FileDir, "LpEmptyMinPrice.mdb")))
							   End Sub,
							   Function(f)
								   If Estimate(f) Then Return True
								   questions.Add(f.Text)
								   Return MainWindow.Press(f, If(questions.Count = 1, "No", "Yes"))
							   End Function)

		Assert.Empty(w.Unanswered)
		Assert.Equal({"確認メッセージ", "確認メッセージ"}, questions)
		Assert.True(kept)
		' An exact match to the five labels means no 内訳 row and no explanation row is left.
		Assert.Equal(String.Join(vbLf, "（未設定）", "（未設定）", "（未計上）", "（補正なし）", "（未選択）"), cleared)
		' 経費, 積上 and 制限価格 stay disabled until ① is entered again.
		Assert.Equal("False,False,False", buttons)
		Assert.True(fresh)
	End Sub

	<Fact>
	Sub 保存_呼び出し_BringBackTheSettingsTheGridsAndTheAmounts()
		' Six hex digits of a new GUID give a name unlikely to clash; the file is removed in
		' Finally even when an assert fails.
		Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "見積" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".MLMP")
		Dim saved As String = Nothing, cleared As String = Nothing, loaded As String = Nothing
		Dim dialogs As Integer, failure As String = Nothing, books As Integer
		Try
			Dim w = MainWindow.Run(Sub(frm)
									   frm.cmdConstInfo.PerformClick()
									   frm.cmdExpMain.PerformClick()
									   saved = Shown(frm)
									   ' The first save goes where no file can be made; the work stays as it was.
									   frm.cmdSave.PerformClick()
									   ' Counted between the two saves, after the one that fails.
									   books = prjMinPrice.gclsDbWork.DataTable("SELECT * FROM LpExp_Book").Rows.Count
									   frm.cmdSave.PerformClick()
									   frm.cmdInit.PerformClick()
									   cleared = Shown(frm)
									   frm.cmdLoad.PerformClick()
									   loaded = Shown(frm)
								   End Sub,
								   Function(f)
									   ' Price 20,000,500 with method 1 (予定価格), so the direct cost
									   ' is found by reverse calculation.
									   If Estimate(f, "20000500", 1) Then Return True
									   ' The first file dialog (the first save) gets the
									   ' unwritable path; the second save and the load both get
									   ' the temporary file.
									   If f.GetType().FullName.Contains("DialogForm") Then
										   dialogs += 1
										   Return MainWindow.FileDialog(f, If(dialogs = 1, "/proc/見積.MLMP", file))
									   End If
									   ' The first message box with an OK button is taken as the
									   ' save failure and its title is kept; any later question
									   ' gets Yes.
									   If failure Is Nothing AndAlso MainWindow.Press(f, "OK") Then failure = f.Text : Return True
									   Return MainWindow.Press(f, "Yes")
								   End Function)

			Assert.Empty(w.Unanswered)
			Assert.NotNull(failure)
			Assert.True(books > 0)
			' 予定価格 20,000,500 (税抜) is not reachable to the yen: the difference goes to 一般管理費等 (LpExp), the direct
			' cost found is kept in Public; both must come back for the same amounts.
			Assert.Contains("1000=直接工事費 11,888,792", saved)
			Assert.Contains("4000=工事価格 20,000,500", saved)
			Assert.DoesNotContain("1000=", cleared)
			' The whole snapshot must match, labels, 内訳 and explanation alike.
			Assert.Equal(saved, loaded)
		Finally
			IO.File.Delete(file)
		End Try
	End Sub

	<Fact>
	Sub 設定_SwitchesLpExpAndLpCriToTheChosenLibraryShowsItAndKeepsItForTheNextStart()
		' NoLibrary stays empty, while Other gets copies of both library files from Standard.
		Dim other As String = IO.Path.Combine(MainWindow.FileDir, "Other"), empty As String = IO.Path.Combine(MainWindow.FileDir, "NoLibrary")
		' The settings database is restored in Finally, so the next test starts on Standard again.
		Dim settings As String = IO.Path.Combine(MainWindow.FileDir, "LpSetMinPrice.mdb"), keep As Byte() = IO.File.ReadAllBytes(settings)
		Dim listed As String = Nothing, chosen As String = Nothing, again As String = Nothing
		IO.Directory.CreateDirectory(other)
		IO.Directory.CreateDirectory(empty)
		For Each name As String In {"LpExp.mdb", "LpCri.mdb"}
			IO.File.Copy(IO.Path.Combine(MainWindow.FileDir, "Standard", name), IO.Path.Combine(other, name))
		Next
		' Keeps the text after the last "File\"; 5 is its length, so "…\File\Other\LpExp.mdb"
		' gives "Other\LpExp.mdb".
		Dim inFile As Func(Of String, String) = Function(path) path.Substring(path.LastIndexOf("File\") + 5)
		Dim where As Func(Of prjMinPrice.frmHead, String) = Function(frm) String.Join(",", frm.Text, inFile(prjMinPrice.gclsDbExp.ConnectionPath), inFile(prjMinPrice.gclsDbCri.ConnectionPath))
		Try
			Dim w = MainWindow.Run(Sub(frm)
									   frm.cmdSetting.PerformClick()
									   chosen = where(frm)
								   End Sub,
								   Function(f)
									   Dim d As prjMinPrice.dlgFileOpen = TryCast(f, prjMinPrice.dlgFileOpen)
									   If d Is Nothing Then Return False
									   ' Sorted so that the comparison does not depend on the
									   ' order the dialog lists folders in.
									   listed = String.Join(",", d.lst.Items.Cast(Of String)().OrderBy(Function(s) s))
									   d.lst.SelectedItem = "Other"
									   d.cmdOK.PerformClick()
									   Return True
								   End Function)
			' A second start with no answers; any dialog would be left unanswered, so only the
			' reloaded setting is read.
			Dim w2 = MainWindow.Run(Sub(frm) again = where(frm), Function(f) False)

			Assert.Empty(w.Unanswered)
			Assert.Empty(w2.Unanswered)
			' The empty NoLibrary folder is not offered, while Other is.
			Assert.Equal("Other,Standard", listed)
			Assert.Equal("制限価格逆算 - [Other],Other\LpExp.mdb,Other\LpCri.mdb", chosen)
			Assert.Equal(chosen, again)
		Finally
			IO.Directory.Delete(other, True)
			IO.Directory.Delete(empty)
			IO.File.WriteAllBytes(settings, keep)
		End Try
	End Sub

	<Fact>
	Sub 印刷_ReportsTheLabelsThe内訳AndTheExplanationAndItsButtonsPrintSaveAndClose()
		Dim pdf As String = IO.Path.Combine(IO.Path.GetTempPath(), "report" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".pdf")
		Dim report As New List(Of String), pressed As Integer, printDialog As String = Nothing, enabled As Boolean
		Try
			Dim w = MainWindow.Run(Sub(frm)
									   frm.cmdConstInfo.PerformClick()
									   frm.cmdExpMain.PerformClick()
									   frm.cmdPrint.PerformClick()
									   enabled = frm.Enabled
								   End Sub,
								   Function(f)
									   Dim p As prjMinPrice.formPrint = TryCast(f, prjMinPrice.formPrint)
									   If p IsNot Nothing Then
										   pressed += 1
										   ' pressed counts each time the preview comes back on
										   ' top: first the report is read and Save is pressed,
										   ' whose file dialog gets the PDF path; then 全印刷, whose
										   ' Print dialog is cancelled; then close.
										   If pressed = 1 Then
											   ' What the report holds: its texts and the cells of its tables, row by row.
											   For Each block As C1.C1Preview.RenderObject In p.doc.Body
												   Dim t As C1.C1Preview.RenderTable = TryCast(block, C1.C1Preview.RenderTable)
												   ' A block that is neither a table nor a RenderText
												   ' throws on the cast; Run rethrows it as a failed
												   ' answer.
												   If t Is Nothing Then report.Add(DirectCast(block, C1.C1Preview.RenderText).Text.Trim()) : Continue For
												   For r As Integer = 0 To t.Rows.Count - 1
													   report.Add(String.Join("|", Enumerable.Range(0, t.Cols.Count).Select(Function(c) t.Cells(r, c).Text)))
												   Next
											   Next
											   p.prev.ToolBars.File.Save.PerformClick()
										   ElseIf pressed = 2 Then
											   p.tlbPrintAll.PerformClick()
										   Else
											   p.tlbClose.PerformClick()
										   End If
										   Return True
									   End If
									   ' The print dialog is known by its title and cancelled, so
									   ' nothing is sent to a printer.
									   If f.Text = "Print" Then printDialog = f.Text : Return MainWindow.Press(f, "Cancel")
									   Return Estimate(f) OrElse MainWindow.FileDialog(f, pdf) OrElse MainWindow.Press(f, "Yes")
								   End Function)

			Assert.Empty(w.Unanswered)
			Assert.Equal("基準額計算の基になる情報：", report(0))
			Assert.StartsWith(vbCrLf & "①工事情報" & vbCrLf & "　発注者：発注者A" & vbCrLf & "　工事名：工事B" & vbCrLf & "　直接工事費：10,000,000円", report(1))
			Assert.Contains("②経費条件" & vbCrLf & "　工種区分：河川工事", report(1))
			Assert.Contains("⑤制限価格基準" & vbCrLf & "　（未選択）", report(1))
			Assert.Equal("基準額計算の基になる内訳：", report(2))
			Assert.Equal("No.|工種/名称|金額|摘要", report(3))
			Assert.Contains("1|　　直接工事費|10,000,000|", report)
			Assert.Contains("12|合計|18,756,100|", report)
			Assert.Equal("制限価格基準：", report.Last())
			Assert.Equal(3, pressed)
			Assert.Equal("Print", printDialog)
			' The main window must be enabled again once the click on 印刷 has returned.
			Assert.True(enabled)
		Finally
			IO.File.Delete(pdf)
		End Try
	End Sub

	<Fact>
	Sub ヘルプ_TheHelpButtonAndF1OpenMinPriceChmAtTheTopicOfEachForm()
		Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "viewer" & Guid.NewGuid().ToString("N").Substring(0, 6))
		Dim viewer As String = IO.Path.Combine(dir, "viewer"), opened As String = IO.Path.Combine(dir, "opened")
		IO.Directory.CreateDirectory(dir)
		' Mono hands a CHM topic to the viewer MONO_HELP_VIEWER names; this one notes what it is given.
		IO.File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$@"" >> """ & opened & """" & vbLf)
		' Waited for, so the script is executable before the first help request starts it.
		Process.Start("chmod", "+x """ & viewer & """").WaitForExit()
		Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
		Try
			Dim w = MainWindow.Run(Sub(frm)
									   frm.cmdHelp.PerformClick()
									   frm.cmdConstInfo.PerformClick()
									   ' &H100 is a key-down message; F1 is posted to a button of
									   ' the main window.
									   MainWindow.Post(frm.cmdLoad, &H100, Keys.F1, 0)
								   End Sub,
								   Function(f)
									   Dim d As prjMinPrice.dlgInfo = TryCast(f, prjMinPrice.dlgInfo)
									   If d Is Nothing Then Return False
									   MainWindow.Post(d.txtName, &H100, Keys.F1, 0)
									   ' Posted after the F1 message, so the key is handled before
									   ' the dialog is cancelled.
									   d.BeginInvoke(Sub() d.cmdCancel.PerformClick())
									   Return True
								   End Function)
			Dim chm As String = IO.Path.Combine(IO.Path.GetDirectoryName(MainWindow.FileDir), "Help", "MinPrice.chm")
			' Three requests, one per F1 or help button; sorting by length puts the shorter topic
			' first, since the viewer processes may finish in any order.
			Dim expected As String() = {chm & "::/11", chm & "::/111", chm & "::/111"}
			' Waits up to 50 × 100 ms = 5 s for the separate viewer processes to write their
			' lines.
			For i As Integer = 1 To 50
				If IO.File.Exists(opened) AndAlso IO.File.ReadAllLines(opened).Length >= 3 Then Exit For
				Threading.Thread.Sleep(100)
			Next

			Assert.Empty(w.Unanswered)
			Assert.Equal(expected, IO.File.ReadAllLines(opened).OrderBy(Function(l) l.Length))
		Finally
			' Cleared so the later tests do not start the recording viewer.
			Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
			IO.Directory.Delete(dir, True)
		End Try
	End Sub

	<Fact>
	Sub 閉じる_AsksOnlyWhileEditsAreUnsaved()
		Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "close" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".MLMP")
		Dim questions As New List(Of String), stayed As Boolean, closed As Boolean
		Try
			Dim w = MainWindow.Run(Sub(frm)
									   frm.cmdConstInfo.PerformClick()
									   frm.Close()
									   ' The first Close comes with unsaved ① input; the question
									   ' is answered No, so the form must not be disposed.
									   stayed = Not frm.IsDisposed
									   frm.cmdSave.PerformClick()
									   frm.Close()
									   ' After saving, Close asks nothing, which is why questions
									   ' holds exactly one entry.
									   closed = frm.IsDisposed
								   End Sub,
								   Function(f)
									   If Estimate(f) OrElse MainWindow.FileDialog(f, file) Then Return True
									   questions.Add(f.Text & ":" & String.Join(" ", MainWindow.All(f).Select(Function(c) c.Text)))
									   Return MainWindow.Press(f, "No")
								   End Function)

			Assert.Empty(w.Unanswered)
			Assert.Equal({"確認メッセージ:Yes No"}, questions)
			Assert.True(stayed)
			Assert.True(closed)
		Finally
			IO.File.Delete(file)
		End Try
	End Sub

	<Fact>
	Sub 画面サイズ_ResizingScalesTheControlsAndTheGridColumns()
		Dim before As Rectangle, after As Rectangle, frame(1) As Rectangle, nameW(1) As Integer, columns As String = Nothing
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   before = frm.cmdSave.Bounds : frame(0) = frm._fraMain_1.Bounds : nameW(0) = frm._vsgHeder_1.Cols(5).Width
								   ' Integer division by 5 after multiplying by 6; for example 800
								   ' × 6 \ 5 = 960. The range 1.15–1.25 around 1.2 allows for
								   ' rounding of each scaled bound.
								   frm.Size = New Size(frm.Width * 6 \ 5, frm.Height * 6 \ 5)
								   after = frm.cmdSave.Bounds : frame(1) = frm._fraMain_1.Bounds : nameW(1) = frm._vsgHeder_1.Cols(5).Width
								   ' Each difference pairs a grid column with the header column
								   ' above it; 0,0 means both followed the header's resize.
								   columns = String.Join(",", frm._GridHead_0.Cols(8).Width - nameW(1), frm._GridHead_1.Cols(3).Width - frm._vsgHeder_1.Cols(11).Width)
							   End Sub, Function(f) Estimate(f) OrElse MainWindow.Press(f, "Yes"))

		Assert.Empty(w.Unanswered)
		For Each ratio As Double In {after.Top / before.Top, after.Width / before.Width, frame(1).Left / frame(0).Left, frame(1).Width / frame(0).Width, nameW(1) / nameW(0)}
			Assert.InRange(ratio, 1.15, 1.25)
		Next
		Assert.Equal("0,0", columns)
	End Sub

	<Fact>
	Sub 内訳_TheGridsScrollTogether()
		Dim positions As String = Nothing
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   ' The mouse wheel turned down one notch over the amounts.
								   Dim at As Point = frm._GridHead_1.PointToScreen(New Point(20, 60))
								   ' &H20A is the mouse wheel message: the high word of wParam
								   ' holds −120, one notch down, and lParam packs the screen Y in
								   ' the high word and X in the low word. DoEvents handles the
								   ' posted message before the positions are read.
								   MainWindow.Post(frm._GridHead_1, &H20A, -120 << 16, (at.Y << 16) Or at.X)
								   Application.DoEvents()
								   positions = String.Join(";", {frm._GridHead_0, frm._GridHead_1, frm._GridHead_2}.Select(Function(g) g.ScrollPosition.ToString()))
							   End Sub, Function(f) Estimate(f) OrElse MainWindow.Press(f, "Yes"))

		Assert.Empty(w.Unanswered)
		Dim p As String() = positions.Split(";"c)
		' All three grids must report the same position, X at 0 and Y negative, meaning scrolled
		' down.
		Assert.Equal({p(0), p(0)}, {p(1), p(2)})
		Assert.StartsWith("{X=0,Y=-", p(0))
	End Sub

	<Fact>
	Sub 見出し_DraggingAColumnsWidthResizesTheGridsBelow()
		Dim before As String = Nothing, after As String = Nothing
		Dim w = MainWindow.Run(Sub(frm)
								   frm.cmdConstInfo.PerformClick()
								   frm.cmdExpMain.PerformClick()
								   Dim h As C1.Win.C1FlexGrid.C1FlexGrid = frm._vsgHeder_1
								   Dim state As Func(Of String) = Function() String.Join(",", h.Cols(5).Width, frm._GridHead_0.Cols(8).Width, frm._GridHead_1.Left, frm._GridHead_2.Left)
								   before = state()
								   ' 名称's right edge dragged 40 to the right with the real mouse, so that the window on top there takes it.
								   Dim x As Integer = Enumerable.Range(0, 6).Where(Function(c) h.Cols(c).Visible).Sum(Function(c) h.Cols(c).WidthDisplay)
								   Dim at As Point = h.PointToScreen(New Point(x, 5))
								   ' xdotool moves the real pointer: press on the edge, move 40 px
								   ' right on the same row, release.
								   Process.Start("xdotool", String.Format("mousemove {0} {1} mousedown 1 mousemove {2} {1} mouseup 1", at.X, at.Y, at.X + 40)).WaitForExit()
								   ' The drag's messages arrive through the window system, so
								   ' messages are pumped for one second before reading.
								   Dim until As Date = Now.AddSeconds(1)
								   Do While Now < until
									   Application.DoEvents()
								   Loop
								   after = state()
							   End Sub, Function(f) Estimate(f) OrElse MainWindow.Press(f, "Yes"))

		Assert.Empty(w.Unanswered)
		Dim b As Integer() = before.Split(","c).Select(AddressOf Integer.Parse).ToArray()
		' The header column, the grid column below it and both following grids' Left must all grow
		' or move by exactly 40.
		Assert.Equal(String.Join(",", b(0) + 40, b(1) + 40, b(2) + 40, b(3) + 40), after)
	End Sub

End Class

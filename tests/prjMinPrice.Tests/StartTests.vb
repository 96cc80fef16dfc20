Imports Xunit

' 001's start, as its My.Application runs it: the default instance My.Forms.frmHead is the main form.
Public Class StartTests

	<Fact>
	Sub OpensLaidOutOnAFreshWorkDatabaseAndClosesWithoutAsking()
		Dim fileDir As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(prjMinPrice.frmHead).Assembly.Location), "File")
		Dim workDb As String = IO.Path.Combine(fileDir, "LpWorkMinPrice.mdb")
		IO.File.WriteAllText(workDb, "left over from an earlier run")

		' The default instance is taken before Run, so the handlers below attach to the same form
		' that Run shows.
		Dim frm As prjMinPrice.frmHead = prjMinPrice.My.Forms.frmHead
		Dim messages As New List(Of String)
		Dim title As String = Nothing, grids As String = Nothing, buttons As String = Nothing, freshWork As Boolean

		' Any other window (a message box) is noted and closed, so that a question cannot hang the test.
		Dim watch As New Timer With {.Interval = 200}
		AddHandler watch.Tick, Sub()
								   ' ToList copies the open forms first, because closing one
								   ' changes Application.OpenForms while the loop runs.
								   For Each other As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot frm).ToList()
									   messages.Add(other.Text & ":" & String.Join(" ", other.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
									   other.Close()
								   Next
							   End Sub
		watch.Start()
		' Everything is read once the form is first shown, then the form is closed from inside the
		' same handler.
		AddHandler frm.Shown, Sub()
								  title = frm.Text
								  grids = String.Join(",", frm._GridHead_0.Cols.Count, frm._GridHead_1.Cols.Count, frm._GridHead_2.Cols.Count,
													  frm._vsgHeder_1.Item(0, 1), frm._vsgHeder_1.Item(0, 11), frm.vsgExplain.Cols.Count, frm.vsgExplain.Cols.Fixed)
								  buttons = String.Join(",", frm.cmdConstInfo.Enabled, frm.cmdExpMain.Enabled, frm.cmdExpTumiage.Enabled,
														frm.cmdExpHosei.Enabled, frm.cmdMinPrice.Enabled, frm.cmdExpItiran.Enabled)
								  ' The leftover file written above can only equal the empty
								  ' template if startup overwrote it.
								  freshWork = IO.File.ReadAllBytes(workDb).SequenceEqual(IO.File.ReadAllBytes(IO.Path.Combine(fileDir, "LpEmptyMinPrice.mdb")))
								  ' Closing the main form ends Run's message loop, so the Run call
								  ' returns.
								  frm.Close()
							  End Sub

		prjMinPrice.My.MyProject.Application.Run(New String() {})
		watch.Stop()

		' No message box, either during startup or on closing.
		Assert.Empty(messages)
		Assert.Equal("制限価格逆算 - [Standard]", title)
		Assert.Equal("11,61,18,工種名,金　額,2,1", grids)
		' Only cmdConstInfo starts enabled.
		Assert.Equal("True,False,False,False,False,False", buttons)
		Assert.True(freshWork)
		' A disposed form shows the close went through rather than being cancelled.
		Assert.True(frm.IsDisposed)
	End Sub

End Class

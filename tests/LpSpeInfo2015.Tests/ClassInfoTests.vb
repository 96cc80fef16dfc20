Imports Xunit

' 004's job, as 005 (the host) runs it: set InfoDir and TempDir, ShowForm, HideForm, UnloadForm.
Public Class ClassInfoTests

	Private Shared Function Folder(name As String) As String
		Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "LpSpeInfoTests", name)
		IO.Directory.CreateDirectory(path)
		' Mono's Dir finds an empty folder as missing, where Windows returns ".".
		IO.File.WriteAllText(IO.Path.Combine(path, "keep.txt"), "")
		Return path
	End Function

	Private Shared Function InfoForm() As Form
		Return Application.OpenForms.Cast(Of Form)().Single(Function(f) TypeOf f Is LpSpeInfo2015.formInfo)
	End Function

	' Whether the page the info window's browser was navigated to is the one holding this text.
	Private Shared Function Shows(frm As Form, text As String) As Boolean
		Return frm.Controls("brwInfo2").Controls.Cast(Of Control)().Any(Function(c) c.Visible AndAlso c.Text.Contains(text))
	End Function

	<Fact>
	Sub ShowsASnippetAndAFileThenHidesAndUnloads()
		Dim infoDir As String = Folder("Info2")
		Dim tempDir As String = Folder("Temp")
		IO.File.WriteAllText(IO.Path.Combine(infoDir, "page.html"), "<html><body><p>保証金の説明</p></body></html>")
		Dim info As New LpSpeInfo2015.classInfo With {.InfoDir = infoDir, .TempDir = tempDir}

		info.ShowForm("<b>特殊単価</b>の説明", "項目")
		Dim frm As Form = InfoForm()
		Assert.True(frm.Visible)
		Assert.Equal("項目", frm.Text)
		Assert.Contains("<b>特殊単価</b>の説明", IO.File.ReadAllText(IO.Path.Combine(tempDir, "Info2.Html")))
		Assert.True(Shows(frm, "特殊単価"))

		info.ShowForm("page.html", "ページ")
		Assert.Same(frm, InfoForm())
		Assert.True(Shows(frm, "保証金の説明"))
		Assert.Equal("ページ", frm.Text)

		info.HideForm()
		Assert.False(frm.Visible)
		info.UnloadForm()
		Assert.True(frm.IsDisposed)
	End Sub

End Class

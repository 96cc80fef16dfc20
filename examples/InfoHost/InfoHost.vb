' The host's part for 004: sets the two folders, calls ShowForm with the arguments given, and keeps
' the window's messages going until the user closes it.
Module InfoHost

	Sub Main(args As String())
		Dim info As New LpSpeInfo2015.classInfo
		info.InfoDir = args(0)
		info.TempDir = args(1)
		info.ShowForm(args(2), If(args.Length > 3, args(3), "Info"))
		Do While Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible)
			Application.DoEvents()
			Threading.Thread.Sleep(20)
		Loop
		info.UnloadForm()
	End Sub

End Module

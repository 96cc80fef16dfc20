Imports Xunit

' The jobs' tests start one main window after another on the same UI globals, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs 001 as its My.Application starts it and drives the main window as a user does: Steps runs on the UI thread once
''' the window is shown; each other window that opens (a question, a file dialog, a dialog of the program) goes to Answer,
''' which fills it in and presses its button. A window that Answer leaves open is noted in Unanswered and closed.
''' </summary>
Friend Class MainWindow
	Friend Shared ReadOnly FileDir As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(prjMinPrice.frmHead).Assembly.Location), "File")
	Friend Frm As prjMinPrice.frmHead
	Friend ReadOnly Unanswered As New List(Of String)

	Friend Shared Function Run(ByVal steps As Action(Of prjMinPrice.frmHead), ByVal answer As Func(Of Form, Boolean)) As MainWindow
		Dim w As New MainWindow With {.Frm = prjMinPrice.My.Forms.frmHead}
		Dim last As Form = Nothing, waited As Integer
		Dim watch As New Timer With {.Interval = 150}
		' Only the window on top is answered, once each time it comes on top; the answer runs posted, so that a window it
		' opens (a file dialog from a preview's button) is answered in turn inside that window's modal loop.
		AddHandler watch.Tick, Sub()
								   Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot w.Frm AndAlso f.Visible)
								   If top Is Nothing Then last = Nothing : Return
								   If top Is last Then
									   waited += 1
									   If waited < 40 Then Return
									   w.Unanswered.Add(top.Text & ":" & String.Join(" ", All(top).Select(Function(c) c.Text)))
									   top.Close()
									   Return
								   End If
								   last = top : waited = 0
								   top.BeginInvoke(Sub() If Not answer(top) Then waited = 40)
							   End Sub
		watch.Start()
		AddHandler w.Frm.Shown, Sub() w.Frm.BeginInvoke(Sub()
														 steps(w.Frm)
														 If Not w.Frm.IsDisposed Then w.Frm.Close()
													 End Sub)
		prjMinPrice.My.MyProject.Application.Run(New String() {})
		watch.Stop()
		Return w
	End Function

	''' <summary>Presses the button of a window whose text is given (a message box's はい/Yes, a dialog's OK).</summary>
	Friend Shared Function Press(ByVal f As Form, ByVal ParamArray texts() As String) As Boolean
		Dim b As Button = All(f).OfType(Of Button)().FirstOrDefault(Function(x) texts.Contains(x.Text))
		If b Is Nothing Then Return False
		b.PerformClick()
		Return True
	End Function

	Friend Shared Function All(ByVal c As Control) As IEnumerable(Of Control)
		Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(All(k)))
	End Function

	''' <summary>Answers a file dialog with a full path, as typed into its file name box.</summary>
	Friend Shared Function FileDialog(ByVal f As Form, ByVal path As String) As Boolean
		If Not f.GetType().FullName.Contains("DialogForm") Then Return False
		All(f).OfType(Of ComboBox)().First(Function(c) Not c.Text.Contains("(*.")).Text = path
		Return Press(f, "Save", "Open", "保存", "開く")
	End Function

	Friend Shared Sub Shot(ByVal name As String)
		Application.DoEvents()
		Process.Start("import", "-window root /tmp/exp10/" & name & ".png").WaitForExit()
	End Sub
End Class

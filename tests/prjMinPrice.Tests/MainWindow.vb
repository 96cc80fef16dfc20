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
		Dim last As Form = Nothing, waited As Integer, failed As Exception = Nothing, unwinding As Boolean
		Dim watch As New Timer With {.Interval = 150}
		' Only the window on top is answered, once each time it comes on top; the answer runs posted, so that a window it
		' opens (a file dialog from a preview's button) is answered in turn inside that window's modal loop. Once a window
		' is left unanswered, every window after it is closed unanswered too, so that the run ends.
		AddHandler watch.Tick, Sub()
								   Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot w.Frm AndAlso f.Visible)
								   If top Is Nothing Then last = Nothing : Return
								   If top Is last OrElse unwinding Then
									   waited += 1
									   If waited < 40 AndAlso Not unwinding Then Return
									   w.Unanswered.Add(top.Text & ":" & String.Join(" ", All(top).Select(Function(c) c.Text)))
									   top.Close()
									   unwinding = True
									   Return
								   End If
								   last = top : waited = 0
								   top.BeginInvoke(Sub()
													   Try
														   If Not answer(top) Then waited = 40
													   Catch ex As Exception
														   failed = If(failed, ex)
														   waited = 40
													   End Try
												   End Sub)
							   End Sub
		watch.Start()
		' The window is closed by a posted close, after what the steps left in the queue (a key pressed last).
		AddHandler w.Frm.Shown, Sub() w.Frm.BeginInvoke(Sub()
															 Try
																 steps(w.Frm)
															 Catch ex As Exception
																 failed = If(failed, ex)
															 End Try
															 If Not w.Frm.IsDisposed Then w.Frm.BeginInvoke(Sub() If Not w.Frm.IsDisposed Then w.Frm.Close())
														 End Sub)
		prjMinPrice.My.MyProject.Application.Run(New String() {})
		watch.Stop()
		If failed IsNot Nothing Then Throw New Exception("A step or an answer failed", failed)
		Return w
	End Function

	''' <summary>Posts a window message to a control, as the platform posts a key or a mouse event (XplatUI.PostMessage).</summary>
	Friend Shared Sub Post(ByVal c As Control, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer)
		Dim swf As Reflection.Assembly = GetType(Control).Assembly
		Dim m As Object = [Enum].ToObject(swf.GetType("System.Windows.Forms.Msg"), msg)
		swf.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public,
			Nothing, {GetType(IntPtr), m.GetType(), GetType(IntPtr), GetType(IntPtr)}, Nothing).Invoke(Nothing, {c.Handle, m, New IntPtr(wParam), New IntPtr(lParam)})
	End Sub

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
End Class

' Stand-in for System.Windows.Forms.HelpProvider and Help.ShowHelp, linked as source into 001 and into 002, which sees
' 001's Friend types (a type in source shadows System.Windows.Forms' and 001's). Mono raises F1's help request on the
' focused control alone and does not pass it up to the parents and the form, its HelpProvider shows only a help
' string's tooltip, and its Help.ShowHelp with a HelpNavigator does nothing; Mono opens
' a CHM only through Help.ShowHelp(control, file[, topic]), which runs the viewer named by MONO_HELP_VIEWER (else
' chmsee) with "file" or "file::/topic".
' As .NET's HelpProvider answers F1, this one takes F1 for the focused control or its nearest parent whose help it holds
' and calls Help.ShowHelp(control, HelpNamespace, navigator, keyword); Help.ShowHelp hands the file and the topic (the
' keyword, a TopicId's number) to Mono's Help.ShowHelp(control, file, topic).
Imports System.ComponentModel

Namespace Global.System.Windows.Forms

	Friend Class HelpProvider
		Inherits Component

		Private Class Entry
			Friend Keyword As String = ""
			Friend Navigator As HelpNavigator = HelpNavigator.AssociateIndex
			Friend ShowHelp As Boolean
		End Class

		Private Shared ReadOnly Providers As New List(Of HelpProvider)
		Private Shared mFilter As F1Filter
		Private ReadOnly mEntries As New Dictionary(Of Control, Entry)

		Public Overridable Property HelpNamespace As String

		' A control's help is held until the control is disposed; a provider is in Providers while it holds any.
		Private Function Item(ByVal ctl As Control) As Entry
			Dim e As Entry = Nothing
			If Not mEntries.TryGetValue(ctl, e) Then
				e = New Entry()
				mEntries(ctl) = e
				If Not Providers.Contains(Me) Then Providers.Add(Me)
				AddHandler ctl.Disposed, Sub()
											 mEntries.Remove(ctl)
											 If mEntries.Count = 0 Then Providers.Remove(Me)
										 End Sub
				If mFilter Is Nothing Then
					mFilter = New F1Filter()
					Application.AddMessageFilter(mFilter)
				End If
			End If
			Return e
		End Function

		Public Overridable Sub SetHelpKeyword(ByVal ctl As Control, ByVal keyword As String)
			Item(ctl).Keyword = If(keyword, "")
			Item(ctl).ShowHelp = True
		End Sub

		Public Overridable Function GetHelpKeyword(ByVal ctl As Control) As String
			Return Item(ctl).Keyword
		End Function

		Public Overridable Sub SetHelpNavigator(ByVal ctl As Control, ByVal navigator As HelpNavigator)
			Item(ctl).Navigator = navigator
			Item(ctl).ShowHelp = True
		End Sub

		Public Overridable Sub SetShowHelp(ByVal ctl As Control, ByVal value As Boolean)
			Item(ctl).ShowHelp = value
		End Sub

		' F1 on a control: its own help or its nearest parent's, as WM_HELP goes up to the parents.
		Private Class F1Filter
			Implements IMessageFilter

			Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
				If m.Msg <> &H100 OrElse CInt(m.WParam.ToInt64() And &HFFFF) <> Keys.F1 Then Return False
				Dim ctl As Control = Control.FromChildHandle(m.HWnd)
				Do While ctl IsNot Nothing
					For Each p As HelpProvider In Providers.ToArray()
						Dim e As Entry = Nothing
						If p.mEntries.TryGetValue(ctl, e) AndAlso e.ShowHelp AndAlso Not String.IsNullOrEmpty(p.HelpNamespace) Then
							Help.ShowHelp(ctl, p.HelpNamespace, e.Navigator, e.Keyword)
							Return True
						End If
					Next
					ctl = ctl.Parent
				Loop
				Return False
			End Function
		End Class
	End Class

	Friend NotInheritable Class Help

		Private Sub New()
		End Sub

		Public Shared Sub ShowHelp(ByVal parent As Control, ByVal url As String, ByVal command As HelpNavigator, ByVal parameter As Object)
			Dim topic As String = If(parameter Is Nothing, "", parameter.ToString())
			GetType(Control).Assembly.GetType("System.Windows.Forms.Help").GetMethod("ShowHelp", {GetType(Control), GetType(String), GetType(String)}).Invoke(Nothing, New Object() {parent, url, topic})
		End Sub
	End Class

End Namespace

''' <summary>
''' Displays either an existing file from the info folder or an HTML fragment in a browser control.
''' The fragment is wrapped in a page and written to a temporary file. Closing the window by the
''' user only hides it, so the owning classInfo can show it again. Other close reasons let the form
''' close.
''' </summary>
Friend Class formInfo

	'PURPOSE: Control an IE control to display each info file.

	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		InitializeComponent()
	End Sub

	Friend Sub G_Show(sInfoDir As String, sHtml As String, sTitle As String, sTempDir As String)
		On Error Resume Next

		Me.Text = sTitle
		' A name with a recognised extension is loaded as a file. Anything else, including text
		' with no extension found, is treated as markup for the Case Else branch.
		Select Case GetFileType(sHtml)

			Case "HTML", "HTM", "BMP", "JPEG", "JPG", "GIF", "PNG", "TXT"
				If System.IO.File.Exists(sInfoDir & sHtml) Then
					brwInfo2.Navigate(New Uri(sInfoDir & sHtml))
				End If

			Case Else
				' Falls back to the system temp folder when TempDir was empty or rejected.
				If sTempDir = "" OrElse Not System.IO.Directory.Exists(sTempDir) Then sTempDir = System.IO.Path.GetTempPath()
				' File number 1 is fixed, and each fragment overwrites the same Info2.Html.
				FileOpen(1, sTempDir & "Info2.Html", OpenMode.Output)
				PrintLine(1, "<html>" & vbNewLine & _
							 "<head>" & vbNewLine & _
							 "<style type=text/css>" & vbNewLine & _
							 "<!--" & vbNewLine & _
							 "body,td{font-size:9pt;}" & vbNewLine & _
							 "-->" & vbNewLine & _
							 "</style>" & vbNewLine & _
							 "</head>" & vbNewLine & _
							 "<body bgcolor=window topmargin=0 leftmargin=0>" & vbNewLine & sHtml & vbNewLine & _
							 "</body>" & vbNewLine & _
							 "</html>")
				FileClose(1)
				If System.IO.File.Exists(sTempDir & "Info2.Html") Then
					brwInfo2.Navigate(New Uri(sTempDir & "Info2.Html"))
				End If
		End Select

		Me.Show()
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cmdCancel_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdCancel.Click
		On Error Resume Next

		Me.Hide()
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub frmInfo_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
		On Error Resume Next

		Dim X As Integer
		Dim Y As Integer

		' Places the window in the bottom-right corner of the primary screen and keeps it above
		' other windows.
		X = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width
		Y = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height
		Me.SetBounds(X, Y, 0, 0, BoundsSpecified.Location)
		Me.TopMost = True
		If Err.Number Then Err.Clear()

	End Sub

	Private Sub frmInfo_FormClosing(eventSender As Object, eventArgs As FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As CloseReason = eventArgs.CloseReason
		On Error Resume Next

		' A user close is cancelled and only hides the window, so frmInfo in classInfo stays
		' usable.
		If UnloadMode = CloseReason.UserClosing Then
			Cancel = True
			Me.Hide()
		Else
			Me.TopMost = False
		End If
		If Err.Number Then Err.Clear()
		eventArgs.Cancel = Cancel
	End Sub

	Private Sub frmInfo_Resize(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Resize
		On Error Resume Next

		brwInfo2.SetBounds(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Returns the uppercased text after the last ".", "\" or "/", or Nothing when no separator
	''' lies within the last five characters.
	''' </summary>
	Private Function GetFileType(sFileName As String) As String
		On Error Resume Next

		Dim sChar As String
		Dim sTemp As String
		Dim nLoop As Short
		Dim nCount As Short

		sTemp = ""
		nLoop = CType(Len(sFileName), Short)
		Do While nLoop >= 1
			nCount = CType(nCount + 1, Short)
			' Only extensions up to four characters are found. For "a.html", the "." is reached on
			' the fifth pass, giving "HTML". For "x.xhtml", the loop stops first and returns
			' Nothing.
			If nCount > 5 Then
				Exit Do
			End If
			sChar = Mid(sFileName, nLoop, 1)
			If sChar = "." Or sChar = "\" Or sChar = "/" Then
				GetFileType = UCase(sTemp)
				Exit Do
			End If
			sTemp = sChar & sTemp
			nLoop = CType(nLoop - 1, Short)
		Loop

		If Err.Number Then Err.Clear()
	End Function

End Class

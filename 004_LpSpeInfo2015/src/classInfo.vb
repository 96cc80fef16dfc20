''' <summary>
''' Exposes an information window to other programs through a COM ProgId, keeping one lazily created
''' formInfo that is reused across calls. InfoDir and TempDir are normalized to end in a backslash
''' and reset to empty when the folder does not exist. ShowForm hands both folders to the form, so
''' they should be set before it is called. UnloadForm disposes the form, and the next ShowForm
''' builds a fresh one.
''' </summary>
<System.Runtime.InteropServices.ProgId("LpSpeInfo.classInfo")> Public Class classInfo

	'PURPOSE: Classes used by other programs to access this library

	Private msInfoDir As String
	Private msTempDir As String

	Private frmInfo As formInfo

	Sub ShowForm(sHtml As String, sTitle As String)
		On Error Resume Next

		' An empty or missing InfoDir fails here, which includes a rejected path cleared by the
		' InfoDir setter.
		If System.IO.Directory.Exists(msInfoDir) Then

			' An empty sHtml shows nothing and raises no message.
			If Len(sHtml) Then
				If frmInfo Is Nothing Then
					frmInfo = New formInfo
				End If
				frmInfo.G_Show(msInfoDir, sHtml, sTitle, msTempDir)
			End If
		Else
			MsgBox("Info2フォルダが見つかりません。", MsgBoxStyle.Critical, "エラー")
		End If

		If Err.Number Then Err.Clear()
	End Sub

	Sub HideForm()
		If frmInfo IsNot Nothing Then
			frmInfo.Hide()
		End If
	End Sub

	Sub UnloadForm()
		If frmInfo IsNot Nothing Then
			frmInfo.Close()
			frmInfo.Dispose()
			frmInfo = Nothing
		End If
	End Sub

	Property InfoDir As String
		Get
			InfoDir = msInfoDir
		End Get
		Set(value As String)
			On Error Resume Next
			msInfoDir = value
			' For example, "C:\Info2" becomes "C:\Info2\", so callers can append a file name
			' directly.
			If Right(msInfoDir, 1) <> "\" Then
				msInfoDir = msInfoDir & "\"
			End If
			' Dir returns an empty string when the folder does not exist; clearing the field makes
			' ShowForm report the missing folder.
			If Len(Dir(msInfoDir, vbDirectory)) = 0 Then
				msInfoDir = ""
			End If
			If Err.Number Then Err.Clear()
		End Set
	End Property

	Property TempDir As String
		Get
			TempDir = msTempDir
		End Get
		Set(value As String)
			On Error Resume Next
			msTempDir = value
			If Right(msTempDir, 1) <> "\" Then
				msTempDir = msTempDir & "\"
			End If
			If Len(Dir(msTempDir, vbDirectory)) = 0 Then
				msTempDir = ""
			End If
			If Err.Number Then Err.Clear()
		End Set
	End Property

End Class

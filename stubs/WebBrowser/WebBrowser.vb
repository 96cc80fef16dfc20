' Stand-in for System.Windows.Forms.WebBrowser, linked as source into 004 (a type in source shadows
' System.Windows.Forms'): Mono's WebBrowser shows nothing where no browser engine is installed.
' It is no browser: Navigate shows the text of an HTML or text page, or a picture file.
Namespace Global.System.Windows.Forms

	Friend Class WebBrowser
		Inherits Control

		Private ReadOnly mText As New Label With {.Dock = DockStyle.Fill, .BackColor = Drawing.SystemColors.Window}
		Private ReadOnly mPicture As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .Visible = False}

		Public Property AllowWebBrowserDrop As Boolean

		Public Sub New()
			Controls.Add(mText)
			Controls.Add(mPicture)
		End Sub

		Public Sub Navigate(url As Uri)
			Dim data As Byte() = Global.System.IO.File.ReadAllBytes(url.LocalPath)
			Select Case Global.System.IO.Path.GetExtension(url.LocalPath).ToLowerInvariant()
				Case ".png", ".jpg", ".jpeg", ".bmp", ".gif"
					mPicture.Image = Global.System.Drawing.Image.FromStream(New Global.System.IO.MemoryStream(data))
					mPicture.Visible = True
					mText.Visible = False
				Case Else
					Dim page As String = Decode(data)
					If Not url.LocalPath.ToLowerInvariant().EndsWith(".txt") Then page = HtmlToText(page)
					mText.Text = page
					mText.Visible = True
					mPicture.Visible = False
			End Select
		End Sub

		' Info pages are UTF-8 or Shift_JIS.
		Private Shared Function Decode(data As Byte()) As String
			Try
				Return New Global.System.Text.UTF8Encoding(False, True).GetString(data)
			Catch ex As Global.System.Text.DecoderFallbackException
				Return Global.System.Text.Encoding.GetEncoding(932).GetString(data)
			End Try
		End Function

		Private Shared Function HtmlToText(html As String) As String
			Dim s As String = Global.System.Text.RegularExpressions.Regex.Replace(html, "<(head|style|script)[\s\S]*?</\1>", "", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			s = Global.System.Text.RegularExpressions.Regex.Replace(s, "\s+", " ")
			s = Global.System.Text.RegularExpressions.Regex.Replace(s, "<(br|/p|/tr|/div|/h\d|/li)[^>]*>", vbCrLf, Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			s = Global.System.Text.RegularExpressions.Regex.Replace(s, "<[^>]*>", "")
			Return Global.System.Net.WebUtility.HtmlDecode(s).Trim()
		End Function

	End Class

End Namespace

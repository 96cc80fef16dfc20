' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (Microsoft.VisualBasic.Compatibility):
' the VB6 support functions that the parts call. Format keeps VB6's treatment of its argument
' (a numeric string is a number, a number given a date format is an OADate, an Enum is its value)
' and leaves the formatting itself to Microsoft.VisualBasic.Strings.Format.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

	Public Module Support

		Private ReadOnly DateNames() As String = {"general date", "long date", "medium date", "short date", "long time", "medium time", "short time"}
		Private ReadOnly NumberNames() As String = {"general number", "currency", "fixed", "standard", "percent", "scientific", "yes/no", "true/false", "on/off"}

		' VB6 の Format：数字の文字列は数として、日付の書式を受けた数は日付(OADate)として書式化する
		Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
			If Style Is Nothing Then Style = ""
			Dim bDate As Boolean = IsDateStyle(Style)
			If TypeOf Expression Is [Enum] Then
				Expression = Convert.ChangeType(Expression, [Enum].GetUnderlyingType(Expression.GetType()))
			End If
			If TypeOf Expression Is String Then
				Dim s As String = CStr(Expression)
				If IsNumeric(s) Then
					Expression = CDbl(s)
				ElseIf bDate AndAlso IsDate(s) Then
					Expression = CDate(s)
				Else
					' 数でも日付でもない文字列は VB6 ではそのまま返る
					Return s
				End If
			End If
			If bDate AndAlso Expression IsNot Nothing AndAlso IsNumeric(Expression) AndAlso Not TypeOf Expression Is Boolean Then
				Expression = DateTime.FromOADate(CDbl(Expression))
			End If
			Return Strings.Format(Expression, Style)
		End Function

		' 書式が日付・時刻の書式か：名前付きの書式か、引用符とエスケープの外に日付の記号があるか
		Private Function IsDateStyle(ByVal Style As String) As Boolean
			Dim sLower As String = Style.Trim().ToLowerInvariant()
			If Array.IndexOf(DateNames, sLower) >= 0 Then Return True
			If Array.IndexOf(NumberNames, sLower) >= 0 Then Return False
			Dim i As Integer = 0
			Do While i < sLower.Length
				Dim ch As Char = sLower(i)
				If ch = "\"c Then
					i += 1
				ElseIf ch = """"c Then
					i = sLower.IndexOf(""""c, i + 1)
					If i < 0 Then Exit Do
				ElseIf "dmyhnswq/:".IndexOf(ch) >= 0 Then
					Return True
				End If
				i += 1
			Loop
			Return False
		End Function

		' Modal = 1 (vbModal) はモーダルで表示する
		Public Sub ShowForm(ByVal Form As Form, Optional ByVal Modal As Integer = 0, Optional ByVal OwnerForm As Form = Nothing)
			If Modal = 1 Then
				Form.ShowDialog(OwnerForm)
			Else
				Form.Show(OwnerForm)
			End If
		End Sub

		' VB6 の List(Index)：範囲外は空文字列
		Public Function GetItemString(ByVal LB As ComboBox, ByVal Index As Integer) As String
			If Index < 0 OrElse Index >= LB.Items.Count Then Return ""
			Return LB.GetItemText(LB.Items(Index))
		End Function

		Public Function FontChangeSize(ByVal CurrentFont As Font, ByVal Size As Single) As Font
			Return New Font(CurrentFont.FontFamily, Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet, CurrentFont.GdiVerticalFont)
		End Function

	End Module

End Namespace

Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

'Excel操作・文字列処理の共通関数 (003 LpPdf2015 からも使う)
Module XlsProc

	''' <summary>
	''' Returns the length of the short path written into the buffer, or 0 when the call fails or no
	''' short form exists.
	''' </summary>
	Private Declare Auto Function GetShortPathName Lib "kernel32" (ByVal sLongPath As String, ByVal sShortPath As System.Text.StringBuilder, ByVal lBuffer As Integer) As Integer

	''' <summary>
	''' Excelを起動する
	''' </summary>
	''' <returns>0:成功 それ以外:エラー番号</returns>
	Friend Function OpenXlsApp(ByRef xlsApp As Object) As Integer
		On Error Resume Next

		' Late binding through CreateObject means no Excel interop reference is needed; a failure
		' here is not raised but left in Err for the lines below.
		xlsApp = CreateObject("Excel.Application")

		' The function result is the raw error number, so 0 means success. ShowError runs before
		' anything clears Err, because it reads Err to build its message.
		OpenXlsApp = Err.Number
		If Err.Number <> 0 Then
			Call ShowError()
			xlsApp = Nothing
		End If
	End Function

	''' <summary>
	''' ブックを開く
	''' </summary>
	''' <returns>0:成功 それ以外:エラー番号</returns>
	Friend Function OpenXlsBook(ByVal sFileFullName As String, ByRef xlsApp As Object, ByRef xlsBook As Object) As Integer
		On Error Resume Next

		' Any open failure, such as a missing file or a Nothing xlsApp, is left in Err and
		' reported below, and the caller receives Nothing instead of a partial object.
		xlsBook = xlsApp.Workbooks.Open(sFileFullName)

		OpenXlsBook = Err.Number
		If Err.Number <> 0 Then
			Call ShowError()
			xlsBook = Nothing
		End If
	End Function

	''' <summary>
	''' COMオブジェクトを解放する(配列なら各要素を解放)
	''' </summary>
	Friend Sub ReleaseObject(ByRef oObject As Object, ByVal bCollect As Boolean)
		On Error Resume Next

		' For an array, each element that is a COM object is released and other elements are
		' skipped. Because the parameter is ByRef, setting it to Nothing below also clears the
		' caller's variable.
		If TypeOf oObject Is Array Then
			For Each oItem As Object In CType(oObject, Array)
				If oItem IsNot Nothing AndAlso Marshal.IsComObject(oItem) Then Marshal.ReleaseComObject(oItem)
			Next
		ElseIf oObject IsNot Nothing AndAlso Marshal.IsComObject(oObject) Then
			Marshal.ReleaseComObject(oObject)
		End If
		oObject = Nothing

		If bCollect Then
			' Collecting and then waiting for finalizers makes the released wrappers finalize
			' before this method returns.
			System.GC.Collect()
			System.GC.WaitForPendingFinalizers()
		End If

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' ファイルパス文字列制限(259文字)処理: 長いパスは短い形式(8.3形式)にする。短い形式がない環境ではそのまま
	''' </summary>
	Friend Function CheckFileNameLength(ByVal sFileFullName As String) As String
		On Error Resume Next

		Dim sShort As New System.Text.StringBuilder(260)
		Dim lLen As Integer = 0

		CheckFileNameLength = sFileFullName
		' Paths of 259 characters or fewer are returned unchanged.
		If Len(sFileFullName) > 259 Then
			'エラー(短い形式のない環境)なら lLen は 0 のまま
			lLen = GetShortPathName("\\?\" & sFileFullName, sShort, sShort.Capacity)
			If lLen > 0 Then CheckFileNameLength = Replace(sShort.ToString(), "\\?\", "")
		End If

		If Err.Number <> 0 Then Err.Clear()
	End Function

	''' <summary>
	''' 発生中のエラー(Err)を表示する。エラーがなければ何もしない
	''' </summary>
	''' <remarks>On Error を置くと Err が消えるので置かない</remarks>
	Friend Sub ShowError()
		If Err.Number = 0 Then Exit Sub
		MsgBox(Err.Description & vbCrLf & "(エラー番号:" & Err.Number & ")", MsgBoxStyle.Critical, "エラーメッセージ")
	End Sub

	''' <summary>
	''' 1行分のデータをPdfStreamHeadに追加する(単位はそのまま、他は Trim と DeleteDoubleSpace)
	''' </summary>
	Friend Sub SaveDBLineData(ByVal eReport As genumReport, ByVal lReportNo As Integer, ByVal lLineNo As Integer, ByVal lPageNo As Integer, ByRef sData() As String)
		On Error Resume Next

		Dim eCol As genumCol

		With gclsDbWork
			.AddNew("PdfStreamHead")
			.AddData("ReportId", eReport)
			.AddData("ReportNo", lReportNo)
			.AddData("LineNo", lLineNo)
			.AddData("PageNo", lPageNo)
			' sData is indexed by genumCol, so it must cover every value from eMusi to eTemp3.
			For eCol = genumCol.eMusi To genumCol.eTemp3
				If eCol = genumCol.eUnit Then
					.AddData(gsColName(eCol), sData(eCol))
				Else
					.AddData(gsColName(eCol), DeleteDoubleSpace(Trim(sData(eCol))))
				End If
			Next eCol
			.AddUpdate()
		End With

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' 文字列中の最初の数字(全角も可、小数点を含む)を返す。例: "第12号" → "12"、"10 m当り" → "10"。なければ ""
	''' </summary>
	Friend Function GetNumInText(ByVal vText As Object) As String
		' Full-width digits are converted first, so "１２．５ｍ" becomes "12.5ｍ" and then yields
		' "12.5". A point with no digits after it is not taken, so "3." yields "3".
		Dim m As Match = Regex.Match(ToHalfNum(ThatsNull(vText)), "[0-9]+(\.[0-9]+)?")
		GetNumInText = If(m.Success, m.Value, "")
	End Function

	''' <summary>
	''' セルの数値部分を返す(全角は半角に、桁区切りは除き、符号付き)。例: "1,234.5 m" → "1234.5"。なければ ""
	''' </summary>
	Friend Function GetNumericString(ByVal vText As Object) As String
		' Commas are removed before matching, so "-1,234.5kg" yields "-1234.5" instead of stopping
		' at "-1".
		Dim m As Match = Regex.Match(Replace(ToHalfNum(ThatsNull(vText)), ",", ""), "-?[0-9]+(\.[0-9]+)?")
		GetNumericString = If(m.Success, m.Value, "")
	End Function

	'全角の数字・小数点・マイナスを半角にする
	Private Function ToHalfNum(ByVal sText As String) As String
		Dim sb As New System.Text.StringBuilder(sText)
		For i As Integer = 0 To sb.Length - 1
			' Subtracting &HFEE0 maps the full-width forms onto ASCII. For example, "０" (U+FF10)
			' becomes "0" (U+0030) and "－" (U+FF0D) becomes "-".
			If (sb(i) >= "０"c AndAlso sb(i) <= "９"c) OrElse sb(i) = "．"c OrElse sb(i) = "－"c Then sb(i) = ChrW(AscW(sb(i)) - &HFEE0)
		Next
		Return sb.ToString()
	End Function

	''' <summary>
	''' 連続する半角スペースを1つにする
	''' </summary>
	Friend Function DeleteDoubleSpace(ByVal vText As Object) As String
		Dim sText As String = ThatsNull(vText)
		' One Replace pass is not enough, so the loop repeats until no pair of spaces is left.
		' Four spaces become two after the first pass and one after the second.
		Do While InStr(sText, "  ") > 0
			sText = Replace(sText, "  ", " ")
		Loop
		DeleteDoubleSpace = sText
	End Function

	''' <summary>
	''' 複数行の文字列の各行を Trim する(改行は vbLf)
	''' </summary>
	Friend Function TrimMultiline(ByVal vText As Object) As String
		' Removing CR first means CRLF and LF both split lines, and the result always uses LF.
		Dim sLines() As String = Split(Replace(ThatsNull(vText), vbCr, ""), vbLf)
		For i As Integer = 0 To UBound(sLines)
			sLines(i) = Trim(sLines(i))
		Next
		TrimMultiline = Join(sLines, vbLf)
	End Function

	''' <summary>
	''' 読めない文字(Unicodeの文字コード lCode)をシート上で sRep に置き換える。例: ㎥(13221) → "m3"
	''' </summary>
	Friend Sub ReplaceNotReadUnicode(ByVal xlsSheet As Object, ByVal lCode As Integer, ByVal sRep As String)
		On Error Resume Next

		' ChrW turns the code into a single character, and the replacement covers every cell on
		' the sheet.
		xlsSheet.Cells.Replace(ChrW(lCode), sRep)

		If Err.Number <> 0 Then Err.Clear()
	End Sub

End Module

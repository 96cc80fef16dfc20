Imports System.Data.OleDb

' The host's part for 002: it hands XlsWorker the file, its work database (WorkDb.mdb beside the program,
' made from WorkDb.sql by the build) and the definition, calls XlsToMdb (CsvToMdb for a .csv), and prints
' the rows of PdfStreamHead. With no definition the format chooser is shown; it remembers the last choice
' in LandSetting.xml, which the host keeps in its folder (the current folder).
'   XlsImportHost <workbook or .csv> ["<FolderId><FileId>_<発注機関>_<内容>", e.g. "9271401_堺市 土木関連_設計書(内訳書) パターン１"]
Module XlsImportHost

	Function Main(args As String()) As Integer
		If args.Length < 1 Then
			Console.Error.WriteLine("usage: XlsImportHost <workbook or .csv> [definition]")
			Return 2
		End If
		Dim file As String = IO.Path.GetFullPath(args(0))
		Dim definition As String = If(args.Length > 1, args(1), "")
		Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
		Dim db As String = IO.Path.Combine(folder, "WorkDb.mdb")
		Environment.CurrentDirectory = folder

		Dim worker As New LpXlsImport.XlsWorker With {.MLAppPath = folder}
		AddHandler worker.Progress, AddressOf ShowProgress
		Dim ret As Integer
		If file.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) Then
			ret = worker.CsvToMdb(file, db, definition)
		Else
			ret = worker.XlsToMdb(file, db, definition)
		End If
		Console.WriteLine("returned " & ret & If(worker.Cancel, " (cancelled)", ""))

		Using con As New OleDbConnection
			con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db
			con.Open()
			Using cmd As New OleDbCommand("SELECT * FROM PdfStreamHead ORDER BY ReportId, ReportNo, PageNo, LineNo", con)
				Using rd As OleDbDataReader = cmd.ExecuteReader()
					Do While rd.Read()
						Console.WriteLine(RowText(rd))
					Loop
				End Using
			End Using
		End Using
		Return ret
	End Function

	' "ReportId ReportNo PageNo LineNo |" and then each other column that holds something, as Name=value.
	Private Function RowText(rd As OleDbDataReader) As String
		Dim sb As New Text.StringBuilder
		sb.AppendFormat("{0} {1} {2} {3} |", rd("ReportId"), rd("ReportNo"), rd("PageNo"), rd("LineNo"))
		For i As Integer = 0 To rd.FieldCount - 1
			Dim name As String = rd.GetName(i)
			Dim v As Object = rd.GetValue(i)
			If "ReportId ReportNo PageNo LineNo".Split(" "c).Contains(name) OrElse IsDBNull(v) Then Continue For
			Dim s As String = Convert.ToString(v).Replace(vbCrLf, "/").Replace(vbLf, "/")
			If s = "" OrElse s = "0" Then Continue For
			sb.Append(" ").Append(name).Append("=").Append(s)
		Next
		Return sb.ToString()
	End Function

	Private Sub ShowProgress(ByRef sProc As String, ByRef sMsg As String, ByRef lPer As Integer)
		Console.Error.WriteLine(sMsg & " " & sProc & " " & lPer & "%")
	End Sub

End Module

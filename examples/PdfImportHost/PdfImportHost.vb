Imports System.Data.OleDb

' The host's part for 003: it hands PdfWorker the PDF, its work database (WorkDb.mdb beside the program, made
' by the build from 002's example's WorkDb.sql) and the definition, calls PdfToMdb, and prints the rows of
' PdfStreamHead. By default the sample Utiwake.pdf (two pages of a 工事費内訳書) and Utiwake.def beside the program.
'   PdfImportHost [PDF [definition]]
Module PdfImportHost

	Function Main(args As String()) As Integer
		Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
		Dim pdf As String = IO.Path.GetFullPath(If(args.Length > 0, args(0), IO.Path.Combine(folder, "Utiwake.pdf")))
		Dim definition As String = IO.Path.GetFullPath(If(args.Length > 1, args(1), IO.Path.Combine(folder, "Utiwake.def")))
		Dim db As String = IO.Path.Combine(folder, "WorkDb.mdb")

		Dim worker As New LpPdf2015.PdfWorker
		Dim ret As Integer = worker.PdfToMdb(pdf, db, definition)
		Console.WriteLine("returned " & ret)

		Using con As New OleDbConnection
			con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db
			con.Open()
			Using cmd As New OleDbCommand("SELECT * FROM PdfStreamHead ORDER BY ReportId, ReportNo, PageNo, LineNo", con)
				Using rd As OleDbDataReader = cmd.ExecuteReader()
					Do While rd.Read()
						' "ReportId ReportNo PageNo LineNo |" and then each other column that holds something, as Name=value.
						Dim sb As New Text.StringBuilder
						sb.AppendFormat("{0} {1} {2} {3} |", rd("ReportId"), rd("ReportNo"), rd("PageNo"), rd("LineNo"))
						For i As Integer = 4 To rd.FieldCount - 1
							Dim s As String = Convert.ToString(rd.GetValue(i))
							If s <> "" AndAlso s <> "0" Then sb.Append(" ").Append(rd.GetName(i)).Append("=").Append(s)
						Next
						Console.WriteLine(sb.ToString())
					Loop
				End Using
			End Using
		End Using
		Return ret
	End Function

End Module

Option Strict Off
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Compression
Imports System.Security

' Imports share 002's globals and the forms' message loop, so the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' What the tests share: a sheet of a small .xlsx workbook, writing it, and running 002 as its host does
' (a fresh copy of the work database, XlsWorker.XlsToMdb or CsvToMdb, the rows of PdfStreamHead read back).
Friend Class Sheet
	Friend ReadOnly Name As String
	Friend ReadOnly Cells As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))
	Friend ReadOnly Merges As New List(Of String)

	Friend Sub New(name As String)
		Me.Name = name
	End Sub

	' Sets a cell; rows and columns count from 1.
	Default Friend WriteOnly Property Item(row As Integer, col As Integer) As Object
		Set(value As Object)
			If Not Cells.ContainsKey(row) Then Cells(row) = New SortedDictionary(Of Integer, Object)
			Cells(row)(col) = value
		End Set
	End Property
End Class

Friend Module Books

	' Workbooks go to Books\<name> in the output folder, where the example can be given them too.
	Friend Function BookPath(name As String) As String
		Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Books", name)
		Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
		Return path
	End Function

	Friend Sub WriteXlsx(path As String, ParamArray sheets() As Sheet)
		If File.Exists(path) Then File.Delete(path)
		Using zip As ZipArchive = ZipFile.Open(path, ZipArchiveMode.Create)
			Dim types As String = "", books As String = "", rels As String = ""
			For i As Integer = 1 To sheets.Length
				types &= "<Override PartName=""/xl/worksheets/sheet" & i & ".xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>"
				books &= "<sheet name=""" & SecurityElement.Escape(sheets(i - 1).Name) & """ sheetId=""" & i & """ r:id=""rId" & i & """/>"
				rels &= "<Relationship Id=""rId" & i & """ Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet" & i & ".xml""/>"
				Part(zip, "xl/worksheets/sheet" & i & ".xml", SheetXml(sheets(i - 1)))
			Next
			Part(zip, "[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/>" & types & "</Types>")
			Part(zip, "_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
			Part(zip, "xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets>" & books & "</sheets></workbook>")
			Part(zip, "xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" & rels & "</Relationships>")
		End Using
	End Sub

	Private Function SheetXml(sheet As Sheet) As String
		Dim sb As New Text.StringBuilder("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
		For Each row In sheet.Cells
			sb.Append("<row r=""" & row.Key & """>")
			For Each cell In row.Value
				Dim ref As String = ColumnName(cell.Key) & row.Key
				If TypeOf cell.Value Is String Then
					sb.Append("<c r=""" & ref & """ t=""inlineStr""><is><t xml:space=""preserve"">" & SecurityElement.Escape(CStr(cell.Value)) & "</t></is></c>")
				Else
					sb.Append("<c r=""" & ref & """><v>" & Convert.ToString(cell.Value, Globalization.CultureInfo.InvariantCulture) & "</v></c>")
				End If
			Next
			sb.Append("</row>")
		Next
		sb.Append("</sheetData>")
		If sheet.Merges.Count > 0 Then sb.Append("<mergeCells>" & String.Concat(sheet.Merges.Select(Function(m) "<mergeCell ref=""" & m & """/>")) & "</mergeCells>")
		Return sb.Append("</worksheet>").ToString()
	End Function

	Private Function ColumnName(col As Integer) As String
		Dim s As String = ""
		Do While col > 0
			s = ChrW(65 + (col - 1) Mod 26) & s
			col = (col - 1) \ 26
		Loop
		Return s
	End Function

	Private Sub Part(zip As ZipArchive, name As String, xml As String)
		Using w As New StreamWriter(zip.CreateEntry(name).Open(), New Text.UTF8Encoding(False))
			w.Write("<?xml version=""1.0"" encoding=""UTF-8""?>" & xml)
		End Using
	End Sub

	''' <summary>
	''' Runs the import as the host does and returns the rows of PdfStreamHead, one line each:
	''' "ReportId ReportNo PageNo LineNo |" then Name=value for each other column that holds something.
	''' Message boxes (and any other dialog) that open meanwhile are handed to onDialog, or closed and
	''' their captions collected in shown; without shown, any such dialog fails the test.
	''' </summary>
	Friend Function Import(file As String, definition As String, Optional shown As List(Of String) = Nothing, Optional onDialog As Func(Of Form, Boolean) = Nothing, Optional worker As LpXlsImport.XlsWorker = Nothing) As List(Of String)
		Dim db As String = Path.Combine(Path.GetTempPath(), "LpXlsImportTests-" & Guid.NewGuid().ToString("N") & ".mdb")
		IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WorkDb.mdb"), db)
		If worker Is Nothing Then worker = New LpXlsImport.XlsWorker
		Dim unexpected As Boolean = shown Is Nothing
		If unexpected Then shown = New List(Of String)
		Using watch As New Timer With {.Interval = 200}
			AddHandler watch.Tick, Sub()
									   For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
										   If Not frm.Visible Then Continue For
										   If onDialog IsNot Nothing AndAlso onDialog(frm) Then Continue For
										   shown.Add(frm.Text)
										   frm.Close()
									   Next
								   End Sub
			watch.Start()
			If file.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) Then
				worker.CsvToMdb(file, db, definition)
			Else
				worker.XlsToMdb(file, db, definition)
			End If
		End Using
		If unexpected AndAlso shown.Count > 0 Then Throw New InvalidOperationException("Shown: " & String.Join(", ", shown))
		Dim rows As New List(Of String)
		Using con As New OleDbConnection
			con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db
			con.Open()
			Using cmd As New OleDbCommand("SELECT * FROM PdfStreamHead ORDER BY ReportId, ReportNo, PageNo, LineNo", con)
				Using rd As OleDbDataReader = cmd.ExecuteReader()
					Do While rd.Read()
						Dim sb As New Text.StringBuilder
						sb.AppendFormat("{0} {1} {2} {3} |", rd("ReportId"), rd("ReportNo"), rd("PageNo"), rd("LineNo"))
						For i As Integer = 0 To rd.FieldCount - 1
							Dim v As Object = rd.GetValue(i)
							If i < 4 OrElse IsDBNull(v) Then Continue For
							Dim s As String = Convert.ToString(v).Replace(vbCrLf, "/").Replace(vbLf, "/")
							If s <> "" AndAlso s <> "0" Then sb.Append(" " & rd.GetName(i) & "=" & s)
						Next
						rows.Add(sb.ToString())
					Loop
				End Using
			End Using
		End Using
		IO.File.Delete(db)
		Return rows
	End Function

End Module

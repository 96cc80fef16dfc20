Imports System.Data.OleDb
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Writer
Imports Xunit

' 003's job, as the host runs it: PdfToMdb with a PDF, the work database and the example's definition (工事費内訳書),
' then PdfStreamHead holds the page's head row (LineNo 0) and one row per detail line.
Public Class PdfWorkerTests

	' One page laid out as Utiwake.def says: title, 工事名 in the head, the table's rows 20pt high from Y 160.
	Private Shared Sub MakePdf(sPath As String)
		Dim b As New PdfDocumentBuilder()
		Dim f = b.AddTrueTypeFont(IO.File.ReadAllBytes("/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf"))
		Dim p = b.AddPage(595, 842)
		Dim T = Sub(s As String, x As Double, yTop As Double) p.AddText(s, 10, New PdfPoint(x, 842 - yTop - 10), f)
		T("工事費内訳書", 240, 30)
		T("工事名", 40, 70) : T("市道１号線舗装工事", 110, 70)
		T("舗装工", 42, 165)
		T("表層", 60, 185) : T("t=50mm", 200, 185) : T("m2", 330, 185) : T("1,200", 380, 185) : T("再生密粒度", 460, 185)
		T("交通誘導", 60, 205) : T("一式", 330, 205)
		IO.File.WriteAllBytes(sPath, b.Build())
	End Sub

	<Fact>
	Sub ConvertsAPageIntoHeadAndDetailRows()
		Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "LpPdf2015Tests")
		IO.Directory.CreateDirectory(sDir)
		Dim sPdf As String = IO.Path.Combine(sDir, "内訳書.pdf")
		Dim sMdb As String = IO.Path.Combine(sDir, "WorkDb.mdb")
		MakePdf(sPdf)
		IO.File.Copy(IO.Path.Combine(AppContext.BaseDirectory, "WorkDb.mdb"), sMdb, True)

		Dim pdf As New LpPdf2015.PdfWorker
		Assert.Equal(0, pdf.PdfToMdb(sPdf, sMdb, IO.Path.Combine(AppContext.BaseDirectory, "Utiwake.def")))

		Dim rows As New List(Of String)
		Using con As New OleDbConnection
			con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sMdb
			con.Open()
			Using cmd As New OleDbCommand("SELECT ReportId, ReportNo, LineNo, PageNo, Level1, hName, hStand, hUnit, Quantity1, Outline1 FROM PdfStreamHead ORDER BY LineNo", con)
				Using rd = cmd.ExecuteReader()
					While rd.Read()
						rows.Add(String.Join("|", Enumerable.Range(0, rd.FieldCount).Select(Function(i) If(rd.IsDBNull(i), "", Convert.ToString(rd.GetValue(i))))))
					End While
				End Using
			End Using
		End Using
		Assert.Equal({"4|1|0|1||市道１号線舗装工事|||0|", _
		              "4|1|1|1|舗装工||||0|", _
		              "4|1|2|1||表層|t=50mm|m2|1200|再生密粒度", _
		              "4|1|3|1||交通誘導||式|1|"}, rows)
	End Sub

End Class

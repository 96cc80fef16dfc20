Imports Xunit

' The CSV format 1010013: a Shift_JIS 工事数量総括表 imported through XlsWorker.CsvToMdb, as the host calls it.
Public Class CsvFormatTests

	<Fact>
	Sub Kanto1010013_Summary()
		' Headings and items sit in the first column with blank rows between them. The expected
		' rows join 掘削 and 土砂 into one hName and take m3 and 100 from the row below.
		Dim csv As String = BookPath("1010013\総括表.csv")
		IO.File.WriteAllLines(csv, {
			"工事区分・工種・種別・細別,コード,規格,単位,数量,,摘要",
			"道路改良,,,,,,", ",,,,,,", ",,,,,,",
			" 土工,,,,,,", ",,,,,,", ",,,,,,",
			"   掘削,ABC123,,,,,備考", "   土砂,,,,,,", ",,m3,,100,,",
			"直接工事費,,,,,,"}, Text.Encoding.GetEncoding("Shift_JIS"))
		Dim rows As List(Of String) = Import(csv, "1010013_関東地方整備局_工事数量総括表_")
		Assert.Equal({
			"4 1 1 2 | Level1=道路改良",
			"4 1 1 3 | Level2=土工",
			"4 1 1 4 | hName=掘削 土砂 hStand=ABC123 hUnit=m3 Quantity1=100 Outline1=備考 UserCode=1 UserCodeType=6",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表"},
			rows)
	End Sub

End Class

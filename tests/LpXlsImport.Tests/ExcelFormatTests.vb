Imports Xunit

' One test per Excel format: a small workbook laid out as that format's importer reads it, imported
' through XlsWorker.XlsToMdb with the format's definition, as the host calls it.
Public Class ExcelFormatTests

	''' <summary>
	''' Joining both lists with vbLf compares them as one string, so a failing test prints the whole
	''' expected and actual listing rather than only the first index that differs.
	''' </summary>
	Private Shared Sub AssertRows(expected As String(), actual As List(Of String))
		Assert.Equal(String.Join(vbLf, expected), String.Join(vbLf, actual))
	End Sub

	<Fact>
	Sub Oita9440002_Breakdown()
		Dim s As New Sheet("内訳書")
		s(2, 2) = "工事区分・工種・種別"
		s(3, 2) = "・・・・直接工事費"
		s(4, 2) = "　　　　①道路改良"
		s(5, 2) = "　　　　　②土工"
		' The 掘削 row keeps its 規格, quantity and unit in columns 3 to 5, which the expected item
		' row reads as hStand 土砂, Quantity1 50 and hUnit m3.
		s(6, 2) = "　　　　　　　　掘削"
		s(6, 3) = "土砂"
		s(6, 4) = 50
		s(6, 5) = "m3"
		s(7, 2) = "・・・間接工事費"
		s(8, 2) = "以上"
		Dim book As String = BookPath("9440002\見積参考資料.xlsx")
		WriteXlsx(book, s)
		' The 直接工事費 line, ①道路改良 and ②土工 become Level0, Level1 and Level2 headings, each with hUnit
		' 式 and Quantity1 1. Rows 7 and 8, 間接工事費 and 以上, add no expected rows.
		AssertRows({
			"4 1 1 1 | Level0=・・・・直接工事費 hUnit=式 Quantity1=1",
			"4 1 1 2 | Level1=①道路改良 hUnit=式 Quantity1=1",
			"4 1 1 3 | Level2=②土工 hUnit=式 Quantity1=1",
			"4 1 1 4 | hName=掘削 hStand=土砂 hUnit=m3 Quantity1=50 UserCode=1 UserCodeType=6",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表"},
			Import(book, "9440002_大分県 総務部 振興局_見積参考資料(内訳書)"))
	End Sub

	<Fact>
	Sub AWorkDatabaseThatCannotBeWritten_ReturnsTheErrorNotSuccess()
		' A sheet with only the header, one heading and 以上 is enough here, because the test checks
		' only that the failed write is reported.
		Dim s As New Sheet("内訳書")
		s(2, 2) = "工事区分・工種・種別"
		s(3, 2) = "・・・・直接工事費"
		s(4, 2) = "以上"
		Dim book As String = BookPath("9440002\書けない.xlsx")
		WriteXlsx(book, s)
		' A unique temp name keeps separate runs from meeting each other's database copies.
		Dim db As String = IO.Path.Combine(IO.Path.GetTempPath(), "LpXlsImportTests-" & Guid.NewGuid().ToString("N") & ".mdb")
		' The import writes into a copy of WorkDb.mdb, so the file in the test output folder is
		' left unchanged.
		IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WorkDb.mdb"), db)
		Using con As New System.Data.OleDb.OleDbConnection
			' Microsoft.Jet.OLEDB.4.0 is registered only for 32-bit processes, so this test needs
			' a 32-bit test run.
			con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db
			con.Open()
			' With PdfStreamTj dropped, the import has nowhere to store that table's data, which
			' is the failure the assertion below looks for.
			Using cmd As New System.Data.OleDb.OleDbCommand("DROP TABLE PdfStreamTj", con)
				cmd.ExecuteNonQuery()
			End Using
		End Using
		' Only a non-zero result is required, since zero would mean the import reported success.
		Assert.NotEqual(0, New LpXlsImport.XlsWorker().XlsToMdb(book, db, "9440002_大分県 総務部 振興局_見積参考資料(内訳書)"))
		IO.File.Delete(db)
	End Sub

	<Fact>
	Sub Aomori9020009_Summary()
		Dim s As New Sheet("工事数量総括表")
		' Each cell stacks its text on lines split by vbLf and ends with a ﾚﾍﾞﾙ line. ﾚﾍﾞﾙ 1 and
		' ﾚﾍﾞﾙ 2 give the Level1 and Level2 headings in the expected rows.
		s(4, 1) = "道路改良" & vbLf & vbLf & vbLf & "ﾚﾍﾞﾙ 1"
		s(5, 1) = "土工" & vbLf & vbLf & vbLf & "ﾚﾍﾞﾙ 2"
		' A ﾚﾍﾞﾙ 4 cell is an item: its first line becomes hName, and the second and third lines
		' are joined with / into hStand 土砂/ＢＨ.
		s(6, 1) = "掘削" & vbLf & "土砂" & vbLf & "ＢＨ" & vbLf & "ﾚﾍﾞﾙ 4"
		s(6, 2) = 100
		s(6, 3) = "m3"
		s(6, 4) = "備考"
		' Rows 7 and 8, 直接工事費計 with a leading space and 以上, add no expected rows.
		s(7, 1) = " 直接工事費計"
		s(8, 1) = "以上"
		Dim book As String = BookPath("9020009\総括表.xlsx")
		WriteXlsx(book, s)
		' Only the first expected row carries BodyDelimiter=1.
		AssertRows({
			"4 1 1 1 | BodyDelimiter=1 Level1=道路改良",
			"4 1 1 2 | Level2=土工",
			"4 1 1 3 | hName=掘削 hStand=土砂/ＢＨ hUnit=m3 Quantity1=100 Outline1=備考 UserCode=1 UserCodeType=6",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=施工 第,号表"},
			Import(book, "9020009_青森県 土木関連_工事数量総括表(本工事費工事数量総括表)"))
	End Sub

	<Fact>
	Sub Ushiku9082191_Breakdown()
		Dim s As New Sheet("本工事費内訳書")
		' Each heading sits on one row with its 1 and 式 on the next. The expected rows give 道路改良,
		' which has no indent, as Level0 and 土工, indented six spaces, as Level3.
		s(5, 1) = "道路改良"
		s(6, 2) = 1
		s(6, 3) = "式"
		s(8, 1) = "      土工"
		s(9, 2) = 1
		s(9, 3) = "式"
		' 掘削 on row 11 is followed by a row holding its 規格 土砂, quantity, unit, reference and
		' remark, and the expected rows merge the two into one item.
		s(11, 1) = "        掘削"
		s(12, 1) = "土砂"
		s(12, 2) = 100
		s(12, 3) = "m3"
		' For the reference Ｂ1-2号 the expected UserCode is 1002 and UserCodeType is 6, the leading
		' number of the Ｂ,号 format row.
		s(12, 6) = "Ｂ1-2号"
		s(12, 7) = "備考"
		s(14, 1) = "直接工事費計"
		s(15, 1) = "以上"
		Dim book As String = BookPath("9082191\設計書.xlsx")
		WriteXlsx(book, s)
		' This format lists six code formats, numbered 5 to 10, although the sheet uses only Ｂ.
		AssertRows({
			"4 1 1 1 | BodyDelimiter=1 Level0=道路改良 hUnit=式 Quantity1=1",
			"4 1 1 2 | Level3=土工 hUnit=式 Quantity1=1",
			"4 1 1 3 | hName=掘削 hStand=土砂 hUnit=m3 Quantity1=100 Outline1=備考 UserCode=1002 UserCodeType=6",
			"5 -1 -1 -1 | Level3=UserCodeFormat hName=Ａ,号",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=Ｂ,号",
			"7 -1 -1 -1 | Level3=UserCodeFormat hName=Ｃ,号",
			"8 -1 -1 -1 | Level3=UserCodeFormat hName=特,号",
			"9 -1 -1 -1 | Level3=UserCodeFormat hName=単,号",
			"10 -1 -1 -1 | Level3=UserCodeFormat hName=J,号"},
			Import(book, "9082191_牛久市 土木関連_設計書(本工事費内訳書)"))
	End Sub

	<Fact>
	Sub Ishikawa9170001_Breakdown()
		Dim s As New Sheet("内訳表")
		s(4, 1) = " 道路改良"
		s(5, 1) = "   土工"
		s(6, 1) = "       掘削工"
		' One cell holds both the item name and its 規格, on two lines.
		s(7, 1) = "         掘削" & vbLf & "土砂"
		s(7, 2) = 100
		s(7, 3) = "m3"
		s(7, 6) = vbLf & "施工　第1号表" & vbLf & "備考"
		s(9, 1) = "   直接工事費計"
		s(10, 1) = "以上"
		' 明細書, pages of 13 rows: table 1's 計 falls on its page's last row (13), table 2 starts page 2 (row 14).
		Dim m As New Sheet("明細書")
		m(1, 1) = "明細　第1号"
		m(1, 3) = "掘削 100 m3当り"
		m(4, 1) = "         バックホウ"
		m(4, 2) = 2
		m(4, 3) = "h"
		m(13, 1) = "　　　　　　　　　　　　計"
		m(14, 1) = "明細　第2号"
		m(14, 3) = "運搬 10 m3当り"
		m(17, 1) = "         ダンプ"
		m(17, 2) = 1
		m(17, 3) = "h"
		m(26, 1) = "　　　　　　　　　　　　計"
		Dim book As String = BookPath("9170001\工事実施設計書.xlsx")
		WriteXlsx(book, s, m)
		' In the expected rows, an item's UserCodeType matches the leading number of the
		' UserCodeFormat row its reference fits: 施工 第1号表 gives 6, and the 明細 tables give 5.
		AssertRows({
			"4 1 1 1 | BodyDelimiter=1 Level0=道路改良",
			"4 1 1 2 | Level1=土工",
			"4 1 1 3 | Level3=掘削工",
			"4 1 1 4 | hName=掘削 hStand=土砂/ hUnit=m3 Quantity1=100 Outline1=備考 UserCode=1 UserCodeType=6",
			"5 -1 -1 -1 | Level3=UserCodeFormat hName=明細 第,号表",
			"5 1 2 0 | hName=掘削 hUnit=m3 Quantity1=100 UserCode=1 UserCodeType=5",
			"5 1 2 1 | hName=バックホウ hUnit=h Quantity1=2",
			"5 2 3 0 | hName=運搬 hUnit=m3 Quantity1=10 UserCode=2 UserCodeType=5",
			"5 2 3 1 | hName=ダンプ hUnit=h Quantity1=1",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=施工 第,号表"},
			Import(book, "9170001_石川県 土木関連_工事実施設計書(本工事費内訳表)"))
	End Sub

	<Fact>
	Sub Osaka9270009_Kanenuki()
		Dim s As New Sheet("金抜設計書")
		' This format reads fixed positions: the heading in column 1, the item name in column 2,
		' its 規格 in column 7 on the next row, and the quantity, unit, remark and reference three
		' rows below the name in columns 23, 29, 45 and 52.
		s(93, 1) = "道路改良"
		s(97, 2) = "掘削"
		s(98, 7) = "土砂"
		s(100, 29) = "m3"
		s(100, 23) = 100
		s(100, 52) = "第1号代価表"
		s(100, 45) = "備考"
		s(101, 1) = "＊直接工事費＊"
		Dim book As String = BookPath("9270009\金抜設計書.xlsx")
		WriteXlsx(book, s)
		' 第1号代価表 gives UserCodeType 6, the leading number of the 第,号代価表 format row in this
		' format's list.
		AssertRows({
			"4 1 1 1 | Level3=道路改良 hUnit=式 Quantity1=1",
			"4 1 1 2 | hName=掘削 hStand=土砂 hUnit=m3 Quantity1=100 Outline1=備考 UserCode=1 UserCodeType=6",
			"5 -1 -1 -1 | Level3=UserCodeFormat hName=第,号内訳書",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表"},
			Import(book, "9270009_大阪府 土木関連_金抜設計書"))
	End Sub

	<Fact>
	Sub Sakai9271401_Pattern1()
		Dim s As New Sheet("経費計算")
		s(4, 3) = "掘削"
		s(4, 4) = "土砂"
		s(5, 4) = "ＢＨ"
		' The unit ㎥ is expected back as m3.
		s(5, 5) = "㎥"
		s(5, 7) = 100
		' Here 第1号代価表 gives UserCodeType 7, because in this format's list 第,号代価表 is row 7.
		s(5, 16) = "第1号代価表"
		s(6, 3) = "共通仮設費"
		s(8, 1) = "以上"
		Dim book As String = BookPath("9271401\設計書1.xlsx")
		WriteXlsx(book, s)
		' The 規格 cells 土砂 and ＢＨ on rows 4 and 5 are joined with a space into hStand, and 共通仮設費
		' and 以上 add no rows.
		AssertRows({
			"4 1 1 1 | hName=掘削 hStand=土砂 ＢＨ hUnit=m3 Quantity1=100 UserCode=1 UserCodeType=7",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号内訳書",
			"7 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表"},
			Import(book, "9271401_堺市 土木関連_設計書(内訳書) パターン１"))
	End Sub

	<Fact>
	Sub Sakai9271402_Pattern2()
		Dim s As New Sheet("費目")
		' 本工事費 on row 3 yields no expected row; the first row expected is 土工 with 掘削 as its 規格.
		s(3, 1) = "本工事費"
		s(5, 2) = "土工"
		s(5, 3) = "掘削"
		s(6, 4) = "式"
		s(6, 6) = 1
		' The reference 第1号内訳書参照 matches the 第,号内訳書 format and gives UserCodeType 6, with the
		' trailing 参照 not kept anywhere in the expected row.
		s(6, 13) = "第1号内訳書参照"
		s(7, 2) = "共通仮設費"
		s(10, 1) = "以上"
		Dim book As String = BookPath("9271402\設計書2.xlsx")
		WriteXlsx(book, s)
		AssertRows({
			"4 1 1 2 | hName=土工 hStand=掘削 hUnit=式 Quantity1=1 UserCode=1 UserCodeType=6",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号内訳書",
			"7 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表"},
			Import(book, "9271402_堺市 土木関連_設計書(内訳書) パターン２"))
	End Sub

	''' <summary>
	''' Shared by the two pattern 3 tests, which differ only in the definition used to read it.
	''' </summary>
	Private Shared Function HonKouji() As Sheet
		Dim s As New Sheet("本工事")
		s(6, 1) = "道路改良"
		s(10, 3) = "掘削"
		s(10, 4) = "土砂"
		s(10, 5) = 100
		s(10, 6) = "m3"
		s(10, 9) = "第1号単価表"
		s(14, 3) = "交通誘導"
		s(14, 5) = 1
		s(14, 6) = "式"
		' 共通第3号 is the reference the two definitions treat differently: one expects it as a code,
		' the other as part of hStand.
		s(14, 9) = "共通第3号"
		s(18, 2) = "直接工事費計"
		s(20, 1) = "以上"
		Return s
	End Function

	<Fact>
	Sub Sakai9271403_Pattern3AsDaika()
		Dim book As String = BookPath("9271403\設計書3.xlsx")
		WriteXlsx(book, HonKouji())
		' Read as a 代価, 共通第3号 yields UserCode 13 and UserCodeType 7 from the 共通第,号 row, and is
		' also kept as Outline1.
		AssertRows({
			"4 1 1 1 | Level2=道路改良 Level3=道路改良 hName=道路改良",
			"4 1 1 2 | hName=掘削 hStand=土砂 hUnit=m3 Quantity1=100 UserCode=1 UserCodeType=6",
			"4 1 1 3 | hName=交通誘導 hUnit=式 Quantity1=1 Outline1=共通第3号 UserCode=13 UserCodeType=7",
			"5 -1 -1 -1 | Level3=UserCodeFormat hName=第,号内訳書",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号単価表",
			"7 -1 -1 -1 | Level3=UserCodeFormat hName=共通第,号"},
			Import(book, "9271403_堺市 土木関連_設計書(内訳書) パターン３（共通を代価として取得）"))
	End Sub

	<Fact>
	Sub Sakai9271404_Pattern3AsTanka()
		Dim book As String = BookPath("9271404\設計書3.xlsx")
		WriteXlsx(book, HonKouji())
		' Read as a 単価, 共通第3号 is kept only in hStand, and the item has no code.
		AssertRows({
			"4 1 1 1 | Level2=道路改良 Level3=道路改良 hName=道路改良",
			"4 1 1 2 | hName=掘削 hStand=土砂 hUnit=m3 Quantity1=100 UserCode=1 UserCodeType=6",
			"4 1 1 3 | hName=交通誘導 hStand=共通第3号 hUnit=式 Quantity1=1",
			"5 -1 -1 -1 | Level3=UserCodeFormat hName=第,号内訳書",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号単価表",
			"7 -1 -1 -1 | Level3=UserCodeFormat hName=共通第,号"},
			Import(book, "9271404_堺市 土木関連_設計書(内訳書) パターン３（共通を単価として取得）"))
	End Sub

	<Fact>
	Sub Sakai9271405_Kanenuki()
		Dim s As New Sheet("金抜設計書")
		s(3, 2) = "＊＊本工事費＊＊"
		s(7, 1) = "1"
		s(7, 2) = "道路改良"
		' The number cells in column 1, 1 and 6, sit beside the heading and the item.
		s(11, 1) = "6"
		s(11, 7) = "掘削"
		s(12, 7) = "土砂"
		s(14, 29) = "m3"
		s(14, 23) = 100
		s(15, 1) = "＊直接工事費＊"
		' A full 代価表 page (rows 44 to 86): its header, then twelve items three rows apart from row 50.
		s(45, 16) = "掘削"
		' The title 第1号代価表 gives the expected table head with UserCode 1. The body item on row 11
		' has no reference, so it expects no code.
		s(46, 3) = "第1号代価表"
		' Each of the twelve items has its name on one row and its quantity and unit on the row
		' after.
		For i As Integer = 0 To 11
			s(50 + 3 * i, 2) = "作業員" & (i + 1)
			s(51 + 3 * i, 20) = 1
			s(51 + 3 * i, 26) = "人"
		Next
		Dim book As String = BookPath("9271405\金抜き設計書.xlsx")
		WriteXlsx(book, s)
		' The expected list is four fixed rows followed by twelve item rows, 6 1 2 1 to 6 1 2 12,
		' built with Enumerable.Range.
		AssertRows({
			"4 0 1 1 | Level0=道路改良 hUnit=式 Quantity1=1",
			"4 0 1 2 | hName=掘削 hStand=土砂/ hUnit=m3 Quantity1=100",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表",
			"6 1 2 0 | hName=掘削 hStand=/ hUnit=式 Quantity1=1 UserCode=1 UserCodeType=6"}.Concat(
			Enumerable.Range(1, 12).Select(Function(i) "6 1 2 " & i & " | hName=作業員" & i & " hStand=/ hUnit=人 Quantity1=1")).ToArray(),
			Import(book, "9271405_堺市 土木関連_設計書(金抜き設計書)"))
	End Sub

	<Fact>
	Sub Fukuoka9400001_Breakdown()
		Dim s As New Sheet("内訳表")
		s(4, 1) = " 道路改良"
		s(5, 1) = "   土工"
		s(7, 1) = "         掘削" & vbLf & "土砂"
		s(7, 2) = 100
		s(7, 3) = "m3"
		s(7, 6) = vbLf & "明細　第1号表" & vbLf & "備考"
		s(8, 1) = "直接工事費計"
		s(9, 1) = "以上"
		Dim book As String = BookPath("9400001\金抜設計書Ｌｐ１'14.xlsx")
		WriteXlsx(book, s)
		AssertRows({
			"4 1 1 1 | Level0=道路改良",
			"4 1 1 2 | Level1=土工",
			"4 1 1 4 | hName=掘削 hStand=土砂/ hUnit=m3 Quantity1=100 Outline1=備考 UserCode=1 UserCodeType=5",
			"5 -1 -1 -1 | Level3=UserCodeFormat hName=明細 第,号表",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=施工 第,号表"},
			Import(book, "9400001_福岡県 土木関連_金抜設計書(本工事費内訳表)"))
	End Sub

	' Three books: the one chosen holds 工事内訳表, its (設計図書) book 施工代価表, its (見積参考資料) book
	' neither. 施工 第1号表 stands twice, so frmCheckMultipleBook asks which to keep; the second is kept.
	<Fact>
	Sub Okayama9330001_ThreeBooks()
		Dim u As New Sheet("工事内訳表")
		u(4, 2) = "道路改良"
		u(8, 9) = "掘削"
		u(9, 9) = "土砂"
		u(11, 20) = "m3"
		u(11, 19) = 100
		u(11, 24) = "施工第1号表"
		u(12, 1) = "直接工事費"
		u(14, 1) = "以上"
		Dim d As New Sheet("施工代価表")
		' Tables start at rows 1, 41 and 81, each with its title at column 23, its quantity and
		' unit one row down, and one work item three and four rows down.
		For Each p In {(1, 1, "掘削", "バックホウ"), (41, 2, "運搬", "ダンプ"), (81, 1, "掘削", "人力")}
			d(p.Item1, 1) = p.Item3
			d(p.Item1, 23) = "施工第" & p.Item2 & "号表"
			d(p.Item1 + 1, 31) = 100
			d(p.Item1 + 1, 36) = "m3"
			d(p.Item1 + 3, 1) = p.Item4
			d(p.Item1 + 4, 19) = 2.5
			d(p.Item1 + 4, 20) = "h"
		Next
		Dim book As String = BookPath("9330001\工事.xlsx")
		WriteXlsx(book, u)
		WriteXlsx(BookPath("9330001\工事(設計図書).xlsx"), d)
		WriteXlsx(BookPath("9330001\工事(見積参考資料).xlsx"), New Sheet("見積"))
		Dim listed As String() = Nothing
		' The callback answers only frmCheckMultipleBook and returns True for it on every call;
		' any other form gets False.
		Dim rows As List(Of String) = Import(book, "9330001_岡山県 土木関連_設計図書(工事内訳表)", onDialog:=
			Function(frm)
				If frm.Name <> "frmCheckMultipleBook" Then Return False
				' The list is read and changed on the first call only, so a later call for the
				' same form does not click OK again.
				If listed Is Nothing Then
					Dim lst As CheckedListBox = frm.Controls.OfType(Of CheckedListBox)().Single()
					listed = lst.Items.Cast(Of Object)().Select(Function(o, i) o.ToString() & If(lst.GetItemChecked(i), " ✓", "")).ToArray()
					' Unchecking item 0 and checking item 1 keeps the table on page 3 instead of
					' the one first checked on page 1.
					lst.SetItemChecked(0, False)
					lst.SetItemChecked(1, True)
					CType(frm.AcceptButton, Button).PerformClick()
				End If
				Return True
			End Function)
		' The listing records the state before the change: both duplicates by page, with the first
		' one checked.
		Assert.Equal({"施工 第1号表  (1ページ) ✓", "施工 第1号表  (3ページ)"}, listed)
		' Table 1 with バックホウ is absent, while tables 2 and 3 remain with their own codes 2 and 1.
		AssertRows({
			"4 1 1 1 | Level0=道路改良 hUnit=式 Quantity1=1",
			"4 1 1 2 | hName=掘削 hStand=土砂 hUnit=m3 Quantity1=100 UserCode=1 UserCodeType=6",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=施工 第,号表",
			"6 2 2 0 | hName=運搬 hUnit=m3 Quantity1=100 UserCode=2 UserCodeType=6",
			"6 2 2 1 | hName=ダンプ hUnit=h Quantity1=2.5",
			"6 3 3 0 | hName=掘削 hUnit=m3 Quantity1=100 UserCode=1 UserCodeType=6",
			"6 3 3 1 | hName=人力 hUnit=h Quantity1=2.5"},
			rows)
	End Sub

	<Fact>
	Sub Oita9440001_Estima()
		Dim s As New Sheet("ESTIMA")
		s(3, 1) = "費目・工種・施工名称など"
		' 道路改良 in column 2 and 土工 in column 3 are expected as Level0 and Level1 headings, each
		' with hUnit 式 and Quantity1 1.
		s(4, 2) = "道路改良"
		s(5, 3) = "土工"
		' Name and 規格 share one cell split by vbLf, and the expected row splits them into hName
		' and hStand.
		s(6, 7) = "掘削" & vbLf & "土砂"
		' The quantity 120.5 is expected unrounded.
		s(6, 8) = 120.5
		s(6, 9) = "m3"
		s(7, 1) = "直接工事費"
		s(8, 1) = "以上"
		Dim book As String = BookPath("9440001\工事費内訳書.xlsx")
		WriteXlsx(book, s)
		AssertRows({
			"4 1 1 1 | Level0=道路改良 hUnit=式 Quantity1=1",
			"4 1 1 2 | Level1=土工 hUnit=式 Quantity1=1",
			"4 1 1 3 | hName=掘削 hStand=土砂 hUnit=m3 Quantity1=120.5 UserCode=1 UserCodeType=6",
			"6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表"},
			Import(book, "9440001_大分県 土木建築部_工事費内訳書"))
	End Sub

End Class

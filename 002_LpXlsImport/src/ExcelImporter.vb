' Converts the sheets of an Excel workbook into PdfStreamHead rows through the shared gclsDbWork
' writer, reporting progress through gclsXls. GetFileNames, GetSheetNames and GetDocumentNames
' only hand back fixed settings, XlsToMdbInitType adds two format rows, and XlsToMdb is then
' called per sheet, picks a parser by sheet name and gives it a slice of the progress bar based on
' how many sheets this instance has already seen. Each parser walks the sheet in two-row items
' inside fixed 42-row (or, for 経費計算, 32-row) pages. It fills a 41-slot string buffer indexed by
' genumCol and writes one record per non-empty item, plus a LineNo 0 row whenever a new report
' number starts. Every method except GetDaikaNum and the constructor runs under On Error Resume
' Next, and the parsers return the pending error number.
Option Strict Off
Option Explicit On
Public Class ExcelImporter
	''' <summary>
	''' Counts XlsToMdb calls on this instance and is set to 0 only in the constructor, so the
	''' progress split in XlsToMdb holds only while each sheet is passed once to a fresh instance.
	''' </summary>
	Private mlCalcSheetCount As Integer
	
	Public Sub GetFileNames(ByRef sFileNames() As String)
		'ファイルの場合のみ
		
		On Error Resume Next
		
		' The caller always gets exactly one element, an empty string, rather than an empty array.
		ReDim sFileNames(0)
		sFileNames(0) = ""
	End Sub
	
	Public Sub GetSheetNames(ByRef sSheetNames() As String)
		'最初にコールされます（GetFileNamesの後）
		'コンバート対象のシート名を取得します。
		'sSheetNames(0)に"*"をセットした場合すべてのシートが解析対象となり順番はシートの順番となります。
		'sSheetNames(0)="経費計算"とすると指定したシートの解析を最初に行います。
		'存在しないシート名を指定した場合は解析をスキップします。
		
		On Error Resume Next
		ReDim sSheetNames(0)
		sSheetNames(0) = "*"
	End Sub
	
	Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
		'ドキュメントの取得
		
		On Error Resume Next
		
		' Writes into the caller's array: first index 0 holds the plain name and 1 the 第,号 form,
		' second index is the document slot; slots 6 and 7 are the values the parsers store in
		' buffer slot 34. With a caller array smaller than 2 by 8, the assignments that do not fit
		' are skipped because errors are ignored.
		sDocumentNames(0, 4) = "経費計算書"
		sDocumentNames(0, 6) = "内訳書"
		sDocumentNames(1, 6) = "第,号内訳書"
		sDocumentNames(0, 7) = "代価表"
		sDocumentNames(1, 7) = "第,号代価表"
	End Sub
	
	Public Function XlsToMdbInitType() As Integer
		'書式データの移動
		'質問内容:代価表／代価表の書式と式番への対応について
		'        :式名称が「第,号代価表」の場合、型式の欄に数字以外の文字
		'        :があることが原因でエラーとなる場合がある。
		'回答	  :FormatName=UserCodeFormatとしてはどうでしょうか？
		
		On Error Resume Next
		
		'内訳書
		gclsDbWork.AddNew("PdfStreamHead")
		' eDaika1 is paired with the 内訳書 form and eDaika2 below with the 代価表 form, matching the
		' ReportId values XlsToMdbUtiwake and XlsToMdbDaika write. Imported rows always get LineNo
		' 0 or higher, so the -1 keys never collide with them.
		gclsDbWork.AddData("ReportId", genumReport.eDaika1)
		gclsDbWork.AddData("ReportNo", -1)
		gclsDbWork.AddData("LineNo", -1)
		gclsDbWork.AddData("PageNo", -1)
		gclsDbWork.AddData("Level3", "UserCodeFormat")
		gclsDbWork.AddData("hName", "第,号内訳書")
		gclsDbWork.AddUpdate()
		'代価表
		gclsDbWork.AddNew("PdfStreamHead")
		gclsDbWork.AddData("ReportId", genumReport.eDaika2)
		gclsDbWork.AddData("ReportNo", -1)
		gclsDbWork.AddData("LineNo", -1)
		gclsDbWork.AddData("PageNo", -1)
		gclsDbWork.AddData("Level3", "UserCodeFormat")
		gclsDbWork.AddData("hName", "第,号代価表")
		gclsDbWork.AddUpdate()
	End Function
	
	Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer
		'コンバート実行関数です
		'引数のxlsBookには全体のExcelブック情報が渡されます
		'引数のsSheetNameには解析対象のシート名が渡されます
		'この関数の中で渡されたシートの解析を行い情報をDbWorkクラス：gclsDbWorkを用い
		'財務省指定のテーブル構造に落とし込んでください。
		'コンバート処理途中でデータ不備等によりコンバートを中断する場合にはメッセージ
		'を表示後EndPgmExitを使用しこの関数より抜けコンバート処理全体を終了してください
		'EndPgmExitを使用しない場合コンバート処理は継続されますのでご注意ください。
		'XlsToMdbの戻り値は関数内でエラーが発生した場合に-1その他処理続行の場合には0を
		'セットしてください。その他の値をセットするとコンバート処理を抜けます
		
		Dim lRtn, Gage As Integer
		Dim flg As Integer
		
		On Error Resume Next
		
		' Runs on the target sheet before dispatch, so whatever these replacements change is
		' already in place when the parsers read cell text.
		ReplaceNotReadUnicode(xlsBook.Worksheets(sSheetName), 13221, "m3")
		ReplaceNotReadUnicode(xlsBook.Worksheets(sSheetName), 8467, "L")
		' Progress start is Int(100 / sheet count) times the sheets already seen: with 3 sheets
		' the second call gets Int(33.3) * 1 = 33 and end 66, the third gets start 66. Above 100
		' sheets Int yields 0, so every range is 0 until the last sheet.
		flg = Int(100 / xlsBook.Worksheets.Count) * mlCalcSheetCount
		' True only when this call is for the last sheet of the workbook.
		If mlCalcSheetCount + 1 = xlsBook.Worksheets.Count Then
			' Forcing 100 on the last sheet covers what Int drops, since 3 * 33 only reaches 99.
			Gage = 100
		Else
			Gage = Int(100 / xlsBook.Worksheets.Count) * (mlCalcSheetCount + 1)
		End If
		' Incremented only after both bounds are computed, so the first call gets start 0.
		mlCalcSheetCount = mlCalcSheetCount + 1
		
		' Only the exact names 経費計算 and 内訳書 get their own parsers; every other sheet goes to
		' XlsToMdbDaika, which itself skips sheets whose title cell is not 代価表.
		If sSheetName = "経費計算" Then
			lRtn = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", flg, Gage)
		ElseIf sSheetName = "内訳書" Then
			lRtn = XlsToMdbUtiwake(xlsBook, "内訳書を読込中...", "3/4", flg, Gage)
		Else
			lRtn = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", flg, Gage)
		End If
		
		XlsToMdb = lRtn
		
		' lRtn already carries the parser's error number; this only reports and clears an error
		' still pending here.
		If Err.Number Then
			ShowError()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
	End Function
	
	Private Function XlsToMdbKeihi(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
		'経費計算のコンバート処理
		
		Dim objShe As Object
		Dim i As Integer
		Dim sMonth As String
		Dim uUtiCol As genumCol
		
		Dim sBuf(40) As String
		Dim lUtiLineNo As Integer
		Dim lPageNo As Integer
		Dim lLastRow As Integer
		Dim lRtn As Integer
		
		On Error Resume Next
		
		gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)
		
		objShe = xlsBook.Worksheets("経費計算")
		
		' The used-range row count serves as the last row; the loop runs while i is below it, so
		' row i+1 of each pair stays within that count.
		lLastRow = objShe.UsedRange.Rows.Count
		
		lPageNo = 1
		lUtiLineNo = 1
		
		' Items start at row 4 and take two rows each, read from the pair i and i+1.
		i = 4
		While i < lLastRow
			
			' Reading stops at the first pair whose column 3, with spaces removed, contains 共通仮設費;
			' that pair is not written.
			If InStr(Replace(objShe.Cells(i, 3).Text & objShe.Cells(i + 1, 3).Text, " ", ""), "共通仮設費") > 0 Then Exit While
			Array.Clear(sBuf, 0, sBuf.Length)
			
			'総括表データ
			sBuf(18) = "0"
			' Numeric slots default to "0" so empty cells still store a number; Array.Clear left
			' the other slots Nothing, which compares equal to "" in VB.
			sBuf(19) = "0"
			sBuf(27) = "0"
			sBuf(28) = "0"
			sBuf(29) = "0"
			sBuf(30) = "0"
			sBuf(31) = "0"
			sBuf(32) = "0"
			sBuf(33) = "0"
			sBuf(34) = "0"
			
			' Column 2 text goes to slot 21 and column 3 text to slot 24, never both; since a
			' record needs slot 24, pairs with column 2 text add no record but still use up a line
			' number.
			If objShe.Cells(i, 2).Text & objShe.Cells(i + 1, 2).Text <> "" Then
				sBuf(21) = Trim(objShe.Cells(i, 2).Text & " " & objShe.Cells(i + 1, 2).Text)
			ElseIf objShe.Cells(i, 3).Text & objShe.Cells(i + 1, 3).Text <> "" Then
				sBuf(24) = Trim(objShe.Cells(i, 3).Text & " " & objShe.Cells(i + 1, 3).Text)
			End If
			'項目に変換
			Select Case sBuf(24)
				' Matches only this exact spacing and turns it into the unspaced heading.
				Case "直  接  工  事  費"
					sBuf(24) = "直接工事費"
			End Select
			sBuf(25) = Trim(objShe.Cells(i, 4).Text & " " & objShe.Cells(i + 1, 4).Text)
			sBuf(26) = Trim(objShe.Cells(i + 1, 5).Text)
			sBuf(27) = ThatsNullNum(objShe.Cells(i + 1, 7).Text, 0)
			' Column 16 of the second row may hold a reference such as 第12号内訳書 or 第A-1-17号代価表,
			' checked by the Like patterns below.
			sMonth = Trim(objShe.Cells(i + 1, 16).Text)
			' The 代価表 form takes the same weighted number as the 代価表 page headers. Field 34 gets the document
			' index used in GetDocumentNames: 6 for 内訳書 and 7 for 代価表.
			If sMonth Like "第*号内訳書" Then
				sMonth = GetNumInText(sMonth)
				sBuf(33) = sMonth
				sBuf(34) = 6
			ElseIf sMonth Like "第*号代価表" Then
				' Mid from position 2 with length Len-5 drops 第 and the four characters 号代価表:
				' 第A-1-17号代価表 (length 11) gives A-1-17, which GetDaikaNum turns into 10117.
				sMonth = Mid(sMonth, 2, Len(sMonth) - 5)
				sBuf(33) = GetDaikaNum(sMonth)
				sBuf(34) = 7
			End If
			sBuf(35) = ""
			
			
			If sBuf(24) <> "" Then
				gclsDbWork.AddNew("PdfStreamHead")
				gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
				gclsDbWork.AddData("ReportNo", 1)
				gclsDbWork.AddData("LineNo", lUtiLineNo)
				gclsDbWork.AddData("PageNo", lPageNo)
				' Slots are addressed by genumCol value, so each member from eMusi to eYobi must
				' fall within 0 to 40; only eUnit goes in untrimmed, the others are trimmed and
				' passed through DeleteDoubleSpace.
				For uUtiCol = genumCol.eMusi To genumCol.eYobi
					If uUtiCol = genumCol.eUnit Then
						gclsDbWork.AddData(gsColName(uUtiCol), sBuf(uUtiCol))
					Else
						gclsDbWork.AddData(gsColName(uUtiCol), DeleteDoubleSpace(Trim(sBuf(uUtiCol))))
					End If
				Next
				gclsDbWork.AddUpdate()
			End If
			' Advances even when nothing was written, so LineNo follows the pair's position on the
			' sheet.
			lUtiLineNo = lUtiLineNo + 1
			
			i = i + 2
			
			'1ページ=32行
			If i Mod 32 = 0 Then
				' i stays even and is tested right after the step of 2, so the break fires at 32,
				' 64, 96, ...: row 32 jumps to 36, row 64 to 68; LineNo is not reset on a new
				' page.
				lPageNo = lPageNo + 1
				i = i + 4
			End If
		End While
		
		objShe = Nothing
		
		' Captured before Err.Clear so the error number becomes the value XlsToMdb returns.
		lRtn = Err.Number
		If Err.Number Then
			ShowError()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
		
		XlsToMdbKeihi = lRtn
	End Function
	
	Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
		'内訳書のコンバート処理
		
		Dim i As Integer
		Dim objShe As Object
		Dim uUtiCol As genumCol
		Dim sBuf(40) As String
		Dim lUtiLineNo, lUtiPageNo As Integer
		Dim lPageNo As Integer
		Dim lLastRow As Integer
		Dim lRtn As Integer
		Dim sUtiNum, suf As String
		Dim sNums2() As String
		On Error Resume Next
		gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)
		
		objShe = xlsBook.Worksheets("内訳書")
		
		lLastRow = objShe.UsedRange.Rows.Count
		
		lUtiPageNo = 1
		lUtiLineNo = 1
		' lPageNo holds the current sheet row, starting at 1; each printed page spans 42 rows.
		lPageNo = 1
		
		sUtiNum = ""
		' Counts distinct report numbers and becomes the ReportNo of every row in that report.
		Dim lGosuu As Integer = 0
		While lPageNo < lLastRow
			' A row with (row-1) Mod 42 = 0 (1, 43, 85, ...) starts a page: its seven header rows
			' are read here, then the same pass goes on to the first item at row+7.
			If (lPageNo - 1) Mod 42 = 0 Then
				' Maps the row to its share of this sheet's progress range: start 33, end 66, row
				' 210 of 420 gives Int(0.5 * 33) + 33 = 49.
				gclsXls.ProgressSub(sMsg1, sMsg2, Int(lPageNo / lLastRow * (lMsgEnd - lMsgStart)) + lMsgStart)
				Array.Clear(sBuf, 0, sBuf.Length)
				
				sBuf(18) = "0"
				sBuf(19) = "0"
				sBuf(27) = "0"
				sBuf(28) = "0"
				sBuf(29) = "0"
				sBuf(30) = "0"
				sBuf(31) = "0"
				sBuf(32) = "0"
				sBuf(33) = "0"
				sBuf(34) = 6
				
				sBuf(24) = objShe.Cells(lPageNo + 2, 2).Text '工種
				sBuf(26) = objShe.Cells(lPageNo + 4, 20).Text
				sBuf(27) = ThatsNullNum(objShe.Cells(lPageNo + 4, 19).Text, 0)
				'第A-1-17号内訳書 のような書式で記載する。
				sBuf(33) = ThatsNullNum(objShe.Cells(lPageNo, 4).Text, 0)
				
				' A header number equal to the previous page's continues the same report; a new
				' number opens a new ReportNo, restarts LineNo at 1 and writes a LineNo 0 row
				' carrying the header fields.
				If sUtiNum = sBuf(33) Then
					lUtiPageNo = lUtiPageNo + 1
				Else
					lUtiPageNo = lUtiPageNo + 1
					lGosuu = lGosuu + 1
					lUtiLineNo = 1
					
					gclsDbWork.AddNew("PdfStreamHead")
					gclsDbWork.AddData("ReportId", genumReport.eDaika1)
					gclsDbWork.AddData("ReportNo", lGosuu)
					gclsDbWork.AddData("LineNo", 0)
					gclsDbWork.AddData("PageNo", lUtiPageNo)
					For uUtiCol = genumCol.eMusi To genumCol.eYobi
						If uUtiCol = genumCol.eUnit Then
							gclsDbWork.AddData(gsColName(uUtiCol), sBuf(uUtiCol))
						Else
							gclsDbWork.AddData(gsColName(uUtiCol), DeleteDoubleSpace(Trim(sBuf(uUtiCol))))
						End If
					Next
					gclsDbWork.AddUpdate()
					sUtiNum = sBuf(33)
				End If
				lPageNo = lPageNo + 7
			End If
			
			Array.Clear(sBuf, 0, sBuf.Length)
			
			sBuf(18) = "0"
			sBuf(19) = "0"
			sBuf(27) = "0"
			sBuf(28) = "0"
			sBuf(29) = "0"
			sBuf(30) = "0"
			sBuf(31) = "0"
			sBuf(32) = "0"
			sBuf(33) = "0"
			sBuf(34) = "0"
			
			
			sBuf(24) = Trim(objShe.Cells(lPageNo, 4).Text & " " & objShe.Cells(lPageNo + 1, 4).Text)
			sBuf(25) = Trim(objShe.Cells(lPageNo, 6).Text & " " & objShe.Cells(lPageNo + 1, 6).Text)
			sBuf(26) = Trim(objShe.Cells(lPageNo + 1, 9).Text)
			sBuf(27) = ThatsNullNum(objShe.Cells(lPageNo + 1, 11).Text, 0)
			
			' Column 22 names the referenced document kind and column 20 its number; 内訳書
			' references keep the digits from GetNumInText, 代価表 references get the GetDaikaNum
			' weighting, and slot 34 records 6 or 7 to match GetDocumentNames.
			Select Case Trim(objShe.Cells(lPageNo + 1, 22).Text)
				Case "号内訳書" '05-0291 2015/02/16修正
					suf = GetNumInText(objShe.Cells(lPageNo + 1, 20).Text)
					sBuf(33) = suf
					sBuf(34) = 6
				Case "号代価表"
					sNums2 = Split(Trim(objShe.Cells(lPageNo + 1, 20).Text), "-")
					Dim lNum2 As Integer
					lNum2 = 0
					For i = UBound(sNums2) To 0 Step -1
						If IsNumeric(sNums2(i)) Then
							lNum2 = lNum2 + ThatsNullNum(sNums2(i), 0) * 100 ^ Math.Abs(i - UBound(sNums2))
						Else
							Select Case sNums2(i)
								Case "A"
									lNum2 = lNum2 + 10000
								Case "B"
									lNum2 = lNum2 + 20000
								Case "C"
									lNum2 = lNum2 + 30000
							End Select
						End If
					Next
					sBuf(33) = lNum2
					sBuf(34) = 7
			End Select
			sBuf(35) = objShe.Cells(lPageNo, 22).Text
			
			' An item is written when either column 4 or column 6 has text.
			If sBuf(24) & sBuf(25) <> "" Then
				gclsDbWork.AddNew("PdfStreamHead")
				gclsDbWork.AddData("ReportId", genumReport.eDaika1)
				gclsDbWork.AddData("ReportNo", lGosuu)
				gclsDbWork.AddData("LineNo", lUtiLineNo)
				gclsDbWork.AddData("PageNo", lUtiPageNo)
				For uUtiCol = genumCol.eMusi To genumCol.eYobi
					If uUtiCol = genumCol.eUnit Then
						gclsDbWork.AddData(gsColName(uUtiCol), sBuf(uUtiCol))
					Else
						gclsDbWork.AddData(gsColName(uUtiCol), DeleteDoubleSpace(Trim(sBuf(uUtiCol))))
					End If
				Next
				gclsDbWork.AddUpdate()
				
			End If
			lUtiLineNo = lUtiLineNo + 1
			lPageNo = lPageNo + 2
			' Items step by two from row+7, so on a page starting at row 1 they cover rows 8 to
			' 41; reaching 42 gives (row-1) Mod 42 = 41, row 42 is skipped and the next pass
			' starts on header row 43.
			If (lPageNo - 1) Mod 42 = 41 Then
				lUtiPageNo = lUtiPageNo + 1
				lPageNo = lPageNo + 1
				gclsXls.ProgressSub(sMsg1, sMsg2, Int(lPageNo / lLastRow * (lMsgEnd - lMsgStart)) + lMsgStart)
			End If
		End While
		objShe = Nothing
		lRtn = Err.Number
		If Err.Number Then
			ShowError()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
		
		XlsToMdbUtiwake = lRtn
		
	End Function
	
	Private Function XlsToMdbDaika(ByRef xlsBook As Object, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
		'代価表データのコンバート処理
		
		Dim i As Integer
		Dim objShe As Object
		Dim uUtiCol As genumCol
		Dim sBuf(40) As String
		Dim lUtiLineNo, lUtiPageNo As Integer
		Dim lPageNo As Integer
		Dim lLastRow As Integer
		Dim lRtn As Integer
		Dim sUtiNum, suf As String
		Dim lNum As Integer
		Dim sNums() As String
		Dim lGosuu As Integer
		
		On Error Resume Next
		
		gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)
		
		objShe = xlsBook.Worksheets(sSheetName)
		
		' A sheet without 代価表 in cell (1,9) exits before writing anything and returns 0, so
		' XlsToMdb carries on with the next sheet.
		If objShe.Cells(1, 9).Text <> "代価表" Then Exit Function
		
		lLastRow = objShe.UsedRange.Rows.Count
		
		lUtiPageNo = 1
		lUtiLineNo = 1
		lPageNo = 1
		
		sUtiNum = ""
		' Numbering continues from the largest ReportNo already stored for ReportId 7, so several
		' 代価表 sheets share one sequence; a -1 result is mapped to 0 so the first report becomes 1.
		lGosuu = Convert.ToInt32(gclsDbWork.ExecuteScalarNum("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & 7))
		If lGosuu = -1 Then lGosuu = 0
		While lPageNo < lLastRow
			' Headers sit on rows 1, 43, 85, ..., the same rows XlsToMdbUtiwake uses.
			If lPageNo Mod 42 = 1 Then
				gclsXls.ProgressSub(sMsg1, sMsg2, Int(lPageNo / lLastRow * (lMsgEnd - lMsgStart)) + lMsgStart)
				Array.Clear(sBuf, 0, sBuf.Length)
				
				sBuf(18) = "0"
				sBuf(19) = "0"
				sBuf(27) = "0"
				sBuf(28) = "0"
				sBuf(29) = "0"
				sBuf(30) = "0"
				sBuf(31) = "0"
				sBuf(32) = "0"
				sBuf(33) = "0"
				sBuf(34) = 7
				sBuf(24) = Trim(objShe.Cells(lPageNo + 1, 2).Text & " " & objShe.Cells(lPageNo + 2, 2).Text) '工種
				sBuf(25) = Trim(objShe.Cells(lPageNo + 1, 4).Text & " " & objShe.Cells(lPageNo + 2, 4).Text)
				sBuf(26) = objShe.Cells(lPageNo + 4, 20).Text
				sBuf(27) = ThatsNullNum(objShe.Cells(lPageNo + 4, 19).Text, 0)
				
				' The header number comes from column 4 of the header row and is weighted like
				' GetDaikaNum, so A-1-17 gives 10117.
				sNums = Split(Trim(objShe.Cells(lPageNo, 4).Text), "-")
				lNum = 0
				For i = UBound(sNums) To 0 Step -1
					If IsNumeric(sNums(i)) Then
						lNum = lNum + ThatsNullNum(sNums(i), 0) * 100 ^ Math.Abs(i - UBound(sNums))
					Else
						Select Case sNums(i)
							Case "A"
								lNum = lNum + 10000
							Case "B"
								lNum = lNum + 20000
							Case "C"
								lNum = lNum + 30000
						End Select
						
					End If
					
				Next
				sBuf(33) = lNum
				
				' Same report-continuation rule as XlsToMdbUtiwake, with eDaika2 as ReportId.
				If sUtiNum = sBuf(33) Then
					lUtiPageNo = lUtiPageNo + 1
				Else
					lUtiPageNo = lUtiPageNo + 1
					lGosuu = lGosuu + 1
					lUtiLineNo = 1
					
					gclsDbWork.AddNew("PdfStreamHead")
					gclsDbWork.AddData("ReportId", genumReport.eDaika2)
					gclsDbWork.AddData("ReportNo", lGosuu)
					gclsDbWork.AddData("LineNo", 0)
					gclsDbWork.AddData("PageNo", lUtiPageNo)
					
					For uUtiCol = genumCol.eMusi To genumCol.eYobi
						If uUtiCol = genumCol.eUnit Then
							gclsDbWork.AddData(gsColName(uUtiCol), sBuf(uUtiCol))
						Else
							gclsDbWork.AddData(gsColName(uUtiCol), DeleteDoubleSpace(Trim(sBuf(uUtiCol))))
						End If
					Next
					gclsDbWork.AddUpdate()
					sUtiNum = sBuf(33)
				End If
				lPageNo = lPageNo + 7
			End If
			
			Array.Clear(sBuf, 0, sBuf.Length)
			
			sBuf(18) = "0"
			sBuf(19) = "0"
			sBuf(27) = "0"
			sBuf(28) = "0"
			sBuf(29) = "0"
			sBuf(30) = "0"
			sBuf(31) = "0"
			sBuf(32) = "0"
			sBuf(33) = "0"
			sBuf(34) = "0"
			
			sBuf(24) = Trim(objShe.Cells(lPageNo, 4).Text & " " & objShe.Cells(lPageNo + 1, 4).Text) '工種
			sBuf(25) = Trim(objShe.Cells(lPageNo, 6).Text & " " & objShe.Cells(lPageNo + 1, 6).Text)
			sBuf(26) = Trim(objShe.Cells(lPageNo + 1, 9).Text)
			sBuf(27) = ThatsNullNum(objShe.Cells(lPageNo + 1, 11).Text, 0)
			
			Select Case Trim(objShe.Cells(lPageNo + 1, 22).Text)
				Case "号内訳書" '05-0291 2015/02/16修正
					suf = GetNumInText(objShe.Cells(lPageNo + 1, 20).Text)
					sBuf(33) = suf
					sBuf(34) = 6
				Case "号代価表"
					sNums = Split(Trim(objShe.Cells(lPageNo + 1, 20).Text), "-")
					lNum = 0
					For i = UBound(sNums) To 0 Step -1
						If IsNumeric(sNums(i)) Then
							lNum = lNum + ThatsNullNum(sNums(i), 0) * 100 ^ Math.Abs(i - UBound(sNums))
						Else
							Select Case sNums(i)
								Case "A"
									lNum = lNum + 10000
								Case "B"
									lNum = lNum + 20000
								Case "C"
									lNum = lNum + 30000
							End Select
						End If
					Next
					sBuf(33) = lNum
					sBuf(34) = 7
			End Select
			sBuf(35) = objShe.Cells(lPageNo, 22).Text
			
			If sBuf(24) & sBuf(25) <> "" Then
				gclsDbWork.AddNew("PdfStreamHead")
				gclsDbWork.AddData("ReportId", genumReport.eDaika2)
				gclsDbWork.AddData("ReportNo", lGosuu)
				gclsDbWork.AddData("LineNo", lUtiLineNo)
				gclsDbWork.AddData("PageNo", lUtiPageNo)
				For uUtiCol = genumCol.eMusi To genumCol.eYobi
					If uUtiCol = genumCol.eUnit Then
						gclsDbWork.AddData(gsColName(uUtiCol), sBuf(uUtiCol))
					Else
						gclsDbWork.AddData(gsColName(uUtiCol), DeleteDoubleSpace(Trim(sBuf(uUtiCol))))
					End If
				Next
				gclsDbWork.AddUpdate()
				
			End If
			lUtiLineNo = lUtiLineNo + 1
			lPageNo = lPageNo + 2
			' Pages end earlier here: items cover rows 8 to 35, and reaching 36 skips the seven
			' rows 36 to 42 so the next pass starts at header row 43.
			If lPageNo Mod 42 = 36 Then
				lUtiPageNo = lUtiPageNo + 1
				lPageNo = lPageNo + 7
				gclsXls.ProgressSub(sMsg1, sMsg2, Int(lPageNo / lLastRow * (lMsgEnd - lMsgStart)) + lMsgStart)
			ElseIf lPageNo Mod 42 = 0 Then
				lUtiPageNo = lUtiPageNo + 1
				lPageNo = lPageNo + 1
				gclsXls.ProgressSub(sMsg1, sMsg2, Int(lPageNo / lLastRow * (lMsgEnd - lMsgStart)) + lMsgStart)
			End If
		End While
		
		objShe = Nothing
		
		lRtn = Err.Number
		If Err.Number Then
			ShowError()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
		
		XlsToMdbDaika = lRtn
	End Function
	
	Private Function GetDaikaNum(ByVal sText As String) As Integer
		' Same weighting as the 代価表 page header number.
		Dim sParts() As String
		Dim j As Integer
		Dim lNum As Integer
		sParts = Split(Trim(sText), "-")
		lNum = 0
		' Walks parts from last to first: the last numeric part counts once, the one before it
		' times 100, the next times 10000; A, B and C add 10000, 20000 and 30000 wherever they
		' sit, other text adds nothing. A-1-17 gives 17 + 100 + 10000 = 10117; a numeric part of
		' 100 or more spills into the next group's place.
		For j = UBound(sParts) To 0 Step -1
			If IsNumeric(sParts(j)) Then
				lNum = lNum + ThatsNullNum(sParts(j), 0) * 100 ^ Math.Abs(j - UBound(sParts))
			Else
				Select Case sParts(j)
					Case "A"
						lNum = lNum + 10000
					Case "B"
						lNum = lNum + 20000
					Case "C"
						lNum = lNum + 30000
				End Select
			End If
		Next
		GetDaikaNum = lNum
	End Function
	
	Private Sub Class_Initialize_Renamed()
		mlCalcSheetCount = 0
	End Sub
	Public Sub New()
		MyBase.New()
		' Resets the sheet counter that XlsToMdb uses to split progress.
		Class_Initialize_Renamed()
	End Sub
End Class

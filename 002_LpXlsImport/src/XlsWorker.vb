' Imports cost data from Excel workbooks or a CSV file into the work database's PdfStreamHead and
' PdfStreamTj tables, and is exposed to COM clients under a ProgId. XlsToMdb and CsvToMdb both set
' shared global state, take a format definition ID from a dialog or from a given format path,
' empty both tables, and map the ID to an importer object called late-bound. For workbooks,
' OpenXlsBooks works out the sibling book names and which book holds each wanted sheet, the
' importer reads each found sheet, and CloseXls shuts Excel down. Both conversions end by letting
' the user narrow documents duplicated across books and by warning when nothing was imported.
' Progress reaches clients through the Progress event, raised by ProgressSub via the global
' gclsXls while a conversion runs.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId is the name COM clients use to create this class late-bound.
''' </summary>
<ProgId("clsXls_NET.clsXls")> _
Public Class XlsWorker
	
	''' <summary>
	''' 処理がキャンセルされたかどうか
	''' </summary>
	''' <remarks></remarks>
	Private mbCancel As Boolean
	
	''' <summary>
	''' Parameters are ByRef, so a handler can write back to the caller's variables; where a literal
	''' is passed, only a temporary copy is changed.
	''' </summary>
	Public Event Progress(ByRef sProc As String, ByRef sMsg As String, ByRef lPer As Integer)
	
	''' <summary>
	''' 進捗状況を通知するイベントプロシージャ
	''' </summary>
	''' <param name="sProc">処理名</param>
	''' <param name="sMsg">処理詳細</param>
	''' <param name="lPer">達成率</param>
	''' <remarks></remarks>
	Friend Sub ProgressSub(ByRef sProc As String, ByRef sMsg As String, ByRef lPer As Integer)
		' Any exception thrown by a client's event handler is swallowed here, so a faulty handler
		' never stops a conversion.
		On Error Resume Next
		
		RaiseEvent Progress(sProc, sMsg, lPer)
		
		If Err.Number = 0 Then
		Else
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' 処理がキャンセルされたかどうか
	''' </summary>
	''' <value></value>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	ReadOnly Property Cancel() As Boolean
		Get
			On Error Resume Next
			
			' Holds only the outcome of the latest XlsToMdb or CsvToMdb call, which resets it to
			' False at the start.
			Cancel = mbCancel
			
			If Err.Number = 0 Then
			Else
				Err.Clear()
			End If
		End Get
	End Property
	
	'職員モードかのフラグ
	Property StaffMode() As Boolean
		Get
			On Error Resume Next
			
			' Backed by the module-level gbStaffMode, so the value is shared by all code that
			' reads that global, not kept per instance.
			StaffMode = gbStaffMode
			
			If Err.Number = 0 Then
			Else
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			
			gbStaffMode = Value
			
			If Err.Number = 0 Then
			Else
				Err.Clear()
			End If
		End Set
	End Property
	
	''' <summary>
	''' ML作成元アプリのパス取得
	''' </summary>
	''' <value></value>
	''' <returns>ML作成元アプリパス</returns>
	''' <remarks></remarks>
	Property MLAppPath() As String
		Get
			On Error Resume Next
			
			' Backed by the module-level gsMLAppPath, so setting it affects every user of that
			' global.
			MLAppPath = gsMLAppPath
			
			If Err.Number = 0 Then
			Else
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			gsMLAppPath = Value
			
			If Err.Number = 0 Then
			Else
				Err.Clear()
			End If
		End Set
	End Property
	
	''' <summary>
	''' xlsファイルからMDBファイルに工事費情報を登録する関数
	''' </summary>
	''' <param name="sFileFullName">xlsファイルフルパス</param>
	''' <param name="sDbWorkPath">データベースファイルのパス名</param>
	''' <param name="sDefPath">書式定義パス名(定義ID2_日付)。書式ファイル指定なしの時は空文字""
	'''                                定義チェックのみの時は書式ファイル指定あり と指定する</param>
	''' <param name="lFlg">フラグ、1:デバッグ以外 2:デバッグ </param>
	''' <returns>処理戻り値</returns>
	''' <remarks>データベースファイルはあらかじめ作成しておくこと!!</remarks>
	Function XlsToMdb(ByVal sFileFullName As String, ByVal sDbWorkPath As String, Optional ByVal sDefPath As String = "", Optional ByRef lFlg As Integer = 0) As Integer
		On Error GoTo ErrorHandler
		
		Dim xlsObj As Object
		Dim i As Integer
		Dim lRet As Integer
		Dim nConvertFile() As Short
		Dim sDefId As String
		Dim sDocumentName(,) As String 'MDB用出力ファイル名
		Dim sFileNames() As String
		Dim sSheetNames() As String
		Dim xlsApp As Object = Nothing
		Dim xlsBook() As Object = Nothing
		
		lRet = 0
		mbCancel = False
		
		' Only bit 1 of lFlg is tested: 1 or 3 turns automatic book selection on, while 0 or 2
		' turns it off.
		gbDebugMultiBookAutoSelect = (lFlg And 1) > 0 '下位ビットを取り出して複数ブックを選択された時の自動選択するかを決める
		gsXlsFileNameOriginal = sFileFullName
		gclsDbWork.ConnectionPath = sDbWorkPath
		' Global path used by other code; the Select below ensures it ends in a separator, e.g.
		' "C:\App" becomes "C:\App\".
		gsAppPath = My.Application.Info.DirectoryPath
		
		'パスの最後に\が必要ならつける
		Select Case Right(gsAppPath, 1)
			Case "\", "/"                                 '何もしない
			Case Else : gsAppPath = gsAppPath & "\" '「\」をつける
		End Select
		
		'定義リストの初期化
		InitDefList()

		'列名の初期化
		InitColName()

		'定義IDの取得
		If sDefPath = "" Then
			' With no format path, the user picks a definition; closing the dialog as cancelled
			' returns 0 at once and leaves Cancel True.
			Using frmOpen As New frmDefOpen
				frmOpen.ShowDialog()
				
				mbCancel = frmOpen.Cancel
				sDefId = frmOpen.DefId
				
				frmOpen.Close()
				frmOpen.Dispose()
			End Using
			
			'キャンセルなら終了
			If mbCancel Then
				XlsToMdb = lRet
				Exit Function
			End If
		Else
			'書式ファイル指定があるとき(定義ファイル編集からの呼び出し)
			Using frmOpen As New frmDefOpen
				' A format path is mapped to its definition ID without showing the dialog. An
				' empty ID shows a message, sets Cancel and also returns 0, so callers tell a
				' cancel from success through Cancel, not the return value.
				sDefId = frmOpen.GetDefID(sDefPath)
				frmOpen.Close()
				frmOpen.Dispose()
			End Using
			
			If sDefId = "" Then
				MsgBox("書式ファイルが存在しません")
				mbCancel = True
				XlsToMdb = lRet
				Exit Function
			End If
		End If
		
		ProgressSub("エクセル変換の初期化中...", "1/4", 0) 'プログレス表示
		
		'デバッグエリアの削除
		gclsDbWork.Execute("DELETE * FROM PdfStreamTj WHERE 1;")
		gclsDbWork.Execute("DELETE * FROM PdfStreamHead WHERE 1;")
		
		ReDim sDocumentName(1, 0)
		ReDim sFileNames(0)
		ReDim sSheetNames(0)
		ReDim nConvertFile(0)
		' Replaces the one-element array with the 2×12 table of document names and affixes; the
		' importer may then overwrite it through GetDocumentNames.
		Call InitDocumentName(sDocumentName)
		
		' Publishes this instance globally so progress can be reported through gclsXls; it is
		' cleared on every exit path after this point.
		gclsXls = Me

		' Each known definition ID selects one importer class. Because Option Strict is Off and
		' xlsObj is Object, calls such as XlsToMdbInitType are resolved at run time. An unknown ID
		' returns 999 and skips Excel, the book check and the empty-result warning.
		Select Case sDefId
			Case "9020009" : xlsObj = New XlsBreakdownImporter
			Case "9082191" : xlsObj = New XlsToMdbExporter
			Case "9170001" : xlsObj = New XlsReportImporter
			Case "9270009" : xlsObj = New XlsToMdbImporter
			Case "9271401" : xlsObj = New ExcelImporter
			Case "9271402" : xlsObj = New EstimateSheetImporter
			Case "9271403" : xlsObj = New XlsToMdbConverter
			Case "9271404" : xlsObj = New ExcelReportImporter
			Case "9271405" : xlsObj = New SheetImporter
			Case "9330001" : xlsObj = New XlsToMdbConverter2
			Case "9400001" : xlsObj = New XlsToMdbConverter3
			Case "9440001" : xlsObj = New EstimateSheetImporter2
			Case "9440002" : xlsObj = New BreakdownSheetImporter
			Case Else
				Call ShowError()
				lRet = 999
				xlsObj = Nothing
		End Select
		
		If lRet = 0 Then
			'Excel起動
			If OpenXlsApp(xlsApp) = 0 Then
				gclsXls.ProgressSub("エクセル変換の初期化中...", "2/4", 10) 'プログレス表示
				
				xlsObj.XlsToMdbInitType()
				xlsObj.GetFileNames(sFileNames)
				xlsObj.GetSheetNames(sSheetNames)
				xlsObj.GetDocumentNames(sDocumentName)
				
				'処理するブック、シートを選択する
				Call OpenXlsBooks(sFileFullName, sFileNames, sSheetNames, xlsApp, xlsBook, nConvertFile)
				
				' Entry i pairs sheet name sSheetNames(i) with the index of the book holding it;
				' -1 means no opened book has that sheet, so it is skipped.
				For i = 0 To UBound(nConvertFile)
					If nConvertFile(i) > -1 Then
						xlsObj.XlsToMdb(xlsBook(nConvertFile(i)), ThatsNull(sSheetNames(i)))
					End If
				Next
			End If
			
			gclsXls.ProgressSub("エクセル変換を終了中...", "4/4", 100) 'プログレス表示
			
			' Runs whether or not Excel started; CloseXls skips Nothing entries, so books that
			' were never opened are fine.
			Call CloseXls(xlsApp, xlsBook)
			
			'複数ブック内でConvFlag.bookの中の書類名が一致する場合、取り込みを一つに絞る
			Call SetMdbStreamHeadCheckMultipleBook(sDocumentName)
		End If
		
		xlsObj = Nothing
		gclsXls = Nothing
		
		If lRet = 0 Then
			'帳票一件もデータを拾わず終了した時、ユーザーにお知らせする
			If gclsDbWork.ExecuteScalarNum("SELECT COUNT(ReportId) FROM PdfStreamHead WHERE LineNo>-1") = 0 Then
				MsgBox("書式ファイルで定義されている情報と一致しなかったため、" & vbCrLf & "変換できませんでした。", MsgBoxStyle.OkOnly, "確認メッセージ")
			End If
		End If
		
		XlsToMdb = lRet
		Exit Function

ErrorHandler:
		' A failed conversion returns the error's number, never the 0 of success. Excel is closed.
		XlsToMdb = Err.Number
		' Excel is shut down here too, so an error partway through does not leave books open.
		Call CloseXls(xlsApp, xlsBook)
		gclsXls = Nothing
		Err.Clear()
	End Function
	
	''' <summary>
	''' 複数ブック内でConvFlag.bookの中の書類名が一致する場合、取り込み対象を一つに絞る。
	''' </summary>
	''' <param name="sDocumentName">一冊目に解析されたConvFlag.Bookの書類名</param>
	''' <remarks>
	''' ConvFlagでいうUNITPRICE_TERMSを内訳書として見ない。（頭に何もついていない書類）
	''' </remarks>
	Private Sub SetMdbStreamHeadCheckMultipleBook(ByRef sDocumentName(,) As String)
		On Error Resume Next
		
		Dim sTmpFlag As String
		
		Using frmChk As New frmCheckMultipleBook
			sTmpFlag = frmChk.CheckMultipleBook(sDocumentName)
			Call frmChk.Close()
			Call frmChk.Dispose()
		End Using
		
		' The dialog returns a comma-separated list of entries made of semicolon-separated fields;
		' an empty result keeps every record.
		If sTmpFlag <> "" Then
			'対象ではないブックからの記録を消す。二冊目から順次。
			Dim work As Integer
			Dim wrkReportId As Integer
			Dim wrkReportNo As Integer
			Dim wrkPageNo As Integer
			Dim wrkUserCode As Integer
			Dim sMultipleBookPageNo() As String
			Dim sPageNoNo() As String
			Dim sPageNoNo2() As String
			Dim sWork() As String

			' Snapshot of the LineNo 0 header rows, taken once before any delete; ReportNo lookups
			' below read this snapshot rather than the table.
			Using dtHead As DataTable = gclsDbWork.DataTable("SELECT * FROM PdfStreamHead WHERE LineNo=0")
				
				'対象ではない場所にあるページ番号を探す
				sMultipleBookPageNo = Split(sTmpFlag, ",")
				
				For work = 0 To UBound(sMultipleBookPageNo)
					
					sPageNoNo = Split(sMultipleBookPageNo(work), ";")
					' Pads the entry to three fields, so indexes 1 and 2 stay within the array
					' even for short entries; the same is done for the dotted pairs below.
					ReDim Preserve sPageNoNo(2)
					
					' Report ID 4 entries give page.line ranges; IDs above 4 give report, user
					' code and page; lower IDs are ignored.
					Select Case ThatsNullNum(sPageNoNo(0), 0)
						Case 4
							'内訳書の時 (nPageNoから始まる時のページ番号とnPageNo2になる終わりのページ番号を探す)
							sWork = Split(sPageNoNo(1), ".")
							ReDim Preserve sWork(1)
							sPageNoNo2 = Split(sPageNoNo(2), ".")
							ReDim Preserve sPageNoNo2(1)
							
							' Page and line bounds are applied separately: "4;3.1;4.9" deletes
							' ReportId 4 rows on pages 3–4 whose LineNo is 1–9.
							Call gclsDbWork.Execute("DELETE FROM PdfStreamHead WHERE ReportId=4 AND (PageNo>=" & ThatsNullNum(sWork(0), 0) & " AND PageNo <=" & ThatsNullNum(sPageNoNo2(0), 0) & ") AND (LineNo>=" & ThatsNullNum(sWork(1), 0) & " AND LineNo <=" & ThatsNullNum(sPageNoNo2(1), 0) & ");")
						Case Is > 4
							'内訳書以外の時 レポートIDの後ろ二枠が32767以上ならば代価表
							
							'レポートNoを探す
							If Not (dtHead Is Nothing) AndAlso dtHead.Rows.Count > 0 Then
								wrkReportId = CInt(ThatsNullNum(sPageNoNo(0), 0))
								wrkUserCode = CInt(ThatsNullNum(sPageNoNo(1), 0))
								wrkPageNo = CInt(ThatsNullNum(sPageNoNo(2), 0))
								
								' Finds the header row matching report ID, user code and page,
								' then deletes every row of that report page by its ReportNo; if
								' no row matches, nothing is deleted.
								Dim r() As DataRow = dtHead.Select("ReportId=" & wrkReportId & " AND UserCode=" & wrkUserCode & " AND PageNo=" & wrkPageNo)
								If Not (r Is Nothing) AndAlso r.Length > 0 Then
									wrkReportNo = CInt(r(0).Item("ReportNo"))
									Call gclsDbWork.Execute("DELETE FROM PdfStreamHead WHERE ReportId=" & wrkReportId & " AND ReportNo=" & wrkReportNo & " AND PageNo=" & wrkPageNo & ";")
								End If
							End If
						Case Else
					End Select
				Next
			End Using
		End If
		
		If Err.Number = 0 Then
		Else
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	'''  読み込み対象のExcelブックとシートの一覧を取得する
	''' </summary>
	''' <param name="sFileFullName">xlsファイル名</param>
	''' <param name="sFileNames">読み込み対象にするブック名リスト</param>
	''' <param name="sSheetNames">読み込み対象にするシート名リスト</param>
	''' <param name="xlsApp">Excel.Application</param>
	''' <param name="xlsBook">Excel.WorkBooks</param>
	''' <param name="nConvertFile">読み込み対象となっているxlsBookのインデックス</param>
	''' <remarks></remarks>
	Private Sub OpenXlsBooks(ByVal sFileFullName As String, ByRef sFileNames() As String, ByRef sSheetNames() As String, ByRef xlsApp As Object, ByRef xlsBook() As Object, ByRef nConvertFile() As Short)
		' Any failure, such as a book that will not open, skips that statement and continues, so
		' the caller sees only the -1 entries that remain.
		On Error Resume Next
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim pos As Integer
		Dim sExt As String = ""
		Dim sFileDir As String
		Dim sFileName As String
		Dim sTmpFileFullName As String
		
		'フルパスをセパレータを統一して分割し、パスとファイル名を得る
		sFileFullName = Replace(sFileFullName, "/", "\")
		' A path with no separator leaves only one empty book-name entry and returns before
		' nConvertFile or xlsBook are sized.
		pos = InStrRev(sFileFullName, "\")
		If pos = 0 Then
			ReDim sFileNames(0)
			Exit Sub
		End If
		sFileDir = Left(sFileFullName, pos)
		sFileName = Mid(sFileFullName, pos + 1)
		
		'拡張子を分離
		pos = InStrRev(sFileName, ".")
		If pos > 0 Then
			sExt = Mid(sFileName, pos)
			sFileName = Left(sFileName, pos - 1)
		End If
		
		'ファイル名にファイル名要素が含まれていればその部分を外す
		For i = 0 To UBound(sFileNames)
			If Len(sFileNames(i)) > 0 Then
				' The tail of the name is compared with the suffix, both upper-cased. Example:
				' "ABC_A" with suffix "_A" leaves base "ABC", and each suffix is then re-appended.
				If UCase(Right(sFileName, Len(sFileNames(i)))) = UCase(sFileNames(i)) Then
					sFileName = Left(sFileName, Len(sFileName) - Len(sFileNames(i)))
				End If
			End If
		Next
		
		ReDim gsXlsFileNames(UBound(sFileNames))
		ReDim xlsBook(UBound(sFileNames))
		
		' A first sheet name of "*" means every sheet; otherwise there is one nConvertFile slot
		' per wanted sheet, all starting at -1.
		If sSheetNames(0) <> "*" Then
			ReDim nConvertFile(UBound(sSheetNames))
		Else
			ReDim nConvertFile(0)
		End If
		' 初期化！
		For i = 0 To UBound(nConvertFile)
			nConvertFile(i) = -1
		Next
		
		'ファイル名ファイル要素+ファイル要素+拡張子に一致するファイルがあったら開く
		For i = 0 To UBound(sFileNames)
			gsXlsFileNames(i) = sFileName & sFileNames(i) & sExt
			sTmpFileFullName = sFileDir & sFileName & sFileNames(i) & sExt
			
			'ファイルパス文字列制限(259文字)処理
			sTmpFileFullName = CheckFileNameLength(sTmpFileFullName)
			
			' Dir returns "" for a missing file, so an absent sibling book keeps a Nothing entry
			' and its sheets stay at -1.
			If Dir(sTmpFileFullName) <> "" Then
				If OpenXlsBook(sTmpFileFullName, xlsApp, xlsBook(i)) = 0 Then
					If sSheetNames(0) <> "*" Then
						For j = 1 To xlsBook(i).Worksheets.Count
							' Scanning from the top with Exit For means a name listed twice maps
							' only its last position. A later book that has the same sheet name
							' overwrites the book index.
							For k = UBound(sSheetNames) To 0 Step -1
								If xlsBook(i).Worksheets(j).Name = sSheetNames(k) Then
									nConvertFile(k) = i
									Exit For
								End If
							Next k
						Next j
					Else
						' 全てのシートを選択したとき
						ReDim sSheetNames(xlsBook(i).Worksheets.Count - 1)
						ReDim nConvertFile(xlsBook(i).Worksheets.Count - 1)
						
						For j = 0 To UBound(nConvertFile)
							sSheetNames(j) = xlsBook(i).Worksheets(j + 1).Name
							nConvertFile(j) = CShort(i)
						Next j
					End If
				End If
			End If
		Next 

		If Err.Number = 0 Then
		Else
			Err.Clear()
		End If
	End Sub
	
	Private Sub CloseXls(ByRef xlsApp As Object, ByRef xlsBook() As Object)
		On Error Resume Next
		
		Dim Workbooks As Object 'Excel.Workbooks
		Dim i As Integer
		
		For i = 0 To UBound(xlsBook)
			If Not xlsBook(i) Is Nothing Then
				' Marking a book saved lets Close run without a save prompt.
				xlsBook(i).Saved = True
				xlsBook(i).Close()
				xlsBook(i) = Nothing
			End If
		Next i
		ReleaseObject(xlsBook, False)
		
		If Not xlsApp Is Nothing Then
            ' Despite its name, this variable holds the Application object; Quit ends the Excel
            ' process before both references are released.
            Workbooks = xlsApp.Application
            Workbooks.Quit()
            ReleaseObject(Workbooks, False)
            ReleaseObject(xlsApp, False)
        End If

        ' A collection is forced so released COM wrappers are finalized and Excel can exit.
        System.GC.Collect()

		If Err.Number = 0 Then
		Else
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' xlsファイル書類名の初期化
	''' </summary>
	''' <param name="sDocumentName">出力ファイル名</param>
	''' <remarks></remarks>
	Private Sub InitDocumentName(ByRef sDocumentName(,) As String)
		On Error Resume Next
		
		Dim eRepo As genumReport
		Dim wkDocument As String = ""
		Dim wkAppend As String = ""

		' Row 0 holds the document name and row 1 a comma-separated prefix,suffix pair, e.g.
		' "第,号明細書" splits into "第" and "号明細書".
		ReDim sDocumentName(1, 11)
		
		For eRepo = genumReport.eInfo To 11
			
			' There is no Case Else, so a loop value not listed reuses the pair from the previous
			' pass.
			Select Case eRepo
				Case genumReport.eInfo : wkDocument = "情報" : wkAppend = ","
				Case genumReport.eCover : wkDocument = "表紙" : wkAppend = ","
				Case genumReport.eKutiwake : wkDocument = "工種内訳書" : wkAppend = ","
				Case genumReport.eUtiwake : wkDocument = "内訳書" : wkAppend = ","
				Case genumReport.eMeisai : wkDocument = "明細書" : wkAppend = "第,号明細書"
				Case genumReport.eDaika1 : wkDocument = "代価表A" : wkAppend = "第,号代価表"
				Case genumReport.eDaika2 : wkDocument = "代価表B" : wkAppend = "第,号代価表"
				Case genumReport.eDaika3 : wkDocument = "代価表C" : wkAppend = "第,号代価表"
				Case genumReport.eDaika4 : wkDocument = "代価表D" : wkAppend = "第,号代価表"
				Case genumReport.eDaika5 : wkDocument = "代価表E" : wkAppend = "第,号代価表"
				Case genumReport.eOther : wkDocument = "他書類" : wkAppend = ","
			End Select
			sDocumentName(0, eRepo) = wkDocument
			sDocumentName(1, eRepo) = wkAppend
		Next 

		If Err.Number = 0 Then
		Else
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' CSVファイルからMDBファイルに工事費情報を登録する関数
	''' </summary>
	''' <param name="sFileFullName">CSVファイルフルパス</param>
	''' <param name="sDbWorkPath">データベースファイルのパス名</param>
	''' <param name="sDefPath">書式定義パス名(定義ID2_日付)。書式ファイル指定なしの時は空文字""
	'''                                定義チェックのみの時は書式ファイル指定あり と指定する</param>
	''' <param name="lFlg">フラグ、1:デバッグ以外 2:デバッグ </param>
	''' <returns>処理戻り値</returns>
	''' <remarks>データベースファイルはあらかじめ作成しておくこと!!</remarks>
	Function CsvToMdb(ByVal sFileFullName As String, ByVal sDbWorkPath As String, Optional ByVal sDefPath As String = "", Optional ByRef lFlg As Integer = 0) As Integer
		On Error GoTo ErrorHandler
		
		Dim xlsObj As Object
		Dim i As Integer
		Dim lRet As Integer
		Dim nConvertFile() As Short
		Dim sDefId As String
		Dim sDocumentName(,) As String 'MDB用出力ファイル名
		Dim sFileNames() As String
		Dim sSheetNames() As String
		Dim xlsApp As Object = Nothing
		Dim xlsBook() As Object = Nothing
		
		lRet = 0
		mbCancel = False
		
		gbDebugMultiBookAutoSelect = (lFlg And 1) > 0 '下位ビットを取り出して複数ブックを選択された時の自動選択するかを決める
		gsXlsFileNameOriginal = sFileFullName
		gclsDbWork.ConnectionPath = sDbWorkPath
		gsAppPath = My.Application.Info.DirectoryPath
		
		'パスの最後に\が必要ならつける
		Select Case Right(gsAppPath, 1)
			Case "\", "/"                                 '何もしない
			Case Else : gsAppPath = gsAppPath & "\" '「\」をつける
		End Select
		
		'定義リストの初期化
		InitDefListCsv()

		'列名の初期化
		InitColName()

		'定義IDの取得
		If sDefPath = "" Then
			Using frmOpen As New frmDefOpen
				frmOpen.ShowDialog()
				
				mbCancel = frmOpen.Cancel
				sDefId = frmOpen.DefId
				
				frmOpen.Close()
				frmOpen.Dispose()
			End Using
			
			'キャンセルなら終了
			If mbCancel Then
				CsvToMdb = lRet
				Exit Function
			End If
		Else
			'書式ファイル指定があるとき(定義ファイル編集からの呼び出し)
			Using frmOpen As New frmDefOpen
				sDefId = frmOpen.GetDefID(sDefPath)
				frmOpen.Close()
				frmOpen.Dispose()
			End Using
			
			If sDefId = "" Then
				MsgBox("書式ファイルが存在しません")
				mbCancel = True
				CsvToMdb = lRet
				Exit Function
			End If
		End If
		
		ProgressSub("CSVファイル変換の初期化中...", "1/4", 0) 'プログレス表示
		
		'デバッグエリアの削除
		gclsDbWork.Execute("DELETE * FROM PdfStreamTj WHERE 1;")
		gclsDbWork.Execute("DELETE * FROM PdfStreamHead WHERE 1;")
		
		ReDim sDocumentName(1, 0)
		ReDim sFileNames(0)
		ReDim sSheetNames(0)
		ReDim nConvertFile(0)
		Call InitDocumentName(sDocumentName)
		
		gclsXls = Me

		Select Case sDefId
			Case "1010013" : xlsObj = New cls1010013Csv
			Case Else
				Call ShowError()
				lRet = 999
				xlsObj = Nothing
		End Select
		
		If lRet = 0 Then
			gclsXls.ProgressSub("CSVファイル変換の初期化中...", "2/4", 10) 'プログレス表示
			
			xlsObj.CsvToMdbInitType()
			xlsObj.GetDocumentNames(sDocumentName)
			
			' nConvertFile was sized to one element and left at its default 0, so this loop calls
			' ImportCsv exactly once with the whole file.
			For i = 0 To UBound(nConvertFile)
				If nConvertFile(i) > -1 Then
					xlsObj.ImportCsv(sFileFullName)
				End If
			Next
			
			gclsXls.ProgressSub("CSVファイル変換を終了中...", "4/4", 100) 'プログレス表示
			
			'複数ブック内でConvFlag.bookの中の書類名が一致する場合、取り込みを一つに絞る
			Call SetMdbStreamHeadCheckMultipleBook(sDocumentName)
		End If
		
		xlsObj = Nothing
		gclsXls = Nothing
		
		If lRet = 0 Then
			'帳票一件もデータを拾わず終了した時、ユーザーにお知らせする
			If gclsDbWork.ExecuteScalarNum("SELECT COUNT(ReportId) FROM PdfStreamHead WHERE LineNo>-1") = 0 Then
				MsgBox("書式ファイルで定義されている情報と一致しなかったため、" & vbCrLf & "変換できませんでした。", MsgBoxStyle.OkOnly, "確認メッセージ")
			End If
		End If
		
		CsvToMdb = lRet
		Exit Function

ErrorHandler:
		' A failed conversion returns the error's number, never the 0 of success.
		CsvToMdb = Err.Number
		' Unlike the Excel path, there is no Excel instance here to shut down.
		gclsXls = Nothing
		Err.Clear()
	End Function
End Class

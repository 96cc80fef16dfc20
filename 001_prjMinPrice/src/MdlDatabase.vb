''' <summary>
''' Holds the program-wide database handlers, the settings holder objects and the in-memory working
''' DataSet, and provides their setup, teardown, row lookup and row update. MakeInstanceClassDB and
''' MakeInstanceClassWork create the shared objects, InitWorkDataSet builds six named tables in
''' gdsWork, and the two Dispose routines close handlers and drop references. GetWorkDataSetOnFind
''' and UpdateWorkDataSetOnFind read or write one row of gdsWork located by primary key. They
''' therefore need InitWorkDataSet to have run first, and they work only on keyed tables; of the
''' tables built here, only Cover has a key. SaveFileDataTable writes any DataTable to a
''' tab-separated text file on the desktop.
''' </summary>
Module MdlDatabase

#Region "DBアクセス用クラス定義"
	''' <summary>
	''' The four handlers declared from here stay Nothing until MakeInstanceClassDB creates them.
	''' DisposeInstanceClassDB closes them, disposes them and sets them back to Nothing.
	''' </summary>
	Friend gclsDbSet As classHandleDatabase			'設定マスターアクセス用
	Friend gclsDbCri As classHandleDatabase			'クライテリアマスターアクセス用
	Friend gclsDbExp As classHandleDatabase			'検索式マスターアクセス用
	Friend gclsDbWork As classHandleDatabase		'作業用データベース操作
	''' <summary>
	''' Created by New when the module's fields are initialised, unlike the four handlers above.
	''' Neither MakeInstanceClassDB nor DisposeInstanceClassDB touches this field.
	''' </summary>
	Friend gclsDbValWork As New classHandleDatabase	'作業用データべース(変更用)

	''' <summary>
	''' These four holders are created on demand by MakeInstanceClassWork and released by
	''' DisposeInstanceClassWork.
	''' </summary>
	Friend gclsDataExp As classDataExp				'検索式
	Friend gclsDataPublic As classDataPublic		'見積依頼書・品目比較表設定内容
	Friend gclsDataHead As classDataHead			'見積書・内訳書設定内容
	Friend gclsDataUsedCris As classDataUsedCris	'使用クライテリア
#End Region

#Region "グローバル作業DataSet変数"
	''' <summary>
	''' Nothing until InitWorkDataSet runs. Both Find helpers index gdsWork.Tables directly, so
	''' calling them before initialisation, or after DisposeInstanceClassWork, fails with an
	''' exception.
	''' </summary>
	Friend gdsWork As DataSet						'作業用データセット
#End Region


#Region "ＤＢアクセス用クラスのインスタンス設定"
	'作業用クラスのインスタンス設定
	Public Sub MakeInstanceClassWork()

		'検索式
		If (gclsDataExp Is Nothing) Then
			' Each holder is created only when absent. A second call therefore keeps the existing
			' instances and whatever they already contain, instead of resetting them.
			gclsDataExp = New classDataExp()
		End If

		'見積依頼書・品目比較表設定内容
		If (gclsDataPublic Is Nothing) Then
			gclsDataPublic = New classDataPublic()
		End If

		'見積書・内訳書設定内容
		If (gclsDataHead Is Nothing) Then
			gclsDataHead = New classDataHead()
		End If

		'使用クライテリア
		If (gclsDataUsedCris Is Nothing) Then
			gclsDataUsedCris = New classDataUsedCris()
		End If
	End Sub

	'ＤＢアクセス用クラスのインスタンス設定
	Public Sub MakeInstanceClassDB()

		' Unlike MakeInstanceClassWork, this does not check for existing instances. A handler
		' already held is replaced without the ConnectionClose and ConnectionDispose calls that
		' DisposeInstanceClassDB makes.
		gclsDbSet = New classHandleDatabase
		gclsDbCri = New classHandleDatabase
		gclsDbExp = New classHandleDatabase
		gclsDbWork = New classHandleDatabase

	End Sub

#End Region

#Region "作業用クラスの廃棄"
	Friend Sub DisposeInstanceClassWork()
		'見積書・内訳書設定内容
		If Not (gclsDataHead Is Nothing) Then
			' Setting the field to Nothing only drops this module's reference; nothing is disposed
			' for these holders. The Is Nothing guards make a repeated call skip fields that are
			' already cleared.
			gclsDataHead = Nothing
		End If

		'使用クライテリア
		If Not (gclsDataUsedCris Is Nothing) Then
			gclsDataUsedCris = Nothing
		End If

		'見積依頼書・品目比較表設定内容
		If Not (gclsDataPublic Is Nothing) Then
			gclsDataPublic = Nothing
		End If

		'検索式
		If Not (gclsDataExp Is Nothing) Then
			gclsDataExp = Nothing
		End If

		'作業用データセット破棄
		If Not (gdsWork Is Nothing) Then
			' Clear empties every table before Dispose. Afterwards gdsWork is Nothing, so both
			' Find helpers fail until InitWorkDataSet builds a new set.
			gdsWork.Clear()
			gdsWork.Dispose()
			gdsWork = Nothing
		End If
	End Sub

#End Region

#Region "全てのＤＢアクセス用クラスの廃棄処理"
	''' <summary>
	''' 全てのＤＢアクセス用クラスの廃棄処理
	''' </summary>
	''' <remarks></remarks>
	Friend Sub DisposeInstanceClassDB()

		'設定マスターアクセス用
		If Not (gclsDbSet Is Nothing) Then
			' Each handler is first closed, then disposed, then released, in the order set,
			' criteria, expression, work. A handler that is already Nothing is skipped, so calling
			' this before MakeInstanceClassDB does nothing.
			gclsDbSet.ConnectionClose("", True)
			gclsDbSet.ConnectionDispose()
			gclsDbSet = Nothing
		End If

		'クライテリアマスターアクセス用
		If Not (gclsDbCri Is Nothing) Then
			gclsDbCri.ConnectionClose("", True)
			gclsDbCri.ConnectionDispose()
			gclsDbCri = Nothing
		End If

		'検索式マスターアクセス用
		If Not (gclsDbExp Is Nothing) Then
			gclsDbExp.ConnectionClose("", True)
			gclsDbExp.ConnectionDispose()
			gclsDbExp = Nothing
		End If

		'作業用データベース操作
		If Not (gclsDbWork Is Nothing) Then
			gclsDbWork.ConnectionClose("", True)
			gclsDbWork.ConnectionDispose()
			gclsDbWork = Nothing
		End If
	End Sub

#End Region

#Region "作業用データセットの内容を初期化"
	''' <summary>
	''' 作業用データセットの内容を初期化
	''' </summary>
	Friend Sub InitWorkDataSet()

		' A new DataSet is made on every call and replaces any previous one without the Clear and
		' Dispose steps of DisposeInstanceClassWork. The tables are added as Cover, Process,
		' Report, Setting, PlantTable and PlantTableW; these names are what callers pass as
		' sTableName.
		gdsWork = New DataSet()
		gdsWork.Clear()

		'レポートのカバーページ情報
		InitWorkDataSetCover()

		'見積書・内訳書工種内訳データ
		InitWorkDataSetReportProcess()

		'見積書・内訳書内訳データ
		InitWorkDataSetReport()

		'選択番号データテーブル
		InitWorkDataSetSetting()

		'品目比較表のデータテーブル
		InitWorkDataSetPlantTable()

		'品目比較表のデータテーブル
		InitWorkDataSetPlantTableW()

	End Sub

	''' <summary>
	''' 見積書・内訳書工種内訳データ
	''' </summary>
	''' <remarks></remarks>
	Private Sub InitWorkDataSetReportProcess()
		'
		'見積書・内訳書工種内訳データテーブル
		Dim dtProcess As New DataTable("Process")

		' Process has no primary key, so the Find-based helpers below cannot address it. ID and
		' HeadID are plain Int32 columns, with no uniqueness rule and no relation enforced.
		dtProcess.Columns.Add("ID", Type.GetType("System.Int32"))						'ＩＤ
		dtProcess.Columns.Add("HeadID", Type.GetType("System.Int32"))					'見積依頼書・内訳書ＩＤ
		dtProcess.Columns.Add("ValLevel", Type.GetType("System.Int32"))					'レベル
		dtProcess.Columns.Add("ValOrder", Type.GetType("System.Int32"))					'レベル内での順位
		dtProcess.Columns.Add("RepCnt", Type.GetType("System.Int32"))					'レポートの内訳数
		' MaxLength on a string column makes assigning a longer string throw. For example, a
		' 201-character Code is rejected here, while up to 255 characters fit in NowCode.
		With dtProcess.Columns.Add("Code", Type.GetType("System.String"))
			.MaxLength = 200		'コード
		End With
		With dtProcess.Columns.Add("ReCode", Type.GetType("System.String"))
			.MaxLength = 200		'見積用品名コード
		End With
		With dtProcess.Columns.Add("NowCode", Type.GetType("System.String"))
			.MaxLength = 255		'見積用品名
		End With
		With dtProcess.Columns.Add("LpName", Type.GetType("System.String"))
			.MaxLength = 255		'L1名称
		End With
		With dtProcess.Columns.Add("LpStand", Type.GetType("System.String"))
			.MaxLength = 255		'L1規格
		End With
		With dtProcess.Columns.Add("LpUnit", Type.GetType("System.String"))
			.MaxLength = 12			'L1単位
		End With

		' Quantity, Price and Total repeat as four numbered Decimal sets, 1 to 4. No expression
		' column links them, so whatever fills the table must write each Total itself.
		dtProcess.Columns.Add("Quantity1", Type.GetType("System.Decimal"))			'数量1
		dtProcess.Columns.Add("Price1", Type.GetType("System.Decimal"))				'単価1
		dtProcess.Columns.Add("Total1", Type.GetType("System.Decimal"))				'金額1

		dtProcess.Columns.Add("Quantity2", Type.GetType("System.Decimal"))			'数量2
		dtProcess.Columns.Add("Price2", Type.GetType("System.Decimal"))				'単価2
		dtProcess.Columns.Add("Total2", Type.GetType("System.Decimal"))				'金額2

		dtProcess.Columns.Add("Quantity3", Type.GetType("System.Decimal"))			'数量3
		dtProcess.Columns.Add("Price3", Type.GetType("System.Decimal"))				'単価3
		dtProcess.Columns.Add("Total3", Type.GetType("System.Decimal"))				'金額3

		dtProcess.Columns.Add("Quantity4", Type.GetType("System.Decimal"))			'数量4
		dtProcess.Columns.Add("Price4", Type.GetType("System.Decimal"))				'単価4
		dtProcess.Columns.Add("Total4", Type.GetType("System.Decimal"))				'金額4

		' Spare allows at most 32 characters, far shorter than the 200 allowed for Code.
		With dtProcess.Columns.Add("Spare", Type.GetType("System.String"))				'国土交通省Ｋ無しコード(検索キー用)
			.MaxLength = 32
		End With
		' CriKind is the last of the 26 Process columns and carries no default, so unset rows hold
		' DBNull.
		dtProcess.Columns.Add("CriKind", Type.GetType("System.Int32"))				'クライテリア区分

		gdsWork.Tables.Add(dtProcess)

	End Sub

	''' <summary>
	''' 見積書・内訳書内訳データ
	''' </summary>
	''' <remarks></remarks>
	Private Sub InitWorkDataSetReport()
		'
		'見積書・内訳書内訳データテーブル
		Dim dtReport As New DataTable("Report")

		' Report has no primary key either, so it also cannot be used with the Find helpers. Here
		' NowCode is limited to 200 characters, whereas Process allows 255.
		dtReport.Columns.Add("ID", Type.GetType("System.Int32"))				'ＩＤ
		With dtReport.Columns.Add("Code", Type.GetType("System.String"))		'コード
			.MaxLength = 200
		End With
		With dtReport.Columns.Add("ReCode", Type.GetType("System.String"))		'見積用品名コード
			.MaxLength = 200
		End With
		With dtReport.Columns.Add("NowCode", Type.GetType("System.String"))		'現在のコード
			.MaxLength = 200
		End With
		dtReport.Columns.Add("RepPage", Type.GetType("System.Int32"))			'頁内行番号
		With dtReport.Columns.Add("rName", Type.GetType("System.String"))		'内訳名称
			.MaxLength = 255
		End With
		With dtReport.Columns.Add("rStand", Type.GetType("System.String"))		'内訳規格
			.MaxLength = 255
		End With
		With dtReport.Columns.Add("rUnit", Type.GetType("System.String"))		'内訳単位
			.MaxLength = 12
		End With

		dtReport.Columns.Add("Quantity1", Type.GetType("System.Decimal"))			'数量1
		dtReport.Columns.Add("Price1", Type.GetType("System.Decimal"))				'単価1
		dtReport.Columns.Add("Total1", Type.GetType("System.Decimal"))				'金額1

		dtReport.Columns.Add("Quantity2", Type.GetType("System.Decimal"))			'数量2
		dtReport.Columns.Add("Price2", Type.GetType("System.Decimal"))				'単価2
		dtReport.Columns.Add("Total2", Type.GetType("System.Decimal"))				'金額2

		dtReport.Columns.Add("Quantity3", Type.GetType("System.Decimal"))			'数量3
		dtReport.Columns.Add("Price3", Type.GetType("System.Decimal"))				'単価3
		dtReport.Columns.Add("Total3", Type.GetType("System.Decimal"))				'金額3

		dtReport.Columns.Add("Quantity4", Type.GetType("System.Decimal"))			'数量4
		dtReport.Columns.Add("Price4", Type.GetType("System.Decimal"))				'単価4
		dtReport.Columns.Add("Total4", Type.GetType("System.Decimal"))				'金額4

		With dtReport.Columns.Add("OutLine", Type.GetType("System.String"))		'摘要
			.MaxLength = 255
		End With
		' ChangeFlg is a Byte, so only values from 0 to 255 can be stored; anything outside that
		' range fails when it is converted on assignment.
		dtReport.Columns.Add("ChangeFlg", Type.GetType("System.Byte"))		'摘要(単価変更フラグ)

		gdsWork.Tables.Add(dtReport)	'"作業用データセット" に追加

	End Sub

	''' <summary>
	''' レポートのカバーページ情報
	''' </summary>
	''' <remarks></remarks>
	Private Sub InitWorkDataSetCover()
		'
		'レポートのカバーページ情報テーブル
		Dim dtCover As New DataTable("Cover")
		Dim calculatedKey(1) As DataColumn

		' Cover is the only table built here that gets columns, a primary key and prefilled rows.
		dtCover.Columns.Add("ID", Type.GetType("System.Int32"))			'ＩＤ
		dtCover.Columns.Add("iList", Type.GetType("System.Int32"))		'対応リストＩＤ設定文字列
		dtCover.Columns.Add("iData", Type.GetType("System.String"))		'選択値
		With dtCover.Columns.Add("iHelp", Type.GetType("System.String"))	'入力値のヘルプ文字列
			.MaxLength = 50
		End With
		'
		calculatedKey(0) = dtCover.Columns("ID")
		' Making ID the primary key gives Cover unique IDs and lets Rows.Find in the two helpers
		' locate a row by its number. Adding a second row with an existing ID throws.
		dtCover.PrimaryKey = calculatedKey
		'
		gdsWork.Tables.Add(dtCover)	'"作業用データセット" に追加
		'
		'空のデータ
		Dim intID As Integer
		Dim intList As Integer
		Dim strData As String = ""
		Dim strHelp As String = ""

		' The loop walks 0 to 1004, but only the IDs named in the cases produce rows. These are
		' 2–6, 8–47, 50–61, 999 and 1000–1004, which makes 63 rows in all. Every row starts with
		' an empty iData and a fixed help text.
		For i As Integer = 0 To 1004
			Select Case i
				Case 2
					intID = 2		'年号
					intList = 0
					strData = ""
					strHelp = "年号"
				Case 3
					intID = 3		'年
					intList = 0
					strData = ""
					strHelp = "日付(年)"
				Case 4
					intID = 4		'月
					intList = 0
					strData = ""
					strHelp = "日付(月)"
				Case 5
					intID = 5		'日
					intList = 0
					strData = ""
					strHelp = "日付(日)"
				Case 6
					intID = 6		'No.
					intList = 0
					strData = ""
					strHelp = "№"
				Case 8
					intID = 8	'宛先名
					intList = 0
					strData = ""
					strHelp = "様"
				Case 9
					intID = 9		'標準金額（税抜き)
					intList = 0
					strData = ""
					strHelp = "金額(標準)"
				Case 10
					intID = 10		'標準消費税
					intList = 0
					strData = ""
					strHelp = "消費税(標準)"
				Case 11
					intID = 11		'実行金額（税抜き)
					intList = 0
					strData = ""
					strHelp = "金額(実行)"
				Case 12
					intID = 12		'実行消費税
					intList = 0
					strData = ""
					strHelp = "消費税(実行)"
				Case 13
					intID = 13		'見積金額（税抜き)
					intList = 0
					strData = ""
					strHelp = "金額(見積)"
				Case 14
					intID = 14		'見積消費税
					intList = 0
					strData = ""
					strHelp = "消費税(見積)"
				Case 15
					intID = 15		'変更金額（税抜き)
					intList = 0
					strData = ""
					strHelp = "金額(変更)"
				Case 16
					intID = 16		'変更消費税
					intList = 0
					strData = ""
					strHelp = "消費税(変更)"
				Case 17
					intID = 17		'標準工事原価低減額表示
					intList = 0
					strData = ""
					strHelp = "NET標準(金額)"
				Case 18
					intID = 18	'標準工事原価低減率表示
					intList = 0
					strData = ""
					strHelp = "NET標準(％)"
				Case 19
					intID = 19		'実行工事原価低減額表示
					intList = 0
					strData = ""
					strHelp = "NET実行(金額)"
				Case 20
					intID = 20		'実行工事原価低減率表示
					intList = 0
					strData = ""
					strHelp = "NET実行(％)"
				Case 21
					intID = 21	'見積工事原価低減額表示
					intList = 0
					strData = ""
					strHelp = "NET見積(金額)"
				Case 22
					intID = 22		'見積工事原価低減率表示
					intList = 0
					strData = ""
					strHelp = "NET見積(％)"
				Case 23
					intID = 23	'変更工事原価低減額表示
					intList = 0
					strData = ""
					strHelp = "NET変更(金額)"
				Case 24
					intID = 24		'変更工事原価低減率表示
					intList = 0
					strData = ""
					strHelp = "NET変更(％)"
				Case 25
					intID = 25		'工事名
					intList = 0
					strData = ""
					strHelp = "工事名"
				Case 26
					intID = 26		'工事場所
					intList = 0
					strData = ""
					strHelp = "工事場所"
				Case 27
					intID = 27		'着工予定
					intList = 0
					strData = ""
					strHelp = "着工予定"
				Case 28
					intID = 28		'完成予定
					intList = 0
					strData = ""
					strHelp = "完成予定"
				Case 29
					intID = 29		'有効期間
					intList = 0
					strData = ""
					strHelp = "有効期間"
				Case 30
					intID = 30		'条件
					intList = 0
					strData = ""
					strHelp = "条件"
				Case 31
					intID = 31		'担当者
					intList = 0
					strData = ""
					strHelp = "担当者"
				Case 32
					intID = 32		'社内担当者
					intList = 0
					strData = ""
					strHelp = "社内担当者"
				Case 33
					intID = 33		'摘要
					intList = 0
					strData = ""
					strHelp = "摘要"
				Case 34
					intID = 34		'日付(Long)
					intList = 0
					strData = ""
					strHelp = "日付(Long)"
				Case 35
					intID = 35		'書類の種類（標準）
					intList = 0
					strData = ""
					strHelp = "書類の種類（標準）"
				Case 36
					intID = 36		'書類の種類（実行）
					' ID 36 is the only row whose iList starts at 3; every other row starts at 0.
					intList = 3
					strData = ""
					strHelp = "書類の種類（実行）"
				Case 37
					intID = 37		'書類の種類（見積1）
					intList = 0
					strData = ""
					strHelp = "書類の種類（見積1）"
				Case 38
					intID = 38		'書類の種類（見積2）
					intList = 0
					strData = ""
					strHelp = "書類の種類（見積2）"
				Case 39	'宛先
					intID = 39		'宛先1
					intList = 0
					strData = ""
					strHelp = "宛先1"
				Case 40	'宛先
					intID = 40		'宛先2
					intList = 0
					strData = ""
					strHelp = "宛先2"
				Case 41	'宛先
					intID = 41		'宛先3
					intList = 0
					strData = ""
					strHelp = "宛先3"
				Case 42	'宛先
					intID = 42		'宛先4
					intList = 0
					strData = ""
					strHelp = "宛先4"
				Case 43	'予備
					intID = 43		'予備1
					intList = 0
					strData = ""
					strHelp = "予備1"
				Case 44	'予備
					intID = 44		'予備2
					intList = 0
					strData = ""
					strHelp = "予備2"
				Case 45	'予備
					intID = 45		'予備3
					intList = 0
					strData = ""
					strHelp = "予備3"
				Case 46	'予備
					intID = 46		'予備4
					intList = 0
					strData = ""
					strHelp = "予備4"
				Case 47	'予備
					intID = 47		'予備5
					intList = 0
					strData = ""
					strHelp = "予備5"
				Case 50
					intID = 50		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "金額(標準)"
				Case 51
					intID = 51		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "消費税(標準)"
				Case 52
					intID = 52		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "NET(標準)"
				Case 53
					intID = 53		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "金額(実行)"
				Case 54
					intID = 54		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "消費税(実行)"
				Case 55
					intID = 55		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "NET(実行)"
				Case 56
					intID = 56		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "金額(予備１)"
				Case 57
					intID = 57		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "消費税(予備１)"
				Case 58
					intID = 58		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "NET(予備１)"
				Case 59
					intID = 59		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "金額(予備２)"
				Case 60
					intID = 60		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "消費税(予備２)"
				Case 61
					intID = 61		'請求書ヘルプ
					intList = 0
					strData = ""
					strHelp = "NET(予備２)"
				' 999 is the only ID between 62 and 999 that gets a row; the numbers in between
				' all fall to Case Else.
				Case 999
					intID = 999		'バージョン情報
					intList = 0
					strData = ""
					strHelp = "ﾊﾞｰｼﾞｮﾝ情報"
				Case 1000
					intID = 1000		'工種内訳書の下の項目
					intList = 0
					strData = ""
					' Only the five rows 1000 to 1004 are created, even though this help text
					' names a wider range.
					strHelp = "工種内訳書の下の項目(1000 ～ 1049)"
				Case 1001
					intID = 1001		'工種内訳書の下の項目
					intList = 0
					strData = ""
					strHelp = "工種内訳書の下の項目"
				Case 1002
					intID = 1002		'工種内訳書の下の項目
					intList = 0
					strData = ""
					strHelp = "工種内訳書の下の項目"
				Case 1003
					intID = 1003		'工種内訳書の下の項目
					intList = 0
					strData = ""
					strHelp = "工種内訳書の下の項目"
				Case 1004
					intID = 1004		'工種内訳書の下の項目
					intList = 0
					strData = ""
					strHelp = "工種内訳書の下の項目"
				Case Else
					' Any unlisted number, such as 0, 1, 7, 48 or 500, sets intID to -1. The other
					' variables keep their previous values but are not used.
					intID = -1		'なし
			End Select

			' Example: for i = 7, intID is -1 and no row is added. For i = 8, a row is added with
			' ID 8, iList 0, an empty iData and its help text.
			If (intID > 0) Then
				'レポートのカバーページ情報
				Dim rowCover As DataRow = gdsWork.Tables("Cover").NewRow()
				rowCover("ID") = intID						'ＩＤ設定
				rowCover("iList") = intList					'対応リストＩＤ設定文字列
				rowCover("iData") = strData					'選択値
				rowCover("iHelp") = strHelp					'入力値のヘルプ文字列
				gdsWork.Tables("Cover").Rows.Add(rowCover)	'1行追加
			End If
		Next

	End Sub

	''' <summary>
	''' 選択番号データテーブル
	''' </summary>
	''' <remarks></remarks>
	Private Sub InitWorkDataSetSetting()
		'
		'選択番号データテーブル
		Dim dtSetting As New DataTable("Setting")

		' Setting has no key and is created empty. Its rows are therefore found by scanning, not
		' through the Find helpers.
		dtSetting.Columns.Add("Type", Type.GetType("System.Int32"))
		With dtSetting.Columns.Add("Name", Type.GetType("System.String"))
			.MaxLength = 255		'名称
		End With
		With dtSetting.Columns.Add("StrValue", Type.GetType("System.String"))
			.MaxLength = 255		'文字データ
		End With
		' NumValue is Decimal, while StrValue holds text of up to 255 characters, so each Setting
		' row can carry both a number and a string.
		dtSetting.Columns.Add("NumValue", Type.GetType("System.Decimal"))

		gdsWork.Tables.Add(dtSetting)	'"作業用データセット" に追加

	End Sub

	''' <summary>
	''' 品目比較表のデータテーブル
	''' </summary>
	''' <remarks></remarks>
	Private Sub InitWorkDataSetPlantTable()
		'
		'品目比較表のデータテーブル
		Dim dtPlantTable As New DataTable("PlantTable")
		'
		With dtPlantTable.Columns.Add("ID", Type.GetType("System.String"))	'ＩＤ
			' Unlike the other tables, PlantTable's ID is a String of up to 50 characters, and no
			' key is set on it.
			.MaxLength = 50
		End With
		With dtPlantTable.Columns.Add("Code", Type.GetType("System.String"))	'コード
			.MaxLength = 255
		End With
		With dtPlantTable.Columns.Add("hName", Type.GetType("System.String"))		'商品名（品名)
			.MaxLength = 255
		End With
		With dtPlantTable.Columns.Add("hStand", Type.GetType("System.String"))	'規格
			.MaxLength = 255
		End With
		With dtPlantTable.Columns.Add("hUnit", Type.GetType("System.String"))		'単位
			.MaxLength = 255
		End With

		' The 28 Price columns are named PriceXY, where X runs from 0 to 6 and Y from 0 to 3. They
		' are grouped here by Y, with seven columns per group.
		dtPlantTable.Columns.Add("Price00", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price10", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price20", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price30", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price40", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price50", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price60", Type.GetType("System.Decimal"))

		dtPlantTable.Columns.Add("Price01", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price11", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price21", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price31", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price41", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price51", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price61", Type.GetType("System.Decimal"))

		dtPlantTable.Columns.Add("Price02", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price12", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price22", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price32", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price42", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price52", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price62", Type.GetType("System.Decimal"))

		dtPlantTable.Columns.Add("Price03", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price13", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price23", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price33", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price43", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price53", Type.GetType("System.Decimal"))
		dtPlantTable.Columns.Add("Price63", Type.GetType("System.Decimal"))

		' OutLine1 to OutLine4 are four separate 255-character text columns; no rule ties their
		' number to the Price groups.
		With dtPlantTable.Columns.Add("OutLine1", Type.GetType("System.String"))
			.MaxLength = 255		'アウトライン
		End With
		With dtPlantTable.Columns.Add("OutLine2", Type.GetType("System.String"))
			.MaxLength = 255		'アウトライン
		End With
		With dtPlantTable.Columns.Add("OutLine3", Type.GetType("System.String"))
			.MaxLength = 255		'アウトライン
		End With
		With dtPlantTable.Columns.Add("OutLine4", Type.GetType("System.String"))
			.MaxLength = 255		'アウトライン
		End With
		'
		gdsWork.Tables.Add(dtPlantTable)	'"作業用データセット" に追加

	End Sub

	''' <summary>
	''' 品目比較表のデータテーブル
	''' </summary>
	''' <remarks></remarks>
	Private Sub InitWorkDataSetPlantTableW()
		'
		'品目比較表のデータテーブル
		Dim dtPlantTable As New DataTable("PlantTableW")
		'
		With dtPlantTable.Columns.Add("Kind", Type.GetType("System.String"))	'工種
			' Kind is limited to 5 characters. A longer value throws on assignment.
			.MaxLength = 5
		End With
		dtPlantTable.Columns.Add("Col", Type.GetType("System.Int32"))			'品目比較列番号
		' HC is declared Decimal, not Int32, so fractional values are accepted.
		dtPlantTable.Columns.Add("HC", Type.GetType("System.Decimal"))			'品目比較行番号
		With dtPlantTable.Columns.Add("Code", Type.GetType("System.String"))	'コード
			.MaxLength = 255
		End With
		With dtPlantTable.Columns.Add("Disp", Type.GetType("System.String"))
			.MaxLength = 255
		End With
		With dtPlantTable.Columns.Add("Number", Type.GetType("System.String"))
			.MaxLength = 255
		End With
		' Zappi is capped at 50 characters, while Code, Disp and Number allow 255.
		With dtPlantTable.Columns.Add("Zappi", Type.GetType("System.String"))
			.MaxLength = 50
		End With

		gdsWork.Tables.Add(dtPlantTable)	'"作業用データセット" に追加

	End Sub

	''' <summary>
	''' 作業用データセット変更
	''' </summary>
	''' <param name="sTableName">テーブル</param>
	''' <param name="vFindKey">検索キー</param>
	''' <param name="sSetColName">変更項目キー</param>
	''' <param name="vSetData">変更データ</param>
	''' <returns>True=完了 False=失敗</returns>
	''' <remarks></remarks>
	Public Function UpdateWorkDataSetOnFind(ByVal sTableName As String, ByVal vFindKey As Object, ByVal sSetColName As String, ByVal vSetData As Object, Optional ByVal sSetColName2 As String = "", Optional ByVal vSetData2 As Object = Nothing, Optional ByVal sSetColName3 As String = "", Optional ByVal vSetData3 As Object = Nothing) As Boolean
		Dim rowWark As DataRow
		Dim bResult As Boolean = False

		' Rows.Find searches the table's primary key, so only Cover works here; a table without a
		' key throws. An unknown table name gives Nothing from Tables, so that call also fails
		' with an exception instead of returning False.
		rowWark = gdsWork.Tables(sTableName).Rows.Find(vFindKey)
		If (Not (rowWark Is Nothing)) Then
			'変更する行があればデータ変更
			rowWark(sSetColName) = vSetData
			' The second and third columns are written only when their names are non-empty. Their
			' values are assigned as given, so each must convert to that column's type. Example:
			' ("Cover", 25, "iData", "A", "iHelp", "B") sets both fields of row 25.
			If (sSetColName2.Length > 0) Then
				rowWark(sSetColName2) = vSetData2
			End If

			If (sSetColName3.Length > 0) Then
				rowWark(sSetColName3) = vSetData3
			End If

			' True means only that the row was found and the assignments did not throw. A missing
			' key leaves the table unchanged and returns False.
			bResult = True
		End If

		Return bResult

	End Function

	''' <summary>
	''' 作業用データセット検索項目⇒内容
	''' </summary>
	''' <param name="sTableName">テーブル</param>
	''' <param name="vFindKey">検索キー</param>
	''' <param name="sGetColName">取得項目キー</param>
	''' <returns>データ</returns>
	''' <remarks></remarks>
	Public Function GetWorkDataSetOnFind(ByVal sTableName As String, ByVal vFindKey As Object, ByVal sGetColName As String) As Object
		Dim rowRead As DataRow
		Dim vData As Object = Nothing

		' This has the same key and table rules as UpdateWorkDataSetOnFind. A missing row returns
		' Nothing, while a found row with an unset field returns DBNull.Value, so callers can tell
		' the two cases apart.
		rowRead = gdsWork.Tables(sTableName).Rows.Find(vFindKey)
		If (Not (rowRead Is Nothing)) Then
			'検索項目があればデータ取得
			vData = rowRead(sGetColName)
		End If

		Return vData
	End Function

	''' <summary>
	''' デバッグ用
	''' </summary>
	''' <param name="dt">テンポラリデータテーブル</param>
	''' <remarks></remarks>
	Public Sub SaveFileDataTable(ByVal dt As DataTable)
		Dim sFile As String
		Dim sBuf As String
		Dim dcl As DataColumn
		Dim drw As DataRow

		' The target file is always dswork.csv on the current user's desktop, so each call
		' replaces the previous dump.
		Dim sDesktopPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
		sFile = AddYenMark(sDesktopPath) & "dswork.csv"
		sBuf = ""

		'ヘッダ項目（日本語)
		For Each dcl In dt.Columns
			' Caption equals ColumnName unless it was changed; none of the tables built here set
			' one, so the header shows the column names separated by tabs.
			sBuf = sBuf & dcl.Caption & vbTab
		Next
		sBuf = sBuf & vbCrLf
		'書き出しオープン
		My.Computer.FileSystem.WriteAllText(sFile, sBuf, False)

		'データ行
		For Each drw In dt.Rows
			' Each row is appended with its own WriteAllText call, which reopens the file once for
			' every row.
			sBuf = ""
			For rcnt As Integer = 0 To dt.Columns.Count - 1
				' Each value goes through ThatsNull, then has CRLF replaced by a space and every
				' comma removed. Fields are separated by tabs, and each line ends with a trailing
				' tab before the line break.
				sBuf = sBuf & Replace(Replace(ThatsNull(drw(rcnt)), vbCrLf, " "), ",", "") & vbTab
			Next
			sBuf = sBuf & vbCrLf
			'追記
			My.Computer.FileSystem.WriteAllText(sFile, sBuf, True)
		Next
	End Sub

#End Region

End Module

' Holds the import module's shared state and lookup tables: paths, the chosen workbook names, the
' worker and database helpers, the column and report numbering enums, and the definition list.
' InitDefList and InitDefListCsv both fill gsDefList from an embedded semicolon-separated table,
' so whichever runs last decides its contents. InitColName then maps each genumCol position to an
' upper-case field name in gsColName. SetMdbStreamHeadUpperStand uses the shared gclsDbWork to
' copy name, standard and unit text onto header rows of one report in the PdfStreamHead table.
Option Strict Off
Option Explicit On

Module XlsModule
    Friend gsAppPath As String 'App.Path を保持(App が使えない場合用)
    Friend gsMLAppPath As String 'App.Path を保持(App が使えない場合用)
    Friend gbStaffMode As Boolean

    Friend gsXlsFileNames() As String 'マルチブック用(ファイル名)
    Friend gsXlsFileNameOriginal As String 'ひとつのファイルパス
    Friend gclsXls As XlsWorker
    Friend gbDebugMultiBookAutoSelect As Boolean 'マルチブックの読込シート選択ダイアログを出さない(デバッグ用)

    ''' <summary>
    ''' Report-setting positions run 1 to 16 and table-column positions 17 to 41, so eTemp3 is 39
    ''' and eColEnd is 41. eYobi, eHiMoku and eMei are aliases of eTemp3, not new positions.
    ''' Inserting a member shifts every later value and the gsColName indexes with it.
    ''' </summary>
    Friend Enum genumCol
        eNone                     '0
        eReportColNone = 1
        eDocumentName
        eIsReport
        eIsReportNext
        eAreaS
        eBasePointCntMax
        eBasePointStart
        eBasePointEnd
        eBasePageCon
        eRowHeight
        eRowAnalyzeHLineX
        eRowAnalyzeHLineHoseiY
        eUserCodeFormat
        eUpperStand
        eSpecial
        eReportColEnd
        eTableColNone = 17
        eMusi
        eBodyDelimiter             'Excel記号
        eLevel0
        eLevel1
        eLevel2
        eLevel3
        eName
        eStand
        eUnit
        eQuant1
        eQuant2
        ePrice1
        ePrice2
        eTotal1
        eTotal2
        eUserCode
        eUserCodeType
        eOutline1                  'アウトライン
        eKanriCode
        eTemp1
        eTemp2
        eTemp3
        eTableColEnd
        eColEnd
        eYobi = eTemp3             '列ループの終わり(ExcelImporter)
        eHiMoku = eTemp3           '列ループの終わり(XlsToMdbImporter)
        eMei = eTemp3              '列ループの終わり(XlsReportImporter)
    End Enum

    ''' <summary>
    ''' Values run from eInfo 1 to eDaika5 10, then eOther 11 and eEnd 12, while eMeisaiNo reuses 4.
    ''' SetMdbStreamHeadUpperStand walks source ids from eOther down to eInfo.
    ''' </summary>
    Friend Enum genumReport
        eNone          '0
        eInfo          '1工事情報
        eCover         '2表紙
        eKutiwake      '3口数
        eUtiwake       '4訳数
        eMeisai        '5明細
        eDaika1        '6代価
        eDaika2        '7
        eDaika3        '8
        eDaika4        '9
        eDaika5        '10
        eOther
        eEnd
        eMeisaiNo = eUtiwake  '本工事費内訳書
    End Enum

    '明細発生区分
    Friend Enum genumPageKubun
        ''' <summary>
        ''' The explicit values leave a gap at 2 to 4, so these numbers are not a dense range to
        ''' loop over.
        ''' </summary>
        eCell = 1                       'セル
        ePdfStreamHead_Meisaisyo = 5    '明細書
        ePdfStreamHead_Syuusei = 6      '施工単価表
    End Enum

    Friend Enum genumDefListCol
        eNone          '0
        eFolderId      '1
        eFolderName    '2
        eFileId        '3
        eFileName      '4
        eFileNaiyou    '5
        eEnd
    End Enum

    ''' <summary>
    ''' Rows are definition entries and columns are indexed by genumDefListCol; column 0 is never
    ''' written.
    ''' </summary>
    Friend gsDefList(,) As String

    Friend gsYear As Integer = CInt("2015")

    Friend Enum genumHelpContextID
        IDH_TABXls = 120
    End Enum

    Friend Const glBODYDELIMITER_NONE As Integer = 0    '区切り記号なし
    Friend Const glBODYDELIMITER_HEADTOP As Integer = 1 'BodyTop
    Friend Const glBODYDELIMITER_HEADEND As Integer = 2 'HeadEnd

    ''' <summary>
    ''' Upper bound 41 equals eColEnd, so every genumCol value is a valid index.
    ''' </summary>
    Friend gsColName(41) As String
    Friend gclsDbWork As New classHandleDatabase

    'CSV
    Friend Const glUNDEFINEERRNO As Integer = 999 'CSV

    '定義一覧の読込
    Friend Sub InitDefList()
        ' An error on any line is skipped and execution continues, so a malformed entry never
        ' stops the load.
        On Error Resume Next
        Dim i As Integer
        Dim sItem() As String
        Dim sTemp As String = ""

        ' Each line holds FolderId;FolderName;FileId;FileName;FileNaiyou, and every line, the last
        ' included, ends with vbNewLine.
        sTemp += "902;青森県;0009;青森県 土木関連;工事数量総括表(本工事費工事数量総括表)" & vbNewLine
        sTemp += "908;茨城県;2191;牛久市 土木関連;設計書(本工事費内訳書)" & vbNewLine
        sTemp += "917;石川県;0001;石川県 土木関連;工事実施設計書(本工事費内訳表)" & vbNewLine
        sTemp += "927;大阪府;0009;大阪府 土木関連;金抜設計書" & vbNewLine
        sTemp += "927;大阪府;1401;堺市 土木関連;設計書(内訳書) パターン１" & vbNewLine
        sTemp += "927;大阪府;1402;堺市 土木関連;設計書(内訳書) パターン２" & vbNewLine
        sTemp += "927;大阪府;1403;堺市 土木関連;設計書(内訳書) パターン３（共通を代価として取得）" & vbNewLine
        sTemp += "927;大阪府;1404;堺市 土木関連;設計書(内訳書) パターン３（共通を単価として取得）" & vbNewLine
        sTemp += "927;大阪府;1405;堺市 土木関連;設計書(金抜き設計書)" & vbNewLine
        sTemp += "933;岡山県;0001;岡山県 土木関連;設計図書(工事内訳表)" & vbNewLine
        sTemp += "940;福岡県;0001;福岡県 土木関連;金抜設計書(本工事費内訳表)" & vbNewLine
        sTemp += "944;大分県;0001;大分県 土木建築部;工事費内訳書" & vbNewLine
        sTemp += "944;大分県;0002;大分県 総務部 振興局;見積参考資料(内訳書)" & vbNewLine

        ' The trailing vbNewLine leaves an empty last element, so 13 entries give UBound 13 and a
        ' 14th row of blank values.
        Dim vTemp() As String = Split(sTemp, vbNewLine)
        ' Using eEnd (6) as the second bound gives columns 0 to 6, enough for every
        ' genumDefListCol member.
        ReDim gsDefList(UBound(vTemp), genumDefListCol.eEnd)

        For i = 0 To UBound(vTemp)
            sItem = Split(vTemp(i), ";")
            ' Pads the split result to five fields so a short line does not go out of range; any
            ' missing field becomes Nothing.
            ReDim Preserve sItem(4)
            gsDefList(i, genumDefListCol.eFolderId) = sItem(0)
            gsDefList(i, genumDefListCol.eFolderName) = sItem(1)
            gsDefList(i, genumDefListCol.eFileId) = sItem(2)
            gsDefList(i, genumDefListCol.eFileName) = sItem(3)
            gsDefList(i, genumDefListCol.eFileNaiyou) = sItem(4)
        Next i

    End Sub

    '定義一覧の読込CSV
    Friend Sub InitDefListCsv()
        On Error Resume Next
        Dim i As Integer
        Dim sItem() As String
        Dim sTemp As String = ""

        ' This line has only four fields, so sItem(4) stays Nothing and row 0 gets Nothing as its
        ' eFileNaiyou. Row 1, from the trailing newline, is blank.
        sTemp += "101;国土交通省;0013;関東地方整備局_工事数量総括表" & vbNewLine

        Dim vTemp() As String = Split(sTemp, vbNewLine)
        ' This replaces whatever InitDefList stored, since both routines share gsDefList.
        ReDim gsDefList(UBound(vTemp), genumDefListCol.eEnd)

        For i = 0 To UBound(vTemp)
            sItem = Split(vTemp(i), ";")
            ReDim Preserve sItem(4)
            gsDefList(i, genumDefListCol.eFolderId) = sItem(0)
            gsDefList(i, genumDefListCol.eFolderName) = sItem(1)
            gsDefList(i, genumDefListCol.eFileId) = sItem(2)
            gsDefList(i, genumDefListCol.eFileName) = sItem(3)
            gsDefList(i, genumDefListCol.eFileNaiyou) = sItem(4)
        Next i

    End Sub

    '部分
    Friend Sub InitColName()
        On Error Resume Next
        ' Slots not assigned here, namely eReportColNone, eReportColEnd, eTableColNone,
        ' eTableColEnd and eColEnd, stay Nothing.
        gsColName(0) = ""
        gsColName(genumCol.eDocumentName) = "DOCUMENTNAME"
        gsColName(genumCol.eIsReport) = "ISREPORT"
        gsColName(genumCol.eIsReportNext) = "ISREPORTNEXT"
        gsColName(genumCol.eAreaS) = "AREAS"
        gsColName(genumCol.eBasePointCntMax) = "BASEPOINTCNTMAX"
        gsColName(genumCol.eBasePointStart) = "BASEPOINTSTART"
        gsColName(genumCol.eBasePointEnd) = "BASEPOINTEND"
        gsColName(genumCol.eBasePageCon) = "BASEPAGECON"
        gsColName(genumCol.eRowHeight) = "ROWHEIGHT"
        gsColName(genumCol.eRowAnalyzeHLineX) = "ROWANALYZEHLINEX"
        gsColName(genumCol.eRowAnalyzeHLineHoseiY) = "ROWANALYZEHLINEHOSEIY"
        gsColName(genumCol.eUserCodeFormat) = "USERCODEFORMAT"
        gsColName(genumCol.eUpperStand) = "UPPERSTAND"
        gsColName(genumCol.eSpecial) = "SPECIAL"
        gsColName(genumCol.eBodyDelimiter) = "BODYDELIMITER"
        gsColName(genumCol.eMusi) = "MUSI"
        gsColName(genumCol.eLevel0) = "LEVEL0"
        gsColName(genumCol.eLevel1) = "LEVEL1"
        gsColName(genumCol.eLevel2) = "LEVEL2"
        gsColName(genumCol.eLevel3) = "LEVEL3"
        gsColName(genumCol.eName) = "HNAME"
        gsColName(genumCol.eStand) = "HSTAND"
        gsColName(genumCol.eUnit) = "HUNIT"
        gsColName(genumCol.eQuant1) = "QUANTITY1"
        gsColName(genumCol.eQuant2) = "QUANTITY2"
        gsColName(genumCol.ePrice1) = "PRICE1"
        gsColName(genumCol.ePrice2) = "PRICE2"
        gsColName(genumCol.eTotal1) = "TOTAL1"
        gsColName(genumCol.eTotal2) = "TOTAL2"
        gsColName(genumCol.eUserCode) = "USERCODE"
        gsColName(genumCol.eUserCodeType) = "USERCODETYPE"
        gsColName(genumCol.eOutline1) = "OUTLINE1"
        gsColName(genumCol.eKanriCode) = "KANRICODE"
        gsColName(genumCol.eTemp1) = "TEMP1"
        gsColName(genumCol.eTemp2) = "TEMP2"
        gsColName(genumCol.eTemp3) = "TEMP3"
    End Sub

    ''' <summary>
    ''' Fills header rows (LineNo 0) of eTargetReport with hName, hStand and hUnit taken from detail
    ''' rows (LineNo not 0, hName not null) that share UserCode and UserCodeType. It tries each
    ''' source report id from eOther (11) down to 1, and eTargetReport is only read, never changed.
    ''' </summary>
    Friend Sub SetMdbStreamHeadUpperStand(ByRef eTargetReport As genumReport)
        ' A failed UPDATE is skipped so that the remaining source ids still run.
        On Error Resume Next
        Dim sSQL As String
        Dim eSource As genumReport
        eSource = genumReport.eOther
Loop1:
        ' Source ids are processed in descending order, so when several reports hold a match, the
        ' lowest id is updated last and wins. The target report also acts as its own source when
        ' its id is between 1 and 11.
        sSQL = "UPDATE " & _
               "PdfStreamHead AS PdfTarget " & _
               "INNER JOIN PdfStreamHead AS PdfSource ON (PdfTarget.UserCode     = PdfSource.UserCode) AND " & _
               "   (PdfTarget.UserCodeType = PdfSource.UserCodeType) " & _
               "SET " & _
               "PdfTarget.hName = PdfSource.hName ," & _
               "PdfTarget.hStand = PdfSource.hStand , " & _
               "    PdfTarget.hUnit = PdfSource.hUnit " & _
               "WHERE (PdfTarget.LineNo=0) " & _
               "                      AND " & _
               "(PdfSource.LineNo<>0) " & _
               "AND Not ISNULL(PdfSource.hName) " & _
               "AND      " & _
               " (PdfTarget.ReportId=" & CStr(eTargetReport) & ") " & _
               "AND (PdfSource.ReportId=" & CStr(eSource) & ");"
        gclsDbWork.Execute(sSQL)
        '
        eSource = eSource - 1
        ' Starting at 11, the UPDATE runs for 11, 10 and so on down to 1, eleven statements in
        ' all; the loop stops once eSource reaches 0.
        If eSource >= 1 Then GoTo Loop1

        ' Any error still recorded after the loop is reported once here rather than after each
        ' statement.
        If Err.Number <> 0 Then ShowError()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Module

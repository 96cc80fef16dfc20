Option Strict Off
Option Explicit On

Imports System.IO

Partial Friend Class clsPdfDef

    ''' <summary>帳票 (002 genumReport と同じ値)</summary>
    Friend Enum menmReport
        erepNone          '0
        erepInfo          '1工事情報
        erepCover         '2表紙
        erepKutiwake      '3口数
        erepUtiwake       '4訳数
        erepMeisai        '5明細
        erepDaika1        '6代価
        erepDaika2        '7
        erepDaika3        '8
        erepDaika4        '9
        erepDaika5        '10
        erepOther         '11
        erepMeisaiTotal   '12
    End Enum

    ''' <summary>条件の区分</summary>
    Friend Enum menmSection
        esecNone          '0
        esecReport        '1帳票の設定
        esecHeadCol       '2鏡の列
        esecBodyCol       '3明細の列
        esecBodyInfo      '4明細の設定
    End Enum

    ''' <summary>列 (002 genumCol と同じ値。列名は ColIdToColName)</summary>
    Friend Enum menmCol
        ecolNone                     '0
        ecolReportColNone = 1
        ecolDocumentName
        ecolIsReport
        ecolIsReportNext
        ecolAreaS
        ecolBasePointCntMax
        ecolBasePointStart
        ecolBasePointEnd
        ecolBasePageCon
        ecolRowHeight
        ecolRowAnalyzeHLineX
        ecolRowAnalyzeHLineHoseiY
        ecolUserCodeFormat
        ecolUpperStand
        ecolSpecial
        ecolReportColEnd
        ''' <summary>
        ''' The explicit 17 equals the value after ecolReportColEnd (16), so the report columns
        ''' (2–15) and table columns (18–39) sit in one numbering. ecolColEnd comes out as 41 and
        ''' sizes every per-column array.
        ''' </summary>
        ecolTableColNone = 17
        ecolMusi
        ecolBodyDelimiter
        ecolLevel0
        ecolLevel1
        ecolLevel2
        ecolLevel3
        ecolName
        ecolStand
        ecolUnit
        ecolQuant1
        ecolQuant2
        ecolPrice1
        ecolPrice2
        ecolTotal1
        ecolTotal2
        ecolUserCode
        ecolUserCodeType
        ecolOutline1
        ecolKanriCode
        ecolTemp1
        ecolTemp2
        ecolTemp3
        ecolTableColEnd
        ecolColEnd
    End Enum

    Private Const mclngRowHeightAsRule As Integer = -1   '行高さ: 横罫線で行を決める
    Private Const mclngRowHeightAsWords As Integer = 0   '行高さ: 文字の並び(clsAnalyzeAsGrid)で行を決める
    Private Const mlMUSI_ON_THIS_FIRST As Integer = 16

    ''' <summary>
    ''' Only element 0 is created; LoadDefinition keys it by each menmReport name, for example
    ''' "erepMeisai" maps to 5.
    ''' </summary>
    Private mcoToId() As Collection                      '(0): 帳票名(menmReport の名前) → 帳票ID

    Private mcRowAnalyzeHLineHoseiY As Decimal           '横罫線の Y 補正
    Private mcRowFromHorizontalLineX As Decimal          '横罫線を拾う X
    ''' <summary>
    ''' InitRowFromHorizontalLine rebuilds this array, so the row functions always use the lines of
    ''' the page it last ran for.
    ''' </summary>
    Private mcRowFromHorizontalLineY() As Decimal        '行の境の横罫線の Y (上から)

    ''' <summary>
    ''' 条件(jokens(帳票, 区分, 列, 0))を評価し、真なら値(jokens(…, 1))を評価して返す。
    ''' 条件が無ければ値だけ、値が無ければ条件の結果を返す。どちらも無いか条件が偽なら Nothing。
    ''' sInArea には条件の INAREA の範囲が返る。
    ''' </summary>
    Private Function CalcStack(ByRef jokens(,,,) As Object, ByVal eReport As menmReport, ByVal eSec As menmSection, ByVal eCol As menmCol, _
                               ByRef sConText As String, ByRef vConValue As Object, _
                               ByRef cXMin As Decimal, ByRef cYMin As Decimal, ByRef cX1S As Decimal, ByRef cY1S As Decimal, _
                               ByRef sText As String, ByRef cX1 As Decimal, ByRef cY1 As Decimal, ByRef cTfs As Decimal, _
                               ByRef sInArea As String, ByVal cRowHeight As Decimal, ByVal cBaseY1 As Decimal, _
                               ByRef sConTextLine As String, ByRef cConTextLineY As Decimal, _
                               ByRef lPageNo As Integer, ByRef clsMatrix As clsAnalyzeAsGrid) As Object
        Dim vCond As Object = Nothing
        Dim vValue As Object = Nothing
        Dim vRet As Object = True
        Dim sArea As String = ""

        sInArea = ""
        ' A Nothing array returns before any indexing, just as a missing condition and value do.
        If jokens Is Nothing Then Return Nothing
        vCond = jokens(eReport, eSec, eCol, 0)
        vValue = jokens(eReport, eSec, eCol, 1)
        If vCond Is Nothing AndAlso vValue Is Nothing Then Return Nothing

        If vCond IsNot Nothing Then
            vRet = CalcStackSub(vCond, sConText, vConValue, cXMin, cYMin, cX1S, cY1S, sText, cX1, cY1, cTfs, _
                                sArea, cRowHeight, cBaseY1, sConTextLine, cConTextLineY, lPageNo, clsMatrix)
            ' Only a Boolean True lets evaluation continue. False, a number such as 1, or a string
            ' all make the whole call return Nothing.
            If Not (TypeOf vRet Is Boolean AndAlso CBool(vRet)) Then Return Nothing
            ' The area is copied only after the condition succeeds. The value's evaluation below
            ' reuses sArea, but that does not reach the caller.
            sInArea = sArea
        End If
        If vValue IsNot Nothing Then
            vRet = CalcStackSub(vValue, sConText, vConValue, cXMin, cYMin, cX1S, cY1S, sText, cX1, cY1, cTfs, _
                                sArea, cRowHeight, cBaseY1, sConTextLine, cConTextLineY, lPageNo, clsMatrix)
        End If
        ' With a condition and no value, the condition's True is returned. Callers that only test
        ' IsNothing, such as GetPageReport, count that as a match.
        Return vRet
    End Function

    ''' <summary>"前:後" を最初の ":" で分ける。":" が無ければ後は ""</summary>
    Private Sub SplitStackValue(ByVal sValue As String, ByRef s1 As String, ByRef s2 As String)
        ' Only the first ":" splits, so "STR:a:b" gives "STR" and "a:b".
        Dim l As Integer = InStr(ThatsNull(sValue), ":")
        If l > 0 Then
            s1 = Left(sValue, l - 1)
            s2 = Mid(sValue, l + 1)
        Else
            s1 = ThatsNull(sValue)
            s2 = ""
        End If
    End Sub

    ''' <summary>列の PdfStreamHead 列名(大文字。002 gsColName と同じ)</summary>
    Private Function ColIdToColName(ByVal eCol As menmCol) As String
        ' The marker values (ecolNone and the ColNone/ColEnd bounds) fall through to "". Name,
        ' Stand and Unit map to names that carry an H prefix.
        Select Case eCol
            Case menmCol.ecolDocumentName : Return "DOCUMENTNAME"
            Case menmCol.ecolIsReport : Return "ISREPORT"
            Case menmCol.ecolIsReportNext : Return "ISREPORTNEXT"
            Case menmCol.ecolAreaS : Return "AREAS"
            Case menmCol.ecolBasePointCntMax : Return "BASEPOINTCNTMAX"
            Case menmCol.ecolBasePointStart : Return "BASEPOINTSTART"
            Case menmCol.ecolBasePointEnd : Return "BASEPOINTEND"
            Case menmCol.ecolBasePageCon : Return "BASEPAGECON"
            Case menmCol.ecolRowHeight : Return "ROWHEIGHT"
            Case menmCol.ecolRowAnalyzeHLineX : Return "ROWANALYZEHLINEX"
            Case menmCol.ecolRowAnalyzeHLineHoseiY : Return "ROWANALYZEHLINEHOSEIY"
            Case menmCol.ecolUserCodeFormat : Return "USERCODEFORMAT"
            Case menmCol.ecolUpperStand : Return "UPPERSTAND"
            Case menmCol.ecolSpecial : Return "SPECIAL"
            Case menmCol.ecolMusi : Return "MUSI"
            Case menmCol.ecolBodyDelimiter : Return "BODYDELIMITER"
            Case menmCol.ecolLevel0 : Return "LEVEL0"
            Case menmCol.ecolLevel1 : Return "LEVEL1"
            Case menmCol.ecolLevel2 : Return "LEVEL2"
            Case menmCol.ecolLevel3 : Return "LEVEL3"
            Case menmCol.ecolName : Return "HNAME"
            Case menmCol.ecolStand : Return "HSTAND"
            Case menmCol.ecolUnit : Return "HUNIT"
            Case menmCol.ecolQuant1 : Return "QUANTITY1"
            Case menmCol.ecolQuant2 : Return "QUANTITY2"
            Case menmCol.ecolPrice1 : Return "PRICE1"
            Case menmCol.ecolPrice2 : Return "PRICE2"
            Case menmCol.ecolTotal1 : Return "TOTAL1"
            Case menmCol.ecolTotal2 : Return "TOTAL2"
            Case menmCol.ecolUserCode : Return "USERCODE"
            Case menmCol.ecolUserCodeType : Return "USERCODETYPE"
            Case menmCol.ecolOutline1 : Return "OUTLINE1"
            Case menmCol.ecolKanriCode : Return "KANRICODE"
            Case menmCol.ecolTemp1 : Return "TEMP1"
            Case menmCol.ecolTemp2 : Return "TEMP2"
            Case menmCol.ecolTemp3 : Return "TEMP3"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' 明細範囲(cBodyTop～cBodyBottom、-999 は制限なし)の中で X = sX を横切る横罫線(gdtTj の Operator 'l')
    ''' の Y を、補正 mcRowAnalyzeHLineHoseiY を加えて上から並べる。隣り合う罫線の間が 1 行。
    ''' </summary>
    Private Sub InitRowFromHorizontalLine(ByVal sX As String, ByVal cBodyTop As Decimal, ByVal cBodyBottom As Decimal, _
                                          ByVal eReport As menmReport, ByVal lPageNo As Integer)
        Dim lstY As New List(Of Decimal)
        Dim cY As Decimal

        mcRowFromHorizontalLineX = ThatsNullNum(sX)
        ' The filter on ReportId works only after the page's rows have been stamped with their
        ' report, which SetMdbStreamTjToMdbStreamHead does right after choosing it.
        For Each dr As DataRow In gdtTj.Select("ReportId=" & CStr(eReport) & " AND PageNo=" & lPageNo & " AND Operator='l'", "Y1")
            ' A line is horizontal when its end Y values differ by less than 0.5, and it must
            ' cross X. For example, X1=50 and X2=300 qualify for X 100 but not for X 400.
            If Math.Abs(dr.Item("Y1") - dr.Item("Y2")) < 0.5D _
               AndAlso Math.Min(dr.Item("X1"), dr.Item("X2")) <= mcRowFromHorizontalLineX _
               AndAlso Math.Max(dr.Item("X1"), dr.Item("X2")) >= mcRowFromHorizontalLineX Then
                cY = dr.Item("Y1") + mcRowAnalyzeHLineHoseiY
                ' -999 switches off that side's bound. Lines arrive sorted by Y1 and the
                ' correction is the same for all of them, so the near-duplicate test is made
                ' against the last kept Y. For example, 100, 100.3 and 100.6 keep 100 and 100.6.
                If (cBodyTop = -999 OrElse cY >= cBodyTop) AndAlso (cBodyBottom = -999 OrElse cY <= cBodyBottom) Then
                    '二重線は 1 本
                    If lstY.Count = 0 OrElse cY - lstY(lstY.Count - 1) > 0.5D Then lstY.Add(cY)
                End If
            End If
        Next
        mcRowFromHorizontalLineY = lstY.ToArray()
    End Sub

    ''' <summary>Y の行(1 から)。罫線の外なら -1</summary>
    Private Function GetRowFromHorizontalLine(ByVal cY As Decimal) As Integer
        ' The array is Nothing until InitRowFromHorizontalLine has run, and every lookup then
        ' misses.
        If mcRowFromHorizontalLineY Is Nothing Then Return -1
        ' Row i covers Y(i-1) up to but not including Y(i). With lines at 100, 120 and 140, Y 120
        ' is row 2, while 140 and 99 give -1. With fewer than two lines, the loop does not run.
        For i As Integer = 1 To UBound(mcRowFromHorizontalLineY)
            If cY >= mcRowFromHorizontalLineY(i - 1) AndAlso cY < mcRowFromHorizontalLineY(i) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Y の行の上端。bSoutai なら cBaseY(-999 は 0)からの相対</summary>
    Private Function GetRowPosYSFromHorizontalLine(ByVal cY As Decimal, ByVal cBaseY As Decimal, ByVal bSoutai As Boolean) As Decimal
        ' A miss returns 0, not -1. With lines at 100, 120 and 140, Y 125 with base 50 and bSoutai
        ' gives 70; with base -999 it gives 120.
        Dim lRow As Integer = GetRowFromHorizontalLine(cY)
        If lRow < 1 Then Return 0
        If bSoutai AndAlso cBaseY <> -999 Then Return mcRowFromHorizontalLineY(lRow - 1) - cBaseY
        Return mcRowFromHorizontalLineY(lRow - 1)
    End Function

    ''' <summary>Y の行の高さ。罫線の外なら 0 (cBaseY は使わない)</summary>
    Private Function GetRowHeightFromHorizontalLine(ByVal cY As Decimal, ByVal cBaseY As Decimal) As Decimal
        Dim lRow As Integer = GetRowFromHorizontalLine(cY)
        If lRow < 1 Then Return 0
        ' With lines at 100, 120 and 140, Y 125 gives 140 - 120 = 20.
        Return mcRowFromHorizontalLineY(lRow) - mcRowFromHorizontalLineY(lRow - 1)
    End Function

    ''' <summary>
    ''' 定義ファイルを読み mtJokenValue, mcoToId, gbInitValue*, glAnalyzePage* を設定する。
    ''' 1 行 1 リスト: 帳票 区分 列 COND|VALUE 字句 字句 …(menmReport/menmSection/menmCol の名前か値)。
    ''' 字句は 種別:文字 (NUM STR CONST BOOL VALUE PROC)。STR の文字は "" で囲み、中に空白を含めてよい。
    ''' OPTION ANALYZEASGRID 0|1, OPTION PRECHECKRANGEBODY 0|1, OPTION ANALYZEPAGE 開始 終了。
    ''' 空行と ' か # で始まる行は読まない。
    ''' </summary>
    Private Sub LoadDefinition(ByVal sDefPath As String)
        Dim sWord() As String
        Dim sToken(,) As String

        ' Each dimension is sized by its enum's last value, so every enum value is a valid index.
        ' The last index is 0 for COND and 1 for VALUE. Reloading discards all earlier
        ' definitions.
        ReDim mtJokenValue(menmReport.erepMeisaiTotal, menmSection.esecBodyInfo, menmCol.ecolColEnd, 1)
        ReDim mcoToId(0)
        mcoToId(0) = New Collection
        For Each eRep As menmReport In [Enum].GetValues(GetType(menmReport))
            mcoToId(0).Add(CInt(eRep), eRep.ToString())
        Next
        ' The options are reset so that a file which omits them does not inherit values from a
        ' previous load.
        gbInitValueAnalyzeAsGrid = False
        gbInitValuePreCheckRangeBody = False
        glAnalyzePageBegin = 0
        glAnalyzePageEnd = 0

        For Each sLine As String In File.ReadAllLines(sDefPath)
            sWord = SplitDefinitionLine(sLine)
            ' Leading blanks never form a word, so an indented "'" or "#" line is still skipped.
            ' The test looks only at the start of the first word.
            If sWord.Length = 0 OrElse sWord(0).StartsWith("'") OrElse sWord(0).StartsWith("#") Then Continue For
            If sWord(0).ToUpperInvariant = "OPTION" Then
                ' Unknown option names are ignored. An OPTION line with too few words raises an
                ' index error, which is not handled here and so reaches the Catch in PdfToMdb.
                Select Case sWord(1).ToUpperInvariant
                    Case "ANALYZEASGRID" : gbInitValueAnalyzeAsGrid = (ThatsNullNum(sWord(2)) <> 0)
                    Case "PRECHECKRANGEBODY" : gbInitValuePreCheckRangeBody = (ThatsNullNum(sWord(2)) <> 0)
                    Case "ANALYZEPAGE"
                        glAnalyzePageBegin = ThatsNullNum(sWord(2))
                        glAnalyzePageEnd = ThatsNullNum(sWord(3))
                End Select
                Continue For
            End If
            '最後の列は CalcStackSub が読まない終端
            ReDim sToken(1, sWord.Length - 4)
            ' Token k comes from word k+4. For example, "VALUE NUM:2 NUM:3" fills (NUM,2) and
            ' (NUM,3) and leaves the third slot empty.
            For i As Integer = 4 To sWord.Length - 1
                SplitStackValue(sWord(i), sToken(0, i - 4), sToken(1, i - 4))
            Next
            ' Enum.Parse ignores case and accepts names or numbers; an unknown name throws. Any
            ' fourth word other than COND is stored as VALUE. A later line with the same keys
            ' replaces an earlier one.
            mtJokenValue([Enum].Parse(GetType(menmReport), sWord(0), True), _
                         [Enum].Parse(GetType(menmSection), sWord(1), True), _
                         [Enum].Parse(GetType(menmCol), sWord(2), True), _
                         IIf(sWord(3).ToUpperInvariant = "COND", 0, 1)) = sToken
        Next
    End Sub

    '空白で区切る。"" の中の空白は区切らない
    Private Function SplitDefinitionLine(ByVal sLine As String) As String()
        Dim lst As New List(Of String)
        Dim sb As New System.Text.StringBuilder
        Dim bQuote As Boolean = False
        ' Quote characters are kept in the word, so STR:"a b" stays one word with its quotes. Runs
        ' of blanks produce no empty words. An unclosed quote joins the rest of the line into one
        ' word.
        For Each c As Char In sLine
            If c = """"c Then bQuote = Not bQuote
            If Not bQuote AndAlso (c = " "c OrElse c = ControlChars.Tab) Then
                If sb.Length > 0 Then lst.Add(sb.ToString()) : sb.Clear()
            Else
                sb.Append(c)
            End If
        Next
        If sb.Length > 0 Then lst.Add(sb.ToString())
        Return lst.ToArray()
    End Function

    ''' <summary>
    ''' gdtTj(全ページの文字と罫線)を定義 sDefPath で gdtHead にする。ページごとに帳票を決め
    ''' (esecReport の ecolIsReport が真になる文字があるか)、鏡と明細の範囲(esecHeadCol/esecBodyCol
    ''' の ecolAreaS "x1,y1,x2,y2")と行高さ(esecBodyInfo の ecolRowHeight)を読んで
    ''' SetMdbStreamTjToMdbStreamHeadDetail を呼び、最後に SetMdbStreamHeadSpecial と書式行。
    ''' </summary>
    Friend Sub SetMdbStreamTjToMdbStreamHead(ByVal sDefPath As String)
        ' Indexes 0 and 1 are the head area's two corners, and 2 and 3 the body area's. bBaseFill
        ' records whether an area was defined at all.
        Dim cBaseX(3) As Decimal, cBaseY(3) As Decimal, bBaseFill(3) As Boolean
        ' These counters are kept per report across all pages and handed to the detail step for
        ' each page of that report.
        Dim lBasePointCnt(menmReport.erepMeisaiTotal) As Integer
        Dim lReportNo(menmReport.erepMeisaiTotal) As Integer
        ' These per-column arrays are declared once and never reset here, so what the detail step
        ' leaves in them is still there for the next page.
        Dim vTableValue(menmCol.ecolColEnd) As Object
        Dim sTableConText(menmCol.ecolColEnd) As String
        Dim sTableConTextLine(menmCol.ecolColEnd) As String
        Dim cXMin(menmCol.ecolColEnd) As Decimal, cYMin(menmCol.ecolColEnd) As Decimal
        Dim cTableConTextLineY(menmCol.ecolColEnd) As Decimal
        Dim sInArea(menmCol.ecolColEnd) As String
        Dim bNeedUpdate As Boolean
        Dim cZero As Decimal = 0
        Dim cRowHeight As Decimal
        Dim eReport As menmReport
        Dim vValue As Object
        Dim sArea As String = ""
        Dim lPages As New SortedSet(Of Integer)

        LoadDefinition(sDefPath)

        ' The SortedSet keeps each page number once and in ascending order, whatever the row order
        ' in gdtTj.
        For Each dr As DataRow In gdtTj.Rows
            lPages.Add(dr.Item("PageNo"))
        Next
        For Each lPageNo As Integer In lPages
            ' A page that no report matches is skipped and keeps its ReportId.
            eReport = GetPageReport(lPageNo)
            If eReport = menmReport.erepNone Then Continue For
            ' Every row of the page is stamped, line rows included, which the horizontal-line
            ' query depends on.
            For Each dr As DataRow In gdtTj.Select("PageNo=" & lPageNo)
                dr.Item("ReportId") = eReport
            Next

            ' i takes only the values 0 (head area into indexes 0 and 1) and 2 (body area into 2
            ' and 3).
            For i As Integer = 0 To 2 Step 2
                vValue = CalcStack(mtJokenValue, eReport, IIf(i = 0, menmSection.esecHeadCol, menmSection.esecBodyCol), menmCol.ecolAreaS, _
                                   "", Nothing, 0D, 0D, 0D, 0D, "", 0D, 0D, 0D, sArea, 0D, 0D, "", 0D, lPageNo, Nothing)
                ' ",,," guarantees four parts, and -999 is given to ThatsNullNum for the empty
                ' ones. For example, "10,20,300,400" gives corners (10,20) and (300,400).
                Dim sD() As String = Split(ThatsNull(vValue) & ",,,", ",")
                ' An area counts as defined whenever it evaluated to something, even if its text
                ' holds fewer than four numbers.
                bBaseFill(i) = Not IsNothing(vValue) : bBaseFill(i + 1) = bBaseFill(i)
                cBaseX(i) = ThatsNullNum(sD(0), -999) : cBaseY(i) = ThatsNullNum(sD(1), -999)
                cBaseX(i + 1) = ThatsNullNum(sD(2), -999) : cBaseY(i + 1) = ThatsNullNum(sD(3), -999)
            Next
            ' The body area's top Y, cBaseY(2), is passed as the base Y for the row-height
            ' expression.
            cRowHeight = ThatsNullNum(CalcStack(mtJokenValue, eReport, menmSection.esecBodyInfo, menmCol.ecolRowHeight, _
                                   "", Nothing, 0D, 0D, 0D, 0D, "", 0D, 0D, 0D, sArea, 0D, cBaseY(2), "", 0D, lPageNo, Nothing))
            bNeedUpdate = False
            SetMdbStreamTjToMdbStreamHeadDetail(eReport, lPageNo, cBaseX, cBaseY, bBaseFill, cZero, cZero, cRowHeight, _
                                                lBasePointCnt(eReport), lReportNo(eReport), vTableValue, sTableConText, cXMin, cYMin, _
                                                bNeedUpdate, sInArea, sTableConTextLine, cTableConTextLineY)
        Next

        ' The special codes run once, after every page, so they see all of gdtHead.
        SetMdbStreamHeadSpecial()

        '書式行 (002 の XlsToMdbInitType と同じ形)
        For eReport = menmReport.erepInfo To menmReport.erepMeisaiTotal
            vValue = CalcStack(mtJokenValue, eReport, menmSection.esecReport, menmCol.ecolUserCodeFormat, _
                               "", Nothing, 0D, 0D, 0D, 0D, "", 0D, 0D, 0D, sArea, 0D, 0D, "", 0D, 0, Nothing)
            If Not IsNothing(vValue) Then
                Dim dr As DataRow = gdtHead.NewRow
                dr.Item("ReportId") = eReport
                dr.Item("ReportNo") = -1
                dr.Item("LineNo") = -1
                dr.Item("PageNo") = -1
                dr.Item("Level3") = "UserCodeFormat"
                dr.Item("hName") = ThatsNull(vValue)
                gdtHead.Rows.Add(dr)
            End If
        Next
    End Sub

    '最初に ecolIsReport の条件が真になる文字を持つ帳票。無ければ erepNone
    Private Function GetPageReport(ByVal lPageNo As Integer) As menmReport
        Dim sArea As String = ""
        Dim sText As String, cX As Decimal, cY As Decimal, cTfs As Decimal
        ' Reports are tried in enum order and the first match wins, so a page matching both
        ' erepCover and erepMeisai becomes erepCover.
        For eReport As menmReport = menmReport.erepInfo To menmReport.erepMeisaiTotal
            For Each dr As DataRow In gdtTj.Select("PageNo=" & lPageNo & " AND (Operator='Tj' OR Operator='TJ')", "Y1,X1,ObjOrder")
                sText = dr.Item("Text") : cX = dr.Item("X1") : cY = dr.Item("Y1") : cTfs = dr.Item("Tfs")
                ' Each character's own position is passed both as the start and as the current
                ' point. The minimums and the line Y are -999. Any non-Nothing result counts as a
                ' match.
                If Not IsNothing(CalcStack(mtJokenValue, eReport, menmSection.esecReport, menmCol.ecolIsReport, _
                                           "", Nothing, -999D, -999D, cX, cY, sText, cX, cY, cTfs, sArea, 0D, 0D, "", -999D, lPageNo, Nothing)) Then
                    Return eReport
                End If
            Next
        Next
        Return menmReport.erepNone
    End Function

End Class

' Turns the text-show operations recorded for one report page into rows of the head table. Each
' text item is first placed in the head area or the body area by testing its position against two
' base rectangles. Body items are then grouped into numbered lines, and each column from ecolMusi
' to 39 is offered the text through CalcStack. Body values go into one new gdtHead row per line,
' while head values collect in a static array that outlives the call and is written at the end as
' line-0 rows. The caller's ByRef arrays, counters and pending-row flag carry state between these
' steps. Staff mode adds TEST_ rows to gdtTj that outline the base areas and the matched areas.
Imports System
Imports System.Data

Partial Friend Class clsPdfDef





    ''' <summary>
    ''' Base points come in pairs: indexes 0 and 1 span the head area, and indexes 2 and 3 span the
    ''' body area. bBaseFill(0) and bBaseFill(2) tell whether each area is set. cPageConDiffH and
    ''' cPageConDiffB are added to relative Y in those areas. A positive cRowHeight gives a fixed
    ''' line height; otherwise it selects a row mode by matching mclngRowHeightAsRule or
    ''' mclngRowHeightAsWords. The ByRef per-column arrays hold, for the current line, the gathered
    ''' text, the value, the minimum X and Y, and the last Y.
    ''' </summary>
    Private Sub SetMdbStreamTjToMdbStreamHeadDetail(ByRef eReport As menmReport, ByRef lPageNo As Integer, _
                    ByRef cBaseX() As Decimal, ByRef cBaseY() As Decimal, ByRef bBaseFill() As Boolean, ByRef cPageConDiffH As Decimal, _
                    ByRef cPageConDiffB As Decimal, ByRef cRowHeight As Decimal, ByRef lBasePointCnt As Integer, ByRef lReportNo As Integer, _
                    ByRef vTableValue() As Object, ByRef sTableConText() As String, ByRef cXMin() As Decimal, ByRef cYMin() As Decimal, _
                    ByRef bNeedUpdate As Boolean, ByRef sInArea() As String, ByRef sTableConTextLine() As String, ByRef cTableConTextLineY() As Decimal _
                    )
        ' With Resume Next, a failing statement, such as an unknown column name or a failed
        ' conversion, is skipped and execution goes on with the next one, so a bad item drops out
        ' without ending the page.
        On Error Resume Next

        Dim sTmp As String = ""

        ' The grid analyzer is created on every call but analyzes the page only when
        ' gbInitValueAnalyzeAsGrid is set. The word-based row mode reads rows from it through
        ' SetYtoRow.
        Dim A As clsAnalyzeAsGrid = New clsAnalyzeAsGrid

        Dim dr As DataRow = Nothing

        ' This array is static, so head values survive from one call to the next. vbNullChar marks
        ' an entry that has not been set. Entries are reset only when cPageConDiffH is zero, which
        ' lets a continued page inherit the head values found on the earlier page.
        Static sHeadValue(41) As String

        Dim bHeadFound As Boolean
        Dim bStart As Boolean = True
        ' Holds the line number of the previous placed item. The value -1 means no line has been
        ' seen yet, so the first placed item always starts a new line.
        Dim lBRC As Integer = -1

        Dim lLoop1 As Integer
        Dim lLoop2 As Integer
        Dim l As Integer
        Dim cStartX As Decimal
        Dim cStartY As Decimal
        Dim cSoutaiX As Decimal
        Dim cSoutaiY As Decimal
        Dim lPostCol As Integer  '縦方向
        Dim eCol As menmCol
        Dim eSec As menmSection
        Dim eSecInArea As menmSection
        Dim eSecAry(1) As menmSection
        Dim i As Integer
        Dim sSQL As String
        Dim vInAreaBuf As Object

        Dim sText As String
        Dim sTableBuf() As String

        Dim cFont As Decimal

        Dim dr2 As DataRow() = Nothing

        Dim bIsInRegion As Boolean

        ' Only a page with no head continuation offset clears the head values. With a nonzero
        ' offset, the earlier values stay and are merged with any new ones found here.
        If cPageConDiffH = 0 Then
            ' Only entries from ecolMusi to 39 are read and written by the column loops below.
            For eCol = menmCol.ecolMusi To 39
                sHeadValue(eCol) = vbNullChar
            Next
        End If

        ' The page is analyzed before the loop so that the word-based row lookups inside it have
        ' data.
        If gbInitValueAnalyzeAsGrid Then
            A.PageNo = lPageNo
            A.Analyze()
        End If

        ' Only Tj and TJ text operators of this report and page are read. Sorting by Y1, then X1,
        ' then ObjOrder visits the items by ascending Y and then X; the line grouping and the text
        ' joining below rely on this order.
        sSQL = "ReportId=" & CStr(eReport) & _
                " AND PageNo=" & lPageNo & _
                " AND (Operator='Tj' OR Operator='TJ')"
        ' DataTable.Select returns the matching rows as an array taken at this moment, so rows
        ' added to gdtTj later in this call are not visited.
        dr2 = gdtTj.Select(sSQL, "Y1,X1,ObjOrder")
        ' A page without text ends here, before any head row or staff-mode row is written.
        If dr2 Is Nothing Then Exit Sub
        If dr2.Length <= 0 Then Exit Sub

        ' In horizontal-line row mode, row boundaries must be built before the loop, because
        ' GetRowFromHorizontalLine and GetRowPosYSFromHorizontalLine read them. CalcStack is asked
        ' for a Y correction and for an X string for the body area. An empty X string leaves
        ' InitRowFromHorizontalLine uncalled.
        If cRowHeight = mclngRowHeightAsRule Then
            mcRowAnalyzeHLineHoseiY = ThatsNullNum(Me.CalcStack(Me.mtJokenValue, eReport, _
                                                    menmSection.esecBodyInfo, _
                                                    menmCol.ecolRowAnalyzeHLineHoseiY, "", Nothing, _
                                                    0, 0, 0, 0, "", 0, 0, 0, "", _
                                                    cRowHeight, cBaseY(2), "", _
                                                    0, lPageNo, Nothing))
            sTmp = Me.CalcStack(Me.mtJokenValue, eReport, _
                                                    menmSection.esecBodyInfo, _
                                                    menmCol.ecolRowAnalyzeHLineX, "", Nothing, _
                                                    0, 0, 0, 0, "", 0, 0, 0, "", _
                                                    cRowHeight, cBaseY(2), "", _
                                                    0, lPageNo, Nothing)
            If ThatsNull(sTmp).Length > 0 Then

                InitRowFromHorizontalLine(sTmp, cBaseY(2), cBaseY(3), eReport, lPageNo)

            End If

        End If

        ' Staff mode adds two marker rows outlining the head and body base rectangles. Their
        ' Operator is TEST_BASE, so the Tj/TJ filter never picks them up as text.
        If gbStaffMode = True Then
            dr = gdtTj.NewRow
            dr.Item("PageNo") = lPageNo
            dr.Item("ReportId") = eReport
            dr.Item("ObjOrder") = -1
            dr.Item("Operator") = "TEST_BASE"
            dr.Item("Text") = "B"
            dr.Item("X1") = cBaseX(0)
            dr.Item("Y1") = cBaseY(0)
            dr.Item("X2") = cBaseX(1)
            dr.Item("Y2") = cBaseY(1)
            dr.Item("Tfs") = 0
            gdtTj.Rows.Add(dr)
            dr = gdtTj.NewRow
            dr.Item("PageNo") = lPageNo
            dr.Item("ReportId") = eReport
            dr.Item("ObjOrder") = -1
            dr.Item("Operator") = "TEST_BASE"
            dr.Item("Text") = "B"
            dr.Item("X1") = cBaseX(2)
            dr.Item("Y1") = cBaseY(2)
            dr.Item("X2") = cBaseX(3)
            dr.Item("Y2") = cBaseY(3)
            dr.Item("Tfs") = 0
            gdtTj.Rows.Add(dr)
        End If
        For i = 0 To dr2.Length - 1
            ' Each item supplies its text, its starting X and Y, and its font size from TFS.
            sText = dr2(i).Item("Text")
            cStartX = dr2(i).Item("X1")
            cStartY = dr2(i).Item("Y1")
            cFont = dr2(i).Item("TFS")

            ' Items with empty text are skipped before any area test.
            If Len(sText) > 0 Then
                '元帳ビュー
                eSecAry(0) = menmSection.esecNone
                ' Head test: relative X and Y are measured from base point 0. A base coordinate of
                ' -999 means no offset, and the absolute coordinate is used instead. The head
                ' continuation offset is then added to Y.
                If bBaseFill(0) Then
                    If GetInArea(cStartX, cStartY, _
                                    cBaseX(0), cBaseY(0), cBaseX(1), cBaseY(1)) = True Then
                        eSecAry(0) = menmSection.esecHeadCol
                        If cBaseX(0) = -999 Then
                            cSoutaiX = cStartX
                        Else
                            cSoutaiX = cStartX - cBaseX(0)
                        End If
                        If cBaseY(0) = -999 Then
                            cSoutaiY = cStartY
                        Else
                            cSoutaiY = cStartY - cBaseY(0)
                        End If
                        cSoutaiY = cSoutaiY + cPageConDiffH
                    End If
                End If
                eSecAry(1) = menmSection.esecNone
                ' The body test works the same way, using base points 2 and 3 and adding the body
                ' offset. When an item lies in both rectangles, these body values replace the head
                ' ones.
                If bBaseFill(2) Then
                    If GetInArea(cStartX, cStartY, _
                                    cBaseX(2), cBaseY(2), cBaseX(3), cBaseY(3)) = True Then
                        eSecAry(1) = menmSection.esecBodyCol
                        If cBaseX(2) = -999 Then
                            cSoutaiX = cStartX
                        Else
                            cSoutaiX = cStartX - cBaseX(2)
                        End If
                        If cBaseY(2) = -999 Then
                            cSoutaiY = cStartY
                        Else
                            cSoutaiY = cStartY - cBaseY(2)
                        End If
                        cSoutaiY = cSoutaiY + cPageConDiffB
                    End If
                End If

                ' Decides which section wins when both tests match: the head by default, or the
                ' body when gbInitValuePreCheckRangeBody is set. An item in neither area is
                ' skipped.
                If gbInitValuePreCheckRangeBody = False Then
                    eSec = IIf(eSecAry(0) <> menmSection.esecNone, eSecAry(0), eSecAry(1))
                Else
                    eSec = IIf(eSecAry(1) <> menmSection.esecNone, eSecAry(1), eSecAry(0))
                End If
                If eSec <> menmSection.esecNone Then

                    Select Case eSec
                        Case menmSection.esecHeadCol

                            lPostCol = 0
                        Case menmSection.esecBodyCol

                            'Rowの外にtextが有る場合がある。
                            If cRowHeight > 0 Then
                                If cSoutaiY <> 0 Then

                                    ' Fixed height example: a relative Y of 45 with a height of 20
                                    ' gives Int(2.25) = 2. The Y within the line becomes 45 - 40 =
                                    ' 5, and the line number becomes 3, because lines count from
                                    ' 1. A negative relative Y gives a line number of 0 or less.
                                    lPostCol = Int(cSoutaiY / cRowHeight)
                                End If
                                cSoutaiY = cSoutaiY - lPostCol * cRowHeight

                                lPostCol = lPostCol + 1
                            ElseIf cRowHeight = mclngRowHeightAsRule Then

                                ' This branch and the word-based branch are reached only when
                                ' cRowHeight is zero or negative, since any positive height takes
                                ' the fixed branch. Here, Y is made relative to the start of the
                                ' row that holds the item, and the line number comes from the rows
                                ' built before the loop.
                                cSoutaiY = cSoutaiY - GetRowPosYSFromHorizontalLine(cStartY, cBaseY(2), True)
                                lPostCol = GetRowFromHorizontalLine(cStartY)

                            ElseIf cRowHeight = mclngRowHeightAsWords Then
                                ' Word mode asks the grid analyzer for the row. A result of -1
                                ' means no row matches, and the test below then skips the item.
                                ' Otherwise, the zero-based row is shifted to count from 1.
                                lPostCol = A.SetYtoRow(cStartY, True)
                                If lPostCol = -1 Then Exit Select
                                lPostCol = lPostCol + 1
                            End If
                    End Select
                    If lPostCol > -1 Then

                        ' The first placed item of the call starts a new report. The base point
                        ' and report counters each go up once, and the caller's accumulators are
                        ' cleared. -999 marks each column's minimum X, minimum Y and last line Y
                        ' as unset.
                        If bStart = True Then
                            lBasePointCnt = lBasePointCnt + 1
                            lReportNo = lReportNo + 1


                            Array.Clear(vTableValue, 0, vTableValue.Length)

                            Array.Clear(sTableConText, 0, sTableConText.Length)
                            Array.Clear(sTableConTextLine, 0, sTableConTextLine.Length)
                            For lLoop2 = 0 To sTableConText.Length - 1
                                sTableConText(lLoop2) = ""
                            Next
                            For lLoop2 = 0 To sTableConTextLine.Length - 1
                                sTableConTextLine(lLoop2) = ""
                            Next
                            For eCol = menmCol.ecolNone To 39
                                cXMin(eCol) = -999
                                cYMin(eCol) = -999
                                cTableConTextLineY(eCol) = -999

                            Next
                            bStart = False

                        End If

                        ' A new line number closes the previous line, and the accumulators are
                        ' cleared. The pending gdtHead row is added only if the previous line was
                        ' a body line (lBRC > 0). A head line's row is never added here, because
                        ' head values go to sHeadValue.
                        If lPostCol <> lBRC Then
                            '行が変わるとき

                            Array.Clear(vTableValue, 0, vTableValue.Length)
                            Array.Clear(sTableConText, 0, sTableConText.Length)
                            Array.Clear(sTableConTextLine, 0, sTableConTextLine.Length)
                            For lLoop2 = 0 To sTableConText.Length - 1
                                sTableConText(lLoop2) = ""
                            Next

                            For lLoop2 = 0 To sTableConTextLine.Length - 1
                                sTableConTextLine(lLoop2) = ""
                            Next
                            For eCol = menmCol.ecolNone To 39
                                cXMin(eCol) = -999
                                cYMin(eCol) = -999
                                cTableConTextLineY(eCol) = -999
                            Next
                            If bNeedUpdate Then

                                If lBRC > 0 Then


                                    gdtHead.Rows.Add(dr)
                                End If
                                bNeedUpdate = False
                            End If

                            '開始
                            If gbStaffMode = True Then
                                ' In staff mode, the area strings gathered for the finished line
                                ' are drawn as TEST_INAREA rows and then cleared. Each string
                                ' holds x1,y1,x2,y2. The continuation offset of the section that
                                ' produced the last string is taken back off Y, so the box lands
                                ' in page coordinates. A box is kept only when its first corner
                                ' passes GetInArea for that section's rectangle.
                                eCol = menmCol.ecolLevel0

                                Do While eCol <= 39
                                    If ThatsNull(sInArea(eCol)).Length > 0 Then
                                        Dim sD() As String
                                        Dim cBaseDiff As Decimal = 0

                                        sD = Split(sInArea(eCol), ",")
                                        If eSecInArea = menmSection.esecHeadCol Then
                                            cBaseDiff = cPageConDiffH
                                        ElseIf eSecInArea = menmSection.esecBodyCol Then
                                            cBaseDiff = cPageConDiffB
                                        End If
                                        bIsInRegion = False
                                        If eSecInArea = menmSection.esecHeadCol Then
                                            bIsInRegion = GetInArea( _
                                                    ThatsNullNum(sD(0)) _
                                                , ThatsNullNum(sD(1)) - cBaseDiff _
                                                , cBaseX(0), cBaseY(0), cBaseX(1), cBaseY(1) _
                                                )
                                        ElseIf eSecInArea = menmSection.esecBodyCol Then
                                            bIsInRegion = GetInArea( _
                                                ThatsNullNum(sD(0)) _
                                                , ThatsNullNum(sD(1)) - cBaseDiff _
                                                , cBaseX(2), cBaseY(2), cBaseX(3), cBaseY(3) _
                                                )
                                        End If

                                        If bIsInRegion = True Then
                                            dr = gdtTj.NewRow
                                            dr.Item("PageNo") = lPageNo
                                            dr.Item("ReportId") = eReport
                                            dr.Item("ObjOrder") = -1
                                            dr.Item("Operator") = "TEST_INAREA"
                                            dr.Item("Text") = "B"
                                            dr.Item("X1") = sD(0)
                                            dr.Item("Y1") = CDbl(sD(1)) - cBaseDiff
                                            dr.Item("X2") = sD(2)
                                            dr.Item("Y2") = CDbl(sD(3)) - cBaseDiff
                                            dr.Item("Tfs") = 0
                                            gdtTj.Rows.Add(dr)
                                        End If
                                    End If
                                    eCol = eCol + 1
                                Loop
                                ' Array.Clear leaves Nothing in each slot, so the loop then stores
                                ' empty strings.
                                Array.Clear(sInArea, 0, sInArea.Length)
                                For lLoop2 = 0 To sInArea.Length - 1
                                    sInArea(lLoop2) = ""
                                Next
                            End If


                            ' Starts the row for the new line, with zeros and empty text in the
                            ' fixed columns. bNeedUpdate marks the row as waiting to be added when
                            ' the line ends or the page is done.
                            dr = gdtHead.NewRow
                            dr.Item("ReportId") = eReport
                            dr.Item("ReportNo") = lReportNo
                            dr.Item("LineNo") = lPostCol

                            dr.Item("PageNo") = lPageNo
                            dr.Item("Musi") = 0
                            dr.Item("Level3") = ""
                            dr.Item("hName") = ""
                            dr.Item("Musi") = 0
                            dr.Item("BodyDelimiter") = 0
                            dr.Item("Quantity1") = 0
                            dr.Item("Quantity2") = 0
                            dr.Item("Price1") = 0
                            dr.Item("Price2") = 0
                            dr.Item("Total1") = 0
                            dr.Item("Total2") = 0
                            dr.Item("UserCode") = 0
                            dr.Item("UserCodeType") = 0
                            bNeedUpdate = True
                        End If

                        ' Each column from ecolMusi to 39 is offered the item. CalcStack receives
                        ' the column's text and value gathered so far on this line, its minimum X
                        ' and Y, the item's relative and absolute position, its font size and the
                        ' row data. A result of Nothing leaves the column unchanged.
                        eCol = menmCol.ecolMusi
                        Do While eCol <= 39
                            '列の条件を満たしていれば、削除、置換、移動する、抜き取る、保存する。
                            'ここで移動、置換、削除できる
                            'ここで保存できる
                            vInAreaBuf = CalcStack(Me.mtJokenValue, eReport, _
                                                        eSec, _
                                                        eCol, sTableConText(eCol), vTableValue(eCol), cXMin(eCol), cYMin(eCol), _
                                                        cSoutaiX, cSoutaiY, _
                                                        sText, _
                                                        cStartX, cStartY, cFont, _
                                                        sTmp, _
                                                        cRowHeight, cBaseY(2), sTableConTextLine(eCol), cTableConTextLineY(eCol), _
                                                        lPageNo, _
                                                        A _
                                                        )
                            ' A non-empty sTmp after the call is kept as the column's area string,
                            ' and its first two characters are a tag. The tag "S," means the
                            ' coordinates are relative to the section base. They are turned into
                            ' page coordinates using base point 0 for the head, or base point 2
                            ' plus the line's top offset for the body.
                            If ThatsNull(sTmp).Length > 0 Then
                                sInArea(eCol) = sTmp
                                eSecInArea = eSec
                                If Left(ThatsNull(sInArea(eCol)), 2) = "S," Then
                                    sInArea(eCol) = CutLeftStr(sInArea(eCol), 2)
                                    Select Case eSec
                                        Case menmSection.esecHeadCol
                                            sInArea(eCol) = GetSoutaiXYToZettaiXY(sInArea(eCol), cBaseX(0), cBaseY(0), 0)
                                        Case menmSection.esecBodyCol

                                            If cRowHeight > mclngRowHeightAsRule Then
                                                sInArea(eCol) = GetSoutaiXYToZettaiXY( _
                                                                                    sInArea(eCol), _
                                                                                    cBaseX(2), cBaseY(2), _
                                                                                    ((lPostCol - 1) * cRowHeight) _
                                                                                    )
                                            Else
                                                sInArea(eCol) = GetSoutaiXYToZettaiXY(sInArea(eCol), cBaseX(2), cBaseY(2), _
                                                    GetRowPosYSFromHorizontalLine(cStartY, cBaseY(2), True))
                                            End If
                                    End Select
                                Else

                                    sInArea(eCol) = CutLeftStr(sInArea(eCol), 2)
                                End If
                            End If


                            ' A result adds the item's text to the column. Items on the same Y run
                            ' together in the line-wise text, while a new Y starts a new line
                            ' there with CrLf; -999 means the column has no text yet. The item's Y
                            ' is then remembered for the next comparison.
                            If Not IsNothing(vInAreaBuf) Then
                                If cStartY = cTableConTextLineY(eCol) Or cTableConTextLineY(eCol) = -999 Then
                                    sTableConText(eCol) = sTableConText(eCol) & sText
                                    sTableConTextLine(eCol) = sTableConTextLine(eCol) & sText
                                Else
                                    sTableConText(eCol) = sTableConText(eCol) & sText
                                    sTableConTextLine(eCol) = sTableConTextLine(eCol) & vbCrLf & sText
                                End If
                                cTableConTextLineY(eCol) = cStartY

                                vTableValue(eCol) = vInAreaBuf


                                ' Finds the gdtHead column whose caption matches the column's
                                ' name, ignoring case. A column without a match keeps its value
                                ' only in the accumulators.
                                sTmp = ColIdToColName(eCol).ToUpperInvariant
                                For lLoop1 = 0 To gdtHead.Columns.Count - 1
                                    If gdtHead.Columns.Item(lLoop1).Caption.ToUpperInvariant = sTmp Then
                                        ' Collapses repeated spaces and trims each line. Mid(…, 3)
                                        ' then drops the CrLf added before the first line, so "a
                                        ' \r\n b" becomes "a\r\nb".
                                        sTmp = DeleteDoubleSpace(ThatsNull(vInAreaBuf))
                                        sTmp = Trim(sTmp)
                                        If InStr(sTmp, vbCrLf) > 0 Then
                                            sTableBuf = Split(sTmp, vbCrLf)
                                            sTmp = ""
                                            For l = 0 To UBound(sTableBuf)
                                                sTmp = sTmp & vbCrLf & Trim(sTableBuf(l))
                                            Next
                                            sTmp = Mid(sTmp, 3)
                                        End If
                                        Select Case gdtHead.Columns.Item(lLoop1).Caption.ToUpperInvariant
                                            ' For HSTAND, text holding a CrLf is joined into one
                                            ' line when GetLineCnt is not 1. It is also joined
                                            ' when GetLineCnt is 1 and the part before the first
                                            ' CrLf exceeds 127 bytes by GetLenB. Text still over
                                            ' 127 bytes is joined again, cut with CarefulLeftB,
                                            ' and broken after the cut: 200 bytes become the first
                                            ' 127 bytes, a CrLf, and then the rest.
                                            Case "HSTAND"
                                                '摘要
                                                sTmp = TrimSpCrLf(sTmp)

                                                l = InStr(sTmp, vbCrLf)
                                                If l > 0 Then
                                                    If GetLineCnt(sTmp) = 1 Then

                                                        If GetLenB(Left(sTmp, l - 1)) > 127 Then

                                                            sTmp = DeleteCrLf(sTmp)
                                                        End If
                                                    Else

                                                        sTmp = DeleteCrLf(sTmp)
                                                    End If

                                                End If

                                                If GetLenB(sTmp) > 127 Then


                                                    sTmp = DeleteCrLf(sTmp)

                                                    sSQL = CarefulLeftB(sTmp, 127)

                                                    ' Mid uses the character length of the kept part, so
                                                    ' the remainder starts just after the characters
                                                    ' kept, whatever their byte size.
                                                    sTmp = sSQL & vbCrLf & Mid(sTmp, Len(sSQL) + 1)


                                                End If
                                        End Select
                                        ' String columns are cut to MaxLength by GetLenB bytes.
                                        ' Body text goes into the line's row, and head text goes
                                        ' into sHeadValue to be written at the end.
                                        If gdtHead.Columns(lLoop1).DataType Is System.Type.GetType("System.String") Then
                                            If ThatsNullNum(gdtHead.Columns(lLoop1).MaxLength) > 0 Then
                                                If GetLenB(sTmp) > gdtHead.Columns(lLoop1).MaxLength Then
                                                    sTmp = CarefulLeftB(sTmp, gdtHead.Columns(lLoop1).MaxLength)
                                                End If
                                            End If
                                            If gdtHead.Columns(lLoop1).AllowDBNull Then
                                                If eSec <> menmSection.esecHeadCol Then
                                                    dr.Item(lLoop1) = sTmp
                                                Else
                                                    sHeadValue(eCol) = sTmp
                                                End If
                                            Else
                                                ' For a column that rejects DBNull, an empty value
                                                ' is skipped through label 70. The exceptions are
                                                ' ecolName and ecolUnit, which get a full-width
                                                ' space so the row still holds text there.
                                                If Len(sTmp) > 0 Then
                                                    If eSec <> menmSection.esecHeadCol Then
                                                        dr.Item(lLoop1) = sTmp
                                                    Else
                                                        sHeadValue(eCol) = sTmp
                                                    End If

                                                Else

                                                    Select Case eCol
                                                        Case menmCol.ecolName, menmCol.ecolUnit

                                                        Case Else
                                                            GoTo 70

                                                    End Select
                                                    'NotNull対策
                                                    If eSec <> menmSection.esecHeadCol Then
                                                        dr.Item(lLoop1) = "　"
                                                    Else

                                                        sHeadValue(eCol) = "　"
                                                    End If
                                                End If
70:
                                            End If
                                        ElseIf IsNumeric(sTmp) Then

                                            ' Columns of other types take the value only when
                                            ' IsNumeric accepts it; any other value leaves the
                                            ' column as it was.
                                            If eSec <> menmSection.esecHeadCol Then
                                                dr.Item(lLoop1) = sTmp
                                            Else

                                                sHeadValue(eCol) = sTmp
                                            End If
                                        End If

                                        ' Storing any head value sets bHeadFound, which triggers
                                        ' the head rows after the loop.
                                        If eSec = menmSection.esecHeadCol Then
                                            bHeadFound = True

                                        End If
                                        ' Only the first column whose caption matches is filled.
                                        Exit For
                                    End If
                                Next
                            End If


                            eCol = eCol + 1

                        Loop

                        ' Remembers this item's line so that the next item can detect a line
                        ' change.
                        lBRC = lPostCol    '事前検査
                    End If
                End If
            End If
        Next

        ' The last body line is still pending after the loop. It is added here under the same lBRC
        ' > 0 rule.
        If bNeedUpdate Then
            If lBRC > 0 Then
                gdtHead.Rows.Add(dr)
            End If
            bNeedUpdate = False
        End If
        '実行していたか

        If bHeadFound = True Or (cPageConDiffH <> 0) Then
            '前行判定がfalseであれば
            '前行埋めも、判定もしない
            If cPageConDiffH = 0 Then
                ' A page with no continuation offset writes one head row, for the current report
                ' only.
                lLoop1 = 0
            Else
                ' A continued page writes two head rows. The earlier line-0 row of report
                ' lReportNo - 1 is deleted and rewritten with the merged head values, and the
                ' current report gets the same values. For example, lReportNo 5 yields rows for
                ' reports 4 and 5. Scanning from the end keeps the indexes still to be checked
                ' valid when a row leaves the collection.
                lLoop1 = 1

                For i = gdtHead.Rows.Count - 1 To 0 Step -1
                    If gdtHead.Rows(i).Item("ReportId") = eReport AndAlso gdtHead.Rows(i).Item("LineNo") = 0 AndAlso _
                            gdtHead.Rows(i).Item("ReportNo") = lReportNo - 1 Then
                        gdtHead.Rows(i).Delete()
                    End If

                Next i
            End If
            ' lLoop1 counts down, so the older report's row is added before the current one.
            Do While lLoop1 >= 0

                dr = gdtHead.NewRow
                dr.Item("ReportId") = eReport
                dr.Item("ReportNo") = lReportNo - lLoop1
                dr.Item("LineNo") = 0

                dr.Item("PageNo") = lPageNo

                dr.Item("Musi") = 0
                dr.Item("hName") = ""
                dr.Item("BodyDelimiter") = 0
                dr.Item("Quantity1") = 0
                dr.Item("Quantity2") = 0
                dr.Item("Price1") = 0
                dr.Item("Price2") = 0
                dr.Item("Total1") = 0
                dr.Item("Total2") = 0
                dr.Item("UserCode") = 0
                dr.Item("UserCodeType") = 0
                eCol = menmCol.ecolMusi
                Do While eCol <= 39
                    ' Only head entries that were set are copied. They use the same caption match
                    ' and the same HSTAND rules as the body path.
                    If sHeadValue(eCol) <> vbNullChar Then

                        sTmp = ColIdToColName(eCol).ToUpperInvariant
                        For l = 0 To gdtHead.Columns.Count - 1
                            If gdtHead.Columns.Item(l).Caption.ToUpperInvariant = sTmp Then
                                Select Case gdtHead.Columns.Item(l).Caption.ToUpperInvariant
                                    Case "HSTAND"
                                        '摘要
                                        sTmp = TrimSpCrLf(sHeadValue(eCol))
                                        If InStr(sTmp, vbCrLf) > 0 Then
                                            If GetLineCnt(sTmp) = 1 Then
                                                If GetLenB(Left(sTmp, InStr(sTmp, vbCrLf) - 1)) > 127 Then

                                                    sTmp = DeleteCrLf(sTmp)
                                                End If
                                            Else

                                                sTmp = DeleteCrLf(sTmp)

                                            End If
                                        End If
                                        If GetLenB(sTmp) > 127 Then


                                            sTmp = DeleteCrLf(sTmp)

                                            sSQL = CarefulLeftB(sTmp, 127)

                                            sTmp = sSQL & vbCrLf & Mid(sTmp, Len(sSQL) + 1)

                                        End If
                                        ' Unlike the body path, head values are cut to MaxLength
                                        ' without checking the column's type or its null rule.
                                        If gdtHead.Columns.Item(l).MaxLength > 0 Then
                                            If GetLenB(sTmp) > gdtHead.Columns(l).MaxLength Then

                                                dr.Item(l) = CarefulLeftB(sTmp, gdtHead.Columns(l).MaxLength)
                                            Else

                                                dr.Item(l) = sTmp
                                            End If
                                        Else

                                            dr.Item(l) = sTmp

                                        End If

                                    Case Else
                                        If gdtHead.Columns.Item(l).MaxLength > 0 Then
                                            If GetLenB(sHeadValue(eCol)) > gdtHead.Columns(l).MaxLength Then
                                                dr.Item(l) = CarefulLeftB(sHeadValue(eCol), gdtHead.Columns(l).MaxLength)
                                            Else

                                                dr.Item(l) = sHeadValue(eCol)

                                            End If
                                        Else

                                            dr.Item(l) = sHeadValue(eCol)

                                        End If

                                End Select

                                Exit For
                            End If
                        Next
                    End If

                    eCol = eCol + 1

                Loop

                gdtHead.Rows.Add(dr)
                lLoop1 = lLoop1 - 1
            Loop
        End If
        '実行していたか

        If gbStaffMode = True Then
            ' Staff mode flushes the area strings of the last line the same way as at a line
            ' change, except that Tfs holds the section of the last area string instead of 0.
            eCol = menmCol.ecolLevel0

            Do While eCol <= 39
                If ThatsNull(sInArea(eCol)).Length > 0 Then
                    Dim sD() As String
                    Dim cBaseDiff As Decimal = 0

                    sD = Split(sInArea(eCol), ",")
                    If eSecInArea = menmSection.esecHeadCol Then
                        cBaseDiff = cPageConDiffH
                    ElseIf eSecInArea = menmSection.esecBodyCol Then
                        cBaseDiff = cPageConDiffB
                    End If
                    bIsInRegion = False

                    If eSecInArea = menmSection.esecHeadCol Then
                        bIsInRegion = GetInArea( _
                                ThatsNullNum(sD(0)) _
                                , ThatsNullNum(sD(1)) - cBaseDiff _
                                , cBaseX(0), cBaseY(0), cBaseX(1), cBaseY(1) _
                                )
                    ElseIf eSecInArea = menmSection.esecBodyCol Then
                        bIsInRegion = GetInArea( _
                                ThatsNullNum(sD(0)) _
                                , ThatsNullNum(sD(1)) - cBaseDiff _
                                , cBaseX(2), cBaseY(2), cBaseX(3), cBaseY(3) _
                                )
                    End If

                    If bIsInRegion = True Then
                        dr = gdtTj.NewRow
                        dr.Item("PageNo") = lPageNo
                        dr.Item("ReportId") = eReport
                        dr.Item("ObjOrder") = -1
                        dr.Item("Operator") = "TEST_INAREA"
                        dr.Item("Text") = "B"
                        dr.Item("X1") = sD(0)
                        dr.Item("Y1") = CDbl(sD(1)) - cBaseDiff
                        dr.Item("X2") = sD(2)
                        dr.Item("Y2") = CDbl(sD(3)) - cBaseDiff
                        dr.Item("Tfs") = eSecInArea
                        gdtTj.Rows.Add(dr)
                    End If
                End If
                eCol = eCol + 1
            Loop
            Array.Clear(sInArea, 0, sInArea.Length)
            For i = 0 To sInArea.Length - 1
                sInArea(i) = ""
            Next
        End If
        ' The analyzer reference is released only when it was used for analysis.
        If gbInitValueAnalyzeAsGrid Then
            A = Nothing
        End If

    End Sub

End Class

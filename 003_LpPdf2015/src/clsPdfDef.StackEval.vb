' Evaluates a postfix (reverse Polish) expression held in a two-row token array: row 0 gives each
' token's kind and row 1 its text. Literal, constant and context tokens push values onto a local
' stack, and PROC tokens pop their operands and leave one result in the lowest operand slot.
' Context arrives through the parameters, and the minimum coordinates and the area string are
' written back to the caller when an INAREA test runs. Class-level lookup tables, horizontal-line
' arrays and the matrix helper supply further values, and the function returns whatever sits at
' the bottom of the stack after the last token.
Partial Friend Class clsPdfDef

    Private Function CalcStackSub(ByRef vStackValue As Object, ByRef sConText As String, ByRef vConValue As Object, _
                                   ByRef cXMin As Decimal, ByRef cYMin As Decimal, ByRef cX1S As Decimal, ByRef cY1S As Decimal, _
                                   ByRef sText As String, ByRef cX1 As Decimal, ByRef cY1 As Decimal, ByRef cTfs As Decimal, _
                                   ByRef sInArea As String, ByVal cRowHeight As Decimal, ByVal cBaseY1 As Decimal, _
                                   ByRef sConTextLine As String, ByRef cConTextLineY As Decimal, _
                                   ByRef lCurrentPage As Integer, ByRef clsMatrix As clsAnalyzeAsGrid) As Object

        ' A failing step, such as an operator that finds too few operands and indexes below zero,
        ' does not stop evaluation. The loop carries on, and the pending error is reported once at
        ' the end.
        On Error Resume Next

        ' Number of occupied stack slots. The top value always sits at index lStackCount - 1, so
        ' binary operators read lStackCount - 2 and lStackCount - 1.
        Dim lStackCount As Integer
        Dim s1 As String, s2 As String
        Dim i1 As Integer, i As Integer, j As Integer, k As Integer
        ' Set by the last XS/YS (True) or XZ/YZ (False) value token, and later read by INAREA to
        ' prefix the area string with "S," or "Z,". It starts False, so an expression without such
        ' a token yields "Z,".
        Dim b1 As Boolean
        Dim sCellAry() As String
        Dim vPro1 As Object
        Dim vStack()
        Dim lNum As Integer

        s1 = "" : s2 = ""
        ' Cleared on every call, so the caller sees an area string only when this expression ran
        ' an INAREA step.
        sInArea = ""
        lStackCount = 0
        ' The stack is sized to the token count, because a postfix expression can never hold more
        ' values than it has tokens.
        ReDim vStack(UBound(vStackValue, 2))

        ' Tokens are read left to right, and the loop visits columns 0 through UBound - 1 of the
        ' token array.
        For i1 = 0 To UBound(vStackValue, 2) - 1
            '---- 値の種別による分岐 ----
            Select Case vStackValue(0, i1)
                Case "NUM"
                    ' A comma-separated NUM token pushes one value per list item. For example,
                    ' "1,2,3" pushes three numbers and advances lStackCount by three.
                    If InStr(vStackValue(1, i1), ",") Then
                        sCellAry = Split(vStackValue(1, i1), ",")
                        ReDim Preserve vStack(UBound(vStack, 1) + 1)
                        For i = 0 To UBound(sCellAry)
                            If IsNumeric(sCellAry(i)) Then
                                vStack(lStackCount) = ThatsNullNum(sCellAry(i))
                            Else
                                vPro1 = CalcStackSub(sCellAry(i), sConText, vConValue, _
                                       cXMin, cYMin, cX1S, cY1S, _
                                       sText, cX1, cY1, cTfs, _
                                       "", cRowHeight, cBaseY1, sConTextLine, cConTextLineY, _
                                       lCurrentPage, clsMatrix)
                                vStack(lStackCount) = ThatsNullNum(sCellAry(i))
                            End If
                            lStackCount = lStackCount + 1
                        Next
                        sCellAry = Nothing
                    Else
                        ' A single number is normalised through ThatsNullNum before it is pushed.
                        vStack(lStackCount) = ThatsNullNum(vStackValue(1, i1))
                        lStackCount = lStackCount + 1
                    End If
                Case "STR"
                    vStack(lStackCount) = CStr(vStackValue(1, i1))
                    ' Drops the first and last characters of the literal text, so a token written
                    ' with surrounding delimiters pushes only its inner text.
                    vStack(lStackCount) = Mid(vStack(lStackCount), 2, Len(vStack(lStackCount)) - 2)
                    lStackCount = lStackCount + 1

                Case "CONST"    'CONST:xxx
                    ' SplitStackValue separates the constant's text into a category in s1 and a
                    ' name in s2, and the inner Select Case branches on both.
                    SplitStackValue(vStackValue(1, i1), s1, s2)
                    Select Case s1
                        Case "REP"
                            ' REP looks the name up in the first collection of mcoToId.
                            vStack(lStackCount) = mcoToId(0).Item(s2)
                        Case "MUSI"
                            Select Case s2
                                ' The MUSI values form bit flags: ON variants use bits 1 and 2 and
                                ' OFF variants use bits 4 and 8. ONTHISUNDER is 1 + 2 = 3 and
                                ' OFFTHISUNDER is 4 + 8 = 12.
                                Case "NONE" : vStack(lStackCount) = 0
                                Case "ONTHIS" : vStack(lStackCount) = 1
                                Case "ONUNDER" : vStack(lStackCount) = 2
                                Case "ONTHISUNDER" : vStack(lStackCount) = 3
                                Case "OFFTHIS" : vStack(lStackCount) = 4
                                Case "OFFUNDER" : vStack(lStackCount) = 8
                                Case "OFFTHISUNDER" : vStack(lStackCount) = 12
                                Case "ONTHISFIRST" : vStack(lStackCount) = mlMUSI_ON_THIS_FIRST
                                ' An unknown name still reaches the increment below, so a slot is
                                ' pushed with whatever the slot already held.
                                Case Else : ShowError()
                            End Select
                        Case "SPECIAL"
                            vStack(lStackCount) = s2
                        Case "C"
                            Select Case s2
                                Case "CRLF" : vStack(lStackCount) = vbCrLf
                                Case "KANMA" : vStack(lStackCount) = ","
                                Case "TAB" : vStack(lStackCount) = vbTab
                                Case "SPACE" : vStack(lStackCount) = " "
                                ' EMPTY pushes Nothing, which VB treats as an empty string in
                                ' concatenation and as zero in arithmetic.
                                Case "EMPTY" : vStack(lStackCount) = Nothing
                                Case Else : ShowError()
                            End Select

                        Case "BODYDELIMITER"
                            Select Case s2
                                Case "HEADTOP" : vStack(lStackCount) = 1
                                Case "HEADEND" : vStack(lStackCount) = 2
                                Case "NONE" : vStack(lStackCount) = 0

                                Case Else : ShowError()
                            End Select
                        Case Else : ShowError()
                    End Select
                    lStackCount = lStackCount + 1

                Case "BOOL"     'BOOL(1,0)
                    ' The token text is converted with CBool, so "1" becomes True and "0" becomes
                    ' False.
                    vStack(lStackCount) = CBool(vStackValue(1, i1))
                    lStackCount = lStackCount + 1

                Case "VALUE"
                    Select Case vStackValue(1, i1)
                        ' Concatenates the accumulated context text with the current text, without
                        ' any separator.
                        Case "TEXTCON" : vStack(lStackCount) = sConText & sText
                        Case "TEXTCONLINE"
                            ' A context line Y of -999 means no line has been recorded yet. When
                            ' it is -999, or the current Y matches it, the text continues the same
                            ' line; otherwise a CRLF is placed between them. For example, line
                            ' "AB" at Y 100 with text "C" at Y 100 gives "ABC", and at Y 112 gives
                            ' "AB" & vbCrLf & "C".
                            If cY1 = cConTextLineY Or cConTextLineY = -999 Then
                                vStack(lStackCount) = sConTextLine & sText
                            Else
                                vStack(lStackCount) = sConTextLine & vbCrLf & sText
                            End If
                        Case "VALUECON" : vStack(lStackCount) = vConValue
                        Case "XZ" : vStack(lStackCount) = cX1 : b1 = False
                        Case "XS" : vStack(lStackCount) = cX1S : b1 = True
                        Case "YZ" : vStack(lStackCount) = cY1 : b1 = False
                        Case "YS" : vStack(lStackCount) = cY1S : b1 = True
                        Case "XMIN" : vStack(lStackCount) = cXMin
                        Case "YMIN" : vStack(lStackCount) = cYMin
                        Case "TEXT" : vStack(lStackCount) = sText
                        Case "TFS" : vStack(lStackCount) = cTfs
                        Case "ROWHEIGHT"
                            ' A row height of -1 or less means the caller gave none, so it is
                            ' derived from the horizontal lines using the current Y and the base
                            ' Y.
                            If cRowHeight > -1 Then
                                vStack(lStackCount) = cRowHeight
                            Else
                                vStack(lStackCount) = GetRowHeightFromHorizontalLine(cY1, cBaseY1)
                            End If
                        ' String range test, so any text that sorts between "LINE0X" and "LINE9Y"
                        ' lands here. With ordinal comparison this includes "LINE999Y", because
                        ' "9" sorts before "Y".
                        Case "LINE0X" To "LINE9Y"
                            If vStackValue(1, i1) = "LINE1X" Then
                                ' LINE1X is the only X form answered, and it gives the stored X
                                ' value rather than an array element.
                                vStack(lStackCount) = mcRowFromHorizontalLineX
                            Else
                                ' The line number is taken from the token text after CutLeftStr
                                ' with 4, and the stored array is read at lNum - 1. The value 999
                                ' selects the last element instead, whatever the array's length.
                                lNum = CInt(Val(CutLeftStr(vStackValue(1, i1), 4)))
                                If lNum <> 999 Then
                                    vStack(lStackCount) = mcRowFromHorizontalLineY(lNum - 1)
                                Else
                                    vStack(lStackCount) = mcRowFromHorizontalLineY(UBound(mcRowFromHorizontalLineY, 1))
                                End If
                            End If
                        ' PAGENUMBER pushes the current page passed in by the caller.
                        Case "PAGENUMBER" : vStack(lStackCount) = lCurrentPage

                        Case Else
                            ' Any other value token is split into a kind and an argument:
                            ' MATRIXCOL passes a numeric column to the matrix helper, and
                            ' MATRIXCOLRANGE passes the raw argument text.
                            SplitStackValue(vStackValue(1, i1), s1, s2)
                            Select Case s1
                                Case "MATRIXCOL" : vStack(lStackCount) = clsMatrix.GetColData(ThatsNullNum(s2))
                                Case "MATRIXCOLRANGE"
                                    vStack(lStackCount) = clsMatrix.GetColDataRange(s2)
                                Case Else
                                    ShowError()
                            End Select
                    End Select
                    lStackCount = lStackCount + 1

                Case "PROC"

                    Select Case vStackValue(1, i1)
                        Case "AND"
                            ' Each binary operator combines the two top slots into the lower one
                            ' and shrinks the stack by one. For example, with stack [3, 5] and
                            ' lStackCount = 2, the result lands in slot 0 and lStackCount becomes
                            ' 1.
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) And vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "OR"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) Or vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "NOT"
                            ' Unary operators such as NOT replace the top value in place, so the
                            ' stack depth does not change.
                            vStack(lStackCount - 1) = Not vStack(lStackCount - 1)
                        Case "="
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "<>"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) <> vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "<"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) < vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "<="
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) <= vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case ">"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) > vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case ">="
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) >= vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        ' Takes three operands in order: value, lower bound, upper bound. The
                        ' result is True only when lower <= value <= upper, with both ends
                        ' inclusive, so [5, 1, 5] gives True. The three slots are reduced to one.
                        Case "BETWEEN"
                            vPro1 = False
                            If vStack(lStackCount - 1 - 2) >= vStack(lStackCount - 1 - 1) Then
                                If vStack(lStackCount - 1 - 2) <= vStack(lStackCount - 1) Then
                                    vPro1 = True
                                End If
                            End If
                            vStack(lStackCount - 1 - 2) = vPro1
                            lStackCount = lStackCount - 2
                        Case "LIKE"
                            ' Uses the VB Like operator, so the top slot is a wildcard pattern
                            ' tested against the slot below it.
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) Like vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "+"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) + vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "-"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) - vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "*"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) * vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "/"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) / vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "MOD"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) Mod vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "&"
                            vStack(lStackCount - 1 - 1) = vStack(lStackCount - 1 - 1) & vStack(lStackCount - 1)
                            lStackCount = lStackCount - 1
                        Case "INSTR"
                            ' INSTR pushes a Boolean (found or not), while INSTRREVN below pushes
                            ' the 1-based position from the end search, or 0 when not found.
                            vStack(lStackCount - 1 - 1) = (InStr(vStack(lStackCount - 1 - 1), vStack(lStackCount - 1)) > 0)
                            lStackCount = lStackCount - 1
                        Case "INSTRREVN"
                            vStack(lStackCount - 1 - 1) = InStrRev(vStack(lStackCount - 1 - 1), vStack(lStackCount - 1))
                            lStackCount = lStackCount - 1
                        Case "RIGHT"
                            ' RIGHT and LEFT take a count from the top slot. A zero or negative
                            ' count gives an empty string instead of calling Right or Left.
                            If vStack(lStackCount - 1) > 0 Then
                                vStack(lStackCount - 1 - 1) = Right(vStack(lStackCount - 1 - 1), vStack(lStackCount - 1))
                            Else
                                vStack(lStackCount - 1 - 1) = ""
                            End If
                            lStackCount = lStackCount - 1
                        Case "LEFT"
                            If (vStack(lStackCount - 1) > 0) Then
                                vStack(lStackCount - 1 - 1) = Left(vStack(lStackCount - 1 - 1), vStack(lStackCount - 1))
                            Else
                                vStack(lStackCount - 1 - 1) = ""
                            End If
                            lStackCount = lStackCount - 1
                        Case "LEFTB"
                            If (vStack(lStackCount - 1) > 0) Then
                                ' LEFTB uses the same count rule, but cuts through CarefulLeftB.
                                vStack(lStackCount - 1 - 1) = CarefulLeftB(vStack(lStackCount - 1 - 1), vStack(lStackCount - 1))
                            Else
                                vStack(lStackCount - 1 - 1) = ""
                            End If
                            lStackCount = lStackCount - 1
                        Case "LEFTSPACECNT"
                            vStack(lStackCount - 1) = GetLeftSpaceCnt(vStack(lStackCount - 1))
                        Case "RIGHTSPACECNT"
                            vStack(lStackCount - 1) = GetRightSpaceCnt(vStack(lStackCount - 1))
                        Case "LINECNT"
                            vStack(lStackCount - 1) = GetLineCnt(vStack(lStackCount - 1))
                        Case "LASTTEXTLINE"
                            vStack(lStackCount - 1) = GetLastTextLine(vStack(lStackCount - 1))
                        Case "FIRSTTEXTLINE"
                            vStack(lStackCount - 1) = GetFirstTextLine(vStack(lStackCount - 1))

                        Case "NUMINTEXT"
                            vStack(lStackCount - 1) = GetNumInText(vStack(lStackCount - 1))
                        Case "TRIM"
                            vStack(lStackCount - 1) = Trim(vStack(lStackCount - 1))
                        Case "ATRIM"
                            vStack(lStackCount - 1) = ATrim(vStack(lStackCount - 1))
                        Case "LEN"
                            ' LEN replaces a string with its character count, so a number then
                            ' sits where the text was.
                            vStack(lStackCount - 1) = Len(vStack(lStackCount - 1))
                        Case "REPLACE"
                            ' REPLACE takes [text, search, replacement]. The text is rewritten
                            ' only when the search string occurs in it, but the stack drops two
                            ' slots either way.
                            If InStr(vStack(lStackCount - 2 - 1), vStack(lStackCount - 1 - 1)) > 0 Then
                                vStack(lStackCount - 2 - 1) = ReplaceText(vStack(lStackCount - 2 - 1), vStack(lStackCount - 1 - 1), vStack(lStackCount - 1))
                            End If
                            lStackCount = lStackCount - 2
                        Case "SPLIT"
                            ' SPLIT takes [text, delimiter, index] and keeps the indexed part. For
                            ' example, ["a-b-c", "-", 1] leaves "b".
                            sCellAry = Split(vStack(lStackCount - 1 - 2), vStack(lStackCount - 1 - 1))
                            vStack(lStackCount - 1 - 2) = sCellAry(ThatsNullNum(vStack(lStackCount - 1)))
                            lStackCount = lStackCount - 2
                        Case "SPLITCRLF"
                            ' Line breaks are normalised first: each LF becomes CR and then CR CR
                            ' pairs collapse. So "a" & vbCrLf & "b" becomes "a" & vbCr & "b"
                            ' before the split by CR. Text without any break is left untouched
                            ' whatever the index.
                            If InStr(vStack(lStackCount - 1 - 1), vbLf) > 0 Or _
                               InStr(vStack(lStackCount - 1 - 1), vbCr) > 0 Then
                                vStack(lStackCount - 1 - 1) = ReplaceText(vStack(lStackCount - 1 - 1), vbLf, vbCr)
                                vStack(lStackCount - 1 - 1) = ReplaceText(vStack(lStackCount - 1 - 1), vbCr & vbCr, vbCr)
                                sCellAry = Split(vStack(lStackCount - 1 - 1), vbCr)
                                vStack(lStackCount - 1 - 1) = sCellAry(ThatsNullNum(vStack(lStackCount - 1)))
                            End If
                            lStackCount = lStackCount - 1
                        ' Same as SPLITCRLF, except that text without line breaks counts as a
                        ' single line. Index 0 keeps it, and any higher index gives an empty
                        ' string.
                        Case "SPLITCRLF2"

                            If InStr(vStack(lStackCount - 1 - 1), vbLf) > 0 Or _
                               InStr(vStack(lStackCount - 1 - 1), vbCr) > 0 Then
                                vStack(lStackCount - 1 - 1) = ReplaceText(vStack(lStackCount - 1 - 1), vbLf, vbCr)
                                vStack(lStackCount - 1 - 1) = ReplaceText(vStack(lStackCount - 1 - 1), vbCr & vbCr, vbCr)
                                sCellAry = Split(vStack(lStackCount - 1 - 1), vbCr)
                                vStack(lStackCount - 1 - 1) = sCellAry(ThatsNullNum(vStack(lStackCount - 1)))
                            Else
                                If ThatsNullNum(vStack(lStackCount - 1)) > 0 Then
                                    vStack(lStackCount - 1 - 1) = ""
                                End If
                            End If
                            lStackCount = lStackCount - 1

                        Case "JOIN2"
                            '省略 : 区切り文字列をはさむ
                            vStack(lStackCount - 2 - 1) = vStack(lStackCount - 2 - 1) & vStack(lStackCount - 1) & vStack(lStackCount - 1 - 1)
                            lStackCount = lStackCount - 2
                        Case "JOIN4"
                            '省略 : 区切り文字列をはさむ
                            vStack(lStackCount - 4 - 1) = vStack(lStackCount - 4 - 1) & vStack(lStackCount - 1) & vStack(lStackCount - 3 - 1) _
                                                        & vStack(lStackCount - 1) & vStack(lStackCount - 2 - 1) _
                                                        & vStack(lStackCount - 1) & vStack(lStackCount - 1 - 1)
                            lStackCount = lStackCount - 4
                        ' MULTIFORMAT takes [text, split delimiter, join delimiter, format]. Each
                        ' part is passed through Format with the same format string and then
                        ' rejoined, so four slots become one.
                        Case "MULTIFORMAT"
                            sCellAry = Split(vStack(lStackCount - 3 - 1), vStack(lStackCount - 2 - 1))
                            For i = 0 To UBound(sCellAry)
                                sCellAry(i) = Format(sCellAry(i), vStack(lStackCount - 1))
                            Next
                            vStack(lStackCount - 3 - 1) = Join(sCellAry, vStack(lStackCount - 1 - 1))
                            lStackCount = lStackCount - 3
                        Case "DELETERANGE"
                            vStack(lStackCount - 2 - 1) = DeleteRange(vStack(lStackCount - 2 - 1), vStack(lStackCount - 1 - 1), vStack(lStackCount - 1))
                            lStackCount = lStackCount - 2
                        Case "DELETECRLF"
                            vStack(lStackCount - 1) = DeleteCrLf(vStack(lStackCount - 1))
                        Case "REGFIND"

                            '3つの文字列が必要なはずであるが 2つをパラメータ化してある
                            vStack(lStackCount - 2 - 1) = RegFind(vStack(lStackCount - 2 - 1), vStack(lStackCount - 1 - 1), vStack(lStackCount - 1))
                            ' REGFIND takes three operands. When the third is 0, the result is
                            ' converted to a Boolean, so this form can be used as a test.
                            If CInt(vStack(lStackCount - 1)) = 0 Then
                                vStack(lStackCount - 2 - 1) = CBool(vStack(lStackCount - 2 - 1))
                            End If
                            lStackCount = lStackCount - 2
                        Case "DELETELEFT"
                            ' DELETELEFT and DELETERIGHT remove a count of characters from one end
                            ' by keeping the other Len - count characters. For example, "ABCDE"
                            ' with 2 gives "CDE" here and "ABC" below. A count at or above the
                            ' length gives an empty string.
                            k = (Len(vStack(lStackCount - 1 - 1)) - vStack(lStackCount - 1))
                            If k > 0 Then
                                vStack(lStackCount - 1 - 1) = Right(vStack(lStackCount - 1 - 1), k)
                            Else
                                vStack(lStackCount - 1 - 1) = ""
                            End If
                            lStackCount = lStackCount - 1
                        Case "DELETERIGHT"
                            k = (Len(vStack(lStackCount - 1 - 1)) - vStack(lStackCount - 1))
                            If k > 0 Then
                                vStack(lStackCount - 1 - 1) = Left(vStack(lStackCount - 1 - 1), k)
                            Else
                                vStack(lStackCount - 1 - 1) = ""
                            End If
                            lStackCount = lStackCount - 1
                        Case "CCUR"
                            ' Non-numeric input becomes a Decimal zero instead of raising a
                            ' conversion error, so CCUR always leaves a Decimal.
                            If IsNumeric(vStack(lStackCount - 1)) Then
                                vStack(lStackCount - 1) = CDec(vStack(lStackCount - 1))
                            Else
                                vStack(lStackCount - 1) = 0D
                            End If
                        Case "CSTR"
                            vStack(lStackCount - 1) = CStr(vStack(lStackCount - 1))
                        Case "CBOOL"
                            vStack(lStackCount - 1) = CBool(vStack(lStackCount - 1))
                        Case "INT"
                            ' Int rounds toward negative infinity after conversion to Double, so
                            ' -2.5 becomes -3.
                            vStack(lStackCount - 1) = Int(CDbl(vStack(lStackCount - 1)))
                        Case "ISNUMERIC"
                            vStack(lStackCount - 1) = IsNumeric(vStack(lStackCount - 1))
                        Case "ABS"
                            vStack(lStackCount - 1) = System.Math.Abs(vStack(lStackCount - 1))

                        Case "INAREA"
                            '座標の対角をGetInArea()に渡して該当の座標内にあるかを確認させ、vPro1に格納
                            vPro1 = GetInArea(vStack(lStackCount - 6), vStack(lStackCount - 5), vStack(lStackCount - 4), vStack(lStackCount - 3), vStack(lStackCount - 2), vStack(lStackCount - 1))
                            ' Only a point inside the area lowers the caller's running minimum X
                            ' and Y, which are ByRef and so persist across calls that share them.
                            If vPro1 = True Then
                                cXMin = GetMinNum(cXMin, vStack(lStackCount - 6))
                                cYMin = GetMinNum(cYMin, vStack(lStackCount - 5))
                            End If
                            If b1 = True Then
                                sInArea = "S,"
                            Else
                                sInArea = "Z,"
                            End If
                            '座標を入れる
                            sInArea = sInArea & vStack(lStackCount - 4) & "," & vStack(lStackCount - 3) & "," & vStack(lStackCount - 2) & "," & vStack(lStackCount - 1)
                            '(座標の値を取り除いて) それがGetInArea()にてあっていればTrue（それが入っています） 合っていなければFalseです。
                            vStack(lStackCount - 6) = vPro1
                            ' The six operands are replaced by the single Boolean left in the
                            ' lowest slot.
                            lStackCount = lStackCount - 5

                        Case "STACKCOPY"
                            ' Duplicates the top value, so an expression can use it twice without
                            ' recomputing it.
                            vStack(lStackCount) = vStack(lStackCount - 1)
                            lStackCount = lStackCount + 1

                        Case "IIF1" To "IIF9"
                            'IIFx はx件 vStackを比較する関数 1番 (n+1)は trueならn番を返す。
                            j = Right(vStackValue(1, i1), 1)
                            For i = 0 To j - 1
                                ' Stops at the first true condition, so i holds its position, or j
                                ' when none is true.
                                If vStack(lStackCount - j * 2 - 1 + i) Then Exit For
                            Next i
                            If i <= j - 1 Then
                                ' The value paired with the chosen condition is moved into the
                                ' lowest slot. For example, IIF2 on [False, True, "x", "y", "d"]
                                ' leaves "y", and all false leaves "d".
                                vStack(lStackCount - j * 2 - 1) = vStack(lStackCount - j + i - 1)
                            Else
                                vStack(lStackCount - j * 2 - 1) = vStack(lStackCount - 1)
                            End If
                            ' The 2j + 1 operands are reduced to the single chosen value.
                            lStackCount = lStackCount - j * 2

                        Case "ISANALYZEPAGE"
                            ' Pushes whether the current page lies within the global analysis
                            ' range, with both ends inclusive.
                            vStack(lStackCount) = (lCurrentPage >= glAnalyzePageBegin And lCurrentPage <= glAnalyzePageEnd)
                            lStackCount = lStackCount + 1

                        Case Else
                            ShowError()
                    End Select

                Case Else
                    ShowError()
            End Select
        Next

        ' The bottom slot is the result. It is assigned before the depth check, so a malformed
        ' expression still returns something after the error is shown.
        CalcStackSub = vStack(0)
        ' A well-formed expression leaves exactly one value, so more than one signals leftover
        ' operands.
        If lStackCount > 1 Then ShowError()

        ' Any error swallowed by Resume Next during evaluation is reported here, once per call,
        ' and then cleared so that it does not reach the caller's error state.
        If Err.Number Then ShowError()

        If Err.Number <> 0 Then Err.Clear()

    End Function
End Class

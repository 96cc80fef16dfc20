' Looks up hardware entries for a single code or a code range and returns them as one gsSep-joined
' string with a price for each entry, and evaluates tab-separated postfix expressions.
' GetCriDetail validates the request and builds an SQL query over Cri. When GetKenId returns an id
' above -1, it adds a UNION over long codes in Cri_Base for that 県ID. It then takes each row's
' price from gdtUsedCri first, then from the rate chosen in Cri_Base_Ind, then from GetCriPrice.
' GetInsideChon cuts out quoted text, and ProcCalc runs a stack evaluator over postfix tokens.
' Both GetCriDetail and GetInsideChon write gsProcName on entry.
Imports C1.Win.C1FlexGrid
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class formSpe
    Inherits System.Windows.Forms.Form

#Region "金物一括検索結果取得"
    ''' <summary>
    ''' Returns records of six fields each (Index, Code, cName, cStand, cUnit, price), with every
    ''' field and every record joined by gsSep. It returns "" when sCode is empty, when
    ''' GetCriDetailErr reports an error, or when nothing matches and gdtUsedCri has no row for the
    ''' code.
    ''' </summary>
    Private Function GetCriDetail(ByVal sCode As String, ByRef bAutoKen As Boolean) As String
        Dim bRangeFlg As Boolean
        Dim sTmpStr As String
        Dim sCriResult As String
        Dim i As Int16

        Dim sCodes() As String
        Dim sPriceFieldName As String
        Dim sPriceFieldNameOutside As String
        Dim iKenId As Int16
        Dim sPrice As String

        Dim sSql As String
        Dim dtPriceRow As DataTable
        Dim dtTmpRow As DataTable

        Dim tmpCri() As DataRow
        Dim wkCode As String

        Dim sErr As String

        Dim Z As Int32
        Dim A As Int32
        Dim X As Int32

        Dim tPrice As Decimal
        Dim tTanka As Decimal
        Dim tNum As Decimal
        Dim tStand As Decimal

        sCriResult = ""
        sTmpStr = ""
        GetCriDetail = ""
        '*** 金物指定がない場合 ***
        If Len(sCode) = 0 Then Exit Function
        '*** 金物指定がない場合 ***
        '*** 指定が不正な場合 ***
        sErr = GetCriDetailErr(sCode)
        ' Any non-empty error text counts as true, so the message is shown and the function
        ' returns "" before any query runs.
        If Len(sErr) Then
            MsgBox(sErr, MsgBoxStyle.Critical, "エラーメッセージ")
            Exit Function
        End If
        '*** 指定が不正な場合 ***
        gsProcName = "formSpe.GetCriDetail(" & sCode & "," & bAutoKen & ")_0"
        iKenId = GetKenId()

        ' The first character that is neither a digit nor a space marks a range and stays in
        ' sTmpStr as the separator. For example, "0420-0450" stops at "-".
        For i = 1 To Len(sCode)
            sTmpStr = Mid(sCode, i, 1)
            If sTmpStr >= "0" And sTmpStr <= "9" Or sTmpStr = " " Then
            Else
                bRangeFlg = True
                Exit For
            End If
        Next i

        If bRangeFlg Then  '範囲の時 0420-0450
            sCodes = Split(sCode, sTmpStr)
            ' Forces exactly two bounds, so any pieces after a second separator are dropped.
            ReDim Preserve sCodes(1)
            sCodes(0) = Trim(sCodes(0))
            sCodes(1) = Trim(sCodes(1))
        Else
            ReDim sCodes(2)
            sCodes(0) = Trim(sCode)
            If bAutoKen Then
                ' Pads the code to build text bounds for the longer codes. For example, "0420"
                ' gives "04200000" and "04209999".
                sCodes(1) = Microsoft.VisualBasic.Left(sCodes(0) & "0000", 14)
                sCodes(2) = Microsoft.VisualBasic.Left(sCodes(0) & "9999", 14)
            End If
        End If

        For i = 0 To UBound(sCodes)
            ' Doubles single quotes so the codes can sit inside the quoted literals of the SQL
            ' text and of the DataTable.Select filter further down.
            sCodes(i) = Replace(sCodes(i), "'", "''")
        Next i

        sPriceFieldName = GS_SqlFindPrice(1)
        sPriceFieldNameOutside = GS_SqlFindPrice(2)

        ' Rows of Cri_Base_Ind are filtered later by 県ID and 種別ID to find the rate column stored
        ' in "Used" for long codes.
        dtTmpRow = gclsDbWork.DataTable("SELECT * FROM Cri_Base_Ind;")
        Using dtTmpRow
            sSql = ""
            '全角種別

            sSql = sSql & "SELECT [Index],[Code],[cName],[cStand],[cUnit],0 AS Used," & sPriceFieldName & ", 0 AS 種別ID "
            sSql = sSql & "FROM   Cri "

            If bRangeFlg Then  '範囲の時 0420-0450
                ' Bounds are compared as text, and the upper bound is exclusive. So "0420-0450"
                ' matches "0420" and "0449", but not "0450" or anything that starts with "0450".
                sSql = sSql & "WHERE (Cri.Code >= '" & sCodes(0) & "' AND Cri.Code < '" & sCodes(1) & "') AND "
                sSql = sSql & "      (LEN(Cri.Code)<14) AND (Cri.Code>='0003') AND "
                sSql = sSql & "      (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GN_HarborLevel() & "') AND "
                ' Leaves out 11-character codes whose cStand contains '⇒'.
                sSql = sSql & "      (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=11 AND INSTR(Cri.cStand,'⇒')>0)) "
            Else
                '*** 県指定なしならば全角のみから検索
                sSql = sSql & "WHERE [Code]='" & sCodes(0) & "' AND LEN(Cri.Code)<14 "
            End If

            '県指定ありならば県別単価用SQL追加

            If iKenId > -1 Then
                ' The second part only covers codes of 14 or more characters that are joined to
                ' Cri_Base for the current 県ID. Plain UNION also removes duplicate rows.
                sSql = sSql & "UNION "

                sSql = sSql & "SELECT Cri.Index, Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                sSql = sSql & "       0 AS Used, " & sPriceFieldNameOutside & ", 種別ID "
                sSql = sSql & "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                sSql = sSql & "WHERE "
                If bRangeFlg Then  '範囲の時 0420-0450
                    sSql = sSql & "(Cri.Code >= '" & sCodes(0) & "' AND Cri.Code < '" & sCodes(1) & "') AND "
                Else
                    If bAutoKen Then
                        ' With bAutoKen, the exact code and every code between the padded bounds
                        ' are included, for example "04200000" to "04209999".
                        sSql = sSql & "((Cri.Code='" & sCodes(0) & "') OR (Cri.Code >= '" & sCodes(1) & "' AND Cri.Code <= '" & sCodes(2) & "')) AND "
                    Else
                        sSql = sSql & "(Cri.Code='" & sCodes(0) & "') AND "
                    End If
                End If

                sSql = sSql & "(LEN(Cri.Code) >= 14) AND (Cri.Code>='0003') AND "
                sSql = sSql & "(Cri_Base.県ID = " & iKenId & ") AND "
                sSql = sSql & "(Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GN_HarborLevel() & "') "
            End If

            A = 0
            dtPriceRow = gclsDbCri.DataTable(sSql)
            Using dtPriceRow
                If Not dtPriceRow Is Nothing Then
                    If dtPriceRow.Rows.Count > 0 Then
                        For Z = 0 To dtPriceRow.Rows.Count - 1
                            sPrice = ""

                            ' Records use the same separator as fields, so a reader must split the
                            ' result into groups of six.
                            If Len(sCriResult) Then sCriResult = sCriResult & gsSep

                            '変更により使用レートが変わった場合に対処する為、使用レートを後で変更
                            '使用したレートが変わっている事がある**********************************
                            For X = 0 To gdtUsedCri.Rows.Count - 1
                                ' A price already recorded in gdtUsedCri wins over the database.
                                ' If several rows share the code, the last one scanned is used.
                                If gdtUsedCri.Rows(X).Item("Code") = dtPriceRow.Rows(Z).Item("Code") Then
                                    sPrice = ThatsNullNum(gdtUsedCri.Rows(X).Item("UsedPrice1"), 0)
                                End If
                            Next
                            '*******************************

                            'AutoSelectの場合過去にAutoSelectで価格を取得していればその値を使う
                            If Len(sPrice) = 0 Then
                                ' Codes of exactly 14 characters take the price from Cri_Base in
                                ' the column named "Price" plus the Used value, for example Used=2
                                ' reads Price2. If Used is not above 0, sPrice stays empty and
                                ' later becomes "0".
                                If Len(dtPriceRow.Rows(Z).Item("Code")) = 14 Then
                                    tmpCri = dtTmpRow.Select("県ID=" & iKenId & " AND 種別ID=" & dtPriceRow.Rows(Z).Item("種別ID"))
                                    If Not tmpCri Is Nothing AndAlso tmpCri.Length > 0 AndAlso ThatsNullNum(tmpCri(0).Item("Used"), 0) > 0 Then
                                        If ThatsNullNum(tmpCri(0).Item("Used"), 0) > 0 Then '県別単価の使用レートを選んでいれば、県別単価の同じレートラインの価格を取得
                                            sPrice = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(tmpCri(0).Item("Used")) & " FROM Cri_Base WHERE Code = '" & dtPriceRow.Rows(Z).Item("Code") & "'"))
                                        End If
                                    End If
                                    tmpCri = Nothing
                                Else
                                    wkCode = ""
                                    ' Only tPrice, which is filled by reference, is used here.
                                    ' Codes of other lengths, including those longer than 14
                                    ' characters, come through this branch.
                                    GetCriPrice(dtPriceRow.Rows(Z), tPrice, tTanka, True, wkCode, tStand, tNum)
                                    sPrice = ThatsNull(tPrice)
                                End If
                            End If

                            ' A row with no price from any source is reported as "0".
                            If Len(sPrice) = 0 Then sPrice = "0"
                            sCriResult = sCriResult _
                                            & dtPriceRow.Rows(Z).Item("Index") & gsSep _
                                            & ThatsNull(dtPriceRow.Rows(Z).Item("Code")) & gsSep _
                                            & ThatsNull(dtPriceRow.Rows(Z).Item("cName")) & gsSep _
                                            & ThatsNull(dtPriceRow.Rows(Z).Item("cStand")) & gsSep _
                                            & ThatsNull(dtPriceRow.Rows(Z).Item("cUnit")) & gsSep _
                                            & sPrice
                            A += 1
                            ' Stops after 1000 records, so a wide range returns only the first
                            ' 1000 rows in query order.
                            If A >= 1000 Then Exit For
                        Next Z
                    End If
                End If
            End Using
        End Using

        If Len(sCriResult) = 0 Then
            ' Fallback when the query yields nothing: the gdtUsedCri row for sCodes(0) is returned
            ' with Index "0". In range mode, sCodes(0) is the lower bound.
            tmpCri = gdtUsedCri.Select("[Code]='" & sCodes(0) & "'")
            If Not tmpCri Is Nothing AndAlso tmpCri.Length > 0 AndAlso Not IsDBNull(tmpCri(0).Item("Code")) Then
                sCriResult = "0" _
                                    & gsSep & tmpCri(0).Item("Code") _
                                    & gsSep & ThatsNull(tmpCri(0).Item("cName")) _
                                    & gsSep & ThatsNull(tmpCri(0).Item("cStand")) _
                                    & gsSep & ThatsNull(tmpCri(0).Item("cUnit")) _
                                    & gsSep & ThatsNullNum(tmpCri(0).Item("UsedPrice1"), 0)
            End If
        End If
        GetCriDetail = sCriResult
    End Function
    '**************************************
    '機能      インライン文字列を取り出す
    '関数名    GetInsideChon([sEquation])
    '                   sEquation As String 分解前の文字列
    '返り値     String 分割後の文字列
    '機能説明   すでに分解されている対である関数の定義から対である
    '           文字列を見つけ、分解する
    '**************************************
    Private Function GetInsideChon(ByVal sEquation As String) As String
        ' Returns the text between the first two double quotes. For example, A"xyz"B gives xyz,
        ' and "" gives an empty string. With fewer than two quotes the input is returned
        ' unchanged.
        gsProcName = "formSpe.GetInsideChon(" & sEquation & ")"

        Dim iStart As Int16
        Dim iEnd As Int16

        iStart = InStr(sEquation, Chr(34))
        If iStart Then
            iEnd = InStr(iStart + 1, sEquation, Chr(34))
        End If
        If iStart > 0 And iEnd > 0 Then
            GetInsideChon = Mid(sEquation, iStart + 1, iEnd - iStart - 1)
        Else
            GetInsideChon = sEquation
        End If
    End Function

    ''' <summary>
    ''' Evaluates tab-separated postfix tokens with K as the top-of-stack index. Every token ends
    ''' with K = K - 1, so operands add 2 (net +1), binary operators net -1, TRIM/ATRIM/LOG add 1
    ''' first (net 0), and REPLACE subtracts 1 first (net -2, three operands). For example,
    ''' "3&lt;TAB&gt;4&lt;TAB&gt;+" pushes 3 at 0 and 4 at 1, then "+" stores 7 at 0. The result is
    ''' Stack(0), and an empty input returns "".
    ''' </summary>
    Private Function ProcCalc(ByRef sPostfix As String)
        Dim J As Int16
        Dim K As Int16
        Dim Vbuf1
        Dim Vbuf2
        Dim sPostfixes() As String
        Dim Stack() As Object


        On Error GoTo Err_ProcCalc

        Vbuf1 = Nothing
        Vbuf2 = Nothing

        If Len(sPostfix) Then
            sPostfixes = Split(sPostfix, vbTab)
            ReDim Stack(UBound(sPostfixes))
            K = -1
            For J = 0 To UBound(sPostfixes)
                Select Case sPostfixes(J)
                    Case "=", "<>", "<", ">", "<=", ">="
                        Vbuf1 = Stack((K - 1))
                        Vbuf2 = Stack(K)

                        ' If either side looks numeric, both are compared as numbers and a
                        ' non-numeric side becomes 0. Numeric text of 10 or more characters
                        ' without "." is left unconverted. If neither side is numeric, the raw
                        ' values are compared.
                        If IsNumeric(Vbuf1) Or IsNumeric(Vbuf2) Then
                            If IsNumeric(Vbuf1) Then
                                If Len(Vbuf1) < 10 Or InStr(Vbuf1, ".") Then
                                    Vbuf1 = ThatsNullCur(Vbuf1, 0)
                                End If
                            Else
                                Vbuf1 = 0
                            End If
                            If IsNumeric(Vbuf2) Then
                                If Len(Vbuf2) < 10 Or InStr(Vbuf2, ".") Then
                                    Vbuf2 = ThatsNullCur(Vbuf2, 0)
                                End If
                            Else
                                Vbuf2 = 0
                            End If
                        End If
                End Select

                Select Case sPostfixes(J)
                    Case "=" : Stack((K - 1)) = Vbuf1 = Vbuf2
                    Case "<>" : Stack((K - 1)) = Vbuf1 <> Vbuf2
                    Case "<" : Stack((K - 1)) = Vbuf1 < Vbuf2
                    Case ">" : Stack((K - 1)) = Vbuf1 > Vbuf2
                    Case "<=" : Stack((K - 1)) = Vbuf1 <= Vbuf2
                    Case ">=" : Stack((K - 1)) = Vbuf1 >= Vbuf2
                    Case "+" : Stack((K - 1)) = Val(Stack((K - 1))) + Val(Stack(K))
                    Case "-" : Stack((K - 1)) = Val(Stack((K - 1))) - Val(Stack(K))
                    Case "*" : Stack((K - 1)) = Val(Stack((K - 1))) * Val(Stack(K))
                    ' Division, integer division ("\") and "%" by zero give 0 instead of raising
                    ' an error.
                    Case "/" : If Val(Stack(K)) = 0 Then Stack((K - 1)) = 0 Else Stack((K - 1)) = Val(Stack((K - 1))) / Val(Stack(K))
                    Case "AND" : Stack((K - 1)) = CBool(Stack((K - 1))) And CBool(Stack(K))
                    Case "OR" : Stack((K - 1)) = CBool(Stack((K - 1))) Or CBool(Stack(K))
                    Case "&" : Stack((K - 1)) = Stack((K - 1)) & Stack(K)
                    Case "\" : If Val(Stack(K)) = 0 Then Stack((K - 1)) = 0 Else Stack((K - 1)) = Int(Val(Stack((K - 1))) / Val(Stack(K)))
                    Case "%" : If Val(Stack(K)) = 0 Then Stack((K - 1)) = 0 Else Stack((K - 1)) = Val(Stack((K - 1))) Mod Val(Stack(K))
                    Case "^" : Stack((K - 1)) = Val(Stack((K - 1))) ^ Val(Stack(K))
                    Case "FRACT" : Stack((K - 1)) = Fract(Stack((K - 1)), Stack(K))
                    Case "ROUND" : Stack((K - 1)) = RoundCur(Stack((K - 1)), Stack(K))
                    Case "ROUNDUP" : Stack((K - 1)) = RoundUpCur(Stack((K - 1)), Stack(K))
                    Case "ROUNDDOWN" : Stack((K - 1)) = RoundDownCur(Stack((K - 1)), Stack(K))
                    Case "EFFECT" : Stack((K - 1)) = Effect(Stack((K - 1)), Stack(K))
                    Case "EFFECTUP" : Stack((K - 1)) = EffectUp(Stack((K - 1)), Stack(K))
                    Case "EFFECTDOWN" : Stack((K - 1)) = EffectDown(Stack((K - 1)), Stack(K))

                    Case "FORMAT" : Stack((K - 1)) = Format(Val(Stack((K - 1))) + 0.00000001, Stack(K))
                    ' REPLACE works on three operands: the text, the search value and the
                    ' replacement, with the replacement on top.
                    Case "REPLACE" : K = K - 1 : Stack((K - 1)) = Replace(Stack((K - 1)), Stack(K), Stack((K + 1)))
                    Case "TRIM" : K = K + 1 : Stack((K - 1)) = Trim(Stack((K - 1)))
                    Case "ATRIM" : K = K + 1 : Stack((K - 1)) = Atrim(Stack((K - 1)))
                    Case "LOG" : K = K + 1 : Stack((K - 1)) = Math.Log(Stack((K - 1)))
                    Case Else
                        K = K + 1
                        ' Any token that is not an operator is an operand, converted by
                        ' GetFancyToReal before it is pushed.
                        Stack(K) = GetFancyToReal((sPostfixes(J)))
                        K = K + 1
                End Select
                K = K - 1
            Next J
            ' A DBNull result is returned as 0.
            If IsDBNull(Stack(0)) Then Stack(0) = 0
            ProcCalc = Stack(0)
        Else
            ProcCalc = ""
        End If

        ' The normal path clears any error state left by the Resume Next handling below.
        If Err.Number Then Err.Clear()
        Exit Function
' Overflow (6) and division by zero (11) set the current result slot to 0. Every other error just
' resumes at the next statement, so evaluation goes on with the stack as it stands.
Err_ProcCalc:
        Select Case Err.Number
            Case 6, 11  'オーバーフロー・ゼロによる除算
                Stack((K - 1)) = 0
                Resume Next

            Case 7, 9, 10
                Resume Next

            Case Else
                Resume Next
        End Select
    End Function
#End Region
End Class

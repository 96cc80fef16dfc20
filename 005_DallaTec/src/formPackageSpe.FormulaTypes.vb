' Evaluates small postfix formulas for the form and describes the screen items that supply their
' inputs. CalcFormula substitutes placeholder values into a space-separated token string. It then
' walks the tokens left to right, using an array as a stack: operands are pushed, and each
' operator replaces its inputs with one result. The value left in the bottom slot is returned.
' mudObject holds one item's label, controls, criteria-list settings and formula strings written
' with the same $-placeholders, and menumObjectKind says what sort of control the item is. Call
' Init on each mudObject before use, because its fields otherwise start at zero or Nothing.
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class formPackageSpe
    Inherits System.Windows.Forms.Form

#Region "連鎖のためのツール"

    ''' <summary>
    ''' Returns a number, Boolean or string depending on the last operator applied, or "" for an
    ''' empty formula. Example: "3 4 + 2 *" pushes 3 and 4, "+" leaves 7, 2 is pushed, and "*"
    ''' leaves 14 in slot 0.
    ''' </summary>
    Private Function CalcFormula(ByVal sFormula As String, ByVal sPrice As String, ByVal sAnswer As String, ByVal sStand As String, ByVal sUnit As String) As Object

        CalcFormula = Nothing

        Dim vTest1 As Object = Nothing
        Dim vTest2 As Object = Nothing

        ' Every runtime error jumps to GoError, which resumes at the next statement, so a bad
        ' token leaves partial results instead of throwing.
        On Error GoTo GoError

        If Len(sFormula) = 0 Then
            CalcFormula = ""
            GoTo GoSkip
        End If

        ' Spaces become tabs before substitution, so a substituted value that contains spaces, and
        ' each $SPACE, stays inside a single token after the split.
        sFormula = sFormula.Replace(" ", vbTab)

        sFormula = sFormula.Replace("$PRICE", sPrice)
        sFormula = sFormula.Replace("$ANSWER", sAnswer)
        sFormula = sFormula.Replace("$STAND", sStand)
        sFormula = sFormula.Replace("$UNIT", sUnit)
        sFormula = sFormula.Replace("$SPACE", " ")

        Dim data() As String
        data = Split(sFormula, vbTab)

        ' Each token pushes at most one value, so the token count bounds the stack depth.
        Dim target(CShort(UBound(data))) As Object
        Dim j As Integer
        Dim k As Short
        ' k indexes the top of the stack, with -1 meaning empty; every branch below is balanced
        ' against the k -= 1 at the end of the loop.
        k = -1
        For j = 0 To UBound(data)
            ' Comparisons take the top two slots. When either one is numeric, both are coerced:
            ' numeric text shorter than ten characters or containing a dot goes through
            ' ThatsNullCur, and non-numeric text becomes 0. When neither is numeric, both are
            ' compared as they stand.
            Select Case data(j)
                Case "=", "<>", "<", ">", "<=", ">="
                    vTest1 = target(CShort(k - 1))
                    vTest2 = target(CShort(k))
                    If (IsNumeric(vTest1) Or IsNumeric(vTest2)) Then
                        If IsNumeric(vTest1) Then
                            If (Len(vTest1) < 10 Or InStr(vTest1, ".")) Then
                                vTest1 = ThatsNullCur(vTest1, 0D)
                            End If
                        Else
                            vTest1 = 0
                        End If
                        If IsNumeric(vTest2) Then
                            If (Len(vTest2) < 10 Or InStr(vTest2, ".")) Then
                                vTest2 = ThatsNullCur(vTest2, 0D)
                            End If
                        Else
                            vTest2 = 0
                        End If
                    End If
            End Select
            Select Case data(j)
                Case "="
                    ' Binary operators write into the lower of their two slots, and the decrement
                    ' at the end of the loop pops the upper one.
                    target(CShort(k - 1)) = vTest1 = vTest2
                Case "<>"
                    target(CShort(k - 1)) = vTest1 <> vTest2
                Case "<"
                    target(CShort(k - 1)) = vTest1 < vTest2
                Case ">"
                    target(CShort(k - 1)) = vTest1 > vTest2
                Case "<="
                    target(CShort(k - 1)) = vTest1 <= vTest2
                Case ">="
                    target(CShort(k - 1)) = vTest1 >= vTest2
                Case "+"
                    ' Arithmetic uses Val, so a non-numeric operand counts as 0 and "12abc" counts
                    ' as 12.
                    target(k - 1) = Val(target(k - 1)) + Val(target(k))
                Case "-"
                    target(k - 1) = Val(target(k - 1)) - Val(target(k))
                Case "*"
                    target(k - 1) = Val(target(k - 1)) * Val(target(k))
                Case "/"
                    ' Division by zero for /, \ and % yields 0 rather than raising an error.
                    If Val(target(k)) = 0 Then
                        target(CShort(k - 1)) = 0
                    Else
                        target(k - 1) = Val(target(k - 1)) / Val(target(k))
                    End If
                Case "AND"
                    target(k - 1) = (CBool(target(k - 1)) And CBool(target(k)))
                Case "OR"
                    target(k - 1) = (CBool(target(k - 1)) Or CBool(target(k)))
                Case "&"
                    target(k - 1) = target(k - 1) & target(k)
                Case "\"
                    If Val(target(k)) = 0 Then
                        target(CShort(k - 1)) = 0
                    Else
                        ' Divides and then floors with Int, so "-7 2 \" gives -4 rather than -3.
                        target(k - 1) = Int(Val(target(k - 1)) / Val(target(k)))
                    End If
                Case "%"
                    If Val(target(k)) = 0 Then
                        target(CShort(k - 1)) = 0
                    Else
                        target(k - 1) = Val(target(k - 1)) Mod Val(target(k))
                    End If
                Case "^"
                    target(k - 1) = Val(target(k - 1)) ^ Val(target(k))
                Case "FRACT"
                    ' For these operators the value is in the lower slot and the second argument
                    ' (a pattern or digit count) is on top, as in "2.345 2 ROUND".
                    target(k - 1) = Fract(CDbl(target(k - 1)), CStr(target(k)))
                Case "ROUND"
                    target(k - 1) = RoundCur(CDbl(target(k - 1)), CShort(target(k)))
                Case "ROUNDUP"
                    target(k - 1) = RoundUpCur(CDbl(target(k - 1)), CShort(target(k)))
                Case "ROUNDDOWN"
                    target(k - 1) = RoundDownCur(CDec(target(k - 1)), CShort(target(k)))
                Case "EFFECT"
                    target(k - 1) = Effect(CDbl(target(k - 1)), CShort(target(k)))
                Case "EFFECTUP"
                    target(k - 1) = EffectUp(CDbl(target(k - 1)), CShort(target(k)))
                Case "EFFECTDOWN"
                    target(k - 1) = EffectDown(CDbl(target(k - 1)), CShort(target(k)))
                Case "FORMAT"
                    ' A tiny amount is added before formatting, so a value stored just below a
                    ' rounding boundary, such as 2.345 held as 2.34499..., formats as if it had
                    ' reached it.
                    target(k - 1) = VB6.Format((Val(target(k - 1)) + 0.00000001), CStr(target(k)))
                Case "REPLACE"
                    ' REPLACE takes three operands: text, search and replacement. Pre-decrementing
                    ' puts the text at k - 1, and together with the decrement at the end of the
                    ' loop this pops two slots.
                    k -= 1
                    target(k - 1) = Replace(CStr(target(k - 1)), CStr(target(k)), CStr(target(k + 1)))
                Case "TRIM"
                    ' Unary operators pre-increment so that k - 1 is the current top; the
                    ' decrement at the end of the loop restores k, leaving the stack depth
                    ' unchanged.
                    k += 1
                    target(k - 1) = Trim$(CStr(target(k - 1)))
                Case "ATRIM"
                    k += 1
                    target(k - 1) = Atrim(CStr(target(k - 1)))
                Case "LOG"
                    k += 1
                    target(k - 1) = Math.Log(CDbl(target(k - 1)))
                ' Any other token is an operand and is pushed as text, with the double increment
                ' offsetting the decrement at the end of the loop. A misspelled operator name is
                ' therefore pushed as a value.
                Case Else
                    k += 1
                    target(k) = data(j)
                    k += 1
            End Select
            k -= 1
        Next
        ' Only slot 0 is returned, so any operands left over from an unbalanced formula are
        ' ignored.
        If IsDBNull(target(0)) Then target(0) = 0
        CalcFormula = target(0)

GoSkip:
        ' Clears any error left by a resumed failure so that it does not remain in Err after
        ' returning.
        If (Err.Number) Then
            Err.Clear()
        End If

        Exit Function
GoError:
        ' Overflow (6) and division by zero (11) set the current result slot to 0. Every other
        ' error, such as subscript out of range from too few operands, simply skips the failing
        ' statement.
        Select Case Err.Number
            Case 6, 11
                target(CShort(k - 1)) = 0
                Resume Next
            Case 7, 9, 10
                Resume Next
            Case Else
                Resume Next
        End Select

    End Function

#End Region 'halt連鎖のためのツール

#Region "objects"

    ''' <summary>
    ''' Settings for one on-screen item: its caption and default answer, the controls created for
    ''' it, how its criteria list is built and read (the column fields hold a column index, or -1
    ''' for none), and formula strings that use $-placeholders such as $ANSWER and $STAND.
    ''' </summary>
    Private Structure mudObject
        Public sLabelText As String  '物件の名称
        Public sAnswerText As String 'デフォルト値
        Public eKind As menumObjectKind
        Public objLabel As System.Windows.Forms.Label
        Public objSelf As Object '変数を確保せず物件を選択できたら…？
        Public objCheckCri As System.Windows.Forms.CheckBox  '基準有り時のcheckチェック
        Public objLabelUnit As System.Windows.Forms.Label 'default値の単位
        '連動チェック->リンク物件の後に表示
        Public nLinkParent As Integer  '0~:紐付く親index/-1:無
        '基準リスト作成（comboBox,Gridで使用）
        Public sCriList As String 'con=[1,2,"A","B"]/setList=["株価","基準無し","請負金額","役員報酬"]/sub="Show3","True",2*/dataView=""
        Public nCriRows As Integer     'リスト個数
        Public bCriShowCheckAdd As Boolean 'チェックがONのとき表示 Comboのすぐ隣に表示/連動チェック
        Public sCriListAnswerText As String 'VData=["\d+","\s+基準無し","\d+"]
        Public nCriListAnswerTextCol As Integer
        Public sCriListTargetCode As String 'list="2,4..."
        Public nCriListTargetCodeCol As Integer
        Public nCriListAnswerStandCol As Integer
        Public nCriListNewStandardCodeCol As Integer
        Public bCriListNotAddStand As Boolean
        '標準項目的特化
        Public sTargetStandardCode As String
        '単位
        Public sUnitText As String 'con="単位"
        '数値入力 可能・不可能
        Public cWidth As Decimal
        Public bInputNumOnly As Boolean  '=10000未満のみ
        'integer入力 round
        Public nInputNumRound As Integer  'con=4/-1
        Public sTargetStandFormula As String  'VData="User:6,12,1/C:RoundDown($AMOUNT/$STAND1$SPACE/$STAND2$SPACE,0)*$STAND3/$STAND4"／"$ANSWER/$STAND"
        Public sTargetUnitFormula As String
        Public sTargetPriceFormula As String
        Public sTargetOutlineFormula As String 'Pack/$STAND
        Public sTargetOutline As String
        Public sTargetStandardPriceFormula As String     'User:15,19,2/C:$ANSWER/$STAND SxB"&"NEXTCodeXN"+"
        Public sTargetNewStandardCode As String
        ''' <summary>
        ''' Structure fields cannot be initialised inline, so callers must run Init after declaring
        ''' one. Without it, nLinkParent and the column indexes would be 0, which is a valid index,
        ''' instead of -1, and nCriRows would be 0 instead of 5.
        ''' </summary>
        Friend Sub Init()
            sLabelText = ""
            sAnswerText = ""
            eKind = menumObjectKind.eComboBox
            objLabel = Nothing
            objSelf = Nothing
            objCheckCri = Nothing
            objLabelUnit = Nothing
            nLinkParent = -1
            sCriList = ""
            nCriRows = 5
            bCriShowCheckAdd = False
            sCriListAnswerText = ""
            nCriListAnswerTextCol = -1
            sCriListTargetCode = ""
            nCriListTargetCodeCol = -1
            nCriListAnswerStandCol = -1
            nCriListNewStandardCodeCol = -1
            bCriListNotAddStand = False
            sTargetStandardCode = ""
            sUnitText = ""
            cWidth = 0
            bInputNumOnly = True
            nInputNumRound = 4
            '基準
            sTargetStandFormula = ""
            sTargetUnitFormula = ""
            sTargetPriceFormula = ""
            sTargetOutlineFormula = ""
            sTargetOutline = ""
            sTargetStandardPriceFormula = ""
            'ソレプロ数値リスト
            sTargetNewStandardCode = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Only eNone is given an explicit value; the rest follow as 1 to 7, and Init starts every item
    ''' as eComboBox.
    ''' </summary>
    Private Enum menumObjectKind
        eNone = 0
        eComboBox
        eOptionButton
        eInputBox
        eCriGrid
        eCriGrid2
        eLabel
        eLabelHelp
    End Enum

#End Region 'objects

End Class

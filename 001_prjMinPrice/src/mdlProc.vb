' Shared helpers for the application. They cover null-tolerant conversion of values to text,
' numbers and dates; several rounding variants; comma formatting and byte-limited trimming of
' text; settings storage in a Setting table; XML settings addressed as Root/section/key; path,
' file and combo box utilities; and CSV quoting. The setting functions read and write either the
' in-memory Setting table of gdsWork or the database behind gclsDbSet, chosen by bWorkFile, so a
' reader must use the same choice as the writer. Most routines clear any error and return a
' default value instead of raising it.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility

Module mdlProc

    ''' <summary>
    ''' These values are stored in the Type column of the Setting table. GroupImport and
    ''' geSetLibraryFilePath are aliases of USER (3), and MinPrice is an alias of WORK (4), so
    ''' settings saved under an alias share rows with the base member when their names match.
    ''' </summary>
    Public Enum genumSettingType As Integer
        geCurrent = 1
        geTemp = 2
        USER = 3
        GroupImport = USER
        geSetLibraryFilePath = USER
        WORK = 4
        MinPrice = WORK
        geOption = 5
        glngSETTING_LONG = 6
    End Enum

    '''\<summary>
    ''' [ ThatsNull ]
    ''' This routine check and convert data to string
    '''\</summary>
    Public Function ThatsNull(ByVal vValue As Object) As String
        ' Both Nothing and DBNull become an empty string. Any other value uses its own ToString,
        ' and an exception thrown there also yields an empty string.
        Try
            If vValue Is Nothing Then
                ThatsNull = ""
            ElseIf IsDBNull(vValue) Then
                ThatsNull = ""
            ElseIf vValue Is Nothing Then
                ThatsNull = ""
            Else
                ThatsNull = vValue.ToString()
            End If
        Catch
            ThatsNull = ""
            Err.Clear()
        End Try

    End Function

    '''\<summary>
    ''' [ ThatsNullNum ]
    ''' This routine check and convert data to number ( decimal )
    '''\</summary>
    Public Function ThatsNullNum(ByVal vValue As Object, Optional ByVal cInitValue As Decimal = 0) As Decimal
        ThatsNullNum = 0
        Try
            ' Nothing, DBNull and any text that IsNumeric rejects all return cInitValue, not 0.
            ' The default of 0 applies only when the caller passes nothing for cInitValue.
            If vValue Is Nothing Then
                ThatsNullNum = cInitValue
            ElseIf IsDBNull(vValue) Then
                ThatsNullNum = cInitValue
            ElseIf Not IsNumeric(vValue) Then
                ThatsNullNum = cInitValue
            ElseIf vValue.ToString().Length > 28 Then
                ThatsNullNum = CDec(vValue.ToString().Substring(0, 28))
            Else
                ThatsNullNum = CDec(vValue)
            End If
        Catch
            ThatsNullNum = cInitValue
            Err.Clear()
        End Try
    End Function

    '/// <summary>
    '/// [ ThatsNullDate ]
    '/// This routine check and convert data to date in string
    '/// </summary>
    Public Function ThatsNullDate(ByVal vValue As Object) As String
        On Error GoTo L0

        ' DBNull falls through to L0, and so does any formatting error through On Error GoTo.
        ' Either way the result is today's date as yyyy/MM/dd, not an empty string.
        If IsDBNull(vValue) = True Then
        Else
            Return VB6.Format(vValue, FORMATYMD)
        End If
L0:
        Dim d As String = VB6.Format(Today, FORMATYMD)
        If (Err.Number <> 0) Then
            Err.Clear()
        End If
        ThatsNullDate = d
    End Function

    '/// <summary>
    '/// [ ThatsNullInt ]
    '/// This routine check and convert data to Interger
    '/// </summary>
    Friend Function ThatsNullInt(ByVal vValue As Object) As Int32
        ThatsNullInt = 0
        Try
            ' Non-numeric input gives 0. A value outside the Int32 range also gives 0, because the
            ' conversion exception is caught.
            If Not IsNumeric(vValue) Then
                ThatsNullInt = 0
            Else
                ' Int floors rather than truncating. 2.7 becomes 2 and -2.5 becomes -3.
                ThatsNullInt = Int(vValue)
            End If

        Catch
            ThatsNullInt = 0
            Err.Clear()
        End Try
    End Function

    '/// <summary>
    '/// [ GW_Round ]
    '/// This routine round function
    '/// </summary>
    Public Function GW_Round(ByVal X As Double, ByVal n As Int32) As Decimal
        ' 20120910
        On Error Resume Next

        ' Rounds half away from zero by scaling to the target position and comparing the cut-off
        ' fraction with 0.5. For X=1.25 and n=1, 12.5 - Fix(12.5) = 0.5, so the result is
        ' (12+1)/10 = 1.3.
        Dim dbl10 As Double = 10 ^ n
        If X >= 0 Then
            If ((X * dbl10) - Fix(X * dbl10)) >= 0.5 Then
                GW_Round = (Fix(X * dbl10) + 1) / dbl10
            Else
                GW_Round = (Fix(X * dbl10)) / dbl10
            End If
        Else
            ' On the negative side Fix moves toward zero, so a fraction of at least 0.5 steps one
            ' further down. For X=-1.25 and n=1, Fix(-12.5) = -12, and the result is (-12-1)/10 =
            ' -1.3.
            If Math.Abs((X * dbl10) - Fix(X * dbl10)) >= 0.5 Then
                GW_Round = (Fix(X * dbl10) - 1) / dbl10
            Else
                GW_Round = (Fix(X * dbl10)) / dbl10
            End If
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    '/// <summary>
    '/// [ Round ]
    '/// This routine a super precision decimal function (round)
    '/// </summary>
    Public Function Round(ByVal X As Double, ByVal n As Integer) As Decimal
        Round = 0
        Dim dblTen As Double
        Dim decX As Decimal

        ' This works like GW_Round, but the scaled value is moved into Decimal before its fraction
        ' is taken, so the 0.5 comparison is made on decimal digits. If 10^n underflows to 0, the
        ' result stays 0.
        dblTen = 10 ^ n
        If dblTen <> 0 Then
            ' For X=2.5 and n=0, decX = 2.5, Fix gives 2, and the fraction 0.5 rounds the result
            ' up to 3.
            decX = CDec(X * dblTen)
            If X >= 0 Then
                If ((decX) - (Fix(decX))) >= 0.5 Then
                    Round = CDbl(Fix(decX) + 1) / dblTen
                Else
                    Round = Fix(decX) / dblTen
                End If
            Else
                If ThatsNullNum(Math.Abs((decX - Fix(decX)))) >= 0.5D Then
                    Round = CDbl(Fix(decX) - 1) / dblTen
                Else
                    Round = Fix(decX) / dblTen
                End If
            End If
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    '/// <summary>
    '/// [ RoundDown ]
    '/// This routine a super precision decimal function (floor)
    '/// </summary>
    Public Function RoundDown(ByVal X As Decimal, ByVal n As Integer) As Decimal
        On Error Resume Next
        Dim dbl As Double

        If X = Nothing Then
        Else
            Err.Clear()
        End If
        ' A position of 0 is treated as 4 decimal places. Truncating to a whole number with n=0 is
        ' therefore not possible through this function.
        If n = 0 Then
            n = 4
        End If

        Dim dblTen As Double
        Dim cur As Decimal
        dblTen = 10 ^ n
        If dblTen <> 0 Then
            If X >= 0 Then
                ' For n below -4, the value is truncated to a multiple of 10^-n. For X=1234567 and
                ' n=-5, X*dblTen is 12.34567 and Fix gives 12. Then 12/0.0001 = 120000, and
                ' dividing by (0.00001*10000) = 0.1 gives 1200000.
                If n < -4 Then
                    dbl = Fix(CDbl(X) * dblTen) / 0.0001
                    cur = dbl / CDec(dblTen * 10000)
                Else
                    cur = Fix(X * CDec(dblTen)) / dblTen
                End If
            Else
                ' Negative values use Int, which floors, so the result moves away from zero. For
                ' X=-1.239 and n=2, Int(-123.9) = -124, which gives -1.24. For both signs this
                ' behaves as a floor at the given position.
                If n < -4 Then
                    dbl = Int(CDbl(X) * dblTen) / 0.0001
                    cur = dbl / CDec(dblTen * 10000)
                Else
                    cur = Int(CDbl(X) * dblTen) / dblTen
                End If
            End If
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If
        RoundDown = cur
    End Function

    '/// <summary>
    '/// [ RoundUp ]
    '/// This routine a super precision decimal function (ceil)
    '/// </summary>
    Public Function RoundUp(ByVal X As Decimal, ByVal n As Integer) As Decimal
        On Error Resume Next
        If X = Nothing Then
        Else
            Err.Clear()
        End If

        Dim dblTen As Double
        Dim decTen As Decimal

        ' dblTen scales up and decTen (0.1^n) scales back down in Decimal. Unlike RoundDown, here
        ' n=0 really means whole numbers.
        dblTen = 10 ^ n
        decTen = 0.1 ^ n
        ' A value already on the 10^-n grid is returned unchanged, so it is not pushed up one
        ' step.
        If Fix(X * dblTen) * decTen = X Then
            RoundUp = X
        Else
            ' Ceiling for both signs. For negatives, truncation toward zero already moves up:
            ' -1.239 with n=2 becomes Fix(-123.9)*0.01 = -1.23. Positives add one step: 1.231
            ' becomes 124*0.01 = 1.24.
            If X < 0 Then
                RoundUp = Fix(X * dblTen) * decTen
            Else
                RoundUp = (Fix(X * dblTen) + 1) * decTen
            End If
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    '/// <summary>
    '/// [ GW_RoundDown ]
    '/// This routine a super precision decimal function (floor)
    '/// </summary>
    Public Function GW_RoundDown(ByVal cur As Decimal, ByVal pos As Int32) As Decimal
        On Error Resume Next
        ' Floors at the given position using Int on the scaled value. For example, -1.235 with
        ' pos=2 becomes Int(-123.5) = -124, which gives -1.24. On any error the result is 0.
        GW_RoundDown = cur * Math.Pow(10, pos)
        GW_RoundDown = Int(GW_RoundDown)
        GW_RoundDown = GW_RoundDown / Math.Pow(10, pos)
        If Err.Number = 0& Then Exit Function
        GW_RoundDown = 0
        Err.Clear()
    End Function

    ''' <summary>
    ''' Overload for Double input, with the same floor-and-rescale steps and the same 0 on error.
    ''' </summary>
    Friend Function GW_RoundDown(ByVal cur As Double, ByVal Pos As Int32) As Decimal
        On Error Resume Next
        GW_RoundDown = cur * Math.Pow(10, Pos)
        GW_RoundDown = Int(GW_RoundDown)
        GW_RoundDown = GW_RoundDown / Math.Pow(10, Pos)
        If Err.Number = 0& Then Exit Function
        GW_RoundDown = 0
        Err.Clear()
    End Function

    Public Sub RedrawON(ByVal iIndex As Int16)

    End Sub

    Public Sub RedrawOFF(ByVal iIndex As Integer)

    End Sub

    '/// <summary>
    '/// [ TenChaun ]
    '/// This routine convert a number return number with comma
    '/// </summary>
    Public Function TenChaun(ByVal vValue As Object) As String
        Dim lSetast As Int16
        Dim sTenStr As String = "" '値に「,」カンマを入れて戻す
        Dim sValue As String
        Dim lMinus As Int16 'マイナス計算

        Try
            ' First the value is brought to text. Nothing becomes an empty string, Decimal passes
            ' through ThatsNullNum, and other non-strings go through ThatsNull.
            If vValue Is Nothing Then
                sValue = ""
            ElseIf TypeOf vValue Is Decimal Then
                sValue = CStr(ThatsNullNum(vValue))
            ElseIf TypeOf vValue Is String = True Then
                sValue = CStr(vValue)
            Else
                sValue = ThatsNull(vValue)
            End If
        Catch
            sValue = ""
            Err.Clear()
        End Try

        Try
            lMinus = 0
            If sValue.Length > 0 Then
                If IsNumeric(sValue) Then
                    ' A leading minus is remembered because formatting the integer part can drop
                    ' it. For example, the integer part of "-0.5" is "-0", which formats as "0".
                    If sValue.Substring(0, 1) = "-" Then
                        lMinus = 1
                    End If
                    lSetast = sValue.IndexOf(".")
                    If lSetast >= 0 Then
                        ' Text such as ".5" gets a leading zero so that it has an integer part to
                        ' format. The decimal point position is then found again.
                        If lSetast = 0 Then
                            sValue = "0" & sValue
                            lSetast = sValue.IndexOf(".")
                        End If
                        ' Only the integer part receives thousands separators. The digits after
                        ' the point are kept as text, so no precision is lost through conversion.
                        Dim sZZZ As String = Format$(ThatsNullNum(sValue.Substring(0, lSetast)), "#,##0")
                        Dim sSho As String = sValue.Substring(lSetast + 1, sValue.Length - (lSetast + 1))

                        ' Trailing zeros of the fraction are removed. If none are left, the point
                        ' is dropped too, so "1234.000" gives "1,234" and "1234567.8900" gives
                        ' "1,234,567.89".
                        For i As Int32 = sSho.Length - 1 To 0 Step -1
                            If sSho.Substring(i, 1) = "0" Then
                                sSho = sSho.Substring(0, i)
                            Else
                                Exit For
                            End If
                        Next
                        If sSho.Length > 0 Then
                            sTenStr = sZZZ & "." & sSho
                        Else
                            sTenStr = sZZZ
                        End If
                    Else
                        ' Text without a decimal point is formatted whole. For example, "1234567"
                        ' gives "1,234,567".
                        sTenStr = Format$(CDec(sValue), "#,##0") '変換
                    End If
                    '///先頭に,が付いていれば取り除く
                    If sTenStr.Length > 0 Then
                        If sTenStr.Substring(0, 1) = "," Then
                            sTenStr = sTenStr.Substring(1, sTenStr.Length - 1)
                        End If
                    End If
                    'マイナス再表示（先頭にある場合）
                    If lMinus = 1 Then
                        ' The remembered minus is put back only if the formatted text lost it.
                        ' "-0.5" therefore returns "-0.5" instead of "0.5".
                        If sTenStr.Substring(0, 1) <> "-" Then sTenStr = "-" & sTenStr
                    End If
                Else
                    ' Non-numeric text is returned unchanged. If an error occurs later, the
                    ' routine returns whatever sTenStr held at that point.
                    sTenStr = sValue
                End If
            Else
                sTenStr = ""
            End If

        Catch
            If Err.Number <> 0& Then
                Err.Clear()
            End If
        End Try

        TenChaun = sTenStr

    End Function

    '/// <summary>
    '/// [ CarefulLeftB ]
    '/// This routine returns the byte length form string
    '/// </summary>
    Public Function CarefulLeftB(ByRef sText As String, ByRef lByte As Int32) As String
        ' 機能  : 指定バイト数を超えない文字列を返す CarefulLeftB
        ' 返り値: 指定バイト数を超えない文字列
        ' 備考  : MS-IMEはDBCS定数未定義
        On Error Resume Next
        Dim iCnt As Int32
        Dim iLenByte As Int32
        Dim iLenStr As Int32

        ' Walks the text character by character and adds each character's Shift_JIS byte count. It
        ' stops at the first character that would push the total past lByte. iCnt seeds the loop
        ' start and is then reused for the per-character byte count; the For bounds are evaluated
        ' only once.
        iCnt = 1
        iLenByte = 0
        For iLenStr = iCnt To Len(sText)
            Dim iStr As String = Mid(sText, iLenStr, 1)
            iCnt = GetLenB(iStr)
            If iLenByte + iCnt <= lByte Then
                iLenByte = iLenByte + iCnt
            Else
                Exit For
            End If
        Next

        ' When the loop ends early, iLenStr points at the first character that did not fit, and
        ' Left keeps everything before it. For "aあb" with lByte=2, "a" uses 1 byte, "あ" would make
        ' 3, and the result is "a". For empty text the counter stays at 1 and the result is "".
        CarefulLeftB = Left(sText, iLenStr - 1)
        If Err.Number <> 0& Then
            Err.Clear()
        End If

    End Function

    '/// <summary>
    '/// [ GetLenB ]
    '/// This routine returns the byteLength
    '/// </summary>
    Public Function GetLenB(ByRef sValue As String) As Int32
        On Error Resume Next
        ' Byte length under Shift_JIS, where ASCII characters take one byte and typical full-width
        ' Japanese characters take two.
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(sValue)
        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    '/// <summary>
    '/// [ ValidateEditQuant ]
    '/// This function check value of sValue is equal '' or 0
    '/// then return true, or false 
    '/// it is numeric check,then return it
    '/// </summary>
    Public Function ValidateEditQuant(ByRef sValue As String) As Boolean
        ' 20090116
        On Error Resume Next
        ' The result is False for "", for "0" and for any non-zero number. It is True for
        ' non-numeric text and for zero written in another form.
        ValidateEditQuant = False
        If sValue = "" Then Exit Function
        If sValue = "0" Then Exit Function

        Select Case IsNumeric(sValue)
            Case False
                ValidateEditQuant = True
            Case Else
                ' Zero written in another form, such as "0.00" or "00", reaches this line and
                ' gives True, because only the exact text "0" exits early.
                ValidateEditQuant = ThatsNullNum(sValue) = 0
        End Select
        If Err.Number <> 0& Then
            ' Any error during the check counts as True.
            ValidateEditQuant = True
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' The default values for sStrValue and cNumValue act as markers meaning "leave this column
    ''' alone". Only the values the caller actually supplies are written.
    ''' </summary>
    Public Sub SaveDBSetting(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                       Optional ByVal sStrValue As String = vbTab & "NotSave" & vbTab, _
                       Optional ByVal cNumValue As Decimal = -999999999D, _
                       Optional ByRef bWorkFile As Boolean = True)
        On Error Resume Next

        If bWorkFile Then
            ' Single quotes in the name are doubled so that names containing apostrophes still
            ' form a valid string literal in the filter. Only the first matching row is updated;
            ' when there is none, a new row is added to the in-memory table.
            Dim dtr As DataRow() = gdsWork.Tables("Setting").Select("[Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
            If Not dtr Is Nothing AndAlso dtr.Length > 0 Then
                If sStrValue <> vbTab & "NotSave" & vbTab Then
                    dtr(0)("StrValue") = sStrValue
                End If
                If cNumValue <> -999999999D Then
                    dtr(0)("NumValue") = cNumValue
                End If
            Else
                Dim drS As DataRow = gdsWork.Tables("Setting").NewRow
                drS("Type") = eSettingType
                drS("Name") = sName
                If sStrValue <> vbTab & "NotSave" & vbTab Then
                    drS("StrValue") = sStrValue
                End If
                If cNumValue <> -999999999D Then
                    drS("NumValue") = cNumValue
                End If
                gdsWork.Tables("Setting").Rows.Add(drS)
            End If
        Else
            ' The database path queries first, then issues either an UPDATE of the existing row or
            ' an INSERT.
            Using dt1 As DataTable = gclsDbSet.DataTable("SELECT * FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
                Dim sSql As String = ""
                If Not dt1 Is Nothing AndAlso dt1.Rows.Count > 0 Then
                    sSql = "UPDATE Setting SET "
                    If sStrValue <> vbTab & "NotSave" & vbTab Then
                        sSql = sSql & "StrValue='" & Replace(sStrValue, "'", "''") & "',"
                    End If
                    If cNumValue <> -999999999D Then
                        sSql = sSql & "NumValue=" & cNumValue & ","
                    End If
                    ' Every SET clause is built with a trailing comma, and this removes the last
                    ' one before the WHERE clause is added.
                    sSql = sSql.Substring(0, sSql.Length - 1)
                    sSql = sSql & " WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'"
                Else
                    sSql = "INSERT INTO Setting (Type,Name,StrValue,NumValue) "
                    sSql = sSql & "VALUES"
                    ' On INSERT, an omitted text value is stored as an empty string and an omitted
                    ' number as 0.
                    sSql = sSql & ("(" & eSettingType & ",'" & Replace(sName, "'", "''") & "','" & IIf(sStrValue <> vbTab & "NotSave" & vbTab, Replace(sStrValue, "'", "''"), "") & "'," & IIf(cNumValue <> -999999999D, CStr(cNumValue), 0) & ")")
                End If
                gclsDbSet.Execute(sSql)
            End Using
        End If
        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Sub

    Public Function GetDBSettingStrValue(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                                         Optional ByRef bWorkFile As Boolean = True, _
                       Optional ByVal sInitValue As String = "") As String
        ' 20090430
        On Error Resume Next

        ' sInitValue is returned only when the work table has no matching row, or when an error
        ' skips the assignment that reads the value.
        GetDBSettingStrValue = sInitValue
        If bWorkFile Then
            Dim dtr As DataRow() = gdsWork.Tables("Setting").Select("[Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
            If Not dtr Is Nothing AndAlso dtr.Length > 0 Then
                GetDBSettingStrValue = ThatsNull(dtr(0)("StrValue"))
            End If
        Else
            ' In the database path, whatever the scalar query returns replaces sInitValue, with no
            ' fallback applied here.
            GetDBSettingStrValue = gclsDbSet.ExecuteScalarString("SELECT StrValue FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
        End If
        If Err.Number <> 0& Then
            Err.Clear()
        End If

    End Function

    Public Function GetDBSettingNumValue(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                                         Optional ByRef bWorkFile As Boolean = True, _
                       Optional ByVal cInitValue As Decimal = 0) As Decimal
        On Error Resume Next

        ' The value travels as text so that both paths end in the same ThatsNullNum parse.
        Dim strValue As String = CStr(cInitValue)

        If bWorkFile Then
            Dim dtr As DataRow() = gdsWork.Tables("Setting").Select("[Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
            If Not dtr Is Nothing AndAlso dtr.Length > 0 Then
                strValue = CStr(ThatsNullNum(dtr(0)("NumValue")))
            End If
        Else
            strValue = gclsDbSet.ExecuteScalarString("SELECT NumValue FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
        End If
        ' ThatsNullNum is called here with its default of 0. Empty or non-numeric text from the
        ' database therefore gives 0, not cInitValue.
        Return ThatsNullNum(strValue)
        If Err.Number <> 0& Then
            Err.Clear()
        End If

    End Function

    '/// <summary>
    '/// [ SetCommaText ]
    '/// This routine convert TextBox or ComboBox with comma
    '/// </summary>
    Public Sub SetCommaText(ByRef ctrTarget As Control)
        ' 20070406
        On Error Resume Next
        Dim i As Int16, j As Int16

        If TypeOf (ctrTarget) Is TextBox Then
            With DirectCast(ctrTarget, TextBox)
                i = .SelectionStart
                ' The commas are counted before and after reformatting, and the caret is shifted
                ' by the difference. For "1234" with the caret at 4, the text becomes "1,234" and
                ' the caret moves to 4 - (0 - 1) = 5, which is the end of the text.
                j = Len(.Text) - Len(Replace(.Text, ",", ""))
                .Text = TenChaun(.Text)
                i = CInt(i - (j - (Len(.Text) - Len(Replace(.Text, ",", "")))))
                ' The new caret position is clamped to the range 0 to the text length.
                Select Case i
                    Case Is <= 0
                        i = 0
                    Case Is > Len(.Text)
                        i = Len(.Text)
                End Select
                .SelectionStart = i
            End With
        ElseIf TypeOf (ctrTarget) Is ComboBox Then
            With DirectCast(ctrTarget, ComboBox)
                ' The same caret adjustment as for TextBox, applied to the combo box's editable
                ' text.
                i = .SelectionStart
                j = Len(.Text) - Len(Replace(.Text, ",", ""))
                .Text = TenChaun(.Text)
                i = CInt(i - (j - (Len(.Text) - Len(Replace(.Text, ",", "")))))
                Select Case i
                    Case Is <= 0
                        i = 0
                    Case Is > Len(.Text)
                        i = Len(.Text)
                End Select
                .SelectionStart = i
            End With
        End If
        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Sub

    '/// <summary>
    '/// [ GetFolderNameInPath ]
    '/// This routine returns the foldername form path
    '/// </summary>
    Public Function GetFolderNameInPath(ByVal sFilePath As String) As String
        ' 20080401
        Dim sRet As String = ""
        ' The last separator is a backslash or the system's own ("/" where a file dialog gives "/tmp/a.MLMP").
        Dim lPos As Integer = Math.Max(InStrRev(sFilePath, "\"), InStrRev(sFilePath, IO.Path.DirectorySeparatorChar))
        ' The result keeps the trailing separator, so "C:\a\b.txt" gives "C:\a\". A path without
        ' any separator gives "".
        If Len(sFilePath) > 0 AndAlso lPos > 0 Then
            sRet = Left(sFilePath, lPos)
        End If
        GetFolderNameInPath = sRet
    End Function

    '' /// <summary>
    '' [ GetFileNameInPath ]
    '' This routine returns the filename form path
    '' </summary>
    Public Function GetFileNameInPath(ByVal sFilePath As String) As String
        ' 20080401
        Dim sRet As String = ""
        Dim lPos As Integer = Math.Max(InStrRev(sFilePath, "\"), InStrRev(sFilePath, IO.Path.DirectorySeparatorChar))
        ' The text after the last separator is returned, so "C:\a\b.txt" gives "b.txt". A bare
        ' name without a separator gives "", not the name itself.
        If Len(sFilePath) > 0 AndAlso lPos > 0 Then
            sRet = Mid(sFilePath, lPos + 1)
        End If
        GetFileNameInPath = sRet
    End Function

    Public Function ZenkakuFileNameSet(ByRef sFileName As String) As String
        ' 20090727
        On Error GoTo L0
        Dim i As Int16
        i = Len(sFileName)
        Dim sFNm As String = sFileName
        ' Characters that are reserved or special in file names are replaced with their full-width
        ' forms. Double quotes become a space instead.
        sFNm = Replace(sFNm, "/", "／")
        sFNm = Replace(sFNm, "\", "￥")
        sFNm = Replace(sFNm, ":", "：")
        sFNm = Replace(sFNm, "*", "＊")
        sFNm = Replace(sFNm, "?", "？")
        sFNm = Replace(sFNm, """", " ")
        sFNm = Replace(sFNm, "<", "＜")
        sFNm = Replace(sFNm, ">", "＞")
        sFNm = Replace(sFNm, "|", "｜")
        sFNm = Replace(sFNm, "!", "！")
        sFNm = Replace(sFNm, "$", "＄")
        sFNm = Replace(sFNm, "%", "％")
        sFNm = Replace(sFNm, "#", "＃")
        ' CRLF is replaced before CR and LF separately, so each line break pair becomes a single
        ' space rather than two.
        sFNm = Replace(sFNm, vbCrLf, " ")
        sFNm = Replace(sFNm, vbCr, " ")
        sFNm = Replace(sFNm, vbLf, " ")
        ZenkakuFileNameSet = sFNm
L0:
        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    Public Sub PutXmlSetting(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        On Error Resume Next
        Dim oDocument As New XmlDocument
        Dim oNodelist As XmlNodeList
        Dim oNode, oNodeParent As XmlNode, oElement As XmlElement
        Dim oEnu As IEnumerator

        ' Clearing the resolver means Load does not fetch external DTDs or entities that the file
        ' refers to.
        oDocument.XmlResolver = Nothing
        ' A missing file is neither created nor written, so the setting is silently not stored.
        If File.Exists(sFileFullName) Then
            oDocument.Load(sFileFullName)
            ' Settings are addressed as Root/section/key. Only the first matching node is updated.
            oNodelist = oDocument.SelectNodes(ROOT_SECTION & "/" & sSection & "/" & sKey)
            If oNodelist.Count > 0 Then
                oEnu = oNodelist.GetEnumerator
                While oEnu.MoveNext
                    oNode = oEnu.Current
                    oNode.InnerText = sValue
                    Exit While
                End While
                If TypeOf oEnu Is IDisposable Then
                    CType(oEnu, IDisposable).Dispose()
                End If
            Else
                ' A new key can be added only under an existing section element. If the section is
                ' missing, the append fails and the error is skipped, and the file is then saved
                ' without the key.
                oNodeParent = oDocument.SelectSingleNode(ROOT_SECTION & "/" & sSection)
                oElement = oDocument.CreateElement(sKey)
                oElement.InnerText = sValue
                oNodeParent.AppendChild(oElement)
            End If
            oDocument.Save(sFileFullName)
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Sub

    Public Function GetXmlSettingStr(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As String
        On Error Resume Next
        Dim oDocument As New XmlDocument
        Dim oNodelist As XmlNodeList
        Dim oNode As XmlNode
        Dim oEnu As IEnumerator

        oDocument.XmlResolver = Nothing
        GetXmlSettingStr = ""
        If File.Exists(sFileFullName) Then
            oDocument.Load(sFileFullName)
            ' The first matching node's text is returned. If the file or the node is missing, the
            ' result is "".
            oNodelist = oDocument.SelectNodes(ROOT_SECTION & "/" & sSection & "/" & sKey)
            oEnu = oNodelist.GetEnumerator
            While oEnu.MoveNext
                oNode = oEnu.Current
                GetXmlSettingStr = oNode.InnerText
                Exit While
            End While
            If TypeOf oEnu Is IDisposable Then
                CType(oEnu, IDisposable).Dispose()
            End If
            oNodelist = Nothing
            oDocument = Nothing
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If

    End Function


    Public Function GetXmlSettingNum(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As Decimal
        On Error Resume Next
        Dim oDocument As New XmlDocument
        Dim oNodelist As XmlNodeList
        Dim oNode As XmlNode
        Dim oEnu As IEnumerator

        oDocument.XmlResolver = Nothing
        GetXmlSettingNum = 0
        If File.Exists(sFileFullName) Then
            oDocument.Load(sFileFullName)
            oNodelist = oDocument.SelectNodes(ROOT_SECTION & "/" & sSection & "/" & sKey)
            oEnu = oNodelist.GetEnumerator
            While oEnu.MoveNext
                oNode = oEnu.Current
                ' The node's text is parsed with ThatsNullNum, so text that is not numeric gives
                ' 0.
                GetXmlSettingNum = ThatsNullNum(oNode.InnerText)
                Exit While
            End While
            If TypeOf oEnu Is IDisposable Then
                CType(oEnu, IDisposable).Dispose()
            End If
            oDocument = Nothing
            If Err.Number <> 0& Then
                Err.Clear()
            End If
        End If
    End Function

    Public Function GetLocalSettingStr(ByVal sSection As String, ByVal sKey As String, ByVal bShowErrMessage As Boolean) As Object
        ' 20080329
        On Error Resume Next
        Dim sSettingFileName As String
        ' An empty path means the settings file is missing, and the result is then "".
        sSettingFileName = GetLocalSettingFilePath(bShowErrMessage)
        If sSettingFileName <> "" Then
            GetLocalSettingStr = GetXmlSettingStr(sSettingFileName, sSection, sKey)
        Else
            GetLocalSettingStr = ""
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    Public Function GetLocalSettingFilePath(Optional ByVal bShowErrMessage As Boolean = True) As String
        ' 20080329
        On Error Resume Next
        ' The settings file must already exist under gLpPath. Otherwise a not-found message is
        ' shown only when bShowErrMessage is True, and the result is an empty path.
        Dim sSettingFileName As String = gLpPath & "LandSetting.xml"
        Dim sRet As String = sSettingFileName
        If Not File.Exists(sRet) Then
            If bShowErrMessage Then
                MsgBox("ファイル「" & sSettingFileName & "」が見つかりません", MsgBoxStyle.OkOnly, "エラーメッセージ")
            End If
            sRet = ""
        End If
        GetLocalSettingFilePath = sRet

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    Public Function DelApiNullChar(ByVal Str_Renamed As String) As String
        On Error Resume Next
        Dim n As Int16
        ' Cuts the text at the first null character, as left in fixed-size buffers filled by
        ' Windows API calls. For example, "abc" followed by padding nulls becomes "abc".
        n = InStr(Str_Renamed, vbNullChar)
        If n > 0 Then
            DelApiNullChar = Left(Str_Renamed, n - 1)
        Else
            DelApiNullChar = Str_Renamed
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If

    End Function

    Public Function AddYenMark(ByRef sPath As String) As String
        On Error Resume Next
        ' A backslash is appended only when one is not already there, so "C:\tmp" and "C:\tmp\"
        ' both give "C:\tmp\".
        If Right(sPath, 1) = "\" Then
            AddYenMark = sPath
        Else
            AddYenMark = sPath & "\"
        End If
        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function

    Public Sub DeleteFile10Times(ByRef sPath As String)
        On Error Resume Next
        Dim i As Int16
        If File.Exists(sPath) Then
            ' Up to 10 attempts are made, and a successful delete stops the loop early. A file
            ' that does not exist is skipped entirely.
            While i < 10
                If DeleteFileDetail(sPath) Then
                    Exit While
                End If
                i += 1
            End While
        End If
        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Sub


    Private Function DeleteFileDetail(ByVal sPath As String) As Boolean
        Dim bRet As Boolean = True
        Try
            System.IO.File.Delete(sPath)
        Catch ex As System.IO.IOException
            ' Only an IOException, such as a file still being held open, counts as a retryable
            ' failure. Each failure waits 100 ms and pumps UI messages so the caller's window
            ' stays responsive, which makes the worst case about one second.
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
            bRet = False
        Finally
            Err.Clear()
        End Try
        DeleteFileDetail = bRet
    End Function

    Friend Function GetLongP() As String ' Long名
        Dim ctlSTR As String

        ctlSTR = "abcdefgh"
        ' The fixed return value is built one character at a time. Its first five characters are
        ' the same as the result of GetShortP.
        GetLongP = "L"
        GetLongP = GetLongP & "p"
        GetLongP = GetLongP & "B"
        GetLongP = GetLongP & "o"
        GetLongP = GetLongP & "n"
        GetLongP = GetLongP & "B"
        GetLongP = GetLongP & "o"
        GetLongP = GetLongP & "n"

    End Function
    Friend Function GetShortP() As String 'Short名
        Dim ctlSTR As String

        ctlSTR = "abcde"
        GetShortP = "L"
        GetShortP = GetShortP & "p"
        GetShortP = GetShortP & "B"
        GetShortP = GetShortP & "o"
        GetShortP = GetShortP & "n"

    End Function

    Friend Sub SelectComboIndex(ByVal cboTarget As ComboBox, ByVal nItemData As Int32)
        On Error Resume Next
        Dim comobj As classComboBoxItem

        Dim i As Integer
        ' The first item whose ItemData, read through ThatsNullInt, equals nItemData is selected.
        ' Items of another type are skipped, and if nothing matches, the current selection is left
        ' unchanged.
        For i = 0 To cboTarget.Items.Count - 1
            comobj = TryCast(cboTarget.Items(i), classComboBoxItem)
            If Not comobj Is Nothing Then
                If ThatsNullInt(comobj.ItemData) = nItemData Then
                    cboTarget.SelectedIndex = i
                    Exit For
                End If
            End If
        Next

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Sub

    Friend Function GetComboSelectItemData(ByVal cboTarget As ComboBox, ByVal nErrNumber As Int32) As Int32
        On Error Resume Next
        Dim comobj As classComboBoxItem

        GetComboSelectItemData = nErrNumber
        ' nErrNumber is returned when the list is empty, when nothing is selected, or when the
        ' selected item is not a classComboBoxItem.
        If cboTarget.Items.Count > 0 AndAlso cboTarget.SelectedIndex > -1 Then
            comobj = TryCast(cboTarget.Items(cboTarget.SelectedIndex), classComboBoxItem)
            If Not comobj Is Nothing Then
                GetComboSelectItemData = comobj.ItemData
            End If
        End If

        If Err.Number <> 0& Then
            Err.Clear()
        End If
    End Function


    ''' <summary>
    ''' カンマまたはダブルクォートを含む値をCSV用に囲む
    ''' </summary>
    Public Function CsvField(ByVal value As Object) As String
        Dim s As String = Convert.ToString(value)
        ' A field is wrapped in quotes only when it contains a comma or a quote, and inner quotes
        ' are doubled. For example, a"b,c becomes "a""b,c". Nothing becomes an empty field.
        If s.Contains(",") OrElse s.Contains("""") Then
            s = """" & s.Replace("""", """""") & """"
        End If
        Return s
    End Function

End Module

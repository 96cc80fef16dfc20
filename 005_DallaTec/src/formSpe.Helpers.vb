Option Strict Off
Option Explicit On

Imports LpSpeInfo
Imports LpSpeInfo.clsDbTools
Imports LpSpeInfo.clsFile
Imports C1.Win.C1FlexGrid
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class formSpe
	Inherits System.Windows.Forms.Form

    'form uses this to crete new control array of controls

    '"20 Control name, index (from 0), Protect, Property, TrueValue, Argv"
    'mcCtr(0,0).Ctr="(10) - hidden data save into all other speCode - index 0"
    'mcCtr(0,1).Ctr.Value="history data (str 4000 chars)"
    'mcCtr(0,2).Ctr.Value="dd/mm/yyyy UserName"
    'mcCtr(0,3).Ctr.Value="0018000000000"
    'mcCtr(0,4).Ctr.Value="1234567890123"
    'mcCtr(0,5).Ctr.Value="code - start at 0: 0 to n"
    'mcCtr(0,6).Ctr.Value="code - use for Disable tab"

    Private Function IsExistProperty(ByRef eCtrType As genmControl, ByRef eProperty As genmProperty) As Boolean
        ' Answers whether property eProperty applies to control type eCtrType. The result starts
        ' as False and is set to True only when the pair appears in one of the Case lists below,
        ' so an unknown type or property gives False. eAns1 To eAns10 covers every enum value in
        ' that range. Errors are suppressed and cleared on exit.
        On Error Resume Next
        Select Case eCtrType
            Case genmControl.eForm 'from 0 to 5
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eCaption, genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eOther, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eFrame 'from 6 to 'end>1b
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eCaption, genmProperty.eVisible, genmProperty.eTitle, genmProperty.eEnabled, genmProperty.eLines, genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eOther, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eCboList 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eItem, genmProperty.eNo, genmProperty.eListIndex, genmProperty.eText, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eCboText 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eItem, genmProperty.eNo, genmProperty.eListIndex, genmProperty.eRound, genmProperty.eNumOnly, genmProperty.eText, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.eMaxBytes, genmProperty.eLocked, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eOptionBox 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eItem, genmProperty.eNo, genmProperty.eListIndex, genmProperty.eText, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eTextBox 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eRound, genmProperty.eNumOnly, genmProperty.eText, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.eMaxBytes, genmProperty.eLocked, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eLabel 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eCaption, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.eLines, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eOther, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eCheckBox 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eCaption, genmProperty.eValue, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eListBox 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eItem, genmProperty.eNo, genmProperty.eListIndex, genmProperty.eText, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.eLines, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eGrid 'from 13 to end.
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eGridItem, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.eLines, genmProperty.eEditable, _
                        genmProperty.ecCode, genmProperty.eCName, genmProperty.ecStand, genmProperty.eCUnit, genmProperty.eCPrice, genmProperty.ePosition, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eOther, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            Case genmControl.eCommandButton
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eCaption, _
                        genmProperty.eVisible, genmProperty.eHeadBold, genmProperty.eHead, genmProperty.eTitleBold, genmProperty.eTitle, genmProperty.eHip, _
                        genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.ePosition, genmProperty.eArgv, _
                        genmProperty.eAns1 To genmProperty.eAns10, genmProperty.eOther, genmProperty.eOther2, genmProperty.eWidth, genmProperty.eHistory
                        IsExistProperty = True
                End Select
            ' eValInfo and eValContent entries carry only a type and an eOther value, so every
            ' other property is reported as absent for them.
            Case genmControl.eValInfo, genmControl.eValContent
                Select Case eProperty
                    Case genmProperty.eType, genmProperty.eOther
                        IsExistProperty = True
                End Select
        End Select
        ' Clears any error left by On Error Resume Next so that callers checking Err see a clean
        ' state.
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' Builds the value code for the current state of the controls and reuses an existing
    ''' SpeHistory code when both its 115-character prefix and its History text match sHistory. The
    ''' code is the first 17 characters of gsValCode, then gsSpeCode, then one segment per control,
    ''' cut or zero-padded to exactly 115 characters. A five-digit sequence number follows.
    ''' </summary>
    Private Function GetNewValCode(ByRef sHistory As String) As String
        Dim sCode As String
        Dim clsDbArr As DataTable
        Dim nCode As Short
        Dim sHisCode As String 'new val code and do it match a code in history table?
        Dim nChanged As Boolean 'go code <> new code = changed = SpeHistory + 1
        Dim nRow As Integer 'match history table?
        sHisCode = ""
        GetNewValCode = ""
        gsProcName = "formSpe.GetNewValCode"

        ' Walks controls 1 to mnAlready in index order, so the segment order in the code follows
        ' control order. Reordering controls changes every code that comes after.
        For nCode = 1 To mnAlready
            ' Element 0 of slot 1 holds the control type that chooses how the segment is encoded;
            ' types not listed add nothing.
            Select Case mcCtr(nCode, 1)(0)
                Case genmControl.eTextBox, genmControl.eCboText '(9 txt) - Return Fancy in val Code 5 Char
                    sCode = mcCtr(nCode, 9).TrueValue
                    GetNewValCode = GetNewValCode & GetNumToCode(sCode) 'val code
                Case genmControl.eCboList, genmControl.eListBox, genmControl.eOptionBox '(4): Write down .ListIndex in format pic "00"
                    sCode = mcCtr(nCode, 4).TrueValue
                    ' Formats the list index as at least two digits, e.g. 3 becomes "03". An index
                    ' of 100 or more produces three digits and shifts every later segment.
                    GetNewValCode = GetNewValCode & VB6.Format(sCode, "00") 'val code
                Case genmControl.eCheckBox
                    ' A checkbox adds its slot-10 value, or 0 when that value is null.
                    GetNewValCode = GetNewValCode & ThatsNullInt(mcCtr(nCode, 10).TrueValue, 0)
                Case genmControl.eGrid '(10)
                    sCode = mcCtr(nCode, 25).TrueValue
                    ' Left-pads the grid value with zeros, then keeps the rightmost 14 characters.
                    ' "123" becomes "00000000000123", and a value longer than 14 loses its leading
                    ' characters.
                    sCode = New String("0", 14) & sCode
                    sCode = VB.Right(sCode, 14)
                    GetNewValCode = GetNewValCode & sCode 'val code
            End Select
        Next

        GetNewValCode = VB.Left(gsValCode, 17) & gsSpeCode & GetNewValCode
        'tail code 0 (116-?)
        GetNewValCode = GetNewValCode & New String("0", 115)
        ' Appends 115 zeros and then truncates, so a short code is zero-filled and a long one is
        ' cut at 115 characters. Anything past position 115 never affects the match.
        GetNewValCode = VB.Left(GetNewValCode, 115)
        nChanged = False
        ' The prefix is quote-escaped before it is placed in the SQL. Rows come back sorted by
        ' Code, so after the loop sHisCode holds the row that sorts last.
        clsDbArr = gclsDbVal.DataTable("SELECT Code,History " & _
            "FROM SpeHistory WHERE LEFT([Code],115)='" & Replace(GetNewValCode, "'", "''") & "' ORDER BY Code;")
        Try
            If Not clsDbArr Is Nothing Then
                For nRow = 0 To clsDbArr.Rows.Count - 1
                    sHisCode = clsDbArr.Rows(nRow)("Code")
                    ' Only an exact match of the History text reuses a stored code; the first
                    ' matching row wins.
                    If clsDbArr.Rows(nRow)("History") = sHistory Then
                        GetNewValCode = sHisCode
                        nChanged = True
                        Exit For
                    End If
                Next
                clsDbArr.Dispose()
            End If
        Finally
            If Not clsDbArr Is Nothing Then clsDbArr.Dispose()
        End Try
        ' No History match. When rows share the prefix, the sequence continues from the last row's
        ' final five digits, so a last code ending "00007" gives "00008". When no row exists, the
        ' sequence starts at "00000".
        If Not nChanged Then
            If Len(sHisCode) <> 0 Then
                GetNewValCode = VB.Left(GetNewValCode, 115) & VB6.Format(CInt(VB.Right(sHisCode, 5)) + 1, "00000")
            Else
                GetNewValCode = VB.Left(GetNewValCode, 115) & "00000"
            End If
        End If
    End Function
    ''' <summary>
    ''' Rounds a numeric string according to sRound. The number of decimals comes from
    ''' GetInNum(sRound), and GetInStr(sRound) selects "UP" or "DOWN" rounding; any other text uses
    ''' ordinary rounding. Non-numeric input is returned unchanged, and errors are suppressed.
    ''' </summary>
    Private Function ProcRoundValue(ByVal sValue As String, ByVal sRound As String) As String
        On Error Resume Next
        Dim nDot As Short
        Dim sUpDown As String
        Dim DecValue As Decimal
        If IsNumeric(sValue) Then
            nDot = GetInNum(sRound)
            sUpDown = GetInStr(sRound)
            Select Case sUpDown
                Case "UP"
                    DecValue = RoundUpCur(sValue, nDot)
                Case "DOWN"
                    DecValue = RoundDownCur(sValue, nDot)
                Case Else
                    DecValue = RoundCur(sValue, nDot)
            End Select
            'Detect FlexGrid.RoundValue Property
            Select Case nDot
                Case 1 'Len=1 Decimal(0,1)
                    sValue = VB6.Format(DecValue + 0.00000001, "0." & New String("0", nDot))
                Case 2 'Len=2 Decimal(0,01)
                    sValue = VB6.Format(DecValue + 0.00000001, "0." & New String("0", nDot))
                Case 3 'Len=3 Decimal(0,001)
                    sValue = VB6.Format(DecValue + 0.00000001, "0." & New String("0", nDot))
                Case 4 'Len=4 Decimal(0,0001)
                    sValue = VB6.Format(DecValue + 0.00000001, "0." & New String("0", nDot))
                Case 5 'Len=5 Decimal(0,00001)
                    sValue = VB6.Format(DecValue + 0.00000001, "0." & New String("0", nDot))
                ' With 0 decimals or more than 5, the Decimal is converted straight to a string
                ' with no fixed format.
                Case Else
                    sValue = DecValue
            End Select
        End If
        ProcRoundValue = sValue
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' Reads the text after the first "." as an integer property ID; "$78.9" gives 9. With no dot,
    ''' or non-numeric text after it, the conversion is skipped or its error is cleared, so the enum
    ''' default 0 is returned.
    ''' </summary>
    Private Function GetName2PropID(ByRef sCtr As String) As genmProperty
        On Error Resume Next
        Dim nDot As Short
        nDot = InStr(sCtr, ".")
        If nDot Then GetName2PropID = CType(CInt(VB.Right(sCtr, Len(sCtr) - nDot)), genmProperty)
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' Extracts the control index between "$" and the first "."; "$78.TrueValue" gives "78". It
    ''' returns -1 when either marker is missing. If the dot comes before the "$", the Mid call
    ''' fails, the error is cleared, and no value is assigned.
    ''' </summary>
    Private Function GetCtrNo(ByRef sCtr As String) As String
        On Error Resume Next
        Dim nCode As Short
        Dim nDot As Short

        '$78.TrueValue
        nCode = InStr(sCtr, "$")
        nDot = InStr(sCtr, ".")
        If nCode > 0 And nDot > 0 Then
            GetCtrNo = CShort(Mid(sCtr, nCode + 1, nDot - nCode - 1))
        Else
            GetCtrNo = -1
        End If
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' Resolves one script token into a value. A "$n.p" reference reads TrueValue of property p on
    ''' control n. Text in double quotes is unwrapped through GetInsideChon. Keywords map to the
    ''' harbor level, the coefficient, a script argument, or an auto-calc value, and anything else
    ''' is returned as the literal token.
    ''' </summary>
    Private Function GetFancyToReal(ByVal sFancy As String) As Object 'new genmProperty
        Dim nCode As Short
        Dim nProperty As genmProperty
        Dim vValue As Object 'bytes
        gsProcName = "formSpe.GetFancyToReal(" & sFancy & ")"

        If VB.Left(sFancy, 1) = "$" Then ';str
            '$001.eNo
            nCode = GetCtrNo(sFancy)
            nProperty = GetName2PropID(sFancy)
            vValue = mcCtr(nCode, nProperty).TrueValue
            ' Empty property values are replaced by per-property defaults: 0 for numeric indexes,
            ' True for NumOnly, Visible and Enabled, 1 line, and not bold. eOther gets 0 only on
            ' grid controls; other types keep the empty value.
            If Len(vValue) = 0 Then
                Select Case nProperty
                    Case genmProperty.eNo, genmProperty.eListIndex, genmProperty.eValue, genmProperty.eCPrice
                        vValue = 0
                    Case genmProperty.eNumOnly, genmProperty.eVisible, genmProperty.eEnabled
                        vValue = True
                    Case genmProperty.eLines
                        vValue = 1
                    Case genmProperty.eTitleBold
                        vValue = False
                    Case genmProperty.eOther 'assign DO script into
                        If mcCtr(nCode, genmProperty.eType)(0) = genmControl.eGrid Then
                            vValue = 0 'DoScript = 0
                        End If
                End Select
            End If
        ElseIf VB.Left(sFancy, 1) = """" And VB.Right(sFancy, 1) = """" Then        '"Khac"
            vValue = GetInsideChon(sFancy)
        Else
            Select Case sFancy
                Case "RANK" 'Harbor RANK
                    vValue = GN_HarborLevel()
                Case "COEFFI"
                    vValue = ProcCoeffi()
                ' The range is compared as text, not as numbers, so any token sorting between
                ' "ARGV0" and "ARGV99" falls here. GetInNum then picks the mvArgv index from it.
                Case "ARGV0" To "ARGV99"
                    vValue = mvArgv(GetInNum(sFancy))
                ' These ten keywords are passed unchanged to GetAutoCalcCondition.
                Case "GETPALL", "GETPOUTLINE", "GETPGCOVER", "GETPSMALL1", "GETPSMALL2", "GETPMEDIUM", "GETPLARGE", "GETPPOLE1", "GETPPOLE2", "GETPDIST" 'AutoCalc return double
                    vValue = GetAutoCalcCondition(sFancy)
                Case Else
                    vValue = sFancy
            End Select
        End If
        GetFancyToReal = vValue
    End Function
    ''' <summary>
    ''' Returns the coefficient for the current harbor level and caches it in gsCoeffi after the
    ''' first lookup.
    ''' </summary>
    Private Function ProcCoeffi() As String
        gsProcName = "formSpe.ProcCoeffi"
        ' The query runs only while the cache is empty. A lookup that returns empty text is
        ' therefore repeated on the next call. Because the cache does not depend on the level, a
        ' later change of level keeps the earlier value.
        If Len(gsCoeffi) = 0 Then
            ' Reads the first SpeExe value where Special is '000000000000', No is 1, and Property
            ' equals the harbor level; ThatsNull converts a null result.
            gsCoeffi = ThatsNull(gclsDbVal.ExecuteScalarString("SELECT TOP 1 Value FROM SpeExe WHERE [Special]='000000000000' AND [No]=1 AND [Property]=" & GN_HarborLevel()))
        End If
        ProcCoeffi = gsCoeffi
    End Function
End Class

' Extracts values from the auto-calculated condition string by keyword, handles confirmation on
' OK, writes the edit history and a serialized set of condition values to the SpeHistory table,
' and registers new entries in the Cri table. cmdOK_Click sets gsHistory and gsNewValCode.
' OutputHistoryVal and OutputHistoryWork write nothing unless both are non-empty, and each calls
' GetCriTemp to fill the Vals column. On success the form is only hidden and gnResult is set to 0.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class formSpe
	Inherits System.Windows.Forms.Form
    ''２）計算条件や備考・補足の一部を特殊代価の条件式に入力するため、計算条件を自動計算する
	
	Private Function GetAutoCalcCondition(ByVal sKeyword As String) As String

        Dim sValue As String = ""

        ' Each GETP keyword maps to one tag of gsAutoCalcCondition. GETPALL returns the whole
        ' string, and an unknown keyword returns an empty string.
        Select Case sKeyword
        Case "GETPALL"
            sValue = gsAutoCalcCondition
        Case "GETPOUTLINE"
            sValue = GetAutoCalcCondition2("OUTLINE")
        Case "GETPGCOVER"
            sValue = GetAutoCalcCondition2("GC1")
        Case "GETPSMALL1"
            sValue = GetAutoCalcCondition2("SM1")
        Case "GETPSMALL2"
            sValue = GetAutoCalcCondition2("SM2")
        Case "GETPMEDIUM"
            sValue = GetAutoCalcCondition2("ME1")
        Case "GETPLARGE"
            sValue = GetAutoCalcCondition2("LA1")
        Case "GETPPOLE1"
            sValue = GetAutoCalcCondition2("PO1")
        Case "GETPPOLE2"
            sValue = GetAutoCalcCondition2("PO2")
        Case "GETPDIST"
            sValue = GetAutoCalcCondition2("DISTANCE")
        Case Else
            sValue = ""
        End Select

        GetAutoCalcCondition = sValue

    End Function
	
	Private Function GetAutoCalcCondition2(ByVal sKeyword As String) As String

        Dim sValue As String = ""
		Dim nPos As Integer
		Dim nEnd As Integer

        '条件は全てcClassに渡した後のものがSETされているので、
        'ただ取り出すだけでＯＫ
        nPos = 0
        nEnd = 0

        Select Case sKeyword
            ' OUTLINE is the text before the first semicolon. If there is none, or the string
            ' starts with one, IndexOf gives -1 or 0 and the result stays empty.
            Case "OUTLINE"
                nEnd = gsAutoCalcCondition.IndexOf(";")
                If nEnd > 0 Then
                    sValue = gsAutoCalcCondition.Substring(0, nEnd)
                End If
            Case "DISTANCE"
                ' DISTANCE takes the text between 運搬距離 and the next km after it. The +4 skips the
                ' four marker characters, and nEnd becomes a length, so for "運搬距離12km" nPos
                ' becomes 4, km is at 6, and the length 2 gives "12".
                nPos = gsAutoCalcCondition.IndexOf("運搬距離")
                If nPos > -1 Then nEnd = gsAutoCalcCondition.IndexOf("km", nPos)
                If nPos > -1 And nEnd > nPos Then
                    nPos = nPos + 4
                    nEnd = nEnd - nPos
                    sValue = ThatsNull(ThatsNullCur(gsAutoCalcCondition.Substring(nPos, nEnd), 0))
                End If
            Case Else
                If sKeyword.Length > 0 Then
                    ' Other tags read the six characters right after ";" plus the tag and scale
                    ' them by 0.01, so ";SM1000250" gives 250 × 0.01 = 2.5. At least six
                    ' characters must follow the tag or Substring throws, and a match at index 0
                    ' is ignored because nPos must be positive.
                    nPos = gsAutoCalcCondition.IndexOf(";" & sKeyword)
                    If nPos > 0 Then
                        nPos = nPos + (";" & sKeyword).Length
                        sValue = ThatsNull(CDbl(ThatsNullCur(gsAutoCalcCondition.Substring(nPos, 6), 0)) * 0.01)
                    End If
                End If
        End Select

        GetAutoCalcCondition2 = sValue

    End Function

    Public Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		gsProcName = "formSpe.cmdOK_Click"
		
		Dim nPosY As Integer
		Dim nErrCtr As Short
		Dim nCtr As Short
		
		' CheckInputErr gives the number of a failing control, or 0 when input is valid. That
		' number picks the control to focus and the caption shown from property 15.
		nErrCtr = CheckInputErr
		If nErrCtr Then
            With Me.GetCtrNo2Object(nErrCtr, genmProperty.eValue)
                If Not .Container Is Nothing Then
                    'Panel内
                    nPosY = picScrollData.Top + .Container.Top + .Top
                Else
                    nPosY = picScrollData.Top + .Top
                End If

			    ' In staff mode the message is prefixed with gsSpeCode.
			    If gbStaffMode Then
				    MsgBox(gsSpeCode & vbCrLf & vbCrLf & mcCtr(nErrCtr, 15).TrueValue & "が未確定か入力値に誤りがあります。", MsgBoxStyle.Critical, "特殊代価")
			    Else
				    MsgBox(mcCtr(nErrCtr, 15).TrueValue & "が未確定か入力値に誤りがあります。", MsgBoxStyle.Critical, "特殊代価")
			    End If
			    ' Any error raised by Focus is ignored and cleared here.
			    On Error Resume Next
			    .Focus()
			    If Err.Number Then Err.Clear()
            End With
		Else
			'曳き通し認証フラグを確定と同じ動作
            For nCtr = 0 To mnAlready
                ' Controls of type 11 whose property 43 is true are executed as if confirmed. This
                ' runs before GetHistory is called below.
                If mcCtr(nCtr, 1)(0) = CStr(11) Then
                    If GetBool(mcCtr(nCtr, 43).TrueValue) Then
                        ExecuteCmd(nCtr, False)
                    End If
                End If
            Next
			
			mbUsedHarborLevel = IsUsedRank
			
			'履歴とSPCODEを取得する
			gsHistory = GetHistory
			' The new code is derived from the history just taken, so GetHistory must run first.
			gsNewValCode = GetNewValCode(gsHistory)
			
			' The new code is written into each slot of property 32 of control 0, from index 0
			' through Count.
			For nCtr = 0 To mcCtr(0, 32).Count
				mcCtr(0, 32).RealValue(nCtr) = gsNewValCode
			Next 
			
			' Hiding ends the modal dialog but keeps the form and its state. FormClosing then sees
			' Visible as False and lets the close pass.
			Me.Visible = False

			gnResult = 0
			
		End If
		
	End Sub


    Private Sub formSpe_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Errors from the cancel handler are swallowed and cleared, so they do not propagate out
        ' of the closing event.
        On Error Resume Next
		' A user close is always cancelled. It goes through the cancel handler when that is
		' allowed, and otherwise only beeps. Other close reasons pass through.
		' A form already hidden by OK or Cancel is not a user close (Mono raises FormClosing when the hidden
		' modal form's ShowDialog ends).
		If eventArgs.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
            eventArgs.Cancel = True
            ' Staff mode allows the cancel path even when the button is disabled.
            If cmdCancel.Enabled Or gbStaffMode Then
                'キャンセルが有効なら本来のキャンセル処理へ
				cmdCancel_Click(cmdCancel, New System.EventArgs())
			Else
				Beep()
			End If
        End If
        If Err.Number Then Err.Clear()

    End Sub


    Public Sub OutputHistoryVal()

        gsProcName = "formSpe.OutputHistoryVal"

        Dim nPos As Integer
        Dim nLen As Integer
        Dim sCriTemp As String
        Dim sHistory As String

        gClsSpe.G_ProgressProc(gsSpeCode, "履歴を作成中...")

        If Len(gsHistory) > 0 And Len(gsNewValCode) > 0 Then
            ' Any existing row for the code is deleted first, so a rerun replaces the history
            ' instead of adding a second row.
            gclsDbVal.Execute("DELETE * FROM SpeHistory WHERE Code='" & Replace(gsNewValCode, "'", "''") & "';")
            sCriTemp = GetCriTemp()

            nPos = 0
            ' The inserted row holds at most the first 2000 characters.
            nLen = 2000
            If gsHistory.Length < nLen Then nLen = gsHistory.Length

            gclsDbVal.AddNew("SpeHistory")
            gclsDbVal.AddData("Special", gsSpeCode)
            gclsDbVal.AddData("Code", gsNewValCode)
            gclsDbVal.AddData("History", gsHistory.Substring(nPos, nLen))
            If Len(sCriTemp) Then
                gclsDbVal.AddData("Vals", sCriTemp)
            End If
            gclsDbVal.AddUpdate()

            ' The rest is appended in pieces of up to 2000 characters. For 4500 characters the
            ' insert holds 0–2000, and two updates add 2000–4000 and 4000–4500.
            Do While gsHistory.Length > nPos + nLen
                nPos = nPos + nLen
                nLen = 2000
                If gsHistory.Length < nPos + nLen Then nLen = gsHistory.Length - nPos
                ' Chunks after the first are embedded in an SQL literal, so single quotes are
                ' doubled; the first chunk goes through AddData and keeps them.
                sHistory = gsHistory.Substring(nPos, nLen).Replace("'", "''")
                gclsDbVal.Execute("UPDATE SpeHistory SET History=History & '" & sHistory & "' WHERE Code='" & Replace(gsNewValCode, "'", "''") & "';")
            Loop
        End If

        gClsSpe.G_ProgressProc(gsSpeCode, "")

	End Sub
	
	
    Public Sub OutputHistoryWork()

        gsProcName = "formSpe.OutputHistoryWork"

        Dim sCriTemp As String

        gClsSpe.G_ProgressProc(gsSpeCode, "履歴を作成中...")

        If Len(gsHistory) > 0 And Len(gsNewValCode) > 0 Then
            gclsDbWork.Execute("DELETE * FROM SpeHistory WHERE Code='" & Replace(gsNewValCode, "'", "''") & "';")
            gclsDbWork.AddNew("SpeHistory")
            gclsDbWork.AddData("Special", gsSpeCode)
            gclsDbWork.AddData("Code", gsNewValCode)
            ' Unlike OutputHistoryVal, the work database receives the whole history in a single
            ' AddData call with no splitting.
            gclsDbWork.AddData("History", gsHistory)
            sCriTemp = GetCriTemp()
            If Len(sCriTemp) Then
                gclsDbWork.AddData("Vals", sCriTemp)
            End If
            gclsDbWork.AddUpdate()
        End If

        gClsSpe.G_ProgressProc(gsSpeCode, "")

    End Sub
	
	Private Function GetCriTemp() As String
		
		Dim nCtr1 As Short
		Dim nCtr2 As Short
		Dim nCtr3 As genmProperty
		Dim nCtr4 As Short
		Dim nCtr5 As Short
		Dim sTemp As String
		Dim aSpValue() As String
		Dim aSpValue2() As String
		
		GetCriTemp = ""
        sTemp = ""
		
        ' Any error jumps to L0 and returns an empty string, discarding the partial result. One
        ' example is an accepted entry with fewer than nine fields.
        On Error GoTo L0

        '行見出しを取得
        For nCtr2 = 0 To mnAlready
            If mcCtr(nCtr2, 1)(0) = CStr(13) Then
                Exit For
            End If
        Next

        '列のNUMBERについての検索
        For nCtr1 = 0 To mcCtr(nCtr2, 42).Count
            ' An entry is used only when it is non-empty and its condition evaluates true.
            If Len(mcCtr(nCtr2, 42)(nCtr1)) And GetToBln(ProcCalc(mcCtr(nCtr2, 42).FancyCondition(nCtr1))) Then
                aSpValue = Split(mcCtr(nCtr2, 42)(nCtr1), gsSep)
                ReDim aSpValue2(UBound(aSpValue))
                aSpValue2(3) = ProcCalc(aSpValue(3))
                ' Only entries whose evaluated code is exactly 13 characters long are written.
                ' nCtr4 counts written rows only, so skipped entries leave no gap in the row
                ' index.
                If Len(aSpValue2(3)) = 13 Then
                    nCtr5 = GetCtrNo(aSpValue(3))
                    nCtr3 = GetName2PropID(aSpValue(3))
                    ' When field 3 names another control's code property, that control's
                    ' properties 26–29 supply the default name, standard, unit and price. Fields
                    ' 4, 5, 6 and 8 override these defaults when non-empty.
                    If nCtr5 >= 0 And nCtr3 = genmProperty.ecCode Then
                        aSpValue2(4) = mcCtr(nCtr5, 26).TrueValue
                        aSpValue2(5) = mcCtr(nCtr5, 27).TrueValue
                        aSpValue2(6) = mcCtr(nCtr5, 28).TrueValue
                        aSpValue2(8) = mcCtr(nCtr5, 29).TrueValue
                    End If
                    If Len(aSpValue(4)) Then
                        aSpValue2(4) = ProcCalc(aSpValue(4))
                    End If
                    If Len(aSpValue(5)) Then
                        aSpValue2(5) = ProcCalc(aSpValue(5))
                    End If
                    If Len(aSpValue(6)) Then
                        aSpValue2(6) = ProcCalc(aSpValue(6))
                    End If
                    If Len(aSpValue(8)) Then
                        aSpValue2(8) = ProcCalc(aSpValue(8))
                    End If
                    If nCtr4 = 0 Then
                        ' Each row adds five items, each keyed by the 3-digit control number, the
                        ' 3-digit property ID, "1" and a 5-digit row index, then the value. For
                        ' header control 7 and row 1, every key starts with 007 and ends with
                        ' 100001. Only the very first item has no leading separator.
                        sTemp = VB6.Format(nCtr2, "000") & VB6.Format(genmProperty.ecCode, "000") & "1" & VB6.Format(nCtr4, "00000") & aSpValue2(3)
                    Else
                        sTemp = sTemp & gsSep & VB6.Format(nCtr2, "000") & VB6.Format(genmProperty.ecCode, "000") & "1" & VB6.Format(nCtr4, "00000") & aSpValue2(3)
                    End If
                    sTemp = sTemp & gsSep & VB6.Format(nCtr2, "000") & VB6.Format(genmProperty.eCName, "000") & "1" & VB6.Format(nCtr4, "00000") & aSpValue2(4)
                    sTemp = sTemp & gsSep & VB6.Format(nCtr2, "000") & VB6.Format(genmProperty.ecStand, "000") & "1" & VB6.Format(nCtr4, "00000") & aSpValue2(5)
                    sTemp = sTemp & gsSep & VB6.Format(nCtr2, "000") & VB6.Format(genmProperty.eCUnit, "000") & "1" & VB6.Format(nCtr4, "00000") & aSpValue2(6)
                    sTemp = sTemp & gsSep & VB6.Format(nCtr2, "000") & VB6.Format(genmProperty.eCPrice, "000") & "1" & VB6.Format(nCtr4, "00000") & aSpValue2(8)
                    nCtr4 = nCtr4 + 1
                End If
            End If
        Next
        GetCriTemp = sTemp
        Exit Function
L0:
        Err.Clear()
	End Function
	
	
	
	
	''' <summary>
	''' Removes every comma and keeps the other characters in order, so "1,234,567" becomes
	''' "1234567".
	''' </summary>
	Private Function GetZappi2002(ByVal sValue As String) As String
		
		Dim sTemp As String
		Dim sWork As String
		Dim nCtr As Short
		
		sTemp = ""
		For nCtr = 1 To sValue.Length
			sWork = Mid(sValue, nCtr, 1)
			If sWork <> "," Then
				sTemp = sTemp & sWork
			End If
		Next 
		GetZappi2002 = sTemp
		
	End Function
	
	''' <summary>
	''' Finds or creates a Cri entry with the given name, standard and unit, and returns its code
	''' through sCode. Price is not part of the match, so a matching existing entry keeps its stored
	''' prices.
	''' </summary>
	Private Sub AddCriNewData(ByRef sCode As String, ByRef sName As String, ByRef sStand As String, ByRef sUnit As String, ByRef sPrice As String)
		
		Dim sSQLFrom As String
		Dim bExist As Boolean
		
		sSQLFrom = ""
		sSQLFrom = sSQLFrom & "SELECT "
		sSQLFrom = sSQLFrom & "Code "
		sSQLFrom = sSQLFrom & "FROM "
		sSQLFrom = sSQLFrom & "Cri "
		sSQLFrom = sSQLFrom & "WHERE "
		' The range test compares strings. It orders codes correctly only because LEN limits
		' matches to 11-character codes.
		sSQLFrom = sSQLFrom & "[Code]>='00000017000' AND [Code]<='00000018999' "
		sSQLFrom = sSQLFrom & " AND LEN([Code])=11"
		
		If Len(sName) Then
			sSQLFrom = sSQLFrom & " AND [cName]='" & Replace(sName, "'", "''") & "'"
		Else
			' An empty argument matches either an empty string or NULL in the column.
			sSQLFrom = sSQLFrom & " AND ([cName]='' OR ISNULL([cName]))"
		End If
		If Len(sStand) Then
			sSQLFrom = sSQLFrom & " AND [cStand]='" & Replace(sStand, "'", "''") & "'"
		Else
			sSQLFrom = sSQLFrom & " AND ([cStand]='' OR ISNULL([cStand]))"
		End If
		If Len(sUnit) Then
			sSQLFrom = sSQLFrom & " AND [cUnit]='" & Replace(sUnit, "'", "''") & "'"
		Else
			sSQLFrom = sSQLFrom & " AND ([cUnit]='' OR ISNULL([cUnit]))"
		End If
		
        Using dt As DataTable = gclsDbCri.DataTable(sSQLFrom)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    bExist = True
                    sCode = CType(dt.Rows(0).Item("Code"), String)
                End If
            End If
        End Using

		If bExist = False Then
			
			sSQLFrom = ""
			sSQLFrom = sSQLFrom & "SELECT "
			sSQLFrom = sSQLFrom & "MAX(Code) AS MAXCODE "
			sSQLFrom = sSQLFrom & "FROM "
			sSQLFrom = sSQLFrom & "Cri "
			sSQLFrom = sSQLFrom & "WHERE "
			sSQLFrom = sSQLFrom & "[Code]>='00000017000' AND [Code]<='00000018999' "
			sSQLFrom = sSQLFrom & " AND LEN([Code])=11;"

            Using dt As DataTable = gclsDbCri.DataTable(sSQLFrom)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    If IsDBNull(dt.Rows(0).Item("MAXCODE")) Then
                        sCode = "00000017001"
                    Else
                        ' The next code adds one to the last five digits of the current maximum,
                        ' so 00000017042 gives 17043 and then 00000017043. An empty range starts
                        ' at 00000017001.
                        sCode = "000000" & VB6.Format(CInt(VB.Right(CType(dt.Rows(0).Item("MAXCODE"), String), 5)) + 1, "00000")
                    End If
                Else
                    sCode = "00000017001"
                End If
            End Using
			
			sSQLFrom = ""
			sSQLFrom = sSQLFrom & "INSERT INTO "
			sSQLFrom = sSQLFrom & "Cri "
			' Price1 is the given price and Price2 is 80% of it rounded down, so 1250 gives 1250
			' and 1000. Price3 to Price10 are set to 0.
			sSQLFrom = sSQLFrom & "(Code,cName,cStand,cUnit,Price1,Price2,Price3,Price4," & " Price5,Price6,Price7,Price8,Price9,Price10) " & "VALUES " & "('" & sCode & "','" & Replace(sName, "'", "''") & "','" & Replace(sStand, "'", "''") & "','" & Replace(sUnit, "'", "''") & "'," & CStr(Val(sPrice)) & "," & CStr(Int(Val(sPrice) * 0.8)) & ",0,0,0,0,0,0,0,0);"
			
			gclsDbCri.Execute(sSQLFrom)
			
		End If
		
	End Sub

End Class

' Rebuilds the form's controls from a saved history string and re-evaluates conditional control
' properties. SetHistory parses the string into per-control records, writes their conditions and
' values into the mcCtr table, fills form-level settings and argument slots from negative control
' numbers, then pushes each value onto its control and resizes the form. SetCtrProp evaluates
' every condition of one control property with ProcCalc, records the outcomes in mcCtr, applies
' the values whose condition holds and resets the control's selection. RefreshRank reads the
' harbor level stored in a history and, when it differs from the current one, reruns SetCtrProp
' for properties whose conditions or values mention RANK or COEFFI. IsUsedRank reports whether any
' held entry mentions them, and mnAlready, set in SetHistory, bounds the control loops of both.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class formSpe
	Inherits System.Windows.Forms.Form
	
	'----------------------------------------------------------------------------------
	'   コントロールロード時のプロシージャ
	'----------------------------------------------------------------------------------
	
	Public Sub SetHistory(ByRef sHistory As String)
		' Each gsSep-separated record holds the control number in characters 1-3, the property id
		' in 4-6, the condition flag in 7, the entry index in 8-12 and the value after that. For
		' example "012003100002Hello" gives control 12, property 3, condition True, index 2 and
		' value "Hello".
		Dim vValue As Object
		Dim bCheck As Boolean
		Dim bCondition() As Boolean
		Dim eType As genmControl
		Dim eProp As genmProperty
		Dim eProperty() As genmProperty
		Dim p As Short
		Dim i As Short
		Dim nVal As Short
		Dim iCtrNo() As Short
		Dim iPicNo() As Short
		Dim vHistory() As Object
		Dim sLine() As String
		Dim nLines As Short
		Dim nParams As Short
		
		On Error GoTo ErrorHandler
		
		gsProcName = "formSpe.SetHistory"
		
		Call gClsSpe.G_ProgressProc(gsSpeCode, "履歴からコントロールをロード中...")
		
		' Stays True for the whole load; both the normal exit and the error handler set it back to
		' False.
		mbEventPass = True
		
		sLine = Split(sHistory, gsSep)
        ' nLines is the last index, one less than the record count; an empty history still yields
        ' one empty record.
        nLines = UBound(sLine)
		
		ReDim iCtrNo(nLines)
		ReDim iPicNo(nLines)
		ReDim bCondition(nLines)
		ReDim eProperty(nLines)
		ReDim vHistory(nLines)
		
        For i = 0 To nLines
            ' Left, Mid and Right need at least 12 characters, so a shorter record, an empty
            ' history included, fails a conversion and lands in ErrorHandler.
            iCtrNo(i) = VB.Left(sLine(i), 3) 'コントロール番号
            eProperty(i) = CShort(Mid(sLine(i), 4, 3))
            bCondition(i) = CBool(Mid(sLine(i), 7, 1))
            iPicNo(i) = CStr(Mid(sLine(i), 8, 5))
            ' The value is whatever follows the 3+3+1+5 = 12 header characters, so it may itself
            ' be empty.
            vHistory(i) = VB.Right(sLine(i), Len(sLine(i)) - 3 - 3 - 1 - 5)
            ' Integer-like properties turn a blank value into 0 through ThatsNullInt and flag-like
            ' properties become Boolean through GetToBln; every other property keeps its text.
            Select Case eProperty(i)
                Case genmProperty.eType, genmProperty.eNo, genmProperty.eListIndex, genmProperty.eValue, genmProperty.eMaxBytes, genmProperty.eLines
                    vHistory(i) = ThatsNullInt(vHistory(i), 0)
                Case genmProperty.eNumOnly, genmProperty.eVisible, genmProperty.eTitleBold, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.eLocked
                    vHistory(i) = GetToBln(vHistory(i))
            End Select
        Next i
		
		' This pass only fills data; negative control numbers carry form-level settings instead of
		' control properties, and -1 and -2 are read but ignored.
		nParams = 0
        For i = 0 To nLines
            Select Case iCtrNo(i)
                Case -1, -2
                Case -3
                    gsParentCode = vHistory(i)
                Case -4
                    ' Each -4 record takes the next mvArgv slot, so argument order follows the
                    ' order of the records in the history.
                    mvArgv(nParams) = vHistory(i)
                    nParams = nParams + 1
                Case -5
                    gbMakeVals = vHistory(i)
                Case -6
                    mbUsedHarborLevel = vHistory(i)
                Case Is >= 0
                    ' Conditions and values go into mcCtr before any control is touched, so the
                    ' option-box rebuild below can read every entry of a control, including
                    ' entries recorded later in the string.
                    mcCtr(iCtrNo(i), eProperty(i)).RealCondition(iPicNo(i)) = bCondition(i)
                    mcCtr(iCtrNo(i), eProperty(i)).RealValue(iPicNo(i)) = vHistory(i)
            End Select
            
        Next i
		
        ' Slots not filled by -4 records are blanked, so nothing held in them before this call
        ' survives.
        For nVal = nParams To UBound(mvArgv)
            mvArgv(nVal) = ""
        Next nVal
		
		' mnAlready is the highest first index of mcCtr and bounds the control loops of
		' RefreshRank and IsUsedRank.
		mnAlready = VB.UBound(mcCtr, 1)
		
        ' This pass applies the stored values in record order; eType and eProp carry over between
        ' iterations, holding the last type record seen and the previous record's property.
        For i = 0 To nLines
            
            If iCtrNo(i) >= 0 Then
				
                If eProperty(i) = genmProperty.eType Then
                    eType = vHistory(i)
                    ' A type value of 13 or more ends the pass, so no record after it reaches a
                    ' control.
                    If eType >= 13 Then
                        Exit For
                    End If
                End If
				
                vValue = GetCtrNo2Object(iCtrNo(i), eProperty(i))
				
                If Not vValue Is Nothing Then
                    ' An option box's item list is rebuilt from every entry of mcCtr(control, 2),
                    ' 0 to Count inclusive: entries whose condition held show their stored value,
                    ' the others show a fresh ProcCalc result and are disabled, and ItemData keeps
                    ' each entry's index.
                    If eType = genmControl.eOptionBox And eProperty(i) = genmProperty.eItem Then
                        'UPGRADE_WARNING: オブジェクト vValue のメソッド Clear に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                        vValue.Clear()
                        For p = 0 To mcCtr(iCtrNo(i), 2).Count
                            If mcCtr(iCtrNo(i), 2).RealCondition(p) Then
                                'UPGRADE_WARNING: オブジェクト vValue のメソッド AddItem に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                                vValue.AddItem(mcCtr(iCtrNo(i), 2).RealValue(p))
                            Else
                                'UPGRADE_WARNING: オブジェクト vValue のメソッド AddItem に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                                vValue.AddItem(ProcCalc(mcCtr(iCtrNo(i), 2)(p)))
                                'UPGRADE_WARNING: オブジェクト vValue のメソッド ItemEnabled に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                                vValue.ItemEnabled(p) = False
                            End If
                            'UPGRADE_WARNING: オブジェクト vValue のプロパティ ItemData の設定に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                            vValue.ItemData(p) = p
                        Next p
                    Else
                        ' bCheck is True only for the first record of a run of records with the
                        ' same item or grid-item property, because eProp holds the previous
                        ' record's property; for other properties it keeps whatever it last held.
                        If eProperty(i) = genmProperty.eItem Or eProperty(i) = genmProperty.eGridItem Then
                            bCheck = CBool(eProp <> eProperty(i))
                        End If
                        Call SetObject(iCtrNo(i), vValue, eProperty(i), iPicNo(i), bCheck, vHistory(i), Nothing)
                    End If
                End If
            End If
            
            eProp = eProperty(i)
        Next i
		
		' Layout is recalculated once, after all controls are filled, and gsHistory then records
		' the string that was loaded.
		Call ResizeMe()
		
		gsHistory = sHistory
		
		mbEventPass = False
		
		Call gClsSpe.G_ProgressProc(gsSpeCode, "")
		
		Exit Sub
		
ErrorHandler: 
		' The error number is shown as five digits, so 13 becomes 00013, next to the routine name
		' last stored in gsProcName.
		MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, gsProcName & " : ERROR : " & VB6.Format(Err.Number, "00000"))
		mbEventPass = False
		Call gClsSpe.G_ProgressProc(gsSpeCode, "")
	End Sub
	
	''' <summary>
	''' Recomputes one property of one control: each condition index from 0 to Count is evaluated
	''' with ProcCalc and stored in RealCondition, and for a true condition the evaluated expression
	''' becomes RealValue and goes to SetObject. bNoCondition is passed as True only for the first
	''' entry applied and as False after that.
	''' </summary>
	Private Sub SetCtrProp(ByRef nCtrNo As Short, ByRef eProperty As genmProperty)
        Dim bNoCondition As Boolean
        Dim bAnyCondition As Boolean
		Dim bCondition As Boolean
		Dim vDefaultValue, vValue As Object
		Dim vNewValue As Object
		Dim p As Short
		Dim c As Short
		Dim bChanged As Boolean
		
		On Error GoTo ErrorHandler
		
		gsProcName = "formSpe.SetCtrProp"
		
		If gbStaffMode Then
			Call gClsSpe.G_ProgressProc(gsSpeCode, "コントロール" & CStr(nCtrNo) & "の" & GetPropertyIdToName(eProperty) & "を設定中...")
		Else
			Call gClsSpe.G_ProgressProc(gsSpeCode, "コントロール" & CStr(nCtrNo) & "を設定中...")
		End If
		
		bNoCondition = True
		
		'UPGRADE_WARNING: オブジェクト Let を設定する vValue に注意してください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		vValue = GetCtrNo2Object(nCtrNo, eProperty)
		
		'UPGRADE_WARNING: オブジェクト vDefaultValue のベース値を解決できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		vDefaultValue = mcCtr(nCtrNo, eProperty).TrueValue
		
        ' The default comes from TrueValue before the loop so that it can be restored when no
        ' condition holds.
        For c = 0 To mcCtr(nCtrNo, eProperty).Count
			
			bCondition = GetToBln(ProcCalc(mcCtr(nCtrNo, eProperty).FancyCondition(c)))
			
			bAnyCondition = bAnyCondition Or bCondition
            mcCtr(nCtrNo, eProperty).RealCondition(c) = bCondition
			
			If bCondition Then
                vNewValue = ProcCalc(mcCtr(nCtrNo, eProperty)(c))
                ' An empty expression never overwrites a RealValue that is already filled, such as
                ' one written by SetHistory; otherwise the evaluated result is stored, even when
                ' it is empty.
                If Not (Len(mcCtr(nCtrNo, eProperty)(c)) = 0 And Len(mcCtr(nCtrNo, eProperty).RealValue(c)) > 0) Then
                    'UPGRADE_WARNING: オブジェクト mcCtr() のベース値を解決できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
                    mcCtr(nCtrNo, eProperty).RealValue(c) = vNewValue
                End If
				
			End If
			
			' Only entries with a non-empty expression touch the control; bChanged is set for a
			' true condition even when the control object is Nothing.
			If Len(mcCtr(nCtrNo, eProperty)(c)) > 0 Then
                If bCondition Then
                    '条件有り
                    If Not vValue Is Nothing Then
                        Call SetObject(nCtrNo, vValue, eProperty, c, bNoCondition, vNewValue, vDefaultValue)
                        bNoCondition = False
                    End If
                    bChanged = True
				ElseIf Not vValue Is Nothing Then 
					
					' In an option box's item list a false entry is still listed, as a disabled
					' item with a freshly computed caption and its index c as ItemData; the list
					' is cleared only before the first entry applied.
					If TypeOf vValue Is userOptionBox Then
						
						If eProperty = genmProperty.eItem Then
							
							If bNoCondition Then
								'UPGRADE_WARNING: オブジェクト vValue のメソッド Clear に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
								vValue.Clear()
							End If
                            vValue.AddItem(ProcCalc(mcCtr(nCtrNo, 2)(c)))
                            'UPGRADE_WARNING: オブジェクト vValue のメソッド ItemEnabled に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
							vValue.ItemEnabled(c) = False
							'UPGRADE_WARNING: オブジェクト vValue のプロパティ ItemData の設定に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
							vValue.ItemData(c) = c
							
							bNoCondition = False
							bChanged = True
						End If
						
					End If
					
				End If
			End If
			
		Next c
		
		' When no condition held, entry 0 falls back to the TrueValue read before the loop.
		If Not bAnyCondition Then
            mcCtr(nCtrNo, eProperty).RealValue(0) = vDefaultValue
        End If
		
		
		' After a change the selection is reset: an option box selects its first enabled item, a
		' C1FlexGrid sets column 0 of its first non-fixed row to True, any other control with
		' items selects index 0, a grid-item control goes to row 0 and then to row 1 if it has
		' more than one row, and every other property is redrawn by RefreshCtr.
		If bChanged Then
            Select Case eProperty
                Case genmProperty.eItem
                    If TypeOf vValue Is userOptionBox Then
                        For p = 0 To vValue.ListCount - 1
                            If vValue.ItemEnabled(p) Then
                                'UPGRADE_WARNING: オブジェクト vValue のプロパティ ListIndex の設定に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                                vValue.ListIndex = p
                                Exit For
                            End If
                        Next
					ElseIf TypeOf vValue Is C1.Win.C1FlexGrid.C1FlexGrid Then 
						Dim flxGrid As C1.Win.C1FlexGrid.C1FlexGrid = vValue
						flxGrid(flxGrid.Rows.Fixed, 0) = True
					ElseIf vValue.Items.Count > 0 Then 
                            'UPGRADE_WARNING: オブジェクト vValue のプロパティ SelectedIndex の設定に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                            vValue.SelectedIndex = 0
                    End If
                Case genmProperty.eGridItem
                    'UPGRADE_WARNING: オブジェクト vValue のプロパティ Row の設定に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                    vValue.Row = 0
                    'UPGRADE_WARNING: オブジェクト vValue のプロパティ Row の設定に関する問題をすべて解決するにはクリックしてください。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
                    If vValue.Rows.Count > 1 Then vValue.Row = 1
                Case Else
                    Call RefreshCtr(nCtrNo, eProperty)
            End Select
		End If
		
		Call gClsSpe.G_ProgressProc(gsSpeCode, "")
		
		Exit Sub
		
ErrorHandler: 
		' Unlike in SetHistory, this handler leaves the progress text as it was.
		MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, gsProcName & " : ERROR : " & VB6.Format(Err.Number, "00000"))
	End Sub
	
	''' <summary>
	''' Re-evaluates rank-dependent properties when the harbor level saved in a history differs from
	''' the current GN_HarborLevel; there is no error handler here, so any error passes to the
	''' caller.
	''' </summary>
	Public Sub RefreshRank(ByRef sHistory As String)
		
		Dim eProp As genmProperty
		Dim iLen As Short
		Dim p As Short
		Dim nHarborLv As Short
		Dim bCtr As Boolean
		
		gsProcName = "formSpe.M_RefreshRank"
		
		Call gClsSpe.G_ProgressProc(gsSpeCode, "港湾ランクを更新中...")
		
		' InStr gives the separator's position, and the offset 3+3+1+5+1 = 13 skips a
		' one-character separator and the 12-character header to the value's first character, so a
		' separator at 40 means character 53 is read. A -06 record at the very start of the
		' string, with no separator before it, is not found.
		iLen = InStr(sHistory, gsSep & "-06")
        If iLen Then
            nHarborLv = CShort(Mid(sHistory, iLen + 3 + 3 + 1 + 5 + 1, 1))
        End If
		
        ' A missing record or a level of 0 leaves nHarborLv at 0, so nothing is refreshed; only
        ' one digit of the level is read.
        If nHarborLv Then
            If nHarborLv <> GN_HarborLevel() Then
                bCtr = True
            End If
        End If
		
		If bCtr Then
			
            ' Controls whose property-1 entry 0 is 12 or 13 are skipped; for the others every
            ' property order from eType through 45 is visited, mapped through gePropertyOrder.
            For p = 0 To mnAlready
                If mcCtr(p, 1)(0) <> CStr(12) And mcCtr(p, 1)(0) <> CStr(13) Then
                    eProp = genmProperty.eType

                    Do
                        iLen = mcCtr(p, gePropertyOrder(eProp)).Count
                        ' Entries are scanned from Count down to 0; the first one that needs a
                        ' refresh calls SetCtrProp once for the whole property, and the scan then
                        ' moves to the next property.
                        Do While Not iLen < 0
                            ' bCtr, which held the level-change result, is reused as the per-entry
                            ' flag and cleared for each entry.
                            bCtr = False
                            ' A refresh is needed when a condition mentioning RANK or COEFFI now
                            ' evaluates differently from RealCondition, or when an entry whose
                            ' condition held has an expression mentioning either word.
                            If Not bCtr And InStr(mcCtr(p, gePropertyOrder(eProp)).FancyCondition(iLen), "RANK") Then
                                If Not ProcCalc(mcCtr(p, gePropertyOrder(eProp)).FancyCondition(iLen)) = mcCtr(p, gePropertyOrder(eProp)).RealCondition(iLen) Then
                                    bCtr = True
                                End If
                            End If
                            If Not bCtr And InStr(mcCtr(p, gePropertyOrder(eProp)).FancyCondition(iLen), "COEFFI") Then
                                If Not ProcCalc(mcCtr(p, gePropertyOrder(eProp)).FancyCondition(iLen)) = mcCtr(p, gePropertyOrder(eProp)).RealCondition(iLen) Then
                                    bCtr = True
                                End If
                            End If
                            If Not bCtr And mcCtr(p, gePropertyOrder(eProp)).RealCondition(iLen) Then
                                If InStr(mcCtr(p, gePropertyOrder(eProp))(iLen), "RANK") Then bCtr = True
                            End If
                            If Not bCtr And mcCtr(p, gePropertyOrder(eProp)).RealCondition(iLen) Then
                                If InStr(mcCtr(p, gePropertyOrder(eProp))(iLen), "COEFFI") Then bCtr = True
                            End If
                            
                            If bCtr Then
                                Call SetCtrProp(p, gePropertyOrder(eProp))
                                Exit Do
                            End If
                            iLen = iLen - 1
                        Loop
                        eProp = CShort(eProp) + 1
                    Loop While CShort(eProp) <= 45
                    
                End If
            Next
		End If
		Call gClsSpe.G_ProgressProc(gsSpeCode, "")
	End Sub
	
	''' <summary>
	''' Returns True as soon as any entry whose stored condition holds mentions RANK or COEFFI in
	''' its condition or its expression; otherwise the default result, False, is returned.
	''' </summary>
	Private Function IsUsedRank() As Boolean
		
		Dim eProp As genmProperty
		Dim iLen As Short
		Dim p As Short
		
		For p = 0 To mnAlready
			
			' Unlike in RefreshRank, the first control whose property-1 entry 0 is 12 or 13 ends
			' the scan of all later controls instead of being skipped.
			If mcCtr(p, 1)(0) = CStr(12) Or mcCtr(p, 1)(0) = CStr(13) Then Exit For
			
			eProp = genmProperty.eType

            Do

                ' Entries are checked in ascending order, 0 to Count inclusive, using only the
                ' state stored in RealCondition without evaluating any condition again.
                For iLen = 0 To mcCtr(p, gePropertyOrder(eProp)).Count
                    If mcCtr(p, gePropertyOrder(eProp)).RealCondition(iLen) Then
                        If InStr(mcCtr(p, gePropertyOrder(eProp)).FancyCondition(iLen), "RANK") Then
                            IsUsedRank = True
                            Exit Function
                        End If
                        If InStr(mcCtr(p, gePropertyOrder(eProp)).FancyCondition(iLen), "COEFFI") Then
                            IsUsedRank = True
                            Exit Function
                        End If
                        If InStr(mcCtr(p, gePropertyOrder(eProp))(iLen), "RANK") Then
                            IsUsedRank = True
                            Exit Function
                        End If
                        If InStr(mcCtr(p, gePropertyOrder(eProp))(iLen), "COEFFI") Then
                            IsUsedRank = True
                            Exit Function
                        End If
                    End If
                Next iLen
                eProp = CShort(eProp) + 1
            Loop While CShort(eProp) <= 45
		Next p
		
	End Function
End Class

' Keeps the form's dynamically built controls in step with their property table mcCtr, which is
' indexed by control number and property. When the user edits a text box, combo box or check box,
' its handler writes the new value into every slot of that property and calls RefreshCtr.
' RefreshCtr walks the property's Link list of dependent control/property pairs. For each
' dependent whose conditions or values reference the changed property through "$ctr.prop" tokens,
' it calls SetCtrProp again. RefreshArgv does the same for "ARGVn" tokens when the argument vector
' changes, and command buttons copy ten answers back from child forms. The handlers share
' mnAlready, the mbEventPass re-entry guard and gsProcName.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class formSpe
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Stores a new argument vector and re-applies every created control property whose conditions
	''' or values mention an ARGV token.
	''' </summary>
	Public Sub RefreshArgv(ByRef vArgv As Object)
		
		Dim n As Short
		Dim now As Short
		Dim nCtr As Short
		Dim i As Short
		Dim bListed As Boolean
		Dim ePropety As genmProperty
		
		
		gsProcName = "formSpe.RefreshArgv"
		
        ' Copies the new arguments first, so the ProcCalc calls below evaluate conditions against
        ' the new values.
        For nCtr = 0 To UBound(vArgv)
            mvArgv(nCtr) = vArgv(nCtr)
        Next 
        ' nCtr continues from the slot after the last argument copied. For example, if
        ' UBound(vArgv) is 2, slots 0 to 2 are filled and slots 3 to UBound(mvArgv) are cleared,
        ' so no stale argument survives.
        For nCtr = nCtr To UBound(mvArgv)
            mvArgv(nCtr) = ""
        Next 
		
		' Controls whose type code is 12 or 13 are skipped entirely.
		For now = 0 To mnAlready
            If mcCtr(now, genmProperty.eControl)(0) <> CStr(12) And mcCtr(now, genmProperty.eControl)(0) <> CStr(13) Then
                For ePropety = genmProperty.eType To genmProperty.eHistory
                    ' Count is an inclusive upper bound, so slots run from Count down to 0.
                    For n = mcCtr(now, gePropertyOrder(ePropety)).Count To 0 Step -1
                        bListed = False
                        For i = 0 To UBound(vArgv)
                            ' A slot is flagged when its condition mentions an argument and
                            ' re-evaluating it gives a different result from the stored
                            ' RealCondition, meaning the condition has flipped.
                            If InStr(mcCtr(now, gePropertyOrder(ePropety)).FancyCondition(n), "ARGV" & CStr(i)) <> 0 Then
                                If Not (ProcCalc(mcCtr(now, gePropertyOrder(ePropety)).FancyCondition(n)) = mcCtr(now, gePropertyOrder(ePropety)).RealCondition(n)) Then
                                    bListed = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' If no condition flipped but this slot's condition currently holds, the
                        ' slot is still flagged when its value text mentions an argument, because
                        ' the value itself must be recomputed.
                        If (Not bListed) And mcCtr(now, gePropertyOrder(ePropety)).RealCondition(n) Then
                            For i = 0 To UBound(vArgv)
                                If InStr(mcCtr(now, gePropertyOrder(ePropety))(n), "ARGV" & CStr(i)) <> 0 Then
                                    bListed = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bListed Then
                            ' One SetCtrProp call re-applies the whole property, so scanning stops
                            ' at the first flagged slot.
                            Call SetCtrProp(now, gePropertyOrder(ePropety))
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
	End Sub
	
	
	''' <summary>
	''' Propagates a change in one property of control nCtrNoOya to every control property listed in
	''' its Link string.
	''' </summary>
	Friend Sub RefreshCtr(ByRef nCtrNoOya As Short, ByRef ePropertyOya As genmProperty)
		
		Dim nTop As Short
		Dim nCtr As Short
		Dim ePropety As genmProperty
		Dim bNOya As Boolean
		Dim nCtrNo As Short
		Dim i As Short
		Dim nCount As Short
		Dim sMatch(5) As String
		
		' Builds the tokens that dependents use to reference the changed value. A change to eNo or
		' eListIndex also matches references to eText (three tokens, nCount 2). The code-group
		' case matches six tokens, filling all of sMatch(0 to 5). Any other property matches only
		' itself.
		Select Case ePropertyOya
			Case genmProperty.eNo, genmProperty.eListIndex
				nCount = 2
				sMatch(0) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.eNo)
				sMatch(1) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.eListIndex)
				sMatch(2) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.eText)
			Case genmProperty.ecCode, genmProperty.eCName, genmProperty.ecStand, genmProperty.eCUnit, genmProperty.eCPrice
				nCount = 5
				sMatch(0) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.efCode)
				sMatch(1) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.efName)
				sMatch(2) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.efStand)
				sMatch(3) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.efUnit)
				sMatch(4) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.efPrice)
                sMatch(5) = "$" & CStr(nCtrNoOya) & "." & CStr(genmProperty.eMulti)
			Case Else
				nCount = 0
				sMatch(0) = "$" & CStr(nCtrNoOya) & "." & CStr(ePropertyOya)
		End Select
		
		gsProcName = "formSpe.RefreshCtr"
		
		' Link is a run of 6-character entries: a 3-digit control number followed by a 3-digit
		' property number. For example, "003012007004" names control 3 property 12, then control 7
		' property 4.
		Dim sLink As String = mcCtr(nCtrNoOya, ePropertyOya).Link
		For nTop = 1 To Len(sLink) Step 6
			bNOya = False
			nCtrNo = CShort(Mid(sLink, nTop, 3))
			ePropety = CShort(Mid(sLink, nTop + 3, 3))
			' bNOya is reset once per link entry. Once a slot sets it, the refresh below runs and
			' the loop exits.
			For nCtr = mcCtr(nCtrNo, ePropety).Count To 0 Step -1
				For i = 0 To nCount
					If InStr(mcCtr(nCtrNo, ePropety).FancyCondition(nCtr), sMatch(i)) <> 0 Then
						If ProcCalc(mcCtr(nCtrNo, ePropety).FancyCondition(nCtr)) <> (mcCtr(nCtrNo, ePropety).RealCondition(nCtr)) Then
							bNOya = True
							Exit For
						End If
					End If
				Next 
				' Same two-step test as RefreshArgv: first a referenced condition that flipped,
				' then, if the condition holds, a value that references a token.
				If (Not bNOya) And mcCtr(nCtrNo, ePropety).RealCondition(nCtr) Then
					For i = 0 To nCount
						If InStr(mcCtr(nCtrNo, ePropety)(nCtr), sMatch(i)) <> 0 Then
							bNOya = True
						End If
					Next 
				End If
				' Dependents numbered above mnAlready have not been created yet, so they are left
				' alone.
				If ((bNOya) And (nCtrNo <= mnAlready)) Then
					Call SetCtrProp(nCtrNo, ePropety)
					Exit For
				End If
			Next 
		Next 
	End Sub
	
	
	''' <summary>
	''' Finds the on-screen object for a control number and property. It uses the control's type and
	''' its position among earlier controls.
	''' </summary>
	Private Function GetCtrNo2Object(ByRef nCtrNo As Short, ByRef eProperty As genmProperty) As Object
		
		Dim nCtr As Short
		Dim eControl As genmControl
		Dim eControlNo As genmControl
		Dim ctrNo As Short
		Dim ctrNoAll As Short
		Dim ctrNoFrame As Short
		
		gsProcName = "formSpe.GetCtrNo2Object"
		
		GetCtrNo2Object = Nothing
		eControlNo = CShort(mcCtr(nCtrNo, genmProperty.eControl)(0))
		ctrNo = 1
		ctrNoAll = 1
		ctrNoFrame = 0
		' Counts over controls 1 to nCtrNo-1. For example, with control 1 a frame, control 2 a
		' text box, control 3 a frame and nCtrNo 4 a text box, ctrNoFrame is 2, ctrNo is 2 and
		' ctrNoAll is 4. The label index ctrNoAll - ctrNoFrame is then 2.
		For nCtr = 1 To nCtrNo - 1
			eControl = CShort(mcCtr(nCtr, genmProperty.eControl)(0))
			If eControl = genmControl.eFrame Then
				ctrNoFrame = ctrNoFrame + 1
			End If
			If eControl = eControlNo Then
				ctrNo = ctrNo + 1
			End If
			ctrNoAll = ctrNoAll + 1
		Next 
		
		
		Select Case eProperty
			' Answer, other and history properties have no visible object, so the result stays
			' Nothing.
			Case genmProperty.eAns1, genmProperty.eAns2, genmProperty.eAns3, genmProperty.eAns4, genmProperty.eAns5, genmProperty.eAns6, genmProperty.eAns7, genmProperty.eAns8, genmProperty.eAns9, genmProperty.eAns10, genmProperty.eOther, genmProperty.eOther2, genmProperty.eHistory
			Case genmProperty.eTitleBold, genmProperty.eLimit
				' Title, head, hip and info labels are numbered by position among non-frame
				' controls. An index beyond the label array's UBound returns Nothing instead of
				' raising an error.
				If ctrNoAll - ctrNoFrame <= lblTitle.UBound Then
					GetCtrNo2Object = lblTitle.Item(ctrNoAll - ctrNoFrame)
				End If
			Case genmProperty.eHeadBold, genmProperty.eHead
				If ctrNoAll - ctrNoFrame <= lblHead.UBound Then
					GetCtrNo2Object = lblHead.Item(ctrNoAll - ctrNoFrame)
				End If
			Case genmProperty.eHip
				If ctrNoAll - ctrNoFrame <= lblHip.UBound Then
					GetCtrNo2Object = lblHip.Item(ctrNoAll - ctrNoFrame)
				End If
			Case genmProperty.eInfo1
				If ctrNoAll - ctrNoFrame <= lblInfo1.UBound Then
					GetCtrNo2Object = lblInfo1.Item(ctrNoAll - ctrNoFrame)
				End If
			Case genmProperty.eTitle
				' For a frame, its title label is chosen by frame ordinal instead of by non-frame
				' position.
				If eControlNo = genmControl.eFrame Then
					If ctrNoFrame + 1 <= lblFraTitle.UBound Then
						GetCtrNo2Object = lblFraTitle.Item(ctrNoFrame + 1)
					End If
				Else
					If ctrNoAll - ctrNoFrame <= lblTitle.UBound Then
						GetCtrNo2Object = lblTitle.Item(ctrNoAll - ctrNoFrame)
					End If
				End If
			Case genmProperty.eInfo2
				If eControlNo = genmControl.eFrame Then
					If ctrNo <= lblFraTitle.UBound Then
						GetCtrNo2Object = lblFraTitle.Item(ctrNo)
					End If
				Else
					If ctrNoAll - ctrNoFrame <= lblTitle.UBound Then
						GetCtrNo2Object = lblTitle.Item(ctrNoAll - ctrNoFrame)
					End If
				End If
			Case Else
				' All other properties map to the control itself, found by ordinal within its own
				' type's array. A type not listed here returns Nothing.
				Select Case eControlNo
					Case genmControl.eFrame
						GetCtrNo2Object = fra(ctrNo)
					Case genmControl.eCboList
                        GetCtrNo2Object = cboList.Item(ctrNo)
					Case genmControl.eCboText
                        GetCtrNo2Object = cboText.Item(ctrNo)
					Case genmControl.eOptionBox
						GetCtrNo2Object = userOpt(ctrNo)
					Case genmControl.eTextBox
                        GetCtrNo2Object = txt.Item(ctrNo)
					Case genmControl.eLabel
                        GetCtrNo2Object = lbl.Item(ctrNo)
					Case genmControl.eCheckBox
                        GetCtrNo2Object = chk.Item(ctrNo)
					Case genmControl.eForm
						GetCtrNo2Object = Me
					Case genmControl.eListBox
                        GetCtrNo2Object = lst.Item(ctrNo)
					Case genmControl.eGrid
						GetCtrNo2Object = gridCri(ctrNo)
					Case genmControl.eCommandButton
						GetCtrNo2Object = cmd.Item(ctrNo)
				End Select
		End Select
		
	End Function
	
	
	''' <summary>
	''' When focus leaves a numeric-only text box, rounds its text value to the control's decimal
	''' setting and stores the rounded value in every eText slot.
	''' </summary>
	Private Sub txt_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txt.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
		Dim Index As Short
		Dim nTop As Short
		Dim nCtrNo As Short
		Dim sDecimal As String
		Index = txt.GetIndex(eventSender)
		
		gsProcName = "formSpe.txt_Validate"
		
        nCtrNo = CShort(txt.Item(Index).Tag)
        If GetToBln(mcCtr(nCtrNo, genmProperty.eNumOnly).TrueValue) Then
            sDecimal = mcCtr(nCtrNo, genmProperty.eText).TrueValue
            sDecimal = ProcRoundValue(sDecimal, mcCtr(nCtrNo, genmProperty.eDecimal).TrueValue)
            For nTop = 0 To mcCtr(nCtrNo, genmProperty.eText).Count
                mcCtr(nCtrNo, genmProperty.eText).RealValue(nTop) = sDecimal
            Next nTop
            ' The box is only reassigned when the text differs, since assigning Text raises
            ' TextChanged and reruns the dependent refresh.
            If txt.Item(Index).Text <> sDecimal Then
                txt.Item(Index).Text = sDecimal
            End If
        End If
		' Cancel is passed back unchanged, so validation never keeps focus in the box.
		eventArgs.Cancel = Cancel
    End Sub
	
	
	''' <summary>
	''' Returns the key code if it is a control character (0 to 10), a digit or a period, and 0
	''' otherwise.
	''' </summary>
	Private Function TenKeyOnly(ByRef KeyAscii As Short, ByRef cTextBox As System.Windows.Forms.Control) As Short
		
		Dim bOK As Boolean
		
		Select Case KeyAscii
			Case 0 To 10 ' 制御文字
				bOK = True
			Case Asc("0") To Asc("9")
				bOK = True
			' The minus case sets nothing, so "-" is returned as 0 like any other rejected key.
			Case Asc("-")
			Case Asc(".")
				bOK = True
		End Select
		
		If bOK Then
			TenKeyOnly = KeyAscii
		End If
		
		
	End Function
	
	
	''' <summary>
	''' For numeric-only text boxes, filters keystrokes through TenKeyOnly. A result of 0 marks the
	''' key handled so it is not inserted.
	''' </summary>
	Private Sub txt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txt.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short
		Dim nCtrNo As Short
		Index = txt.GetIndex(eventSender)
		
        nCtrNo = CShort(txt.Item(Index).Tag)
		If GetToBln(mcCtr(nCtrNo, genmProperty.eNumOnly).TrueValue) Then
            KeyAscii = TenKeyOnly(KeyAscii, txt.Item(Index))
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
		If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub
	
	
	''' <summary>
	''' Same keystroke filtering as txt_KeyPress, applied to combo boxes that accept typed text.
	''' </summary>
	Private Sub cboText_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboText.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short
		Dim nCtrNo As Short
		
		Index = cboText.GetIndex(eventSender)
		
        nCtrNo = CShort(cboText.Item(Index).Tag)
        If GetToBln(mcCtr(nCtrNo, genmProperty.eNumOnly).TrueValue) Then
            KeyAscii = TenKeyOnly(KeyAscii, cboText.Item(Index))
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
	
    ''' <summary>
    ''' Normalises numeric-only input, stores the text in every eText slot, then refreshes its
    ''' dependents.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txt.TextChanged
        Dim bSelect As Boolean
        Dim bPass As Boolean
        Dim n As Short
        Dim nPoint As Short
        Dim nRight As Short
        Dim index As Short
        Dim nCtrNo As Short
        Dim nTop As Short
        Dim sCheck As String
        Dim nCursor As Short
        index = txt.GetIndex(eventSender)

        gsProcName = "formSpe.txt_Change"

        ' mbEventPass is set while this form assigns Text itself, so those assignments are not
        ' processed again.
        If mbEventPass Then
            Exit Sub
        End If
        nCtrNo = CShort(txt.Item(index).Tag)
        sCheck = txt.Item(index).Text
        nCursor = txt.Item(index).SelectionStart
        If GetToBln(mcCtr(nCtrNo, genmProperty.eNumOnly).TrueValue) Then
            ' Non-numeric text is cut back from the right until what remains is numeric. For
            ' example, "12a" becomes "12". If nothing numeric remains, n ends at 0 and bPass is
            ' set.
            If sCheck <> "." And (Not IsNumeric(sCheck)) Then
                For n = Len(sCheck) To 1 Step -1
                    sCheck = Strings.Left(sCheck, n - 1)
                    If IsNumeric(sCheck) Then
                        Exit For
                    End If
                Next
                If n <= 0 Then bPass = True
            End If
            ' The units digit of the decimal setting is the allowed number of fraction digits.
            ' With setting 2, "3.456" has 3 digits after the point and is cut to Left(s, 5-3+2),
            ' giving "3.45".
            nRight = GetInNum(mcCtr(nCtrNo, genmProperty.eDecimal).TrueValue)
            If nRight > 0 Then
                nPoint = InStr(sCheck, ".")
                If nPoint Then
                    nPoint = Len(sCheck) - nPoint
                End If
                If nPoint > (nRight Mod 10) Then
                    sCheck = Strings.Left(sCheck, Len(sCheck) - nPoint + (nRight Mod 10))
                End If
                ' Empty input becomes "0", and a setting below 10 pads it with that many zeros.
                ' For example, setting 2 gives "0.00".
                If Len(sCheck) = 0 Then
                    sCheck = "0"
                    If nRight < 10 Then
                        sCheck = sCheck & "." & StrDup(nRight, "0")
                    End If
                End If
            Else
                sCheck = ThatsNullInt(sCheck, 0)
            End If
            ' The previous guard value is saved and restored, so a nested call cannot clear a
            ' guard set by an outer caller. After rejected input the whole text is selected;
            ' otherwise the cursor is put back.
            bSelect = mbEventPass
            mbEventPass = True
            txt.Item(index).Text = sCheck
            If bPass Then
                txt.Item(index).SelectionStart = 0
                txt.Item(index).SelectionLength = Len(sCheck)
            Else
                txt.Item(index).SelectionStart = nCursor
            End If
            mbEventPass = bSelect
            sCheck = ThatsNullCur(sCheck, 0)
        End If
        ' This runs for every text box. Numeric ones store the ThatsNullCur result instead of the
        ' displayed string.
        For nTop = 0 To mcCtr(nCtrNo, genmProperty.eText).Count
            mcCtr(nCtrNo, genmProperty.eText).RealValue(nTop) = sCheck
        Next nTop
        Call RefreshCtr(nCtrNo, genmProperty.eText)
    End Sub
	
    ''' <summary>
    ''' Stores the selected index, its ItemData and the displayed text into the eListIndex, eNo and
    ''' eText slots.
    ''' </summary>
    Private Sub cboText_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboText.SelectedIndexChanged
        Dim nTop As Short
        Dim index As Short
        Dim nCtrNo As Short
        Dim nPoint As Short
        Dim nItemData As Short
        index = cboText.GetIndex(eventSender)

        gsProcName = "formSpe.cboText_Click(" & CStr(index) & ")"

        If mbEventPass Then
            Exit Sub
        End If
        nCtrNo = CShort(cboText.Item(index).Tag)
        nPoint = cboText.Item(index).SelectedIndex
        For nTop = 0 To mcCtr(nCtrNo, genmProperty.eListIndex).Count
            mcCtr(nCtrNo, genmProperty.eListIndex).RealValue(nTop) = nPoint
        Next nTop
        nItemData = cboText.Item(index).Items(nPoint).ItemData
        For nTop = 0 To mcCtr(nCtrNo, genmProperty.eNo).Count
            mcCtr(nCtrNo, genmProperty.eNo).RealValue(nTop) = nItemData
        Next nTop
        For nTop = 0 To mcCtr(nCtrNo, genmProperty.eText).Count
            mcCtr(nCtrNo, genmProperty.eText).RealValue(nTop) = cboText.Item(index).Text
        Next nTop
        ' Refreshing by eNo is enough, because RefreshCtr's eNo token set also covers eListIndex
        ' and eText references.
        Call RefreshCtr(nCtrNo, genmProperty.eNo)
    End Sub
	
	''' <summary>
	''' Copies the check state into every eValue slot and refreshes dependents.
	''' </summary>
	Private Sub chk_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chk.CheckStateChanged
		Dim nTop As Short
		Dim index As Short
		Dim nCtrNo As Short
		index = chk.GetIndex(eventSender)
		
		gsProcName = "formSpe.chk_Click(" & CStr(index) & ")"
		
		If mbEventPass Then
			Exit Sub
		End If
		nCtrNo = CShort(chk(index).Tag)
        For nTop = 0 To mcCtr(nCtrNo, genmProperty.eValue).Count
            mcCtr(nCtrNo, genmProperty.eValue).RealValue(nTop) = chk.Item(index).CheckState
        Next nTop
        Call RefreshCtr(nCtrNo, genmProperty.eValue)
    End Sub
	
	''' <summary>
	''' Pulls the ten current answers from any already-open child form back into each command
	''' button's answer properties.
	''' </summary>
	Public Sub RefreshCmd()
		
		Dim n As Short
        Dim now As Short
		Dim nTop As Short
		Dim sList As String
		Dim vValue(9) As Object
		Dim nFrmNo As Short
		For now = 0 To mnAlready
            If mcCtr(now, genmProperty.eControl)(0) = CStr(genmControl.eCommandButton) Then
                sList = ""
                ' The form key is the value of the first list slot whose condition holds, or empty
                ' if none holds.
                For n = 0 To mcCtr(now, genmProperty.eList).Count
                    If mcCtr(now, genmProperty.eList).RealCondition(n) Then
                        sList = mcCtr(now, genmProperty.eList).RealValue(n)
                        Exit For
                    End If
                Next n
                nFrmNo = GN_FrmNo(sList)
                ' A nonzero form number means a matching child form was found.
                If nFrmNo Then
                    ' Answers are snapshotted before overwriting, so only the ones that actually
                    ' changed trigger RefreshCtr. This relies on eAns1 through eAns10 being
                    ' consecutive property values.
                    For n = 0 To 9
                        vValue(n) = mcCtr(now, genmProperty.eAns1 + n).TrueValue
                    Next n
                    For n = 0 To 9
                        For nTop = 0 To mcCtr(now, genmProperty.eAns1 + n).Count
                            mcCtr(now, genmProperty.eAns1 + n).RealValue(nTop) = frmSpecials(nFrmNo).GetPropAns(n)
                        Next nTop
                    Next n
                    For n = 0 To 9
                        If vValue(n) <> mcCtr(now, genmProperty.eAns1 + n).TrueValue Then
                            Call RefreshCtr(now, genmProperty.eAns1 + n)
                        End If
                    Next n
                End If
            End If
		Next 
	End Sub
	
	
	
	''' <summary>
	''' Opens the child form named by the button's first list entry and handles its result code.
	''' </summary>
	Private Sub ExecuteCmd(ByRef nCtrNo As Short, ByRef bVisible As Boolean)
		
		Dim i As Short
		Dim n As Short
		Dim nFrmNo As Short
		Dim vList As Object
		Dim vValue(9) As Object
		Dim bMulti As Boolean
		
		gsProcName = "ExecuteCmd(" & CStr(nCtrNo) & ")"
		
		vList = mcCtr(nCtrNo, genmProperty.eList).TrueValueList
		bMulti = GetToBln(mcCtr(nCtrNo, genmProperty.eMulti).TrueValue)
		' An empty first list entry means the button has no target, so nothing happens.
		If Len(vList(0)) Then
            For n = 0 To 9
                vValue(n) = mcCtr(nCtrNo, genmProperty.eAns1 + n).TrueValue
            Next n
            ' The whole list, the current spec code, the visibility flag and the eMulti setting
            ' are passed to GN_ShowSpe, which returns the child's form number.
            nFrmNo = GN_ShowSpe(vList(0), "", gsSpeCode, "", vList, bVisible, bMulti)

            Select Case frmSpecials(nFrmNo).gnResult
                ' Result 0 copies the child's ten answers into every slot. Only answers whose
                ' TrueValue changed are refreshed, as in RefreshCmd.
                Case 0

                    For n = 0 To 9
                        For i = 0 To mcCtr(nCtrNo, genmProperty.eAns1 + n).Count
                            mcCtr(nCtrNo, genmProperty.eAns1 + n).RealValue(i) = frmSpecials(nFrmNo).GetPropAns(n)

                        Next i
                    Next n


                    For n = 0 To 9
                        If vValue(n) <> mcCtr(nCtrNo, genmProperty.eAns1 + n).TrueValue Then

                            Call RefreshCtr(nCtrNo, genmProperty.eAns1 + n)

                        End If
                    Next n

                ' Result -2 either applies the child's history or, if it has none, unloads objects
                ' for the child's spec code. Other result codes are ignored.
                Case -2

                    If Len(frmSpecials(nFrmNo).gsHistory) Then

                        Call SetHistoryChild(frmSpecials(nFrmNo).gsHistory)

                    Else

                        Call UnloadChildObject(frmSpecials(nFrmNo).gsSpeCode)

                    End If
            End Select

		End If
		
	End Sub
	
	
	''' <summary>
	''' Each button's Tag holds its control number, which is passed to ExecuteCmd with the child
	''' shown visibly.
	''' </summary>
	Private Sub cmd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd.Click
		Dim Index As Short
		Index = cmd.GetIndex(eventSender)
		
		gsProcName = "cmd_Click(" & CStr(Index) & ")"
		
		Call ExecuteCmd(CShort(cmd.Item(Index).Tag), True)
	End Sub
End Class

' Builds and replays the history string of a spec form. GetHistory joins the form's own records
' from GetHistoryMine with the own-record sections of its open child forms, and each child section
' starts at gsSep followed by "-01". SetHistoryChild reverses this by cutting a combined string at
' those markers and passing each section to the form found by its spe code. The three selection
' handlers copy a choice into columns 5, 4 and 9 of mcCtr before calling RefreshCtr, and
' GetHistoryMine later reads its values from mcCtr. UnloadChildObject removes a form and its
' descendants from the shared mdlSpe.frmSpecials table, which is kept contiguous from index 1 to
' gnSpeCount.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class formSpe
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Closes the form with code sSpeCode, but first, depth first, every form whose gsParentCode is
	''' that code, so a whole subtree leaves the table. Each removal moves the last table entry into
	''' the freed slot and shrinks the array by one.
	''' </summary>
	Private Sub UnloadChildObject(ByRef sSpeCode As String)

        mdlSpe.gsProcName = "formSpe.UnloadChildObject"

        Dim nP1 As Short
        Dim nP As Short

        nP1 = 1
        Do While nP1 <= mdlSpe.gnSpeCount
            If sSpeCode = mdlSpe.frmSpecials(nP1).gsSpeCode Then
                nP = nP1
            End If
            ' A child's recursive removal moves the last entry into this slot, so the index steps
            ' back to examine the moved entry instead of skipping it.
            If sSpeCode = mdlSpe.frmSpecials(nP1).gsParentCode Then
                UnloadChildObject(mdlSpe.frmSpecials(nP1).gsSpeCode)
                nP1 = nP1 - 1
            End If
            nP1 = nP1 + 1
        Loop

        mdlSpe.frmSpecials(nP).Close()
        mdlSpe.frmSpecials(nP).Dispose()
        ' This is a swap-with-last delete, so the order of frmSpecials is not kept. For example,
        ' with 5 forms, removing slot 2 moves slot 5 into slot 2, clears slot 5 and lowers the
        ' bound to 4.
        mdlSpe.frmSpecials(nP) = mdlSpe.frmSpecials(mdlSpe.gnSpeCount)
        mdlSpe.frmSpecials(mdlSpe.gnSpeCount) = Nothing
        mdlSpe.gnSpeCount = mdlSpe.gnSpeCount - 1
        ReDim Preserve mdlSpe.frmSpecials(mdlSpe.gnSpeCount)

    End Sub

    ''' <summary>
    ''' Splits a combined history, as GetHistory produces it, into one section per form and replays
    ''' each section on its own form.
    ''' </summary>
    Private Sub SetHistoryChild(ByRef sHistory As String)

        Dim nP As Short
        Dim nP3 As Short
        Dim sSpeCode As String = ""
        Dim sValCode As String = ""

        mdlSpe.gsProcName = "formSpe.SetHistoryChild"

        ' Split drops the "-01" from every section after the first, so the loop below puts it
        ' back. The first section keeps its prefix because no separator comes before it.
        Dim vBuf() As String = Split(sHistory, mdlSpe.gsSep & "-01")

        For nP = 1 To UBound(vBuf)
            vBuf(nP) = "-01" & vBuf(nP)
        Next

        For nP = 0 To UBound(vBuf)
            ' The spe code of each section finds its form through GN_FrmNo. SetHistory runs before
            ' RefreshRank for that section.
            mdlSpe.G_GetSpeCodeValCode(sSpeCode, sValCode, vBuf(nP))
            nP3 = mdlSpe.GN_FrmNo(sSpeCode)
            mdlSpe.frmSpecials(nP3).SetHistory(vBuf(nP))
            mdlSpe.frmSpecials(nP3).RefreshRank(vBuf(nP))
        Next

    End Sub
	
    ''' <summary>
    ''' Writes the new selection into the mcCtr row named by the list's Tag. The selected index goes
    ''' into column 5, the item's ItemData into column 4 and the shown text into column 9, each into
    ''' every entry from 0 through Count. RefreshCtr is called only after all three are written.
    ''' </summary>
    Private Sub lst_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lst.SelectedIndexChanged
        Dim Index As Short = lst.GetIndex(CType(eventSender, System.Windows.Forms.ListBox))

        Dim nP As Short
        Dim nValue As Short
        Dim nListIndex As Short
        Dim nTag As Short

        mdlSpe.gsProcName = "formSpe.lst_Click(" & Index & ")"

        ' When mbEventPass is set, the selection change came from code and not from the user, so
        ' nothing is written back.
        If mbEventPass = True Then Exit Sub

        nTag = lst(Index).Tag
        nValue = lst(Index).SelectedIndex

        For nP = 0 To mcCtr(nTag, 5).Count
            mcCtr(nTag, 5).RealValue(nP) = nValue
        Next nP

        nListIndex = lst(Index).Items(nValue).ItemData
        For nP = 0 To mcCtr(nTag, 4).Count
            mcCtr(nTag, 4).RealValue(nP) = nListIndex
        Next nP

        For nP = 0 To mcCtr(nTag, 9).Count
            mcCtr(nTag, 9).RealValue(nP) = lst(Index).Text
        Next nP

        RefreshCtr(nTag, mdlSpe.genmProperty.eNo) '最後に変更反映

    End Sub

    ''' <summary>
    ''' Follows the same path as the list handler, but for a userOptionBox. Column 4 gets the box's
    ''' default indexer at the chosen index and column 9 gets ItemText. With no Handles clause, it
    ''' runs only for boxes attached to it with AddHandler.
    ''' </summary>
    Private Sub userOpt_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim nP As Short
        Dim nValue As Short
        Dim nListIndex As Short
        Dim nTag As Short

        Dim frmOption As userOptionBox = Sender

        mdlSpe.gsProcName = "formSpe.userOpt_Click(" & frmOption.Name & ")"

        If mbEventPass = True Then Exit Sub

        nTag = frmOption.Tag

        nValue = frmOption.ListIndex

        For nP = 0 To mcCtr(nTag, 5).Count
            mcCtr(nTag, 5).RealValue(nP) = nValue
        Next nP

        nListIndex = frmOption(nValue)
        For nP = 0 To mcCtr(nTag, 4).Count
            mcCtr(nTag, 4).RealValue(nP) = nListIndex
        Next nP

        For nP = 0 To mcCtr(nTag, 9).Count
            mcCtr(nTag, 9).RealValue(nP) = frmOption.ItemText(nValue)
        Next nP

        RefreshCtr(nTag, mdlSpe.genmProperty.eNo) '最後に変更反映

    End Sub

    ''' <summary>
    ''' Follows the same path as the list handler, but for the cboList combo box array.
    ''' </summary>
    Private Sub cboList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboList.SelectedIndexChanged
        Dim Index As Short = cboList.GetIndex(CType(eventSender, System.Windows.Forms.ComboBox))

        Dim nP As Short
        Dim nValue As Short
        Dim nListIndex As Short
        Dim nTag As Short

        mdlSpe.gsProcName = "formSpe.cboList_Click(" & Index & ")"

        If mbEventPass = True Then Exit Sub

        nTag = cboList(Index).Tag
        nValue = cboList(Index).SelectedIndex

        For nP = 0 To mcCtr(nTag, 5).Count
            mcCtr(nTag, 5).RealValue(nP) = nValue
        Next nP

        nListIndex = cboList(Index).Items(nValue).ItemData
        For nP = 0 To mcCtr(nTag, 4).Count
            mcCtr(nTag, 4).RealValue(nP) = nListIndex
        Next nP

        For nP = 0 To mcCtr(nTag, 9).Count
            mcCtr(nTag, 9).RealValue(nP) = cboList(Index).Text
        Next nP

        RefreshCtr(nTag, mdlSpe.genmProperty.eNo) '最後に変更反映

    End Sub

    ''' <summary>
    ''' Encodes a numeric string as 10 digits: the integer part zero-padded to six, then the
    ''' thousandths truncated and padded to four. "12.3456" gives "000012" and "345" padded to
    ''' "3450", so the result is "0000123450". Input 1234567 keeps only "234567". Non-numeric input
    ''' returns "".
    ''' </summary>
    Private Function GetNumToCode(ByVal sNum As String) As String

        Dim nInt As Decimal
        Dim sInt As String
        Dim sDec As String
        Dim dwBuf As Double
        Dim sBuf As String = ""

        mdlSpe.gsProcName = "formSpe.GetNumToCode"

        If IsNumeric(sNum) = True Then

            dwBuf = sNum
            ' Int floors, so for a negative number the fraction below is measured from the next
            ' lower integer.
            nInt = Int(dwBuf)

            sInt = "000000" & CStr(nInt)
            sInt = VB.Right(sInt, 6)
            sDec = VB6.Format(Int((CDec(sNum) - nInt) * 1000), "000") & "0000"
            sDec = VB.Left(sDec, 4)

            sBuf = sInt & sDec

        End If

        GetNumToCode = sBuf

    End Function

    ''' <summary>
    ''' Own records always come first. Each child section already starts with gsSep, so no separator
    ''' is added here.
    ''' </summary>
    Private Function GetHistory() As String

        Dim sMine As String
        Dim sChild As String

        sMine = GetHistoryMine()
        sChild = GetHistoryChild()

        If Len(sChild) = 0 Then
            GetHistory = sMine
        Else
            GetHistory = sMine & sChild
        End If

    End Function

    ''' <summary>
    ''' Writes this form's state as records joined by gsSep. Each record is a 3-digit row, a 3-digit
    ''' property number, a flag, a 5-digit entry index and then the value, so row 2, property 7,
    ''' entry 0 and value "A" give "002007100000A". Header records put "-01" to "-06" where the row
    ''' goes, which a formatted non-negative row never produces, so "-01" marks the start of a
    ''' form's section.
    ''' </summary>
    Private Function GetHistoryMine() As String

        mdlSpe.gsProcName = "formSpe.GetHistoryMine"

        Dim eI As genmProperty
        Dim eControl As genmControl
        Dim eProperty As genmProperty
        Dim bExsit As Boolean
        Dim sBuf As String
        Dim sVal As String

        Dim nP As Short
        Dim nP1 As Short
        Dim nP2 As Short

        '//修正された値しか保存しない

        sBuf = "-01" & VB6.Format(mdlSpe.genmProperty.eOther, "000") & "000000" & gsSpeCode & gsSep _
                            & "-02" & VB6.Format(mdlSpe.genmProperty.eOther, "000") & "000000" & VB.Left(gsValCode, 17) & gsSep _
                            & "-03" & VB6.Format(mdlSpe.genmProperty.eOther, "000") & "000000" & gsParentCode

        '//RoundOff

        For nP = UBound(mvArgv) To 0 Step -1
            ' Finds the last non-empty argument so trailing empty arguments are not written. If
            ' all are empty, nP ends at -1 and no "-04" record is written.
            If Len(mvArgv(nP)) <> 0 Then Exit For
        Next nP

        For nP1 = 0 To nP
            sBuf = sBuf & gsSep & "-04" & VB6.Format(mdlSpe.genmProperty.eOther, "000") & "0" & "00000" & mvArgv(nP1)
        Next nP1

        sBuf = sBuf & gsSep & "-05" & VB6.Format(mdlSpe.genmProperty.eOther, "000") & "000000" & mdlSpeProc.GetBlnToNum(gbMakeVals)
        If mbUsedHarborLevel = True Then
            ' The "-06" record carries the harbor level only when mbUsedHarborLevel is set.
            ' Otherwise its value is "0".
            sBuf = sBuf & gsSep & "-06" & VB6.Format(mdlSpe.genmProperty.eOther, "000") & "000000" & mdlSpe.GN_HarborLevel()
        Else
            sBuf = sBuf & gsSep & "-06" & VB6.Format(mdlSpe.genmProperty.eOther, "000") & "0000000"
        End If

        ' Visits rows in order up to mnAlready. The first row whose control type is eValInfo or
        ' eValContent ends the scan, so neither that row nor any later row is saved. Among the
        ' rows before it, only those whose column 45 reads true add records.
        For nP = 0 To CInt(mnAlready)

            eControl = mcCtr(nP, 1)(0)

            If eControl = genmControl.eValInfo Or eControl = genmControl.eValContent Then Exit For

            If mdlSpeProc.GetToBln(mcCtr(nP, 45).TrueValue) = True Then

                ' Tries every property number from eType to eButtonSize, and IsExistProperty skips
                ' those the control type lacks.
                For eI = genmProperty.eType To mdlSpe.genmProperty.eButtonSize

                    eProperty = eI

                    If IsExistProperty(eControl, eProperty) = True Then

                        bExsit = False

                        For nP2 = 0 To mcCtr(nP, eProperty).Count

                            ' Flag "1" records hold entries whose condition is met and whose value
                            ' is not the property's default.
                            If mcCtr(nP, eProperty).RealCondition(nP2) = True And GetPropDefault(eProperty, mcCtr(nP, eProperty).RealValue(nP2)) = False Then

                                Select Case eProperty
                                    Case genmProperty.eLimit, genmProperty.eVisible, genmProperty.eTitleBold, genmProperty.eEnabled, genmProperty.eLocked, genmProperty.eNumOnly
                                        sVal = mdlSpeProc.ThatsNullInt(mcCtr(nP, eProperty).RealValue(nP2), 0)
                                    Case Else
                                        sVal = CStr(mcCtr(nP, eProperty).RealValue(nP2))
                                End Select

                                bExsit = True

                                sBuf = sBuf & gsSep & VB6.Format(nP, "000") & VB6.Format(eProperty, "000") & "1" & VB6.Format(nP2, "00000") & sVal

                            End If

                        Next nP2

                        '2003.3.9
                        '初期値を保有

                        If bExsit = False And Len(mcCtr(nP, eProperty)(0)) = 0 And GetPropDefault(eProperty, mcCtr(nP, eProperty).RealValue(0)) = False Then

                            Select Case eProperty
                                Case genmProperty.eLimit, genmProperty.eVisible, genmProperty.eTitleBold, genmProperty.eEnabled, genmProperty.eLocked, genmProperty.eNumOnly
                                    sVal = mdlSpeProc.ThatsNullInt(mcCtr(nP, eProperty).RealValue(0), 0)
                                Case Else
                                    sVal = mcCtr(nP, eProperty).RealValue(0)
                            End Select

                            ' This flag "0" record with entry 00000 is written only when no flag
                            ' "1" record was written for the property, raw entry 0 is empty and
                            ' RealValue(0) is not the default.
                            sBuf = sBuf & gsSep & VB6.Format(nP, "000") & VB6.Format(eProperty, "000") & "000000" & sVal

                        End If

                    End If

                Next eI

            End If

        Next nP

        GetHistoryMine = sBuf

    End Function

    ''' <summary>
    ''' Returns True when the value counts as the property's default, and GetHistoryMine then leaves
    ''' it out. Numeric properties treat "", "0" and "FALSE" in any case as default. Logical
    ''' properties treat "", "-1" and "TRUE" as default, and text-like properties treat only "" as
    ''' default. Any property not listed returns False, so its values are always written.
    ''' </summary>
    Private Function GetPropDefault(ByRef eProperty As genmProperty, ByRef sValue As String) As Boolean

        Select Case eProperty
            '//数値型
            Case mdlSpe.genmProperty.eType, genmProperty.eListIndex, genmProperty.eRound, _
                 genmProperty.eNumOnly, genmProperty.eValue, genmProperty.eHeadBold, _
                 genmProperty.eTitleBold, genmProperty.eLimit, _
                 genmProperty.eMaxBytes, genmProperty.eLocked, genmProperty.eLines, genmProperty.eEditable, genmProperty.ePosition

                If sValue = "" Or sValue = "0" Then
                    GetPropDefault = True
                ElseIf UCase(sValue) = "FALSE" Then
                    GetPropDefault = True
                End If

                '//論理型
            Case genmProperty.eVisible, genmProperty.eEnabled, genmProperty.eHistory

                If sValue = "" Or sValue = "-1" Then
                    GetPropDefault = True
                ElseIf UCase(sValue) = "TRUE" Then
                    GetPropDefault = True
                End If

                '//物理的に存在しないものは初期化なし
            Case genmProperty.eItem, genmProperty.eGridItem, genmProperty.eCaption, genmProperty.eText, genmProperty.eHead, genmProperty.eTitle, genmProperty.eHip, genmProperty.eInfo1, genmProperty.eInfo2, _
                 genmProperty.ecCode, genmProperty.eCName, genmProperty.ecStand, genmProperty.eCUnit, genmProperty.eCPrice, genmProperty.eArgv, _
                 genmProperty.eAns1, genmProperty.eAns2, genmProperty.eAns3, genmProperty.eAns4, genmProperty.eAns5, _
                 genmProperty.eAns6, genmProperty.eAns7, genmProperty.eAns8, genmProperty.eAns9, genmProperty.eAns10, _
                 genmProperty.eOther, genmProperty.eOther2, genmProperty.eWidth

                If sValue = "" Then GetPropDefault = True

        End Select

    End Function

    ''' <summary>
    ''' Returns the form's own section of a history string, which is everything before the first
    ''' gsSep followed by "-01", where appended child sections begin. If that marker is absent, the
    ''' whole string is returned.
    ''' </summary>
    Private Function GetHistoryLeft(ByRef sHistory As String) As String

        Dim nPos As Short

        nPos = InStr(sHistory, gsSep & "-01")

        If nPos <> 0 Then
            GetHistoryLeft = VB.Left(sHistory, nPos - 1)
        Else
            GetHistoryLeft = sHistory
        End If

    End Function

    ''' <summary>
    ''' Child codes arrive tab-separated and are sorted, so child sections come out in sorted order.
    ''' Each code whose form is open is replaced by gsSep plus only the own section of that child's
    ''' stored gsHistory.
    ''' </summary>
    Private Function GetHistoryChild() As String

        Dim nP1 As Short
        Dim nP2 As Short
        Dim vBuf() As String

        vBuf = Split(GetChildSpeCode(gsSpeCode), vbTab)

        mdlSpeProc.SortArray(vBuf)

        For nP1 = 0 To UBound(vBuf)
            nP2 = mdlSpe.GN_FrmNo(vBuf(nP1))
            If mdlSpe.frmSpecials(nP2) Is Nothing = False Then
                vBuf(nP1) = gsSep & GetHistoryLeft(mdlSpe.frmSpecials(nP2).gsHistory)
            End If
        Next

        GetHistoryChild = Join(vBuf, "")

    End Function

End Class

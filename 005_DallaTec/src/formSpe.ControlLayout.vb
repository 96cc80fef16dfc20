' Builds and lays out the form's data-driven input controls from the definition table mcCtr, where
' each row holds one control's properties indexed by genmProperty. LoadControl walks the rows
' once, creating a frame for each frame row and, inside the latest frame, one control of the row's
' kind plus four caption labels, tagging each with its row number. ProcSlidTop later repeats the
' same walk with the same per-kind counters to find a row's control again, shows or hides it and
' slides everything below it. SetLink records dependency keys in other rows' Link strings,
' CheckInputErr finds the first required row, and the two width helpers turn a comma list into
' scaled widths and running left offsets.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Imports LpSpeInfo2015
Imports C1.Win.C1FlexGrid

Partial Friend Class formSpe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registers row nCtrNoKo's property ePropertyKo as a dependant of every control referenced by
    ''' a "$" token in the tab-separated sLinkKo, by appending a six-character key to the Link
    ''' string of the referenced properties. Tokens whose control number from GetCtrNo is negative,
    ''' or whose row is eValInfo or eValContent, are ignored. None of the ByRef arguments is changed
    ''' and the result is always Nothing.
    ''' </summary>
    Private Function SetLink(ByRef nCtrNoKo As Short, ByRef ePropertyKo As genmProperty, ByRef sLinkKo As String)
        Dim sLink() As String


        Dim eProperty As genmProperty
        Dim ePropertyArr(5) As genmProperty
        Dim nCounter As Short
        Dim nArrIndex As Short
        Dim nPointer As Short
        Dim nLength As Short
        Dim nCtr As Short
        Dim sKeyKo As String
        Dim sLinkOne As String

        SetLink = Nothing

        ' The key is two three-digit fields, e.g. row 12 and property 5 give "012005"; every Link
        ' string is a run of such keys, which is why the scan below steps by six.
        sKeyKo = VB6.Format(nCtrNoKo, "000") & VB6.Format(ePropertyKo, "000")

        sLink = VB.Split(sLinkKo, vbTab)
        For nCounter = 0 To UBound(sLink)
            ' Only tokens beginning with "$" are references; any other text in the list is passed
            ' over.
            If VB.Left(sLink(nCounter), 1) = "$" Then
                nCtr = GetCtrNo(sLink(nCounter))

                If nCtr >= 0 AndAlso (Not (ThatsNullInt(mcCtr(nCtr, genmProperty.eControl)(0), 0) = genmControl.eValInfo) And Not (ThatsNullInt(mcCtr(nCtr, genmProperty.eControl)(0), 0) = genmControl.eValContent)) Then

                    eProperty = GetName2PropID(sLink(nCounter))
                    ' Picks which of the referenced row's properties must carry the key; nPointer
                    ' is the last used slot of ePropertyArr, so slots 0 to nPointer are written
                    ' below.
                    Select Case eProperty
                        ' A reference to any of number, list index or text registers on all three,
                        ' so a change to whichever one is set reaches this dependant.
                        Case genmProperty.eNo, genmProperty.eListIndex, genmProperty.eText
                            nPointer = 2
                            ePropertyArr(0) = genmProperty.eNo
                            ePropertyArr(1) = genmProperty.eListIndex
                            ePropertyArr(2) = genmProperty.eText
                        ' For the ecCode to eCUnit range the key goes on ecCode as well as on the
                        ' named property; if the name is ecCode itself, the second pass finds the
                        ' key already there and adds nothing.
                        Case genmProperty.ecCode To genmProperty.eCUnit
                            nPointer = 1
                            ePropertyArr(0) = genmProperty.ecCode
                            ePropertyArr(1) = eProperty
                        ' eOther on a grid row fans out to the five item columns plus eOther
                        ' itself, filling all six slots of ePropertyArr; on any other kind it is
                        ' treated like a plain property.
                        Case genmProperty.eOther
                            If (ThatsNullInt(mcCtr(nCtr, genmProperty.eControl)(0), 0) = genmControl.eGrid) Then
                                nPointer = 5
                                ePropertyArr(0) = genmProperty.ecCode
                                ePropertyArr(1) = genmProperty.eCName
                                ePropertyArr(2) = genmProperty.ecStand
                                ePropertyArr(3) = genmProperty.eCUnit
                                ePropertyArr(4) = genmProperty.eCPrice
                                ePropertyArr(5) = eProperty
                            Else
                                nPointer = 0
                                ePropertyArr(0) = eProperty
                            End If
                        Case Else
                            nPointer = 0
                            ePropertyArr(0) = eProperty
                    End Select

                    For nArrIndex = 0 To nPointer
                        nLength = 1
                        sLinkOne = mcCtr(nCtr, ePropertyArr(nArrIndex)).Link
                        ' Linear scan of the Link string at positions 1, 7, 13 and so on. For a
                        ' 12-character Link without the key, nLength ends at 13, past the length,
                        ' so the key is appended; an empty Link skips the loop with nLength 1 and
                        ' also gets the key; a match stops the loop inside the string and nothing
                        ' is added, so each key is kept once.
                        Do While nLength < Len(sLinkOne)
                            If Mid(sLinkOne, nLength, 6) = sKeyKo Then
                                Exit Do
                            End If
                            nLength = nLength + 6
                        Loop
                        If (nLength > Len(sLinkOne)) Then
                            mcCtr(nCtr, ePropertyArr(nArrIndex)).Link = sLinkOne & sKeyKo
                        End If
                    Next
                End If
            End If
        Next
        ReDim sLink(0)
    End Function

    ''' <summary>
    ''' Creates the runtime controls for the definition rows in order, all hidden, with each
    ''' control's Tag holding its row number. A frame row opens a new container that receives every
    ''' following control until the next frame row, so control rows rely on a frame row coming
    ''' before them. Form, eValInfo and eValContent rows create nothing.
    ''' </summary>
    Private Sub LoadControl()

        Dim nCounter As Short
        Dim nControl As genmControl
        ' Slots 2 to 11 count frames, combo lists, combo texts, option boxes, text boxes, labels,
        ' check boxes, list boxes, grids and buttons; ProcSlidTop reads the same slots, so the
        ' n-th control of a kind gets the same array index in both routines.
        Dim nCounterKind(13) As Short
        Dim nIndex As Integer
        Dim nHeadIndex As Short
        Dim nTitleIndex As Short
        Dim nHipIndex As Short
        Dim nInfo1Index As Short
        Dim vCalcBoxHeight As Object
        gsProcName = "formSpe.LoadControl"

        gClsSpe.G_ProgressProc(gsSpeCode, "コントロールをロード中...")

        ' ２次配列を１次配列に変換
        For nCounter = 1 To UBound(mcCtr)

            nControl = mcCtr(nCounter, genmProperty.eControl)(0)
            Select Case nControl
                Case genmControl.eFrame
                    nCounterKind(2) = nCounterKind(2) + 1
                    ' A frame whose computed eCalcHeight is zero or empty becomes a GroupBox; any
                    ' other result gives a Panel.
                    vCalcBoxHeight = ProcCalc(mcCtr(nCounter, genmProperty.eCalcHeight)(0))
                    If ThatsNullInt(vCalcBoxHeight, 0) = 0 Then
                        fra(nCounterKind(2)) = New System.Windows.Forms.GroupBox
                    Else
                        fra(nCounterKind(2)) = New System.Windows.Forms.Panel
                    End If
                    fra(nCounterKind(2)).Name = "_fra_" & CStr(nCounterKind(2))
                    picScrollData.Controls.Add(fra(nCounterKind(2)))
                    fra(nCounterKind(2)).Visible = False
                    ' Each frame gets a title label at the same index, which ProcSlidTop moves
                    ' together with the frame.
                    lblFraTitle.Load(nCounterKind(2))
                    fra(nCounterKind(2)).Tag = nCounter
                    lblFraTitle.Item(nCounterKind(2)).BackColor = gcolorBackSoftGray
                    ' Frames skip the caption labels below, so the shared label arrays are
                    ' numbered by non-frame rows only.
                    Continue For
                Case genmControl.eForm, genmControl.eValInfo, genmControl.eValContent
                    Continue For
            End Select

            Select Case nControl
                Case genmControl.eCboList
                    nCounterKind(3) = nCounterKind(3) + 1
                    cboList.Load(nCounterKind(3))
                    cboList.Item(nCounterKind(3)).Tag = nCounter
                    ' Parent is the most recently created frame, that is the latest frame row
                    ' above this one.
                    cboList.Item(nCounterKind(3)).Parent = fra(nCounterKind(2))
                    cboList.Item(nCounterKind(3)).Visible = False
                Case genmControl.eCboText
                    nCounterKind(4) = nCounterKind(4) + 1
                    cboText.Load(nCounterKind(4))
                    cboText.Item(nCounterKind(4)).Tag = nCounter
                    cboText.Item(nCounterKind(4)).Parent = fra(nCounterKind(2))
                    cboText.Item(nCounterKind(4)).Visible = False
                    G_InputMaxBytes(cboText.Item(nCounterKind(4)), 10)
                Case genmControl.eOptionBox
                    nCounterKind(5) = nCounterKind(5) + 1
                    ' Option boxes and grids come from helper routines that return their own
                    ' index; the kind counter is still raised because ProcSlidTop addresses
                    ' userOpt and gridCri by that count.
                    nIndex = AddContorolUserOpt(fra(nCounterKind(2)))
                    userOpt(nIndex).Tag = nCounter
                    userOpt(nIndex).Visible = False
                Case genmControl.eListBox
                    nCounterKind(9) = nCounterKind(9) + 1
                    lst.Load(nCounterKind(9))
                    lst.Item(nCounterKind(9)).Tag = nCounter
                    lst.Item(nCounterKind(9)).Parent = fra(nCounterKind(2))
                    lst.Item(nCounterKind(9)).Visible = False
                Case genmControl.eCheckBox
                    nCounterKind(8) = nCounterKind(8) + 1
                    chk.Load(nCounterKind(8))
                    chk.Item(nCounterKind(8)).Tag = nCounter
                    chk.Item(nCounterKind(8)).Parent = fra(nCounterKind(2))
                    chk.Item(nCounterKind(8)).Visible = False
                Case genmControl.eLabel
                    nCounterKind(7) = nCounterKind(7) + 1
                    lbl.Load(nCounterKind(7))
                    lbl.Item(nCounterKind(7)).Tag = nCounter
                    lbl.Item(nCounterKind(7)).Parent = fra(nCounterKind(2))
                    lbl.Item(nCounterKind(7)).Visible = False
                Case genmControl.eTextBox
                    nCounterKind(6) = nCounterKind(6) + 1
                    txt.Load(nCounterKind(6))
                    txt.Item(nCounterKind(6)).Tag = nCounter
                    txt.Item(nCounterKind(6)).Parent = fra(nCounterKind(2))
                    txt.Item(nCounterKind(6)).Visible = False
                    G_InputMaxBytes(txt.Item(nCounterKind(6)), 10)
                Case genmControl.eGrid
                    nCounterKind(10) = nCounterKind(10) + 1
                    nIndex = AddContorolGrid(fra(nCounterKind(2)))
                    gridCri(nIndex).Tag = nCounter
                    gridCri(nIndex).Visible = False
                    ' The grid row's eDataSource entry is cleared as the grid is created.
                    mcCtr(nCounter, genmProperty.eDataSource)(0) = ""

                Case genmControl.eCommandButton
                    nCounterKind(11) = nCounterKind(11) + 1
                    cmd.Load(nCounterKind(11))
                    cmd.Item(nCounterKind(11)).Tag = nCounter
                    cmd.Item(nCounterKind(11)).Parent = fra(nCounterKind(2))
                    cmd.Item(nCounterKind(11)).Visible = False

            End Select
            ' Every non-frame row, including kinds not listed above, gets one head, title, hip and
            ' info label; the four counters always advance together, so they share one index,
            ' which ProcSlidTop rebuilds as nCtrPre.
            nHeadIndex = nHeadIndex + 1
            lblHead.Load(nHeadIndex)
            lblHead.Item(nHeadIndex).Parent = fra(nCounterKind(2))
            lblHead.Item(nHeadIndex).Visible = False
            lblHead.Item(nHeadIndex).BackColor = gcolorBackGray
            nTitleIndex = nTitleIndex + 1
            lblTitle.Load(nTitleIndex)
            lblTitle.Item(nTitleIndex).Parent = fra(nCounterKind(2))
            lblTitle.Item(nTitleIndex).Visible = False
            lblTitle.Item(nTitleIndex).BringToFront()

            nHipIndex = nHipIndex + 1
            lblHip.Load(nHipIndex)
            lblHip.Item(nHipIndex).Parent = fra(nCounterKind(2))
            lblHip.Item(nHipIndex).Visible = False

            nInfo1Index = nInfo1Index + 1
            lblInfo1.Load(nInfo1Index)
            lblInfo1.Item(nInfo1Index).Parent = fra(nCounterKind(2))
            lblInfo1.Item(nInfo1Index).Visible = False

        Next nCounter

    End Sub

    ''' <summary>
    ''' Returns the first row up to mnAlready that is enabled and required, not flagged by
    ''' ePackFlag, and sits under a frame row that is itself enabled and required; 0 when none
    ''' qualifies. Only the flags are read, not the entered values.
    ''' </summary>
    Private Function CheckInputErr() As Short

        Dim nCtrIn As Short
        Dim nCtrOne As Short

        gsProcName = "formSpe.CheckInputErr"
        For nCtrIn = 1 To mnAlready
            ' The string comparison against the enum works because Option Strict is off. nCtrOne
            ' tracks the latest frame row; until one is met it stays 0, so leading rows are judged
            ' by row 0's flags, and a frame row is judged against itself.
            If mcCtr(nCtrIn, genmProperty.eControl)(0) = CStr(genmControl.eFrame) Then
                nCtrOne = nCtrIn
            End If
            If Not GetToBln(mcCtr(nCtrIn, genmProperty.ePackFlag).TrueValue) Then
                If GetToBln(mcCtr(nCtrOne, genmProperty.eMustInput).TrueValue) And GetToBln(mcCtr(nCtrOne, genmProperty.eEnabled).TrueValue) And GetToBln(mcCtr(nCtrIn, genmProperty.eMustInput).TrueValue) And GetToBln(mcCtr(nCtrIn, genmProperty.eEnabled).TrueValue) Then
                    CheckInputErr = nCtrIn
                    Exit For
                End If
            End If
        Next nCtrIn
    End Function

    ''' <summary>
    ''' Shows or hides the control at row nCtrNo, shifts everything after it by the height gained or
    ''' lost, then sets picScrollData to end at the bottom of the last visible frame. It repeats
    ''' LoadControl's walk, counting rows per kind to recover each row's index in its control array.
    ''' </summary>
    Private Sub ProcSlidTop(ByRef nCtrNo As Short, ByRef bVisible As Boolean)
        Dim nFraFlag As Short
        Dim nCtrOne As Short
        Dim nCtrPre As Short
        Dim bLblTate As Boolean
        Dim nControl As genmControl
        Dim nCounterKind(13) As Short
        Dim nSpace As Integer
        Dim nHeight As Integer
        Dim bGroupBoxVisible As Boolean
        Dim nTatesu As Integer

        ' Any runtime error makes execution continue at the next statement, so a failing step is
        ' skipped without ending the pass; the error is cleared at the end.
        On Error Resume Next

        gClsSpe.G_ProgressProc(gsSpeCode, "フォームをリサイズ中...")

        ' nTatesu is the standard row step: the tallest of the index-0 text box, combo list, label
        ' and check box, plus 8. E.g. heights 20, 24, 18 and 17 give 32.
        nTatesu = txt.Item(0).Height
        If nTatesu < cboList.Item(0).Height Then nTatesu = cboList.Item(0).Height
        If nTatesu < lbl.Item(0).Height Then nTatesu = lbl.Item(0).Height
        If nTatesu < chk.Item(0).Height Then nTatesu = chk.Item(0).Height
        nTatesu = nTatesu + 8

        For nCtrOne = 1 To mnAlready

            nControl = mcCtr(nCtrOne, genmProperty.eControl)(0)
            If Not (nControl = genmControl.eValInfo) And Not (nControl = genmControl.eValContent) And Not (nControl = genmControl.eForm) Then

                bLblTate = False
                ' The counter is indexed by the kind value itself, which has to line up with the
                ' fixed slots LoadControl uses; nCtrPre counts non-frame rows and so matches the
                ' shared label index.
                nCounterKind(nControl) = nCounterKind(nControl) + 1
                If nControl <> genmControl.eFrame Then
                    nCtrPre = nCtrPre + 1
                End If

                If nCtrOne = nCtrNo Then
                    Select Case nControl
                        Case genmControl.eFrame
                            fra(nCounterKind(2)).Visible = bVisible
                            nSpace = ThatsNullInt(mcCtr(nCtrOne, genmProperty.eCalcHeight).TrueValue, 0)
                            ' Extra space from eCalcHeight: e.g. 3 with a row step of 32 gives
                            ' ((3-1)*32)\2 = 32; zero or empty leaves no space.
                            If (nSpace <> 0) Then nSpace = ((nSpace - 1) * nTatesu) \ 2
                            ' A non-empty eDataSource means the frame has a title above it, so the
                            ' title row and the space join the height, and the frame and title
                            ' move down when shown and back up when hidden.
                            If (Len(mcCtr(nCtrOne, genmProperty.eDataSource).TrueValue)) Then
                                nHeight = (fra(nCounterKind(2)).Height + nTatesu + nSpace + 8)
                                lblFraTitle(nCounterKind(2)).Visible = bVisible
                                If (bVisible) Then
                                    lblFraTitle(nCounterKind(2)).Top = lblFraTitle(nCounterKind(2)).Top + nSpace
                                    fra(nCounterKind(2)).Top = fra(nCounterKind(2)).Top + nTatesu + nSpace
                                Else
                                    lblFraTitle(nCounterKind(2)).Top = lblFraTitle(nCounterKind(2)).Top - nSpace
                                    fra(nCounterKind(2)).Top = fra(nCounterKind(2)).Top - nTatesu - nSpace
                                End If
                            Else
                                nHeight = (fra(nCounterKind(2)).Height + 8 + nSpace)
                            End If
                            ' nFraFlag tells the pass over later rows that only frames still need
                            ' moving.
                            nFraFlag = 1
                        Case genmControl.eCboList
                            cboList(nCounterKind(3)).Visible = bVisible
                            nHeight = nTatesu
                        Case genmControl.eCboText
                            cboText(nCounterKind(4)).Visible = bVisible
                            nHeight = nTatesu
                        Case genmControl.eOptionBox
                            userOpt(nCounterKind(5)).Visible = bVisible
                            nHeight = userOpt(nCounterKind(5)).Height + 8
                        Case genmControl.eCheckBox
                            chk(nCounterKind(8)).Visible = bVisible
                            nHeight = nTatesu
                        Case genmControl.eGrid
                            gridCri(nCounterKind(10)).Visible = bVisible
                            ' Grid height depends on eFSpe: normal adds 8, the picture modes add
                            ' 16 on each side, the value modes add nothing; any other value leaves
                            ' nHeight at 0, so nothing moves.
                            Select Case ThatsNullInt(mcCtr(nCtrNo, genmProperty.eFSpe).TrueValue, 0)
                                Case genmFSpe.eNormal
                                    nHeight = gridCri(nCounterKind(10)).Height + 8
                                Case genmFSpe.ePicLeft, genmFSpe.ePicRight, genmFSpe.ePicUnder
                                    nHeight = 16 + gridCri(nCounterKind(10)).Height + 16
                                Case genmFSpe.eValUp, genmFSpe.eValUnder
                                    nHeight = gridCri(nCounterKind(10)).Height
                            End Select
                        Case genmControl.eLabel
                            ' A nonzero eCalcHeight on a label row keeps the label and its hip and
                            ' info captions hidden while its title shows; the height is then one
                            ' row plus ((n-2)*step)\2, e.g. n 4 and step 32 give 32+32 = 64, while
                            ' n 1 gives 32-16 = 16.
                            bLblTate = CBool(ThatsNullInt(mcCtr(nCtrNo, genmProperty.eCalcHeight).TrueValue, 0))
                            lbl.Item(nCounterKind(7)).Visible = bVisible And Not (bLblTate)
                            nSpace = ThatsNullInt(mcCtr(nCtrOne, genmProperty.eCalcHeight).TrueValue, 0)
                            If (nSpace <> 0) Then nSpace = ((nSpace - 2) * nTatesu) \ 2
                            If (bLblTate) Then
                                nHeight = nTatesu + nSpace
                                If (bVisible) Then
                                    lbl.Item(nCounterKind(7)).Top = lbl.Item(nCounterKind(7)).Top + nTatesu + nSpace
                                Else
                                    lbl.Item(nCounterKind(7)).Top = lbl.Item(nCounterKind(7)).Top - nTatesu - nSpace
                                End If
                            Else
                                nHeight = nTatesu
                            End If
                        Case genmControl.eListBox
                            lst.Item(nCounterKind(9)).Visible = bVisible
                            nHeight = lst.Item(nCounterKind(9)).Height + 8
                        Case genmControl.eTextBox
                            txt.Item(nCounterKind(6)).Visible = bVisible
                            nHeight = nTatesu
                        Case genmControl.eCommandButton
                            cmd.Item(nCounterKind(11)).Visible = bVisible
                            nHeight = nTatesu
                    End Select

                    ' Hiding turns the height into a shrink, so the same additions below move rows
                    ' up.
                    If (bVisible = False) Then nHeight = 0 - nHeight

                    If nControl <> genmControl.eFrame Then
                        ' The enclosing frame's visibility is saved here; it later decides whether
                        ' the frames below need to move at all.
                        bGroupBoxVisible = fra(nCounterKind(2)).Visible
                        lblTitle.Item(nCtrPre).Visible = bVisible
                        lblInfo1.Item(nCtrPre).Visible = bVisible And Not (bLblTate)
                        lblHip.Item(nCtrPre).Visible = bVisible And Not (bLblTate)
                        ' With Option Strict off, And-ing True with the length leaves that length,
                        ' so the head label shows only when the row has a non-empty eLink.
                        lblHead.Item(nCtrPre).Visible = bVisible And Len(mcCtr(nCtrNo, genmProperty.eLink).TrueValue)
                        ' A control grows or shrinks its own frame.
                        fra(nCounterKind(2)).Height = fra(nCounterKind(2)).Height + nHeight
                    End If

                End If

                ' Rows after the target: while still inside the target's frame, each control and
                ' its four labels move by nHeight. At the next frame row, if the enclosing frame
                ' is visible, that frame and all later frames move by nHeight and carry their
                ' child controls; if it is hidden, nHeight becomes 0 and nothing further moves.
                ' When the target is a frame, only later frames move.
                If (nCtrOne > nCtrNo) Then
                    If nFraFlag <> 0 Then
                        If (nControl = genmControl.eFrame) Then
                            lblFraTitle(nCounterKind(2)).Top = lblFraTitle(nCounterKind(2)).Top + nHeight
                            fra(nCounterKind(2)).Top = fra(nCounterKind(2)).Top + nHeight
                        End If
                    Else
                        Select Case nControl
                            Case genmControl.eFrame
                                If (bGroupBoxVisible) Then
                                    lblFraTitle(nCounterKind(2)).Top = lblFraTitle(nCounterKind(2)).Top + nHeight
                                    fra(nCounterKind(2)).Top = fra(nCounterKind(2)).Top + nHeight
                                    nFraFlag = 1
                                Else
                                    nHeight = 0
                                    nFraFlag = 1
                                End If
                            Case genmControl.eCboList
                                cboList.Item(nCounterKind(3)).Top = cboList.Item(nCounterKind(3)).Top + nHeight
                            Case genmControl.eCboText
                                cboText.Item(nCounterKind(4)).Top = cboText.Item(nCounterKind(4)).Top + nHeight
                            Case genmControl.eOptionBox
                                userOpt(nCounterKind(5)).Top = userOpt(nCounterKind(5)).Top + nHeight
                            Case genmControl.eCheckBox
                                chk.Item(nCounterKind(8)).Top = chk.Item(nCounterKind(8)).Top + nHeight
                            Case genmControl.eGrid
                                gridCri(nCounterKind(10)).Top = gridCri(nCounterKind(10)).Top + nHeight
                            Case genmControl.eLabel
                                lbl.Item(nCounterKind(7)).Top = lbl.Item(nCounterKind(7)).Top + nHeight
                            Case genmControl.eListBox
                                lst.Item(nCounterKind(9)).Top = lst.Item(nCounterKind(9)).Top + nHeight
                            Case genmControl.eTextBox
                                txt.Item(nCounterKind(6)).Top = txt.Item(nCounterKind(6)).Top + nHeight
                            Case genmControl.eCommandButton
                                cmd.Item(nCounterKind(11)).Top = cmd.Item(nCounterKind(11)).Top + nHeight
                        End Select

                        If nControl <> genmControl.eFrame Then
                            lblTitle.Item(nCtrPre).Top = lblTitle.Item(nCtrPre).Top + nHeight
                            lblInfo1.Item(nCtrPre).Top = lblInfo1.Item(nCtrPre).Top + nHeight
                            lblHip.Item(nCtrPre).Top = lblHip.Item(nCtrPre).Top + nHeight
                            lblHead.Item(nCtrPre).Top = lblHead.Item(nCtrPre).Top + nHeight
                        End If
                    End If
                End If
            End If
        Next nCtrOne

        ' nCounterKind(2) now holds the number of frames; scanning back from the last one finds
        ' the lowest visible frame, and the scroll area is cut to its bottom edge.
        For nCtrOne = nCounterKind(2) To 1 Step -1
            If fra(nCtrOne).Visible Then
                picScrollData.Height = fra(nCtrOne).Top + fra(nCtrOne).Height
                Exit For
            End If
        Next nCtrOne

        gClsSpe.G_ProgressProc(gsSpeCode, "")

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Splits the text GetInsideChon returns for sOther at commas and divides each number by 15,
    ''' e.g. "300,450" gives 20 and 30. The result always has 11 slots, 0 to 10, and slots without
    ''' an entry stay 0.
    ''' </summary>
    Private Function GetVvpWidth(ByRef sOther As String) As Integer()

        Dim nIndex As Short
        Dim nVvpWidth(10) As Integer
        Dim nVvpWidthArr() As String

        nVvpWidthArr = VB.Split(GetInsideChon(sOther), ",")
        For nIndex = 0 To UBound(nVvpWidthArr)
            nVvpWidth(nIndex) = ThatsNullInt(ThatsNullInt(nVvpWidthArr(nIndex), 0) / 15, 0)
        Next

        GetVvpWidth = nVvpWidth

    End Function

    ''' <summary>
    ''' Turns widths into running left offsets: slot 0 stays 0 and each next slot adds the previous
    ''' width, e.g. 20, 30 and 10 give 0, 20, 50 and 60. The last width is never added; with
    ''' GetVvpWidth's 11-slot output, slots 1 to 10 are filled.
    ''' </summary>
    Private Function GetVvpWidthToLeft(ByRef lVvpWidth() As Integer) As Integer()

        Dim nIndex As Short
        Dim nToLeft(10) As Integer


        For nIndex = 0 To UBound(lVvpWidth) - 1
            nToLeft(nIndex + 1) = nToLeft(nIndex) + CInt(lVvpWidth(nIndex))
        Next

        GetVvpWidthToLeft = nToLeft

    End Function
End Class

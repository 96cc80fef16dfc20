' Keeps the form's linked input objects consistent with each other. When a combo box, option box
' or criteria grid changes, its value and the values of its chain of link parents filter the rows
' of dtSpe, and each object linked directly to it is refilled from the matching rows' J columns.
' Each mudObjects entry holds a control, its kind, its link parent index, and its label, unit
' label and criteria check box. After an option box click, the rows below it are restacked, and
' the OK/Cancel buttons and the form height follow the last row. A criteria check box switches its
' grid on or off.
Partial Public Class formPackageSpe
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Refills the objects whose nLinkParent is the sender. Errors are resumed past and cleared at
    ''' the end, so a failing step lets the remaining steps run.
    ''' </summary>
    Private Sub SetPropLinkObject(ByVal sender As System.Object)
        On Error Resume Next
        Dim ixItem As Integer, nSenderIdx As Integer
        Dim nParentIdx As Integer
        Dim j, k, n As Integer
        ' There is one slot per object index. Only the sender and its ancestors get a value, and
        ' an empty slot acts as a wildcard when rows are filtered below.
        Dim sCurrItem(8) As String

        nSenderIdx = GetIndexFromObject(sender)
        If nSenderIdx = -1 Then
            Exit Sub
        End If
        For k = 0 To sCurrItem.GetUpperBound(0)
            sCurrItem(k) = ""
        Next
        With mudObjects(nSenderIdx)
            Select Case .eKind
                Case menumObjectKind.eComboBox
                    With CType(.objSelf, System.Windows.Forms.ComboBox)
                        ' The sender combo box is read from its Text, while parents further down
                        ' are read from their selected item.
                        sCurrItem(nSenderIdx) = .Text
                    End With
                Case menumObjectKind.eOptionButton
                    With CType(.objSelf, userOptionBox)
                        sCurrItem(nSenderIdx) = .ItemText(.ListIndex)
                    End With
                Case menumObjectKind.eCriGrid
                    If (.nCriListAnswerTextCol > -1) Then
                        With CType(.objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                            If .Enabled Then
                                ' A grid contributes the ANSWERTEXT cell of its current row, and
                                ' only when it has an answer text column and is enabled.
                                sCurrItem(nSenderIdx) = .Item(.Row, "ANSWERTEXT")
                            End If
                        End With
                    End If
            End Select
        End With
        With mudObjects(nSenderIdx)
            nParentIdx = .nLinkParent
            ' Walks up the parent chain until nLinkParent is negative, so each ancestor's current
            ' choice also constrains the rows.
            Do While nParentIdx >= 0
                With mudObjects(nParentIdx)
                    Select Case .eKind
                        Case menumObjectKind.eComboBox
                            With CType(.objSelf, System.Windows.Forms.ComboBox)
                                If (.SelectedIndex > -1) Then
                                    sCurrItem(nParentIdx) = .Items(.SelectedIndex)
                                End If
                            End With
                        Case menumObjectKind.eOptionButton
                            With CType(.objSelf, userOptionBox)
                                If (.ListIndex > -1) Then
                                    sCurrItem(nParentIdx) = .ItemText(.ListIndex)
                                End If
                            End With
                        Case menumObjectKind.eCriGrid
                            If (.nCriListAnswerTextCol > -1) Then
                                With CType(.objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                                    If (.Enabled AndAlso .Row > -1) Then
                                        sCurrItem(nParentIdx) = .Item(.Row, "ANSWERTEXT")
                                    End If
                                End With
                            End If
                    End Select
                End With
                nParentIdx = mudObjects(nParentIdx).nLinkParent
            Loop
        End With
        ' Only direct children of the sender are refilled here.
        For j = 0 To 8
            With mudObjects(j)
                If .nLinkParent = nSenderIdx Then
                    Dim cboThis As System.Windows.Forms.ComboBox = Nothing
                    Dim optThis As userOptionBox = Nothing
                    Dim lblThis As System.Windows.Forms.Label = Nothing
                    Dim txtThis As System.Windows.Forms.TextBox = Nothing
                    Dim gridCri As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
                    Dim ixGroupItem As Integer
                    Dim sColVal As String = ""
                    Dim bProcessThis As Boolean = True
                    ' Each child is emptied first; kinds not listed here are skipped entirely.
                    Select Case .eKind
                        Case menumObjectKind.eComboBox
                            cboThis = CType(.objSelf, System.Windows.Forms.ComboBox)
                            cboThis.Items.Clear()
                        Case menumObjectKind.eOptionButton
                            optThis = CType(.objSelf, userOptionBox)
                            optThis.Clear()
                        Case menumObjectKind.eInputBox
                            txtThis = CType(.objSelf, System.Windows.Forms.TextBox)
                            txtThis.Text = ""
                        Case menumObjectKind.eLabel
                            lblThis = CType(.objSelf, System.Windows.Forms.Label)
                            lblThis.Text = ""
                        Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                            gridCri = CType(.objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                            sColVal = ""
                        Case Else
                            bProcessThis = False
                    End Select
                    If (bProcessThis = True) Then
                        ' Holds the last key added, so consecutive matching rows with the same J
                        ' value add it once. Because it starts empty, an empty value in the first
                        ' matching row is not added.
                        Dim sGroupItemKey As String = ""
                        For ixItem = 0 To dtSpe.Rows.Count - 1
                            ' Only rows whose DataOrder exceeds 100 take part, with 0 given to
                            ' ThatsNullNum as the fallback value.
                            If (mdlProc.ThatsNullNum(dtSpe.Rows(ixItem).Item("DataOrder"), 0) > 100) Then
                                ' Object index n maps to column J(n+1). Example: sender 1 with
                                ' slots "A" and "B" accepts a row with J1=A and J2=B, but rejects
                                ' J2=C by leaving the loop at n=1.
                                For n = 0 To nSenderIdx
                                    If sCurrItem(n).Length > 0 _
                                            Then
                                        If mdlProc.ThatsNull(dtSpe.Rows(ixItem).Item("J" & n + 1)) <> sCurrItem(n) Then
                                            Exit For
                                        End If
                                    End If
                                Next n
                                ' n only passes nSenderIdx when the loop ran to its end, meaning
                                ' no filled slot mismatched.
                                If n > nSenderIdx Then
                                    'compare current group item with last added group item
                                    If sGroupItemKey <> mdlProc.ThatsNull(dtSpe.Rows(ixItem).Item("J" & j + 1)) Then
                                        sGroupItemKey = mdlProc.ThatsNull(dtSpe.Rows(ixItem).Item("J" & j + 1))
                                        Select Case .eKind
                                            Case menumObjectKind.eComboBox
                                                ' The combo box also rejects a key already present
                                                ' anywhere in its list; the option box relies on the
                                                ' adjacent-key check alone.
                                                For ixGroupItem = 0 To cboThis.Items.Count - 1
                                                    If cboThis.Items(ixGroupItem) = sGroupItemKey Then
                                                        Exit For
                                                    End If
                                                Next
                                                If ixGroupItem > cboThis.Items.Count - 1 Then
                                                    cboThis.Items.Add(sGroupItemKey)
                                                End If
                                            Case menumObjectKind.eOptionButton
                                                optThis.AddItem(sGroupItemKey)
                                            ' Text boxes, labels and grids keep only the last
                                            ' distinct matching value.
                                            Case menumObjectKind.eInputBox
                                                txtThis.Text = sGroupItemKey
                                            Case menumObjectKind.eLabel
                                                lblThis.Text = sGroupItemKey
                                            Case menumObjectKind.eCriGrid
                                                sColVal = sGroupItemKey
                                            Case menumObjectKind.eCriGrid2
                                                sColVal = sGroupItemKey
                                            Case Else
                                        End Select
                                    End If
                                End If
                            End If
                        Next
                        Select Case .eKind
                            Case menumObjectKind.eComboBox
                                If cboThis.Items.Count > 0 Then
                                    cboThis.SelectedIndex = 0
                                End If
                                ' A single choice leaves the combo box disabled, as nothing else
                                ' can be picked.
                                cboThis.Enabled = cboThis.Items.Count > 1
                            Case menumObjectKind.eOptionButton
                                If (optThis.ListCount > 0) Then
                                    optThis.ListIndex = 0
                                End If
                                optThis.Enabled = optThis.ListCount > 1
                            Case menumObjectKind.eCriGrid
                                ' A collected value of "-" disables the grid, and the grid is
                                ' recolored to match its state.
                                gridCri.Enabled = Not (sColVal = "-")
                                Call SetGridEnabledColor(gridCri, gridCri.Enabled)
                                If (.nCriListAnswerTextCol > -1) Then
                                    If gridCri.Enabled = True Then
                                        If gridCri.Row > -1 Then
                                            ' Calls the row/column change handler directly with
                                            ' the current cell as both ranges, so the present row
                                            ' is handled as if the user had just moved to it.
                                            gridCri_AfterRowColChange(gridCri, New C1.Win.C1FlexGrid.RangeEventArgs(gridCri.GetCellRange(gridCri.Row, gridCri.Col), gridCri.GetCellRange(gridCri.Row, gridCri.Col)))
                                        End If
                                    End If

                                End If
                            Case menumObjectKind.eCriGrid2
                                ' The second grid kind is reloaded from the collected value before
                                ' its enabled state and color are set.
                                Call LoadCriList2(j, sColVal)
                                gridCri.Enabled = Not (sColVal = "-")
                                Call SetGridEnabledColor(gridCri, gridCri.Enabled)
                        End Select
                    End If
                End If
            End With
        Next
        ' Clears any error swallowed by On Error Resume Next so Err is left clean on return.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub userOpt_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim j As Integer
        ' Refills the linked objects first; the layout pass below then reads the current positions
        ' and heights of all later rows.
        SetPropLinkObject(Sender)
        Dim nIdx As Integer, nNextTop As Integer

        nIdx = GetIndexFromObject(Sender)
        If nIdx = -1 Then
            Exit Sub
        End If
        ' Every later row is moved as a whole under the one before it, with its unit label and
        ' check box. A row starts at its control (label 4 lower) or, for a grid, 4 above its label.
        ' Example: previous top 100, height 40 puts the control at 148 and the label at 152.
        For j = nIdx + 1 To 8
            ' Empty slots are skipped. Each filled row is placed under mudObjects(j-1), which the
            ' previous pass may already have moved, so the rows chain downward.
            If Not (mudObjects(j).objSelf Is Nothing) Then
                Dim nShift As Integer = mudObjects(j - 1).objSelf.top + mudObjects(j - 1).objSelf.height + 8 - Math.Min(mudObjects(j).objLabel.Top - 4, mudObjects(j).objSelf.top)
                mudObjects(j).objLabel.Top += nShift
                mudObjects(j).objSelf.top += nShift
                If mudObjects(j).objCheckCri IsNot Nothing Then mudObjects(j).objCheckCri.Top += nShift
                If mudObjects(j).objLabelUnit IsNot Nothing Then mudObjects(j).objLabelUnit.Top += nShift
                ' nNextTop ends as the bottom of the last filled row. If no filled row follows the
                ' sender, it stays 0 and the buttons go to top 12.
                nNextTop = mudObjects(j).objSelf.top + mudObjects(j).objSelf.height
            End If
        Next j
        cmdOK.Top = nNextTop + 12
        cmdCancel.Top = nNextTop + 12

        ' The form height covers the buttons plus a 16 margin, the caption bar, and the top and
        ' bottom 3D borders. Example: OK at top 300 with height 23 gives 339, plus the caption
        ' height and two border heights.
        Height = cmdOK.Top + cmdOK.Height + 16 + SystemInformation.CaptionHeight + SystemInformation.Border3DSize.Height * 2
        If Err.Number Then
            Err.Clear()
        End If

    End Sub
    Private Sub chkCri_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim chkThis As System.Windows.Forms.CheckBox
        Dim ixBoxIdx As Integer
        Dim gridCri As C1.Win.C1FlexGrid.C1FlexGrid
        chkThis = CType(sender, System.Windows.Forms.CheckBox)
        ' Finds the object whose criteria check box is this very control, compared by reference.
        For ixBoxIdx = 0 To 8
            If mudObjects(ixBoxIdx).objCheckCri Is chkThis Then
                Exit For
            End If
        Next
        If ixBoxIdx = -1 Then
            Exit Sub
        End If
        ' The matched object's control is treated as a criteria grid. Checking enables it,
        ' unchecking disables it, and the grid color follows.
        gridCri = CType(mudObjects(ixBoxIdx).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
        gridCri.Enabled = (chkThis.CheckState = CheckState.Checked)
        Call SetGridEnabledColor(gridCri, gridCri.Enabled)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
End Class

' Applies one property value to one control of the form, choosing the action by the property kind
' passed in eProperty. Callers supply the control number, the target object, the new value and the
' previous value. Per-control settings are read from the mcCtr table by control number, and the
' companion controls (head, title, hip, info1) are found through GetCtrNo2Object. Option Strict
' Off lets most branches call members on obj by late binding without a type check, so an object
' lacking the member fails only at run time.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class formSpe
	Inherits System.Windows.Forms.Form
	
    Private Sub SetObject(ByVal nCtrNo As Short, ByVal obj As Object, ByVal eProperty As mdlSpe.genmProperty, ByVal nItemCnt As Short, ByVal bClear As Boolean, ByVal vValue As Object, ByVal vOldValue As Object)
        ' Records the current call, with control number and numeric property kind, in the shared
        ' gsProcName before any work is done.
        gsProcName = "formSpe.SetObject(" & CStr(nCtrNo) & ",obj," & CStr(eProperty) & ")"

        Select Case eProperty
            Case mdlSpe.genmProperty.eText

                ' When the flag in column 8 of this control's mcCtr row is true, the value is
                ' rounded with the setting in column 7 before it is shown.
                If mdlSpeProc.GetToBln(mcCtr(nCtrNo, 8).TrueValue) Then
                    vValue = ProcRoundValue(vValue, mcCtr(nCtrNo, 7).TrueValue)
                End If

                'UPGRADE_WARNING: オブジェクト obj の Name プロパティを解決できませんでした。ヘルプ クリックしてください: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                Select Case GetControlName(obj.Name)
                    ' Controls whose name GetControlName maps to cboList or userOpt keep their
                    ' text; their selection is set through eNo or eListIndex instead.
                    Case "cboList", "userOpt"

                    Case Else
                        'UPGRADE_WARNING: オブジェクト obj.Text の既定プロパティを解決できませんでした。ヘルプ クリックしてください: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        obj.Text = vValue
                End Select

            Case mdlSpe.genmProperty.eNo
                ' Selects the entry whose stored item number equals vValue; where nothing matches,
                ' the current selection is left as it was.
                If TypeOf obj Is C1.Win.C1FlexGrid.C1FlexGrid Then

                    Dim gridTest As C1.Win.C1FlexGrid.C1FlexGrid = obj

                    With gridTest
                        ' Scans data rows only, from the first non-fixed row, comparing column 2,
                        ' which is where eItem stores nItemCnt.
                        For i As Short = .Rows.Fixed To .Rows.Count - 1
                            If .Item(i, 2) = CShort(vValue) Then
                                .Row = i
                                Exit For
                            End If
                        Next i
                    End With

                ElseIf TypeOf obj Is ComboBox Then

                    Dim cbo As ComboBox = obj

                    With cbo
                        Dim iIdx As Short

                        For iIdx = 0 To .Items.Count - 1
                            ' A Null value is read as 0 here through ThatsNullNum, while the grid,
                            ' option box and list box branches convert with CShort.
                            If .Items(iIdx).ItemData = mdlProc.ThatsNullNum(vValue, 0) Then
                                .SelectedIndex = iIdx
                                Exit For
                            End If
                        Next iIdx
                    End With

                ElseIf TypeOf obj Is userOptionBox Then

                    Dim optTest As userOptionBox = obj

                    With optTest
                        Dim iIdx As Short

                        ' The first item whose ItemData equals the value becomes the ListIndex,
                        ' and the search stops there.
                        For iIdx = 0 To obj.ListCount - 1
                            If obj.ItemData(iIdx) = CShort(vValue) Then
                                obj.ListIndex = iIdx
                                Exit For
                            End If
                        Next iIdx
                    End With

                Else

                    ' Any object that is not a grid, combo box or option box is cast to ListBox,
                    ' so other types fail on this assignment.
                    Dim cbo As ListBox = obj

                    With cbo
                        Dim iIdx As Short

                        For iIdx = 0 To .Items.Count - 1
                            If .Items(iIdx).ItemData = CShort(vValue) Then
                                .SelectedIndex = iIdx
                                Exit For
                            End If
                        Next iIdx
                    End With

                End If

            Case mdlSpe.genmProperty.eListIndex
                ' The option box is driven through ListIndex, and the standard list controls
                ' through SelectedIndex.
                If TypeOf obj Is userOptionBox Then obj.ListIndex = vValue Else obj.SelectedIndex = vValue

            Case mdlSpe.genmProperty.eCaption
                ' Only the form's own caption gets the extra suffix when gbStaffMode is set; other
                ' controls take the value unchanged.
                If obj Is Me Then
                    If gbStaffMode Then
                        obj.Text = vValue & " - スタッフモード"
                    Else
                        obj.Text = vValue
                    End If
                Else
                    obj.Text = vValue
                End If

            Case mdlSpe.genmProperty.eValue
                obj.Checked = vValue

            Case mdlSpe.genmProperty.eTitle
                obj.Text = vValue

            Case mdlSpe.genmProperty.eTitleBold
                ' Keeps the current font family and size and switches only the style between bold
                ' and regular.
                obj.Font = New System.Drawing.Font(CType(obj.Font, System.Drawing.Font), IIf(mdlSpeProc.GetBool(vValue), FontStyle.Bold, FontStyle.Regular))

            Case mdlSpe.genmProperty.eHead
                obj.Text = vValue
                ' The head is shown only when its text is non-empty and the flag in column 11 is
                ' true; an empty string hides it whatever the flag says.
                obj.Visible = (Len(vValue) > 0) And mdlSpeProc.GetToBln(mcCtr(nCtrNo, 11).TrueValue)

            Case mdlSpe.genmProperty.eHip
                obj.Text = vValue

            Case mdlSpe.genmProperty.eInfo1
                obj.Text = vValue
            Case mdlSpe.genmProperty.eLocked
                obj.ReadOnly = vValue
            Case mdlSpe.genmProperty.eVisible
                ' Layout is moved only after resizing has finished and only when the visible state
                ' actually changes; old True and new True does nothing.
                If mbResizeFinish = True Then
                    If mdlSpeProc.GetToBln(vValue) <> mdlSpeProc.GetToBln(vOldValue) Then
                        ProcSlidTop(nCtrNo, mdlSpeProc.GetToBln(vValue))
                        vOldValue = vValue
                    End If
                End If

            Case mdlSpe.genmProperty.eEnabled

                Dim grid As C1.Win.C1FlexGrid.C1FlexGrid

                ' GroupBox and Panel containers are handed to ProcFrameEnabled instead of having
                ' Enabled set here.
                If TypeOf obj Is GroupBox Then

                    ProcFrameEnabled(obj, CBool(vValue))

                ElseIf TypeOf obj Is Panel Then

                    ProcFrameEnabled(obj, CBool(vValue))

                ElseIf obj.Parent IsNot Nothing Then

                    ' When the parent is disabled, nothing changes, and the companion controls are
                    ' left alone as well.
                    If obj.Parent.Enabled Then

                        obj.Enabled = vValue

                        If TypeOf obj Is C1.Win.C1FlexGrid.C1FlexGrid Then
                            grid = obj
                            SetGridEnabledColor(grid, vValue)
                            obj = grid
                        End If

                        ' obj is reused to reach the head, title, hip and info1 controls of the
                        ' same control number, so they follow the main control's enabled state.
                        obj = GetCtrNo2Object(nCtrNo, mdlSpe.genmProperty.eHead)
                        obj.Enabled = vValue
                        obj = GetCtrNo2Object(nCtrNo, mdlSpe.genmProperty.eTitle)
                        obj.Enabled = vValue
                        obj = GetCtrNo2Object(nCtrNo, mdlSpe.genmProperty.eHip)
                        obj.Enabled = vValue
                        obj = GetCtrNo2Object(nCtrNo, mdlSpe.genmProperty.eInfo1)
                        obj.Enabled = vValue
                    End If
                End If

            Case mdlSpe.genmProperty.eEditable

                Dim grid As C1.Win.C1FlexGrid.C1FlexGrid

                ' Tests bit 4 of the value; 5 And 4 gives 4 and marks every row from row 1 as
                ' editable in column 0, while 3 And 4 gives 0 and marks none.
                If CBool(vValue And 4) Then
                    If obj.Rows.Count > 1 Then
                        For i As Integer = 1 To obj.Rows.Count - 1

                            obj.item(i, 0) = mdlProc.ThatsNullNum(mdlSpe.genumGridCriEditable.eTrue, 0).ToString

                        Next i
                    End If
                End If

                ' The grid colour follows the flag in column 19 of mcCtr, not vValue.
                grid = obj
                SetGridEnabledColor(grid, mdlSpeProc.GetToBln(Me.mcCtr(nCtrNo, 19).TrueValue))
                obj = grid

            Case mdlSpe.genmProperty.eItem
                'clear each itemも考慮する
                If TypeOf obj Is C1.Win.C1FlexGrid.C1FlexGrid Then
                    Dim aaa As C1.Win.C1FlexGrid.C1FlexGrid = obj
                    With aaa
                        ' bClear first cuts the grid back to its fixed rows. One row is then
                        ' appended, with the text in column 1 and nItemCnt in column 2, which eNo
                        ' searches.
                        If bClear Then
                            .Rows.Count = .Rows.Fixed
                        End If
                        .Rows.Count = .Rows.Count + 1
                        .Item(.Rows.Count - 1, 1) = vValue
                        .Item(.Rows.Count - 1, 2) = nItemCnt
                    End With
                ElseIf TypeOf obj Is userOptionBox Then
                    If bClear Then
                        obj.Clear()
                    End If
                    obj.AddItem(vValue)
                    ' The new item is the last one, so its ItemData is set at ListCount - 1.
                    obj.ItemData(obj.ListCount - 1) = nItemCnt
                Else
                    If bClear Then
                        obj.Items.Clear()
                    End If
                    obj.Items.Add(New classComboBoxItem(vValue, nItemCnt))
                End If

            Case mdlSpe.genmProperty.eInfo2
                ' Non-empty info text underlines the label and gives it the help cursor; empty
                ' text restores the regular font and the default cursor.
                If Len(vValue) Then
                    obj.Font = New System.Drawing.Font(ThatsNull(obj.Font.Name), CSng(ThatsNullCur(obj.Font.Size, 0)), FontStyle.Underline)
                    obj.Cursor = System.Windows.Forms.Cursors.Help
                Else
                    obj.Font = New System.Drawing.Font(ThatsNull(obj.Font.Name), CSng(ThatsNullCur(obj.Font.Size, 0)), FontStyle.Regular)
                    obj.Cursor = System.Windows.Forms.Cursors.Default
                End If

            Case mdlSpe.genmProperty.eLimit
                ' A false limit value turns the text red; true restores the normal control text
                ' colour.
                If CBool(vValue) Then
                    obj.ForeColor = System.Drawing.SystemColors.ControlText
                Else
                    obj.ForeColor = gcolorWordRed
                End If

            Case mdlSpe.genmProperty.eMaxBytes
                G_InputMaxBytes(obj, vValue)

            Case mdlSpe.genmProperty.eGridItem
                Dim aaa As C1.Win.C1FlexGrid.C1FlexGrid = obj
                With aaa

                    If bClear Then
                        .Rows.Count = .Rows.Fixed
                    End If

                    Dim sEditable As String

                    ' Bit 4 of the setting in column 24 decides whether every added row carries
                    ' the editable marker in column 0.
                    If (mdlSpeProc.ThatsNullInt(Me.mcCtr(nCtrNo, 24).TrueValue, 0) And 4) Then
                        sEditable = mdlProc.ThatsNullNum(mdlSpe.genumGridCriEditable.eTrue, 0).ToString
                    Else
                        sEditable = ""
                    End If

                    If Not vValue Is Nothing Then

                        Dim sCri() As String

                        ' GetCriDetail returns records joined by gsSep, which are split into a
                        ' flat array read in groups of six fields.
                        sCri = Split(Me.GetCriDetail(vValue, True), gsSep)

                        ' A UBound of 5 or more means there is at least one complete six-field
                        ' record.
                        If UBound(sCri) >= 5 Then
                            Dim j As Short

                            For j = 0 To UBound(sCri) Step 6

                                ' Only records whose second field has a length of 10, 11, 12 or 14
                                ' are added; one with a length of 13, for example, is skipped.
                                Select Case Len(sCri(j + 1))

                                    Case 10

                                    Case 11

                                    Case 12

                                    Case 14

                                    Case Else

                                        Continue For

                                End Select

                                ' An empty first field is shown as 0.
                                If Len(sCri(j)) = 0 Then
                                    sCri(j) = "0"
                                End If

                                ' Builds one tab-separated row: the editable marker, fields 0 to 4
                                ' as they are, and field 5 formatted by GetNumFormat.
                                .AddItem(sEditable & vbTab & sCri(j) & vbTab & sCri(j + 1) & vbTab & sCri(j + 2) & vbTab & sCri(j + 3) & vbTab & sCri(j + 4) & vbTab & mdlSpeProc.GetNumFormat(sCri(j + 5)))

                            Next j
                        End If

                    End If

                End With
                ' The colour is refreshed after the rows are loaded, again from the flag in column
                ' 19.
                SetGridEnabledColor(aaa, mdlSpeProc.GetToBln(mcCtr(nCtrNo, 19).TrueValue))

            Case mdlSpe.genmProperty.ecCode

                ' Looks for the row whose CODE equals the value. With no match the loop leaves i
                ' at Rows.Count; for example, with 4 rows, i ends at 4, so row 1's CODE is
                ' overwritten and row 1 is selected.
                If obj.Rows.Count > 1 Then

                    Dim i As Short

                    For i = 1 To obj.Rows.Count - 1

                        If obj(i, "CODE") = vValue Then
                            Exit For
                        End If

                    Next i

                    If i > obj.Rows.Count - 1 Then

                        i = 1
                        obj(i, "CODE") = vValue

                    End If

                    ' Setting Row to 0 first makes the assignment of i a change even when i was
                    ' already the current row.
                    obj.Row = 0
                    obj.Row = i

                    ' Scrolls so that the selected row becomes the top row only when it lies
                    ' outside the visible range.
                    If i < obj.TopRow Or i > obj.BottomRow Then
                        obj.TopRow = i
                    End If


                End If

            Case mdlSpe.genmProperty.eCName, mdlSpe.genmProperty.ecStand, mdlSpe.genmProperty.eCUnit, mdlSpe.genmProperty.eCPrice

                With obj
                    If obj.Rows.Count > 1 Then
                        If eProperty = mdlSpe.genmProperty.eCPrice Then
                            ' The target column is the NAME column plus the property's offset from
                            ' eCName, so the enum order must match the column order; the price is
                            ' formatted first.
                            obj(obj.Row, obj.Cols("NAME").Index + eProperty - mdlSpe.genmProperty.eCName) = GetNumFormat(vValue)
                        Else
                            obj(obj.Row, obj.Cols("NAME").Index + eProperty - mdlSpe.genmProperty.eCName) = vValue
                        End If
                    End If
                End With

            Case mdlSpe.genmProperty.eNumOnly
                If TypeOf obj Is ComboBox Or _
                   TypeOf obj Is TextBox Then

                    ' An IME mode of 2 is ImeMode.Off, which keeps input methods off for
                    ' numeric-only fields; 0 leaves the IME uncontrolled.
                    If vValue Then
                        obj.IMEMode = 2
                    Else
                        obj.IMEMode = 0 'System.Windows.Forms.ImeMode.NoControl
                    End If

                End If

            Case mdlSpe.genmProperty.eHeadBold

                ' Acts only when the bold state changes, so the 30-unit shift of Top is not
                ' applied twice. Bold gives a border, inverted colours and a bold font, and moves
                ' the control up; clearing reverses this and turns AutoSize on.
                If mdlSpeProc.GetToBln(vOldValue) <> vValue Then

                    If vValue Then
                        obj.BorderStyle = 1
                        obj.BackColor = System.Drawing.SystemColors.WindowText
                        obj.ForeColor = System.Drawing.SystemColors.HighlightText
                        With CType(obj.Font, System.Drawing.Font)
                            obj.Font = New System.Drawing.Font(.Name, .Size, FontStyle.Bold)
                        End With
                        obj.Top = obj.Top - 30
                    Else
                        obj.BorderStyle = 0
                        obj.BackColor = System.Drawing.SystemColors.Control
                        obj.ForeColor = System.Drawing.SystemColors.WindowText
                        With CType(obj.Font, System.Drawing.Font)
                            obj.Font = New System.Drawing.Font(.Name, .Size, FontStyle.Regular)
                        End With
                        obj.Top = obj.Top + 30
                        obj.Autosize = True
                    End If

                End If

        End Select

    End Sub

End Class

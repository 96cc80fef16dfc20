' Shows a modal dialog of planting-calculation conditions for one item and passes the choices back
' as a condition string. The caller sets ValCode, SpeCode and AutoCalcCondition, then calls
' ShowForm. ShowForm sets the title from SpeCode and snaps the height read from ValCode to a
' PlantTable row. It then fills up to nine checkboxes and five label/combo rows from header and
' detail row pairs, preselecting them from AutoCalcCondition, before sizing and showing the form.
' Cmd_OK_Click writes the chosen conditions into AutoCalcCondition, and Cmd_Cancel_Click makes
' ShowForm return "-2".
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class formPlantCalc
	Inherits System.Windows.Forms.Form
	
	'インスタンス変数
	Public Property ValCode() As String
		Get
			Return msValCode
		End Get
		Set(ByVal Value As String)
			msValCode = Value
		End Set
	End Property
    ''' <summary>
    ''' Backing field for ValCode. ShowForm reads characters 7–12 as the height ×100 and characters
    ''' 8–12 for the quantity tooltips, so ValCode must be set before ShowForm.
    ''' </summary>
    Private msValCode As String
	
	''' <summary>
	''' The last four characters pick the title and the PlantTable Kind. Under Option Strict Off,
	''' the whole value is compared as a number against 90210, 90410 and 90411 to choose tooltips.
	''' </summary>
	Public Property SpeCode() As String
		Get
			Return msSpeCode
		End Get
		Set(ByVal Value As String)
			msSpeCode = Value
		End Set
	End Property
    Private msSpeCode As String
	
	''' <summary>
	''' This works both ways: ShowForm searches it to preselect controls, and Cmd_OK_Click
	''' overwrites it. It is cleared when no control applies and left unchanged on cancel.
	''' </summary>
	Public Property AutoCalcCondition() As String
		Get
			Return msAutoCalcCondition
		End Get
		Set(ByVal Value As String)
			msAutoCalcCondition = Value
		End Set
	End Property
    Private msAutoCalcCondition As String
	
    ''' <summary>
    ''' Returns "-1" when no table row is at or below Hc or the controls cannot be built, and "-2"
    ''' on cancel. Otherwise it returns Nothing: after OK, and when no control applies. The chosen
    ''' conditions come back through AutoCalcCondition.
    ''' </summary>
    Public Function ShowForm(ByVal frmParent As System.Windows.Forms.Form) As String
        ' Any error raised in the body jumps to ErrorHandler. An example is a Disp without "["
        ' that reaches the S1 branch.
        On Error GoTo ErrorHandler
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim sBefLblText2 As String
        Dim sDisp2 As String

        Dim strSpeCode As String
        Dim rsPlant As DataTable
        Dim idx As Integer

        Dim intCheckBoxWidth As Single
        Dim intCheckBoxHeight As Single
        Dim intComboBox1Height As Single
        Dim intChkLeft As Single

        Dim tmpRect As Drawing.Rectangle

        Dim sCond As String
        Dim sDisp As String
        Dim sSelect As String

        Dim Hc As Decimal

        sCond = ""
        sDisp = ""
        ' For example, if characters 7–12 of ValCode read as 150, Hc is 1.5. If they read as 1, Hc
        ' is 0.01.
        Hc = CDec(ThatsNullCur(Mid(ValCode, 7, 6), 0)) * (1 / 100)
        ' For example, SpeCode "90210" gives strSpeCode "0210". Its first two characters "02"
        ' choose the title prefix, and its last character "0" chooses the work type.
        strSpeCode = Microsoft.VisualBasic.Right(SpeCode, 4)
        Select Case Microsoft.VisualBasic.Left(strSpeCode, 2)
            Case "01" : Me.Text = "公園植栽(歩掛)－"
            Case "02" : Me.Text = "公園植栽(市場単価)－"
            Case "03" : Me.Text = "道路植栽(歩掛)－"
            Case "04" : Me.Text = "道路植栽(市場単価)－"
            Case "05" : Me.Text = "ＴＯ型 公園植栽(歩掛)－"
            Case "06" : Me.Text = "都市再生機構 植栽(歩掛)－"
            Case "07" : Me.Text = "道路公団植栽(歩掛)－"
            Case "08" : Me.Text = "ＴＯ型 道路植栽(歩掛)－"
            Case Else : Me.Text = ""
        End Select
        ' Only the last digit "0" looks at Hc. For example, Hc 0.02 adds 地被類植付, and any Hc not
        ' listed adds 植樹. Digits with no case keep just the prefix.
        Select Case Microsoft.VisualBasic.Right(strSpeCode, 1)
            Case "0"
                Select Case Hc
                    Case 0.01D : Me.Text = Me.Text & "張芝"
                    Case 0.02D, 0.03D : Me.Text = Me.Text & "地被類植付"
                    Case 0.04D : Me.Text = Me.Text & "草花植付"
                    Case Else : Me.Text = Me.Text & "植樹"
                End Select
            Case "1" : Me.Text = Me.Text & "掘取"
            Case "2" : Me.Text = Me.Text & "移植"
            Case "7" : Me.Text = Me.Text & "運搬"
        End Select

        ' For kinds 02, 03 and 04 with last digit 0 and Hc 0.01, the whole title is replaced, not
        ' appended to.
        If Microsoft.VisualBasic.Left(strSpeCode, 2) = "02" And Microsoft.VisualBasic.Right(strSpeCode, 1) = "0" Then
            If CDbl(Hc) = 0.01 Then Me.Text = "公園植栽(歩掛)－張芝工"
        End If
        If Microsoft.VisualBasic.Left(strSpeCode, 2) = "04" And Microsoft.VisualBasic.Right(strSpeCode, 1) = "0" Then
            If CDbl(Hc) = 0.01 Then Me.Text = "公園植栽(歩掛)－張芝工"
        End If
        If Microsoft.VisualBasic.Left(strSpeCode, 2) = "03" And Microsoft.VisualBasic.Right(strSpeCode, 1) = "0" Then
            If CDbl(Hc) = 0.01 Then Me.Text = "公園植栽(歩掛)－張芝工"
        End If

        ' Picks the largest Col=0 height at or below Hc, so Hc is snapped down to a table row. For
        ' example, with rows 1.5 and 2.0 and Hc 1.7, Hc becomes 1.5. Single quotes in the kind are
        ' doubled for the SQL literal.
        sSelect = "SELECT HC FROM Planttable WHERE Kind = '" & Replace(strSpeCode, "'", "''") & "' AND Col=0 AND HC <= " & Hc & " ORDER BY HC DESC;"
        rsPlant = gclsDbVal.DataTable(sSelect)
        Using rsPlant
            ' With no row at or below Hc, the function returns before any control is touched.
            If Not rsPlant Is Nothing AndAlso rsPlant.Rows.Count > 0 Then
                Hc = ThatsNullNum(rsPlant.Rows(0).Item("HC"), 0)
            Else
                Return "-1"
            End If
            rsPlant.Dispose()
        End Using

        ' Every label, combo and checkbox is hidden, and labels and combo items are cleared. The
        ' layout code and Cmd_OK_Click go by Visible, and the duplicate check against
        ' LblCondition1 must only see labels made in this call.
        For i = 0 To 4
            LblCondition1(i).Visible = False
            LblCondition1(i).Text = ""
            LblCondition2(i).Visible = False
            LblCondition2(i).Text = ""
            CboCondition1(i).Visible = False
            CboCondition1(i).Items.Clear()
            CboCondition1(i).Text = ""
            CboCondition2(i).Visible = False
            CboCondition2(i).Items.Clear()
        Next i
        For i = 0 To 8
            ChkCondition(i).Visible = False
            ChkCondition(i).CheckState = System.Windows.Forms.CheckState.Unchecked
        Next i
        ' k is also the index of the next free ChkCondition, and j the index of the next free
        ' label/combo row. Both stay 0 when nothing applies.
        k = 0       'チェックボックスカウント
        j = 0       'コンボボックスカウント
        Dim k2 As Short
        k2 = 0

        Dim slblText1 As String
        Dim sLblText2 As String
        Dim sComText2 As String
        slblText1 = ""
        sLblText2 = ""
        sComText2 = ""

        ' Only rows at HC 0 or at the snapped height are read. Within each COL, the HC=0 header
        ' row therefore sorts ahead of the detail row for that height.
        sSelect = "SELECT * FROM PlantTable WHERE Kind = '" & Replace(strSpeCode, "'", "''") & "' AND COL > 49 AND (HC = 0 OR HC = " & Hc & ") ORDER BY Kind ,COL , HC;"
        rsPlant = gclsDbVal.DataTable(sSelect)
        Using rsPlant
            If Not rsPlant Is Nothing AndAlso rsPlant.Rows.Count > 0 Then
                ' The loop works as a two-row state machine. A header row (HC "0") loads sCond,
                ' sDisp and sDisp2, and the next detail row uses them to build one control, then
                ' clears sCond. A detail row that finds sCond empty is skipped.
                For idx = 0 To rsPlant.Rows.Count - 1
                    If ThatsNull(rsPlant.Rows(idx).Item("HC")) = "0" Then
                        ' The first field of the header's Number is the control type. A header
                        ' whose type field is not above 0 only arms the loop when its Code is
                        ' "S1".
                        If ChooseData(ThatsNull(rsPlant.Rows(idx).Item("Number")), 1) > 0 Then
                            sLblText2 = ""
                            For i = 0 To 5
                                ' A header whose Disp matches a checkbox text, or whose first Disp
                                ' field matches a label already built, is not armed again. This
                                ' stops the same condition appearing twice.
                                If ChkCondition(i).Text = ThatsNull(rsPlant.Rows(idx).Item("Disp")) Then
                                    sLblText2 = "NO"
                                End If
                            Next i
                            For i = 0 To 3
                                If LblCondition1(i).Text = ThatsNull(ChooseData(ThatsNull(rsPlant.Rows(idx).Item("Disp")), 1)) Then
                                    sLblText2 = "NO"
                                End If
                            Next i
                            If sLblText2 = "" Then
                                sCond = ThatsNull(rsPlant.Rows(idx).Item("Code"))
                                sDisp = ThatsNull(rsPlant.Rows(idx).Item("Disp"))
                                sDisp2 = ThatsNull(rsPlant.Rows(idx).Item("Number"))
                            Else
                                sCond = ""
                            End If
                        ElseIf ThatsNull(rsPlant.Rows(idx).Item("Code")) = "S1" Then
                            sCond = ThatsNull(rsPlant.Rows(idx).Item("Code"))
                            sDisp = ThatsNull(rsPlant.Rows(idx).Item("Disp"))
                            sDisp2 = ThatsNull(rsPlant.Rows(idx).Item("Number"))
                        Else
                            sCond = ""
                        End If
                    Else
                        ' Detail rows skip straight to L_NEXT when no header armed them, but
                        ' sBefLblText2 is still updated there.
                        If sCond = "" Then GoTo L_NEXT
                        If CDbl(Hc) <= ThatsNull(rsPlant.Rows(idx).Item("HC")) Then
                            ' A detail row with an empty Code disarms the header without making a
                            ' control.
                            If ThatsNull(rsPlant.Rows(idx).Item("Code")) = "" Then
                                sCond = ""
                            Else
                                '1:チェックボックス 2:コンボボックス他 3:コンボボックス(SM2再生砂客土)
                                Select Case ChooseData(ThatsNull(sDisp2), 1)
                                    Case "1"
                                        'チェックボックス
                                        ChkCondition(k).Text = ChooseData(sDisp, 1)
                                        ' The checkbox keeps the header Code in Tag. Cmd_OK_Click
                                        ' writes that Tag out when the box is ticked.
                                        ChkCondition(k).Tag = sCond
                                        ChkCondition(k).Visible = True
                                        ' InStr returns a nonzero position when the Tag appears
                                        ' anywhere in AutoCalcCondition, and Option Strict Off
                                        ' lets that position count as True.
                                        If InStr(AutoCalcCondition, ChkCondition(k).Tag) Then
                                            ChkCondition(k).CheckState = System.Windows.Forms.CheckState.Checked
                                        Else
                                            ChkCondition(k).CheckState = System.Windows.Forms.CheckState.Unchecked
                                        End If
                                        Select Case Microsoft.VisualBasic.Left(ChooseData(sDisp, 1), 2)
                                            Case "時間" : ToolTip1.SetToolTip(ChkCondition(k), "通常勤務すべき1日の作業時間(所定労働時間)を7時間以下4時間以上に制限する場合")
                                            Case "夜間" : ToolTip1.SetToolTip(ChkCondition(k), "通常勤務すべき時間(所定労働時間)帯を変更して作業時間が夜間(20時~6時)にかかる場合")
                                        End Select
                                        k = k + 1
                                        sCond = ""
                                    Case "2"
                                        'コンボボックス
                                        LblCondition1(j).Text = ChooseData(sDisp, 1)
                                        ' The first and second Disp fields become the texts before
                                        ' and after the combo.
                                        LblCondition2(j).Text = ChooseData(sDisp, 2)
                                        ' Items come from Number fields 2 to 40 and stop at the
                                        ' first empty field. Field 1 is the type, so it is never
                                        ' an item.
                                        For i = 2 To 40
                                            If ChooseData(sDisp2, i) = "" Then Exit For
                                            CboCondition1(j).Items.Add(ChooseData(sDisp2, i))
                                        Next i
                                        ' Tag holds both Code fields and the fourth Disp field,
                                        ' joined with ";".
                                        CboCondition1(j).Tag = ChooseData(sCond, 1) & ";" & ChooseData(sCond, 2) & ";" & ChooseData(sDisp, 4)
                                        LblCondition1(j).Visible = True
                                        LblCondition2(j).Visible = True
                                        CboCondition1(j).Visible = True
                                        If InStr(AutoCalcCondition, ChooseData(sCond, 1)) Then
                                            ' The text between the two Code markers is copied from
                                            ' AutoCalcCondition. The +2 and -2 skip a
                                            ' two-character first marker. For example, if part 1
                                            ' is found at position 5 and part 2 at position 10,
                                            ' Text = Mid(s, 7, 3).
                                            CboCondition1(j).Text = Mid(AutoCalcCondition, InStr(AutoCalcCondition, ChooseData(sCond, 1)) + 2, InStr(AutoCalcCondition, ChooseData(sCond, 2)) - InStr(AutoCalcCondition, ChooseData(sCond, 1)) - 2)
                                        Else
                                            ' Without a saved value, the third Disp field is the
                                            ' default text.
                                            CboCondition1(j).Text = ChooseData(sDisp, 3)
                                        End If
                                        ' A fourth Disp field of "NUM" (any case) turns the input
                                        ' method off for numeric entry.
                                        If UCase(ChooseData(sDisp, 4)) = "NUM" Then
                                            CboCondition1(j).ImeMode = System.Windows.Forms.ImeMode.Off
                                        Else
                                            CboCondition1(j).ImeMode = System.Windows.Forms.ImeMode.NoControl
                                        End If
                                        j = j + 1
                                        sCond = ""
                                    Case "3"
                                        LblCondition1(j).Text = ChooseData(sDisp, 1)
                                        LblCondition2(j).Text = ChooseData(sDisp, 2)
                                        For i = 2 To 40
                                            If ChooseData(sDisp2, i) = "" Then Exit For
                                            CboCondition2(j).Items.Add(ChooseData(sDisp2, i))
                                        Next i
                                        ' Index 0 is the default. The first item whose text
                                        ' appears in AutoCalcCondition then wins, which matches
                                        ' Cmd_OK_Click appending the chosen CboCondition2 text as
                                        ' it stands.
                                        CboCondition2(j).SelectedIndex = 0
                                        For i = 0 To CboCondition2(j).Items.Count - 1
                                            If InStr(AutoCalcCondition, VB6.GetItemString(CboCondition2(j), i)) > 0 Then
                                                CboCondition2(j).SelectedIndex = i
                                                Exit For
                                            End If
                                        Next i
                                        LblCondition1(j).Visible = True
                                        LblCondition2(j).Visible = True
                                        CboCondition2(j).Visible = True
                                        j = j + 1
                                        sCond = ""
                                End Select
                            End If
                            ' sCond is still "S1" here only when none of the type cases above
                            ' cleared it.
                            If sCond = "S1" Then
                                For i = 0 To 4
                                    ' sBefLblText2 is the previous row's Disp, and the label is
                                    ' its text before "[". For example, "ABC[DE]" gives "ABC". If
                                    ' no row 0–4 has this label, the loop ends with i = 5.
                                    If LblCondition1(i).Text = Microsoft.VisualBasic.Left(sBefLblText2, InStr(sBefLblText2, "[") - 1) Then Exit For
                                Next i
                                If i = 5 Then
                                    LblCondition1(j).Text = Microsoft.VisualBasic.Left(sBefLblText2, InStr(sBefLblText2, "[") - 1)
                                    ' A new row starts with an "…以上" item, using 鉢 when Disp
                                    ' contains 鉢 and 本 otherwise, with data 9999. It then adds
                                    ' this row's bracket text with Number field 4 as its data.
                                    Call CboCondition2(j).Items.Add(New classComboBoxItem(ChooseData(ThatsNull(rsPlant.Rows(idx).Item("Number")), 5) & IIf(InStr(ThatsNull(rsPlant.Rows(idx).Item("Disp")), "鉢") <> 0, "鉢", "本") & "以上", 9999))
                                    CboCondition2(j).Items.Add(New classComboBoxItem(Mid(ThatsNull(rsPlant.Rows(idx).Item("Disp")), InStr(ThatsNull(rsPlant.Rows(idx).Item("Disp")), "[") + 1, _
                                    InStr(ThatsNull(rsPlant.Rows(idx).Item("Disp")), "]") - InStr(ThatsNull(rsPlant.Rows(idx).Item("Disp")), "[") - 1), CInt(ChooseData(ThatsNull(rsPlant.Rows(idx).Item("Number")), 4))))
                                    CboCondition2(j).SelectedIndex = 0
                                    LblCondition1(j).Visible = True
                                    CboCondition2(j).Visible = True
                                    ' The tooltip wording depends on SpeCode and on ValCode
                                    ' characters 8–12, read without the /100 scaling. For example,
                                    ' "00300" under 90411 is not below 300, so the 高木 text is
                                    ' used.
                                    Select Case SpeCode
                                        Case 90210
                                            If ThatsNullCur(Mid(ValCode, 8, 5), 0) < 5 Then
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における地被類数量")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における地被類数量")

                                            ElseIf ThatsNullCur(Mid(ValCode, 8, 5), 0) < 50 Then
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における低木数量")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における低木数量")
                                            Else
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における中木数量")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における中木数量")
                                            End If
                                        Case 90410
                                            If ThatsNullCur(Mid(ValCode, 8, 5), 0) < 5 Then
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における地被類数量")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における地被類数量")
                                            ElseIf ThatsNullCur(Mid(ValCode, 8, 5), 0) < 60 Then
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における低木数量(補植の数量も含める)")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における低木数量(補植の数量も含める)")
                                            Else
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における中木及び高木の合計数量(補植の数量も含める)")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における中木及び高木の合計数量(補植の数量も含める)")
                                            End If
                                        Case 90411
                                            If ThatsNullCur(Mid(ValCode, 8, 5), 0) < 5 Then
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における地被類数量")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における地被類数量")
                                            ElseIf ThatsNullCur(Mid(ValCode, 8, 5), 0) < 300 Then
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における低木及び中木の合計数量")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における低木及び中木の合計数量")
                                            Else
                                                ToolTip1.SetToolTip(LblCondition1(j), "1工事における高木数量")
                                                ToolTip1.SetToolTip(CboCondition2(j), "1工事における高木数量")
                                            End If
                                    End Select
                                    j = j + 1
                                Else
                                    ' A later S1 row with the same label prefix adds its bracket
                                    ' item to the existing row i instead of making a new row.
                                    CboCondition2(i).Items.Add(New classComboBoxItem(Mid(ThatsNull(rsPlant.Rows(idx).Item("Disp")), InStr(ThatsNull(rsPlant.Rows(idx).Item("Disp")), "[") + 1, _
                                    InStr(ThatsNull(rsPlant.Rows(idx).Item("Disp")), "]") - InStr(ThatsNull(rsPlant.Rows(idx).Item("Disp")), "[") - 1), CInt(ChooseData(ThatsNull(rsPlant.Rows(idx).Item("Number")), 4))))
                                End If
                                sCond = ""
                            End If
                        End If
                    End If
L_NEXT:
                    ' This is updated for every row, skipped ones included, so the S1 branch
                    ' always sees the Disp of the row just before it.
                    sBefLblText2 = ThatsNull(rsPlant.Rows(idx).Item("Disp"))
                Next idx
            End If
        End Using

        tmpRect = System.Windows.Forms.Screen.GetWorkingArea(CType(Me, System.Windows.Forms.Control))

        ' The form is moved below the working area before the Show/Hide pair, so the brief show
        ' happens off screen.
        Me.Top = Me.Top + (tmpRect.Bottom * 2)

        'フォームを開く
        Me.Show()
        Me.Hide()
        intChkLeft = 0
        If j + k = 0 Then
            '歩掛毎のチェックボックスがひとつも存在しない場合
            Me.Hide()
            intCheckBoxWidth = 0
            intCheckBoxHeight = 0
            intComboBox1Height = 0

        ElseIf j = 0 Then
            '時間的制約をなくすために部材数量を減じるコンボボックスが１件も存在しない場合
            Cmd_OK.Left = ChkCondition(0).Left + ChkCondition(0).Width
            Cmd_Cancel.Left = Cmd_OK.Left
            Cmd_Tekiyo.Left = Cmd_OK.Left
            Me.Width = Cmd_OK.Left + Cmd_OK.Width + 13
            ' Here intCheckBoxWidth holds the bottom edge of Cmd_Cancel. All three variables are
            ' bottoms that are compared when the height is set.
            intCheckBoxWidth = Cmd_Cancel.Height + Cmd_Cancel.Top
            intCheckBoxHeight = ChkCondition(k - 1).Height + ChkCondition(k - 1).Top
            intComboBox1Height = 0

        ElseIf k = 0 Then
            'チェックボックスが１件も存在しない場合
            'ラベル、コンボボックスの幅を調節する
            For i = 0 To 4
                ' With no checkboxes, the combo rows move into the checkbox column and the buttons
                ' follow the widest row.
                CboCondition1(i).Left = ChkCondition(1).Left + 6
                CboCondition2(i).Left = ChkCondition(1).Left + 6
                LblCondition1(i).Left = ChkCondition(1).Left
                LblCondition2(i).Left = CboCondition1(i).Left + CboCondition1(i).Width + 6
                If CboCondition1(i).Visible = True Then
                    ' Selecting item 0 replaces the text preset from AutoCalcCondition or Disp for
                    ' every visible CboCondition1.
                    CboCondition1(i).SelectedIndex = 0
                End If
                ' All five rows are measured, hidden ones included. The fallback below applies
                ' only when every row's right edge is 0.
                If intChkLeft < LblCondition2(i).Left + LblCondition2(i).Width Then
                    intChkLeft = LblCondition2(i).Left + LblCondition2(i).Width
                End If
            Next i
            If intChkLeft = 0 Then intChkLeft = LblCondition2(1).Left + LblCondition2(1).Width
            Cmd_OK.Left = intChkLeft + 13
            Cmd_Cancel.Left = Cmd_OK.Left
            Cmd_Tekiyo.Left = Cmd_OK.Left
            Me.Width = Cmd_OK.Left + Cmd_OK.Width + 13
            intCheckBoxWidth = Cmd_Cancel.Height + Cmd_Cancel.Top
            intCheckBoxHeight = 0
            ' Row j-1 is the last row filled, so its bottom is the lowest combo edge.
            intComboBox1Height = CboCondition1(j - 1).Height + CboCondition1(j - 1).Top

        Else
            ' When both kinds exist, the default layout stays and only the bottoms are collected.
            intCheckBoxWidth = Cmd_Cancel.Height + Cmd_Cancel.Top
            intCheckBoxHeight = ChkCondition(k - 1).Height + ChkCondition(k - 1).Top
            intComboBox1Height = CboCondition1(j - 1).Height + CboCondition1(j - 1).Top
        End If
        Cmd_Tekiyo.Visible = False
        ' When nothing applies, the dialog is never shown and no earlier condition string
        ' survives.
        If j + k = 0 Then
            AutoCalcCondition = ""
            Exit Function
        End If
        ' The client height is the largest of the three bottoms, plus the border and caption size,
        ' plus ChkCondition(0).Top as a bottom margin. For example, bottoms 200, 150 and 180 give
        ' 200 plus the frame plus that margin.
        Me.Height = IIf(intCheckBoxWidth > intCheckBoxHeight, IIf(intCheckBoxWidth > intComboBox1Height, intCheckBoxWidth, intComboBox1Height), IIf(intCheckBoxHeight > intComboBox1Height, intCheckBoxHeight, intComboBox1Height)) + (Me.Height - Me.ClientSize.Height) + ChkCondition(0).Top

        G_ShowDialog(Me, frmParent)

        ' Only Cancel is told apart here; any other result falls through to the OK path.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Return "-2"
        End If
        Exit Function
ErrorHandler:
        ' Nothing was chosen, so "-1" makes the caller skip the calculation.
        Return "-1"
    End Function
	
	''' <summary>
	''' Builds AutoCalcCondition from the visible controls: ticked checkbox tags first, then each of
	''' the five rows in order.
	''' </summary>
	Private Sub Cmd_OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_OK.Click
		Dim i As Integer
		Dim sCondition As String
		
        sCondition = ""
		' Each ticked tag is followed by a space, for example "A1 B2 ".
		For i = 0 To 8
			If ChkCondition(i).Visible = True And ChkCondition(i).CheckState = System.Windows.Forms.CheckState.Checked Then
				sCondition = sCondition & ChkCondition(CShort(i)).Tag & " "
			End If
		Next i
		For i = 0 To 4
			If CboCondition1(CShort(i)).Visible = True Then
				If LblCondition1(CShort(i)).Text = "施工規模" Then
                    Dim strQuantity As String
                    ' The selected item's data ×100 is formatted as six digits. Data 50 gives
                    ' "005000", and the 9999 "以上" item gives "999900".
                    strQuantity = CStr(VB6.Format(CboCondition1(CShort(i)).Items(CboCondition1(CShort(i)).SelectedIndex).ItemData * 100, "000000"))
                    sCondition = sCondition & ";S1" & ";GC1" & strQuantity & ";SM1" & strQuantity & ";SM2000000;ME1" & strQuantity & ";LA1000000;PO1" & strQuantity & ";PO2" & strQuantity & ";"
                ElseIf CboCondition1(CShort(i)).Text <> VB6.GetItemString(CboCondition1(CShort(i)), 0) Then
                    sCondition = sCondition & " " & LblCondition1(CShort(i)).Text & CboCondition1(CShort(i)).Text & LblCondition2(CShort(i)).Text
                End If
            End If
            If CboCondition2(CShort(i)).Visible = True Then
                If LblCondition1(CShort(i)).Text = "施工規模" Then
                    Dim strQuantity As String
                    strQuantity = CStr(VB6.Format(CboCondition2(CShort(i)).Items(CboCondition2(CShort(i)).SelectedIndex).ItemData * 100, "000000"))
                    ' Unlike the CboCondition1 branch, which always writes LA1000000, this branch
                    ' writes the quantity after LA1.
                    sCondition = sCondition & ";S1" & ";GC1" & strQuantity & ";SM1" & strQuantity & ";SM2000000;ME1" & strQuantity & ";LA1" & strQuantity & ";PO1" & strQuantity & ";PO2" & strQuantity & ";"
                Else
                    ' The selected text is appended with no separator. ShowForm's InStr search
                    ' finds it there on the next call.
                    If CboCondition2(CShort(i)).SelectedIndex > -1 Then
                        sCondition = sCondition & CboCondition2(CShort(i)).Text
                    End If
                End If
            End If
		Next i
		' Setting DialogResult on the modal form closes it and lets ShowForm go on.
		msAutoCalcCondition = sCondition
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
	
	''' <summary>
	''' Setting DialogResult to Cancel closes the dialog. ShowForm then returns "-2", and
	''' AutoCalcCondition keeps its old value.
	''' </summary>
	Private Sub Cmd_Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Cancel.Click
		
		'依頼元にその旨を返す
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		
	End Sub
End Class

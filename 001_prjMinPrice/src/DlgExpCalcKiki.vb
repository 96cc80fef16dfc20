' Collects the settings for the equipment indirect cost: one option from each of two
' database-driven lists (gridSetubiList, gridKikiHosei), engineer and technician counts for the
' normal-work and system-integration rows of gridGijyutu, and an equipment unit price. On Load the
' grids are built, two fixed work rows are appended, and earlier values are pulled from
' dlgExpCalc.Get機器間接費 and gclsDataExp unless mbNotReadSetting is set. OK copies the chosen
' options, checked rows and counts back through dlgExpCalc.Set機器間接費 and saves the unit price. The
' two option lists share the HandleGridLikeOption helpers, which treat a hidden "Value" column as
' the selection flag. GetNumGijyutusya with "INIT" runs the same setup without Load, and with a
' code it reads one row's counts.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Friend Class DlgExpCalcKiki
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The pair of codes copied into the CodeA/CodeB columns of both emulated rows; it must be
    ''' assigned before EmulateCalcNumGijyutusya runs, which is why Load and the "INIT" path both
    ''' set it first.
    ''' </summary>
    Private msGijyutuCode(1) As String
    ''' <summary>
    ''' When True, Load calls ReadInitQuant instead of ReadSetting and ReadKikiTantaiPrice;
    ''' GetNumGijyutusya resets it to False for any non-empty code other than "INIT".
    ''' </summary>
    Private mbNotReadSetting As Boolean
    ''' <summary>
    ''' When True, Load moves the form down by twice the primary screen height so it is placed out
    ''' of view.
    ''' </summary>
    Private mbHideMode As Boolean = False


    ''' <summary>
    ''' Must be set before the form loads, because Load is the only place the flag is read.
    ''' </summary>
    Friend WriteOnly Property NotReadSetting() As Boolean
        Set(ByVal Value As Boolean)
            On Error Resume Next
            mbNotReadSetting = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like NotReadSetting, only takes effect if set before Load runs.
    ''' </summary>
    Friend WriteOnly Property HideMode() As Boolean
        Set(ByVal Value As Boolean)
            On Error Resume Next
            mbHideMode = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Set
    End Property

    ''' <summary>
    ''' c is always re-dimensioned to eight zeros first, so an empty code returns zeros. "INIT"
    ''' builds the grids and reads saved settings without Load, but does not read the unit price.
    ''' Any other code is matched exactly against the hidden Code column; on a hit c(0..3) get
    ''' Q1..Q4 and c(4..7) get QS1..QS4, and on a miss c stays zero and sCodeA/sCodeB keep the
    ''' caller's values.
    ''' </summary>
    Friend Sub GetNumGijyutusya(ByRef sValCode As String, ByRef c() As Decimal, ByRef sCodeA As String, ByRef sCodeB As String)
        On Error Resume Next
        ReDim c(7)
        If Len(sValCode) = 0 Then
            Exit Sub
        End If

        If sValCode = "INIT" Then
            msGijyutuCode(0) = "8103050010"
            msGijyutuCode(1) = "8103050020"
            InitGridSetubiList()
            InitGridKikiHosei()
            InitGridGijyutusya()
            EmulateCalcNumGijyutusya()
            ReadSetting()
            Exit Sub
        End If
        ' Any real lookup clears the flag, so a later Load reads the saved settings again.
        mbNotReadSetting = False

        Dim r As Integer
        With gridGijyutu
            ' Starts at row 0 with a case-sensitive full match and no wrap; -1 means no row has
            ' this code.
            r = .FindRow(sValCode, 0, .Cols("Code").Index, True, True, False)
            If r > -1 Then
                c(0) = ThatsNullNum(.Item(r, "Q1"))
                c(1) = ThatsNullNum(.Item(r, "Q2"))
                c(2) = ThatsNullNum(.Item(r, "Q3"))
                c(3) = ThatsNullNum(.Item(r, "Q4"))
                c(4) = ThatsNullNum(.Item(r, "QS1"))
                c(5) = ThatsNullNum(.Item(r, "QS2"))
                c(6) = ThatsNullNum(.Item(r, "QS3"))
                c(7) = ThatsNullNum(.Item(r, "QS4"))
                sCodeA = ThatsNull(.Item(r, "CodeA"))
                sCodeB = ThatsNull(.Item(r, "CodeB"))
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Closing with Cancel skips Set機器間接費 and the price save, so nothing entered here is kept.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        Dim sCode() As String
        Dim lQ1() As Decimal
        Dim lQS1() As Decimal
        Dim sCodeA() As String
        Dim lQ1A() As Decimal
        Dim lQS1A() As Decimal

        Dim curHosei As Decimal
        Dim lSMax As Integer
        Dim lS2Max As Integer
        Dim i As Integer
        Dim r As Integer
        Dim lS1Val As Integer
        Dim lS2Val As Integer

        ' The loop does not stop at the first match, so if several rows carried Value 1 the last
        ' one would win.
        With gridSetubiList
            For r = .Rows.Fixed To .Rows.Count - 1
                If .Item(r, "Value") = "1" Then
                    lS1Val = CInt(.Item(r, "Sml"))
                End If
            Next r
        End With

        ' Here the loop exits at the first flagged row, so the first match wins.
        With gridKikiHosei
            For r = .Rows.Fixed To .Rows.Count - 1
                If .Item(r, "Value") = "1" Then
                    lS2Val = CInt(.Item(r, "Sml"))
                    Exit For
                End If
            Next r
        End With

        ' Each array starts with one element, so when no row is checked Set機器間接費 still receives a
        ' single blank code and zero counts rather than an empty array.
        lSMax = 0
        lS2Max = 0
        ReDim sCode(0)
        ReDim lQ1(0)
        ReDim lQS1(0)
        ReDim sCodeA(0)
        ReDim lQ1A(0)
        ReDim lQS1A(0)
        With gridGijyutu
            ' Truncates the grid to the header plus the two rows from EmulateCalcNumGijyutusya.
            ' The text boxes are written into Q1/QS1 of row 1 (normal work) and row 2 (system
            ' integration) before the check columns are read.
            .Rows.Count = 3
            .Item(1, "Q1") = ThatsNullNum(txtSetubiMan0.Text)
            .Item(1, "QS1") = ThatsNullNum(txtSetubiMan1.Text)
            .Item(2, "Q1") = ThatsNullNum(txtSetubiMan2.Text)
            .Item(2, "QS1") = ThatsNullNum(txtSetubiMan3.Text)
            ' Rows checked in Chk1 go to the sCode arrays and rows checked in Chk2 go to the A
            ' arrays. With the default checks the result is sCode = {"990000000000001"} and sCodeA
            ' = {"990000000000002"}, each with its row's Q1 and QS1.
            For i = .Rows.Fixed To .Rows.Count - 1
                If .GetCellCheck(i, .Cols("Chk1").Index) = 1 Then
                    lSMax = lSMax + 1
                    ReDim Preserve sCode(lSMax - 1)
                    ReDim Preserve lQ1(lSMax - 1)
                    ReDim Preserve lQS1(lSMax - 1)
                    sCode(lSMax - 1) = CStr(.Item(i, "Code"))
                    lQ1(lSMax - 1) = CDec(.Item(i, "Q1"))
                    lQS1(lSMax - 1) = CDec(.Item(i, "QS1"))
                End If
                If .GetCellCheck(i, .Cols("Chk2").Index) = 1 Then
                    lS2Max = lS2Max + 1
                    ReDim Preserve sCodeA(lS2Max - 1)
                    ReDim Preserve lQ1A(lS2Max - 1)
                    ReDim Preserve lQS1A(lS2Max - 1)
                    sCodeA(lS2Max - 1) = CStr(.Item(i, "Code"))
                    lQ1A(lS2Max - 1) = CDec(.Item(i, "Q1"))
                    lQS1A(lS2Max - 1) = CDec(.Item(i, "QS1"))
                End If
            Next i
        End With

        curHosei = ThatsNullNum(txtKikiHosei.Text)
        ' The settings are handed over first and the unit price is saved next. Because of On Error
        ' Resume Next, a failing statement is skipped and DialogResult is still set to OK.
        Call dlgExpCalc.Set機器間接費(lS1Val, lS2Val, sCode, sCodeA, curHosei, lQ1, lQS1, lQ1A, lQS1A)
        Call SaveKikiTantaiPrice()

        DialogResult = System.Windows.Forms.DialogResult.OK
        If Err.Number <> 0 Then
            Err.Clear()
        End If
	End Sub

    Private Sub DlgExpCalcKiki_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Points context help at the chm file under gLpPath and opens topic id 1 for this form.
        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, 1)
        msGijyutuCode(0) = "8103050010"
        msGijyutuCode(1) = "8103050020"
        ' The grids must be rebuilt before the emulated rows are added, because InitGridGijyutusya
        ' resets gridGijyutu to its header row only.
        Call InitGridSetubiList()
        Call InitGridKikiHosei()
        Call InitGridGijyutusya()
        Call EmulateCalcNumGijyutusya()

        ' Saved settings and the stored unit price are read only when the caller has not set
        ' NotReadSetting.
        If Not mbNotReadSetting Then
            Call ReadSetting()
            Call ReadKikiTantaiPrice()
        Else
            Call ReadInitQuant()
        End If

        If mbHideMode Then
            Me.Top = Me.Top + System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 2
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Defines 15 named columns, of which only Chk1, Chk2, Name, Stand, Q1 and QS1 are shown. The
    ''' rest hold data that GetNumGijyutusya and cmdOK read.
    ''' </summary>
    Private Sub InitGridGijyutusya()
        On Error Resume Next
        Dim i As Integer

        With gridGijyutu
            .Rows.Count = 1
            .Cols.Count = 15
            .Rows.Fixed = 1
            .Cols.Fixed = 1

            .Cols(0).Name = "Code"
            .Cols(1).Name = "Chk1"
            .Cols(2).Name = "Chk2"
            .Cols(3).Name = "Name"
            .Cols(4).Name = "Stand"
            .Cols(5).Name = "Q1"
            .Cols(6).Name = "Q2"
            .Cols(7).Name = "Q3"
            .Cols(8).Name = "Q4"
            .Cols(9).Name = "QS1"
            .Cols(10).Name = "QS2"
            .Cols(11).Name = "QS3"
            .Cols(12).Name = "QS4"
            .Cols(13).Name = "CodeA"
            .Cols(14).Name = "CodeB"

            .Item(0, "Code") = "Code"
            .Item(0, "Chk1") = "対象"
            .Item(0, "Chk2") = "SI" & vbCrLf & "対象"
            .Item(0, "Name") = "名称"
            .Item(0, "Stand") = "規格"
            .Item(0, "Q1") = "技術者数"
            .Item(0, "QS1") = "技術員数"
            Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)
            .Cols.Item("Name").TextAlign = TextAlignEnum.LeftCenter
            .Cols.Item("Stand").TextAlign = TextAlignEnum.LeftCenter
            .Cols.Item("Code").Visible = False
            .Cols.Item("Chk1").Width = 33
            .Cols.Item("Chk2").Width = 33
            ' Name and Stand split the width left after the fixed columns (33 + 33 + 60 + 60 = 186
            ' px) and the vertical scroll bar.
            .Cols.Item("Name").Width = (.ClientSize.Width - 186 - SystemInformation.VerticalScrollBarWidth) / 2
            .Cols.Item("Stand").Width = (.ClientSize.Width - 186 - SystemInformation.VerticalScrollBarWidth) / 2
            .Cols.Item("Q1").Width = 60
            .Cols.Item("Q2").Visible = False
            .Cols.Item("Q3").Visible = False
            .Cols.Item("Q4").Visible = False
            .Cols.Item("QS1").Width = 60
            .Cols.Item("QS2").Visible = False
            .Cols.Item("QS3").Visible = False
            .Cols.Item("QS4").Visible = False
            .Cols.Item("CodeA").Visible = False
            .Cols.Item("CodeB").Visible = False

            .Rows(0).Height = .Rows(0).HeightDisplay * 2

            .ScrollBars = ScrollBars.Both
            .Enabled = True
            .AllowEditing = True
            .AllowResizing = AllowResizingEnum.Columns
            .Cols.MinSize = 10
            ' Freezes columns up to Chk2's index, so the checkboxes stay visible while scrolling
            ' sideways.
            .Cols.Frozen = .Cols.Item("Chk2").Index
        End With

        ' The totals grid copies gridGijyutu's column names, alignment, visibility and displayed
        ' widths, so that each total sits under its column. Row 0 is the normal total and row 1
        ' the SI total, and each label is merged across Chk1 to Stand.
        With gridGijyutuTotal
            .Rows.Count = 2
            .Cols.Count = gridGijyutu.Cols.Count
            .Rows.Fixed = 0
            .Cols.Fixed = 0

            For i = 0 To .Cols.Count - 1
                .Cols(i).TextAlign = gridGijyutu.Cols(i).TextAlign
                .Cols(i).Name = gridGijyutu.Cols(i).Name
                .Cols(i).Visible = gridGijyutu.Cols(i).Visible
                .Cols(i).Width = gridGijyutu.Cols(i).WidthDisplay
            Next i
            Call SetGridText(gridGijyutuTotal, 0, .Cols.Item("Chk1").Index, 0, .Cols.Item("Stand").Index, "対象数量合計")
            Call SetGridText(gridGijyutuTotal, 1, .Cols.Item("Chk1").Index, 1, .Cols.Item("Stand").Index, "対象数量合計（SI：システム・インテグレーション）")

            .AllowMerging = AllowMergingEnum.Free
            Call SetGridAllRowAllowMerging(.Rows, True)

            ' Sizes the totals grid to exactly two rows plus its border and places it at the
            ' bottom of fraSetubi. gridGijyutu is then shortened to end 6 px above it.
            .Height = .Rows(0).HeightDisplay + .Rows(1).HeightDisplay + (.Height - .ClientSize.Height)
            .Top = fraSetubi.Top + fraSetubi.Height - .Height
            gridGijyutu.Height = .Top - gridGijyutu.Top - 6
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Checking Chk1 unchecks Chk2 in the same row, and the reverse. Totals are recalculated after
    ''' every edit.
    ''' </summary>
    Private Sub gridGijyutu_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridGijyutu.AfterEdit
        On Error Resume Next
        Dim cr As CellRange
        With gridGijyutu
            If .GetCellCheck(e.Row, e.Col) = 1 Then
                Dim i As Integer
                Select Case e.Col
                    Case .Cols.Item("Chk1").Index
                        i = .Cols.Item("Chk2").Index
                    Case .Cols.Item("Chk2").Index
                        i = .Cols.Item("Chk1").Index
                End Select
                cr = .GetCellRange(e.Row, i)
                cr.Checkbox = CheckEnum.Unchecked
            End If
            Call CalcTotal()
        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub gridGijyutu_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridGijyutu.StartEdit
        On Error Resume Next
        With gridGijyutu
            ' GetCellCheck returns 0 for a cell with no checkbox, so only checkbox cells can be
            ' edited. Counts cannot be typed in the grid and come from the text boxes instead.
            e.Cancel = .GetCellCheck(e.Row, e.Col) = 0
        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The checks are read by literal column indexes 1 and 2, which match Chk1 and Chk2 as laid out
    ''' in InitGridGijyutusya.
    ''' </summary>
    Private Sub CalcTotal()
        ' 集計する。
        On Error Resume Next
        Dim lTotSI(7) As Decimal
        Dim lTotSI2(7) As Decimal

        Dim r As Integer
        Dim c As Integer

        With gridGijyutu
            For r = .Rows.Fixed To .Rows.Count - 1
                If .GetCellCheck(r, 1) = 1 Then
                    ' Columns Q1..QS4 map onto the eight totals by subtracting Q1's index. For
                    ' example, QS1 at column 9 goes to element 9 - 5 = 4.
                    For c = .Cols.Item("Q1").Index To .Cols.Item("QS4").Index
                        lTotSI(c - .Cols.Item("Q1").Index) += .Item(r, c)
                    Next c
                End If
                If .GetCellCheck(r, 2) = 1 Then
                    For c = .Cols.Item("Q1").Index To .Cols.Item("QS4").Index
                        lTotSI2(c - .Cols.Item("Q1").Index) += .Item(r, c)
                    Next c
                End If
            Next r
        End With

        With gridGijyutu
            For c = .Cols.Item("Q1").Index To .Cols.Item("QS4").Index
                ' Each total is prefixed with as many spaces as its column index, so the Q1 total
                ' at column 5 gets five leading spaces.
                gridGijyutuTotal.Item(0, c) = Space(c) & TenChaun(lTotSI(c - .Cols.Item("Q1").Index))
                gridGijyutuTotal.Item(1, c) = Space(c) & TenChaun(lTotSI2(c - .Cols.Item("Q1").Index))
            Next c
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

	''' <summary>
	''' Builds an option list from the Expenses rows with Big = 1 and Mdl = 35 in ID order. Only
	''' rows whose Sml is from 1 to 98 are kept. The hidden Value column starts at 0 for every row
	''' and later marks the selected row.
	''' </summary>
	Private Sub InitGridSetubiList()
        On Error Resume Next
        Dim RecList As System.Data.DataTable
        Dim RR As Integer
        Dim lC As Decimal

        With gridSetubiList
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = BorderStyleEnum.None
            .ExtendLastCol = True
            .ScrollBars = ScrollBars.None

            .Cols(0).Name = "Sml"
            .Cols.Item("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols.Item("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols.Item("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols.Item("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols.Item("ToolTip").Width = 0

            RecList = gclsDbExp.DataTable("SELECT Sml, 経費Name, 経費ToolTip FROM Expenses WHERE [Big] = 1 And [Mdl] = 35 ORDER BY [ID] ;")
            Using RecList
                If Not RecList Is Nothing AndAlso RecList.Rows.Count > 0 Then
                    For RR = 0 To RecList.Rows.Count - 1
                        lC = ThatsNullNum(RecList.Rows(RR)("Sml"))
                        If lC >= 1 AndAlso lC <= 98 Then
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, .Cols.Item("Sml").Index) = ThatsNullNum(RecList.Rows(RR)("Sml"))
                            .Item(.Rows.Count - 1, .Cols.Item("Value").Index) = 0
                            .Item(.Rows.Count - 1, "Name") = ThatsNull(RecList.Rows(RR)("経費Name"))
                            .Item(.Rows.Count - 1, .Cols.Item("ToolTip").Index) = ThatsNull(RecList.Rows(RR)("経費ToolTip"))
                        End If
                    Next
                End If
            End Using

            ' Runs only when there are at least two rows; rows split the client height evenly,
            ' e.g. 120 px over 4 rows gives 30 px each.
            If .Rows.Count - 1 > .Rows.Fixed Then
                Call SetGridImageAlign(gridSetubiList, .Rows.Fixed, .Cols.Item("Opt").Index, .Rows.Count - 1, .Cols.Item("Opt").Index, ImageAlignEnum.CenterCenter)
                Call SetGridAllRowHeight(.Rows, .ClientSize.Height / .Rows.Count)
                .Height = .Rows(0).HeightDisplay * .Rows.Count
            End If

            Call SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Same layout as InitGridSetubiList but for Mdl = 37, with an extra hidden Hosei column filled
    ''' from Field1.
    ''' </summary>
    Private Sub InitGridKikiHosei()
        On Error Resume Next
        Dim s As String
        Dim RecList As System.Data.DataTable
        Dim RR As Integer
        Dim lC As Decimal

        With gridKikiHosei
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 6
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = BorderStyleEnum.None
            .ExtendLastCol = True
            .ScrollBars = ScrollBars.None

            .Cols(0).Name = "Sml"
            .Cols.Item("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols.Item("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols.Item("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols.Item("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols.Item("ToolTip").Width = 0
            .Cols(5).Name = "Hosei"
            .Cols.Item("Hosei").Width = 0

            s = "SELECT Sml, 経費Name, 経費ToolTip, Field1 FROM Expenses WHERE [Big] = 1 And [Mdl] = 37 ORDER BY [ID] ;"
            RecList = gclsDbExp.DataTable(s)
            Using RecList
                If Not RecList Is Nothing AndAlso RecList.Rows.Count > 0 Then
                    For RR = 0 To RecList.Rows.Count - 1
                        lC = ThatsNullNum(RecList.Rows(RR)("Sml"))
                        If lC >= 1 AndAlso lC <= 98 Then
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, "Sml") = ThatsNullNum(RecList.Rows(RR)("Sml"))
                            .Item(.Rows.Count - 1, "Value") = 0
                            .Item(.Rows.Count - 1, "Name") = ThatsNull(RecList.Rows(RR)("経費Name"))
                            .Item(.Rows.Count - 1, "ToolTip") = ThatsNull(RecList.Rows(RR)("経費ToolTip"))
                            .Item(.Rows.Count - 1, "Hosei") = ThatsNull(RecList.Rows(RR)("Field1"))
                        End If
                    Next
                End If
            End Using

            If .Rows.Count - 1 > .Rows.Fixed Then
                Call SetGridImageAlign(gridKikiHosei, .Rows.Fixed, .Cols.Item("Opt").Index, .Rows.Count - 1, .Cols.Item("Opt").Index, ImageAlignEnum.CenterCenter)
                Call SetGridAllRowHeight(.Rows, .ClientSize.Height / .Rows.Count)
                .Height = .Rows(0).HeightDisplay * .Rows.Count
            End If

            ' The correction text box stays disabled until the row with Sml 4 is selected in
            ' gridKikiHosei_Click.
            txtKikiHosei.Enabled = False

            Call SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Shows image 1 (selected) or 2 (not selected) in the Opt column while the grid is enabled,
    ''' and images 3/4 while it is disabled. Nothing is drawn if the grid has no Opt column.
    ''' </summary>
    Private Sub HandleGridLikeOptionSetImage(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next
        With grid
            If .Cols.Item("Opt").Index >= 0 Then

                .BeginUpdate()

                Dim iTon As Integer
                Dim iTOff As Integer
                If .Enabled Then
                    iTon = 1
                    iTOff = 2
                Else
                    iTon = 3
                    iTOff = 4
                End If

                Dim lR As Integer
                For lR = .Rows.Fixed To .Rows.Count - 1
                    If .Item(lR, .Cols.Item("Value").Index) = 1 Then
                        .SetCellImage(lR, .Cols.Item("Opt").Index, imgList.Images(iTon))
                    Else
                        .SetCellImage(lR, .Cols.Item("Opt").Index, imgList.Images(iTOff))
                    End If
                Next lR

                .EndUpdate()
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Gives the list radio-button behaviour: the current row gets Value 1 and every other row gets
    ''' 0, and then the images are redrawn.
    ''' </summary>
    Private Sub HandleGridLikeOptionChange(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next
        With grid
            .BeginUpdate()

            If .Rows.Count > .Rows.Fixed Then
                Dim lR As Integer
                For lR = .Rows.Fixed To .Rows.Count - 1
                    Select Case lR
                        Case .Row
                            .Item(lR, "Value") = 1
                        Case Else
                            .Item(lR, "Value") = 0
                    End Select
                Next
                Call HandleGridLikeOptionSetImage(grid)
            End If

            .EndUpdate()
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub gridSetubiList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridSetubiList.Click
        On Error Resume Next
        HandleGridLikeOptionChange(gridSetubiList)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Private Sub gridKikiHosei_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridKikiHosei.Click
        On Error Resume Next
        ' Exits when the grid has no Hosei column.
        If gridKikiHosei.Cols.Item("Hosei") Is Nothing Then Exit Sub

        Dim r As Integer
        Dim lIdx As Integer

        ' Runs before the text box check below, so Value already reflects the newly clicked row.
        HandleGridLikeOptionChange(gridKikiHosei)
        With gridKikiHosei
            lIdx = -1
            For r = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(r, "Sml")) = 4 Then
                    lIdx = r
                    Exit For
                End If
            Next r
            ' If the box is still enabled, the Sml 4 row was selected before this click, so the
            ' typed value is stored back into that row before switching. For example, 1.10 typed
            ' on that row is kept in its Hosei when another row is clicked.
            If txtKikiHosei.Enabled Then
                If lIdx > -1 Then
                    .Item(lIdx, "Hosei") = txtKikiHosei.Text
                End If
            End If
            If .Row = lIdx Then
                txtKikiHosei.Enabled = True
            Else
                txtKikiHosei.Enabled = False
            End If
            ' The box then shows the Hosei of the row just selected, whether or not it can be
            ' edited.
            txtKikiHosei.Text = .Item(.Row, "Hosei")
        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub ReadSetting()
        On Error Resume Next
        Dim str() As String
        Dim str1() As String
        Dim s As String
        Dim r As Integer
        Dim hit As Integer
        Dim lS1 As Integer
        Dim lS2 As Integer
        Dim curHosei As Decimal
        Dim cr As CellRange

        Dim T1(0) As Decimal
        Dim T2(0) As Decimal
        Dim T3(0) As Decimal
        Dim T4(0) As Decimal

        ' The arrays are filled by Get機器間接費 through ByRef, and T1..T4 start as one zero so element
        ' 0 exists even if nothing is returned.
        str = Nothing
        str1 = Nothing
        T1(0) = 0
        T2(0) = 0
        T3(0) = 0
        T4(0) = 0

        Call dlgExpCalc.Get機器間接費(lS1, lS2, str, str1, curHosei, T1, T2, T3, T4)
        With gridSetubiList
            For hit = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(hit, "Sml")) = lS1 Then
                    .Item(hit, "Value") = 1
                    Exit For
                End If
            Next

            ' When no row matched, the For loop leaves hit at Rows.Count, so the first row becomes
            ' the default selection.
            If hit > .Rows.Count - 1 Then
                .Item(.Rows.Fixed, .Cols.Item("Value").Index) = 1
            End If
            Call HandleGridLikeOptionSetImage(gridSetubiList)
        End With

        With gridKikiHosei
            For hit = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(hit, "Sml")) = 4 Then
                    ' The stored correction is written into the Sml 4 row before the selection
                    ' below, so the click handler can show it, e.g. 1.5 becomes "1.50".
                    .Item(hit, "Hosei") = Format(curHosei, "0.00")
                    Exit For
                End If
            Next

            For hit = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(hit, "Sml")) = lS2 Then
                    ' Setting .Row and then calling the click handler repeats what a user click
                    ' does: the Value flags, the text box state and the shown Hosei all follow the
                    ' saved option.
                    .Row = hit
                    gridKikiHosei_Click(gridKikiHosei, New System.EventArgs)
                    Exit For
                End If
            Next

            If hit > .Rows.Count - 1 Then
                .Item(.Rows.Fixed, .Cols.Item("Value").Index) = 1
            End If
            Call HandleGridLikeOptionSetImage(gridKikiHosei)
        End With

        ' The text boxes show only element 0 of each returned array.
        txtSetubiMan0.Text = TenChaun(T1(0))
        txtSetubiMan1.Text = TenChaun(T2(0))
        txtSetubiMan2.Text = TenChaun(T3(0))
        txtSetubiMan3.Text = TenChaun(T4(0))

        With gridGijyutu
            ' Every row whose Code equals str(r) is checked in Chk1 and given T1(r)/T2(r); the
            ' inner loop restarts FindRow after each hit, so duplicate codes are all updated.
            For r = 0 To UBound(str)
                s = ThatsNull(str(r))
                hit = .FindRow(s, 0, .Cols.Item("Code").Index, True, True, False)
                Do While hit > -1
                    cr = .GetCellRange(hit, .Cols.Item("Chk1").Index)
                    cr.Checkbox = CheckEnum.Checked
                    .Item(hit, "Q1") = T1(r)
                    .Item(hit, "QS1") = T2(r)
                    hit = .FindRow(s, hit + 1, .Cols.Item("Code").Index, True, True, False)
                Loop
            Next r

            ' Same for the SI codes in str1, which check Chk2 and take T3(r)/T4(r).
            For r = 0 To UBound(str1)
                s = ThatsNull(str1(r))
                hit = .FindRow(s, 0, .Cols.Item("Code").Index, True, True, False)
                Do While hit > -1
                    cr = .GetCellRange(hit, .Cols.Item("Chk2").Index)
                    cr.Checkbox = CheckEnum.Checked
                    .Item(hit, "Q1") = T3(r)
                    .Item(hit, "QS1") = T4(r)
                    hit = .FindRow(s, hit + 1, .Cols.Item("Code").Index, True, True, False)
                Loop
            Next r
        End With

        ' 集計する。
        Call CalcTotal()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Appends two fixed rows: a normal-work row with Chk1 checked and a system-integration row
    ''' with Chk2 checked. After InitGridGijyutusya they land on rows 1 and 2, which cmdOK fills
    ''' from the text boxes, and both carry the msGijyutuCode pair that GetNumGijyutusya returns.
    ''' </summary>
    Private Sub EmulateCalcNumGijyutusya()
        On Error Resume Next
        With gridGijyutu
            .Rows.Count = .Rows.Count + 1
            .Item(.Rows.Count - 1, "Code") = "990000000000001"
            Dim cr As CellRange
            cr = .GetCellRange(.Rows.Count - 1, .Cols.Item("Chk1").Index)
            cr.Checkbox = CheckEnum.Checked
            cr = .GetCellRange(.Rows.Count - 1, .Cols.Item("Chk2").Index)
            cr.Checkbox = CheckEnum.Unchecked
            .Item(.Rows.Count - 1, "Name") = "通常作業"
            .Item(.Rows.Count - 1, "CodeA") = msGijyutuCode(0)
            .Item(.Rows.Count - 1, "CodeB") = msGijyutuCode(1)

            .Rows.Count = .Rows.Count + 1
            .Item(.Rows.Count - 1, "Code") = "990000000000002"
            cr = .GetCellRange(.Rows.Count - 1, .Cols.Item("Chk1").Index)
            cr.Checkbox = CheckEnum.Unchecked
            cr = .GetCellRange(.Rows.Count - 1, .Cols.Item("Chk2").Index)
            cr.Checkbox = CheckEnum.Checked
            .Item(.Rows.Count - 1, "Name") = "システムインテグレーション作業"
            .Item(.Rows.Count - 1, "CodeA") = msGijyutuCode(0)
            .Item(.Rows.Count - 1, "CodeB") = msGijyutuCode(1)

        End With
    End Sub
    ''' <summary>
    ''' All four count boxes share this handler, which passes the box to SetCommaText on each
    ''' change.
    ''' </summary>
    Private Sub txtSetubiMan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetubiMan0.TextChanged, txtSetubiMan1.TextChanged, txtSetubiMan2.TextChanged, txtSetubiMan3.TextChanged
        On Error Resume Next
        Dim t As TextBox
        t = sender
        SetCommaText(CType(t, Control))
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Selects the whole text on focus so typing replaces the old count.
    ''' </summary>
    Private Sub txtSetubiMan_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetubiMan0.GotFocus, txtSetubiMan1.GotFocus, txtSetubiMan2.GotFocus, txtSetubiMan3.GotFocus
        On Error Resume Next
        Dim t As TextBox
        t = sender
        t.SelectionStart = 0
        t.SelectionLength = t.Text.Length
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub txtKikiTantai_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKikiTantai.TextChanged
        On Error Resume Next
        SetCommaText(txtKikiTantai)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub txtKikiTantai_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKikiTantai.GotFocus
        On Error Resume Next
        Dim t As TextBox
        t = sender
        t.SelectionStart = 0
        t.SelectionLength = t.Text.Length

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Has no statements, so on the NotReadSetting path the grids keep the defaults from the init
    ''' calls and txtKikiTantai is not filled.
    ''' </summary>
    Private Sub ReadInitQuant()
        On Error Resume Next
    End Sub

    Private Sub ReadKikiTantaiPrice()
        On Error Resume Next
        ' Looks up the entry keyed 80/7, the same pair the first save call writes. Without a match
        ' the box shows "0".
        gclsDataExp.FindFirst(-1, 80, 7, -999999, 0)
        If Not gclsDataExp.NoMatch Then
            txtKikiTantai.Text = TenChaun(ThatsNull(gclsDataExp.Result))
        Else
            txtKikiTantai.Text = "0"
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ' 機器単体費を保存する。
    Private Sub SaveKikiTantaiPrice()
        On Error Resume Next
        ' The same unit price is saved under three key pairs, (80,7), (81,4) and (82,3), while
        ' ReadKikiTantaiPrice reads back only (80,7).
        Call SaveWorkDbExpHoseiAPrice(gclsDataExp, 80, 7, 0, ThatsNullNum(txtKikiTantai.Text))
        Call SaveWorkDbExpHoseiAPrice(gclsDataExp, 81, 4, 0, ThatsNullNum(txtKikiTantai.Text))
        Call SaveWorkDbExpHoseiAPrice(gclsDataExp, 82, 3, 0, ThatsNullNum(txtKikiTantai.Text))
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class

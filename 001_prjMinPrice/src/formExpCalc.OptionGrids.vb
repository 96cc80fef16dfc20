' Builds three option grids on the expense form, for 工事場所区分, 前払金割合区分 and 契約保障, from Expenses rows
' where Big is meExpTemp and Mdl is a fixed id (5, 7 or 10). Each routine clears its grid, lays
' out five named columns, then walks the query result in ID order. A row with Sml -1 labels and
' shows the matching frame, and rows with Sml 1 to 98 become grid rows whose Value starts at 0.
' The routines share gclsDbExp, meExpTemp and ToolTip1 but not each other's state, so their call
' order does not matter.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで必要です。"
#End Region

    '********************************************************************************
    '*  初期表示コントロール群                                                      *
    '********************************************************************************
    '工事場所区分の初期表示コントロール群
    Private Sub DispInit_工事場所区分()

        ' Any runtime error jumps to FuncError, which clears it, so the routine ends with whatever
        ' rows were added so far and the caller gets no signal.
        On Error GoTo FuncError

        Dim i As Integer
        Dim StrSQL As String
        Dim rs As DataTable
        Dim mdl As Integer

        With grid工事場所区分

            ' Resetting to zero rows and zero fixed rows discards earlier contents, so a second
            ' call rebuilds the grid instead of appending to it.
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            ' The two fixed columns, Sml and Value, get width 0 below, so they carry data without
            ' being shown. ToolTip is also hidden, which leaves Opt and Name as the visible
            ' columns.
            .Cols.Fixed = 2

            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None

            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0

            ' Mdl picks which group of Expenses rows fills this grid, and meExpTemp as Big narrows
            ' the query to one option set.
            mdl = 5     '工事場所区分ＩＤ

            ' Both values are concatenated as numbers into the WHERE clause. ORDER BY ID fixes the
            ' order in which options appear as grid rows.
            StrSQL = "SELECT Sml, 経費Name, 経費ToolTip " & _
                     "FROM Expenses " & _
                     "WHERE [Big] = " & meExpTemp & " And [Mdl] = " & mdl & " " & _
                     "ORDER BY [ID] ;"

            rs = gclsDbExp.DataTable(StrSQL)
            Using rs
                ' A Nothing result or an empty table leaves the grid without rows and the frame's
                ' caption and visibility untouched.
                If Not (rs Is Nothing) Then
                    If rs.Rows.Count > 0 Then
                        For i = 0 To rs.Rows.Count - 1
                            ' Sml classifies each row. A null Sml is read as 0 and, like any value
                            ' other than -1 or 1 to 98, falls into no case and is skipped.
                            Select Case mdlProc.ThatsNullNum(rs.Rows(i)!Sml, 0)
                                ' The -1 row is a header, not an option. Its name and tooltip
                                ' label the frame, and the frame is made visible only when such a
                                ' row is returned.
                                Case -1     'ラジオボタンの説明
                                    Me.fra工事場所区分.Text = mdlProc.ThatsNull(rs.Rows(i)!経費Name)
                                    ToolTip1.SetToolTip(Me.fra工事場所区分, mdlProc.ThatsNull(rs.Rows(i)!経費ToolTip))
                                    Me.fra工事場所区分.Visible = True
                                Case 1 To 98
                                    ' Each option appends one row, and header rows never occupy a
                                    ' row. For example, if the result is a -1 header followed by
                                    ' Sml 1, 2 and 3, the option with Sml 3 lands at grid row 2.
                                    .Rows.Count = .Rows.Count + 1
                                    .Item(.Rows.Count - 1, .Cols("Sml").Index) = mdlProc.ThatsNullNum(rs.Rows(i)!Sml, 0)
                                    ' Every option starts with Value 0 after initialisation.
                                    .Item(.Rows.Count - 1, .Cols("Value").Index) = 0
                                    .Item(.Rows.Count - 1, "Name") = mdlProc.ThatsNull(rs.Rows(i)!経費Name)
                                    .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = mdlProc.ThatsNull(rs.Rows(i)!経費ToolTip)
                            End Select
                        Next
                    End If
                End If
            End Using

            ' With Rows.Fixed at 0, this needs at least two rows. One option gives 0 > 0 and skips
            ' image alignment, while three options give 2 > 0 and centre the Value cells of rows 0
            ' through 2.
            If .Rows.Count - 1 > .Rows.Fixed Then
                SetGridImageAlign(grid工事場所区分, .Rows.Fixed, .Cols("Value").Index, .Rows.Count - 1, .Cols("Value").Index, C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter)
            End If

            ' Text alignment is applied to all columns even when the query added no rows.
            SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
        End With

' Reached by fall-through on success as well, where Err.Number is 0 and nothing is cleared.
FuncError:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    '前払金割合区分の初期表示コントロール群
    Private Sub DispInit_前払金割合区分()

        On Error GoTo FuncError

        Dim i As Integer
        Dim StrSQL As String
        Dim rs As DataTable
        Dim mdl As Integer

        With grid前払金割合区分

            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2

            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None

            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0

            ' The layout and row handling are the same as for 工事場所区分. Only the Mdl id 7, the
            ' target grid and the frame fra前払金割合区分 differ.
            mdl = 7     '前払金割合区分ＩＤ

            StrSQL = "SELECT Sml, 経費Name, 経費ToolTip " & _
                     "FROM Expenses " & _
                     "WHERE [Big] = " & meExpTemp & " And [Mdl] = " & mdl & " " & _
                     "ORDER BY [ID] ;"

            rs = gclsDbExp.DataTable(StrSQL)
            Using rs
                If Not (rs Is Nothing) Then
                    If rs.Rows.Count > 0 Then
                        For i = 0 To rs.Rows.Count - 1
                            ' The -1 header row labels fra前払金割合区分, Sml 1 to 98 become options, and
                            ' other Sml values are dropped.
                            Select Case mdlProc.ThatsNullNum(rs.Rows(i)!Sml, 0)
                                Case -1     'ラジオボタンの説明
                                    Me.fra前払金割合区分.Text = mdlProc.ThatsNull(rs.Rows(i)!経費Name)
                                    ToolTip1.SetToolTip(Me.fra前払金割合区分, mdlProc.ThatsNull(rs.Rows(i)!経費ToolTip))
                                    Me.fra前払金割合区分.Visible = True
                                Case 1 To 98
                                    .Rows.Count = .Rows.Count + 1
                                    .Item(.Rows.Count - 1, .Cols("Sml").Index) = mdlProc.ThatsNullNum(rs.Rows(i)!Sml, 0)
                                    .Item(.Rows.Count - 1, .Cols("Value").Index) = 0
                                    .Item(.Rows.Count - 1, "Name") = mdlProc.ThatsNull(rs.Rows(i)!経費Name)
                                    .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = mdlProc.ThatsNull(rs.Rows(i)!経費ToolTip)
                            End Select
                        Next
                    End If
                End If
            End Using

            ' The same two-row threshold applies here, since Rows.Fixed is 0.
            If .Rows.Count - 1 > .Rows.Fixed Then
                SetGridImageAlign(grid前払金割合区分, .Rows.Fixed, .Cols("Value").Index, .Rows.Count - 1, .Cols("Value").Index, C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter)
            End If

            SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
        End With

' Errors are cleared silently here too, leaving a partly filled grid on failure.
FuncError:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    '契約保障費の初期表示コントロール群
    Private Sub DispInit_契約保障()

        On Error GoTo FuncError

        Dim i As Integer
        Dim StrSQL As String
        Dim rs As DataTable
        Dim mdl As Integer

        With grid契約保障

            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2

            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None

            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0

            ' Mdl 10 selects the 契約保障 option set. The rest repeats the pattern of the other two
            ' routines against grid契約保障 and fra契約保障.
            mdl = 10     '契約保障費ＩＤ

            StrSQL = "SELECT Sml, 経費Name, 経費ToolTip " & _
                     "FROM Expenses " & _
                     "WHERE [Big] = " & meExpTemp & " And [Mdl] = " & mdl & " " & _
                     "ORDER BY [ID] ;"

            rs = gclsDbExp.DataTable(StrSQL)
            Using rs
                If Not (rs Is Nothing) Then
                    If rs.Rows.Count > 0 Then
                        For i = 0 To rs.Rows.Count - 1
                            ' A header row with Sml -1 labels fra契約保障, and Sml 1 to 98 add option
                            ' rows.
                            Select Case mdlProc.ThatsNullNum(rs.Rows(i)!Sml, 0)
                                Case -1     'ラジオボタンの説明
                                    Me.fra契約保障.Text = mdlProc.ThatsNull(rs.Rows(i)!経費Name)
                                    ToolTip1.SetToolTip(Me.fra契約保障, mdlProc.ThatsNull(rs.Rows(i)!経費ToolTip))
                                    Me.fra契約保障.Visible = True
                                Case 1 To 98
                                    .Rows.Count = .Rows.Count + 1
                                    .Item(.Rows.Count - 1, .Cols("Sml").Index) = mdlProc.ThatsNullNum(rs.Rows(i)!Sml, 0)
                                    .Item(.Rows.Count - 1, .Cols("Value").Index) = 0
                                    .Item(.Rows.Count - 1, "Name") = mdlProc.ThatsNull(rs.Rows(i)!経費Name)
                                    .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = mdlProc.ThatsNull(rs.Rows(i)!経費ToolTip)
                            End Select
                        Next
                    End If
                End If
            End Using

            ' Value images are centred only when at least two options were added.
            If .Rows.Count - 1 > .Rows.Fixed Then
                SetGridImageAlign(grid契約保障, .Rows.Fixed, .Cols("Value").Index, .Rows.Count - 1, .Cols("Value").Index, C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter)
            End If

            SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
        End With

' Reached on success and on error alike, and any error is discarded without notice.
FuncError:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class

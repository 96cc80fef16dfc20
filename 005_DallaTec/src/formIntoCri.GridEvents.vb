' Runs the tab, grid and option events of the form and fills its cascading group grids from the
' database. Switching tabs shows one of three frames and replays that tab's grid row-change
' handler, which looks up a 県Code for the current row and shows it in lblKenCode. Radio options
' filter gridMade by CODE ranges, and double-clicks confirm through cmdOK_Click. LoadCriGroup
' fills one level of gridCriGroup0 to gridCriGroup3 and empties the deeper levels and gridCriList
' when a level comes back empty; LoadWoodBig and LoadWoodMiddle do the same for the Woody tables,
' and LoadWoodMiddle chains into LoadWoodSub. Every handler traps its own errors and clears them,
' so a failure leaves the form running.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid


Partial Friend Class formIntoCri
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps the selected tab's Tag to a frame index ("CRI" to 0, "MADE" to 1, "FIND" to 2, any
    ''' other Tag to 0) and shows only that frame.
    ''' </summary>
    Private Sub mst_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles tabPage.SelectedIndexChanged
        On Error GoTo L0
        Dim nThat As Short

        nThat = 0
        Select Case ThatsNull(tabPage.TabPages(tabPage.SelectedIndex).Tag)
            Case "CRI"
                nThat = 0
            Case "MADE"
                nThat = 1
            Case "FIND"
                nThat = 2
        End Select

        fra0.Visible = (nThat = 0)
        fra1.Visible = (nThat = 1)
        fra2.Visible = (nThat = 2)

        ' On the first two tabs OK closes the dialog with DialogResult.OK and mnFindStop is 1. On
        ' the find tab OK does not close the dialog, focus goes to cboFind0 and mnFindStop is 0.
        If nThat = 0 Or nThat = 1 Then
            cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
            mnFindStop = 1
        Else
            cmdOK.DialogResult = System.Windows.Forms.DialogResult.None
            cboFind0.Focus()
            mnFindStop = 0
        End If
        ' Replays the visible grid's row-change handler with a RangeEventArgs whose NewRange
        ' starts at the current row, so the label matches the grid now in view; the handlers read
        ' only r1.
        Select Case nThat
            Case 0
                gridCriList_AfterRowColChange(gridCriList, New RangeEventArgs(gridCriList.GetCellRange(0, 0), gridCriList.GetCellRange(gridCriList.Row, 0)))
            Case 1
                gridMade_AfterRowColChange(gridMade, New RangeEventArgs(gridMade.GetCellRange(0, 0), gridMade.GetCellRange(gridMade.Row, 0)))
            Case 2
                gridFind_AfterRowColChange(gridFind, New RangeEventArgs(gridFind.GetCellRange(0, 0), gridFind.GetCellRange(gridFind.Row, 0)))
        End Select
        Exit Sub
L0:
        Err.Clear()
    End Sub

    Private Sub optMade_CheckedChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles optMade0.CheckedChanged, optMade1.CheckedChanged, optMade2.CheckedChanged, optMade3.CheckedChanged, optMade4.CheckedChanged
        On Error Resume Next

        Dim b As Boolean
        Dim r As Integer

        Dim r_opt As System.Windows.Forms.RadioButton
        Dim sCODE As String

        r_opt = eventSender

        With gridMade
            .BeginUpdate()

            For r = .Rows.Fixed To .Rows.Count - 1
                sCODE = ThatsNull(.Item(r, "CODE"))
                ' The shared handler identifies its sender by comparing hash codes with each
                ' button. Filters use ordinal string comparison, so they act on leading digits:
                ' "815000" (6 chars) is above "810000" and below "820000", so optMade0 shows it,
                ' while "810000" itself fails the strict test and is hidden.
                Select Case r_opt.GetHashCode
                    Case optMade0.GetHashCode
                        b = Len(sCODE) <= 12 And sCODE > "810000" And sCODE < "820000"
                    Case optMade1.GetHashCode
                        b = Len(sCODE) <= 12 And ((sCODE > "800000" And sCODE < "810000") Or (sCODE > "820000" And sCODE < "830000"))
                    Case optMade2.GetHashCode
                        b = Len(sCODE) <= 12 And sCODE > "000001" And Not (sCODE > "800000" And sCODE < "830000") And Not (sCODE > "960300" And sCODE < "970000")
                    Case optMade3.GetHashCode
                        b = Len(sCODE) <= 12 And sCODE > "960300" And sCODE < "970000"
                    Case optMade4.GetHashCode
                        ' optMade4 tests length only: codes of exactly 9 characters, or 14 or
                        ' more, are shown whatever their digits.
                        b = Len(sCODE) = 9 Or Len(sCODE) >= 14
                End Select
                .Rows(r).Visible = b
            Next

            ' Resets to row 0, then moves to the first visible data row; if every row is hidden
            ' the selection stays on row 0.
            .Row = 0
            For r = .Rows.Fixed To .Rows.Count - 1
                If .Rows(r).Visible Then
                    .Row = r
                    Exit For
                End If
            Next

            .EndUpdate()
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Only a NewRange row inside the data rows is looked up; a fixed row leaves sKencode empty and
    ''' blanks the label.
    ''' </summary>
    Private Sub gridCriList_AfterRowColChange(ByVal eventSender As System.Object, ByVal e As RangeEventArgs) Handles gridCriList.AfterRowColChange

        Dim sKencode As String = ""

        On Error GoTo L0
        With gridCriList
            If e.NewRange.r1 >= .Rows.Fixed And e.NewRange.r1 <= .Rows.Count - 1 Then
                sKencode = GetCodeToKenCode(ThatsNull(.Item(e.NewRange.r1, "CODE")))
            End If
        End With

        If sKencode.Length > 0 Then
            lblKenCode.Text = "県コード ： " & sKencode
        Else
            lblKenCode.Text = ""
        End If

        Exit Sub

L0:
        lblKenCode.Text = ""
        lblKenCode.Refresh()
        Err.Clear()

    End Sub

    ''' <summary>
    ''' A double-click on a data row selects it and runs the OK handler as if the button were
    ''' clicked; clicks on the header or below the last row do nothing.
    ''' </summary>
    Private Sub gridCriList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridCriList.DoubleClick
        On Error GoTo L0
        With gridCriList
            If .MouseRow >= .Rows.Fixed And .MouseRow < .Rows.Count Then ' Bug 80 Changed 20050627
                .Row = .MouseRow
                cmdOK_Click(cmdOK, New System.EventArgs())

            End If
        End With

        Exit Sub
L0:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Queries Cri_Base only for codes of exactly 14 characters; any other length returns ""
    ''' without a query. Single quotes are doubled so the code fits inside the SQL literal. Returns
    ''' "" if the query raises an error.
    ''' </summary>
    Private Function GetCodeToKenCode(ByRef sCode As String) As String
        On Error GoTo L0
        Dim sKencode As String = ""
        If ThatsNull(sCode).Length = 14 Then
            Dim sqlCri As String
            sqlCri = "SELECT TOP 1 県Code FROM Cri_Base" & _
                                     " WHERE Code='" & sCode.Replace("'", "''") & "';"
            sKencode = gclsDbCri.ExecuteScalarString(sqlCri)
        End If
        Return sKencode
L0:
        Err.Clear()
        Return sKencode

    End Function

    ''' <summary>
    ''' Same lookup as the gridCriList handler, but it does nothing while cmdFind0 is hidden, and it
    ''' repaints the label at once.
    ''' </summary>
    Private Sub gridFind_AfterRowColChange(ByVal eventSender As System.Object, ByVal e As RangeEventArgs) Handles gridFind.AfterRowColChange

        Dim sKencode As String = ""

        On Error GoTo L0
        If cmdFind0.Visible = False Then
            Exit Sub
        End If


        With gridFind
            If e.NewRange.r1 >= .Rows.Fixed And e.NewRange.r1 <= .Rows.Count - 1 Then
                sKencode = GetCodeToKenCode(ThatsNull(.Item(e.NewRange.r1, "CODE")))
            End If
        End With


        If sKencode.Length > 0 Then
            lblKenCode.Text = "県コード ： " & sKencode
        Else
            lblKenCode.Text = ""
        End If

        lblKenCode.Refresh()

        Exit Sub

L0:
        lblKenCode.Text = ""
        lblKenCode.Refresh()
        Err.Clear()

    End Sub


    ''' <summary>
    ''' A row with a CODE confirms like OK. A row without one, such as a heading row, makes the code
    ''' scan down to the next row that has a CODE, jump to it with JumpCri and switch to the first
    ''' tab.
    ''' </summary>
    Private Sub gridFind_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridFind.DoubleClick
        On Error GoTo L0
        Dim r As Integer

        With gridFind
            If .MouseRow >= .Rows.Fixed And .MouseRow < .Rows.Count Then ' Bug 80 Changed 20050627 (BEGIN
                .Row = .MouseRow

                If Len(.Item(.Row, "CODE")) <> 0 Then
                    cmdOK_Click(cmdOK, New System.EventArgs())
                Else
                    Me.Cursor = Cursors.WaitCursor

                    For r = .Row + 1 To .Rows.Count - 1
                        ' Len is used as a Boolean here, so any non-zero length ends the scan.
                        If Len(.Item(r, "CODE")) Then Exit For
                    Next

                    ' If no later row has a CODE, the loop leaves r at Rows.Count, so JumpCri is
                    ' skipped but the tab still switches.
                    If r <= .Rows.Count - 1 Then
                        JumpCri(ThatsNull(.Item(r, "CODE")))
                    End If

                    tabPage.SelectedIndex = 0

                    Me.Cursor = Cursors.Default
                End If
            End If ' Bug 80 Changed 20050627 (END
        End With

        Exit Sub
L0:
        Err.Clear()
    End Sub

    Private Sub gridFind_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridFind.KeyDown

        On Error Resume Next

        Select Case e.KeyCode

            ' Ctrl+C and Ctrl+X both copy the current cell's text; Ctrl+X does not clear the cell.
            Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.X
                If e.Control = True Then
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(ThatsNull(gridFind.Item(gridFind.Row, gridFind.Col)))
                End If

        End Select

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

	''' <summary>
	''' Fills group level Index (1 to 3). At level 1, lId picks a query for top-level entries (ID
	''' MOD 10000 = 1) filtered by the leading characters of StrtCode. Level 2 lists the sub-entries
	''' in lId's block of 10000, and level 3 lists the IDs in the 100 starting at lId.
	''' </summary>
	Private Sub LoadCriGroup(ByVal Index As Short, ByVal lId As Integer)

        Dim r As Integer
        Dim c As Integer
        Dim s As Short
        Dim cs As Integer

		Dim sSQL As String

		Dim sCriTable As String

		sSQL = ""
		On Error GoTo L1
		Select Case Index
			Case 1
				Select Case lId
					Case 1 'PARA 1/1-*/*
						sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND MID(StrtCode, 1, 2) = '81' ORDER BY [ID];"
					Case 2 'PARA 1/4-9/*
                        sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((MID(StrtCode, 1, 4)>='0001' AND MID(StrtCode, 1, 4)<'8100') OR MID(StrtCode, 1, 2) = '85' OR MID(StrtCode, 1, 2) = '87' OR (MID(StrtCode, 1,4)>='8900' AND MID(StrtCode, 1,4)<'9700')) ORDER BY [ID];"
                    Case 5  'PARA 1/4-9/* 建設業者用
                        sSQL = "SELECT * FROM Cri_IndKB WHERE ([ID] MOD 10000=1) AND ((MID(StrtCode, 1, 4)>='0001' AND MID(StrtCode, 1, 4)<'8100') OR MID(StrtCode, 1, 2) = '85' OR MID(StrtCode, 1, 2) = '87' OR (MID(StrtCode, 1,4)>='8900' AND MID(StrtCode, 1,4)<'9700')) ORDER BY [ID];"
                    Case 6 'PARA 5
                        sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((MID(StrtCode, 1, 4)>='8200' AND MID(StrtCode, 1, 4)<'8500') OR MID(StrtCode, 1, 2) = '86' OR MID(StrtCode, 1, 2) = '88') ORDER BY [ID];"
                    Case 7  'PARA 2/1-9/*(1)
                        sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (MID(StrtCode, 1, 4)<'0001' OR (MID(StrtCode, 1, 4)>='9700' AND MID(StrtCode, 1, 4)<'9850') OR (MID(StrtCode, 1,4)>='9900' AND MID(StrtCode, 1,4)<'9950') OR MID(StrtCode, 1,4)>='9990') ORDER BY [ID];"
                    Case 3  'PARA 9
                        sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (MID(StrtCode, 1, 4) >= '9950' AND MID(StrtCode, 1, 4) < '9960') ORDER BY [ID];"
                    ' Cases 3 and 8 run the same query.
                    Case 8  'PARA 9
                        sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (MID(StrtCode, 1, 4) >= '9950' AND MID(StrtCode, 1, 4) < '9960') ORDER BY [ID];"
                    Case 4  'PARA 8
                        sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (MID(StrtCode, 1, 4) >= '9850' And MID(StrtCode, 1, 4) < '9900') ORDER BY [ID];"
                End Select
			Case 2, 3
                sCriTable = "Cri_Ind"
                ' Levels 2 and 3 read Cri_IndKB when the level-0 grid's current row holds 5 in
                ' column 0, the same value that selects Cri_IndKB at level 1.
                If (gridCriGroup0.Row >= gridCriGroup0.Rows.Fixed) AndAlso (ThatsNullInt(gridCriGroup0.Item(gridCriGroup0.Row, 0), 0) = 5) Then
                    sCriTable = "Cri_IndKB"
                End If
                Select Case Index
                    Case 2
                        ' Example: lId 30215 gives 30215 / 10000 = 3.0215; Int gives 3, so c =
                        ' 30001. The query returns IDs from 30001 up to 40000 that end in 01, such
                        ' as 30001 and 30101.
                        c = Int(lId / 10000) * 10000 + 1
                        sSQL = "SELECT * FROM " & sCriTable & " WHERE [ID]>=" & c & " AND [ID]<" & (c + 10000) & " AND [ID] MOD 100=1 ORDER BY [ID];"
                    Case 3
                        ' Example: lId 30101 returns IDs 30101 through 30200.
                        sSQL = "SELECT * FROM " & sCriTable & " WHERE [ID]>=" & lId & " AND [ID]<" & (lId + 100) & " ORDER BY [ID];"
                End Select
		End Select

		With GetGridCriGroup(Index)
			.BeginUpdate()
			' The grid is cut back to its fixed rows before the refill, so stale rows vanish even
			' when the query returns nothing.
			.Rows.Count = .Rows.Fixed

            Using rsCri As System.Data.DataTable = gclsDbCri.DataTable(sSQL)
                If rsCri IsNot Nothing AndAlso rsCri.Rows.Count > 0 Then
                    ' The flag is True only while the grid's row count grows.
                    mbLoadingNotShowCri = True
                    .Rows.Count = .Rows.Count + rsCri.Rows.Count
                    mbLoadingNotShowCri = False
                    r = .Rows.Fixed
                    cs = 0
                    ' The text goes in the last column and comes from the field at ordinal Index +
                    ' 2, so each level reads a different column of its result.
                    c = .Cols.Count - 1

                    For i As Integer = 0 To rsCri.Rows.Count - 1
                        .Item(r, 0) = rsCri.Rows(i).Item("Id")
                        If Index = 3 Then
                            .Item(r, 1) = rsCri.Rows(i).Item("StrtCode")
                            .Item(r, 2) = rsCri.Rows(i).Item("EndCode")
                        End If
                        .Item(r, c) = ThatsNull(rsCri.Rows(i).Item(Index + 2))
                        r = r + 1
                        cs = cs + 1
                    Next
                End If
            End Using

		End With

        With GetGridCriGroup(Index)
            .Row = 0

			' Selects the first data row when there is one; otherwise the deeper levels and
			' gridCriList are emptied so they cannot show children of a group that is not listed.
			If .Rows.Count > .Rows.Fixed Then
				.Row = .Rows.Fixed
			Else
				'カソウグループでー1が返るときグレードを全てを空白にする。
				For s = Index + 1 To 3
					GetGridCriGroup(s).Rows.Count = GetGridCriGroup(s).Rows.Fixed
				Next s

                gridCriList.Rows.Count = gridCriList.Rows.Fixed
			End If

			.EndUpdate()
        End With
        Exit Sub

' On failure EndUpdate is called on every grid, because the code does not track which grid had
' BeginUpdate.
L1:
		gridCriGroup0.EndUpdate()
		gridCriGroup1.EndUpdate()
		gridCriGroup2.EndUpdate()
		gridCriGroup3.EndUpdate()
        gridCriList.EndUpdate()
        Err.Clear()
	End Sub

    ''' <summary>
    ''' Loads ID and BigIndex from Woody_Index into gridCriGroup1 and always empties gridCriGroup3.
    ''' If Woody_Index has no rows, levels 1 to 3 and gridCriList are emptied.
    ''' </summary>
    Private Sub LoadWoodBig()

        Dim r As Integer
        Dim ii As Short


        On Error Resume Next
        With gridCriGroup1
            .BeginUpdate()
            .Rows.Count = .Rows.Fixed

            Using rsPref As System.Data.DataTable = gclsDbCri.DataTable("SELECT * FROM Woody_Index ORDER BY [ID];")
                If rsPref IsNot Nothing AndAlso rsPref.Rows.Count > 0 Then
                    .Rows.Count = .Rows.Count + rsPref.Rows.Count
                    r = .Rows.Fixed

                    For i As Integer = 0 To rsPref.Rows.Count - 1
                        .Item(r, 0) = rsPref.Rows(i).Item("ID")
                        .Item(r, 1) = ThatsNull(rsPref.Rows(i).Item("BigIndex"))

                        r = r + 1

                    Next
                End If
            End Using

        End With 'BUG-535

        gridCriGroup3.Rows.Count = gridCriGroup3.Rows.Fixed

        With gridCriGroup1
            .Row = 0

            If .Rows.Count > .Rows.Fixed Then
                .Row = .Rows.Fixed
            Else
                For ii = 1 To 3
                    GetGridCriGroup(ii).Rows.Count = GetGridCriGroup(ii).Rows.Fixed

                Next ii

                gridCriList.Rows.Count = gridCriList.Rows.Fixed
            End If

            .EndUpdate()
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Lists the distinct cName values under the big ID selected in gridCriGroup1. It reads Woody
    ''' for eWoodSekisan and Woody_KB otherwise. Example: lBig 12 gives WHERE LEFT([CODE],2)='12'.
    ''' </summary>
    Private Sub LoadWoodMiddle(ByVal eCriKind As genumTabCriKindIndex)

        Dim r As Integer
        Dim sSQL As String
        Dim lBig As Integer

        On Error Resume Next
        ' When gridCriGroup1's current row is 0 or less, level 2 is emptied and nothing is loaded.
        If gridCriGroup1.Row <= 0 Then
            gridCriGroup2.Rows.Count = gridCriGroup2.Rows.Fixed
            Exit Sub
        End If

        lBig = ThatsNullInt(gridCriGroup1.Item(gridCriGroup1.Row, 0), 0)


        With gridCriGroup2
            If lBig > 0 Then
                .BeginUpdate()
                .Rows.Count = .Rows.Fixed

                If eCriKind = genumTabCriKindIndex.eWoodSekisan Then
                    sSQL = "SELECT DISTINCT cName FROM Woody " '--BUG-1170--Change
                Else
                    sSQL = "SELECT DISTINCT cName FROM Woody_KB " '--BUG-1170--Change
                End If

                'BUG-535
                sSQL = sSQL & "WHERE LEFT([CODE]," & Len(CStr(lBig)) & ")='" & lBig & "' "

                sSQL = sSQL & "ORDER BY [cName];"
                Using rsPref As System.Data.DataTable = gclsDbCri.DataTable(sSQL)
                    If rsPref IsNot Nothing AndAlso rsPref.Rows.Count > 0 Then
                        .Rows.Count = .Rows.Count + rsPref.Rows.Count
                        r = .Rows.Fixed

                        For i As Integer = 0 To rsPref.Rows.Count - 1
                            ' Column 0 repeats lBig on every row, and column 1 holds the name.
                            .Item(r, 0) = lBig
                            .Item(r, 1) = ThatsNull(rsPref.Rows(i).Item("cName"))

                            r = r + 1

                        Next
                    End If
                End Using


                .EndUpdate()
                ' Selects the first row and loads the next level with the same kind only when
                ' names were found; an empty result leaves LoadWoodSub uncalled.
                If .Rows.Count > .Rows.Fixed Then
                    .Row = .Rows.Fixed

                    LoadWoodSub(eCriKind)
                End If
            Else
                ' A non-positive big ID empties level 2 without a query.
                .Rows.Count = .Rows.Fixed
            End If

        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class

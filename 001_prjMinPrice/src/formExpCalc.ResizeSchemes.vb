' Lays out formExpCalc's controls for each calculation scheme, with one Resize_ procedure per
' scheme. Each procedure places group boxes and their grids in fixed-size stacks, computing each
' box's position from the bounds of the box placed before it, so the order of the SetBounds calls
' matters. Most procedures then size vsTab to enclose the last column, line up the command buttons
' 10 px to its right and fit the form around them. Every procedure runs under On Error Resume
' Next, so a failing statement is skipped, layout continues and Err is cleared at the end.
' Resize_都市基盤整備 and Resize_道路公団 only delegate to Resize_港湾土木 and Resize_国土交通省.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VBA = Microsoft.VisualBasic.Compatibility
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report

Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

#Region " 船舶関連 (雑用)  "

	''' <summary>
	''' Places fraRound0 at (10,8), then fraRitu1 with its grid and fraRound1 16 px below it. It
	''' then sizes vsTab around fraRound1, stacks three checkboxes under vsTab and fits the form to
	''' them.
	''' </summary>
	Private Sub Resize_User()

		On Error Resume Next

		Dim w As Integer
		Dim rct As System.Drawing.Rectangle

		rct.X = 10
		rct.Y = 8
		rct.Width = 240
		rct.Height = 73

		fraRound0.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(0)

		rct.X = 10
		rct.Y = 8
		rct.Width = 240
		' Frame height fits every row at row 0's display height plus 23 px; for example, 4 rows of
		' 20 px give 103.
		rct.Height = gridRitu1.Rows(0).HeightDisplay * gridRitu1.Rows.Count + 23
		fraRitu1.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fraRitu1, gridRitu1, True)

		fraRitu1.Visible = True
		With gridRitu1
			Call SetGridAllColWidth(.Cols, 0)
			' Name takes the grid's client width less 66 px and Per is cut to 1 px; for example, a
			' 230 px client area leaves Name 164 px wide.
			.Cols.Item("Name").Width = .ClientSize.Width - 66
			.Cols.Item("Per").Width = 1
		End With

		rct.X = fraRitu1.Left
		rct.Y = fraRitu1.Top + fraRitu1.Height + 16
		rct.Width = 240
		rct.Height = 73
		fraRound1.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(1)

		rct.Y = 3
		rct.X = 3
		' The left margin is mirrored on the right and 6 px added: with fraRound1 at X 10 and 240
		' wide, vsTab is 10+240+10+6 = 266 px.
		rct.Width = fraRound1.Left + fraRound1.Width + fraRound1.Left + 6
		rct.Height = fraRound1.Top + fraRound1.Height + 13 + fraMain1.Top
		vsTab.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		' The three command buttons share one column 10 px right of vsTab; only Left changes, so
		' their vertical positions stay as designed.
		cmdOK.Left = vsTab.Left + vsTab.Width + 10
		cmdCancel.Left = vsTab.Left + vsTab.Width + 10
		cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
		cmdHosei.Visible = False

		rct.Y = vsTab.Top + vsTab.Height + 3
		rct.X = 6
		' BoundsSpecified.X Or Y moves the checkbox without resizing it, so the zero width and
		' height are ignored.
		chkImageUp.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		rct.Y = chkImageUp.Top + chkImageUp.Height + 3
		rct.X = 6
		chkExpDisp.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		rct.Y = chkExpDisp.Top + chkExpDisp.Height + 3
		rct.X = 6
		chkTax.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		' Form height is gTitleHeight plus chkTax's bottom plus 3 px, so chkTax must be placed
		' before this line.
		Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 3
		Me.Width = cmdOK.Left + cmdOK.Width + 12

		txtToolTip.Visible = False
		gridOther.Visible = False

		If Err.Number Then Err.Clear()
	End Sub

#End Region

#Region " 民間 "

	''' <summary>
	''' Repeats one column layout for both indexes: i = 0 uses gridRitu0, fraRitu0 and fraRound0,
	''' and i = 1 uses the ...1 controls; each column starts at (10,8).
	''' </summary>
	Private Sub Resize_民間()

		On Error Resume Next

		Dim i As Integer
		Dim w As Integer
		Dim rct As System.Drawing.Rectangle
		Dim grid As C1FlexGrid
		Dim fra As GroupBox

		For i = 0 To 1
			' Choose is 1-based, hence i + 1, so i = 0 picks the first argument.
			grid = Choose(i + 1, gridRitu0, gridRitu1)
			fra = Choose(i + 1, fraRitu0, fraRitu1)
			rct.X = 10
			rct.Y = 8
			rct.Width = 240
			rct.Height = grid.Rows(0).HeightDisplay * grid.Rows.Count + 23
			fra.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			Call ReSize_grid(fra, grid, True)
			fra.Visible = True

			With grid
				Call SetGridAllColWidth(.Cols, 0)
				.Cols.Item("Name").Width = .ClientSize.Width - 66
				.Cols.Item("Per").Width = 1
			End With

			rct.X = fra.Left
			rct.Y = fra.Top + fra.Height + 16
			rct.Width = 240
			rct.Height = 73
			'％切捨
			fra = Choose(i + 1, fraRound0, fraRound1)
			fra.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			Call ReSize_fra切捨_子(i)
		Next

		rct.Y = 3
		rct.X = 3
		' vsTab's size comes from the index-0 column only, through fraRound0 and fraMain0.
		rct.Width = fraRound0.Left + fraRound0.Width + fraRound0.Left + 6
		rct.Height = fraRound0.Top + fraRound0.Height + 12 + fraMain0.Top
		vsTab.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		cmdOK.Left = vsTab.Left + vsTab.Width + 10
		cmdCancel.Left = vsTab.Left + vsTab.Width + 10
		cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
		cmdHosei.Visible = False

		' This layout has no chkImageUp, and chkExpDisp starts 6 px below vsTab instead of 3.
		rct.Y = vsTab.Top + vsTab.Height + 6
		rct.X = 6
		chkExpDisp.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		rct.Y = chkExpDisp.Top + chkExpDisp.Height + 3
		rct.X = 6
		chkTax.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 3
		Me.Width = cmdOK.Left + cmdOK.Width + 12

		txtToolTip.Visible = False
		gridOther.Visible = False

		If Err.Number Then Err.Clear()
	End Sub

#End Region

#Region " 港湾土木 "

	''' <summary>
	''' Builds a left column of fra工種区分 over fra工事場所区分 with optional checkboxes below it. The right
	''' column holds fra前払金割合区分, fra契約保障, fraRound0 and cmd冬季.
	''' </summary>
	Private Sub Resize_港湾土木()

		On Error Resume Next

		Dim rct As System.Drawing.Rectangle

		With fra工種区分
			rct.X = 10
			rct.Y = 8
			rct.Width = 253
			' The eTosi split of 160/96 and the default 106/150 both total 256, so the pair ends
			' at Y 274 either way and the checkboxes below keep their position.
			Select Case meExpTemp
				Case genumExpDisp.eTosi
					rct.Height = 160
				Case Else
					rct.Height = 106
			End Select
			.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			Call ReSize_grid(fra工種区分, grid工種区分, True)
		End With

		With fra工事場所区分
			rct.X = fra工種区分.Left
			rct.Y = fra工種区分.Top + fra工種区分.Height + 10
			rct.Width = fra工種区分.Width
			Select Case meExpTemp
				Case genumExpDisp.eTosi
					rct.Height = 96
				Case Else
					rct.Height = 150
			End Select
			.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			Call ReSize_grid(fra工事場所区分, grid工事場所区分, True)
		End With

		rct.X = fra工種区分.Left + fra工種区分.Width + 10
		rct.Y = fra工種区分.Top
		rct.Width = 243
		rct.Height = 120
		fra前払金割合区分.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra前払金割合区分, grid前払金割合区分, True)

		rct.X = fra前払金割合区分.Left
		rct.Y = fra前払金割合区分.Top + fra前払金割合区分.Height + 10
		rct.Width = fra前払金割合区分.Width
		rct.Height = 60
		fra契約保障.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra契約保障, grid契約保障, True)

		rct.X = fra契約保障.Left
		rct.Y = fra契約保障.Top + fra契約保障.Height + 10
		rct.Width = fra契約保障.Width
		rct.Height = 66
		fraRound0.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(0)

		rct.Y = fra工事場所区分.Top + fra工事場所区分.Height + 6
		rct.X = fra工事場所区分.Left
		rct.Width = fra工事場所区分.Width
		rct.Height = 16
		With chkSabou
			' A checkbox is placed only when its Tag is "1"; each one placed moves the next down
			' by 19 px (16 high plus 3), so a skipped box leaves no gap.
			If .Tag = "1" Then
				.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
				rct.Y = rct.Y + rct.Height + 3
			End If
		End With
		With chk輸送
			If .Tag = "1" Then
				.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
				rct.Y = rct.Y + rct.Height + 3
			End If
		End With

		rct.Width = 93
		' Right-aligns cmd冬季 with fraRound0: with fraRound0 at X 273 and 243 wide, the button's X
		' is 273+243−93 = 423.
		rct.X = fraRound0.Left + fraRound0.Width - rct.Width
		rct.Height = 23
		rct.Y = fraRound0.Top + fraRound0.Height + 10
		cmd冬季.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)

		' Only widths change here; vsTab keeps its current top and height, and the form keeps its
		' current height.
		vsTab.Width = fraRound0.Left + fraRound0.Width + 16
		cmdOK.Left = vsTab.Left + vsTab.Width + 10
		cmdCancel.Left = vsTab.Left + vsTab.Width + 10
		cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
		' cmdHosei is moved into the button column here instead of being hidden.
		cmdHosei.Left = vsTab.Left + vsTab.Width + 10
		Me.Width = cmdOK.Left + cmdOK.Width + 10
		gridOther.Visible = False

		If Err.Number Then Err.Clear()
	End Sub

#End Region

#Region " 都市基盤整備 "
	Private Sub Resize_都市基盤整備()

		On Error Resume Next

		' Uses Resize_港湾土木's layout unchanged; differences come from meExpTemp and the checkbox
		' Tags read there.
		Call Resize_港湾土木()

		If Err.Number Then Err.Clear()
	End Sub
#End Region


#Region " 公共建築 "

	''' <summary>
	''' Puts a 533 px wide fraRitu0 on top, with fra工種区分 and fra契約保障 side by side below it and
	''' fraRound0 under fra契約保障. It also lays out the fraRitu1/fraRound1 column and a txtToolTip
	''' that fills the leftover space.
	''' </summary>
	Private Sub Resize_公共建築()

		On Error Resume Next

		Dim i As Integer
		Dim w As Integer
		Dim rct As System.Drawing.Rectangle
		Dim iRowCount As Integer

		With fraRitu0
			rct.X = 10
			rct.Y = 8
			rct.Width = 533
			With gridRitu0
				iRowCount = 0
				' Counts the visible scrollable rows, then adds the fixed rows, so hidden rows
				' take no height: 1 fixed row plus 4 of 6 rows visible at 20 px gives 5×20+30 =
				' 130.
				For i = .Rows.Fixed To .Rows.Count - 1
					If .Rows(i).Visible Then iRowCount = iRowCount + 1
				Next
				iRowCount = iRowCount + .Rows.Fixed
			End With
			rct.Height = gridRitu0.Rows(0).HeightDisplay * iRowCount + 30
			.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			Call ReSize_grid(fraRitu0, gridRitu0, False)
			.Visible = True
		End With

		With gridRitu0
			Call SetGridAllColWidth(.Cols, 0)
			.Cols.Item("Fix").Width = 86
			.Cols.Item("Name1").Width = 80
			.Cols.Item("Total1").Width = 86
			.Cols.Item("Total2").Width = 86
			' Sums the displayed widths of all visible columns, Name2 included at its current
			' width; Name2 then gets whatever client width remains.
			rct.Width = 0
			For i = 0 To .Cols.Count - 1
				If .Cols(i).Visible Then
					rct.Width = rct.Width + .Cols(i).WidthDisplay
				End If
			Next
			.Cols.Item("Name2").Width = .ClientSize.Width - rct.Width
		End With

		rct.X = 10
		rct.Y = fraRitu0.Top + fraRitu0.Height + 10
		rct.Width = 280
		rct.Height = 60
		fra工種区分.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra工種区分, grid工種区分, True)

		rct.X = fra工種区分.Left
		rct.Y = fra工種区分.Top + fra工種区分.Height + 10
		rct.Width = fra工種区分.Width
		rct.Height = 73

		rct.X = fra工種区分.Left + fra工種区分.Width + 10
		rct.Y = fra工種区分.Top
		' Stretches fra契約保障 to end at fraRitu0's right edge: fraRitu0 spans 10 to 543 and fra契約保障
		' starts at 300, so it is 243 wide.
		rct.Width = fraRitu0.Left + fraRitu0.Width - rct.X
		rct.Height = 60
		fra契約保障.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra契約保障, grid契約保障, True)

		rct.X = fra契約保障.Left
		rct.Y = fra契約保障.Top + fra契約保障.Height + 10
		rct.Width = fra契約保障.Width
		rct.Height = 73
		fraRound0.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(0)

		rct.X = 10
		rct.Y = 8
		rct.Width = 240
		rct.Height = gridRitu1.Rows(0).HeightDisplay * gridRitu1.Rows.Count + 23
		fraRitu1.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fraRitu1, gridRitu1, True)

		fraRitu1.Visible = True
		With gridRitu1
			Call SetGridAllColWidth(.Cols, 0)
			.Cols.Item("Name").Width = .ClientSize.Width - 66
			.Cols.Item("Per").Width = 1
		End With

		rct.X = fraRitu1.Left
		rct.Y = fraRitu1.Top + fraRitu1.Height + 16
		rct.Width = 240
		rct.Height = 73
		fraRound1.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(1)

		rct.Y = 3
		rct.X = 3
		' vsTab width follows fraRitu0 with the mirrored margin plus 6 px: 10+533+10+6 = 559.
		rct.Width = fraRitu0.Left + fraRitu0.Width + fraRitu0.Left + 6
		rct.Height = fraRound0.Top + fraRound0.Height + 12 + fraMain0.Top
		vsTab.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		cmdOK.Left = vsTab.Left + vsTab.Width + 10
		cmdCancel.Left = vsTab.Left + vsTab.Width + 10
		cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
		cmdHosei.Visible = False

		rct.Y = vsTab.Top + vsTab.Height + 6
		rct.X = 6
		chkExpDisp.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		rct.Y = chkExpDisp.Top + chkExpDisp.Height + 3
		rct.X = 6
		chkTax.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 3
		Me.Width = cmdOK.Left + cmdOK.Width + 12

		' txtToolTip fills the client area right of chkExpDisp and below vsTab, with 3 px margins.
		rct.X = chkExpDisp.Left + chkExpDisp.Width + 3
		rct.Y = vsTab.Top + vsTab.Height + 3
		rct.Width = Me.ClientRectangle.Width - rct.X - 3
		rct.Height = Me.ClientRectangle.Height - rct.Y - 3

		' Negative sizes are clamped, so a form too small for the box gives it zero width or
		' height.
		If rct.Width < 0 Then rct.Width = 0
		If rct.Height < 0 Then rct.Height = 0
		txtToolTip.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)

		gridOther.Visible = False

		If Err.Number Then Err.Clear()
	End Sub

#End Region

#Region " 屋外整備 "

	''' <summary>
	''' Stacks fra工種区分 over fraRound0 in one column and fraRitu1 over fraRound1 in another, all 243
	''' px wide; vsTab follows fraRound1.
	''' </summary>
	Private Sub Resize_屋外整備()

		On Error Resume Next

		Dim rct As System.Drawing.Rectangle

		rct.X = 10
		rct.Y = 8
		rct.Height = 74
		rct.Width = 243
		fra工種区分.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra工種区分, grid工種区分, True)

		rct.X = fra工種区分.Left
		rct.Y = fra工種区分.Top + fra工種区分.Height + 10
		rct.Width = fra工種区分.Width
		rct.Height = 74
		fraRound0.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(0)

		rct.X = 10
		rct.Y = 8
		rct.Width = 243
		rct.Height = gridRitu1.Rows(0).HeightDisplay * gridRitu1.Rows.Count + 23
		fraRitu1.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fraRitu1, gridRitu1, True)

		fraRitu1.Visible = True
		With gridRitu1
			Call SetGridAllColWidth(.Cols, 0)
			.Cols.Item("Name").Width = .ClientSize.Width - 66
			.Cols.Item("Per").Width = 1
		End With

		rct.X = fraRitu1.Left
		rct.Y = fraRitu1.Top + fraRitu1.Height + 16
		rct.Width = 243
		rct.Height = 73
		fraRound1.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(1)

		rct.Y = 3
		rct.X = 3
		rct.Width = fraRound1.Left + fraRound1.Width + fraRound1.Left + 6
		rct.Height = fraRound1.Top + fraRound1.Height + 12 + fraMain1.Top
		vsTab.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		cmdOK.Left = vsTab.Left + vsTab.Width + 10
		cmdCancel.Left = vsTab.Left + vsTab.Width + 10
		cmdRenewal.Left = vsTab.Left + vsTab.Width + 10
		cmdHosei.Visible = False

		rct.Y = vsTab.Top + vsTab.Height + 6
		rct.X = 6
		chkExpDisp.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		rct.Y = chkExpDisp.Top + chkExpDisp.Height + 3
		rct.X = 6
		chkTax.SetBounds(rct.X, rct.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		' The bottom margin here is 2 px, where the other layouts use 3.
		Me.Height = gTitleHeight + chkTax.Top + chkTax.Height + 2
		Me.Width = cmdOK.Left + cmdOK.Width + 12

		txtToolTip.Visible = False
		gridOther.Visible = False

		If Err.Number Then Err.Clear()
	End Sub

#End Region

#Region " 道路公団 "

	Private Sub Resize_道路公団()

		On Error Resume Next

		' Uses Resize_国土交通省's layout unchanged; differences come from meExpTemp and the control
		' Tags read there.
		Call Resize_国土交通省()

		If Err.Number Then Err.Clear()
	End Sub

#End Region


#Region " 国土交通省 "

	''' <summary>
	''' Places the right column first (fra工事場所区分, fra前払金割合区分, fra契約保障, fraRound0), then stretches
	''' fra工種区分 on the left down to the same bottom. The space under fra工種区分 is filled with
	''' checkboxes and the cboDouroIji row.
	''' </summary>
	Private Sub Resize_国土交通省()

		On Error Resume Next

		Dim i As Integer
		Dim w As Integer
		Dim q As Integer
		Dim rct As System.Drawing.Rectangle

		rct.X = 10
		rct.Y = 8
		rct.Height = 406
		rct.Width = 226
		' This first placement only fixes fra工種区分's X and width, which the right column reads; the
		' 406 height is replaced once fraRound0 is placed.
		fra工種区分.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)

		rct.X = fra工種区分.Left + fra工種区分.Width + 10
		rct.Y = fra工種区分.Top
		' The right column runs from X 246 (10+226+10) to 10 px short of fraMain0's width.
		rct.Width = fraMain0.Width - rct.X - 10
		' Frame heights depend on meExpTemp: eDouro gives 80/60, eKokudo 100/106 and any other
		' value 93/113.
		Select Case meExpTemp
			Case genumExpDisp.eDouro
				rct.Height = 80
			Case genumExpDisp.eKokudo
				rct.Height = 100
			Case Else
				rct.Height = 93
		End Select
		fra工事場所区分.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra工事場所区分, grid工事場所区分, True)

		If cboDaitoshi.Tag = "1" Then
			' Lays cboDaitoshi over the header row of grid工事場所区分. It starts 80 px right of column
			' 0, puts its bottom on row 0's lower edge and runs to 10 px short of the frame's
			' width.
			cboDaitoshi.SetBounds(grid工事場所区分.Left + grid工事場所区分.Cols(0).Left + 80, grid工事場所区分.Top + grid工事場所区分.Rows(0).HeightDisplay - cboDaitoshi.Height, fra工事場所区分.Width - (grid工事場所区分.Left + grid工事場所区分.Cols(0).Left + 80) - 10, grid工事場所区分.Rows(0).HeightDisplay)
		End If
		rct.X = fra工事場所区分.Left
		rct.Y = fra工事場所区分.Top + fra工事場所区分.Height + 10
		rct.Width = fra工事場所区分.Width
		Select Case meExpTemp
			Case genumExpDisp.eDouro
				rct.Height = 60
			Case genumExpDisp.eKokudo
				rct.Height = 106
			Case Else
				rct.Height = 113
		End Select
		fra前払金割合区分.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra前払金割合区分, grid前払金割合区分, True)

		rct.X = fra前払金割合区分.Left
		rct.Y = fra前払金割合区分.Top + fra前払金割合区分.Height + 10
		rct.Width = fra前払金割合区分.Width
		rct.Height = 60
		fra契約保障.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra契約保障, grid契約保障, True)

		rct.X = fra契約保障.Left
		rct.Y = fra契約保障.Top + fra契約保障.Height + 10
		rct.Width = fra契約保障.Width
		rct.Height = 73
		fraRound0.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_fra切捨_子(0)

		rct.X = 10
		rct.Y = 8
		' Stretches fra工種区分 to end at fraRound0's bottom. For eKokudo the right column runs
		' 8+100+10+106+10+60+10+73 and ends at 377, so the height is 369; for eDouro it ends at
		' 311, giving 303.
		rct.Height = fraRound0.Top + fraRound0.Height - rct.Y
		rct.Width = fra工種区分.Width
		fra工種区分.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
		Call ReSize_grid(fra工種区分, grid工種区分, True)

		' cmd冬季 is 96 by 30 and right-aligned under fraRound0, so its Left bounds the checkbox
		' area below.
		rct.Width = 96
		rct.X = fraRound0.Left + fraRound0.Width - rct.Width
		rct.Height = 30
		rct.Y = fraRound0.Top + fraRound0.Height + 10
		cmd冬季.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)

		rct.X = fra工種区分.Left
		rct.Y = fra工種区分.Top + fra工種区分.Height + 6
		' Each of the two checkbox columns takes half the gap from fra工種区分's left to cmd冬季; "/"
		' yields a Double that Option Strict Off rounds to even, so a gap of 445 gives 222.
		rct.Width = (cmd冬季.Left - fra工種区分.Left) / 2
		rct.Height = 16
		If chkSabou.Tag = "1" Then
			chkSabou.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			rct.Y = rct.Y + rct.Height + 3
		End If
		If chkHisaiRoumu.Tag = "1" Then
			chkHisaiRoumu.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			rct.Y = rct.Y + rct.Height + 3
		End If

		' The second column starts one half-width to the right, and its Y restarts so both columns
		' begin on the same line.
		rct.X = fra工種区分.Left + rct.Width
		rct.Y = fra工種区分.Top + fra工種区分.Height + 6
		If chk機器間接費.Tag = "1" Then
			chk機器間接費.SetBounds(rct.X, rct.Y, rct.Width, rct.Height)
			rct.Y = rct.Y + rct.Height + 2
			' The button is indented 16 px under its checkbox and has a fixed size of 120 × 24 (its
			' designer height; at 20 Mono draws no caption). It still ends above cmd冬季's bottom + 10.
			cmd機器間接費.SetBounds(rct.X + 16, rct.Y, 120, 24)
		End If

		gridOther.Visible = False

		rct.X = fra工種区分.Left
		' Centres lblDouroIji vertically on cboDouroIji: a 21 px combo and a 13 px label shift the
		' label down 4 px.
		rct.Y = fra工種区分.Top + fra工種区分.Height + 6 + (cboDouroIji.Height - lblDouroIji.Height) / 2
		lblDouroIji.SetBounds(rct.Left, rct.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		rct.X = lblDouroIji.Left + lblDouroIji.Width + 6
		rct.Y = fra工種区分.Top + fra工種区分.Height + 6
		rct.Width = fra工事場所区分.Left + fra工事場所区分.Width - rct.Left
		' Only X, Y and Width are applied, so cboDouroIji keeps its own height; it spans from 6 px
		' right of the label to fra工事場所区分's right edge.
		cboDouroIji.SetBounds(rct.Left, rct.Top, rct.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		If Err.Number Then Err.Clear()
	End Sub

#End Region

End Class

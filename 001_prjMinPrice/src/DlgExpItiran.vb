' Shows a read-only dialog with two grids: a list of adjustment items read from the work database,
' and a list of expense formulas in which each expense takes two rows. Each expense's display name
' is looked up in the header grid of frmHead. Load sets up the grid columns and fills the
' single-item estimate combo; selecting that item raises SelectedIndexChanged, which fills both
' grids, and then the controls are laid out and the formula rows are grown to fit. The formula
' grid draws extra lines in owner-draw mode by comparing the expense names of neighbouring rows.
' Most routines run under On Error Resume Next, so any failing step is skipped without a message.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid

Friend Class DlgExpItiran
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Rebuilds both grids whenever the estimate changes, because the formula grid is filtered by
	''' the selected item's value.
	''' </summary>
	Private Sub Cbo見積_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cbo見積.SelectedIndexChanged
		
		On Error Resume Next
		
		ReadData_gridExp項目()
		ReadData_gridExp式()
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		On Error Resume Next
		
		' For a dialog shown modally, setting DialogResult closes it and returns OK to the caller.
		Me.DialogResult = Windows.Forms.DialogResult.OK
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Builds the header row and named columns; the later fill and draw code addresses columns by
	''' these names, so a rename here must be matched there.
	''' </summary>
	Private Sub DispInit()
		
		On Error Resume Next
		
		With gridExp項目
			
			.Cols.Count = 2
			.Cols.Fixed = 1
			.Rows.Count = 1
			.Rows.Fixed = 1
			.ExtendLastCol = True
			
			SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
			
			.Cols(0).Name = "補正項目"
			.Item(0, "補正項目") = "補  正  項  目"
			.Cols("補正項目").Width = 213
			
			.Cols(1).Name = "補正内容"
			.Item(0, "補正内容") = "補  正  内  容"
			' With ExtendLastCol on, this small width is only a minimum, and the last column
			' stretches to fill the grid.
			.Cols("補正内容").Width = 6
			SetGridAllRowHeight(.Rows, gGridHeight * 1.2)
			
		End With 
		
		With gridExp式
			.Cols.Count = 3
			.Cols.Fixed = 1
			.Rows.Count = 1
			.Rows.Fixed = 1
			.ExtendLastCol = True
			.Styles.Normal.WordWrap = True
			' Owner-draw mode makes gridExp式_OwnerDrawCell run for each cell, and that handler
			' adds the pair lines.
			.DrawMode = DrawModeEnum.OwnerDraw
			
			SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
			
			.Cols(0).Name = "Mdl"
			.Item(0, "Mdl") = "Mdl"
			' A zero width hides the Mdl column, but it still holds each expense's Sml value.
			.Cols("Mdl").Width = 0
			
			.Cols(1).Name = "経費名"
			.Item(0, "経費名") = "経  費  名"
			.Cols("経費名").Width = 160
			.Cols(2).Name = "計算式"
			.Item(0, "計算式") = "計  算  式  内  容"
			.Cols("計算式").Width = 6
			
			' Only 経費名 may merge, so the two rows of one expense, which carry the same name, show
			' as one tall name cell.
			.AllowMerging = AllowMergingEnum.RestrictCols
			
			.Cols("経費名").AllowMerging = True
			
			SetGridAllRowHeight(.Rows, gGridHeight * 1.2)
			
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Only one estimate item is added, "標準", with value 1. Moving the selection from -1 to 0
	''' raises SelectedIndexChanged, and that event is what fills the grids on load.
	''' </summary>
	Private Sub ReadData()
		
		On Error Resume Next
		
		ReadData_Lbl省庁()
		
		With Cbo見積
			.Items.Add(New classComboBoxItem("標準", 1))
			If .SelectedIndex = -1 And .Items.Count > 0 Then .SelectedIndex = 0
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	Private Sub ReadData_Lbl省庁()
		
		On Error Resume Next
		
		With Lbl省庁
			.Text = "省庁: "
			
			' Looks up the row in Exp_Ind whose Big equals geExp; if there is no row, the label
			' stays as just "省庁: ".
			Using df As DataTable = gclsDbExp.DataTable("SELECT * FROM Exp_Ind WHERE [Big] = " & CInt(geExp) & ";")
				If df IsNot Nothing AndAlso df.Rows.Count > 0 Then
					.Text = .Text & ThatsNull(df.Rows(0)("Name"))
				End If
			End Using
		End With
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	Private Sub ReadData_gridExp項目()
		
		On Error Resume Next
		
		With gridExp項目
			' Cutting the row count back to the fixed rows clears earlier data but keeps the
			' header, so reloading does not add duplicates.
			.Rows.Count = .Rows.Fixed
			.BeginUpdate()
			
			Dim i As Integer
			' Rows with a negative ID are left out, and each record adds one grid row in ID order.
			Using df As DataTable = gclsDbWork.DataTable("SELECT * FROM LpExp_Book WHERE [ID] > -1 ORDER BY [ID];")
				If df IsNot Nothing AndAlso df.Rows.Count > 0 Then
					For i = 0 To df.Rows.Count - 1
						.Rows.Count = .Rows.Count + 1
						.Item(.Rows.Count - 1, "補正項目") = ThatsNull(df.Rows(i)("LclStr1"))
						.Item(.Rows.Count - 1, "補正内容") = ThatsNull(df.Rows(i)("LclStr2"))
					Next 
				End If
			End Using
			SetGridAllRowHeight(.Rows, gGridHeight * 1.2)
			.EndUpdate()
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	Private Sub ReadData_gridExp式()
		
		On Error Resume Next
		
		With gridExp式
			.Rows.Count = .Rows.Fixed
			.BeginUpdate()
			
			Dim sKataban As Short
			Dim i As Integer
			sKataban = 0
			' The item value minus one gives the variant index: "標準" has value 1, so sKataban is
			' 0, which is also the value used when nothing is selected.
			If Cbo見積.SelectedIndex > -1 Then sKataban = Cbo見積.Items.Item(Cbo見積.SelectedIndex).ItemData - 1
			gclsDataExp.FindFirst(CInt(geExp), -999999, -999999, sKataban, 0)
			' The loop runs until NoMatch. FindNext at the end of each pass moves to the next
			' record; without it the loop would never end.
			Do Until gclsDataExp.NoMatch
				
				' Only Mdl values 51–59 become entries. Each one adds two rows: the first holds
				' Sml and LclStr1, and the second holds LclStr2.
				If gclsDataExp.Mdl >= 51 And gclsDataExp.Mdl <= 59 Then
					.Rows.Count = .Rows.Count + 2
					.Item(.Rows.Count - 2, .Cols("Mdl").Index) = gclsDataExp.Sml
					
					.Item(.Rows.Count - 2, .Cols("計算式").Index) = gclsDataExp.LclStr1
					.Item(.Rows.Count - 1, .Cols("計算式").Index) = gclsDataExp.LclStr2
					
					' Skipped for the first pair. For example, with one fixed row, the first pair
					' makes Rows.Count 3, which is not greater than 1+2; the second pair makes it
					' 5, so row 3 gets the separator border.
					If .Rows.Count > .Rows.Fixed + 2 Then
						SetGridCellBorder(gridExp式, Drawing.ColorTranslator.FromOle(&H888888), 0, 1, 0, 0, 0, 0, .Rows.Count - 2, 0, .Rows.Count - 2, .Cols.Count - 1)
					End If
					
					' Each routine names the pair just added, using the last two rows; eKokudoUnit
					' and eUserUnit share one mapping.
					Select Case geExp
						Case genumExpDisp.eMinkan
							ReadData_gridExp式_民間(gclsDataExp.Mdl)
							
						Case genumExpDisp.eDenki
							ReadData_gridExp式_電力(gclsDataExp.Mdl)
							
						Case genumExpDisp.eKokudoUnit
							ReadData_gridExp式_国交省UnitPrice(gclsDataExp.Mdl)
							
						Case genumExpDisp.eUserUnit
							ReadData_gridExp式_国交省UnitPrice(gclsDataExp.Mdl)
							
						Case genumExpDisp.eSuidouSai
							ReadData_gridExp式_水道災害(gclsDataExp.Mdl)
							
						Case Else
							ReadData_gridExp式_その他(gclsDataExp.Mdl)
					End Select
				End If
				
				gclsDataExp.FindNext(CInt(geExp), -999999, -999999, sKataban)
				
			Loop 
			
			If .Rows.Count > .Rows.Fixed Then
				.Select(.Rows.Fixed, .Cols.Fixed)
			End If
			
			' Word wrap is on, so auto-sizing makes each row tall enough for its wrapped formula
			' text.
			For i = .Rows.Fixed To .Rows.Count - 1
				.AutoSizeRow(i)
			Next 
			
			.EndUpdate()
			
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Maps Mdl 51–56 to a ReCode and searches the ReCode column of the header grid. If a row is
	''' found, its Name goes into both rows of the pair; if not, including any Mdl not listed, i
	''' stays 0 and both rows are hidden.
	''' </summary>
	Private Sub ReadData_gridExp式_電力(ByRef nMdl As Short)
		
		On Error Resume Next
		
		Dim i As Integer
		Dim sKeisho As String
		sKeisho = ""
		With frmHead._GridHead_0
			Select Case nMdl
				Case 51
					sKeisho = "技術経費"
					i = .FindRow(1004, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 52
					sKeisho = "仮設備費"
					i = .FindRow(1005, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 53
					sKeisho = "安全対策費"
					i = .FindRow(1006, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 54
					sKeisho = "機械器具損料"
					i = .FindRow(1007, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 55
					sKeisho = "現場経費"
					i = .FindRow(1008, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 56  '補助工程は1111なので間違いに気づく。抜けたかー（12/7）
					sKeisho = "一般管理費"
					i = .FindRow(1111, 0, .Cols("ReCode").Index, True, True, False)
			End Select
			' Only a row index above 0 counts as found, so a result of 0 or -1 leaves sKeisho as
			' it is.
			If i > 0 Then sKeisho = .Item(i, .Cols("Name").Index)
		End With 
		
		With gridExp式
			If i > 0 Then
				.Item(.Rows.Count - 2, "経費名") = sKeisho
				.Item(.Rows.Count - 1, "経費名") = sKeisho
			Else
				.Rows(.Rows.Count - 2).Visible = False
				.Rows(.Rows.Count - 1).Visible = False
			End If
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Only Mdl 51 is mapped here. Other pairs keep an empty name but, unlike in the electric-power
	''' routine, stay visible.
	''' </summary>
	Private Sub ReadData_gridExp式_民間(ByRef nMdl As Short)
		
		On Error Resume Next
		
		Dim i As Integer
		Dim sKeisho As String
		sKeisho = ""
		With frmHead._GridHead_0
			Select Case nMdl
				Case 51
					sKeisho = "諸雑費"
					i = .FindRow(1001, 0, .Cols("ReCode").Index, True, True, False)
			End Select
			If i > 0 Then sKeisho = .Item(i, .Cols("Name").Index)
		End With 
		
		With gridExp式
			If i > 0 Then
				.Item(.Rows.Count - 2, "経費名") = sKeisho
				.Item(.Rows.Count - 1, "経費名") = sKeisho
			End If
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' This routine always writes the name. Mdl 56–58 have no lookup, so their fixed text is shown;
	''' Mdl 55 and 59 are not listed and get an empty name.
	''' </summary>
	Private Sub ReadData_gridExp式_国交省UnitPrice(ByRef nMdl As Short)
		
		On Error Resume Next
		
		Dim i As Integer
		Dim sKeisho As String
		sKeisho = ""
		With frmHead._GridHead_0
			Select Case nMdl
				Case 51
					sKeisho = "共通仮設費"
					i = .FindRow(1001, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 52
					sKeisho = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
					i = .FindRow(1002, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 53
					sKeisho = "現場管理費"
					i = .FindRow(2001, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 54
					sKeisho = "一般管理費"
					i = .FindRow(3001, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 56
					sKeisho = "直接／共通仮設費(一部)"
					
				Case 57
					sKeisho = "直接／現場管理費"
					
				Case 58
					sKeisho = "間接／現場管理費"
			End Select
			If i > 0 Then sKeisho = .Item(i, .Cols("Name").Index)
		End With 
		
		With gridExp式
			.Item(.Rows.Count - 2, "経費名") = sKeisho
			.Item(.Rows.Count - 1, "経費名") = sKeisho
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Maps Mdl 51–58 to ReCodes. The name is written only when the header grid has the code, and
	''' unmatched pairs stay visible with an empty name.
	''' </summary>
	Private Sub ReadData_gridExp式_水道災害(ByVal nMdl As Integer)
		
		On Error Resume Next

		Dim i As Integer
		Dim sKeisho As String = ""
		With frmHead._GridHead_0
			Select Case nMdl
				Case 51
					sKeisho = "準備費"
					i = .FindRow(1010, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 52
					sKeisho = "技術管理費"
					i = .FindRow(1011, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 53
					sKeisho = "営繕損料"
					i = .FindRow(1012, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 54
					sKeisho = "労務者輸送費"
					i = .FindRow(1013, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 55
					sKeisho = "一般安全費"
					i = .FindRow(1014, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 56
					sKeisho = "環境対策費"
					i = .FindRow(1015, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 57
					sKeisho = "工事雑費"
					i = .FindRow(2001, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 58
					sKeisho = "諸経費"
					i = .FindRow(3001, 0, .Cols("ReCode").Index, True, True, False)
			End Select
			If i > 0 Then sKeisho = .Item(i, .Cols("Name").Index)
		End With 
		
		With gridExp式
			If i > 0 Then
				.Item(.Rows.Count - 2, "経費名") = sKeisho
				.Item(.Rows.Count - 1, "経費名") = sKeisho
			End If
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Maps Mdl 51–54, 58 and 59. The name is written only when a matching header row is found.
	''' </summary>
	Private Sub ReadData_gridExp式_その他(ByRef nMdl As Short)
		
		On Error Resume Next
		
		Dim i As Integer
		Dim sKeisho As String
		sKeisho = ""
		With frmHead._GridHead_0
			Select Case nMdl
				Case 51
					sKeisho = "共通仮設費"
					i = .FindRow(1001, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 52
					sKeisho = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
					i = .FindRow(1002, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 53
					sKeisho = "現場管理費"
					i = .FindRow(2001, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 54
					sKeisho = "一般管理費"
					i = .FindRow(3001, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 58
					sKeisho = "技術者間接費"
					i = .FindRow(2011, 0, .Cols("ReCode").Index, True, True, False)
					
				Case 59
					sKeisho = "機器管理費"
					i = .FindRow(2012, 0, .Cols("ReCode").Index, True, True, False)
			End Select
			If i > 0 Then sKeisho = .Item(i, .Cols("Name").Index)
		End With 
		
		With gridExp式
			If i > 0 Then
				.Item(.Rows.Count - 2, "経費名") = sKeisho
				.Item(.Rows.Count - 1, "経費名") = sKeisho
			End If
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	Private Sub DlgExpItiran_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error Resume Next
		Dim i As Integer
		
		' The help file and topic 121 are tied to this form.
		hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
		hlp.SetHelpNavigator(CType(Me, Control), System.Windows.Forms.HelpNavigator.TopicId)
		hlp.SetHelpKeyword(CType(Me, Control), 121)
		
		' The order matters: columns must exist before ReadData fills them, and layout must come
		' after the fill because the item grid's height is summed from its loaded rows.
		DispInit()
		ReadData()
		
		ReSize_Renamed()
		
		With gridExp式
			For i = .Rows.Fixed To .Rows.Count - 1
				.AutoSizeRow(i)
				' Adds 8 pixels of padding on top of the auto-sized height of each formula row.
				.Rows(i).Height = .Rows(i).HeightDisplay + 8
			Next 
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Lays out the controls from the top-left corner and the client size. The formula grid takes
	''' whatever height is left between the item grid and the OK button.
	''' </summary>
	Private Sub ReSize_Renamed()
		
		On Error Resume Next
		
		Dim r As New System.Drawing.Rectangle
		Dim i As Short
		
		With Lbl省庁
			.AutoSize = True
			r.Y = 10
			r.X = 6
			r.Width = 266
			.SetBounds(r.X, r.Y, r.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
		End With 
		
		With Cbo見積
			' Centres the combo vertically on the label. For example, a combo 21 high and a label
			' 15 high gives an offset of 3, so the combo sits 3 pixels higher than the label.
			r.Y = Lbl省庁.Top - ((.Height - Lbl省庁.Height) / 2)
			r.Width = 133
			r.X = Me.ClientRectangle.Width - r.Width - 6
			.SetBounds(r.X, r.Y, r.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
		End With 
		
		With Lbl見積
			.AutoSize = True
			r.Y = Cbo見積.Top - ((.Height - Cbo見積.Height) / 2)
			r.X = Cbo見積.Left - .Width - 6
			.SetBounds(r.X, r.Y, 0, 0, BoundsSpecified.Location)
		End With 
		
		With gridExp項目
			r.X = Lbl省庁.Left
			r.Width = 466
			r.Y = Lbl省庁.Top + Lbl省庁.Height + 6
			r.Height = 0
			' The item grid is made exactly as tall as its displayed rows plus 4, so its height
			' follows the number of items.
			For i = 0 To .Rows.Count - 1
				r.Height = r.Height + .Rows(i).HeightDisplay
			Next 
			r.Height = r.Height + 4
			.SetBounds(r.X, r.Y, r.Width, r.Height)
		End With 
		
		With cmdOK
			r.Width = 100
			r.Height = 23
			r.Y = Me.ClientRectangle.Height - r.Height - 6
			r.X = Me.ClientRectangle.Width - r.Width - 6
			.SetBounds(r.X, r.Y, r.Width, r.Height)
		End With 
		
		With gridExp式
			r.X = 6
			r.Y = gridExp項目.Top + gridExp項目.Height + 6
			r.Width = Me.ClientRectangle.Width - r.X - 6
			r.Height = cmdOK.Top - 6 - r.Y
			' Width and height are clamped to 0 so that a very small window does not give
			' SetBounds a negative size.
			If r.Width < 0 Then r.Width = 0
			If r.Height < 0 Then r.Height = 0
			
			.SetBounds(r.X, r.Y, r.Width, r.Height)
		End With 
		
		On Error GoTo 0
		
		Exit Sub
		
	End Sub
	
	Private Sub gridExp式_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles gridExp式.OwnerDrawCell
		Dim lCol As Integer
		
		lCol = e.Col
		
		If lCol = gridExp式.Cols("経費名").Index Then
			' In the name column, the last two rows are skipped so that Item(e.Row + 1) stays
			' inside the grid; a line is drawn where a row's name matches the next row's name.
			If e.Row >= gridExp式.Rows.Fixed And e.Row < gridExp式.Rows.Count - 2 Then
				If gridExp式.Item(e.Row, "経費名") = gridExp式.Item(e.Row + 1, "経費名") Then
					DrawGridLine(gridExp式, e, Color.Black, 0, 0, 1, 0)
				End If
			End If
			
		ElseIf lCol = gridExp式.Cols("計算式").Index Then 
			
			' In the formula column, the first data row and the last row are excluded; a line is
			' drawn where the expense name changes from this row to the next, which marks the end
			' of a pair.
			If e.Row > gridExp式.Rows.Fixed And e.Row < gridExp式.Rows.Count - 1 Then
				If gridExp式.Item(e.Row, "経費名") <> gridExp式.Item(e.Row + 1, "経費名") Then
					DrawGridLine(gridExp式, e, Color.Black, 0, 0, 1, 0)
				End If
			End If
			
		End If
		
	End Sub
End Class

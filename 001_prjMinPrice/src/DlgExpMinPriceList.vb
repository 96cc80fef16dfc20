' Shows the top-level MinPrice records (Mdl=0, Sml=0, Big of zero or more) in a two-column grid
' and lets the user add, copy, delete, rename and reorder them, writing each change straight to
' the database through gclsDbExp. Grid row order decides ordering: after an add, delete or move,
' SetSortOrder rewrites every header row's SortOrder from its grid position. New Big numbers come
' from GetMaxBigIndex, which keeps a counter in a row with Big=-1. BigIndex passes the chosen
' record in and out: set it before showing to preselect a row, and read it after OK; Cancel sets
' it to -1.
Option Strict Off
Option Explicit On

Friend Class DlgExpMinPriceList
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Big value of the chosen record; -1 means none, but the Integer default of 0 counts as a real
	''' index.
	''' </summary>
	Private mlBigIndex As Integer
	Public Property BigIndex() As Integer
		Get
			
			On Error Resume Next
			
			BigIndex = mlBigIndex
			
		End Get
		Set(ByVal Value As Integer)
			
			On Error Resume Next
			
			Dim lRow As Integer
			
			mlBigIndex = Value
			
			' If set before Load fills the grid, nothing is selected here and InitGrid applies the
			' value later; the loop does not exit, so with duplicate Big values the last match
			' wins.
			If mlBigIndex > -1 Then
				With grid
					For lRow = .Rows.Fixed To .Rows.Count - 1
						If ThatsNullNum(.Item(lRow, 0), 0) = mlBigIndex Then
							.Row = lRow
						End If
					Next 
				End With
			End If
			
		End Set
	End Property
	
	
	Private Sub CmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		On Error Resume Next
		
		Dim lNewNum As Integer
		Dim CommentText As String
		
		CommentText = "（新しい基準）"
		
		' Passing False also advances the stored counter, so a number is not reused even after the
		' highest record is deleted; e.g. MAX(Big)=5 and counter '7' give 8, and the counter
		' becomes '8'.
		lNewNum = GetMaxBigIndex(False)
		
		With grid
			.Rows.Count = .Rows.Count + 1
			.Item(.Rows.Count - 1, 0) = lNewNum
			.Item(.Rows.Count - 1, 1) = CommentText
			.Row = .Rows.Count - 1
		End With
		
		With gclsDbExp
			' SortOrder 1 is provisional; SetSortOrder right after replaces it with the grid
			' position.
			.Execute("INSERT INTO MinPrice (Big, Mdl, Sml, Text1, SortOrder) VALUES (" & lNewNum & ", 0, 0, '" & CommentText & "', 1)")
		End With
		
		SetSortOrder()
		
	End Sub
	
	Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
		
		On Error Resume Next
		
		Dim lRet As Integer
		Dim lBig As Integer
		Dim lNewBig As Integer
		Dim sDisp As String
		Dim sNewDisp As String
		Dim sSQL As String
		
		With grid
			If .Row >= .Rows.Fixed Then
				lBig = .Item(.Row, 0)
				sDisp = .Item(.Row, 1)
				lNewBig = GetMaxBigIndex(False)
				sNewDisp = CarefulLeftB(sDisp & "のコピー", 255)
				
				lRet = MsgBox(sDisp & "のコピーを作成します。よろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
				If lRet = MsgBoxResult.Yes Then
					.Rows.Count = .Rows.Count + 1
					.Item(.Rows.Count - 1, 0) = lNewBig
					.Item(.Rows.Count - 1, 1) = sNewDisp
					
					With gclsDbExp
						' The header row's SortOrder is set to its last-row grid index directly,
						' so SetSortOrder is not needed; apostrophes are doubled for the SQL
						' literal.
						.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1,SortOrder) VALUES (" & lNewBig & _
						                                                             ",0,0,'" & Replace(sNewDisp, "'", "''") & "', " & grid.Rows.Count - 1 & ")")
					End With
					
					' Copies every child row of the source Big under the new Big with MakedLand
					' and NewItem reset; the source header is excluded because its copy was
					' inserted just above.
					sSQL = ""
					sSQL = sSQL & "INSERT INTO MinPrice (Big, Mdl, Sml, Text1, Memo1, Explain, SortOrder, MakedLand, [NewItem]) "
					sSQL = sSQL & "SELECT " & lNewBig & ", Mdl, Sml, Text1, Memo1, Explain, SortOrder, FALSE, FALSE FROM MinPrice "
					sSQL = sSQL & "WHERE Big=" & lBig & " AND NOT(Mdl=0 AND Sml=0);"
					
					gclsDbExp.Execute(sSQL)
				End If
			End If
		End With
		
	End Sub
	
	Private Sub cmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click
		
		On Error Resume Next
		
		Dim lRet As Integer
		Dim lBig As Integer
		Dim sDisp As String
		
		With grid
			If .Row >= .Rows.Fixed Then
				lBig = .Item(.Row, 0)
				sDisp = .Item(.Row, 1)
				
				lRet = MsgBox(sDisp & "を削除してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
				If lRet = MsgBoxResult.Yes Then
					' Removes the grid row, then the header and all child rows for that Big, then
					' renumbers the remaining rows so SortOrder has no gaps.
					.RemoveItem(.Row)
					
					gclsDbExp.Execute("DELETE FROM MinPrice WHERE Big=" & lBig & ";")
					
					SetSortOrder()
				End If
			End If
		End With
		
	End Sub
	
	Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
		
		If grid.Row >= grid.Rows.Fixed Then
			Dim sText As String
			Using dlgEdit As New DlgExpMinPriceEdit
				' An empty result from the edit dialog means no change, so the displayed name is
				' kept; this handler has no On Error, so failures reach the caller.
				sText = dlgEdit.ShowForm(CInt(ThatsNullNum(grid.Item(grid.Row, 0), 0)))
				If sText <> "" Then
					grid.Item(grid.Row, 1) = sText
				End If
				
				dlgEdit.Dispose()
			End Using
		End If
		
	End Sub
	
	Private Sub cmdLower_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLower.Click
		
		On Error Resume Next
		
		With grid
			' Moving down is allowed only when the selection is not already the last row.
			If .Row >= .Rows.Fixed And .Row < (.Rows.Count - 1) Then
				.Rows(.Row).Move(.Row + 1)
				
				SetSortOrder()
			End If
		End With
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		On Error Resume Next
		
		If grid.Row >= grid.Rows.Fixed Then
			' With no data row selected, DialogResult stays unset and the dialog remains open.
			mlBigIndex = CInt(ThatsNullNum(grid.Item(grid.Row, 0), 0))
			Me.DialogResult = System.Windows.Forms.DialogResult.OK
			
		End If
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		On Error Resume Next
		
		mlBigIndex = -1
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Sub cmdUpper_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpper.Click
		
		On Error Resume Next
		
		With grid
			' Moving up starts from the second data row, since the first has nowhere to go.
			If .Row >= (.Rows.Fixed + 1) Then
				.Rows(.Row).Move(.Row - 1)
				
				SetSortOrder()
			End If
		End With
		
	End Sub
	
	Private Sub DlgExpMinPriceList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error Resume Next
		
		hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
		hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, CStr(51))
		
		InitGrid()
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	
	Private Sub InitGrid()
		
		On Error Resume Next
		
		Dim lRow As Integer
		Dim sSQL As String
		Dim vntData As System.Data.DataTable
		
		Dim lFirstIndex As Integer
		
		With grid
			' Resets the grid to its header row; hidden column 0 holds Big and column 1 the name.
			.Rows.Count = 1
			.Cols.Count = 2
			.Rows.Fixed = 1
			.Cols.Fixed = 0
			
			.Item(0, 0) = "Big"
			.Item(0, 1) = "名　称"
			.Cols(0).Visible = False
			
			Call SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			.Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			
			' Big>=0 keeps the counter row (Big=-1) out of the list.
			sSQL = "SELECT * FROM MinPrice WHERE Big>=0 AND Mdl=0 AND Sml=0 " & _
			       "ORDER BY SortOrder"
			vntData = gclsDbExp.DataTable(sSQL)
			Using vntData
				If Not vntData Is Nothing Then
					If vntData.Rows.Count > 0 Then
						For lRow = 0 To vntData.Rows.Count - 1
							.Rows.Count = .Rows.Count + 1
							.Item(.Rows.Count - 1, 0) = ThatsNullNum(vntData.Rows(lRow).Item("Big"), 0)
							.Item(.Rows.Count - 1, 1) = ThatsNull(vntData.Rows(lRow).Item("Text1"))
						Next 
					End If
				End If
			End Using 
			
			If mlBigIndex > -1 Then
				' If no row matches, the loop ends with lFirstIndex = Rows.Count, which sends it
				' to the fallback below, the same as -1 does; e.g. three data rows give Rows.Count
				' 4, 4 > 3, so row 1 is selected.
				For lFirstIndex = .Rows.Fixed To .Rows.Count - 1
					If ThatsNullNum(.Item(lFirstIndex, 0), 0) = mlBigIndex Then
						.Row = lFirstIndex
						Exit For
					End If
				Next 
			Else
				lFirstIndex = .Rows.Count
			End If
			If lFirstIndex > .Rows.Count - 1 Then
				If .Rows.Count > .Rows.Fixed Then .Row = .Rows.Fixed
			End If
			
		End With
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Function GetMaxBigIndex(ByVal bCheckOnly As Boolean) As Integer
		
		On Error Resume Next
		
		Dim lNewBig As Integer
		Dim sSQL As String
		Dim vntData As System.Data.DataTable
		
		' The candidate is one past the highest header Big; the counter row is included in MAX, so
		' a table holding only that row yields 0.
		lNewBig = CInt(gclsDbExp.ExecuteScalarNum("SELECT MAX(Big) FROM MinPrice WHERE Mdl=0 AND Sml=0") + 1)
		
		sSQL = "SELECT * FROM MinPrice " & _
		       "WHERE Big=-1 AND Mdl=0 AND Sml=0"
		vntData = gclsDbExp.DataTable(sSQL)
		Using vntData
			If Not vntData Is Nothing Then
				If vntData.Rows.Count > 0 Then
					' Text1 of the counter row stores the last issued number as text, and the
					' larger of the two candidates wins.
					If lNewBig < ThatsNullNum(vntData.Rows(0).Item("Text1"), 0) + 1 Then
						lNewBig = CInt(ThatsNullNum(vntData.Rows(0).Item("Text1"), 0) + 1)
					End If
					If Not bCheckOnly Then
						gclsDbExp.Execute("UPDATE MinPrice SET Text1='" & lNewBig & "' WHERE Big=-1 AND Mdl=0 AND Sml=0")
					End If
				Else
					If Not bCheckOnly Then
						' Creates the counter row when it is absent, unless only checking.
						gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (-1,0,0,'" & lNewBig & "')")
					End If
				End If
			End If
		End Using 
		
		GetMaxBigIndex = lNewBig
		
		If Err.Number Then Err.Clear()
		
	End Function
	
	''' <summary>
	''' SortOrder becomes the grid row index, starting at 1 because row 0 is the fixed header; one
	''' UPDATE runs per data row.
	''' </summary>
	Private Sub SetSortOrder()
		
		Dim lRow As Integer
		
		With grid
			For lRow = .Rows.Fixed To .Rows.Count - 1
				gclsDbExp.Execute("UPDATE MinPrice SET SortOrder=" & CStr(lRow) & " WHERE Big=" & .Item(lRow, 0) & " AND Mdl=0 AND Sml=0")
			Next 
		End With
		
	End Sub
End Class

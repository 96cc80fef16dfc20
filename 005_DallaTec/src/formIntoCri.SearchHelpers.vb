' Runs a modal search dialog: ShowCriDetail stores the code and unit, shows the form, and returns
' msCriDetail once the form closes. The helpers keep each search combo's list of recent entries,
' record a search string in the _Public history table by shifting row IDs, build a WHERE clause
' from the two search boxes, and reject input that is empty or contains quote, comma or
' parenthesis characters. Cancel clears msCriDetail before closing, so the caller then gets an
' empty string. SetCombo, WriteFindHistory, GetSqlFindNameStand and CheckInputError all run under
' On Error Resume Next and clear any error before returning, so a failing step is skipped
' silently.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class formIntoCri
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' ShowDialog blocks until the form closes, so msCriDetail is read only after the dialog's
	''' handlers have had their chance to set it.
	''' </summary>
	Public Function ShowCriDetail(ByVal sCode As String, ByVal sUnit As String) As String
		msCode = sCode
		msUnit = sUnit
		Me.ShowDialog()
		ShowCriDetail = msCriDetail
	End Function
	
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents picCriSplit As System.Windows.Forms.PictureBox
	Private WithEvents gridCriGroup1 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriGroup2 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriList As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriGroup0 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriGroup3 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents fra0 As System.Windows.Forms.Panel
	Private WithEvents tabPage0 As System.Windows.Forms.TabPage
	Private WithEvents optMade4 As System.Windows.Forms.RadioButton
	Private WithEvents optMade3 As System.Windows.Forms.RadioButton
	Private WithEvents optMade2 As System.Windows.Forms.RadioButton
	Private WithEvents optMade1 As System.Windows.Forms.RadioButton
	Private WithEvents optMade0 As System.Windows.Forms.RadioButton
	Private WithEvents fraMade As System.Windows.Forms.GroupBox
	Private WithEvents gridMade As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents fra1 As System.Windows.Forms.Panel
	Private WithEvents tabPage1 As System.Windows.Forms.TabPage
	Private WithEvents cboCase As System.Windows.Forms.ComboBox
	Private WithEvents cboFind1 As System.Windows.Forms.ComboBox
	Private WithEvents cmdFind1 As System.Windows.Forms.Button
	Private WithEvents cboFind0 As System.Windows.Forms.ComboBox
	Private WithEvents cmdFind0 As System.Windows.Forms.Button
	Private WithEvents gridFind As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents lblHelp As System.Windows.Forms.Label
	Private WithEvents fra2 As System.Windows.Forms.Panel
	Private WithEvents tabPage2 As System.Windows.Forms.TabPage
	Private WithEvents tabPage As System.Windows.Forms.TabControl
	Private WithEvents lblKenCode As System.Windows.Forms.Label
	
	Private Sub SetCombo(ByVal Index As Integer)
		'------------------------------------------------------------------
		' 機能  : コンボボックスに「検索値」を設定する
		' 引数  : Index - (In)コンボのインデックス
		' 機能説明  :
		' 備考  :
		' 履歴  : 1999/04/09
		'------------------------------------------------------------------
		Dim nCboIndex As Integer
		Dim cboTemp As System.Windows.Forms.ComboBox
		
		On Error Resume Next
		
		If Index = 0 Then
			cboTemp = cboFind0
		Else
			cboTemp = cboFind1
		End If
		
		With cboTemp
			' If the text is found, Exit For leaves nCboIndex below Items.Count; if not, the loop
			' ends with nCboIndex equal to Items.Count, which is what the test below relies on.
			For nCboIndex = 0 To .Items.Count - 1
				If VB6.GetItemString(cboTemp, nCboIndex) = cboTemp.Text Then Exit For
			Next 
			
			' Only new text is added, at the top; text already in the list keeps its place. The
			' list is capped at 20: with 20 items, the insert makes 21 and the last one is
			' removed.
			If nCboIndex >= .Items.Count Then
				.Items.Insert(0, cboTemp.Text)
				If .Items.Count > 20 Then
					.Items.RemoveAt(.Items.Count - 1)
				End If
			End If
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		'------------------------------------------------------------------
		' 機能  : キャンセルボタンクリック時の処理
		' 引数  :
		' 機能説明  :
		' 備考  :
		' 履歴  : 1999/04/09
		'------------------------------------------------------------------
		
		msCriDetail = ""
		mnFindStop = 2
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub
	
	
	''' <summary>
	''' History rows occupy IDs nStart to nEnd, with the newest at nStart. nEnd is ByRef, so the
	''' caller sees the value changed below.
	''' </summary>
	Private Sub WriteFindHistory(ByRef sFind As String, ByRef nStart As Integer, ByRef nEnd As Integer)
		'------------------------------------------------------------------
		' 機能  : 検索履歴を保存
		' 引数  :
		' 機能説明  :
		' 備考  :
		' 履歴  : 1999/04/09
		'------------------------------------------------------------------
		Dim sSql As String
		Dim rs, rs2 As DataTable
		Dim n, i As Integer
		
		On Error Resume Next
		
		'検索開始座標にあった文字列が同じならば追い出し
		sSql = "SELECT ID FROM _Public WHERE (" & "[ID] BETWEEN " & nStart & " AND " & nEnd & ") AND " & "      [LclStr1] = '" & VB.Replace(sFind, "'", "''") & "';"
		
		rs = gclsDbWork.DataTable(sSql)
			
			If Not rs Is Nothing Then
				If rs.Rows.Count > 0 Then
					If Not IsDBNull(rs.Rows(0).Item("Id")) Then
						' Example: with nStart 1, nEnd 20 and the string at ID 5, row 5 is
						' deleted, rows 1 to 4 become 2 to 5, and the string is inserted at ID 1.
						' With no match, row 20 is deleted and rows 1 to 19 shift up.
						nEnd = ThatsNullInt(rs.Rows(0).Item("Id"), 0)
					End If
				End If
			End If
			
			If Not rs Is Nothing Then rs.Dispose()
		sSql = "DELETE * FROM _Public WHERE [ID] = " & nEnd & ";"
		gclsDbWork.Execute(sSql)
		'レコード繰り下げ
		sSql = "SELECT * FROM _Public WHERE [ID] >= " & nStart & " AND [ID] < " & nEnd & " ORDER BY [ID] DESC;"
		rs2 = gclsDbWork.DataTable(sSql)
			If Not rs2 Is Nothing Then
				If rs2.Rows.Count > 0 Then
					i = 0
					For n = 0 To rs2.Rows.Count - 1
						' No more than 1000 rows are shifted in one call.
						If i >= 1000 Then Exit For 'メモリあふれ防止のため
						gclsDbWork.Execute("UPDATE _Public SET [ID]=[ID]+1 WHERE " & " [ID] = " & ThatsNull(rs2.Rows(n).Item("ID")) & ";")
						i = i + 1
					Next 
				End If
			End If
			
			If Not rs2 Is Nothing Then rs2.Dispose()
		sSql = "INSERT INTO _Public(ID, Result, LclStr1) VALUES (" & nStart & " , 0, '" & VB.Replace(sFind, "'", "''") & "');"
		gclsDbWork.Execute(sSql)
		
		If Err.Number Then Err.Clear()
	End Sub
	
	
	Private Function GetSqlFindNameStand(ByVal Index As Integer) As String
		'------------------------------------------------------------------
		' 機能  : WHERE文を作る - 「名称・規格」用
		' 引数  : Index - (In)分類のインデックス
		'       :
		' 機能説明  :
		' 備考  :
		' 履歴  : 1999/04/09
		'------------------------------------------------------------------
		Dim sSql As String
		sSql = ""
		
		On Error Resume Next
		
		' Index 1 matches on cName and cStand; index 2 also matches on Cri_Base.県Code. Any other
		' index returns an empty string.
		Select Case Index
			Case 1
				' Each box adds a parenthesised OR of INSTR tests, and single quotes are doubled.
				' When both boxes are filled, the text of cboCase is placed between them as the
				' operator.
				If VB.Len(cboFind0.Text) Then sSql = sSql & "(INSTR(Cri.cName,'" & VB.Replace(cboFind0.Text, "'", "''") & "') OR INSTR(Cri.cStand,'" & VB.Replace(cboFind0.Text, "'", "''") & "'))"
				If VB.Len(cboFind1.Text) Then
					If VB.Len(sSql) Then sSql = sSql & " " & cboCase.Text & " "
					sSql = sSql & "(INSTR(Cri.cName,'" & VB.Replace(cboFind1.Text, "'", "''") & "') OR INSTR(Cri.cStand,'" & VB.Replace(cboFind1.Text, "'", "''") & "'))"
				End If
				' When both boxes are empty the clause is "1", so the condition matches every row.
				If VB.Len(sSql) = 0 Then sSql = "1"
				
			Case 2
				sSql = ""
				If VB.Len(cboFind0.Text) Then sSql = sSql & "(INSTR(Cri_Base.県Code,'" & VB.Replace(cboFind0.Text, "'", "''") & "') OR INSTR(Cri.cName,'" & VB.Replace(cboFind0.Text, "'", "''") & "') OR INSTR(Cri.cStand,'" & VB.Replace(cboFind0.Text, "'", "''") & "'))"
				If VB.Len(cboFind1.Text) Then
					If VB.Len(sSql) Then sSql = sSql & " " & cboCase.Text & " "
					sSql = sSql & "(INSTR(Cri_Base.県Code,'" & VB.Replace(cboFind1.Text, "'", "''") & "') OR INSTR(Cri.cName,'" & VB.Replace(cboFind1.Text, "'", "''") & "') OR INSTR(Cri.cStand,'" & VB.Replace(cboFind1.Text, "'", "''") & "'))"
				End If
				If VB.Len(sSql) = 0 Then sSql = "1"
		End Select
		GetSqlFindNameStand = sSql
		
		If Err.Number Then Err.Clear()
	End Function
	
	''' <summary>
	''' Returns True when the input must be rejected. Either both boxes are empty, or either box
	''' contains a single quote, comma or parenthesis.
	''' </summary>
	Private Function CheckInputError() As Boolean
		'----------------------------------------------------------------------
		' 機能  : 入力されたデータをチェック
		' 戻値  : True または False
		' 履歴  : 1999/04/09
		'----------------------------------------------------------------------
		Dim bRet As Boolean
		
		On Error Resume Next
		
		With Me
			' Assigning 0 sets bRet to False, and each failing test ORs True into it. Once one
			' check fails, the result stays True.
			bRet = 0
			If VB.Len(cboFind0.Text) = 0 And VB.Len(cboFind1.Text) = 0 Then bRet = bRet Or True
			If InStr(cboFind0.Text, "'") Then bRet = bRet Or True
			If InStr(cboFind0.Text, ",") Then bRet = bRet Or True
			If InStr(cboFind0.Text, "(") Then bRet = bRet Or True
			If InStr(cboFind0.Text, ")") Then bRet = bRet Or True
			If InStr(cboFind1.Text, "'") Then bRet = bRet Or True
			If InStr(cboFind1.Text, ",") Then bRet = bRet Or True
			If InStr(cboFind1.Text, "(") Then bRet = bRet Or True
			If InStr(cboFind1.Text, ")") Then bRet = bRet Or True
			
			CheckInputError = bRet
		End With
		
		If Err.Number Then Err.Clear()
	End Function
End Class

' Writes the expense conditions chosen on this form back into gclsDataExp when OK is pressed, then
' rebuilds the LpExp_Book work table with the display names of the chosen options. cmdOK_Click
' first removes the stored records for the current kind (meExpTemp). Save_Data then calls one
' per-kind routine, and each of those runs a fixed sequence of Save_ helpers that add records
' keyed by kind, Mdl, Sml and Kind. Nearly every routine runs under On Error Resume Next and
' clears the error at its end, so a failing step is skipped without notice. The ReadData_ helpers
' work the other way and put stored values into the rate grids.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class formExpCalc
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Writes Value into the Per column of the gridRitu1 row whose Mdl cell exactly matches the
	''' target Mdl as text. For eDenki, Mdl 54, 51 and 53 are rotated first, so a Mdl 51 value lands
	''' in the row labelled 53. If no row matches, nothing is written.
	''' </summary>
	Private Sub ReadData_GridRitu1(ByRef Mdl As Integer, ByRef Value As Decimal)
		On Error Resume Next
		
		With gridRitu1
			Dim Row As Integer
			Dim toMdl As Integer
			
			Select Case meExpTemp
				Case genumExpDisp.eDenki
					Select Case Mdl
						Case Is = 54
							toMdl = 51
						Case Is = 51
							toMdl = 53
						Case Is = 53
							toMdl = 54
						Case Else
							toMdl = Mdl
					End Select
				Case Else
					toMdl = Mdl
			End Select
			
			Row = .FindRow(CStr(toMdl), 0, .Cols("Mdl").Index, True, True, False)
			If Row > -1 Then
				.Item(Row, .Cols("Per").Index) = Value
			End If
			
		End With
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Reverses Save_直接工事費の割合. In rows whose Kind matches, a Mdl of 150-152 fills Total1 where Mdl1
	''' equals it, and a Mdl of 160-162 fills Total2 where Mdl2 equals it. Any other Mdl changes
	''' nothing.
	''' </summary>
	Private Sub ReadData_GridRitu_公共建築(ByRef Total As Decimal, ByRef Mdl As Integer, ByRef Kind As Integer)
		On Error Resume Next
		
		With gridRitu0
			Dim Row As Integer
			
			For Row = .Rows.Fixed To .Rows.Count - 1
				Select Case .Item(Row, "Kind")
					Case Kind
						Select Case Mdl
							Case 150 To 152
								Select Case .Item(Row, "Mdl1")
									Case Mdl
										.Item(Row, "Total1") = Total
								End Select
							Case 160 To 162
								Select Case .Item(Row, "Mdl2")
									Case Mdl
										.Item(Row, "Total2") = Total
								End Select
						End Select
				End Select
			Next 
		End With
		If Err.Number Then Err.Clear()
	End Sub
	
	'経費タブのOK
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		
		' Old records for this kind are removed before Save_Data adds new ones. For eDenki, only
		' records with Mdl 150-159 are deleted and the rest are passed over with FindNext. After a
		' Delete, the loop tests NoMatch again without calling FindNext.
		Select Case meExpTemp
			Case genumExpDisp.eDenki
				gclsDataExp.FindFirst(meExpTemp, -999999, -999999, -999999, 0)
				Do Until gclsDataExp.NoMatch
					If (gclsDataExp.Mdl >= 150 And gclsDataExp.Mdl <= 159) Then
						gclsDataExp.Delete(-1)
					Else
						gclsDataExp.FindNext(meExpTemp, -999999, -999999, -999999)
					End If
				Loop 
			Case Else
				gclsDataExp.DeleteRange(meExpTemp, -999999, -999999, -999999)
		End Select
		
		' Saving comes before DialogResult is set, because setting DialogResult on a modal form
		' closes it.
		Save_Data()
		DialogResult = System.Windows.Forms.DialogResult.OK
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Save_Data()
		On Error Resume Next
		' eKokudoUnit, eUserUnit and every kind not listed share the general Saveその他 sequence.
		Select Case meExpTemp
			Case genumExpDisp.eKoukyo
				Save公共建築()
			Case genumExpDisp.eDenki
				Save電力()
			Case genumExpDisp.eMinkan
				Save民間()
			Case genumExpDisp.eUser1, genumExpDisp.eUser2, genumExpDisp.eUser3, genumExpDisp.eUser4, genumExpDisp.eUser5
				Saveユーザ()
			Case genumExpDisp.eSuidouSai
				Save水道災害()
			Case genumExpDisp.eOkugai '屋外整備
				Save屋外整備()
			Case genumExpDisp.eKokudoUnit
				Saveその他()
			Case genumExpDisp.eUserUnit
				Saveその他()
			Case Else
				Saveその他()
		End Select

		'2004/03/09(金) 経費画面選択名称保存処理
		Make_LpExp_Book(meExpTemp)

		' Only errors left set in Save_Data itself reach this point, because each called routine
		' clears its own errors.
		If Err.Number Then
			MsgBox("経費条件の保存中にエラーが発生しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
			Err.Clear()
		End If

	End Sub

	'2004/03/09(金) 経費画面選択名称保存処理
	Public Sub Make_LpExp_Book(ByRef ieOpt As genumExpDisp)
		' Any error jumps to L0, so the remaining inserts are skipped and LpExp_Book keeps only
		' the rows written so far.
		On Error GoTo L0

		' Empties the whole work table, because it only ever holds the names for one kind.
		gclsDbWork.Execute("DELETE FROM LpExp_Book WHERE 1 ;")

		Using structs = gclsDbExp.DataTable("SELECT * FROM Exp_Ind WHERE [Big] = " & ieOpt & ";")
			If structs IsNot Nothing Then
				If 0 < structs.Rows.Count Then
					' The first Exp_Ind name for the kind is stored as a heading row with ID -1.
					' Single quotes are doubled so the name stays a valid SQL literal.
					gclsDbWork.Execute("INSERT INTO LpExp_Book([ID], LclStr1, LclStr2) VALUES (-1, '" & Replace(ThatsNull(structs.Rows(0).Item("Name")), "'", "''") & "', '') ;")
				End If
			End If
		End Using

		Dim structName As String = "SELECT * FROM Expenses WHERE [Big] = " & ieOpt & " ORDER BY [ID] ;"

		Dim iMdl As Integer, iSml As Integer
		Dim iMax As Integer = 0
		Dim dblBuf(1) As String
		Dim i As Integer
		
		Using structs = gclsDbExp.DataTable(structName)
			If structs IsNot Nothing Then
				If 0 < structs.Rows.Count Then
					' Maps each index i to an expense Mdl. The result is written to LpExp_Book as
					' ID i. i = 12 has no case, so its iMdl stays -1 and it is skipped.
					For i = 0 To 12
						iMdl = -1
						Select Case i
							Case 0 '海上輸送
								iMdl = 2
							Case 1 '維持補正
								iMdl = 5
							Case 2 '工種区分平均
								iMdl = 7
							Case 3 '施工時期平均
								iMdl = 10
							Case 4 '工事場所区分（施工場所補正）
								iMdl = 13
							Case 5 'ImageUP
								iMdl = 27
							Case 6 '機械経費の積上補正
								iMdl = 33
							Case 7 '工期の休日補正
								iMdl = 21
							Case 8 '砂防工事
								iMdl = 11
							Case 9 '道路絞込み
								' iMax is only set at i = 0, from the stored Result for Mdl 2. For
								' example, eDouro with that Result equal to 7 makes i = 9 look up
								' Mdl 14. If the Mdl 2 record is missing, iMax stays 0 and i = 9
								' is skipped.
								If ieOpt = genumExpDisp.eDouro And iMax = 7 Then    '道路で「かかり増し」選択時にHITさせる
									iMdl = 14
								End If
							Case 10 '被災地労働
								iMdl = 17
							Case 11 '市街地特別労働
								iMdl = 18
						End Select

						If iMdl <> -1 Then
							' 施工時期補正 (Mdl 21) keeps its rate per Kind 0-3; the method chosen is saved under Mdl 22.
							If gclsDataExp.FindFirst(ieOpt, IIf(iMdl = 21, 22, iMdl), -999999, -1, 0) Then
								' The stored Result, converted to Integer, is used as the Sml of
								' the chosen option.
								iSml = CInt(gclsDataExp.Result)
								If i = 0 And ieOpt = genumExpDisp.eDouro Then iMax = iSml   '道路の場合「Max」を保持「維持補正」「かかり増し」両方HITさせるため。

								'配列クリア
								Array.Clear(dblBuf, 0, dblBuf.Length)
								' The Sml = -1 row supplies the item's heading name, and the Sml =
								' iSml row supplies the chosen option's name. A row is inserted
								' only if at least one of the two names is non-empty.
								Dim rows = structs.Select("[Mdl] = " & iMdl & " And [Sml] = -1 ")
								If rows IsNot Nothing AndAlso 0 < rows.Length Then
									dblBuf(0) = ThatsNull(rows(0).Item("経費Name"))
								End If
								rows = structs.Select("[Mdl] = " & iMdl & " And [Sml] = " & iSml & " ")
								If rows IsNot Nothing AndAlso 0 < rows.Length Then
									dblBuf(1) = ThatsNull(rows(0).Item("経費Name"))
								End If

								If Len(dblBuf(0)) + Len(dblBuf(1)) > 0 Then
									gclsDbWork.Execute("INSERT INTO LpExp_Book([ID], LclStr1, LclStr2) VALUES (" & i & ", '" & Replace(dblBuf(0), "'", "''") & "', '" & Replace(dblBuf(1), "'", "''") & "') ;")
								End If
							End If
						End If

					Next i
				End If
			End If
		End Using

L0:
		If Err.Number Then
			MsgBox("経費条件の保存中にエラーが発生しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
			Err.Clear()
		End If

	End Sub

	
	''' <summary>
	''' Adjusts the grid selections before the values are read, so it runs first in the routines
	''' that call it. Calling grid工事場所区分_Click directly runs the same updates a user click would.
	''' </summary>
	Private Sub Save_ChkBefore()
		On Error Resume Next
		
		Dim i As Integer
		
		Select Case meExpTemp
			Case genumExpDisp.eKokudo
				With grid工種区分
					' For options 19 and 20, the first location row with Sml 4 is selected. For
					' option 10, a selection on row 1 or 2 is moved to row 3.
					Select Case GetGridOptIndex(grid工種区分)
						Case Is = 19, 20 '共通, 比較
							With grid工事場所区分
								For i = .Rows.Fixed To .Rows.Count - 1
									If .Item(i, .Cols("Sml").Index) = 4 Then
										SetGridForeColor(grid工事場所区分, i, 0, i, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
										.Row = i
										SetGridForeColor(grid工事場所区分, i, 0, i, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
										grid工事場所区分_Click(grid工事場所区分, New System.EventArgs())
										Exit For
									End If
								Next i
							End With
						Case Is = 10 '定型
							With grid工事場所区分
								If .Row = 1 Then
									.Row = 3
									grid工事場所区分_Click(grid工事場所区分, New System.EventArgs())
								ElseIf .Row = 2 Then 
									.Row = 3
									grid工事場所区分_Click(grid工事場所区分, New System.EventArgs())
								End If
							End With
					End Select
					' chkSabou is left as it is only for option 8. Every other option clears it.
					Select Case GetGridOptIndex(grid工種区分)
						Case 8 'コンクリート雑工事
						Case Else
							chkSabou.CheckState = System.Windows.Forms.CheckState.Unchecked
					End Select
					' cboDaitoshi keeps its choice only for options 5, 7, 10 or 11 when the
					' selected location row has Sml 1. Every other case resets it to index 0.
					Select Case GetGridOptIndex(grid工種区分)
						Case 5, 7, 10, 11 '公本、公改、w公改、水災、災復
							If ThatsNullInt(grid工事場所区分.Item(grid工事場所区分.Row, "Sml")) <> 1 Then
								SelectComboIndex(cboDaitoshi, 0)
							End If
						Case Else
							SelectComboIndex(cboDaitoshi, 0)
					End Select
				End With
			' For options 11 and 12, the first location row with Sml 4 is forced.
			Case genumExpDisp.eTotikairyo
				With grid工種区分
					Select Case GetGridOptIndex(grid工種区分)
						Case 11, 12 '海空、廃対策
							With grid工事場所区分
								For i = .Rows.Fixed To .Rows.Count - 1
									Select Case ThatsNullNum(.Item(i, .Cols("Sml").Index), 0)
										Case 4
											.Row = i
											grid工事場所区分_Click(grid工事場所区分, New System.EventArgs())
											Exit For
									End Select
								Next i
							End With
					End Select
				End With
			' For option 7, the first location row with Sml 3 is forced.
			Case genumExpDisp.eTosi
				With grid工種区分
					Select Case GetGridOptIndex(grid工種区分)
						Case 7 '通信
							With grid工事場所区分
								For i = .Rows.Fixed To .Rows.Count - 1
									Select Case ThatsNullNum(.Item(i, .Cols("Sml").Index), 0)
										Case 3
											.Row = i
											grid工事場所区分_Click(grid工事場所区分, New System.EventArgs())
											Exit For
									End Select
								Next i
							End With
					End Select
				End With
			' chkSabou stays checked only for option 3.
			Case genumExpDisp.eRindou
				Select Case GetGridOptIndex(grid工種区分)
					Case 3 '普土
					Case Else
						chkSabou.Checked = False
				End Select
		End Select
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Saveユーザ()
		On Error Resume Next
		Save_ImageUP()
		Save_丸め()
		Save_消費税()
		Save_経費内訳記載()
		Save_実行(1)
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Save公共建築()
		On Error Resume Next
		Save_直接工事費の割合()

		Save_工種区分(2)
		Save_工種区分(1)
		
		Save_一般管理費()
		Save_前払金()
		Save_契約保障()
		Save_消費税()
		Save_経費内訳記載()
		Save_丸め()
		Save_実行(1)
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Save電力()
		On Error Resume Next
		Save_工種区分(2)
		Save_消費税()
		Save_経費内訳記載()
		Save_実行(1)
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' This kind saves Save_実行 for arguments 0 to 3, while every other kind saves only argument 1.
	''' </summary>
	Private Sub Save民間()
		On Error Resume Next
		
		Save_消費税()
		Save_経費内訳記載()
		Save_丸め()
		Save_実行(0)
		Save_実行(1)
		Save_実行(2)
		Save_実行(3)
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Save水道災害()
		On Error Resume Next
		
		Save_ChkBefore()
		Save_工種区分(2)
		Save_工事場所(5) 'バス便
		Save_ImageUP()
		Save_消費税()
		Save_経費内訳記載()
		Save_丸め()
		Save_実行(1)
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Save屋外整備()
		On Error Resume Next
		
		Save_ChkBefore()
		Save_工種区分(2)
		Save_工種区分(1)
		Save_一般管理費()
		Save_消費税()
		Save_経費内訳記載()
		Save_丸め()
		Save_実行(1)
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Shared sequence for most kinds. Save_維持補正 is added only for eDouro.
	''' </summary>
	Private Sub Saveその他()
		On Error Resume Next
		
		Save_ChkBefore()
		Save_工種区分(2)
		Save_工事場所(5) 'バス便
		Save_海上輸送()
		If meExpTemp = genumExpDisp.eDouro Then
			Save_維持補正()
		End If
		
		Save_ImageUP()
		Save_工事場所(6) '補正なし....ImageUp,施工場所,海上
		Save_工種区分(1)
		Save_工事場所(4) '施工場所
		Save_砂防工事()
		Save_大都市補正()
		Save_被災地労働()
		Save_市街地特別()
		Save_一般管理費()
		Save_前払金()
		Save_契約保障()
		Save_消費税()
		Save_経費内訳記載()
		Save_施工時期補正() '国土交通省
		Save_機器間接費()
		Save_丸め()
		Save_実行(1)
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Save_国土交通省ユニットプライス()
		On Error Resume Next
		
		Save_工種区分(2)
		Save_工事場所(5) 'バス便
		Save_海上輸送()
		Save_ImageUP()
		Save_工事場所(6) '補正なし....ImageUp,施工場所,海上
		Save_工種区分(1)
		Save_工事場所(4) '施工場所
		Save_一般管理費()
		Save_前払金()
		Save_契約保障()
		Save_消費税()
		Save_経費内訳記載()
		Save_施工時期補正() '国土交通省
		Save_丸め()
		Save_実行(1)
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' For each gridRitu0 row, Mdl1 values 150-152 are saved with Total1, and Mdl2 values 160-162
	''' with Total2. The Sml is 0 and the Kind is taken from the row. Each Add is followed by the
	''' field assignment for that record.
	''' </summary>
	Private Sub Save_直接工事費の割合()
		On Error Resume Next
		Dim Total(1) As Decimal
		Dim Row As Integer
		
		With gridRitu0
			For Row = .Rows.Fixed To .Rows.Count - 1
				'工種別内訳
				Select Case .Item(Row, "Mdl1")
					Case 150 To 152
						Total(0) = Total(0) + .Item(Row, "Total1")
				End Select
				'構造別内訳
				Select Case .Item(Row, "Mdl2")
					Case 160 To 162
						Total(1) = Total(1) + .Item(Row, "Total2")
				End Select
			Next
			For Row = .Rows.Fixed To .Rows.Count - 1
				'工種別内訳
				Select Case .Item(Row, "Mdl1")
					Case 150 To 152
						gclsDataExp.Add(meExpTemp, CInt(.Item(Row, "Mdl1")), 0, CInt(.Item(Row, "Kind")))
						gclsDataExp.Total = .Item(Row, "Total1")
				End Select
				'構造別内訳
				Select Case .Item(Row, "Mdl2")
					Case 160 To 162
						gclsDataExp.Add(meExpTemp, CInt(.Item(Row, "Mdl2")), 0, CInt(.Item(Row, "Kind")))
						gclsDataExp.Total = .Item(Row, "Total2")
				End Select
			Next
		End With
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub Save_維持補正()
		On Error Resume Next

		' Saved as Mdl 14 with Sml and Kind -1, whatever value is read. Make_LpExp_Book reads this
		' Mdl at i = 9.
		mValue.維持補正.Value = GetExpDetailValue(14)
		gclsDataExp.Add(meExpTemp, 14, -1, -1)
		gclsDataExp.Result = mValue.維持補正.Value
		gclsDataExp.LclStr1 = mValue.維持補正.Name1
		gclsDataExp.LclStr2 = mValue.維持補正.Name2
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub Save_海上輸送()
		On Error Resume Next

		mValue.海上輸送.Value = GetExpDetailValue(11)
		' A value of -1 or below is not saved. The mValue field is still updated.
		If mValue.海上輸送.Value > -1 Then
			gclsDataExp.Add(meExpTemp, 11, -1, -1)
			gclsDataExp.Result = mValue.海上輸送.Value
			gclsDataExp.LclStr1 = mValue.海上輸送.Name1
			gclsDataExp.LclStr2 = mValue.海上輸送.Name2
		End If
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub Save_ImageUP()
		On Error Resume Next

		' mValue is updated first, but a record is written only when chkImageUp.Tag is "1".
		mValue.ImageUp.Value = GetExpDetailValue(17)
		If chkImageUp.Tag = "1" Then
			gclsDataExp.Add(meExpTemp, 17, -1, -1)
			gclsDataExp.Result = mValue.ImageUp.Value
			gclsDataExp.LclStr1 = mValue.ImageUp.Name1
			gclsDataExp.LclStr2 = mValue.ImageUp.Name2
			' A value of 1 also adds a Mdl 8 record. For eKouwan its Result is the 工種区分 value. For
			' every other kind it is 1.
			If mValue.ImageUp.Value = 1 Then
				gclsDataExp.Add(meExpTemp, 8, -1, -1)
				Select Case meExpTemp
					Case genumExpDisp.eKouwan : gclsDataExp.Result = mValue.工種区分.Value
					Case Else : gclsDataExp.Result = CDec(1)
				End Select
			End If
		End If
		If Err.Number Then Err.Clear()
	End Sub

End Class

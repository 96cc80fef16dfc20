' Copies the header item rows of this instance's dtHead table into another classDataHead, field by
' field, so that the target ends up holding only those rows. The target is cleared first. The loop
' then keeps only rows whose HeadNo is positive and whose ID is zero. For each kept row it calls
' Add on the target and then assigns every column through the target's properties. Most values
' pass through ThatsNull, but HeadNo, ID, ChangeFlg and 表示 are assigned as read. The late-bound
' Object comparisons and implicit conversions from DataRow items depend on Option Strict Off.
Option Strict Off
Option Explicit On

Partial Public Class classDataHead

	'------------------------------------------------------------------------------------
	'    Name        :ReplicaMeisaiHeader
	'    Contents    :明細ヘッダークラスのコピー
	'    Argument    :clsReplicaHead    値のコピー先
	'    ReturnValues:
	'    Description :
	'------------------------------------------------------------------------------------
    Public Sub ReplicaMeisaiHeader(ByVal clsReplicaHead As classDataHead)
		
		' Loop index over dtHead rows; as a Long it is narrowed implicitly when used as the Rows
		' indexer, which Option Strict Off permits.
		Dim lngCnt As Long
		
		' Clearing before copying makes this a replacement, not an append: whatever the target
		' held is discarded, and if no row qualifies the target is left empty.
		Call clsReplicaHead.Clear()
		
		'データコピー
		With dtHead
			
			' Only this instance's dtHead is read, so the source is left unchanged; with zero rows
			' the body never runs and only Clear and MoveFirst take effect.
			For lngCnt = 0 To .Rows.Count - 1 Step 1
				
				' Example: a row with HeadNo 3 and ID 0 is copied, HeadNo 3 with ID 5 is skipped,
				' and HeadNo 0 with ID 0 is skipped. And does not short-circuit, so both columns
				' are read for every row.
				If .Rows(lngCnt).Item("HeadNo") > 0 And .Rows(lngCnt).Item("ID") = 0 Then    '項目行のみをコピー
					
					' Add must come before the property assignments below, since the assignments
					' that follow are what fill in the values of the row being added.
					Call clsReplicaHead.Add()      'Dataテーブルに行追加
					
					' HeadNo and ID skip ThatsNull because the filter above has already compared
					' them as numbers; ID is therefore always 0 in the copy.
					clsReplicaHead.HeadNo = .Rows(lngCnt).Item("HeadNo")
					
					clsReplicaHead.ID = .Rows(lngCnt).Item("ID")
					
					clsReplicaHead.Code = ThatsNull(.Rows(lngCnt).Item("Code"))
					
					clsReplicaHead.ReCode = ThatsNull(.Rows(lngCnt).Item("ReCode"))
					
					clsReplicaHead.NowCode = ThatsNull(.Rows(lngCnt).Item("NowCode"))
					
					clsReplicaHead.Level0 = ThatsNull(.Rows(lngCnt).Item("Level0"))
					
					clsReplicaHead.Level1 = ThatsNull(.Rows(lngCnt).Item("Level1"))
					
					clsReplicaHead.Level2 = ThatsNull(.Rows(lngCnt).Item("Level2"))
					
					clsReplicaHead.Level3 = ThatsNull(.Rows(lngCnt).Item("Level3"))
					
					' hName and hStand pass through ThatsNull twice, the inner result being fed
					' back into it; the other text fields get a single call.
					clsReplicaHead.hName = ThatsNull(ThatsNull(.Rows(lngCnt).Item("hName")))
					
					clsReplicaHead.hStand = ThatsNull(ThatsNull(.Rows(lngCnt).Item("hStand")))
					
					clsReplicaHead.hUnit = ThatsNull(.Rows(lngCnt).Item("hUnit"))
					
					' Quantity, Price and Total are copied as four numbered sets (1 to 4); the F,
					' S, Z, UK/UG and K price groups below follow the same numbering.
					clsReplicaHead.Quantity1 = ThatsNull(.Rows(lngCnt).Item("Quantity1"))
					
					clsReplicaHead.Price1 = ThatsNull(.Rows(lngCnt).Item("Price1"))
					
					clsReplicaHead.Total1 = ThatsNull(.Rows(lngCnt).Item("Total1"))
					
					clsReplicaHead.Quantity2 = ThatsNull(.Rows(lngCnt).Item("Quantity2"))
					
					clsReplicaHead.Price2 = ThatsNull(.Rows(lngCnt).Item("Price2"))
					
					clsReplicaHead.Total2 = ThatsNull(.Rows(lngCnt).Item("Total2"))
					
					clsReplicaHead.Quantity3 = ThatsNull(.Rows(lngCnt).Item("Quantity3"))
					
					clsReplicaHead.Price3 = ThatsNull(.Rows(lngCnt).Item("Price3"))
					
					clsReplicaHead.Total3 = ThatsNull(.Rows(lngCnt).Item("Total3"))
					
					clsReplicaHead.Quantity4 = ThatsNull(.Rows(lngCnt).Item("Quantity4"))
					
					clsReplicaHead.Price4 = ThatsNull(.Rows(lngCnt).Item("Price4"))
					
					clsReplicaHead.Total4 = ThatsNull(.Rows(lngCnt).Item("Total4"))
					
					clsReplicaHead.FPrice1 = ThatsNull(.Rows(lngCnt).Item("FPrice1"))
					
					clsReplicaHead.FTotal1 = ThatsNull(.Rows(lngCnt).Item("FTotal1"))
					
					clsReplicaHead.FPrice2 = ThatsNull(.Rows(lngCnt).Item("FPrice2"))
					
					clsReplicaHead.FTotal2 = ThatsNull(.Rows(lngCnt).Item("FTotal2"))
					
					clsReplicaHead.FPrice3 = ThatsNull(.Rows(lngCnt).Item("FPrice3"))
					
					clsReplicaHead.FTotal3 = ThatsNull(.Rows(lngCnt).Item("FTotal3"))
					
					clsReplicaHead.FPrice4 = ThatsNull(.Rows(lngCnt).Item("FPrice4"))
					
					clsReplicaHead.FTotal4 = ThatsNull(.Rows(lngCnt).Item("FTotal4"))
					
					clsReplicaHead.SPrice1 = ThatsNull(.Rows(lngCnt).Item("SPrice1"))
					
					clsReplicaHead.STotal1 = ThatsNull(.Rows(lngCnt).Item("STotal1"))
					
					clsReplicaHead.SPrice2 = ThatsNull(.Rows(lngCnt).Item("SPrice2"))
					
					clsReplicaHead.STotal2 = ThatsNull(.Rows(lngCnt).Item("STotal2"))
					
					clsReplicaHead.SPrice3 = ThatsNull(.Rows(lngCnt).Item("SPrice3"))
					
					clsReplicaHead.STotal3 = ThatsNull(.Rows(lngCnt).Item("STotal3"))
					
					clsReplicaHead.SPrice4 = ThatsNull(.Rows(lngCnt).Item("SPrice4"))
					
					clsReplicaHead.STotal4 = ThatsNull(.Rows(lngCnt).Item("STotal4"))
					
					clsReplicaHead.ZPrice1 = ThatsNull(.Rows(lngCnt).Item("ZPrice1"))
					
					clsReplicaHead.ZTotal1 = ThatsNull(.Rows(lngCnt).Item("ZTotal1"))
					
					clsReplicaHead.ZPrice2 = ThatsNull(.Rows(lngCnt).Item("ZPrice2"))
					
					clsReplicaHead.ZTotal2 = ThatsNull(.Rows(lngCnt).Item("ZTotal2"))
					
					clsReplicaHead.ZPrice3 = ThatsNull(.Rows(lngCnt).Item("ZPrice3"))
					
					clsReplicaHead.ZTotal3 = ThatsNull(.Rows(lngCnt).Item("ZTotal3"))
					
					clsReplicaHead.ZPrice4 = ThatsNull(.Rows(lngCnt).Item("ZPrice4"))
					
					clsReplicaHead.ZTotal4 = ThatsNull(.Rows(lngCnt).Item("ZTotal4"))
					
					' Outline1 to Outline8 and the other descriptive fields go through ThatsNull
					' like the amounts, so each value reaching the target is whatever ThatsNull
					' returns for that column.
					clsReplicaHead.Outline1 = ThatsNull(.Rows(lngCnt).Item("Outline1"))
					
					clsReplicaHead.Outline2 = ThatsNull(.Rows(lngCnt).Item("Outline2"))
					
					clsReplicaHead.Outline3 = ThatsNull(.Rows(lngCnt).Item("Outline3"))
					
					clsReplicaHead.Outline4 = ThatsNull(.Rows(lngCnt).Item("Outline4"))
					
					clsReplicaHead.Outline5 = ThatsNull(.Rows(lngCnt).Item("Outline5"))
					
					clsReplicaHead.Outline6 = ThatsNull(.Rows(lngCnt).Item("Outline6"))
					
					clsReplicaHead.Outline7 = ThatsNull(.Rows(lngCnt).Item("Outline7"))
					
					clsReplicaHead.Outline8 = ThatsNull(.Rows(lngCnt).Item("Outline8"))
					
					clsReplicaHead.hStand1 = ThatsNull(.Rows(lngCnt).Item("hStand1"))
					
					clsReplicaHead.hStand2 = ThatsNull(.Rows(lngCnt).Item("hStand2"))
					
					clsReplicaHead.UserCode = ThatsNull(.Rows(lngCnt).Item("UserCode"))
					
					clsReplicaHead.Reference = ThatsNull(.Rows(lngCnt).Item("Reference"))
					
					clsReplicaHead.Makeday = ThatsNull(.Rows(lngCnt).Item("Makeday"))
					
					clsReplicaHead.NewReCode = ThatsNull(.Rows(lngCnt).Item("NewReCode"))
					
					clsReplicaHead.NewNowCode = ThatsNull(.Rows(lngCnt).Item("NewNowCode"))
					
					' ChangeFlg and 表示 are assigned straight from the row without ThatsNull, so a
					' DBNull in either column reaches the target setter unchanged.
					clsReplicaHead.ChangeFlg = .Rows(lngCnt).Item("ChangeFlg")
					
					clsReplicaHead.表示 = .Rows(lngCnt).Item("表示")
					
					clsReplicaHead.UKPrice1 = ThatsNull(.Rows(lngCnt).Item("UKPrice1"))
					
					clsReplicaHead.UGPrice1 = ThatsNull(.Rows(lngCnt).Item("UGPrice1"))
					
					clsReplicaHead.UKPrice2 = ThatsNull(.Rows(lngCnt).Item("UKPrice2"))
					
					clsReplicaHead.UGPrice2 = ThatsNull(.Rows(lngCnt).Item("UGPrice2"))
					
					clsReplicaHead.UKPrice3 = ThatsNull(.Rows(lngCnt).Item("UKPrice3"))
					
					clsReplicaHead.UGPrice3 = ThatsNull(.Rows(lngCnt).Item("UGPrice3"))
					
					clsReplicaHead.UKPrice4 = ThatsNull(.Rows(lngCnt).Item("UKPrice4"))
					
					clsReplicaHead.UGPrice4 = ThatsNull(.Rows(lngCnt).Item("UGPrice4"))
					
					clsReplicaHead.KPrice1 = ThatsNull(.Rows(lngCnt).Item("KPrice1"))
					
					clsReplicaHead.KTotal1 = ThatsNull(.Rows(lngCnt).Item("KTotal1"))
					
					clsReplicaHead.KPrice2 = ThatsNull(.Rows(lngCnt).Item("KPrice2"))
					
					clsReplicaHead.KTotal2 = ThatsNull(.Rows(lngCnt).Item("KTotal2"))
					
					clsReplicaHead.KPrice3 = ThatsNull(.Rows(lngCnt).Item("KPrice3"))
					
					clsReplicaHead.KTotal3 = ThatsNull(.Rows(lngCnt).Item("KTotal3"))
					
					clsReplicaHead.KPrice4 = ThatsNull(.Rows(lngCnt).Item("KPrice4"))
					
					clsReplicaHead.KTotal4 = ThatsNull(.Rows(lngCnt).Item("KTotal4"))
					
				End If
				
			Next 
			
		End With
		
		' MoveFirst runs once after the loop, even when nothing was copied, so the target is
		' handed back after a final call to MoveFirst rather than left after its last Add.
		Call clsReplicaHead.MoveFirst()
		
	End Sub
	
End Class

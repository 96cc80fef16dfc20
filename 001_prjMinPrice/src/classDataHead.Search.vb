' Searches, counts, deletes and copies the rows of the dtHead table behind classDataHead, with one
' row cursor, mlCurrentPos, as the shared state. Each FindFirst method scans rows in order from a
' start index, moves the cursor to the first match and records the outcome in mbNoMatch, which
' NoMatch reports. Each FindNext method calls its FindFirst partner starting one past the cursor,
' so a FindFirst call must come first to set up the walk. A search that begins at row 0 sorts the
' table first when bNeedSort is set. The delete methods work on row indices without moving the
' cursor, and Replica rebuilds another instance row by row.
Option Strict Off
Option Explicit On

Partial Public Class classDataHead

	' Data Model  

	Public Function FindFirstCode(ByVal sCode As String, Optional ByVal nID As Integer = -999999, Optional ByVal lStartPos As Long = 0) As Boolean


		' Finds the first row at or after lStartPos whose Code, read through ThatsNull, equals
		' sCode; when nID is not the sentinel -999999, the row's ID, read through ThatsNullNum
		' with 0 as default, must equal nID too. On success the cursor moves to that row; on
		' failure it stays where it was. Example: for rows coded A, B, A with nID left out, a call
		' with "A" stops at row 0, and FindNextCode("A") then starts at row 1 and stops at row 2.
		Dim bFound As Boolean
		Dim lPos As Long

		FindFirstCode = False
		bFound = False

		' Sorting happens only for a search that starts at row 0, so a FindNext walk that starts
		' further in never reorders the rows under the position it is continuing from.
		If bNeedSort = True Then
			If lStartPos = 0 Then
				Call Sort()
			End If
		End If

		' When lStartPos is past the last index the range is empty, the body never runs, and the
		' call returns False without touching the cursor.
		For lPos = lStartPos To dtHead.Rows.Count - 1
			bFound = (ThatsNull(dtHead.Rows(lPos).Item("Code")) = sCode)
			If bFound = True Then
				' 20040329 netCommonSysは、Codeだけだと必ず正しい行とは限らない
				bFound = False
				' -999999 is the "no ID filter" value shared by the optional nID parameters in
				' this class, so an ID of exactly -999999 cannot be searched for.
				If nID <> -999999 Then
					If ThatsNullNum(dtHead.Rows(lPos).Item("ID"), 0) = nID Then
						bFound = True
					End If
				Else
					bFound = True
				End If
			End If

			If bFound = True Then
				mlCurrentPos = lPos
				FindFirstCode = True
				Exit For
			End If
		Next
		' mbNoMatch is written on every call, hit or miss, so NoMatch reports the latest Find call
		' unless Clear has run since.
		mbNoMatch = Not (FindFirstCode)

	End Function
	''' <summary>
	''' Continues with the same key rules from the row after the cursor. Example: with the cursor on
	''' the last of 3 rows, the start index is 3, the range 3 to 2 is empty, so it returns False and
	''' the cursor stays on row 2.
	''' </summary>
	Public Function FindNextCode(ByVal sCode As String, Optional ByVal nID As Integer = -999999) As Boolean
		' INPUT sCode As String
		' RETURN 
		'	TRUE キーが見つかった場合
		FindNextCode = FindFirstCode(sCode, nID, mlCurrentPos + 1)
	End Function

	''' <summary>
	''' Same scan and cursor rules as FindFirstCode, but on the NowCode column and with no ID
	''' filter.
	''' </summary>
	Public Function FindFirstNowCode(ByVal sNowCode As String, Optional ByVal lStartPos As Long = 0) As Boolean
		Dim bFound As Boolean
		Dim lPos As Long
		FindFirstNowCode = False
		bFound = False

		If bNeedSort = True Then
			If lStartPos = 0 Then
				Call Sort()
			End If
		End If

		For lPos = lStartPos To dtHead.Rows.Count - 1
			bFound = (ThatsNull(dtHead.Rows(lPos).Item("NowCode")) = sNowCode)
			If bFound = True Then
				mlCurrentPos = lPos
				FindFirstNowCode = True
				Exit For
			End If
		Next
		mbNoMatch = Not (FindFirstNowCode)

	End Function


	''' <summary>
	''' Resumes the NowCode scan one row past the cursor; being past row 0, it never triggers a
	''' sort.
	''' </summary>
	Public Function FindNextNowCode(ByVal sNowCode As String) As Boolean
		' INPUT sNowCode As String
		' RETURN 
		' TRUE キーが見つかった場合

		FindNextNowCode = FindFirstNowCode(sNowCode, mlCurrentPos + 1)
	End Function


	Public Function FindFirstHeadNo(ByVal nHeadNo As Integer, Optional ByVal nID As Integer = -999999, Optional ByVal lStartPos As Long = 0) As Boolean


		' Matches HeadNo and, unless nID is the sentinel, ID. Both are compared as raw column
		' values under Option Strict Off, unlike the ID check in FindFirstCode, which goes through
		' ThatsNullNum.
		Dim bMatchAdditionKey As Boolean
		Dim lPos As Long
		FindFirstHeadNo = False
		bMatchAdditionKey = False

		If bNeedSort = True Then
			If lStartPos = 0 Then
				Call Sort()
			End If
		End If


		For lPos = lStartPos To dtHead.Rows.Count - 1
			bMatchAdditionKey = (dtHead.Rows(lPos).Item("HeadNo") = nHeadNo)
			If bMatchAdditionKey = True Then
				If nID <> -999999 Then
					bMatchAdditionKey = (dtHead.Rows(lPos).Item("ID") = nID)
				Else
					bMatchAdditionKey = True
				End If
			End If
			If bMatchAdditionKey = True Then
				mlCurrentPos = lPos
				FindFirstHeadNo = True
				Exit For
			End If
		Next
		mbNoMatch = Not (FindFirstHeadNo)

	End Function
	Public Function FindNextHeadNo(ByVal nHeadNo As Integer, Optional ByVal nID As Integer = -999999) As Boolean
		' INPUT nHeadNo As Integer
		' RETURN 
		'	TRUE キーが見つかった場合
		FindNextHeadNo = FindFirstHeadNo(nHeadNo, nID, mlCurrentPos + 1)
	End Function


	Public Function FindFirstID(ByVal nID As Integer, Optional ByVal lStartPos As Long = 0) As Boolean
		' INPUT nID As Integer
		' RETURN 
		'	TRUE キーが見つかった場合
		Dim bFound As Boolean
		' Matches on ID alone, compared as the raw column value, with the same sort rule and
		' cursor and mbNoMatch updates as the other FindFirst methods.
		Dim lPos As Long
		FindFirstID = False
		bFound = False

		If bNeedSort = True Then
			If lStartPos = 0 Then
				Call Sort()
			End If
		End If

		For lPos = lStartPos To dtHead.Rows.Count - 1
			bFound = (dtHead.Rows(lPos).Item("ID") = nID)
			If bFound = True Then
				mlCurrentPos = lPos
				FindFirstID = True
				Exit For
			End If
		Next
		mbNoMatch = Not (FindFirstID)

	End Function


	Public Function FindNextID(ByVal nID As Integer) As Boolean
		' INPUT nID As Integer
		' RETURN 
		' TRUE キーが見つかった場合

		FindNextID = FindFirstID(nID, mlCurrentPos + 1)
	End Function


	''' <summary>
	''' Returns the first row whose Code, read through ThatsNull, equals sCode, or Nothing when none
	''' does. It never sorts and leaves the cursor and mbNoMatch as they were, so it can run in the
	''' middle of a FindNext walk without disturbing it.
	''' </summary>
	Public Function IsExist(ByVal sCode As String) As DataRow
		Dim nextidx As Long
		Dim mbFind As Boolean

		mbFind = False
		IsExist = Nothing
		For nextidx = 0 To Me.dtHead.Rows.Count - 1
			If ThatsNull(Me.dtHead.Rows(nextidx).Item("Code")) = sCode Then
				mbFind = True
				IsExist = Me.dtHead.Rows(nextidx)
				Exit For
			End If
		Next

	End Function
	''' <summary>
	''' Empties the table and resets the cursor state: position 0, mlRemainPos shrunk to a single
	''' zero element with a count of 0, and mbNoMatch set so NoMatch reports -1 until a Find
	''' succeeds. With no rows, position 0 already counts as EOF.
	''' </summary>
	Public Sub Clear()
		Call Me.dtHead.Rows.Clear()
		Me.mlCurrentPos = 0
		ReDim Me.mlRemainPos(0)
		Me.mlRemainPos(0) = 0
		Me.mlRemainPosCount = 0
		Me.mbNoMatch = True
	End Sub

	Public ReadOnly Property Count() As Long
		Get
			' INPUT なし
			' RETURN データセットレコード数
			' このデータ集合クラスのレコード数を返す

			Count = dtHead.Rows.Count
		End Get
	End Property


	''' <summary>
	''' The Boolean comparison is converted to the Long return type, where True becomes -1 and False
	''' becomes 0; that conversion is the source of the -1 and 0 values described here and in EOF
	''' and NoMatch.
	''' </summary>
	Public ReadOnly Property BOF() As Long
		Get
			' INPUT なし
			' RETURN -1:BOF状態、0:カレントレコード有り
			' このデータ集合クラスのBOFならば-1、カレントレコードがあれば0を返す
			BOF = (mlCurrentPos < 0)
		End Get
	End Property


	''' <summary>
	''' Example: with 3 rows the last index is 2, so a cursor of 3 gives True, returned as -1; an
	''' empty table reports EOF at cursor 0, since 0 &gt; -1.
	''' </summary>
	Public ReadOnly Property EOF() As Long
		Get
			' INPUT なし
			' RETURN -1:EOF状態、0:カレントレコード有り
			' このデータ集合クラスのEOFならば-1、カレントレコードがあれば0を返す
			EOF = (mlCurrentPos > dtHead.Rows.Count - 1)
		End Get
	End Property


	Public ReadOnly Property NoMatch() As Long
		Get
			' INPUT なし
			' RETURN -1:一致無し、0:一致有り
			' Find系最後のメソッドが一致不成功ならば-1を返す
			NoMatch = mbNoMatch
		End Get
	End Property


	''' <summary>
	''' The setter stores a new position when CheckCurrentPotion returns True or Value is a valid
	''' index; otherwise the assignment is dropped without an error.
	''' </summary>
	Public Property CurrentPos() As Long
		Get
			' INPUT なし
			' RETURN データポインタ
			' データポインタを参照する
			CurrentPos = mlCurrentPos
		End Get
		Set(ByVal Value As Long)
			' INPUT データポインタ
			' RETURN なし
			' データポインタを更新する
			If Me.CheckCurrentPotion = True OrElse (Value >= 0 AndAlso Value < dtHead.Rows.Count) Then mlCurrentPos = Value
		End Set
	End Property


	''' <summary>
	''' A negative lDeletePos, including the default -1, selects the current row. The cursor is not
	''' moved afterwards, and any other index must lie inside Rows for the indexer to accept it.
	''' </summary>
	Public Sub Delete(Optional ByVal lDeletePos As Long = -1)
		' INPUT なし
		' RETURN なし
		' Current(現在)レコードを削除する
		If lDeletePos < 0 Then lDeletePos = mlCurrentPos
		dtHead.Rows(lDeletePos).Delete()

	End Sub
	Public Sub DeleteHeadNo(ByVal nHeadNo As Integer, Optional ByVal nID As Integer = -999999)
		'INPUT IHeadNo As Integerと指定したHeadNoを削除する
		Dim i As Integer
		' Walks from the last row to the first so that, when Delete takes a row out of the
		' collection, the rows still to be visited keep their indices. A row is deleted when
		' HeadNo equals nHeadNo and, unless nID is the sentinel, ID equals nID as well.
		Dim bFind As Boolean
		With Me.dtHead
			For i = .Rows.Count - 1 To 0 Step -1
				bFind = (.Rows(i).Item("HeadNo") = nHeadNo)
				If bFind = True Then
					If nID <> -999999 Then
						bFind = (.Rows(i).Item("ID") = nID)
					Else
						bFind = True
					End If
				End If
				If bFind = True Then
					.Rows(i).Delete()
				End If
			Next
		End With
	End Sub
	Public Sub DeleteHeadNoMoreThan(ByVal nHeadNo As Integer, Optional ByVal sCode As String = "")
		'指定したHeadNoより大きいのもの+codeを削除する
		Dim bMatch As Boolean
		Dim i As Integer
		With dtHead
			For i = .Rows.Count - 1 To 0 Step -1

				bMatch = .Rows(i).Item("HeadNo") > nHeadNo
				If bMatch = True And sCode.Length > 0 Then
					bMatch = (.Rows(i).Item("Code") = sCode)
				End If
				If bMatch = True Then
					dtHead.Rows(i).Delete()
				End If
			Next
		End With
	End Sub
	Public Sub DeleteHeadNoLessThan(ByVal nHeadNo As Integer, Optional ByVal sCode As String = "")
		'指定したHeadNoより小さいのもの+codeを削除する
		Dim bMatch As Boolean
		Dim i As Integer
		With dtHead
			For i = .Rows.Count - 1 To 0 Step -1
				bMatch = .Rows(i).Item("HeadNo") < nHeadNo
				If bMatch = True And sCode.Length > 0 Then
					bMatch = (.Rows(i).Item("Code") = sCode)
				End If
				If bMatch = True Then
					dtHead.Rows(i).Delete()
				End If
			Next

		End With
	End Sub
	Public Sub Replica(ByVal clsReplicaHead As classDataHead)
		' INPUT clsReplicaHead As classDataHead 複写先
		' ***備考** clsReplicaHeadを空にして複写する
		Dim i As Long
		Call clsReplicaHead.Clear()

		For i = 0 To dtHead.Rows.Count - 1
			clsReplicaHead.Add()

			' HeadNo, ID and ChangeFlg are passed as raw column values and 表示 is cast to Boolean;
			' all other columns go through ThatsNull before assignment.
			clsReplicaHead.HeadNo = dtHead.Rows(i).Item("HeadNo")
			clsReplicaHead.ID = dtHead.Rows(i).Item("ID")
			clsReplicaHead.Code = ThatsNull(dtHead.Rows(i).Item("Code"))
			clsReplicaHead.ReCode = ThatsNull(dtHead.Rows(i).Item("ReCode"))
			clsReplicaHead.NowCode = ThatsNull(dtHead.Rows(i).Item("NowCode"))
			clsReplicaHead.Level0 = ThatsNull(dtHead.Rows(i).Item("Level0"))
			clsReplicaHead.Level1 = ThatsNull(dtHead.Rows(i).Item("Level1"))
			clsReplicaHead.Level2 = ThatsNull(dtHead.Rows(i).Item("Level2"))
			clsReplicaHead.Level3 = ThatsNull(dtHead.Rows(i).Item("Level3"))
			clsReplicaHead.hName = ThatsNull(dtHead.Rows(i).Item("hName"))
			clsReplicaHead.hStand = ThatsNull(dtHead.Rows(i).Item("hStand"))
			clsReplicaHead.hUnit = ThatsNull(dtHead.Rows(i).Item("hUnit"))
			clsReplicaHead.Quantity1 = ThatsNull(dtHead.Rows(i).Item("Quantity1"))
			clsReplicaHead.Price1 = ThatsNull(dtHead.Rows(i).Item("Price1"))
			clsReplicaHead.Total1 = ThatsNull(dtHead.Rows(i).Item("Total1"))
			clsReplicaHead.Quantity2 = ThatsNull(dtHead.Rows(i).Item("Quantity2"))
			clsReplicaHead.Price2 = ThatsNull(dtHead.Rows(i).Item("Price2"))
			clsReplicaHead.Total2 = ThatsNull(dtHead.Rows(i).Item("Total2"))
			clsReplicaHead.Quantity3 = ThatsNull(dtHead.Rows(i).Item("Quantity3"))
			clsReplicaHead.Price3 = ThatsNull(dtHead.Rows(i).Item("Price3"))
			clsReplicaHead.Total3 = ThatsNull(dtHead.Rows(i).Item("Total3"))
			clsReplicaHead.Quantity4 = ThatsNull(dtHead.Rows(i).Item("Quantity4"))
			clsReplicaHead.Price4 = ThatsNull(dtHead.Rows(i).Item("Price4"))
			clsReplicaHead.Total4 = ThatsNull(dtHead.Rows(i).Item("Total4"))
			clsReplicaHead.FPrice1 = ThatsNull(dtHead.Rows(i).Item("FPrice1"))
			clsReplicaHead.FTotal1 = ThatsNull(dtHead.Rows(i).Item("FTotal1"))
			clsReplicaHead.FPrice2 = ThatsNull(dtHead.Rows(i).Item("FPrice2"))
			clsReplicaHead.FTotal2 = ThatsNull(dtHead.Rows(i).Item("FTotal2"))
			clsReplicaHead.FPrice3 = ThatsNull(dtHead.Rows(i).Item("FPrice3"))
			clsReplicaHead.FTotal3 = ThatsNull(dtHead.Rows(i).Item("FTotal3"))
			clsReplicaHead.FPrice4 = ThatsNull(dtHead.Rows(i).Item("FPrice4"))
			clsReplicaHead.FTotal4 = ThatsNull(dtHead.Rows(i).Item("FTotal4"))
			clsReplicaHead.SPrice1 = ThatsNull(dtHead.Rows(i).Item("SPrice1"))
			clsReplicaHead.STotal1 = ThatsNull(dtHead.Rows(i).Item("STotal1"))
			clsReplicaHead.SPrice2 = ThatsNull(dtHead.Rows(i).Item("SPrice2"))
			clsReplicaHead.STotal2 = ThatsNull(dtHead.Rows(i).Item("STotal2"))
			clsReplicaHead.SPrice3 = ThatsNull(dtHead.Rows(i).Item("SPrice3"))
			clsReplicaHead.STotal3 = ThatsNull(dtHead.Rows(i).Item("STotal3"))
			clsReplicaHead.SPrice4 = ThatsNull(dtHead.Rows(i).Item("SPrice4"))
			clsReplicaHead.STotal4 = ThatsNull(dtHead.Rows(i).Item("STotal4"))
			clsReplicaHead.ZPrice1 = ThatsNull(dtHead.Rows(i).Item("ZPrice1"))
			clsReplicaHead.ZTotal1 = ThatsNull(dtHead.Rows(i).Item("ZTotal1"))
			clsReplicaHead.ZPrice2 = ThatsNull(dtHead.Rows(i).Item("ZPrice2"))
			clsReplicaHead.ZTotal2 = ThatsNull(dtHead.Rows(i).Item("ZTotal2"))
			clsReplicaHead.ZPrice3 = ThatsNull(dtHead.Rows(i).Item("ZPrice3"))
			clsReplicaHead.ZTotal3 = ThatsNull(dtHead.Rows(i).Item("ZTotal3"))
			clsReplicaHead.ZPrice4 = ThatsNull(dtHead.Rows(i).Item("ZPrice4"))
			clsReplicaHead.ZTotal4 = ThatsNull(dtHead.Rows(i).Item("ZTotal4"))
			clsReplicaHead.Outline1 = ThatsNull(dtHead.Rows(i).Item("Outline1"))
			clsReplicaHead.Outline2 = ThatsNull(dtHead.Rows(i).Item("Outline2"))
			clsReplicaHead.Outline3 = ThatsNull(dtHead.Rows(i).Item("Outline3"))
			clsReplicaHead.Outline4 = ThatsNull(dtHead.Rows(i).Item("Outline4"))
			clsReplicaHead.Outline5 = ThatsNull(dtHead.Rows(i).Item("Outline5"))
			clsReplicaHead.Outline6 = ThatsNull(dtHead.Rows(i).Item("Outline6"))
			clsReplicaHead.Outline7 = ThatsNull(dtHead.Rows(i).Item("Outline7"))
			clsReplicaHead.Outline8 = ThatsNull(dtHead.Rows(i).Item("Outline8"))
			clsReplicaHead.hStand1 = ThatsNull(dtHead.Rows(i).Item("hStand1"))
			clsReplicaHead.hStand2 = ThatsNull(dtHead.Rows(i).Item("hStand2"))
			clsReplicaHead.UserCode = ThatsNull(dtHead.Rows(i).Item("UserCode"))
			clsReplicaHead.Reference = ThatsNull(dtHead.Rows(i).Item("Reference"))
			clsReplicaHead.Makeday = ThatsNull(dtHead.Rows(i).Item("Makeday"))
			clsReplicaHead.NewReCode = ThatsNull(dtHead.Rows(i).Item("NewReCode"))
			clsReplicaHead.NewNowCode = ThatsNull(dtHead.Rows(i).Item("NewNowCode"))
			clsReplicaHead.ChangeFlg = dtHead.Rows(i).Item("ChangeFlg")
			clsReplicaHead.表示 = CType(dtHead.Rows(i).Item("表示"), Boolean)
			clsReplicaHead.UKPrice1 = ThatsNull(dtHead.Rows(i).Item("UKPrice1"))
			clsReplicaHead.UGPrice1 = ThatsNull(dtHead.Rows(i).Item("UGPrice1"))
			clsReplicaHead.UKPrice2 = ThatsNull(dtHead.Rows(i).Item("UKPrice2"))
			clsReplicaHead.UGPrice2 = ThatsNull(dtHead.Rows(i).Item("UGPrice2"))
			clsReplicaHead.UKPrice3 = ThatsNull(dtHead.Rows(i).Item("UKPrice3"))
			clsReplicaHead.UGPrice3 = ThatsNull(dtHead.Rows(i).Item("UGPrice3"))
			clsReplicaHead.UKPrice4 = ThatsNull(dtHead.Rows(i).Item("UKPrice4"))
			clsReplicaHead.UGPrice4 = ThatsNull(dtHead.Rows(i).Item("UGPrice4"))
			clsReplicaHead.KPrice1 = ThatsNull(dtHead.Rows(i).Item("KPrice1"))
			clsReplicaHead.KTotal1 = ThatsNull(dtHead.Rows(i).Item("KTotal1"))
			clsReplicaHead.KPrice2 = ThatsNull(dtHead.Rows(i).Item("KPrice2"))
			clsReplicaHead.KTotal2 = ThatsNull(dtHead.Rows(i).Item("KTotal2"))
			clsReplicaHead.KPrice3 = ThatsNull(dtHead.Rows(i).Item("KPrice3"))
			clsReplicaHead.KTotal3 = ThatsNull(dtHead.Rows(i).Item("KTotal3"))
			clsReplicaHead.KPrice4 = ThatsNull(dtHead.Rows(i).Item("KPrice4"))
			clsReplicaHead.KTotal4 = ThatsNull(dtHead.Rows(i).Item("KTotal4"))

		Next
		' Leaves the target positioned at its first row for reading from the top; this instance's
		' own cursor is not changed.
		Call clsReplicaHead.MoveFirst()
	End Sub

End Class

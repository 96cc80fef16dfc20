Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports prjMinPrice.MdlDatabase
Imports prjMinPrice.mdlProc
Imports prjMinPrice.mdlGrid
Imports prjMinPrice.classHandleDatabase
Partial Public Class classDataHead

    '=========================================================
    '　機能：カレントデータをレプリカにコピーする
    '　引数：ClassDataHead -> レプリカ
    '　戻値：なし
    '=========================================================
    Public Sub ReplicaCurrent(ByVal clsReplicaHead As classDataHead)
        ' An empty replica gets one entry so the assignments below have somewhere to go. A replica
        ' that already has entries is not cleared, and nothing is added to it.
        If clsReplicaHead.Count = 0 Then
            '　データがなければ作成
            clsReplicaHead.Add()
        End If

        ' mlCurrentPos must be a valid row index of dtHead. Values are copied as stored, with no
        ' null handling or conversion, unlike LoadWorkDB.
        clsReplicaHead.HeadNo = dtHead.Rows(mlCurrentPos)("HeadNo")
        clsReplicaHead.ID = dtHead.Rows(mlCurrentPos)("ID")
        clsReplicaHead.Code = dtHead.Rows(mlCurrentPos)("Code")
        ' ReCode and NowCode are copied here, and NewReCode and NewNowCode further down; each
        ' column is kept separate, and nothing here derives one from another.
        clsReplicaHead.ReCode = dtHead.Rows(mlCurrentPos)("ReCode")
        clsReplicaHead.NowCode = dtHead.Rows(mlCurrentPos)("NowCode")
        ' Level0 to Level3 are four separate columns, each copied on its own, with no check that a
        ' lower level is filled before a higher one.
        clsReplicaHead.Level0 = dtHead.Rows(mlCurrentPos)("Level0")
        clsReplicaHead.Level1 = dtHead.Rows(mlCurrentPos)("Level1")
        clsReplicaHead.Level2 = dtHead.Rows(mlCurrentPos)("Level2")
        clsReplicaHead.Level3 = dtHead.Rows(mlCurrentPos)("Level3")

        ' These column names match those read in LoadWorkDB one for one, so a column added to the
        ' heading table must be added in both methods for a replica to carry it.
        clsReplicaHead.hName = dtHead.Rows(mlCurrentPos)("hName")
        clsReplicaHead.hStand = dtHead.Rows(mlCurrentPos)("hStand")
        clsReplicaHead.hUnit = dtHead.Rows(mlCurrentPos)("hUnit")

        ' The Quantity, Price and Total triples come in four numbered sets. Total is copied as
        ' stored, not recomputed, so with Quantity1 = 3 and Price1 = 100, a stored Total1 of 250
        ' stays 250 in the replica.
        clsReplicaHead.Quantity1 = dtHead.Rows(mlCurrentPos)("Quantity1")
        clsReplicaHead.Price1 = dtHead.Rows(mlCurrentPos)("Price1")
        clsReplicaHead.Total1 = dtHead.Rows(mlCurrentPos)("Total1")
        clsReplicaHead.Quantity2 = dtHead.Rows(mlCurrentPos)("Quantity2")
        clsReplicaHead.Price2 = dtHead.Rows(mlCurrentPos)("Price2")
        clsReplicaHead.Total2 = dtHead.Rows(mlCurrentPos)("Total2")
        clsReplicaHead.Quantity3 = dtHead.Rows(mlCurrentPos)("Quantity3")
        clsReplicaHead.Price3 = dtHead.Rows(mlCurrentPos)("Price3")
        clsReplicaHead.Total3 = dtHead.Rows(mlCurrentPos)("Total3")
        clsReplicaHead.Quantity4 = dtHead.Rows(mlCurrentPos)("Quantity4")
        clsReplicaHead.Price4 = dtHead.Rows(mlCurrentPos)("Price4")
        clsReplicaHead.Total4 = dtHead.Rows(mlCurrentPos)("Total4")

        ' The F, S and Z groups below use the same four numbered sets as above, each pairing a
        ' Price with a Total and carrying no quantity of its own.
        clsReplicaHead.FPrice1 = dtHead.Rows(mlCurrentPos)("FPrice1")
        clsReplicaHead.FTotal1 = dtHead.Rows(mlCurrentPos)("FTotal1")
        clsReplicaHead.FPrice2 = dtHead.Rows(mlCurrentPos)("FPrice2")
        clsReplicaHead.FTotal2 = dtHead.Rows(mlCurrentPos)("FTotal2")
        clsReplicaHead.FPrice3 = dtHead.Rows(mlCurrentPos)("FPrice3")
        clsReplicaHead.FTotal3 = dtHead.Rows(mlCurrentPos)("FTotal3")
        clsReplicaHead.FPrice4 = dtHead.Rows(mlCurrentPos)("FPrice4")
        clsReplicaHead.FTotal4 = dtHead.Rows(mlCurrentPos)("FTotal4")

        clsReplicaHead.SPrice1 = dtHead.Rows(mlCurrentPos)("SPrice1")
        clsReplicaHead.STotal1 = dtHead.Rows(mlCurrentPos)("STotal1")
        clsReplicaHead.SPrice2 = dtHead.Rows(mlCurrentPos)("SPrice2")
        clsReplicaHead.STotal2 = dtHead.Rows(mlCurrentPos)("STotal2")
        clsReplicaHead.SPrice3 = dtHead.Rows(mlCurrentPos)("SPrice3")
        clsReplicaHead.STotal3 = dtHead.Rows(mlCurrentPos)("STotal3")
        clsReplicaHead.SPrice4 = dtHead.Rows(mlCurrentPos)("SPrice4")
        clsReplicaHead.STotal4 = dtHead.Rows(mlCurrentPos)("STotal4")

        clsReplicaHead.ZPrice1 = dtHead.Rows(mlCurrentPos)("ZPrice1")
        clsReplicaHead.ZTotal1 = dtHead.Rows(mlCurrentPos)("ZTotal1")
        clsReplicaHead.ZPrice2 = dtHead.Rows(mlCurrentPos)("ZPrice2")
        clsReplicaHead.ZTotal2 = dtHead.Rows(mlCurrentPos)("ZTotal2")
        clsReplicaHead.ZPrice3 = dtHead.Rows(mlCurrentPos)("ZPrice3")
        clsReplicaHead.ZTotal3 = dtHead.Rows(mlCurrentPos)("ZTotal3")
        clsReplicaHead.ZPrice4 = dtHead.Rows(mlCurrentPos)("ZPrice4")
        clsReplicaHead.ZTotal4 = dtHead.Rows(mlCurrentPos)("ZTotal4")

        ' Outline1 to Outline8 are copied in index order, and none is skipped when empty.
        clsReplicaHead.Outline1 = dtHead.Rows(mlCurrentPos)("Outline1")
        clsReplicaHead.Outline2 = dtHead.Rows(mlCurrentPos)("Outline2")
        clsReplicaHead.Outline3 = dtHead.Rows(mlCurrentPos)("Outline3")
        clsReplicaHead.Outline4 = dtHead.Rows(mlCurrentPos)("Outline4")
        clsReplicaHead.Outline5 = dtHead.Rows(mlCurrentPos)("Outline5")
        clsReplicaHead.Outline6 = dtHead.Rows(mlCurrentPos)("Outline6")
        clsReplicaHead.Outline7 = dtHead.Rows(mlCurrentPos)("Outline7")
        clsReplicaHead.Outline8 = dtHead.Rows(mlCurrentPos)("Outline8")

        clsReplicaHead.hStand1 = dtHead.Rows(mlCurrentPos)("hStand1")
        clsReplicaHead.hStand2 = dtHead.Rows(mlCurrentPos)("hStand2")

        clsReplicaHead.UserCode = dtHead.Rows(mlCurrentPos)("UserCode")
        clsReplicaHead.Reference = dtHead.Rows(mlCurrentPos)("Reference")
        ' No null handling is applied here, so a DBNull in a column such as Makeday reaches the
        ' replica's property unconverted, and whether that assignment succeeds depends on the
        ' property's type.
        clsReplicaHead.Makeday = dtHead.Rows(mlCurrentPos)("Makeday")
        clsReplicaHead.NewReCode = dtHead.Rows(mlCurrentPos)("NewReCode")
        clsReplicaHead.NewNowCode = dtHead.Rows(mlCurrentPos)("NewNowCode")
        ' ChangeFlg and 表示 are copied raw here, while LoadWorkDB converts them to Integer and
        ' Boolean, so their values in the replica are whatever dtHead holds.
        clsReplicaHead.ChangeFlg = dtHead.Rows(mlCurrentPos)("ChangeFlg")
        clsReplicaHead.表示 = dtHead.Rows(mlCurrentPos)("表示")

        ' UK and UG prices alternate within each of the four sets and have no Total columns,
        ' unlike the K group that follows.
        clsReplicaHead.UKPrice1 = dtHead.Rows(mlCurrentPos)("UKPrice1")
        clsReplicaHead.UGPrice1 = dtHead.Rows(mlCurrentPos)("UGPrice1")
        clsReplicaHead.UKPrice2 = dtHead.Rows(mlCurrentPos)("UKPrice2")
        clsReplicaHead.UGPrice2 = dtHead.Rows(mlCurrentPos)("UGPrice2")
        clsReplicaHead.UKPrice3 = dtHead.Rows(mlCurrentPos)("UKPrice3")
        clsReplicaHead.UGPrice3 = dtHead.Rows(mlCurrentPos)("UGPrice3")
        clsReplicaHead.UKPrice4 = dtHead.Rows(mlCurrentPos)("UKPrice4")
        clsReplicaHead.UGPrice4 = dtHead.Rows(mlCurrentPos)("UGPrice4")

        clsReplicaHead.KPrice1 = dtHead.Rows(mlCurrentPos)("KPrice1")
        clsReplicaHead.KTotal1 = dtHead.Rows(mlCurrentPos)("KTotal1")
        clsReplicaHead.KPrice2 = dtHead.Rows(mlCurrentPos)("KPrice2")
        clsReplicaHead.KTotal2 = dtHead.Rows(mlCurrentPos)("KTotal2")
        clsReplicaHead.KPrice3 = dtHead.Rows(mlCurrentPos)("KPrice3")
        clsReplicaHead.KTotal3 = dtHead.Rows(mlCurrentPos)("KTotal3")
        clsReplicaHead.KPrice4 = dtHead.Rows(mlCurrentPos)("KPrice4")
        ' The K group ends the copy as it ends LoadWorkDB. Both methods list the same columns in
        ' the same sequence, so they can be compared line by line after a change.
        clsReplicaHead.KTotal4 = dtHead.Rows(mlCurrentPos)("KTotal4")
    End Sub

    '=========================================================
    '　機能：現在のポジションを残す
    '　引数：なし
    '　戻値：なし
    '=========================================================
    Public Sub RemainPos()
        ' Saved positions form a stack. If positions 3 and then 7 are saved, ResumePos restores 7
        ' first and 3 next.
        mlRemainPosCount = mlRemainPosCount + 1
        ' Grows the array by one and keeps earlier entries, so its length always equals
        ' mlRemainPosCount.
        ReDim Preserve mlRemainPos(mlRemainPosCount - 1)
        ' Example: with mlRemainPosCount at 0 and mlCurrentPos at 5, the count becomes 1, the
        ' array is resized to bound 0, and slot 0 receives 5. Only the index is stored, not the
        ' row data, so a saved position refers to whatever row sits there when it is resumed.
        mlRemainPos(mlRemainPosCount - 1) = mlCurrentPos
    End Sub

    '=========================================================
    '　機能：残されたポジションを復元する
    '　引数：なし
    '　戻値：なし
    '=========================================================
    Public Sub ResumePos()
        ' With nothing saved, an extra call leaves mlCurrentPos unchanged.
        If mlRemainPosCount > 0 Then
            ' The top slot is read before the count is lowered, because reversing the two steps
            ' would read the slot below. With saved [3, 7] and a count of 2, index 1 gives 7, the
            ' count drops to 1 and the array is trimmed to [3].
            mlCurrentPos = mlRemainPos(mlRemainPosCount - 1)
            ' The restored index is used as saved, so it is a valid row only while dtHead still
            ' has more rows than that index.
            mlRemainPosCount = mlRemainPosCount - 1
            ' When the last position is taken, the bound becomes -1, leaving a zero-length array
            ' ready for the next RemainPos.
            ReDim Preserve mlRemainPos(mlRemainPosCount - 1)
        End If
    End Sub

    '=========================================================
    '　機能：ワークDBからデータを読み込む
    '　引数：ByVal sTableName As String テーブル名
    '　戻値：なし
    '=========================================================
    Friend Sub LoadWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        ' lCount is the row index into dt, running from 0 to one less than the row count.
        Dim lCount As Integer
        ' Clearing first makes the load replace the current headings rather than append to them.
        ' An empty or missing work table therefore leaves this list empty.
        Me.Clear()
        ' Using disposes the DataTable when the block ends, including when an exception leaves it.
        ' A Nothing result is allowed and simply skips disposal.
        Using dt As DataTable = gclsDbWork.DataTable("SELECT * FROM " & sTableName)
            ' When the query yields Nothing, no entries are added and the method goes straight on
            ' to the DELETE after the block.
            If Not dt Is Nothing Then
                ' With zero rows the For loop would run no times anyway, so the list stays empty
                ' from Clear either way.
                If dt.Rows.Count > 0 Then
                    ' Rows are visited in the order the DataTable holds them. SELECT * has no
                    ' ORDER BY, so that order is whatever the database returns, and the headings
                    ' end up in that order.
                    For lCount = 0 To dt.Rows.Count - 1
                        ' A new entry is added before each group of assignments, so every work
                        ' table row becomes one heading in the same order.
                        Me.Add()
                        ' Null HeadNo and ID values become 0 instead of failing the conversion.
                        Me.HeadNo = Convert.ToInt32(ThatsNullNum(dt.Rows(lCount)("HeadNo"), 0D))
                        ' If the value is a fractional number, Convert.ToInt32 rounds it to the
                        ' nearest integer and breaks a tie toward the even one, so 2.5 gives 2 and
                        ' 3.5 gives 4. A value outside the Int32 range throws an
                        ' OverflowException.
                        Me.ID = Convert.ToInt32(ThatsNullNum(dt.Rows(lCount)("ID"), 0D))
                        ' Code and the other columns read through ThatsNull get no Convert call,
                        ' so each property receives the helper's result as is; only HeadNo, ID,
                        ' ChangeFlg and 表示 are converted explicitly. Every column named here must
                        ' exist in the work table, because DataRow's indexer throws an
                        ' ArgumentException for an unknown column name.
                        Me.Code = ThatsNull(dt.Rows(lCount)("Code"))
                        Me.ReCode = ThatsNull(dt.Rows(lCount)("ReCode"))
                        Me.NowCode = ThatsNull(dt.Rows(lCount)("NowCode"))
                        Me.Level0 = ThatsNull(dt.Rows(lCount)("Level0"))
                        Me.Level1 = ThatsNull(dt.Rows(lCount)("Level1"))
                        Me.Level2 = ThatsNull(dt.Rows(lCount)("Level2"))
                        Me.Level3 = ThatsNull(dt.Rows(lCount)("Level3"))

                        Me.hName = ThatsNull(dt.Rows(lCount)("hName"))
                        Me.hStand = ThatsNull(dt.Rows(lCount)("hStand"))
                        Me.hUnit = ThatsNull(dt.Rows(lCount)("hUnit"))

                        ' Quantity, Price and Total, though numeric by name, go through ThatsNull
                        ' like the text columns above rather than ThatsNullNum, so their null
                        ' handling follows that helper.
                        Me.Quantity1 = ThatsNull(dt.Rows(lCount)("Quantity1"))
                        Me.Price1 = ThatsNull(dt.Rows(lCount)("Price1"))
                        Me.Total1 = ThatsNull(dt.Rows(lCount)("Total1"))
                        Me.Quantity2 = ThatsNull(dt.Rows(lCount)("Quantity2"))
                        Me.Price2 = ThatsNull(dt.Rows(lCount)("Price2"))
                        Me.Total2 = ThatsNull(dt.Rows(lCount)("Total2"))
                        Me.Quantity3 = ThatsNull(dt.Rows(lCount)("Quantity3"))
                        Me.Price3 = ThatsNull(dt.Rows(lCount)("Price3"))
                        Me.Total3 = ThatsNull(dt.Rows(lCount)("Total3"))
                        Me.Quantity4 = ThatsNull(dt.Rows(lCount)("Quantity4"))
                        Me.Price4 = ThatsNull(dt.Rows(lCount)("Price4"))
                        Me.Total4 = ThatsNull(dt.Rows(lCount)("Total4"))

                        ' The F, S and Z groups are read in the same set order, 1 to 4 with Price
                        ' before Total, as ReplicaCurrent copies them.
                        Me.FPrice1 = ThatsNull(dt.Rows(lCount)("FPrice1"))
                        Me.FTotal1 = ThatsNull(dt.Rows(lCount)("FTotal1"))
                        Me.FPrice2 = ThatsNull(dt.Rows(lCount)("FPrice2"))
                        Me.FTotal2 = ThatsNull(dt.Rows(lCount)("FTotal2"))
                        Me.FPrice3 = ThatsNull(dt.Rows(lCount)("FPrice3"))
                        Me.FTotal3 = ThatsNull(dt.Rows(lCount)("FTotal3"))
                        Me.FPrice4 = ThatsNull(dt.Rows(lCount)("FPrice4"))
                        Me.FTotal4 = ThatsNull(dt.Rows(lCount)("FTotal4"))

                        Me.SPrice1 = ThatsNull(dt.Rows(lCount)("SPrice1"))
                        Me.STotal1 = ThatsNull(dt.Rows(lCount)("STotal1"))
                        Me.SPrice2 = ThatsNull(dt.Rows(lCount)("SPrice2"))
                        Me.STotal2 = ThatsNull(dt.Rows(lCount)("STotal2"))
                        Me.SPrice3 = ThatsNull(dt.Rows(lCount)("SPrice3"))
                        Me.STotal3 = ThatsNull(dt.Rows(lCount)("STotal3"))
                        Me.SPrice4 = ThatsNull(dt.Rows(lCount)("SPrice4"))
                        Me.STotal4 = ThatsNull(dt.Rows(lCount)("STotal4"))

                        Me.ZPrice1 = ThatsNull(dt.Rows(lCount)("ZPrice1"))
                        Me.ZTotal1 = ThatsNull(dt.Rows(lCount)("ZTotal1"))
                        Me.ZPrice2 = ThatsNull(dt.Rows(lCount)("ZPrice2"))
                        Me.ZTotal2 = ThatsNull(dt.Rows(lCount)("ZTotal2"))
                        Me.ZPrice3 = ThatsNull(dt.Rows(lCount)("ZPrice3"))
                        Me.ZTotal3 = ThatsNull(dt.Rows(lCount)("ZTotal3"))
                        Me.ZPrice4 = ThatsNull(dt.Rows(lCount)("ZPrice4"))
                        Me.ZTotal4 = ThatsNull(dt.Rows(lCount)("ZTotal4"))

                        ' The eight Outline columns are loaded whether or not they hold text, so a
                        ' heading always has all eight properties assigned.
                        Me.Outline1 = ThatsNull(dt.Rows(lCount)("Outline1"))
                        Me.Outline2 = ThatsNull(dt.Rows(lCount)("Outline2"))
                        Me.Outline3 = ThatsNull(dt.Rows(lCount)("Outline3"))
                        Me.Outline4 = ThatsNull(dt.Rows(lCount)("Outline4"))
                        Me.Outline5 = ThatsNull(dt.Rows(lCount)("Outline5"))
                        Me.Outline6 = ThatsNull(dt.Rows(lCount)("Outline6"))
                        Me.Outline7 = ThatsNull(dt.Rows(lCount)("Outline7"))
                        Me.Outline8 = ThatsNull(dt.Rows(lCount)("Outline8"))

                        Me.hStand1 = ThatsNull(dt.Rows(lCount)("hStand1"))
                        Me.hStand2 = ThatsNull(dt.Rows(lCount)("hStand2"))

                        Me.UserCode = ThatsNull(dt.Rows(lCount)("UserCode"))
                        Me.Reference = ThatsNull(dt.Rows(lCount)("Reference"))
                        ' Makeday passes through ThatsNull with no date conversion, so its
                        ' property receives the stored value in whatever form the helper returns
                        ' it.
                        Me.Makeday = ThatsNull(dt.Rows(lCount)("Makeday"))
                        Me.NewReCode = ThatsNull(dt.Rows(lCount)("NewReCode"))
                        Me.NewNowCode = ThatsNull(dt.Rows(lCount)("NewNowCode"))
                        ' A null ChangeFlg becomes 0.
                        Me.ChangeFlg = Convert.ToInt32(ThatsNullNum(dt.Rows(lCount)("ChangeFlg"), 0D))
                        ' A null value becomes 0 and so False. Any nonzero stored number becomes
                        ' True.
                        Me.表示 = Convert.ToBoolean(ThatsNullNum(dt.Rows(lCount)("表示"), 0D))

                        ' The UK/UG and K groups are read last, matching their place in
                        ' ReplicaCurrent.
                        Me.UKPrice1 = ThatsNull(dt.Rows(lCount)("UKPrice1"))
                        Me.UGPrice1 = ThatsNull(dt.Rows(lCount)("UGPrice1"))
                        Me.UKPrice2 = ThatsNull(dt.Rows(lCount)("UKPrice2"))
                        Me.UGPrice2 = ThatsNull(dt.Rows(lCount)("UGPrice2"))
                        Me.UKPrice3 = ThatsNull(dt.Rows(lCount)("UKPrice3"))
                        Me.UGPrice3 = ThatsNull(dt.Rows(lCount)("UGPrice3"))
                        Me.UKPrice4 = ThatsNull(dt.Rows(lCount)("UKPrice4"))
                        Me.UGPrice4 = ThatsNull(dt.Rows(lCount)("UGPrice4"))

                        Me.KPrice1 = ThatsNull(dt.Rows(lCount)("KPrice1"))
                        Me.KTotal1 = ThatsNull(dt.Rows(lCount)("KTotal1"))
                        Me.KPrice2 = ThatsNull(dt.Rows(lCount)("KPrice2"))
                        Me.KTotal2 = ThatsNull(dt.Rows(lCount)("KTotal2"))
                        Me.KPrice3 = ThatsNull(dt.Rows(lCount)("KPrice3"))
                        Me.KTotal3 = ThatsNull(dt.Rows(lCount)("KTotal3"))
                        Me.KPrice4 = ThatsNull(dt.Rows(lCount)("KPrice4"))
                        ' An exception on any column of any row ends the load partway. The entries
                        ' added for earlier rows stay in the list, the DELETE after the block is
                        ' skipped, and the work table keeps every row for a later attempt.
                        Me.KTotal4 = ThatsNull(dt.Rows(lCount)("KTotal4"))
                    Next
                End If
            End If
        End Using
        ' The table is emptied even when nothing was loaded, but only if the read above did not
        ' throw. The read goes through gclsDbWork and the delete through clsDb, so both must refer
        ' to the same work database for the rows just loaded to be the ones removed. The condition
        ' matches every row, and sTableName goes into the SQL as is, so it must be an exact table
        ' name.
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")
    End Sub

End Class

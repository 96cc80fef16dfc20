' Copies chosen rows of this object's dtHead table into another classDataHead, one new entry per
' row that passes a filter. The target is cleared first; each row is then tested on its ID and
' HeadNo, and a passing row causes Add on the target followed by assignment of every column to the
' matching target property. All columns except HeadNo, ID, ChangeFlg and 表示 pass through ThatsNull
' before they are assigned. When the loop ends, the target is moved to its first entry. Option
' Strict Off lets the untyped DataRow values be compared with numbers and assigned to typed
' properties through late-bound conversion.
Option Strict Off
Option Explicit On

Imports System.Data
Partial Public Class classDataHead

    ' DataTableオブジェクト

    '------------------------------------------------------------------------------------
    '明細行を指定のクラスへ複製
    'bWithOutHeader が True の場合は ID=0 の行を除く
    'nHeadNo を省略した場合は HeadNo が 0 より大きい行、指定した場合はその HeadNo の行を対象とする
    '------------------------------------------------------------------------------------
    Public Sub ReplicaMeisai(ByVal clsReplicaHead As classDataHead, _
        Optional ByVal bWithOutHeader As Boolean = False, _
        Optional ByVal nHeadNo As Integer = -999999)

        Dim i As Long
        Dim bReplicaMeisai As Boolean

        ' The target is emptied before copying, so afterwards it holds only the rows copied by
        ' this call and none of its earlier content.
        clsReplicaHead.Clear()

        ' Rows are visited in table order, so entries are added to the target in the same order as
        ' dtHead.
        For i = 0 To dtHead.Rows.Count - 1
            ' A row with ID 0 is the header row: it is kept only when bWithOutHeader is False.
            ' Every other row passes this first test.
            If dtHead.Rows.Item(i).Item("ID") = 0 Then
                bReplicaMeisai = Not bWithOutHeader
            Else
                bReplicaMeisai = True
            End If
            ' The HeadNo test runs only for rows that passed the ID test, so a header row must
            ' also pass the HeadNo filter to be copied.
            If bReplicaMeisai = True Then
                ' -999999 marks that no HeadNo was given. Example: rows with HeadNo 0, 1 and 2
                ' give rows 1 and 2 by default, since 0 is not greater than 0, and give only row 2
                ' when nHeadNo is 2. A caller who really passes -999999 gets the default filter.
                If nHeadNo = -999999 Then
                    bReplicaMeisai = dtHead.Rows.Item(i).Item("HeadNo") > 0
                Else
                    bReplicaMeisai = dtHead.Rows.Item(i).Item("HeadNo") = nHeadNo
                End If
            End If

            If bReplicaMeisai = True Then
                ' Add comes before the property assignments below, so that the values go to the
                ' entry that Add creates and not to an entry that already exists.
                clsReplicaHead.Add()
                ' HeadNo and ID are assigned from the row without ThatsNull, which keeps the
                ' values that the filter above tested.
                clsReplicaHead.HeadNo = dtHead.Rows.Item(i).Item("HeadNo")
                clsReplicaHead.ID = dtHead.Rows.Item(i).Item("ID")

                clsReplicaHead.Code = ThatsNull(dtHead.Rows.Item(i).Item("Code"))
                clsReplicaHead.ReCode = ThatsNull(dtHead.Rows.Item(i).Item("ReCode"))
                clsReplicaHead.NowCode = ThatsNull(dtHead.Rows.Item(i).Item("NowCode"))
                clsReplicaHead.Level0 = ThatsNull(dtHead.Rows.Item(i).Item("Level0"))
                clsReplicaHead.Level1 = ThatsNull(dtHead.Rows.Item(i).Item("Level1"))
                clsReplicaHead.Level2 = ThatsNull(dtHead.Rows.Item(i).Item("Level2"))
                clsReplicaHead.Level3 = ThatsNull(dtHead.Rows.Item(i).Item("Level3"))
                clsReplicaHead.hName = ThatsNull(ThatsNull(dtHead.Rows.Item(i).Item("hName")))
                clsReplicaHead.hStand = ThatsNull(ThatsNull(dtHead.Rows.Item(i).Item("hStand")))
                clsReplicaHead.hUnit = ThatsNull(dtHead.Rows.Item(i).Item("hUnit"))

                ' The four numbered sets of quantity, price and total are copied as stored. Totals
                ' are not recomputed from quantity and price, so the copy keeps any mismatch that
                ' the source row has.
                clsReplicaHead.Quantity1 = ThatsNull(ThatsNull(dtHead.Rows.Item(i).Item("Quantity1")))
                clsReplicaHead.Price1 = ThatsNull(dtHead.Rows.Item(i).Item("Price1"))
                clsReplicaHead.Total1 = ThatsNull(dtHead.Rows.Item(i).Item("Total1"))
                clsReplicaHead.Quantity2 = ThatsNull(dtHead.Rows.Item(i).Item("Quantity2"))
                clsReplicaHead.Price2 = ThatsNull(dtHead.Rows.Item(i).Item("Price2"))
                clsReplicaHead.Total2 = ThatsNull(dtHead.Rows.Item(i).Item("Total2"))
                clsReplicaHead.Quantity3 = ThatsNull(dtHead.Rows.Item(i).Item("Quantity3"))
                clsReplicaHead.Price3 = ThatsNull(dtHead.Rows.Item(i).Item("Price3"))
                clsReplicaHead.Total3 = ThatsNull(dtHead.Rows.Item(i).Item("Total3"))
                clsReplicaHead.Quantity4 = ThatsNull(dtHead.Rows.Item(i).Item("Quantity4"))
                clsReplicaHead.Price4 = ThatsNull(dtHead.Rows.Item(i).Item("Price4"))
                clsReplicaHead.Total4 = ThatsNull(dtHead.Rows.Item(i).Item("Total4"))


                ' The F, S and Z price and total sets follow the same pattern as the four sets
                ' above: a straight copy, column by column, of all four numbered pairs.
                clsReplicaHead.FPrice1 = ThatsNull(dtHead.Rows.Item(i).Item("FPrice1"))
                clsReplicaHead.FTotal1 = ThatsNull(dtHead.Rows.Item(i).Item("FTotal1"))
                clsReplicaHead.FPrice2 = ThatsNull(dtHead.Rows.Item(i).Item("FPrice2"))
                clsReplicaHead.FTotal2 = ThatsNull(dtHead.Rows.Item(i).Item("FTotal2"))
                clsReplicaHead.FPrice3 = ThatsNull(dtHead.Rows.Item(i).Item("FPrice3"))
                clsReplicaHead.FTotal3 = ThatsNull(dtHead.Rows.Item(i).Item("FTotal3"))
                clsReplicaHead.FPrice4 = ThatsNull(dtHead.Rows.Item(i).Item("FPrice4"))
                clsReplicaHead.FTotal4 = ThatsNull(dtHead.Rows.Item(i).Item("FTotal4"))
                clsReplicaHead.SPrice1 = ThatsNull(dtHead.Rows.Item(i).Item("SPrice1"))
                clsReplicaHead.STotal1 = ThatsNull(dtHead.Rows.Item(i).Item("STotal1"))
                clsReplicaHead.SPrice2 = ThatsNull(dtHead.Rows.Item(i).Item("SPrice2"))
                clsReplicaHead.STotal2 = ThatsNull(dtHead.Rows.Item(i).Item("STotal2"))
                clsReplicaHead.SPrice3 = ThatsNull(dtHead.Rows.Item(i).Item("SPrice3"))
                clsReplicaHead.STotal3 = ThatsNull(dtHead.Rows.Item(i).Item("STotal3"))
                clsReplicaHead.SPrice4 = ThatsNull(dtHead.Rows.Item(i).Item("SPrice4"))
                clsReplicaHead.STotal4 = ThatsNull(dtHead.Rows.Item(i).Item("STotal4"))
                clsReplicaHead.ZPrice1 = ThatsNull(dtHead.Rows.Item(i).Item("ZPrice1"))
                clsReplicaHead.ZTotal1 = ThatsNull(dtHead.Rows.Item(i).Item("ZTotal1"))
                clsReplicaHead.ZPrice2 = ThatsNull(dtHead.Rows.Item(i).Item("ZPrice2"))
                clsReplicaHead.ZTotal2 = ThatsNull(dtHead.Rows.Item(i).Item("ZTotal2"))
                clsReplicaHead.ZPrice3 = ThatsNull(dtHead.Rows.Item(i).Item("ZPrice3"))
                clsReplicaHead.ZTotal3 = ThatsNull(dtHead.Rows.Item(i).Item("ZTotal3"))
                clsReplicaHead.ZPrice4 = ThatsNull(dtHead.Rows.Item(i).Item("ZPrice4"))
                clsReplicaHead.ZTotal4 = ThatsNull(dtHead.Rows.Item(i).Item("ZTotal4"))

                ' The eight Outline columns and the extra hStand1 and hStand2 columns are carried
                ' over so that the copied entry keeps the descriptive text as well as the amounts.
                clsReplicaHead.Outline1 = ThatsNull(dtHead.Rows.Item(i).Item("Outline1"))
                clsReplicaHead.Outline2 = ThatsNull(dtHead.Rows.Item(i).Item("Outline2"))
                clsReplicaHead.Outline3 = ThatsNull(dtHead.Rows.Item(i).Item("Outline3"))
                clsReplicaHead.Outline4 = ThatsNull(dtHead.Rows.Item(i).Item("Outline4"))
                clsReplicaHead.Outline5 = ThatsNull(dtHead.Rows.Item(i).Item("Outline5"))
                clsReplicaHead.Outline6 = ThatsNull(dtHead.Rows.Item(i).Item("Outline6"))
                clsReplicaHead.Outline7 = ThatsNull(dtHead.Rows.Item(i).Item("Outline7"))
                clsReplicaHead.Outline8 = ThatsNull(dtHead.Rows.Item(i).Item("Outline8"))
                clsReplicaHead.hStand1 = ThatsNull(dtHead.Rows.Item(i).Item("hStand1"))
                clsReplicaHead.hStand2 = ThatsNull(dtHead.Rows.Item(i).Item("hStand2"))

                clsReplicaHead.UserCode = ThatsNull(dtHead.Rows.Item(i).Item("UserCode"))
                clsReplicaHead.Reference = ThatsNull(dtHead.Rows.Item(i).Item("Reference"))

                clsReplicaHead.Makeday = ThatsNull(dtHead.Rows.Item(i).Item("Makeday"))
                clsReplicaHead.NewReCode = ThatsNull(dtHead.Rows.Item(i).Item("NewReCode"))
                clsReplicaHead.NewNowCode = ThatsNull(dtHead.Rows.Item(i).Item("NewNowCode"))
                ' ChangeFlg and 表示 are assigned without ThatsNull, so their column values reach
                ' the properties only through the late-bound conversion.
                clsReplicaHead.ChangeFlg = dtHead.Rows.Item(i).Item("ChangeFlg")
                clsReplicaHead.表示 = dtHead.Rows.Item(i).Item("表示")
                ' The UK and UG prices come in four numbered pairs and have no total columns,
                ' unlike the other price sets.
                clsReplicaHead.UKPrice1 = ThatsNull(dtHead.Rows.Item(i).Item("UKPrice1"))
                clsReplicaHead.UGPrice1 = ThatsNull(dtHead.Rows.Item(i).Item("UGPrice1"))
                clsReplicaHead.UKPrice2 = ThatsNull(dtHead.Rows.Item(i).Item("UKPrice2"))
                clsReplicaHead.UGPrice2 = ThatsNull(dtHead.Rows.Item(i).Item("UGPrice2"))
                clsReplicaHead.UKPrice3 = ThatsNull(dtHead.Rows.Item(i).Item("UKPrice3"))
                clsReplicaHead.UGPrice3 = ThatsNull(dtHead.Rows.Item(i).Item("UGPrice3"))
                clsReplicaHead.UKPrice4 = ThatsNull(dtHead.Rows.Item(i).Item("UKPrice4"))
                clsReplicaHead.UGPrice4 = ThatsNull(dtHead.Rows.Item(i).Item("UGPrice4"))

                ' The K price and total set is the last group copied. A column added to dtHead
                ' needs its own line in this block, or it is left out of the copy.
                clsReplicaHead.KPrice1 = ThatsNull(dtHead.Rows.Item(i).Item("KPrice1"))
                clsReplicaHead.KTotal1 = ThatsNull(dtHead.Rows.Item(i).Item("KTotal1"))
                clsReplicaHead.KPrice2 = ThatsNull(dtHead.Rows.Item(i).Item("KPrice2"))
                clsReplicaHead.KTotal2 = ThatsNull(dtHead.Rows.Item(i).Item("KTotal2"))
                clsReplicaHead.KPrice3 = ThatsNull(dtHead.Rows.Item(i).Item("KPrice3"))
                clsReplicaHead.KTotal3 = ThatsNull(dtHead.Rows.Item(i).Item("KTotal3"))
                clsReplicaHead.KPrice4 = ThatsNull(dtHead.Rows.Item(i).Item("KPrice4"))
                clsReplicaHead.KTotal4 = ThatsNull(dtHead.Rows.Item(i).Item("KTotal4"))

            End If
        Next

        ' The target ends positioned on its first entry, ready to be read from the start. When no
        ' row passed the filter, it is simply left empty by the earlier Clear.
        clsReplicaHead.MoveFirst()

    End Sub
End Class

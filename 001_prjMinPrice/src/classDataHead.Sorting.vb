' Keeps the rows of the in-memory table dtHead in order and writes them out to a database table.
' Sort orders rows by HeadNo and then ID, and SortID orders them by ID alone in either direction.
' Both move rows by exchanging their contents through SortSwap, then reset the shared navigation
' fields (mlCurrentPos, mlRemainPos, mbNoMatch) and clear bNeedSort. SaveWorkDB empties the target
' table and adds the current rows in their present order, so any sort done beforehand decides the
' order in which records are added. CheckCurrentPotion reports whether mlCurrentPos points at an
' existing row.
Partial Public Class classDataHead

    ''' <summary>
    ''' Copies a fixed list of columns by name into one record per dtHead row, inside an
    ''' AddLoopBegin/AddLoopEnd bracket. Each named column must exist in dtHead, or DataRow.Item
    ''' throws. An empty dtHead leaves the target table empty.
    ''' </summary>
    Friend Sub SaveWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim I As Long

        ' WHERE 1 matches every row, so the whole table is emptied before the rows are added
        ' again.
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")
        clsDb.AddLoopBegin(sTableName)
        For I = 0 To dtHead.Rows.Count - 1
            ' Each record follows the same order: it is opened with AddNew, filled by the AddData
            ' calls and closed with AddUpdate.
            clsDb.AddNew(sTableName)
            clsDb.AddData("HeadNo", dtHead.Rows(I).Item("HeadNo"))
            clsDb.AddData("ID", dtHead.Rows(I).Item("ID"))
            clsDb.AddData("Code", dtHead.Rows(I).Item("Code"))
            clsDb.AddData("ReCode", dtHead.Rows(I).Item("ReCode"))
            clsDb.AddData("NowCode", dtHead.Rows(I).Item("NowCode"))
            clsDb.AddData("Level0", dtHead.Rows(I).Item("Level0"))
            clsDb.AddData("Level1", dtHead.Rows(I).Item("Level1"))
            clsDb.AddData("Level2", dtHead.Rows(I).Item("Level2"))
            clsDb.AddData("Level3", dtHead.Rows(I).Item("Level3"))
            clsDb.AddData("hName", dtHead.Rows(I).Item("hName"))
            clsDb.AddData("hStand", dtHead.Rows(I).Item("hStand"))
            clsDb.AddData("hUnit", dtHead.Rows(I).Item("hUnit"))
            clsDb.AddData("Quantity1", dtHead.Rows(I).Item("Quantity1"))
            clsDb.AddData("Price1", dtHead.Rows(I).Item("Price1"))
            clsDb.AddData("Total1", dtHead.Rows(I).Item("Total1"))
            clsDb.AddData("Quantity2", dtHead.Rows(I).Item("Quantity2"))
            clsDb.AddData("Price2", dtHead.Rows(I).Item("Price2"))
            clsDb.AddData("Total2", dtHead.Rows(I).Item("Total2"))
            clsDb.AddData("Quantity3", dtHead.Rows(I).Item("Quantity3"))
            clsDb.AddData("Price3", dtHead.Rows(I).Item("Price3"))
            clsDb.AddData("Total3", dtHead.Rows(I).Item("Total3"))
            clsDb.AddData("Quantity4", dtHead.Rows(I).Item("Quantity4"))
            clsDb.AddData("Price4", dtHead.Rows(I).Item("Price4"))
            clsDb.AddData("Total4", dtHead.Rows(I).Item("Total4"))
            clsDb.AddData("FPrice1", dtHead.Rows(I).Item("FPrice1"))
            clsDb.AddData("FTotal1", dtHead.Rows(I).Item("FTotal1"))
            clsDb.AddData("FPrice2", dtHead.Rows(I).Item("FPrice2"))
            clsDb.AddData("FTotal2", dtHead.Rows(I).Item("FTotal2"))
            clsDb.AddData("FPrice3", dtHead.Rows(I).Item("FPrice3"))
            clsDb.AddData("FTotal3", dtHead.Rows(I).Item("FTotal3"))
            clsDb.AddData("FPrice4", dtHead.Rows(I).Item("FPrice4"))
            clsDb.AddData("FTotal4", dtHead.Rows(I).Item("FTotal4"))
            clsDb.AddData("SPrice1", dtHead.Rows(I).Item("SPrice1"))
            clsDb.AddData("STotal1", dtHead.Rows(I).Item("STotal1"))
            clsDb.AddData("SPrice2", dtHead.Rows(I).Item("SPrice2"))
            clsDb.AddData("STotal2", dtHead.Rows(I).Item("STotal2"))
            clsDb.AddData("SPrice3", dtHead.Rows(I).Item("SPrice3"))
            clsDb.AddData("STotal3", dtHead.Rows(I).Item("STotal3"))
            clsDb.AddData("SPrice4", dtHead.Rows(I).Item("SPrice4"))
            clsDb.AddData("STotal4", dtHead.Rows(I).Item("STotal4"))
            clsDb.AddData("ZPrice1", dtHead.Rows(I).Item("ZPrice1"))
            clsDb.AddData("ZTotal1", dtHead.Rows(I).Item("ZTotal1"))
            clsDb.AddData("ZPrice2", dtHead.Rows(I).Item("ZPrice2"))
            clsDb.AddData("ZTotal2", dtHead.Rows(I).Item("ZTotal2"))
            clsDb.AddData("ZPrice3", dtHead.Rows(I).Item("ZPrice3"))
            clsDb.AddData("ZTotal3", dtHead.Rows(I).Item("ZTotal3"))
            clsDb.AddData("ZPrice4", dtHead.Rows(I).Item("ZPrice4"))
            clsDb.AddData("ZTotal4", dtHead.Rows(I).Item("ZTotal4"))
            clsDb.AddData("Outline1", dtHead.Rows(I).Item("Outline1"))
            clsDb.AddData("Outline2", dtHead.Rows(I).Item("Outline2"))
            clsDb.AddData("Outline3", dtHead.Rows(I).Item("Outline3"))
            clsDb.AddData("Outline4", dtHead.Rows(I).Item("Outline4"))
            clsDb.AddData("Outline5", dtHead.Rows(I).Item("Outline5"))
            clsDb.AddData("Outline6", dtHead.Rows(I).Item("Outline6"))
            clsDb.AddData("Outline7", dtHead.Rows(I).Item("Outline7"))
            clsDb.AddData("Outline8", dtHead.Rows(I).Item("Outline8"))
            clsDb.AddData("hStand1", dtHead.Rows(I).Item("hStand1"))
            clsDb.AddData("hStand2", dtHead.Rows(I).Item("hStand2"))
            clsDb.AddData("UserCode", dtHead.Rows(I).Item("UserCode"))
            clsDb.AddData("Reference", dtHead.Rows(I).Item("Reference"))
            clsDb.AddData("Makeday", dtHead.Rows(I).Item("Makeday"))
            clsDb.AddData("NewReCode", dtHead.Rows(I).Item("NewReCode"))
            clsDb.AddData("NewNowCode", dtHead.Rows(I).Item("NewNowCode"))
            clsDb.AddData("ChangeFlg", dtHead.Rows(I).Item("ChangeFlg"))
            clsDb.AddData("表示", dtHead.Rows(I).Item("表示"))
            clsDb.AddData("UKPrice1", dtHead.Rows(I).Item("UKPrice1"))
            clsDb.AddData("UGPrice1", dtHead.Rows(I).Item("UGPrice1"))
            clsDb.AddData("UKPrice2", dtHead.Rows(I).Item("UKPrice2"))
            clsDb.AddData("UGPrice2", dtHead.Rows(I).Item("UGPrice2"))
            clsDb.AddData("UKPrice3", dtHead.Rows(I).Item("UKPrice3"))
            clsDb.AddData("UGPrice3", dtHead.Rows(I).Item("UGPrice3"))
            clsDb.AddData("UKPrice4", dtHead.Rows(I).Item("UKPrice4"))
            clsDb.AddData("UGPrice4", dtHead.Rows(I).Item("UGPrice4"))
            clsDb.AddData("KPrice1", dtHead.Rows(I).Item("KPrice1"))
            clsDb.AddData("KTotal1", dtHead.Rows(I).Item("KTotal1"))
            clsDb.AddData("KPrice2", dtHead.Rows(I).Item("KPrice2"))
            clsDb.AddData("KTotal2", dtHead.Rows(I).Item("KTotal2"))
            clsDb.AddData("KPrice3", dtHead.Rows(I).Item("KPrice3"))
            clsDb.AddData("KTotal3", dtHead.Rows(I).Item("KTotal3"))
            clsDb.AddData("KPrice4", dtHead.Rows(I).Item("KPrice4"))
            clsDb.AddData("KTotal4", dtHead.Rows(I).Item("KTotal4"))
            clsDb.AddUpdate()
        Next I
        ' Reached only after every row is added; if any AddData call throws, the loop is left
        ' before AddLoopEnd runs.
        clsDb.AddLoopEnd()
    End Sub

    Public Sub Sort()

        Dim iSort(,) As Integer
        Dim iSort2(2) As Integer
        Dim I As Long
        Dim J As Long
        Dim bMove As Boolean
        Dim l As Integer

        ' Zero or one row is already in order. This early exit also skips the reset of the
        ' position fields at the end.
        If dtHead.Rows.Count <= 1 Then Exit Sub

        ' Each entry holds HeadNo, ID and the row's original index, so the keys can be sorted
        ' before any row moves. CInt fails on values that cannot convert, such as DBNull.
        ReDim iSort(dtHead.Rows.Count - 1, 2)
        For I = 0 To dtHead.Rows.Count - 1
            iSort(I, 0) = CInt(dtHead.Rows(I).Item("HeadNo"))
            iSort(I, 1) = CInt(dtHead.Rows(I).Item("ID"))
            iSort(I, 2) = I
        Next I

        ' Bubble sort over the key array, making n full passes of adjacent comparisons and
        ' ordering by HeadNo, then by ID. The strict less-than means equal keys never swap, so
        ' rows with the same HeadNo and ID keep their original relative order.
        For I = 0 To dtHead.Rows.Count - 1
            For J = 1 To dtHead.Rows.Count - 1
                bMove = False
                If iSort(J, 0) < iSort(J - 1, 0) Then bMove = True
                If iSort(J, 0) = iSort(J - 1, 0) Then
                    If iSort(J, 1) < iSort(J - 1, 1) Then bMove = True
                End If
                If bMove Then
                    iSort2(0) = iSort(J, 0)
                    iSort2(1) = iSort(J, 1)
                    iSort2(2) = iSort(J, 2)
                    iSort(J, 0) = iSort(J - 1, 0)
                    iSort(J, 1) = iSort(J - 1, 1)
                    iSort(J, 2) = iSort(J - 1, 2)
                    iSort(J - 1, 0) = iSort2(0)
                    iSort(J - 1, 1) = iSort2(1)
                    iSort(J - 1, 2) = iSort2(2)
                End If
            Next J
        Next I

        For I = 0 To dtHead.Rows.Count - 1
            If I <> iSort(I, 2) Then
                SortSwap(I, iSort(I, 2))
                For J = 0 To dtHead.Rows.Count - 1
                    If iSort(J, 2) = I Then
                        iSort(J, 2) = iSort(I, 2)
                    End If
                Next J
            End If
        Next I

        ' The rows have moved, so the current position and the remaining-position markers go back
        ' to zero, and bNeedSort records that the table is now ordered.
        mlCurrentPos = 0
        For l = 0 To mlRemainPos.Length - 1
            mlRemainPos(l) = 0
        Next l
        mbNoMatch = True
        bNeedSort = False
    End Sub
    ' Sort by "ID" column
    Public Sub SortID(Optional ByVal bAsc As Boolean = True)
        Dim I As Long
        Dim J As Long
        Dim l As Integer

        If bAsc Then
            ' Sort with Bubble
            For I = 0 To dtHead.Rows.Count - 1
                For J = 1 To dtHead.Rows.Count - 1 - I
                    If dtHead.Rows(J).Item("ID") < dtHead.Rows(J - 1).Item("ID") Then
                        SortSwap(J, J - 1)
                    End If
                Next J
            Next I
        Else
            ' Sort with Bubble
            For I = 0 To dtHead.Rows.Count - 1
                For J = 1 To dtHead.Rows.Count - 1 - I
                    ' The greater-than comparison gives descending order; equal IDs are still
                    ' never swapped.
                    If dtHead.Rows(J).Item("ID") > dtHead.Rows(J - 1).Item("ID") Then
                        SortSwap(J, J - 1)
                    End If
                Next J
            Next I
        End If
        ' The same reset as in Sort, because the row indexes now refer to different records.
        mlCurrentPos = 0
        For l = 0 To mlRemainPos.Length - 1
            mlRemainPos(l) = 0
        Next l
        mbNoMatch = True
        bNeedSort = False
    End Sub
    ' Swap Data for sorting
    Private Sub SortSwap(ByVal lSwapPos1 As Long, ByVal lSwapPos2 As Long)
        Dim I As Integer
        Dim varTemp As Object

        For I = 0 To dtHead.Columns.Count - 1
            varTemp = dtHead.Rows(lSwapPos1).Item(I)
            dtHead.Rows(lSwapPos1).Item(I) = dtHead.Rows(lSwapPos2).Item(I)
            dtHead.Rows(lSwapPos2).Item(I) = varTemp
        Next I
    End Sub
    ''' <summary>
    ''' Returns True only when the table has rows and mlCurrentPos is a valid index from 0 to
    ''' Rows.Count - 1. With zero rows, the first check already returns False.
    ''' </summary>
    Private Function CheckCurrentPotion() As Boolean

        CheckCurrentPotion = True

        If dtHead.Rows.Count = 0 Then
            CheckCurrentPotion = False
            Exit Function
        End If

        If mlCurrentPos < 0 Or mlCurrentPos >= dtHead.Rows.Count Then
            CheckCurrentPotion = False
        End If

    End Function
End Class

''' <summary>
''' Keeps an in-memory list of records, each an ID, a Decimal Result and ten strings, in a growable
''' array with one cursor. Add, FindFirst, FindNext, MoveFirst and MoveNext place the cursor, and
''' the ID, Result and LclStr properties read or write the record under it, giving 0 or an empty
''' string and ignoring writes when the cursor is off the list. Sorting by ID is deferred: Add
''' raises a flag, and MoveFirst or a FindFirst from position 0 sorts first, which also puts the
''' cursor back at 0. LoadWorkDB and SaveWorkDB move the whole list from and to a table through
''' classHandleDatabase, and SaveFile writes it as CSV. In optional arguments, -999999 or "-999999"
''' means the argument was not given.
''' </summary>
Public Class classDataPublic
#Region "メンバー定義"
    ''' <summary>
    ''' A record is a Structure, so assigning one copies all its fields at once; SortSwap relies on
    ''' this.
    ''' </summary>
    Private Structure mtypePublic
        Dim ID As Integer
        Dim Result As Decimal
        Dim LclStr1 As String
        Dim LclStr2 As String
        Dim LclStr3 As String
        Dim LclStr4 As String
        Dim LclStr5 As String
        Dim LclStr6 As String
        Dim LclStr7 As String
        Dim LclStr8 As String
        Dim LclStr9 As String
        Dim LclStr10 As String
        ''' <summary>
        ''' Gives the slot empty strings instead of Nothing; Add and Clear call it on each new slot.
        ''' </summary>
        Friend Sub Init()
            ID = 0
            Result = 0
            LclStr1 = ""
            LclStr2 = ""
            LclStr3 = ""
            LclStr4 = ""
            LclStr5 = ""
            LclStr6 = ""
            LclStr7 = ""
            LclStr8 = ""
            LclStr9 = ""
            LclStr10 = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Always holds at least one slot, even when the list is empty, so mlPublicCount, not the array
    ''' length, gives the number of records.
    ''' </summary>
    Private mtPublic() As mtypePublic
    Private mlPublicCount As Integer = 0
    ''' <summary>
    ''' Can reach mlPublicCount or go past it after MoveNext or Delete; EOF checks for exactly that.
    ''' </summary>
    Private mlCurrentPos As Integer = 0
    Private mlRemainPos As Integer = 0
    Private mbNoMatch As Boolean = True
    Private mbEOF As Boolean = True
    ''' <summary>
    ''' Raised by Add and cleared by Sort and by the ID setter.
    ''' </summary>
    Private bNeedSort As Boolean = False
#End Region
    Public Sub New()
        Clear()
    End Sub
#Region "追加"
    ''' <summary>
    ''' Updates or appends a record. When nID is given and a record with that ID exists (FindFirst
    ''' may sort first), the cursor moves to it, the given fields overwrite it, and Add returns
    ''' True. Otherwise a blank slot is appended, takes nID if given, becomes current, and Add
    ''' returns False. Only LclStr1 to LclStr5 can be set here. For example, with IDs 3 and 5,
    ''' Add(5, 1.5D) updates the ID 5 record, while Add(7) appends at index 2.
    ''' </summary>
    Public Function Add(Optional ByVal nID As Integer = -999999, Optional ByVal cResult As Decimal = -999999, Optional ByVal sLclStr1 As String = "-999999", Optional ByVal sLclStr2 As String = "-999999", Optional ByVal sLclStr3 As String = "-999999", Optional ByVal sLclStr4 As String = "-999999", Optional ByVal sLclStr5 As String = "-999999") As Boolean

        Add = False
        If nID <> -999999 Then
            Add = FindFirst(nID)
        Else
            Add = False
        End If

        If Add = False Then
            ' On an empty list the count goes from 0 to 1, and the spare slot at index 0 is
            ' reused.
            mlPublicCount = mlPublicCount + 1
            ReDim Preserve mtPublic(mlPublicCount - 1)
            mtPublic(mlPublicCount - 1).Init()
            If nID <> -999999 Then
                mtPublic(mlPublicCount - 1).ID = nID
            End If
            ' Leaves the cursor on the new record, so that property setters called right after Add
            ' fill it in; LoadWorkDB and Replica depend on this.
            mlCurrentPos = mlPublicCount - 1
        End If

        If cResult <> -999999 Then
            mtPublic(mlCurrentPos).Result = cResult
        End If

        If sLclStr1 <> "-999999" Then
            mtPublic(mlCurrentPos).LclStr1 = sLclStr1
        End If
        If sLclStr2 <> "-999999" Then
            mtPublic(mlCurrentPos).LclStr2 = sLclStr2
        End If
        If sLclStr3 <> "-999999" Then
            mtPublic(mlCurrentPos).LclStr3 = sLclStr3
        End If
        If sLclStr4 <> "-999999" Then
            mtPublic(mlCurrentPos).LclStr4 = sLclStr4
        End If
        If sLclStr5 <> "-999999" Then
            mtPublic(mlCurrentPos).LclStr5 = sLclStr5
        End If

        mbNoMatch = Not Add
        ' Raised even when an existing record was only updated.
        bNeedSort = True

    End Function
#End Region
#Region "削除"
    ''' <summary>
    ''' Removes records whose ID lies in the inclusive range nIDBegin to nIDEnd, or exactly nIDBegin
    ''' when nIDEnd is omitted. The cursor index is not changed, so it may now name another record
    ''' or lie past the end.
    ''' </summary>
    Public Sub DeleteRange(ByVal nIDBegin As Integer, Optional ByVal nIDEnd As Integer = -999999)
        Dim lP As Integer

        If nIDEnd = -999999 Then
            nIDEnd = nIDBegin
        End If

        ' Walking from the end means every record that Delete shifts down has already been
        ' checked.
        For lP = mlPublicCount - 1 To 0 Step -1
            If mtPublic(lP).ID >= nIDBegin And mtPublic(lP).ID <= nIDEnd Then
                Delete(lP)
            End If
        Next

    End Sub
    Public Sub DeleteTarget(ByVal ParamArray nIDs() As Integer)
        Dim lP As Integer
        Dim lW As Integer
        Dim lOrigin As Long

        lOrigin = mlCurrentPos
        For lP = mlPublicCount - 1 To 0 Step -1
            For lW = 0 To nIDs.Length - 1
                If mtPublic(lP).ID = nIDs(lW) Then
                    Delete(lP)
                    ' The slot now holds the next record, which was already checked, or it no
                    ' longer exists if removing the last record shrank the array.
                    Exit For
                End If
            Next
        Next
        mlCurrentPos = lOrigin

    End Sub
    ''' <summary>
    ''' Removes the record at lDeletePos, or the current one when the argument is -1, by copying
    ''' each later record down one slot and then shrinking the array. For example, with three
    ''' records, Delete(1) copies slot 2 into slot 1 and leaves two records. The cursor is not
    ''' moved.
    ''' </summary>
    Public Sub Delete(Optional ByVal lDeletePos As Integer = -1)
        Dim lP As Integer

        If lDeletePos < 0 Then
            lDeletePos = mlCurrentPos
        End If

        For lP = lDeletePos + 1 To mlPublicCount - 1
            mtPublic(lP - 1).ID = mtPublic(lP).ID
            mtPublic(lP - 1).Result = mtPublic(lP).Result
            mtPublic(lP - 1).LclStr1 = mtPublic(lP).LclStr1
            mtPublic(lP - 1).LclStr2 = mtPublic(lP).LclStr2
            mtPublic(lP - 1).LclStr3 = mtPublic(lP).LclStr3
            mtPublic(lP - 1).LclStr4 = mtPublic(lP).LclStr4
            mtPublic(lP - 1).LclStr5 = mtPublic(lP).LclStr5
            mtPublic(lP - 1).LclStr6 = mtPublic(lP).LclStr6
            mtPublic(lP - 1).LclStr7 = mtPublic(lP).LclStr7
            mtPublic(lP - 1).LclStr8 = mtPublic(lP).LclStr8
            mtPublic(lP - 1).LclStr9 = mtPublic(lP).LclStr9
            mtPublic(lP - 1).LclStr10 = mtPublic(lP).LclStr10

        Next

        ' A position at or past the count shifts nothing, and this check then leaves the count and
        ' the array unchanged.
        If lDeletePos < mlPublicCount Then
            mlPublicCount = mlPublicCount - 1
            If mlPublicCount > 0 Then
                ReDim Preserve mtPublic(mlPublicCount - 1)
            Else
                ' Keeps one blank slot after the last record is removed, which is the same shape
                ' Clear leaves.
                mlPublicCount = 0
                ReDim mtPublic(0)
            End If
        End If

    End Sub
#End Region
#Region "検索"
    Public Sub MoveFirst()
        If bNeedSort = True Then
            Sort()
        End If
        mlCurrentPos = 0
    End Sub
    ''' <summary>
    ''' Has no bounds check; once the cursor passes the last record, EOF becomes True, which is what
    ''' ends a MoveFirst, Do Until EOF, MoveNext loop.
    ''' </summary>
    Public Sub MoveNext()
        mlCurrentPos = mlCurrentPos + 1
    End Sub
    ''' <summary>
    ''' Searches from lStartPos for the first record whose ID is in the inclusive range, moving the
    ''' cursor to it or leaving the cursor where it was. Because the list is sorted, matches come in
    ''' ID order: with IDs 1, 4, 4 and 9, FindFirst(4) stops at index 1, FindNext(4) at index 2, and
    ''' a third call returns False with the cursor left at 2.
    ''' </summary>
    Public Function FindFirst(ByVal nIDBegin As Integer, Optional ByVal nIDEnd As Integer = -999999, Optional ByVal lStartPos As Integer = 0) As Boolean
        Dim lP As Integer

        FindFirst = False
        If bNeedSort = True Then
            ' Sorts only on a search from the start, because Sort reorders the records and resets
            ' the cursor, which would break FindNext's continuation point.
            If lStartPos = 0 Then
                Sort()
            End If
        End If

        If nIDEnd = -999999 Then
            nIDEnd = nIDBegin
        End If

        For lP = lStartPos To mlPublicCount - 1
            If mtPublic(lP).ID >= nIDBegin And mtPublic(lP).ID <= nIDEnd Then
                mlCurrentPos = lP
                FindFirst = True
                Exit For
            End If
        Next

        mbNoMatch = Not FindFirst
        Return FindFirst

    End Function
    ''' <summary>
    ''' Continues from the slot after the cursor, so it belongs after a FindFirst over the same
    ''' range.
    ''' </summary>
    Public Function FindNext(ByVal nIDBegin As Integer, Optional ByVal nIDEnd As Integer = -999999) As Boolean
        FindNext = FindFirst(nIDBegin, nIDEnd, mlCurrentPos + 1)
    End Function
#End Region
    ''' <summary>
    ''' Keeps one blank slot so that index 0 always exists, and resets every cursor value and flag.
    ''' </summary>
    Public Sub Clear()
        ReDim mtPublic(0)
        mtPublic(0).Init()
        mlPublicCount = 0
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        mbEOF = True
        bNeedSort = False
    End Sub
    ''' <summary>
    ''' True only when the list has records and the cursor lies between 0 and mlPublicCount - 1;
    ''' every property accessor checks it first.
    ''' </summary>
    Private Function CheckCurrentPotion() As Boolean

        Dim bR As Boolean
        bR = True
        If mlPublicCount = 0 Then
            bR = False
        ElseIf mlCurrentPos < 0 Or mlCurrentPos >= mlPublicCount Then
            bR = False
        End If
        CheckCurrentPotion = bR

    End Function
    ''' <summary>
    ''' Setting an ID clears the pending-sort flag, so records created with Add() and then given an
    ''' ID, as LoadWorkDB does, keep their insertion order until Sort is called.
    ''' </summary>
    Public Property ID() As Integer '引数なし、返り値がIntegerのProperty ID
        Get '参照時の処理（値を取得）
            ID = 0
            If CheckCurrentPotion() = True Then
                ID = mtPublic(mlCurrentPos).ID
            End If
        End Get

        Set(ByVal value As Integer) '代入時の処理
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).ID = value
                bNeedSort = False
            End If
        End Set
    End Property
    Public Property Result() As Decimal
        Get '参照時の処理（値を取得）
            Result = 0
            If CheckCurrentPotion() = True Then
                Result = mtPublic(mlCurrentPos).Result
            End If
        End Get

        Set(ByVal value As Decimal) '代入時の処理
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).Result = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' LclStr1 to LclStr10 all follow the same pattern as Result, returning an empty string off the
    ''' list.
    ''' </summary>
    Public Property LclStr1() As String
        Get
            LclStr1 = ""
            If CheckCurrentPotion() = True Then
                LclStr1 = mtPublic(mlCurrentPos).LclStr1
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr1 = value
            End If
        End Set
    End Property
    Public Property LclStr2() As String
        Get
            LclStr2 = ""
            If CheckCurrentPotion() = True Then
                LclStr2 = mtPublic(mlCurrentPos).LclStr2
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr2 = value
            End If
        End Set
    End Property
    Public Property LclStr3() As String
        Get
            LclStr3 = ""
            If CheckCurrentPotion() = True Then
                LclStr3 = mtPublic(mlCurrentPos).LclStr3
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr3 = value
            End If
        End Set
    End Property
    Public Property LclStr4() As String
        Get
            LclStr4 = ""
            If CheckCurrentPotion() = True Then
                LclStr4 = mtPublic(mlCurrentPos).LclStr4
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr4 = value
            End If
        End Set
    End Property
    Public Property LclStr5() As String
        Get
            LclStr5 = ""
            If CheckCurrentPotion() = True Then
                LclStr5 = mtPublic(mlCurrentPos).LclStr5
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr5 = value
            End If
        End Set
    End Property
    Public Property LclStr6() As String
        Get
            LclStr6 = ""
            If CheckCurrentPotion() = True Then
                LclStr6 = mtPublic(mlCurrentPos).LclStr6
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr6 = value
            End If
        End Set
    End Property
    Public Property LclStr7() As String
        Get
            LclStr7 = ""
            If CheckCurrentPotion() = True Then
                LclStr7 = mtPublic(mlCurrentPos).LclStr7
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr7 = value
            End If
        End Set
    End Property
    Public Property LclStr8() As String
        Get
            LclStr8 = ""
            If CheckCurrentPotion() = True Then
                LclStr8 = mtPublic(mlCurrentPos).LclStr8
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr8 = value
            End If
        End Set
    End Property
    Public Property LclStr9() As String
        Get
            LclStr9 = ""
            If CheckCurrentPotion() = True Then
                LclStr9 = mtPublic(mlCurrentPos).LclStr9
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr9 = value
            End If
        End Set
    End Property
    Public Property LclStr10() As String
        Get
            LclStr10 = ""
            If CheckCurrentPotion() = True Then
                LclStr10 = mtPublic(mlCurrentPos).LclStr10
            End If
        End Get

        Set(ByVal value As String)
            If CheckCurrentPotion() = True Then
                mtPublic(mlCurrentPos).LclStr10 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only one saved index is kept, and Sort resets it to 0.
    ''' </summary>
    Public Sub RemainPos()
        mlRemainPos = mlCurrentPos
    End Sub
    ''' <summary>
    ''' Restores the saved index without checking it against the current count.
    ''' </summary>
    Public Sub ResumePos()
        mlCurrentPos = mlRemainPos
    End Sub
    ''' <summary>
    ''' Clears clsReplicaPublic, copies each record into it and then sorts it. Each copy goes in
    ''' through Add(ID), which reuses a target record with the same ID, so source records that share
    ''' an ID become one target record holding the values of the last of them.
    ''' </summary>
    Public Sub Replica(ByVal clsReplicaPublic As classDataPublic)

        Dim lP As Integer
        clsReplicaPublic.Clear()
        For lP = 0 To mlPublicCount - 1
            clsReplicaPublic.Add(mtPublic(lP).ID)
            clsReplicaPublic.Result = mtPublic(lP).Result
            clsReplicaPublic.LclStr1 = mtPublic(lP).LclStr1
            clsReplicaPublic.LclStr2 = mtPublic(lP).LclStr2
            clsReplicaPublic.LclStr3 = mtPublic(lP).LclStr3
            clsReplicaPublic.LclStr4 = mtPublic(lP).LclStr4
            clsReplicaPublic.LclStr5 = mtPublic(lP).LclStr5
            clsReplicaPublic.LclStr6 = mtPublic(lP).LclStr6
            clsReplicaPublic.LclStr7 = mtPublic(lP).LclStr7
            clsReplicaPublic.LclStr8 = mtPublic(lP).LclStr8
            clsReplicaPublic.LclStr9 = mtPublic(lP).LclStr9
            clsReplicaPublic.LclStr10 = mtPublic(lP).LclStr10
        Next
        clsReplicaPublic.Sort()

    End Sub
    ''' <summary>
    ''' Bubble sort on ascending ID: each pass swaps neighbours that are out of order, and equal IDs
    ''' are never swapped, so they keep their relative order. For example, IDs 3, 1, 2 become 1, 3,
    ''' 2 and then 1, 2, 3 within the first pass. Afterwards the cursor and saved index are 0 and
    ''' NoMatch is True.
    ''' </summary>
    Public Sub Sort()
        Dim lP As Integer
        Dim lW As Integer
        For lP = 0 To mlPublicCount - 1
            For lW = 1 To mlPublicCount - 1
                If mtPublic(lW).ID < mtPublic(lW - 1).ID Then
                    SortSwap(lW, lW - 1)
                End If
            Next
        Next
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        bNeedSort = False
    End Sub
    Private Sub SortSwap(ByVal lSwapPos1 As Integer, ByVal lSwapPos2 As Integer)

        Dim Wktype As mtypePublic

        '一時退避
        Wktype = mtPublic(lSwapPos1)
        '入れ替え
        mtPublic(lSwapPos1) = mtPublic(lSwapPos2)
        mtPublic(lSwapPos2) = Wktype

    End Sub
#Region "プロパティー"
    Public ReadOnly Property Count() As Long
        Get
            Return mlPublicCount
        End Get
    End Property
    Public ReadOnly Property EOF() As Boolean
        Get
            ' On an empty list this is True at cursor 0, since 0 > -1.
            Return mlCurrentPos > mlPublicCount - 1
        End Get
    End Property
    Public ReadOnly Property NoMatch() As Boolean
        Get
            Return mbNoMatch
        End Get
    End Property
    Public Property CurrentPos() As Integer
        Get
            Return mlCurrentPos
        End Get
        Set(ByVal value As Integer)
            ' The new value is stored when the cursor is on the list or the value is a valid index;
            ' otherwise the assignment is ignored.
            If CheckCurrentPotion() OrElse (value >= 0 AndAlso value < mlPublicCount) Then
                ' For example, with five records and the cursor at 2, setting 10 is stored because
                ' the current cursor is valid, and EOF then reads True.
                mlCurrentPos = value
            End If
        End Set
    End Property

#End Region
#Region "DB処理"
    ''' <summary>
    ''' Brackets the name and doubles any ] inside it, so a]b becomes [a]]b]; a name given in brackets
    ''' ("[Public]", as the callers pass it) is kept as it is.
    ''' </summary>
    Private Shared Function QuoteTableName(ByVal sTableName As String) As String
        If Left(sTableName, 1) = "[" Then Return sTableName
        Return "[" & Replace(sTableName, "]", "]]") & "]"
    End Function
    ''' <summary>
    ''' Rebuilds the list from the table's rows, appending each one with Add() and filling it
    ''' through the setters, then deletes the table's rows, so the data lives only in memory until
    ''' SaveWorkDB writes it back.
    ''' </summary>
    Friend Sub LoadWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim lP As Integer

        Clear()
        Using dtWork As DataTable = clsDb.DataTable("SELECT * FROM " & QuoteTableName(sTableName))
            ' A missing or empty result leaves the list empty, but the table is still cleared
            ' below.
            If dtWork IsNot Nothing AndAlso dtWork.Rows.Count > 0 Then
                For lP = 0 To dtWork.Rows.Count - 1
                    Add()
                    ID = ThatsNullNum(dtWork.Rows(lP).Item("ID"), 0)
                    Result = ThatsNullNum(dtWork.Rows(lP).Item("Result"), 0)
                    LclStr1 = ThatsNull(dtWork.Rows(lP).Item("LclStr1"))
                    LclStr2 = ThatsNull(dtWork.Rows(lP).Item("LclStr2"))
                    LclStr3 = ThatsNull(dtWork.Rows(lP).Item("LclStr3"))
                    LclStr4 = ThatsNull(dtWork.Rows(lP).Item("LclStr4"))
                    LclStr5 = ThatsNull(dtWork.Rows(lP).Item("LclStr5"))
                    LclStr6 = ThatsNull(dtWork.Rows(lP).Item("LclStr6"))
                    LclStr7 = ThatsNull(dtWork.Rows(lP).Item("LclStr7"))
                    LclStr8 = ThatsNull(dtWork.Rows(lP).Item("LclStr8"))
                    LclStr9 = ThatsNull(dtWork.Rows(lP).Item("LclStr9"))
                    LclStr10 = ThatsNull(dtWork.Rows(lP).Item("LclStr10"))
                Next
            End If
        End Using

        clsDb.Execute("DELETE FROM " & QuoteTableName(sTableName) & " WHERE 1")

    End Sub
    ''' <summary>
    ''' Deletes the table's rows, then writes the records in their current array order, without
    ''' sorting, through AddLoopBegin, AddNew, AddData for each column, AddUpdate and AddLoopEnd.
    ''' Only the DELETE statement uses QuoteTableName.
    ''' </summary>
    Friend Sub SaveWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim lP As Integer

        clsDb.Execute("DELETE FROM " & QuoteTableName(sTableName) & " WHERE 1")
        clsDb.AddLoopBegin(sTableName)
        For lP = 0 To mlPublicCount - 1
            clsDb.AddNew(sTableName)
            clsDb.AddData("ID", mtPublic(lP).ID)
            clsDb.AddData("Result", mtPublic(lP).Result)
            clsDb.AddData("LclStr1", mtPublic(lP).LclStr1)
            clsDb.AddData("LclStr2", mtPublic(lP).LclStr2)
            clsDb.AddData("LclStr3", mtPublic(lP).LclStr3)
            clsDb.AddData("LclStr4", mtPublic(lP).LclStr4)
            clsDb.AddData("LclStr5", mtPublic(lP).LclStr5)
            clsDb.AddData("LclStr6", mtPublic(lP).LclStr6)
            clsDb.AddData("LclStr7", mtPublic(lP).LclStr7)
            clsDb.AddData("LclStr8", mtPublic(lP).LclStr8)
            clsDb.AddData("LclStr9", mtPublic(lP).LclStr9)
            clsDb.AddData("LclStr10", mtPublic(lP).LclStr10)
            clsDb.AddUpdate()
        Next
        clsDb.AddLoopEnd()

    End Sub
#End Region
    ''' <summary>
    ''' Writes clsPublic.csv to the desktop, replacing any earlier file. A string holding a comma or
    ''' a double quote is quoted; a line break inside a string still splits the row. Every line ends
    ''' with a trailing comma.
    ''' </summary>
    Public Sub SaveFile()
        Dim sFilePath As String
        Dim sData As String
        Dim lP As Integer

        sFilePath = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        sFilePath = AddYenMark(sFilePath) & "clsPublic.csv"

        sData = ""
        sData = ""
        sData = sData & "ID" & "," 'データの切れ目にカンマ
        sData = sData & "Result" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr1" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr2" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr3" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr4" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr5" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr6" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr7" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr8" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr9" & "," 'データの切れ目にカンマ
        sData = sData & "LclStr10" & "," 'データの切れ目にカンマ
        sData = sData & vbCrLf '改行
        '書き込むファイルが既に存在している場合は、上書きする
        My.Computer.FileSystem.WriteAllText(sFilePath, sData, False)

        ' Appends one line per record, in array order, with a separate WriteAllText call for each;
        ' only the strings pass through CsvField.
        For lP = 0 To mlPublicCount - 1
            sData = ""
            sData = sData & mtPublic(lP).ID & "," 'データの切れ目にカンマ
            sData = sData & mtPublic(lP).Result & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr1) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr2) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr3) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr4) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr5) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr6) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr7) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr8) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr9) & "," 'データの切れ目にカンマ
            sData = sData & CsvField(mtPublic(lP).LclStr10) & "," 'データの切れ目にカンマ
            sData = sData & vbCrLf '改行
            My.Computer.FileSystem.WriteAllText(sFilePath, sData, True)
        Next
    End Sub
End Class

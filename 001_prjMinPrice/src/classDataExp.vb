''' <summary>
''' Holds an in-memory list of records keyed by four integers, with a cursor that the properties
''' read and write, so a record is always reached by first moving the cursor with Add, FindFirst,
''' FindNext, MoveFirst, MoveNext or CurrentPos. Add and FindFirst treat -999999 as "any value", and
''' the list is bubble-sorted by Big, Mdl, Sml, Kind when the pending-sort flag is set and a search
''' from the start or MoveFirst runs. Sorting resets the cursor, the remembered position and
''' NoMatch, so positions taken before a sort no longer point at the same record. Records can be
''' copied into another instance, loaded from a work table, or written back to one.
''' </summary>
Public Class classDataExp

#Region "私有構造体"
    ''' <summary>
    ''' One record: four integer keys that drive searching and sorting, three decimal amounts, and
    ''' six free strings.
    ''' </summary>
    Private Structure mtypeExp
        Dim Big As Integer
        Dim Mdl As Integer
        Dim Sml As Integer
        Dim Kind As Integer
        Dim Result As Decimal
        Dim Total As Decimal
        Dim Move As Decimal
        Dim LclStr1 As String
        Dim LclStr2 As String
        Dim LclStr3 As String
        Dim LclStr4 As String
        Dim LclStr5 As String
        Dim LclStr6 As String

        ''' <summary>
        ''' Zeroes every field and empties the strings, so a slot added by ReDim Preserve starts
        ''' with no leftover values.
        ''' </summary>
        Friend Sub Init()
            Big = 0
            Mdl = 0
            Sml = 0
            Kind = 0
            Result = Decimal.Zero
            Total = Decimal.Zero
            Move = Decimal.Zero
            LclStr1 = ""
            LclStr2 = ""
            LclStr3 = ""
            LclStr4 = ""
            LclStr5 = ""
            LclStr6 = ""
        End Sub
    End Structure
#End Region

#Region "プライベート変数"
    ''' <summary>
    ''' Only indices 0 to mlExpCount - 1 hold records; the array keeps one slot even when empty, so
    ''' its length is not the count.
    ''' </summary>
    Private mtExp() As mtypeExp
    Private mlExpCount As Integer = 0
    ''' <summary>
    ''' Cursor shared by every property, Delete, FindNext and EOF; it may point past the end after
    ''' MoveNext.
    ''' </summary>
    Private mlCurrentPos As Integer = 0
    Private mlRemainPos As Integer = 0
    ''' <summary>
    ''' Result of the last search, exposed through NoMatch and used by DeleteRange to stop its loop.
    ''' </summary>
    Private mbNoMatch As Boolean = True
    Private mbEOF As Boolean = True
    ''' <summary>
    ''' Set by Add and cleared by Sort and by the Big, Mdl and Sml setters; MoveFirst and FindFirst
    ''' from position 0 sort only while it is set.
    ''' </summary>
    Private bNeedSort As Boolean = False
#End Region

#Region "コンストラクタ"
    Public Sub New()
        '初期化
        Me.Clear()
    End Sub
#End Region

#Region "パブリックメソッド"
    '================================================================
    '機能: 追加
    '引数: 
    '       Big :     大
    '       Mdl :     中
    '       Sml :     小
    '       Kind:     区分
    '戻値: 条件を満たす要素が既にあればTrue、無ければFalse
    '================================================================
    Public Function Add(Optional ByVal nBig As Integer = -999999, _
     Optional ByVal nMdl As Integer = -999999, _
     Optional ByVal nSml As Integer = -999999, _
     Optional ByVal nKind As Integer = -999999) As Boolean
        ' A search runs only when at least one key is given, so Add() with no arguments always
        ' appends a new zeroed record.
        Dim bMatch As Boolean = False

        If (nBig <> -999999) Or (nMdl <> -999999) Or (nSml <> -999999) Or (nKind <> -999999) Then
            ' FindFirst may sort first, and on a match it leaves the cursor on the existing record
            ' so the caller's property writes update that record instead of a new one.
            bMatch = Me.FindFirst(nBig, nMdl, nSml, nKind)
        Else
            bMatch = False
        End If

        If bMatch = False Then
            mlExpCount = mlExpCount + 1
            ' Example: with 2 records the count becomes 3 and the array is resized to indices
            ' 0..2, keeping the old records.
            ReDim Preserve mtExp(mlExpCount - 1)
            mtExp(mlExpCount - 1).Init()
            ' Omitted keys stay at 0 from Init rather than keeping the -999999 marker.
            If nBig <> -999999 Then
                mtExp(mlExpCount - 1).Big = nBig
            End If
            If nMdl <> -999999 Then
                mtExp(mlExpCount - 1).Mdl = nMdl
            End If
            If nSml <> -999999 Then
                mtExp(mlExpCount - 1).Sml = nSml
            End If
            If nKind <> -999999 Then
                mtExp(mlExpCount - 1).Kind = nKind
            End If
            ' Moving the cursor to the new record lets callers fill it through the properties
            ' right after Add.
            mlCurrentPos = mlExpCount - 1
        End If

        ' NoMatch is True after an append and False when an existing record was found.
        Me.mbNoMatch = Not bMatch
        ' Set even when nothing was appended, so the next MoveFirst or search from position 0
        ' sorts again.
        Me.bNeedSort = True
        Return bMatch
    End Function

    '================================================================
    '機能: 条件一致する要素を削除する
    '引数: 
    '       Big :     大
    '       Mdl :     中
    '       Sml :     小
    '       Kind:     区分
    '戻値: 無し
    '================================================================
    Public Sub DeleteRange(Optional ByVal nBig As Integer = -999999, _
     Optional ByVal nMdl As Integer = -999999, _
     Optional ByVal nSml As Integer = -999999, _
     Optional ByVal nKind As Integer = -999999)
        ' The cursor is saved because each FindFirst moves it to the record being deleted.
        Dim lCurrentPos As Integer = mlCurrentPos
        ' Keys work as in FindFirst, so calling with no arguments matches every record and empties
        ' the list.
        FindFirst(nBig, nMdl, nSml, nKind)
        Do Until (Me.NoMatch = True)
            Me.Delete()
            ' Each search restarts at 0 because Delete shifts the following records down into the
            ' freed index.
            FindFirst(nBig, nMdl, nSml, nKind)
        Loop
        ' The saved index is restored as a number, so after earlier records are removed it refers
        ' to whichever record now sits there.
        mlCurrentPos = lCurrentPos
    End Sub

    '================================================================
    '機能: 削除
    '引数: 
    '       DeletePos :削除する要素位置
    '         省略または-1　の場合はCurrentPosの位置を削除する
    '戻値: 無し
    '================================================================
    Public Sub Delete(Optional ByVal lDeletePos As Integer = -1)
        Dim Cnt As Integer

        ' Any negative argument, including the default -1, means the record under the cursor.
        If lDeletePos < 0 Then
            lDeletePos = mlCurrentPos
        End If

        ' Shifts each later record down by one, field by field. Example: with 3 records and
        ' position 0, record 1 moves to 0 and record 2 moves to 1.
        For Cnt = lDeletePos + 1 To mlExpCount - 1
            mtExp(Cnt - 1).Big = mtExp(Cnt).Big
            mtExp(Cnt - 1).Mdl = mtExp(Cnt).Mdl
            mtExp(Cnt - 1).Sml = mtExp(Cnt).Sml
            mtExp(Cnt - 1).Kind = mtExp(Cnt).Kind
            mtExp(Cnt - 1).Result = mtExp(Cnt).Result
            mtExp(Cnt - 1).Total = mtExp(Cnt).Total
            mtExp(Cnt - 1).Move = mtExp(Cnt).Move
            mtExp(Cnt - 1).LclStr1 = mtExp(Cnt).LclStr1
            mtExp(Cnt - 1).LclStr2 = mtExp(Cnt).LclStr2
            mtExp(Cnt - 1).LclStr3 = mtExp(Cnt).LclStr3
            mtExp(Cnt - 1).LclStr4 = mtExp(Cnt).LclStr4
            mtExp(Cnt - 1).LclStr5 = mtExp(Cnt).LclStr5
            mtExp(Cnt - 1).LclStr6 = mtExp(Cnt).LclStr6
        Next

        ' The count drops only for an index inside the list; the copy loop above runs no passes
        ' for an index at or past the end.
        If lDeletePos < mlExpCount Then
            mlExpCount = mlExpCount - 1
            If mlExpCount > 0 Then
                ReDim Preserve mtExp(mlExpCount - 1)
            Else
                mlExpCount = 0
                ' The array is never shrunk to nothing; one zeroed-by-default slot remains while
                ' the count is 0.
                ReDim mtExp(0)
            End If
        End If
    End Sub

    '================================================================
    '機能: 先頭に移動
    '引数: 無し
    '戻値: 無し
    '================================================================
    Public Sub MoveFirst()
        ' Sorting resets the cursor anyway, and setting it to 0 below starts iteration at the
        ' lowest key order.
        If bNeedSort Then
            '順序が前回とかわったため、ソートする
            Me.Sort()
        End If
        mlCurrentPos = 0
    End Sub

    '================================================================
    '機能: 移動
    '引数: 無し
    '戻値: 無し
    '================================================================
    Public Sub MoveNext()
        ' No bound check here; callers loop until EOF turns True once the cursor passes the last
        ' record.
        mlCurrentPos = mlCurrentPos + 1
    End Sub

    '================================================================
    '機能: 条件を満たす要素を検索し、最初に見つかった要素に移動する
    '引数: 
    '       Big :     大
    '       Mdl :     中
    '       Sml :     小
    '       Kind:     区分
    '       StartPos: 検索開始位置
    '戻値: 条件を満たす要素が見つかればTrue、無ければFalse
    '================================================================
    Public Function FindFirst(Optional ByVal Big As Integer = -999999, _
        Optional ByVal Mdl As Integer = -999999, _
        Optional ByVal Sml As Integer = -999999, _
        Optional ByVal Kind As Integer = -999999, _
        Optional ByVal lStartPos As Integer = 0) As Boolean
        Dim bFind As Boolean = False
        Dim bMatch As Boolean = False
        Dim lCnt As Integer

        ' A continued search (FindNext) starts above 0 and never sorts, so the order and positions
        ' found so far stay valid between calls.
        If bNeedSort And lStartPos = 0 Then
            '順序が前回とかわったため、ソートする
            Me.Sort()
        End If

        ' Each given key must be equal to the record's value (all conditions ANDed); a key left at
        ' -999999 matches anything.
        For lCnt = lStartPos To mlExpCount - 1
            bMatch = False
            If Big <> -999999 Then
                If mtExp(lCnt).Big = Big Then
                    bMatch = True
                End If
            Else
                bMatch = True
            End If
            If bMatch Then
                bMatch = False
                If Mdl <> -999999 Then
                    If mtExp(lCnt).Mdl = Mdl Then
                        bMatch = True
                    End If
                Else
                    bMatch = True
                End If
            End If
            If bMatch Then
                bMatch = False
                If Sml <> -999999 Then
                    If mtExp(lCnt).Sml = Sml Then
                        bMatch = True
                    End If
                Else
                    bMatch = True
                End If
            End If
            If bMatch Then
                bMatch = False
                If Kind <> -999999 Then
                    If mtExp(lCnt).Kind = Kind Then
                        bMatch = True
                    End If
                Else
                    bMatch = True
                End If
            End If

            ' The first match wins and the cursor moves to it; when nothing matches the cursor
            ' keeps its old position.
            If bMatch Then
                mlCurrentPos = lCnt
                bFind = True
                Exit For
            End If
        Next

        ' Example: with records (1,2,0,0) and (1,3,0,0), FindFirst(1) stops at 0, FindNext(1) at
        ' 1, and a further FindNext starts at 2, runs no passes and sets NoMatch.
        mbNoMatch = Not bFind

        FindFirst = bFind
    End Function

    '================================================================
    '機能: 条件を満たす要素を検索し、次に見つかった要素に移動する
    '引数: 
    '       Big :     大
    '       Mdl :     中
    '       Sml :     小
    '       Kind:     区分
    '戻値: 条件を満たす要素が見つかればTrue、無ければFalse
    '================================================================
    Public Function FindNext(Optional ByVal Big As Integer = -999999, _
        Optional ByVal Mdl As Integer = -999999, _
        Optional ByVal Sml As Integer = -999999, _
        Optional ByVal Kind As Integer = -999999) As Boolean
        ' Searches from the record after the cursor, so a FindFirst with the same keys must come
        ' first to set the starting point.
        FindNext = FindFirst(Big, Mdl, Sml, Kind, mlCurrentPos + 1)
    End Function

    '================================================================
    '機能: クリア
    '引数: 
    '戻値: 無し
    '================================================================
    Public Sub Clear()
        ' Leaves one initialised slot at index 0, matching the state Delete leaves when the last
        ' record is removed.
        ReDim mtExp(0)
        mtExp(0).Init()
        mlExpCount = 0
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        mbEOF = True
        bNeedSort = False
    End Sub
#End Region

#Region "プロパティ"
    '================================================================
    '機能: 現在の要素位置が有効か判定する
    '引数: 
    '戻値: 有効ならTrue、無効ならFalse
    '================================================================
    Private Function CheckCurrentPotion() As Boolean
        ' Valid means the list is not empty and 0 <= cursor < count; the getters and setters use
        ' this check before indexing the array.
        CheckCurrentPotion = True
        If mlExpCount = 0 Then
            CheckCurrentPotion = False
        ElseIf (mlCurrentPos < 0 Or mlCurrentPos >= mlExpCount) Then
            CheckCurrentPotion = False
        End If
    End Function

    Public Property Big() As Integer
        Get
            ' With no valid cursor the getter returns 0 instead of raising, and the setter ignores
            ' the value.
            Big = 0
            If CheckCurrentPotion() Then
                Big = mtExp(mlCurrentPos).Big
            End If
        End Get
        Set(ByVal Value As Integer)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).Big = Value
                ' Changing a key here clears the pending-sort flag, so the edited record keeps its
                ' position until the next Add.
                Me.bNeedSort = False
            End If
        End Set
    End Property

    Public Property Mdl() As Integer
        Get
            Mdl = 0
            If CheckCurrentPotion() Then
                Mdl = mtExp(mlCurrentPos).Mdl
            End If
        End Get
        Set(ByVal Value As Integer)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).Mdl = Value
                Me.bNeedSort = False
            End If
        End Set
    End Property

    Public Property Sml() As Integer
        Get
            Sml = 0
            If CheckCurrentPotion() Then
                Sml = mtExp(mlCurrentPos).Sml
            End If
        End Get
        Set(ByVal Value As Integer)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).Sml = Value
                Me.bNeedSort = False
            End If

        End Set
    End Property

    Public Property Kind() As Integer
        Get
            Kind = 0
            If CheckCurrentPotion() Then
                Kind = mtExp(mlCurrentPos).Kind
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Unlike Big, Mdl and Sml, setting Kind leaves the pending-sort flag unchanged.
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).Kind = Value
            End If
        End Set
    End Property

    Public Property Result() As Decimal
        Get
            ' Each value property follows the same pattern: a default (zero or empty string) when
            ' the cursor is invalid, and writes ignored.
            Result = Decimal.Zero
            If CheckCurrentPotion() Then
                Result = mtExp(mlCurrentPos).Result
            End If
        End Get
        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).Result = Value
            End If
        End Set
    End Property

    Public Property Total() As Decimal
        Get
            Total = Decimal.Zero
            If CheckCurrentPotion() Then
                Total = mtExp(mlCurrentPos).Total
            End If
        End Get
        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).Total = Value
            End If
        End Set
    End Property

    Public Property Move() As Decimal
        Get
            Move = Decimal.Zero
            If CheckCurrentPotion() Then
                Move = mtExp(mlCurrentPos).Move
            End If
        End Get
        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).Move = Value
            End If
        End Set
    End Property

    Public Property LclStr1() As String
        Get
            LclStr1 = ""
            If CheckCurrentPotion() Then
                LclStr1 = mtExp(mlCurrentPos).LclStr1
            End If
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).LclStr1 = Value
            End If
        End Set
    End Property

    Public Property LclStr2() As String
        Get
            LclStr2 = ""
            If CheckCurrentPotion() Then
                LclStr2 = mtExp(mlCurrentPos).LclStr2
            End If
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).LclStr2 = Value
            End If
        End Set
    End Property

    Public Property LclStr3() As String
        Get
            LclStr3 = ""
            If CheckCurrentPotion() Then
                LclStr3 = mtExp(mlCurrentPos).LclStr3
            End If
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).LclStr3 = Value
            End If
        End Set
    End Property

    Public Property LclStr4() As String
        Get
            LclStr4 = ""
            If CheckCurrentPotion() Then
                LclStr4 = mtExp(mlCurrentPos).LclStr4
            End If
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).LclStr4 = Value
            End If
        End Set
    End Property

    Public Property LclStr5() As String
        Get
            LclStr5 = ""
            If CheckCurrentPotion() Then
                LclStr5 = mtExp(mlCurrentPos).LclStr5
            End If
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).LclStr5 = Value
            End If
        End Set
    End Property

    Public Property LclStr6() As String
        Get
            LclStr6 = ""
            If CheckCurrentPotion() Then
                LclStr6 = mtExp(mlCurrentPos).LclStr6
            End If
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                mtExp(mlCurrentPos).LclStr6 = Value
            End If
        End Set
    End Property
#End Region

#Region "機能: 現在ポインタを記憶する"
    '================================================================
    '機能: 現在ポインタを記憶する
    '引数: 無し
    '戻値: 無し
    '================================================================
    Public Sub RemainPos()
        ' Sort resets the remembered position to 0, so a MoveFirst or FindFirst that sorts between
        ' RemainPos and ResumePos sends ResumePos back to the first record.
        mlRemainPos = mlCurrentPos
    End Sub
#End Region

#Region "機能:記憶した現在ポインタに移動する"
    '================================================================
    '機能:記憶した現在ポインタに移動する
    '引数: 無し
    '戻値: 無し
    '================================================================
    Public Sub ResumePos()
        ' The restored index is not checked; an index that is no longer valid makes the properties
        ' return defaults.
        mlCurrentPos = mlRemainPos
    End Sub
#End Region

#Region "機能 clsReplicaExpにコピーする"
    '================================================================
    '機能 clsReplicaExpにコピーする
    '引数: 
    '       clsReplicaExp: コピー先
    '戻値: 無し
    '================================================================
    Public Sub Replica(ByVal clsReplicaExp As classDataExp)
        Dim Cnt As Integer

        ' The target is emptied first, so afterwards it holds only records from this list.
        clsReplicaExp.Clear()

        For Cnt = 0 To mlExpCount - 1
            ' All four keys are passed, so the target's Add searches before appending; a source
            ' record whose keys match one already copied is not appended, and the assignments
            ' below overwrite that earlier copy.
            clsReplicaExp.Add( _
             mtExp(Cnt).Big, _
             mtExp(Cnt).Mdl, _
             mtExp(Cnt).Sml, _
             mtExp(Cnt).Kind)

            ' These writes land on the record the target's cursor was left on by Add, whether
            ' newly appended or matched.
            clsReplicaExp.Result = mtExp(Cnt).Result
            clsReplicaExp.Total = mtExp(Cnt).Total
            clsReplicaExp.Move = mtExp(Cnt).Move
            clsReplicaExp.LclStr1 = mtExp(Cnt).LclStr1
            clsReplicaExp.LclStr2 = mtExp(Cnt).LclStr2
            clsReplicaExp.LclStr3 = mtExp(Cnt).LclStr3
            clsReplicaExp.LclStr4 = mtExp(Cnt).LclStr4
            clsReplicaExp.LclStr5 = mtExp(Cnt).LclStr5
            clsReplicaExp.LclStr6 = mtExp(Cnt).LclStr6
        Next
    End Sub
#End Region

#Region  "機能: ソート Big Mdl Sml Kind の順にソート"
    '================================================================
    '機能: ソート Big Mdl Sml Kind の順にソート
    '引数: 
    '戻値: 無し
    '================================================================
    Public Sub Sort()
        Dim lOuter As Integer
        Dim lInner As Integer

        ' Bubble sort in ascending order on Big, then Mdl, Sml and Kind; records swap only when
        ' strictly smaller, so equal keys keep their relative order. Example:
        ' (2,0,0,0),(1,5,0,0),(1,3,0,0) becomes (1,3,0,0),(1,5,0,0),(2,0,0,0).
        For lOuter = 0 To mlExpCount - 1
            For lInner = 1 To mlExpCount - 1 - lOuter
                If mtExp(lInner).Big < mtExp(lInner - 1).Big Then
                    Call SortSwap(lInner, lInner - 1)
                ElseIf mtExp(lInner).Big = mtExp(lInner - 1).Big Then
                    If mtExp(lInner).Mdl < mtExp(lInner - 1).Mdl Then
                        Call SortSwap(lInner, lInner - 1)
                    ElseIf mtExp(lInner).Mdl = mtExp(lInner - 1).Mdl Then
                        If mtExp(lInner).Sml < mtExp(lInner - 1).Sml Then
                            Call SortSwap(lInner, lInner - 1)
                        ElseIf mtExp(lInner).Sml = mtExp(lInner - 1).Sml Then
                            If mtExp(lInner).Kind < mtExp(lInner - 1).Kind Then
                                Call SortSwap(lInner, lInner - 1)
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' Positions taken before the reorder no longer refer to the same records, so the cursor,
        ' remembered position and NoMatch are reset.
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        bNeedSort = False
    End Sub

    Private Sub SortSwap(ByVal lSwapPos1 As Integer, ByVal lSwapPos2 As Integer)
        ' The structure is a value type, so these assignments copy whole records, string
        ' references included.
        Dim tmpExp As mtypeExp

        tmpExp = mtExp(lSwapPos1)
        mtExp(lSwapPos1) = mtExp(lSwapPos2)
        mtExp(lSwapPos2) = tmpExp
    End Sub
#End Region

#Region "機能:データ数の取得"
    '================================================================
    '機能:データ数の取得
    '引数: 無し
    '戻値: データ数
    '================================================================
    Public ReadOnly Property Count() As Integer
        Get
            ' Logical record count, which can differ from the array length (one slot remains when
            ' empty).
            Count = mlExpCount
        End Get
    End Property
#End Region

#Region "機能:EOF状態の取得"
    '================================================================
    '機能:EOF状態の取得
    '引数: 無し
    '戻値: EOF状態を返す
    '================================================================
    Public ReadOnly Property EOF() As Boolean
        Get
            ' True once the cursor has passed the last record, and also for an empty list where
            ' the cursor is 0 and the count is 0.
            EOF = mlCurrentPos > mlExpCount - 1
        End Get
    End Property
#End Region

#Region "機能:NoMatch状態の取得"
    '================================================================
    '機能:NoMatch状態の取得
    '引数: 無し
    '戻値: データ状態を返す
    '================================================================
    Public ReadOnly Property NoMatch() As Boolean
        Get
            ' Set by FindFirst, FindNext, Add and Sort; only the last of these calls decides the
            ' value.
            NoMatch = mbNoMatch
        End Get
    End Property
#End Region

#Region "機能:現在の要素位置の取得"
    '================================================================
    '機能:現在の要素位置の取得
    '引数: 無し
    '戻値: 現在の要素位置
    '================================================================
    Public Property CurrentPos() As Integer
        Get
            CurrentPos = mlCurrentPos
        End Get
        Set(ByVal Value As Integer)
            ' Any Value is accepted while the current position is valid, and a valid index is
            ' accepted from any position. Otherwise the assignment is ignored.
            If CheckCurrentPotion() OrElse (Value >= 0 AndAlso Value < mlExpCount) Then
                mlCurrentPos = Value
            End If
        End Set
    End Property

#End Region

#Region "作業中DB読み込み"
    ''' <summary>
    ''' Replaces the contents with every row of the table, then empties that table through clsDb.
    ''' </summary>
    Friend Sub LoadWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim Cnt As Integer

        Me.Clear()

        ' The rows are read through gclsDbWork, not the clsDb argument.
        Using dt As DataTable = gclsDbWork.DataTable("SELECT * FROM " & sTableName)
            If (Not dt Is Nothing) Then
                If dt.Rows.Count > 0 Then
                    For Cnt = 0 To dt.Rows.Count - 1
                        ' Add() with no keys always appends and moves the cursor to the new
                        ' record, so the property writes below fill that record.
                        Me.Add()
                        'SELECT * に置き換え === 20060720 応急対応 === OK.
                        Me.Big = CInt(ThatsNullNum(dt.Rows(Cnt).Item("Big"), Decimal.Zero))
                        Me.Mdl = CInt(ThatsNullNum(dt.Rows(Cnt).Item("Mdl"), Decimal.Zero))
                        Me.Sml = CInt(ThatsNullNum(dt.Rows(Cnt).Item("Sml"), Decimal.Zero))
                        Me.Kind = CInt(ThatsNullNum(dt.Rows(Cnt).Item("Kind"), Decimal.Zero))
                        Me.Result = ThatsNullNum(dt.Rows(Cnt).Item("Result"), Decimal.Zero)
                        Me.Total = ThatsNullNum(dt.Rows(Cnt).Item("Total"), Decimal.Zero)
                        Me.Move = ThatsNullNum(dt.Rows(Cnt).Item("Move"), Decimal.Zero)
                        Me.LclStr1 = ThatsNull(dt.Rows(Cnt).Item("LclStr1"))
                        Me.LclStr2 = ThatsNull(dt.Rows(Cnt).Item("LclStr2"))
                        Me.LclStr3 = ThatsNull(dt.Rows(Cnt).Item("LclStr3"))
                        Me.LclStr4 = ThatsNull(dt.Rows(Cnt).Item("LclStr4"))
                        Me.LclStr5 = ThatsNull(dt.Rows(Cnt).Item("LclStr5"))
                        Me.LclStr6 = ThatsNull(dt.Rows(Cnt).Item("LclStr6"))
                    Next
                End If
            End If
        End Using
        ' The table is emptied after loading, so the records now exist only in memory until
        ' SaveWorkDB writes them back.
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")
    End Sub
    

#End Region

#Region "作業中DB保存"
    Friend Sub SaveWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim Cnt As Integer
        ' The table is emptied first, so it ends up holding exactly the current records in their
        ' current array order.
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")

        ' Each record is written with AddNew, AddData for every field and AddUpdate, between
        ' AddLoopBegin and AddLoopEnd.
        clsDb.AddLoopBegin(sTableName)
        For Cnt = 0 To mlExpCount - 1
            clsDb.AddNew(sTableName)
            clsDb.AddData("Big", mtExp(Cnt).Big)
            clsDb.AddData("Mdl", mtExp(Cnt).Mdl)
            clsDb.AddData("Sml", mtExp(Cnt).Sml)
            clsDb.AddData("Kind", mtExp(Cnt).Kind)
            clsDb.AddData("Result", mtExp(Cnt).Result)
            clsDb.AddData("Total", mtExp(Cnt).Total)
            clsDb.AddData("Move", mtExp(Cnt).Move)
            clsDb.AddData("LclStr1", mtExp(Cnt).LclStr1)
            clsDb.AddData("LclStr2", mtExp(Cnt).LclStr2)
            clsDb.AddData("LclStr3", mtExp(Cnt).LclStr3)
            clsDb.AddData("LclStr4", mtExp(Cnt).LclStr4)
            clsDb.AddData("LclStr5", mtExp(Cnt).LclStr5)
            clsDb.AddData("LclStr6", mtExp(Cnt).LclStr6)
            clsDb.AddUpdate()
        Next
        clsDb.AddLoopEnd()
    End Sub
#End Region


End Class

''' <summary>
''' Keeps an ordered, growable list of resource-code records (classDataUsedCri objects) behind one
''' cursor, mlCurrentPos, which Add, the Find and Move methods, CurrentPos, Sort and ResumePos move,
''' and which every field property reads and writes through. Each property first calls
''' CheckCurrentPotion, so while the cursor is off the list a read returns an empty string, zero or
''' False and a write is dropped; the usual pattern is therefore Add or a Find, then property reads
''' or writes. Records come in through Add, LoadWorkDB (from a work table that is emptied after
''' reading) and LetDataTable. They go out through SaveWorkDB, GetDataTable, Replica or
''' ReplicaCurrent into another instance, and SaveFile as CSV. After construction the backing array
''' always has at least one slot, a blank record kept even when the count is zero, so the count, not
''' the array length, marks the real data.
''' </summary>
Public Class classDataUsedCris
    '''/********************************************/
    '''/* 内訳データ＆代価表で使用する資源コードクラス */
    '''/********************************************/
    Dim mclsUsedCris() As classDataUsedCri = Nothing
    ''' <summary>
    ''' The search, save and export loops stop at this count rather than at the array length; Add
    ''' and Delete keep it equal to the array length whenever it is above zero.
    ''' </summary>
    Dim mlUsedCriCount As Integer = 0                           'データ件数
    ''' <summary>
    ''' Cursor shared by all field properties and by GetData and SetData; MoveNext and CurrentPos
    ''' can leave it at or past the count, which is how EOF ends a walk over the list.
    ''' </summary>
    Dim mlCurrentPos As Integer = 0
    ''' <summary>
    ''' Position stored by RemainPos and restored by ResumePos; Clear and Sort reset it to 0.
    ''' </summary>
    Dim mlRemainPos As Integer = 0
    ''' <summary>
    ''' Outcome of the last Add, FindFirst or FindFirstEx (and so of FindNext and FindNextEx), read
    ''' through NoMatch: True when nothing was found. Clear and Sort set it back to True.
    ''' </summary>
    Dim mbNoMatch As Boolean = True
    Dim mbEOF As Boolean = True

    ''' <summary>
    ''' Clear builds the single blank slot, so properties, Add and GetData can be used on a new
    ''' instance without further setup.
    ''' </summary>
    Public Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' Returns the FindFirst result: True when the code already existed (the cursor moves onto that
    ''' record and nothing is appended), False when a new record was appended. Example: with codes A
    ''' and B, Add("B") returns True, leaves the count at 2 and the cursor at 1; Add("C") returns
    ''' False, makes the count 3 and puts the cursor at 2.
    ''' </summary>
    Public Function Add(Optional ByVal sCode As String = "") As Boolean
        '/******************************************/
        '/* データベース、グリッドからの代価表取り込み和 */
        '/* 追加したらtrueを返す、既にあったらfalse     */
        '/******************************************/
        Dim bRet As Boolean = False

        '登録はしていないけど、新規作成の場合
        If sCode.Length > 0 Then
            ' FindFirst moves the cursor onto an existing record with this code and sets
            ' mbNoMatch; the search starts at index 0, so a duplicate anywhere in the list is
            ' caught.
            bRet = FindFirst(sCode)
        Else
            ' An empty code is never looked up, so Add() always appends a blank record;
            ' LetDataTable and ReplicaCurrent rely on that to grow the list by exactly one each
            ' call.
            bRet = False
        End If

        '資源コードがない場合
        If bRet = False Then
            ' The count is raised first so that the new last index is mlUsedCriCount - 1.
            mlUsedCriCount += 1
            ' ReDim Preserve keeps the existing item references. When the count was 0 the array
            ' already had one blank slot; Preserve keeps it and the next line replaces it with a
            ' fresh item.
            ReDim Preserve mclsUsedCris(mlUsedCriCount - 1)
            mclsUsedCris(mlUsedCriCount - 1) = New classDataUsedCri
            mclsUsedCris(mlUsedCriCount - 1).Code = sCode
            ' The cursor is left on the appended record, so the property setters called right
            ' after Add fill it in, as LoadWorkDB and Replica do.
            mlCurrentPos = mlUsedCriCount - 1
        End If
        ' NoMatch ends up True after an append and False when the code was found, the same value
        ' FindFirst set on the found path.
        mbNoMatch = Not bRet
        Add = bRet
    End Function

    Public Sub MoveFirst()
        ' On an empty list this gives EOF at once, since 0 is greater than 0 - 1.
        mlCurrentPos = 0
    End Sub

    Public Sub MoveNext()
        ' No upper bound is enforced; once the cursor reaches the count, EOF turns True and the
        ' field properties fall back to their defaults.
        mlCurrentPos += 1
    End Sub

    ''' <summary>
    ''' Linear scan from lStartPos to the last record, comparing Code with VB string equality. On a
    ''' hit the cursor moves there and True is returned; on a miss the cursor stays where it was and
    ''' NoMatch becomes True.
    ''' </summary>
    Public Function FindFirst(ByVal sCode As String _
                         , Optional ByVal lStartPos As Integer = 0) As Boolean
        '/***************************/
        '/* 資源コードを検索して見つけたら移動 */
        '/***************************/
        Dim i As Integer
        Dim bRet As Boolean = False

        ' A start at or beyond the count runs no iterations, so the result is False and the cursor
        ' is untouched.
        For i = lStartPos To mlUsedCriCount - 1
            If mclsUsedCris(i).Code = sCode Then
                mlCurrentPos = i
                bRet = True
                ' The scan stops at the first hit, so with duplicate codes the lowest index at or
                ' after lStartPos wins.
                Exit For
            End If
        Next

        mbNoMatch = Not bRet

        FindFirst = bRet
    End Function

    ''' <summary>
    ''' Resumes the search one past the cursor, so after a FindFirst hit it finds the next record
    ''' with the same code. Example with codes A, B, A: FindFirst("A") stops at 0, FindNext("A") at
    ''' 2, and a further FindNext("A") returns False with the cursor left at 2. After a miss the
    ''' cursor has not moved, so another FindNext starts from wherever it was.
    ''' </summary>
    Public Function FindNext(ByVal sCode As String) As Boolean
        '/***************************/
        '/* 資源コードを検索して見つけたら移動 */
        '/***************************/
        FindNext = FindFirst(sCode, mlCurrentPos + 1)
    End Function


    ''' <summary>
    ''' Like FindFirst, but tests four fields at once: a record qualifies when each non-empty
    ''' argument equals its field (Code, Name, Stand, Unit), and an empty argument matches anything.
    ''' With all four empty, the record at lStartPos matches if it exists. Example: ("", "Pipe", "",
    ''' "m") stops at the first record named Pipe with unit m, whatever its code and standard.
    ''' Stand2 is not compared.
    ''' </summary>
    Public Function FindFirstEx(ByVal sCode As String, ByVal sName As String, ByVal sStand As String, ByVal sUnit As String _
                         , Optional ByVal lStartPos As Integer = 0) As Boolean
        '/* 機種比較において全てがヒットした場合にFindFirstExを使う   */
        Dim i As Integer
        Dim bRet As Boolean = False
        Dim bFindMatch As Boolean = False

        For i = lStartPos To mlUsedCriCount - 1
            'コード比較
            ' ""は常にtrueと同じとして扱う
            bFindMatch = False
            ' Each later test runs only while every earlier one passed, so the four tests together
            ' act as an AND; the flag is reset for every record before this first test.
            If sCode <> "" Then
                If mclsUsedCris(i).Code = sCode Then
                    bFindMatch = True
                End If
            Else
                bFindMatch = True
            End If

            '名称比較
            If bFindMatch = True Then
                ' Reached only when the code test passed; the flag is cleared so the name test
                ' alone decides whether the record stays a candidate.
                bFindMatch = False
                If sName <> "" Then
                    If mclsUsedCris(i).Name = sName Then
                        bFindMatch = True
                    End If
                Else
                    bFindMatch = True
                End If
            End If


            '規格比較
            If bFindMatch = True Then
                ' Same pattern for the standard: an empty sStand lets any Stand value through.
                bFindMatch = False
                If sStand <> "" Then
                    If mclsUsedCris(i).Stand = sStand Then
                        bFindMatch = True
                    End If
                Else
                    bFindMatch = True
                End If
            End If

            '単位比較
            If bFindMatch = True Then
                ' Last test, on the unit; a record that reaches the end with the flag still True
                ' matches on all four fields.
                bFindMatch = False
                If sUnit <> "" Then
                    If mclsUsedCris(i).Unit = sUnit Then
                        bFindMatch = True
                    End If
                Else
                    bFindMatch = True
                End If
            End If

            ' The first record passing all four tests becomes the cursor; when none does, the
            ' cursor keeps its old position and NoMatch turns True.
            If bFindMatch = True Then
                mlCurrentPos = i
                bRet = True
                Exit For
            End If
        Next

        mbNoMatch = Not bRet

        FindFirstEx = bRet
    End Function

    ''' <summary>
    ''' Continues FindFirstEx one record past the cursor with the same wildcard rules, so repeated
    ''' calls after a hit step through every record matching the given fields, ending with False.
    ''' </summary>
    Public Function FindNextEx(ByVal sCode As String, ByVal sName As String, ByVal sStand As String, ByVal sUnit As String) As Boolean
        '/* 機種比較において全てがヒットした場合にFindNextExを使う   */
        FindNextEx = FindFirstEx(sCode, sName, sStand, sUnit, mlCurrentPos + 1)
    End Function

    ''' <summary>
    ''' Looks up a code from index 0 without moving the cursor or touching NoMatch, and returns the
    ''' stored record object itself, or Nothing when no record has that code. Because the returned
    ''' object is the one held in the list, setting its fields changes the list directly.
    ''' </summary>
    Public Function IsExist(ByVal sCode As String) As classDataUsedCri
        '/***************************/
        '/* 資源コードが存在するか調べる  */
        '/***************************/
        Dim i As Integer
        Dim bRet As Boolean = False
        Dim clsRet As classDataUsedCri = Nothing

        For i = 0 To mlUsedCriCount - 1
            If mclsUsedCris(i).Code = sCode Then
                bRet = True
                ' The object created here is replaced at once by the next assignment, so callers
                ' receive the array's own item, not a copy.
                clsRet = New classDataUsedCri
                clsRet = mclsUsedCris(i)

                Exit For
            End If
        Next

        IsExist = clsRet
    End Function
    ''' <summary>
    ''' For every array slot, copies price set nCopySource onto price set nCopyTarget by building
    ''' field names from a prefix and the set number and going through the item's GetData and
    ''' SetData. The five prices (UsedPrice, FUsedPrice, SUsedPrice, ZUsedPrice, KUsedPrice) use the
    ''' number itself, while the outline uses (n - 1) * 2 + 1, so sets 1 to 4 map to Outline1, 3, 5
    ''' and 7. Example: source 2, target 4 copies UsedPrice2 to UsedPrice4 and Outline3 to Outline7.
    ''' </summary>
    Public Sub CopyPrice(ByVal nCopySource As Int16, ByVal nCopyTarget As Int16)
        'nCopyTargetへnCopySourceをコピーする
        Dim i As Integer

        ' The loop runs over the array length, which equals the count except on an empty list,
        ' where it visits the single blank slot.
        For i = 0 To Me.mclsUsedCris.Length - 1
            mclsUsedCris(i).SetData("UsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(i).GetData("UsedPrice" & ThatsNull(nCopySource)))
            mclsUsedCris(i).SetData("FUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(i).GetData("FUsedPrice" & ThatsNull(nCopySource)))
            mclsUsedCris(i).SetData("SUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(i).GetData("SUsedPrice" & ThatsNull(nCopySource)))
            mclsUsedCris(i).SetData("ZUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(i).GetData("ZUsedPrice" & ThatsNull(nCopySource)))
            mclsUsedCris(i).SetData("KUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(i).GetData("KUsedPrice" & ThatsNull(nCopySource)))
            ' Only the odd outlines are reached this way; Outline2, 4, 6 and 8 are never copied
            ' between sets.
            mclsUsedCris(i).SetData("Outline" & ThatsNull(((nCopyTarget - 1) * 2 + 1)), mclsUsedCris(i).GetData("Outline" & ThatsNull(((nCopySource - 1) * 2 + 1))))

        Next

    End Sub
    ''' <summary>
    ''' Returns the instance to its constructed state: one blank slot, count 0, cursor and saved
    ''' position 0, NoMatch True. Items handed out earlier, for example by IsExist, are no longer
    ''' part of the list afterwards.
    ''' </summary>
    Public Sub Clear()
        ' ReDim without Preserve drops all previous items.
        ReDim mclsUsedCris(0)  'フィールドの再初期化
        'Stand2の長さ追加
        mclsUsedCris(0) = New classDataUsedCri 'インスタンスの宣言が必須となります
        ' Init gives the blank slot empty strings, zeros and False, so GetData on an empty list
        ' reads those values.
        Call Init(0)

        mlUsedCriCount = 0
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        mbEOF = True
    End Sub

    ''' <summary>
    ''' Every field property below follows this shape: the getter returns the current record's
    ''' value, or an empty string, 0 or False when CheckCurrentPotion fails, and the setter writes
    ''' only when it succeeds. Setting Code here does no duplicate check, unlike Add; Sort orders by
    ''' this value and the DB column is also named Code.
    ''' </summary>
    Public Property Code() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Code
            End If

            Code = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Code = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes the current record's HC through as a Double; SaveWorkDB stores it in column HC and
    ''' LoadWorkDB reads it back with ThatsNullNum, so a null becomes 0.
    ''' </summary>
    Public Property HC() As Double
        Get
            Dim dRet As Double = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).HC
            End If

            HC = dRet
        End Get

        Set(ByVal Value As Double)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).HC = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Current record's name, stored in column cName by every load and save routine and compared by
    ''' FindFirstEx.
    ''' </summary>
    Public Property Name() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Name
            End If

            Name = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Name = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Current record's standard text, stored in column cStand and tested third by FindFirstEx.
    ''' </summary>
    Public Property Stand() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Stand
            End If

            Stand = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Stand = Value
            End If
        End Set
    End Property

    'Stand2の値追加
    Public Property Stand2() As String
        Get
            ' Stand2 has no column in the work table or the DataTable: LoadWorkDB and LetDataTable
            ' set it to an empty string, and SaveWorkDB and GetDataTable leave it out, while
            ' Delete, Replica, ReplicaCurrent and SaveFile carry it.
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Stand2
            End If

            Stand2 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Stand2 = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Current record's unit, stored in column cUnit (12 characters in MakeDataTable) and tested
    ''' last by FindFirstEx.
    ''' </summary>
    Public Property Unit() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Unit
            End If

            Unit = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Unit = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of the four UsedPrice sets, returned by GetUsedPrice(1); CopyPrice reaches these by
    ''' the names UsedPrice1 to UsedPrice4. Decimal here, while MakeDataTable types the matching
    ''' column as Double.
    ''' </summary>
    Public Property UsedPrice1() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).UsedPrice1
            End If

            UsedPrice1 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).UsedPrice1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetUsedPrice(2) reads this value; the column name is the same in the work table and the
    ''' DataTable.
    ''' </summary>
    Public Property UsedPrice2() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).UsedPrice2
            End If

            UsedPrice2 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).UsedPrice2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetUsedPrice(3) reads this value.
    ''' </summary>
    Public Property UsedPrice3() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).UsedPrice3
            End If

            UsedPrice3 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).UsedPrice3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetUsedPrice(4) reads this value; 4 is the highest index GetUsedPrice maps.
    ''' </summary>
    Public Property UsedPrice4() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).UsedPrice4
            End If

            UsedPrice4 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).UsedPrice4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' FUsedPrice sets 1 to 4 move together in CopyPrice under the names FUsedPrice1 to FUsedPrice4
    ''' and are stored under the same column names.
    ''' </summary>
    Public Property FUsedPrice1() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).FUsedPrice1
            End If

            FUsedPrice1 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).FUsedPrice1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null FUsedPrice2 column becomes 0 on load through ThatsNullNum, so a stored null and a
    ''' stored zero cannot be told apart afterwards.
    ''' </summary>
    Public Property FUsedPrice2() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).FUsedPrice2
            End If

            FUsedPrice2 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).FUsedPrice2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CopyPrice writes here when 3 is the target set.
    ''' </summary>
    Public Property FUsedPrice3() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).FUsedPrice3
            End If

            FUsedPrice3 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).FUsedPrice3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CopyPrice writes here when 4 is the target set.
    ''' </summary>
    Public Property FUsedPrice4() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).FUsedPrice4
            End If

            FUsedPrice4 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).FUsedPrice4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' SUsedPrice sets 1 to 4 follow the same naming as the other price families, so CopyPrice and
    ''' the DB columns use SUsedPrice1 to SUsedPrice4.
    ''' </summary>
    Public Property SUsedPrice1() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).SUsedPrice1
            End If

            SUsedPrice1 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).SUsedPrice1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second SUsedPrice set, copied by CopyPrice when 2 is the source or target.
    ''' </summary>
    Public Property SUsedPrice2() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).SUsedPrice2
            End If

            SUsedPrice2 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).SUsedPrice2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third SUsedPrice set, copied by CopyPrice when 3 is the source or target.
    ''' </summary>
    Public Property SUsedPrice3() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).SUsedPrice3
            End If

            SUsedPrice3 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).SUsedPrice3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fourth SUsedPrice set, copied by CopyPrice when 4 is the source or target.
    ''' </summary>
    Public Property SUsedPrice4() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).SUsedPrice4
            End If

            SUsedPrice4 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).SUsedPrice4 = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' ZUsedPrice sets 1 to 4 are handled like the other price families by CopyPrice, the loaders
    ''' and the savers.
    ''' </summary>
    Public Property ZUsedPrice1() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).ZUsedPrice1
            End If

            ZUsedPrice1 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).ZUsedPrice1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second ZUsedPrice set; a null column reads as 0.
    ''' </summary>
    Public Property ZUsedPrice2() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).ZUsedPrice2
            End If

            ZUsedPrice2 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).ZUsedPrice2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third ZUsedPrice set; a null column reads as 0.
    ''' </summary>
    Public Property ZUsedPrice3() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).ZUsedPrice3
            End If

            ZUsedPrice3 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).ZUsedPrice3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fourth ZUsedPrice set; a null column reads as 0.
    ''' </summary>
    Public Property ZUsedPrice4() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).ZUsedPrice4
            End If

            ZUsedPrice4 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).ZUsedPrice4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only two EntPrice values exist and CopyPrice does not touch them; Decimal in memory, Double
    ''' in MakeDataTable's table.
    ''' </summary>
    Public Property EntPrice1() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).EntPrice1
            End If

            EntPrice1 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).EntPrice1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second EntPrice value, stored in column EntPrice2.
    ''' </summary>
    Public Property EntPrice2() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).EntPrice2
            End If

            EntPrice2 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).EntPrice2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, not a date type: ThatsNull turns a null column into an empty string,
    ''' MakeDataTable limits it to 10 characters, and SaveFile writes it without CsvField.
    ''' </summary>
    Public Property EntPriceDay() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).EntPriceDay
            End If

            EntPriceDay = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).EntPriceDay = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of eight outline texts; CopyPrice moves it for set 1. Each outline is passed through
    ''' CsvField in SaveFile and capped at 255 characters in MakeDataTable.
    ''' </summary>
    Public Property Outline1() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline1
            End If

            Outline1 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Even-numbered outline, so CopyPrice never copies it.
    ''' </summary>
    Public Property Outline2() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline2
            End If

            Outline2 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CopyPrice moves this outline for set 2, since (2 - 1) * 2 + 1 = 3.
    ''' </summary>
    Public Property Outline3() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline3
            End If

            Outline3 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Even-numbered outline, so CopyPrice never copies it.
    ''' </summary>
    Public Property Outline4() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline4
            End If

            Outline4 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CopyPrice moves this outline for set 3, since (3 - 1) * 2 + 1 = 5.
    ''' </summary>
    Public Property Outline5() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline5
            End If

            Outline5 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline5 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Even-numbered outline, so CopyPrice never copies it.
    ''' </summary>
    Public Property Outline6() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline6
            End If

            Outline6 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline6 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CopyPrice moves this outline for set 4, since (4 - 1) * 2 + 1 = 7.
    ''' </summary>
    Public Property Outline7() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline7
            End If

            Outline7 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline7 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Even-numbered outline, so CopyPrice never copies it.
    ''' </summary>
    Public Property Outline8() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).Outline8
            End If

            Outline8 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).Outline8 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column ChangeCode, limited to 15 characters by MakeDataTable; SaveFile writes it
    ''' without CsvField.
    ''' </summary>
    Public Property ChangeCode() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).ChangeCode
            End If

            ChangeCode = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).ChangeCode = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer kind value; ThatsNullNum turns a null column into 0 on load.
    ''' </summary>
    Public Property CriKind() As Integer
        Get
            Dim nRet As Integer = 0

            If CheckCurrentPotion() = True Then
                nRet = mclsUsedCris(mlCurrentPos).CriKind
            End If

            CriKind = nRet
        End Get

        Set(ByVal Value As Integer)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CriKind = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' AreaName1 to AreaName4 map to the columns 地区名1 to 地区名4 in every load and save routine, and
    ''' are quoted by CsvField in SaveFile.
    ''' </summary>
    Public Property AreaName1() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).AreaName1
            End If

            AreaName1 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).AreaName1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Column 地区名2.
    ''' </summary>
    Public Property AreaName2() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).AreaName2
            End If

            AreaName2 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).AreaName2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Column 地区名3.
    ''' </summary>
    Public Property AreaName3() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).AreaName3
            End If

            AreaName3 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).AreaName3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Column 地区名4.
    ''' </summary>
    Public Property AreaName4() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).AreaName4
            End If

            AreaName4 = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).AreaName4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through pattern as the other properties; this field is not among the work-table or
    ''' DataTable columns.
    ''' </summary>
    Public Property NewNowCode() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).NewNowCode
            End If

            NewNowCode = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).NewNowCode = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through pattern; like NewNowCode it is not among the work-table or DataTable
    ''' columns.
    ''' </summary>
    Public Property NewCriCode1() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).NewCriCode1
            End If

            NewCriCode1 = sRet
        End Get

        Set(ByVal sValue As String)
            If CheckCurrentPotion() = True Then
                If CheckCurrentPotion() = True Then
                    mclsUsedCris(mlCurrentPos).NewCriCode1 = sValue
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through pattern as NewCriCode1, for the second value.
    ''' </summary>
    Public Property NewCriCode2() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).NewCriCode2
            End If

            NewCriCode2 = sRet
        End Get

        Set(ByVal sValue As String)
            If CheckCurrentPotion() = True Then
                If CheckCurrentPotion() = True Then
                    mclsUsedCris(mlCurrentPos).NewCriCode2 = sValue
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' KUsedPrice sets also move in CopyPrice and are stored as KUsedPrice1 to KUsedPrice4; in
    ''' MakeDataTable these columns come after the area names, which matters only to code that reads
    ''' the table by column position.
    ''' </summary>
    Public Property KUsedPrice1() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).KUsedPrice1
            End If

            KUsedPrice1 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).KUsedPrice1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second KUsedPrice set; a null column reads as 0.
    ''' </summary>
    Public Property KUsedPrice2() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).KUsedPrice2
            End If

            KUsedPrice2 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).KUsedPrice2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third KUsedPrice set; a null column reads as 0.
    ''' </summary>
    Public Property KUsedPrice3() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).KUsedPrice3
            End If

            KUsedPrice3 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).KUsedPrice3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fourth KUsedPrice set; a null column reads as 0.
    ''' </summary>
    Public Property KUsedPrice4() As Decimal
        Get
            Dim dRet As Decimal = 0

            If CheckCurrentPotion() = True Then
                dRet = mclsUsedCris(mlCurrentPos).KUsedPrice4
            End If

            KUsedPrice4 = dRet
        End Get

        Set(ByVal Value As Decimal)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).KUsedPrice4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as text, not a number, in both the work table and the DataTable (255 characters);
    ''' SaveFile writes it without CsvField.
    ''' </summary>
    Public Property RoumuHosei() As String
        Get
            Dim sRet As String = ""

            If CheckCurrentPotion() = True Then
                sRet = mclsUsedCris(mlCurrentPos).RoumuHosei
            End If

            RoumuHosei = sRet
        End Get

        Set(ByVal Value As String)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).RoumuHosei = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean in memory, but the work-table column FactChk holds enumChkBool values: the loaders
    ''' take only a value equal to enumChkBool.Check as True (a null reads as 0), and SaveWorkDB
    ''' writes Check or NotCheck.
    ''' </summary>
    Public Property CheckFactory() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckFactory
            End If

            CheckFactory = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckFactory = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in column ProvideChk with the same enumChkBool mapping as CheckFactory.
    ''' </summary>
    Public Property CheckProvide() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckProvide
            End If

            CheckProvide = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckProvide = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in column ZandoChk, a name that differs from the property's; same enumChkBool
    ''' mapping.
    ''' </summary>
    Public Property CheckSyobun() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckSyobun
            End If

            CheckSyobun = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckSyobun = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in column KikiChk with the same enumChkBool mapping.
    ''' </summary>
    Public Property CheckKiki() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckKiki
            End If

            CheckKiki = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckKiki = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in a column of the same name, CheckGenka, with the enumChkBool mapping.
    ''' </summary>
    Public Property CheckGenka() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckGenka
            End If

            CheckGenka = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckGenka = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in column CheckGijyutu with the enumChkBool mapping.
    ''' </summary>
    Public Property CheckGijyutu() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckGijyutu
            End If

            CheckGijyutu = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckGijyutu = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in column CheckScrap with the enumChkBool mapping.
    ''' </summary>
    Public Property CheckScrap() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckScrap
            End If

            CheckScrap = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckScrap = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in column CheckKanzai with the enumChkBool mapping; the last field in every copy and
    ''' save routine.
    ''' </summary>
    Public Property CheckKanzai() As Boolean
        Get
            Dim bRet As Boolean = False

            If CheckCurrentPotion() = True Then
                bRet = mclsUsedCris(mlCurrentPos).CheckKanzai
            End If

            CheckKanzai = bRet
        End Get

        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() = True Then
                mclsUsedCris(mlCurrentPos).CheckKanzai = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live record count as a Long; the blank slot kept on an empty list is not
    ''' counted.
    ''' </summary>
    Public ReadOnly Property Count() As Long
        Get
            Count = mlUsedCriCount
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            ' True once the cursor is past the last record: 3 records with the cursor at 3 gives
            ' True, and an empty list gives True at cursor 0. A negative cursor is not reported as
            ' EOF.
            EOF = (mlCurrentPos > mlUsedCriCount - 1)
        End Get
    End Property

    Public ReadOnly Property NoMatch() As Boolean
        Get
            NoMatch = mbNoMatch
        End Get
    End Property

    ''' <summary>
    ''' Setting is ignored while both the cursor and the new value are off the list, including on
    ''' an empty list. When the cursor is on the list, the new value itself is not range-checked,
    ''' so pass 0 to Count - 1, or the properties return defaults.
    ''' </summary>
    Public Property CurrentPos() As Integer
        Get
            ' Example: with 3 records and the cursor on 1, setting 9 is accepted and later reads
            ' give defaults; with the cursor at 3, setting 9 is ignored but setting 2 is taken.
            CurrentPos = mlCurrentPos
        End Get
        Set(ByVal Vaule As Integer)
            If CheckCurrentPotion() OrElse (Vaule >= 0 AndAlso Vaule < mlUsedCriCount) Then
                mlCurrentPos = Vaule
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads a field by name from the current record through the item's own GetData; there is no
    ''' CheckCurrentPotion here, so on an empty list it reads the blank slot.
    ''' </summary>
    Public Function GetData(ByVal sFieldName As String) As Object
        ' Any error raised by the lookup, for example a cursor beyond the array bounds, is
        ' swallowed and the function returns Nothing.
        On Error Resume Next
        GetData = mclsUsedCris(mlCurrentPos).GetData(sFieldName)
    End Function

    ''' <summary>
    ''' Writes a field by name on the current record; with no position check, on an empty list the
    ''' blank slot is written, and any error is swallowed so the write is simply lost.
    ''' </summary>
    Public Sub SetData(ByVal sFieldName As String, ByVal oValue As Object)
        On Error Resume Next
        mclsUsedCris(mlCurrentPos).SetData(sFieldName, oValue)
    End Sub

    ''' <summary>
    ''' Scans every record for codes of the hand-entry length that start with "99", keeps the
    ''' greatest by string comparison and returns it plus one, with "996000001" as the floor. If the
    ''' kept candidates were "996000005" and "996000012", the result is "996000013"; with no
    ''' candidate, sRet stays empty, which sorts below the floor, so "996000001" is returned.
    ''' </summary>
    Public Function GetMaxCodeUserMakeData() As String
        '/*********************************************************************************/
        '/*	データベースを無視し、配列からユーザー作成の資源コードの大きいコードを戻す	 */
        '/*********************************************************************************/
        Dim nNum As Integer
        Dim sRet As String

        sRet = ""

        For nNum = 0 To mlUsedCriCount - 1
            ' The length filter makes the later string comparison agree with numeric order,
            ' because all candidates have the same number of characters.
            If mclsUsedCris(nNum).Code.Length = Code桁数.手入力 Then
                If mclsUsedCris(nNum).Code.Substring(0, 2) = "99" Then
                    ' Plain string comparison is enough to find the maximum among same-length
                    ' digit strings.
                    If (mclsUsedCris(nNum).Code > sRet) Then
                        sRet = mclsUsedCris(nNum).Code
                    End If
                End If
            End If
        Next

        ' Any maximum below the floor, including no candidate at all, is lifted to the floor
        ' itself rather than incremented.
        If sRet < "996000001" Then
            sRet = "996000001"
        Else
            ' ThatsNullNum turns the text into a number (0 if it cannot), one is added and
            ' ThatsNull turns the result back into text.
            sRet = ThatsNull(ThatsNullNum(sRet, 0) + 1)
        End If
        '/*************************/
        '/*	関数の終了処理		*/
        '/*************************/
        GetMaxCodeUserMakeData = sRet
    End Function


    ''' <summary>
    ''' Maps index 1 to 4 onto UsedPrice1 to UsedPrice4 of the current record through the guarded
    ''' properties, so an off-list cursor gives 0. Any other index matches no Case and leaves dPrice
    ''' at its Decimal default, 0.
    ''' </summary>
    Public Function GetUsedPrice(ByVal nIndex As Int32) As Decimal
        Dim dPrice As Decimal

        Select Case nIndex
            Case Is = 1
                dPrice = UsedPrice1
            Case Is = 2
                dPrice = UsedPrice2
            Case Is = 3
                dPrice = UsedPrice3
            Case Is = 4
                dPrice = UsedPrice4

        End Select
        GetUsedPrice = dPrice
    End Function

    ''' <summary>
    ''' Removes every record whose code is longer than Code桁数.代価表.Start, then puts the cursor back
    ''' to the index it held before.
    ''' </summary>
    Public Sub DeleteValUserPrice()
        Dim lPos As Integer
        ' Saved as an index, not as a record, so after deletions it may point at a different
        ' record or past the end.
        lPos = mlCurrentPos
        MoveFirst()
        Do Until EOF
            ' Delete shifts the following records down into the current slot, so the cursor is not
            ' advanced after a deletion. Example with lengths short, long, long, short: index 0 is
            ' kept, the record at 1 is deleted, the next one moves into 1 and is deleted too, the
            ' last one moves into 1 and is kept, and the cursor then reaches the count.
            If Me.Code.Length > Code桁数.代価表.Start Then
                Delete()
            Else
                MoveNext()
            End If
        Loop
        mlCurrentPos = lPos

    End Sub

    ''' <summary>
    ''' Removes the record at lDeletePos (the cursor when omitted) by copying every later record's
    ''' field values one slot down and then trimming the last slot. Because values are copied rather
    ''' than objects moved, an item reference obtained earlier, such as from IsExist, stays with its
    ''' slot and then shows the next record's values. The cursor is not changed, so it now points at
    ''' the record that followed, or at the count when the last record was removed.
    ''' </summary>
    Public Sub Delete(Optional ByVal lDeletePos As Integer = -1)
        Dim i As Integer

        ' Any negative argument, not just the default -1, means the current record.
        If lDeletePos < 0 Then
            lDeletePos = mlCurrentPos
        End If

        ' When the deleted record is the last one, this loop does not run and only the trimming
        ' below removes it.
        For i = lDeletePos + 1 To mlUsedCriCount - 1
            'クラス内容を前にコピー
            mclsUsedCris(i - 1).Code = mclsUsedCris(i).Code

            mclsUsedCris(i - 1).HC = mclsUsedCris(i).HC
            mclsUsedCris(i - 1).Name = mclsUsedCris(i).Name
            mclsUsedCris(i - 1).Stand = mclsUsedCris(i).Stand
            mclsUsedCris(i - 1).Stand2 = mclsUsedCris(i).Stand2
            mclsUsedCris(i - 1).Unit = mclsUsedCris(i).Unit
            mclsUsedCris(i - 1).UsedPrice1 = mclsUsedCris(i).UsedPrice1
            mclsUsedCris(i - 1).UsedPrice2 = mclsUsedCris(i).UsedPrice2
            mclsUsedCris(i - 1).UsedPrice3 = mclsUsedCris(i).UsedPrice3
            mclsUsedCris(i - 1).UsedPrice4 = mclsUsedCris(i).UsedPrice4
            mclsUsedCris(i - 1).FUsedPrice1 = mclsUsedCris(i).FUsedPrice1
            mclsUsedCris(i - 1).FUsedPrice2 = mclsUsedCris(i).FUsedPrice2
            mclsUsedCris(i - 1).FUsedPrice3 = mclsUsedCris(i).FUsedPrice3
            mclsUsedCris(i - 1).FUsedPrice4 = mclsUsedCris(i).FUsedPrice4
            mclsUsedCris(i - 1).SUsedPrice1 = mclsUsedCris(i).SUsedPrice1
            mclsUsedCris(i - 1).SUsedPrice2 = mclsUsedCris(i).SUsedPrice2
            mclsUsedCris(i - 1).SUsedPrice3 = mclsUsedCris(i).SUsedPrice3
            mclsUsedCris(i - 1).SUsedPrice4 = mclsUsedCris(i).SUsedPrice4
            mclsUsedCris(i - 1).ZUsedPrice1 = mclsUsedCris(i).ZUsedPrice1
            mclsUsedCris(i - 1).ZUsedPrice2 = mclsUsedCris(i).ZUsedPrice2
            mclsUsedCris(i - 1).ZUsedPrice3 = mclsUsedCris(i).ZUsedPrice3
            mclsUsedCris(i - 1).ZUsedPrice4 = mclsUsedCris(i).ZUsedPrice4
            mclsUsedCris(i - 1).EntPrice1 = mclsUsedCris(i).EntPrice1
            mclsUsedCris(i - 1).EntPrice2 = mclsUsedCris(i).EntPrice2
            mclsUsedCris(i - 1).EntPriceDay = mclsUsedCris(i).EntPriceDay
            mclsUsedCris(i - 1).KUsedPrice1 = mclsUsedCris(i).KUsedPrice1
            mclsUsedCris(i - 1).KUsedPrice2 = mclsUsedCris(i).KUsedPrice2
            mclsUsedCris(i - 1).KUsedPrice3 = mclsUsedCris(i).KUsedPrice3
            mclsUsedCris(i - 1).KUsedPrice4 = mclsUsedCris(i).KUsedPrice4
            mclsUsedCris(i - 1).RoumuHosei = mclsUsedCris(i).RoumuHosei
            mclsUsedCris(i - 1).Outline1 = mclsUsedCris(i).Outline1
            mclsUsedCris(i - 1).Outline2 = mclsUsedCris(i).Outline2
            mclsUsedCris(i - 1).Outline3 = mclsUsedCris(i).Outline3
            mclsUsedCris(i - 1).Outline4 = mclsUsedCris(i).Outline4
            mclsUsedCris(i - 1).Outline5 = mclsUsedCris(i).Outline5
            mclsUsedCris(i - 1).Outline6 = mclsUsedCris(i).Outline6
            mclsUsedCris(i - 1).Outline7 = mclsUsedCris(i).Outline7
            mclsUsedCris(i - 1).Outline8 = mclsUsedCris(i).Outline8
            mclsUsedCris(i - 1).ChangeCode = mclsUsedCris(i).ChangeCode
            mclsUsedCris(i - 1).CriKind = mclsUsedCris(i).CriKind
            mclsUsedCris(i - 1).AreaName1 = mclsUsedCris(i).AreaName1
            mclsUsedCris(i - 1).AreaName2 = mclsUsedCris(i).AreaName2
            mclsUsedCris(i - 1).AreaName3 = mclsUsedCris(i).AreaName3
            mclsUsedCris(i - 1).AreaName4 = mclsUsedCris(i).AreaName4
            mclsUsedCris(i - 1).CheckFactory = mclsUsedCris(i).CheckFactory
            mclsUsedCris(i - 1).CheckProvide = mclsUsedCris(i).CheckProvide
            mclsUsedCris(i - 1).CheckSyobun = mclsUsedCris(i).CheckSyobun
            mclsUsedCris(i - 1).CheckKiki = mclsUsedCris(i).CheckKiki
            mclsUsedCris(i - 1).CheckGenka = mclsUsedCris(i).CheckGenka
            mclsUsedCris(i - 1).CheckGijyutu = mclsUsedCris(i).CheckGijyutu
            mclsUsedCris(i - 1).CheckScrap = mclsUsedCris(i).CheckScrap
            mclsUsedCris(i - 1).CheckKanzai = mclsUsedCris(i).CheckKanzai

        Next

        ' A position at or beyond the count removes nothing and leaves the count as it was.
        If lDeletePos < mlUsedCriCount Then
            mlUsedCriCount -= 1
            If mlUsedCriCount > 0 Then
                ' Preserve drops only the last slot, whose values were already copied one place
                ' down.
                ReDim Preserve mclsUsedCris(mlUsedCriCount - 1)
            Else
                mlUsedCriCount = 0
                ' Without Preserve, the array is re-created with a single slot, and a blank item
                ' is put there as Clear does.
                ReDim mclsUsedCris(0)
                mclsUsedCris(0) = New classDataUsedCri
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears the target and rebuilds it record by record: Add(code) leaves the target's cursor on
    ''' the appended record, and the property setters that follow fill it in. Two records with the
    ''' same non-empty code end up as one, because Add finds the first and the second record's
    ''' fields overwrite it; records with empty codes are always appended.
    ''' </summary>
    Public Sub Replica(ByVal clsReplicaUsedCris As classDataUsedCris)
        Dim i As Integer

        ' The target's previous contents are discarded first, so this is a full replacement, not a
        ' merge.
        clsReplicaUsedCris.Clear()

        For i = 0 To mlUsedCriCount - 1
            ' The return value of Add is not checked, so a duplicate code silently targets the
            ' existing record.
            clsReplicaUsedCris.Add(mclsUsedCris(i).Code)
            clsReplicaUsedCris.HC = mclsUsedCris(i).HC
            clsReplicaUsedCris.Name = mclsUsedCris(i).Name
            clsReplicaUsedCris.Stand = mclsUsedCris(i).Stand
            clsReplicaUsedCris.Stand2 = mclsUsedCris(i).Stand2
            clsReplicaUsedCris.Unit = mclsUsedCris(i).Unit
            clsReplicaUsedCris.UsedPrice1 = mclsUsedCris(i).UsedPrice1
            clsReplicaUsedCris.UsedPrice2 = mclsUsedCris(i).UsedPrice2
            clsReplicaUsedCris.UsedPrice3 = mclsUsedCris(i).UsedPrice3
            clsReplicaUsedCris.UsedPrice4 = mclsUsedCris(i).UsedPrice4
            clsReplicaUsedCris.FUsedPrice1 = mclsUsedCris(i).FUsedPrice1
            clsReplicaUsedCris.FUsedPrice2 = mclsUsedCris(i).FUsedPrice2
            clsReplicaUsedCris.FUsedPrice3 = mclsUsedCris(i).FUsedPrice3
            clsReplicaUsedCris.FUsedPrice4 = mclsUsedCris(i).FUsedPrice4
            clsReplicaUsedCris.SUsedPrice1 = mclsUsedCris(i).SUsedPrice1
            clsReplicaUsedCris.SUsedPrice2 = mclsUsedCris(i).SUsedPrice2
            clsReplicaUsedCris.SUsedPrice3 = mclsUsedCris(i).SUsedPrice3
            clsReplicaUsedCris.SUsedPrice4 = mclsUsedCris(i).SUsedPrice4
            clsReplicaUsedCris.ZUsedPrice1 = mclsUsedCris(i).ZUsedPrice1
            clsReplicaUsedCris.ZUsedPrice2 = mclsUsedCris(i).ZUsedPrice2
            clsReplicaUsedCris.ZUsedPrice3 = mclsUsedCris(i).ZUsedPrice3
            clsReplicaUsedCris.ZUsedPrice4 = mclsUsedCris(i).ZUsedPrice4
            clsReplicaUsedCris.EntPrice1 = mclsUsedCris(i).EntPrice1
            clsReplicaUsedCris.EntPrice2 = mclsUsedCris(i).EntPrice2
            clsReplicaUsedCris.EntPriceDay = mclsUsedCris(i).EntPriceDay
            clsReplicaUsedCris.KUsedPrice1 = mclsUsedCris(i).KUsedPrice1
            clsReplicaUsedCris.KUsedPrice2 = mclsUsedCris(i).KUsedPrice2
            clsReplicaUsedCris.KUsedPrice3 = mclsUsedCris(i).KUsedPrice3
            clsReplicaUsedCris.KUsedPrice4 = mclsUsedCris(i).KUsedPrice4
            clsReplicaUsedCris.RoumuHosei = mclsUsedCris(i).RoumuHosei
            clsReplicaUsedCris.Outline1 = mclsUsedCris(i).Outline1
            clsReplicaUsedCris.Outline2 = mclsUsedCris(i).Outline2
            clsReplicaUsedCris.Outline3 = mclsUsedCris(i).Outline3
            clsReplicaUsedCris.Outline4 = mclsUsedCris(i).Outline4
            clsReplicaUsedCris.Outline5 = mclsUsedCris(i).Outline5
            clsReplicaUsedCris.Outline6 = mclsUsedCris(i).Outline6
            clsReplicaUsedCris.Outline7 = mclsUsedCris(i).Outline7
            clsReplicaUsedCris.Outline8 = mclsUsedCris(i).Outline8
            clsReplicaUsedCris.ChangeCode = mclsUsedCris(i).ChangeCode
            clsReplicaUsedCris.CriKind = mclsUsedCris(i).CriKind
            clsReplicaUsedCris.AreaName1 = mclsUsedCris(i).AreaName1
            clsReplicaUsedCris.AreaName2 = mclsUsedCris(i).AreaName2
            clsReplicaUsedCris.AreaName3 = mclsUsedCris(i).AreaName3
            clsReplicaUsedCris.AreaName4 = mclsUsedCris(i).AreaName4
            clsReplicaUsedCris.CheckFactory = mclsUsedCris(i).CheckFactory
            clsReplicaUsedCris.CheckProvide = mclsUsedCris(i).CheckProvide
            clsReplicaUsedCris.CheckSyobun = mclsUsedCris(i).CheckSyobun
            clsReplicaUsedCris.CheckKiki = mclsUsedCris(i).CheckKiki
            clsReplicaUsedCris.CheckGenka = mclsUsedCris(i).CheckGenka
            clsReplicaUsedCris.CheckGijyutu = mclsUsedCris(i).CheckGijyutu
            clsReplicaUsedCris.CheckScrap = mclsUsedCris(i).CheckScrap
            clsReplicaUsedCris.CheckKanzai = mclsUsedCris(i).CheckKanzai
        Next

    End Sub

    ''' <summary>
    ''' Copies the current record's fields onto the record under the target's cursor. An empty
    ''' target first gets one blank record through Add() so the setters have somewhere to write;
    ''' otherwise whatever record the target's cursor is on is overwritten, and nothing is written
    ''' when that cursor is off its list.
    ''' </summary>
    Public Sub ReplicaCurrent(ByVal clsReplicaUsedCris As classDataUsedCris)
        If clsReplicaUsedCris.Count = 0 Then
            clsReplicaUsedCris.Add()
        End If
        ' The source record is read straight from the array without CheckCurrentPotion: on an
        ' empty source this reads the blank slot, and a cursor beyond the array bounds raises an
        ' IndexOutOfRangeException.
        clsReplicaUsedCris.Code = mclsUsedCris(mlCurrentPos).Code
        clsReplicaUsedCris.HC = mclsUsedCris(mlCurrentPos).HC
        clsReplicaUsedCris.Name = mclsUsedCris(mlCurrentPos).Name
        clsReplicaUsedCris.Stand = mclsUsedCris(mlCurrentPos).Stand
        clsReplicaUsedCris.Stand2 = mclsUsedCris(mlCurrentPos).Stand2
        clsReplicaUsedCris.Unit = mclsUsedCris(mlCurrentPos).Unit
        clsReplicaUsedCris.UsedPrice1 = mclsUsedCris(mlCurrentPos).UsedPrice1
        clsReplicaUsedCris.UsedPrice2 = mclsUsedCris(mlCurrentPos).UsedPrice2
        clsReplicaUsedCris.UsedPrice3 = mclsUsedCris(mlCurrentPos).UsedPrice3
        clsReplicaUsedCris.UsedPrice4 = mclsUsedCris(mlCurrentPos).UsedPrice4
        clsReplicaUsedCris.FUsedPrice1 = mclsUsedCris(mlCurrentPos).FUsedPrice1
        clsReplicaUsedCris.FUsedPrice2 = mclsUsedCris(mlCurrentPos).FUsedPrice2
        clsReplicaUsedCris.FUsedPrice3 = mclsUsedCris(mlCurrentPos).FUsedPrice3
        clsReplicaUsedCris.FUsedPrice4 = mclsUsedCris(mlCurrentPos).FUsedPrice4
        clsReplicaUsedCris.SUsedPrice1 = mclsUsedCris(mlCurrentPos).SUsedPrice1
        clsReplicaUsedCris.SUsedPrice2 = mclsUsedCris(mlCurrentPos).SUsedPrice2
        clsReplicaUsedCris.SUsedPrice3 = mclsUsedCris(mlCurrentPos).SUsedPrice3
        clsReplicaUsedCris.SUsedPrice4 = mclsUsedCris(mlCurrentPos).SUsedPrice4
        clsReplicaUsedCris.ZUsedPrice1 = mclsUsedCris(mlCurrentPos).ZUsedPrice1
        clsReplicaUsedCris.ZUsedPrice2 = mclsUsedCris(mlCurrentPos).ZUsedPrice2
        clsReplicaUsedCris.ZUsedPrice3 = mclsUsedCris(mlCurrentPos).ZUsedPrice3
        clsReplicaUsedCris.ZUsedPrice4 = mclsUsedCris(mlCurrentPos).ZUsedPrice4
        clsReplicaUsedCris.EntPrice1 = mclsUsedCris(mlCurrentPos).EntPrice1
        clsReplicaUsedCris.EntPrice2 = mclsUsedCris(mlCurrentPos).EntPrice2
        clsReplicaUsedCris.EntPriceDay = mclsUsedCris(mlCurrentPos).EntPriceDay
        clsReplicaUsedCris.KUsedPrice1 = mclsUsedCris(mlCurrentPos).KUsedPrice1
        clsReplicaUsedCris.KUsedPrice2 = mclsUsedCris(mlCurrentPos).KUsedPrice2
        clsReplicaUsedCris.KUsedPrice3 = mclsUsedCris(mlCurrentPos).KUsedPrice3
        clsReplicaUsedCris.KUsedPrice4 = mclsUsedCris(mlCurrentPos).KUsedPrice4
        clsReplicaUsedCris.RoumuHosei = mclsUsedCris(mlCurrentPos).RoumuHosei
        clsReplicaUsedCris.Outline1 = mclsUsedCris(mlCurrentPos).Outline1
        clsReplicaUsedCris.Outline2 = mclsUsedCris(mlCurrentPos).Outline2
        clsReplicaUsedCris.Outline3 = mclsUsedCris(mlCurrentPos).Outline3
        clsReplicaUsedCris.Outline4 = mclsUsedCris(mlCurrentPos).Outline4
        clsReplicaUsedCris.Outline5 = mclsUsedCris(mlCurrentPos).Outline5
        clsReplicaUsedCris.Outline6 = mclsUsedCris(mlCurrentPos).Outline6
        clsReplicaUsedCris.Outline7 = mclsUsedCris(mlCurrentPos).Outline7
        clsReplicaUsedCris.Outline8 = mclsUsedCris(mlCurrentPos).Outline8
        clsReplicaUsedCris.ChangeCode = mclsUsedCris(mlCurrentPos).ChangeCode
        clsReplicaUsedCris.CriKind = mclsUsedCris(mlCurrentPos).CriKind
        clsReplicaUsedCris.AreaName1 = mclsUsedCris(mlCurrentPos).AreaName1
        clsReplicaUsedCris.AreaName2 = mclsUsedCris(mlCurrentPos).AreaName2
        clsReplicaUsedCris.AreaName3 = mclsUsedCris(mlCurrentPos).AreaName3
        clsReplicaUsedCris.AreaName4 = mclsUsedCris(mlCurrentPos).AreaName4
        clsReplicaUsedCris.CheckFactory = mclsUsedCris(mlCurrentPos).CheckFactory
        clsReplicaUsedCris.CheckProvide = mclsUsedCris(mlCurrentPos).CheckProvide
        clsReplicaUsedCris.CheckSyobun = mclsUsedCris(mlCurrentPos).CheckSyobun
        clsReplicaUsedCris.CheckKiki = mclsUsedCris(mlCurrentPos).CheckKiki
        clsReplicaUsedCris.CheckGenka = mclsUsedCris(mlCurrentPos).CheckGenka
        clsReplicaUsedCris.CheckGijyutu = mclsUsedCris(mlCurrentPos).CheckGijyutu
        clsReplicaUsedCris.CheckScrap = mclsUsedCris(mlCurrentPos).CheckScrap
        clsReplicaUsedCris.CheckKanzai = mclsUsedCris(mlCurrentPos).CheckKanzai

    End Sub

    ''' <summary>
    ''' Holds a single saved position; a second call overwrites the first.
    ''' </summary>
    Public Sub RemainPos()
        mlRemainPos = mlCurrentPos
    End Sub

    ''' <summary>
    ''' The saved index is restored without a range check, so deletions or a Clear in between can
    ''' leave it pointing elsewhere or past the end.
    ''' </summary>
    Public Sub ResumePos()
        mlCurrentPos = mlRemainPos
    End Sub

    ''' <summary>
    ''' Replaces the list with all rows of sTableName, appending each through Add and then setting
    ''' its fields through the properties, and finally empties that table. If the query returns no
    ''' table or no rows, the list stays empty but the table is still emptied.
    ''' </summary>
    Friend Sub LoadWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim i As Integer

        ' Starting from Clear means the load never merges with earlier contents.
        Call Clear()

        ' Rows are read through the shared gclsDbWork object, whereas the clearing DELETE
        ' afterwards runs through the clsDb argument; Using disposes the DataTable once the loop
        ' ends.
        Using tbUsedCri As DataTable = gclsDbWork.DataTable("SELECT * FROM " & sTableName)
            If Not (tbUsedCri Is Nothing) Then
                If tbUsedCri.Rows.Count > 0 Then
                    For i = 0 To tbUsedCri.Rows.Count - 1
                        ' Add returns the cursor onto the record, so a repeated non-empty code in
                        ' the table merges into the earlier record instead of adding a second one.
                        Me.Add(ThatsNull(tbUsedCri.Rows(i)("Code")))
                        ' ThatsNullNum with 0 and ThatsNull turn null columns into 0 and empty
                        ' strings, so every loaded field has a value.
                        Me.HC = ThatsNullNum(tbUsedCri.Rows(i)("HC"), 0)
                        Me.Name = ThatsNull(tbUsedCri.Rows(i)("cName"))
                        Me.Stand = ThatsNull(tbUsedCri.Rows(i)("cStand"))
                        'Stand2の追加
                        Me.Stand2 = ""
                        Me.Unit = ThatsNull(tbUsedCri.Rows(i)("cUnit"))
                        Me.UsedPrice1 = ThatsNullNum(tbUsedCri.Rows(i)("UsedPrice1"), 0)
                        Me.UsedPrice2 = ThatsNullNum(tbUsedCri.Rows(i)("UsedPrice2"), 0)
                        Me.UsedPrice3 = ThatsNullNum(tbUsedCri.Rows(i)("UsedPrice3"), 0)
                        Me.UsedPrice4 = ThatsNullNum(tbUsedCri.Rows(i)("UsedPrice4"), 0)
                        Me.FUsedPrice1 = ThatsNullNum(tbUsedCri.Rows(i)("FUsedPrice1"), 0)
                        Me.FUsedPrice2 = ThatsNullNum(tbUsedCri.Rows(i)("FUsedPrice2"), 0)
                        Me.FUsedPrice3 = ThatsNullNum(tbUsedCri.Rows(i)("FUsedPrice3"), 0)
                        Me.FUsedPrice4 = ThatsNullNum(tbUsedCri.Rows(i)("FUsedPrice4"), 0)
                        Me.SUsedPrice1 = ThatsNullNum(tbUsedCri.Rows(i)("SUsedPrice1"), 0)
                        Me.SUsedPrice2 = ThatsNullNum(tbUsedCri.Rows(i)("SUsedPrice2"), 0)
                        Me.SUsedPrice3 = ThatsNullNum(tbUsedCri.Rows(i)("SUsedPrice3"), 0)
                        Me.SUsedPrice4 = ThatsNullNum(tbUsedCri.Rows(i)("SUsedPrice4"), 0)
                        Me.ZUsedPrice1 = ThatsNullNum(tbUsedCri.Rows(i)("ZUsedPrice1"), 0)
                        Me.ZUsedPrice2 = ThatsNullNum(tbUsedCri.Rows(i)("ZUsedPrice2"), 0)
                        Me.ZUsedPrice3 = ThatsNullNum(tbUsedCri.Rows(i)("ZUsedPrice3"), 0)
                        Me.ZUsedPrice4 = ThatsNullNum(tbUsedCri.Rows(i)("ZUsedPrice4"), 0)
                        Me.EntPrice1 = ThatsNullNum(tbUsedCri.Rows(i)("EntPrice1"), 0)
                        Me.EntPrice2 = ThatsNullNum(tbUsedCri.Rows(i)("EntPrice2"), 0)
                        Me.EntPriceDay = ThatsNull(tbUsedCri.Rows(i)("EntPriceDay"))
                        Me.KUsedPrice1 = ThatsNullNum(tbUsedCri.Rows(i)("KUsedPrice1"), 0)
                        Me.KUsedPrice2 = ThatsNullNum(tbUsedCri.Rows(i)("KUsedPrice2"), 0)
                        Me.KUsedPrice3 = ThatsNullNum(tbUsedCri.Rows(i)("KUsedPrice3"), 0)
                        Me.KUsedPrice4 = ThatsNullNum(tbUsedCri.Rows(i)("KUsedPrice4"), 0)
                        Me.RoumuHosei = ThatsNull(tbUsedCri.Rows(i)("RoumuHosei"))
                        Me.Outline1 = ThatsNull(tbUsedCri.Rows(i)("Outline1"))
                        Me.Outline2 = ThatsNull(tbUsedCri.Rows(i)("Outline2"))
                        Me.Outline3 = ThatsNull(tbUsedCri.Rows(i)("Outline3"))
                        Me.Outline4 = ThatsNull(tbUsedCri.Rows(i)("Outline4"))
                        Me.Outline5 = ThatsNull(tbUsedCri.Rows(i)("Outline5"))
                        Me.Outline6 = ThatsNull(tbUsedCri.Rows(i)("Outline6"))
                        Me.Outline7 = ThatsNull(tbUsedCri.Rows(i)("Outline7"))
                        Me.Outline8 = ThatsNull(tbUsedCri.Rows(i)("Outline8"))
                        Me.ChangeCode = ThatsNull(tbUsedCri.Rows(i)("ChangeCode"))
                        Me.CriKind = ThatsNullNum(tbUsedCri.Rows(i)("CriKind"), 0)
                        Me.AreaName1 = ThatsNull(tbUsedCri.Rows(i)("地区名1"))
                        Me.AreaName2 = ThatsNull(tbUsedCri.Rows(i)("地区名2"))
                        Me.AreaName3 = ThatsNull(tbUsedCri.Rows(i)("地区名3"))
                        Me.AreaName4 = ThatsNull(tbUsedCri.Rows(i)("地区名4"))
                        ' A flag is True only when the column equals enumChkBool.Check; a null or
                        ' any other number gives False.
                        Me.CheckFactory = (ThatsNullNum(tbUsedCri.Rows(i)("FactChk"), 0) = enumChkBool.Check)
                        Me.CheckProvide = (ThatsNullNum(tbUsedCri.Rows(i)("ProvideChk"), 0) = enumChkBool.Check)
                        Me.CheckSyobun = (ThatsNullNum(tbUsedCri.Rows(i)("ZandoChk"), 0) = enumChkBool.Check)
                        Me.CheckKiki = (ThatsNullNum(tbUsedCri.Rows(i)("KikiChk"), 0) = enumChkBool.Check)
                        Me.CheckGenka = (ThatsNullNum(tbUsedCri.Rows(i)("CheckGenka"), 0) = enumChkBool.Check)
                        Me.CheckGijyutu = (ThatsNullNum(tbUsedCri.Rows(i)("CheckGijyutu"), 0) = enumChkBool.Check)
                        Me.CheckScrap = (ThatsNullNum(tbUsedCri.Rows(i)("CheckScrap"), 0) = enumChkBool.Check)
                        Me.CheckKanzai = (ThatsNullNum(tbUsedCri.Rows(i)("CheckKanzai"), 0) = enumChkBool.Check)
                    Next
                End If
            End If
        End Using

        ' Workテーブルをクリアします
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")

    End Sub

    ''' <summary>
    ''' Rewrites the work table from the whole list: it deletes every row, then follows the sequence
    ''' AddLoopBegin, and for each record AddNew, one AddData per column and AddUpdate, then
    ''' AddLoopEnd.
    ''' </summary>
    Friend Sub SaveWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim i As Integer

        ' The table is emptied before writing, so the stored rows always mirror the current list,
        ' including after deletions.
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")
        ' Stand2 is not among the columns written below.
        clsDb.AddLoopBegin(sTableName)
        For i = 0 To mlUsedCriCount - 1
            clsDb.AddNew(sTableName)
            clsDb.AddData("Code", mclsUsedCris(i).Code)
            clsDb.AddData("HC", mclsUsedCris(i).HC)
            clsDb.AddData("cName", mclsUsedCris(i).Name)
            clsDb.AddData("cStand", mclsUsedCris(i).Stand)
            clsDb.AddData("cUnit", mclsUsedCris(i).Unit)
            clsDb.AddData("UsedPrice1", mclsUsedCris(i).UsedPrice1)
            clsDb.AddData("UsedPrice2", mclsUsedCris(i).UsedPrice2)
            clsDb.AddData("UsedPrice3", mclsUsedCris(i).UsedPrice3)
            clsDb.AddData("UsedPrice4", mclsUsedCris(i).UsedPrice4)
            clsDb.AddData("FUsedPrice1", mclsUsedCris(i).FUsedPrice1)
            clsDb.AddData("FUsedPrice2", mclsUsedCris(i).FUsedPrice2)
            clsDb.AddData("FUsedPrice3", mclsUsedCris(i).FUsedPrice3)
            clsDb.AddData("FUsedPrice4", mclsUsedCris(i).FUsedPrice4)
            clsDb.AddData("SUsedPrice1", mclsUsedCris(i).SUsedPrice1)
            clsDb.AddData("SUsedPrice2", mclsUsedCris(i).SUsedPrice2)
            clsDb.AddData("SUsedPrice3", mclsUsedCris(i).SUsedPrice3)
            clsDb.AddData("SUsedPrice4", mclsUsedCris(i).SUsedPrice4)
            clsDb.AddData("ZUsedPrice1", mclsUsedCris(i).ZUsedPrice1)
            clsDb.AddData("ZUsedPrice2", mclsUsedCris(i).ZUsedPrice2)
            clsDb.AddData("ZUsedPrice3", mclsUsedCris(i).ZUsedPrice3)
            clsDb.AddData("ZUsedPrice4", mclsUsedCris(i).ZUsedPrice4)
            clsDb.AddData("EntPrice1", mclsUsedCris(i).EntPrice1)
            clsDb.AddData("EntPrice2", mclsUsedCris(i).EntPrice2)
            clsDb.AddData("EntPriceDay", mclsUsedCris(i).EntPriceDay)
            clsDb.AddData("KUsedPrice1", mclsUsedCris(i).KUsedPrice1)
            clsDb.AddData("KUsedPrice2", mclsUsedCris(i).KUsedPrice2)
            clsDb.AddData("KUsedPrice3", mclsUsedCris(i).KUsedPrice3)
            clsDb.AddData("KUsedPrice4", mclsUsedCris(i).KUsedPrice4)
            clsDb.AddData("RoumuHosei", mclsUsedCris(i).RoumuHosei)
            clsDb.AddData("Outline1", mclsUsedCris(i).Outline1)
            clsDb.AddData("Outline2", mclsUsedCris(i).Outline2)
            clsDb.AddData("Outline3", mclsUsedCris(i).Outline3)
            clsDb.AddData("Outline4", mclsUsedCris(i).Outline4)
            clsDb.AddData("Outline5", mclsUsedCris(i).Outline5)
            clsDb.AddData("Outline6", mclsUsedCris(i).Outline6)
            clsDb.AddData("Outline7", mclsUsedCris(i).Outline7)
            clsDb.AddData("Outline8", mclsUsedCris(i).Outline8)
            clsDb.AddData("ChangeCode", mclsUsedCris(i).ChangeCode)
            clsDb.AddData("CriKind", mclsUsedCris(i).CriKind)
            clsDb.AddData("地区名1", mclsUsedCris(i).AreaName1)
            clsDb.AddData("地区名2", mclsUsedCris(i).AreaName2)
            clsDb.AddData("地区名3", mclsUsedCris(i).AreaName3)
            clsDb.AddData("地区名4", mclsUsedCris(i).AreaName4)
            ' IIf maps each Boolean flag to enumChkBool.Check or NotCheck, the values LoadWorkDB
            ' tests for when reading back.
            clsDb.AddData("FactChk", IIf(mclsUsedCris(i).CheckFactory, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddData("ProvideChk", IIf(mclsUsedCris(i).CheckProvide, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddData("ZandoChk", IIf(mclsUsedCris(i).CheckSyobun, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddData("KikiChk", IIf(mclsUsedCris(i).CheckKiki, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddData("CheckGenka", IIf(mclsUsedCris(i).CheckGenka, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddData("CheckGijyutu", IIf(mclsUsedCris(i).CheckGijyutu, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddData("CheckScrap", IIf(mclsUsedCris(i).CheckScrap, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddData("CheckKanzai", IIf(mclsUsedCris(i).CheckKanzai, enumChkBool.Check, enumChkBool.NotCheck))
            clsDb.AddUpdate()
        Next
        clsDb.AddLoopEnd()
    End Sub

    ''' <summary>
    ''' Bubble sort by Code in ascending string order, swapping item references, then resets the
    ''' cursor and saved position to 0 and NoMatch to True.
    ''' </summary>
    Public Sub Sort()
        Dim i As Integer
        Dim j As Integer

        For i = 0 To mlUsedCriCount - 1
            ' The bound reduces to mlUsedCriCount - 1 - i, so each pass bubbles the largest
            ' remaining code to the end and the sorted tail is not revisited. Example C, A, B: the
            ' first pass gives A, C, B and then A, B, C, and later passes find nothing to swap.
            ' Strict less-than keeps records with equal codes in their original order.
            For j = 1 To mlUsedCriCount - 1 - i + 1 - 1
                If mclsUsedCris(j).Code < mclsUsedCris(j - 1).Code Then
                    Call SortSwap(j, j - 1)
                End If
            Next
        Next i

        ' Positions taken before sorting no longer refer to the same records, so both are reset.
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True

    End Sub
    ''' <summary>
    ''' Swaps object references, unlike Delete, which copies field values.
    ''' </summary>
    Private Sub SortSwap(ByVal lSwapPos1 As Integer, ByVal lSwapPos2 As Integer)
        Dim clsUsedCriWork As classDataUsedCri

        clsUsedCriWork = mclsUsedCris(lSwapPos1)
        mclsUsedCris(lSwapPos1) = mclsUsedCris(lSwapPos2)
        mclsUsedCris(lSwapPos2) = clsUsedCriWork

    End Sub

    ''' <summary>
    ''' Shared guard for every field property: True only when the list is non-empty and 0 &lt;=
    ''' cursor &lt; count. Example: with 3 records, cursor 2 gives True and cursor 3 or -1 gives
    ''' False.
    ''' </summary>
    Private Function CheckCurrentPotion() As Boolean
        Dim bRet As Boolean = True

        If mlUsedCriCount = 0 Then
            bRet = False
        Else
            If mlCurrentPos < 0 Or mlCurrentPos >= mlUsedCriCount Then
                bRet = False
            End If
        End If

        CheckCurrentPotion = bRet
    End Function

    ''' <summary>
    ''' Writes the whole list to clsUsedCri.csv on the current user's desktop, replacing any earlier
    ''' file of that name. A text field holding a comma or a double quote is quoted; a line break
    ''' inside a text field still splits the row. Flags are written as the text True or False,
    ''' not as enumChkBool numbers. Decimal values use the number format of the current culture.
    ''' </summary>
    Public Sub SaveFile()
        Dim sLine As String
        Dim sPath As String
        Dim i As Integer
        ' The desktop folder of the current user is the fixed destination; no other path can be
        ' chosen.
        sPath = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        sPath = AddYenMark(sPath) & "clsUsedCri.csv"

        sLine = ""
        sLine = ""

        ' Each header name, and later each value, is followed by a comma, so every line ends with
        ' a trailing comma and an empty last column.
        sLine = sLine & "Code" & ","
        sLine = sLine & "HC" & ","
        sLine = sLine & "Name" & ","
        sLine = sLine & "Stand" & ","
        sLine = sLine & "Stand2" & ","
        sLine = sLine & "Unit" & ","
        sLine = sLine & "UsedPrice1" & ","
        sLine = sLine & "UsedPrice2" & ","
        sLine = sLine & "UsedPrice3" & ","
        sLine = sLine & "UsedPrice4" & ","
        sLine = sLine & "FUsedPrice1" & ","
        sLine = sLine & "FUsedPrice2" & ","
        sLine = sLine & "FUsedPrice3" & ","
        sLine = sLine & "FUsedPrice4" & ","
        sLine = sLine & "SUsedPrice1" & ","
        sLine = sLine & "SUsedPrice2" & ","
        sLine = sLine & "SUsedPrice3" & ","
        sLine = sLine & "SUsedPrice4" & ","
        sLine = sLine & "ZUsedPrice1" & ","
        sLine = sLine & "ZUsedPrice2" & ","
        sLine = sLine & "ZUsedPrice3" & ","
        sLine = sLine & "ZUsedPrice4" & ","
        sLine = sLine & "EntPrice1" & ","
        sLine = sLine & "EntPrice2" & ","
        sLine = sLine & "EntPriceDay" & ","
        sLine = sLine & "KUsedPrice1" & ","
        sLine = sLine & "KUsedPrice2" & ","
        sLine = sLine & "KUsedPrice3" & ","
        sLine = sLine & "KUsedPrice4" & ","
        sLine = sLine & "RoumuHosei" & ","
        sLine = sLine & "Outline1" & ","
        sLine = sLine & "Outline2" & ","
        sLine = sLine & "Outline3" & ","
        sLine = sLine & "Outline4" & ","
        sLine = sLine & "Outline5" & ","
        sLine = sLine & "Outline6" & ","
        sLine = sLine & "Outline7" & ","
        sLine = sLine & "Outline8" & ","
        sLine = sLine & "ChangeCode" & ","
        sLine = sLine & "CriKind" & ","
        sLine = sLine & "AreaName1" & ","
        sLine = sLine & "AreaName2" & ","
        sLine = sLine & "AreaName3" & ","
        sLine = sLine & "AreaName4" & ","
        sLine = sLine & "CheckFactory" & ","
        sLine = sLine & "CheckProvide" & ","
        sLine = sLine & "CheckSyobun" & ","
        sLine = sLine & "CheckKiki" & ","
        sLine = sLine & "CheckGenka" & ","
        sLine = sLine & "CheckGijyutu" & ","
        sLine = sLine & "CheckScrap" & ","
        sLine = sLine & "CheckKanzai" & ","

        sLine = sLine & vbCrLf

        ' The header is written with append False, which truncates any earlier file before the
        ' rows are added.
        My.Computer.FileSystem.WriteAllText(sPath, sLine, False)

        For i = 0 To mlUsedCriCount - 1
            sLine = ""

            ' Code is written without CsvField, and so are ChangeCode, EntPriceDay and RoumuHosei
            ' further on.
            sLine = sLine & mclsUsedCris(i).Code & ","
            ' Numbers and flags are turned into text by string concatenation, so HC, the prices
            ' and CriKind follow the current culture's format.
            sLine = sLine & mclsUsedCris(i).HC & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Name) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Stand) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Stand2) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Unit) & ","
            sLine = sLine & mclsUsedCris(i).UsedPrice1 & ","
            sLine = sLine & mclsUsedCris(i).UsedPrice2 & ","
            sLine = sLine & mclsUsedCris(i).UsedPrice3 & ","
            sLine = sLine & mclsUsedCris(i).UsedPrice4 & ","
            sLine = sLine & mclsUsedCris(i).FUsedPrice1 & ","
            sLine = sLine & mclsUsedCris(i).FUsedPrice2 & ","
            sLine = sLine & mclsUsedCris(i).FUsedPrice3 & ","
            sLine = sLine & mclsUsedCris(i).FUsedPrice4 & ","
            sLine = sLine & mclsUsedCris(i).SUsedPrice1 & ","
            sLine = sLine & mclsUsedCris(i).SUsedPrice2 & ","
            sLine = sLine & mclsUsedCris(i).SUsedPrice3 & ","
            sLine = sLine & mclsUsedCris(i).SUsedPrice4 & ","
            sLine = sLine & mclsUsedCris(i).ZUsedPrice1 & ","
            sLine = sLine & mclsUsedCris(i).ZUsedPrice2 & ","
            sLine = sLine & mclsUsedCris(i).ZUsedPrice3 & ","
            sLine = sLine & mclsUsedCris(i).ZUsedPrice4 & ","
            sLine = sLine & mclsUsedCris(i).EntPrice1 & ","
            sLine = sLine & mclsUsedCris(i).EntPrice2 & ","
            sLine = sLine & mclsUsedCris(i).EntPriceDay & ","
            sLine = sLine & mclsUsedCris(i).KUsedPrice1 & ","
            sLine = sLine & mclsUsedCris(i).KUsedPrice2 & ","
            sLine = sLine & mclsUsedCris(i).KUsedPrice3 & ","
            sLine = sLine & mclsUsedCris(i).KUsedPrice4 & ","
            sLine = sLine & mclsUsedCris(i).RoumuHosei & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline1) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline2) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline3) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline4) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline5) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline6) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline7) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).Outline8) & ","
            sLine = sLine & mclsUsedCris(i).ChangeCode & ","
            sLine = sLine & mclsUsedCris(i).CriKind & ","
            sLine = sLine & CsvField(mclsUsedCris(i).AreaName1) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).AreaName2) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).AreaName3) & ","
            sLine = sLine & CsvField(mclsUsedCris(i).AreaName4) & ","
            sLine = sLine & mclsUsedCris(i).CheckFactory & ","
            sLine = sLine & mclsUsedCris(i).CheckProvide & ","
            sLine = sLine & mclsUsedCris(i).CheckSyobun & ","
            sLine = sLine & mclsUsedCris(i).CheckKiki & ","
            sLine = sLine & mclsUsedCris(i).CheckGenka & ","
            sLine = sLine & mclsUsedCris(i).CheckGijyutu & ","
            sLine = sLine & mclsUsedCris(i).CheckScrap & ","
            sLine = sLine & mclsUsedCris(i).CheckKanzai & ","
            sLine = sLine & vbCrLf
            ' Each row is appended with a separate WriteAllText call, so the file is opened once
            ' per record.
            My.Computer.FileSystem.WriteAllText(sPath, sLine, True)

        Next

    End Sub

    ''' <summary>
    ''' Resets every listed field of one slot to an empty string, 0 or False; Clear uses it on slot
    ''' 0.
    ''' </summary>
    Private Sub Init(ByVal nInitIndex As Integer)
        'コメントしたら機能した
        mclsUsedCris(nInitIndex).Code = ""
        mclsUsedCris(nInitIndex).HC = 0
        mclsUsedCris(nInitIndex).Name = ""
        mclsUsedCris(nInitIndex).Stand = ""
        mclsUsedCris(nInitIndex).Stand2 = ""
        mclsUsedCris(nInitIndex).Unit = ""
        mclsUsedCris(nInitIndex).UsedPrice1 = 0
        mclsUsedCris(nInitIndex).UsedPrice2 = 0
        mclsUsedCris(nInitIndex).UsedPrice3 = 0
        mclsUsedCris(nInitIndex).UsedPrice4 = 0
        mclsUsedCris(nInitIndex).FUsedPrice1 = 0
        mclsUsedCris(nInitIndex).FUsedPrice2 = 0
        mclsUsedCris(nInitIndex).FUsedPrice3 = 0
        mclsUsedCris(nInitIndex).FUsedPrice4 = 0
        mclsUsedCris(nInitIndex).SUsedPrice1 = 0
        mclsUsedCris(nInitIndex).SUsedPrice2 = 0
        mclsUsedCris(nInitIndex).SUsedPrice3 = 0
        mclsUsedCris(nInitIndex).SUsedPrice4 = 0
        mclsUsedCris(nInitIndex).ZUsedPrice1 = 0
        mclsUsedCris(nInitIndex).ZUsedPrice2 = 0
        mclsUsedCris(nInitIndex).ZUsedPrice3 = 0
        mclsUsedCris(nInitIndex).ZUsedPrice4 = 0
        mclsUsedCris(nInitIndex).EntPrice1 = 0
        mclsUsedCris(nInitIndex).EntPrice2 = 0
        mclsUsedCris(nInitIndex).EntPriceDay = ""
        mclsUsedCris(nInitIndex).KUsedPrice1 = 0
        mclsUsedCris(nInitIndex).KUsedPrice2 = 0
        mclsUsedCris(nInitIndex).KUsedPrice3 = 0
        mclsUsedCris(nInitIndex).KUsedPrice4 = 0
        mclsUsedCris(nInitIndex).RoumuHosei = ""
        mclsUsedCris(nInitIndex).Outline1 = ""
        mclsUsedCris(nInitIndex).Outline2 = ""
        mclsUsedCris(nInitIndex).Outline3 = ""
        mclsUsedCris(nInitIndex).Outline4 = ""
        mclsUsedCris(nInitIndex).Outline5 = ""
        mclsUsedCris(nInitIndex).Outline6 = ""
        mclsUsedCris(nInitIndex).Outline7 = ""
        mclsUsedCris(nInitIndex).Outline8 = ""
        mclsUsedCris(nInitIndex).ChangeCode = ""
        mclsUsedCris(nInitIndex).CriKind = 0
        mclsUsedCris(nInitIndex).AreaName1 = ""
        mclsUsedCris(nInitIndex).AreaName2 = ""
        mclsUsedCris(nInitIndex).AreaName3 = ""
        mclsUsedCris(nInitIndex).AreaName4 = ""
        mclsUsedCris(nInitIndex).CheckFactory = False
        mclsUsedCris(nInitIndex).CheckProvide = False
        mclsUsedCris(nInitIndex).CheckSyobun = False
        mclsUsedCris(nInitIndex).CheckKiki = False
        mclsUsedCris(nInitIndex).CheckGenka = False
        mclsUsedCris(nInitIndex).CheckGijyutu = False
        mclsUsedCris(nInitIndex).CheckScrap = False
        mclsUsedCris(nInitIndex).CheckKanzai = False

    End Sub

    ''' <summary>
    ''' For every array slot, copies the value of one named field into another through the item's
    ''' GetData and SetData, for example CopyField("UsedPrice1", "UsedPrice2"). The loop follows the
    ''' array length, so on an empty list it touches only the blank slot.
    ''' </summary>
    Public Sub CopyField(ByVal sSourceField As String, ByVal sTargetField As String)
        Dim nIdx As Integer
        For nIdx = 0 To mclsUsedCris.Length - 1

            Me.mclsUsedCris(nIdx).SetData(sTargetField, Me.mclsUsedCris(nIdx).GetData(sSourceField))
        Next
    End Sub


    'DB未接続のデータ操作時に使う
    Public Function GetDataTable() As DataTable
        ' Builds a detached DataTable with MakeDataTable's schema and adds one row per record.
        ' Because Code is the table's primary key, a second record with the same code makes
        ' Rows.Add fail, and a string longer than its column's MaxLength makes its assignment
        ' fail. Stand2 is not included.
        Dim dr As DataRow
        '/* 取得用のデータテーブルを生成 */
        Dim dt As DataTable = MakeDataTable()
        Dim nIndex As Int32
        '/* すべてのデータをデータテーブルへ */
        For nIndex = 0 To mlUsedCriCount - 1

            ' NewRow gives a row with the table's columns; it only becomes part of the table when
            ' Rows.Add runs.
            dr = dt.NewRow

            ' Decimal prices go into columns typed Double, and the DataTable converts them on
            ' assignment.
            dr("Code") = Me.mclsUsedCris(nIndex).Code
            dr("HC") = Me.mclsUsedCris(nIndex).HC
            dr("cName") = Me.mclsUsedCris(nIndex).Name
            dr("cStand") = Me.mclsUsedCris(nIndex).Stand
            dr("cUnit") = Me.mclsUsedCris(nIndex).Unit
            dr("UsedPrice1") = Me.mclsUsedCris(nIndex).UsedPrice1
            dr("UsedPrice2") = Me.mclsUsedCris(nIndex).UsedPrice2
            dr("UsedPrice3") = Me.mclsUsedCris(nIndex).UsedPrice3
            dr("UsedPrice4") = Me.mclsUsedCris(nIndex).UsedPrice4
            dr("FUsedPrice1") = Me.mclsUsedCris(nIndex).FUsedPrice1
            dr("FUsedPrice2") = Me.mclsUsedCris(nIndex).FUsedPrice2
            dr("FUsedPrice3") = Me.mclsUsedCris(nIndex).FUsedPrice3
            dr("FUsedPrice4") = Me.mclsUsedCris(nIndex).FUsedPrice4
            dr("SUsedPrice1") = Me.mclsUsedCris(nIndex).SUsedPrice1
            dr("SUsedPrice2") = Me.mclsUsedCris(nIndex).SUsedPrice2
            dr("SUsedPrice3") = Me.mclsUsedCris(nIndex).SUsedPrice3
            dr("SUsedPrice4") = Me.mclsUsedCris(nIndex).SUsedPrice4
            dr("ZUsedPrice1") = Me.mclsUsedCris(nIndex).ZUsedPrice1
            dr("ZUsedPrice2") = Me.mclsUsedCris(nIndex).ZUsedPrice2
            dr("ZUsedPrice3") = Me.mclsUsedCris(nIndex).ZUsedPrice3
            dr("ZUsedPrice4") = Me.mclsUsedCris(nIndex).ZUsedPrice4
            dr("EntPrice1") = Me.mclsUsedCris(nIndex).EntPrice1
            dr("EntPrice2") = Me.mclsUsedCris(nIndex).EntPrice2
            dr("EntPriceDay") = Me.mclsUsedCris(nIndex).EntPriceDay
            dr("KUsedPrice1") = Me.mclsUsedCris(nIndex).KUsedPrice1
            dr("KUsedPrice2") = Me.mclsUsedCris(nIndex).KUsedPrice2
            dr("KUsedPrice3") = Me.mclsUsedCris(nIndex).KUsedPrice3
            dr("KUsedPrice4") = Me.mclsUsedCris(nIndex).KUsedPrice4
            dr("RoumuHosei") = Me.mclsUsedCris(nIndex).RoumuHosei
            dr("Outline1") = Me.mclsUsedCris(nIndex).Outline1
            dr("Outline2") = Me.mclsUsedCris(nIndex).Outline2
            dr("Outline3") = Me.mclsUsedCris(nIndex).Outline3
            dr("Outline4") = Me.mclsUsedCris(nIndex).Outline4
            dr("Outline5") = Me.mclsUsedCris(nIndex).Outline5
            dr("Outline6") = Me.mclsUsedCris(nIndex).Outline6
            dr("Outline7") = Me.mclsUsedCris(nIndex).Outline7
            dr("Outline8") = Me.mclsUsedCris(nIndex).Outline8
            dr("ChangeCode") = Me.mclsUsedCris(nIndex).ChangeCode
            dr("CriKind") = Me.mclsUsedCris(nIndex).CriKind
            dr("地区名1") = Me.mclsUsedCris(nIndex).AreaName1
            dr("地区名2") = Me.mclsUsedCris(nIndex).AreaName2
            dr("地区名3") = Me.mclsUsedCris(nIndex).AreaName3
            dr("地区名4") = Me.mclsUsedCris(nIndex).AreaName4
            ' The flags are assigned as Booleans into Int32 columns, without the enumChkBool
            ' mapping that SaveWorkDB uses.
            dr("FactChk") = Me.mclsUsedCris(nIndex).CheckFactory
            dr("ProvideChk") = Me.mclsUsedCris(nIndex).CheckProvide
            dr("ZandoChk") = Me.mclsUsedCris(nIndex).CheckSyobun
            dr("KikiChk") = Me.mclsUsedCris(nIndex).CheckKiki
            dr("CheckGenka") = Me.mclsUsedCris(nIndex).CheckGenka
            dr("CheckGijyutu") = Me.mclsUsedCris(nIndex).CheckGijyutu
            dr("CheckScrap") = Me.mclsUsedCris(nIndex).CheckScrap
            dr("CheckKanzai") = Me.mclsUsedCris(nIndex).CheckKanzai

            ' Adding here is where the primary key on Code is enforced.
            dt.Rows.Add(dr)

        Next nIndex

        GetDataTable = dt
    End Function

    'DB未接続のデータ操作時に使う
    Public Sub LetDataTable(ByVal dt As DataTable)
        ' Resizes the list to the row count of dt, then overwrites each slot from the row with the
        ' same index. dt must not be Nothing: Rows is read in the first test, before the later
        ' Nothing check.
        Dim nIndex As Int32

        If dt.Rows.Count > Me.mlUsedCriCount Then
            ' Example: 2 records and 5 rows give three calls to Add(), each appending a blank
            ' record because no code is passed.
            For nIndex = 1 To dt.Rows.Count - Me.mlUsedCriCount
                Me.Add()
            Next nIndex
        Else
            ' Example: 5 records and 2 rows give three calls to Delete, each removing the current
            ' last index.
            For nIndex = 1 To Me.mlUsedCriCount - dt.Rows.Count
                ' Each pass removes the last item. Which slots are kept matters little, because
                ' the listed fields of every kept slot are overwritten below.
                Me.Delete(Me.mlUsedCriCount - 1)
            Next nIndex
        End If

        ' An empty table has already shrunk the list to zero records, so nothing is written.
        If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
            For nIndex = 0 To dt.Rows.Count - 1
                ' Writes straight into the array, bypassing the cursor, CheckCurrentPotion and the
                ' duplicate-code check Add performs.
                Me.mclsUsedCris(nIndex).Code = ThatsNull(dt.Rows(nIndex)("Code"))
                Me.mclsUsedCris(nIndex).HC = ThatsNullNum(dt.Rows(nIndex)("HC"), 0)
                Me.mclsUsedCris(nIndex).Name = ThatsNull(dt.Rows(nIndex)("cName"))
                Me.mclsUsedCris(nIndex).Stand = ThatsNull(dt.Rows(nIndex)("cStand"))
                ' No column feeds Stand2, so it is reset to an empty string.
                Me.mclsUsedCris(nIndex).Stand2 = ""
                Me.mclsUsedCris(nIndex).Unit = ThatsNull(dt.Rows(nIndex)("cUnit"))
                Me.mclsUsedCris(nIndex).UsedPrice1 = ThatsNullNum(dt.Rows(nIndex)("UsedPrice1"), 0)
                Me.mclsUsedCris(nIndex).UsedPrice2 = ThatsNullNum(dt.Rows(nIndex)("UsedPrice2"), 0)
                Me.mclsUsedCris(nIndex).UsedPrice3 = ThatsNullNum(dt.Rows(nIndex)("UsedPrice3"), 0)
                Me.mclsUsedCris(nIndex).UsedPrice4 = ThatsNullNum(dt.Rows(nIndex)("UsedPrice4"), 0)
                Me.mclsUsedCris(nIndex).FUsedPrice1 = ThatsNullNum(dt.Rows(nIndex)("FUsedPrice1"), 0)
                Me.mclsUsedCris(nIndex).FUsedPrice2 = ThatsNullNum(dt.Rows(nIndex)("FUsedPrice2"), 0)
                Me.mclsUsedCris(nIndex).FUsedPrice3 = ThatsNullNum(dt.Rows(nIndex)("FUsedPrice3"), 0)
                Me.mclsUsedCris(nIndex).FUsedPrice4 = ThatsNullNum(dt.Rows(nIndex)("FUsedPrice4"), 0)
                Me.mclsUsedCris(nIndex).SUsedPrice1 = ThatsNullNum(dt.Rows(nIndex)("SUsedPrice1"), 0)
                Me.mclsUsedCris(nIndex).SUsedPrice2 = ThatsNullNum(dt.Rows(nIndex)("SUsedPrice2"), 0)
                Me.mclsUsedCris(nIndex).SUsedPrice3 = ThatsNullNum(dt.Rows(nIndex)("SUsedPrice3"), 0)
                Me.mclsUsedCris(nIndex).SUsedPrice4 = ThatsNullNum(dt.Rows(nIndex)("SUsedPrice4"), 0)
                Me.mclsUsedCris(nIndex).ZUsedPrice1 = ThatsNullNum(dt.Rows(nIndex)("ZUsedPrice1"), 0)
                Me.mclsUsedCris(nIndex).ZUsedPrice2 = ThatsNullNum(dt.Rows(nIndex)("ZUsedPrice2"), 0)
                Me.mclsUsedCris(nIndex).ZUsedPrice3 = ThatsNullNum(dt.Rows(nIndex)("ZUsedPrice3"), 0)
                Me.mclsUsedCris(nIndex).ZUsedPrice4 = ThatsNullNum(dt.Rows(nIndex)("ZUsedPrice4"), 0)
                Me.mclsUsedCris(nIndex).EntPrice1 = ThatsNullNum(dt.Rows(nIndex)("EntPrice1"), 0)
                Me.mclsUsedCris(nIndex).EntPrice2 = ThatsNullNum(dt.Rows(nIndex)("EntPrice2"), 0)
                Me.mclsUsedCris(nIndex).EntPriceDay = ThatsNull(dt.Rows(nIndex)("EntPriceDay"))
                Me.mclsUsedCris(nIndex).KUsedPrice1 = ThatsNullNum(dt.Rows(nIndex)("KUsedPrice1"), 0)
                Me.mclsUsedCris(nIndex).KUsedPrice2 = ThatsNullNum(dt.Rows(nIndex)("KUsedPrice2"), 0)
                Me.mclsUsedCris(nIndex).KUsedPrice3 = ThatsNullNum(dt.Rows(nIndex)("KUsedPrice3"), 0)
                Me.mclsUsedCris(nIndex).KUsedPrice4 = ThatsNullNum(dt.Rows(nIndex)("KUsedPrice4"), 0)
                Me.mclsUsedCris(nIndex).RoumuHosei = ThatsNull(dt.Rows(nIndex)("RoumuHosei"))
                Me.mclsUsedCris(nIndex).Outline1 = ThatsNull(dt.Rows(nIndex)("Outline1"))
                Me.mclsUsedCris(nIndex).Outline2 = ThatsNull(dt.Rows(nIndex)("Outline2"))
                Me.mclsUsedCris(nIndex).Outline3 = ThatsNull(dt.Rows(nIndex)("Outline3"))
                Me.mclsUsedCris(nIndex).Outline4 = ThatsNull(dt.Rows(nIndex)("Outline4"))
                Me.mclsUsedCris(nIndex).Outline5 = ThatsNull(dt.Rows(nIndex)("Outline5"))
                Me.mclsUsedCris(nIndex).Outline6 = ThatsNull(dt.Rows(nIndex)("Outline6"))
                Me.mclsUsedCris(nIndex).Outline7 = ThatsNull(dt.Rows(nIndex)("Outline7"))
                Me.mclsUsedCris(nIndex).Outline8 = ThatsNull(dt.Rows(nIndex)("Outline8"))
                Me.mclsUsedCris(nIndex).ChangeCode = ThatsNull(dt.Rows(nIndex)("ChangeCode"))
                Me.mclsUsedCris(nIndex).CriKind = ThatsNullNum(dt.Rows(nIndex)("CriKind"), 0)
                Me.mclsUsedCris(nIndex).AreaName1 = ThatsNull(dt.Rows(nIndex)("地区名1"))
                Me.mclsUsedCris(nIndex).AreaName2 = ThatsNull(dt.Rows(nIndex)("地区名2"))
                Me.mclsUsedCris(nIndex).AreaName3 = ThatsNull(dt.Rows(nIndex)("地区名3"))
                Me.mclsUsedCris(nIndex).AreaName4 = ThatsNull(dt.Rows(nIndex)("地区名4"))
                ' Only a value equal to enumChkBool.Check gives True; a null reads as 0.
                Me.mclsUsedCris(nIndex).CheckFactory = (ThatsNullNum(dt.Rows(nIndex)("FactChk"), 0) = enumChkBool.Check)
                Me.mclsUsedCris(nIndex).CheckProvide = (ThatsNullNum(dt.Rows(nIndex)("ProvideChk"), 0) = enumChkBool.Check)
                Me.mclsUsedCris(nIndex).CheckSyobun = (ThatsNullNum(dt.Rows(nIndex)("ZandoChk"), 0) = enumChkBool.Check)
                Me.mclsUsedCris(nIndex).CheckKiki = (ThatsNullNum(dt.Rows(nIndex)("KikiChk"), 0) = enumChkBool.Check)

                Me.mclsUsedCris(nIndex).CheckGenka = (ThatsNullNum(dt.Rows(nIndex)("CheckGenka"), 0) = enumChkBool.Check)
                Me.mclsUsedCris(nIndex).CheckGijyutu = (ThatsNullNum(dt.Rows(nIndex)("CheckGijyutu"), 0) = enumChkBool.Check)
                Me.mclsUsedCris(nIndex).CheckScrap = (ThatsNullNum(dt.Rows(nIndex)("CheckScrap"), 0) = enumChkBool.Check)
                Me.mclsUsedCris(nIndex).CheckKanzai = (ThatsNullNum(dt.Rows(nIndex)("CheckKanzai"), 0) = enumChkBool.Check)
            Next nIndex
        End If
    End Sub


    ''' <summary>
    ''' Builds the empty "UsedEntry" schema used by GetDataTable: string columns carry MaxLength
    ''' limits, prices are Double and flags Int32. Column names follow the work table (cName,
    ''' cStand, cUnit, 地区名1 to 4, FactChk and so on).
    ''' </summary>
    Private Function MakeDataTable() As Data.DataTable
        '/* テーブル名、行の宣言 */
        Dim dt As New Data.DataTable("UsedEntry")
        Dim col As Data.DataColumn
        '/*  テーブルカラムプロパティの設定  */

        col = dt.Columns.Add("Code", Type.GetType("System.String"))
        ' Code accepts up to 200 characters.
        col.MaxLength = 200
        col = dt.Columns.Add("HC", Type.GetType("System.Double"))
        col = dt.Columns.Add("cName", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("cStand", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("cUnit", Type.GetType("System.String"))
        col.MaxLength = 12
        col = dt.Columns.Add("UsedPrice1", Type.GetType("System.Double"))
        col = dt.Columns.Add("UsedPrice2", Type.GetType("System.Double"))
        col = dt.Columns.Add("UsedPrice3", Type.GetType("System.Double"))
        col = dt.Columns.Add("UsedPrice4", Type.GetType("System.Double"))
        col = dt.Columns.Add("FUsedPrice1", Type.GetType("System.Double"))
        col = dt.Columns.Add("FUsedPrice2", Type.GetType("System.Double"))
        col = dt.Columns.Add("FUsedPrice3", Type.GetType("System.Double"))
        col = dt.Columns.Add("FUsedPrice4", Type.GetType("System.Double"))
        col = dt.Columns.Add("SUsedPrice1", Type.GetType("System.Double"))
        col = dt.Columns.Add("SUsedPrice2", Type.GetType("System.Double"))
        col = dt.Columns.Add("SUsedPrice3", Type.GetType("System.Double"))
        col = dt.Columns.Add("SUsedPrice4", Type.GetType("System.Double"))
        col = dt.Columns.Add("ZUsedPrice1", Type.GetType("System.Double"))
        col = dt.Columns.Add("ZUsedPrice2", Type.GetType("System.Double"))
        col = dt.Columns.Add("ZUsedPrice3", Type.GetType("System.Double"))
        col = dt.Columns.Add("ZUsedPrice4", Type.GetType("System.Double"))
        col = dt.Columns.Add("EntPrice1", Type.GetType("System.Double"))
        col = dt.Columns.Add("EntPrice2", Type.GetType("System.Double"))
        col = dt.Columns.Add("EntPriceDay", Type.GetType("System.String"))
        col.MaxLength = 10
        col = dt.Columns.Add("OutLine1", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("OutLine2", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("OutLine3", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("OutLine4", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("OutLine5", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("OutLine6", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("OutLine7", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("OutLine8", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("FactChk", Type.GetType("System.Int32"))
        col = dt.Columns.Add("ProvideChk", Type.GetType("System.Int32"))
        col = dt.Columns.Add("ZandoChk", Type.GetType("System.Int32"))
        col = dt.Columns.Add("ChangeCode", Type.GetType("System.String"))
        col.MaxLength = 15
        col = dt.Columns.Add("CriKind", Type.GetType("System.Int32"))
        col = dt.Columns.Add("地区名1", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("地区名2", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("地区名3", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("地区名4", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("KUsedPrice1", Type.GetType("System.Double"))
        col = dt.Columns.Add("KUsedPrice2", Type.GetType("System.Double"))
        col = dt.Columns.Add("KUsedPrice3", Type.GetType("System.Double"))
        col = dt.Columns.Add("KUsedPrice4", Type.GetType("System.Double"))
        col = dt.Columns.Add("KikiChk", Type.GetType("System.Int32"))
        col = dt.Columns.Add("RoumuHosei", Type.GetType("System.String"))
        col.MaxLength = 255
        col = dt.Columns.Add("CheckGenka", Type.GetType("System.Int32"))
        col = dt.Columns.Add("CheckGijyutu", Type.GetType("System.Int32"))
        col = dt.Columns.Add("CheckScrap", Type.GetType("System.Int32"))
        col = dt.Columns.Add("CheckKanzai", Type.GetType("System.Int32"))


        '/******************************/
        '/*	キーの設定	(値は配列で指定)  */
        '/******************************/
        Dim pk(1) As Data.DataColumn
        ' Code becomes the primary key, so every row in a table built from this schema needs a
        ' distinct code.
        pk(0) = dt.Columns("Code")
        dt.PrimaryKey = pk

        '/******************************/
        '/*	関数の終了処理			*/
        '/******************************/
        Return dt
    End Function

End Class

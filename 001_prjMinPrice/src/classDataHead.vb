' Keeps an in-memory table of header records and reads or writes one record at a time through the
' row index held in mlCurrentPos. Each record holds an ID and sort number, codes, four level
' names, name/standard/unit text, four numbered quantity/price/total groups, several prefixed
' price/total groups, outline lines, split standards, reference, creation date, new codes and two
' flags. Every accessor checks CheckCurrentPotion first; when it fails, getters fall back to 0 or
' "0" and setters drop the value. Callers must put the target row into dtHead and set the position
' before using the properties. Changing HeadNo or ID raises bNeedSort, which tells other code that
' row order may be out of date.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Public Class classDataHead
	' 表示用DataTable
	Private dtHead As New DataTable
	''' <summary>
	''' dvHead is taken from dtHead.DefaultView, so it follows dtHead's rows and columns live.
	''' Sorting or filtering the view does not change the order of dtHead.Rows, which is what
	''' mlCurrentPos indexes.
	''' </summary>
	Private dvHead As DataView
	' 現在のＥｘｃｅｌ位置
	Private mlCurrentPos As Long = 0
	' 以前の位置
	Private mlRemainPos() As Long
	' 以前の位置数
	Private mlRemainPosCount As Long
    ' マッチしているデータ有るか？
    Private mbNoMatch As Boolean = True
    ' ソートの必要有無
    Private bNeedSort As Boolean = False

    ''' <summary>
    ''' Builds the full column schema once, in a fixed order, so each property below can address its
    ''' column by name. No rows are created here. Adding a property means adding its column here
    ''' with the same name, or the accessor fails at run time.
    ''' </summary>
    Public Sub New()

        ' One DataColumn variable is reused for every column. Each block must assign a New
        ' DataColumn before setting properties, because a column object can belong to only one
        ' table.
        Dim Column As DataColumn      '  DataTableカラム作成用

        ' The view is taken before any columns exist. This still works because a DataView reads
        ' the table's schema and rows live rather than taking a snapshot.
        dvHead = dtHead.DefaultView

        '----------------------------------------
        '       テーブル１　作成
        '----------------------------------------
        ' テーブル１に列を追加
        Column = New DataColumn
        ' The type is resolved from its name string at run time. A misspelled name yields Nothing,
        ' and the column then fails when it is added rather than at compile time.
        Column.DataType = System.Type.GetType("System.Int32")
        ' HeadNo and ID are the only Int32 columns with setters in this class, and the only ones
        ' whose changes raise bNeedSort.
        Column.ColumnName = "HeadNo"
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.Int32")
        Column.ColumnName = "ID"
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Code"
        ' For string columns, DataTable enforces MaxLength on assignment. Storing a 201-character
        ' code here raises an ArgumentException from the setter rather than truncating the text.
        Column.MaxLength = 200
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' ReCode and NowCode share Code's 200-character limit, so the same text can be moved
        ' between the three columns without hitting a length error.
        Column.ColumnName = "ReCode"
        Column.MaxLength = 200
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "NowCode"
        Column.MaxLength = 200
        dtHead.Columns.Add(Column)

        '２００６／０１／１３ 追加
        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' Level0 through Level3 form a four-step group of 255-character text columns, each read
        ' and written independently by its own property.
        Column.ColumnName = "Level0"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Level1"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Level2"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Level3"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        ' ２００５／１１／０５　仕様変更
        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' hName and hStand allow 255 characters. hStand1 and hStand2, added further down, allow
        ' only 127 each.
        Column.ColumnName = "hName"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)
        ' ２００５／１１／０５　仕様変更
        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "hStand"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "hUnit"
        ' At 12 characters, hUnit has the tightest text limit apart from Makeday. A 13-character
        ' unit string makes the hUnit setter throw.
        Column.MaxLength = 12
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' Quantities, prices and totals are kept as strings up to 50 characters, not numbers. The
        ' table does no arithmetic, so nothing keeps Total1 equal to Quantity1 times Price1 unless
        ' callers compute and store it.
        Column.ColumnName = "Quantity1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Price1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Total1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Quantity2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Price2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Total2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Quantity3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Price3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Total3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Quantity4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Price4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Total4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' The F-, S-, Z- and K-prefixed groups each repeat a Price/Total pair for indexes 1 to 4.
        ' They follow the same 50-character string rule as the unprefixed Price and Total columns.
        Column.ColumnName = "FPrice1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "FTotal1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "FPrice2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "FTotal2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "FPrice3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "FTotal3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "FPrice4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "FTotal4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' The S-prefixed pairs follow the F-prefixed ones in column order, so their ordinal
        ' positions depend on this block staying where it is.
        Column.ColumnName = "SPrice1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "STotal1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "SPrice2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "STotal2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "SPrice3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "STotal3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "SPrice4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "STotal4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' The Z-prefixed Price/Total pairs close the 1–4 price groups that come before the outline
        ' columns.
        Column.ColumnName = "ZPrice1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "ZTotal1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "ZPrice2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "ZTotal2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "ZPrice3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "ZTotal3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "ZPrice4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "ZTotal4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' Outline1 to Outline8 are eight parallel 255-character text slots with no link to the
        ' numbered price groups.
        Column.ColumnName = "Outline1"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Outline2"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Outline3"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Outline4"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Outline5"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Outline6"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Outline7"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Outline8"
        Column.MaxLength = 255
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "hStand1"
        ' hStand1 and hStand2 are 127 characters each, so together they hold at most 254
        ' characters. That is one less than the 255 allowed in hStand.
        Column.MaxLength = 127
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "hStand2"
        Column.MaxLength = 127
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UserCode"
        ' UserCode is a 50-character string, unlike the 200 allowed for Code, ReCode and NowCode.
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        ' 参照
        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Reference"
        Column.MaxLength = 64
        dtHead.Columns.Add(Column)

        ' 作成日
        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "Makeday"
        ' The creation date is stored as text of at most 10 characters, not as a DateTime. No date
        ' validation or date sorting happens at the table level.
        Column.MaxLength = 10
        dtHead.Columns.Add(Column)

        ' 新規品目コード
        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' NewReCode and NewNowCode mirror ReCode and NowCode with the same 200-character limit, so
        ' the current and new codes can sit side by side in a row.
        Column.ColumnName = "NewReCode"
        Column.MaxLength = 200
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "NewNowCode"
        Column.MaxLength = 200
        dtHead.Columns.Add(Column)

        ' チェンジフラグ
        Column = New DataColumn
        ' ChangeFlg is an Int32 with no default value, so a new row holds DBNull here until
        ' something assigns it.
        Column.DataType = System.Type.GetType("System.Int32")
        Column.ColumnName = "ChangeFlg"
        dtHead.Columns.Add(Column)

        ' 表示
        Column = New DataColumn
        ' The Boolean column uses the name 表示 as given. Any filter or grid binding must use
        ' exactly that name.
        Column.DataType = System.Type.GetType("System.Boolean")
        Column.ColumnName = "表示"
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' The UK- and UG-prefixed columns pair up per index 1 to 4 as two Price columns, with no
        ' Total column, unlike the other prefixed groups.
        Column.ColumnName = "UKPrice1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UGPrice1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UKPrice2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UGPrice2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UKPrice3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UGPrice3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UKPrice4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "UGPrice4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        ' The K-prefixed Price/Total pairs are the last columns added, so they occupy the final
        ' ordinal positions in the schema.
        Column.ColumnName = "KPrice1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "KTotal1"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "KPrice2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "KTotal2"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "KPrice3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "KTotal3"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "KPrice4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

        Column = New DataColumn
        Column.DataType = System.Type.GetType("System.String")
        Column.ColumnName = "KTotal4"
        Column.MaxLength = 50
        dtHead.Columns.Add(Column)

    End Sub

    ''' <summary>
    ''' Integer view of the current row's HeadNo. The getter returns 0 when CheckCurrentPotion
    ''' fails, and it also returns 0 when ThatsNullNum maps the stored value to its fallback of 0.
    ''' </summary>
    Public Property HeadNo() As Integer
        Get
            Dim ret As Integer = 0
            ' The guard runs before any row access, so reading with no valid position yields 0
            ' instead of indexing dtHead.Rows.
            If CheckCurrentPotion() Then
                ret = CInt(ThatsNullNum(dtHead.Rows(mlCurrentPos)("HeadNo"), 0))
            End If
            Return ret
        End Get
        Set(ByVal value As Integer)
            If CheckCurrentPotion() Then
                ' The old value is compared before overwriting so that only a real change raises
                ' bNeedSort. For example, if the row holds 5, setting 5 leaves the flag alone and
                ' setting 7 raises it. These setters only ever set the flag to True and never
                ' clear it.
                If ThatsNullNum(dtHead.Rows(mlCurrentPos)("HeadNo"), 0) <> value Then
                    bNeedSort = True
                End If
                ' When CheckCurrentPotion fails, the assignment is skipped without any error, so
                ' the caller gets no sign that the value was dropped.
                dtHead.Rows(mlCurrentPos)("HeadNo") = ThatsNullNum(value, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as HeadNo: an Integer getter defaulting to 0, and a setter that
    ''' raises bNeedSort when the stored ID actually changes.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Dim ret As Integer = 0
            If CheckCurrentPotion() Then
                ret = CInt(ThatsNullNum(dtHead.Rows(mlCurrentPos)("ID"), 0))
            End If
            Return ret
        End Get
        Set(ByVal value As Integer)
            If CheckCurrentPotion() Then
                ' A change of ID is treated like a change of HeadNo and marks the rows as needing
                ' a re-sort, even though no view sort is set in this code.
                If ThatsNullNum(dtHead.Rows(mlCurrentPos)("ID"), 0) <> value Then
                    bNeedSort = True
                End If
                dtHead.Rows(mlCurrentPos)("ID") = ThatsNullNum(value, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The fallback is the string "0", not an empty string. With no valid position, Code returns
    ''' "0", which a caller could mistake for a real code.
    ''' </summary>
    Public Property Code() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ' The stored value goes through ThatsNull before it is returned, so a DBNull cell
                ' is never handed back directly as the property result.
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Code"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                ' Unlike HeadNo and ID, changing Code does not raise bNeedSort, even though it may
                ' change how rows should be ordered.
                dtHead.Rows(mlCurrentPos)("Code") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same guarded read and write pattern as Code against the ReCode column. It also
    ''' returns "0" when the position check fails.
    ''' </summary>
    Public Property ReCode() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("ReCode"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ReCode") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes NowCode for the current row. A ThatsNull result longer than 200 characters
    ''' makes the setter throw.
    ''' </summary>
    Public Property NowCode() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("NowCode"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("NowCode") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Level0 through Level3 each map one-to-one onto their columns, with "0" as the fallback when
    ''' the position is not valid.
    ''' </summary>
    Public Property Level0() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Level0"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Level0") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Level1() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Level1"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Level1") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Level2() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Level2"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Level2") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Level3() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Level3"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Level3") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The hName and hStand accessors write to 255-character columns, so they accept longer text
    ''' than the code properties do.
    ''' </summary>
    Public Property hName() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("hName"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("hName") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property hStand() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("hStand"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("hStand") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because of the 12-character column limit, this setter is the most likely to throw on long
    ''' input. For example, assigning "pieces-per-box" (14 characters) raises an ArgumentException
    ''' once it passes the position check.
    ''' </summary>
    Public Property hUnit() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("hUnit"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("hUnit") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quantity1, Price1 and Total1 are stored and returned as text. Setting one does not update
    ''' the others, and numeric parsing is left to the caller.
    ''' </summary>
    Public Property Quantity1() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity1"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Quantity1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price1 is stored independently of Quantity1 and Total1. Writing it leaves both of those
    ''' columns unchanged.
    ''' </summary>
    Public Property Price1() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Price1"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Price1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total1 is not recomputed here. It holds whatever string was last stored, or "0" when the
    ''' position check fails.
    ''' </summary>
    Public Property Total1() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Total1"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Total1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Group 2 repeats group 1's pattern exactly against Quantity2, Price2 and Total2.
    ''' </summary>
    Public Property Quantity2() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity2"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Quantity2") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Price2() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Price2"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Price2") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Total2() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Total2"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Total2") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Group 3 follows the same string-only, guard-first pattern against the index-3 columns.
    ''' </summary>
    Public Property Quantity3() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity3"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Quantity3") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Price3() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Price3"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Price3") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Total3() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Total3"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Total3") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Group 4 is the last of the unprefixed quantity/price/total groups, and its accessors behave
    ''' like the three groups before it.
    ''' </summary>
    Public Property Quantity4() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity4"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Quantity4") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Price4() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Price4"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Price4") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property Total4() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("Total4"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Total4") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The F-prefixed accessors use the same guarded pattern against the FPrice1 and FTotal1
    ''' columns. Nothing ties their values to Price1 or Total1.
    ''' </summary>
    Public Property FPrice1() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("FPrice1"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("FPrice1") = ThatsNull(value)
            End If
        End Set
    End Property

    Public Property FTotal1() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("FTotal1"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("FTotal1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FPrice2 reads and writes its own column only. With no valid position it returns "0" and
    ''' ignores assignments.
    ''' </summary>
    Public Property FPrice2() As String
        Get
            Dim ret As String = "0"
            If CheckCurrentPotion() Then
                ret = ThatsNull(dtHead.Rows(mlCurrentPos)("FPrice2"))
            End If
            Return ret
        End Get
        Set(ByVal value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("FPrice2") = ThatsNull(value)
            End If
        End Set
    End Property

End Class

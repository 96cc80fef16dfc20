''' <summary>
''' Builds the column layouts of two shared working DataTables: one for per-page drawing objects
''' with operators, text and coordinates, and one for report detail rows with hierarchy levels,
''' names, quantities, prices and totals. InitWorkDataSet replaces both global tables with new,
''' empty instances and then adds their columns. InitWorkDataSetTj gives a caller its own table with
''' the same StreamTj layout. Because each call creates new objects, any reference still held to an
''' earlier table keeps its old rows and is not updated.
''' </summary>
Module mdlDataBase

    ''' <summary>
    ''' Reassigned on every InitWorkDataSet call rather than emptied, so code that kept the previous
    ''' object will not see later rows.
    ''' </summary>
    Friend gdtTj As DataTable         '統計とレイアウト基準
    Friend gdtHead As DataTable         '鏡とのデータグリッドビュー

    ''' <summary>
    ''' データベースの初期化
    ''' </summary>
    Friend Sub InitWorkDataSet()
        gdtTj = New DataTable
        gdtTj.Clear()
        Call InitWorkDBStreamTj(gdtTj)

        gdtHead = New DataTable
        gdtHead.Clear()
        Call InitWorkDBStreamHead()

    End Sub


    ''' <summary>
    ''' データベースの初期化
    ''' </summary>
    Friend Sub InitWorkDataSetTj(ByRef targetDt As DataTable)
        ' ByRef lets the new table replace the caller's variable; with ByVal the caller would keep
        ' pointing at its old table.
        targetDt = New DataTable
        targetDt.Clear()
        Call InitWorkDBStreamTj(targetDt)

    End Sub

    ''' <summary>
    ''' Columns are only added here, so a second call on the same table throws
    ''' DuplicateNameException; both callers pass a table created just before.
    ''' </summary>
    Private Sub InitWorkDBStreamTj(ByRef targetDt As DataTable)
        Dim col As DataColumn

        targetDt.TableName = "StreamTj"

        targetDt.Columns.Add("PageNo", Type.GetType("System.Int32"))            'ページ番号
        targetDt.Columns.Add("ReportId", Type.GetType("System.Int32"))                 '内訳連番
        targetDt.Columns.Add("ObjOrder", Type.GetType("System.Int32"))          'オブジェクト順序
        ' With MaxLength set, assigning a longer string to this column throws instead of
        ' truncating.
        col = targetDt.Columns.Add("Operator", Type.GetType("System.String")) : col.MaxLength = 64
        col = targetDt.Columns.Add("Text", Type.GetType("System.String")) : col.MaxLength = 255

        targetDt.Columns.Add("X1", Type.GetType("System.Decimal"))                      'X1座標
        targetDt.Columns.Add("Y1", Type.GetType("System.Decimal"))                      'Y1座標

        targetDt.Columns.Add("X2", Type.GetType("System.Decimal"))              'X2座標
        targetDt.Columns.Add("Y2", Type.GetType("System.Decimal"))              'Y2座標
        targetDt.Columns.Add("Tfs", Type.GetType("System.Decimal"))

    End Sub


    '鏡ビュー用テーブル
    Private Sub InitWorkDBStreamHead()
        Dim col As DataColumn

        gdtHead.TableName = "StreamHead"
        gdtHead.Columns.Add("ReportId", Type.GetType("System.Int32"))                 '内訳連番
        gdtHead.Columns.Add("ReportNo", Type.GetType("System.Int32"))                 '報告書項目連番
        gdtHead.Columns.Add("LineNo", Type.GetType("System.Int32"))                 '報告書内明細行連番
        gdtHead.Columns.Add("PageNo", Type.GetType("System.Int32"))                 'ページ
        gdtHead.Columns.Add("Musi", Type.GetType("System.Int32"))                 'Musi項目？
        gdtHead.Columns.Add("BodyDelimiter", Type.GetType("System.Int32"))                 'デリミタ　BC0000　EC0000　EC000Enのいずれか

        col = gdtHead.Columns.Add("Level0", Type.GetType("System.String")) : col.MaxLength = 255
        col = gdtHead.Columns.Add("Level1", Type.GetType("System.String")) : col.MaxLength = 255
        col = gdtHead.Columns.Add("Level2", Type.GetType("System.String")) : col.MaxLength = 255
        col = gdtHead.Columns.Add("Level3", Type.GetType("System.String")) : col.MaxLength = 255

        col = gdtHead.Columns.Add("hName", Type.GetType("System.String")) : col.MaxLength = 255
        col = gdtHead.Columns.Add("hStand", Type.GetType("System.String")) : col.MaxLength = 255
        col = gdtHead.Columns.Add("hUnit", Type.GetType("System.String")) : col.MaxLength = 255

        gdtHead.Columns.Add("Quantity1", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Quantity2", Type.GetType("System.Decimal"))

        gdtHead.Columns.Add("Price1", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Price2", Type.GetType("System.Decimal"))

        gdtHead.Columns.Add("Total1", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Total2", Type.GetType("System.Decimal"))

        col = gdtHead.Columns.Add("Outline1", Type.GetType("System.String")) : col.MaxLength = 255

        gdtHead.Columns.Add("UserCode", Type.GetType("System.Int32"))

        gdtHead.Columns.Add("UserCodeType", Type.GetType("System.Int32"))

        col = gdtHead.Columns.Add("KanriCode", Type.GetType("System.String")) : col.MaxLength = 255

        ' No MaxLength is set on the Temp columns, unlike the other string columns, so they take
        ' strings of any length.
        gdtHead.Columns.Add("Temp1", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp2", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp3", Type.GetType("System.String"))

    End Sub


End Module

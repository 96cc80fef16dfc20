' Wraps one OleDb connection to a Jet database file and offers query, scalar, schema, transaction,
' row-insert and table-edit helpers that all run over it. The ConnectionPath setter builds the
' connection string that every other method relies on. Most methods open the connection only when
' it is not open and close it again only if they opened it, so a caller who opened it first
' (through ConnectionOpen, BeginTrans, AddNew, AddLoopBegin or EditTable) keeps it open across
' calls. When a transaction is active, it is attached to each command built here. Inserts run as
' AddNew, AddData, AddUpdate, or in bulk as AddLoopBegin, repeated AddNew/AddData/AddUpdate, then
' AddLoopEnd; edits run as EditTable followed by EditTableUpdate.
Imports System.Data.OleDb

Friend Class classHandleDatabase

    ''' <summary>
    ''' The single connection that every method works on. The constructor creates it, and
    ''' ConnectionDispose sets it to Nothing; after that only the ConnectionPath setter creates a
    ''' new one.
    ''' </summary>
    Private WithEvents con As Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Holds the path exactly as it was passed to ConnectionPath; the connection string is built
    ''' from the same value.
    ''' </summary>
    Private msPath As String

    Private mAddCommand As Data.OleDb.OleDbCommand
    Private mAddAdapter As Data.OleDb.OleDbDataAdapter
    Private mAddTable As Data.DataTable
    ''' <summary>
    ''' The row being filled by AddData. AddNew creates it detached from mAddTable, and only
    ''' AddUpdate attaches it with Rows.Add.
    ''' </summary>
    Private mAddRow As Data.DataRow
    ''' <summary>
    ''' The table that the current add objects were built for. AddNew compares a new table name
    ''' against it to decide whether those objects must be released and rebuilt.
    ''' </summary>
    Private msAddTableName As String
    ''' <summary>
    ''' True when AddNew or AddLoopBegin opened the connection itself. AddUpdate (outside loop
    ''' mode), AddCancel and AddLoopEnd then close it and reset this flag.
    ''' </summary>
    Private mbAddOpenCon As Boolean
    ''' <summary>
    ''' When True, AddUpdate only attaches each row to mAddTable, and saving is deferred to
    ''' AddLoopEnd, which writes all added rows at once.
    ''' </summary>
    Private mbAddLoopBegin As Boolean
    Private mEditCommand As Data.OleDb.OleDbCommand
    Private mEditAdapter As Data.OleDb.OleDbDataAdapter
    Private mEditTable As Data.DataTable
    ''' <summary>
    ''' True when EditTable opened the connection. EditTableUpdate then closes it once the changes
    ''' are written.
    ''' </summary>
    Private mbEditOpenCon As Boolean
    ''' <summary>
    ''' The active transaction, or Nothing. Every command built while it is set gets it attached;
    ''' OleDb refuses to run a command without it while the connection has a pending local
    ''' transaction.
    ''' </summary>
    Private mOleDbTransaction As Data.OleDb.OleDbTransaction
    ''' <summary>
    ''' True when BeginTrans opened the connection, so that CommitTrans or Rollback closes it again.
    ''' When the connection was already open, it stays open after the transaction ends.
    ''' </summary>
    Private mbTransactionOpenCon As Boolean
    ''' <summary>
    ''' The key of whoever opened the connection through ConnectionOpen. A non-forced
    ''' ConnectionClose closes the connection only for an equal key, and Nothing means that no key
    ''' holds the connection.
    ''' </summary>
    Private mvConnectionCloseKey As Object
    ''' <summary>
    ''' Last error caught by the ConnectionPath setter, which is the only place these two fields are
    ''' set. GetLastErrNumber and GetLastErrDescription read them, and ClearErr resets them.
    ''' </summary>
    Private mlLastErrNumber As Integer = 0
    Private msLastErrDescription As String = ""

    Public Sub New()
        ' The connection starts with an empty connection string, so DataTable returns Nothing and
        ' the other methods fail on Open until ConnectionPath is set.
        con = New OleDbConnection
    End Sub

    '**************************************************************************************************
    'プロパティ定義
    '**************************************************************************************************
    'PROPERTY: ConnectionPath            (R/W)
    Public Property ConnectionPath() As String
        Get
            ConnectionPath = msPath
        End Get
        Set(ByVal Value As String)
            Dim sConnectionPath As String

            'Public変数を設定
            msPath = Value

            ' Errors here are not raised to the caller. They are recorded in mlLastErrNumber and
            ' msLastErrDescription and must be read back through GetLastErrNumber.
            Try
                'コネクションオブジェクトが無効なら新規生成
                If con Is Nothing Then
                    con = New Data.OleDb.OleDbConnection
                End If

                'すでにオープンされていたらクローズ
                If con.State = ConnectionState.Open Then
                    ' ConnectionString can only be changed on a closed OleDbConnection, so an open
                    ' connection is closed first. Any key, transaction or pending add or edit work
                    ' that relied on it loses its connection.
                    con.Close()
                End If

                '接続文字列の設定
                sConnectionPath = "Provider=Microsoft.Jet.OLEDB.4.0"
                ' The given value is used directly as the Jet Data Source, for example a full path
                ' to the database file.
                sConnectionPath = sConnectionPath & ";Data Source=" & CStr(Value)
                sConnectionPath = sConnectionPath & ";Persist Security Info=False"
                ' The database password is taken from mdlProc.GetShortP and placed in the
                ' connection string.
                sConnectionPath = sConnectionPath & ";Jet OLEDB:Database Password=" & mdlProc.GetShortP
                con.ConnectionString = sConnectionPath
            Catch ex As Exception
                '例外が発生した時の処理
                mlLastErrNumber = Err.Number
                msLastErrDescription = Err.Description
                Err.Clear()
                'すでにオープンされていたらクローズ
                con.Close()
            End Try
        End Set
    End Property

    '**************************************************************************************************
    '処理    ：物理的にデータベースをオープンにする
    '機能    ：外部から呼び出して使用
    '返り値  ：なし
    '備考    ：鍵を設定して管理する。
    '**************************************************************************************************
    Public Sub ConnectionOpen(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)
        ' Non-forced open: if the connection is already open, the key is not recorded. If it is
        ' closed and no key is held, it is opened and the key is stored. Example:
        ' ConnectionOpen("A") opens and stores "A". ConnectionOpen("B") then does nothing,
        ' ConnectionClose("B") leaves the connection open, and ConnectionClose("A") closes it.
        If bForce = False Then
            If con.State = ConnectionState.Open Then
                'データベースがオープンになっているときは何もしない
            Else
                ' If a key is still stored while the connection is closed, for example because
                ' another method closed it, a non-forced open does nothing until a forced open or
                ' a forced close clears the key.
                If mvConnectionCloseKey Is Nothing Then
                    '接続をオープンにする
                    con.Open()
                    mvConnectionCloseKey = vKey
                End If
            End If
        Else
            '強制オープン
            If con.State = ConnectionState.Open Then
                '接続がオープンになっているときは何もしない
            Else
                '接続をオープンにする
                con.Open()
            End If
            ' A forced open replaces any stored key, so only the new key can later close the
            ' connection without force.
            mvConnectionCloseKey = vKey
        End If
    End Sub

    '**************************************************************************************************
    '処理    ：物理的にデータベースをクローズする
    '機能    ：関数テンプレートに貼り付けて使用
    '返り値  ：なし
    '備考    ：鍵を設定して管理する。
    '**************************************************************************************************
    Public Sub ConnectionClose(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)
        If bForce = False Then
            '鍵が一致したらクローズ
            '※接続オブジェクトを複数のモジュールから使用する場合に不整合を起こさないため
            If con.State = ConnectionState.Closed Then
                'データベースがクローズされているときは何もしない
            Else
                ' The comparison uses Equals on the stored key, so a string key matches by value.
                ' When no key is stored, a non-forced close does nothing.
                If mvConnectionCloseKey IsNot Nothing AndAlso mvConnectionCloseKey.Equals(vKey) Then
                    '接続をクローズにする
                    con.Close()
                    mvConnectionCloseKey = Nothing
                End If
            End If
        Else
            '強制クローズ
            'アクティブなトランザクションがあるときはロールバック
            If mOleDbTransaction IsNot Nothing Then
                'ロールバック
                mOleDbTransaction.Rollback()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                mbTransactionOpenCon = False
            End If
            If mAddTable IsNot Nothing Then
                mAddTable.Dispose()
                mAddTable = Nothing
            End If
            If mAddAdapter IsNot Nothing Then
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
            End If
            If mAddCommand IsNot Nothing Then
                mAddCommand.Dispose()
                mAddCommand = Nothing
            End If
            If mEditAdapter IsNot Nothing Then
                mEditAdapter.Dispose()
                mEditAdapter = Nothing
            End If
            If mEditCommand IsNot Nothing Then
                mEditCommand.Dispose()
                mEditCommand = Nothing
            End If
            If mEditTable IsNot Nothing Then
                ' The edit table is cleared before it is disposed, which also empties the table a
                ' caller received from EditTable.
                mEditTable.Clear()
                mEditTable.Dispose()
                mEditTable = Nothing
            End If
            If con IsNot Nothing Then
                If con.State <> ConnectionState.Closed Then
                    '接続をクローズにする
                    con.Close()
                End If
            End If
            ' Clearing the key lets the next non-forced ConnectionOpen open the connection again.
            mvConnectionCloseKey = Nothing
        End If
    End Sub

    '**************************************************************************************************
    '処理    ：コネクションオブジェクトの廃棄
    '機能    ：関数テンプレートに貼り付けて使用
    '返り値  ：なし
    '**************************************************************************************************
    Public Sub ConnectionDispose()
        ' If the connection is open, it goes through a forced close, which also rolls back a
        ' transaction and releases add and edit objects before the connection is disposed.
        If con IsNot Nothing Then
            '既に生成されているときは廃棄
            If con.State <> ConnectionState.Closed Then
                '接続をクローズにする
                ConnectionClose("", True)
            End If
            con.Dispose()
            con = Nothing
        End If
    End Sub

    '**************************************************************************************************
    '処理    ：トランザクション開始
    '返り値  ：なし
    '**************************************************************************************************
    Public Sub BeginTrans()
        'すでにトランザクション処理中でも強制的に新しいトランザクションを生成
        'この場合、前のトランザクションがロールバックされる
        If mOleDbTransaction IsNot Nothing Then
            'ロールバック
            mOleDbTransaction.Rollback()
            'アクティブなトランザクションを解放する
            mOleDbTransaction.Dispose()
            ' The previous transaction is rolled back, not committed, so any work done in it is
            ' discarded by a second BeginTrans.
            mOleDbTransaction = Nothing
            ' The flag is kept while the connection is still open, so a commit or rollback of the
            ' new transaction closes it only if an earlier call opened it.
            If con.State <> ConnectionState.Open Then
                mbTransactionOpenCon = False
            End If
        End If

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            ' When BeginTrans opens the connection itself, the flag makes CommitTrans or Rollback
            ' close it. Example: the connection is closed, BeginTrans opens it, and CommitTrans
            ' commits and then closes it.
            con.Open()
            mbTransactionOpenCon = True
        End If

        'トランザクション開始
        mOleDbTransaction = con.BeginTransaction

    End Sub

    '**************************************************************************************************
    '処理    ：コミット
    '返り値  ：なし
    '**************************************************************************************************
    Public Sub CommitTrans()
        ' Does nothing when no transaction is active, so a call without a matching BeginTrans is
        ' harmless.
        If mOleDbTransaction IsNot Nothing Then
            'コミット
            mOleDbTransaction.Commit()
            'アクティブなトランザクションを解放する
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            ' Closes the connection only when BeginTrans opened it; otherwise it stays open for
            ' the caller who opened it.
            If mbTransactionOpenCon Then
                '接続をクローズにする
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub

    '**************************************************************************************************
    '処理    ：ロールバック
    '返り値  ：なし
    '**************************************************************************************************
    Public Sub Rollback()
        ' Mirrors CommitTrans but discards the work. It does nothing when no transaction is
        ' active.
        If mOleDbTransaction IsNot Nothing Then
            'ロールバック
            mOleDbTransaction.Rollback()
            'アクティブなトランザクションを解放する
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon Then
                '接続をクローズにする
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub

    '**************************************************************************************************
    '処理    ：クエリー実行
    '機能    ：CREATE,DELETE,INSERT INTOステートメントなどのクエリー実行に使用
    '返り値  ：なし
    '**************************************************************************************************
    Public Sub Execute(ByVal sQuery As String)
        ' Tracks whether this call opened the connection, so that the Finally block closes it only
        ' in that case, even when ExecuteNonQuery throws.
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        Try
            Using Comm As New Data.OleDb.OleDbCommand(sQuery, con)
                Comm.UpdatedRowSource = UpdateRowSource.OutputParameters
                If mOleDbTransaction IsNot Nothing Then
                    ' Required when a transaction is active, because OleDb rejects a command on a
                    ' connection with a pending local transaction unless the transaction is set on
                    ' the command.
                    Comm.Transaction = mOleDbTransaction
                End If
                ' The affected-row count is read but not returned; errors from the statement are
                ' raised to the caller.
                Dim lRowCount = Comm.ExecuteNonQuery()
            End Using
        Finally
            If bOpenCon Then
                '接続をクローズにする
                con.Close()
            End If
        End Try
    End Sub

    '**************************************************************************************************
    '返り値  ：DataAdapter を返す
    '**************************************************************************************************
    Public Function DataAdapter(ByVal sQuery As String, ByRef newCon As Data.OleDb.OleDbConnection) As Data.OleDb.OleDbDataAdapter
        ' Returns an adapter whose SelectCommand is prepared but not yet run; the caller fills it.
        Dim Adpt As New Data.OleDb.OleDbDataAdapter
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            ' A connection opened here is not closed by this method. It stays open for the
            ' adapter's use.
            con.Open()
            bOpenCon = True
        End If

        Dim Comm As New Data.OleDb.OleDbCommand()
        'コマンドの各プロパティを指定する
        Comm.Connection = con
        Comm.CommandText = sQuery
        'アクティブなトランザクションの設定
        If mOleDbTransaction IsNot Nothing Then
            Comm.Transaction = mOleDbTransaction
        End If
        Adpt.SelectCommand = Comm

        ' newCon receives the shared connection object itself, so closing or disposing it through
        ' newCon affects every other method of this class.
        newCon = con

        DataAdapter = Adpt

    End Function

    '**************************************************************************************************
    '処理    ：テーブル作成 クエリー実行
    '機能    ：テーブルのレコードをDataTableオブジェクトとして取得する
    '返り値  ：成功したらDataTable(レコードが０件でもTrue)失敗ならNothing を返す
    '**************************************************************************************************
    Public Function DataTable(ByVal sQuery As String) As Data.DataTable
        ' Rows from a failed attempt can remain in DT, because each retry fills the same table.
        Dim DT As New Data.DataTable
        Dim bOpenCon As Boolean = False
        Dim lnRetry As Integer

        ' Returns Nothing when ConnectionPath has never been set or when the query fails.
        ' Otherwise a table is returned, even an empty one.
        If Not con.ConnectionString.Length > 0 Then
            Return Nothing
        End If

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        ' Up to 10 attempts, each closing and reopening the connection after a failure. If all 10
        ' fail, or a failure occurs while a transaction is active, Nothing is returned.
        lnRetry = 10
        ' lnRetry is set to -1 to leave the loop, either on success or on a final failure.
        ' Example: the first Fill throws a general error outside a transaction, so lnRetry drops
        ' to 9 and the connection is reopened; the second Fill succeeds and lnRetry becomes -1.
        While lnRetry > 0
            Using Comm As New Data.OleDb.OleDbCommand()
                Using adpt As New Data.OleDb.OleDbDataAdapter
                    Try
                        'コマンドの各プロパティを指定する
                        Comm.Connection = con
                        Comm.CommandText = sQuery
                        Comm.CommandType = CommandType.Text
                        ' The command timeout is 2 seconds.
                        Comm.CommandTimeout = 2
                        'アクティブなトランザクションの設定
                        If mOleDbTransaction IsNot Nothing Then
                            Comm.Transaction = mOleDbTransaction
                        End If
                        adpt.SelectCommand = Comm
                        'データセットフィル
                        adpt.Fill(DT)

                        lnRetry = -1
                        'データや接続に関するエラーの発生は特定できないため汎用的に
                    Catch ex As Exception When ex.Message = "レコードは削除されています。"
                        lnRetry = lnRetry - 1
                        con.Close()
                        con.Open()
                    Catch ex As Exception
                        lnRetry = lnRetry - 1
                        ' Inside a transaction, a general failure returns Nothing at once, without
                        ' reopening the connection.
                        If mOleDbTransaction IsNot Nothing OrElse lnRetry <= 0 Then
                            ' 失敗ならNothing を返す
                            DT.Dispose()
                            DT = Nothing
                            lnRetry = -1
                        Else
                            ' Closing and reopening leaves the connection open, because it was
                            ' open before the attempt; the final close at the end still depends on
                            ' bOpenCon.
                            con.Close()
                            con.Open()
                        End If
                    End Try
                End Using
            End Using
        End While

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        ' The caller receives either a filled table, an empty table with the query's columns, or
        ' Nothing.
        DataTable = DT
    End Function

    '**************************************************************************************************
    '処理    ：データセットを生成
    '機能    ：データテーブルをDataSetオブジェクトとして取得する
    '返り値  ：成功したらDataSet(レコードが０件でもTrue)失敗ならNothing を返す
    '**************************************************************************************************
    Public Function DataSet(ByVal sQuery As String) As Data.DataSet
        ' Unlike DataTable, there is no retry and no error handling; any exception from Fill is
        ' raised to the caller.
        Dim DS As New Data.DataSet
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            ' Fill puts the result into a new table in the DataSet, which the adapter names
            ' "Table" by default.
            con.Open()
            bOpenCon = True
        End If

        Using Comm As New Data.OleDb.OleDbCommand()
            Using adpt As New Data.OleDb.OleDbDataAdapter
                'コマンドの各プロパティを指定する
                Comm.Connection = con
                Comm.CommandText = sQuery
                'アクティブなトランザクションの設定
                If mOleDbTransaction IsNot Nothing Then
                    Comm.Transaction = mOleDbTransaction
                End If
                adpt.SelectCommand = Comm
                'データセットフィル
                adpt.Fill(DS)
            End Using
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        DataSet = DS
    End Function

    '**************************************************************************************************
    '処理    ：データリーダーを生成
    '返り値  ：DataReader を返す
    '**************************************************************************************************
    Public Function ExecuteReader(ByVal sQuery As String) As Data.OleDb.OleDbDataReader
        ' Errors are raised to the caller; there is no handling here.
        Dim myReader As Data.OleDb.OleDbDataReader = Nothing
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        Using Comm As New Data.OleDb.OleDbCommand()
            'コマンドの各プロパティを指定する
            Comm.Connection = con
            Comm.CommandText = sQuery
            Comm.CommandType = CommandType.Text
            'アクティブなトランザクションの設定
            If mOleDbTransaction IsNot Nothing Then
                Comm.Transaction = mOleDbTransaction
            End If
            ' CloseConnection is used only when this call opened the connection, so an already
            ' open connection stays open. The caller has to close the reader to release
            ' the connection.
            If bOpenCon Then
                ' With CloseConnection, closing the returned reader also closes the shared
                ' connection.
                myReader = Comm.ExecuteReader(CommandBehavior.CloseConnection)
            Else
                myReader = Comm.ExecuteReader()
            End If
        End Using

        ' The returned reader holds the connection. Other commands on this connection generally
        ' cannot run until the reader is closed.
        ExecuteReader = myReader
    End Function

    '**************************************************************************************************
    '処理    ：スカラー値を取得
    '機能    ：クエリー結果の１行１列目の値のViewに使用
    '返り値  ：Boolean形式で返す
    '備考    ：結果が文字なら False: 0 以外
    '        　結果が数値なら   0: false   0 以外: true と判定する
    '**************************************************************************************************
    Public Function ExecuteScalarBool(ByVal sQuery As String) As Boolean
        ' Any failure, a Null result or an empty result gives False, so the caller cannot tell an
        ' error from a real False.
        Dim myReturn As Boolean = False
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        Using Comm As New Data.OleDb.OleDbCommand()
            'コマンドの各プロパティを指定する
            Comm.Connection = con
            Comm.CommandText = sQuery
            Comm.CommandType = CommandType.Text
            'アクティブなトランザクションの設定
            If mOleDbTransaction IsNot Nothing Then
                Comm.Transaction = mOleDbTransaction
            End If

            Try
                ' ExecuteScalar returns the first column of the first row. VarType reports Nothing
                ' (no rows) as Empty and a database Null as Null.
                Dim objScalar = Comm.ExecuteScalar()
                Select Case VarType(objScalar)
                    Case VariantType.Null, VariantType.Empty
                        myReturn = False
                    Case VariantType.String
                        Dim sObj As String = ThatsNull(objScalar)
                        'False と0 を未定義と accessは判定するため
                        myReturn = Not (sObj = "0") And Not (sObj = "False")
                    Case VariantType.Boolean, VariantType.Integer, VariantType.Long
                        ' Numeric results follow CBool, so 0 gives False and any other value, such
                        ' as -1 or 5, gives True.
                        myReturn = CBool(objScalar)
                    Case Else
                        ' Other types, such as Decimal or Double, also go through CBool. A value
                        ' that CBool cannot convert throws, and the Catch below turns that into
                        ' False.
                        myReturn = CBool(objScalar)
                End Select

            Catch ex As Exception
                ' Errors from the query itself are also caught here, not only conversion errors.
                myReturn = False
            End Try
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        ExecuteScalarBool = myReturn
    End Function

    '**************************************************************************************************
    '処理    ：スカラー値を取得
    '機能    ：クエリー結果の１行１列目の値のViewに使用
    '返り値  ：decimal形式で返す
    '**************************************************************************************************
    Public Function ExecuteScalarNum(ByVal sQuery As String) As Decimal
        ' Unlike ExecuteScalarBool, this method catches nothing; query errors are raised to the
        ' caller.
        Dim myReturn As Decimal = 0
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        Using Comm As New Data.OleDb.OleDbCommand()
            'コマンドの各プロパティを指定する
            Comm.Connection = con
            Comm.CommandText = sQuery
            Comm.CommandType = CommandType.Text
            'アクティブなトランザクションの設定
            If mOleDbTransaction IsNot Nothing Then
                Comm.Transaction = mOleDbTransaction
            End If
            ' The scalar value is passed to mdlProc.ThatsNullNum together with 0, and its result
            ' is returned as a Decimal.
            myReturn = ThatsNullNum(Comm.ExecuteScalar, 0)
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        ExecuteScalarNum = myReturn
    End Function

    '**************************************************************************************************
    '処理    ：スカラー値を取得
    '機能    ：クエリー結果の１行１列目の値のViewに使用
    '返り値  ：String形式で返す
    '**************************************************************************************************
    Public Function ExecuteScalarString(ByVal sQuery As String) As String
        ' Query errors are raised to the caller; the scalar value is turned into a string by
        ' ThatsNull.
        Dim myReturn As String = ""
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        Using Comm As New Data.OleDb.OleDbCommand()
            'コマンドの各プロパティを指定する
            Comm.Connection = con
            Comm.CommandText = sQuery
            Comm.CommandType = CommandType.Text
            'アクティブなトランザクションの設定
            If mOleDbTransaction IsNot Nothing Then
                Comm.Transaction = mOleDbTransaction
            End If
            myReturn = ThatsNull(Comm.ExecuteScalar)
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        ExecuteScalarString = myReturn
    End Function

    '**************************************************************************************************
    '処理    ：テーブルの存在を返す
    '機能    ：テーブルが存在すればTrue、無ければFalse を返す
    '**************************************************************************************************
    Public Function IsExistTable(ByVal sTableName As String) As Boolean
        ' Any error jumps to the next statement, so a failed open or schema read leaves bRet
        ' False, and the function reports False instead of raising the error.
        On Error Resume Next         '無条件エラートラップ

        Dim bRet As Boolean = False
        Dim bOpenCon As Boolean = False

        ' An empty name returns False without touching the connection.
        If Len(sTableName) > 0 Then
            '接続をオープンにする
            If con.State = ConnectionState.Open Then
            Else
                con.Open()
                bOpenCon = True
            End If

            ' For the OleDb "Tables" schema, the restriction order is catalog, schema, table name,
            ' table type. An array with upper bound 3 holds the four slots, and slot 2 filters by
            ' table name.
            Dim restr(3) As String
            restr(2) = sTableName
            'レストリクションを設定してスキーマーテーブルを取得
            Using SchemaTbl As Data.DataTable = con.GetSchema("Tables", restr)
                '戻り値をデータレコードにコピー
                For Each row As Data.DataRow In SchemaTbl.Rows
                    ' The name is compared again without regard to case, so "items" matches a
                    ' table named "Items".
                    If mdlProc.ThatsNull(row("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        bRet = True
                        Exit For
                    End If
                Next
            End Using

            If bOpenCon Then
                '接続をクローズにする
                con.Close()
            End If
        End If

        ' The error is cleared so that it does not leak to the caller through Err.
        If Err.Number <> 0 Then
            'エラーが発生したとき
            Err.Clear()
        End If

        IsExistTable = bRet
    End Function

    '**************************************************************************************************
    '処理    ：フィールドの存在を返す
    '機能    ：フィールドが存在すればTrue、無ければFalse を返す
    '**************************************************************************************************
    Public Function IsExistDbField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean
        On Error Resume Next         '無条件エラートラップ

        Dim bRet As Boolean = False
        Dim bOpenCon As Boolean = False

        ' IsExistTable opens and closes the connection itself when needed, so the open below is a
        ' separate step.
        If IsExistTable(sTableName) Then
            '接続をオープンにする
            If con.State = ConnectionState.Open Then
            Else
                con.Open()
                bOpenCon = True
            End If

            Dim restr(3) As String
            restr(2) = sTableName
            ' For the "Columns" schema, slot 2 is also the table name, so only that table's
            ' columns are returned.
            Using SchemaFields As Data.DataTable = con.GetSchema("Columns", restr)
                For Each row As Data.DataRow In SchemaFields.Rows
                    If mdlProc.ThatsNull(row("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        ' Both the table and the column names are compared without regard to case.
                        If mdlProc.ThatsNull(row("COLUMN_NAME")).ToUpper = sFieldName.ToUpper Then
                            bRet = True
                            Exit For
                        End If
                    End If
                Next
            End Using

            If bOpenCon Then
                '接続をクローズにする
                con.Close()
            End If
        End If

        If Err.Number <> 0 Then
            'エラーが発生したとき
            Err.Clear()
        End If

        IsExistDbField = bRet
    End Function

    '**************************************************************************************************
    '処理    ：データ内のすべてのテーブル名を返す
    '機能    ：テーブル名を配列にして返す
    '**************************************************************************************************
    Public Function GetDbTableNames() As String()
        On Error Resume Next         '無条件エラートラップ

        ' If an error occurs before a ReDim, sReturn is never assigned, and Nothing is returned
        ' instead of an array.
        Dim sReturn As String()
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        ' No restrictions are given, so every row the provider lists in its Tables schema is
        ' returned, of whatever table type.
        Using SchemaTbl As Data.DataTable = con.GetSchema("Tables")
            '戻り値をデータレコードにコピー
            If SchemaTbl.Rows.Count > 0 Then
                ReDim sReturn(SchemaTbl.Rows.Count - 1)
                Dim iCount As Integer = 0
                For Each row As Data.DataRow In SchemaTbl.Rows
                    sReturn(iCount) = mdlProc.ThatsNull(row("TABLE_NAME"))
                    iCount += 1
                Next
            Else
                ' An empty schema gives a one-element array holding "" rather than an empty array.
                ' For example, two listed tables give a two-element array, and none gives {""}.
                ReDim sReturn(0)
                sReturn(0) = ""
            End If
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        If Err.Number <> 0 Then
            'エラーが発生したとき
            Err.Clear()
        End If

        GetDbTableNames = sReturn
    End Function

    '**************************************************************************************************
    '処理    ：データ内のすべてのテーブル数を返す
    '機能    ：テーブル数を返す
    '**************************************************************************************************
    Public Function GetDbTableCount() As Integer
        On Error Resume Next         '無条件エラートラップ

        Dim nReturn As Integer = 0
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        Using SchemaTbl As Data.DataTable = con.GetSchema("Tables")
            '戻り値をデータレコードにコピー
            nReturn = SchemaTbl.Rows.Count
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        If Err.Number <> 0 Then
            'エラーが発生したとき
            Err.Clear()
        End If

        GetDbTableCount = nReturn
    End Function

    '**************************************************************************************************
    '処理    ：指定テーブルの列名を配列にして返す
    '**************************************************************************************************
    Public Function GetDbFieldNames(ByVal sTableName As String) As String()
        On Error Resume Next         '無条件エラートラップ

        Dim sReturn As String()
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        ' The column list comes from running a query through DataTable; TOP 1 limits the fetch to
        ' at most one row, since only the columns are read. The table name is placed into the SQL
        ' as given.
        Using SchemaTbl As Data.DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            '戻り値をデータレコードにコピー
            If SchemaTbl.Columns.Count > 0 Then
                ReDim sReturn(SchemaTbl.Columns.Count - 1)
                Dim iCount As Integer = 0
                For Each col As Data.DataColumn In SchemaTbl.Columns
                    ' Caption returns ColumnName when no caption has been set, so this is normally
                    ' the column name.
                    sReturn(iCount) = mdlProc.ThatsNull(col.Caption)
                    iCount += 1
                Next
            Else
                ReDim sReturn(0)
                sReturn(0) = ""
            End If
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        If Err.Number <> 0 Then
            'エラーが発生したとき
            Err.Clear()
        End If

        GetDbFieldNames = sReturn
    End Function

    '**************************************************************************************************
    '処理    ：指定テーブルの列名を返す
    '機能    ：エラーが発生した場合消去
    '**************************************************************************************************
    Public Function GetDbFieldName(ByVal sTableName As String, ByVal nIndex As Integer) As String
        On Error Resume Next         '無条件エラートラップ

        Dim sReturn As String = ""
        Dim bOpenCon As Boolean = False

        If IsExistTable(sTableName) Then
            '接続をオープンにする
            If con.State = ConnectionState.Open Then
            Else
                con.Open()
                bOpenCon = True
            End If

            ' WHERE FALSE returns no rows but still returns the full column list, so only the
            ' schema is loaded.
            Using SchemaTbl As Data.DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")
                '戻り値をデータレコードにコピー  ●withシステムカラム・非表示。空のテーブルから取得
                If nIndex >= 0 And nIndex <= SchemaTbl.Columns.Count - 1 Then
                    sReturn = mdlProc.ThatsNull(SchemaTbl.Columns.Item(nIndex).Caption)
                End If

            End Using

            If bOpenCon Then
                '接続をクローズにする
                con.Close()
            End If
        End If

        If Err.Number <> 0 Then
            'エラーが発生したとき
            Err.Clear()
        End If

        GetDbFieldName = sReturn
    End Function

    '**************************************************************************************************
    '処理    ：指定テーブル内のフィールドリスト（カラム）数を返す
    '機能    ：エラーが発生した場合消去
    '**************************************************************************************************
    Public Function GetDbFieldCount(ByVal sTableName As String) As Integer
        On Error Resume Next         '無条件エラートラップ

        Dim iReturn As Integer = 0
        Dim bOpenCon As Boolean = False

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            bOpenCon = True
        End If

        ' Unlike GetDbFieldName, the table is not checked with IsExistTable first. A failing query
        ' makes DataTable return Nothing, the Columns access errors and is skipped, and the result
        ' stays 0.
        Using SchemaFields As Data.DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            iReturn = SchemaFields.Columns.Count
        End Using

        If bOpenCon Then
            '接続をクローズにする
            con.Close()
        End If

        If Err.Number <> 0 Then
            'エラーが発生したとき
            Err.Clear()
        End If

        GetDbFieldCount = iReturn
    End Function

    '**************************************************************************************************
    '処理    ：行を追加する準備
    '**************************************************************************************************
    Public Sub AddNew(ByVal sTableName As String)
        ' Errors are skipped, so a failed Fill here leaves the add objects partly built without
        ' telling the caller.
        On Error Resume Next     '無条件エラートラップ

        If sTableName <> "" Then
            If msAddTableName <> "" Then
                ' Switching to another table discards the earlier add objects, including any rows
                ' queued in loop mode that AddLoopEnd has not yet saved, and leaves loop mode.
                If msAddTableName <> sTableName Then
                    '別のテーブルを処理している時はキャンセル
                    '未解放のまま上書きのためメモリーリーク発生
                    mAddTable.Dispose()
                    mAddTable = Nothing
                    mAddAdapter.Dispose()
                    mAddAdapter = Nothing
                    mAddCommand.Dispose()
                    mAddCommand = Nothing
                    mbAddLoopBegin = False
                End If
            End If
        End If

        ' Objects are built only on the first call or after they were released; otherwise the
        ' existing table is reused and just a new row is made.
        If mAddAdapter Is Nothing Then
            'コマンドの各プロパティを指定する
            mAddCommand = New Data.OleDb.OleDbCommand
            mAddAdapter = New Data.OleDb.OleDbDataAdapter
            mAddTable = New Data.DataTable
            msAddTableName = sTableName

            '接続をオープンにする
            If con.State = ConnectionState.Open Then
            Else
                con.Open()
                mbAddOpenCon = True
            End If

            'コマンドの各プロパティを指定する
            mAddCommand.Connection = con
            ' WHERE FALSE loads only the column schema, so the new row gets the table's columns
            ' without reading any data.
            mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"
            'アクティブなトランザクションの設定
            If mOleDbTransaction IsNot Nothing Then
                mAddCommand.Transaction = mOleDbTransaction
            End If
            mAddAdapter.SelectCommand = mAddCommand
            mAddAdapter.Fill(mAddTable)
            mAddRow = mAddTable.NewRow
        Else
            ' In loop mode after AddLoopBegin with the same table name, each AddNew only makes a
            ' new detached row in the already loaded table.
            mAddRow = mAddTable.NewRow
        End If
    End Sub
    '**************************************************************************************************
    '処理    ：データの追加
    '機能    ：列名指定
    '**************************************************************************************************
    Public Sub AddData(ByVal sFields As String, ByVal vData As Object)
        ' Sets a column of the current row by name; it requires AddNew to have created mAddRow,
        ' and an unknown column name throws.
        mAddRow(sFields) = vData
    End Sub
    '**************************************************************************************************
    '処理    ：データの追加
    '機能    ：列インデックス指定
    '**************************************************************************************************
    Public Sub AddData(ByVal lIndex As Integer, ByVal vData As Object)
        ' Same as the name overload, but by zero-based column position.
        mAddRow(lIndex) = vData
    End Sub
    '**************************************************************************************************
    '処理    ：データの取得
    '機能    ：列名指定
    '**************************************************************************************************
    Public Function GetAddData(ByVal sFields As String) As Object
        ' Reads back a value already set on the current row, before it is saved.
        GetAddData = mAddRow(sFields)
    End Function
    '**************************************************************************************************
    '処理    ：レコードを追加する
    '**************************************************************************************************
    Public Sub AddUpdate()
        Dim builder As Data.OleDb.OleDbCommandBuilder = Nothing

        Try
            ' Attaching the row marks it as Added, which is what makes the adapter generate an
            ' INSERT for it.
            mAddTable.Rows.Add(mAddRow)

            If mbAddLoopBegin = False Then
                ' The command builder derives the INSERT command from the adapter's SELECT. The
                ' square-bracket quoting lets column or table names with spaces or reserved words
                ' work in the generated SQL.
                builder = New System.Data.OleDb.OleDbCommandBuilder(mAddAdapter)
                builder.QuotePrefix = "["
                builder.QuoteSuffix = "]"
                mAddAdapter.Update(mAddTable)
                builder.Dispose()
            End If

        Catch ex As Exception
            ' The error is passed on unchanged; the Finally block still releases the objects.
            Throw
        Finally
            ' Outside loop mode, each single insert releases its objects, whether it succeeded or
            ' failed, so the next AddNew rebuilds them from scratch. In loop mode nothing is
            ' released here.
            If mbAddLoopBegin = False Then
                'テーブル変換オブジェクトの使用後の処理
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
                If mbAddOpenCon Then
                    '接続をクローズにする
                    con.Close()
                End If
                mbAddOpenCon = False
                msAddTableName = ""
            End If
        End Try
    End Sub

    '**************************************************************************************************
    '処理    ：追加をキャンセル
    '**************************************************************************************************
    Public Sub AddCancel()
        'テーブル変換オブジェクトの使用後の処理
        On Error Resume Next         '無条件エラートラップ
        ' Discards the current row and, in loop mode, every row queued since AddLoopBegin; nothing
        ' is written to the database.
        If mAddAdapter IsNot Nothing Then
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        'データベースオブジェクトの解放
        If mbAddOpenCon Then
            '接続をクローズにする
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
    End Sub

    '**************************************************************************************************
    '処理    ：AddNew～Update の代替 自動でUpdate
    '**************************************************************************************************
    Public Sub AddLoopBegin(ByVal sTableName As String)
        '一連のデータベースオブジェクトの生成
        mbAddLoopBegin = True
        ' The add objects are replaced without releasing any earlier ones, so AddLoopBegin should
        ' be called only when no add is in progress.
        mAddCommand = New Data.OleDb.OleDbCommand
        mAddAdapter = New Data.OleDb.OleDbDataAdapter
        mAddTable = New Data.DataTable
        msAddTableName = sTableName
        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            mbAddOpenCon = True
        End If
        '対象テーブルの全データを取得
        mAddCommand.Connection = con
        ' Loads the whole table into memory, which is the schema that later AddNew calls reuse.
        ' Only rows added afterwards are written by AddLoopEnd.
        mAddCommand.CommandText = "SELECT * FROM " & sTableName
        'アクティブなトランザクションの設定
        If mOleDbTransaction IsNot Nothing Then
            mAddCommand.Transaction = mOleDbTransaction
        End If
        mAddAdapter.SelectCommand = mAddCommand
        mAddAdapter.Fill(mAddTable)
    End Sub

    '**************************************************************************************************
    '処理    ：AddNew～Update ループの終端処理
    '**************************************************************************************************
    Public Sub AddLoopEnd()
        ' Errors are skipped, so a failed Update does not stop the method: the objects are still
        ' released, the queued rows are dropped, and no error reaches the caller.
        On Error Resume Next         '無条件エラートラップ
        Dim builder As Data.OleDb.OleDbCommandBuilder = Nothing

        'テーブル変換オブジェクトの使用後の処理
        If mAddAdapter IsNot Nothing Then
            builder = New System.Data.OleDb.OleDbCommandBuilder(mAddAdapter)
            builder.QuotePrefix = "["
            builder.QuoteSuffix = "]"
            '追加行のみを保存する
            mAddAdapter.Update(mAddTable.Select(Nothing, Nothing, DataViewRowState.Added))
            builder.Dispose()
            If mOleDbTransaction IsNot Nothing Then
                ' The transaction is detached from the command before it is disposed; the
                ' transaction itself stays active for the caller to commit or roll back.
                mAddCommand.Transaction = Nothing
            End If
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        'データベースオブジェクトの解放
        If mbAddOpenCon Then
            '接続をクローズにする
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        ' Ends loop mode, so a later AddUpdate saves each row at once again.
        mbAddLoopBegin = False
    End Sub

    '**************************************************************************************************
    '処理    ：編集用にテーブルを開く
    '**************************************************************************************************
    Public Function EditTable(ByVal sSql As String) As Data.DataTable
        ' Errors are skipped, so a failed query can return an empty or partly filled table without
        ' an error reaching the caller.
        On Error Resume Next         '無条件エラートラップ

        'テーブル変換オブジェクトの使用後の処理
        If mEditAdapter IsNot Nothing Then
            ' A new EditTable call discards the previous edit objects, so changes not saved with
            ' EditTableUpdate are lost.
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
        End If
        If mEditCommand IsNot Nothing Then
            mEditCommand.Dispose()
            mEditCommand = Nothing
        End If
        If mEditTable IsNot Nothing Then
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
        End If

        'オブジェクトの生成
        mEditCommand = New Data.OleDb.OleDbCommand
        mEditAdapter = New Data.OleDb.OleDbDataAdapter
        mEditTable = New Data.DataTable

        '接続をオープンにする
        If con.State = ConnectionState.Open Then
        Else
            con.Open()
            mbEditOpenCon = True
        End If

        'コマンドの各プロパティを指定する
        mEditCommand.Connection = con
        mEditCommand.CommandText = sSql
        'アクティブなトランザクションの設定
        If mOleDbTransaction IsNot Nothing Then
            mEditCommand.Transaction = mOleDbTransaction
        End If
        mEditAdapter.SelectCommand = mEditCommand
        ' AddWithKey loads the primary-key information, which the command builder in
        ' EditTableUpdate needs to generate UPDATE and DELETE commands.
        mEditAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        mEditAdapter.Fill(mEditTable)

        ' The caller gets the same table object that this class keeps, so changes made to it are
        ' what EditTableUpdate writes back.
        EditTable = mEditTable
    End Function

    '**************************************************************************************************
    '処理    ：編集用にオープンしたテーブルを更新
    '**************************************************************************************************
    Public Sub EditTableUpdate()
        Dim builder As Data.OleDb.OleDbCommandBuilder = Nothing

        Try
            ' The builder generates the INSERT, UPDATE and DELETE commands from the SELECT that
            ' EditTable used.
            builder = New System.Data.OleDb.OleDbCommandBuilder(mEditAdapter)
            builder.QuotePrefix = "["
            builder.QuoteSuffix = "]"
            ' Writes every change made to the table since EditTable. Any error is raised to the
            ' caller, and the table is released regardless.
            mEditAdapter.Update(mEditTable)
        Catch ex As Exception
            Throw
        Finally
            'テーブル変換オブジェクトの使用後の処理
            builder.Dispose()
            ' The transaction is detached from the command before disposal; it stays active for
            ' CommitTrans or Rollback.
            If mOleDbTransaction IsNot Nothing Then
                mEditCommand.Transaction = Nothing
            End If
            ' Clearing empties the table the caller received from EditTable, so after this call
            ' that reference has no rows.
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
            mEditCommand.Dispose()
            mEditCommand = Nothing
            'データベースオブジェクトの解放
            If mbEditOpenCon Then
                '接続をクローズにする
                con.Close()
            End If
            mbEditOpenCon = False
        End Try
    End Sub

    '**************************************************************************************************
    '処理    ：最終エラー番号を返す
    '**************************************************************************************************
    Public Function GetLastErrNumber() As Integer
        ' Returns the error number stored by the ConnectionPath setter, or 0 if none occurred or
        ' ClearErr was called.
        GetLastErrNumber = mlLastErrNumber
    End Function

    '**************************************************************************************************
    '処理    ：最終エラー説明を返す
    '**************************************************************************************************
    Public Function GetLastErrDescription() As String
        ' Returns the matching error description, or "" when no error is stored.
        GetLastErrDescription = msLastErrDescription
    End Function

    '**************************************************************************************************
    '処理    ：最終エラーをクリア
    '**************************************************************************************************
    Public Sub ClearErr()
        ' Resets both stored error values so that a later check reports only new errors.
        mlLastErrNumber = 0
        msLastErrDescription = ""
    End Sub

End Class

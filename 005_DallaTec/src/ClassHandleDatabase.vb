' Wraps one OleDbConnection to a Jet database file and runs commands, queries, schema lookups,
' staged inserts and staged edits through it. Most members open the connection only when it is
' closed and close it again afterwards, tracked by a local or member flag, so a connection that a
' caller holds open through ConnectionOpen stays open. ConnectionOpen and ConnectionClose pair up
' by key: unless forced, only the key that opened the connection can close it. BeginTrans stores
' one transaction, and every command built later joins it until CommitTrans or Rollback. The
' AddNew, AddLoop and EditTable families keep their command, adapter and table in members between
' calls, so each begin needs its matching end; many members swallow errors and return default
' values.
Option Strict On
Option Explicit On

Imports System.Data.OleDb

Public Class ClassHandleDatabase

    ''' <summary>
    ''' The single connection every member uses. SetCon can replace it with one the caller owns, and
    ''' ConnectionDispose sets it to Nothing.
    ''' </summary>
    Private WithEvents con As OleDbConnection
    ''' <summary>
    ''' File path placed in the Data Source of the connection string. SetCon overwrites it with the
    ''' DataSource of the given connection.
    ''' </summary>
    Private msPath As String
    ''' <summary>
    ''' mAddCommand, mAddAdapter and mAddTable form the one pending add session. Only one can exist
    ''' at a time, and any begin replaces them.
    ''' </summary>
    Private mAddCommand As OleDbCommand
    Private mAddAdapter As OleDbDataAdapter
    Private mAddTable As DataTable
    ''' <summary>
    ''' Row being filled by AddData. It joins mAddTable only when AddUpdate runs, so a row dropped
    ''' by a new AddNew is never written.
    ''' </summary>
    Private mAddRow As DataRow
    ''' <summary>
    ''' Table of the current add session. AddNew compares it with the requested name to decide
    ''' whether to discard the session, and every end resets it to "".
    ''' </summary>
    Private msAddTableName As String
    ''' <summary>
    ''' True when an add session opened the connection itself, so the matching end closes it again.
    ''' </summary>
    Private mbAddOpenCon As Boolean
    ''' <summary>
    ''' True between AddLoopBegin or AddLoopBeginQuery and the matching end. While it is set,
    ''' AddUpdate only appends rows in memory and keeps the session alive.
    ''' </summary>
    Private mbAddLoopBegin As Boolean
    Private mEditCommand As OleDbCommand
    Private mEditAdapter As OleDbDataAdapter
    ''' <summary>
    ''' Table handed out by EditTable. The caller edits it in place, and EditTableUpdate writes it
    ''' back and then disposes it.
    ''' </summary>
    Private mEditTable As DataTable
    ''' <summary>
    ''' True when EditTable opened the connection, so EditTableUpdate closes it.
    ''' </summary>
    Private mbEditOpenCon As Boolean
    ''' <summary>
    ''' Active transaction. Each command built while it is set is attached to it.
    ''' </summary>
    Private mOleDbTransaction As OleDbTransaction
    ''' <summary>
    ''' True when BeginTrans had to open the connection, so CommitTrans or Rollback closes it again.
    ''' </summary>
    Private mbTransactionOpenCon As Boolean
    ''' <summary>
    ''' Key of the caller that opened the connection through ConnectionOpen. It is Nothing when no
    ''' caller holds the connection.
    ''' </summary>
    Private mvConnectionCloseKey As Object
    ''' <summary>
    ''' This field and the next are filled only by the catch in SetConnectionPath. Query failures
    ''' elsewhere never reach them.
    ''' </summary>
    Private mlLastErrNumber As Integer
    Private msLastErrDescription As String = ""
    Private meDbOpenMode As enumDbOpenMode = enumDbOpenMode.eShareDenyNone
    ''' <summary>
    ''' Set by SetCon. ConnectionDispose then leaves the borrowed connection open and undisposed.
    ''' </summary>
    Private mbNotCloseConnection As Boolean



    ''' <summary>
    ''' The new connection has no connection string. Set ConnectionPath before running queries;
    ''' until then DataTable returns Nothing and the other members fail quietly or raise.
    ''' </summary>
    Public Sub New()
        con = New OleDbConnection
    End Sub

    ''' <summary>
    ''' Setting the path closes an open connection and rebuilds the whole connection string from the
    ''' path and the current ConnectionMode.
    ''' </summary>
    Public Property ConnectionPath() As String
        Get
            Return msPath
        End Get
        Set(ByVal value As String)
            msPath = value
            SetConnectionPath()
        End Set
    End Property


    ''' <summary>
    ''' The setter rebuilds the connection string from the stored path. Setting the mode before the
    ''' path therefore also takes effect, because the later path setter uses the stored mode.
    ''' </summary>
    Public Property ConnectionMode() As enumDbOpenMode
        Get
            Return meDbOpenMode
        End Get
        Set(ByVal Value As enumDbOpenMode)
            meDbOpenMode = Value
            If con Is Nothing = False Then
                SetConnectionPath()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Builds the provider string from the fixed Jet settings, the path, the password from
    ''' GetShortP and one Mode number for the open mode.
    ''' </summary>
    Private Sub SetConnectionPath()
        Dim strPrm As String

        Try
            If con Is Nothing = True Then
                con = New OleDbConnection
            End If
            ' A connection string can only be changed on a closed connection, so an open one is
            ' closed first.
            If con.State = ConnectionState.Open Then
                con.Close()
            End If

            ' ２００３年８月８日仕様
            strPrm = "Provider=Microsoft.Jet.OLEDB.4.0"
            strPrm = strPrm & ";Data Source='" & msPath & "'"
            strPrm = strPrm & ";Mode=Share Deny None"
            strPrm = strPrm & ";Persist Security Info=False"
            strPrm = strPrm & ";Jet OLEDB:Engine Type=5"
            strPrm = strPrm & ";Jet OLEDB:Database Password=" & GetShortP()

            ' Adds a second Mode keyword after the fixed share setting. For example, eReadOnly
            ' adds ";Mode=1" and eShareExclusive adds ";Mode= 12". eUnknown matches no case and
            ' adds nothing.
            Select Case meDbOpenMode
                Case enumDbOpenMode.eReadOnly
                    strPrm = strPrm & ";Mode=1"
                Case enumDbOpenMode.eWriteOnly
                    strPrm = strPrm & ";Mode=2"
                Case enumDbOpenMode.eReadWrite
                    strPrm = strPrm & ";Mode= 3"
                Case enumDbOpenMode.eShareDenyRead
                    strPrm = strPrm & ";Mode= 4"
                Case enumDbOpenMode.eShareDenyWrite
                    strPrm = strPrm & ";Mode= 8"
                Case enumDbOpenMode.eShareExclusive
                    strPrm = strPrm & ";Mode= 12"
                Case enumDbOpenMode.eShareDenyNone
                    strPrm = strPrm & ";Mode= 16"
            End Select
            con.ConnectionString = strPrm
        Catch
            ' The error is stored for GetLastErrNumber and GetLastErrDescription instead of being
            ' raised, so callers must check those values.
            mlLastErrNumber = Err.Number
            msLastErrDescription = Err.Description
            Err.Clear()
            con.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Non-forced open. It takes effect only if the connection is closed and no key holds it.
    ''' </summary>
    Public Sub ConnectionOpen(ByVal vKey As Object)
        ConnectionOpen(vKey, False)
    End Sub
    ''' <summary>
    ''' Non-forced: if A opens with key "A" and B later calls with "B", B finds the connection open,
    ''' the key stays "A", and only ConnectionClose("A") closes it. Forced: opens if needed and
    ''' always hands ownership to vKey.
    ''' </summary>
    Public Sub ConnectionOpen(ByVal vKey As Object, ByVal bForce As Boolean)
        If (bForce = False) Then
            If (con.State <> ConnectionState.Open) Then
                If (mvConnectionCloseKey Is Nothing) Then
                    Call ConnectionOpenProc()
                    mvConnectionCloseKey = vKey
                End If
            End If
        Else
            If (con.State <> ConnectionState.Open) Then
                Call ConnectionOpenProc()
            End If
            mvConnectionCloseKey = vKey
        End If
    End Sub
    ''' <summary>
    ''' Makes one Open attempt, then up to 5 more with 100 ms pauses on each side and DoEvents
    ''' between. That is at most 6 attempts and about one second of waiting. Errors are cleared, so
    ''' callers continue even if the connection is still closed.
    ''' </summary>
    Private Sub ConnectionOpenProc()

        On Error Resume Next
        con.Open()
        If con.State <> ConnectionState.Open Then
            '再度open
            Dim i As Integer
            For i = 0 To 5 - 1
                Threading.Thread.Sleep(100)
                ' DoEvents keeps the UI message loop running during the wait.
                System.Windows.Forms.Application.DoEvents()
                con.Open()
                Threading.Thread.Sleep(100)
                If con.State = ConnectionState.Open Then
                    Exit For
                End If
            Next
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Non-forced close. It closes only when vKey equals the key stored by ConnectionOpen.
    ''' </summary>
    Public Sub ConnectionClose(ByVal vKey As Object)
        ConnectionClose(vKey, False)
    End Sub
    ''' <summary>
    ''' Non-forced: the key is compared with Equals, so a different key, or no stored key, leaves
    ''' the connection open. Forced: ignores the key, rolls back a pending transaction, disposes the
    ''' add and edit state and closes the connection.
    ''' </summary>
    Public Sub ConnectionClose(ByVal vKey As Object, ByVal bForce As Boolean)


        On Error Resume Next
        If (bForce = False) Then
            If (con.State <> ConnectionState.Closed) Then
                If (mvConnectionCloseKey IsNot Nothing AndAlso mvConnectionCloseKey.Equals(vKey)) Then
                    con.Close()
                    mvConnectionCloseKey = Nothing
                End If
            End If
        Else
            ' The transaction is rolled back before the connection closes, so its uncommitted work
            ' is discarded.
            If (mOleDbTransaction Is Nothing = False) Then
                mOleDbTransaction.Rollback()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                mbTransactionOpenCon = False
            End If
            If (mAddTable Is Nothing = False) Then
                mAddTable.Dispose()
                mAddTable = Nothing
            End If
            If (mAddAdapter Is Nothing = False) Then
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
            End If
            If (mAddCommand Is Nothing = False) Then
                mAddCommand.Dispose()
                mAddCommand = Nothing
            End If
            If (mEditAdapter Is Nothing = False) Then
                mEditAdapter.Dispose()
                mEditAdapter = Nothing
            End If
            If (mEditCommand Is Nothing = False) Then
                mEditCommand.Dispose()
                mEditCommand = Nothing
            End If
            If (mEditTable Is Nothing = False) Then
                mEditTable.Clear()
                mEditTable.Dispose()
                mEditTable = Nothing
            End If
            If (con Is Nothing = False) Then
                If (con.State <> ConnectionState.Closed) Then
                    con.Close()
                End If
            End If
            mvConnectionCloseKey = Nothing
        End If
        If Err.Number <> 0 Then Err.Clear()


    End Sub

    '最後にコネクションを明示的に解放する("con)
    Public Sub ConnectionDispose()
        If con Is Nothing = False Then
            ' A connection given through SetCon belongs to the caller and is only let go here. An
            ' own connection gets the forced close, which also rolls back any pending transaction
            ' and drops pending add and edit state. After this, con is Nothing and every other
            ' member would fail.
            If mbNotCloseConnection = False Then
                If con.State <> ConnectionState.Closed Then ConnectionClose("", True)
                con.Dispose()
            End If
            con = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Starts the one transaction that later commands join. Calling it again rolls back and
    ''' discards the earlier transaction, so nesting is not supported.
    ''' </summary>
    Public Sub BeginTrans()
        If (mOleDbTransaction Is Nothing = False) Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            ' The flag is kept while the connection is still open, so a commit or rollback of the
            ' new transaction closes it only if an earlier call opened it.
            If con.State <> ConnectionState.Open Then
                mbTransactionOpenCon = False
            End If
        End If
        ' When the connection is opened here, the flag records it, so commit or rollback closes
        ' the connection afterwards.
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbTransactionOpenCon = True
        End If
        mOleDbTransaction = CType(con.BeginTransaction(), OleDbTransaction)
    End Sub
    ''' <summary>
    ''' Commits and disposes the transaction. Does nothing when no transaction is active.
    ''' </summary>
    Public Sub CommitTrans()
        If (mOleDbTransaction Is Nothing = False) Then
            mOleDbTransaction.Commit()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If (mbTransactionOpenCon = True) Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub
    ''' <summary>
    ''' Rolls back and disposes the transaction. Like CommitTrans, it closes the connection only if
    ''' BeginTrans opened it.
    ''' </summary>
    Public Sub Rollback()
        If (mOleDbTransaction Is Nothing = False) Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If (mbTransactionOpenCon = True) Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub

    ''' <summary>
    ''' Runs a non-query statement, inside the active transaction if there is one. Errors propagate
    ''' to the caller, and the Finally block still closes a connection opened here.
    ''' </summary>
    Public Sub Execute(ByVal sQuery As String)

        Dim bOpenCon As Boolean

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If
        Try
            Using vCommand As OleDbCommand = New OleDbCommand(sQuery, con)
                vCommand.UpdatedRowSource = UpdateRowSource.OutputParameters
                If (mOleDbTransaction Is Nothing = False) Then
                    vCommand.Transaction = mOleDbTransaction
                End If
                vCommand.ExecuteNonQuery()
            End Using
        Finally
            If bOpenCon = True Then
                con.Close()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Returns an adapter whose select command uses the shared connection and the active
    ''' transaction, and also hands back that connection through newCon. The connection is left
    ''' open, and the caller owns the adapter and its command.
    ''' </summary>
    Public Function DataAdapter(ByVal sQuery As String, ByRef newCon As OleDbConnection) As OleDbDataAdapter
        Dim pDataAdapter As OleDbDataAdapter = New OleDbDataAdapter()
        If (con.State <> ConnectionState.Open) Then
            Call ConnectionOpenProc()
        End If
        Dim pCommand As OleDbCommand = New OleDbCommand
        pCommand.Connection = con
        pCommand.CommandText = sQuery
        If (Not mOleDbTransaction Is Nothing) Then
            pCommand.Transaction = mOleDbTransaction
        End If
        pDataAdapter.SelectCommand = pCommand
        newCon = con
        Return pDataAdapter
    End Function

    ''' <summary>
    ''' Fills a table from sQuery with up to 10 attempts, each with a 2-second command timeout.
    ''' Between attempts the connection is closed and reopened. It returns Nothing at once if no
    ''' connection string is set.
    ''' </summary>
    Public Function DataTable(ByVal sQuery As String) As DataTable

        Dim bOpenCon As Boolean
        Dim pDataTable = New DataTable()
        pDataTable.Locale = System.Globalization.CultureInfo.InvariantCulture

        If con.ConnectionString.Length = 0 Then
            Return Nothing
        End If

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Dim decCnt As Integer = 10
        ' There are up to 10 attempts, and decCnt = -1 ends the loop. After 10 failures, or a
        ' failure while a transaction is active, Nothing is returned.
        While decCnt > 0
            Using pCommand As OleDbCommand = New OleDbCommand()
                Using pDataAdapter As OleDbDataAdapter = New OleDbDataAdapter()
                    Try
                        pCommand.Connection = con
                        pCommand.CommandText = sQuery
                        pCommand.CommandType = CommandType.Text
                        ' The timeout is in seconds and applies to each attempt.
                        pCommand.CommandTimeout = 2
                        If (Not mOleDbTransaction Is Nothing) Then
                            pCommand.Transaction = mOleDbTransaction
                        End If
                        pDataAdapter.SelectCommand = pCommand
                        pDataAdapter.Fill(pDataTable)
                        decCnt = -1
                    Catch ex As Exception When ex.Message = "レコードは削除されています。"
                        decCnt -= 1
                        con.Close()
                        Call ConnectionOpenProc()
                    Catch ex As Exception
                        decCnt -= 1
                        ' For any other error, an active transaction makes it give up at once
                        ' rather than close the connection that carries the transaction.
                        If (Not mOleDbTransaction Is Nothing) Or decCnt <= 0 Then
                            pDataTable.Dispose()
                            pDataTable = Nothing
                            decCnt = -1
                        Else
                            con.Close()
                            Call ConnectionOpenProc()
                        End If
                    End Try
                End Using
            End Using
        End While

        ' Closes only when this call opened the connection. A caller's open connection stays open,
        ' even after reconnects during retries.
        If bOpenCon = True Then
            con.Close()
        End If

        Return pDataTable
    End Function

    ''' <summary>
    ''' Single-attempt fill into a new DataSet. Errors are swallowed, so a failed query returns an
    ''' empty DataSet rather than raising.
    ''' </summary>
    Public Function DataSet(ByVal sQuery As String) As DataSet

        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim pDataSet As DataSet = New DataSet()
        pDataSet.Locale = System.Globalization.CultureInfo.InvariantCulture

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Using pCommand As OleDbCommand = New OleDbCommand()
            Using pDataAdapter As OleDbDataAdapter = New OleDbDataAdapter()
                pCommand.Connection = con
                pCommand.CommandText = sQuery
                If (Not mOleDbTransaction Is Nothing) Then
                    pCommand.Transaction = mOleDbTransaction
                End If
                pDataAdapter.SelectCommand = pCommand
                pDataAdapter.Fill(pDataSet)
            End Using
        End Using

        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number <> 0 Then Err.Clear()

        Return pDataSet

    End Function
    ''' <summary>
    ''' Returns an open reader on the shared connection, or Nothing if the query fails. The caller
    ''' must close the reader, because the connection stays busy until then.
    ''' </summary>
    Public Function ExecuteReader(ByVal sQuery As String) As OleDbDataReader

        On Error Resume Next

        Dim pReader As OleDbDataReader = Nothing
        Dim bOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Using pCommand As OleDbCommand = New OleDbCommand()
            pCommand.Connection = con
            pCommand.CommandText = sQuery
            pCommand.CommandType = CommandType.Text
            If (Not mOleDbTransaction Is Nothing) Then
                pCommand.Transaction = mOleDbTransaction
            End If
            ' CloseConnection is used only when this call opened the connection, so a connection
            ' already open for other callers stays open. On error, Nothing is returned.
            If bOpenCon Then
                pReader = pCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Else
                pReader = pCommand.ExecuteReader()
            End If
        End Using
        If Err.Number <> 0 Then Err.Clear()

        Return pReader

    End Function

    'For ExecuteScalar
    Public Function ExecuteScalarBoolean(ByVal sQuery As String) As Boolean

        ' Converts the scalar to Boolean. Empty or Null gives False. Strings are True unless
        ' exactly "0" or "False", so "false" or "no" give True. Other types go through CBool, so 0
        ' gives False and 5 gives True. Any error gives False.
        Dim bOpenCon As Boolean
        Dim vData As Object
        Dim bData As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Using pCommand As OleDbCommand = New OleDbCommand()
            pCommand.Connection = con
            pCommand.CommandText = sQuery
            pCommand.CommandType = CommandType.Text
            If (Not mOleDbTransaction Is Nothing) Then
                pCommand.Transaction = mOleDbTransaction
            End If

            Try
                vData = pCommand.ExecuteScalar


                Select Case VarType(vData)
                    Case VariantType.Empty, VariantType.Null
                        bData = False
                    Case VariantType.String
                        Dim wkString As String = ThatsNull(vData)
                        bData = If(wkString <> "0" And wkString <> "False", True, False)
                    Case Else
                        bData = CBool(vData)
                End Select
            Catch
                bData = False

            End Try

        End Using

        If bOpenCon = True Then
            con.Close()
        End If

        ExecuteScalarBoolean = bData


    End Function

    'For ExecuteScalar
    Public Function ExecuteScalarDecimal(ByVal sQuery As String) As Decimal

        ' The scalar passes through ThatsNullNum with 0D as the fallback. Errors are swallowed, so
        ' 0 is returned both for a zero result and for a failed query.
        On Error Resume Next

        Dim bOpenCon As Boolean
        Dim dblData As Decimal = 0D
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Using pCommand As OleDbCommand = New OleDbCommand()
            pCommand.Connection = con
            pCommand.CommandText = sQuery
            pCommand.CommandType = CommandType.Text
            If (Not mOleDbTransaction Is Nothing) Then
                pCommand.Transaction = mOleDbTransaction
            End If
            dblData = (ThatsNullNum(pCommand.ExecuteScalar(), 0D))
        End Using

        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()


        Return dblData
    End Function

    'For ExecuteScalar
    Public Function ExecuteScalarInteger(ByVal sQuery As String) As Integer
        ' Built on ExecuteScalarDecimal, so it has the same 0 result for Null and for errors. The
        ' Decimal is narrowed with ThatsNullInt and CInt.
        Dim lData As Integer
        lData = ThatsNullInt(ExecuteScalarDecimal(sQuery), 0)
        ExecuteScalarInteger = CInt(lData)

    End Function

    'For ExecuteScalar
    Public Function ExecuteScalarString(ByVal sQuery As String) As String

        ' Returns the scalar as a string through ThatsNull. Errors are swallowed and "" is
        ' returned.
        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim sData As String = ""
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Using pCommand As OleDbCommand = New OleDbCommand()
            pCommand.Connection = con
            pCommand.CommandText = sQuery
            pCommand.CommandType = CommandType.Text
            If (Not mOleDbTransaction Is Nothing) Then
                pCommand.Transaction = mOleDbTransaction
            End If
            sData = ThatsNull(pCommand.ExecuteScalar())
        End Using

        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()

        Return sData

    End Function

    ''' <summary>
    ''' Searches the Tables schema with a case-insensitive name comparison. An empty name returns
    ''' False without touching the connection.
    ''' </summary>
    Public Function IsExistTable(ByVal sTableName As String) As Boolean

        On Error Resume Next

        Dim bOpenCon As Boolean
        Dim bFind As Boolean
        'テーブルの確認処理を実行する

        If Len(sTableName) > 0 Then
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bOpenCon = True
            End If
            ' The OLE DB Tables restrictions are catalog, schema, table and type. Index 2 limits
            ' the rows to the given table name, and the loop still checks the name itself.
            Dim restrictions(3) As String
            restrictions(2) = sTableName
            'Connectionのスキーマテーブルの取得(Tables)
            Using tbl As DataTable = con.GetSchema("Tables", restrictions)
                Dim row As DataRow
                For Each row In tbl.Rows
                    If (ThatsNull(row("TABLE_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sTableName.ToUpper(System.Globalization.CultureInfo.CurrentCulture)) Then
                        bFind = True
                        Exit For
                    End If
                Next
                tbl.Dispose()
            End Using

            If bOpenCon = True Then
                con.Close()
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()

        IsExistTable = bFind

    End Function
    ''' <summary>
    ''' IsExistTable opens and closes the connection on its own first. This method then searches the
    ''' Columns schema for a row whose table and column names match without regard to case.
    ''' </summary>
    Public Function IsExistDbField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean

        On Error Resume Next

        Dim bOpenCon As Boolean
        Dim bFind As Boolean

        If IsExistTable(sTableName) = True Then

            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bOpenCon = True
            End If
            Dim restrictions(3) As String
            restrictions(2) = sTableName
            'Connectionのスキーマテーブルの取得(Columns)
            Using tbl As DataTable = con.GetSchema("Columns", restrictions)
                Dim row As DataRow
                For Each row In tbl.Rows
                    If ThatsNull(row("TABLE_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sTableName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) _
                    AndAlso ThatsNull(row("COLUMN_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sFieldName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                        bFind = True
                        Exit For
                    End If
                Next
                tbl.Dispose()
            End Using

            If bOpenCon = True Then
                con.Close()
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()

        IsExistDbField = bFind

    End Function

    ''' <summary>
    ''' Lists every TABLE_NAME that the Tables schema reports, in schema order. An empty schema
    ''' gives a one-element array holding "", not an empty array.
    ''' </summary>
    Public Function GetDbTableNames() As String()

        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim sTable As String()
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Using tbl As DataTable = con.GetSchema("Tables")

            If tbl.Rows.Count > 0 Then

                ReDim sTable(tbl.Rows.Count - 1)
                Dim i As Integer = 0

                Dim row As DataRow
                For Each row In tbl.Rows
                    sTable(i) = ThatsNull((row("TABLE_NAME")))
                    i += 1
                Next
            Else
                ReDim sTable(0)
                sTable(0) = ""
            End If
        End Using

        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()

        Return sTable

    End Function
    ''' <summary>
    ''' Counts the rows of the unrestricted Tables schema, so the count covers every entry the
    ''' provider lists there. It returns 0 on error.
    ''' </summary>
    Public Function GetDbTableCount() As Integer

        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim iCount As Integer
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If
        Using tbl As DataTable = con.GetSchema("Tables")
            iCount = tbl.Rows.Count
        End Using

        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()

        Return iCount

    End Function

    ''' <summary>
    ''' Reads the column names from the result schema of a TOP 1 query through DataTable. Caption
    ''' holds the column name here, and an unset Caption defaults to ColumnName. A table with no
    ''' columns gives one "" entry.
    ''' </summary>
    Public Function GetDbFieldNames(ByVal sTableName As String) As String()

        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim sField As String()

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If

        Using pDataTable As DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)

            If pDataTable.Columns.Count > 0 Then

                ReDim sField(pDataTable.Columns.Count - 1)
                Dim i As Integer = 0

                Dim row As DataColumn
                For Each row In pDataTable.Columns
                    sField(i) = ThatsNull(row.Caption)
                    i += 1
                Next
            Else
                ReDim sField(0)
                sField(0) = ""
            End If
        End Using

        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()


        Return sField

    End Function

    ''' <summary>
    ''' WHERE FALSE returns no rows but still gives the column schema. An index outside 0 to
    ''' Count-1, or a missing table, gives "".
    ''' </summary>
    Public Function GetDbFieldName(ByVal sTableName As String, ByVal nIndex As Integer) As String

        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim sField As String = ""

        If IsExistTable(sTableName) = True Then
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bOpenCon = True
            End If

            Using pDataTable As DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")

                If nIndex >= 0 And nIndex <= pDataTable.Columns.Count - 1 Then
                    sField = ThatsNull(pDataTable.Columns.Item(nIndex).Caption)
                End If
            End Using
        End If

        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()

        Return sField

    End Function

    ''' <summary>
    ''' Counts the columns of a TOP 1 query result. It returns 0 if the query fails.
    ''' </summary>
    Public Function GetDbFieldCount(ByVal sTableName As String) As Integer

        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim iCount As Integer = 0

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            bOpenCon = True
        End If
        Using pDataTable As DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)

            iCount = pDataTable.Columns.Count

        End Using
        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()

        Return iCount

    End Function

    ''' <summary>
    ''' Fills the ByRef outputs only when the column is found and returns True in that case.
    ''' Otherwise the outputs keep the caller's values and the result is False.
    ''' </summary>
    Public Function GetDbFieldInfo(ByVal sTableName As String, ByVal sFieldName As String, ByRef FieldType As Integer, ByRef FieldNotNull As Boolean, ByRef FieldMaxSize As Integer) As Boolean

        On Error Resume Next

        Dim bOpenCon As Boolean
        Dim bFind As Boolean

        If IsExistTable(sTableName) = True Then
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bOpenCon = True
            End If

            Dim restrictions(3) As String
            restrictions(2) = sTableName
            'Connectionのスキーマテーブルの取得(Columns)
            Using tbl As DataTable = con.GetSchema("Columns", restrictions)
                Dim row As DataRow
                For Each row In tbl.Rows
                    If ThatsNull(row("TABLE_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sTableName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) _
                    AndAlso ThatsNull(row("COLUMN_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sFieldName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                        ' data_type is the OLE DB type code. FieldNotNull inverts IS_NULLABLE, and
                        ' FieldMaxSize falls back to 0 for non-character columns, where the length
                        ' is Null.
                        FieldType = ThatsNullInt(row("data_type").ToString(), 0)
                        FieldNotNull = Not ThatsNullBln(row("IS_NULLABLE"), False)
                        FieldMaxSize = ThatsNullInt(row("CHARACTER_MAXIMUM_LENGTH"), 0)
                        Dim i As Integer
                        For i = 0 To row.Table.Columns.Count - 1

                        Next

                        bFind = True
                        Exit For
                    End If
                Next
            End Using

            If bOpenCon = True Then
                con.Close()
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()

        Return bFind

    End Function


    'For AddNew
    Public Sub AddNew(ByVal sTableName As String)

        ' Starts or continues an add session. AddNew("A") followed by AddNew("B") discards A's
        ' session and builds one for B. Calling AddNew("A") again keeps the table and replaces
        ' mAddRow, so an unadded earlier row is lost.
        On Error Resume Next

        ' With an empty sTableName, or no current session, the existing session is reused as it
        ' is.
        If sTableName <> "" AndAlso msAddTableName <> "" Then
            'テーブルが異っていれば、先に登録していたものを削除する。
            If msAddTableName <> sTableName Then
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
                mbAddLoopBegin = False
            End If
        End If

        If mAddAdapter Is Nothing = True Then
            mAddCommand = New OleDbCommand()
            mAddAdapter = New OleDbDataAdapter()
            mAddTable = New DataTable()
            mAddTable.Locale = System.Globalization.CultureInfo.InvariantCulture
            msAddTableName = sTableName
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                mbAddOpenCon = True
            End If

            mAddCommand.Connection = con
            ' The query returns no rows and only fills the column schema, so the table starts
            ' empty and new rows get the real column layout.
            mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"
            If (Not mOleDbTransaction Is Nothing) Then
                mAddCommand.Transaction = mOleDbTransaction
            End If

            mAddAdapter.SelectCommand = mAddCommand
            mAddAdapter.Fill(mAddTable)
            mAddRow = mAddTable.NewRow()
        Else
            mAddRow = mAddTable.NewRow()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Sets a field of the pending row by column name. An unknown name or a wrong type is silently
    ''' ignored.
    ''' </summary>
    Public Sub AddData(ByVal sFields As String, ByVal vData As Object)

        On Error Resume Next

        mAddRow.Item(sFields) = vData

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Same as the name overload but by column position.
    ''' </summary>
    Public Sub AddData(ByVal lIndex As Integer, ByVal vData As Object)

        On Error Resume Next
        mAddRow.Item(lIndex) = vData

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Reads a field of the pending row. It returns Nothing when the name is unknown or no row
    ''' exists.
    ''' </summary>
    Public Function GetAddData(ByVal sFields As String) As Object

        On Error Resume Next
        Return mAddRow.Item(sFields)

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Appends the pending row. Outside loop mode it writes the row at once with a bracket-quoting
    ''' command builder and then ends the session. In loop mode it only keeps the row in memory for
    ''' AddLoopEnd.
    ''' </summary>
    Public Sub AddUpdate()

        Dim vCmdBld As OleDbCommandBuilder = Nothing
        Try
            mAddTable.Rows.Add(mAddRow)
            If (mbAddLoopBegin = False) Then
                'Create the Command Builder...it will build the Update, Delete and Insert statements
                vCmdBld = New OleDbCommandBuilder(mAddAdapter)
                vCmdBld.QuotePrefix = "["
                vCmdBld.QuoteSuffix = "]"
                mAddAdapter.Update(mAddTable)
                vCmdBld.Dispose()
            End If

        Catch ex As Exception
            ' The error is rethrown after the Finally block tears down the session. A failed
            ' insert therefore still ends the session and requires a fresh AddNew.
            Throw
        Finally
            If (mbAddLoopBegin = False) Then
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
                If mbAddOpenCon = True Then
                    con.Close()
                End If
                mbAddOpenCon = False
                msAddTableName = ""
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Discards the add session without writing and closes the connection if the session opened it.
    ''' It leaves mbAddLoopBegin as it is.
    ''' </summary>
    Public Sub AddCancel()

        On Error Resume Next
        If Not mAddAdapter Is Nothing Then
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        If mbAddOpenCon = True Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        If Err.Number <> 0 Then Err.Clear()

    End Sub
    'For AddLoop
    Public Sub AddLoopBegin(ByVal sTableName As String)
        ' Loads every existing row of the table so that later AddNew and AddUpdate calls append to
        ' it. Only rows in the Added state are written at AddLoopEnd.
        On Error Resume Next

        mbAddLoopBegin = True
        mAddCommand = New OleDbCommand()
        mAddAdapter = New OleDbDataAdapter()
        mAddTable = New DataTable()
        mAddTable.Locale = System.Globalization.CultureInfo.InvariantCulture
        msAddTableName = sTableName
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbAddOpenCon = True
        End If

        mAddCommand.Connection = con
        mAddCommand.CommandText = "SELECT * FROM " & sTableName
        If (Not mOleDbTransaction Is Nothing) Then
            mAddCommand.Transaction = mOleDbTransaction
        End If
        mAddAdapter.SelectCommand = mAddCommand
        mAddAdapter.Fill(mAddTable)
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    'For AddLoop
    Public Sub AddLoopEnd()
        ' Writes all rows added since AddLoopBegin in one Update call, then ends loop mode and
        ' closes the connection if the session opened it. Errors are swallowed, so failed inserts
        ' are not reported.
        On Error Resume Next

        Dim vCmdBld As OleDbCommandBuilder = Nothing
        If (Not mAddAdapter Is Nothing) Then
            'Create the Command Builder...it will build the Update, Delete and Insert statements
            vCmdBld = New OleDbCommandBuilder(mAddAdapter)
            vCmdBld.QuotePrefix = "["
            vCmdBld.QuoteSuffix = "]"
            ' The Added row-state filter skips the rows loaded at the start, so existing data is
            ' never rewritten.
            mAddAdapter.Update(mAddTable.Select(Nothing, Nothing, System.Data.DataViewRowState.Added))
            vCmdBld.Dispose()
            If (Not mOleDbTransaction Is Nothing) Then
                mAddCommand.Transaction = Nothing
            End If
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        If mbAddOpenCon = True Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Public Sub AddLoopBeginQuery(ByVal sTableName As String)
        On Error Resume Next

        mbAddLoopBegin = True
        mAddCommand = New OleDbCommand()
        msAddTableName = sTableName
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbAddOpenCon = True
        End If

        mAddCommand.Connection = con
        Dim sInsertData As String = "INSERT INTO " & sTableName & "("
        Dim sInsertValues As String = ") VALUES ("
        Dim vDataTable As DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)
        Dim i As Integer
        For i = 0 To vDataTable.Columns.Count - 1

            sInsertData = sInsertData & "[" & vDataTable.Columns(i).Caption & "],"
            sInsertValues = sInsertValues & "@" & vDataTable.Columns(i).Caption & ","
            ' Only a column captioned exactly "ID" gets an Integer parameter with 0 as its
            ' default. All other columns get Char parameters with "" as their default.
            If vDataTable.Columns(i).Caption = "ID" Then
                ' OleDb binds parameters by position, so they are added in column order to match
                ' the placeholders.
                mAddCommand.Parameters.Add("@" & vDataTable.Columns(i).Caption, OleDbType.Integer)
                mAddCommand.Parameters("@" & vDataTable.Columns(i).Caption).Value = 0
            Else
                mAddCommand.Parameters.Add("@" & vDataTable.Columns(i).Caption, OleDbType.Char)
                mAddCommand.Parameters("@" & vDataTable.Columns(i).Caption).Value = ""
            End If
        Next

        'delete last ','
        sInsertData = sInsertData.Substring(0, sInsertData.Length - 1)
        sInsertValues = sInsertValues.Substring(0, sInsertValues.Length - 1)
        mAddCommand.CommandText = sInsertData & sInsertValues & ")"

        If (Not mOleDbTransaction Is Nothing) Then
            mAddCommand.Transaction = mOleDbTransaction
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Sets one parameter value by field name. Values stay between rows, so a field not set for a
    ''' row reuses the previous row's value.
    ''' </summary>
    Public Sub AddLoopDataQuery(ByVal sFieldName As String, ByVal vData As Object)
        On Error Resume Next

        mAddCommand.Parameters("@" & sFieldName).Value = vData

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Inserts one row with the current parameter values. Errors are cleared, so a failed row is
    ''' skipped silently.
    ''' </summary>
    Public Sub AddLoopUpdateQuery()
        On Error Resume Next

        mAddCommand.ExecuteNonQuery()

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Ends query-mode adding: detaches the transaction, disposes the command and closes the
    ''' connection if AddLoopBeginQuery opened it.
    ''' </summary>
    Public Sub AddLoopEndQuery()
        On Error Resume Next

        If (Not mOleDbTransaction Is Nothing) Then
            mAddCommand.Transaction = Nothing
        End If
        mAddCommand.Dispose()
        mAddCommand = Nothing
        If mbAddOpenCon = True Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Loads sSql into a table the caller edits directly. Any earlier edit session is discarded
    ''' without saving. The caller then calls EditTableUpdate to write the changes.
    ''' </summary>
    Public Function EditTable(ByVal sSql As String) As DataTable
        '編集用にメモリ上にテーブルを作成
        On Error Resume Next

        If mEditAdapter Is Nothing = False Then
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
        End If

        If mEditCommand Is Nothing = False Then
            mEditCommand.Dispose()
            mEditCommand = Nothing
        End If
        If mEditTable Is Nothing = False Then
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
        End If


        mEditCommand = New OleDbCommand()
        mEditAdapter = New OleDbDataAdapter()
        mEditTable = New DataTable()
        mEditTable.Locale = System.Globalization.CultureInfo.InvariantCulture

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbEditOpenCon = True
        End If
        mEditCommand.Connection = con
        mEditCommand.CommandText = sSql
        If (Not mOleDbTransaction Is Nothing) Then
            mEditCommand.Transaction = mOleDbTransaction
        End If

        mEditAdapter.SelectCommand = mEditCommand
        ' AddWithKey loads primary-key information, which the command builder in EditTableUpdate
        ' needs to generate update and delete statements.
        mEditAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        mEditAdapter.Fill(mEditTable)

        'テーブルを返す
        EditTable = mEditTable

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Writes inserts, updates and deletes made to the table from EditTable, then disposes the
    ''' session. The table reference the caller holds must not be used afterwards.
    ''' </summary>
    Public Sub EditTableUpdate()
        '編集用にメモリ上に作成されたテーブルの更新を行う

        Dim vCmdBld As OleDbCommandBuilder = Nothing
        Try
            'Create the Command Builder...it will build the Update, Delete and Insert statements
            vCmdBld = New OleDbCommandBuilder(mEditAdapter)
            vCmdBld.QuotePrefix = "["
            vCmdBld.QuoteSuffix = "]"

            mEditAdapter.Update(mEditTable)

        Catch ex As Exception
            Throw
        Finally
            ' Teardown runs even when Update fails, and the error is raised to the caller.
            vCmdBld.Dispose()

            ' The command is detached from the transaction before disposal. The transaction itself
            ' stays active for later commands.
            If (Not mOleDbTransaction Is Nothing) Then
                mEditCommand.Transaction = Nothing
            End If
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
            mEditCommand.Dispose()
            mEditCommand = Nothing
            If mbEditOpenCon = True Then
                con.Close()
            End If
            mbEditOpenCon = False
        End Try
    End Sub
    ''' <summary>
    ''' Error number stored by SetConnectionPath. Query failures do not set it.
    ''' </summary>
    Public ReadOnly Property GetLastErrNumber() As Integer
        Get
            Return mlLastErrNumber
        End Get
    End Property
    Public ReadOnly Property GetLastErrDescription() As String

        Get
            Return msLastErrDescription
        End Get

    End Property


    ''' <summary>
    ''' Resets both stored error values. They are never cleared automatically.
    ''' </summary>
    Public Sub ClearErr()
        mlLastErrNumber = 0
        msLastErrDescription = ""

    End Sub

    'Handle With OleDbConnection
    Public Function GetCon() As OleDbConnection
        ' Returns the live connection, so closing or changing it also affects this object.
        Return con
    End Function

    ' 2007.10.09
    '★★★重要なメソッド★★★
    'メソッド名とは異なり、ClassHandleDatabaseコンストラクターで作成したコネクションを、
    'パラメーターで指定されたコネクション（通常は一つのPJC毎に作成されるコネクション）で
    '置き換えます。ClassHandleDatabaseのプロパティ名と、パラメーター名（大文字と小文字）が
    '異なるのは、なぜかエラーがでるイジェクトビルダーのバグを回避するためです。
    '思いつくところに変更をいれておちないかを十二分に確認してください。2007.11.12
    Public Sub SetCon(ByRef value As OleDbConnection)
        ' The connection held before is replaced but not closed or disposed. From now on, the
        ' members open and close the caller's connection as they need.
        con = value
        ' Prevents ConnectionDispose from closing or disposing the borrowed connection.
        mbNotCloseConnection = True

        ' Setting ConnectionPath or ConnectionMode after this would close the shared connection
        ' and rewrite its connection string.
        msPath = con.DataSource
    End Sub
    ''' <summary>
    ''' The values are the numbers SetConnectionPath appends as the Mode keyword. eUnknown appends
    ''' none.
    ''' </summary>
    Public Enum enumDbOpenMode
        eUnknown = 0
        eReadOnly = 1
        eWriteOnly = 2
        eReadWrite = 3
        eShareDenyRead = 4
        eShareDenyWrite = 8
        eShareExclusive = 12
        eShareDenyNone = 16
    End Enum

End Class

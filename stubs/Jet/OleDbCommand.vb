' Stand-in for System.Data.OleDb.OleDbCommand, OleDbParameter, OleDbParameterCollection and OleDbType with the Jet
' provider: the Jet SQL is translated (JetSql) and run on the connection's SQLite database. Parameters are bound by
' position, as Jet binds them.
Option Strict On

Imports System.Collections
Imports System.Collections.Generic
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

	Public NotInheritable Class OleDbCommand
		Inherits DbCommand

		Private msCommandText As String = ""
		Private mCommandType As CommandType = CommandType.Text
		Private mConnection As OleDbConnection
		Private mTransaction As OleDbTransaction
		Private ReadOnly mParameters As New OleDbParameterCollection()

		Public Sub New()
		End Sub

		Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
			msCommandText = cmdText
			mConnection = connection
		End Sub

		Public Overrides Property CommandText As String
			Get
				Return msCommandText
			End Get
			Set(ByVal value As String)
				msCommandText = If(value, "")
			End Set
		End Property

		Public Overrides Property CommandTimeout As Integer = 30

		Public Overrides Property CommandType As CommandType
			Get
				Return mCommandType
			End Get
			Set(ByVal value As CommandType)
				' The CommandType is stored but never read when the command runs, so
				' StoredProcedure and TableDirect run the text as plain SQL here, unlike the real
				' class.
				mCommandType = value
			End Set
		End Property

		Public Overrides Property DesignTimeVisible As Boolean

		Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

		Public Shadows Property Connection As OleDbConnection
			Get
				Return mConnection
			End Get
			Set(ByVal value As OleDbConnection)
				mConnection = value
			End Set
		End Property

		Protected Overrides Property DbConnection As DbConnection
			Get
				Return mConnection
			End Get
			Set(ByVal value As DbConnection)
				mConnection = DirectCast(value, OleDbConnection)
			End Set
		End Property

		Public Shadows Property Transaction As OleDbTransaction
			Get
				Return mTransaction
			End Get
			Set(ByVal value As OleDbTransaction)
				mTransaction = value
			End Set
		End Property

		Protected Overrides Property DbTransaction As DbTransaction
			Get
				Return mTransaction
			End Get
			Set(ByVal value As DbTransaction)
				mTransaction = DirectCast(value, OleDbTransaction)
			End Set
		End Property

		Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
			Get
				Return mParameters
			End Get
		End Property

		Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
			Get
				Return mParameters
			End Get
		End Property

		Protected Overrides Function CreateDbParameter() As DbParameter
			Return New OleDbParameter()
		End Function

		''' <summary>
		''' Cancel does nothing here, while the real OleDbCommand.Cancel asks the provider to stop a
		''' command that is running.
		''' </summary>
		Public Overrides Sub Cancel()
		End Sub

		''' <summary>
		''' Prepare does nothing and does not check the connection, unlike the real class, which
		''' prepares the command on the data source and throws InvalidOperationException when the
		''' connection is not open.
		''' </summary>
		Public Overrides Sub Prepare()
		End Sub

		' 翻訳した SQL と位置順のパラメーターで SQLite のコマンドを作る
		Private Function CreateSqlite() As SqliteCommand
			If mConnection Is Nothing OrElse mConnection.State <> ConnectionState.Open Then
				Throw New InvalidOperationException("The command requires an open and available Connection. The connection's current state is closed.")
			End If
			Dim count As Integer
			Dim sql As String = JetSql.Translate(msCommandText, count)
			Dim c As New SqliteCommand(sql, mConnection.Inner)
			' No check is made that a connection with a pending transaction has that transaction
			' set on the command, while the real class throws InvalidOperationException in that
			' case.
			If mTransaction IsNot Nothing AndAlso mTransaction.Inner IsNot Nothing Then c.Transaction = mTransaction.Inner
			c.CommandTimeout = CommandTimeout
			If count > mParameters.Count Then
				c.Dispose()
				Throw New InvalidOperationException("No value given for one or more required parameters.")
			End If
			For n As Integer = 1 To count
				Dim p As SqliteParameter = c.CreateParameter()
				p.ParameterName = "@p" & n.ToString(Globalization.CultureInfo.InvariantCulture)
				p.Value = JetTypes.ToSqlite(mParameters(n - 1).Value)
				c.Parameters.Add(p)
			Next
			Return c
		End Function

		Public Overrides Function ExecuteNonQuery() As Integer
			Using c As SqliteCommand = CreateSqlite()
				Return c.ExecuteNonQuery()
			End Using
		End Function

		Public Overrides Function ExecuteScalar() As Object
			Using r As OleDbDataReader = ExecuteReader(CommandBehavior.Default)
				If r.FieldCount > 0 AndAlso r.Read() Then Return r.GetValue(0)
				Return Nothing
			End Using
		End Function

		Public Shadows Function ExecuteReader() As OleDbDataReader
			Return ExecuteReader(CommandBehavior.Default)
		End Function

		Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
			Dim c As SqliteCommand = CreateSqlite()
			Try
				' KeyInfo / SequentialAccess は SQLite へ渡さない (キー情報は GetSchemaTable が返す)
				Dim r As SqliteDataReader = c.ExecuteReader(behavior And (CommandBehavior.SchemaOnly Or CommandBehavior.SingleResult))
				Return New OleDbDataReader(r, c, If((behavior And CommandBehavior.CloseConnection) <> 0, mConnection, Nothing))
			Catch
				c.Dispose()
				Throw
			End Try
		End Function

		Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
			Return ExecuteReader(behavior)
		End Function

	End Class

	Public Enum OleDbType
		SmallInt = 2
		[Integer] = 3
		[Single] = 4
		[Double] = 5
		Currency = 6
		[Date] = 7
		[Boolean] = 11
		UnsignedTinyInt = 17
		Binary = 128
		[Char] = 129
		WChar = 130
		Numeric = 131
	End Enum

	Public NotInheritable Class OleDbParameter
		Inherits DbParameter

		Private mOleDbType As OleDbType = OleDbType.WChar

		Public Sub New()
		End Sub

		Public Sub New(ByVal name As String, ByVal dataType As OleDbType)
			ParameterName = name
			mOleDbType = dataType
		End Sub

		Public Property OleDbType As OleDbType
			Get
				Return mOleDbType
			End Get
			Set(ByVal value As OleDbType)
				mOleDbType = value
			End Set
		End Property

		Public Overrides Property DbType As DbType
			Get
				Select Case mOleDbType
					Case OleDbType.SmallInt : Return DbType.Int16
					Case OleDbType.Integer : Return DbType.Int32
					Case OleDbType.Single : Return DbType.Single
					Case OleDbType.Double : Return DbType.Double
					Case OleDbType.Currency : Return DbType.Currency
					Case OleDbType.Numeric : Return DbType.Decimal
					Case OleDbType.Date : Return DbType.DateTime
					Case OleDbType.Boolean : Return DbType.Boolean
					Case OleDbType.UnsignedTinyInt : Return DbType.Byte
					Case OleDbType.Binary : Return DbType.Binary
					Case OleDbType.Char : Return DbType.AnsiStringFixedLength
				End Select
				Return DbType.String
			End Get
			Set(ByVal value As DbType)
				Select Case value
					Case DbType.Int16 : mOleDbType = OleDbType.SmallInt
					Case DbType.Int32 : mOleDbType = OleDbType.Integer
					Case DbType.Single : mOleDbType = OleDbType.Single
					Case DbType.Double : mOleDbType = OleDbType.Double
					Case DbType.Currency : mOleDbType = OleDbType.Currency
					Case DbType.Decimal : mOleDbType = OleDbType.Numeric
					Case DbType.DateTime, DbType.Date : mOleDbType = OleDbType.Date
					Case DbType.Boolean : mOleDbType = OleDbType.Boolean
					Case DbType.Byte : mOleDbType = OleDbType.UnsignedTinyInt
					Case DbType.Binary : mOleDbType = OleDbType.Binary
					Case Else : mOleDbType = OleDbType.WChar
				End Select
			End Set
		End Property

		Public Overrides Sub ResetDbType()
			mOleDbType = OleDbType.WChar
		End Sub

		Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
		Public Overrides Property IsNullable As Boolean
		Public Overrides Property ParameterName As String = ""
		Public Overrides Property Size As Integer
		Public Overrides Property SourceColumn As String = ""
		Public Overrides Property SourceColumnNullMapping As Boolean
		Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
		Public Overrides Property Value As Object

	End Class

	Public NotInheritable Class OleDbParameterCollection
		Inherits DbParameterCollection

		Private ReadOnly mList As New List(Of OleDbParameter)

		Friend Sub New()
		End Sub

		Public Overloads Function Add(ByVal parameterName As String, ByVal oleDbType As OleDbType) As OleDbParameter
			Dim p As New OleDbParameter(parameterName, oleDbType)
			mList.Add(p)
			Return p
		End Function

		Default Public Shadows Property Item(ByVal index As Integer) As OleDbParameter
			Get
				Return mList(index)
			End Get
			Set(ByVal value As OleDbParameter)
				mList(index) = value
			End Set
		End Property

		Default Public Shadows Property Item(ByVal parameterName As String) As OleDbParameter
			Get
				Dim i As Integer = IndexOf(parameterName)
				If i < 0 Then Throw New IndexOutOfRangeException("An OleDbParameter with ParameterName '" & parameterName & "' is not contained by this OleDbParameterCollection.")
				Return mList(i)
			End Get
			Set(ByVal value As OleDbParameter)
				mList(IndexOf(parameterName)) = value
			End Set
		End Property

		Public Overrides ReadOnly Property Count As Integer
			Get
				Return mList.Count
			End Get
		End Property

		Public Overrides ReadOnly Property SyncRoot As Object
			Get
				Return DirectCast(mList, ICollection).SyncRoot
			End Get
		End Property

		Public Overloads Overrides Function Add(ByVal value As Object) As Integer
			' A null value, or a parameter that already belongs to another collection, is added
			' here without complaint, while the real collection throws for both.
			mList.Add(DirectCast(value, OleDbParameter))
			Return mList.Count - 1
		End Function

		Public Overrides Sub AddRange(ByVal values As Array)
			For Each v As Object In values
				Add(v)
			Next
		End Sub

		Public Overrides Sub Clear()
			mList.Clear()
		End Sub

		Public Overloads Overrides Function Contains(ByVal value As Object) As Boolean
			Return mList.Contains(TryCast(value, OleDbParameter))
		End Function

		Public Overloads Overrides Function Contains(ByVal value As String) As Boolean
			Return IndexOf(value) >= 0
		End Function

		Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
			DirectCast(mList, ICollection).CopyTo(array, index)
		End Sub

		Public Overrides Function GetEnumerator() As IEnumerator
			Return mList.GetEnumerator()
		End Function

		Protected Overloads Overrides Function GetParameter(ByVal index As Integer) As DbParameter
			Return mList(index)
		End Function

		Protected Overloads Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
			Return Me(parameterName)
		End Function

		Public Overloads Overrides Function IndexOf(ByVal value As Object) As Integer
			Return mList.IndexOf(TryCast(value, OleDbParameter))
		End Function

		Public Overloads Overrides Function IndexOf(ByVal parameterName As String) As Integer
			Return mList.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
		End Function

		Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
			mList.Insert(index, DirectCast(value, OleDbParameter))
		End Sub

		Public Overrides Sub Remove(ByVal value As Object)
			' Removing a parameter that is not in the list does nothing here, while the real
			' collection throws ArgumentException.
			mList.Remove(DirectCast(value, OleDbParameter))
		End Sub

		Public Overloads Overrides Sub RemoveAt(ByVal index As Integer)
			mList.RemoveAt(index)
		End Sub

		Public Overloads Overrides Sub RemoveAt(ByVal parameterName As String)
			mList.RemoveAt(IndexOf(parameterName))
		End Sub

		Protected Overloads Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
			mList(index) = DirectCast(value, OleDbParameter)
		End Sub

		Protected Overloads Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
			mList(IndexOf(parameterName)) = DirectCast(value, OleDbParameter)
		End Sub

	End Class

End Namespace

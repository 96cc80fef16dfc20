' Stand-in for System.Data.OleDb.OleDbConnection and OleDbTransaction with the Jet provider
' (Provider=Microsoft.Jet.OLEDB.4.0): the .mdb file that Data Source names is an SQLite database, opened through
' Mono.Data.Sqlite. A file that does not exist is an error, as with Jet. The Jet password in the connection
' string is accepted and dropped: it is not kept, decoded or passed on.
Option Strict On

Imports System.Collections.Generic
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

	Public NotInheritable Class OleDbConnection
		Inherits DbConnection

		Private msConnectionString As String = ""
		Private msDataSource As String = ""
		Private mInner As SqliteConnection

		Public Sub New()
		End Sub

		''' <summary>Kept without the password key.</summary>
		Public Overrides Property ConnectionString As String
			Get
				' The password is gone from the moment the string is set, while the real class
				' returns it until the connection is opened, and afterwards as well when Persist
				' Security Info is true.
				Return msConnectionString
			End Get
			Set(ByVal value As String)
				' No Provider keyword is required and any provider value is accepted, unlike the
				' real class, which throws ArgumentException when the string names no provider.
				If mInner IsNot Nothing Then Throw New InvalidOperationException("The ConnectionString property cannot be changed while the connection is open.")
				Dim kept As New List(Of String)
				msDataSource = ""
				For Each part As String In SplitConnectionString(If(value, ""))
					Dim eq As Integer = part.IndexOf("="c)
					Dim key As String = If(eq < 0, part, part.Substring(0, eq)).Trim()
					Dim val As String = If(eq < 0, "", part.Substring(eq + 1)).Trim()
					If key.Length = 0 Then Continue For
					If key.EndsWith("Password", StringComparison.OrdinalIgnoreCase) OrElse key.Equals("Pwd", StringComparison.OrdinalIgnoreCase) Then Continue For
					If key.Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
						If val.Length >= 2 AndAlso (val(0) = "'"c OrElse val(0) = """"c) AndAlso val(val.Length - 1) = val(0) Then val = val.Substring(1, val.Length - 2)
						msDataSource = val
					End If
					kept.Add(part.Trim())
				Next
				msConnectionString = String.Join(";", kept)
			End Set
		End Property

		' ; で区切る。引用符の中の ; は区切りとしない
		Private Shared Function SplitConnectionString(ByVal s As String) As List(Of String)
			Dim parts As New List(Of String)
			Dim start As Integer = 0
			Dim quote As Char = Nothing
			For i As Integer = 0 To s.Length - 1
				Dim c As Char = s(i)
				If quote <> Nothing Then
					If c = quote Then quote = Nothing
				ElseIf c = "'"c OrElse c = """"c Then
					quote = c
				ElseIf c = ";"c Then
					parts.Add(s.Substring(start, i - start))
					start = i + 1
				End If
			Next
			parts.Add(s.Substring(start))
			Return parts
		End Function

		Public Overrides ReadOnly Property DataSource As String
			Get
				Return msDataSource
			End Get
		End Property

		Public Overrides ReadOnly Property Database As String
			Get
				Return ""
			End Get
		End Property

		Public Overrides ReadOnly Property ServerVersion As String
			Get
				Return Inner.ServerVersion
			End Get
		End Property

		Public Overrides ReadOnly Property State As ConnectionState
			Get
				Return If(mInner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
			End Get
		End Property

		Friend ReadOnly Property Inner As SqliteConnection
			Get
				If mInner Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
				Return mInner
			End Get
		End Property

		Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
			Throw New NotSupportedException()
		End Sub

		Public Overrides Sub Open()
			If mInner IsNot Nothing Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
			Dim path As String = ResolvePath(msDataSource)
			' A missing file gives FileNotFoundException here, where the real provider reports it
			' as an OleDbException.
			If path Is Nothing Then Throw New FileNotFoundException("ファイル '" & msDataSource & "' が見つかりませんでした。", msDataSource)
			Dim csb As New SqliteConnectionStringBuilder()
			csb.DataSource = path
			Dim c As New SqliteConnection(csb.ToString())
			c.Open()
			mInner = c
			OnStateChange(New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
		End Sub

		' Windows の区切り (\) を受け入れ、大文字小文字の違う名前も探す。無ければ Nothing
		Private Shared Function ResolvePath(ByVal source As String) As String
			If String.IsNullOrEmpty(source) Then Return Nothing
			Dim p As String = source
			If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
			If File.Exists(p) Then Return Path.GetFullPath(p)
			If Path.DirectorySeparatorChar <> "/"c Then Return Nothing
			Dim full As String = Path.GetFullPath(p)
			Dim cur As String = "/"
			For Each seg As String In full.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
				Dim nextPath As String = Path.Combine(cur, seg)
				If Not (Directory.Exists(nextPath) OrElse File.Exists(nextPath)) Then
					nextPath = Nothing
					If Directory.Exists(cur) Then
						For Each entry As String In Directory.GetFileSystemEntries(cur)
							If String.Equals(Path.GetFileName(entry), seg, StringComparison.OrdinalIgnoreCase) Then
								nextPath = entry
								Exit For
							End If
						Next
					End If
					If nextPath Is Nothing Then Return Nothing
				End If
				cur = nextPath
			Next
			Return If(File.Exists(cur), cur, Nothing)
		End Function

		Public Overrides Sub Close()
			If mInner Is Nothing Then Return
			mInner.Close()
			mInner.Dispose()
			mInner = Nothing
			OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
		End Sub

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			' ファイナライザーからは何もしない (SQLite 側は自分で後始末する)
			If disposing Then Close()
			MyBase.Dispose(disposing)
		End Sub

		Public Shadows Function BeginTransaction() As OleDbTransaction
			Return New OleDbTransaction(Me, Inner.BeginTransaction())
		End Function

		Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
			' The requested isolation level is ignored and the transaction always reports
			' ReadCommitted, unlike the real class, which passes the level to the provider.
			Return BeginTransaction()
		End Function

		Protected Overrides Function CreateDbCommand() As DbCommand
			Return New OleDbCommand("", Me)
		End Function

		Public Overrides Function GetSchema(ByVal collectionName As String) As DataTable
			Return GetSchema(collectionName, Nothing)
		End Function

		''' <summary>"Tables" (restrictions: 2 = table name, 3 = type) and "Columns" (2 = table name, 3 = column name).</summary>
		Public Overrides Function GetSchema(ByVal collectionName As String, ByVal restrictionValues As String()) As DataTable
			' Only Tables and Columns are served, with fewer columns than the real ones.
			' Collections that the real class lists, such as MetaDataCollections, Indexes or
			' DataTypes, throw ArgumentException here.
			Dim rName As String = Restriction(restrictionValues, 2)
			Dim rMore As String = Restriction(restrictionValues, 3)
			Dim dt As New DataTable(collectionName)
			Dim tables As New List(Of String())
			Using cmd As New SqliteCommand("SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name", Inner)
				Using r As SqliteDataReader = cmd.ExecuteReader()
					While r.Read()
						Dim name As String = r.GetString(0)
						If rName IsNot Nothing AndAlso Not String.Equals(name, rName, StringComparison.OrdinalIgnoreCase) Then Continue While
						tables.Add(New String() {name, If(r.GetString(1) = "view", "VIEW", "TABLE")})
					End While
				End Using
			End Using

			If String.Equals(collectionName, "Tables", StringComparison.OrdinalIgnoreCase) Then
				dt.Columns.Add("TABLE_CATALOG", GetType(String))
				dt.Columns.Add("TABLE_SCHEMA", GetType(String))
				dt.Columns.Add("TABLE_NAME", GetType(String))
				dt.Columns.Add("TABLE_TYPE", GetType(String))
				For Each t As String() In tables
					If rMore IsNot Nothing AndAlso Not String.Equals(t(1), rMore, StringComparison.OrdinalIgnoreCase) Then Continue For
					dt.Rows.Add(DBNull.Value, DBNull.Value, t(0), t(1))
				Next
			ElseIf String.Equals(collectionName, "Columns", StringComparison.OrdinalIgnoreCase) Then
				dt.Columns.Add("TABLE_CATALOG", GetType(String))
				dt.Columns.Add("TABLE_SCHEMA", GetType(String))
				dt.Columns.Add("TABLE_NAME", GetType(String))
				dt.Columns.Add("COLUMN_NAME", GetType(String))
				dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
				dt.Columns.Add("COLUMN_HASDEFAULT", GetType(Boolean))
				dt.Columns.Add("COLUMN_DEFAULT", GetType(String))
				dt.Columns.Add("IS_NULLABLE", GetType(Boolean))
				dt.Columns.Add("DATA_TYPE", GetType(Integer))
				dt.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
				For Each t As String() In tables
					Using cmd As New SqliteCommand("PRAGMA table_info(""" & t(0).Replace("""", """""") & """)", Inner)
						Using r As SqliteDataReader = cmd.ExecuteReader()
							While r.Read()
								Dim col As String = CStr(r("name"))
								If rMore IsNot Nothing AndAlso Not String.Equals(col, rMore, StringComparison.OrdinalIgnoreCase) Then Continue While
								Dim decl As String = Convert.ToString(r("type"), Globalization.CultureInfo.InvariantCulture)
								Dim dflt As Object = r("dflt_value")
								dt.Rows.Add(DBNull.Value, DBNull.Value, t(0), col,
									Convert.ToInt64(r("cid"), Globalization.CultureInfo.InvariantCulture) + 1,
									Not (TypeOf dflt Is DBNull), dflt,
									Convert.ToInt64(r("notnull"), Globalization.CultureInfo.InvariantCulture) = 0 AndAlso Convert.ToInt64(r("pk"), Globalization.CultureInfo.InvariantCulture) = 0,
									CInt(JetTypes.OleDbTypeOf(decl)), JetTypes.MaxLengthOf(decl))
							End While
						End Using
					End Using
				Next
			Else
				Throw New ArgumentException("The requested collection (" & collectionName & ") is not defined.")
			End If
			Return dt
		End Function

		Private Shared Function Restriction(ByVal values As String(), ByVal index As Integer) As String
			If values Is Nothing OrElse values.Length <= index OrElse String.IsNullOrEmpty(values(index)) Then Return Nothing
			Return values(index)
		End Function

	End Class

	Public NotInheritable Class OleDbTransaction
		Inherits DbTransaction

		Private ReadOnly mConnection As OleDbConnection
		Private mInner As SqliteTransaction

		Friend Sub New(ByVal connection As OleDbConnection, ByVal inner As SqliteTransaction)
			mConnection = connection
			mInner = inner
		End Sub

		Friend ReadOnly Property Inner As SqliteTransaction
			Get
				Return mInner
			End Get
		End Property

		Public Shadows ReadOnly Property Connection As OleDbConnection
			Get
				Return mConnection
			End Get
		End Property

		Protected Overrides ReadOnly Property DbConnection As DbConnection
			Get
				Return mConnection
			End Get
		End Property

		Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
			Get
				Return IsolationLevel.ReadCommitted
			End Get
		End Property

		Public Overrides Sub Commit()
			mInner.Commit()
		End Sub

		Public Overrides Sub Rollback()
			mInner.Rollback()
		End Sub

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso mInner IsNot Nothing Then
				mInner.Dispose()
				mInner = Nothing
			End If
			MyBase.Dispose(disposing)
		End Sub

	End Class

End Namespace

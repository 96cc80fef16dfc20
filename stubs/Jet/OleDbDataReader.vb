' Stand-in for System.Data.OleDb.OleDbDataReader over the Jet provider: reads an SQLite result (Mono.Data.Sqlite)
' and hands its values on in the .NET types Jet gives, chosen from the column's declared type in CREATE TABLE
' (TEXT(n) → String, LONG/INTEGER → Int32, SHORT → Int16, DOUBLE → Double, CURRENCY → Decimal, DATETIME → DateTime,
' YESNO/BIT → Boolean …; see JetTypes). Columns without a declared type (expressions) take the first row's
' storage type, whole numbers as Int32.
Option Strict On

Imports System.Collections
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

	Public NotInheritable Class OleDbDataReader
		Inherits DbDataReader

		Private mReader As SqliteDataReader
		Private mCommand As SqliteCommand
		Private mCloseConnection As OleDbConnection
		Private mTypes As Type()

		Friend Sub New(ByVal reader As SqliteDataReader, ByVal command As SqliteCommand, ByVal closeConnection As OleDbConnection)
			mReader = reader
			mCommand = command
			mCloseConnection = closeConnection
			ReadTypes()
		End Sub

		Private Sub ReadTypes()
			ReDim mTypes(mReader.FieldCount - 1)
			For i As Integer = 0 To mTypes.Length - 1
				Dim t As Type = JetTypes.FromDeclared(mReader.GetDataTypeName(i))
				If t Is Nothing Then
					t = mReader.GetFieldType(i)
					If t Is GetType(Long) Then t = GetType(Integer)
				End If
				mTypes(i) = t
			Next
		End Sub

		Public Overrides ReadOnly Property Depth As Integer
			Get
				Return 0
			End Get
		End Property

		Public Overrides ReadOnly Property FieldCount As Integer
			Get
				Return mTypes.Length
			End Get
		End Property

		Public Overrides ReadOnly Property HasRows As Boolean
			Get
				Return mReader.HasRows
			End Get
		End Property

		Public Overrides ReadOnly Property IsClosed As Boolean
			Get
				Return mReader Is Nothing OrElse mReader.IsClosed
			End Get
		End Property

		Public Overrides ReadOnly Property RecordsAffected As Integer
			Get
				Return mReader.RecordsAffected
			End Get
		End Property

		Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
			Get
				Return GetValue(ordinal)
			End Get
		End Property

		Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
			Get
				Return GetValue(GetOrdinal(name))
			End Get
		End Property

		Public Overrides Sub Close()
			If mReader IsNot Nothing Then
				mReader.Close()
				mReader.Dispose()
				mCommand.Dispose()
				If mCloseConnection IsNot Nothing Then mCloseConnection.Close()
				mCloseConnection = Nothing
			End If
		End Sub

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then Close()
			MyBase.Dispose(disposing)
		End Sub

		Public Overrides Function Read() As Boolean
			Return mReader.Read()
		End Function

		Public Overrides Function NextResult() As Boolean
			Dim b As Boolean = mReader.NextResult()
			If b Then ReadTypes()
			Return b
		End Function

		Public Overrides Function GetName(ByVal ordinal As Integer) As String
			Return mReader.GetName(ordinal)
		End Function

		Public Overrides Function GetOrdinal(ByVal name As String) As Integer
			Return mReader.GetOrdinal(name)
		End Function

		Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
			Return mTypes(ordinal)
		End Function

		Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
			Return mReader.GetDataTypeName(ordinal)
		End Function

		Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
			Return mReader.IsDBNull(ordinal)
		End Function

		Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
			If mReader.IsDBNull(ordinal) Then Return DBNull.Value
			Dim v As Object
			Try
				v = mReader.GetValue(ordinal)
			Catch ex As FormatException
				' 宣言型どおりに読めない値 (例: DATETIME 列の 'yyyy/MM/dd') は文字列として読み直す
				v = mReader.GetString(ordinal)
			End Try
			Return JetTypes.Coerce(v, mTypes(ordinal))
		End Function

		Public Overrides Function GetValues(ByVal values As Object()) As Integer
			Dim n As Integer = Math.Min(values.Length, FieldCount)
			For i As Integer = 0 To n - 1
				values(i) = GetValue(i)
			Next
			Return n
		End Function

		Public Overrides Function GetSchemaTable() As DataTable
			Dim st As DataTable = mReader.GetSchemaTable()
			st.Columns("DataType").ReadOnly = False
			For Each row As DataRow In st.Rows
				row("DataType") = mTypes(CInt(row("ColumnOrdinal")))
			Next
			Return st
		End Function

		Public Overrides Function GetEnumerator() As IEnumerator
			Return New DbEnumerator(Me)
		End Function

		Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
			' The typed getters convert whatever value the column holds, so GetInt32 on a Double
			' column or GetString on a number succeeds here. The real reader throws
			' InvalidCastException when the column's type differs from the one asked for.
			Return CBool(GetValue(ordinal))
		End Function

		Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
			Return Convert.ToByte(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

		Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Byte(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
			Return mReader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
		End Function

		Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
			Return GetString(ordinal)(0)
		End Function

		Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Char(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
			Dim s As String = GetString(ordinal)
			If buffer Is Nothing Then Return s.Length
			Dim n As Integer = CInt(Math.Max(0, Math.Min(length, s.Length - dataOffset)))
			s.CopyTo(CInt(dataOffset), buffer, bufferOffset, n)
			Return n
		End Function

		Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
			Return CDate(GetValue(ordinal))
		End Function

		Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
			Return Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

		Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
			Return Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

		Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
			Return Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

		Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
			Return mReader.GetGuid(ordinal)
		End Function

		Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
			Return Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

		Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
			Return Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

		Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
			Return Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

		Public Overrides Function GetString(ByVal ordinal As Integer) As String
			Return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture)
		End Function

	End Class

	''' <summary>Jet column types from SQLite declared type names, and the values turned into them.</summary>
	Friend NotInheritable Class JetTypes

		Private Shared Function BaseName(ByVal declared As String) As String
			If declared Is Nothing Then Return ""
			Dim s As String = declared.Trim().ToUpperInvariant()
			Dim p As Integer = s.IndexOfAny(New Char() {"("c, " "c})
			If p >= 0 Then s = s.Substring(0, p)
			Return s
		End Function

		''' <summary>The .NET type of a declared column type; Nothing when the name is empty or unknown.</summary>
		Public Shared Function FromDeclared(ByVal declared As String) As Type
			Select Case BaseName(declared)
				Case "TEXT", "VARCHAR", "CHAR", "CHARACTER", "NVARCHAR", "NCHAR", "MEMO", "LONGTEXT", "LONGCHAR", "NOTE", "STRING"
					Return GetType(String)
				Case "LONG", "INTEGER", "INT", "COUNTER", "AUTOINCREMENT"
					Return GetType(Integer)
				Case "SHORT", "SMALLINT"
					Return GetType(Short)
				Case "BYTE", "TINYINT"
					Return GetType(Byte)
				Case "SINGLE"
					Return GetType(Single)
				Case "DOUBLE", "FLOAT", "REAL", "NUMBER"
					Return GetType(Double)
				Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC"
					Return GetType(Decimal)
				Case "DATETIME", "DATE", "TIME", "TIMESTAMP"
					Return GetType(Date)
				Case "YESNO", "BIT", "BOOLEAN", "LOGICAL"
					Return GetType(Boolean)
				Case "BINARY", "VARBINARY", "LONGBINARY", "OLEOBJECT", "BLOB", "IMAGE"
					Return GetType(Byte())
			End Select
			Return Nothing
		End Function

		''' <summary>The OleDbType code that Jet reports in GetSchema("Columns") for a declared type.</summary>
		Public Shared Function OleDbTypeOf(ByVal declared As String) As OleDbType
			Dim t As Type = FromDeclared(declared)
			If t Is GetType(Integer) Then Return OleDbType.Integer
			If t Is GetType(Short) Then Return OleDbType.SmallInt
			If t Is GetType(Byte) Then Return OleDbType.UnsignedTinyInt
			If t Is GetType(Single) Then Return OleDbType.Single
			If t Is GetType(Double) Then Return OleDbType.Double
			If t Is GetType(Decimal) Then Return If(BaseName(declared) = "CURRENCY" OrElse BaseName(declared) = "MONEY", OleDbType.Currency, OleDbType.Numeric)
			If t Is GetType(Date) Then Return OleDbType.Date
			If t Is GetType(Boolean) Then Return OleDbType.Boolean
			If t Is GetType(Byte()) Then Return OleDbType.Binary
			Return OleDbType.WChar
		End Function

		''' <summary>Jet's maximum length of a text column: n of TEXT(n), 255 for TEXT, 0 for a memo; Nothing for others.</summary>
		Public Shared Function MaxLengthOf(ByVal declared As String) As Object
			If FromDeclared(declared) IsNot GetType(String) Then Return DBNull.Value
			Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(declared, "\(\s*(\d+)")
			If m.Success Then Return Long.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)
			Select Case BaseName(declared)
				Case "MEMO", "LONGTEXT", "LONGCHAR", "NOTE"
					Return 0L
			End Select
			Return 255L
		End Function

		''' <summary>A value read from SQLite as the column's Jet type; a value that does not convert is handed on as it is.</summary>
		Public Shared Function Coerce(ByVal v As Object, ByVal t As Type) As Object
			' A value that does not convert is handed on in its SQLite type, so GetFieldType and
			' the type of GetValue can disagree here, which the real reader does not allow.
			If v Is Nothing OrElse TypeOf v Is DBNull OrElse t Is Nothing OrElse v.GetType() Is t OrElse t Is GetType(Object) Then Return v
			Try
				If t Is GetType(String) Then
					If TypeOf v Is Double Then Return DirectCast(v, Double).ToString("R", CultureInfo.InvariantCulture)
					Return Convert.ToString(v, CultureInfo.InvariantCulture)
				End If
				If t Is GetType(Boolean) Then
					If TypeOf v Is String Then
						Dim s As String = DirectCast(v, String).Trim()
						Dim b As Boolean
						If Boolean.TryParse(s, b) Then Return b
						Return Double.Parse(s, CultureInfo.InvariantCulture) <> 0
					End If
					Return Convert.ToDouble(v, CultureInfo.InvariantCulture) <> 0
				End If
				If t Is GetType(Date) Then
					If TypeOf v Is String Then Return Date.Parse(DirectCast(v, String), CultureInfo.InvariantCulture)
					Return Date.FromOADate(Convert.ToDouble(v, CultureInfo.InvariantCulture))
				End If
				If t Is GetType(Byte()) Then Return v
				If TypeOf v Is Boolean Then v = If(DirectCast(v, Boolean), 1, 0)
				Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
			Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
				Return v
			End Try
		End Function

		''' <summary>A parameter value as SQLite stores it: Yes/No as 1/0, dates as ISO text, Currency as Double.</summary>
		Public Shared Function ToSqlite(ByVal v As Object) As Object
			If v Is Nothing Then Return DBNull.Value
			If TypeOf v Is Boolean Then Return If(DirectCast(v, Boolean), 1L, 0L)
			If TypeOf v Is Date Then Return DirectCast(v, Date).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
			' Decimal and Currency values are stored as Double, so they can come back with binary
			' rounding, while Jet keeps Currency as an exact integer scaled by 10000.
			If TypeOf v Is Decimal Then Return Decimal.ToDouble(DirectCast(v, Decimal))
			If TypeOf v Is [Enum] Then Return Convert.ToInt64(v, CultureInfo.InvariantCulture)
			Return v
		End Function

	End Class

End Namespace

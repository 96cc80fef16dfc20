' Stand-in for System.Data.OleDb.OleDbDataAdapter and OleDbCommandBuilder with the Jet provider. Fill (and
' MissingSchemaAction.AddWithKey / FillSchema) is ADO.NET's own over OleDbDataReader. Update writes the added,
' changed and deleted rows with the INSERT / UPDATE / DELETE that the command builder makes from the SELECT's
' single base table, names quoted with QuotePrefix / QuoteSuffix; UPDATE and DELETE find the row by its key.
Option Strict On

Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Text

Namespace Global.System.Data.OleDb

	Public NotInheritable Class OleDbDataAdapter
		Inherits DbDataAdapter

		Friend CommandBuilder As OleDbCommandBuilder

		Public Sub New()
		End Sub

		Public Shadows Property SelectCommand As OleDbCommand
			Get
				Return DirectCast(MyBase.SelectCommand, OleDbCommand)
			End Get
			Set(ByVal value As OleDbCommand)
				MyBase.SelectCommand = value
			End Set
		End Property

		Public Shadows Function Update(ByVal dataTable As DataTable) As Integer
			Dim rows As New List(Of DataRow)
			For Each row As DataRow In dataTable.Rows
				rows.Add(row)
			Next
			Return Update(rows.ToArray())
		End Function

		Public Shadows Function Update(ByVal dataRows As DataRow()) As Integer
			Dim changed As New List(Of DataRow)
			For Each row As DataRow In dataRows
				If row.RowState = DataRowState.Added OrElse row.RowState = DataRowState.Modified OrElse row.RowState = DataRowState.Deleted Then changed.Add(row)
			Next
			If changed.Count = 0 Then Return 0
			' Only the command builder writes rows. InsertCommand, UpdateCommand and DeleteCommand
			' set on the adapter are never read, and no RowUpdating or RowUpdated events are
			' raised, unlike the real adapter.
			If CommandBuilder Is Nothing Then Throw New InvalidOperationException("Update requires a valid " & changed(0).RowState.ToString().Replace("Added", "Insert").Replace("Modified", "Update").Replace("Deleted", "Delete") & "Command when passed DataRow collection with " & changed(0).RowState.ToString().ToLowerInvariant() & " rows.")
			Dim con As OleDbConnection = SelectCommand.Connection
			Dim bOpened As Boolean = False
			If con.State <> ConnectionState.Open Then
				con.Open()
				bOpened = True
			End If
			Try
				Dim n As Integer = 0
				For Each row As DataRow In changed
					CommandBuilder.Write(row)
					If AcceptChangesDuringUpdate Then row.AcceptChanges()
					n += 1
				Next
				Return n
			Finally
				If bOpened Then con.Close()
			End Try
		End Function

	End Class

	Public NotInheritable Class OleDbCommandBuilder
		Implements IDisposable

		Private mAdapter As OleDbDataAdapter
		Private msTable As String
		' DataTable の列名 → 元の列名、キー列、自動番号列
		Private mColumns As List(Of String())
		Private mKeys As List(Of String())

		Public Property QuotePrefix As String = ""
		Public Property QuoteSuffix As String = ""

		Public Sub New(ByVal adapter As OleDbDataAdapter)
			mAdapter = adapter
			adapter.CommandBuilder = Me
		End Sub

		Private Function Quote(ByVal name As String) As String
			If QuotePrefix.Length = 0 AndAlso QuoteSuffix.Length = 0 Then Return "[" & name & "]"
			Return QuotePrefix & name & QuoteSuffix
		End Function

		' SELECT の結果の列から、ただ一つの元テーブルとその列を読む
		Private Sub ReadSchema()
			If mColumns IsNot Nothing Then Return
			Dim columns As New List(Of String())
			Dim keys As New List(Of String())
			Dim tables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
			Using r As OleDbDataReader = mAdapter.SelectCommand.ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
				For Each row As DataRow In r.GetSchemaTable().Rows
					Dim baseTable As String = Convert.ToString(row("BaseTableName"), Globalization.CultureInfo.InvariantCulture)
					Dim baseColumn As String = Convert.ToString(row("BaseColumnName"), Globalization.CultureInfo.InvariantCulture)
					If baseTable.Length = 0 OrElse baseColumn.Length = 0 Then Continue For
					tables.Add(baseTable)
					msTable = baseTable
					Dim pair As String() = {CStr(row("ColumnName")), baseColumn}
					If Not True.Equals(row("IsAutoIncrement")) Then columns.Add(pair)
					If True.Equals(row("IsKey")) Then keys.Add(pair)
				Next
			End Using
			If tables.Count <> 1 Then Throw New InvalidOperationException("Dynamic SQL generation is not supported against multiple base tables.")
			mColumns = columns
			mKeys = keys
		End Sub

		Friend Sub Write(ByVal row As DataRow)
			ReadSchema()
			Dim sql As New StringBuilder()
			Dim values As New List(Of Object)
			Dim state As DataRowState = row.RowState
			If state <> DataRowState.Added AndAlso mKeys.Count = 0 Then
				Throw New InvalidOperationException("Dynamic SQL generation for the " & If(state = DataRowState.Deleted, "DeleteCommand", "UpdateCommand") & " is not supported against a SelectCommand that does not return any key column information.")
			End If
			Select Case state
				Case DataRowState.Added
					Dim names As New List(Of String)
					For Each c As String() In mColumns
						If Not row.Table.Columns.Contains(c(0)) Then Continue For
						names.Add(Quote(c(1)))
						values.Add(row(c(0)))
					Next
					sql.Append("INSERT INTO ").Append(Quote(msTable)).Append(" (").Append(String.Join(", ", names)).Append(") VALUES (")
					For i As Integer = 0 To names.Count - 1
						sql.Append(If(i = 0, "?", ", ?"))
					Next
					sql.Append(")")
				Case DataRowState.Modified
					sql.Append("UPDATE ").Append(Quote(msTable)).Append(" SET ")
					Dim first As Boolean = True
					For Each c As String() In mColumns
						If Not row.Table.Columns.Contains(c(0)) Then Continue For
						sql.Append(If(first, "", ", ")).Append(Quote(c(1))).Append(" = ?")
						values.Add(row(c(0)))
						first = False
					Next
					AppendKeyWhere(sql, values, row)
				Case DataRowState.Deleted
					sql.Append("DELETE FROM ").Append(Quote(msTable))
					AppendKeyWhere(sql, values, row)
			End Select
			Using cmd As New OleDbCommand(sql.ToString(), mAdapter.SelectCommand.Connection)
				cmd.Transaction = mAdapter.SelectCommand.Transaction
				For Each v As Object In values
					Dim p As New OleDbParameter()
					p.Value = v
					cmd.Parameters.Add(p)
				Next
				If cmd.ExecuteNonQuery() = 0 AndAlso state <> DataRowState.Added Then
					Throw New DBConcurrencyException("Concurrency violation: the " & If(state = DataRowState.Deleted, "DeleteCommand", "UpdateCommand") & " affected 0 of the expected 1 records.")
				End If
			End Using
		End Sub

		Private Sub AppendKeyWhere(ByVal sql As StringBuilder, ByVal values As List(Of Object), ByVal row As DataRow)
			' Only the key columns are compared, as with ConflictOption.OverwriteChanges, while
			' the real builder by default also compares every other original value
			' (CompareAllSearchableValues). A row changed by someone else therefore does not raise
			' DBConcurrencyException here.
			sql.Append(" WHERE ")
			For i As Integer = 0 To mKeys.Count - 1
				sql.Append(If(i = 0, "", " AND ")).Append(Quote(mKeys(i)(1))).Append(" = ?")
				values.Add(row(mKeys(i)(0), DataRowVersion.Original))
			Next
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			If mAdapter IsNot Nothing AndAlso mAdapter.CommandBuilder Is Me Then mAdapter.CommandBuilder = Nothing
			mAdapter = Nothing
		End Sub

	End Class

End Namespace

' Stand-in for Microsoft Excel's Excel.Application as 002 (LpXlsImport) drives it, late-bound, after
' CreateObject("Excel.Application"): Workbooks.Open, Workbook.Worksheets / Saved / Close,
' Worksheet.Name / UsedRange.Rows.Count / Cells(r, c).Text / Cells.Replace / Range("A1").MergeCells,
' Application.Quit. A workbook (.xls or .xlsx) is read whole through ExcelDataReader; a cell's Text is
' its value formatted with the cell's number format (ExcelNumberFormat), the text Excel would show.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader

Namespace Excel

	<ProgId("Excel.Application")>
	Public Class Application

		Public ReadOnly Property Workbooks As New Workbooks

		Public ReadOnly Property Application As Application
			Get
				Return Me
			End Get
		End Property

		Public Sub Quit()
			Workbooks.CloseAll()
		End Sub

	End Class

	Public Class Workbooks

		Private ReadOnly mBooks As New List(Of Workbook)

		Public Function Open(Filename As String) As Workbook
			Dim book As New Workbook(Filename)
			mBooks.Add(book)
			Return book
		End Function

		Friend Sub CloseAll()
			For Each book As Workbook In mBooks
				book.Close()
			Next
			mBooks.Clear()
		End Sub

	End Class

	Public Class Workbook

		Public Property Saved As Boolean = True
		Public ReadOnly Property Worksheets As Sheets

		Friend Sub New(path As String)
			Dim list As New List(Of Worksheet)
			Using stream As FileStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
				Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
					Do
						list.Add(New Worksheet(reader))
					Loop While reader.NextResult()
				End Using
			End Using
			Worksheets = New Sheets(list)
		End Sub

		Public Sub Close()
			Worksheets.Clear()
		End Sub

	End Class

	Public Class Sheets

		Private ReadOnly mSheets As List(Of Worksheet)

		Friend Sub New(list As List(Of Worksheet))
			mSheets = list
		End Sub

		Public ReadOnly Property Count As Integer
			Get
				Return mSheets.Count
			End Get
		End Property

		' A sheet by its 1-based position or by its name (case-insensitive, as Excel).
		Default Public ReadOnly Property Item(Index As Object) As Worksheet
			Get
				If TypeOf Index Is String Then
					Dim found As Worksheet = mSheets.Find(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
					If found Is Nothing Then Throw New ArgumentException("No sheet named " & CStr(Index))
					Return found
				End If
				Return mSheets(CInt(Index) - 1)
			End Get
		End Property

		Friend Sub Clear()
			mSheets.Clear()
		End Sub

	End Class

	Public Class Worksheet

		Private ReadOnly mText As New List(Of String())
		Private ReadOnly mMerged As New List(Of ExcelDataReader.CellRange)

		Public ReadOnly Property Name As String

		Friend Sub New(reader As IExcelDataReader)
			Name = reader.Name
			Do While reader.Read()
				Dim row(reader.FieldCount - 1) As String
				For c As Integer = 0 To reader.FieldCount - 1
					row(c) = ShownText(reader.GetValue(c), reader.GetNumberFormatString(c))
				Next
				mText.Add(row)
			Loop
			If reader.MergeCells IsNot Nothing Then mMerged.AddRange(reader.MergeCells)
		End Sub

		' Rows 1 to the last row read, columns 1 to the widest row.
		Public ReadOnly Property UsedRange As Range
			Get
				Dim cols As Integer = If(mText.Count = 0, 1, Math.Max(1, mText.Max(Function(r) r.Length)))
				Return New Range(Me, 1, 1, Math.Max(1, mText.Count), cols)
			End Get
		End Property

		Public Function Cells() As Range
			Return UsedRange
		End Function

		Public Function Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
			Return New Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
		End Function

		' An A1-style address of one cell, e.g. "A12".
		Public Function Range(Cell1 As String) As Range
			Dim col As Integer = 0
			Dim i As Integer = 0
			Do While i < Cell1.Length AndAlso Char.IsLetter(Cell1(i))
				col = col * 26 + (Asc(Char.ToUpperInvariant(Cell1(i))) - Asc("A"c) + 1)
				i += 1
			Loop
			Dim row As Integer = Integer.Parse(Cell1.Substring(i).Replace("$", ""), CultureInfo.InvariantCulture)
			Return New Range(Me, row, col, row, col)
		End Function

		Friend Property CellText(row As Integer, col As Integer) As String
			Get
				If row < 1 OrElse row > mText.Count Then Return ""
				Dim cells() As String = mText(row - 1)
				If col < 1 OrElse col > cells.Length Then Return ""
				Return If(cells(col - 1), "")
			End Get
			Set(value As String)
				Dim cells() As String = mText(row - 1)
				cells(col - 1) = value
			End Set
		End Property

		Friend Function IsMerged(row As Integer, col As Integer) As Boolean
			Return mMerged.Any(Function(m) row - 1 >= m.FromRow AndAlso row - 1 <= m.ToRow AndAlso col - 1 >= m.FromColumn AndAlso col - 1 <= m.ToColumn)
		End Function

		Friend ReadOnly Property RowCount As Integer
			Get
				Return mText.Count
			End Get
		End Property

		Friend Function ColumnCount(row As Integer) As Integer
			Return If(row < 1 OrElse row > mText.Count, 0, mText(row - 1).Length)
		End Function

		' The text Excel shows for a value: strings as they are, TRUE/FALSE, numbers and dates through
		' the cell's number format.
		Private Shared Function ShownText(value As Object, format As String) As String
			If value Is Nothing Then Return ""
			If TypeOf value Is String Then Return CStr(value)
			If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
			Dim nf As New ExcelNumberFormat.NumberFormat(If(String.IsNullOrEmpty(format), "General", format))
			If nf.IsValid Then Return nf.Format(value, CultureInfo.CurrentCulture)
			Return Convert.ToString(value, CultureInfo.CurrentCulture)
		End Function

	End Class

	Public Class Range

		Private ReadOnly mSheet As Worksheet
		Private ReadOnly mRow1 As Integer, mCol1 As Integer, mRow2 As Integer, mCol2 As Integer

		Friend Sub New(sheet As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
			mSheet = sheet
			mRow1 = row1 : mCol1 = col1 : mRow2 = row2 : mCol2 = col2
		End Sub

		' The text of the range's first cell.
		Public ReadOnly Property Text As String
			Get
				Return mSheet.CellText(mRow1, mCol1)
			End Get
		End Property

		' True when the first cell lies in a merged area.
		Public ReadOnly Property MergeCells As Boolean
			Get
				Return mSheet.IsMerged(mRow1, mCol1)
			End Get
		End Property

		Public ReadOnly Property Rows As Rows
			Get
				Return New Rows(mRow2 - mRow1 + 1)
			End Get
		End Property

		' Replaces What by Replacement inside every cell of the range, as Excel's Replace with part
		' matching does.
		Public Function Replace(What As String, Replacement As String) As Boolean
			For r As Integer = mRow1 To Math.Min(mRow2, mSheet.RowCount)
				For c As Integer = mCol1 To Math.Min(mCol2, mSheet.ColumnCount(r))
					Dim s As String = mSheet.CellText(r, c)
					If s.Contains(What) Then mSheet.CellText(r, c) = s.Replace(What, Replacement)
				Next
			Next
			Return True
		End Function

	End Class

	Public Class Rows

		Public ReadOnly Property Count As Integer

		Friend Sub New(n As Integer)
			Count = n
		End Sub

	End Class

End Namespace

' Stand-in for ComponentOne's print document (C1.C1Preview: C1PrintDocument, RenderTable, Style, C1PageSettings, Unit).
' Only the members 001's formPrint calls. The document keeps what the code renders (inline texts and tables with their
' cells, styles, column widths and row heights) and the page settings; EndDoc lays it out into pages (Pages.vb), which the
' preview control (C1PrintPreviewControl.vb) shows and prints. A renderer is not rebuilt: see Pages.vb for the layout rules.
Imports System.Drawing
Imports System.Drawing.Printing

Namespace C1.C1Preview

	Public Enum AlignHorzEnum
		Left = 0
		Center = 1
		Right = 2
	End Enum

	Public Enum AlignVertEnum
		Top = 0
		Center = 1
		Bottom = 2
	End Enum

	' Numbered after System.Drawing.GraphicsUnit; the code passes 3 (point) and 7 (twip) by number.
	Public Enum UnitTypeEnum
		[Default] = 0
		Point = 3
		Inch = 4
		Mm = 6
		Twip = 7
	End Enum

	' The code sets these by number only; the stand-in keeps the values (tables always break between rows).
	Public Enum SplitBehaviorEnum
		Never = 0
	End Enum

	Public Enum TableSizingModeEnum
		[Default] = 0
	End Enum

	Public Enum PageLayoutKindEnum
		[Default] = 0
	End Enum

	''' <summary>A length with its unit. Numbers without a unit are in the document's default unit, the inch.</summary>
	Public Structure Unit
		Private ReadOnly mValue As Double
		Private ReadOnly mUnits As UnitTypeEnum

		Friend Sub New(ByVal value As Double, ByVal units As UnitTypeEnum)
			mValue = value
			mUnits = units
		End Sub

		Public ReadOnly Property Value() As Double
			Get
				Return mValue
			End Get
		End Property

		Public Function ConvertUnit(ByVal toUnit As UnitTypeEnum) As Double
			Return Inches / InchesPer(toUnit)
		End Function

		Friend ReadOnly Property Inches() As Double
			Get
				Return mValue * InchesPer(mUnits)
			End Get
		End Property

		Friend Shared Function InchesPer(ByVal units As UnitTypeEnum) As Double
			Select Case units
				Case UnitTypeEnum.Mm
					Return 1 / 25.4
				Case UnitTypeEnum.Point
					Return 1 / 72
				Case UnitTypeEnum.Twip
					Return 1 / 1440
				Case Else
					Return 1
			End Select
		End Function

		Public Shared Widening Operator CType(ByVal value As Double) As Unit
			Return New Unit(value, UnitTypeEnum.Default)
		End Operator

		' "25.4mm", "1mm", "10pt", "1in", or a plain number.
		Public Shared Widening Operator CType(ByVal value As String) As Unit
			Dim s As String = value.Trim().ToLowerInvariant()
			Dim units As UnitTypeEnum = UnitTypeEnum.Default
			For Each suffix As KeyValuePair(Of String, UnitTypeEnum) In {New KeyValuePair(Of String, UnitTypeEnum)("mm", UnitTypeEnum.Mm), New KeyValuePair(Of String, UnitTypeEnum)("pt", UnitTypeEnum.Point), New KeyValuePair(Of String, UnitTypeEnum)("in", UnitTypeEnum.Inch)}
				If s.EndsWith(suffix.Key) Then
					units = suffix.Value
					s = s.Substring(0, s.Length - suffix.Key.Length)
					Exit For
				End If
			Next
			Return New Unit(Double.Parse(s, Globalization.CultureInfo.InvariantCulture), units)
		End Operator
	End Structure

	Public Class LineDef
		Friend ReadOnly Width As Unit
		Friend ReadOnly Color As Color
		Friend ReadOnly DashStyle As Drawing2D.DashStyle

		Public Sub New(ByVal width As Unit, ByVal color As Color, ByVal dashStyle As Drawing2D.DashStyle)
			Me.Width = width
			Me.Color = color
			Me.DashStyle = dashStyle
		End Sub

		' A thin solid black line.
		Public Shared ReadOnly Property [Default]() As LineDef
			Get
				Return New LineDef(New Unit(0.5, UnitTypeEnum.Point), Color.Black, Drawing2D.DashStyle.Solid)
			End Get
		End Property
	End Class

	Public Class GridLines
		Public Property All As LineDef
	End Class

	Public Class Padding
		Friend AllSet As Unit?

		Public Property All() As Unit
			Get
				Return AllSet.GetValueOrDefault()
			End Get
			Set(ByVal value As Unit)
				AllSet = value
			End Set
		End Property
	End Class

	''' <summary>
	''' A style keeps only what was set on it. What an object is drawn with is the first value set along its chain
	''' (cell, row, column, table's cell style, table, document).
	''' </summary>
	Public Class Style
		Friend Shared ReadOnly DefaultFont As New Font("Arial", 10)

		Private mFont As Font
		Friend BackColorSet As Color?
		Friend TextColorSet As Color?
		Friend AlignHorzSet As AlignHorzEnum?
		Friend AlignVertSet As AlignVertEnum?

		Public Property ShapeLine As LineDef
		Public ReadOnly Property GridLines As New GridLines()
		Public ReadOnly Property Padding As New Padding()

		Public Property Font() As Font
			Get
				Return mFont
			End Get
			Set(ByVal value As Font)
				mFont = value
			End Set
		End Property

		Private ReadOnly Property BaseFont() As Font
			Get
				Return If(mFont, DefaultFont)
			End Get
		End Property

		Public Property FontName() As String
			Get
				Return BaseFont.Name
			End Get
			Set(ByVal value As String)
				mFont = New Font(value, BaseFont.SizeInPoints, BaseFont.Style)
			End Set
		End Property

		Public Property FontSize() As Single
			Get
				Return BaseFont.SizeInPoints
			End Get
			Set(ByVal value As Single)
				mFont = New Font(BaseFont.FontFamily, value, BaseFont.Style)
			End Set
		End Property

		Public Property FontBold() As Boolean
			Get
				Return BaseFont.Bold
			End Get
			Set(ByVal value As Boolean)
				SetFontStyle(FontStyle.Bold, value)
			End Set
		End Property

		Public Property FontItalic() As Boolean
			Get
				Return BaseFont.Italic
			End Get
			Set(ByVal value As Boolean)
				SetFontStyle(FontStyle.Italic, value)
			End Set
		End Property

		Private Sub SetFontStyle(ByVal flag As FontStyle, ByVal value As Boolean)
			mFont = New Font(BaseFont, If(value, BaseFont.Style Or flag, BaseFont.Style And Not flag))
		End Sub

		Public Property BackColor() As Color
			Get
				Return BackColorSet.GetValueOrDefault(Color.Transparent)
			End Get
			Set(ByVal value As Color)
				BackColorSet = value
			End Set
		End Property

		Public Property TextColor() As Color
			Get
				Return TextColorSet.GetValueOrDefault(Color.Black)
			End Get
			Set(ByVal value As Color)
				TextColorSet = value
			End Set
		End Property

		Public Property TextAlignHorz() As AlignHorzEnum
			Get
				Return AlignHorzSet.GetValueOrDefault(AlignHorzEnum.Left)
			End Get
			Set(ByVal value As AlignHorzEnum)
				AlignHorzSet = value
			End Set
		End Property

		Public Property TextAlignVert() As AlignVertEnum
			Get
				Return AlignVertSet.GetValueOrDefault(AlignVertEnum.Top)
			End Get
			Set(ByVal value As AlignVertEnum)
				AlignVertSet = value
			End Set
		End Property

		' The first value set along the chain (Nothing entries are skipped), else the default.
		Friend Shared Function First(Of T As Structure)(ByVal chain As Style(), ByVal pick As Func(Of Style, T?), ByVal dflt As T) As T
			For Each s As Style In chain
				If s IsNot Nothing AndAlso pick(s).HasValue Then Return pick(s).Value
			Next
			Return dflt
		End Function

		Friend Shared Function FirstFont(ByVal chain As Style()) As Font
			For Each s As Style In chain
				If s IsNot Nothing AndAlso s.mFont IsNot Nothing Then Return s.mFont
			Next
			Return DefaultFont
		End Function

		Friend Shared Function FirstGridLine(ByVal chain As Style()) As LineDef
			For Each s As Style In chain
				If s IsNot Nothing AndAlso s.GridLines.All IsNot Nothing Then Return s.GridLines.All
			Next
			Return Nothing
		End Function

		Friend Shared Function FirstPadding(ByVal chain As Style()) As Double
			For Each s As Style In chain
				If s IsNot Nothing AndAlso s.Padding.AllSet.HasValue Then Return s.Padding.All.Inches
			Next
			Return 0
		End Function
	End Class

	Public Class C1PageSettings
		Private mPaperKind As PaperKind

		Friend Sub New()
			Me.New(False, PaperKind.A4, False, "25.4mm", "25.4mm", "25.4mm", "25.4mm", PaperSourceKind.AutomaticFeed, 7, Nothing, PrinterResolutionKind.Custom, 300, 300)
		End Sub

		' The paper source and printer resolution are not kept: the stand-in prints through the standard dialog.
		Public Sub New(ByVal color As Boolean, ByVal paperKind As PaperKind, ByVal landscape As Boolean, ByVal leftMargin As String, ByVal topMargin As String, ByVal rightMargin As String, ByVal bottomMargin As String, ByVal paperSourceKind As PaperSourceKind, ByVal paperSourceRawKind As Integer, ByVal printerName As String, ByVal printerResolutionKind As PrinterResolutionKind, ByVal printerResolutionX As Integer, ByVal printerResolutionY As Integer)
			Me.Color = color
			mPaperKind = paperKind
			Me.Landscape = landscape
			Me.LeftMargin = leftMargin
			Me.TopMargin = topMargin
			Me.RightMargin = rightMargin
			Me.BottomMargin = bottomMargin
		End Sub

		Public Property Color As Boolean
		Public Property Landscape As Boolean
		Public Property LeftMargin As Unit
		Public Property TopMargin As Unit
		Public Property RightMargin As Unit
		Public Property BottomMargin As Unit

		Public Property PaperKind() As PaperKind
			Get
				Return mPaperKind
			End Get
			Set(ByVal value As PaperKind)
				mPaperKind = value
			End Set
		End Property

		' Paper size in millimetres, portrait; a kind not listed is taken as A4.
		Private ReadOnly Property PaperMm() As SizeF
			Get
				Select Case mPaperKind
					Case PaperKind.A3 : Return New SizeF(297, 420)
					Case PaperKind.A5 : Return New SizeF(148, 210)
					Case PaperKind.B4 : Return New SizeF(257, 364)
					Case PaperKind.B5 : Return New SizeF(182, 257)
					Case PaperKind.Letter : Return New SizeF(215.9F, 279.4F)
					Case Else : Return New SizeF(210, 297)
				End Select
			End Get
		End Property

		Public ReadOnly Property Width() As Unit
			Get
				Return New Unit(If(Landscape, PaperMm.Height, PaperMm.Width), UnitTypeEnum.Mm)
			End Get
		End Property

		Friend ReadOnly Property Height() As Unit
			Get
				Return New Unit(If(Landscape, PaperMm.Width, PaperMm.Height), UnitTypeEnum.Mm)
			End Get
		End Property
	End Class

	Public Class PageLayout
		Public Property PageSettings As New C1PageSettings()

		Public ReadOnly Property Kind() As PageLayoutKindEnum
			Get
				Return PageLayoutKindEnum.Default
			End Get
		End Property
	End Class

	Public Class PageLayouts
		Public ReadOnly Property [Default] As New PageLayout()
	End Class

	Public Class DocumentInfo
		Public Property Creator As String
	End Class

	Public MustInherit Class RenderObject
		Public ReadOnly Property Style As New Style()
	End Class

	' What RenderInlineText adds: the text with the document's font at that moment.
	Friend Class RenderText
		Inherits RenderObject
		Friend Text As String
	End Class

	Public Class TableCell
		Public ReadOnly Property Style As New Style()
		Public Property Text As String = ""
	End Class

	Public Class TableRow
		Public ReadOnly Property Style As New Style()
		Friend HeightSet As Unit?
		Friend ReadOnly Cells As New Dictionary(Of Integer, TableCell)

		' Not set: the row is as high as its tallest cell.
		Public Property Height() As Unit
			Get
				Return HeightSet.GetValueOrDefault()
			End Get
			Set(ByVal value As Unit)
				HeightSet = value
			End Set
		End Property
	End Class

	Public Class TableCol
		Public ReadOnly Property Style As New Style()
		Friend WidthSet As Unit?

		' Not set: the column shares what the set columns leave of the width.
		Public Property Width() As Unit
			Get
				Return WidthSet.GetValueOrDefault()
			End Get
			Set(ByVal value As Unit)
				WidthSet = value
			End Set
		End Property
	End Class

	Public Class TableRowCollection
		Friend ReadOnly List As New List(Of TableRow)

		Public Property Count() As Integer
			Get
				Return List.Count
			End Get
			Set(ByVal value As Integer)
				While List.Count < value
					List.Add(New TableRow())
				End While
				If List.Count > value Then List.RemoveRange(value, List.Count - value)
			End Set
		End Property

		' A row past the end makes the table that long.
		Default Public ReadOnly Property Item(ByVal index As Integer) As TableRow
			Get
				If index >= Count Then Count = index + 1
				Return List(index)
			End Get
		End Property

		Public Sub Insert(ByVal index As Integer)
			List.Insert(index, New TableRow())
		End Sub
	End Class

	Public Class TableColCollection
		Friend ReadOnly List As New List(Of TableCol)

		Public Property Count() As Integer
			Get
				Return List.Count
			End Get
			Set(ByVal value As Integer)
				While List.Count < value
					List.Add(New TableCol())
				End While
				If List.Count > value Then List.RemoveRange(value, List.Count - value)
				' Cells of removed columns go with them.
				For Each r As TableRow In mRows.List
					For Each c As Integer In r.Cells.Keys.Where(Function(k) k >= value).ToList()
						r.Cells.Remove(c)
					Next
				Next
			End Set
		End Property

		Private ReadOnly mRows As TableRowCollection

		Friend Sub New(ByVal rows As TableRowCollection)
			mRows = rows
		End Sub

		Default Public ReadOnly Property Item(ByVal index As Integer) As TableCol
			Get
				If index >= Count Then Count = index + 1
				Return List(index)
			End Get
		End Property
	End Class

	Public Class TableCellCollection
		Private ReadOnly mTable As RenderTable

		Friend Sub New(ByVal table As RenderTable)
			mTable = table
		End Sub

		' A cell past the last row or column makes the table that big.
		Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As TableCell
			Get
				Dim r As TableRow = mTable.Rows(row)
				If col >= mTable.Cols.Count Then mTable.Cols.Count = col + 1
				Dim cell As TableCell = Nothing
				If Not r.Cells.TryGetValue(col, cell) Then
					cell = New TableCell()
					r.Cells(col) = cell
				End If
				Return cell
			End Get
		End Property
	End Class

	Public Class RenderTable
		Inherits RenderObject

		Public ReadOnly Property Rows As New TableRowCollection()
		Public ReadOnly Property Cols As TableColCollection
		Public ReadOnly Property Cells As TableCellCollection
		' Applies to every cell; the table's own Style gives the font and grid lines.
		Public ReadOnly Property CellStyle As New Style()

		Public Sub New()
			Cols = New TableColCollection(Rows)
			Cells = New TableCellCollection(Me)
		End Sub

		' Kept only: each page's part of the table is drawn with its own closing grid lines anyway.
		Public Property RepeatGridLinesHorz As Boolean
		Public Property RowSizingMode As TableSizingModeEnum
		Public Property RowsSplitBehavior As SplitBehaviorEnum
		Public Property SplitVertBehavior As SplitBehaviorEnum
	End Class

	Partial Public Class C1PrintDocument
		Public ReadOnly Property Style As New Style() With {.Font = New Font("Arial", 10)}
		Public ReadOnly Property PageLayouts As New PageLayouts()
		Public ReadOnly Property DocumentInfo As New DocumentInfo()
		Private mStartEnd As Boolean
		Private mDirect As Graphics
		Private mDirectImage As Bitmap
		Friend ReadOnly Body As New List(Of RenderObject)

		Public Property AllowNonReflowableDocs As Boolean
		Public Property TagsInputDialogClass As Type

		Public ReadOnly Property PageLayout() As PageLayout
			Get
				Return PageLayouts.Default
			End Get
		End Property

		' value is in the document's default unit, the inch.
		Public Function ConvertUnit(ByVal value As Double, ByVal toUnit As UnitTypeEnum) As Double
			Return value / Unit.InchesPer(toUnit)
		End Function

		Public Sub Clear()
			Body.Clear()
			Pages = Nothing
			OnChanged()
		End Sub

		Public Sub StartDoc()
			Body.Clear()
			Pages = Nothing
			mStartEnd = True
		End Sub

		Public Sub EndDoc()
			mStartEnd = False
			Generate()
			OnChanged()
		End Sub

		Public ReadOnly Property IsStartEndDocMode() As Boolean
			Get
				Return mStartEnd
			End Get
		End Property

		Public Sub RenderBlock(ByVal ro As RenderObject)
			Body.Add(ro)
		End Sub

		Public Sub RenderInlineText(ByVal text As String, ByVal fontStyle As FontStyle)
			Dim rt As New RenderText With {.Text = text}
			rt.Style.Font = New Font(If(Style.Font, Global.C1.C1Preview.Style.DefaultFont), fontStyle)
			rt.Style.TextColor = Style.TextColor
			Body.Add(rt)
		End Sub

		' A graphics to measure with, at 300 dpi. What is drawn on it is not kept in the document.
		Public Function RenderDirectGraphicsBegin(ByVal x As Unit, ByVal y As Unit) As Graphics
			RenderDirectGraphicsEnd()
			mDirectImage = New Bitmap(1, 1)
			mDirectImage.SetResolution(300, 300)
			mDirect = Graphics.FromImage(mDirectImage)
			Return mDirect
		End Function

		Public ReadOnly Property CurrentDirectGraphics() As Graphics
			Get
				Return mDirect
			End Get
		End Property

		Public Sub RenderDirectGraphicsEnd()
			If mDirect IsNot Nothing Then mDirect.Dispose()
			If mDirectImage IsNot Nothing Then mDirectImage.Dispose()
			mDirect = Nothing
			mDirectImage = Nothing
		End Sub

		' The standard print dialog, then the pages chosen go to the printer chosen.
		Public Function PrintDialog() As Boolean
			Return PrintWithDialog(New PrinterSettings())
		End Function
	End Class

End Namespace

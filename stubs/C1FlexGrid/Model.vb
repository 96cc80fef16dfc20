' Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): rows, columns and their collections,
' cell styles and the style collection, cell ranges and the merged-range list, the tree settings.
' Cells are kept on their Row, keyed by their Column, so moving a row or a column moves its cells.
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

	''' <summary>What one cell holds.</summary>
	Friend Class GridCell
		Public Data As Object
		Public Style As CellStyle
		Public UserData As Object
		Public Image As Image
		Public Check As CheckEnum
	End Class

	''' <summary>A row or a column.</summary>
	Public MustInherit Class RowCol
		Friend mGrid As C1FlexGrid
		Friend mSize As Integer = -1
		Private mVisible As Boolean = True

		Friend Sub New(ByVal grid As C1FlexGrid)
			mGrid = grid
		End Sub

		Friend MustOverride ReadOnly Property Owner As RowColCollection

		Public ReadOnly Property Index As Integer
			Get
				Return Owner.IndexOf(Me)
			End Get
		End Property

		Public Property Visible As Boolean
			Get
				Return mVisible
			End Get
			Set(ByVal value As Boolean)
				If mVisible <> value Then
					mVisible = value
					mGrid.LayoutChanged()
				End If
			End Set
		End Property

		Public Property AllowMerging As Boolean
		Public Property UserData As Object

		''' <summary>Moves this row or column to a new index.</summary>
		Public Sub Move(ByVal indexNew As Integer)
			Owner.MoveItem(Me, indexNew)
		End Sub
	End Class

	Public Class Row
		Inherits RowCol
		Friend ReadOnly Cells As New Dictionary(Of Column, GridCell)

		Friend Sub New(ByVal grid As C1FlexGrid)
			MyBase.New(grid)
		End Sub

		Friend Overrides ReadOnly Property Owner As RowColCollection
			Get
				Return mGrid.Rows
			End Get
		End Property

		''' <summary>Height in pixels, -1 for the default height.</summary>
		Public Property Height As Integer
			Get
				Return mSize
			End Get
			Set(ByVal value As Integer)
				mSize = value
				mGrid.LayoutChanged()
			End Set
		End Property

		''' <summary>Height actually used.</summary>
		Public ReadOnly Property HeightDisplay As Integer
			Get
				Return If(mSize < 0, mGrid.Rows.DefaultSize, mSize)
			End Get
		End Property

		Public Property IsNode As Boolean

		Friend Function GetCell(ByVal col As Column, ByVal create As Boolean) As GridCell
			Dim c As GridCell = Nothing
			If Not Cells.TryGetValue(col, c) AndAlso create Then
				c = New GridCell
				Cells(col) = c
			End If
			Return c
		End Function
	End Class

	Public Class Column
		Inherits RowCol
		Private mName As String = ""
		Private mTextAlign As TextAlignEnum = TextAlignEnum.GeneralCenter
		Private mTextAlignFixed As TextAlignEnum = TextAlignEnum.GeneralCenter
		Friend TextAlignSet As Boolean
		Friend TextAlignFixedSet As Boolean

		Friend Sub New(ByVal grid As C1FlexGrid)
			MyBase.New(grid)
		End Sub

		Friend Overrides ReadOnly Property Owner As RowColCollection
			Get
				Return mGrid.Cols
			End Get
		End Property

		''' <summary>Width in pixels, -1 for the default width.</summary>
		Public Property Width As Integer
			Get
				Return mSize
			End Get
			Set(ByVal value As Integer)
				mSize = value
				mGrid.LayoutChanged()
			End Set
		End Property

		''' <summary>Width actually used.</summary>
		Public ReadOnly Property WidthDisplay As Integer
			Get
				Return If(mSize < 0, mGrid.Cols.DefaultSize, mSize)
			End Get
		End Property

		''' <summary>Left edge in grid coordinates (not scrolled).</summary>
		Public ReadOnly Property Left As Integer
			Get
				Return mGrid.ColLeft(Index)
			End Get
		End Property

		Public Property Name As String
			Get
				Return mName
			End Get
			Set(ByVal value As String)
				mName = If(value, "")
			End Set
		End Property

		Public Property Sort As SortFlags
		Public Property Format As String = ""

		Public Property TextAlign As TextAlignEnum
			Get
				Return mTextAlign
			End Get
			Set(ByVal value As TextAlignEnum)
				mTextAlign = value
				TextAlignSet = True
				mGrid.Invalidate()
			End Set
		End Property

		Public Property TextAlignFixed As TextAlignEnum
			Get
				Return mTextAlignFixed
			End Get
			Set(ByVal value As TextAlignEnum)
				mTextAlignFixed = value
				TextAlignFixedSet = True
				mGrid.Invalidate()
			End Set
		End Property
	End Class

	''' <summary>Rows or columns: count, fixed and frozen counts, sizes.</summary>
	Public MustInherit Class RowColCollection
		Friend mGrid As C1FlexGrid
		Friend ReadOnly Items As New List(Of RowCol)
		Private mFixed As Integer = 1
		Private mFrozen As Integer
		Private mDefaultSize As Integer

		Friend Sub New(ByVal grid As C1FlexGrid, ByVal defaultSize As Integer)
			mGrid = grid
			mDefaultSize = defaultSize
		End Sub

		Friend MustOverride Function NewItem() As RowCol

		Public Property Count As Integer
			Get
				Return Items.Count
			End Get
			Set(ByVal value As Integer)
				If value < 0 Then value = 0
				If value = Items.Count Then Return
				While Items.Count < value
					Items.Add(NewItem())
				End While
				If Items.Count > value Then
					For i As Integer = value To Items.Count - 1
						Removed(Items(i))
					Next
					Items.RemoveRange(value, Items.Count - value)
				End If
				mGrid.CountChanged()
			End Set
		End Property

		Public Property Fixed As Integer
			Get
				Return mFixed
			End Get
			Set(ByVal value As Integer)
				If value < 0 Then value = 0
				mFixed = value
				If Items.Count < value Then
					Count = value
				Else
					mGrid.CountChanged()
				End If
			End Set
		End Property

		Public Property Frozen As Integer
			Get
				Return mFrozen
			End Get
			Set(ByVal value As Integer)
				mFrozen = Math.Max(0, value)
				mGrid.LayoutChanged()
			End Set
		End Property

		Public Property DefaultSize As Integer
			Get
				Return mDefaultSize
			End Get
			Set(ByVal value As Integer)
				mDefaultSize = Math.Max(0, value)
				mGrid.LayoutChanged()
			End Set
		End Property

		Public Property MinSize As Integer

		Friend Function IndexOf(ByVal item As RowCol) As Integer
			Return Items.IndexOf(item)
		End Function

		Friend Overridable Sub Removed(ByVal item As RowCol)
		End Sub

		Friend Sub Insert(ByVal index As Integer, ByVal item As RowCol)
			Items.Insert(index, item)
			mGrid.CountChanged()
		End Sub

		Friend Sub RemoveAt(ByVal index As Integer)
			Removed(Items(index))
			Items.RemoveAt(index)
			mGrid.CountChanged()
		End Sub

		Friend Sub MoveItem(ByVal item As RowCol, ByVal indexNew As Integer)
			Dim i As Integer = Items.IndexOf(item)
			If i < 0 OrElse indexNew < 0 OrElse indexNew >= Items.Count OrElse i = indexNew Then Return
			Items.RemoveAt(i)
			Items.Insert(indexNew, item)
			mGrid.LayoutChanged()
		End Sub

		''' <summary>Sum of the display sizes of the visible items from index a up to (not including) b.</summary>
		Friend Function SizeBetween(ByVal a As Integer, ByVal b As Integer) As Integer
			Dim s As Integer = 0
			For i As Integer = Math.Max(0, a) To Math.Min(b, Items.Count) - 1
				If Items(i).Visible Then s += ItemSize(i)
			Next
			Return s
		End Function

		Friend Function ItemSize(ByVal i As Integer) As Integer
			Dim s As Integer = Items(i).mSize
			Return If(s < 0, mDefaultSize, s)
		End Function
	End Class

	''' <summary>
	''' Unlike ColumnCollection here, this collection has no GetEnumerator, so For Each over Rows
	''' does not compile against the stub, while C1FlexGrid's RowCollection can be enumerated.
	''' </summary>
	Public Class RowCollection
		Inherits RowColCollection

		Friend Sub New(ByVal grid As C1FlexGrid)
			MyBase.New(grid, 18)
			Fixed = 1
		End Sub

		Friend Overrides Function NewItem() As RowCol
			Return New Row(mGrid)
		End Function

		Default Public ReadOnly Property Item(ByVal index As Integer) As Row
			Get
				If index < 0 OrElse index >= Items.Count Then Throw New IndexOutOfRangeException("行のインデックスが範囲外です。")
				Return DirectCast(Items(index), Row)
			End Get
		End Property
	End Class

	Public Class ColumnCollection
		Inherits RowColCollection
		Implements IEnumerable

		Friend Sub New(ByVal grid As C1FlexGrid)
			MyBase.New(grid, 75)
			Fixed = 1
		End Sub

		Friend Overrides Function NewItem() As RowCol
			Return New Column(mGrid)
		End Function

		Friend Overrides Sub Removed(ByVal item As RowCol)
			For Each r As Row In mGrid.Rows.Items
				r.Cells.Remove(DirectCast(item, Column))
			Next
		End Sub

		Default Public ReadOnly Property Item(ByVal index As Integer) As Column
			Get
				If index < 0 OrElse index >= Items.Count Then Throw New IndexOutOfRangeException("列のインデックスが範囲外です。")
				Return DirectCast(Items(index), Column)
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal columnName As String) As Column
			Get
				Dim i As Integer = IndexOf(columnName)
				If i < 0 Then Throw New ArgumentException("列 '" & columnName & "' がありません。")
				Return DirectCast(Items(i), Column)
			End Get
		End Property

		''' <summary>Index of the column with this name (not case-sensitive), -1 when none.</summary>
		Friend Overloads Function IndexOf(ByVal columnName As String) As Integer
			For i As Integer = 0 To Items.Count - 1
				If String.Equals(DirectCast(Items(i), Column).Name, columnName, StringComparison.OrdinalIgnoreCase) Then Return i
			Next
			Return -1
		End Function

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Items.ToArray().GetEnumerator()
		End Function
	End Class

	Public Class CellBorder
		Private ReadOnly mStyle As CellStyle
		Private mColor As Color
		Private mBorderStyle As BorderStyleEnum
		Friend ColorSet As Boolean
		Friend StyleSet As Boolean

		Friend Sub New(ByVal owner As CellStyle)
			mStyle = owner
		End Sub

		Public Property Color As Color
			Get
				If ColorSet Then Return mColor
				If mStyle.Parent IsNot Nothing Then Return mStyle.Parent.Border.Color
				Return SystemColors.ControlDark
			End Get
			Set(ByVal value As Color)
				mColor = value
				ColorSet = True
				mStyle.Changed()
			End Set
		End Property

		Public Property Style As BorderStyleEnum
			Get
				If StyleSet Then Return mBorderStyle
				If mStyle.Parent IsNot Nothing Then Return mStyle.Parent.Border.Style
				Return BorderStyleEnum.Flat
			End Get
			Set(ByVal value As BorderStyleEnum)
				mBorderStyle = value
				StyleSet = True
				mStyle.Changed()
			End Set
		End Property
	End Class

	''' <summary>
	''' A named set of cell appearance elements. An element that is not set is taken from the
	''' parent style (Normal for every style but Normal itself), and when the style is drawn on a
	''' cell, from the cell's base style (Normal, Fixed, ...).
	''' </summary>
	Public Class CellStyle
		Friend mGrid As C1FlexGrid
		Friend Parent As CellStyle
		Private mName As String
		Private mFont As Font
		Private mBackColor As Color
		Private mForeColor As Color
		Private mTextAlign As TextAlignEnum
		Private mTextEffect As TextEffectEnum
		Private mImageAlign As ImageAlignEnum
		Private mWordWrap As Boolean
		Friend SetFlags As StyleElementFlags
		Private ReadOnly mBorder As CellBorder

		Friend Sub New(ByVal grid As C1FlexGrid, ByVal name As String, ByVal parent As CellStyle)
			mGrid = grid
			mName = name
			Me.Parent = parent
			mBorder = New CellBorder(Me)
		End Sub

		Public ReadOnly Property Name As String
			Get
				Return mName
			End Get
		End Property

		Friend Sub Changed()
			If mGrid IsNot Nothing Then mGrid.Invalidate()
		End Sub

		Private Function Has(ByVal f As StyleElementFlags) As Boolean
			Return (SetFlags And f) <> 0
		End Function

		Private Sub Mark(ByVal f As StyleElementFlags)
			SetFlags = SetFlags Or f
			Changed()
		End Sub

		Public Property Font As Font
			Get
				If Has(StyleElementFlags.Font) Then Return mFont
				If Parent IsNot Nothing Then Return Parent.Font
				If mGrid IsNot Nothing Then Return mGrid.Font
				Return Control.DefaultFont
			End Get
			Set(ByVal value As Font)
				mFont = value
				If value Is Nothing Then SetFlags = SetFlags And Not StyleElementFlags.Font : Changed() Else Mark(StyleElementFlags.Font)
			End Set
		End Property

		Public Property BackColor As Color
			Get
				If Has(StyleElementFlags.BackColor) Then Return mBackColor
				If Parent IsNot Nothing Then Return Parent.BackColor
				Return SystemColors.Window
			End Get
			Set(ByVal value As Color)
				mBackColor = value
				Mark(StyleElementFlags.BackColor)
			End Set
		End Property

		Public Property ForeColor As Color
			Get
				If Has(StyleElementFlags.ForeColor) Then Return mForeColor
				If Parent IsNot Nothing Then Return Parent.ForeColor
				Return SystemColors.WindowText
			End Get
			Set(ByVal value As Color)
				mForeColor = value
				Mark(StyleElementFlags.ForeColor)
			End Set
		End Property

		Public Property TextAlign As TextAlignEnum
			Get
				If Has(StyleElementFlags.TextAlign) Then Return mTextAlign
				If Parent IsNot Nothing Then Return Parent.TextAlign
				Return TextAlignEnum.GeneralCenter
			End Get
			Set(ByVal value As TextAlignEnum)
				mTextAlign = value
				Mark(StyleElementFlags.TextAlign)
			End Set
		End Property

		Public Property TextEffect As TextEffectEnum
			Get
				If Has(StyleElementFlags.TextEffect) Then Return mTextEffect
				If Parent IsNot Nothing Then Return Parent.TextEffect
				Return TextEffectEnum.Flat
			End Get
			Set(ByVal value As TextEffectEnum)
				mTextEffect = value
				Mark(StyleElementFlags.TextEffect)
			End Set
		End Property

		Public Property ImageAlign As ImageAlignEnum
			Get
				If Has(StyleElementFlags.ImageAlign) Then Return mImageAlign
				If Parent IsNot Nothing Then Return Parent.ImageAlign
				Return ImageAlignEnum.LeftCenter
			End Get
			Set(ByVal value As ImageAlignEnum)
				mImageAlign = value
				Mark(StyleElementFlags.ImageAlign)
			End Set
		End Property

		Public Property WordWrap As Boolean
			Get
				If Has(StyleElementFlags.WordWrap) Then Return mWordWrap
				If Parent IsNot Nothing Then Return Parent.WordWrap
				Return False
			End Get
			Set(ByVal value As Boolean)
				mWordWrap = value
				Mark(StyleElementFlags.WordWrap)
			End Set
		End Property

		Public ReadOnly Property Border As CellBorder
			Get
				Return mBorder
			End Get
		End Property

		''' <summary>Forgets every element, so all come from the parent again.</summary>
		Public Sub Clear()
			Clear(StyleElementFlags.All)
		End Sub

		''' <summary>Forgets the given elements.</summary>
		Public Sub Clear(ByVal flags As StyleElementFlags)
			SetFlags = SetFlags And Not flags
			If (flags And StyleElementFlags.Border) <> 0 Then
				mBorder.ColorSet = False
				mBorder.StyleSet = False
			End If
			Changed()
		End Sub

		''' <summary>True when this style sets any element of its own.</summary>
		Friend ReadOnly Property Defines As Boolean
			Get
				Return SetFlags <> StyleElementFlags.None OrElse mBorder.ColorSet OrElse mBorder.StyleSet
			End Get
		End Property

		''' <summary>Copies onto target the elements that this style sets.</summary>
		Friend Sub ApplyTo(ByVal target As CellStyle)
			If Has(StyleElementFlags.Font) Then target.mFont = mFont
			If Has(StyleElementFlags.BackColor) Then target.mBackColor = mBackColor
			If Has(StyleElementFlags.ForeColor) Then target.mForeColor = mForeColor
			If Has(StyleElementFlags.TextAlign) Then target.mTextAlign = mTextAlign
			If Has(StyleElementFlags.TextEffect) Then target.mTextEffect = mTextEffect
			If Has(StyleElementFlags.ImageAlign) Then target.mImageAlign = mImageAlign
			If Has(StyleElementFlags.WordWrap) Then target.mWordWrap = mWordWrap
			target.SetFlags = target.SetFlags Or SetFlags
			If mBorder.ColorSet Then target.mBorder.Color = mBorder.Color
			If mBorder.StyleSet Then target.mBorder.Style = mBorder.Style
		End Sub

		''' <summary>A detached copy with every element resolved.</summary>
		Friend Function Resolved() As CellStyle
			Dim s As New CellStyle(Nothing, mName, Nothing)
			s.mFont = Font
			s.mBackColor = BackColor
			s.mForeColor = ForeColor
			s.mTextAlign = TextAlign
			s.mTextEffect = TextEffect
			s.mImageAlign = ImageAlign
			s.mWordWrap = WordWrap
			s.SetFlags = StyleElementFlags.All
			s.mBorder.Color = Border.Color
			s.mBorder.Style = Border.Style
			Return s
		End Function
	End Class

	''' <summary>The grid's styles: the built-in ones and those added by name.</summary>
	Public Class CellStyleCollection
		Private ReadOnly mGrid As C1FlexGrid
		Private ReadOnly mList As New List(Of CellStyle)
		Private mCustom As Integer

		Friend Sub New(ByVal grid As C1FlexGrid)
			mGrid = grid
			Dim n As New CellStyle(grid, "Normal", Nothing)
			mList.Add(n)
			mList.Add(New CellStyle(grid, "Alternate", n))
			Dim f As New CellStyle(grid, "Fixed", n)
			f.BackColor = SystemColors.Control
			f.ForeColor = SystemColors.ControlText
			f.Border.Color = SystemColors.ControlDark
			mList.Add(f)
			Dim h As New CellStyle(grid, "Highlight", n)
			h.BackColor = SystemColors.Highlight
			h.ForeColor = SystemColors.HighlightText
			mList.Add(h)
			mList.Add(New CellStyle(grid, "Focus", n))
			Dim e As New CellStyle(grid, "Editor", n)
			mList.Add(e)
			Dim ea As New CellStyle(grid, "EmptyArea", n)
			ea.BackColor = SystemColors.AppWorkspace
			ea.Border.Color = SystemColors.ControlDarkDark
			mList.Add(ea)
			mList.Add(New CellStyle(grid, "Frozen", n))
			' Search is built here with Highlight as its parent, but it has no property of its
			' own, unlike C1FlexGrid's Styles.Search, so it is reached only through
			' Item("Search"); built-in styles that C1FlexGrid also has, such as NewRow, GrandTotal
			' and the subtotal styles, do not exist here, and Item(name) gives Nothing for them.
			mList.Add(New CellStyle(grid, "Search", h))
		End Sub

		Public ReadOnly Property Count As Integer
			Get
				Return mList.Count
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal index As Integer) As CellStyle
			Get
				Return mList(index)
			End Get
		End Property

		''' <summary>The style with this name (not case-sensitive), Nothing when there is none.</summary>
		Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
			Get
				For Each s As CellStyle In mList
					If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
				Next
				Return Nothing
			End Get
		End Property

		''' <summary>Adds a style based on Normal; an existing style of that name is returned as it is.</summary>
		Public Function Add(ByVal name As String) As CellStyle
			Dim s As CellStyle = Item(name)
			If s IsNot Nothing Then Return s
			s = New CellStyle(mGrid, name, Normal)
			mList.Add(s)
			Return s
		End Function

		''' <summary>A new style with a generated name, for CellRange.StyleNew.</summary>
		Friend Function AddNew() As CellStyle
			Dim name As String
			Do
				mCustom += 1
				name = "CustomStyle" & mCustom.ToString()
			Loop While Item(name) IsNot Nothing
			Return Add(name)
		End Function

		Public Sub Remove(ByVal name As String)
			Dim s As CellStyle = Item(name)
			If s IsNot Nothing Then Remove(mList.IndexOf(s))
		End Sub

		''' <summary>Removes a style that is not built in; cells using it keep it.</summary>
		Public Sub Remove(ByVal index As Integer)
			If index < BuiltInCount OrElse index >= mList.Count Then Return
			mList.RemoveAt(index)
		End Sub

		Private Const BuiltInCount As Integer = 9

		Public ReadOnly Property Normal As CellStyle
			Get
				Return mList(0)
			End Get
		End Property
		Public ReadOnly Property Alternate As CellStyle
			Get
				Return mList(1)
			End Get
		End Property
		Public ReadOnly Property Fixed As CellStyle
			Get
				Return mList(2)
			End Get
		End Property
		Public ReadOnly Property Highlight As CellStyle
			Get
				Return mList(3)
			End Get
		End Property
		Public ReadOnly Property Focus As CellStyle
			Get
				Return mList(4)
			End Get
		End Property
		Public ReadOnly Property Editor As CellStyle
			Get
				Return mList(5)
			End Get
		End Property
		Public ReadOnly Property EmptyArea As CellStyle
			Get
				Return mList(6)
			End Get
		End Property
		Public ReadOnly Property Frozen As CellStyle
			Get
				Return mList(7)
			End Get
		End Property
	End Class

	''' <summary>A block of cells from (r1, c1) to (r2, c2).</summary>
	Public Structure CellRange
		Public r1 As Integer
		Public c1 As Integer
		Public r2 As Integer
		Public c2 As Integer
		Friend mGrid As C1FlexGrid

		Friend Sub New(ByVal grid As C1FlexGrid, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
			mGrid = grid
			r1 = row1 : c1 = col1 : r2 = row2 : c2 = col2
		End Sub

		Friend ReadOnly Property TopRow As Integer
			Get
				Return Math.Min(r1, r2)
			End Get
		End Property
		Friend ReadOnly Property BottomRow As Integer
			Get
				Return Math.Max(r1, r2)
			End Get
		End Property
		Friend ReadOnly Property LeftCol As Integer
			Get
				Return Math.Min(c1, c2)
			End Get
		End Property
		Friend ReadOnly Property RightCol As Integer
			Get
				Return Math.Max(c1, c2)
			End Get
		End Property

		Friend Function Contains(ByVal row As Integer, ByVal col As Integer) As Boolean
			Return row >= TopRow AndAlso row <= BottomRow AndAlso col >= LeftCol AndAlso col <= RightCol
		End Function

		Friend ReadOnly Property IsSingleCell As Boolean
			Get
				Return r1 = r2 AndAlso c1 = c2
			End Get
		End Property

		Private Iterator Function Cells(ByVal create As Boolean) As IEnumerable(Of GridCell)
			For r As Integer = TopRow To BottomRow
				For c As Integer = LeftCol To RightCol
					Dim gc As GridCell = mGrid.CellAt(r, c, create)
					If gc IsNot Nothing Then Yield gc
				Next
			Next
		End Function

		''' <summary>The first cell's own style (Nothing when it has none); setting applies to every cell.</summary>
		Public Property Style As CellStyle
			Get
				Dim gc As GridCell = mGrid.CellAt(r1, c1, False)
				Return If(gc Is Nothing, Nothing, gc.Style)
			End Get
			Set(ByVal value As CellStyle)
				For Each gc As GridCell In Cells(True)
					gc.Style = value
				Next
				mGrid.Invalidate()
			End Set
		End Property

		''' <summary>The first cell's own style, made and given to the whole range when there is none.</summary>
		Public ReadOnly Property StyleNew As CellStyle
			Get
				Dim s As CellStyle = Style
				If s Is Nothing Then
					s = mGrid.Styles.AddNew()
					Style = s
				End If
				Return s
			End Get
		End Property

		''' <summary>The style the first cell is drawn with.</summary>
		Public ReadOnly Property StyleDisplay As CellStyle
			Get
				Return mGrid.GetCellStyleDisplay(r1, c1)
			End Get
		End Property

		Public Property Data As Object
			Get
				Return mGrid.GetData(r1, c1)
			End Get
			Set(ByVal value As Object)
				For r As Integer = TopRow To BottomRow
					For c As Integer = LeftCol To RightCol
						mGrid.SetData(r, c, value)
					Next
				Next
			End Set
		End Property

		Public Property UserData As Object
			Get
				Dim gc As GridCell = mGrid.CellAt(r1, c1, False)
				Return If(gc Is Nothing, Nothing, gc.UserData)
			End Get
			Set(ByVal value As Object)
				For Each gc As GridCell In Cells(True)
					gc.UserData = value
				Next
			End Set
		End Property

		Public Property Checkbox As CheckEnum
			Get
				Return mGrid.GetCellCheck(r1, c1)
			End Get
			Set(ByVal value As CheckEnum)
				For Each gc As GridCell In Cells(True)
					gc.Check = value
				Next
				mGrid.Invalidate()
			End Set
		End Property

		''' <summary>The range's text: cells separated by tabs, rows by carriage returns.</summary>
		Public Property Clip As String
			Get
				Return mGrid.GetClip(Me)
			End Get
			Set(ByVal value As String)
				mGrid.SetClip(Me, value)
			End Set
		End Property
	End Structure

	''' <summary>The ranges that AllowMerging Custom merges.</summary>
	Public Class CellRangeCollection
		Private ReadOnly mGrid As C1FlexGrid
		Private ReadOnly mList As New List(Of CellRange)

		Friend Sub New(ByVal grid As C1FlexGrid)
			mGrid = grid
		End Sub

		Public Function Add(ByVal rg As CellRange) As Integer
			mList.Add(rg)
			mGrid.Invalidate()
			Return mList.Count - 1
		End Function

		Public Sub Clear()
			mList.Clear()
			mGrid.Invalidate()
		End Sub

		''' <summary>
		''' Count and Item are Friend in this stub, so code outside the assembly cannot read the
		''' merged ranges back, while C1FlexGrid's MergedRanges exposes them publicly.
		''' </summary>
		Friend ReadOnly Property Count As Integer
			Get
				Return mList.Count
			End Get
		End Property

		Default Friend ReadOnly Property Item(ByVal index As Integer) As CellRange
			Get
				Return mList(index)
			End Get
		End Property
	End Class

	''' <summary>Outline tree settings; the parts switch the tree off.</summary>
	Public Class GridTree
		Private ReadOnly mGrid As C1FlexGrid
		Private mStyle As TreeStyleFlags

		Friend Sub New(ByVal grid As C1FlexGrid)
			mGrid = grid
		End Sub

		Public Property Style As TreeStyleFlags
			Get
				Return mStyle
			End Get
			Set(ByVal value As TreeStyleFlags)
				mStyle = value
				mGrid.Invalidate()
			End Set
		End Property
	End Class

End Namespace

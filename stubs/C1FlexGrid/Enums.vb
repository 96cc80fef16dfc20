' Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): the enums, event arguments and
' event handler delegates that the parts use.
Imports System.Drawing

Namespace C1.Win.C1FlexGrid

	Public Enum AllowDraggingEnum
		None
		Columns
		Rows
		Both
	End Enum

	Public Enum AllowMergingEnum
		None
		Free
		RestrictRows
		RestrictCols
		RestrictAll
		FixedOnly
		Spill
		Nodes
		Custom
	End Enum

	Public Enum AllowResizingEnum
		None
		Columns
		Rows
		Both
	End Enum

	Public Enum AllowSortingEnum
		None
		SingleColumn
		MultiColumn
	End Enum

	<Flags>
	Public Enum AutoSizeFlags
		None = 0
		SameSize = 1
		IgnoreHidden = 2
		IgnoreMerged = 4
	End Enum

	''' <summary>Border of a cell style (CellBorder.Style).</summary>
	Public Enum BorderStyleEnum
		None
		Flat
		[Double]
		Raised
		Inset
		Groove
		Fillet
		Dotted
	End Enum

	Public Enum CheckEnum
		None
		Checked
		Unchecked
		TSChecked
		TSUnchecked
		TSGrayed
	End Enum

	<Flags>
	Public Enum ClearFlags
		Content = 1
		Style = 2
		UserData = 4
		All = 7
	End Enum

	Public Enum DrawModeEnum
		Normal
		OwnerDraw
	End Enum

	Public Enum FocusRectEnum
		None
		Light
		Heavy
		Solid
		Raised
		Inset
	End Enum

	Public Enum HighLightEnum
		Never
		Always
		WithFocus
	End Enum

	Public Enum ImageAlignEnum
		LeftTop
		LeftCenter
		LeftBottom
		CenterTop
		CenterCenter
		CenterBottom
		RightTop
		RightCenter
		RightBottom
		Scale
		Stretch
		Tile
		Hide
	End Enum

	Public Enum KeyActionEnum
		None
		MoveDown
		MoveAcross
	End Enum

	Public Enum SelectionModeEnum
		[Default]
		Cell
		CellRange
		Row
		RowRange
		Column
		ColumnRange
		ListBox
	End Enum

	Public Enum ShowButtonsEnum
		WhenEditing
		WithFocus
		Always
	End Enum

	<Flags>
	Public Enum SortFlags
		None = 0
		Ascending = 1
		Descending = 2
	End Enum

	<Flags>
	Public Enum StyleElementFlags
		None = 0
		Font = 1
		BackColor = 2
		ForeColor = 4
		Border = 8
		TextAlign = 16
		TextEffect = 32
		ImageAlign = 64
		WordWrap = 128
		All = 255
	End Enum

	Public Enum TextAlignEnum
		LeftTop
		LeftCenter
		LeftBottom
		CenterTop
		CenterCenter
		CenterBottom
		RightTop
		RightCenter
		RightBottom
		GeneralTop
		GeneralCenter
		GeneralBottom
	End Enum

	Public Enum TextEffectEnum
		Flat
		Raised
		Inset
	End Enum

	<Flags>
	Public Enum TreeStyleFlags
		None = 0
		Lines = 1
		Symbols = 2
	End Enum

	Public Class RowColEventArgs
		Inherits EventArgs
		Public Sub New(ByVal row As Integer, ByVal col As Integer)
			Me.Row = row
			Me.Col = col
		End Sub
		Public Property Row As Integer
		Public Property Col As Integer
		Public Property Cancel As Boolean
	End Class

	Public Class RangeEventArgs
		Inherits EventArgs
		Public Sub New(ByVal rgOld As CellRange, ByVal rgNew As CellRange)
			OldRange = rgOld
			NewRange = rgNew
		End Sub
		''' <summary>
		''' This stub has no Cancel property, unlike C1FlexGrid's RangeEventArgs, whose Cancel lets
		''' a handler of a Before event stop the change.
		''' </summary>
		Public ReadOnly Property OldRange As CellRange
		Public ReadOnly Property NewRange As CellRange
	End Class

	Public Class ValidateEditEventArgs
		Inherits RowColEventArgs
		Public Sub New(ByVal row As Integer, ByVal col As Integer)
			MyBase.New(row, col)
		End Sub
	End Class

	Public Class OwnerDrawCellEventArgs
		Inherits EventArgs
		Private ReadOnly mGrid As C1FlexGrid
		Friend Sub New(ByVal grid As C1FlexGrid, ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal bounds As Rectangle, ByVal style As CellStyle, ByVal text As String, ByVal image As Image)
			mGrid = grid
			Me.Graphics = g
			Me.Row = row
			Me.Col = col
			Me.Bounds = bounds
			Me.Style = style
			Me.Text = text
			Me.Image = image
		End Sub
		Public ReadOnly Property Graphics As Graphics
		Public ReadOnly Property Row As Integer
		Public ReadOnly Property Col As Integer
		Public ReadOnly Property Bounds As Rectangle
		''' <summary>
		''' Style, Text and Image are Friend in this stub, so an OwnerDrawCell handler outside the
		''' assembly can neither read nor replace them, unlike C1FlexGrid, where setting them
		''' changes what the grid draws.
		''' </summary>
		Friend Property Style As CellStyle
		Friend Property Text As String
		Friend Property Image As Image
		Public Property Handled As Boolean
		''' <summary>Paints the cell with its style, text and image now (the handler draws on top).</summary>
		Public Sub DrawCell()
			mGrid.PaintCellContent(Graphics, Row, Col, Bounds, Style, Text, Image)
			Handled = True
		End Sub
	End Class

	Public Delegate Sub RowColEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
	Public Delegate Sub RangeEventHandler(ByVal sender As Object, ByVal e As RangeEventArgs)
	Public Delegate Sub ValidateEditEventHandler(ByVal sender As Object, ByVal e As ValidateEditEventArgs)
	Public Delegate Sub OwnerDrawCellEventHandler(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs)

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

	''' <summary>Outer border of the grid control.</summary>
	Public Enum BorderStyleEnum
		None
		FixedSingle
		Fixed3D
		Light3D
		XpThemes
	End Enum

End Namespace

' Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid.C1FlexGrid): the grid control.
' It holds cells, fixed/frozen/scrollable rows and columns, styles, merges, the cursor and the
' selection, edits cells with a TextBox or ComboBox editor, scrolls and paints itself.
'
' StyleInfo format (what the forms' .resx files hold and what the StyleInfo property reads and writes):
'   one entry per style, entries separated by a tab, a carriage return or a line feed:
'       Name{Element:Value;Element:Value;}
'   Name is Normal, Alternate, Fixed, Highlight, Focus, Editor, EmptyArea, Frozen or any other
'   name (that one is added as a custom style). Elements (others are ignored):
'       BackColor, ForeColor   a colour name (White, Red, Control, Window, HighlightText, ...),
'                              #RRGGBB, or R,G,B
'       Font                   family, size[pt][, Bold][, Italic][, Underline]   e.g. ＭＳ ゴシック, 9pt
'       TextAlign              a TextAlignEnum name, e.g. LeftCenter
'       TextEffect             Flat, Raised or Inset
'       ImageAlign             an ImageAlignEnum name, e.g. CenterCenter
'       WordWrap               True or False
'       Border                 style[,color]  e.g. Flat,ControlDark   (numbers and direction words are skipped)
'   Example:  Normal{Font:ＭＳ ゴシック, 9pt;}	Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,ControlDark;}	Nidan{BackColor:255,255,192;}
'
' ColumnInfo format: "count,fixed,frozen,minSize,maxSize,defaultSize,Columns:" (maxSize, 0 in every caller, and
' the per-column entries after "Columns:" are not read).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid.Util.BaseControls

	''' <summary>Base of the grid: the outer border.</summary>
	Public Class ScrollableControl
		Inherits Control

		Private mBorderStyle As BorderStyleEnum = BorderStyleEnum.Fixed3D

		Public Property BorderStyle As BorderStyleEnum
			Get
				Return mBorderStyle
			End Get
			Set(ByVal value As BorderStyleEnum)
				If mBorderStyle <> value Then
					mBorderStyle = value
					If IsHandleCreated Then RecreateHandle()
					OnLayout(New LayoutEventArgs(Me, "BorderStyle"))
				End If
			End Set
		End Property

		Protected Overrides ReadOnly Property CreateParams As CreateParams
			Get
				Const WS_BORDER As Integer = &H800000
				Const WS_EX_CLIENTEDGE As Integer = &H200
				Dim cp As CreateParams = MyBase.CreateParams
				Select Case mBorderStyle
					Case BorderStyleEnum.Fixed3D
						cp.ExStyle = cp.ExStyle Or WS_EX_CLIENTEDGE
					Case BorderStyleEnum.FixedSingle, BorderStyleEnum.Light3D, BorderStyleEnum.XpThemes
						cp.Style = cp.Style Or WS_BORDER
				End Select
				Return cp
			End Get
		End Property
	End Class

End Namespace

Namespace C1.Win.C1FlexGrid

	Public Class C1FlexGrid
		Inherits Util.BaseControls.ScrollableControl
		Implements ISupportInitialize

		Private ReadOnly mRows As RowCollection
		Private ReadOnly mCols As ColumnCollection
		Private ReadOnly mStyles As CellStyleCollection
		Private ReadOnly mMerged As CellRangeCollection
		Private ReadOnly mTree As GridTree
		Private ReadOnly mVScroll As New VScrollBar
		Private ReadOnly mHScroll As New HScrollBar

		Private mRow As Integer = -1
		Private mCursorDefault As Boolean = True
		Private mCol As Integer = -1
		Private mRowSel As Integer = -1
		Private mColSel As Integer = -1
		Private mScrollX As Integer
		Private mScrollY As Integer
		Private mMouseRow As Integer = -1
		Private mMouseCol As Integer = -1

		Private mInit As Integer
		Private mUpdate As Integer
		Private mRowPos As Integer()
		Private mColPos As Integer()
		Private mInScrollBars As Boolean

		Private mAllowMerging As AllowMergingEnum = AllowMergingEnum.None
		Private mAllowMergingFixed As AllowMergingEnum = AllowMergingEnum.None
		Private mMergingFixedSet As Boolean
		Private mScrollBars As ScrollBars = ScrollBars.Both
		Private mExtendLastCol As Boolean
		Private mFocusRect As FocusRectEnum = FocusRectEnum.Light
		Private mHighLight As HighLightEnum = HighLightEnum.Always
		Private mSelectionMode As SelectionModeEnum = SelectionModeEnum.Default
		Private mDrawMode As DrawModeEnum = DrawModeEnum.Normal

		' 編集
		Private mEditor As Control
		Private mEditRow As Integer
		Private mEditCol As Integer
		Private mFinishing As Boolean

		' マウス操作
		Private mResizeCol As Integer = -1
		Private mResizeRow As Integer = -1
		Private mResizeStart As Integer
		Private mResizeSize As Integer
		Private mSelecting As Boolean
		Private mSortCol As Integer = -1
		Private mSortDesc As Boolean

		Public Event AfterEdit As RowColEventHandler
		Public Event AfterResizeColumn As RowColEventHandler
		Public Event AfterRowColChange As RangeEventHandler
		Public Event AfterScroll As RangeEventHandler
		Public Event BeforeEdit As RowColEventHandler
		Public Event OwnerDrawCell As OwnerDrawCellEventHandler
		Public Event RowColChange As EventHandler
		Public Event StartEdit As RowColEventHandler
		Public Event ValidateEdit As ValidateEditEventHandler

		Public Sub New()
			SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
			TabStop = True
			MyBase.BackColor = SystemColors.Window
			mRows = New RowCollection(Me)
			mCols = New ColumnCollection(Me)
			mStyles = New CellStyleCollection(Me)
			mMerged = New CellRangeCollection(Me)
			mTree = New GridTree(Me)
			mInit += 1
			mRows.Count = 50
			mCols.Count = 10
			mInit -= 1
			mRow = 1 : mCol = 1 : mRowSel = 1 : mColSel = 1
			mVScroll.Visible = False
			mHScroll.Visible = False
			mVScroll.TabStop = False
			mHScroll.TabStop = False
			mVScroll.Cursor = Cursors.Default
			mHScroll.Cursor = Cursors.Default
			AddHandler mVScroll.ValueChanged, AddressOf ScrollBar_ValueChanged
			AddHandler mHScroll.ValueChanged, AddressOf ScrollBar_ValueChanged
			Controls.Add(mVScroll)
			Controls.Add(mHScroll)
		End Sub

#Region "ISupportInitialize"
		Public Sub BeginInit() Implements ISupportInitialize.BeginInit
			mInit += 1
		End Sub

		Public Sub EndInit() Implements ISupportInitialize.EndInit
			If mInit > 0 Then mInit -= 1
			If mInit = 0 Then
				' 設計時の既定のカーソル位置は最初のスクロール可能なセル
				If mCursorDefault Then
					mRow = If(mRows.Fixed < mRows.Count, mRows.Fixed, -1)
					mCol = If(mCols.Fixed < mCols.Count, mCols.Fixed, -1)
					mRowSel = mRow : mColSel = mCol
				Else
					ClampCursor(CursorRange, False)
				End If
				LayoutChanged()
			End If
		End Sub
#End Region

#Region "Collections and simple settings"
		Public ReadOnly Property Rows As RowCollection
			Get
				Return mRows
			End Get
		End Property

		Public ReadOnly Property Cols As ColumnCollection
			Get
				Return mCols
			End Get
		End Property

		Public ReadOnly Property Styles As CellStyleCollection
			Get
				Return mStyles
			End Get
		End Property

		Public ReadOnly Property MergedRanges As CellRangeCollection
			Get
				Return mMerged
			End Get
		End Property

		Public ReadOnly Property Tree As GridTree
			Get
				Return mTree
			End Get
		End Property

		Public Property AllowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
		Public Property AllowEditing As Boolean = True
		Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
		Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
		Public Property AutoResize As Boolean = True
		Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
		Public Property ShowButtons As ShowButtonsEnum = ShowButtonsEnum.WithFocus
		''' <summary>Items for the next editor: "a|b|c" a drop-down list, "|a|b" an editable combo.</summary>
		Public Property ComboList As String = ""

		Public Property AllowMerging As AllowMergingEnum
			Get
				Return mAllowMerging
			End Get
			Set(ByVal value As AllowMergingEnum)
				mAllowMerging = value
				Invalidate()
			End Set
		End Property

		Public Property AllowMergingFixed As AllowMergingEnum
			Get
				Return If(mMergingFixedSet, mAllowMergingFixed, mAllowMerging)
			End Get
			Set(ByVal value As AllowMergingEnum)
				mAllowMergingFixed = value
				mMergingFixedSet = True
				Invalidate()
			End Set
		End Property

		Public Property DrawMode As DrawModeEnum
			Get
				Return mDrawMode
			End Get
			Set(ByVal value As DrawModeEnum)
				mDrawMode = value
				Invalidate()
			End Set
		End Property

		Public Property ExtendLastCol As Boolean
			Get
				Return mExtendLastCol
			End Get
			Set(ByVal value As Boolean)
				mExtendLastCol = value
				LayoutChanged()
			End Set
		End Property

		Public Property FocusRect As FocusRectEnum
			Get
				Return mFocusRect
			End Get
			Set(ByVal value As FocusRectEnum)
				mFocusRect = value
				Invalidate()
			End Set
		End Property

		Public Property HighLight As HighLightEnum
			Get
				Return mHighLight
			End Get
			Set(ByVal value As HighLightEnum)
				mHighLight = value
				Invalidate()
			End Set
		End Property

		Public Property SelectionMode As SelectionModeEnum
			Get
				Return mSelectionMode
			End Get
			Set(ByVal value As SelectionModeEnum)
				mSelectionMode = value
				mRowSel = mRow : mColSel = mCol
				Invalidate()
			End Set
		End Property

		Public Property ScrollBars As ScrollBars
			Get
				Return mScrollBars
			End Get
			Set(ByVal value As ScrollBars)
				mScrollBars = value
				LayoutChanged()
			End Set
		End Property

		''' <summary>"count,fixed,frozen,minSize,maxSize,defaultSize,Columns:"</summary>
		Public Property ColumnInfo As String
			Get
				Return String.Format("{0},{1},{2},{3},0,{4},Columns:", mCols.Count, mCols.Fixed, mCols.Frozen, mCols.MinSize, mCols.DefaultSize)
			End Get
			Set(ByVal value As String)
				If value Is Nothing Then Return
				Dim head As String = value
				Dim p As Integer = head.IndexOf("Columns:", StringComparison.Ordinal)
				If p >= 0 Then head = head.Substring(0, p)
				Dim parts As String() = head.Split(","c)
				Dim n(5) As Integer
				Dim have(5) As Boolean
				For i As Integer = 0 To Math.Min(5, parts.Length - 1)
					have(i) = Integer.TryParse(parts(i).Trim(), n(i))
				Next
				If have(0) Then mCols.Count = n(0)
				If have(1) Then mCols.Fixed = n(1)
				If have(2) Then mCols.Frozen = n(2)
				If have(3) Then mCols.MinSize = n(3)
				If have(5) AndAlso n(5) > 0 Then mCols.DefaultSize = n(5)
			End Set
		End Property
#End Region

#Region "StyleInfo"
		''' <summary>The styles as text; see the format at the top of this file.</summary>
		Public Property StyleInfo As String
			Get
				Dim sb As New System.Text.StringBuilder
				For i As Integer = 0 To mStyles.Count - 1
					Dim s As CellStyle = mStyles(i)
					If Not s.Defines Then Continue For
					If sb.Length > 0 Then sb.Append(vbTab)
					sb.Append(s.Name).Append("{")
					If (s.SetFlags And StyleElementFlags.Font) <> 0 Then
						Dim f As Font = s.Font
						sb.Append("Font:").Append(f.Name).Append(", ").Append(f.SizeInPoints.ToString(Globalization.CultureInfo.InvariantCulture)).Append("pt")
						If f.Bold Then sb.Append(", Bold")
						If f.Italic Then sb.Append(", Italic")
						If f.Underline Then sb.Append(", Underline")
						sb.Append(";")
					End If
					If (s.SetFlags And StyleElementFlags.BackColor) <> 0 Then sb.Append("BackColor:").Append(ColorText(s.BackColor)).Append(";")
					If (s.SetFlags And StyleElementFlags.ForeColor) <> 0 Then sb.Append("ForeColor:").Append(ColorText(s.ForeColor)).Append(";")
					If (s.SetFlags And StyleElementFlags.TextAlign) <> 0 Then sb.Append("TextAlign:").Append(s.TextAlign.ToString()).Append(";")
					If (s.SetFlags And StyleElementFlags.TextEffect) <> 0 Then sb.Append("TextEffect:").Append(s.TextEffect.ToString()).Append(";")
					If (s.SetFlags And StyleElementFlags.ImageAlign) <> 0 Then sb.Append("ImageAlign:").Append(s.ImageAlign.ToString()).Append(";")
					If (s.SetFlags And StyleElementFlags.WordWrap) <> 0 Then sb.Append("WordWrap:").Append(s.WordWrap.ToString()).Append(";")
					If s.Border.StyleSet OrElse s.Border.ColorSet Then sb.Append("Border:").Append(s.Border.Style.ToString()).Append(",").Append(ColorText(s.Border.Color)).Append(";")
					sb.Append("}")
				Next
				Return sb.ToString()
			End Get
			Set(ByVal value As String)
				If String.IsNullOrEmpty(value) Then Return
				For Each entry As String In value.Split(New Char() {ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
					Dim b As Integer = entry.IndexOf("{"c)
					If b <= 0 Then Continue For
					Dim name As String = entry.Substring(0, b).Trim()
					Dim e As Integer = entry.LastIndexOf("}"c)
					Dim body As String = If(e > b, entry.Substring(b + 1, e - b - 1), entry.Substring(b + 1))
					Dim s As CellStyle = mStyles(name)
					If s Is Nothing Then s = mStyles.Add(name)
					For Each item As String In body.Split(";"c)
						Dim c As Integer = item.IndexOf(":"c)
						If c <= 0 Then Continue For
						ApplyStyleElement(s, item.Substring(0, c).Trim(), item.Substring(c + 1).Trim())
					Next
				Next
				Invalidate()
			End Set
		End Property

		Private Shared Function ColorText(ByVal c As Color) As String
			If c.IsNamedColor Then Return c.Name
			Return String.Format("{0},{1},{2}", c.R, c.G, c.B)
		End Function

		Private Shared Function ParseColor(ByVal text As String, ByRef result As Color) As Boolean
			text = text.Trim()
			If text.Length = 0 Then Return False
			If text.StartsWith("#") AndAlso text.Length = 7 Then
				Dim v As Integer
				If Integer.TryParse(text.Substring(1), Globalization.NumberStyles.HexNumber, Nothing, v) Then
					result = Color.FromArgb(255, Color.FromArgb(v))
					Return True
				End If
				Return False
			End If
			Dim parts As String() = text.Split(","c)
			If parts.Length = 3 OrElse parts.Length = 4 Then
				Dim n(3) As Integer
				For i As Integer = 0 To parts.Length - 1
					If Not Integer.TryParse(parts(i).Trim(), n(i)) Then Return False
				Next
				If parts.Length = 3 Then result = Color.FromArgb(n(0), n(1), n(2)) Else result = Color.FromArgb(n(0), n(1), n(2), n(3))
				Return True
			End If
			Dim kc As KnownColor
			If [Enum].TryParse(text, True, kc) Then
				result = Color.FromKnownColor(kc)
				Return True
			End If
			Return False
		End Function

		Private Shared Sub ApplyStyleElement(ByVal s As CellStyle, ByVal key As String, ByVal value As String)
			Dim col As Color
			Select Case key.ToLowerInvariant()
				Case "backcolor"
					If ParseColor(value, col) Then s.BackColor = col
				Case "forecolor"
					If ParseColor(value, col) Then s.ForeColor = col
				Case "font"
					Dim f As Font = ParseFont(value)
					If f IsNot Nothing Then s.Font = f
				Case "textalign"
					Dim ta As TextAlignEnum
					If [Enum].TryParse(value, True, ta) Then s.TextAlign = ta
				Case "texteffect"
					Dim te As TextEffectEnum
					If [Enum].TryParse(value, True, te) Then s.TextEffect = te
				Case "imagealign"
					Dim ia As ImageAlignEnum
					If [Enum].TryParse(value, True, ia) Then s.ImageAlign = ia
				Case "wordwrap"
					Dim w As Boolean
					If Boolean.TryParse(value, w) Then s.WordWrap = w
				Case "border"
					Dim parts As String() = value.Split(","c)
					Dim bs As BorderStyleEnum
					If parts.Length > 0 AndAlso [Enum].TryParse(parts(0).Trim(), True, bs) Then s.Border.Style = bs
					' 色は R,G,B の3語のこともある
					For i As Integer = 1 To parts.Length - 1
						If i + 2 < parts.Length AndAlso ParseColor(parts(i) & "," & parts(i + 1) & "," & parts(i + 2), col) Then
							s.Border.Color = col
							Exit For
						End If
						Dim dummy As Integer
						If Not Integer.TryParse(parts(i).Trim(), dummy) AndAlso ParseColor(parts(i), col) Then
							s.Border.Color = col
							Exit For
						End If
					Next
			End Select
		End Sub

		Private Shared Function ParseFont(ByVal text As String) As Font
			Dim parts As String() = text.Split(","c)
			If parts.Length = 0 OrElse parts(0).Trim().Length = 0 Then Return Nothing
			Dim size As Single = 9
			Dim fs As FontStyle = FontStyle.Regular
			For i As Integer = 1 To parts.Length - 1
				Dim p As String = parts(i).Trim()
				Dim num As String = p
				If num.EndsWith("pt", StringComparison.OrdinalIgnoreCase) Then num = num.Substring(0, num.Length - 2)
				Dim v As Single
				If Single.TryParse(num, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then
					size = v
				Else
					For Each w As String In p.Replace("style=", "").Split(" "c)
						Select Case w.Trim().ToLowerInvariant()
							Case "bold" : fs = fs Or FontStyle.Bold
							Case "italic" : fs = fs Or FontStyle.Italic
							Case "underline" : fs = fs Or FontStyle.Underline
							Case "strikeout" : fs = fs Or FontStyle.Strikeout
						End Select
					Next
				End If
			Next
			Try
				Return New Font(parts(0).Trim(), size, fs)
			Catch ex As ArgumentException
				Return Nothing
			End Try
		End Function
#End Region

#Region "Cell data"
		''' <summary>The cell object, made when create is True; Nothing for a cell out of range.</summary>
		Friend Function CellAt(ByVal row As Integer, ByVal col As Integer, ByVal create As Boolean) As GridCell
			If row < 0 OrElse row >= mRows.Count OrElse col < 0 OrElse col >= mCols.Count Then
				If create Then Throw New IndexOutOfRangeException("セルのインデックスが範囲外です。")
				Return Nothing
			End If
			Return mRows(row).GetCell(mCols(col), create)
		End Function

		Private Sub CheckCell(ByVal row As Integer, ByVal col As Integer)
			If row < 0 OrElse row >= mRows.Count OrElse col < 0 OrElse col >= mCols.Count Then
				Throw New IndexOutOfRangeException("セルのインデックスが範囲外です。")
			End If
		End Sub

		Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
			Get
				Return GetData(row, col)
			End Get
			Set(ByVal value As Object)
				SetData(row, col, value)
			End Set
		End Property

		Default Public Property Item(ByVal row As Integer, ByVal colName As String) As Object
			Get
				Return GetData(row, mCols(colName).Index)
			End Get
			Set(ByVal value As Object)
				SetData(row, mCols(colName).Index, value)
			End Set
		End Property

		Public Function GetData(ByVal row As Integer, ByVal col As Integer) As Object
			CheckCell(row, col)
			Dim gc As GridCell = CellAt(row, col, False)
			Return If(gc Is Nothing, Nothing, gc.Data)
		End Function

		Public Function GetData(ByVal row As Integer, ByVal colName As String) As Object
			Return GetData(row, mCols(colName).Index)
		End Function

		''' <summary>
		''' Stores the value exactly as given, with DBNull turned into Nothing. C1FlexGrid's SetData
		''' coerces the value to the column's DataType by default, and this grid does no such
		''' conversion.
		''' </summary>
		Public Function SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object) As Boolean
			CheckCell(row, col)
			If TypeOf value Is DBNull Then value = Nothing
			CellAt(row, col, True).Data = value
			If mUpdate = 0 Then Invalidate()
			Return True
		End Function

		''' <summary>Text shown in a cell: the data, with the column's Format for numbers and dates.</summary>
		Friend Function CellText(ByVal row As Integer, ByVal col As Integer) As String
			Dim gc As GridCell = CellAt(row, col, False)
			If gc Is Nothing OrElse gc.Data Is Nothing Then Return ""
			Dim v As Object = gc.Data
			Dim fmt As String = mCols(col).Format
			If Not String.IsNullOrEmpty(fmt) AndAlso row >= mRows.Fixed AndAlso TypeOf v Is IFormattable AndAlso Not TypeOf v Is String Then
				Try
					Return DirectCast(v, IFormattable).ToString(fmt, Nothing)
				Catch ex As FormatException
				End Try
			End If
			Return Convert.ToString(v)
		End Function

		Public Function GetCellRange(ByVal row As Integer, ByVal col As Integer) As CellRange
			Return New CellRange(Me, row, col, row, col)
		End Function

		Public Function GetCellRange(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As CellRange
			Return New CellRange(Me, r1, c1, r2, c2)
		End Function

		Public Function GetCellCheck(ByVal row As Integer, ByVal col As Integer) As CheckEnum
			Dim gc As GridCell = CellAt(row, col, False)
			Return If(gc Is Nothing, CheckEnum.None, gc.Check)
		End Function

		Public Sub SetCellImage(ByVal row As Integer, ByVal col As Integer, ByVal newImage As Image)
			CellAt(row, col, True).Image = newImage
			Invalidate()
		End Sub

		''' <summary>Clears content, style and/or user data of a block of cells.</summary>
		Public Sub Clear(ByVal clearFlags As ClearFlags, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
			For r As Integer = Math.Max(0, Math.Min(r1, r2)) To Math.Min(mRows.Count - 1, Math.Max(r1, r2))
				For c As Integer = Math.Max(0, Math.Min(c1, c2)) To Math.Min(mCols.Count - 1, Math.Max(c1, c2))
					Dim gc As GridCell = CellAt(r, c, False)
					If gc Is Nothing Then Continue For
					If (clearFlags And ClearFlags.Content) <> 0 Then gc.Data = Nothing
					If (clearFlags And ClearFlags.All) = ClearFlags.All Then
						gc.Image = Nothing
						gc.Check = CheckEnum.None
					End If
					If (clearFlags And ClearFlags.Style) <> 0 Then gc.Style = Nothing
					If (clearFlags And ClearFlags.UserData) <> 0 Then gc.UserData = Nothing
				Next
			Next
			Invalidate()
		End Sub

		''' <summary>Adds a row at the end, its cells filled from the tab-separated item from column 0.</summary>
		Public Function AddItem(ByVal item As String) As Row
			Return AddItem(item, mRows.Count)
		End Function

		''' <summary>Inserts a row at index, its cells filled from the tab-separated item from column 0.</summary>
		Public Function AddItem(ByVal item As String, ByVal index As Integer) As Row
			If index < 0 OrElse index > mRows.Count Then Throw New IndexOutOfRangeException("行のインデックスが範囲外です。")
			Dim r As Row = DirectCast(mRows.NewItem(), Row)
			mRows.Insert(index, r)
			If index <= mRow AndAlso mRow >= 0 Then
				mRow += 1
				If mRowSel >= 0 Then mRowSel += 1
			End If
			If item IsNot Nothing AndAlso item.Length > 0 Then
				Dim parts As String() = item.Split(ControlChars.Tab)
				For c As Integer = 0 To Math.Min(parts.Length, mCols.Count) - 1
					r.GetCell(mCols(c), True).Data = parts(c)
				Next
			End If
			Return r
		End Function

		Public Sub RemoveItem(ByVal index As Integer)
			If index < 0 OrElse index >= mRows.Count Then Throw New IndexOutOfRangeException("行のインデックスが範囲外です。")
			If IsEditing AndAlso mEditRow = index Then CancelEditing()
			Dim oldRange As CellRange = CursorRange
			mRows.RemoveAt(index)
			If mRow > index Then
				mRow -= 1
				If mRowSel > index Then mRowSel -= 1
			End If
			ClampCursor(oldRange, True)
		End Sub

		''' <summary>First row from rowStart whose cell in col matches the text (-1 when none).</summary>
		Public Function FindRow(ByVal strFind As String, ByVal rowStart As Integer, ByVal col As Integer, ByVal caseSensitive As Boolean, ByVal fullMatch As Boolean, ByVal wrap As Boolean) As Integer
			If strFind Is Nothing Then strFind = ""
			If col < 0 OrElse col >= mCols.Count Then Return -1
			Dim n As Integer = mRows.Count
			If rowStart < 0 Then rowStart = 0
			Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
			Dim last As Integer = If(wrap, rowStart + n - 1, n - 1)
			For k As Integer = rowStart To last
				Dim r As Integer = k Mod n
				If wrap AndAlso k >= n AndAlso r < mRows.Fixed Then Continue For
				Dim gc As GridCell = CellAt(r, col, False)
				Dim s As String = If(gc Is Nothing OrElse gc.Data Is Nothing, "", Convert.ToString(gc.Data))
				If fullMatch Then
					If String.Equals(s, strFind, cmp) Then Return r
				Else
					If s.StartsWith(strFind, cmp) Then Return r
				End If
			Next
			Return -1
		End Function

		''' <summary>Text of a block: cells separated by tabs, rows by carriage returns.</summary>
		Friend Function GetClip(ByVal rg As CellRange) As String
			Dim sb As New System.Text.StringBuilder
			For r As Integer = rg.TopRow To rg.BottomRow
				If r > rg.TopRow Then sb.Append(vbCr)
				For c As Integer = rg.LeftCol To rg.RightCol
					If c > rg.LeftCol Then sb.Append(vbTab)
					If r >= 0 AndAlso r < mRows.Count AndAlso c >= 0 AndAlso c < mCols.Count Then
						Dim gc As GridCell = CellAt(r, c, False)
						If gc IsNot Nothing AndAlso gc.Data IsNot Nothing Then sb.Append(Convert.ToString(gc.Data))
					End If
				Next
			Next
			Return sb.ToString()
		End Function

		Friend Sub SetClip(ByVal rg As CellRange, ByVal value As String)
			If value Is Nothing Then value = ""
			Dim lines As String() = value.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(ControlChars.Cr)
			For i As Integer = 0 To lines.Length - 1
				Dim r As Integer = rg.TopRow + i
				If r > rg.BottomRow OrElse r >= mRows.Count Then Exit For
				Dim parts As String() = lines(i).Split(ControlChars.Tab)
				For j As Integer = 0 To parts.Length - 1
					Dim c As Integer = rg.LeftCol + j
					If c > rg.RightCol OrElse c >= mCols.Count Then Exit For
					SetData(r, c, parts(j))
				Next
			Next
		End Sub

		''' <summary>Text of the selection (cells by tabs, rows by carriage returns); setting pastes it there.</summary>
		Public Property Clip As String
			Get
				If mRow < 0 OrElse mCol < 0 Then Return ""
				Return GetClip(Selection)
			End Get
			Set(ByVal value As String)
				If mRow < 0 OrElse mCol < 0 Then Return
				Dim rg As CellRange = Selection
				If rg.IsSingleCell Then rg = New CellRange(Me, rg.r1, rg.c1, mRows.Count - 1, mCols.Count - 1)
				SetClip(rg, value)
			End Set
		End Property
#End Region

#Region "Styles of cells"
		''' <summary>The style the cell is drawn with (base style, column alignment, cell style), selection left out.</summary>
		Public Function GetCellStyleDisplay(ByVal row As Integer, ByVal col As Integer) As CellStyle
			Return BuildDisplayStyle(row, col, False)
		End Function

		Private Function BuildDisplayStyle(ByVal row As Integer, ByVal col As Integer, ByVal withSelection As Boolean) As CellStyle
			Dim isFixed As Boolean = row < mRows.Fixed OrElse col < mCols.Fixed
			Dim s As CellStyle = If(isFixed, mStyles.Fixed, mStyles.Normal).Resolved()
			If Not isFixed Then
				If (row < mRows.Fixed + mRows.Frozen OrElse col < mCols.Fixed + mCols.Frozen) AndAlso mStyles.Frozen.Defines Then mStyles.Frozen.ApplyTo(s)
				If mStyles.Alternate.Defines AndAlso ((row - mRows.Fixed) Mod 2) = 1 Then mStyles.Alternate.ApplyTo(s)
			End If
			If col >= 0 AndAlso col < mCols.Count Then
				Dim c As Column = mCols(col)
				If row < mRows.Fixed Then
					If c.TextAlignFixedSet Then s.TextAlign = c.TextAlignFixed
				ElseIf c.TextAlignSet Then
					s.TextAlign = c.TextAlign
				End If
			End If
			Dim gc As GridCell = CellAt(row, col, False)
			If gc IsNot Nothing AndAlso gc.Style IsNot Nothing Then ApplyWithParents(gc.Style, s)
			If withSelection AndAlso Not isFixed Then
				Select Case SelectedState(row, col)
					Case 1 : mStyles.Highlight.ApplyTo(s)
					Case 2 : mStyles.Focus.ApplyTo(s)
				End Select
			End If
			Return s
		End Function

		''' <summary>Applies a style and the custom styles it is based on (not the built-in base styles).</summary>
		Private Sub ApplyWithParents(ByVal style As CellStyle, ByVal target As CellStyle)
			If style.Parent IsNot Nothing AndAlso style.Parent IsNot mStyles.Normal AndAlso style.Parent IsNot mStyles.Fixed Then ApplyWithParents(style.Parent, target)
			style.ApplyTo(target)
		End Sub

		''' <summary>0 not selected, 1 highlighted, 2 the cursor cell (drawn with Focus).</summary>
		Private Function SelectedState(ByVal row As Integer, ByVal col As Integer) As Integer
			If mRow < 0 OrElse mCol < 0 OrElse mHighLight = HighLightEnum.Never Then Return 0
			If mHighLight = HighLightEnum.WithFocus AndAlso Not ContainsFocus Then Return 0
			Dim rg As CellRange = Selection
			If Not rg.Contains(row, col) Then Return 0
			Select Case mSelectionMode
				Case SelectionModeEnum.Row, SelectionModeEnum.RowRange, SelectionModeEnum.ListBox
					Return 1
			End Select
			If row = mRow AndAlso col = mCol Then Return 2
			Return 1
		End Function
#End Region

#Region "Layout"
		Friend ReadOnly Property FixedRowCount As Integer
			Get
				Return Math.Min(mRows.Count, mRows.Fixed + mRows.Frozen)
			End Get
		End Property

		Friend ReadOnly Property FixedColCount As Integer
			Get
				Return Math.Min(mCols.Count, mCols.Fixed + mCols.Frozen)
			End Get
		End Property

		''' <summary>Row or column count changed.</summary>
		Friend Sub CountChanged()
			If mInit = 0 AndAlso mRows IsNot Nothing AndAlso mCols IsNot Nothing Then
				If IsEditing AndAlso (mEditRow >= mRows.Count OrElse mEditCol >= mCols.Count) Then CancelEditing()
				ClampCursor(CursorRange, True)
			End If
			LayoutChanged()
		End Sub

		''' <summary>Sizes, visibility or order changed.</summary>
		Friend Sub LayoutChanged()
			mRowPos = Nothing
			mColPos = Nothing
			If mInit > 0 OrElse mUpdate > 0 OrElse mRows Is Nothing OrElse mCols Is Nothing Then Return
			UpdateScrollBars()
			PlaceEditor()
			Invalidate()
		End Sub

		Private Function RowPos() As Integer()
			If mRowPos Is Nothing Then mRowPos = Positions(mRows)
			Return mRowPos
		End Function

		Private Function ColPos() As Integer()
			If mColPos Is Nothing Then mColPos = Positions(mCols)
			Return mColPos
		End Function

		Private Shared Function Positions(ByVal list As RowColCollection) As Integer()
			Dim p(list.Count) As Integer
			For i As Integer = 0 To list.Count - 1
				p(i + 1) = p(i) + If(list.Items(i).Visible, list.ItemSize(i), 0)
			Next
			Return p
		End Function

		''' <summary>Left edge of a column in grid coordinates.</summary>
		Friend Function ColLeft(ByVal col As Integer) As Integer
			Dim p As Integer() = ColPos()
			Return p(Math.Max(0, Math.Min(col, p.Length - 1)))
		End Function

		''' <summary>The part of the client area that shows cells.</summary>
		Private ReadOnly Property ViewRect As Rectangle
			Get
				Dim w As Integer = ClientSize.Width - If(mVScroll.Visible, mVScroll.Width, 0)
				Dim h As Integer = ClientSize.Height - If(mHScroll.Visible, mHScroll.Height, 0)
				Return New Rectangle(0, 0, Math.Max(0, w), Math.Max(0, h))
			End Get
		End Property

		Private Function MaxScrollY() As Integer
			Return Math.Max(0, RowPos()(mRows.Count) - ViewRect.Height)
		End Function

		Private Function MaxScrollX() As Integer
			Return Math.Max(0, ColPos()(mCols.Count) - ViewRect.Width)
		End Function

		Private Sub UpdateScrollBars()
			If mInScrollBars Then Return
			mInScrollBars = True
			Try
				Dim totalW As Integer = ColPos()(mCols.Count)
				Dim totalH As Integer = RowPos()(mRows.Count)
				Dim cw As Integer = ClientSize.Width
				Dim ch As Integer = ClientSize.Height
				Dim allowV As Boolean = (mScrollBars And ScrollBars.Vertical) <> 0
				Dim allowH As Boolean = (mScrollBars And ScrollBars.Horizontal) <> 0
				Dim sbw As Integer = SystemInformation.VerticalScrollBarWidth
				Dim sbh As Integer = SystemInformation.HorizontalScrollBarHeight
				Dim needV As Boolean = allowV AndAlso totalH > ch
				Dim needH As Boolean = allowH AndAlso totalW > cw - If(needV, sbw, 0)
				If needH AndAlso Not needV Then needV = allowV AndAlso totalH > ch - sbh
				mVScroll.Visible = needV
				mHScroll.Visible = needH
				If needV Then mVScroll.SetBounds(cw - sbw, 0, sbw, ch - If(needH, sbh, 0))
				If needH Then mHScroll.SetBounds(0, ch - sbh, cw - If(needV, sbw, 0), sbh)
				Dim view As Rectangle = ViewRect
				Dim oldRange As CellRange = VisibleRange
				Dim changed As Boolean = False
				Dim sy As Integer = Math.Max(0, Math.Min(mScrollY, MaxScrollY()))
				Dim sx As Integer = Math.Max(0, Math.Min(mScrollX, MaxScrollX()))
				If sy <> mScrollY OrElse sx <> mScrollX Then
					mScrollY = sy : mScrollX = sx : changed = True
				End If
				SetBar(mVScroll, totalH - RowPos()(FixedRowCount), view.Height - RowPos()(FixedRowCount), mScrollY, mRows.DefaultSize)
				SetBar(mHScroll, totalW - ColPos()(FixedColCount), view.Width - ColPos()(FixedColCount), mScrollX, mCols.DefaultSize)
				If changed Then RaiseAfterScroll(oldRange)
			Finally
				mInScrollBars = False
			End Try
		End Sub

		Private Shared Sub SetBar(ByVal bar As ScrollBar, ByVal content As Integer, ByVal page As Integer, ByVal value As Integer, ByVal small As Integer)
			page = Math.Max(1, page)
			content = Math.Max(1, content)
			bar.Minimum = 0
			bar.Maximum = Math.Max(0, content - 1)
			bar.LargeChange = Math.Min(page, content)
			bar.SmallChange = Math.Max(1, small)
			bar.Value = Math.Max(0, Math.Min(value, bar.Maximum))
		End Sub

		Private Sub ScrollBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
			If mInScrollBars Then Return
			If sender Is mVScroll Then
				ScrollTo(mScrollX, mVScroll.Value)
			Else
				ScrollTo(mHScroll.Value, mScrollY)
			End If
		End Sub

		Private Sub ScrollTo(ByVal x As Integer, ByVal y As Integer)
			x = Math.Max(0, Math.Min(x, MaxScrollX()))
			y = Math.Max(0, Math.Min(y, MaxScrollY()))
			If x = mScrollX AndAlso y = mScrollY Then Return
			Dim oldRange As CellRange = VisibleRange
			mScrollX = x
			mScrollY = y
			mInScrollBars = True
			Try
				If mVScroll.Visible Then mVScroll.Value = Math.Max(0, Math.Min(y, mVScroll.Maximum))
				If mHScroll.Visible Then mHScroll.Value = Math.Max(0, Math.Min(x, mHScroll.Maximum))
			Finally
				mInScrollBars = False
			End Try
			PlaceEditor()
			Invalidate()
			RaiseAfterScroll(oldRange)
		End Sub

		Private Sub RaiseAfterScroll(ByVal oldRange As CellRange)
			If mInit > 0 Then Return
			RaiseEvent AfterScroll(Me, New RangeEventArgs(oldRange, VisibleRange))
		End Sub

		Private ReadOnly Property VisibleRange As CellRange
			Get
				Return New CellRange(Me, TopRow, LeftCol, BottomRow, RightCol)
			End Get
		End Property

		Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
			MyBase.OnLayout(levent)
			If mRows IsNot Nothing AndAlso mInit = 0 Then
				UpdateScrollBars()
				PlaceEditor()
			End If
		End Sub

		Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
			MyBase.OnSizeChanged(e)
			If mRows IsNot Nothing AndAlso mInit = 0 Then
				UpdateScrollBars()
				PlaceEditor()
				Invalidate()
			End If
		End Sub

		''' <summary>Top of a row on screen (scrolled unless fixed or frozen).</summary>
		Private Function RowY(ByVal row As Integer) As Integer
			Dim p As Integer() = RowPos()
			Return If(row < FixedRowCount, p(row), p(row) - mScrollY)
		End Function

		Private Function ColX(ByVal col As Integer) As Integer
			Dim p As Integer() = ColPos()
			Return If(col < FixedColCount, p(col), p(col) - mScrollX)
		End Function

		''' <summary>Width of a column on screen; ExtendLastCol widens the last visible column that has a width to the edge.</summary>
		Private Function ColW(ByVal col As Integer) As Integer
			If Not mCols(col).Visible Then Return 0
			Dim w As Integer = mCols.ItemSize(col)
			If mExtendLastCol AndAlso col = LastVisibleCol() Then
				Dim right As Integer = ColX(col) + w
				If right < ViewRect.Width Then w += ViewRect.Width - right
			End If
			Return w
		End Function

		Private Function RowH(ByVal row As Integer) As Integer
			Return If(mRows(row).Visible, mRows.ItemSize(row), 0)
		End Function

		Private Function LastVisibleCol() As Integer
			For c As Integer = mCols.Count - 1 To 0 Step -1
				If mCols(c).Visible AndAlso mCols.ItemSize(c) > 0 Then Return c
			Next
			Return -1
		End Function

		''' <summary>Screen rectangle of one cell.</summary>
		Private Function CellRect(ByVal row As Integer, ByVal col As Integer) As Rectangle
			Return New Rectangle(ColX(col), RowY(row), ColW(col), RowH(row))
		End Function

		''' <summary>Screen rectangle of a block of cells (rows and columns in one scrolling region).</summary>
		Private Function RangeRect(ByVal rg As CellRange) As Rectangle
			Dim x As Integer = ColX(rg.LeftCol)
			Dim y As Integer = RowY(rg.TopRow)
			Dim r As Integer = ColX(rg.RightCol) + ColW(rg.RightCol)
			Dim b As Integer = RowY(rg.BottomRow) + RowH(rg.BottomRow)
			Return New Rectangle(x, y, r - x, b - y)
		End Function

		''' <summary>Row at a screen y (-1 when none).</summary>
		Private Function HitRow(ByVal y As Integer) As Integer
			If y < 0 OrElse y >= ViewRect.Height Then Return -1
			Dim p As Integer() = RowPos()
			Dim fr As Integer = FixedRowCount
			If y < p(fr) Then
				For r As Integer = 0 To fr - 1
					If mRows(r).Visible AndAlso y >= p(r) AndAlso y < p(r + 1) Then Return r
				Next
				Return -1
			End If
			Dim gy As Integer = y + mScrollY
			For r As Integer = fr To mRows.Count - 1
				If gy < p(r + 1) Then Return If(gy >= p(r) AndAlso p(r + 1) > p(r), r, -1)
			Next
			Return -1
		End Function

		Private Function HitCol(ByVal x As Integer) As Integer
			If x < 0 OrElse x >= ViewRect.Width Then Return -1
			For c As Integer = 0 To mCols.Count - 1
				If Not mCols(c).Visible Then Continue For
				If c >= FixedColCount AndAlso ColX(c) + ColW(c) <= ColPos()(FixedColCount) Then Continue For
				Dim cx As Integer = ColX(c)
				If x >= cx AndAlso x < cx + ColW(c) Then Return c
			Next
			Return -1
		End Function

		''' <summary>First scrollable row shown at the top; setting scrolls it there.</summary>
		Public Property TopRow As Integer
			Get
				Dim p As Integer() = RowPos()
				Dim fr As Integer = FixedRowCount
				For r As Integer = fr To mRows.Count - 1
					If p(r + 1) - mScrollY > p(fr) Then Return r
				Next
				Return Math.Max(fr, mRows.Count - 1)
			End Get
			Set(ByVal value As Integer)
				If value < FixedRowCount OrElse value >= mRows.Count Then value = Math.Max(0, Math.Min(value, mRows.Count - 1))
				ScrollTo(mScrollX, RowPos()(value) - RowPos()(FixedRowCount))
			End Set
		End Property

		''' <summary>Last row at least partly shown.</summary>
		Public ReadOnly Property BottomRow As Integer
			Get
				Dim p As Integer() = RowPos()
				Dim h As Integer = ViewRect.Height
				Dim last As Integer = -1
				For r As Integer = TopRow To mRows.Count - 1
					If p(r) - mScrollY >= h Then Exit For
					last = r
				Next
				Return If(last < 0, TopRow, last)
			End Get
		End Property

		Friend ReadOnly Property LeftCol As Integer
			Get
				Dim p As Integer() = ColPos()
				Dim fc As Integer = FixedColCount
				For c As Integer = fc To mCols.Count - 1
					If p(c + 1) - mScrollX > p(fc) Then Return c
				Next
				Return Math.Max(fc, mCols.Count - 1)
			End Get
		End Property

		Friend ReadOnly Property RightCol As Integer
			Get
				Dim p As Integer() = ColPos()
				Dim w As Integer = ViewRect.Width
				Dim last As Integer = -1
				For c As Integer = LeftCol To mCols.Count - 1
					If p(c) - mScrollX >= w Then Exit For
					last = c
				Next
				Return If(last < 0, LeftCol, last)
			End Get
		End Property

		''' <summary>Scroll offset as a point with zero or negative coordinates.</summary>
		Public Property ScrollPosition As Point
			Get
				Return New Point(-mScrollX, -mScrollY)
			End Get
			Set(ByVal value As Point)
				ScrollTo(-value.X, -value.Y)
			End Set
		End Property

		''' <summary>Scrolls so that the cell is in view.</summary>
		Public Sub ShowCell(ByVal row As Integer, ByVal col As Integer)
			Dim x As Integer = mScrollX
			Dim y As Integer = mScrollY
			Dim view As Rectangle = ViewRect
			If row >= FixedRowCount AndAlso row < mRows.Count Then
				Dim p As Integer() = RowPos()
				Dim top As Integer = p(row) - p(FixedRowCount)
				Dim page As Integer = view.Height - p(FixedRowCount)
				If top < y Then
					y = top
				ElseIf p(row + 1) - p(FixedRowCount) > y + page Then
					y = Math.Min(top, p(row + 1) - p(FixedRowCount) - page)
				End If
			End If
			If col >= FixedColCount AndAlso col < mCols.Count Then
				Dim p As Integer() = ColPos()
				Dim left As Integer = p(col) - p(FixedColCount)
				Dim page As Integer = view.Width - p(FixedColCount)
				If left < x Then
					x = left
				ElseIf p(col + 1) - p(FixedColCount) > x + page Then
					x = Math.Min(left, p(col + 1) - p(FixedColCount) - page)
				End If
			End If
			ScrollTo(x, y)
		End Sub

		Public Sub BeginUpdate()
			mUpdate += 1
		End Sub

		Public Sub EndUpdate()
			If mUpdate > 0 Then mUpdate -= 1
			If mUpdate = 0 Then LayoutChanged()
		End Sub
#End Region

#Region "Sizes"
		Public Sub AutoSizeCol(ByVal col As Integer)
			If col < 0 OrElse col >= mCols.Count Then Return
			Dim w As Integer = 0
			Using g As Graphics = CreateGraphics()
				For r As Integer = 0 To mRows.Count - 1
					If Not mRows(r).Visible Then Continue For
					Dim t As String = CellText(r, col)
					If t.Length = 0 Then Continue For
					Dim s As CellStyle = BuildDisplayStyle(r, col, False)
					w = Math.Max(w, CInt(Math.Ceiling(g.MeasureString(t, s.Font).Width)) + 4)
				Next
			End Using
			If w > 0 Then
				mCols(col).Width = Math.Max(w, mCols.MinSize)
			End If
		End Sub

		Public Sub AutoSizeRow(ByVal row As Integer)
			If row < 0 OrElse row >= mRows.Count Then Return
			Using g As Graphics = CreateGraphics()
				SizeRow(g, row, 0)
			End Using
		End Sub

		Public Sub AutoSizeRows(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal extraSpace As Integer, ByVal flags As AutoSizeFlags)
			Using g As Graphics = CreateGraphics()
				For r As Integer = Math.Max(0, Math.Min(row1, row2)) To Math.Min(mRows.Count - 1, Math.Max(row1, row2))
					If (flags And AutoSizeFlags.IgnoreHidden) <> 0 AndAlso Not mRows(r).Visible Then Continue For
					SizeRow(g, r, extraSpace, Math.Min(col1, col2), Math.Max(col1, col2))
				Next
			End Using
		End Sub

		Private Sub SizeRow(ByVal g As Graphics, ByVal row As Integer, ByVal extra As Integer, Optional ByVal c1 As Integer = 0, Optional ByVal c2 As Integer = Integer.MaxValue)
			Dim h As Integer = 0
			For c As Integer = Math.Max(0, c1) To Math.Min(mCols.Count - 1, c2)
				' Text wraps at the width the column shows (ExtendLastCol included); a column of no width shows nothing.
				Dim w As Integer = ColW(c)
				If w <= 0 Then Continue For
				Dim t As String = CellText(row, c)
				Dim s As CellStyle = BuildDisplayStyle(row, c, False)
				Dim sz As SizeF
				If s.WordWrap Then
					sz = g.MeasureString(If(t.Length = 0, "X", t), s.Font, Math.Max(1, w - 4))
				Else
					sz = g.MeasureString(If(t.Length = 0, "X", t), s.Font)
				End If
				h = Math.Max(h, CInt(Math.Ceiling(sz.Height)) + 2)
			Next
			If h > 0 Then mRows(row).Height = h + extra
		End Sub
#End Region

#Region "Cursor and selection"
		Public Property Row As Integer
			Get
				Return mRow
			End Get
			Set(ByVal value As Integer)
				If value < -1 OrElse value >= mRows.Count Then Throw New IndexOutOfRangeException("行のインデックスが範囲外です。")
				MoveCursor(value, mCol, value, mCol, False)
			End Set
		End Property

		Public Property Col As Integer
			Get
				Return mCol
			End Get
			Set(ByVal value As Integer)
				If value < -1 OrElse value >= mCols.Count Then Throw New IndexOutOfRangeException("列のインデックスが範囲外です。")
				MoveCursor(mRow, value, mRow, value, False)
			End Set
		End Property

		''' <summary>The text of the cursor cell ("" with no cursor); setting it sets that cell's data.</summary>
		Public Overrides Property Text As String
			Get
				If mRows Is Nothing OrElse mRow < 0 OrElse mCol < 0 OrElse mRow >= mRows.Count OrElse mCol >= mCols.Count Then Return ""
				Return CellText(mRow, mCol)
			End Get
			Set(ByVal value As String)
				If mRows Is Nothing OrElse mRow < 0 OrElse mCol < 0 OrElse mRow >= mRows.Count OrElse mCol >= mCols.Count Then Return
				SetData(mRow, mCol, value)
			End Set
		End Property

		Public Property RowSel As Integer
			Get
				Return mRowSel
			End Get
			Set(ByVal value As Integer)
				If value < -1 OrElse value >= mRows.Count Then Throw New IndexOutOfRangeException("行のインデックスが範囲外です。")
				MoveCursor(mRow, mCol, value, mColSel, False)
			End Set
		End Property

		Public Property ColSel As Integer
			Get
				Return mColSel
			End Get
			Set(ByVal value As Integer)
				If value < -1 OrElse value >= mCols.Count Then Throw New IndexOutOfRangeException("列のインデックスが範囲外です。")
				MoveCursor(mRow, mCol, mRowSel, value, False)
			End Set
		End Property

		''' <summary>The selected block; in row selection modes it spans the scrollable columns.</summary>
		Public ReadOnly Property Selection As CellRange
			Get
				Select Case mSelectionMode
					Case SelectionModeEnum.Row, SelectionModeEnum.ListBox
						Return New CellRange(Me, mRow, mCols.Fixed, mRow, mCols.Count - 1)
					Case SelectionModeEnum.RowRange
						Return New CellRange(Me, mRow, mCols.Fixed, mRowSel, mCols.Count - 1)
					Case SelectionModeEnum.Column
						Return New CellRange(Me, mRows.Fixed, mCol, mRows.Count - 1, mCol)
					Case SelectionModeEnum.ColumnRange
						Return New CellRange(Me, mRows.Fixed, mCol, mRows.Count - 1, mColSel)
					Case SelectionModeEnum.Cell
						Return New CellRange(Me, mRow, mCol, mRow, mCol)
				End Select
				Return New CellRange(Me, mRow, mCol, mRowSel, mColSel)
			End Get
		End Property

		''' <summary>Puts the cursor on the cell and scrolls it into view.</summary>
		Public Overloads Sub [Select](ByVal row As Integer, ByVal col As Integer)
			If row < -1 OrElse row >= mRows.Count OrElse col < -1 OrElse col >= mCols.Count Then Throw New IndexOutOfRangeException("セルのインデックスが範囲外です。")
			MoveCursor(row, col, row, col, True)
		End Sub

		''' <summary>Moves cursor and selection end; raises RowColChange and AfterRowColChange when the cursor moved.</summary>
		Private Sub MoveCursor(ByVal row As Integer, ByVal col As Integer, ByVal rowSel As Integer, ByVal colSel As Integer, ByVal show As Boolean)
			If mSelectionMode = SelectionModeEnum.Cell OrElse mSelectionMode = SelectionModeEnum.Row OrElse mSelectionMode = SelectionModeEnum.ListBox Then
				rowSel = row : colSel = col
			End If
			' Only RowColChange and AfterRowColChange are raised here, and a change of the
			' selection alone raises nothing. C1FlexGrid also raises BeforeRowColChange, which can
			' cancel the move, and the selection events BeforeSelChange, SelChange and
			' AfterSelChange.
			If row = mRow AndAlso col = mCol Then
				If rowSel <> mRowSel OrElse colSel <> mColSel Then
					mRowSel = rowSel : mColSel = colSel
					Invalidate()
				End If
				If show Then ShowCell(row, col)
				Return
			End If
			If IsEditing AndAlso Not FinishEditing() Then Return
			Dim oldRange As CellRange = CursorRange
			mRow = row : mCol = col : mRowSel = rowSel : mColSel = colSel
			mCursorDefault = False
			If show Then ShowCell(row, col)
			Invalidate()
			If mInit = 0 Then
				RaiseEvent RowColChange(Me, EventArgs.Empty)
				RaiseEvent AfterRowColChange(Me, New RangeEventArgs(oldRange, CursorRange))
			End If
		End Sub

		Private ReadOnly Property CursorRange As CellRange
			Get
				Return New CellRange(Me, mRow, mCol, mRow, mCol)
			End Get
		End Property

		''' <summary>Keeps the cursor inside the grid after rows or columns went away.</summary>
		Private Sub ClampCursor(ByVal oldRange As CellRange, ByVal raise As Boolean)
			Dim r As Integer = mRow
			Dim c As Integer = mCol
			' 範囲外になったときだけ最後の行（列）へ。それが固定部分なら -1
			If r >= mRows.Count Then r = If(mRows.Count - 1 < mRows.Fixed, -1, mRows.Count - 1)
			If c >= mCols.Count Then c = If(mCols.Count - 1 < mCols.Fixed, -1, mCols.Count - 1)
			If mRowSel >= mRows.Count Then mRowSel = r
			If mColSel >= mCols.Count Then mColSel = c
			If r <> mRow OrElse c <> mCol Then
				mRow = r : mCol = c
				If mRowSel < 0 OrElse r < 0 Then mRowSel = r
				If mColSel < 0 OrElse c < 0 Then mColSel = c
				mCursorDefault = False
				If raise AndAlso mInit = 0 Then
					RaiseEvent RowColChange(Me, EventArgs.Empty)
					RaiseEvent AfterRowColChange(Me, New RangeEventArgs(oldRange, CursorRange))
				End If
			End If
		End Sub

		''' <summary>Row under the mouse (-1 when none).</summary>
		Public ReadOnly Property MouseRow As Integer
			Get
				Return mMouseRow
			End Get
		End Property
#End Region

#Region "Editing"
		''' <summary>The active editor, Nothing when no cell is being edited.</summary>
		Public ReadOnly Property Editor As Control
			Get
				Return mEditor
			End Get
		End Property

		Private ReadOnly Property IsEditing As Boolean
			Get
				Return mEditor IsNot Nothing
			End Get
		End Property

		''' <summary>Starts editing the cursor cell: BeforeEdit, StartEdit (both can cancel), then the editor.</summary>
		Public Function StartEditing() As Boolean
			Return BeginEdit(Nothing)
		End Function

		Private Function BeginEdit(ByVal firstChar As String) As Boolean
			If IsEditing Then Return True
			If Not AllowEditing Then Return False
			Dim row As Integer = mRow
			Dim col As Integer = mCol
			If row < mRows.Fixed OrElse row >= mRows.Count OrElse col < mCols.Fixed OrElse col >= mCols.Count Then Return False
			Dim e As New RowColEventArgs(row, col)
			RaiseEvent BeforeEdit(Me, e)
			If e.Cancel Then Return False
			e = New RowColEventArgs(row, col)
			RaiseEvent StartEdit(Me, e)
			If e.Cancel Then Return False
			If GetCellCheck(row, col) = CheckEnum.Checked OrElse GetCellCheck(row, col) = CheckEnum.Unchecked Then
				ToggleCheck(row, col)
				Return False
			End If
			ShowCell(row, col)
			Dim text As String = CellText(row, col)
			Dim es As CellStyle = mStyles.Editor
			Dim list As String = If(ComboList, "")
			Dim ed As Control
			' A ComboList of "..." gives a plain text box here, with no button. In C1FlexGrid it
			' shows an ellipsis button beside the cell that raises CellButtonClick.
			If list.Length > 0 AndAlso list <> "..." Then
				Dim cb As New GridComboBox
				Dim editable As Boolean = list.StartsWith("|")
				cb.DropDownStyle = If(editable, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
				For Each it As String In list.Split("|"c)
					If it.Length > 0 Then cb.Items.Add(it)
				Next
				Dim i As Integer = cb.Items.IndexOf(text)
				If i >= 0 Then cb.SelectedIndex = i Else If editable Then cb.Text = text
				ed = cb
			Else
				Dim tb As New GridTextBox
				tb.BorderStyle = System.Windows.Forms.BorderStyle.None
				tb.Multiline = False
				tb.Text = text
				ed = tb
			End If
			ed.Font = BuildDisplayStyle(row, col, False).Font
			ed.BackColor = es.BackColor
			ed.ForeColor = es.ForeColor
			ed.ImeMode = ImeMode
			mEditRow = row
			mEditCol = col
			mEditor = ed
			AddHandler ed.KeyDown, AddressOf Editor_KeyDown
			AddHandler ed.KeyPress, AddressOf Editor_KeyPress
			AddHandler ed.Leave, AddressOf Editor_Leave
			AddHandler ed.Validating, AddressOf Editor_Validating
			PlaceEditor()
			Controls.Add(ed)
			ed.Focus()
			Dim t As TextBox = TryCast(ed, TextBox)
			If t IsNot Nothing Then
				If firstChar IsNot Nothing Then
					t.Text = firstChar
					t.SelectionStart = t.Text.Length
				Else
					t.SelectAll()
				End If
			ElseIf firstChar IsNot Nothing Then
				Dim cb As ComboBox = DirectCast(ed, ComboBox)
				For i As Integer = 0 To cb.Items.Count - 1
					If cb.Items(i).ToString().StartsWith(firstChar, StringComparison.OrdinalIgnoreCase) Then cb.SelectedIndex = i : Exit For
				Next
			End If
			Return True
		End Function

		''' <summary>Ends editing: ValidateEdit (can cancel, editing then goes on), stores the text, AfterEdit.</summary>
		Public Function FinishEditing() As Boolean
			If Not IsEditing Then Return True
			If mFinishing Then Return False
			mFinishing = True
			Try
				Dim row As Integer = mEditRow
				Dim col As Integer = mEditCol
				Dim v As New ValidateEditEventArgs(row, col)
				RaiseEvent ValidateEdit(Me, v)
				If v.Cancel Then
					If mEditor IsNot Nothing Then mEditor.Focus()
					Return False
				End If
				' 文字が変わったときだけ格納する（数値などの元のデータを残す）
				If row < mRows.Count AndAlso col < mCols.Count AndAlso mEditor IsNot Nothing Then
					Dim newText As String = mEditor.Text
					If newText <> CellText(row, col) Then SetData(row, col, newText)
				End If
				RemoveEditor()
				RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
				Return True
			Finally
				mFinishing = False
			End Try
		End Function

		Private Sub CancelEditing()
			If IsEditing Then
				mFinishing = True
				Try
					RemoveEditor()
				Finally
					mFinishing = False
				End Try
			End If
		End Sub

		Private Sub RemoveEditor()
			Dim ed As Control = mEditor
			If ed Is Nothing Then Return
			mEditor = Nothing
			Dim hadFocus As Boolean = ed.ContainsFocus
			RemoveHandler ed.KeyDown, AddressOf Editor_KeyDown
			RemoveHandler ed.KeyPress, AddressOf Editor_KeyPress
			RemoveHandler ed.Leave, AddressOf Editor_Leave
			RemoveHandler ed.Validating, AddressOf Editor_Validating
			ed.Visible = False
			Controls.Remove(ed)
			' 自分のイベントの中から呼ばれることがあるので、破棄は後で
			If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf ed.Dispose)) Else ed.Dispose()
			If hadFocus Then Focus()
			Invalidate()
		End Sub

		Private Sub PlaceEditor()
			If mEditor Is Nothing OrElse mEditRow >= mRows.Count OrElse mEditCol >= mCols.Count Then Return
			Dim rc As Rectangle = RangeRect(GetMergedRange(mEditRow, mEditCol))
			rc.Intersect(ViewRect)
			If TypeOf mEditor Is TextBox Then
				Dim h As Integer = mEditor.PreferredSize.Height
				mEditor.SetBounds(rc.X + 2, rc.Y + Math.Max(0, (rc.Height - h) \ 2), Math.Max(1, rc.Width - 3), Math.Max(1, Math.Min(h, rc.Height - 1)))
			Else
				mEditor.SetBounds(rc.X, rc.Y, Math.Max(1, rc.Width), Math.Max(1, rc.Height))
			End If
		End Sub

		Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
			Select Case e.KeyCode
				Case Keys.Escape
					CancelEditing()
					e.Handled = True
				Case Keys.Return
					e.Handled = True
					e.SuppressKeyPress = True
					If FinishEditing() AndAlso KeyActionEnter = KeyActionEnum.MoveDown Then MoveBy(1, 0)
				Case Keys.Up, Keys.Down
					If TypeOf sender Is ComboBox AndAlso DirectCast(sender, ComboBox).DroppedDown Then Return
					If TypeOf sender Is ComboBox AndAlso Not e.Alt Then Return
					e.Handled = True
					If FinishEditing() Then MoveBy(If(e.KeyCode = Keys.Up, -1, 1), 0)
			End Select
		End Sub

		Private Sub Editor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
			If e.KeyChar = ControlChars.Cr OrElse e.KeyChar = ChrW(27) Then e.Handled = True
		End Sub

		Private Sub Editor_Validating(ByVal sender As Object, ByVal e As CancelEventArgs)
			If mFinishing OrElse sender IsNot mEditor Then Return
			If Not FinishEditing() Then e.Cancel = True
		End Sub

		Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
			If Not mFinishing AndAlso sender Is mEditor Then FinishEditing()
		End Sub

		''' <summary>Text editor that keeps Enter and Esc for the grid instead of the form's buttons.</summary>
		Private Class GridTextBox
			Inherits TextBox
			Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
				Select Case keyData And Keys.KeyCode
					Case Keys.Return, Keys.Escape
						Return True
				End Select
				Return MyBase.IsInputKey(keyData)
			End Function
		End Class

		Private Class GridComboBox
			Inherits ComboBox
			Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
				Select Case keyData And Keys.KeyCode
					Case Keys.Return, Keys.Escape
						Return True
				End Select
				Return MyBase.IsInputKey(keyData)
			End Function
		End Class

		''' <summary>Flips a check box cell (no editor, so no ValidateEdit) and raises AfterEdit.</summary>
		Private Sub ToggleCheck(ByVal row As Integer, ByVal col As Integer)
			Dim gc As GridCell = CellAt(row, col, True)
			gc.Check = If(gc.Check = CheckEnum.Checked, CheckEnum.Unchecked, CheckEnum.Checked)
			Invalidate()
			RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
		End Sub
#End Region

#Region "Merging"
		''' <summary>The merged block that holds the cell (the cell alone when it is not merged).</summary>
		Friend Function GetMergedRange(ByVal row As Integer, ByVal col As Integer) As CellRange
			Dim oneCell As New CellRange(Me, row, col, row, col)
			If row < 0 OrElse col < 0 OrElse row >= mRows.Count OrElse col >= mCols.Count Then Return oneCell
			Dim isFixed As Boolean = row < mRows.Fixed OrElse col < mCols.Fixed
			Dim mode As AllowMergingEnum = If(isFixed, AllowMergingFixed, mAllowMerging)
			Select Case mode
				Case AllowMergingEnum.None
					Return oneCell
				Case AllowMergingEnum.Custom
					For i As Integer = 0 To mMerged.Count - 1
						Dim rg As CellRange = mMerged(i)
						If rg.Contains(row, col) Then
							Return New CellRange(Me, Math.Max(0, rg.TopRow), Math.Max(0, rg.LeftCol), Math.Min(mRows.Count - 1, rg.BottomRow), Math.Min(mCols.Count - 1, rg.RightCol))
						End If
					Next
					Return oneCell
			End Select
			Dim text As String = CellText(row, col)
			If text.Length = 0 Then Return oneCell
			Dim rLo As Integer = If(row < mRows.Fixed, 0, If(row < FixedRowCount, mRows.Fixed, FixedRowCount))
			Dim rHi As Integer = If(row < mRows.Fixed, mRows.Fixed - 1, If(row < FixedRowCount, FixedRowCount - 1, mRows.Count - 1))
			Dim cLo As Integer = If(col < mCols.Fixed, 0, If(col < FixedColCount, mCols.Fixed, FixedColCount))
			Dim cHi As Integer = If(col < mCols.Fixed, mCols.Fixed - 1, If(col < FixedColCount, FixedColCount - 1, mCols.Count - 1))
			Dim restrictV As Boolean = mode = AllowMergingEnum.RestrictRows OrElse mode = AllowMergingEnum.RestrictAll
			Dim restrictH As Boolean = mode = AllowMergingEnum.RestrictCols OrElse mode = AllowMergingEnum.RestrictAll
			Dim nodes As Boolean = mode = AllowMergingEnum.Nodes
			' 横方向
			Dim ca As Integer = col, cb As Integer = col
			If nodes Then
				If mRows(row).IsNode Then
					While cb < cHi AndAlso CellText(row, cb + 1).Length = 0
						cb += 1
					End While
				End If
				Return New CellRange(Me, row, ca, row, cb)
			End If
			' 非表示の行・列は飛ばして隣の表示されたセルと比べる
			Dim k As Integer
			If mRows(row).AllowMerging Then
				k = NextShown(mCols, ca, -1, cLo, cHi)
				While k >= 0 AndAlso HMergeOK(row, k, ca, text, restrictH, rLo)
					ca = k
					k = NextShown(mCols, ca, -1, cLo, cHi)
				End While
				k = NextShown(mCols, cb, 1, cLo, cHi)
				While k >= 0 AndAlso HMergeOK(row, k, cb, text, restrictH, rLo)
					cb = k
					k = NextShown(mCols, cb, 1, cLo, cHi)
				End While
			End If
			' 縦方向 (範囲の表示された全列が縦の結合を許すとき)
			Dim ra As Integer = row, rb As Integer = row
			Dim allCols As Boolean = True
			For c As Integer = ca To cb
				If mCols(c).Visible AndAlso Not mCols(c).AllowMerging Then allCols = False : Exit For
			Next
			If allCols Then
				k = NextShown(mRows, ra, -1, rLo, rHi)
				While k >= 0 AndAlso VMergeBlockOK(k, ra, ca, cb, text, restrictV, cLo)
					ra = k
					k = NextShown(mRows, ra, -1, rLo, rHi)
				End While
				k = NextShown(mRows, rb, 1, rLo, rHi)
				While k >= 0 AndAlso VMergeBlockOK(k, rb, ca, cb, text, restrictV, cLo)
					rb = k
					k = NextShown(mRows, rb, 1, rLo, rHi)
				End While
			End If
			Return New CellRange(Me, ra, ca, rb, cb)
		End Function

		''' <summary>The next visible index from i in direction d within lo..hi, -1 when none.</summary>
		Private Shared Function NextShown(ByVal list As RowColCollection, ByVal i As Integer, ByVal d As Integer, ByVal lo As Integer, ByVal hi As Integer) As Integer
			i += d
			While i >= lo AndAlso i <= hi
				If list.Items(i).Visible Then Return i
				i += d
			End While
			Return -1
		End Function

		''' <summary>Can cell (row, col) join its neighbour (row, adj) in a horizontal merge.</summary>
		Private Function HMergeOK(ByVal row As Integer, ByVal col As Integer, ByVal adj As Integer, ByVal text As String, ByVal restrict As Boolean, ByVal rLo As Integer) As Boolean
			If CellText(row, col) <> text Then Return False
			If restrict AndAlso row > rLo Then
				' 上の行でも同じ2列が結合しているときだけ
				Return GetMergedRange(row - 1, adj).Contains(row - 1, col)
			End If
			Return True
		End Function

		''' <summary>Can row joins its neighbour adj in a vertical merge of columns ca to cb.</summary>
		Private Function VMergeBlockOK(ByVal row As Integer, ByVal adj As Integer, ByVal ca As Integer, ByVal cb As Integer, ByVal text As String, ByVal restrict As Boolean, ByVal cLo As Integer) As Boolean
			For c As Integer = ca To cb
				If mCols(c).Visible AndAlso CellText(row, c) <> text Then Return False
			Next
			If restrict AndAlso ca > cLo Then
				' 左の列でも同じ2行が結合しているときだけ
				Return GetMergedRange(adj, ca - 1).Contains(row, ca - 1)
			End If
			Return True
		End Function
#End Region

#Region "Painting"
		Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
			If mUpdate > 0 Then Return
			Dim g As Graphics = e.Graphics
			Dim view As Rectangle = ViewRect
			Using b As New SolidBrush(mStyles.EmptyArea.BackColor)
				g.FillRectangle(b, ClientRectangle)
			End Using
			If mRows.Count = 0 OrElse mCols.Count = 0 Then Return
			Dim fr As Integer = FixedRowCount
			Dim fc As Integer = FixedColCount
			Dim fixedH As Integer = RowPos()(fr)
			Dim fixedW As Integer = ColPos()(fc)
			' 4つの領域: スクロール部、固定行、固定列、左上
			PaintArea(g, Rectangle.Intersect(view, New Rectangle(fixedW, fixedH, view.Width - fixedW, view.Height - fixedH)), TopRow, mRows.Count - 1, LeftCol, mCols.Count - 1)
			PaintArea(g, Rectangle.Intersect(view, New Rectangle(fixedW, 0, view.Width - fixedW, fixedH)), 0, fr - 1, LeftCol, mCols.Count - 1)
			PaintArea(g, Rectangle.Intersect(view, New Rectangle(0, fixedH, fixedW, view.Height - fixedH)), TopRow, mRows.Count - 1, 0, fc - 1)
			PaintArea(g, Rectangle.Intersect(view, New Rectangle(0, 0, fixedW, fixedH)), 0, fr - 1, 0, fc - 1)
			' カーソルの枠
			If mFocusRect <> FocusRectEnum.None AndAlso Focused AndAlso Not IsEditing AndAlso mRow >= mRows.Fixed AndAlso mCol >= mCols.Fixed AndAlso mRow < mRows.Count AndAlso mCol < mCols.Count Then
				Dim rc As Rectangle = RangeRect(GetMergedRange(mRow, mCol))
				rc.Inflate(-1, -1)
				g.SetClip(view)
				If mFocusRect = FocusRectEnum.Light Then
					ControlPaint.DrawFocusRectangle(g, rc)
				Else
					Using p As New Pen(SystemColors.WindowText, If(mFocusRect = FocusRectEnum.Heavy, 2, 1))
						g.DrawRectangle(p, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
					End Using
				End If
				g.ResetClip()
			End If
			' 列幅変更中の線
			If mResizeCol >= 0 Then
				Dim x As Integer = ColX(mResizeCol) + mResizeSize
				g.DrawLine(Pens.Black, x, 0, x, view.Height)
			End If
		End Sub

		Private Sub PaintArea(ByVal g As Graphics, ByVal area As Rectangle, ByVal r1 As Integer, ByVal r2 As Integer, ByVal c1 As Integer, ByVal c2 As Integer)
			If area.Width <= 0 OrElse area.Height <= 0 OrElse r1 < 0 OrElse c1 < 0 OrElse r2 < r1 OrElse c2 < c1 Then Return
			Dim state As Drawing2D.GraphicsState = g.Save()
			g.SetClip(area)
			Dim done As New HashSet(Of Long)
			For r As Integer = r1 To r2
				If Not mRows(r).Visible Then Continue For
				Dim y As Integer = RowY(r)
				If y >= area.Bottom Then Exit For
				If y + RowH(r) <= area.Top Then Continue For
				For c As Integer = c1 To c2
					If Not mCols(c).Visible Then Continue For
					Dim x As Integer = ColX(c)
					If x >= area.Right Then Exit For
					If x + ColW(c) <= area.Left Then Continue For
					Dim rg As CellRange = GetMergedRange(r, c)
					Dim key As Long = CLng(rg.TopRow) * 100000L + rg.LeftCol
					If done.Contains(key) Then Continue For
					done.Add(key)
					DrawCell(g, rg.TopRow, rg.LeftCol, RangeRect(rg))
				Next
			Next
			g.Restore(state)
		End Sub

		Private Sub DrawCell(ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal bounds As Rectangle)
			Dim style As CellStyle = BuildDisplayStyle(row, col, True)
			Dim text As String = CellText(row, col)
			Dim gc As GridCell = CellAt(row, col, False)
			Dim img As Image = If(gc Is Nothing, Nothing, gc.Image)
			If mDrawMode = DrawModeEnum.OwnerDraw Then
				Dim e As New OwnerDrawCellEventArgs(Me, g, row, col, bounds, style, text, img)
				RaiseEvent OwnerDrawCell(Me, e)
				If e.Handled Then Return
				style = e.Style
				text = e.Text
				img = e.Image
			End If
			PaintCellContent(g, row, col, bounds, style, text, img)
		End Sub

		''' <summary>Paints one cell: back colour, image, check box, text, border lines.</summary>
		Friend Sub PaintCellContent(ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal bounds As Rectangle, ByVal style As CellStyle, ByVal text As String, ByVal img As Image)
			If style Is Nothing Then style = BuildDisplayStyle(row, col, True)
			Using b As New SolidBrush(style.BackColor)
				g.FillRectangle(b, bounds)
			End Using
			Dim inner As Rectangle = bounds
			If style.Border.Style <> BorderStyleEnum.None Then
				inner.Width -= 1
				inner.Height -= 1
			End If
			Dim textRect As Rectangle = Rectangle.Inflate(inner, -2, 0)
			Dim chk As CheckEnum = GetCellCheck(row, col)
			If chk <> CheckEnum.None Then
				Dim sz As Integer = Math.Min(13, Math.Max(0, inner.Height - 2))
				Dim pos As Rectangle = AlignBox(inner, New Size(sz, sz), style.ImageAlign)
				Dim st As ButtonState = If(chk = CheckEnum.Checked OrElse chk = CheckEnum.TSChecked, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat
				If chk = CheckEnum.TSGrayed Then st = st Or ButtonState.Inactive
				ControlPaint.DrawCheckBox(g, pos, st)
				If pos.Right < textRect.Right AndAlso pos.Left <= textRect.Left + 2 Then textRect = Rectangle.FromLTRB(pos.Right + 2, textRect.Top, textRect.Right, textRect.Bottom)
			End If
			If img IsNot Nothing AndAlso style.ImageAlign <> ImageAlignEnum.Hide Then
				Select Case style.ImageAlign
					Case ImageAlignEnum.Stretch, ImageAlignEnum.Tile
						g.DrawImage(img, inner)
					Case ImageAlignEnum.Scale
						Dim k As Double = Math.Min(inner.Width / CDbl(Math.Max(1, img.Width)), inner.Height / CDbl(Math.Max(1, img.Height)))
						Dim sz As New Size(CInt(img.Width * k), CInt(img.Height * k))
						g.DrawImage(img, AlignBox(inner, sz, ImageAlignEnum.CenterCenter))
					Case Else
						Dim pos As Rectangle = AlignBox(inner, img.Size, style.ImageAlign)
						g.DrawImage(img, pos)
						If pos.Left <= textRect.Left + 2 AndAlso pos.Right < textRect.Right Then textRect = Rectangle.FromLTRB(pos.Right + 2, textRect.Top, textRect.Right, textRect.Bottom)
				End Select
			End If
			If Not String.IsNullOrEmpty(text) AndAlso textRect.Width > 0 Then
				Using sf As New StringFormat
					Dim ta As TextAlignEnum = style.TextAlign
					Select Case ta
						Case TextAlignEnum.GeneralTop, TextAlignEnum.GeneralCenter, TextAlignEnum.GeneralBottom
							Dim isNum As Boolean = False
							Dim gc As GridCell = CellAt(row, col, False)
							If gc IsNot Nothing AndAlso gc.Data IsNot Nothing AndAlso Not TypeOf gc.Data Is String AndAlso IsNumericValue(gc.Data) Then isNum = True
							sf.Alignment = If(isNum, StringAlignment.Far, StringAlignment.Near)
						Case TextAlignEnum.LeftTop, TextAlignEnum.LeftCenter, TextAlignEnum.LeftBottom
							sf.Alignment = StringAlignment.Near
						Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom
							sf.Alignment = StringAlignment.Center
						Case Else
							sf.Alignment = StringAlignment.Far
					End Select
					Select Case ta
						Case TextAlignEnum.LeftTop, TextAlignEnum.CenterTop, TextAlignEnum.RightTop, TextAlignEnum.GeneralTop
							sf.LineAlignment = StringAlignment.Near
						Case TextAlignEnum.LeftBottom, TextAlignEnum.CenterBottom, TextAlignEnum.RightBottom, TextAlignEnum.GeneralBottom
							sf.LineAlignment = StringAlignment.Far
						Case Else
							sf.LineAlignment = StringAlignment.Center
					End Select
					If Not style.WordWrap Then sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
					sf.Trimming = StringTrimming.None
					Dim rf As New RectangleF(textRect.X, textRect.Y, textRect.Width, textRect.Height)
					Select Case style.TextEffect
						Case TextEffectEnum.Inset
							g.DrawString(text, style.Font, SystemBrushes.ControlLightLight, New RectangleF(rf.X + 1, rf.Y + 1, rf.Width, rf.Height), sf)
						Case TextEffectEnum.Raised
							g.DrawString(text, style.Font, SystemBrushes.ControlDark, New RectangleF(rf.X + 1, rf.Y + 1, rf.Width, rf.Height), sf)
					End Select
					Using fb As New SolidBrush(style.ForeColor)
						g.DrawString(text, style.Font, fb, rf, sf)
					End Using
				End Using
			End If
			If style.Border.Style <> BorderStyleEnum.None Then
				Using p As New Pen(style.Border.Color)
					If style.Border.Style = BorderStyleEnum.Dotted Then p.DashStyle = Drawing2D.DashStyle.Dot
					g.DrawLine(p, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom - 1)
					g.DrawLine(p, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1)
				End Using
			End If
		End Sub

		Private Shared Function IsNumericValue(ByVal v As Object) As Boolean
			Select Case Type.GetTypeCode(v.GetType())
				Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
					Return True
			End Select
			Return False
		End Function

		Private Shared Function AlignBox(ByVal area As Rectangle, ByVal sz As Size, ByVal align As ImageAlignEnum) As Rectangle
			Dim x As Integer, y As Integer
			Select Case align
				Case ImageAlignEnum.LeftTop, ImageAlignEnum.LeftCenter, ImageAlignEnum.LeftBottom
					x = area.X + 2
				Case ImageAlignEnum.RightTop, ImageAlignEnum.RightCenter, ImageAlignEnum.RightBottom
					x = area.Right - sz.Width - 2
				Case Else
					x = area.X + (area.Width - sz.Width) \ 2
			End Select
			Select Case align
				Case ImageAlignEnum.LeftTop, ImageAlignEnum.CenterTop, ImageAlignEnum.RightTop
					y = area.Y + 1
				Case ImageAlignEnum.LeftBottom, ImageAlignEnum.CenterBottom, ImageAlignEnum.RightBottom
					y = area.Bottom - sz.Height - 1
				Case Else
					y = area.Y + (area.Height - sz.Height) \ 2
			End Select
			Return New Rectangle(x, y, sz.Width, sz.Height)
		End Function

		''' <summary>Setting the control's colours sets those of the Normal style.</summary>
		Public Overrides Property BackColor As Color
			Get
				Return MyBase.BackColor
			End Get
			Set(ByVal value As Color)
				MyBase.BackColor = value
				If mStyles IsNot Nothing Then mStyles.Normal.BackColor = value
			End Set
		End Property

		Public Overrides Property ForeColor As Color
			Get
				Return MyBase.ForeColor
			End Get
			Set(ByVal value As Color)
				MyBase.ForeColor = value
				If mStyles IsNot Nothing Then mStyles.Normal.ForeColor = value
			End Set
		End Property

		Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
			MyBase.OnFontChanged(e)
			Invalidate()
		End Sub

		Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
			MyBase.OnGotFocus(e)
			Invalidate()
		End Sub

		Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
			MyBase.OnLostFocus(e)
			Invalidate()
		End Sub
#End Region

#Region "Mouse"
		Private Function ColEdgeAt(ByVal x As Integer, ByVal y As Integer) As Integer
			If AllowResizing <> AllowResizingEnum.Columns AndAlso AllowResizing <> AllowResizingEnum.Both Then Return -1
			If y >= RowPos()(mRows.Fixed) Then Return -1
			For c As Integer = 0 To mCols.Count - 1
				If Not mCols(c).Visible Then Continue For
				Dim right As Integer = ColX(c) + ColW(c)
				If Math.Abs(x - right) <= 2 Then Return c
			Next
			Return -1
		End Function

		Private Function RowEdgeAt(ByVal x As Integer, ByVal y As Integer) As Integer
			If AllowResizing <> AllowResizingEnum.Rows AndAlso AllowResizing <> AllowResizingEnum.Both Then Return -1
			If x >= ColPos()(mCols.Fixed) Then Return -1
			For r As Integer = 0 To mRows.Count - 1
				If Not mRows(r).Visible Then Continue For
				Dim bottom As Integer = RowY(r) + RowH(r)
				If Math.Abs(y - bottom) <= 2 Then Return r
			Next
			Return -1
		End Function

		Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
			mMouseRow = HitRow(e.Y)
			mMouseCol = HitCol(e.X)
			If Not ContainsFocus Then Focus()
			If e.Button = MouseButtons.Left Then
				Dim edge As Integer = ColEdgeAt(e.X, e.Y)
				If edge >= 0 Then
					mResizeCol = edge
					mResizeStart = e.X
					mResizeSize = ColW(edge)
					Capture = True
				Else
					edge = RowEdgeAt(e.X, e.Y)
					If edge >= 0 Then
						mResizeRow = edge
						mResizeStart = e.Y
						mResizeSize = RowH(edge)
						Capture = True
					End If
				End If
				If mResizeCol < 0 AndAlso mResizeRow < 0 Then
					Dim r As Integer = mMouseRow
					Dim c As Integer = mMouseCol
					If r >= mRows.Fixed AndAlso c >= 0 Then
						If c < mCols.Fixed Then c = Math.Max(mCols.Fixed, If(mCol < 0, mCols.Fixed, mCol))
						If c < mCols.Count Then
							If (ModifierKeys And Keys.Shift) <> 0 AndAlso mRow >= 0 Then
								MoveCursor(mRow, mCol, r, c, False)
							Else
								MoveCursor(r, c, r, c, False)
							End If
							If mRow = r AndAlso mCol = c Then
								ShowCell(r, c)
								mSelecting = True
								Capture = True
								' チェックボックスのセルはクリックで切り替える
								Dim chk As CheckEnum = GetCellCheck(r, c)
								If (chk = CheckEnum.Checked OrElse chk = CheckEnum.Unchecked) AndAlso AllowEditing Then BeginEdit(Nothing)
							End If
						End If
					ElseIf r >= 0 AndAlso r < mRows.Fixed AndAlso c >= mCols.Fixed AndAlso AllowSorting <> AllowSortingEnum.None AndAlso e.Clicks = 1 Then
						SortByColumn(c)
					End If
				End If
			End If
			MyBase.OnMouseDown(e)
		End Sub

		Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
			mMouseRow = HitRow(e.Y)
			mMouseCol = HitCol(e.X)
			If mResizeCol >= 0 Then
				mResizeSize = Math.Max(Math.Max(1, mCols.MinSize), mResizeSize + e.X - mResizeStart)
				mResizeStart = e.X
				Invalidate()
			ElseIf mResizeRow >= 0 Then
				mResizeSize = Math.Max(1, mResizeSize + e.Y - mResizeStart)
				mResizeStart = e.Y
				Invalidate()
			ElseIf mSelecting AndAlso e.Button = MouseButtons.Left Then
				Dim r As Integer = mMouseRow
				Dim c As Integer = mMouseCol
				If r >= mRows.Fixed AndAlso c >= mCols.Fixed AndAlso (r <> mRowSel OrElse c <> mColSel) Then
					MoveCursor(mRow, mCol, r, c, False)
				End If
			Else
				If ColEdgeAt(e.X, e.Y) >= 0 Then
					Cursor = Cursors.VSplit
				ElseIf RowEdgeAt(e.X, e.Y) >= 0 Then
					Cursor = Cursors.HSplit
				Else
					Cursor = Cursors.Default
				End If
			End If
			MyBase.OnMouseMove(e)
		End Sub

		Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
			If mResizeCol >= 0 Then
				Dim c As Integer = mResizeCol
				mResizeCol = -1
				Capture = False
				mCols(c).Width = mResizeSize
				RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, c))
			ElseIf mResizeRow >= 0 Then
				Dim r As Integer = mResizeRow
				mResizeRow = -1
				Capture = False
				' A row resize here raises no event, and a column resize raises only
				' AfterResizeColumn. C1FlexGrid also raises BeforeResizeColumn, BeforeResizeRow
				' and AfterResizeRow.
				mRows(r).Height = mResizeSize
			End If
			If mSelecting Then
				mSelecting = False
				Capture = False
			End If
			MyBase.OnMouseUp(e)
		End Sub

		Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
			mMouseRow = -1
			mMouseCol = -1
			MyBase.OnMouseLeave(e)
		End Sub

		Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
			MyBase.OnMouseWheel(e)
			ScrollTo(mScrollX, mScrollY - Math.Sign(e.Delta) * 3 * Math.Max(1, mRows.DefaultSize))
		End Sub

		Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
			MyBase.OnDoubleClick(e)
			If Not IsEditing AndAlso AllowEditing AndAlso mMouseRow = mRow AndAlso mMouseCol = mCol AndAlso mRow >= mRows.Fixed AndAlso mCol >= mCols.Fixed Then
				Dim chk As CheckEnum = GetCellCheck(mRow, mCol)
				If chk <> CheckEnum.Checked AndAlso chk <> CheckEnum.Unchecked Then BeginEdit(Nothing)
			End If
		End Sub

		''' <summary>Sorts the scrollable rows by a column, ascending then descending on the next click.</summary>
		Private Sub SortByColumn(ByVal col As Integer)
			If Not FinishEditing() Then Return
			mSortDesc = (mSortCol = col) AndAlso Not mSortDesc
			mSortCol = col
			Dim column As Column = mCols(col)
			Dim fixedRows As New List(Of RowCol)(mRows.Items.GetRange(0, Math.Min(mRows.Fixed, mRows.Count)))
			Dim body As List(Of RowCol) = mRows.Items.GetRange(fixedRows.Count, mRows.Count - fixedRows.Count)
			Dim keyed = body.Select(Function(r, i) New With {.Row = r, .Pos = i, .Data = DirectCast(r, Row).GetCell(column, False)}).ToList()
			keyed.Sort(Function(a, b)
						   Dim va As Object = If(a.Data Is Nothing, Nothing, a.Data.Data)
						   Dim vb As Object = If(b.Data Is Nothing, Nothing, b.Data.Data)
						   Dim k As Integer = CompareValues(va, vb)
						   If mSortDesc Then k = -k
						   Return If(k <> 0, k, a.Pos.CompareTo(b.Pos))
					   End Function)
			Dim cursorRow As RowCol = If(mRow >= 0 AndAlso mRow < mRows.Count, mRows.Items(mRow), Nothing)
			mRows.Items.Clear()
			mRows.Items.AddRange(fixedRows)
			For Each k In keyed
				mRows.Items.Add(k.Row)
			Next
			column.Sort = If(mSortDesc, SortFlags.Descending, SortFlags.Ascending)
			If cursorRow IsNot Nothing Then
				mRow = mRows.Items.IndexOf(cursorRow)
				mRowSel = mRow
			End If
			LayoutChanged()
		End Sub

		Private Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
			If a Is Nothing AndAlso b Is Nothing Then Return 0
			If a Is Nothing Then Return -1
			If b Is Nothing Then Return 1
			Dim da As Double, db As Double
			If Double.TryParse(Convert.ToString(a), da) AndAlso Double.TryParse(Convert.ToString(b), db) Then Return da.CompareTo(db)
			Return String.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture)
		End Function
#End Region

#Region "Keyboard"
		Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
			Select Case keyData And Keys.KeyCode
				Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
					Return True
				Case Keys.Return
					Return KeyActionEnter <> KeyActionEnum.None
			End Select
			Return MyBase.IsInputKey(keyData)
		End Function

		Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
			MyBase.OnKeyDown(e)
			If e.Handled OrElse IsEditing Then Return
			Dim page As Integer = Math.Max(1, (ViewRect.Height - RowPos()(FixedRowCount)) \ Math.Max(1, mRows.DefaultSize))
			Select Case e.KeyCode
				Case Keys.Up : MoveBy(-1, 0, e.Shift) : e.Handled = True
				Case Keys.Down : MoveBy(1, 0, e.Shift) : e.Handled = True
				Case Keys.Left : MoveBy(0, -1, e.Shift) : e.Handled = True
				Case Keys.Right : MoveBy(0, 1, e.Shift) : e.Handled = True
				Case Keys.PageUp : MoveBy(-page, 0, e.Shift) : e.Handled = True
				Case Keys.PageDown : MoveBy(page, 0, e.Shift) : e.Handled = True
				Case Keys.Home
					If e.Control Then MoveTo(mRows.Fixed, mCols.Fixed, e.Shift) Else MoveTo(mRow, mCols.Fixed, e.Shift)
					e.Handled = True
				Case Keys.End
					If e.Control Then MoveTo(mRows.Count - 1, mCols.Count - 1, e.Shift) Else MoveTo(mRow, mCols.Count - 1, e.Shift)
					e.Handled = True
				Case Keys.F2
					BeginEdit(Nothing)
					e.Handled = True
				Case Keys.Return
					If KeyActionEnter = KeyActionEnum.MoveDown Then
						MoveBy(1, 0)
						e.Handled = True
					ElseIf KeyActionEnter = KeyActionEnum.MoveAcross Then
						MoveBy(0, 1)
						e.Handled = True
					End If
				Case Keys.Space
					If mRow >= mRows.Fixed AndAlso mCol >= mCols.Fixed AndAlso mRow < mRows.Count AndAlso mCol < mCols.Count Then
						Dim chk As CheckEnum = GetCellCheck(mRow, mCol)
						If chk = CheckEnum.Checked OrElse chk = CheckEnum.Unchecked Then
							BeginEdit(Nothing)
							e.Handled = True
							e.SuppressKeyPress = True
						End If
					End If
			End Select
		End Sub

		Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
			MyBase.OnKeyPress(e)
			If e.Handled OrElse IsEditing Then Return
			If Char.IsControl(e.KeyChar) Then Return
			If BeginEdit(e.KeyChar.ToString()) Then e.Handled = True
		End Sub

		Private Sub MoveBy(ByVal dr As Integer, ByVal dc As Integer, Optional ByVal extend As Boolean = False)
			If mRow < 0 OrElse mCol < 0 Then
				MoveTo(mRows.Fixed, mCols.Fixed, False)
				Return
			End If
			Dim r As Integer = If(extend, mRowSel, mRow)
			Dim c As Integer = If(extend, mColSel, mCol)
			r = NextVisible(mRows, r, dr)
			c = NextVisible(mCols, c, dc)
			MoveTo(r, c, extend)
		End Sub

		Private Shared Function NextVisible(ByVal list As RowColCollection, ByVal start As Integer, ByVal delta As Integer) As Integer
			Dim pos As Integer = start
			Dim stepSign As Integer = Math.Sign(delta)
			Dim remaining As Integer = Math.Abs(delta)
			Dim i As Integer = start
			While remaining > 0
				i += stepSign
				If i < list.Fixed OrElse i >= list.Count Then Exit While
				If list.Items(i).Visible Then
					pos = i
					remaining -= 1
				End If
			End While
			Return pos
		End Function

		Private Sub MoveTo(ByVal r As Integer, ByVal c As Integer, ByVal extend As Boolean)
			r = Math.Max(mRows.Fixed, Math.Min(r, mRows.Count - 1))
			c = Math.Max(mCols.Fixed, Math.Min(c, mCols.Count - 1))
			If r < mRows.Fixed OrElse c < mCols.Fixed Then Return
			If extend AndAlso mRow >= 0 Then
				MoveCursor(mRow, mCol, r, c, False)
			Else
				MoveCursor(r, c, r, c, False)
			End If
			ShowCell(r, c)
		End Sub
#End Region

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then CancelEditing()
			MyBase.Dispose(disposing)
		End Sub

	End Class

End Namespace

' Stand-in for ComponentOne's print preview control (C1.Win.C1Preview: C1PrintPreviewControl, C1PreviewPane, its toolbars).
' Only the members 001's formPrint and its designer call. The pane shows the C1PrintDocument's pages (Pages.vb), all one
' under another (連続) or one at a time (単一), at the zoom chosen; the toolbar buttons go to pages, step back and forward
' through the pages gone to, print through the standard print dialog and save the pages as a PDF of page pictures.
' The outline, thumbnail and text search views are kept as controls for the designer's settings but not shown; the
' text toolbar's tools, the facing views and the open, page setup and reflow buttons (all hidden by the designer) do nothing.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports C1.C1Preview

Namespace C1.Win.C1Preview

	<Flags()> Public Enum C1PreviewActionFlags
		None = 0
	End Enum

	Public Enum HideMarginsFlags
		None = 0
	End Enum

	Public Enum ShowRulersFlags
		None = 0
	End Enum

	' The export formats offered; kept only: saving always writes a PDF.
	Public Class ExporterOptions
		Friend ReadOnly FormatKey As String

		Public Sub New(ByVal formatKey As String, ByVal optionsFormClassName As String, ByVal enabled As Boolean, ByVal showOptions As Boolean, ByVal openDocument As Boolean)
			Me.FormatKey = formatKey
		End Sub
	End Class

	Public Class ExportOptionsHolder
		Public Property Content As ExporterOptions()
	End Class

	Public Class C1PreviewThumbnailView
		Inherits Control
		Public Property UseImageAsThumbnail As Boolean
	End Class

	Public Class FileToolBar
		' Left empty: the designer puts these buttons and its own on the strip in its order.
		Public ReadOnly Property ToolStrip As New System.Windows.Forms.ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
		Public ReadOnly Property Open As New ToolStripButton()
		Public ReadOnly Property PageSetup As New ToolStripButton()
		Public ReadOnly Property Print As New ToolStripButton("印刷")
		Public ReadOnly Property Reflow As New ToolStripButton()
		Public ReadOnly Property Save As New ToolStripButton("保存")
	End Class

	Public Class NavigationToolBar
		Friend ReadOnly Strip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
		Friend ReadOnly OfPages As New ToolStripLabel()
		Public ReadOnly Property GoFirst As New ToolStripButton("|◀")
		Public ReadOnly Property GoPrev As New ToolStripButton("◀")
		Public ReadOnly Property GoNext As New ToolStripButton("▶")
		Public ReadOnly Property GoLast As New ToolStripButton("▶|")
		Public ReadOnly Property HistoryPrev As New ToolStripSplitButton("←")
		Public ReadOnly Property HistoryNext As New ToolStripSplitButton("→")
		Public ReadOnly Property LblPage As New ToolStripLabel()
		Public ReadOnly Property PageNo As New ToolStripTextBox()
		Public Property ToolTipPageNo As String

		Friend Sub New()
			Strip.Items.AddRange(New ToolStripItem() {GoFirst, GoPrev, LblPage, PageNo, OfPages, GoNext, GoLast, HistoryPrev, HistoryNext})
		End Sub
	End Class

	Public Class PageToolBar
		Friend ReadOnly Strip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
		Public ReadOnly Property [Single] As New ToolStripButton("単一")
		Public ReadOnly Property Continuous As New ToolStripButton("連続")
		Public ReadOnly Property Facing As New ToolStripButton("見開き")
		Public ReadOnly Property FacingContinuous As New ToolStripButton("連続見開き")

		Friend Sub New()
			Strip.Items.AddRange(New ToolStripItem() {[Single], Continuous, Facing, FacingContinuous})
		End Sub
	End Class

	Public Class TextToolBar
		Public ReadOnly Property Hand As New ToolStripButton()
		Public ReadOnly Property SelectText As New ToolStripButton()
		Public ReadOnly Property Find As New ToolStripButton()
	End Class

	Public Class ZoomToolBar
		Friend ReadOnly Strip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
		Public ReadOnly Property ZoomFactor As New ToolStripComboBox()
		Public Property ToolTipZoomFactor As String

		Friend Sub New()
			ZoomFactor.Items.AddRange(New Object() {"50%", "75%", "100%", "150%", "200%"})
			Strip.Items.Add(ZoomFactor)
		End Sub
	End Class

	Public Class PreviewToolBars
		Public ReadOnly Property File As New FileToolBar()
		Public ReadOnly Property Navigation As New NavigationToolBar()
		Public ReadOnly Property Page As New PageToolBar()
		Public ReadOnly Property Text As New TextToolBar()
		Public ReadOnly Property Zoom As New ZoomToolBar()
	End Class

	''' <summary>Shows the document's pages on grey, page by page.</summary>
	Public Class C1PreviewPane
		Inherits Panel
		Implements ISupportInitialize

		Private Const Gap As Integer = 12
		Private mDoc As C1PrintDocument
		Private mPrinter As PrinterSettings
		Private mZoom As Single = 1
		Private mContinuous As Boolean = True
		Private mPage As Integer
		Friend Event PageChanged As EventHandler

		Public ReadOnly Property ExportOptions As New ExportOptionsHolder()
		Public Property HideMargins As HideMarginsFlags
		Public Property IntegrateExternalTools As Boolean
		Public Property ShowRulers As ShowRulersFlags
		Public Property ShowToolTips As Boolean

		Public Sub New()
			AutoScroll = True
			DoubleBuffered = True
			ResizeRedraw = True
			BackColor = Color.DimGray
		End Sub

		Public Property Document() As Object
			Get
				Return mDoc
			End Get
			Set(ByVal value As Object)
				If mDoc IsNot Nothing Then RemoveHandler mDoc.Changed, AddressOf DocumentChanged
				' In this stub, any value that is not a C1PrintDocument leaves the pane empty with
				' no error, while C1's pane also previews other document types such as C1Report,
				' C1MultiDocument and a standard PrintDocument.
				mDoc = TryCast(value, C1PrintDocument)
				If mDoc IsNot Nothing Then AddHandler mDoc.Changed, AddressOf DocumentChanged
				DocumentChanged(Me, EventArgs.Empty)
			End Set
		End Property

		Friend ReadOnly Property Doc() As C1PrintDocument
			Get
				Return mDoc
			End Get
		End Property

		' Made on first use: the printer list is read only when asked for.
		Public ReadOnly Property PrinterSettings() As PrinterSettings
			Get
				If mPrinter Is Nothing Then mPrinter = New PrinterSettings()
				Return mPrinter
			End Get
		End Property

		Private Sub DocumentChanged(ByVal sender As Object, ByVal e As EventArgs)
			mPage = 0
			UpdateScroll()
			AutoScrollPosition = Point.Empty
			Invalidate()
			RaiseEvent PageChanged(Me, EventArgs.Empty)
		End Sub

		Friend ReadOnly Property PageCount() As Integer
			Get
				Return If(mDoc Is Nothing, 0, mDoc.PageCount())
			End Get
		End Property

		Friend ReadOnly Property CurrentPage() As Integer
			Get
				Return mPage
			End Get
		End Property

		Private ReadOnly Property PxPerInch() As Single
			Get
				Return 96 * mZoom
			End Get
		End Property

		Private ReadOnly Property PagePx() As Size
			Get
				If PageCount = 0 Then Return Size.Empty
				Return New Size(CInt(mDoc.PageSize.Width * PxPerInch), CInt(mDoc.PageSize.Height * PxPerInch))
			End Get
		End Property

		' Top of page i in the scrolled area.
		Private Function PageTop(ByVal i As Integer) As Integer
			Return If(mContinuous, Gap + i * (PagePx.Height + Gap), Gap)
		End Function

		Private Sub UpdateScroll()
			Dim n As Integer = PageCount
			If n = 0 Then
				AutoScrollMinSize = Size.Empty
			Else
				AutoScrollMinSize = New Size(PagePx.Width + 2 * Gap, If(mContinuous, n, 1) * (PagePx.Height + Gap) + Gap)
			End If
		End Sub

		Friend Property Zoom() As Single
			Get
				Return mZoom
			End Get
			Set(ByVal value As Single)
				mZoom = Math.Max(0.1F, Math.Min(8, value))
				UpdateScroll()
				GoToPage(mPage)
			End Set
		End Property

		Friend Property Continuous() As Boolean
			Get
				Return mContinuous
			End Get
			Set(ByVal value As Boolean)
				mContinuous = value
				UpdateScroll()
				GoToPage(mPage)
			End Set
		End Property

		Friend Sub GoToPage(ByVal i As Integer)
			mPage = Math.Max(0, Math.Min(PageCount - 1, i))
			AutoScrollPosition = New Point(-AutoScrollPosition.X, If(mContinuous, PageTop(mPage) - Gap, 0))
			Invalidate()
			RaiseEvent PageChanged(Me, EventArgs.Empty)
		End Sub

		' In the continuous view the current page is the one at the top third of the window.
		Private Sub TrackPage()
			If Not mContinuous OrElse PageCount = 0 Then Exit Sub
			Dim i As Integer = Math.Max(0, Math.Min(PageCount - 1, (-AutoScrollPosition.Y + ClientSize.Height \ 3 - Gap) \ (PagePx.Height + Gap)))
			If i <> mPage Then
				mPage = i
				RaiseEvent PageChanged(Me, EventArgs.Empty)
			End If
		End Sub

		Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
			MyBase.OnScroll(se)
			TrackPage()
			Invalidate()
		End Sub

		Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
			MyBase.OnMouseWheel(e)
			TrackPage()
			Invalidate()
		End Sub

		Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
			MyBase.OnPaint(e)
			Dim n As Integer = PageCount
			If n = 0 Then Exit Sub
			Dim g As Graphics = e.Graphics
			Dim sz As Size = PagePx
			Dim x As Integer = AutoScrollPosition.X + Math.Max(Gap, (ClientSize.Width - sz.Width) \ 2)
			Dim first As Integer = If(mContinuous, 0, mPage)
			Dim last As Integer = If(mContinuous, n - 1, mPage)
			For i As Integer = first To last
				Dim r As New Rectangle(x, AutoScrollPosition.Y + PageTop(i), sz.Width, sz.Height)
				If r.Bottom < 0 OrElse r.Top > ClientSize.Height Then Continue For
				g.FillRectangle(Brushes.Black, r.X + 3, r.Y + 3, r.Width, r.Height)
				g.FillRectangle(Brushes.White, r)
				mDoc.DrawPage(g, i, r.X, r.Y, PxPerInch)
			Next
		End Sub

		Public Sub BeginInit() Implements ISupportInitialize.BeginInit
		End Sub

		Public Sub EndInit() Implements ISupportInitialize.EndInit
		End Sub
	End Class

	''' <summary>The preview: toolbars on top, the pages below.</summary>
	Public Class C1PrintPreviewControl
		Inherits UserControl
		Implements ISupportInitialize

		Private ReadOnly mStrips As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True}
		Private ReadOnly mBack As New Stack(Of Integer)
		Private ReadOnly mForward As New Stack(Of Integer)

		Public ReadOnly Property PreviewPane As New C1PreviewPane()
		Public ReadOnly Property ToolBars As New PreviewToolBars()
		Public ReadOnly Property PreviewOutlineView As New Control()
		Public ReadOnly Property PreviewTextSearchPanel As New Control()
		Public ReadOnly Property PreviewThumbnailView As New C1PreviewThumbnailView()
		Public Property AvailablePreviewActions As C1PreviewActionFlags
		Public Property StatusBarVisible As Boolean

		Public Sub New()
			PreviewPane.Dock = DockStyle.Fill
			Controls.Add(PreviewPane)
			mStrips.Controls.AddRange(New Control() {ToolBars.File.ToolStrip, ToolBars.Navigation.Strip, ToolBars.Page.Strip, ToolBars.Zoom.Strip})
			Controls.Add(mStrips)
			ToolBars.Page.Continuous.Checked = True
			ToolBars.Zoom.ZoomFactor.Text = "100%"
			With ToolBars.File
				AddHandler .Print.Click, Sub() If PreviewPane.Doc IsNot Nothing Then PreviewPane.Doc.PrintWithDialog(PreviewPane.PrinterSettings)
				AddHandler .Save.Click, AddressOf SavePdf
			End With
			With ToolBars.Navigation
				AddHandler .GoFirst.Click, Sub() Jump(0)
				AddHandler .GoPrev.Click, Sub() Jump(PreviewPane.CurrentPage - 1)
				AddHandler .GoNext.Click, Sub() Jump(PreviewPane.CurrentPage + 1)
				AddHandler .GoLast.Click, Sub() Jump(PreviewPane.PageCount - 1)
				AddHandler .HistoryPrev.ButtonClick, Sub() StepHistory(mBack, mForward)
				AddHandler .HistoryNext.ButtonClick, Sub() StepHistory(mForward, mBack)
				AddHandler .PageNo.KeyDown, Sub(s As Object, e As KeyEventArgs)
												If e.KeyCode = Keys.Enter Then Jump(CInt(Val(ToolBars.Navigation.PageNo.Text)) - 1)
											End Sub
			End With
			With ToolBars.Page
				AddHandler .Single.Click, Sub() SetContinuous(False)
				AddHandler .Continuous.Click, Sub() SetContinuous(True)
			End With
			With ToolBars.Zoom.ZoomFactor
				AddHandler .SelectedIndexChanged, Sub() ApplyZoom()
				AddHandler .KeyDown, Sub(s As Object, e As KeyEventArgs)
										 If e.KeyCode = Keys.Enter Then ApplyZoom()
									 End Sub
			End With
			AddHandler PreviewPane.PageChanged, AddressOf ShowPageNumber
		End Sub

		' Goes to page i (0-based), remembering the page left for the history buttons.
		Private Sub Jump(ByVal i As Integer)
			If PreviewPane.PageCount = 0 Then Exit Sub
			i = Math.Max(0, Math.Min(PreviewPane.PageCount - 1, i))
			If i = PreviewPane.CurrentPage Then
				ShowPageNumber(Me, EventArgs.Empty)
				Exit Sub
			End If
			mBack.Push(PreviewPane.CurrentPage)
			mForward.Clear()
			PreviewPane.GoToPage(i)
		End Sub

		Private Sub StepHistory(ByVal from As Stack(Of Integer), ByVal other As Stack(Of Integer))
			If from.Count = 0 Then Exit Sub
			other.Push(PreviewPane.CurrentPage)
			PreviewPane.GoToPage(from.Pop())
		End Sub

		Private Sub SetContinuous(ByVal value As Boolean)
			ToolBars.Page.Continuous.Checked = value
			ToolBars.Page.Single.Checked = Not value
			PreviewPane.Continuous = value
		End Sub

		Private Sub ApplyZoom()
			Dim percent As Double = Val(ToolBars.Zoom.ZoomFactor.Text.Replace("%", ""))
			If percent > 0 Then PreviewPane.Zoom = CSng(percent / 100)
			ToolBars.Zoom.ZoomFactor.Text = CInt(PreviewPane.Zoom * 100) & "%"
		End Sub

		Private Sub ShowPageNumber(ByVal sender As Object, ByVal e As EventArgs)
			ToolBars.Navigation.PageNo.Text = If(PreviewPane.PageCount = 0, "", CStr(PreviewPane.CurrentPage + 1))
			ToolBars.Navigation.OfPages.Text = "/ " & PreviewPane.PageCount
		End Sub

		Private Sub SavePdf(ByVal sender As Object, ByVal e As EventArgs)
			If PreviewPane.Doc Is Nothing Then Exit Sub
			Using dlg As New SaveFileDialog() With {.Filter = "PDF (*.pdf)|*.pdf", .DefaultExt = "pdf"}
				If dlg.ShowDialog(Me) = DialogResult.OK Then PreviewPane.Doc.SavePdf(dlg.FileName)
			End Using
		End Sub

		Public Sub BeginInit() Implements ISupportInitialize.BeginInit
		End Sub

		Public Sub EndInit() Implements ISupportInitialize.EndInit
		End Sub
	End Class

End Namespace

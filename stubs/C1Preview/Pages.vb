' Stand-in for ComponentOne's page renderer behind C1PrintDocument (layout, drawing, printing, saving).
' A plain layout, not C1's: blocks go down the printable area one under another; a table takes the printable width, its
' columns keep the widths set (columns without a width share what is left) and, when they add up to more than the width,
' are narrowed in proportion; a row is as high as its tallest cell unless its Height is set; a block or row that does not
' fit on what is left of a page goes to the next page (a row taller than a whole page runs past the bottom margin).
' Saving hands the pictures of the preview pages (150 dpi, JPEG) to PdfPig, one PDF page each: not searchable text.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO

Namespace C1.C1Preview

	' One thing to draw on a page; all lengths in inches from the paper's top left corner.
	Friend Class PageItem
		Friend Rect As RectangleF
		Friend Text As String
		Friend Font As Font
		Friend TextColor As Color
		Friend BackColor As Color
		Friend AlignHorz As AlignHorzEnum
		Friend AlignVert As AlignVertEnum
		Friend Padding As Single
		Friend Border As LineDef
	End Class

	Partial Public Class C1PrintDocument
		Private Const MeasureDpi As Single = 300
		Friend Pages As List(Of List(Of PageItem))
		Friend PageSize As SizeF
		Friend Event Changed As EventHandler

		Private Sub OnChanged()
			RaiseEvent Changed(Me, EventArgs.Empty)
		End Sub

		Friend Function PageCount() As Integer
			If Pages Is Nothing Then Generate()
			Return Pages.Count
		End Function

		' Lays the rendered blocks out into pages.
		Friend Sub Generate()
			Dim ps As C1PageSettings = PageLayout.PageSettings
			PageSize = New SizeF(CSng(ps.Width.Inches), CSng(ps.Height.Inches))
			Dim area As New RectangleF(CSng(ps.LeftMargin.Inches), CSng(ps.TopMargin.Inches), CSng(ps.Width.Inches - ps.LeftMargin.Inches - ps.RightMargin.Inches), CSng(ps.Height.Inches - ps.TopMargin.Inches - ps.BottomMargin.Inches))
			Pages = New List(Of List(Of PageItem)) From {New List(Of PageItem)}
			Dim y As Single = area.Top
			' Moves y down by h, first to a new page when h does not fit on this one.
			Dim place As Func(Of Single, Single) = Function(h As Single)
													   If y + h > area.Bottom AndAlso y > area.Top Then
														   Pages.Add(New List(Of PageItem))
														   y = area.Top
													   End If
													   Dim top As Single = y
													   y += h
													   Return top
												   End Function
			Using bmp As New Bitmap(1, 1)
				bmp.SetResolution(MeasureDpi, MeasureDpi)
				Using g As Graphics = Graphics.FromImage(bmp)
					For Each ro As RenderObject In Body
						If TypeOf ro Is RenderText Then
							Dim chain As Style() = {ro.Style, Style}
							Dim item As PageItem = NewItem(chain, chain, DirectCast(ro, RenderText).Text, 0, Nothing)
							Dim h As Single = MeasureHeight(g, item, area.Width)
							item.Rect = New RectangleF(area.Left, place(h), area.Width, h)
							Pages(Pages.Count - 1).Add(item)
						ElseIf TypeOf ro Is RenderTable Then
							LayoutTable(g, DirectCast(ro, RenderTable), area, place)
						End If
					Next
				End Using
			End Using
		End Sub

		Private Sub LayoutTable(ByVal g As Graphics, ByVal t As RenderTable, ByVal area As RectangleF, ByVal place As Func(Of Single, Single))
			Dim n As Integer = t.Cols.Count
			If n = 0 Then Exit Sub
			' Column widths: set ones as set, the others share the rest, all narrowed to fit the area.
			Dim w(n - 1) As Single
			Dim fixedSum As Single = 0
			Dim autoCount As Integer = 0
			For c As Integer = 0 To n - 1
				Dim cw As Unit? = t.Cols.List(c).WidthSet
				If cw.HasValue AndAlso cw.Value.Inches > 0 Then
					w(c) = CSng(cw.Value.Inches)
					fixedSum += w(c)
				Else
					w(c) = -1
					autoCount += 1
				End If
			Next
			Dim share As Single = If(area.Width > fixedSum, (area.Width - fixedSum) / Math.Max(autoCount, 1), area.Width / n)
			For c As Integer = 0 To n - 1
				If w(c) < 0 Then w(c) = share
			Next
			Dim total As Single = w.Sum()
			If total > area.Width Then
				For c As Integer = 0 To n - 1
					w(c) = w(c) * area.Width / total
				Next
			End If

			For Each row As TableRow In t.Rows.List
				Dim items As New List(Of PageItem)
				Dim h As Single = 0
				For c As Integer = 0 To n - 1
					Dim cell As TableCell = Nothing
					row.Cells.TryGetValue(c, cell)
					Dim col As TableCol = t.Cols.List(c)
					Dim cellStyle As Style = If(cell Is Nothing, Nothing, cell.Style)
					' Font, colours and alignment come down from the table; padding, background and lines stop at its cell style.
					Dim ambient As Style() = {cellStyle, row.Style, col.Style, t.CellStyle, t.Style, Style}
					Dim own As Style() = {cellStyle, row.Style, col.Style, t.CellStyle, t.Style}
					Dim item As PageItem = NewItem(ambient, own, If(cell Is Nothing, "", cell.Text), CSng(Style.FirstPadding({cellStyle, row.Style, col.Style, t.CellStyle})), Style.FirstGridLine(own))
					item.Rect.Width = w(c)
					h = Math.Max(h, MeasureHeight(g, item, w(c)))
					items.Add(item)
				Next
				If row.HeightSet.HasValue Then h = CSng(row.HeightSet.Value.Inches)
				Dim top As Single = place(h)
				Dim x As Single = area.Left
				For Each item As PageItem In items
					item.Rect = New RectangleF(x, top, item.Rect.Width, h)
					x += item.Rect.Width
					Pages(Pages.Count - 1).Add(item)
				Next
			Next
		End Sub

		Private Shared Function NewItem(ByVal ambient As Style(), ByVal own As Style(), ByVal text As String, ByVal padding As Single, ByVal border As LineDef) As PageItem
			Return New PageItem With {
				.Text = If(text, ""),
				.Font = Style.FirstFont(ambient),
				.TextColor = Style.First(ambient, Function(s) s.TextColorSet, Color.Black),
				.BackColor = Style.First(own, Function(s) s.BackColorSet, Color.Transparent),
				.AlignHorz = Style.First(ambient, Function(s) s.AlignHorzSet, AlignHorzEnum.Left),
				.AlignVert = Style.First(ambient, Function(s) s.AlignVertSet, AlignVertEnum.Top),
				.Padding = padding,
				.Border = border}
		End Function

		' Height in inches of the item's text wrapped to width inches, with its padding; an empty text is one line high.
		Private Shared Function MeasureHeight(ByVal g As Graphics, ByVal item As PageItem, ByVal width As Single) As Single
			Using f As Font = ScaledFont(item.Font, MeasureDpi), fmt As StringFormat = MakeFormat(item)
				Dim inner As Single = Math.Max(1, (width - 2 * item.Padding) * MeasureDpi)
				Dim sz As SizeF = g.MeasureString(If(item.Text = "", " ", item.Text), f, New SizeF(inner, 100000), fmt)
				Return Math.Max(sz.Height, f.GetHeight(g)) / MeasureDpi + 2 * item.Padding
			End Using
		End Function

		Private Shared Function ScaledFont(ByVal f As Font, ByVal pxPerInch As Single) As Font
			Return New Font(f.FontFamily, Math.Max(0.5F, f.SizeInPoints * pxPerInch / 72), f.Style, GraphicsUnit.Pixel)
		End Function

		Private Shared Function MakeFormat(ByVal item As PageItem) As StringFormat
			Dim fmt As New StringFormat(StringFormat.GenericTypographic)
			' Not LineLimit: a line measured a little short at another resolution is still drawn.
			fmt.FormatFlags = (fmt.FormatFlags Or StringFormatFlags.NoClip) And Not StringFormatFlags.LineLimit
			fmt.Alignment = CType(item.AlignHorz, StringAlignment)
			fmt.LineAlignment = CType(item.AlignVert, StringAlignment)
			Return fmt
		End Function

		' Draws page index (0-based) with its paper corner at (x, y) pixels, pxPerInch pixels to the inch (g in pixels).
		Friend Sub DrawPage(ByVal g As Graphics, ByVal index As Integer, ByVal x As Single, ByVal y As Single, ByVal pxPerInch As Single)
			If Pages Is Nothing Then Generate()
			If index < 0 OrElse index >= Pages.Count Then Exit Sub
			g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
			For Each item As PageItem In Pages(index)
				Dim r As New RectangleF(x + item.Rect.X * pxPerInch, y + item.Rect.Y * pxPerInch, item.Rect.Width * pxPerInch, item.Rect.Height * pxPerInch)
				If item.BackColor.A > 0 Then
					Using b As New SolidBrush(item.BackColor)
						g.FillRectangle(b, r)
					End Using
				End If
				If item.Text <> "" Then
					Dim pad As Single = item.Padding * pxPerInch
					Using f As Font = ScaledFont(item.Font, pxPerInch), b As New SolidBrush(item.TextColor), fmt As StringFormat = MakeFormat(item)
						g.DrawString(item.Text, f, b, New RectangleF(r.X + pad, r.Y + pad, Math.Max(1, r.Width - 2 * pad), Math.Max(1, r.Height - 2 * pad)), fmt)
					End Using
				End If
				If item.Border IsNot Nothing Then
					Using p As New Pen(item.Border.Color, Math.Max(1, CSng(item.Border.Width.Inches) * pxPerInch))
						p.DashStyle = item.Border.DashStyle
						g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
					End Using
				End If
			Next
		End Sub

		' The standard print dialog (all pages or a range), then printing on the printer chosen.
		Friend Function PrintWithDialog(ByVal settings As PrinterSettings) As Boolean
			Dim count As Integer = PageCount()
			Using pd As New PrintDocument(), dlg As New System.Windows.Forms.PrintDialog()
				pd.PrinterSettings = settings
				pd.DocumentName = If(DocumentInfo.Creator, "")
				pd.DefaultPageSettings.Landscape = PageLayout.PageSettings.Landscape
				settings.MinimumPage = 1
				settings.MaximumPage = count
				settings.FromPage = 1
				settings.ToPage = count
				dlg.Document = pd
				dlg.AllowSomePages = True
				dlg.UseEXDialog = True
				If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
				Dim page As Integer = 0
				Dim last As Integer = count - 1
				If settings.PrintRange = PrintRange.SomePages Then
					page = Math.Max(1, settings.FromPage) - 1
					last = Math.Min(count, settings.ToPage) - 1
				End If
				AddHandler pd.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
											 e.Graphics.PageUnit = GraphicsUnit.Pixel
											 Dim dpi As Single = e.Graphics.DpiX
											 DrawPage(e.Graphics, page, -e.PageSettings.HardMarginX * dpi / 100, -e.PageSettings.HardMarginY * dpi / 100, dpi)
											 page += 1
											 e.HasMorePages = page <= last
										 End Sub
				Try
					pd.Print()
				Catch ex As Exception
					System.Windows.Forms.MessageBox.Show(ex.Message, pd.DocumentName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
					Return False
				End Try
			End Using
			Return True
		End Function

		' Page index as a picture at dpi, white paper.
		Friend Function PageImage(ByVal index As Integer, ByVal dpi As Single) As Bitmap
			If Pages Is Nothing Then Generate()
			Dim bmp As New Bitmap(CInt(PageSize.Width * dpi), CInt(PageSize.Height * dpi))
			bmp.SetResolution(dpi, dpi)
			Using g As Graphics = Graphics.FromImage(bmp)
				g.Clear(Color.White)
				DrawPage(g, index, 0, 0, dpi)
			End Using
			Return bmp
		End Function

		' A PDF with one page per document page, each a JPEG picture of it at 150 dpi, built by PdfPig.
		Friend Sub SavePdf(ByVal path As String)
			Const Dpi As Single = 150
			Dim pw As Double = PageSize.Width * 72
			Dim ph As Double = PageSize.Height * 72
			Using builder As New UglyToad.PdfPig.Writer.PdfDocumentBuilder()
				For i As Integer = 0 To PageCount() - 1
					Using bmp As Bitmap = PageImage(i, Dpi), ms As New MemoryStream()
						bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
						builder.AddPage(pw, ph).AddJpeg(ms.ToArray(), New UglyToad.PdfPig.Core.PdfRectangle(0, 0, pw, ph))
					End Using
				Next
				File.WriteAllBytes(path, builder.Build())
			End Using
		End Sub
	End Class

End Namespace

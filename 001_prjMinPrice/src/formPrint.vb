' Builds a print preview report from the data on frmHead and from print options stored in the
' database. ReadOption loads option rows into an array indexed by option ID. SetOption turns those
' values into font, margin and colour settings on doc and on the preview pane's printer settings.
' PrintDocSet clears doc and renders three tables (job information, a breakdown and a limit-price
' basis) between StartDoc and EndDoc. Nearly every routine runs under On Error Resume Next, so a
' failing step is skipped and the error is cleared before returning.
Option Strict Off
Option Explicit On

Imports C1.C1Preview
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class formPrint
	Inherits System.Windows.Forms.Form

	' 基準額計算書の心臓部、印刷処理クラス
	' 印刷処理において、ほぼすべてのデータが使用される。
	' プレビュー　→　タイトル/フォント

	' 印刷レポートの設定を行うクラス
	Private mwMarginBottom As Double
	''' <summary>
	''' Top and bottom margins are kept here rather than on the page settings, which SetOption sets
	''' to zero; each value includes one line height of "あ" in the current font.
	''' </summary>
	Private mwMarginTop As Double
	
	' オプション
	Private Structure mtypOption
		Dim Result As Integer '結果データ格納用変数
		Dim Contents As String '履歴データ格納用変数
	End Structure

	Private Const MAX_OPTION As Integer = 664
	''' <summary>
	''' Indexed directly by option ID, so slots 0 to 630 stay empty and IDs above MAX_OPTION have no
	''' slot; the query in ReadOption limits the rows it reads to this range.
	''' </summary>
	Private mtOption(MAX_OPTION) As mtypOption
	
	Private Const mlBoldPenWidth As Integer = 20
	Private Const mlDefaultPenWidth As Integer = 5

	Private Const mlTitleBackColor As Integer = &HE0E0E0

	' 印刷データ送信カウント
	Private mnPageNum As Short
	Private mnNowPage As Short

    Private mlCurrentY As Integer


	Private msHiddenFormName() As String
	Private mbBeforePrintVisible(5) As Boolean  ' プリント時に表示状態であった非モーダルフォームの表示状態を保持する。
	' ユーザー定義ヘッダーメッセージ


	Private msUserHeader As String   ' 印刷ヘッダー文字列
	Private msBackupHeaderString As String

	' オプション読み込み
	Public Sub ReadOption()

		On Error Resume Next

		Dim lResult As Integer '取得結果
		Dim lId As Integer
		Dim sContents As String

		' The row set is disposed when the Using block ends; a query failure leaves it Nothing,
		' which the next check handles by reading no rows.
		Using dtOption As DataTable = gclsDbSet.DataTable("SELECT * FROM SetOption WHERE [ID] BETWEEN 631 AND " & MAX_OPTION)

			If dtOption IsNot Nothing AndAlso dtOption.Rows.Count > 0 Then
				Dim i As Integer
				For i = 0 To dtOption.Rows.Count - 1
					' A null ID becomes 0, which matches no Case below, so that row is dropped.
					If Not IsDBNull(dtOption.Rows(i).Item("ID")) Then
						lId = CInt(dtOption.Rows(i).Item("ID"))
					Else
						lId = 0
					End If
					' A null Result is stored as 0 and a null Contents as an empty string, so
					' later reads in SetOption never see DBNull.
					If Not IsDBNull(dtOption.Rows(i).Item("Result")) Then
						lResult = CInt(dtOption.Rows(i).Item("Result"))
					Else
						lResult = 0
					End If
					If Not IsDBNull(dtOption.Rows(i).Item("Contents")) Then
						sContents = CStr(dtOption.Rows(i).Item("Contents"))
					Else
						sContents = ""
					End If
					' オプションの一意性を利用したデータの分類
					Select Case lId
					Case 631 To 633
						mtOption(lId).Contents = sContents '使用ファイル
					Case 634 To 636
						mtOption(lId).Result = lResult '使用フォント
					Case 637
						mtOption(lId).Result = lResult '上下余白
					Case 638
						mtOption(lId).Result = lResult ' ランキング印刷
					Case 640
						mtOption(lId).Result = lResult ' 外枠罫線

					Case 643 To 646
						mtOption(lId).Result = lResult ' ヘッダー、フッターまでの距離
					Case 647
						mtOption(lId).Result = lResult ' カラー出力
					Case 649
						' Stores the opposite flag: 1 gives 0 and 0 gives 1, while 2 gives 1.
						mtOption(lId).Result = Math.Abs(lResult - 1)
                    Case 652
                        mtOption(lId).Result = lResult
                    Case 656
                        mtOption(lId).Result = lResult
                    Case 664
                        mtOption(lId).Result = lResult
                    Case 666
                        mtOption(lId).Result = lResult
                    End Select
				Next i
			End If
		End Using

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

	' オプション設定
	Public Sub SetOption()

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		On Error Resume Next
		'//////////////////////////////////////////////////////////////////////////////////////////////////

		With prev

			msUserHeader = ""

			'//////////////////////////////////////////////////////////////////////////////////////////////////
			' オプションの読み込み。
			' プレビューのオプション設定を行う。
			' 印刷オプションの設定を行う。

			' フォント設定
			With doc
				' The font size is set from option 634 before the margins are computed, because
				' GetTextHeightPrinter measures with doc.Style.Font.
				.Style.Font = VB6.FontChangeSize(.Style.Font, mtOption(634).Result)
			End With

			' 上下余白
			' 上余白
			mwMarginTop = mtOption(643).Result * 56.7 / doc.ConvertUnit(1, CType(7, UnitTypeEnum)) + GetTextHeightPrinter("あ")
			With doc
				.Style.Font = VB6.FontChangeSize(.Style.Font, mtOption(634).Result)
			End With
			' 下余白
			mwMarginBottom = mtOption(644).Result * 56.7 / doc.ConvertUnit(1, CType(7, UnitTypeEnum)) + GetTextHeightPrinter("あ")
			' 上下余白を一時的に0にする
			doc.PageLayout.PageSettings.TopMargin = 0
			' Page settings keep zero top and bottom margins, so the vertical margin values exist
			' only in mwMarginTop and mwMarginBottom.
			doc.PageLayout.PageSettings.BottomMargin = 0
			' 左右
			doc.PageLayout.PageSettings.LeftMargin = mtOption(645).Result * 56.7 / ThatsNullNum(doc.ConvertUnit(1, CType(7, UnitTypeEnum)), 0).ToString()
			doc.PageLayout.PageSettings.RightMargin = mtOption(646).Result * 56.7 / ThatsNullNum(doc.ConvertUnit(1, CType(7, UnitTypeEnum)), 0).ToString()
			'//////////////////////////////////////////////////////////////////////////////////////////////////
			' フォント設定
			doc.Style.FontName = mtOption(631).Contents
			doc.Style.FontSize = mtOption(634).Result
			doc.Style.FontBold = False
			doc.Style.FontItalic = False

			'//////////////////////////////////////////////////////////////////////////////////////////////////
			prev.PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Top = 0
			prev.PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Bottom = 0
			' The preview pane's printer margins take the same left and right values rounded to
			' whole numbers by CInt, with top and bottom also zero.
			prev.PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Left = CInt(mtOption(645).Result * 56.7 / doc.ConvertUnit(1, CType(7, UnitTypeEnum)))
			prev.PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Right = CInt(mtOption(646).Result * 56.7 / doc.ConvertUnit(1, CType(7, UnitTypeEnum)))

			' カラー印刷
			doc.PageLayout.PageSettings.Color = False
			' 文字色: 黒
			doc.Style.TextColor = System.Drawing.Color.Black
			' Printing is set to monochrome with black text and black solid lines.
			doc.Style.ShapeLine = New LineDef(1, System.Drawing.Color.Black, System.Drawing.Drawing2D.DashStyle.Solid)
		End With  ' プレビュー

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

	Private Sub tlbClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tlbClose.Click
		On Error Resume Next
		' Hiding keeps this instance, so it can be shown again without being rebuilt. The dialog result
		' ends ShowDialog as a close does, so the main window is enabled again (Mono re-enables it only then).
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Hide()


	End Sub

    Private Sub tlbPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbPrintAll.Click
		' Opens the print dialog for whatever doc currently holds, so it prints the content built
		' by the last PrintDocSet call.
		doc.PrintDialog()
	End Sub

	''' <summary>
	''' Sets the window title, places the window over frmHead with the same bounds, and fixes the
	''' paper to A4 portrait.
	''' </summary>
	Private Sub frmPrint_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		On Error Resume Next

		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		Me.Text = My.Application.Info.Title & " - 印刷プレビュー"
		mnNowPage = 0
		msUserHeader = ""  ' ユーザーメッセージの初期化

		' 基準額計算表単票プレビューと同じ位置に表示する
		Me.SetBounds(frmHead.Left, frmHead.Top, frmHead.Width, frmHead.Height)
		Me.doc.PageLayout.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
		Me.doc.PageLayout.PageSettings.Landscape = False

		Me.Cursor = System.Windows.Forms.Cursors.Default

		If Err.Number Then
			Err.Clear()
		End If
	End Sub

	Private Sub frmPrint_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel is read on entry and written back unchanged at the end, so closing goes ahead
        ' after the form has been hidden.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim CloseReason As System.Windows.Forms.CloseReason = eventArgs.CloseReason

		On Error Resume Next
		Me.Hide()

		If Err.Number Then
			Err.Clear()
		End If

		eventArgs.Cancel = Cancel
	End Sub

	'総合評価印刷プレビュー画面のプリンタ情報取得
	Public Function GetPrinterInfo() As String
		On Error Resume Next
		GetPrinterInfo = prev.PreviewPane.PrinterSettings.PrinterName
		If Err.Number Then
			Err.Clear()
		End If
	End Function


	' C1FlexGrid(vsgTarget)の幅が，総て表示されるように列幅を再調整する．
	' パラメータ:bAdjustAllCol(True): すべての列を調整する
	Public Sub SetGridAdjustColWidth(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByRef bAdjustAllCol As Boolean = False)

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		On Error Resume Next
		'//////////////////////////////////////////////////////////////////////////////////////////////////

		Dim i As Integer
		Dim lGridWidth As Integer

		With vsgTarget
			' フォームのグリッド幅算出
			For i = 0 To .Cols.Count - 1
				If .Cols(i).Visible Then
					lGridWidth = lGridWidth + (.Cols(i).WidthDisplay)
				End If
			Next i

			If bAdjustAllCol = True Then
				' 各列の幅の再設定(すべての列)
				For i = 0 To .Cols.Count - 1
					' A sum of zero makes this division fail, and the error handler skips the
					' step.
					If .Cols(i).Visible Then .Cols(i).Width = CInt((.Cols(i).WidthDisplay) * (CDbl((.ClientSize.Width)) / lGridWidth))
				Next i
				' フォームのグリッド幅算出
				lGridWidth = 0
				For i = 0 To .Cols.Count - 1
					If .Cols(i).Visible Then lGridWidth = (lGridWidth) + (.Cols(i).WidthDisplay)
				Next i
			End If


			' 調整分ラインの再設定(最終列)
			For i = .Cols.Count - 1 To 0 Step -1
				If .Cols(i).Visible And .Cols(i).WidthDisplay > 0 Then
					.Cols(i).Width = .ClientSize.Width - lGridWidth + .Cols(i).WidthDisplay
					Exit For
				End If
			Next i

		End With
		'//////////////////////////////////////////////////////////////////////////////////////////////////
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Render calls are valid only between StartDoc and EndDoc, so PrintMastaOther must stay
	''' between them; Clear first drops any earlier content, so repeated calls do not add to it.
	''' </summary>
	Public Sub PrintDocSet()
		
		' 印刷関連共通のセット

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		On Error Resume Next
		'//////////////////////////////////////////////////////////////////////////////////////////////////

		' 印刷開始
		mnNowPage = 0  ' 現在のページ数をリセット
		msUserHeader = ""   ' ユーザーメッセージの初期化
		With Me.doc
			.Clear()
			.AllowNonReflowableDocs = True
			.StartDoc()
			PrintMastaOther()
			.EndDoc()
		End With

		'//////////////////////////////////////////////////////////////////////////////////////////////////

		If Err.Number Then
			Err.Clear()
		End If
		'//////////////////////////////////////////////////////////////////////////////////////////////////
	End Sub

	''' <summary>
	''' Renders three sections in order: a two-cell table of job and expense text taken from frmHead
	''' labels, a four-column breakdown built from the _GridHead grids, and a two-column basis table
	''' taken from vsgExplain. Each table gets a bold heading drawn with RenderInlineText.
	''' </summary>
	Private Sub PrintMastaOther()
		Dim i As Integer
		Dim rt As C1.C1Preview.RenderTable
		Dim rt2 As C1.C1Preview.RenderTable
		Dim rt3 As C1.C1Preview.RenderTable

		Dim PaperSize As Integer
		Dim Str As String
		Dim P As Object
		Dim tmp As String

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		On Error Resume Next
		'//////////////////////////////////////////////////////////////////////////////////////////////////

		PaperSize = CInt(doc.PageLayout.PageSettings.Width.ConvertUnit(CType(3, UnitTypeEnum)) - doc.PageLayout.PageSettings.LeftMargin.Value - doc.PageLayout.PageSettings.RightMargin.Value)
		P = 0

		tmp = Chr(13) & Chr(10) & "基準額計算の基になる情報："
		doc.Style.Font = New Drawing.Font("ＭＳ　ゴシック", 9)
		doc.RenderInlineText(tmp, FontStyle.Bold)

		'メインテーブル人単位
		rt2 = New C1.C1Preview.RenderTable

		rt2.Style.GridLines.All = C1.C1Preview.LineDef.Default
		rt2.SplitVertBehavior = CType(2, SplitBehaviorEnum)
		rt2.RepeatGridLinesHorz = True

		If doc.PageLayout.Kind = CType(9, PageLayoutKindEnum) Then
			rt2.Style.Font = New Drawing.Font(prev.PreviewPane.Font.Name, 11)
		Else
			' 0.4 * 25 gives a 10 point font, used for every layout kind except the one tested
			' above, which uses 11.
			rt2.Style.Font = New Drawing.Font(prev.PreviewPane.Font.Name, 0.4 * 25)
		End If

		rt2.CellStyle.Padding.All = "1mm"

		rt2.RowsSplitBehavior = CType(1, SplitBehaviorEnum)

		rt2.Rows.Count = 1
		rt2.Cols.Count = 2


		'①工事概要    
		Str = Chr(13) & Chr(10)
		Str = Str & "①工事情報" & vbCrLf
		' Each line break inside the label text is followed by a full-width space, so wrapped
		' lines keep the same indent as the first line.
		Str = Str & "　" & Replace(frmHead.lblConstInfo.Text, vbCrLf, vbCrLf & "　") & vbCrLf
		Str = Str & Chr(13) & Chr(10)

		'②経費条件（全体経費）
		Str = Str & "②経費条件" & vbCrLf
		Str = Str & "　" & Replace(frmHead.lblExpMain.Text, vbCrLf, vbCrLf & "　")

		rt2.Cells(0, 0).Text = Str

		'③積上経費
		Str = Chr(13) & Chr(10)
		Str = Str & "③積上経費" & vbCrLf
		Str = Str & "　" & Replace(frmHead.lblExpTumiage.Text, vbCrLf, vbCrLf & "　") & vbCrLf

		'④経費補正
		Str = Str & Chr(13) & Chr(10)
		Str = Str & "④経費補正" & vbCrLf
		Str = Str & "　" & Replace(frmHead.lblExpHosei.Text, vbCrLf, vbCrLf & "　") & vbCrLf

		'⑤制限価格基準
		Str = Str & Chr(13) & Chr(10)
		Str = Str & "⑤制限価格基準" & vbCrLf
		Str = Str & "　" & Replace(frmHead.lblMinPrice.Text, vbCrLf, vbCrLf & "　")

		rt2.Cells(0, 1).Text = Str

		rt2.RowSizingMode = CType(2, C1.C1Preview.TableSizingModeEnum)

		Me.doc.RenderBlock(rt2)

		tmp = Chr(13) & Chr(10) & "基準額計算の基になる内訳："
		doc.Style.Font = New Drawing.Font("ＭＳ　ゴシック", 9)
		doc.RenderInlineText(tmp, FontStyle.Bold)


		'メインテーブル
		rt = New C1.C1Preview.RenderTable

		rt.Style.GridLines.All = C1.C1Preview.LineDef.Default
		rt.SplitVertBehavior = CType(2, SplitBehaviorEnum)
		rt.RepeatGridLinesHorz = True

		If doc.PageLayout.Kind = CType(9, PageLayoutKindEnum) Then
			rt.Style.Font = New Drawing.Font(prev.PreviewPane.Font.Name, 11)
		Else
			rt.Style.Font = New Drawing.Font(prev.PreviewPane.Font.Name, 0.4 * 25)
		End If

		rt.CellStyle.Padding.All = "1mm"

		rt.RowsSplitBehavior = CType(1, SplitBehaviorEnum)

		rt.Rows.Count = 0

		rt.Rows.Count = 1
		rt.Cols.Count = 4

		rt.Cells(0, 0).Text = "No."
		rt.Cells(0, 1).Text = "工種/名称"
		rt.Cells(0, 2).Text = "金額"
		rt.Cells(0, 3).Text = "摘要"

		With frmHead
			' Reads rows from the first non-fixed row onward and stops at the first row whose
			' column 2 is empty, even if later rows hold data; hidden rows are skipped but do not
			' stop the loop.
			For i = ._GridHead_0.Rows.Fixed To ._GridHead_0.Rows.Count - 1
				If ._GridHead_0.Item(i, 2) = "" Then
					Exit For
				End If
				If ._GridHead_0.Rows(i).Visible = True Then '001

					rt.Rows.Count = rt.Rows.Count + 1

					rt.Cells(rt.Rows.Count - 1, 0).Text = CStr(._GridHead_0.Item(i, 0))
					' The name comes from the first non-empty column among 4 to 7, or from column
					' 8, with one full-width space of indent per level: a value found only in
					' column 6 is printed after two spaces.
					If ._GridHead_0.Item(i, 4) <> "" Then
						rt.Cells(rt.Rows.Count - 1, 1).Text = CStr(._GridHead_0.Item(i, 4))
					ElseIf ._GridHead_0.Item(i, 5) <> "" Then
						rt.Cells(rt.Rows.Count - 1, 1).Text = "　" & ._GridHead_0.Item(i, 5)
					ElseIf ._GridHead_0.Item(i, 6) <> "" Then
						rt.Cells(rt.Rows.Count - 1, 1).Text = "　　" & ._GridHead_0.Item(i, 6)
					ElseIf ._GridHead_0.Item(i, 7) <> "" Then
						rt.Cells(rt.Rows.Count - 1, 1).Text = "　　　" & ._GridHead_0.Item(i, 7)
					Else
						rt.Cells(rt.Rows.Count - 1, 1).Text = "　　　　" & ._GridHead_0.Item(i, 8)
					End If
					' Row i of _GridHead_0 maps to row 2i - 1 of _GridHead_1 and _GridHead_2, so
					' row 1 reads row 1 and row 3 reads row 5.
					rt.Cells(rt.Rows.Count - 1, 2).Text = CStr(._GridHead_1.Item(i * 2 - 1, 3))
					rt.Cells(rt.Rows.Count - 1, 3).Text = CStr(._GridHead_2.Item(i * 2 - 1, 1))
				End If '001
			Next i
		End With


		' The fractions add up to 1.0; a 180-unit width gives columns of 18, 72, 36 and 54.
		rt.Cols(0).Width = PaperSize * 0.1
		rt.Cols(1).Width = PaperSize * 0.4
		rt.Cols(2).Width = PaperSize * 0.2
		rt.Cols(3).Width = PaperSize * 0.3

		rt.Cols(0).Style.BackColor = System.Drawing.Color.LightGray
		rt.Rows(0).Style.BackColor = System.Drawing.Color.LightGray

		rt.Cols(0).Style.TextAlignHorz = AlignHorzEnum.Right
		rt.Cols(0).Style.TextAlignVert = AlignVertEnum.Center
		rt.Cols(1).Style.TextAlignHorz = AlignHorzEnum.Left
		rt.Cols(1).Style.TextAlignVert = AlignVertEnum.Center
		rt.Cols(2).Style.TextAlignHorz = AlignHorzEnum.Right
		rt.Cols(2).Style.TextAlignVert = AlignVertEnum.Center
		rt.Cols(3).Style.TextAlignHorz = AlignHorzEnum.Left
		rt.Cols(3).Style.TextAlignVert = AlignVertEnum.Center

		rt.Cells(0, 0).Style.TextAlignHorz = AlignHorzEnum.Center
		rt.Cells(0, 0).Style.TextAlignVert = AlignVertEnum.Center


		rt.Cells(0, 1).Style.TextAlignHorz = AlignHorzEnum.Center
		rt.Cells(0, 1).Style.TextAlignVert = AlignVertEnum.Center
		rt.Cells(0, 2).Style.TextAlignHorz = AlignHorzEnum.Center
		rt.Cells(0, 2).Style.TextAlignVert = AlignVertEnum.Center
		rt.Cells(0, 3).Style.TextAlignHorz = AlignHorzEnum.Center
		rt.Cells(0, 3).Style.TextAlignVert = AlignVertEnum.Center

		Me.doc.RenderBlock(rt)


		'制限価格基準/工事価格基本=====================================
		'ヘッダーの印刷
		tmp = Chr(13) & Chr(10) & "制限価格基準："
		doc.Style.Font = New Drawing.Font("ＭＳ　ゴシック", 9)
		doc.RenderInlineText(tmp, FontStyle.Bold)


		'メインテーブル
		rt3 = New C1.C1Preview.RenderTable

		rt3.Style.GridLines.All = C1.C1Preview.LineDef.Default
		rt3.SplitVertBehavior = CType(2, SplitBehaviorEnum)
		rt3.RepeatGridLinesHorz = True


		If doc.PageLayout.Kind = CType(9, PageLayoutKindEnum) Then
			rt3.Style.Font = New Drawing.Font(prev.PreviewPane.Font.Name, 11)
		Else
			rt3.Style.Font = New Drawing.Font(prev.PreviewPane.Font.Name, 0.4 * 25)
		End If

		rt3.CellStyle.Padding.All = "1mm"
		' This replaces the value 2 set a few lines above, so rt3 ends with 1 while rt and rt2
		' keep 2.
		rt3.SplitVertBehavior = CType(1, SplitBehaviorEnum)

		rt3.Rows.Count = 0

		rt3.Cols.Count = 2

		For i = frmHead.vsgExplain.Rows.Fixed To frmHead.vsgExplain.Rows.Count - 1
            If frmHead.vsgExplain.Rows(i).Visible = True Then
                rt3.Rows.Count = rt3.Rows.Count + 1
                rt3.Cells(rt3.Rows.Count - 1, 0).Text = frmHead.vsgExplain(i, 0)
                rt3.Cells(rt3.Rows.Count - 1, 1).Text = frmHead.vsgExplain(i, 1)
            End If
		Next i


		rt3.Cols(0).Width = PaperSize * 0.2
		rt3.Cols(1).Width = PaperSize * 0.8


		rt3.Cols(0).Style.TextAlignHorz = AlignHorzEnum.Center
		rt3.Cols(1).Style.TextAlignHorz = AlignHorzEnum.Left

		' Scanning backwards means each inserted row only shifts rows already checked, so every
		' "基準名" row gets one 1 mm spacer row placed above it.
		For i = rt3.Rows.Count - 1 To 0 Step -1
            If rt3.Cells(i, 0).Text = "基準名" Then
                rt3.Rows.Insert(i)
                rt3.Rows(i).Height = "1mm"
            End If
		Next i

		rt3.Cols(0).Style.BackColor = System.Drawing.Color.LightGray

		Me.doc.RenderBlock(rt3)

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Returns a text height in inches, taken from the font's GetHeight divided by 96; empty text,
	''' or text that starts with a line feed or carriage return, gives 0.
	''' </summary>
	Private Function GetTextHeightPrinter(ByVal s As String, Optional ByVal bUnderLine As Boolean = False) As Double
		' 描画文字の縦サイズの取得
		Dim h2 As Double
		'//////////////////////////////////////////////////////////////////////////////////////////////////
		On Error Resume Next
		'//////////////////////////////////////////////////////////////////////////////////////////////////

		If s = "" Then
			GetTextHeightPrinter = 0
			Exit Function
		End If

		' 制御文字の場合．
		Select Case Asc(s)
        Case 10, 13
            GetTextHeightPrinter = 0
            Exit Function
		End Select
		GetTextHeightPrinter = (doc.Style.Font.GetHeight / 96)

		' Only when the font reports zero height, and only inside StartDoc and EndDoc, does it
		' measure with a direct graphics context and scale the height of "あ" by the ratio of the
		' two measured heights.
		If GetTextHeightPrinter = 0 Then

			If doc.IsStartEndDocMode Then
				' フォント設定書き込み
				Dim h1 As Double
				With doc
					doc.RenderDirectGraphicsBegin(0, 0)
					Using grpDirect As System.Drawing.Graphics = doc.CurrentDirectGraphics
						h1 = grpDirect.MeasureString(s, doc.Style.Font).Height
						h2 = grpDirect.MeasureString("あ", doc.Style.Font).Height

						grpDirect.Dispose()
					End Using
				End With
				GetTextHeightPrinter = GetTextHeightPrinter("あ") * h1 / h2
				doc.RenderDirectGraphicsEnd()
			End If
		End If

		'//////////////////////////////////////////////////////////////////////////////////////////////////
		If Err.Number Then
			Err.Clear()
		End If
		'//////////////////////////////////////////////////////////////////////////////////////////////////
	End Function

	''' <summary>
	''' Returns the first paper size in the preview printer's list whose Kind matches, or Nothing
	''' when the list is empty.
	''' </summary>
	Private Function GetPaperSizeFromKind(ByVal paperKind As System.Drawing.Printing.PaperKind) As System.Drawing.Printing.PaperSize
		Dim paperSize_Renamed As System.Drawing.Printing.PaperSize = Nothing
		For	Each paperSize_Renamed	In prev.PreviewPane.PrinterSettings.PaperSizes
			If paperSize_Renamed.Kind = paperKind Then
				Exit For
			End If
		Next
		GetPaperSizeFromKind = paperSize_Renamed
	End Function
End Class

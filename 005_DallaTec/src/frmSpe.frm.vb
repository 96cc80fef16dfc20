' Lays out a settings form whose rows come from the control table mcCtr. ResizeMe walks the table
' from row 0 to mnAlready and reads each row's kind. It picks a column-width set for the row,
' positions the matching element of one of several control arrays, and advances a running vertical
' cursor, nEndY. Frame rows close the previous frame, using its accumulated height, and move a
' form-level cursor, nFraEndY, downward. Each control kind has its own counter slot in nCont, so
' the n-th table row of a kind drives the n-th element of that kind's array. Table order must
' therefore match the array order. After the loop, the data panel, scroll viewport, form bounds
' and buttons are sized from the total height, capped to the screen working area.
Option Strict Off
Option Explicit On

Partial Friend Class formSpe
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Lays out all rows in one pass and then sizes the form. A progress message is shown during
	''' the pass and cleared at the end.
	''' </summary>
	Private Sub ResizeMe()
		
		'------------------------------------------------------------
		'   フォームのサイズをコントロールに合わせて調整
		'------------------------------------------------------------
		
		Dim nPosition As mdlSpe.genmControl
		Dim bHead As Boolean
		' bFrame is read when the next frame row closes the current frame, before it is
		' reassigned. It therefore always refers to the frame being closed.
		Dim bEnd, bFrame As Boolean
		
		' Takes its value from column 23 with a default of 0. Frame rows and label rows read it as
		' a half-row offset. List and grid rows read column 23 separately, into wRate, as a row
		' count.
		Dim nDataTop As Short
		Dim nWidthType As Short
		Dim nDataHeight As Integer
		Dim nColWidth() As Integer
		' Slot 0 is the loop row, slot 1 the title-label index, slot 2 the frame index. Slots 3 to
		' 11 count cboList, cboText, userOpt, txt, lbl, chk, lst, gridCri and cmd. Every counter
		' starts at 0 and is incremented before use, so element 0 of each array is never laid out;
		' the code reads txt(0), lst(0) and gridCri(0) only as size templates.
		Dim nCont(13) As Short
		Dim nTitleTop As Integer
		
		Dim i As Integer
		
		Dim nStartY As Short
		Dim nEndY As Integer
		Dim nFraEndY As Integer
		Dim nGridTop As Integer
		
		Dim nCtrTop As Integer
		Dim nScrollHeight As Integer
		Dim nFormHeight As Integer
		Dim ColWidthToLeft() As Integer
		
		Dim lTitleDefaultHeight As Integer
		
		Dim wRate As Double
		Dim wFont As System.Drawing.Font
		'UPGRADE_WARNING: Decimal への Double の変換は、Decimal に対して異なる丸め誤差を発生させる場合があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="C4EF5678-FD93-476E-8ED1-01A336ACFD47"' をクリックしてください。
		Dim wHeight As Decimal
		Dim wStr0, wStr1 As String
		Dim ss As Integer
		
		Dim wHeight2 As Double
		
		gsProcName = "formSpe.ResizeMe"
		gClsSpe.G_ProgressProc(gsSpeCode, "フォームをリサイズ中...")
		' The row height is the tallest of the template txt, cboList, lbl and chk heights plus 8.
		' For example, heights 19, 20, 13 and 17 give 28.
		lTitleDefaultHeight = txt(0).Height
		If lTitleDefaultHeight < cboList(0).Height Then
			lTitleDefaultHeight = cboList(0).Height
		End If
		If lTitleDefaultHeight < lbl(0).Height Then
			lTitleDefaultHeight = lbl(0).Height
		End If
		If lTitleDefaultHeight < chk(0).Height Then
			lTitleDefaultHeight = chk(0).Height
		End If
		lTitleDefaultHeight = lTitleDefaultHeight + 8
		' Keeps an 8 px top margin before the first frame.
		nFraEndY = 8
		
		' The loop variable is the array element nCont(0), so slot 0 always holds the current
		' table row.
		For nCont(0) = 0 To mnAlready
			' Column 1 of each row holds its control kind, which selects the layout branch below.
			nPosition = CType(mcCtr(nCont(0), 1)(0), mdlSpe.genmControl)
			Select Case nPosition
				Case mdlSpe.genmControl.eForm
					' The width spec comes from column 44 when it is non-empty, else from column
					' 42. nColWidth is used as per-column widths and ColWidthToLeft as the
					' matching left edges.
					If Len(mcCtr(nCont(0), 44)(0)) <> 0 Then
						nColWidth = GetVvpWidth(mcCtr(nCont(0), 44)(0))
					Else
						nColWidth = GetVvpWidth(mcCtr(nCont(0), 42)(0))
					End If
					ColWidthToLeft = GetVvpWidthToLeft(nColWidth)
				Case mdlSpe.genmControl.eFrame
					' Stores the frame's row so later rows in the frame can fall back to its width
					' spec.
					nStartY = nCont(0)
					' A non-zero frame index means a frame is already open and must be closed
					' before starting this one. For example, content ending at nEndY 100 gives a
					' frame height of 108. If that frame is visible, nFraEndY advances by 116: 8
					' px bottom padding plus an 8 px gap.
					If nCont(2) Then
						If nEndY > 0 Then
							fra(nCont(2)).Height = nEndY + 8
							If bFrame Then
								nFraEndY = nFraEndY + nEndY + 8 + 8
							End If
						Else
							fra(nCont(2)).Height = 0
							If bFrame Then
								nFraEndY = nFraEndY + nEndY + 8
							End If
						End If
					End If
					nCont(2) = nCont(2) + 1
					' Width fallback order is this row's column 44, this row's column 42, then row
					' 0's column 44, then row 0's column 42.
					If Len(mcCtr(nCont(0), 44)(0)) <> 0 Then
						nColWidth = GetVvpWidth(mcCtr(nCont(0), 44)(0))
					ElseIf Len(mcCtr(nCont(0), 42)(0)) <> 0 Then 
						nColWidth = GetVvpWidth(mcCtr(nCont(0), 42)(0))
					ElseIf Len(mcCtr(0, 44)(0)) <> 0 Then 
						nColWidth = GetVvpWidth(mcCtr(0, 44)(0))
					Else 
						nColWidth = GetVvpWidth(mcCtr(0, 42)(0))
					End If
					ColWidthToLeft = GetVvpWidthToLeft(nColWidth)
					'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
					bFrame = GetToBln(mcCtr(nCont(0), 11).TrueValue)
					'UPGRADE_WARNING: オブジェクト mcCtr().TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
					bHead = (Len(mcCtr(nCont(0), 15).TrueValue) <> 0)
					' A positive value pulls the frame up by half-rows. For example, 3 with a row
					' height of 28 gives (3-1)*28\2 = 28. It also makes the title a plain,
					' regular-font label and starts content at the frame's top edge. Otherwise
					' content starts 24 px down.
					nDataTop = ThatsNullInt(mcCtr(nCont(0), 23).TrueValue, 0)
					If nDataTop > 0 Then
						If bFrame Then
							nFraEndY = nFraEndY + ((nDataTop - 1) * lTitleDefaultHeight \ 2)
						End If
						lblFraTitle(nCont(2)).BorderStyle = System.Windows.Forms.BorderStyle.None
						lblFraTitle(nCont(2)).ForeColor = System.Drawing.SystemColors.WindowText
						lblFraTitle(nCont(2)).BackColor = Me.BackColor
						'UPGRADE_WARNING: オブジェクト lblFraTitle().Font の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						wFont = lblFraTitle(nCont(2)).Font
						lblFraTitle(nCont(2)).Font = New System.Drawing.Font(wFont.Name, wFont.Size, System.Drawing.FontStyle.Regular)
						lblFraTitle(nCont(2)).TextAlign = System.Drawing.ContentAlignment.MiddleLeft
						nEndY = 0
					Else
						nEndY = 24
					End If
					' The title shows only when the frame is visible and column 15 holds non-empty
					' text. SetBounds with these BoundsSpecified flags leaves the height
					' unchanged.
					lblFraTitle(nCont(2)).Visible = bFrame And bHead
					' The title and frame span from the left edge of column 1 to the right edge of
					' column 10.
					lblFraTitle(nCont(2)).SetBounds(ColWidthToLeft(1), nFraEndY, ColWidthToLeft(10) + nColWidth(10), 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
					fra(nCont(2)).Visible = bFrame
					' A visible title takes one row height above the frame box.
					If bFrame And bHead Then
						nFraEndY = nFraEndY + lTitleDefaultHeight
					End If
					fra(nCont(2)).SetBounds(ColWidthToLeft(1), nFraEndY, ColWidthToLeft(10) + nColWidth(10), 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
				' Rows of these kinds take no space and bump no counter, so they do not shift any
				' control-array index.
				Case mdlSpe.genmControl.eValContent, mdlSpe.genmControl.eValInfo
				Case Else
					' Width fallback here adds the enclosing frame's row, nStartY, between this
					' row and row 0.
					If Len(mcCtr(nCont(0), 44)(0)) <> 0 Then
						nColWidth = GetVvpWidth(mcCtr(nCont(0), 44)(0))
					ElseIf Len(mcCtr(nStartY, 44)(0)) <> 0 Then 
						nColWidth = GetVvpWidth(mcCtr(nStartY, 44)(0))
					ElseIf Len(mcCtr(nStartY, 42)(0)) <> 0 Then 
						nColWidth = GetVvpWidth(mcCtr(nStartY, 42)(0))
					ElseIf Len(mcCtr(0, 44)(0)) <> 0 Then 
						nColWidth = GetVvpWidth(mcCtr(0, 44)(0))
					Else 
						nColWidth = GetVvpWidth(mcCtr(0, 42)(0))
					End If
					ColWidthToLeft = GetVvpWidthToLeft(nColWidth)
					' Slot 1 indexes the shared title labels lblTitle, lblHead, lblHip and
					' lblInfo1, one set per non-frame row of any kind.
					nCont(1) = nCont(1) + 1
					If nPosition = mdlSpe.genmControl.eLabel Then
						' For label rows, a positive column-23 value moves the title by half-rows.
						' For example, with nEndY 24, value 4 and row 28: 24+(2*28\2) = 52. A
						' value of 1 gives -14, which raises the title. When column 11 is true,
						' the cursor jumps to the title line so the label sits on it.
						nDataTop = ThatsNullInt(mcCtr(nCont(0), 23).TrueValue, 0)
						'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						bEnd = GetToBln(mcCtr(nCont(0), 11).TrueValue)
						If nDataTop > 0 Then
							nTitleTop = nEndY + ((nDataTop - 2) * lTitleDefaultHeight \ 2)
							If bEnd Then
								nEndY = nTitleTop
							End If
						Else
							nTitleTop = nEndY
						End If
					Else
						nTitleTop = nEndY
						nDataTop = 0
					End If
					' A positive offset lets the title run from column 3 to the start of column
					' 10. Otherwise it is limited to column 3's width.
					If nDataTop Then
						lblTitle(nCont(1)).SetBounds(ColWidthToLeft(3), nTitleTop + 2, ColWidthToLeft(10) - ColWidthToLeft(3), 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
					Else
						lblTitle(nCont(1)).SetBounds(ColWidthToLeft(3), nTitleTop + 2, nColWidth(3), 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
					End If
					'			'--- 2007/01/29 ST 付加機能対応 -----------
					'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 12).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
					If GetToBln(mcCtr(nCont(0), 12).TrueValue) Then
						lblHead(nCont(1)).SetBounds(ColWidthToLeft(1), nTitleTop, nColWidth(1) + 1, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
					Else
						lblHead(nCont(1)).SetBounds(ColWidthToLeft(1), nTitleTop + 2, nColWidth(1) + 1, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
					End If
					'			'--- 2007/01/29 ED 付加機能対応 -----------
					lblHip(nCont(1)).SetBounds(ColWidthToLeft(7), nTitleTop + 2, nColWidth(7) + 1, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
					lblInfo1(nCont(1)).SetBounds(ColWidthToLeft(9), nTitleTop + 2, nColWidth(9) + 1, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
					'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
					If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
						lblTitle(nCont(1)).Visible = True
						lblHip(nCont(1)).Visible = (nDataTop = 0)
						lblInfo1(nCont(1)).Visible = (nDataTop = 0)
					End If
					' With no offset, the title auto-sizes on one line. Otherwise it wraps at the
					' width from column 3 to column 10.
					If nDataTop = 0 Then
						'UPGRADE_WARNING: System.Windows.Forms.Label に AutoSize の新しいデフォルト動作が適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="23DE5320-747E-4C82-A720-585F9C379A01"' をクリックしてください。
						lblTitle(nCont(1)).AutoSize = True
					Else
						'UPGRADE_WARNING: オブジェクト lblTitle().MaximumSize の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						lblTitle(nCont(1)).MaximumSize = New System.Drawing.Size(ColWidthToLeft(10) - ColWidthToLeft(3), 0)
						'UPGRADE_WARNING: System.Windows.Forms.Label に AutoSize の新しいデフォルト動作が適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="23DE5320-747E-4C82-A720-585F9C379A01"' をクリックしてください。
						lblTitle(nCont(1)).AutoSize = True
						' lblInfo1 is used as a measuring label with the same wrap width. Its text
						' is saved, it is cleared to get a one-line height, and it is restored
						' after the loop.
						wStr1 = lblInfo1(nCont(1)).Text
						'UPGRADE_WARNING: オブジェクト lblInfo1().MaximumSize の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						lblInfo1(nCont(1)).MaximumSize = New System.Drawing.Size(ColWidthToLeft(10) - ColWidthToLeft(3), 0)
						lblInfo1(nCont(1)).Text = ""
						'UPGRADE_WARNING: オブジェクト lblInfo1().Height の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						'UPGRADE_WARNING: オブジェクト lblTitle().Height の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						wHeight = lblInfo1(nCont(1)).Height
						'UPGRADE_WARNING: オブジェクト lblTitle().Height の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						If lblTitle(nCont(1)).Height <> wHeight Then
							wStr0 = ""
							For ss = 0 To lblTitle(nCont(1)).Text.Length - 1
								wStr0 = lblTitle(nCont(1)).Text.Substring(ss, 1)
								If GetLenB(wStr0) = 1 Then
									lblInfo1(nCont(1)).Text = lblInfo1(nCont(1)).Text & wStr0
									'UPGRADE_WARNING: オブジェクト lblInfo1().Height の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
									If lblInfo1(nCont(1)).Height > wHeight Then
										lblTitle(nCont(1)).Text = lblInfo1(nCont(1)).Text.Substring(0, lblInfo1(nCont(1)).Text.Length - 1)
										Exit For
									End If
								Else
									Exit For
								End If
							Next ss
						End If
						'UPGRADE_WARNING: オブジェクト lblInfo1().MaximumSize の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
						lblInfo1(nCont(1)).MaximumSize = New System.Drawing.Size(0, 0)
						lblInfo1(nCont(1)).Text = wStr1
					End If
					'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 30).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
					nWidthType = ThatsNullInt(mcCtr(nCont(0), 30).TrueValue, 0)
					Select Case nWidthType
						Case 0, 1
							nCtrTop = nColWidth(5)
						Case 2
							nCtrTop = ColWidthToLeft(8) - ColWidthToLeft(5)
						Case 3
							nCtrTop = ColWidthToLeft(10) - ColWidthToLeft(5)
						Case 4, 5
							lblTitle(nCont(1)).Visible = False
					End Select
					' A negative span, such as a left edge past the end column, is clamped to
					' width 0.
					If nCtrTop < 0 Then
						nCtrTop = 0
					End If
					
					Select Case nPosition
						Case mdlSpe.genmControl.eCboList
							nCont(3) = nCont(3) + 1
							' Each kind advances the cursor only when its column-11 flag is true,
							' so hidden rows take no vertical space.
							cboList(nCont(3)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								cboList(nCont(3)).Visible = True
								nEndY = nEndY + lTitleDefaultHeight
							End If
						Case mdlSpe.genmControl.eCboText
							nCont(4) = nCont(4) + 1
							cboText(nCont(4)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							cboText(nCont(4)).SelectionLength = 0
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								cboText(nCont(4)).Visible = True
								nEndY = nEndY + lTitleDefaultHeight
							End If
						Case mdlSpe.genmControl.eOptionBox
							nCont(5) = nCont(5) + 1
							userOpt(nCont(5)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								userOpt(nCont(5)).Visible = True
								' Option boxes advance by their own height plus 8 rather than by
								' the row height.
								nEndY = nEndY + userOpt(nCont(5)).Height + 8
							End If
						Case mdlSpe.genmControl.eCheckBox
							nCont(8) = nCont(8) + 1
							chk(nCont(8)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								chk(nCont(8)).Visible = True
								nEndY = nEndY + lTitleDefaultHeight
							End If
						Case mdlSpe.genmControl.eLabel
							nCont(7) = nCont(7) + 1
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 42).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 42).TrueValue) Then
								lbl(nCont(7)).BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
								lbl(nCont(7)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							Else
								lbl(nCont(7)).BorderStyle = System.Windows.Forms.BorderStyle.None
								lbl(nCont(7)).SetBounds(ColWidthToLeft(5), nEndY + 2, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							End If
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								' A label row with a title offset still consumes a row, but its
								' data label is not made visible.
								If nDataTop = 0 Then
									lbl(nCont(7)).Visible = True
								End If
								nEndY = nEndY + lTitleDefaultHeight
							End If
						Case mdlSpe.genmControl.eTextBox
							nCont(6) = nCont(6) + 1
							txt(nCont(6)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								txt(nCont(6)).Visible = True
								nEndY = nEndY + lTitleDefaultHeight
							End If
						Case mdlSpe.genmControl.eListBox
							nCont(9) = nCont(9) + 1
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 23).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							wRate = ThatsNullInt(mcCtr(nCont(0), 23).TrueValue, 0)
							If wRate <= 0 Then
								wRate = 1
							End If
							wRate = lst(0).Height * wRate
							lst(nCont(9)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, CInt(wRate))
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								lst(nCont(9)).Visible = True
								nEndY = nEndY + lst(nCont(9)).Height + 8
							End If
						Case mdlSpe.genmControl.eCommandButton
							nCont(11) = nCont(11) + 1
							cmd(nCont(11)).SetBounds(ColWidthToLeft(5), nEndY, nCtrTop, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								cmd(nCont(11)).Visible = True
								nEndY = nEndY + lTitleDefaultHeight
							End If
						Case mdlSpe.genmControl.eGrid
							nCont(10) = nCont(10) + 1
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 23).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							wRate = ThatsNullInt(mcCtr(nCont(0), 23).TrueValue, 0)
							'UPGRADE_WARNING: オブジェクト gridCri(0).Rows().HeightDisplay の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							wRate = wRate * gridCri(0).Rows(0).HeightDisplay
							wRate = wRate + gridCri(0).Height - gridCri(0).ClientSize.Height + 1
							' Gives the grid top for types 1 to 3, one 16+8 px step below the
							' title line.
							nGridTop = nEndY + 16 + 8
							' Type 0 places the grid beside the title from column 5. Types 1 to 3
							' place it under the title from column 3, ending at column 6, 8 or 10.
							' Types 4 and 5 are pulled up 8 px and start at column 3 or column 1.
							Select Case nWidthType
								Case 0
									gridCri(nCont(10)).SetBounds(ColWidthToLeft(5), nEndY, ColWidthToLeft(10) - ColWidthToLeft(5), CInt(wRate))
								Case 1
									gridCri(nCont(10)).SetBounds(ColWidthToLeft(3), nGridTop, ColWidthToLeft(6) - ColWidthToLeft(3), CInt(wRate))
								Case 2
									gridCri(nCont(10)).SetBounds(ColWidthToLeft(3), nGridTop, ColWidthToLeft(8) - ColWidthToLeft(3), CInt(wRate))
								Case 3
									gridCri(nCont(10)).SetBounds(ColWidthToLeft(3), nGridTop, ColWidthToLeft(10) - ColWidthToLeft(3), CInt(wRate))
								Case 4
									gridCri(nCont(10)).SetBounds(ColWidthToLeft(3), nEndY - 8, ColWidthToLeft(10) - ColWidthToLeft(3), CInt(wRate))
								Case 5
									gridCri(nCont(10)).SetBounds(ColWidthToLeft(1), nEndY - 8, ColWidthToLeft(10) - ColWidthToLeft(1), CInt(wRate))
							End Select
							'UPGRADE_WARNING: オブジェクト mcCtr(nCont(0), 11).TrueValue の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							If GetToBln(mcCtr(nCont(0), 11).TrueValue) Then
								gridCri(nCont(10)).Visible = True
								nEndY = nEndY + gridCri(nCont(10)).Height + 8
								' Types 1 to 3 add the 24 px title step to the cursor and move the
								' head, hip and info labels to the grid top. Types 4 and 5 remove
								' the 8 px separator added above.
								Select Case nWidthType
									Case 1, 2, 3
										nEndY = nEndY + 16 + 8
										lblHead(nCont(1)).Top = nGridTop + 2
										lblHip(nCont(1)).Top = nGridTop + 2
										lblInfo1(nCont(1)).Top = nGridTop + 2
									Case 4, 5
										nEndY = nEndY - 8
								End Select
							Else
								gridCri(nCont(10)).Visible = False
							End If
							' NAME and STAND split the client width left after UNIT and PRICE
							' equally, with a minimum of 33. For example, 400-60-80 = 260 gives
							' 130 each.
							wHeight2 = gridCri(nCont(10)).ClientSize.Width
							'UPGRADE_WARNING: オブジェクト gridCri().Cols().WidthDisplay の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							wHeight2 = wHeight2 - gridCri(nCont(10)).Cols.Item("UNIT").WidthDisplay - gridCri(nCont(10)).Cols.Item("PRICE").WidthDisplay
							wHeight2 = Int(wHeight2 / 2)
							If wHeight2 < 33 Then
								wHeight2 = 33
							End If
							gridCri(nCont(10)).Cols.Item("NAME").Width = CInt(wHeight2)
							gridCri(nCont(10)).Cols.Item("STAND").Width = CInt(wHeight2)
					End Select
					
			End Select
		Next nCont(0)
		' Closes the last frame the same way the loop closes earlier frames, but without the
		' zero-height case.
		fra(nCont(2)).Height = nEndY + 8
		If bFrame Then
			nFraEndY = nFraEndY + nEndY + 8 + 8
		End If
		' Drops the trailing 8 px gap from the total content height.
		nDataHeight = nFraEndY - 8
		' The overall form width always comes from row 0's width spec.
		If Len(mcCtr(0, 44)(0)) <> 0 Then
			nColWidth = GetVvpWidth(mcCtr(0, 44)(0))
		Else
			nColWidth = GetVvpWidth(mcCtr(0, 42)(0))
		End If
		ColWidthToLeft = GetVvpWidthToLeft(nColWidth)
		' wRate is reused as the usable viewport height. It is the working-area height minus the
		' form's non-client height, minus 16 and the OK button height. Content taller than this is
		' shown in the scroll viewport at this height.
		wRate = System.Windows.Forms.Screen.GetWorkingArea(Me).Bottom - System.Windows.Forms.Screen.GetWorkingArea(Me).Top - Me.Height + Me.ClientRectangle.Height - 16 - cmdOK.Height
		If nDataHeight > wRate Then
			nScrollHeight = CInt(wRate)
		Else
			nScrollHeight = nDataHeight
		End If
		' Both panels span the content width plus the column-1 margin on each side. The base panel
		' also adds room for a vertical scroll bar.
		picScrollData.SetBounds(0, 0, ColWidthToLeft(10) + nColWidth(10) + ColWidthToLeft(1) * 2, nDataHeight)
		picScrollBase.SetBounds(0, 0, ColWidthToLeft(10) + nColWidth(10) + ColWidthToLeft(1) * 2 + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, nScrollHeight)
		' nCtrTop is reused as the outer form width and nEndY as the form top.
		nCtrTop = picScrollBase.Width + Me.Width - Me.ClientRectangle.Width
		nFormHeight = nScrollHeight + cmdOK.Height + 16 + Me.Height - Me.ClientRectangle.Height
		' Centers the form and then shifts it right by 26 px per additional open instance. For
		' example, a gnSpeCount of 3 shifts it 52 px. The / division is converted to Integer on
		' assignment.
		i = (System.Windows.Forms.Screen.GetWorkingArea(Me).Right - System.Windows.Forms.Screen.GetWorkingArea(Me).Left - nCtrTop) / 2 + System.Windows.Forms.Screen.GetWorkingArea(Me).Left + (mdlSpe.gnSpeCount - 1) * 26
		nEndY = (System.Windows.Forms.Screen.GetWorkingArea(Me).Bottom - System.Windows.Forms.Screen.GetWorkingArea(Me).Top - nFormHeight) / 2 + System.Windows.Forms.Screen.GetWorkingArea(Me).Top
		Me.SetBounds(i, nEndY, nCtrTop, nFormHeight)
		' The version button is shown only when mdlSpe.gbStaffMode is true.
		cmdVersion.Visible = mdlSpe.gbStaffMode
		cmdVersion.SetBounds(8, nScrollHeight + 8, 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
		' OK and Cancel sit 8 px below the viewport, right-aligned with a 32 px right margin and
		' an 8 px gap between them.
		cmdOK.SetBounds(Me.ClientRectangle.Width - cmdOK.Width - cmdCancel.Width - 32, nScrollHeight + 8, 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
		cmdCancel.SetBounds(cmdOK.Left + cmdOK.Width + 8, nScrollHeight + 8, 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
		gClsSpe.G_ProgressProc(gsSpeCode, "")
	End Sub
End Class

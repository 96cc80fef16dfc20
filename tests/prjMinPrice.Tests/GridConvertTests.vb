Imports Xunit
Imports C1.Win.C1FlexGrid
Imports prjMinPrice

' The grid helpers every grid of the program draws and styles its cells with (mdlGridConvert).
Public Class GridConvertTests

	<Fact>
	Sub StyleClears_TakeOnlyTheCellGivenOffAStyleItSharesWithOthers()
		Using g As New C1FlexGrid
			' Cells 1 to 3 share one style; cell 4 is only red and cell 5 has no style.
			g.Rows.Count = 2 : g.Cols.Count = 6
			SetGridStyle(g, 1, 1, 1, 4, "_RED")
			SetGridBackColor(g, 1, 1, 1, 3, Drawing.Color.Yellow)
			Dim shown As Func(Of Integer, String) = Function(c) g.GetCellStyleDisplay(1, c).ForeColor.Name & "/" & g.GetCellStyleDisplay(1, c).BackColor.Name
			SetGridBackColorClear(g, 1, 1)
			SetGridStyleClear(g, 1, 2)
			Assert.Equal({shown(4), shown(5), "Red/Yellow"}, Enumerable.Range(1, 3).Select(shown))
			' The same elements given again find their style as it was.
			SetGridStyle(g, 1, 2, "_RED")
			SetGridBackColor(g, 1, 2, Drawing.Color.Yellow)
			Assert.Equal("Red/Yellow", shown(2))
		End Using
	End Sub

	<Fact>
	Sub DrawGridQuantDotedLine_EndsOnARowFourPixelsHigh()
		Dim drawn As Integer
		Dim t As New Threading.Thread(Sub()
										  Using g As New C1FlexGrid With {.DrawMode = DrawModeEnum.OwnerDraw, .Size = New Drawing.Size(200, 100)}
											  g.Rows.Count = 3 : g.Cols.Count = 2
											  g.Rows(1).Height = 4
											  AddHandler g.OwnerDrawCell, Sub(s, e)
																			  DrawGridQuantDotedLine(g, e, 1)
																			  drawn += 1
																		  End Sub
											  Using b As New Drawing.Bitmap(200, 100)
												  g.DrawToBitmap(b, New Drawing.Rectangle(0, 0, 200, 100))
											  End Using
										  End Using
									  End Sub) With {.IsBackground = True}
		t.Start()
		Assert.True(t.Join(10000))
		Assert.True(drawn >= 6)
	End Sub

End Class

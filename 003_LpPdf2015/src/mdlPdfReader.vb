Option Strict Off
Option Explicit On

Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Graphics

''' <summary>
''' PDF を PdfPig で読み gdtTj に入れる。座標はページ左上が原点で、Y は下へ増える。
''' 文字(Operator 'Tj'): 書かれた順に続く文字(同じ大きさ・同じベースライン・前の文字の終わりから始まる)を 1 つにし、
''' X1 = 左端, Y1 = 上端(ベースライン + 文字の大きさ), X2 = 右端, Y2 = ベースライン, Tfs = 文字の大きさ。
''' 罫線(Operator 'l'): パスの直線 1 本ごとに X1,Y1 - X2,Y2。ReportId は 0(帳票はあとで決める)。
''' </summary>
Module mdlPdfReader

    Friend Sub ReadPdfToStreamTj(ByVal sFileFullName As String)
        Using doc As PdfDocument = PdfDocument.Open(sFileFullName)
            For Each pg As Page In doc.GetPages()
                ' The order counter restarts on every page. Within a page, every text run is
                ' numbered before any line segment.
                Dim lOrder As Integer = 0
                Dim sb As New System.Text.StringBuilder
                Dim lFirst As Letter = Nothing
                Dim lLast As Letter = Nothing

                For Each lt As Letter In pg.Letters
                    ' A run ends when the size changes, the baseline Y moves by more than 0.01, or
                    ' the gap from the previous letter's end exceeds 30% of its size in either
                    ' direction. For example, at 10 pt with the previous letter ending at 100, a
                    ' start at 103.5 begins a new run, and 102 does not.
                    If lLast IsNot Nothing AndAlso (lt.PointSize <> lLast.PointSize _
                            OrElse Math.Abs(lt.StartBaseLine.Y - lLast.StartBaseLine.Y) > 0.01 _
                            OrElse Math.Abs(lt.StartBaseLine.X - lLast.EndBaseLine.X) > lLast.PointSize * 0.3) Then
                        AddTj(pg, lOrder, sb.ToString(), lFirst, lLast)
                        sb.Clear()
                        ' Clearing lFirst lets the next line take the current letter as the start
                        ' of the new run.
                        lFirst = Nothing
                    End If
                    If lFirst Is Nothing Then lFirst = lt
                    sb.Append(lt.Value)
                    lLast = lt
                Next
                ' The last run of the page has no following letter to end it, so it is added here.
                If lFirst IsNot Nothing Then AddTj(pg, lOrder, sb.ToString(), lFirst, lLast)

                ' Only straight Line commands become rows. Every other path command is skipped.
                For Each pa As PdfPath In pg.ExperimentalAccess.Paths
                    For Each sp As PdfSubpath In pa
                        For Each cmd As PdfSubpath.IPathCommand In sp.Commands
                            If TypeOf cmd Is PdfSubpath.Line Then
                                Dim ln As PdfSubpath.Line = cmd
                                ' PDF Y grows upward from the bottom, so it is subtracted from the
                                ' page height. For example, height 842 and y 800 give 42.
                                AddTjRow(pg.Number, lOrder, "l", "", ln.From.X, pg.Height - ln.From.Y, ln.To.X, pg.Height - ln.To.Y, 0)
                            End If
                        Next
                    Next
                Next
            Next
        End Using
    End Sub

    Private Sub AddTj(ByVal pg As Page, ByRef lOrder As Integer, ByVal sText As String, ByVal lFirst As Letter, ByVal lLast As Letter)
        ' VB Trim removes only spaces. Runs made only of spaces are dropped without using an order
        ' number.
        If Trim(sText) = "" Then Exit Sub
        ' Both Y values come from the first letter, and X2 comes from the last letter's end. For
        ' example, height 842, baseline 700 and size 10 give Y1 132 and Y2 142.
        AddTjRow(pg.Number, lOrder, "Tj", sText, lFirst.StartBaseLine.X, pg.Height - lFirst.StartBaseLine.Y - lFirst.PointSize, _
                 lLast.EndBaseLine.X, pg.Height - lFirst.StartBaseLine.Y, lFirst.PointSize)
    End Sub

    Private Sub AddTjRow(ByVal lPageNo As Integer, ByRef lOrder As Integer, ByVal sOperator As String, ByVal sText As String, _
                         ByVal dX1 As Double, ByVal dY1 As Double, ByVal dX2 As Double, ByVal dY2 As Double, ByVal dTfs As Double)
        Dim dr As DataRow = gdtTj.NewRow
        ' lOrder is ByRef, so each row's number carries back to the page loop.
        lOrder = lOrder + 1
        dr.Item("PageNo") = lPageNo
        dr.Item("ReportId") = 0
        dr.Item("ObjOrder") = lOrder
        dr.Item("Operator") = sOperator
        ' Text longer than 255 characters is cut.
        dr.Item("Text") = Left(sText, 255)
        ' Math.Round on a Decimal rounds halves to even by default. For example, 1.005 is stored
        ' as 1.00 and 1.015 as 1.02.
        dr.Item("X1") = Math.Round(CDec(dX1), 2)
        dr.Item("Y1") = Math.Round(CDec(dY1), 2)
        dr.Item("X2") = Math.Round(CDec(dX2), 2)
        dr.Item("Y2") = Math.Round(CDec(dY2), 2)
        dr.Item("Tfs") = Math.Round(CDec(dTfs), 2)
        gdtTj.Rows.Add(dr)
    End Sub

End Module

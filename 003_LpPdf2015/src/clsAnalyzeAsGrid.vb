Option Strict Off
Option Explicit On

''' <summary>
''' 1 ページの文字(gdtTj の Tj/TJ)を表として見る。Y1 が近い文字を 1 行にまとめ(上から 0 行目)、
''' 行の中は X1 の順に 1 列目、2 列目…とする。SetYtoRow で選んだ行の列を GetColData で返す。
''' </summary>
Friend Class clsAnalyzeAsGrid

    ''' <summary>
    ''' The break is decided against the previous character, not the row's first one. So Y1 values
    ''' of 100, 101.5 and 103 form one row even though they span 3.
    ''' </summary>
    Private Const mcROW_DIFF As Decimal = 2D       '同じ行とみなす Y1 の差

    Private mlPageNo As Integer
    Private mcRowY As New List(Of Decimal)          '行の先頭の文字の Y1
    Private mcRowYEnd As New List(Of Decimal)       '行の最後の文字の Y1
    Private msRowText As New List(Of List(Of String))
    ''' <summary>
    ''' -1 means no current row, and GetColData then returns "".
    ''' </summary>
    Private mlCurrentRow As Integer = -1

    Friend Property PageNo() As Integer
        Get
            Return mlPageNo
        End Get
        Set(ByVal Value As Integer)
            mlPageNo = Value
        End Set
    End Property

    '行と列を作る
    Friend Sub Analyze()
        ' Sorting by Y1 first lets the loop decide row breaks by comparing only neighbouring
        ' characters.
        Dim drText() As DataRow = gdtTj.Select("PageNo=" & mlPageNo & " AND (Operator='Tj' OR Operator='TJ')", "Y1,X1,ObjOrder")
        Dim lstRow As New List(Of DataRow)

        mcRowY.Clear() : mcRowYEnd.Clear() : msRowText.Clear()
        mlCurrentRow = -1
        ' The loop runs one step past the last index; the extra pass with i = Length only flushes
        ' the row still being collected.
        For i As Integer = 0 To drText.Length
            If i = drText.Length OrElse (lstRow.Count > 0 AndAlso drText(i).Item("Y1") - lstRow(lstRow.Count - 1).Item("Y1") > mcROW_DIFF) Then
                If lstRow.Count > 0 Then
                    mcRowY.Add(lstRow(0).Item("Y1"))
                    mcRowYEnd.Add(lstRow(lstRow.Count - 1).Item("Y1"))
                    ' Within a row, text is reordered by X1. OrderBy is stable, so characters with
                    ' equal X1 keep their Y1, ObjOrder order.
                    msRowText.Add(lstRow.OrderBy(Function(r) CDec(r.Item("X1"))).Select(Function(r) CStr(r.Item("Text"))).ToList())
                End If
                lstRow.Clear()
            End If
            If i < drText.Length Then lstRow.Add(drText(i))
        Next
    End Sub

    ''' <summary>Y の行(0 から)。無ければ -1。bSetCurrent なら GetColData の行にする</summary>
    Friend Function SetYtoRow(ByVal cY As Decimal, ByVal bSetCurrent As Boolean) As Integer
        Dim lRow As Integer = -1
        For i As Integer = 0 To mcRowY.Count - 1
            ' The first row whose first-to-last Y1 range contains cY wins. A Y in the gap between
            ' two rows matches none and gives -1.
            If cY >= mcRowY(i) AndAlso cY <= mcRowYEnd(i) Then lRow = i : Exit For
        Next
        ' A miss with bSetCurrent also clears the current row, so GetColData returns ""
        ' afterwards.
        If bSetCurrent Then mlCurrentRow = lRow
        Return lRow
    End Function

    ''' <summary>今の行の lCol 列目(1 から)の文字。無ければ ""</summary>
    Friend Function GetColData(ByVal lCol As Integer) As Object
        If mlCurrentRow < 0 OrElse lCol < 1 OrElse lCol > msRowText(mlCurrentRow).Count Then Return ""
        Return msRowText(mlCurrentRow)(lCol - 1)
    End Function

    ''' <summary>今の行の "開始列,終了列"(1 から、両端を含む)の文字を空白でつないだもの</summary>
    Friend Function GetColDataRange(ByVal sRange As String) As Object
        ' The appended "," ensures sD(1) exists. "2,4" joins the non-empty columns 2 to 4 with
        ' single spaces, so "A","","C" gives "A C". If the end is before the start, the result is
        ' "".
        Dim sD() As String = Split(ThatsNull(sRange) & ",", ",")
        Dim lBegin As Integer = ThatsNullNum(sD(0))
        Dim lEnd As Integer = ThatsNullNum(sD(1), lBegin)
        Dim lst As New List(Of String)
        For l As Integer = lBegin To lEnd
            If ThatsNull(GetColData(l)) <> "" Then lst.Add(GetColData(l))
        Next
        Return String.Join(" ", lst)
    End Function

End Class

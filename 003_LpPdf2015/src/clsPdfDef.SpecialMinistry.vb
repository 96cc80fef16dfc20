' Reshapes the in-memory heading table gdtHead for special report layouts before output. Each
' routine selects one report id's rows, ordered by ReportNo and LineNo, and edits them in place;
' it may also delete rows or append new ones to the same table. Because Select returns a fixed
' array, rows appended during a pass are not visited by that pass. The routines fold continuation
' rows into the row above and expand multi-line Temp1–Temp3 text into report 6 heading, line and
' footing rows, prune empty rows, carry a name down to unit rows that lack one, and hand editing
' to a form and then clear Temp1. Every routine runs under On Error Resume Next, so a failing
' statement is skipped and the pass carries on.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Friend Class clsPdfDef

    ''' <summary>指定帳票(特殊処理用)の見出しファイルデータを作成する
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialKokudokoutuusyou(ByVal eTargetReport As menmReport)
        On Error Resume Next
        Dim drNewRow As DataRow
        Dim mblnDeleteS As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim mlngSyoLine As Integer
        Dim mlngShokeiNum As Integer
        Dim mlngLineNo As Integer
        Dim mstrSplitS(5) As String
        Dim mstrSplitName() As String
        Dim mstrSplitUnit() As String
        Dim mstrSplitQuantity() As String
        Dim mstrSplitStand() As String
        Dim mintNum As Integer
        Dim mintFUN As Integer
        Dim mintHI As Integer
        Dim mintMove As Integer
        Dim mintCount1 As Integer
        Dim mintCount2 As Integer
        Dim mintCount3 As Integer

        '見出しファイルデータを検索
        Dim drHead() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If drHead Is Nothing = False Then
            If drHead.Length > 0 Then
                ' Walks backwards so that a continuation row is met before the row above it. A
                ' continuation row has no level or name text but has standard or Temp text. Its
                ' four values are saved, the row is deleted, and the flag makes the next row
                ' visited absorb them; that row is the one before it in ReportNo/LineNo order.
                For i = drHead.Length - 1 To 0 Step -1
                    If mblnDeleteS = False Then
                        If ThatsNull(drHead(i)("Level0")).Length _
                        + ThatsNull(drHead(i)("Level1")).Length _
                        + ThatsNull(drHead(i)("Level2")).Length _
                        + ThatsNull(drHead(i)("Level3")).Length _
                        + ThatsNull(drHead(i)("hName")).Length _
                        = 0 Then
                            ' A row that is empty in every one of these columns as well is left as
                            ' it is, and the flag stays off.
                            If ThatsNull(drHead(i)("hStand")).Length _
                            + ThatsNull(drHead(i)("Temp1")).Length _
                            + ThatsNull(drHead(i)("Temp2")).Length _
                            + ThatsNull(drHead(i)("Temp3")).Length _
                            > 0 Then
                                '次グループを検索・・・先ず見出しレベル３
                                mstrSplitS(0) = ThatsNull(drHead(i)("hStand"))
                                mstrSplitS(1) = ThatsNull(drHead(i)("Temp1"))
                                mstrSplitS(2) = ThatsNull(drHead(i)("Temp2"))
                                mstrSplitS(3) = ThatsNull(drHead(i)("Temp3"))
                                drHead(i).Delete()
                                mblnDeleteS = True
                            End If
                        End If
                    Else
                        ' hStand is joined with no separator, while Temp1–Temp3 gain a CrLf. Each
                        ' Temp column thus becomes a CrLf-separated list that the third pass
                        ' splits back into lines: Temp1 "Pipe" plus saved "Valve" gives "Pipe"
                        ' CrLf "Valve".
                        drHead(i).Item("hStand") = drHead(i).Item("hStand") & mstrSplitS(0)
                        drHead(i).Item("Temp1") = drHead(i).Item("Temp1") & vbCrLf & mstrSplitS(1)
                        drHead(i).Item("Temp2") = drHead(i).Item("Temp2") & vbCrLf & mstrSplitS(2)
                        drHead(i).Item("Temp3") = drHead(i).Item("Temp3") & vbCrLf & mstrSplitS(3)
                        ' Clearing the flag means the absorbing row is not itself tested as a
                        ' continuation, so it is kept even if its own levels and name are empty.
                        mblnDeleteS = False
                    End If
                Next
                ' Appends any Outline1 text to hName with one space, then blanks Outline1, so the
                ' name tested in the next pass includes it. Trim drops the space when hName was
                ' empty.
                For i = 0 To drHead.Length - 1
                    If ThatsNull(drHead(i).Item("Outline1")).Length > 0 Then
                        drHead(i).Item("hName") = Trim(ThatsNull(drHead(i).Item("hName")) & " " & ThatsNull(drHead(i).Item("Outline1")))
                        drHead(i).Item("Outline1") = ""
                    End If
                Next
                For i = 0 To drHead.Length - 1
                    ' Only live rows with no level text are expanded. The RowState check skips
                    ' rows deleted by the merge pass, whose fields can no longer be read.
                    If drHead(i).RowState <> DataRowState.Deleted AndAlso ThatsNull(drHead(i).Item("Level0")).Length _
                    + ThatsNull(drHead(i).Item("Level1")).Length _
                    + ThatsNull(drHead(i).Item("Level2")).Length _
                    + ThatsNull(drHead(i).Item("Level3")).Length = 0 Then
                        If ThatsNull(drHead(i).Item("hName")).Length > 0 Then
                            ' mlngSyoLine is one running code shared by heading rows and their
                            ' detail lines, so codes do not repeat within a call. A heading with
                            ' two names takes 1, its lines take 2 and 3, and the next heading
                            ' takes 4.
                            mlngSyoLine = mlngSyoLine + 1
                            mlngShokeiNum = mlngSyoLine
                            If Len(ThatsNull(drHead(i).Item("Temp1"))) > 0 Then
                                ' Temp1 holds the names, Temp2 the units and Temp3 the quantities,
                                ' one per CrLf-separated line. An empty column becomes a
                                ' one-element array, so index 0 can be read below.
                                mstrSplitName = Split(ThatsNull(drHead(i).Item("Temp1")), vbCrLf)
                            Else
                                ReDim mstrSplitName(0)
                            End If
                            If Len(ThatsNull(drHead(i).Item("Temp2"))) > 0 Then
                                mstrSplitUnit = Split(ThatsNull(drHead(i).Item("Temp2")), vbCrLf)
                            Else
                                ReDim mstrSplitUnit(0)
                            End If
                            If Len(ThatsNull(drHead(i).Item("Temp3"))) > 0 Then
                                mstrSplitQuantity = Split(ThatsNull(drHead(i).Item("Temp3")), vbCrLf)
                            Else
                                ReDim mstrSplitQuantity(0)
                            End If
                            mintCount1 = 0
                            mintCount2 = 0
                            mintCount3 = 0
                            ' mstrSplitStand runs parallel to mstrSplitName and collects the
                            ' standard text for each name. Every slot starts as an empty string.
                            ReDim mstrSplitStand(UBound(mstrSplitName))
                            For j = 0 To UBound(mstrSplitStand)
                                mstrSplitStand(j) = ""
                            Next
                            ' Chooses the heading quantity. A first name starting with a
                            ' full-width ＜ supplies its number through GetNumInText and is then
                            ' skipped as a line, because mintCount1 becomes 1. Otherwise a nonzero
                            ' first quantity means the row's own Quantity1 is used, and failing
                            ' both the quantity is 1.
                            If VB.Left(mstrSplitName(0), 1) = "＜" Then
                                mintNum = GetNumInText(mstrSplitName(0))
                                mintCount1 = mintCount1 + 1
                            ElseIf ThatsNullNum(mstrSplitQuantity(0)) <> 0 Then
                                mintNum = CInt(drHead(i).Item("Quantity1"))
                            Else
                                mintNum = 1
                            End If
                            '見出し中の";"があれば、合並に仮数量等を上げる
                            mintFUN = mintCount1
                            ' When the count of names, less any skipped ＜ line, differs from the
                            ' count of quantities, names containing a semicolon are treated as
                            ' standard text of the name above. Scanning downward, each such entry
                            ' is prefixed to the previous slot's stand, later entries shift left
                            ' and both arrays shrink by one, so the index stays valid. Names A, b;
                            ' and c; with one quantity become name A with stand "b;c;".
                            If UBound(mstrSplitName) - mintCount1 <> UBound(mstrSplitQuantity) Then
                                For mintHI = UBound(mstrSplitName) To mintCount1 + 1 Step -1
                                    If mstrSplitName(mintHI).IndexOf(";"c) > -1 Then
                                        mstrSplitStand(mintHI - 1) = mstrSplitName(mintHI) & mstrSplitStand(mintHI)
                                        For mintMove = mintHI + 1 To UBound(mstrSplitName)
                                            mstrSplitName(mintMove - 1) = mstrSplitName(mintMove)
                                            mstrSplitStand(mintMove - 1) = mstrSplitStand(mintMove)
                                        Next
                                        ReDim Preserve mstrSplitName(UBound(mstrSplitName) - 1)
                                        ReDim Preserve mstrSplitStand(UBound(mstrSplitStand) - 1)
                                    End If
                                Next
                            End If
                            '見出し中のスペースがあれば、合並に仮数量等を上げる
                            If UBound(mstrSplitName) - mintCount1 <> UBound(mstrSplitQuantity) Then
                                For mintHI = UBound(mstrSplitName) To mintCount1 + 1 Step -1
                                    If mstrSplitName(mintHI).IndexOf(" "c) > -1 Then
                                        mstrSplitStand(mintHI - 1) = mstrSplitName(mintHI) & mstrSplitStand(mintHI)
                                        For mintMove = mintHI + 1 To UBound(mstrSplitName)
                                            mstrSplitName(mintMove - 1) = mstrSplitName(mintMove)
                                            mstrSplitStand(mintMove - 1) = mstrSplitStand(mintMove)
                                        Next
                                        ReDim Preserve mstrSplitName(UBound(mstrSplitName) - 1)
                                        ReDim Preserve mstrSplitStand(UBound(mstrSplitStand) - 1)
                                    End If
                                Next
                            End If
                            '見出しをコピーする
                            drHead(i).Item("UserCode") = mlngShokeiNum
                            drHead(i).Item("UserCodeType") = 6
                            drHead(i).Item("Temp1") = ""
                            drHead(i).Item("Temp2") = ""
                            drHead(i).Item("Temp3") = ""
                            ' Adds the heading row of report 6. ReportNo and UserCode are the
                            ' heading code, LineNo is 0 and Quantity1 is the count chosen above.
                            drNewRow = gdtHead.NewRow()
                            drNewRow("ReportId") = 6
                            drNewRow("ReportNo") = mlngShokeiNum
                            drNewRow("PageNo") = 0
                            drNewRow("LineNo") = 0
                            drNewRow("Musi") = 0                      '無視
                            drNewRow("hName") = drHead(i).Item("hName")
                            drNewRow("hStand") = drHead(i).Item("hStand")
                            drNewRow("hUnit") = drHead(i).Item("hUnit")
                            drNewRow("Quantity1") = mintNum
                            drNewRow("Quantity2") = 0
                            drNewRow("Price1") = 0
                            drNewRow("Price2") = 0
                            drNewRow("Total1") = 0
                            drNewRow("Total2") = 0
                            drNewRow("UserCode") = mlngShokeiNum                     'コード
                            drNewRow("UserCodeType") = 6
                            gdtHead.Rows.Add(drNewRow)
                            ' Detail rows are added only if the first name after any skipped ＜
                            ' line is non-empty.
                            If Len(mstrSplitName(mintCount1)) > 0 Then
                                mlngLineNo = 1
                                ' mintCount1 indexes names, while mintCount2 and mintCount3 index
                                ' units and quantities from 0. After a skipped ＜ line, the second
                                ' name therefore pairs with the first unit and the first quantity.
                                ' Empty names add no rows but still advance all three counters,
                                ' which keeps them aligned.
                                Do While mintCount1 <= UBound(mstrSplitName)
                                    If Len(mstrSplitName(mintCount1)) > 0 Then
                                        ' Each detail line takes the next code. The code is stored
                                        ' as the line's UserCode and is also used as the ReportNo
                                        ' of its footing row.
                                        mlngSyoLine = mlngSyoLine + 1
                                        drNewRow = gdtHead.NewRow()
                                        drNewRow("ReportId") = 6
                                        drNewRow("ReportNo") = mlngShokeiNum
                                        drNewRow("LineNo") = mlngLineNo
                                        drNewRow("PageNo") = 0
                                        drNewRow("Musi") = 0
                                        drNewRow("hName") = mstrSplitName(mintCount1)
                                        drNewRow("hStand") = ThatsNull(mstrSplitStand(mintCount1))
                                        ' A missing unit falls back to "・", and a missing quantity
                                        ' falls back to 0.
                                        If mintCount2 <= UBound(mstrSplitUnit) Then
                                            drNewRow("hUnit") = mstrSplitUnit(mintCount2)
                                        Else
                                            drNewRow("hUnit") = "・"
                                        End If
                                        If mintCount3 <= UBound(mstrSplitQuantity) Then
                                            drNewRow("Quantity1") = ThatsNullNum(mstrSplitQuantity(mintCount3))
                                        Else
                                            drNewRow("Quantity1") = 0
                                        End If
                                        drNewRow("Quantity2") = 0
                                        drNewRow("Price1") = 0
                                        drNewRow("Price2") = 0
                                        drNewRow("Total1") = 0
                                        drNewRow("Total2") = 0
                                        drNewRow("UserCode") = mlngSyoLine
                                        drNewRow("UserCodeType") = 6
                                        gdtHead.Rows.Add(drNewRow)
                                        mlngLineNo = mlngLineNo + 1
                                        '足のデータを作る
                                        drNewRow = gdtHead.NewRow()
                                        drNewRow("ReportId") = 6
                                        drNewRow("ReportNo") = mlngSyoLine
                                        drNewRow("LineNo") = 0
                                        drNewRow("PageNo") = 0
                                        drNewRow("Musi") = 0
                                        drNewRow("hName") = mstrSplitName(mintCount1)
                                        drNewRow("hStand") = ThatsNull(mstrSplitStand(mintCount1))
                                        If mintCount2 <= UBound(mstrSplitUnit) Then
                                            drNewRow("hUnit") = mstrSplitUnit(mintCount2)
                                        Else
                                            drNewRow("hUnit") = "・"
                                        End If
                                        drNewRow("Quantity1") = 1
                                        drNewRow("Quantity2") = 0
                                        drNewRow("Price1") = 0
                                        drNewRow("Price2") = 0
                                        drNewRow("Total1") = 0
                                        drNewRow("Total2") = 0
                                        drNewRow("UserCode") = mlngSyoLine                     'コード
                                        drNewRow("UserCodeType") = 6
                                        gdtHead.Rows.Add(drNewRow)
                                    End If
                                    mintCount1 = mintCount1 + 1
                                    mintCount2 = mintCount2 + 1
                                    mintCount3 = mintCount3 + 1
                                Loop
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>特殊処理用帳票（国土交通省統合工事・見出し）の見出しを手動で申請する
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialKokudokoutuusyouT(ByVal eTargetReport As menmReport)
        On Error Resume Next
        Dim i As Integer

        'フォームで設定
        Using frmBuf As New frmSpecial
            With frmBuf
                ' Opens frmSpecial for the target report; the Using block also disposes the form
                ' when it ends.
                .ShowMethod0(eTargetReport)
                .Close()
                .Dispose()
            End With
        End Using

        '一般用ではない場合は、Temp1をフラグにも使っているためクリア
        For i = 0 To gdtHead.Rows.Count - 1
            ' Runs after the form returns and blanks Temp1 on every row of gdtHead, not only the
            ' rows of eTargetReport.
            gdtHead.Rows(i).Item("Temp1") = ""
        Next
    End Sub

    ''' <summary>指定帳票の見出しファイルデータからNull行を削除する
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialDeleteNullLine(ByVal eTargetReport As menmReport)
        On Error Resume Next
        Dim i As Integer

        '見出しファイルデータを検索
        Dim drHead() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If drHead Is Nothing = False Then
            If drHead.Length > 0 Then
                For i = 0 To drHead.Length - 1
                    ' Rows with ReportNo 0 are never removed here.
                    If drHead(i)("ReportNo") > 0 Then
                        '見出しレベル０〜３・名称・規格が無いとき
                        If ThatsNull(drHead(i)("Level0")).Length _
                        + ThatsNull(drHead(i)("Level1")).Length _
                        + ThatsNull(drHead(i)("Level2")).Length _
                        + ThatsNull(drHead(i)("Level3")).Length _
                        + ThatsNull(drHead(i)("hName")).Length _
                        + ThatsNull(drHead(i)("hStand")).Length _
                        = 0 Then
                            '無視の見出し以外のとき
                            If drHead(i)("Musi") = 0 AndAlso drHead(i)("BodyDelimiter") = 0 Then
                                ' Deletes only rows whose Level0–Level3, hName and hStand are all
                                ' empty and whose Musi and BodyDelimiter are both 0. Delete on a
                                ' row added in this session removes it from the table, while a
                                ' loaded row is only marked Deleted. drHead is a snapshot, so the
                                ' loop index stays valid either way.
                                drHead(i).Delete()
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>指定帳票(特殊処理用)の見出しファイルデータを作成する
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks>事例 京都府向け月別内訳書</remarks>
    Private Sub SetMdbStreamHeadSpecialKyotofuUtiwake(ByVal eTargetReport As menmReport)
        On Error Resume Next
        Dim i As Integer
        Dim strWk As String = ""

        '見出しファイルデータを検索
        Dim drHead() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If drHead Is Nothing = False Then
            If drHead.Length > 0 Then

                '名称の無い行に直前の名称を設定
                For i = 0 To drHead.Length - 1
                    ' Only rows with ReportNo above 0 and a non-empty hUnit take part; other rows
                    ' neither receive a name nor change the remembered one.
                    If drHead(i)("ReportNo") > 0 Then
                        If Len(ThatsNull(drHead(i)("hUnit"))) > 0 Then
                            ' A named row updates strWk and an unnamed row takes it: a row named
                            ' "Concrete" followed by an unnamed row with a unit gives the second
                            ' row "Concrete". strWk is not reset between ReportNo groups, so a
                            ' name can carry into the next group. Unnamed rows before any named
                            ' one get an empty string.
                            If Len(drHead(i)("hName")) > 0 Then
                                strWk = drHead(i)("hName")
                            Else
                                drHead(i)("hName") = strWk
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

End Class

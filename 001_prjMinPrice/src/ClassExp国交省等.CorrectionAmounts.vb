' Fills the per-kind correction amounts in m補正 and then adjusts them by rules read from the
' Exp_Marume table. The first pass walks every match that gclsDataExp finds and stores its Result
' in one field of the cost group for that row's Kind, chosen by Mdl (80 to 83) and Sml. The second
' pass reads the Exp_Marume rows for the same Mdl range and works out a multiplier of 1, -1 or 0
' for each row. It applies that multiplier to the matching field in m補正(0) through m補正(3). The
' second pass rewrites values the first pass stored, so the two passes must run in this order. Any
' runtime error ends the method early, shows a message box and is cleared.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class ClassExp国交省等

    Public Sub Get_補正金額の取得()
        On Error GoTo Err_

        ' Holds the multiplier for the current Exp_Marume row: 1 leaves the field unchanged, -1
        ' flips its sign, and 0 clears it.
        Dim dblCount As Decimal
        Dim dblHosei As Decimal
        Dim i As Integer
        Dim p As Integer
        Dim strBuff() As String
        Dim strSQL As String
        Dim strField() As String
        Dim adoRecordset As DataTable
        Dim j As Integer

        '-------------------------------------------------------------------------------
        '   補正金額の取得
        '-------------------------------------------------------------------------------
        With gclsDataExp

            ' FindFirst and FindNext take the same match arguments, so the loop scans one
            ' consistent set of rows and stops only when NoMatch becomes true.
            .FindFirst(-1, -999999, -999999, -999999, 0)
            Do Until .NoMatch

                ' The value is captured before branching, so every case below assigns the same
                ' Result to whichever field the Mdl/Sml pair selects.
                dblHosei = .Result

                Select Case .Mdl

                    '   共通仮設費
                    Case 80
                        ' Sml values with no case here, such as 5 or 6, store nothing. The field
                        ' then keeps whatever value it held before.
                        Select Case .Sml
                            Case 1 : Me.m補正(.Kind).共通仮設費.支給品 = dblHosei
                            Case 2 : Me.m補正(.Kind).共通仮設費.桁等購入 = dblHosei
                            Case 3 : Me.m補正(.Kind).共通仮設費.事業損失防止費 = dblHosei
                            Case 4 : Me.m補正(.Kind).共通仮設費.補正額 = dblHosei
                            Case 7 : Me.m補正(.Kind).共通仮設費.機器単体費 = dblHosei
                            Case 8 : Me.m補正(.Kind).共通仮設費.工場製作原価 = dblHosei
                            Case 9 : Me.m補正(.Kind).共通仮設費.現場発生材 = dblHosei
                            Case 10 : Me.m補正(.Kind).共通仮設費.管材費 = dblHosei
                            Case 11 : Me.m補正(.Kind).共通仮設費.土壌調査等費 = dblHosei
                        End Select

                        '   現場管理費
                    Case 81
                        ' Sml 3 has no case under Mdl 81, so its Result is dropped.
                        Select Case .Sml
                            Case 1 : Me.m補正(.Kind).現場管理費.支給品 = dblHosei
                            Case 2 : Me.m補正(.Kind).現場管理費.補正額 = dblHosei
                            Case 4 : Me.m補正(.Kind).現場管理費.機器単体費 = dblHosei
                            Case 5 : Me.m補正(.Kind).現場管理費.工場製作原価 = dblHosei
                            Case 6 : Me.m補正(.Kind).現場管理費.土壌調査等費 = dblHosei
                            Case 7 : Me.m補正(.Kind).現場管理費.現場発生材 = dblHosei
                            Case 8 : Me.m補正(.Kind).現場管理費.管材費 = dblHosei
                        End Select

                        '   一般管理費
                    Case 82
                        ' Under Mdl 82, only Sml 1, 3, 4 and 5 are stored.
                        Select Case .Sml
                            Case 1 : Me.m補正(.Kind).一般管理費.補正額 = dblHosei
                            Case 3 : Me.m補正(.Kind).一般管理費.機器単体費 = dblHosei
                            Case 4 : Me.m補正(.Kind).一般管理費.土壌調査等費 = dblHosei
                            Case 5 : Me.m補正(.Kind).一般管理費.現場発生材 = dblHosei
                        End Select

                        '   土壌処分費
                    Case 83
                        Select Case .Sml
                            ' Sml starts at 0 for this group, unlike the other groups.
                            Case 0 : Me.m補正(.Kind).処分費.直工内処分費 = dblHosei
                            Case 1 : Me.m補正(.Kind).処分費.共仮内処分費 = dblHosei
                        End Select

                End Select

                ' Moving to the next match must happen on every pass through the loop; without it
                ' NoMatch never changes and the loop never ends.
                .FindNext(-1, -999999, -999999, -999999)
            Loop
        End With

        '-------------------------------------------------------------------------------
        '   Exp_Marume ﾃｰﾌﾞﾙにおいて補正率なのか？額なのか？判断する
        '-------------------------------------------------------------------------------
        strSQL = "SELECT * FROM Exp_Marume " & _
                     "WHERE ([Mdl] BetWeen 80 And 83) " & _
                     "ORDER BY [Mdl], [Sml];"
        ' Rows come back sorted by Mdl and then Sml. Each row touches only its own field, so the
        ' order matters only if one Mdl/Sml pair appears more than once.
        adoRecordset = gclsDBExp.DataTable(strSQL)

        ' Using disposes the table after both checks and the loops. A null result or zero rows
        ' skips the second pass entirely.
        Using adoRecordset
            If (adoRecordset IsNot Nothing) AndAlso (adoRecordset.Rows.Count > 0) Then
                For j = 0 To adoRecordset.Rows.Count - 1

                    ' The multiplier is reset for each row, so one row's -1 or 0 never carries
                    ' over to the next.
                    dblCount = 1
                    '----------------------------------------------------------
                    '   補正率なのか？額なのか？判断する
                    '----------------------------------------------------------
                    If ThatsNullNum(adoRecordset.Rows(j)("LclStr1"), 0) = 1 Then
                        '   割(%)
                        dblCount = -1
                    End If

                    '----------------------------------------------------------
                    '   適用条件があるのかをみる
                    '----------------------------------------------------------
                    If Len(ThatsNull(adoRecordset.Rows(j)("LclStr4"))) > 0 Then
                        ' LclStr4 holds comma-separated conditions. Empty entries, such as the one
                        ' left by a trailing comma, are skipped by the length check below.
                        strBuff = Split(ThatsNull(adoRecordset.Rows(j)("LclStr4")), ",")
                        For p = 0 To UBound(strBuff)
                            If Len(strBuff(p)) > 0 Then
                                strField = Split(strBuff(p), ":")
                                ' Growing the array to two slots lets strField(1) be read even
                                ' when an entry has no colon.
                                ReDim Preserve strField(1)

                                ' The key is compared in upper case, so "not" and "Not" also
                                ' match. Unknown keys leave the multiplier unchanged.
                                Select Case UCase(strField(0))

                                    Case "NOT"
                                        ' For example, with "NOT:2" and geExp equal to 2, the
                                        ' multiplier becomes 0. This overrides a -1 set from
                                        ' LclStr1, so the field is cleared rather than negated.
                                        If geExp = ThatsNullNum(strField(1), 0) Then
                                            dblCount = 0
                                        End If

                                    Case "ONLY"
                                        ' For example, with "ONLY:3" and geExp equal to 2, the
                                        ' multiplier becomes 0. With several conditions, any
                                        ' failing one leaves it at 0.
                                        If geExp <> ThatsNullNum(strField(1), 0) Then
                                            dblCount = 0
                                        End If

                                End Select
                            End If
                        Next
                    End If

                    ' A multiplier of 1 would leave every value unchanged, so the row is skipped.
                    If dblCount = 1 Then Continue For

                    ' Each row is applied to all four kinds, indices 0 through 3, not just one
                    ' Kind. An index outside m補正's bounds raises an error that jumps to Err_.
                    For i = 0 To 3
                        ' The Mdl/Sml cases mirror the first pass, so a multiplier lands on the
                        ' same field that pass filled. For example, a stored 500 under Mdl 80, Sml
                        ' 1 with multiplier -1 becomes -500.
                        Select Case ThatsNullInt(adoRecordset.Rows(j)("Mdl"))
                            Case 80
                                With Me.m補正(i)
                                    Select Case ThatsNullInt(adoRecordset.Rows(j)("Sml"))
                                        Case 1   ' 支給品
                                            .共通仮設費.支給品 = Me.m補正(i).共通仮設費.支給品 * dblCount
                                        Case 2   ' 桁等購入
                                            .共通仮設費.桁等購入 = Me.m補正(i).共通仮設費.桁等購入 * dblCount
                                        Case 3   ' 事業損失防止費
                                            .共通仮設費.事業損失防止費 = Me.m補正(i).共通仮設費.事業損失防止費 * dblCount
                                        Case 4   ' 補正額
                                            .共通仮設費.補正額 = Me.m補正(i).共通仮設費.補正額 * dblCount
                                        Case 7   ' 機器単体費
                                            .共通仮設費.機器単体費 = Me.m補正(i).共通仮設費.機器単体費 * dblCount
                                        Case 8   ' 工場製作原価
                                            .共通仮設費.工場製作原価 = Me.m補正(i).共通仮設費.工場製作原価 * dblCount
                                        Case 9   ' 現場発生材
                                            .共通仮設費.現場発生材 = Me.m補正(i).共通仮設費.現場発生材 * dblCount
                                        Case 10   ' 管材費
                                            .共通仮設費.管材費 = Me.m補正(i).共通仮設費.管材費 * dblCount
                                        Case 11   ' 土壌調査等費
                                            .共通仮設費.土壌調査等費 = Me.m補正(i).共通仮設費.土壌調査等費 * dblCount
                                    End Select
                                End With
                            Case 81
                                With Me.m補正(i)
                                    Select Case ThatsNullInt(adoRecordset.Rows(j)("Sml"))
                                        Case 1   ' 支給品
                                            .現場管理費.支給品 = Me.m補正(i).現場管理費.支給品 * dblCount
                                        Case 2   ' 補正額
                                            .現場管理費.補正額 = Me.m補正(i).現場管理費.補正額 * dblCount
                                        Case 4   ' 機器単体費
                                            .現場管理費.機器単体費 = Me.m補正(i).現場管理費.機器単体費 * dblCount
                                        Case 5   ' 工場製作原価
                                            .現場管理費.工場製作原価 = Me.m補正(i).現場管理費.工場製作原価 * dblCount
                                        Case 6   ' 土壌調査等費
                                            .現場管理費.土壌調査等費 = Me.m補正(i).現場管理費.土壌調査等費 * dblCount
                                        Case 7   ' 現場発生材
                                            .現場管理費.現場発生材 = Me.m補正(i).現場管理費.現場発生材 * dblCount
                                        Case 8   ' 管材費
                                            .現場管理費.管材費 = Me.m補正(i).現場管理費.管材費 * dblCount
                                    End Select
                                End With
                            Case 82
                                With Me.m補正(i)
                                    Select Case ThatsNullInt(adoRecordset.Rows(j)("Sml"))
                                        Case 1   ' 補正額
                                            .一般管理費.補正額 = Me.m補正(i).一般管理費.補正額 * dblCount
                                        Case 3   ' 機器単体費
                                            .一般管理費.機器単体費 = Me.m補正(i).一般管理費.機器単体費 * dblCount
                                        Case 4   ' 土壌調査等費
                                            .一般管理費.土壌調査等費 = Me.m補正(i).一般管理費.土壌調査等費 * dblCount
                                        Case 5   ' 現場発生材
                                            .一般管理費.現場発生材 = Me.m補正(i).一般管理費.現場発生材 * dblCount
                                    End Select
                                End With
                            Case 83
                                With Me.m補正(i)
                                    Select Case ThatsNullInt(adoRecordset.Rows(j)("Sml"))
                                        Case 0   ' 直工内処分費
                                            .処分費.直工内処分費 = Me.m補正(i).処分費.直工内処分費 * dblCount
                                        Case 1   ' 共仮内処分費
                                            .処分費.共仮内処分費 = Me.m補正(i).処分費.共仮内処分費 * dblCount
                                    End Select
                                End With
                        End Select
                    Next
                Next
            End If
        End Using

' This label is also reached when the method finishes normally, which is why the error number is
' checked. After an error, m補正 may hold first-pass values without the second-pass adjustments.
Err_:
        If Err.Number <> 0 Then
            ' The error number and description are added to the message to help identify which
            ' step failed.
            MsgBox("補正金額の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, vbOKOnly, "エラーメッセージ")
            ' The error is cleared here, so the caller returns normally and is not told about the
            ' failure.
            Err.Clear()
        End If

    End Sub
End Class

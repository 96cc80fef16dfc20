' Loads rate-table rows for several expense categories from the Expenses database, then computes
' the 共通仮設費 rate and amount for one estimate index. Get_経費範囲の取得 must run first: it fills the
' shared 経費範囲 thresholds and coefficients (Field1–Field6) that Sum_Exp_共通仮設費 reads, and it writes
' 技術者間接費 rates straight into mtExpPer. Sum_Exp drives the calculation by calling Sum_Exp_Detail,
' which runs the cost steps in a fixed order. Results go to the class-level arrays mtExpPer,
' mtExpPrice, mtTargetPriceGassan and m合算, indexed by nMit.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Partial Friend Class ClassExp国交省等

    ''' <summary>
    ''' Each query selects by Big = the current geExp, a fixed Mdl category code and a Sml code,
    ''' mostly taken from the current selection in mnExp. Only the first row is read, and null
    ''' fields become 0 through ThatsNullNum. When a query returns no rows, the matching 経費範囲 entry
    ''' keeps whatever values it held before.
    ''' </summary>
    Public Sub Get_経費範囲の取得()
        ' Any runtime error jumps to ErrorHandler, so every lookup after the failing one is
        ' skipped.
        On Error GoTo ErrorHandler
        
        Dim nMit As Integer
        Dim nMdl As Integer
        Dim nSml As Integer
        
        Dim SQL As String
        
        SQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(mdlMe.geExp) & " AND [Mdl] = 2 AND [Sml] = " & CStr(mnExp.共通仮設費.工種区分.Value) & ";"
        Using tbl As DataTable = MdlDatabase.gclsDbExp.DataTable(SQL)
            If (Not tbl Is Nothing AndAlso tbl.Rows.Count > 0) Then
                経費範囲.共通仮設費.Field1 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field1"), 0)
                経費範囲.共通仮設費.Field2 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field2"), 0)
                経費範囲.共通仮設費.Field3 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field3"), 0)
                経費範囲.共通仮設費.Field4 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field4"), 0)
                経費範囲.共通仮設費.Field5 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field5"), 0)
                経費範囲.共通仮設費.Field6 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field6"), 0)
            End If
        End Using
        
        SQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(mdlMe.geExp) & " AND [Mdl] = 8 AND [Sml] = " & CStr(mnExp.ImageUp.基本率.Value) & ";"
        Using tbl As DataTable = MdlDatabase.gclsDbExp.DataTable(SQL)
            If (Not tbl Is Nothing AndAlso tbl.Rows.Count > 0) Then
                経費範囲.ImageUp.Field1 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field1"), 0)
                経費範囲.ImageUp.Field2 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field2"), 0)
                経費範囲.ImageUp.Field3 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field3"), 0)
                経費範囲.ImageUp.Field4 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field4"), 0)
                経費範囲.ImageUp.Field5 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field5"), 0)
                経費範囲.ImageUp.Field6 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field6"), 0)
            End If
        End Using
         
        SQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(mdlMe.geExp) & " AND [Mdl] = 1 AND [Sml] = " & CStr(mnExp.現場管理費.工種区分.Value) & ";"
        Using tbl As DataTable = MdlDatabase.gclsDbExp.DataTable(SQL)
            If (Not tbl Is Nothing AndAlso tbl.Rows.Count > 0) Then
                経費範囲.現場管理費.Field1 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field1"), 0)
                経費範囲.現場管理費.Field2 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field2"), 0)
                経費範囲.現場管理費.Field3 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field3"), 0)
                経費範囲.現場管理費.Field4 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field4"), 0)
                経費範囲.現場管理費.Field5 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field5"), 0)
                経費範囲.現場管理費.Field6 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field6"), 0)
            End If
        End Using
        
        ' Under eUserPublic the 一般管理費 row is keyed by the 現場管理費 工種区分 selection instead of the
        ' 一般管理費 基本率 selection.
        If mdlMe.geExp <> genumExpDisp.eUserPublic Then
            SQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(mdlMe.geExp) & " AND [Mdl] = 3 AND [Sml] = " & CStr(mnExp.一般管理費.基本率.Value) & ";"
        Else
            SQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(mdlMe.geExp) & " AND [Mdl] = 3 AND [Sml] = " & CStr(mnExp.現場管理費.工種区分.Value) & ";"
            
        End If
        Using tbl As DataTable = MdlDatabase.gclsDbExp.DataTable(SQL)
            If (Not tbl Is Nothing AndAlso tbl.Rows.Count > 0) Then
                経費範囲.一般管理費.Field1 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field1"), 0)
                経費範囲.一般管理費.Field2 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field2"), 0)
                経費範囲.一般管理費.Field3 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field3"), 0)
                経費範囲.一般管理費.Field4 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field4"), 0)
                経費範囲.一般管理費.Field5 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field5"), 0)
                経費範囲.一般管理費.Field6 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field6"), 0)
            End If
        End Using
                
        
        ' The 機器管理費 row is always Sml 1, whatever the user has selected.
        SQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(mdlMe.geExp) & " AND [Mdl] = 36 AND [Sml] = 1;"
        Using tbl As DataTable = MdlDatabase.gclsDbExp.DataTable(SQL)
            If (Not tbl Is Nothing AndAlso tbl.Rows.Count > 0) Then
                経費範囲.機器管理費.Field1 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field1"), 0)
                経費範囲.機器管理費.Field2 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field2"), 0)
                経費範囲.機器管理費.Field3 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field3"), 0)
                経費範囲.機器管理費.Field4 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field4"), 0)
                経費範囲.機器管理費.Field5 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field5"), 0)
                経費範囲.機器管理費.Field6 = mdlProc.ThatsNullNum(tbl.Rows(0)("Field6"), 0)
            End If
        End Using
        
        ' One query fetches both the selected 技術者間接費 code and code 18, and the loop below routes
        ' each row by its Sml.
        SQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(mdlMe.geExp) & " AND [Mdl] = 35 AND ([Sml] = " & CStr(mnExp.機器間接費.技術者間接費.Value) & " OR [Sml]=18);"
        Using tbl As DataTable = MdlDatabase.gclsDbExp.DataTable(SQL)
            If (Not tbl Is Nothing AndAlso tbl.Rows.Count > 0) Then
                For nMit = 0 To tbl.Rows.Count - 1
                    nSml = mdlProc.ThatsNullInt(tbl.Rows(nMit)("Sml"))
                    ' The selected code is tested first, so if the selection is itself 18, the row
                    ' goes to 技術者間接費 and 技術者間接費SI is left unchanged.
                    If nSml = mnExp.機器間接費.技術者間接費.Value Then
                        ' The rate is written for indexes 0 through 3, but only where that index's
                        ' 技術者間接費 mode is eCalc, so a fixed value set for that index is kept.
                        For nMdl = 0 To 3
                            If mtExpCalcMode(nMdl).技術者間接費 = genumExpCalcMode.eCalc Then
                                mtExpPer(nMdl).機器間接費.技術者間接費 = mdlProc.ThatsNullNum(tbl.Rows(nMit)("Field1"), 0)
                            End If
                        Next
                    ElseIf nSml = 18 Then
                        For nMdl = 0 To 3
                            If mtExpCalcMode(nMdl).技術者間接費 = genumExpCalcMode.eCalc Then
                                mtExpPer(nMdl).機器間接費.技術者間接費SI = mdlProc.ThatsNullNum(tbl.Rows(nMit)("Field1"), 0)
                            End If
                        Next
                    End If
                Next
            End If
        End Using

' Normal completion also falls through to this label; the message appears only when Err.Number is
' nonzero, and Err is cleared so the caller sees no error.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("経費範囲の取得中にエラーが発生しました" & vbCrLf & vbCrLf & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Resets the 機器間接費 state through Sum_Exp_機器間接費Init before calculating; the loop covers index 0
    ''' only. Resume Next lets the calculation continue past errors, which are cleared at the end.
    ''' </summary>
    Public Sub Sum_Exp()
        On Error Resume Next
  
        Sum_Exp_機器間接費Init()
 
        Dim nMit As Integer
        For nMit = 0 To 0
            Call Sum_Exp_Detail(nMit)
        Next
        If Err.Number Then Err.Clear() '015
    End Sub

    ''' <summary>
    ''' The steps run in this order on the same index; under Resume Next, a failing statement is
    ''' skipped and the following steps still run.
    ''' </summary>
    Public Sub Sum_Exp_Detail(ByVal nMit As Integer)
        On Error Resume Next
        Call Sum_Exp_共通仮設費(nMit)
        Call Sum_Exp_ImageUp(nMit)
        Call Sum_Exp_純工事費(nMit)
        Call Sum_Exp_現場管理費(nMit)
        Call Sum_Exp_機器間接費(nMit)
        Call Sum_Exp_工事原価(nMit)
        Call Sum_Exp_一般管理費(nMit)
        Call Sum_Exp_消費税前値引き(nMit)
        Call Sum_Exp_工事価格(nMit)
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' When the discount is in use, its allowed amount AllowCur is set to its Total; when it is
    ''' unused, nothing changes.
    ''' </summary>
    Private Sub Sum_Exp_消費税前値引き(ByVal nMit As Integer)
        On Error Resume Next
        Dim i As Integer
        i = nMit
        With mDisp.消費税前値引き(i)
            If .IsUsed = False Then Exit Sub
            .AllowCur = .Total
        End With
        If Err.Number Then Err.Clear()
    End Sub


    ''' <summary>
    ''' Derives the 共通仮設費 rate, from the rate table or back from a fixed price, then applies the
    ''' adjustment factors for the current geExp and turns the overall rate into an amount.
    ''' </summary>
    Private Sub Sum_Exp_共通仮設費(ByVal nMit As Integer)
        On Error Resume Next
        ' The rate base is the combined direct cost when 合算 is set, otherwise this index's own
        ' direct cost.
        If m合算(nMit).合算 = True Then
            mtTargetPriceGassan(nMit).直接工事費 = m合算(nMit).直接工事費
        Else
            mtTargetPriceGassan(nMit).直接工事費 = mtExpPrice(nMit).直接工事費
        End If

        Call Get_処分費_共通仮設費(nMit)

        ' Field5 is the lower threshold (at or below it the flat rate Field1 applies), Field6 is
        ' the upper threshold (above it the flat rate Field4 applies), and between them the rate
        ' is base^Field3 × Field2 rounded to 2 places.
        Select Case mtExpCalcMode(nMit).共通仮設費
            Case genumExpCalcMode.eCalc
                '工種区分率
                Select Case geExp
                    Case genumExpDisp.eDouro
                        ' eDouro has no upper cap. Example: base 1,000,000, Field3 −0.5, Field2
                        ' 1000 gives 0.001 × 1000 = 1.00.
                        If mtTargetPriceGassan(nMit).直接工事費 <= 経費範囲.共通仮設費.Field5 Then
                            mtExpPer(nMit).共通仮設費.工種区分 = 経費範囲.共通仮設費.Field1
                        Else
                            mtExpPer(nMit).共通仮設費.工種区分 = Round((mtTargetPriceGassan(nMit).直接工事費 ^ 経費範囲.共通仮設費.Field3) * 経費範囲.共通仮設費.Field2, 2)
                        End If
                    Case genumExpDisp.eOkugai
                        Select Case mtTargetPriceGassan(nMit).直接工事費
                            Case Is <= 経費範囲.共通仮設費.Field5
                                mtExpPer(nMit).共通仮設費.工種区分 = 経費範囲.共通仮設費.Field1
                            Case Is <= 経費範囲.共通仮設費.Field6
                                ' eOkugai scales the base by 0.001 first. Example: base 4,000,000
                                ' becomes 4000; 4000^−0.5 ≈ 0.01581, and × Field2 100 gives 1.58.
                                mtExpPer(nMit).共通仮設費.工種区分 = Round(((mtTargetPriceGassan(nMit).直接工事費 * 0.001) ^ 経費範囲.共通仮設費.Field3) * 経費範囲.共通仮設費.Field2, 2)
                            Case Else

                                mtExpPer(nMit).共通仮設費.工種区分 = 経費範囲.共通仮設費.Field4
                        End Select
                    Case Else
                        Select Case mtTargetPriceGassan(nMit).直接工事費
                            Case Is <= 経費範囲.共通仮設費.Field5
                                mtExpPer(nMit).共通仮設費.工種区分 = 経費範囲.共通仮設費.Field1
                            Case Is <= 経費範囲.共通仮設費.Field6
                                mtExpPer(nMit).共通仮設費.工種区分 = Round((mtTargetPriceGassan(nMit).直接工事費 ^ 経費範囲.共通仮設費.Field3) * 経費範囲.共通仮設費.Field2, 2)
                            Case Else
                                mtExpPer(nMit).共通仮設費.工種区分 = 経費範囲.共通仮設費.Field4
                        End Select
                End Select

            ' No table lookup in fixed-price mode; the rate is derived below from the entered
            ' amount.
            Case genumExpCalcMode.eFixedPrice
        End Select


        Select Case mtExpCalcMode(nMit).共通仮設費
            Case genumExpCalcMode.eFixedPrice
                ' The rate is back-calculated from the fixed amount against the own (not combined)
                ' direct cost. Example: 1,234,567 / 20,000,000 × 100 = 6.172835, which goes to
                ' RoundUp at 2 places. A base of zero or less gives rate 0 and avoids dividing by
                ' zero.
                Select Case mtTargetPrice(nMit).直接工事費
                    Case Is > 0
                        mtExpPer(nMit).共通仮設費.工種区分 = RoundUp(mtExpPrice(nMit).共通仮設費 / mtTargetPrice(nMit).直接工事費 * 100, 2)
                    Case Else
                        mtExpPer(nMit).共通仮設費.工種区分 = 0
                End Select
                ' Additive adjustments are set to 0 and multipliers to 1, so the fixed-price rate
                ' passes through unchanged.
                mtExpPer(nMit).共通仮設費.全体率 = mtExpPer(nMit).共通仮設費.工種区分
                mtExpPer(nMit).共通仮設費.工事場所区分 = 0
                mtExpPer(nMit).共通仮設費.海上輸送 = 0
                mtExpPer(nMit).共通仮設費.維持補正 = 1
                mtExpPer(nMit).共通仮設費.大都市補正 = 1
                mtExpPer(nMit).共通仮設費.被災地労働 = 1 ' 01.07.27
                mtExpPer(nMit).共通仮設費.市街地特別 = 1 '01/07/31
            ' Every mode except eFixedPrice combines the 工種区分 rate with the location and
            ' correction factors; the formula depends on geExp.
            Case Else
                Select Case geExp
                    Case genumExpDisp.eKouwan
                        ' The three parts are simply summed, with no rounding.
                        mtExpPer(nMit).共通仮設費.全体率 = mtExpPer(nMit).共通仮設費.工種区分 + mtExpPer(nMit).共通仮設費.工事場所区分 + mtExpPer(nMit).共通仮設費.海上輸送
                    Case genumExpDisp.eDouro
                        Select Case mnExp.共通仮設費.工種区分.Value
                            ' Only 工種区分 selection 7 applies 維持補正 as a multiplier on the sum.
                            Case 7 '維持管理
                                mtExpPer(nMit).共通仮設費.全体率 = (mtExpPer(nMit).共通仮設費.工種区分 + mtExpPer(nMit).共通仮設費.工事場所区分) * mtExpPer(nMit).共通仮設費.維持補正
                            Case Else
                                mtExpPer(nMit).共通仮設費.全体率 = (mtExpPer(nMit).共通仮設費.工種区分 + mtExpPer(nMit).共通仮設費.工事場所区分)
                        End Select
                    Case genumExpDisp.eKokudo
                        ' Zero multipliers are treated as 1 so they cannot wipe out the rate.
                        If mtExpPer(nMit).共通仮設費.大都市補正 = 0 Then mtExpPer(nMit).共通仮設費.大都市補正 = 1 '国交省以外から自動更新のため
                        If mtExpPer(nMit).共通仮設費.被災地労働 = 0 Then mtExpPer(nMit).共通仮設費.被災地労働 = 1 ' 01.07..27
                        If mtExpPer(nMit).共通仮設費.市街地特別 = 0 Then mtExpPer(nMit).共通仮設費.市街地特別 = 1 ' 01/07/31
                        ' 工事場所区分 is dropped whenever 大都市補正 or 市街地特別 is active. Example: 工種区分 5.00
                        ' × 大都市補正 1.1 = 5.50, with 場所 zeroed and 被災地労働 1, gives 5.50; with both at
                        ' 1, 場所 0.5 and 被災地労働 1.2, it gives (5 + 0.5) × 1.2 = 6.60.
                        If mtExpPer(nMit).共通仮設費.大都市補正 <> 1 OrElse mtExpPer(nMit).共通仮設費.市街地特別 <> 1 Then
                            mtExpPer(nMit).共通仮設費.工事場所区分 = 0
                        End If
                        mtExpPer(nMit).共通仮設費.全体率 = Round(((Round((mtExpPer(nMit).共通仮設費.工種区分 * mtExpPer(nMit).共通仮設費.大都市補正) * mtExpPer(nMit).共通仮設費.市街地特別, 2) + mtExpPer(nMit).共通仮設費.工事場所区分) * mtExpPer(nMit).共通仮設費.被災地労働), 2)
                    Case genumExpDisp.eRindou
                        If mtExpPer(nMit).共通仮設費.被災地労働 = 0 Then mtExpPer(nMit).共通仮設費.被災地労働 = 1 ' 01.07..27
                        If mtExpPer(nMit).共通仮設費.市街地特別 = 0 Then mtExpPer(nMit).共通仮設費.市街地特別 = 1 ' 01/07/31
                        If mtExpPer(nMit).共通仮設費.市街地特別 <> 1 Then
                            ' Keeps whichever is larger, the 市街地特別 multiplier or the 工事場所区分
                            ' addition, and writes the choice back into mtExpPer. Example: 4 × 1.2
                            ' = 4.80 beats 4 + 0.5 = 4.5, so 場所 becomes 0; with 場所 1.0, 市街地特別 is
                            ' reset to 1 instead.
                            If Round(mtExpPer(nMit).共通仮設費.工種区分 * mtExpPer(nMit).共通仮設費.市街地特別, 2) > (mtExpPer(nMit).共通仮設費.工種区分 + mtExpPer(nMit).共通仮設費.工事場所区分) Then
                                mtExpPer(nMit).共通仮設費.工事場所区分 = 0
                            Else
                                mtExpPer(nMit).共通仮設費.市街地特別 = 1
                            End If
                        End If
                        mtExpPer(nMit).共通仮設費.全体率 = Round(((Round(mtExpPer(nMit).共通仮設費.工種区分 * mtExpPer(nMit).共通仮設費.市街地特別, 2) + mtExpPer(nMit).共通仮設費.工事場所区分) * mtExpPer(nMit).共通仮設費.被災地労働), 2)
                    Case Else
                        ' Only 被災地労働 is defaulted here; the other multipliers are not used.
                        If mtExpPer(nMit).共通仮設費.被災地労働 = 0 Then mtExpPer(nMit).共通仮設費.被災地労働 = 1
                        mtExpPer(nMit).共通仮設費.全体率 = Round((mtExpPer(nMit).共通仮設費.工種区分 + mtExpPer(nMit).共通仮設費.工事場所区分) * mtExpPer(nMit).共通仮設費.被災地労働, 2)
                 End Select

                ' The amount is direct cost × rate / 100, rounded by RoundExpPrice with the
                ' negated digit position and the kind from mDisp.共通仮設費の切捨. With 合算, one rate is
                ' applied to both the own and the combined base. Example: 20,000,000 × 6.60 / 100
                ' = 1,320,000 before rounding.
                If m合算(nMit).合算 = True Then
                    mtExpPrice(nMit).共通仮設費 = RoundExpPrice((mtTargetPrice(nMit).直接工事費 * (mtExpPer(nMit).共通仮設費.全体率 / 100)), -mDisp.共通仮設費の切捨.Pos(nMit), mDisp.共通仮設費の切捨.Kind(nMit))
                    m合算(nMit).共通仮設費 = RoundExpPrice((mtTargetPriceGassan(nMit).直接工事費 * (mtExpPer(nMit).共通仮設費.全体率 / 100)), -mDisp.共通仮設費の切捨.Pos(nMit), mDisp.共通仮設費の切捨.Kind(nMit))
                Else
                    mtExpPrice(nMit).共通仮設費 = RoundExpPrice((mtTargetPrice(nMit).直接工事費 * (mtExpPer(nMit).共通仮設費.全体率 / 100)), -mDisp.共通仮設費の切捨.Pos(nMit), mDisp.共通仮設費の切捨.Kind(nMit))
                End If
        End Select

        If Err.Number Then Err.Clear()
    End Sub


End Class

' Computes the general administrative expense (一般管理費) rate and amount for estimate nMit, then the
' construction price (工事価格) built from it. Sum_Exp_一般管理費 must run before Sum_Exp_工事価格, because the
' latter adds the mtExpPrice(nMit).一般管理費 value the former writes. The two methods share state
' through the per-estimate arrays mtExpPrice, mtExpPer, m合算, m積上 and mn金額訂正の方法. Both methods
' suppress runtime errors.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Decimal

Partial Friend Class ClassExp国交省等
    '==============================================================================
    '   機能：一般管理費を集計する関数
    '   戻値：なし
    '==============================================================================
    Private Sub Sum_Exp_一般管理費(ByVal nMit As Integer)
        ' Any failing statement is skipped and execution continues; the error is cleared at the
        ' end, so callers never see it.
        On Error Resume Next
        Select Case m合算(nMit).合算
            Case True
                '合算
                mtTargetPriceGassan(nMit).工事原価 = m合算(nMit).工事原価
            Case Else
                '通常
                mtTargetPriceGassan(nMit).工事原価 = mtExpPrice(nMit).工事原価
        End Select
        ' Get_処分費_一般管理費 runs after the cost base is chosen and before the rate is computed.
        Call Get_処分費_一般管理費(nMit)
        If mtExpCalcMode(nMit).一般管理費 = genumExpCalcMode.eCalc Then
            ' In calc mode the rate comes from three bands of the combined cost: up to Field5 it
            ' is Field1, up to Field6 it is a log formula, and above Field6 it is Field4.
            If mtTargetPriceGassan(nMit).工事原価 <= 経費範囲.一般管理費.Field5 Then
                mtExpPer(nMit).一般管理費.基本率 = 経費範囲.一般管理費.Field1
            ElseIf mtTargetPriceGassan(nMit).工事原価 <= 経費範囲.一般管理費.Field6 Then
                ' For example, a cost of 10,000,000 gives log10 = 7, so the rate is 7 × Field2 +
                ' Field3, rounded to two places.
                mtExpPer(nMit).一般管理費.基本率 = Round(Log(CDbl(mtTargetPriceGassan(nMit).工事原価)) / Log(10) * CDbl(経費範囲.一般管理費.Field2) + CDbl(経費範囲.一般管理費.Field3), 2)
            Else
                mtExpPer(nMit).一般管理費.基本率 = 経費範囲.一般管理費.Field4
            End If
        End If
        With mtExpPer(nMit)
            Select Case mtExpCalcMode(nMit).一般管理費
                Case genumExpCalcMode.eFixedPrice
                    Select Case mtTargetPrice(nMit).工事原価
                        Case Is > 0D
                            ' In fixed-price mode the rate is derived back from the fixed amount.
                            ' For example, 1,500,000 / 10,000,000 × 100 gives 15.00, rounded up to
                            ' two places. A cost of zero or less gives a rate of 0, which avoids
                            ' dividing by zero.
                            .一般管理費.基本率 = RoundUp(mtExpPrice(nMit).一般管理費 / mtTargetPrice(nMit).工事原価 * 100@, 2)
                        Case Else
                            .一般管理費.基本率 = 0
                    End Select
                    .一般管理費.全体率 = .一般管理費.基本率
                    ' A 前払金 factor of 1 and a 契約保証 of 0 keep the total rate equal to the base
                    ' rate.
                    .一般管理費.前払金 = 1@
                    .一般管理費.契約保証 = 0@
                Case Else
                    If mnExp.一般管理費.前払金.Used Then
                        ' For example, a base rate of 20.00 × 前払金 1.05 gives 21.00; adding a 契約保証
                        ' of 0.04 gives 21.04.
                        .一般管理費.全体率 = Round(CDbl(.一般管理費.基本率 * .一般管理費.前払金), 2) + .一般管理費.契約保証
                    Else
                        .一般管理費.全体率 = .一般管理費.基本率 + .一般管理費.契約保証
                    End If
                    Select Case m合算(nMit).合算
                        Case True
                            'Exp工種別内訳以外の一般管理費
                            '工種別内訳書以外（施工計画書から）
                            Select Case geExp
                                Case genumExpDisp.eTotikairyo
                                    mtExpPrice(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.一般管理費.全体率 / 100@), -3)  '1千円未満切捨て
                                    m合算(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.一般管理費.全体率 / 100@), -3)  '1千円未満切捨て
                                Case Else
                                    mtExpPrice(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.一般管理費.全体率 / 100@), 0)  '1円未満切捨て
                                    m合算(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.一般管理費.全体率 / 100@), 0)  '1円未満切捨て
                            End Select
                            ' The amount by which 工事原価 + 一般管理費 + 積上 exceeds its RoundExpPrice
                            ' result is taken off the expense, so the total lands on the rounded
                            ' price. For example, a sum of 12,345,678 that rounds to 12,345,000
                            ' takes 678 off.
                            mtExpPrice(nMit).一般管理費 = mtExpPrice(nMit).一般管理費 - (mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 - _
                                MdlExpCalc.RoundExpPrice(mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit)))
                            m合算(nMit).一般管理費 = m合算(nMit).一般管理費 - (m合算(nMit).工事原価 + m合算(nMit).一般管理費 + m積上(nMit).一般管理費 - _
                                MdlExpCalc.RoundExpPrice(m合算(nMit).工事原価 + m合算(nMit).一般管理費 + m積上(nMit).一般管理費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit)))
                        Case Else
                            Select Case geExp
                                Case genumExpDisp.eTotikairyo
                                    mtExpPrice(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.一般管理費.全体率 / 100@), -3)  '1千円未満切捨て
                                Case Else
                                    mtExpPrice(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.一般管理費.全体率 / 100@), 0)  '1円未満切捨て
                            End Select
                            mtExpPrice(nMit).一般管理費 = mtExpPrice(nMit).一般管理費 - (mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 - _
                                MdlExpCalc.RoundExpPrice(mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit)))
                    End Select
            End Select
        End With
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub
    '==============================================================================
    '   機能：工事価格を集計する関数
    '   戻値：なし
    '==============================================================================
    Private Sub Sum_Exp_工事価格(ByVal nMit As Integer)
        On Error Resume Next
        Select Case mtExpCalcMode(nMit).一般管理費
            Case genumExpCalcMode.eFixedPrice
                mtExpPrice(nMit).工事価格 = mtExpPrice(nMit).工事原価 _
                                          + mtExpPrice(nMit).一般管理費 _
                                          + m積上(nMit).一般管理費
                ' In fixed-price mode any stored price correction is turned off and its amount is
                ' not added.
                mn金額訂正の方法(nMit).Used = False
                mtExpPrice(nMit).工事価格 = mtExpPrice(nMit).工事価格 - mDisp.消費税前値引き(nMit).AllowCur
            Case Else
                mtExpPrice(nMit).工事価格 = mtExpPrice(nMit).工事原価 _
                                          + mtExpPrice(nMit).一般管理費 _
                                          + m積上(nMit).一般管理費
                ' A stored correction is kept only while the recomputed price still equals the
                ' price it was made for; otherwise its amount is reset to 0 and it drops out.
                Select Case mtExpPrice(nMit).工事価格
                    Case mn金額訂正の方法(nMit).工事価格
                    Case Else
                        '再計算で金額が違うため、再度選択してもらう
                        mn金額訂正の方法(nMit).Used = False
                        mn金額訂正の方法(nMit).金額 = 0
                End Select
                ' When the correction adjusts the expense, the same amount is added to 一般管理費, so
                ' the breakdown matches the corrected price.
                If mn金額訂正の方法(nMit).調整方法 = genumExpAutoCorrectAdjustMode.一般管理費 Then
                    mtExpPrice(nMit).一般管理費 = mtExpPrice(nMit).一般管理費 + mn金額訂正の方法(nMit).金額
                End If
                ' The pre-tax discount is subtracted last, after any correction amount is added.
                mtExpPrice(nMit).工事価格 = mtExpPrice(nMit).工事価格 + mn金額訂正の方法(nMit).金額 - mDisp.消費税前値引き(nMit).AllowCur
        End Select
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub
End Class

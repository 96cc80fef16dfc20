' Applies report-specific post-processing to the output stream by reading a tab-separated list of
' keywords for each report kind and running the matching handler routines. A single method loops
' over the report kinds, asks CalcStack for the special-settings value of each, and dispatches
' every keyword it finds. Handlers run in the order their keywords appear, report by report.
' Errors are collected rather than thrown and are shown once at the end.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class clsPdfDef
    ''' <summary>
    ''' Four-dimensional table handed to CalcStack, which looks up the special-column value for each
    ''' report; it is only read here.
    ''' </summary>
    Private mtJokenValue(,,,) As Object
    Private Sub SetMdbStreamHeadSpecial()
        'テーブルから内訳書設定用のコードを読み込み、設定する
        On Error Resume Next
        ' Steps through every integer value from erepInfo to erepMeisaiTotal inclusive, so the
        ' enum's numeric order decides which report kinds are visited.
        For rep As clsPdfDef.menmReport = clsPdfDef.menmReport.erepInfo To clsPdfDef.menmReport.erepMeisaiTotal
            Dim vCode As Object = Nothing
            ' Only the report, section and special column select the value; the remaining
            ' arguments are passed as empty strings, zeros and Nothing.
            vCode = CalcStack(mtJokenValue, rep, clsPdfDef.menmSection.esecReport, clsPdfDef.menmCol.ecolSpecial, "", Nothing, 0D, 0D, 0D, 0D, "", 0D, 0D, 0D, "", 0D, 0D, "", 0D, 0, Nothing)
            ' A report with no special value is skipped, and none of its handlers run.
            If Not IsNothing(vCode) Then
                ' For example, "ZEROUNIT" & vbTab & "DELETENULLLINE" gives two elements, so UBound
                ' is 1, and SetMdbStreamHeadSpecialZeroUnit runs before
                ' SetMdbStreamHeadSpecialDeleteNullLine for that report.
                Dim aval() As String = Split(CStr(vCode), vbTab)
                Dim i As Integer
                For i = 0 To UBound(aval)
                    ' Matching is exact and case-sensitive. Text that matches no Case, including
                    ' an empty element, is ignored, and a repeated keyword runs its handler again.
                    Select Case aval(i)
                        Case "LEVELTONAME"
                            SetMdbStreamHeadSpecialLevelToName(rep)
                        Case "LEVEL3TONAME"
                            SetMdbStreamHeadSpecialLevel3ToName(rep)
                        Case "LEVELTOUSERCODE"
                            SetMdbStreamHeadSpecialLevelToUsercode(rep)
                        Case "STANDTONONAME"
                            SetMdbStreamHeadSpecialStandToNoName(rep)
                        Case "DELETENULLLINE"
                            SetMdbStreamHeadSpecialDeleteNullLine(rep)
                        Case "SPLITUNITISSIKI"
                            SetMdbStreamHeadSpecialSplitUnitIssiki(rep)
                        Case "KOUSYUTONAME"
                            SetMdbStreamHeadSpecialKousyuToName(rep)
                        Case "ZEROUNIT"
                            SetMdbStreamHeadSpecialZeroUnit(rep)
                        Case "MERGETEMP2OUTLINE"
                            SetMdbStreamHeadSpecialMergeTemp2Outline(rep)
                        Case "MERGEKOUSYUSTAND"
                            SetMdbStreamHeadSpecialMergeKousyuStand(rep)
                        Case "SIZUOKAKENUTIWAKE"
                            SetMdbStreamHeadSpecialSizuokakenUtiwake(rep)
                        Case "KYOKOTOFUUTIWAKE"
                            SetMdbStreamHeadSpecialKyotofuUtiwake(rep)
                        Case "京都府内訳書用2"
                            SetMdbStreamHeadSpecialKyotofuUtiwake2(rep)
                        Case "KOKUDOKOUSTUUSYOU"
                            SetMdbStreamHeadSpecialKokudokoutuusyou(rep)
                        Case "KOUTIKENVAL"
                            SetMdbStreamHeadSpecialKoutikenVal(rep)
                        Case "京都市内訳書用"
                            SetMdbStreamHeadSpecialKyotosi(rep)
                        Case "佐賀県内訳書用"
                            SetMdbStreamHeadSpecialSageken(rep)
                        Case "佐賀県内訳書用H22"
                            SetMdbStreamHeadSpecialSageken3(rep)
                        Case "佐賀県内訳書用H22_2"
                            SetMdbStreamHeadSpecialSageken2(rep)
                        Case "宮崎県明細書用"
                            SetMdbStreamHeadSpecialMiyazakiMeisai(rep)
                        Case "秋田県一式内訳用"
                            ' This handler and the next three branches take no report argument, so
                            ' they run once for each report whose list contains their keyword.
                            SetMdbStreamHeadSpecialAkitaken()
                        Case "農政水産部内訳書用"
                            SetMdbStreamHeadSpecialNousuiKeihi()
                        Case "農政水産部内訳書用2"
                            SetMdbStreamHeadSpecialNousuiDivideHead()
                        Case "岡山市内訳書用"
                            ' These five steps always run in this fixed order for this keyword.
                            SetMdbStreamHeadSpecialOkayamasiStand()
                            SetMdbStreamHeadSpecialOkayamasiName()
                            SetMdbStreamHeadSpecialLinkUserCode()
                            SetMdbStreamHeadSpecialOkayamasiMakeVal()
                            SetMdbStreamHeadSpecialOkayamasiDelTankaLine()
                        Case "国土交通省単価契約"
                            SetMdbStreamHeadSpecialKokudokoutuusyouT(rep)
                        Case "山梨県森林環境部用"
                            SetMdbStreamHeadSpecialYamanasiSinrin(rep)
                        Case "山梨県農務部用"
                            SetMdbStreamHeadSpecialYamanasiNoumu(rep)
                        Case "北海道単位変換"
                            SetMdbStreamHeadSpecialHokkaido(rep)
                        Case "大阪府設計書用"
                            SetMdbStreamHeadSpecialOsakafu(rep)
                        Case "青森県数量計算書"
                            SetMdbStreamHeadSpecialAomoriSuryoukeisan(rep)
                        Case "一関市実施工事設計書"
                            SetMdbStreamHeadSpecialItinoseki(rep)
                        Case "福井県工事設計書"
                            SetMdbStreamHeadSpecialFukui(rep)
                        Case "座間市単価表用"
                            SetMdbStreamHeadSpecialZamaTankahyo(rep)
                    End Select
                Next
            End If
        Next rep
        ' Under On Error Resume Next, a failure in any handler does not stop the loop. Any error
        ' still held in Err is reported once here, then cleared so that it does not carry over to
        ' the caller.
        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub
End Class

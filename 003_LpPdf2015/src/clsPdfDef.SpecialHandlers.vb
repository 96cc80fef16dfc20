Option Strict Off
Option Explicit On

Partial Friend Class clsPdfDef

    '指定帳票の行(ReportNo 順、LineNo 順)
    Private Function GetReportRows(ByVal eTargetReport As menmReport) As DataRow()
        ' Rows with ReportNo 0 or below are left out, so every handler built on this leaves them
        ' untouched; the result is sorted by ReportNo, then LineNo. When no row matches, the array
        ' is empty and the callers' loops do nothing.
        Return gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo>0", "ReportNo,LineNo")
    End Function

    ''' <summary>単位がある行で名称が無ければ、最初に埋まっている見出しレベル(0→3)を名称に移す(002 XlsToMdbConverter3 と同じ)</summary>
    Private Sub SetMdbStreamHeadSpecialLevelToName(ByVal eTargetReport As menmReport)
        ' With Resume Next, a failing step on one row is passed over and the loop carries on with
        ' the rows after it.
        On Error Resume Next
        For Each dr As DataRow In GetReportRows(eTargetReport)
            ' Only rows that have a unit but no name are changed.
            If ThatsNull(dr("hUnit")).Length > 0 AndAlso ThatsNull(dr("hName")).Length = 0 Then
                ' Levels are checked from 0 up to 3, and the first one holding text wins.
                For l As Integer = 0 To 3
                    If ThatsNull(dr("Level" & l)).Length > 0 Then
                        ' Example: Level0 is empty, Level1 is "A" and Level2 is "B". hName becomes
                        ' "A", Level1 is cleared, and Level2 keeps "B", because Exit For stops
                        ' after one move.
                        dr("hName") = dr("Level" & l)
                        ' The source level is cleared so the same text does not appear both as a
                        ' heading and as the name.
                        dr("Level" & l) = ""
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>単位がある行で名称が無ければ、見出しレベル３を名称に移す</summary>
    Private Sub SetMdbStreamHeadSpecialLevel3ToName(ByVal eTargetReport As menmReport)
        On Error Resume Next
        For Each dr As DataRow In GetReportRows(eTargetReport)
            ' Only Level3 is looked at. A row whose name is empty but whose text sits in Level0 to
            ' Level2 stays as it is, unlike in SetMdbStreamHeadSpecialLevelToName.
            If ThatsNull(dr("hUnit")).Length > 0 AndAlso ThatsNull(dr("hName")).Length = 0 AndAlso ThatsNull(dr("Level3")).Length > 0 Then
                dr("hName") = dr("Level3")
                dr("Level3") = ""
            End If
        Next
    End Sub

    Private Sub SetMdbStreamHeadSpecialLevelToUsercode(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(どのレベルをどのコード種別にするか不明)
    End Sub

    ''' <summary>名称の無い行は規格を名称に移す</summary>
    Private Sub SetMdbStreamHeadSpecialStandToNoName(ByVal eTargetReport As menmReport)
        On Error Resume Next
        For Each dr As DataRow In GetReportRows(eTargetReport)
            ' Unlike the two level handlers, this one does not require a unit. Any row with an
            ' empty name and a non-empty hStand has hStand moved into hName, and hStand is
            ' cleared.
            If ThatsNull(dr("hName")).Length = 0 AndAlso ThatsNull(dr("hStand")).Length > 0 Then
                dr("hName") = dr("hStand")
                dr("hStand") = ""
            End If
        Next
    End Sub

    ''' <summary>単位「一式」を 数量 1・単位「式」に分ける(数量が無い行)</summary>
    Private Sub SetMdbStreamHeadSpecialSplitUnitIssiki(ByVal eTargetReport As menmReport)
        On Error Resume Next
        For Each dr As DataRow In GetReportRows(eTargetReport)
            ' Trim lets a unit such as " 一式 " still match. Example: unit "一式" with a zero
            ' Quantity1 becomes unit "式" with Quantity1 1. A row with "一式" and Quantity1 2 keeps
            ' its unit unchanged.
            If Trim(ThatsNull(dr("hUnit"))) = "一式" AndAlso ThatsNullNum(dr("Quantity1")) = 0 Then
                dr("hUnit") = "式"
                dr("Quantity1") = 1
            End If
        Next
    End Sub

    Private Sub SetMdbStreamHeadSpecialKousyuToName(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(工種がどの列か不明)
    End Sub

    ''' <summary>数量が 0 の行の単位を消す</summary>
    Private Sub SetMdbStreamHeadSpecialZeroUnit(ByVal eTargetReport As menmReport)
        On Error Resume Next
        For Each dr As DataRow In GetReportRows(eTargetReport)
            ' The order of calls matters. If SetMdbStreamHeadSpecialSplitUnitIssiki runs first,
            ' its rows already hold quantity 1 and keep "式". If this runs first, the "一式" unit is
            ' cleared and the split never matches.
            If ThatsNullNum(dr("Quantity1")) = 0 Then dr("hUnit") = ""
        Next
    End Sub

    ''' <summary>Temp2 をアウトラインの後ろに空白でつなぎ、Temp2 を消す(国土交通省用の Outline1→名称と同じ形)</summary>
    Private Sub SetMdbStreamHeadSpecialMergeTemp2Outline(ByVal eTargetReport As menmReport)
        On Error Resume Next
        For Each dr As DataRow In GetReportRows(eTargetReport)
            ' Rows with an empty Temp2 keep their Outline1 exactly as it is.
            If ThatsNull(dr("Temp2")).Length > 0 Then
                ' Trim drops the joining space when one side is empty. "A" and "B" give "A B",
                ' while an empty Outline1 with "B" gives "B". Trim also strips leading and
                ' trailing spaces from the joined text.
                dr("Outline1") = Trim(ThatsNull(dr("Outline1")) & " " & ThatsNull(dr("Temp2")))
                ' Temp2 is cleared, so calling this a second time does not append the same text
                ' again.
                dr("Temp2") = ""
            End If
        Next
    End Sub

    Private Sub SetMdbStreamHeadSpecialMergeKousyuStand(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(工種がどの列か不明)
    End Sub

    Private Sub SetMdbStreamHeadSpecialSizuokakenUtiwake(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(静岡県内訳書の加工)
    End Sub

    Private Sub SetMdbStreamHeadSpecialKyotofuUtiwake2(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(京都府内訳書用2)
    End Sub

    Private Sub SetMdbStreamHeadSpecialKoutikenVal(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(高知県の値)
    End Sub

    Private Sub SetMdbStreamHeadSpecialKyotosi(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(京都市内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialSageken(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(佐賀県内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialSageken2(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(佐賀県内訳書用H22_2)
    End Sub

    Private Sub SetMdbStreamHeadSpecialSageken3(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(佐賀県内訳書用H22)
    End Sub

    Private Sub SetMdbStreamHeadSpecialMiyazakiMeisai(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(宮崎県明細書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialAkitaken()
        '何をするかはリポジトリのどこにも無い(秋田県一式内訳用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialNousuiKeihi()
        '何をするかはリポジトリのどこにも無い(農政水産部内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialNousuiDivideHead()
        '何をするかはリポジトリのどこにも無い(農政水産部内訳書用2)
    End Sub

    Private Sub SetMdbStreamHeadSpecialOkayamasiStand()
        '何をするかはリポジトリのどこにも無い(岡山市内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialOkayamasiName()
        '何をするかはリポジトリのどこにも無い(岡山市内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialLinkUserCode()
        '何をするかはリポジトリのどこにも無い(岡山市内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialOkayamasiMakeVal()
        '何をするかはリポジトリのどこにも無い(岡山市内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialOkayamasiDelTankaLine()
        '何をするかはリポジトリのどこにも無い(岡山市内訳書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialYamanasiSinrin(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(山梨県森林環境部用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialYamanasiNoumu(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(山梨県農務部用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialHokkaido(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(北海道単位変換: どの単位をどう変えるか不明)
    End Sub

    Private Sub SetMdbStreamHeadSpecialOsakafu(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(大阪府設計書用)
    End Sub

    Private Sub SetMdbStreamHeadSpecialAomoriSuryoukeisan(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(青森県数量計算書)
    End Sub

    Private Sub SetMdbStreamHeadSpecialItinoseki(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(一関市実施工事設計書)
    End Sub

    Private Sub SetMdbStreamHeadSpecialFukui(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(福井県工事設計書)
    End Sub

    Private Sub SetMdbStreamHeadSpecialZamaTankahyo(ByVal eTargetReport As menmReport)
        '何をするかはリポジトリのどこにも無い(座間市単価表用)
    End Sub

End Class

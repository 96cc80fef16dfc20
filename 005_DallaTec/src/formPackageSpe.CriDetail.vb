Option Strict Off
Option Explicit On

Imports LpSpeInfo2015.clsCriInfoForPackage.enumLevel
Imports DallaTec.mdlSpe
Imports DallaTec.formPackageSpe.enumPackUndoHistoryFunction
Imports C1.Win.C1FlexGrid

Partial Public Class formPackageSpe
    Inherits System.Windows.Forms.Form

    Private Sub LoadCriList2(ByVal nIndex As Integer, ByVal sCriText As String)

        On Error Resume Next

        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim i1 As Integer
        Dim s1() As String
        Dim i2 As Integer
        Dim i3 As Integer
        Dim sAnswerText As String = ""
        Dim s As String
        Dim s2() As String
        Dim i4 As Integer
        Dim s3() As String
        Dim sTargetCode As String = ""
        Dim sAnswerStandCode As String = ""
        Dim sNewStandardCode As String = ""

        grid = mudObjects(nIndex).objSelf
        ' Tag holds "LOADING" for the whole refill and is set back to an empty string at the end.
        ' Because On Error Resume Next carries on past failures, that reset is still reached when
        ' a step inside fails.
        grid.Tag = "LOADING"

        ' Rows are cut back to the fixed header rows first, so each call rebuilds the list from
        ' scratch instead of appending to it.
        With grid
            '行数を初期期化
            .Rows.Count = .Rows.Fixed

            ' "-" and an empty string both mean no selected price, which leaves the grid with only
            ' its header rows.
            If sCriText = "-" OrElse sCriText = "" Then
                '選定単価なし
            Else
                'データあり

                'sCriTextを 
                ' (1)単価,連番,フラグ
                ' (2)単価,連番,フラグ| 備考 | 規格 | 新1次コード
                ' (3)単価,連番,フラグ| 備考 | 規格 | 新1次コード| 1次ｺｰﾄﾞ置換| 規格置換
                '3種類の形式なので、'|'が見つからない場合は、(1)と判断する

                If sCriText.Contains("|") Then
                    ' Only part 0 holds the comma-separated codes. The other parts are picked by
                    ' the column numbers stored for this grid. A column number of -1, or one
                    ' beyond the last part, gives an empty string, so the shorter formats simply
                    ' leave those fields blank.
                    Dim criListStrings As String() = sCriText.Split("|")
                    '1次コードもしくは連番,備考,規格,新1次コード,標準ｺｰﾄﾞ置換,規格置換
                    s1 = criListStrings(0).Split(",")

                    '備考
                    If mudObjects(nIndex).nCriListAnswerTextCol > -1 AndAlso
                        criListStrings.GetUpperBound(0) >= mudObjects(nIndex).nCriListAnswerTextCol Then
                        sAnswerText = criListStrings(mudObjects(nIndex).nCriListAnswerTextCol)
                    Else
                        sAnswerText = ""
                    End If
                    '置換コード
                    If mudObjects(nIndex).nCriListTargetCodeCol > -1 AndAlso
                        criListStrings.GetUpperBound(0) >= mudObjects(nIndex).nCriListTargetCodeCol Then
                        sTargetCode = criListStrings(mudObjects(nIndex).nCriListTargetCodeCol)
                    Else
                        sTargetCode = ""
                    End If


                    '規格
                    If mudObjects(nIndex).nCriListAnswerStandCol > -1 AndAlso
                        criListStrings.GetUpperBound(0) >= mudObjects(nIndex).nCriListAnswerStandCol Then
                        sAnswerStandCode = criListStrings(mudObjects(nIndex).nCriListAnswerStandCol)
                    Else
                        sAnswerStandCode = ""
                    End If

                    '新1次コード（新）
                    If mudObjects(nIndex).nCriListNewStandardCodeCol > -1 AndAlso
                        criListStrings.GetUpperBound(0) >= mudObjects(nIndex).nCriListNewStandardCodeCol Then
                        sNewStandardCode = criListStrings(mudObjects(nIndex).nCriListNewStandardCodeCol)
                    Else
                        sNewStandardCode = ""
                    End If

                Else
                    ' Without a pipe, the whole text is one code entry and every extra field is
                    ' blank.
                    s1 = New String(0) {}
                    s1(0) = sCriText
                    sAnswerText = ""
                    sTargetCode = ""
                    sAnswerStandCode = ""
                    sNewStandardCode = ""
                End If

                ' The answer stand is matched to codes by position. Without a comma, the same text
                ' goes to every code. With commas, the list is cut or padded to the code count,
                ' and padding is Nothing. For example, codes "A,B,C" with stand "x,y" give x, y
                ' and Nothing.
                If sAnswerStandCode.IndexOf(",") = -1 Then
                    ReDim s2(s1.Length - 1)
                    For i4 = 0 To s2.Length - 1
                        s2(i4) = sAnswerStandCode
                    Next
                Else
                    s2 = sAnswerStandCode.Split(",")
                    ReDim Preserve s2(s1.Length - 1)
                End If

                ' A plain code adds one row for every record GetCriDetail finds. An entry
                ' containing "NEWCODE;", in any letter case, adds exactly one replacement row
                ' built from its own fields.
                For i1 = 0 To s1.GetUpperBound(0)
                    If s1(i1).ToUpper.IndexOf("NEWCODE;") = -1 Then
                        '1次ｺｰﾄﾞ置換でない場合

                        s = GetCriDetail(s1(i1), True)
                        ' GetCriDetail returns flat gsSep-separated records of six fields each:
                        ' index, code, name, stand, unit and price. Fewer than six fields means
                        ' nothing was found, and no row is added.
                        s3 = Split(s, gsSep)
                        If UBound(s3) >= 5 Then

                            ' Stepping by 6 moves from one record to the next. An empty index is
                            ' shown as "0".
                            For i2 = 0 To UBound(s3) Step 6

                                '連番が０
                                If Len(s3(i2)) = 0 Then s3(i2) = "0"

                                '１行追加
                                .Rows.Count = .Rows.Count + 1

                                '行番号
                                i3 = .Rows.Count - 1
                                .Item(i3, "EDIT") = ""
                                .Item(i3, "INDEX") = s3(i2)
                                .Item(i3, "CODE") = s3(i2 + 1)
                                .Item(i3, "NAME") = s3(i2 + 2)
                                .Item(i3, "STAND") = s3(i2 + 3)
                                .Item(i3, "UNIT") = s3(i2 + 4)
                                .Item(i3, "PRICE") = GetNumFormat(s3(i2 + 5))
                                .Item(i3, "ANSWERTEXT") = sAnswerText
                                .Item(i3, "TARGETCODE") = sTargetCode
                                .Item(i3, "ANSWERSTAND") = s2(i1)
                                .Item(i3, "NEWSTANDARDCODE") = sNewStandardCode

                            Next i2

                        End If

                    Else
                        ' The parts after the marker are name, stand, unit and price, at positions
                        ' 1 to 4. Resizing to five elements keeps missing trailing parts from
                        ' raising an index error and leaves them as Nothing.
                        Dim s3Kbn As String() = s1(i1).Split(";")
                        ReDim Preserve s3Kbn(4)

                        ' The code shown is the grid's target standard code or, when that is
                        ' empty, the target code from sCriText. It is then mapped through
                        ' GetLandCodeFromStandardCode using the Cri_PackageStand table.
                        Dim bcode As String = mudObjects(nIndex).sTargetStandardCode
                        '単価コードがnullの場合は置換コードが標準単価コード
                        If bcode.Length = 0 Then
                            bcode = sTargetCode
                        End If
                        Using dtb As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_PackageStand")
                            bcode = GetLandCodeFromStandardCode(bcode, dtb)
                            dtb.Dispose()
                        End Using
                        '1次コード置換
                        '１行追加
                        .Rows.Count = .Rows.Count + 1

                        '行番号
                        i3 = .Rows.Count - 1
                        ' Replacement rows are flagged as edited and get the fixed index "9999".
                        ' This sets them apart from rows loaded through GetCriDetail, whose EDIT
                        ' cell is empty.
                        .Item(i3, "EDIT") = genumGridCriEdited.eTrue
                        .Item(i3, "INDEX") = "9999"
                        .Item(i3, "CODE") = bcode
                        .Item(i3, "NAME") = s3Kbn(1)
                        .Item(i3, "STAND") = s3Kbn(2)
                        .Item(i3, "UNIT") = s3Kbn(3)
                        .Item(i3, "PRICE") = GetNumFormat(s3Kbn(4))
                        .Item(i3, "ANSWERTEXT") = sAnswerText
                        .Item(i3, "TARGETCODE") = sTargetCode
                        .Item(i3, "ANSWERSTAND") = s2(i1)
                        .Item(i3, "NEWSTANDARDCODE") = sNewStandardCode

                    End If
                Next

            End If
        End With
        'グリッドの行色を設定
        SetGridEnabledColor(grid, grid.Enabled)

        '一行表示されていれば
        If grid.Rows.Count > grid.Rows.Fixed Then
            '選択行を先頭に移動
            grid.Row = grid.Rows.Fixed
        End If

        grid.Tag = ""

        ' Any error skipped along the way is cleared here, so the caller never receives it. A
        ' failed step just leaves fewer rows in the grid.
        If Err.Number <> 0 Then
            Err.Clear()

        End If

    End Sub

#Region "単価コードから単価一覧表示用文字列を返す"

    ' -------------------------------------------------------------
    ' 機能      :単価コードから単価一覧表示用文字列を返す
    '
    ' 返り値    :単価一覧表示用文字列
    '
    ' 機能説明  :単価コードから単価一覧表示用文字列を返す
    '
    ' 備考      :
    '
    ' -------------------------------------------------------------
    Private Function GetCriDetail(ByVal sCode As String, ByRef bAutoKen As Boolean) As String

        On Error Resume Next
        ' The result is gsSep-joined records of six fields: index, code, name, stand, unit and
        ' price, with at most 1000 records per query. An empty string means the code was empty,
        ' was rejected, or matched nothing in any of the three sources tried in turn.
        GetCriDetail = ""

        If Len(sCode) = 0 Then Exit Function

        Dim bAryCode As Boolean
        Dim sCriHead As String = ""

        Dim sReturn As String = ""

        Dim sErrMsg As String
        ' A non-empty message from GetCriDetailErr is shown to the user, and the function returns
        ' the empty result without querying.
        sErrMsg = GetCriDetailErr(sCode)
        If Len(sErrMsg) = 0 Then
            '単価コードのエラーなし
        Else
            '単価コードのエラーあり
            '警告表示
            MsgBox(sErrMsg, MsgBoxStyle.Critical, "エラーメッセージ")
            Exit Function
        End If
        Dim sPriceCol As String
        Dim sPriceColPack As String
        Dim sSQL As String
        Dim dtCriBase As DataTable
        Dim i, j As Integer
        Dim oDrwCri() As DataRow
        Dim sPrice As String
        Dim dcBetuFukuPrice, dcHonsuuPrice, dcBetuTanbun, dcFukuTanbun As Decimal
        Dim dcBetuFukuPricePack, dcHonsuuPricePack, dcBetuTanbunPack, dcFukuTanbunPack As Decimal
        Dim intKenID As Integer

        Dim strDefaultCode(2) As String
        Dim intCnt As Integer = 0

        ' Records the procedure name with its arguments in mdlSpe.gsProcName before any database
        ' work.
        mdlSpe.gsProcName = "formPackageSpe.GetCriDetail(" & sCode & "," & bAutoKen & ")_0"

        ' A negative value from GetKenId skips the second, joined query for codes of 14 or more
        ' characters.
        intKenID = mdlSpeProc.GetKenId()

        '''''''''''''''''''''''''''''''''''''''''
        '単価コードの文字列が連続か否かを調べる''
        '''''''''''''''''''''''''''''''''''''''''
        For i = 1 To Len(sCode)
            ' The first character that is neither a digit nor a space marks a range such as
            ' "0101-0199". It stays in sCriHead as the separator for the split below.
            sCriHead = Mid(sCode, i, 1)
            If sCriHead >= "0" And sCriHead <= "9" Or sCriHead = " " Then
            Else
                bAryCode = True
                Exit For
            End If
        Next

        '''''''''''''''''''''''''''''''''
        '単価コードが[A-B]指定かを調べる''
        '''''''''''''''''''''''''''''''''
        If bAryCode = True Then

            '[A-B]形式の単価データコード検索の場合
            strDefaultCode = Split(sCode, sCriHead)
            ' For "0101-0199", the split on "-" gives "0101" and "0199". The array is cut to two
            ' elements, and both ends are trimmed of spaces.
            ReDim Preserve strDefaultCode(1)
            strDefaultCode(0) = Trim(strDefaultCode(0))
            strDefaultCode(1) = Trim(strDefaultCode(1))
        Else
            ReDim strDefaultCode(2)
            strDefaultCode(0) = Trim(sCode)

            ' With bAutoKen, the code is padded to 14 characters to form bounds for longer codes.
            ' For "123456789012" the bounds become "12345678901200" and "12345678901299".
            If bAutoKen Then
                '検数検索
                strDefaultCode(1) = Microsoft.VisualBasic.Left(strDefaultCode(0) + "0000", 14)
                strDefaultCode(2) = Microsoft.VisualBasic.Left(strDefaultCode(0) + "9999", 14)
            End If
        End If

        ' Price column expressions for the plain and the joined query come from GS_SqlFindPrice.
        ' The Cri_Base_Ind table read next is searched per row below.
        sPriceCol = GS_SqlFindPrice(1)
        sPriceColPack = GS_SqlFindPrice(2)
        dtCriBase = gclsDbWork.DataTable("SELECT * FROM Cri_Base_Ind;")
        Using dtCriBase
            '単価SQL
            sSQL = ""
            sSQL = sSQL & "SELECT [Index],[Code],[cName],[cStand],[cUnit],0 AS Used," & sPriceCol & ", 0 AS 種別ID "
            sSQL = sSQL & "FROM   Cri "

            If bAryCode Then
                ' The upper end of a range is exclusive and compared as text, so "0101-0199"
                ' matches codes from "0101" up to but not including "0199".
                sSQL = sSQL & "WHERE (Cri.Code >= '" & strDefaultCode(0) & "' AND " & "Cri.Code < '" & strDefaultCode(1) & "') AND "
                ' Codes of 14 or more characters are left to the joined query, and codes below
                ' "0003" are skipped. ChangeCode may also equal GN_HarborLevel(). The last
                ' condition drops 11-character codes whose stand contains '⇒'.
                sSQL = sSQL & "      (LEN(Cri.Code)<14) AND (Cri.Code>='0003') AND "
                sSQL = sSQL & "      (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GN_HarborLevel() & "') AND "
                sSQL = sSQL & "      (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=11 AND INSTR(Cri.cStand,'⇒')>0)) "
            Else
                ' Without a range, only the exact code is matched, still limited to codes shorter
                ' than 14 characters.
                sSQL = sSQL & "WHERE [Code]='" & strDefaultCode(0) & "' AND LEN(Cri.Code)<14 "
            End If
            If intKenID > -1 Then
                sSQL = sSQL & "UNION "
                sSQL &= "SELECT Cri.Index, Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                sSQL = sSQL & "       0 AS Used, " & sPriceColPack & ", 種別ID "
                sSQL = sSQL & "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                sSQL = sSQL & "WHERE "
                If bAryCode Then
                    '[A-B]指定
                    sSQL = sSQL & "(Cri.Code >= '" & strDefaultCode(0) & "' AND Cri.Code < '" & strDefaultCode(1) & "') AND "
                Else
                    ' With bAutoKen, the exact code and every code between the padded bounds, both
                    ' ends inclusive, are taken.
                    If bAutoKen Then
                        '検数有
                        sSQL = sSQL & "((Cri.Code='" & strDefaultCode(0) & "') OR (Cri.Code >= '" & strDefaultCode(1) & "' AND Cri.Code <= '" & strDefaultCode(2) & "')) AND "
                    Else
                        sSQL = sSQL & "(Cri.Code='" & strDefaultCode(0) & "') AND "
                    End If
                End If
                ' The joined query keeps only codes of 14 or more characters for the current 県ID,
                ' with no ChangeCode at all.
                sSQL = sSQL & "(LEN(Cri.Code) >= 14) AND (Cri.Code>='0003') AND "
                sSQL = sSQL & "(Cri_Base.県ID = " & intKenID & ") AND "
                sSQL = sSQL & "(Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0) "
            End If
            '''''''''''''''''''''''''
            '単価データを記録'
            '''''''''''''''''''''''''
            intCnt = 0
            Using dr As DataTable = gclsDbCri.DataTable(sSQL)
                If dr IsNot Nothing AndAlso dr.Rows.Count > 0 Then
                    For j = 0 To dr.Rows.Count - 1
                        sPrice = ""
                        If Len(sReturn) <> 0 Then sReturn = sReturn & gsSep
                        ' A price from gdtUsedCri comes first. When several of its rows share the
                        ' code, the last one found is used.
                        For i = 0 To gdtUsedCri.Rows.Count - 1
                            If gdtUsedCri.Rows(i)("Code") = dr.Rows(j)("Code") Then
                                sPrice = ThatsNullNum(gdtUsedCri.Rows(i)("UsedPrice1"), Decimal.Zero)
                            End If
                        Next
                        If Len(sPrice) = 0 Then
                            ' For 14-character codes, the Cri_Base_Ind row for the current 県ID and
                            ' this row's 種別ID gives a Used number. When it is above zero, the
                            ' price comes from the Cri_Base column named Price plus that number,
                            ' so Used 2 reads Price2. Otherwise the price stays empty and becomes
                            ' "0".
                            If Len(dr.Rows(j)("Code")) = 14 Then
                                Dim dtwk() As DataRow = dtCriBase.Select("県ID=" & intKenID & " AND 種別ID=" & dr.Rows(j)("種別ID"))
                                If dtwk IsNot Nothing AndAlso dtwk.Length > 0 AndAlso ThatsNullNum(dtwk(0)("Used"), Decimal.Zero) > 0 Then
                                    sPrice = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(dtwk(0)("Used")) & " FROM Cri_Base WHERE Code = '" & dr.Rows(j)("Code") & "'"))
                                End If
                                dtwk = Nothing
                            Else
                                Dim sSoftware As String = ""
                                ' Shorter codes take their price from GetCriPrice, using the first
                                ' amount it returns.
                                GetCriPrice(dr.Rows(j), dcBetuFukuPrice, dcHonsuuPrice, True, sSoftware, dcFukuTanbun, dcBetuTanbun)
                                sPrice = ThatsNull(dcBetuFukuPrice)
                            End If

                        End If
                        If Len(sPrice) = 0 Then
                            sPrice = "0"
                        End If
                        sReturn = sReturn & dr.Rows(j)("Index") & gsSep & ThatsNull(dr.Rows(j)("Code")) & gsSep & ThatsNull(dr.Rows(j)("cName")) & gsSep & ThatsNull(dr.Rows(j)("cStand")) & gsSep & ThatsNull(dr.Rows(j)("cUnit")) & gsSep & sPrice
                        intCnt += 1
                        ' The loop stops after 1000 records, which bounds the length of the
                        ' returned string.
                        If intCnt >= 1000 Then Exit For
                    Next
                End If
            End Using
            ' When the Cri query gives nothing, the Woody table is searched for strDefaultCode(0),
            ' so a range tries only its start code. "Cri." is stripped from the price columns
            ' because that query has no Cri table, and every index is 0.
            If Len(sReturn) = 0 Then
                sSQL = ""
                sSQL = sSQL & "SELECT 0 AS [INDEX],[Code],[cName],[cStand],[cUnit],0 AS Used," & sPriceCol.Replace("Cri.", "") & ", 0 AS 種別ID "
                sSQL = sSQL & "FROM Woody "
                sSQL = sSQL & "WHERE [Code]='" & strDefaultCode(0) & "' AND LEN(Code)<14 "
                intCnt = 0
                Using dr As DataTable = gclsDbCri.DataTable(sSQL)
                    If dr IsNot Nothing AndAlso dr.Rows.Count > 0 Then
                        For j = 0 To dr.Rows.Count - 1
                            sPrice = ""
                            If Len(sReturn) <> 0 Then sReturn = sReturn & gsSep
                            For i = 0 To gdtUsedCri.Rows.Count - 1
                                If gdtUsedCri.Rows(i)("Code") = dr.Rows(j)("Code") Then
                                    sPrice = ThatsNull(ThatsNullNum(gdtUsedCri.Rows(i)("UsedPrice1"), Decimal.Zero))
                                End If
                            Next
                            If Len(sPrice) = 0 Then
                                Dim sSoftware As String = ""
                                GetCriPrice(dr.Rows(j), dcBetuFukuPricePack, dcHonsuuPricePack, True, sSoftware, dcBetuTanbunPack, dcFukuTanbunPack)
                                sPrice = ThatsNull(dcBetuFukuPricePack)
                            End If
                            If Len(sPrice) = 0 Then
                                sPrice = "0"
                            End If
                            sReturn = sReturn & dr.Rows(j)("Index") & gsSep & ThatsNull(dr.Rows(j)("Code")) & gsSep & ThatsNull(dr.Rows(j)("cName")) & gsSep & ThatsNull(dr.Rows(j)("cStand")) & gsSep & ThatsNull(dr.Rows(j)("cUnit")) & gsSep & sPrice
                            intCnt += 1
                            If intCnt >= 1000 Then Exit For
                        Next
                    End If
                End Using
            End If
            ' As a last resort, the code's row in gdtUsedCri gives one record with index "0" and
            ' its UsedPrice1 as the price.
            If Len(sReturn) = 0 Then
                oDrwCri = gdtUsedCri.Select("[Code]='" & strDefaultCode(0) & "'")
                If oDrwCri IsNot Nothing AndAlso oDrwCri.Length > 0 Then
                    If IsDBNull(oDrwCri(0)("Code")) = False Then
                        sReturn = "0" & gsSep & oDrwCri(0)("Code") & gsSep & ThatsNull(oDrwCri(0)("cName")) & gsSep & ThatsNull(oDrwCri(0)("cStand")) & gsSep & ThatsNull(oDrwCri(0)("cUnit")) & gsSep & ThatsNullNum(oDrwCri(0)("UsedPrice1"), Decimal.Zero)
                    End If
                End If
            End If

            '単価一覧表示用文字列を返却
            GetCriDetail = sReturn
        End Using

        ' Errors skipped by On Error Resume Next are cleared here. A failing query simply leaves
        ' fewer records or an empty result.
        If Err.Number <> 0 Then
            Err.Clear()

        End If

    End Function

    Private Function GetCriDetailErr(ByRef sCode As String) As String

        On Error Resume Next
        ' Returns an empty string when the code passes, otherwise one message. A later check
        ' overwrites an earlier message, so only the last failing check is reported.
        Dim sReturn As String = ""
        Dim i As Integer
        Dim sCriHead As String
        Dim strDefaultCode(1) As String
        Dim intCnt As Integer = 0

        '単価コードのチェックNG処理

        If Len(sCode) = 0 Then
            '単価コードが空文字のエラー表示
            sReturn = "単価コードが空文字です。"
        End If

        ' A code that IsNumeric accepts passes with no further check. Any other code is read as a
        ' range.
        If Len(sReturn) = 0 Then
            '数字でチェック
            If IsNumeric(sCode) = True Then
                '単個コードが数値型
            Else
                '単個コードが数値型以外
                '単価コードの文字列が連続か否かを調べる
                For i = 1 To Len(sCode)
                    ' Digits build up the current end, and each non-digit moves on to the next
                    ' end. Unlike in GetCriDetail, spaces count as separators here. For
                    ' "0101-0199" the ends are "0101" and "0199". For "0101-0199-0200", the scan
                    ' stops at the second "-".
                    sCriHead = Mid(sCode, i, 1)
                    If sCriHead >= "0" And sCriHead <= "9" Then
                        strDefaultCode(intCnt) = strDefaultCode(intCnt) & sCriHead
                    Else
                        intCnt = intCnt + 1
                        If intCnt > 1 Then Exit For
                    End If
                Next

                ' More than one separator gives the first message. Each end also needs at least
                ' four digits: "12-3456" fails because its first end has two, and that range
                ' message replaces any separator message.
                If intCnt > 1 Then
                    sReturn = "単価コードの区切り文字が複数あります。"
                End If

                '単価コードが[A-B]指定かを調べる
                If Len(strDefaultCode(0)) < 4 Or Len(strDefaultCode(1)) < 4 Then
                    '文字の長さ//コードの範囲の整合性
                    sReturn = "単価コードの範囲が不正な値です。"
                End If

            End If
        End If

        GetCriDetailErr = sReturn

        If Err.Number <> 0 Then
            Err.Clear()

        End If

    End Function

#End Region

End Class

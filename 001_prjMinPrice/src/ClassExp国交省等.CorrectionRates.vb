' Adjusts the four estimate slots (the nMit index and the 0 to 3 loops) for disposal costs and
' loads the correction rates and combined-cost flags that later expense calculations read. The two
' 処分費 routines first add the manual correction items to the target prices. Outside eOkugai they
' then swap the disposal costs held inside direct and common temporary costs for a capped amount.
' They also save the removed amount and the base price to the work DB. Get_経費の補正率の取得 copies one
' Field1 rate per selected option from the Expenses table into mtExpPer, and Exp_合算経費の取得 rebuilds
' m合算 from gclsDataExp records. All of them work on shared class fields, and geExp selects the
' expense type in every lookup.
Imports prjMinPrice.ClassMDB
Imports prjMinPrice.ClassMDB.genumDBMode
Imports prjMinPrice.ClassExcel.genumXlFile

Partial Friend Class ClassExp国交省等
    '----------------------------------------------------
    '   拡張母体に関する変数定義
    '----------------------------------------------------

    Private Sub Get_処分費_現場管理費(ByVal nMit As Integer)

        ' A failing statement is skipped and execution continues, and the error is cleared at the
        ' end without being shown, so a failure can leave one of the two prices updated and the
        ' other not.
        On Error Resume Next

        ' mtTargetPriceGassan accumulates onto its own current value, while mtTargetPrice is
        ' rebuilt from mtExpPrice. Calling this twice for the same nMit therefore adds the
        ' corrections to the Gassan total twice but to the target price only once.
        With m補正(nMit)
            Me.mtTargetPriceGassan(nMit).純工事費 = mtTargetPriceGassan(nMit).純工事費 + .現場管理費.支給品 + .現場管理費.補正額 + .現場管理費.機器単体費 + .現場管理費.工場製作原価 + .現場管理費.土壌調査等費 + .現場管理費.現場発生材 + .現場管理費.管材費
            Me.mtTargetPrice(nMit).純工事費 = mtExpPrice(nMit).純工事費 + .現場管理費.支給品 + .現場管理費.補正額 + .現場管理費.機器単体費 + .現場管理費.工場製作原価 + .現場管理費.土壌調査等費 + .現場管理費.現場発生材 + .現場管理費.管材費
        End With

        ' Holds the amount taken out of 純工事費 by the disposal rule; it is what gets saved as the
        ' correction amount below.
        Dim 処分費額 As Decimal


        ' 処分費事項
        If geExp <> genumExpDisp.eOkugai Then
            With m補正(nMit)
                '２－２　処分費
                '①現場管理費率で算出した場合，処分費の額が直接工事費，共通仮設費の利益相当額との合計額に　″0.03″　を乗じて得た額に満たない場合は，原則として，これを処分費とてして計上する．
                '（改良工事，撤去工事及び築造工事の場合を除く．内湯外の場合は，後述の「2-3 内湯における処分費の計上」による．）
                '②処分費の額が3千万円をこえる場合は3千万円を上限とする．ただし，3千万円を超える額について処分を要さないことの証明ができる場合のその額については，現場管理費の項目間流用により計上して差し支えないものとする．
                .処分費.処分費額 = .処分費.直工内処分費 + .処分費.共仮内処分費
                ' A positive disposal sum that reaches 3% of 対象額 is replaced by that 3% rounded
                ' down to whole yen. Example: 2,000,000 + 500,000 = 2,500,000 against 対象額
                ' 50,000,000 gives a limit of 1,500,000, so 処分費額 becomes 1,500,000. A zero or
                ' negative sum is left as is.
                If .処分費.処分費額 > 0 Then
                    If .処分費.処分費額 >= (.処分費.対象額 * 0.03) Then
                        .処分費.処分費額 = GW_RoundDown(.処分費.対象額 * 0.03D, 0)
                    End If
                End If
                ' The 30,000,000 ceiling is applied after the 3% rule, so it only bites when 3% of
                ' 対象額 exceeds it or the 3% rule did not apply.
                If .処分費.処分費額 > 30000000 Then
                    .処分費.処分費額 = 30000000
                End If
                With .処分費
                    ' The original disposal sum is taken out of both prices and the capped amount
                    ' put back. In the example above the net change is 1,500,000 − 2,500,000 =
                    ' −1,000,000, and 処分費額 on the next lines becomes 1,000,000.
                    Me.mtTargetPriceGassan(nMit).純工事費 = mtTargetPriceGassan(nMit).純工事費 - (.直工内処分費 + .共仮内処分費) + .処分費額
                    Me.mtTargetPrice(nMit).純工事費 = mtTargetPrice(nMit).純工事費 - (.直工内処分費 + .共仮内処分費) + .処分費額
                    処分費額 = .直工内処分費 + .共仮内処分費 - .処分費額
                End With

            End With
        Else
            ' For eOkugai no disposal stays in 純工事費. The whole direct plus common temporary
            ' disposal sum is removed and recorded as the correction, and the stored 処分費額 is 0.
            With m補正(nMit)
                .処分費.処分費額 = 0
                Me.mtTargetPriceGassan(nMit).純工事費 = mtTargetPriceGassan(nMit).純工事費 - (.処分費.直工内処分費 + .処分費.共仮内処分費)
                Me.mtTargetPrice(nMit).純工事費 = mtTargetPrice(nMit).純工事費 - (.処分費.直工内処分費 + .処分費.共仮内処分費)
                処分費額 = .処分費.直工内処分費 + .処分費.共仮内処分費
            End With
        End If

        ' Item 81 sub-code 3 receives the amount removed. Sub-code 0 receives mtExpPrice's 純工事費,
        ' the value before these corrections, not the adjusted target price.
        SaveWorkDbExpHoseiAPrice(gclsDataExp, 81, 3, nMit, 処分費額)                          ' 補正額を退避
        SaveWorkDbExpHoseiAPrice(gclsDataExp, 81, 0, nMit, Me.mtExpPrice(nMit).純工事費)  ' 純工事費を退避


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Counterpart of Get_処分費_現場管理費 working on 工事原価 with the 一般管理費 correction items. It has the
    ''' same 3% and 30,000,000 rules, but eOkugai is handled differently.
    ''' </summary>
    Private Sub Get_処分費_一般管理費(ByVal nMit As Integer)

        ' Errors are skipped and silently cleared at the end, as in the 現場管理費 routine.
        On Error Resume Next

        ' 一般管理費の場合に処分費に伴い一般管理費に戻す額
        Dim 額 As Decimal

        With m補正(nMit)
            ' As above, the Gassan figure is added to itself, while the target figure restarts
            ' from mtExpPrice's 工事原価.
            Me.mtTargetPriceGassan(nMit).工事原価 = mtTargetPriceGassan(nMit).工事原価 + .一般管理費.補正額 + .一般管理費.機器単体費 + .一般管理費.土壌調査等費 + .一般管理費.現場発生材
            Me.mtTargetPrice(nMit).工事原価 = mtExpPrice(nMit).工事原価 + .一般管理費.補正額 + .一般管理費.機器単体費 + .一般管理費.土壌調査等費 + .一般管理費.現場発生材
        End With
        If geExp <> genumExpDisp.eOkugai Then
            With m補正(nMit)
                '２－２　処分費
                '①現場管理費率で算出した場合，処分費の額が直接工事費，共通仮設費の利益相当額との合計額に　″0.03″　を乗じて得た額に満たない場合は，原則として，これを処分費とてして計上する．
                '（内湯外の場合は，後述の「2-3 内湯における処分費の計上」による．）
                '②処分費の額が3千万円をこえる場合は3千万円を上限とする．
                .処分費.処分費額 = .処分費.直工内処分費 + .処分費.共仮内処分費
                ' Same cap as the 現場管理費 case. A positive sum at or above 3% of 対象額 becomes that 3%
                ' rounded down, then it is limited to 30,000,000.
                If .処分費.処分費額 > 0 Then
                    If .処分費.処分費額 >= (.処分費.対象額 * 0.03) Then
                        .処分費.処分費額 = GW_RoundDown(.処分費.対象額 * 0.03D, 0)
                    End If
                End If
                If .処分費.処分費額 > 30000000 Then
                    .処分費.処分費額 = 30000000
                End If
                ' 処分費事項
                With .処分費
                    ' 工事原価 loses the original disposal sum and regains the capped amount. 額 keeps
                    ' the difference for the work DB.
                    Me.mtTargetPriceGassan(nMit).工事原価 = mtTargetPriceGassan(nMit).工事原価 - (.直工内処分費 + .共仮内処分費) + .処分費額
                    Me.mtTargetPrice(nMit).工事原価 = mtTargetPrice(nMit).工事原価 - (.直工内処分費 + .共仮内処分費) + .処分費額
                    額 = .直工内処分費 + .共仮内処分費 - .処分費額
                End With

            End With
        Else
            ' For eOkugai the full disposal sum is stored as 処分費額, but 工事原価 is assigned to itself
            ' and 額 is 0, so nothing moves between cost items here.
            With m補正(nMit)
                '２－３　内湯工事における処分費の計上
                '①現場管理費率で算出した場合，現場管理費の改定前の額が処分費の額に満たない事が多いため，
                '処分費の実勢値の計上を拡大するには一般管理費の内訳である一般管理費も含めて処分の額を計上する。
                '一般管理費も含めた額の方が大きい場合には，一般管理費も含めた額を処分を処分費に計上する。　
                .処分費.処分費額 = .処分費.直工内処分費 + .処分費.共仮内処分費
                Me.mtTargetPriceGassan(nMit).工事原価 = mtTargetPriceGassan(nMit).工事原価
                Me.mtTargetPrice(nMit).工事原価 = mtTargetPrice(nMit).工事原価
                額 = 0
            End With
        End If

        ' Item 82 sub-code 2 receives the amount moved, and sub-code 0 receives mtExpPrice's 工事原価
        ' before corrections.
        SaveWorkDbExpHoseiAPrice(gclsDataExp, 82, 2, nMit, 額)                          ' 補正額を退避
        SaveWorkDbExpHoseiAPrice(gclsDataExp, 82, 0, nMit, Me.mtExpPrice(nMit).工事原価)  ' 工事原価を退避


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fills mtExpPer for the four slots with the correction rates matching the options chosen in
    ''' mnExp, covering common temporary costs, site management, general management and machine
    ''' indirect costs. Each lookup reads the Expenses row keyed by Big = geExp, Mdl = the item's
    ''' menu constant and Sml = the chosen option value, and uses only the first row's Field1.
    ''' </summary>
    Public Sub Get_経費の補正率の取得()

        ' Any error jumps straight to ErrHandle and skips all remaining lookups. Rates already
        ' written stay in mtExpPer.
        On Error GoTo ErrHandle

        Dim i As Integer
        Dim strSQL As String = ""
        Dim TmpDb共仮1 As DataTable
        Dim TmpDb共仮2 As DataTable
        Dim TmpDb共仮3 As DataTable
        Dim TmpDb共仮4 As DataTable
        Dim TmpDb共仮6 As DataTable        ' 被災地
        Dim TmpDb共仮7 As DataTable        ' 市街地特別施工割増補正係数
        Dim TmpDb共仮8 As DataTable        ' 共通仮設費率積上げ

        Dim TmpDb現場1 As DataTable
        Dim TmpDb現場2 As DataTable
        Dim Tmp管理1 As DataTable
        Dim Tmp管理4 As DataTable          ' 被災地
        Dim Tmp管理5 As DataTable          ' 市街地特別施工割増補正係数
        Dim Tmp機械1 As DataTable
        Dim Tmp一般1 As DataTable          ' 前払金
        Dim Tmp一般2 As DataTable          ' 現場経験

        ' *** 共通仮設費関係 ***********************************************************
        ' *****
        ' ***** 経費項目データから率を取得し退避する
        ' *****

        ' *** 工事場所区分 ***************************************************
        If mnExp.共通仮設費.工事場所区分.Used = True Then
            ' The query text is built from numeric enum and option values. If no row comes back,
            ' the slot's previous rate is left unchanged.
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eKyoukasetsu & " AND [Sml] = " & mnExp.共通仮設費.工事場所区分.Value & " ;"
            TmpDb共仮1 = gclsDbExp.DataTable(strSQL)
            ' Using accepts a Nothing resource in VB and just skips Dispose, so the null test
            ' inside is what guards the row access.
            Using TmpDb共仮1
                If Not TmpDb共仮1 Is Nothing Then
                    If TmpDb共仮1.Rows.Count > 0 Then
                        ' Only slots whose 共通仮設費 calc mode is eCalc receive the rate; the other
                        ' slots keep their current value.
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = genumExpCalcMode.eCalc Then
                                '2023/04/20 冬期補正（機械経費）標準区分の変更に基づく機械経費補正を廃止（伴い受入側も修正）
                                If geExp = genumExpDisp.eTosi And mnExp.共通仮設費.工種区分.Value = 7 Then
                                    mtExpPer(i).共通仮設費.工事場所区分 = 0
                                Else
                                    mtExpPer(i).共通仮設費.工事場所区分 = ThatsNullNum(TmpDb共仮1.Rows(0).Item("Field1"), 0) '工事場所区分率
                                End If
                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 海上輸送 *******************************************************
        'Modify 2011/8/5 要望対応No.14
        If mnExp.共通仮設費.海上輸送.Used = True And mnExp.共通仮設費.海上輸送.Value > 0 Then
            ' The lookup key here is the 工種区分 value, not the 海上輸送 value, which only has to be
            ' greater than 0 to enable the lookup.
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eKyouka_Umi & " AND [Sml] = " & mnExp.共通仮設費.工種区分.Value & " ;"
            TmpDb共仮2 = gclsDbExp.DataTable(strSQL)
            Using TmpDb共仮2
                If Not TmpDb共仮2 Is Nothing Then
                    If TmpDb共仮2.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).共通仮設費.海上輸送 = ThatsNullNum(TmpDb共仮2.Rows(0).Item("Field1"), 0) '海上輸送
                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 維持補正 *******************************************************
        If mnExp.共通仮設費.維持補正.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eKyouka_Iji & " AND [Sml] = " & mnExp.共通仮設費.維持補正.Value & " ;"
            TmpDb共仮3 = gclsDbExp.DataTable(strSQL)
            Using TmpDb共仮3
                If Not TmpDb共仮3 Is Nothing Then
                    If TmpDb共仮3.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).共通仮設費.維持補正 = ThatsNullNum(TmpDb共仮3.Rows(0).Item("Field1"), 0) '維持補正
                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 大都市補正 *******************************************************
        If mnExp.共通仮設費.大都市補正.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eShuyou_Daitoshi & " AND [Sml] = " & mnExp.共通仮設費.大都市補正.Value & " ;"
            TmpDb共仮4 = gclsDbExp.DataTable(strSQL)
            Using TmpDb共仮4
                If Not TmpDb共仮4 Is Nothing Then
                    If TmpDb共仮4.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).共通仮設費.大都市補正 = ThatsNullNum(TmpDb共仮4.Rows(0).Item("Field1"), 0) '大都市補正
                            End If
                        Next
                    End If
                End If
            End Using
        Else
            ' When the item is unused, all four slots are set to 1 regardless of calc mode. Items
            ' without such an Else branch, such as 工事場所区分 or 維持補正, keep whatever value they held.
            For i = 0 To 3
                mtExpPer(i).共通仮設費.大都市補正 = 1
            Next
        End If

        ' *** 被災地労働力確保 *******************************************************
        If mnExp.共通仮設費.被災地労働.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eSaiwaritigaku & " AND [Sml] = " & mnExp.共通仮設費.被災地労働.Value & " ;"
            TmpDb共仮6 = gclsDbExp.DataTable(strSQL)
            Using TmpDb共仮6
                If Not TmpDb共仮6 Is Nothing Then
                    If TmpDb共仮6.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).共通仮設費.被災地労働 = ThatsNullNum(TmpDb共仮6.Rows(0).Item("Field1"), 0) '被災地労働力確保
                            End If
                        Next
                    End If
                End If
            End Using
        Else
            For i = 0 To 3
                mtExpPer(i).共通仮設費.被災地労働 = 1
            Next
        End If

        ' *** 市街地特別施工割増補正係数 *******************************************************
        If mnExp.共通仮設費.市街地特別.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eShigaiti & " AND [Sml] = " & mnExp.共通仮設費.市街地特別.Value & " ;"
            TmpDb共仮7 = gclsDbExp.DataTable(strSQL)
            Using TmpDb共仮7
                If Not TmpDb共仮7 Is Nothing Then
                    If TmpDb共仮7.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).共通仮設費.市街地特別 = ThatsNullNum(TmpDb共仮7.Rows(0).Item("Field1"), 0) '市街地特別施工割増補正係数
                            End If
                        Next
                    End If
                End If
            End Using
        Else
            For i = 0 To 3
                mtExpPer(i).共通仮設費.市街地特別 = 1
            Next
        End If

        ' *** 交通誘導員の積上げ *******************************************************
        If mDisp.ImageUp.Value = True Then
            ' This block is enabled by mDisp.ImageUp rather than an mnExp Used flag. It is keyed
            ' by the ImageUp location option and filtered by each slot's ImageUp calc mode.
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eKasetsuKyouka & " AND [Sml] = " & mnExp.ImageUp.工事場所区分.Value & " ;"
            TmpDb共仮8 = gclsDbExp.DataTable(strSQL)
            Using TmpDb共仮8
                If Not TmpDb共仮8 Is Nothing Then
                    If TmpDb共仮8.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).ImageUp = genumExpCalcMode.eCalc Then
                                mtExpPer(i).ImageUp.工事場所区分 = ThatsNullNum(TmpDb共仮8.Rows(0).Item("Field1"), 0) '共仮工事場所区分

                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 現場管理費関係 ***********************************************************
        ' *****
        ' *****率の取得
        ' *****
        ' *** 工事場所区分 ***************************************************
        If mnExp.現場管理費.工事場所区分.Used = True Then
            ' Site management lookups follow the same pattern but are filtered by each slot's
            ' 現場管理費 calc mode.
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.ePerSister & " AND [Sml] = " & mnExp.現場管理費.工事場所区分.Value & " ;"
            TmpDb現場1 = gclsDbExp.DataTable(strSQL)
            Using TmpDb現場1
                If Not TmpDb現場1 Is Nothing Then
                    If TmpDb現場1.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).現場管理費.工事場所区分 = ThatsNullNum(TmpDb現場1.Rows(0).Item("Field1"), 0) '工事場所区分
                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 砂防補正 *******************************************************
        If mnExp.現場管理費.砂防補正.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.ePerSister_Sabou & " AND [Sml] = " & mnExp.現場管理費.砂防補正.Value & " ;"
            TmpDb現場2 = gclsDbExp.DataTable(strSQL)
            Using TmpDb現場2
                If Not TmpDb現場2 Is Nothing Then
                    If TmpDb現場2.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).現場管理費.砂防補正 = ThatsNullNum(TmpDb現場2.Rows(0).Item("Field1"), 0) '砂防補正
                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 大都市補正 *******************************************************
        If mnExp.現場管理費.大都市補正.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.ePerSister_Daitoshi & " AND [Sml] = " & mnExp.現場管理費.大都市補正.Value & " ;"
            Tmp管理1 = gclsDbExp.DataTable(strSQL)
            Using Tmp管理1
                If Not Tmp管理1 Is Nothing Then
                    If Tmp管理1.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).現場管理費.大都市補正 = ThatsNullNum(Tmp管理1.Rows(0).Item("Field1"), 0) '大都市補正
                            End If
                        Next
                    End If
                End If
            End Using
        Else
            For i = 0 To 3
                mtExpPer(i).現場管理費.大都市補正 = 1
            Next
        End If

        ' *** 時期補正 *******************************************************
        If mnExp.現場管理費.時期補正.Used = True Then
            ' The seasonal rate comes from gclsDataExp rather than SQL. The -999999 arguments are
            ' passed as given, and Result is copied only when FindFirst reports a match.
            If gclsDataExp.FindFirst(geExp, genumExpKisoMenu.ePerSister_Jiki, -999999, -999999, 0) = True Then
                For i = 0 To 3
                    If mtExpCalcMode(i).現場管理費 = genumExpCalcMode.eCalc Then
                        mtExpPer(i).現場管理費.時期補正 = gclsDataExp.Result '時季補正
                    End If
                Next
            End If
        End If

        ' *** 被災地労働力確保 *******************************************************
        If mnExp.現場管理費.被災地労働.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.ePerSister_Rousan & " AND [Sml] = " & mnExp.現場管理費.被災地労働.Value & " ;"
            Tmp管理4 = gclsDbExp.DataTable(strSQL)
            Using Tmp管理4
                If Not Tmp管理4 Is Nothing Then
                    If Tmp管理4.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).現場管理費.被災地労働 = ThatsNullNum(Tmp管理4.Rows(0).Item("Field1"), 0) '被災地労働力確保
                            End If
                        Next
                    End If
                End If
            End Using
        Else
            For i = 0 To 3
                mtExpPer(i).現場管理費.被災地労働 = 1
            Next
        End If

        ' *** 市街地特別施工割増補正係数 *******************************************************
        If mnExp.現場管理費.市街地特別.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.ePerSister_Shigaichi & " AND [Sml] = " & mnExp.現場管理費.市街地特別.Value & " ;"
            Tmp管理5 = gclsDbExp.DataTable(strSQL)
            Using Tmp管理5
                If Not Tmp管理5 Is Nothing Then
                    If Tmp管理5.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).現場管理費.市街地特別 = ThatsNullNum(Tmp管理5.Rows(0).Item("Field1"), 0) '市街地特別施工割増補正係数
                            End If
                        Next
                    End If
                End If
            End Using
        Else
            For i = 0 To 3
                mtExpPer(i).現場管理費.市街地特別 = 1
            Next
        End If


        ' *** 一般管理費関係 ***********************************************************
        ' *****
        ' *****率の取得
        ' *****
        ' *** 前払金 *******************************************************
        If mnExp.一般管理費.前払金.Used = True Then
            ' General management lookups are filtered by the 一般管理費 calc mode. Neither 前払金 nor 契約保証
            ' has a default when unused.
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.ePerGeneral_Maebaraikin & " AND [Sml] = " & mnExp.一般管理費.前払金.Value & " ;"
            Tmp一般1 = gclsDbExp.DataTable(strSQL)
            Using Tmp一般1
                If Not Tmp一般1 Is Nothing Then
                    If Tmp一般1.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).一般管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).一般管理費.前払金 = ThatsNullNum(Tmp一般1.Rows(0).Item("Field1"), 0) '前払金
                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 契約保証かレコードの補正率を見る *******************************************************
        If mnExp.一般管理費.契約保証.Used = True Then
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.ePerGeneral_Kei_Keiyaku & " AND [Sml] = " & mnExp.一般管理費.契約保証.Value & ";"
            Tmp一般2 = gclsDbExp.DataTable(strSQL)
            Using Tmp一般2
                If Not Tmp一般2 Is Nothing Then
                    If Tmp一般2.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).一般管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).一般管理費.契約保証 = ThatsNullNum(Tmp一般2.Rows(0).Item("Field1"), 0) '４７．１４　契約保証
                            End If
                        Next
                    End If
                End If
            End Using
        End If

        ' *** 機械機器間接費の取得***************************************************************
        ' *****
        ' *****率の取得
        ' *****
        ' *** 機械管理費率補正
        If mnExp.機器間接費.機器管理補正.Used = True Then
            ' The rate goes into 機器間接費, but the filter is the slot's 機器管理費 calc mode.
            strSQL = "SELECT * FROM Expenses WHERE [Big] = " & geExp & " AND [Mdl] = " & genumExpKisoMenu.eKikaikanrihosei & " AND [Sml] = " & mnExp.機器間接費.機器管理補正.Value & ";"
            Tmp機械1 = gclsDbExp.DataTable(strSQL)
            Using Tmp機械1
                If Not Tmp機械1 Is Nothing Then
                    If Tmp機械1.Rows.Count > 0 Then
                        For i = 0 To 3
                            If mtExpCalcMode(i).機器管理費 = genumExpCalcMode.eCalc Then
                                mtExpPer(i).機器間接費.機器管理補正 = ThatsNullNum(Tmp機械1.Rows(0).Item("Field1"), 0) '機器管理費補正
                            End If
                        Next
                    End If
                End If
            End Using
        End If


' Normal completion also falls through to this label, so the Err.Number test is what separates a
' failure from success. Only a failure shows the message box.
ErrHandle:
        If Err.Number <> 0 Then
            MsgBox("経費の補正率の取得中にエラーが発生しました" & vbCrLf & vbCrLf & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
        End If

    End Sub
    ''' <summary>
    ''' 合算経費の取得
    ''' </summary>
    Public Sub Exp_合算経費の取得()

        ' 合算経費が設定されているかを取得する

        On Error Resume Next

        ' Clearing first means a slot with no matching record ends with 直接工事費 0 and 合算 False.
        Array.Clear(m合算, 0, m合算.Length)

        ' Starts a scan of the eGassan records. The loop below relies on FindNext eventually
        ' setting NoMatch.
        gclsDataExp.FindFirst(geExp, genumExpKisoMenu.eGassan, -1, -999999, 0)

        Do Until gclsDataExp.NoMatch = True

            '請負工事は除く
            If gclsDataExp.Kind >= 0 And gclsDataExp.Kind <= 3 Then
                m合算(gclsDataExp.Kind).直接工事費 = gclsDataExp.Result
                ' Any nonzero amount marks the slot as combined. For example, Result 12,000,000
                ' gives True, 0 gives False, and a negative value also gives True.
                Select Case m合算(gclsDataExp.Kind).直接工事費
                    Case 0
                        m合算(gclsDataExp.Kind).合算 = False
                    Case Else
                        m合算(gclsDataExp.Kind).合算 = True
                End Select
            End If

            ' This advances the cursor. Without it NoMatch would never change and the loop would
            ' not end.
            gclsDataExp.FindNext(geExp, genumExpKisoMenu.eGassan, -1, -999999)
        Loop

        ' On any error the whole array is wiped again, so callers see no combined costs rather
        ' than a partly filled set.
        If Err.Number <> 0 Then
            Array.Clear(m合算, 0, m合算.Length)
            Err.Clear()
        End If

    End Sub
End Class

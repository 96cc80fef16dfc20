' Loads a saved .MLMP file as the working database and back-calculates construction amounts so
' that the computed total meets a target price. cmdLoad_Click copies the chosen file over
' LpWorkMinPrice.mdb, restores module and global values from its settings, reloads the data
' classes and rebuilds the grid. CalcExpTargetPrice searches digit by digit for the direct-cost
' amount that yields the target planned price, and can record the leftover difference as an
' expense row coded 73. The expense dialogs rerun that search and then CalcMinPrice. The handlers
' share the work connection gclsDbWork, the fields restored on load, and mbEdited, which marks
' unsaved input.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

#Region "画面モジュール変数"

#End Region

    ''' <summary>
    ''' Any error jumps to ErrorHandler, which rebuilds the work database from the empty template so
    ''' later handlers still find an open connection.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        On Error GoTo ErrorHandler

        Dim lResponse As Integer
        Dim lRow As Integer
        Dim sSrcFName As String
        Dim sDestDir As String
        Dim sPath As String
        Dim drw() As DataRow
        Dim bReadOnly As Boolean

        ' Unsaved input is discarded only after the user answers Yes; No leaves everything
        ' untouched.
        If mbEdited Then
            lResponse = MsgBox("入力した情報を破棄してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
            If lResponse = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' The dialog starts in the folder saved under the GroupImport setting, falling back to the
        ' Data folder under gLpPath; the chosen file's folder is saved back below so the next open
        ' starts there.
        sDestDir = GetDBSettingStrValue(genumSettingType.GroupImport, "制限価格sFolder", bReadOnly, gLpPath & "Data")
        cdOpen.AddExtension = True
        cdOpen.CheckFileExists = True
        cdOpen.DefaultExt = "MLMP"
        cdOpen.FileName = ""
        cdOpen.Filter = "制限価格逆算ファイル (*.MLMP)|*.MLMP"
        cdOpen.FilterIndex = 0
        cdOpen.InitialDirectory = sDestDir
        cdOpen.Multiselect = False
        cdOpen.ShowReadOnly = False
        If cdOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            sDestDir = GetFolderNameInPath(cdOpen.FileName)
            msFileName = GetFileNameInPath(cdOpen.FileName)

            msFileName = GetFileNameInPath(cdOpen.FileName)
            SaveDBSetting(genumSettingType.GroupImport, "制限価格sFolder", GetFolderNameInPath(cdOpen.FileName), -999999999, False)
            ' The current work connection is closed and the handler object replaced before the
            ' work file is deleted, so the file is not held open by this program.
            If gclsDbWork.ConnectionPath.Length > 0 Then
                gclsDbWork.ConnectionClose("", True)
                gclsDbWork.ConnectionDispose()
                gclsDbWork = Nothing
                gclsDbWork = New classHandleDatabase
            End If
            '作業用データベースのコピーを作る
            If System.IO.File.Exists(gLpDbPath(1) & "LpWorkMinPrice.mdb") Then
                DeleteFile10Times(gLpDbPath(1) & "LpWorkMinPrice.mdb")
            End If
            ' The copy runs only if the deletion succeeded; otherwise the old work file stays in
            ' place and is opened, and File.Copy, which does not overwrite, is never asked to
            ' replace it.
            If Not System.IO.File.Exists(gLpDbPath(1) & "LpWorkMinPrice.mdb") Then
                IO.File.Copy(sDestDir & msFileName, gLpDbPath(1) & "LpWorkMinPrice.mdb")
            End If
            gclsDbWork.ConnectionPath = gLpDbPath(1) & "LpWorkMinPrice.mdb"
            gclsDbWork.ConnectionOpen("FirstTime", False)

            LoadSettingDbToWork()
            ' These reads restore the values saved with the file, each falling back to 0 or an
            ' empty string when the setting is absent.
            mlMinPriceBigIndex = Convert.ToInt32(GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格mlMinPriceBigIndex", True, 0))
            msConstName = GetDBSettingStrValue(genumSettingType.MinPrice, "制限価格msConstName", True, "")
            msConstOrder = GetDBSettingStrValue(genumSettingType.MinPrice, "制限価格msConstOrder", True, "")
            mcConstPrice = GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格mcConstPrice", True, 0)
            meConstCalcMethod = Convert.ToInt32(GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格meConstCalcMethod", True, 0))
            meAdjustError = Convert.ToInt32(GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格meAdjustError", True, 0))

            mcTumiageKPrice = GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格mcTumiageKPrice", True, 0)
            mcTumiageGPrice = GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格mcTumiageGPrice", True, 0)
            mcTumiageIPrice = GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格mcTumiageIPrice", True, 0)

            geExp = Convert.ToInt32(GetDBSettingNumValue(genumSettingType.MinPrice, "制限価格geExp", True, 0))
            ' The tax rate is read straight from the Setting table; with no matching row it
            ' becomes 5, and a null NumValue becomes 0 through ThatsNullNum.
            drw = gdsWork.Tables("Setting").Select("[Type]=" & genumSettingType.MinPrice & " AND [Name]='制限価格gcSyouhizei'")
            If Not drw Is Nothing AndAlso drw.Length > 0 Then
                gcSyouhizei = ThatsNullNum(drw(0).Item("NumValue"), 0)
            Else
                gcSyouhizei = 5
            End If

            gclsDataExp.LoadWorkDB(gclsDbWork, "LpExp")
            gclsDataHead.LoadWorkDB(gclsDbWork, "LpHead")
            gclsDataPublic.LoadWorkDB(gclsDbWork, "[Public]")
            gclsDataUsedCris.LoadWorkDB(gclsDbWork, "UsedEntry")

            '数量の再入力を促すため、GridHeadのMapが0になるよう、SaveTypeを上にあげておく
            ConvertVer80ExpDaitoshi() '２８年暫定で追加

            ClearGridHead() 'grid再表示
            'Setting初期化(Type=2の表示順に入力する)
            If dlgExpCalc Is Nothing OrElse dlgExpCalc.IsDisposed = True Then
                dlgExpCalc = New formExpCalc
            End If
            dlgExpCalc.LoadForm(geExp, "", True)
            ExpCalc(0)
            SetGridHeadTumiage()


            ' Order matters: ExpCalc and SetGridHeadTumiage fill the grid that CalcExpTargetPrice
            ' reads totals from, head number -1 is then cleared and re-saved from the adjusted
            ' grid, and CalcMinPrice runs last on the restored data.
            CalcExpTargetPrice()
            gclsDataHead.DeleteHeadNo(-1, -999999)
            gHeadSave4("-1", genumOptMain.eKousyu)

            LetGridHeadQuantAll()
            gSave_工種内訳書(-3)
            CalcMinPrice() 'データの復元
            SetLabelInfomation()
            SetEnabledButton()

            ' A freshly loaded file counts as unedited.
            mbEdited = False
        End If

        Exit Sub
ErrorHandler:
        MsgBox("エラーが発生しました。" & vbCrLf & Err.Number & vbCrLf & Err.Description)
        If gclsDbWork.ConnectionPath.Length > 0 Then
            gclsDbWork.ConnectionClose("", True)
            gclsDbWork.ConnectionDispose()
            gclsDbWork = Nothing
            gclsDbWork = New classHandleDatabase
        End If
        '作業用データベースのコピーを作る
        If System.IO.File.Exists(gLpDbPath(1) & "LpWorkMinPrice.mdb") Then
            DeleteFile10Times(gLpDbPath(1) & "LpWorkMinPrice.mdb")
        End If
        If Not System.IO.File.Exists(gLpDbPath(1) & "LpWorkMinPrice.mdb") Then
            ' After an error the work file is replaced from LpEmptyMinPrice.mdb, so the screen
            ' continues on an empty database rather than a half-loaded file.
            IO.File.Copy(gLpDbPath(1) & "LpEmptyMinPrice.mdb", gLpDbPath(1) & "LpWorkMinPrice.mdb")
        End If
        gclsDbWork.ConnectionPath = gLpDbPath(1) & "LpWorkMinPrice.mdb"
        gclsDbWork.ConnectionOpen("FirstTime", False)
    End Sub

    Private Sub cmdMinPrice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMinPrice.Click
        On Error Resume Next

        Using dlg As New DlgExpMinPriceList
            dlg.BigIndex = mlMinPriceBigIndex
            dlg.ShowDialog()
            ' A BigIndex above -1 means a row was chosen; otherwise the selection and mbEdited are
            ' left as they were, though the labels are refreshed either way.
            If dlg.BigIndex > -1 Then
                mlMinPriceBigIndex = dlg.BigIndex
                CalcMinPrice()
                mbEdited = True
            End If
        End Using

        SetLabelInfomation()
        ' Errors are cleared here without any message, so a failure in the dialog or CalcMinPrice
        ' is silent.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Back-calculates the direct construction cost from mcConstPrice according to
    ''' meConstCalcMethod, rewriting the expense data and the grid. Errors are skipped by Resume
    ''' Next so the grids always leave update mode.
    ''' </summary>
    Public Sub CalcExpTargetPrice()
        On Error Resume Next

        Dim eExp As genumExpDisp
        Dim eOpt As genumOptMain
        Dim obj As ClassExp国交省等
        Dim lKRow As Integer
        Dim lRow As Integer
        Dim cgaku As Decimal
        Dim cTumiage As Decimal
        Dim cPriceMod As Decimal
        Dim cPrice As Decimal
        Dim cGakuBase As Decimal
        Dim lKetaNo As Integer
        Dim cKetaNo As Integer
        Dim lLineNo As Integer
        Dim cLineNo As Integer
        Dim lLine As Integer
        Dim lNo As Integer
        Dim bEqual As Boolean

        obj = New ClassExp国交省等
        On Error Resume Next

        ' Searches column 2 for the 4000 row, whose total the search compares against; if it is
        ' missing the method returns before the cursor or BeginUpdate are touched.
        lKRow = _GridHead_0.FindRow(4000, 0, 2, True, True, False)
        If lKRow = -1 Then
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        _GridHead_0.BeginUpdate()
        _GridHead_1.BeginUpdate()
        _GridHead_2.BeginUpdate()

        ''''補正を計算
        obj.mnSumFlg = 0 '補正内の比較は行わない
        geOpt = genumOptMain.eKousyu '工種比較
        'すでに補正計算するものがは削除する
        gclsDataExp.DeleteRange(geExp, 73, -999999, -999999)
        obj.Get_経費環境の取得()
        obj.Exp_合算経費の取得()
        obj.Write_積上金額()
        obj.Get_補正金額の取得()
        obj.Get_経費範囲の取得()
        obj.Get_経費の補正率の取得()

        Select Case meConstCalcMethod
            Case genumConstCalcMethod.geConstCalcMethod直接工事費
                ' Direct-cost method: every code-100 Public record whose Result equals geExp gets
                ' the fixed price in LclStr1, and expenses are computed once from it.
                gclsDataPublic.FindFirst(100, -999999, 0)
                Do Until gclsDataPublic.NoMatch
                    If gclsDataPublic.Result = geExp Then
                        gclsDataPublic.LclStr1 = mcConstPrice
                    End If
                    gclsDataPublic.FindNext(100, -999999)
                Loop
                obj.Get_直接工事費の取得()
                obj.Sum_Exp_機器間接費Init()
                obj.Sum_Exp()
                obj.Get_経費の式の取得()
                obj.Set_経費記載()
                obj.Save_ExpData(-1) '計算後の経費を保存
                obj.Set_消費税の表示()
            ' The tax-exclusive method compares against the 4000 row total, the tax-inclusive
            ' method against the 5000 row total.
            Case genumConstCalcMethod.geConstCalcMethod予定価格税抜, genumConstCalcMethod.geConstCalcMethod予定価格税込
                Select Case meConstCalcMethod
                    Case genumConstCalcMethod.geConstCalcMethod予定価格税抜
                        cPrice = mcConstPrice
                        ' lKetaNo is the digit count of the target, so the search starts one place
                        ' above its highest digit; for 12,345,678 it is 8 and the first place
                        ' tried is 100,000,000.
                        lKetaNo = Len(VB6.Format(cPrice))
                        lKRow = _GridHead_0.FindRow(4000, 0, 2, True, True, False)
                    Case genumConstCalcMethod.geConstCalcMethod予定価格税込
                        cPrice = mcConstPrice
                        lKetaNo = Len(VB6.Format(cPrice))
                        lKRow = _GridHead_0.FindRow(5000, 0, 2, True, True, False)
                End Select
                cGakuBase = 0
                bEqual = False
                'まず、予定価格の桁数分、0で計算する
                obj.Sum_Exp_機器間接費Init()
                ' For each place from high to low, digits 0 to 9 are tried as the direct cost,
                ' expenses are recomputed and the total is read from _GridHead_1 row lKRow*2-1,
                ' column 6; an exact hit ends the search and the first overshoot keeps the
                ' previous digit.
                For lLine = lKetaNo To 0 Step -1
                    For lLineNo = 0 To 9
                        ' Example: if the total were 1.5 times the direct cost and the target
                        ' 1,500, the 10,000 place overshoots at digit 1 and keeps 0, then the
                        ' 1,000 place gives 1,500 at digit 1, an exact match, so cGakuBase ends at
                        ' 1,000.
                        cPriceMod = cGakuBase + (lLineNo * (10 ^ lLine))
                        gclsDataPublic.FindFirst(100, -999999, 0)
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = cPriceMod
                            End If
                            gclsDataPublic.FindNext(100, -999999)
                        Loop
                        obj.Get_直接工事費の取得()
                        obj.Sum_Exp()
                        obj.Get_経費の式の取得()
                        obj.Set_経費記載()
                        obj.Save_ExpData(-1) '計算後の経費を保存
                        obj.Set_消費税の表示()
                        If ThatsNullNum(_GridHead_1(lKRow * 2 - 1, 6), 0) = cPrice Then
                            cGakuBase = cGakuBase + (lLineNo * (10 ^ lLine))
                            bEqual = True
                            Exit For
                        ElseIf ThatsNullNum(_GridHead_1(lKRow * 2 - 1, 6), 0) > cPrice Then
                            ' When nothing has been accepted yet and digit 0 already overshoots,
                            ' the base stays 0 instead of going negative.
                            If Not (cGakuBase = 0 And lLineNo = 0) Then
                                cGakuBase = cGakuBase + ((lLineNo - 1) * (10 ^ lLine))
                            End If
                            Exit For
                        End If
                    Next
                    If bEqual Then Exit For
                    ' lLineNo is 10 only when the inner loop ran out without Exit For, meaning
                    ' even digit 9 stayed below the target, so 9 is kept for this place.
                    If lLineNo > 9 Then
                        cGakuBase = cGakuBase + (9 * (10 ^ lLine))
                    End If
                Next
                If bEqual = False Then
                    ' 出来上がりの価格が1の位まで一致していない時の処理
                    If meAdjustError = genumAdjustError.geAdjustErrorNone Then
                        ' 近い金額をそのまま使用する場合
                        gclsDataPublic.FindFirst(100, -999999, 0)
                        ' No-adjustment mode: the nearest base found is written as the direct cost
                        ' and the grid rebuilt, leaving the gap to the target unrecorded.
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = cGakuBase
                            End If
                            gclsDataPublic.FindNext(100, -999999)
                        Loop
                        ClearGridHead()
                        ExpCalc(0) '習得した想定額について工事原価計算に反映
                        gclsDataHead.DeleteHeadNo(-1, -999999)
                        gHeadSave4("-1", genumOptMain.eKousyu)

                    Else
                        ' 差額を計上する場合
                        If meAdjustError = genumAdjustError.geAdjustErrorUpperPriceMinus Then
                            ' 上代の場合、増加する金額は控え目に
                            cGakuBase = cGakuBase + 1
                        End If
                        ' 差額を計上する部分のため、いったん経費取る'
                        gclsDataPublic.FindFirst(100, -999999, 0)
                        ' In UpperPriceMinus mode the base was first raised by 1; in both
                        ' adjustment modes the expenses are recalculated from the base so the
                        ' difference is measured against the total that actually results.
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = cGakuBase
                            End If
                            gclsDataPublic.FindNext(100, -999999)
                        Loop
                        obj.Get_直接工事費の取得()
                        obj.Sum_Exp()
                        obj.Get_経費の式の取得()
                        obj.Set_経費記載()
                        obj.Save_ExpData(-1) '計算後の経費を保存
                        obj.Set_消費税の表示()
                        '以下、経費の金額によって、差額を再計算する
                        If meConstCalcMethod = genumConstCalcMethod.geConstCalcMethod予定価格税抜 Then
                            ' 税抜
                            cGakuBase = ThatsNullNum(_GridHead_1(lKRow * 2 - 1, 6), 0)
                            ' Tax-exclusive difference is target minus the resulting total, e.g.
                            ' 1,000,000 − 999,850 = 150; it is negative whenever the total exceeds
                            ' the target.
                            cgaku = cPrice - cGakuBase
                        ElseIf meConstCalcMethod = genumConstCalcMethod.geConstCalcMethod予定価格税込 Then
                            cGakuBase = ThatsNullNum(_GridHead_1(lKRow * 2 - 1, 6), 0)
                            ' Tax-inclusive difference is taken on tax-included totals, then
                            ' divided by 1 + rate and rounded to whole units, e.g. (1,100,000 −
                            ' 1,099,780) / 1.1 = 200; the 4000 row is then re-found so cGakuBase
                            ' holds the pre-tax total as in the tax-exclusive case.
                            cgaku = GW_Round(CDbl(cPrice - cGakuBase) / CDbl(1 + gcSyouhizei * 0.01), 0)
                            lKRow = _GridHead_0.FindRow(4000, 0, 2, True, True, False)
                            cGakuBase = ThatsNullNum(_GridHead_1(lKRow * 2 - 1, 6), 0)
                        End If
                        ' The code-73 row stores the difference in Total and the pre-tax total in
                        ' LclStr1; this is the row the next run deletes at its start.
                        gclsDataExp.Add(geExp, 73, 0, 0)
                        gclsDataExp.Result = 2
                        gclsDataExp.Total = cgaku
                        gclsDataExp.LclStr1 = cGakuBase
                        ClearGridHead()
                        ExpCalc(0) '習得した想定額について工事原価計算に反映
                        gclsDataHead.DeleteHeadNo(-1, -999999)
                        gHeadSave4("-1", genumOptMain.eKousyu)
                    End If
                End If
        End Select

        ' Resume Next lets execution reach here even after a failure, so update mode always ends
        ' and the cursor is reset.
        _GridHead_0.EndUpdate()
        _GridHead_1.EndUpdate()
        _GridHead_2.EndUpdate()
        Cursor = Cursors.Default

        obj = Nothing
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdExpMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExpMain.Click
        On Error Resume Next

        Dim eExp As genumExpDisp

        Using dlg As New DlgExpRateSelect
            With dlg
                ' LoadForm returns eNone when the user picks no rate, and the handler then leaves
                ' everything unchanged.
                eExp = .LoadForm(1)
                .Dispose()
            End With
        End Using
        If eExp = genumExpDisp.eNone Then Exit Sub
        geExp = eExp

        SetDBPrice()

        '経費項目執化
        gclsDataHead.DeleteHeadNo(-3, -999999)
        ClearGridHead()
        ExpCalc(0) '習得した想定額について工事原価計算に反映
        SetGridHeadTumiage()

        LetGridHeadQuantAll()
        gSave_工種内訳書(-3)

        CalcExpTargetPrice()


        gclsDataHead.DeleteHeadNo(-1, -999999)
        gHeadSave4("-1", genumOptMain.eKousyu)


        LetGridHeadQuantAll()
        gSave_工種内訳書(-3)

        ' Row merging is reapplied after the grid has been refilled.
        SetGridHead1KousyuMerge(_GridHead_0)

        CalcMinPrice()
        SetLabelInfomation()
        SetEnabledButton()
        mbEdited = True

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdExpHosei_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExpHosei.Click
        On Error Resume Next

        Dim blanceDeliver As Boolean

        Using dlg As New DlgExpOther
            With dlg
                Call .LoadForm(1, genumExpDisp.eNone)
                ' Cancel means the other-expense settings were not changed, so the
                ' back-calculation is skipped; any other result reruns the target search and the
                ' minimum-price calculation.
                blanceDeliver = (.DialogResult = Windows.Forms.DialogResult.Cancel)
                .Close()
            End With
        End Using

        If Not blanceDeliver Then
            CalcExpTargetPrice()

            LetGridHeadQuantAll()
            gSave_工種内訳書(-3)

            CalcMinPrice()

            SetLabelInfomation()
            mbEdited = True
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        On Error Resume Next

        ' The print document is prepared before the dialog is shown; errors from either step are
        ' cleared silently.
        frmPrint.PrintDocSet()
        frmPrint.ShowDialog()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class

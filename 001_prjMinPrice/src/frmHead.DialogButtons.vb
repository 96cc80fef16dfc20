' Button handlers for the header form. They edit the price conditions, reset the work database and
' add stacked-cost rows to the breakdown grids. Each dialog handler loads form fields into a
' dialog and copies them back only when the dialog's Cancel is False. It then rebuilds grid
' quantities, saves the breakdown, recalculates the minimum price and sets mbEdited. InitData
' returns the form to an empty state by replacing the work database with a copy of the empty
' template and clearing the shared data classes and grids. The three header grids move together,
' with two rows of _GridHead_1 and _GridHead_2 for each row of _GridHead_0.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form
#Region " フォーム変数 "
#End Region

#Region " 条件設定画面 制限価格情報設定画面を起動 "
    ''' <summary>
    ''' The dialog edits copies of the five condition fields; nothing on the form changes unless the
    ''' dialog comes back with Cancel = False.
    ''' </summary>
    Private Sub cmdConstInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConstInfo.Click
        dim dlg As dlgInfo
        '   *********************************************************************************
        '   機能　　　　：制限価格情報設定画面を表示
        '   戻り値　　　：なし
        '   機能説明　　：
        '   備考　　　　：
        '   *********************************************************************************
        On Error Resume Next

        dlg = New dlgInfo
        dlg.ConstOrder = msConstOrder
        dlg.ConstName = msConstName
        dlg.ConstPrice = mcConstPrice
        dlg.ConstCalcMethod = meConstCalcMethod
        dlg.AdjustError = meAdjustError
        ShowForm(dlg, 1, Me) 'Modal
        If dlg.Cancel = False Then
            msConstOrder = dlg.ConstOrder
            msConstName = dlg.ConstName
            mcConstPrice = dlg.ConstPrice
            meConstCalcMethod = dlg.ConstCalcMethod
            meAdjustError = dlg.AdjustError
            ' All five values are read back before Close, because the dialog reference is dropped
            ' right after.
            dlg.Close()

            dlg = Nothing

            ' The target price is recalculated from the new conditions first, then the quantities
            ' are pushed to the grid and saved under head number -3; minimum price, labels and
            ' button states follow the save.
            Call CalcExpTargetPrice()
            Call LetGridHeadQuantAll()
            Call gSave_工種内訳書(-3)

            Call CalcMinPrice()
            Call SetLabelInfomation()
            Call SetEnabledButton()

            mbEdited = True
        Else
            ' The cancelled path only disposes the dialog and leaves every form field and the
            ' mbEdited flag as they were.
            dlg.Dispose()
        End If

        ' Under On Error Resume Next a failing step is skipped and the remaining recalculations
        ' still run; the error is only cleared here, never reported.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
#End Region

#Region " ヘルプ "
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        '   *********************************************************************************
        '   機能　　　　：ヘルプを起動する。
        '   戻り値　　　：なし
        '   機能説明　　：	
        '   備考　　　　：
        '   *********************************************************************************
        On Error Resume Next

        ' gLpPath must end with a path separator, because the help file name is appended directly.
        ' The topic id is the help keyword set on this form (frmHead_Load).
        System.Windows.Forms.Help.ShowHelp(Me, gLpPath + "Help\MinPrice.chm", HelpNavigator.TopicId, hlp.GetHelpKeyword(Me))

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
#End Region

#Region " 初期化ボタンクリック "
    Private Sub cmdInit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInit.Click
        Dim answer As Integer
        '   *********************************************************************************
        '   機能　　　　：初期化ボタンクリック
        '   戻り値　　　：なし
        '   機能説明　　：確認後,画面上の情報をクリアする。
        '   備考　　　　：
        '   *********************************************************************************
        On Error Resume Next

        ' Only a Yes answer resets; any other answer leaves the data untouched.
        answer = MsgBox("入力した情報を破棄して、初期化してもよろしいですか？", MsgBoxStyle.YesNo, ("確認メッセージ"))
        If answer = MsgBoxResult.Yes Then
            Call InitData()
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' There is no error handler here. When called from cmdInit_Click, an exception ends InitData
    ''' at the failing statement and control resumes in the caller, so the later reset steps are
    ''' skipped.
    ''' </summary>
    Private Sub InitData()
        '   *********************************************************************************
        '   機能　　　　：データの初期化
        '   戻り値　　　：
        '   機能説明　　：
        '   備考　　　　：
        '   *********************************************************************************

        'データベースクローズ
        If gclsDbWork.ConnectionPath.Length > 0 Then
            ' The open connection is closed and the wrapper replaced with a fresh instance before
            ' the work file is deleted and recreated below.
            gclsDbWork.ConnectionClose("", True)
            gclsDbWork.ConnectionDispose()
            gclsDbWork = Nothing
            gclsDbWork = New classHandleDatabase
        End If


        If System.IO.File.Exists(gLpDbPath(DB_FILE_INDEX.DB_FILE_WORK) & "LpWorkMinPrice.mdb") = True Then
            DeleteFile10Times(gLpDbPath(DB_FILE_INDEX.DB_FILE_WORK) & "LpWorkMinPrice.mdb")
        End If


        'ワークファイルコピー
        If System.IO.File.Exists(gLpDbPath(DB_FILE_INDEX.DB_FILE_WORK) & "LpWorkMinPrice.mdb") = False Then
            ' The copy runs only when no work file exists, so the work database is rebuilt from
            ' the empty template file.
            System.IO.File.Copy(gLpDbPath(DB_FILE_INDEX.DB_FILE_WORK) & "LpEmptyMinPrice.mdb", gLpDbPath(DB_FILE_INDEX.DB_FILE_WORK) & "LpWorkMinPrice.mdb")
        End If
        'データベース名をセット
        gclsDbWork.ConnectionPath = gLpDbPath(DB_FILE_INDEX.DB_FILE_WORK) & "LpWorkMinPrice.mdb"

        'データベースオープン
        gclsDbWork.ConnectionOpen("FirstTime", False)

        ' Form fields go back to their empty values: blank strings, zero prices, the None enum
        ' members, and -1 for mlMinPriceBigIndex.
        msFileName = ""
        mlMinPriceBigIndex = -1
        msConstName = ""
        msConstOrder = ""
        mcConstPrice = 0
        meConstCalcMethod = genumConstCalcMethod.geConstCalcMethodNone
        meAdjustError = genumAdjustError.geAdjustErrorNone

        mcTumiageKPrice = 0
        mcTumiageGPrice = 0
        mcTumiageIPrice = 0
        geExp = genumExpDisp.eNone

        'クラスデータを初期化
        gclsDataExp.Clear()
        gclsDataHead.Clear()
        gclsDataPublic.Clear()
        gclsDataUsedCris.Clear()

        '設定情報to初期化
        gdsWork.Tables("Setting").Clear()
        '工種内訳書表示初期化
        Call ClearGridHead()
        '工種内訳書初期化     内訳書行数情報To初期化
        Call gclsDataHead.DeleteHeadNo(-3, -999999)
        ' Rows are deleted for head numbers -3, the same number the condition dialog saves under,
        ' and -1.
        Call gclsDataHead.DeleteHeadNo(-1, -999999)


        '条件設定画面表示情報を初期化

        Call CalcMinPrice()
        Call SetLabelInfomation()
        Call SetEnabledButton()


        ' The flag is cleared last, after the recalculation, so the freshly reset state counts as
        ' unchanged.
        mbEdited = False
    End Sub
#End Region

    ''' <summary>
    ''' Edits the three stacked prices. When accepted, it rebuilds the stacked rows and saves twice,
    ''' first under DATA_TUMIAGE_INDEX and then, after the target price is recalculated, under
    ''' DATA_MAIN_INDEX. Unlike the condition dialog, it does not call SetEnabledButton.
    ''' </summary>
    Private Sub cmdExpTumiage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExpTumiage.Click
        dim dlg As dlgTumiage
        '   *********************************************************************************
        '   機能　　　　：積上表示ボタンクリック
        '   戻り値　　　：なし
        '   機能説明　　：
        '   備考　　　　：
        '   *********************************************************************************
        On Error Resume Next

        dlg = New dlgTumiage
        dlg.KPrice = mcTumiageKPrice
        dlg.GPrice = mcTumiageGPrice
        dlg.IPrice = mcTumiageIPrice
        ' Shown with ShowDialog rather than ShowForm; Cancel is still read afterwards to decide
        ' whether to apply.
        dlg.ShowDialog()
        If dlg.Cancel = False Then
            mcTumiageKPrice = dlg.KPrice
            mcTumiageGPrice = dlg.GPrice
            mcTumiageIPrice = dlg.IPrice
            dlg.Close()

            dlg = Nothing

            Call SetGridHeadTumiage()
            Call LetGridHeadQuantAll()
            Call gSave_工種内訳書(DATA_TUMIAGE_INDEX)

            ' Quantities are pushed to the grid again after the target price changes, so the
            ' DATA_MAIN_INDEX save carries the recalculated values.
            Call CalcExpTargetPrice()
            Call LetGridHeadQuantAll()
            Call gSave_工種内訳書(DATA_MAIN_INDEX)

            Call SetGridHead1KousyuMerge(_GridHead_0)
            Call CalcMinPrice()
            Call SetLabelInfomation()

            mbEdited = True
        Else
            dlg.Dispose()
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    '-------------------解析表示中と工種内訳書の積上対応処理------------------'
    Private Sub SetGridHeadTumiage()
        '   *********************************************************************************
        '   機能　　　　：
        '   戻り値　　　：なし
        '   機能説明　　：
        '   備考　　　　：
        '   *********************************************************************************
        On Error Resume Next

        Dim KeySmall As String
        Dim KeyCountGame As String
        Dim KeyCount As String
        Dim Name As String
        Dim Cost As Decimal
        Dim Index As Integer
        Dim i As Integer
        Dim flg As Boolean

        KeySmall = ""
        KeyCountGame = ""
        KeyCount = ""
        Name = ""

        With _GridHead_0
            ' Rows are scanned from the bottom up so that RemoveItem does not shift rows that have
            ' not been checked yet.
            For i = .Rows.Count - 1 To .Rows.Fixed Step -1
                ' The rows added further down carry 1101, 2101 or 3101 as their code, inside these
                ' ranges, so each run first removes the stacked rows of the previous run.
                Select Case ThatsNullNum(.Item(i, CONST_KEY_COLUMN), 0)
                    Case 1101 To 1998
                        flg = True
                    Case 2101 To 2998
                        flg = True
                    Case 3101 To 3998
                        flg = True
                    Case Else
                        flg = False
                End Select
                If flg = True Then
                    .RemoveItem(i)
                    ' Row i of _GridHead_0 pairs with rows 2i-1 and 2i of the other grids. For
                    ' example, row 4 maps to rows 7 and 8; removing at 7 twice drops both, because
                    ' the second row moves up into index 7.
                    _GridHead_1.RemoveItem((i * 2) - 1)
                    _GridHead_1.RemoveItem((i * 2) - 1)
                    _GridHead_2.RemoveItem((i * 2) - 1)
                    _GridHead_2.RemoveItem((i * 2) - 1)
                End If
            Next i
        End With

        ' Case 1 to 3 pick the price, anchor code, new codes and label for the common temporary,
        ' site management and general administration stacked costs.
        For Index = 1 To CONST_TUMIAGE_NUM
            Select Case Index
                Case 1
                    Cost = mcTumiageKPrice
                    KeySmall = "1001"
                    KeyCount = "996000001"
                    KeyCountGame = "1101"
                    Name = "共通仮設費積上分"
                Case 2
                    Cost = mcTumiageGPrice
                    KeySmall = "2001"
                    KeyCount = "996000002"
                    KeyCountGame = "2101"
                    Name = "現場管理費積上分"
                Case 3
                    Cost = mcTumiageIPrice
                    KeySmall = "3001"
                    KeyCount = "996000003"
                    KeyCountGame = "3101"
                    Name = "一般管理費積上分"
            End Select


            ' A zero price adds no row, so after the removal above that cost has no stacked line
            ' at all.
            If ((Cost <> 0)) Then
                With _GridHead_0
                    For i = .Rows.Fixed To .Rows.Count - 1
                        ' Only the first row whose column 2 equals the anchor code is used; if no
                        ' row matches, nothing is added for that cost.
                        If _GridHead_0.Item(i, 2) = KeySmall Then
                            ' The new row goes directly below the anchor. Changing i inside the
                            ' loop has no further effect, because Exit For follows once the row is
                            ' filled.
                            i = i + 1
                            'コードを入力
                            AddGridHeadRow(i)
                            _GridHead_0.Item(i, 1) = KeyCount
                            _GridHead_0.Item(i, 2) = KeyCountGame
                            _GridHead_0.Item(i, 6) = Name
                            _GridHead_0.Item(i, 7) = Name
                            _GridHead_0.Item(i, 8) = Name
                            _GridHead_0.Item(i, 9) = ""
                            _GridHead_0.Item(i, 10) = "式"

                            ' The cost is entered as quantity 1 with the price in columns 5 and 6.
                            ' For example, a site management price of 50000 added at grid row 8
                            ' fills row 15 of _GridHead_1 with 1, 50000 and 50000.
                            _GridHead_1.Item((i * 2) - 1, 4) = 1
                            _GridHead_1.Item((i * 2) - 1, 5) = Cost
                            _GridHead_1.Item((i * 2) - 1, 6) = Cost
                            SetGridForeColor(_GridHead_1, i * 2 - 1, 6, Color.Black)
                            Exit For
                        End If
                    Next i
                End With
            End If
        Next Index

        ' Errors from any row operation were skipped under Resume Next; the remaining costs were
        ' still processed and the error is simply cleared.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

End Class

' Helper routines for the head form: they build the summary label texts from form fields and
' work-database tables, find the folder that holds the expense database, merge header grid cells,
' draw group separator lines in the explanation grid, copy the Setting table between the work
' database and the in-memory dataset, and adjust one expense record. Most methods start with On
' Error Resume Next and clear Err at the end, so a failing step is skipped, the following steps
' still run and callers see no error. Shared state includes gclsDbWork, gclsDataExp, gdsWork and
' the form's price and selection fields. LoadSettingDbToWork and SaveSettingWorkToDb work as a
' pair: the save deletes every Setting row and rewrites the table from gdsWork, so whatever the
' dataset holds at that moment replaces the table.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 最低制限価格クラス
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 大項目選択なしの場合は-1
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 工事名
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 発注者
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 予定価格
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 「工事名・発注者・予定価格」の入力方法
    ''' 0:直接工事費　1:予定価格(税抜)　2:予定価格(税込)
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 共通仮設費積上額
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 現場管理費積上額
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 一般管理費積上額
    ''' </summary>
    ''---------------------------------------------------------------------------------------

    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' ラベル内容を設定
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    Private Sub SetLabelInfomation()
        On Error Resume Next

        ' Index 0, 1 and 2 stand for Mdl codes 80, 81 and 82; the record scan below sets them.
        Dim bHosei(2) As Boolean

        ' A zero price counts as not set, so orderer and name are shown only when a price exists.
        If mcConstPrice = 0 Then
            Me.lblConstInfo.Text = "（未設定）"
        Else
            Me.lblConstInfo.Text = "発注者：" & msConstOrder & vbCrLf _
                            & "工事名：" & msConstName & vbCrLf
            ' A method value matching no case leaves only the orderer and name lines.
            Select Case meConstCalcMethod
                Case genumConstCalcMethod.geConstCalcMethod直接工事費
                    Me.lblConstInfo.Text = Me.lblConstInfo.Text & _
                                   "直接工事費：" & TenChaun(mcConstPrice) & "円"
                Case genumConstCalcMethod.geConstCalcMethod予定価格税抜        '※名称変更（2016/09/29 税込,税抜→税抜,税込）
                    Me.lblConstInfo.Text = Me.lblConstInfo.Text & _
                                   "予定価格：" & TenChaun(mcConstPrice) & "円（税抜）"
                Case genumConstCalcMethod.geConstCalcMethod予定価格税込
                    Me.lblConstInfo.Text = Me.lblConstInfo.Text & _
                                   "予定価格：" & TenChaun(mcConstPrice) & "円（税込）"
                Case Else
            End Select
        End If
        Me.lblExpMain.Text = ""

        ' Rows with ID -1 or lower are left out, and each remaining row adds one "LclStr1：LclStr2"
        ' line in ID order; a Nothing table and an empty result both show 未設定.
        Using dtBook As System.Data.DataTable = gclsDbWork.DataTable("SELECT * FROM LpExp_Book WHERE [ID] > -1 ORDER BY [ID];")
            If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                With dtBook
                    Dim r As Integer
                    For r = 0 To .Rows.Count - 1
                        Me.lblExpMain.Text = Me.lblExpMain.Text & _
                                        ThatsNull(.Rows(r).Item("LclStr1")) & "：" & ThatsNull(.Rows(r).Item("LclStr2")) & vbCrLf
                    Next
                End With
            Else
                Me.lblExpMain.Text = "（未設定）"
            End If
        End Using

        ' 未計上 is shown only when all three amounts are zero; otherwise each nonzero amount gets
        ' its own line, e.g. K=1200, G=0, I=0 gives only the 共通仮設費分 line with 1200 formatted by
        ' TenChaun.
        If mcTumiageKPrice = 0 And mcTumiageGPrice = 0 And mcTumiageIPrice = 0 Then
            Me.lblExpTumiage.Text = "（未計上）"
        Else
            Me.lblExpTumiage.Text = ""
            If mcTumiageKPrice <> 0 Then
                Me.lblExpTumiage.Text = Me.lblExpTumiage.Text & "共通仮設費分：" & TenChaun(mcTumiageKPrice) & "円" & vbCrLf
            End If
            If mcTumiageGPrice <> 0 Then
                Me.lblExpTumiage.Text = Me.lblExpTumiage.Text & "現場管理費分：" & TenChaun(mcTumiageGPrice) & "円" & vbCrLf
            End If
            If mcTumiageIPrice <> 0 Then
                Me.lblExpTumiage.Text = Me.lblExpTumiage.Text & "一般管理費分：" & TenChaun(mcTumiageIPrice) & "円" & vbCrLf
            End If
        End If

        ' Walks the records that FindFirst/FindNext return for these key arguments until NoMatch;
        ' a record sets its flag only when Mdl is 80 to 82, Sml is positive and Result is nonzero,
        ' e.g. Mdl 81, Sml 3, Result 0.95 sets bHosei(1), while the same record with Result 0 sets
        ' nothing.
        gclsDataExp.FindFirst(-1, -999999, -999999, -999999, 0)
        Do Until gclsDataExp.NoMatch
            If gclsDataExp.Mdl >= 80 AndAlso gclsDataExp.Mdl <= 82 Then     '※経費補正の判定条件に適合しているか（2016/09/29 追加）
                If gclsDataExp.Sml > 0 Then
                    If gclsDataExp.Result <> 0 Then 'ゼロならcontinueと同等の処理（Doループへ）
                        Select Case ThatsNullNum(gclsDataExp.Mdl, 0)
                            Case 80 : bHosei(0) = True
                            Case 81 : bHosei(1) = True
                            Case 82 : bHosei(2) = True
                        End Select
                    End If
                End If
            End If
            ' FindNext sits outside every condition so the loop advances on each pass, including
            ' records that set no flag.
            gclsDataExp.FindNext(-1, -999999, -999999, -999999)
        Loop

        If bHosei(0) = False And bHosei(1) = False And bHosei(2) = False Then
            Me.lblExpHosei.Text = "（補正なし）"
        Else
            Me.lblExpHosei.Text = ""
            If bHosei(0) = True Then
                Me.lblExpHosei.Text = Me.lblExpHosei.Text & "共通仮設費：補正あり" & vbCrLf
            End If
            If bHosei(1) = True Then
                Me.lblExpHosei.Text = Me.lblExpHosei.Text & "現場管理費：補正あり" & vbCrLf
            End If
            If bHosei(2) = True Then
                Me.lblExpHosei.Text = Me.lblExpHosei.Text & "一般管理費：補正あり" & vbCrLf
            End If
        End If

        ' -1 means no big item is selected; otherwise the name is read from mclsMinPrice with
        ' GetData("MainName", 0, 0).
        If mlMinPriceBigIndex = -1 Then
            Me.lblMinPrice.Text = "（未選択）"
        Else
            Me.lblMinPrice.Text = mclsMinPrice.GetData("MainName", 0, 0)
        End If

        '年月日をグリッドに設定
        Call NumberSet(_GridHead_0)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 経費ディレクトリパスを取得
    ''' </summary>
    ''' <returns>取得したディレクトリパス</returns>
    ''---------------------------------------------------------------------------------------
    Private Function GetDbPath2() As String
        On Error Resume Next

        ''本流でプロジェクトに設定されていない名前のデータベース'
        Dim sSubDb() As String
        Dim sPath As String
        Dim sDbName As String


        Dim bunData As dlgFileOpen

        sDbName = ""

        ' The stored setting holds only a folder name under gLpPath\File\, and it is used only
        ' while LpExp.mdb still exists there; otherwise the folder search below runs.
        sPath = GetDBSettingStrValue(genumSettingType.geSetLibraryFilePath, "制限価格DbPath2", False, "")
        If sPath <> "" Then
            sPath = gLpPath & "File\" & sPath & "\"
            If Dir(sPath & "LpExp.mdb") = "" Then
                sPath = ""
            End If
        End If

        If sPath = "" Then   'データベースパスが設定されていない場合再表示

            Dim k As Integer
            k = 0
            ' The array always keeps at least one element, so the LBound/UBound loop below runs
            ' without error even when no subfolder is found.
            ReDim sSubDb(0)

            Dim sSub As String

            ' Dir with vbDirectory also returns plain files, so GetAttr keeps only folders, and
            ' "." and ".." are skipped.
            sSub = Dir(gLpPath & "File\*", vbDirectory)

            Do Until Len(sSub) = 0

                If sSub <> "." And sSub <> ".." Then
                    If (GetAttr(gLpPath & "File\" & sSub) And vbDirectory) = vbDirectory Then
                        ReDim Preserve sSubDb(k)
                        sSubDb(k) = sSub
                        k = k + 1
                    End If
                End If
                sSub = Dir()
            Loop

            ' k is reused to count folders that contain LpExp.mdb; sPath and sDbName keep the last
            ' such folder, and they stay empty when none is found.
            k = 0
            Dim i As Integer
            For i = LBound(sSubDb) To UBound(sSubDb)

                If System.IO.File.Exists(gLpPath & "File\" & sSubDb(i) & "\LpExp.mdb") = True Then
                    sPath = gLpPath & "File\" & sSubDb(i) & "\"
                    sDbName = sSubDb(i)

                    k = k + 1
                End If

            Next i

            ' The dialog opens only when two or more folders qualify, e.g. A and B each holding
            ' LpExp.mdb give k=2; cancelling returns an empty path and nothing is saved.
            If k > 1 Then
                bunData = New dlgFileOpen()
                bunData.Cancel = False
                bunData.Explain = "使用する経費ファイルを選択して下さい。"
                bunData.ShowDialog()
                If bunData.Cancel = False Then
                    sPath = gLpPath & "File\" & bunData.MdbDir & "\"
                    sDbName = bunData.MdbDir
                Else
                    sPath = ""
                End If
                bunData.Close()
                bunData.Dispose()
            End If

            ' Saving the chosen folder name lets the next call take the stored-setting path
            ' without searching again.
            If sPath <> "" Then
                SaveDBSetting(genumSettingType.geSetLibraryFilePath, "制限価格DbPath2", sDbName, -999999999, False)
            End If

        End If

        ' The result is either a folder path ending in a backslash or an empty string.
        GetDbPath2 = sPath

        If Err.Number <> 0 Then Err.Clear()
    End Function

    '---------------------------------------------------------------------------------------
    ' メソッド   : Friend Sub SetGridHead1KousyuMerge(ByVal gridHead1 As C1FlexGrid)
    ' 機能　　　 : 工種用の直接工事費本体（内訳書用）に結合の設定をする
    ' 戻り値　　 : なし
    ' 履歴　　　 : 2008/08/12
    '---------------------------------------------------------------------------------------

    Friend Sub SetGridHead1KousyuMerge(ByVal gridHead1 As C1FlexGrid)
        ' Only _GridHead_0 is processed; any other grid returns with its merges unchanged.
        If Not gridHead1 Is _GridHead_0 Then
            Exit Sub
        End If

        Dim intRow As Integer 'ループ用
        Dim crg As C1.Win.C1FlexGrid.CellRange 'セル範囲

        ' Existing merges are cleared first so ranges from earlier calls do not build up.
        gridHead1.MergedRanges.Clear()
        For intRow = gridHead1.Rows.Fixed To gridHead1.Rows.Count - 1
            ' Clip joins the five cells of columns 4 to 8 with tabs, so four tabs alone means all
            ' of them are empty and the row gets no merge.
            If gridHead1.GetCellRange(intRow, 4, intRow, 8).Clip = String.Empty.PadLeft(4, ControlChars.Tab) Then
                ''データがない場合は何もしない
            ElseIf ThatsNull(gridHead1.Item(intRow, 4)) = ThatsNull(gridHead1.Item(intRow, 8)) Then
                crg = gridHead1.GetCellRange(intRow, 4, intRow, 8)
                gridHead1.MergedRanges.Add(crg)
            ElseIf ThatsNull(gridHead1.Item(intRow, 5)) = ThatsNull(gridHead1.Item(intRow, 8)) Then
                crg = gridHead1.GetCellRange(intRow, 5, intRow, 8)
                gridHead1.MergedRanges.Add(crg)
            ElseIf ThatsNull(gridHead1.Item(intRow, 6)) = ThatsNull(gridHead1.Item(intRow, 8)) Then
                crg = gridHead1.GetCellRange(intRow, 6, intRow, 8)
                gridHead1.MergedRanges.Add(crg)
            ElseIf ThatsNull(gridHead1.Item(intRow, 7)) = ThatsNull(gridHead1.Item(intRow, 8)) Then
                crg = gridHead1.GetCellRange(intRow, 7, intRow, 8)
                gridHead1.MergedRanges.Add(crg)
            End If
        Next

    End Sub

    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 経費の枠を描画
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    Private Sub vsgExplain_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles vsgExplain.OwnerDrawCell
        On Error Resume Next

        Dim grid As C1FlexGrid = DirectCast(sender, C1FlexGrid)

        With grid
            ' A line is drawn on a cell whose next row starts with 基準名, marking where a new group
            ' begins; the bounds check keeps the last row from reading past the end of the grid.
            If e.Row + 1 < grid.Rows.Count Then
                If ThatsNull(.Item(e.Row + 1, 0)) = "基準名" Then
                    Call DrawGridLine(grid, e, Color.Black, 0, 0, 1, 0)
                End If
            End If
        End With


        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Holds the left, top, width and height of a control as integers.
    ''' </summary>
    Private Structure mtypeCtlPlace
        Public Left_Renamed As Integer
        Public Top_Renamed As Integer
        Public Width_Renamed As Integer
        Public Height_Renamed As Integer
    End Structure


    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 設定からワークにロード
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    Private Sub LoadSettingDbToWork()
        On Error Resume Next

        ' The dataset table is emptied first so a reload replaces its rows instead of appending to
        ' them.
        gdsWork.Tables("Setting").Clear()

        Using dtSetting As System.Data.DataTable = gclsDbWork.DataTable("SELECT * FROM Setting")
            If Not dtSetting Is Nothing Then
                With dtSetting
                    If .Rows.Count > 0 Then
                        Dim lRow As Integer
                        Dim drWork As System.Data.DataRow
                        For lRow = 0 To .Rows.Count - 1
                            drWork = gdsWork.Tables("Setting").NewRow()
                            drWork.Item("Type") = .Rows(lRow).Item("Type")
                            ' Null Name and StrValue are read through ThatsNull and a null
                            ' NumValue becomes 0, while Type is copied as read.
                            drWork.Item("Name") = ThatsNull(.Rows(lRow).Item("Name"))
                            drWork.Item("StrValue") = ThatsNull(.Rows(lRow).Item("StrValue"))
                            drWork.Item("NumValue") = ThatsNullNum(.Rows(lRow).Item("NumValue"), 0)
                            gdsWork.Tables("Setting").Rows.Add(drWork)
                        Next
                    End If
                End With
            End If
        End Using
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' 設定をワークから設定に保存
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    Private Sub SaveSettingWorkToDb()
        On Error Resume Next

        Dim lRow As Integer
        Dim sSQL As String

        ' The condition -1 is true for every row, so all Setting rows are removed before the
        ' dataset rows are written back.
        gclsDbWork.Execute("DELETE FROM Setting WHERE -1")

        For lRow = 0 To gdsWork.Tables("Setting").Rows.Count - 1
            ' Rows are inserted one statement at a time; single quotes in text are doubled, so a
            ' value a'b is written as 'a''b', and a null Type or NumValue is written as 0.
            sSQL = "INSERT INTO Setting (Type,Name,StrValue,NumValue) VALUES "
            sSQL = sSQL & "(" & ThatsNullNum(gdsWork.Tables("Setting").Rows(lRow).Item("Type"), 0)
            sSQL = sSQL & ",'" & Replace(ThatsNull(gdsWork.Tables("Setting").Rows(lRow).Item("Name")), "'", "''") & "'"
            sSQL = sSQL & ",'" & Replace(ThatsNull(gdsWork.Tables("Setting").Rows(lRow).Item("StrValue")), "'", "''") & "'"
            sSQL = sSQL & "," & ThatsNullNum(gdsWork.Tables("Setting").Rows(lRow).Item("NumValue"), 0) & ")"
            ' With errors suppressed, a failing insert is skipped and the loop continues with the
            ' next row.
            gclsDbWork.Execute(sSQL)
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' ＬＰＥＸＰのバージョン8.0の場合に、経費のdaitoshiを設定
    ''' </summary>
    ''---------------------------------------------------------------------------------------
    Friend Function ConvertVer80ExpDaitoshi() As String
        On Error Resume Next


        ' Only when record (1, 27) exists with a positive Result is record (1, 5) examined; a
        ' Result of 4 there is changed to 1.
        If gclsDataExp.FindFirst(1, 27, -999999, -1, 0) = True Then
            If gclsDataExp.Result > 0 Then
                '規模 → daitoshi

                If gclsDataExp.FindFirst(1, 5, -999999, -1, 0) = True Then
                    If gclsDataExp.Result = 4 Then
                        '郊外部 →市街地

                        gclsDataExp.Result = 1      '市街地の場合1
                        ' The book row with ID 1 is updated at the same time so the text shown by
                        ' SetLabelInfomation matches the new value.
                        gclsDbWork.Execute("UPDATE LpExp_Book SET LclStr2='市街地' WHERE [ID]=1")

                    End If
                End If
            End If
        End If


        If Err.Number <> 0 Then Err.Clear()
    End Function

End Class

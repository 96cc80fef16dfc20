' Sets up a price-lookup form and moves its selection to a given code. On load, the hidden first
' column of gridCriGroup0 is filled with genumTabCriKindIndex values beside their labels, and the
' group and list grids get their headers, alignments and column names. Rows and tabs are then
' shown or hidden from the mdlSpe flags: staff mode, the gbCriExist flags and the parent
' application. JumpWood selects the matching row in gridCriGroup1 by code prefix, then the row in
' gridCriGroup2 whose name is looked up in the Woody table. A draggable splitter, picCriSplit,
' gives the four group grids one common height and then reruns the form's resize handler.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class formIntoCri
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects and scrolls to the gridCriGroup1 row whose hidden column 0 equals the first four
    ''' characters of sCode, then to the gridCriGroup2 row whose column 1 equals the cName stored
    ''' for sCode in Woody. With sCode "013-12320040021-5621-1", gridCriGroup1 is searched for
    ''' "013-". Under On Error Resume Next, a failing grid access or query is skipped and the method
    ''' carries on with the next statement.
    ''' </summary>
    Private Sub JumpWood(ByVal sCode As String)
        'UPGRADE_WARNING: エラー ハンドラー On Error Resume Next は、入れ子にできないすべてのステートメントをキャッチします。例外を受け取らないコード部分をキャッチする場合は、それらのステートメントを自前のエラー ハンドラーに移動してください。 で更新されました。
        On Error Resume Next
        '--------------------------------------------------------------------------------
        '   機能:   2次元積算書中の歩掛/材料にピッタリを当てる。
        '   備考:   建物（例：02117-01-02-000019-0110-7）から呼ばれた時の対策
        '   履歴:   1998/10/24  追加
        '           2000.08.23  最下行に満たない時に表示できない問題を解消

        '   引数    sCode - 例：013-12320040021-5621-1
        '--------------------------------------------------------------------------------
        Dim bFound As Boolean
        Dim i As Integer
        Dim sName As String
        Dim j As Integer

        ' Codes of four characters or fewer, such as "013-", return at once and change no
        ' selection.
        If mdlProc.ThatsNull(sCode).Length <= 4 Then Exit Sub    '   歩掛や、材料までコードがない場合
        ' This flag stays True while the first grid's row is moved. It is set back to False only
        ' once a match has been found, just before the second grid is searched.
        mbLoadingNotShowCri = True
        '------------------------------------------------------------------------
        '   Woody.Codeに番号が数字に限らない場合を想定
        '------------------------------------------------------------------------
        With gridCriGroup1
            ' Scans only data rows, from the first non-fixed row to the last, and stops at the
            ' first match, so a duplicated ID resolves to the topmost row.
            For i = .Rows.Fixed To .Rows.Count - 1
                If mdlProc.ThatsNull(.Item(i, 0)) = sCode.Substring(0, 4) Then
                    ' Setting Row to the header row first makes the next assignment a real change
                    ' of Row, even when row i was already current.
                    .Row = 0
                    .Row = i
                    ' BottomRow is not above TopRow, so this test holds only when both equal i. In
                    ' every other case the grid is scrolled so that the found row becomes the top
                    ' row.
                    If i >= .BottomRow And i <= .TopRow Then
                        '   .Rowを変えただけだと最下行に満たない時に反映されない
                    Else
                        .TopRow = i
                    End If
                    bFound = True
                    Exit For
                End If
            Next
        End With
        ' With no first-level match the method returns here, without changing the flag again or
        ' searching the second grid.
        If Not bFound Then
            '   ●Code が商品コードである場合が想定されるので、cName を使って再検索
            Exit Sub
        End If
        mbLoadingNotShowCri = False
        '------------------------------------------------------------------------
        '   第2連結項目を再ロード
        '------------------------------------------------------------------------
        With gridCriGroup2
            ' Single quotes in the code are doubled so the value stays inside the SQL string
            ' literal. The result is the name used to find the second-level row.
            sName = mdlSpe.gclsDbCri.ExecuteScalarString("SELECT cName FROM Woody WHERE Code='" & sCode.Replace("'", "''") & "';")
            ' An empty or missing name leaves gridCriGroup2 unchanged.
            If mdlProc.ThatsNull(sName).Length > 0 Then
                For j = .Rows.Fixed To .Rows.Count - 1
                    ' The second grid is matched by its visible name column, not by its hidden ID
                    ' column, using the same select-then-scroll steps as the first grid.
                    If mdlProc.ThatsNull(.Item(j, 1)) = sName Then
                        .Row = 0
                        .Row = j
                        If j >= .BottomRow And j <= .TopRow Then
                            '   .Rowを変えただけだと最下行に満たない時に反映されない
                        Else
                            .TopRow = j
                        End If
                        bFound = True
                        Exit For
                    End If
                Next
            End If
        End With
    End Sub
    Private Sub picCriSplit_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picCriSplit.MouseDown
        ' MouseButtons.Left is &H100000, so the integer division gives 1 for a left press alone.
        ' Any other button gives a different value and leaves the splitter colour unchanged.
        Dim Button As Integer = eventArgs.Button \ &H100000
        With picCriSplit
            If Button = 1 Then
                ' The darker colour marks the splitter while it is dragged, until MouseUp sets it
                ' back to Control.
                .BackColor = System.Drawing.SystemColors.ControlDark
            End If
        End With
    End Sub
    Private Sub picCriSplit_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picCriSplit.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim Y As Single = eventArgs.Y
        Dim tmpY As Single
        'UPGRADE_WARNING: エラー ハンドラー On Error Resume Next は、入れ子にできないすべてのステートメントをキャッチします。例外を受け取らないコード部分をキャッチする場合は、それらのステートメントを自前のエラー ハンドラーに移動してください。 で更新されました。
        On Error Resume Next
        If Button = 1 Then
            ' Y is relative to the splitter, so adding its Top gives the pointer position in the
            ' parent. For example, Top 100 and Y -60 give 40.
            tmpY = picCriSplit.Top + Y
            ' Keeps the splitter at least 53 from the top and 53 from the bottom of fra0. With
            ' fra0.Height 400, a value of 40 becomes 53 and 420 becomes 347. If fra0 is shorter
            ' than 106, values under 53 still become 53 and all others become Height - 53.
            If tmpY < 53 Then
                tmpY = 53
            ElseIf tmpY > fra0.Height - 53 Then
                tmpY = fra0.Height - 53
            Else
            End If
            picCriSplit.Top = tmpY
        End If
    End Sub
    Private Sub picCriSplit_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picCriSplit.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim i As Short
        Dim tmpY As Integer
        'UPGRADE_WARNING: エラー ハンドラー On Error Resume Next は、入れ子にできないすべてのステートメントをキャッチします。例外を受け取らないコード部分をキャッチする場合は、それらのステートメントを自前のエラー ハンドラーに移動してください。 で更新されました。
        On Error Resume Next
        If Button = 1 Then
            ' The new height is the distance from the top of gridCriGroup0 to the splitter. A
            ' splitter Top of 200 with a grid Top of 30 gives 170.
            tmpY = picCriSplit.Top - gridCriGroup0.Top
            For i = 0 To 3
                ' GetGridCriGroup indexes 0 to 3 give all four group grids this same height.
                GetGridCriGroup(i).Height = tmpY
            Next
            picCriSplit.BackColor = System.Drawing.SystemColors.Control
            ' The resize handler is run directly so that its layout uses the new grid heights.
            formIntoCri_Resize(Me, New System.EventArgs())
        End If
    End Sub
    ''' <summary>
    ''' Lays out every grid, loads the staff-only list and sets the search defaults. Under On Error
    ''' Resume Next, a failing statement is skipped and loading continues with the next one.
    ''' </summary>
    Private Sub formIntoCri_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        '   Page0 - 基本
        '   Page1 - 商品検索

        'UPGRADE_WARNING: エラー ハンドラー On Error Resume Next は、入れ子にできないすべてのステートメントをキャッチします。例外を受け取らないコード部分をキャッチする場合は、それらのステートメントを自前のエラー ハンドラーに移動してください。 で更新されました。
        On Error Resume Next
        mnFindStop = 0
        tabPage0.BackColor = System.Drawing.SystemColors.Control
        tabPage1.BackColor = System.Drawing.SystemColors.Control
        tabPage2.BackColor = System.Drawing.SystemColors.Control

        '----------------------------------------------------------------------------
        '   急速暫定対策＊＊＊
        '       後々は、単価区分・大分類を
        '       項目レコード想定
        '----------------------------------------------------------------------------
        '   単価区分コードグリッドをロード
        '----------------------------------------------------------------------------
        With gridCriGroup0
            ' Row 0 is the header and rows 1 to 8 hold one price kind each. Column 0 carries the
            ' row's genumTabCriKindIndex value and is hidden; column 1 carries the label that is
            ' shown.
            .Rows.Count = 9
            .Cols.Count = 2
            .Item(0, 1) = "単価の種類"
            .Item(1, 1) = "労務単価"
            ' When gbCriExistKensetu is True, row 2 gets the 積算資料 suffix to set it apart from row
            ' 3's 建設物価 entry, which is shown only in that case.
            .Item(2, 1) = VB.IIf(mdlSpe.gbCriExistKensetu = True, "材料単価 - 積算資料", "材料単価")
            .Item(3, 1) = "材料単価 - 建設物価"
            .Item(4, 1) = "機械損料"
            .Item(5, 1) = "その他"
            .Item(6, 1) = "エクステリア単価"
            .Item(7, 1) = "メーカー単価"
            .Item(8, 1) = "ユーザー設定"
            .Item(1, 0) = genumTabCriKindIndex.eRoumu
            .Item(2, 0) = genumTabCriKindIndex.eSizaiSekisan
            .Item(3, 0) = genumTabCriKindIndex.eSizaiKensetu
            .Item(4, 0) = genumTabCriKindIndex.eKikai
            .Item(5, 0) = genumTabCriKindIndex.eOther
            .Item(6, 0) = genumTabCriKindIndex.eExterior
            .Item(7, 0) = genumTabCriKindIndex.eMaker
            .Item(8, 0) = genumTabCriKindIndex.eUserMade
            .Cols(0).Visible = False
            '-----------------------------------------------------------------------
            '   Grid修正   1999/07/25   追加
            '-----------------------------------------------------------------------
            .Rows(3).Visible = mdlSpe.gbCriExistKensetu     '   計量士 - True
            ' As with row 3, rows 6 and 7 are hidden rather than removed when their flag is False,
            ' so each kind keeps its row number and enum value.
            .Rows(6).Visible = mdlSpe.gbCriExistExterior    '   エクステリア - True
            .Rows(7).Visible = mdlSpe.gbCriExistMaker       '   メーカー単価 - True
            ' Only for this parent application does the grid grow to 11 rows with the two tree
            ' price kinds. Row 9 is always shown, while row 10 is shown only under
            ' gbCriExistKensetu, like row 3.
            If mdlSpe.gtOyaInfo.OyaApp = mdlSpe.geOyaApp.eOyaZouen Then     '   造園親
                .Rows.Count = 11
                .Item(9, 1) = VB.IIf(mdlSpe.gbCriExistKensetu = True, "樹木単価 - 積算資料", "樹木単価")
                .Item(10, 1) = "樹木単価 - 建設物価"
                .Item(9, 0) = genumTabCriKindIndex.eWoodSekisan
                .Item(10, 0) = genumTabCriKindIndex.eWoodKensetu
                .Rows(10).Visible = mdlSpe.gbCriExistKensetu
            End If
        End With
        gridCriGroup0.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        gridCriGroup0.Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        SetGridAllColTextAlignFixed(gridCriGroup0.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)

        '----------------------------------------------------------------------------
        '   大分類
        '----------------------------------------------------------------------------
        With gridCriGroup1
            ' Column 0 is the hidden ID that JumpWood compares with the four-character code
            ' prefix; column 1 shows the major class.
            .Cols(0).Visible = False
            .Cols.Count = 2
            .Item(0, 0) = "ID"
            .Item(0, 1) = "大分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            'UPGRADE_ISSUE: オブジェクト gridCriGroup1.Cols の既定プロパティは未解決のため取得できません。
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
        End With
        '----------------------------------------------------------------------------
        '   第一連結項目
        '----------------------------------------------------------------------------
        With gridCriGroup2
            ' JumpWood matches column 1 of this grid, the shown name, against the cName read from
            ' Woody.
            .Cols(0).Visible = False
            .Cols.Count = 2
            .Item(0, 0) = "ID"
            .Item(0, 1) = "中分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            'UPGRADE_ISSUE: オブジェクト gridCriGroup2.Cols の既定プロパティは未解決のため取得できません。
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
        End With
        '----------------------------------------------------------------------------
        '   第二連結項目
        '----------------------------------------------------------------------------
        With gridCriGroup3
            .Cols(0).Visible = False
            ' StrtCode and EndCode sit in hidden columns 1 and 2, so only the minor class name is
            ' shown.
            .Cols.Count = 4
            .Item(0, 0) = "ID"
            .Item(0, 1) = "StrtCode"
            .Item(0, 2) = "EndCode"
            .Item(0, 3) = "小分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            'UPGRADE_ISSUE: オブジェクト gridCriGroup3.Cols の既定プロパティは未解決のため取得できません。
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            .Cols(1).Visible = False
            .Cols(2).Visible = False
        End With
        '----------------------------------------------------------------------------
        '   商品一覧
        '----------------------------------------------------------------------------
        With gridCriList
            .Cols.Count = 6
            .Item(0, 0) = "ID"
            .Item(0, 1) = "Code"
            .Item(0, 2) = "名称"
            .Item(0, 3) = "規格"
            .Item(0, 4) = "単位"
            .Item(0, 5) = "単価"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            'UPGRADE_ISSUE: オブジェクト gridCriList.Cols の既定プロパティは未解決のため取得できません。
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            ' Naming the columns lets the lines below address them by name. gridMade and gridFind
            ' get the same six-column layout and names.
            .Cols(0).Name = "ID"        '   1999.01.12
            .Cols(1).Name = "CODE"      '   1999.01.12
            .Cols(2).Name = "NAME"      '   1999.01.12
            .Cols(3).Name = "STAND"     '   1999.01.12
            .Cols(4).Name = "UNIT"      '   1999.01.12
            .Cols(5).Name = "PRICE"     '   1999.01.12
            ' ID and Code are visible only in staff mode, and their width is set to 4 in either
            ' case.
            .Cols("ID").Visible = mdlSpe.gbStaffMode
            .Cols("CODE").Visible = mdlSpe.gbStaffMode
            .Cols("ID").Width = 4
            .Cols("CODE").Width = 4
            .Cols("UNIT").Width = 40
            .Cols("PRICE").Width = 53
        End With
        ' JumpCri runs with msCode once the group grids and gridCriList have their columns.
        ' gridMade and gridFind are laid out only after it.
        JumpCri(msCode)
        '-----------------------------------------------------------------------
        '   マイ商品リスト
        '-----------------------------------------------------------------------
        '   ヘッダーセット
        With gridMade
            .Cols.Count = 6
            .Item(0, 0) = "ID"
            .Item(0, 1) = "Code"
            .Item(0, 2) = "名称"
            .Item(0, 3) = "規格"
            .Item(0, 4) = "単位"
            .Item(0, 5) = "単価"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            'UPGRADE_ISSUE: オブジェクト gridMade.Cols の既定プロパティは未解決のため取得できません。
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            .Cols(0).Name = "ID"        '   1999.01.12
            .Cols(1).Name = "CODE"      '   1999.01.12
            .Cols(2).Name = "NAME"      '   1999.01.12
            .Cols(3).Name = "STAND"     '   1999.01.12
            .Cols(4).Name = "UNIT"      '   1999.01.12
            .Cols(5).Name = "PRICE"     '   1999.01.12
            .Cols("ID").Visible = mdlSpe.gbStaffMode
            .Cols("CODE").Visible = mdlSpe.gbStaffMode
            .Cols("ID").Width = 4
            .Cols("CODE").Width = 4
            .Cols("UNIT").Width = 40
            .Cols("PRICE").Width = 53

        End With
        '   情報をクリー
        If mdlSpe.gbStaffMode = False Then
            ' Outside staff mode, tabPage1 is taken off the tab control and LoadMade is not
            ' called.
            tabPage.TabPages.Remove(tabPage1)
        Else
            Call LoadMade()
            optMade0.Checked = True
            ' Resize runs Load before the Load event too; the second time Checked does not change,
            ' so the filter for the reloaded rows is applied here.
            optMade_CheckedChanged(optMade0, New System.EventArgs())
        End If

        '-----------------------------------------------------------------------
        '   検索結果リスト
        '-----------------------------------------------------------------------
        '   ヘッダーセット
        With gridFind
            .Cols.Count = 6
            .Item(0, 0) = "ID"
            .Item(0, 1) = "Code"
            .Item(0, 2) = "名称"
            .Item(0, 3) = "規格"
            .Item(0, 4) = "単位"
            .Item(0, 5) = "単価"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            'UPGRADE_ISSUE: オブジェクト gridFind.Cols の既定プロパティは未解決のため取得できません。
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            .Cols(0).Name = "ID"        '   1999.01.12
            .Cols(1).Name = "CODE"      '   1999.01.12
            .Cols(2).Name = "NAME"      '   1999.01.12
            .Cols(3).Name = "STAND"     '   1999.01.12
            .Cols(4).Name = "UNIT"      '   1999.01.12
            .Cols(5).Name = "PRICE"     '   1999.01.12
            .Cols("ID").Visible = mdlSpe.gbStaffMode
            .Cols("CODE").Visible = mdlSpe.gbStaffMode
            .Cols("ID").Width = 4
            .Cols("CODE").Width = 4
            .Cols("UNIT").Width = 40
            .Cols("PRICE").Width = 53
        End With
        '-----------------------------------------------------------------------
        '   検索条件
        '-----------------------------------------------------------------------
        '   情報をクリーン
        cboCase.Items.Clear()
        ' OR is added first, so index 0 makes OR the default search condition.
        cboCase.Items.Add("OR")
        cboCase.Items.Add("AND")
        cboCase.SelectedIndex = 0
        ' Search history is loaded last, after the condition box has its items.
        Call LoadFindHistory()
    End Sub


End Class

' Implements the price-item search, selection and closing logic of a modal picker form.
' cmdFind_Click serves two buttons: the start button queries the Cri table, and also Cri_KB when
' gbCriExistKensetu is set. It tags each found row with a contents-range ID, sorts the rows and
' fills gridFind with heading rows and item rows. The stop button only sets mnFindStop, which the
' running search polls after each DoEvents call. cmdOK_Click copies the selected row of the active
' tab's grid into msCriDetail. mnFindStop = 2, set by cmdOK_Click and by a user close, tells the
' search cleanup not to restore the controls.
Option Strict Off
Option Explicit On
Partial Friend Class formIntoCri
    Inherits System.Windows.Forms.Form
    Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind1.Click, cmdFind0.Click
        ' Static, so the counts survive into the nested call that the stop button makes while the
        ' search is yielding in DoEvents; that call's cleanup trims the grid using the running
        ' search's counts.
        Static nRecordFind As Integer
        Static nTitleCount As Integer
        Dim lRecordCount As Integer
        Dim MokujiOld As Integer
        Dim bColor As Boolean
        Dim nId As Integer
        Dim sCode As String
        Dim nCount As Integer
        Dim sSql As String
        Dim sSql0 As String
        Dim sSql1 As String
        Dim sSql2 As String
        Dim sSql3 As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim nLine As Integer
        Dim vTemp() As Object

        Dim nCount1 As Integer
        Dim nMin As Integer
        Dim nCount2 As Integer
        Dim nCount_m As Integer
        Dim sBig As String
        Dim sMdl As String
        Dim sTable As String

        Dim drUsed() As System.Data.DataRow
        Dim sPrice As String
        Dim cTempKin As Decimal
        Dim cTempHas As Decimal
        Dim cTempHns As Decimal
        Dim cTempEtc As Decimal

        Dim nKenId As Short

        ' Any error jumps to the shared cleanup, which keeps the rows written so far and reports
        ' how many were shown.
        On Error GoTo cmdFind_Click_ExitFunc

        ' Stop button: it only raises the flag and then falls through to the cleanup below; the
        ' search loop sees the flag at its next check and jumps to the same cleanup.
        If eventSender.Equals(cmdFind1) Then
            Beep()

            mnFindStop = 1
        Else

            ' Invalid input exits before any control is disabled, so nothing needs restoring.
            If CheckInputError() Then
                Exit Sub
            End If

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            nTitleCount = 0
            nRecordFind = 0

            mnFindStop = 0

            ' A value of -1 or below leaves the per-region union branch out of the first query.
            nKenId = GetKenId()
            lblKenCode.Text = ""
            lblKenCode.Refresh()

            ' Locks every input and swaps the start button for the stop button, so the stop button
            ' is the only thing the user can press while DoEvents runs.
            cboFind0.Enabled = False
            cboFind1.Enabled = False
            cboCase.Enabled = False

            gridFind.Enabled = False

            cmdOK.Enabled = False
            cmdCancel.Enabled = False

            cmdFind0.Visible = False
            cmdFind1.Visible = True
            ' A focus failure is ignored so it cannot abort the search through the error handler.
            On Error Resume Next
            cmdFind1.Focus()
            On Error GoTo cmdFind_Click_ExitFunc

            ' Drops all data rows but keeps the fixed header rows.
            gridFind.Rows.Count = gridFind.Rows.Fixed

            lblHelp.Text = "検索条件を保存中です。しばらくお待ち下さい..."
            lblHelp.Refresh()

            ' Only non-empty search texts are stored in the history, each combo with its own pair
            ' of range arguments.
            If Len(cboFind0.Text) Then
                SetCombo(0)
                WriteFindHistory(cboFind0.Text, 851, 899)
            End If
            If Len(cboFind1.Text) Then
                SetCombo(1)
                WriteFindHistory(cboFind1.Text, 901, 949)
            End If


            lblHelp.Text = "検索の準備中です。しばらくお待ち下さい..."
            lblHelp.Refresh()
            ' Lets a pending stop click run before the long queries start.
            System.Windows.Forms.Application.DoEvents()
            If mnFindStop Then GoTo cmdFind_Click_ExitFunc

            ' Variant 1 of the price and name/stand fragments is for the plain Cri query; variant
            ' 2 is for the Cri-to-Cri_Base join.
            sSql2 = GS_SqlFindPrice(1)
            sSql3 = GS_SqlFindPrice(2)

            sSql0 = GetSqlFindNameStand(1)
            sSql1 = GetSqlFindNameStand(2)

            ' Loaded once for all passes; it is later filtered by 県ID and 種別ID to find the price
            ' column of 14-character codes.
            Using rsUsed As System.Data.DataTable = gclsDbWork.DataTable("SELECT * FROM Cri_Base_Ind;")

                ' Pass l = 0 always runs against Cri; pass l = 1 runs against Cri_KB, with its own
                ' contents table, only when gbCriExistKensetu is true.
                For l = 0 To If(gbCriExistKensetu, 1, 0)

                    If l = 0 Then
                        sTable = "Cri_Ind"
                        ' MokujiID, Used, 県ID and 種別ID are constant placeholders, so both union
                        ' branches have matching columns and MokujiID can be overwritten later.
                        ' Codes shorter than 14 characters are kept, except 11-character codes
                        ' whose cStand contains ⇒.
                        sSql = "SELECT 0 AS MokujiID, Cri.[Index], "
                        sSql &= "       Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                        sSql &= "       0 AS Used, " & sSql2 & ", 0 AS 県ID, 0 AS 種別ID "
                        sSql &= "FROM   Cri "
                        sSql &= "WHERE  (" & sSql0 & ") AND "
                        sSql &= "       (LEN(Cri.Code)<14) AND (Cri.Code>='0003') AND "
                        sSql &= "       (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GN_HarborLevel() & "') AND "
                        sSql &= "       (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=11 AND INSTR(Cri.cStand,'⇒')>0)) "

                        ' Adds the 14-character-and-longer codes joined to Cri_Base, restricted to
                        ' the selected region.
                        If nKenId > -1 Then
                            sSql &= "UNION "
                            sSql &= "SELECT 0 AS MokujiID,Cri.[Index], "
                            sSql &= "       Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                            sSql &= "       0 AS Used, " & sSql3 & ", Cri_Base.県ID, Cri_Base.種別ID "
                            sSql &= "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                            sSql &= "WHERE (" & sSql1 & ")"
                            sSql &= "  AND (LEN(Cri.Code) >= 14) AND (Cri.Code>='0003')"
                            sSql &= "  AND (Cri_Base.県ID = " & nKenId & ")"
                            sSql &= "  AND (ISNULL(Cri.ChangeCode) OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GN_HarborLevel() & "') "
                        End If

                        ' Ascending code order is required by the two-pointer range matching
                        ' below.
                        sSql &= "ORDER BY Cri.[Code];"
                    Else
                        sTable = "Cri_IndKB"
                        sSql = "SELECT 0 AS MokujiID, Cri.[Index], "
                        sSql &= "       Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                        sSql &= "       0 AS Used, " & sSql2 & ", 0 AS 県ID, 0 AS 種別ID "
                        sSql &= "FROM   Cri_KB AS Cri "
                        sSql &= "WHERE  (" & sSql0 & ") "
                        sSql &= "ORDER BY Cri.[Code];"

                        nId = -1
                        nTitleCount = 0
                    End If

                    Using rsFind As System.Data.DataTable = gclsDbCri.DataTable(sSql)
                        ' Only the last pass's row count survives here; it feeds the 500-row
                        ' warning after the loop.
                        nCount = rsFind.Rows.Count
                        If (Not rsFind Is Nothing) AndAlso rsFind.Rows.Count > 0 Then
                            lblHelp.Text = "単価の目次を取得中です。しばらくお待ち下さい..."
                            lblHelp.Refresh()

                            ' Two-pointer merge of the code-sorted results against the
                            ' StrtCode-sorted ranges. A code inside [StrtCode, EndCode) takes that
                            ' range's ID. A range that starts before the code but ends at or
                            ' before it is passed over. A code lying before the current range
                            ' keeps MokujiID 0. Example: ranges 0100-0200 (ID a) and 0200-0300 (ID
                            ' b): code 0150 gets a; code 0250 fails range a, advances j, then gets
                            ' b.
                            sSql = "SELECT ID,StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex FROM " & sTable & " ORDER BY StrtCode;"
                            Using rsMokuji As System.Data.DataTable = gclsDbCri.DataTable(sSql)
                                If (Not rsMokuji Is Nothing) AndAlso rsMokuji.Rows.Count > 0 Then
                                    j = 0
                                    k = 0
                                    Do
                                        If j > rsMokuji.Rows.Count - 1 Then Exit Do
                                        If k > rsFind.Rows.Count - 1 Then Exit Do

                                        If ThatsNull(rsMokuji.Rows(j)("StrtCode")) <= ThatsNull(rsFind.Rows(k)("Code")) AndAlso ThatsNull(rsMokuji.Rows(j)("EndCode")) > ThatsNull(rsFind.Rows(k)("Code")) Then
                                            rsFind.Rows(k)("MokujiID") = rsMokuji.Rows(j)("ID")
                                            k = k + 1
                                        ElseIf ThatsNull(rsMokuji.Rows(j)("StrtCode")) < ThatsNull(rsFind.Rows(k)("Code")) Then
                                            j = j + 1
                                        Else
                                            k = k + 1
                                        End If
                                    Loop
                                End If
                            End Using

                            System.Windows.Forms.Application.DoEvents()
                            If mnFindStop Then GoTo cmdFind_Click_ExitFunc

                            ' Ordered by ID so that the heading scan below can stop at the first
                            ' ID not below a row's MokujiID.
                            sSql = "SELECT ID,BigIndex,MdlIndex,SmlIndex FROM " & sTable & " ORDER BY [ID];"
                            Using rsIndex As System.Data.DataTable = gclsDbCri.DataTable(sSql)
                                If (Not rsIndex Is Nothing) AndAlso rsIndex.Rows.Count > 0 Then
                                    System.Windows.Forms.Application.DoEvents()
                                    If mnFindStop Then GoTo cmdFind_Click_ExitFunc

                                    lblHelp.Text = "検索中です。しばらくお待ち下さい..."
                                    lblHelp.Refresh()
                                    With gridFind
                                        bColor = True

                                        ' Pass 0 sizes the grid for every result plus one spare
                                        ' row. MokujiOld is the number of visible rows before
                                        ' filling and drives the auto-scroll.
                                        If l = 0 Then
                                            nLine = rsFind.Rows.Count
                                            .Rows.Count = .Rows.Fixed + nLine + 1
                                            MokujiOld = .BottomRow - .TopRow
                                        Else
                                            ' Pass 1 appends after pass 0's rows by starting its
                                            ' row counter at the grid's last row.
                                            nRecordFind = .Rows.Count - 1
                                            nLine = nLine + rsFind.Rows.Count
                                            .Rows.Count = .Rows.Count + rsFind.Rows.Count + 1
                                            MokujiOld = .BottomRow - .TopRow
                                        End If

                                        ' One-row swap buffer for the column-by-column row
                                        ' exchange in the sort.
                                        ReDim vTemp(rsFind.Columns.Count - 1)

                                        i = 0
                                        Do While i <= rsFind.Rows.Count - 1

                                            ' Yields every 100 rows so a stop click can be handled
                                            ' mid-fill.
                                            If i Mod 100 = 0 Then
                                                System.Windows.Forms.Application.DoEvents()
                                                If mnFindStop Then GoTo cmdFind_Click_ExitFunc
                                            End If

                                            ' Selection sort done in place while filling: the
                                            ' smallest (MokujiID, Index) among rows i to the end
                                            ' is swapped into row i. Example: rows (5,2), (3,9),
                                            ' (3,1) put (3,1) first. The cost is quadratic in the
                                            ' result count.
                                            If i <= rsFind.Rows.Count - 1 - 1 Then
                                                nMin = i
                                                For j = i + 1 To rsFind.Rows.Count - 1
                                                    If ThatsNullInt(rsFind.Rows(nMin)("MokujiID"), 0) > ThatsNullInt(rsFind.Rows(j)("MokujiID"), 0) Then
                                                        nMin = j
                                                    ElseIf ThatsNullInt(rsFind.Rows(nMin)("MokujiID"), 0) = ThatsNullInt(rsFind.Rows(j)("MokujiID"), 0) Then
                                                        If ThatsNullNum(rsFind.Rows(nMin)("Index"), 0) > ThatsNullNum(rsFind.Rows(j)("Index"), 0) Then
                                                            nMin = j
                                                        End If
                                                    End If
                                                Next j

                                                For j = 0 To rsFind.Columns.Count - 1
                                                    vTemp(j) = rsFind.Rows(i)(j)
                                                    rsFind.Rows(i)(j) = rsFind.Rows(nMin)(j)
                                                    rsFind.Rows(nMin)(j) = vTemp(j)
                                                Next j
                                            End If

                                            ' Rows with no contents range are not shown, only
                                            ' counted. Because of the sort they come before all
                                            ' range rows.
                                            If ThatsNullInt(rsFind.Rows(i)("MokujiID"), 0) <= 0 Then
                                                lRecordCount = lRecordCount + 1
                                                If nLine <= rsFind.Rows.Count - 1 Then
                                                    nLine = nLine + 1
                                                End If
                                            Else
                                                nRecordFind = nRecordFind + 1
                                                ' A change of MokujiID inserts a heading row at the
                                                ' current position. nTitleCount is then bumped so
                                                ' the item lands on the next row.
                                                If nId <> ThatsNullInt(rsFind.Rows(i)("MokujiID"), 0) Then
                                                    .Rows.Count = .Rows.Count + 1
                                                    sBig = "" : sMdl = ""

                                                    ' Walks the ID-ordered index to the first ID not
                                                    ' below MokujiID. On the way it remembers the last
                                                    ' big heading (ID mod 10000 = 1) and middle heading
                                                    ' (ID mod 100 = 1). Example: for MokujiID 20305 it
                                                    ' passes 20001 and 20301 and stops at 20305, giving
                                                    ' "big / middle / small".
                                                    For nCount2 = 0 To rsIndex.Rows.Count - 1
                                                        If ThatsNullInt(rsIndex.Rows(nCount2)("ID"), 0) Mod 10000 = 1 Then
                                                            sBig = ThatsNull(rsIndex.Rows(nCount2)("BigIndex"))
                                                        End If
                                                        If ThatsNullInt(rsIndex.Rows(nCount2)("ID"), 0) Mod 100 = 1 Then
                                                            sMdl = ThatsNull(rsIndex.Rows(nCount2)("MdlIndex"))
                                                        End If
                                                        If ThatsNullInt(rsFind.Rows(i)("MokujiID"), 0) <= ThatsNullInt(rsIndex.Rows(nCount2)("ID"), 0) Then
                                                            Exit For
                                                        End If
                                                    Next nCount2

                                                    ' If no such ID exists, the heading row stays blank
                                                    ' but still takes up a row.
                                                    If nCount2 <= rsIndex.Rows.Count - 1 Then
                                                        .Item(nTitleCount + nRecordFind, "NAME") = sBig & " / " & sMdl & " / " & ThatsNull(rsIndex.Rows(nCount2)("SmlIndex"))
                                                        SetGridBackColorOLE(gridFind, nTitleCount + nRecordFind, 1, nTitleCount + nRecordFind, .Cols.Count - 1, glColorCellTitleBackColor)
                                                    End If
                                                    nTitleCount = nTitleCount + 1
                                                    nId = ThatsNullInt(rsFind.Rows(i)("MokujiID"), 0)
                                                    ' Restarts the row banding after each heading, so
                                                    ' the first item under a heading is unshaded.
                                                    bColor = False
                                                End If

                                                sPrice = "0"
                                                ' 14-character codes take their price from the
                                                ' Cri_Base column Price plus the matching Used
                                                ' number. With no matching region/kind row, or Used
                                                ' not above 0, the price stays "0". Quotes in the
                                                ' code are doubled for the SQL literal.
                                                If Len(rsFind.Rows(i)("Code")) = 14 Then
                                                    drUsed = rsUsed.Select("県ID=" & CStr(rsFind.Rows(i)("県ID")) & " AND 種別ID=" & CStr(rsFind.Rows(i)("種別ID")))
                                                    If drUsed.Length > 0 Then
                                                        If ThatsNullNum(drUsed(0)("Used"), 0) > 0 Then
                                                            sPrice = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(drUsed(0)("Used")) & " FROM Cri_Base WHERE Code = '" & Replace(ThatsNull(rsFind.Rows(i)("Code")), "'", "''") & "'"))
                                                        End If
                                                    End If

                                                Else
                                                    ' Other codes are priced by GetCriPrice; only the
                                                    ' cTempKin value it fills is shown. l = 0 tells it
                                                    ' which table pass this is.
                                                    sCode = ""
                                                    GetCriPrice(rsFind.Rows(i), cTempKin, cTempHas, l = 0, sCode, cTempHns, cTempEtc)
                                                    sPrice = ThatsNull(cTempKin)
                                                End If

                                                .Item(nTitleCount + nRecordFind, "ID") = ThatsNullInt(rsFind.Rows(i)("Index"), 0)
                                                .Item(nTitleCount + nRecordFind, "CODE") = ThatsNull(rsFind.Rows(i)("Code"))
                                                .Item(nTitleCount + nRecordFind, "NAME") = ThatsNull(rsFind.Rows(i)("cName"))
                                                .Item(nTitleCount + nRecordFind, "STAND") = ThatsNull(rsFind.Rows(i)("cStand"))
                                                .Item(nTitleCount + nRecordFind, "UNIT") = ThatsNull(rsFind.Rows(i)("cUnit"))

                                                .Item(nTitleCount + nRecordFind, "PRICE") = GetNumFormat(sPrice)

                                                ' Text colour follows code length; an 11-character
                                                ' code with ⇒ in cStand uses the arrow colour.
                                                Select Case Len(rsFind.Rows(i)("Code"))
                                                    Case 10, 15
                                                        nCount_m = glColorCri
                                                    Case 11
                                                        If InStr(ThatsNull(rsFind.Rows(i)("cStand")), "⇒") Then
                                                            nCount_m = glColorArrow
                                                        Else
                                                            nCount_m = glColorLand
                                                        End If
                                                    Case 12
                                                        nCount_m = glColorUser
                                                    Case 9, 13
                                                        nCount_m = glColorAuto
                                                    Case 14
                                                        nCount_m = glColorKen
                                                    Case Else
                                                        nCount_m = glColorArrow
                                                End Select
                                                SetGridForeColorOLE(gridFind, nTitleCount + nRecordFind, 1, nTitleCount + nRecordFind, .Cols.Count - 1, nCount_m)

                                                If bColor Then
                                                    SetGridBackColorOLE(gridFind, nTitleCount + nRecordFind, 1, nTitleCount + nRecordFind, .Cols.Count - 1, glColorCellBackColor)
                                                End If

                                                bColor = Not bColor
                                                ' Keeps the newest row in view once it passes the
                                                ' first screenful. Example: MokujiOld 20 and row 25
                                                ' give TopRow = 5 + Fixed.
                                                If nTitleCount + nRecordFind > MokujiOld Then
                                                    .TopRow = nTitleCount + nRecordFind - MokujiOld + .Rows.Fixed
                                                End If

                                            End If

                                            i = i + 1
                                            nCount1 = nCount1 + 1
                                        Loop

                                        ' Trims the spare row and the rows reserved for unshown
                                        ' entries, leaving exactly the headings and items written.
                                        .Rows.Count = .Rows.Fixed + nTitleCount + nRecordFind
                                        .TopRow = .Rows.Fixed

                                        If .Rows.Count > .Rows.Fixed Then
                                            .Row = .Rows.Fixed
                                        End If

                                        lblHelp.Text = "検索結果: " & nRecordFind & " 件"
                                        lblHelp.Refresh()

                                    End With
                                End If
                            End Using
                        End If
                    End Using

                    System.Windows.Forms.Application.DoEvents()
                    If mnFindStop Then GoTo cmdFind_Click_ExitFunc

                Next

            End Using

            ' nCount1 counts every row that reached the fill loop in any pass, shown or not, so
            ' zero means no pass produced rows there.
            If nCount1 = 0 Then
                lblHelp.Text = "見つかりませんでした。"

                gridFind.Rows.Count = gridFind.Rows.Fixed

            Else

                gridFind.TopRow = gridFind.Rows.Fixed

                If gridFind.Rows.Count > gridFind.Rows.Fixed Then
                    gridFind.Row = gridFind.Rows.Fixed
                End If

                lblHelp.Text = "検索結果: " & nRecordFind & " 件"

                lblHelp.Refresh()

            End If
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Uses the last pass's query count and all passes' unshown rows. Example: 520 rows with 10
        ' unshown gives 511 and warns. On the stop-button call both are 0, giving 1, so it never
        ' warns there.
        If (nCount + 1 - lRecordCount) > 500 Then
            MsgBox("検索結果が" & 500 & "件を超えました。" & vbCrLf & _
                    "検索条件を絞って再度行って下さい。", _
                    MsgBoxStyle.Exclamation, "確認メッセージ")
        End If

' Reached on normal completion, on a stop, on an error, and by the stop-button call itself.
cmdFind_Click_ExitFunc:

        ' Value 2 means the form is being closed or confirmed, so the controls are not restored.
        If mnFindStop <> 2 Then

            ' Trims the grid to the rows written so far, keeping partial results after a stop or
            ' error.
            gridFind.Rows.Count = gridFind.Rows.Fixed + nTitleCount + nRecordFind

            ' A non-zero error number means the label was reached through On Error.
            If Err.Number Then
                lblHelp.Text = "検索中にエラーが発生しました。(" & nRecordFind & " 件まで表示)"
            Else
                lblHelp.Text = "検索結果: " & nRecordFind & " 件"
            End If

            lblHelp.Refresh()

            cboFind0.Enabled = True
            cboFind1.Enabled = True
            cboCase.Enabled = True

            gridFind.Enabled = True

            cmdFind1.Visible = False
            cmdFind0.Visible = True

            cmdOK.Enabled = True
            cmdCancel.Enabled = True

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        If Err.Number Then Err.Clear()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim bOK As Boolean
        Dim C1Grid As C1.Win.C1FlexGrid.C1FlexGrid

        Dim gridTarget As String

        On Error GoTo cmdOKButton_ClickErr

        '表示中のタブを取得し、検索対象のグリッドを特定
        gridTarget = ThatsNull(tabPage.TabPages(tabPage.SelectedIndex).Tag)

        ' Unknown or missing tab tags fall back to the main list grid.
        Select Case gridTarget
            Case "CRI"
                C1Grid = gridCriList

            Case "MADE"
                C1Grid = gridMade

            Case "FIND"
                C1Grid = gridFind

            Case Else
                C1Grid = gridCriList
        End Select

        ' Set before anything else, so a search that is still running stops at its next check and
        ' skips restoring the controls.
        mnFindStop = 2
        With C1Grid
            ' Only a data row below the fixed rows counts as a selection; otherwise the result is
            ' cleared and the dialog stays open.
            If .Row >= .Rows.Fixed And .Row < .Rows.Count Then
                bOK = True
                ' When msUnit is set, the row's unit must match it after both sides are normalised
                ' by ConvertStandardUnit.
                If Len(msUnit) > 0 Then
                    If ConvertStandardUnit(msUnit) <> ConvertStandardUnit(ThatsNull(.Item(.Row, "UNIT"))) Then
                        MsgBox("単位が「" & msUnit & "」以外のものは選択できません。", MsgBoxStyle.Critical, "特殊代価")
                        bOK = False
                    End If
                End If
                If bOK Then
                    ' Result format is code, name, stand, unit and displayed price, joined by
                    ' gsSep.
                    msCriDetail = ThatsNull(.Item(.Row, "CODE")) & gsSep & _
                                    ThatsNull(.Item(.Row, "NAME")) & gsSep & _
                                    ThatsNull(.Item(.Row, "STAND")) & gsSep & _
                                    ThatsNull(.Item(.Row, "UNIT")) & gsSep & _
                                    ThatsNull(.Item(.Row, "PRICE"))
                End If
            Else
                msCriDetail = ""
            End If
        End With

        ' OK closes the modal dialog with the result. None keeps it open after a unit mismatch or
        ' no selection.
        If bOK = True Then
            C1Grid = Nothing
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            DialogResult = System.Windows.Forms.DialogResult.None
        End If

        Exit Sub

' Any error closes the dialog as Cancel.
cmdOKButton_ClickErr:
        On Error Resume Next
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number Then Err.Clear()
    End Sub
    Private Sub formIntoCri_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user clears the result. Closing through the DialogResult set in
        ' cmdOK_Click keeps msCriDetail (Mono reports that close as UserClosing too).
        If eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            msCriDetail = ""
            ' Also makes a running search abandon its loop and skip the control restore.
            mnFindStop = 2
        End If
    End Sub

End Class

' Fills the cost-item picker's lists from database queries and an in-memory table. Selection
' changes in the four group grids drive the loading: wood kinds go to the wood loaders, the
' deepest group grid loads the item list for a code range, and other kinds load the next group
' level. JumpCri works the other way round. From one code it derives the group IDs and selects the
' matching row in each group grid, with mbLoadingNotShowCri set so the item list is not reloaded
' at every level. It then loads the list once and selects the code. LoadMade separately lists used
' items from gdtUsedCri in gridMade, coloured by code length.
Imports C1.Win.C1FlexGrid

Partial Class formIntoCri
    Inherits System.Windows.Forms.Form

    Private mnValue As Integer

    ''' <summary>
    ''' Rebuilds gridCriList with the wood items whose cName equals column 1 of the selected
    ''' gridCriGroup2 row. Sekisan reads Woody and skips codes ending in "0000"; other kinds read
    ''' Woody_KB. On Error Resume Next means a failing line is skipped and the next one runs.
    ''' </summary>
    Private Sub LoadWoodSub(ByVal eCriKind As genumTabCriKindIndex)
        On Error Resume Next

        Dim nCnt As Integer
        Dim nColor As Short
        Dim sPrice As String
        Dim nID As Integer
        Dim nPriceOrg As Decimal
        Dim nPriceSmall As Decimal
        Dim dTaxRate As Decimal
        Dim nPriceUsing As Decimal
        Dim iRowNo As Integer
        Dim sCode As String
        Dim sSQL As String
        Dim sOption As String
        Dim sCriNo As String

        Dim sWoodCode As String = ""
        ' A selection at or before row 0 means no group is chosen, so the list is emptied down to
        ' its fixed rows and nothing is queried.
        If gridCriGroup2.Row <= 0 Then
            gridCriList.Rows.Count = gridCriList.Rows.Fixed
            Exit Sub
        Else
            sWoodCode = ThatsNull(gridCriGroup2.Item(gridCriGroup2.Row, 1))
        End If

        With gridCriList
            .BeginUpdate()
            nColor = 0
            .Rows.Count = .Rows.Fixed

            If eCriKind = genumTabCriKindIndex.eWoodSekisan Then
                ' Single quotes in the code are doubled so that it stays inside the SQL string
                ' literal.
                sSQL = "SELECT * FROM Woody WHERE [cName]='" & Replace(sWoodCode, "'", "''") & "' AND RIGHT([CODE],4)<>'0000' ORDER BY [HC];"
            Else
                sSQL = "SELECT * FROM Woody_KB WHERE [cName]='" & Replace(sWoodCode, "'", "''") & "' ORDER BY [HC];"
            End If
            Using tblWood As DataTable = gclsDbCri.DataTable(sSQL)
                ' All grid rows are allocated in one step from the result count, and the loop then
                ' fills them from the first non-fixed row onward.
                .Rows.Count = .Rows.Fixed + tblWood.Rows.Count
                If Not tblWood Is Nothing AndAlso tblWood.Rows.Count > 0 Then
                    nCnt = .Rows.Fixed
                    For iRowNo = 0 To tblWood.Rows.Count - 1
                        sOption = ""
                        ' The flag is True only for the sekisan kind. Of the values GetCriPrice
                        ' fills in, only nPriceOrg is shown in the list.
                        GetCriPrice(tblWood.Rows(iRowNo), nPriceOrg, nPriceSmall,
                                    (eCriKind = genumTabCriKindIndex.eWoodSekisan), sOption, dTaxRate, nPriceUsing)
                        sPrice = ThatsNull(nPriceOrg)
                        ' Columns are read by position: 1 is the ID, 0 is the code, and 2 to 4 are
                        ' the name, standard and unit.
                        .Item(nCnt, "ID") = ThatsNull(tblWood.Rows(iRowNo).Item(1))
                        .Item(nCnt, "Code") = ThatsNull(tblWood.Rows(iRowNo).Item(0))
                        .Item(nCnt, "Name") = ThatsNull(tblWood.Rows(iRowNo).Item(2))
                        .Item(nCnt, "Stand") = ThatsNull(tblWood.Rows(iRowNo).Item(3))
                        .Item(nCnt, "Unit") = ThatsNull(tblWood.Rows(iRowNo).Item(4))
                        .Item(nCnt, "Price") = GetNumFormat(sPrice)
                        nCnt += 1
                    Next
                End If
            End Using

            If .Rows.Count > .Rows.Fixed Then
                .Row = .Rows.Fixed
            End If
            .EndUpdate()
        End With
        ' Clears any error left by Resume Next so that it does not carry over to the caller's Err
        ' checks.
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Shared by all four group grids. For gridCriGroup3 it loads the item list for the code range
    ''' in columns 1 and 2 of the new row. For the others, the kind comes from column 0 of the
    ''' selected gridCriGroup0 row. Wood kinds then pick a loader by grid index (0 big, 1 middle,
    ''' else sub). eEnd does nothing. Any other kind loads the groups of the next level, keyed by
    ''' column 0 of the new row.
    ''' </summary>
    Private Sub gridCriGroup_AfterRowColChange(ByVal eventSender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridCriGroup1.AfterRowColChange, gridCriGroup2.AfterRowColChange, gridCriGroup0.AfterRowColChange, gridCriGroup3.AfterRowColChange
        Dim sCode As String
        Dim sName As String
        Dim eGridKind As genumTabCriKindIndex
        Dim oGrid As C1FlexGrid = TryCast(eventSender, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim nIndex As Short = GetGridCriGroupIndex(oGrid)
        On Error GoTo ErrorHandler
        With e.NewRange
            If .r1 >= 0 Then
                If eventSender Is gridCriGroup3 Then
                    ' JumpCri sets this flag while it selects rows in code, so that the list is
                    ' loaded only once at the end.
                    If Not mbLoadingNotShowCri Then
                        ' Column 2 is passed as LoadCri's end code, which is used as an exclusive
                        ' upper bound on Code.
                        sCode = ThatsNull(gridCriGroup3.Item(.r1, 1))
                        sName = ThatsNull(gridCriGroup3.Item(.r1, 2))
                        LoadCri(sCode, sName)
                    End If
                Else
                    ' Stays eEnd when gridCriGroup0 has no data row selected, so no loader runs.
                    eGridKind = genumTabCriKindIndex.eEnd
                    If gridCriGroup0.Row >= gridCriGroup0.Rows.Fixed Then
                        eGridKind = CType(ThatsNullInt(gridCriGroup0.Item(gridCriGroup0.Row, 0), 0), genumTabCriKindIndex)
                    End If

                    Select Case eGridKind
                        Case genumTabCriKindIndex.eWoodSekisan, genumTabCriKindIndex.eWoodKensetu
                            If nIndex = 0 Then
                                LoadWoodBig()
                            ElseIf nIndex = 1 Then
                                LoadWoodMiddle(eGridKind)
                            Else
                                LoadWoodSub(eGridKind)
                            End If

                        Case genumTabCriKindIndex.eEnd
                            ' not do.
                        Case Else
                            Dim nKindIndex As Integer
                            nKindIndex = ThatsNullInt(oGrid.Item(.r1, 0), 0)
                            ' nIndex + 1 is the level below the grid that fired. For example, a
                            ' change in gridCriGroup1 fills the level-2 groups.
                            LoadCriGroup(CType(nIndex + 1, Short), nKindIndex)
                    End Select
                End If
            End If
        End With
        Exit Sub
ErrorHandler:
        ' Any error while loading is dropped silently and the grids keep whatever state they had
        ' reached.
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Lists gdtUsedCri rows with codes of 9 to 14 characters, sorted by Code. At most 10000 rows
    ''' are shown. The row whose code equals msCode is reselected and scrolled into view; otherwise
    ''' the first data row is selected.
    ''' </summary>
    Private Sub LoadMade()
        On Error GoTo ErrorHandler

        Dim nCntStart As Integer
        Dim nColor As Integer
        Dim nGridRow As Integer
        Dim sCode As String
        Dim sStand As String
        Dim sSQL As String
        Dim rowsFind() As DataRow
        Dim iNo As Integer
        Dim nRowsTtl As Integer

        With gridMade
            .BeginUpdate()
            .Rows.Count = .Rows.Fixed
            If gbStaffMode Then
                ' The range test compares strings. "140599999" falls between "1405" and "1425" and
                ' is dropped, but "142500001" sorts after "1425" and stays.
                sSQL = "LEN([Code])>=9 AND LEN([Code])<=14 AND NOT([Code]>='1405' AND [Code]<='1425')"
            Else
                ' When not in staff mode, 11-character codes whose cStand contains "⇒" are also
                ' hidden. The IS NULL test keeps rows that have no standard.
                sSQL = "LEN([Code])>=9 AND LEN([Code])<=14 AND NOT([Code]>='1405' AND [Code]<='1425') AND ([cStand] IS NULL OR NOT(LEN([Code])=11 AND [cStand] LIKE '%⇒%'))"
            End If
            ' A DataTable filter takes no ORDER BY, ISNULL(x) or INSTR: the order is the second argument.
            rowsFind = gdtUsedCri.Select(sSQL, "[Code]")
            If Not rowsFind Is Nothing AndAlso rowsFind.Length > 0 Then
                ' The rows added are capped at 10000, which matches the exit test inside the loop.
                .Rows.Count += Math.Min(rowsFind.Length, 10000)

                nCntStart = .Rows.Fixed
                nRowsTtl = 0
                For iNo = 0 To rowsFind.Length - 1
                    If nRowsTtl >= 10000 Then Exit For

                    sCode = ThatsNull(rowsFind(iNo).Item("Code"))
                    sStand = ThatsNull(rowsFind(iNo).Item("cStand"))
                    ' Text colour by code length. Length 10 gets 0, meaning the default colour.
                    ' Length 11 is split by whether cStand contains "⇒", and any other length gets
                    ' the arrow colour.
                    Select Case Len(sCode)
                        Case 10 : nColor = 0
                        Case 11 : If InStr(sStand, "⇒") > 0 Then
                                nColor = glColorArrow
                            Else
                                nColor = glColorLand
                            End If
                        Case 12 : nColor = glColorUser
                        Case 9, 13 : nColor = glColorAuto
                        Case 14 : nColor = glColorKen
                        Case Else : nColor = glColorArrow
                    End Select
                    If nColor Then
                        SetGridForeColorOLE(gridMade, nCntStart, 0, nCntStart, .Cols.Count - 1, nColor)
                    End If
                    ' nGridRow is 0 when nothing matched. That works as long as data rows start
                    ' after a fixed row.
                    If msCode = sCode Then nGridRow = nCntStart
                    .Item(nCntStart, "CODE") = sCode
                    .Item(nCntStart, "NAME") = ThatsNull(rowsFind(iNo).Item("cName"))
                    .Item(nCntStart, "STAND") = sStand
                    .Item(nCntStart, "UNIT") = ThatsNull(rowsFind(iNo).Item("cUnit"))
                    .Item(nCntStart, "PRICE") = GetNumFormat(rowsFind(iNo).Item("UsedPrice1"))

                    nRowsTtl += 1
                    nCntStart += 1
                Next
            End If
            .EndUpdate()

            If nGridRow Then
                .Row = nGridRow
                ' Scrolls only when the reselected row lies outside the visible range.
                If Not (nGridRow >= .TopRow And nGridRow <= .BottomRow) Then
                    .TopRow = nGridRow
                End If
            Else
                If .Rows.Count > .Rows.Fixed Then
                    .Row = .Rows.Fixed
                End If
            End If

        End With
        Exit Sub
ErrorHandler:
        ' Ends the update in the error path too, so the grid does not stay suspended after a
        ' failure.
        gridMade.EndUpdate()
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Fills gridCriList with items whose Code lies in [sStrtCode, sEndCode), capped at 1000 rows.
    ''' For the composite kind it reads everything in range from Cri_KB. Otherwise it reads Cri
    ''' codes shorter than 14 characters, skipping 11-character "⇒" items. When GetKenId is above
    ''' -1, it adds by UNION the codes of 14 or more characters that join Cri_Base, together with
    ''' their 県ID and 種別ID.
    ''' </summary>
    Private Sub LoadCri(ByRef sStrtCode As String, ByRef sEndCode As String)
        On Error Resume Next

        Dim sPrice As String
        Dim nColor As Integer
        Dim nID As Integer
        Dim nPriceOrg As Decimal
        Dim nPriceSmall As Decimal
        Dim dTaxRate As Decimal
        Dim nPriceUsing As Decimal
        Dim iRowNo As Integer
        Dim sCriNo As String
        Dim sSQL As String
        Dim rowsRatio() As DataRow
        Dim nCnt As Integer
        Dim iKenID As Short
        Dim nRowNo As Integer
        Dim sHarborLevel As String
        Dim sPriceUsing As String
        Dim bSpecial As Boolean

        With gridCriList
            .BeginUpdate()
            nRowNo = .Rows.Fixed
            .Rows.Count = .Rows.Fixed

            iKenID = GetKenId()
            ' The results of GS_SqlFindPrice are put into the SELECT lists as text. The plain
            ' branch uses the first and the UNION branch uses the second.
            sHarborLevel = GS_SqlFindPrice(1)
            sPriceUsing = GS_SqlFindPrice(2)

            Dim sStrtSql As String = Replace(sStrtCode, "'", "''")
            Dim sEndSql As String = Replace(sEndCode, "'", "''")

            bSpecial = False
            If gridCriGroup0.Row >= gridCriGroup0.Rows.Fixed Then
                With gridCriGroup0
                    If ThatsNullInt(.Item(.Row, 0), 0) = genumTabCriKindIndex.eComposite Then bSpecial = True
                End With
            End If

            ' Cri_Base_Ind gives, for each 県ID and 種別ID pair, the number in its Used column. That
            ' number picks which Price column prices a 14-character code.
            Using tblRatio As DataTable = gclsDbWork.DataTable("SELECT * FROM Cri_Base_Ind;")
                If Not bSpecial Then
                    sSQL = "SELECT Cri.[Index], Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                    ' The constant columns give both UNION branches the same shape. They also give
                    ' non-prefecture rows 0 for 県ID and 種別ID.
                    sSQL &= "       0 AS Used, " & sHarborLevel & ", 0 AS 県ID, 0 AS 種別ID "
                    sSQL &= "FROM   Cri "
                    sSQL &= "WHERE  (Cri.Code >= '" & sStrtSql & "' AND Cri.Code < '" & sEndSql & "') AND "
                    sSQL &= "       (LEN(Cri.Code)<" & (14).ToString & ") AND (Cri.Code>='0003') AND "
                    sSQL &= "       (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GN_HarborLevel() & "') AND "
                    ' Unlike the DataTable filter in LoadMade, this runs as database SQL, so
                    ' ISNULL and INSTR are available.
                    sSQL &= "       (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=" & (11).ToString & " AND INSTR(Cri.cStand,'⇒')>0)) "

                    '県特有の工種
                    If iKenID > -1 Then
                        sSQL &= "UNION "
                        sSQL &= "SELECT Cri.[Index], Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                        sSQL &= "       0 AS Used, " & sPriceUsing & ", Cri_Base.県ID, Cri_Base.種別ID "
                        sSQL &= "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                        sSQL &= "WHERE (Cri.Code >= '" & sStrtSql & "' AND Cri.Code < '" & sEndSql & "') AND "
                        sSQL &= "      (LEN(Cri.Code) >= " & (14).ToString & ") AND (Cri.Code>='0003') AND "
                        sSQL &= "      (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GN_HarborLevel() & "') "
                    End If
                    sSQL &= "ORDER BY [Index],[Code]"
                Else
                    sSQL = "SELECT [Index], Code, cName, cStand, cUnit,"
                    sSQL &= "       0 AS Used, " & sHarborLevel & ", 0 AS 県ID, 0 AS 種別ID "
                    sSQL &= "FROM   Cri_KB as Cri "
                    sSQL &= "WHERE  (Code >= '" & sStrtSql & "' AND Code < '" & sEndSql & "')"
                    sSQL &= "ORDER BY [Index],[Code]"
                End If

                Using tblCri As DataTable = gclsDbCri.DataTable(sSQL)
                    If Not tblCri Is Nothing AndAlso tblCri.Rows.Count > 0 Then
                        ' nCnt starts at 0, so the loop stops after 1000 rows, matching the row
                        ' count set here.
                        .Rows.Count = Math.Min(tblCri.Rows.Count, 1000) + .Rows.Fixed
                        For iRowNo = 0 To tblCri.Rows.Count - 1
                            ' Same colour scheme as LoadMade, except that 10- and 15-character
                            ' codes get the item colour.
                            Select Case Len(tblCri.Rows(iRowNo).Item("Code"))
                                Case 10, 15 : nColor = glColorCri
                                Case 11
                                    If InStr(ThatsNull(tblCri.Rows(iRowNo).Item("cStand")), "⇒") Then
                                        '細目 + "⇒"
                                        nColor = glColorArrow
                                    Else
                                        nColor = glColorLand
                                    End If
                                Case 12 : nColor = glColorUser
                                Case 9, 13
                                    nColor = glColorAuto
                                Case 14 : nColor = glColorKen
                                Case Else : nColor = glColorArrow
                            End Select
                            SetGridForeColorOLE(gridCriList, nRowNo, 0, nRowNo, .Cols("PRICE").Index, nColor)
                            sPrice = "0"
                            ' A 14-character code is priced from Cri_Base by the column "Price"
                            ' plus the Used number; for example, Used 2 reads Price2. With no
                            ' matching ratio row or with Used not above 0 it shows "0". Other
                            ' lengths are priced through GetCriPrice.
                            If Len(tblCri.Rows(iRowNo).Item("Code")) = 14 Then
                                ' The filter uses the row's 県ID and 種別ID as unquoted numbers.
                                rowsRatio = tblRatio.Select("県ID=" & ThatsNull(tblCri.Rows(iRowNo).Item("県ID")) & " AND 種別ID=" & ThatsNull(tblCri.Rows(iRowNo).Item("種別ID")))
                                If Not rowsRatio Is Nothing AndAlso rowsRatio.Length > 0 AndAlso ThatsNullInt(rowsRatio(0).Item("Used"), 0) > 0 Then
                                    If Not rowsRatio Is Nothing AndAlso rowsRatio.Length > 0 AndAlso ThatsNullInt(rowsRatio(0).Item("Used"), 0) > 0 AndAlso ThatsNullNum(rowsRatio(0).Item("Used"), 0D) > 0D Then
                                        sPrice = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(rowsRatio(0).Item("Used")) & " FROM Cri_Base WHERE Code = '" & Replace(ThatsNull(tblCri.Rows(iRowNo).Item("Code")), "'", "''") & "'"))
                                    End If
                                End If
                                rowsRatio = Nothing
                            Else
                                sCriNo = ""
                                GetCriPrice(tblCri.Rows(iRowNo), nPriceOrg, nPriceSmall, Not bSpecial, sCriNo, dTaxRate, nPriceUsing)
                                sPrice = ThatsNull(nPriceOrg)
                            End If
                            .Item(nRowNo, "ID") = ThatsNullInt(tblCri.Rows(iRowNo).Item("Index"), 0)
                            .Item(nRowNo, "CODE") = tblCri.Rows(iRowNo).Item("Code")
                            .Item(nRowNo, "NAME") = ThatsNull(tblCri.Rows(iRowNo).Item("cName"))
                            .Item(nRowNo, "STAND") = ThatsNull(tblCri.Rows(iRowNo).Item("cStand"))
                            .Item(nRowNo, "UNIT") = ThatsNull(tblCri.Rows(iRowNo).Item("cUnit"))
                            .Item(nRowNo, "PRICE") = GetNumFormat(sPrice)
                            nRowNo += 1
                            nCnt += 1
                            ' 結構大きいデータ対策
                            If nCnt >= 1000 Then Exit For
                        Next
                    End If
                End Using
            End Using
            If .Rows.Count > .Rows.Fixed Then
                .Row = .Rows.Fixed
            End If
            .EndUpdate()
        End With
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the ID of the first range row where StrtCode &lt;= code &lt; EndCode. 15-character
    ''' codes are looked up in Cri_IndKB and all others in Cri_Ind.
    ''' </summary>
    Private Function GetCriSmlID(ByRef sCode As String) As Integer
        GetCriSmlID = gclsDbCri.ExecuteScalarInteger("SELECT TOP 1 [ID] FROM " & If(ThatsNull(sCode).Length <> 15, "Cri_Ind", "Cri_IndKB") & " WHERE [StrtCode]<='" & Replace(sCode, "'", "''") & "' AND [EndCode]>'" & Replace(sCode, "'", "''") & "';")
        Err.Clear()
    End Function

    ''' <summary>
    ''' Selects the kind, the group rows and the list row that lead to one code, reproducing what a
    ''' user would click.
    ''' </summary>
    Private Sub JumpCri(ByRef sCode As String)
        Dim bIsFind As Boolean
        Dim eGridKind As genumTabCriKindIndex
        Dim iSmlIdx As Short
        Dim nCritID As Integer
        Dim nBigID As Integer
        Dim nMidID As Integer
        Dim iGrdRow As Integer
        Dim nID(3) As Integer
        On Error GoTo ErrorHandler

        nID(3) = GetCriSmlID(sCode)
        ' Parent IDs are derived by rounding down and adding 1. For example, 30512 gives a middle
        ' ID of 30501 and a big ID of 30001.
        nID(2) = Int(nID(3) / 100) * 100 + 1
        nID(1) = Int(nID(3) / 10000) * 10000 + 1

        eGridKind = GetTabCriKindIndex(sCode)
        ' A code whose kind cannot be determined leaves every grid unchanged.
        If eGridKind = genumTabCriKindIndex.eEnd Then Exit Sub

        ' 該当工種にジャンプ
        With gridCriGroup0
            For iGrdRow = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(iGrdRow, 0), 0) = eGridKind Then
                    .Row = iGrdRow
                    Exit For
                End If
            Next
        End With
        '---------------------------------------------
        'ジャンプした工種、かつ
        '第1階層のグリッド
        '第2〜3階層は下記で行う
        '---------------------------------------------
        If eGridKind = genumTabCriKindIndex.eWoodSekisan Then
            ' Only the sekisan wood kind goes through JumpWood. The kensetu wood kind goes through
            ' the group walk below.
            JumpWood(sCode)
        Else
            '第1〜4階層自動選択
            mbLoadingNotShowCri = True
            For iSmlIdx = 1 To 3
                bIsFind = False
                With GetGridCriGroup(iSmlIdx)
                    For iGrdRow = .Rows.Fixed To .Rows.Count - 1
                        If ThatsNullInt(.Item(iGrdRow, 0), 0) = nID(iSmlIdx) Then
                            ' Moving to row 0 first makes setting iGrdRow a real change even when
                            ' it was already current, so the change handler reloads the next
                            ' level.
                            .Row = 0
                            .Row = iGrdRow
                            If iGrdRow >= .TopRow And iGrdRow <= .BottomRow Then
                            Else
                                .TopRow = iGrdRow
                            End If
                            bIsFind = True
                            Exit For
                        End If
                    Next
                End With
                ' Stops at the first level whose ID is not found, leaving the deeper grids as they
                ' were.
                If Not bIsFind Then Exit For
            Next
            mbLoadingNotShowCri = False

            '単価リスト表示
            gridCriGroup_AfterRowColChange(gridCriGroup3, New C1.Win.C1FlexGrid.RangeEventArgs(gridCriGroup3.GetCellRange(gridCriGroup3.Row, gridCriGroup3.Col), gridCriGroup3.GetCellRange(gridCriGroup3.Row, gridCriGroup3.Col)))

            ' The list is searched for the exact code only when every level matched.
            If bIsFind Then
                With gridCriList
                    For iGrdRow = .Rows.Fixed To .Rows.Count - 1
                        If ThatsNull(.Item(iGrdRow, "CODE")) = sCode Then
                            .Row = iGrdRow
                            If iGrdRow >= .TopRow And iGrdRow <= .BottomRow Then
                            Else
                                .TopRow = iGrdRow
                            End If
                            Exit For
                        End If
                    Next
                End With
            End If
        End If

        Exit Sub
ErrorHandler:
        ' Errors are dropped and the grids keep whatever was selected up to that point.
        Err.Clear()
    End Sub
End Class

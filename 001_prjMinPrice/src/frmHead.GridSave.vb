' Copies the head grids into gclsDataHead, one record per row of _GridHead_0. Each record takes
' its code, level and name columns from _GridHead_0, four sets of quantities and prices from rows
' 2i-1 and 2i of _GridHead_1, and outline fields from row 2i-1 of _GridHead_2, so the three grids
' must stay aligned in that one-to-two ratio. gSave_工種内訳書 starts after a marker row and swallows
' errors row by row. gHeadSave4 starts at row 1, chooses fields by target, and stops at the first
' error. Both stop one row below the gSetPos entry for their target.
Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Calls DeleteHeadNo for nHeadNo, then writes one record per grid row from the start row
    ''' through gSetPos(1) - 1. A failing statement is skipped and the rest of the row is still
    ''' written. No error reaches the caller or the user.
    ''' </summary>
    Sub gSave_工種内訳書(ByVal nHeadNo As Integer)
        ' Under Resume Next a failed grid read or property set leaves that field unset, and the
        ' loop goes on with the next statement.
        On Error Resume Next

        gclsDataHead.DeleteHeadNo(nHeadNo, -999999)
        Dim iTemp As Short
        Dim lRow As Short
        Dim nCode As Integer
        With _GridHead_0
            ' The preset -1 matters: if FindRow raises an error, Resume Next keeps lRow at -1, and
            ' the Case -1 branch then starts at the first non-fixed row.
            lRow = -1
            ' Searches column 2 from row 0 for a cell matching -1. When no row matches, it returns
            ' -1; otherwise writing starts on the row below the match. For example, a match on row
            ' 5 starts the loop at row 6.
            lRow = .FindRow(-1, 0, 2, True, True, False)
            Select Case lRow
                Case -1
                    lRow = .Rows.Fixed
                Case Else
                    lRow = lRow + 1
            End Select
        End With
        ' Rows whose ReCode falls outside the accepted ranges get generated codes in sequence: the
        ' first such row gets 50003, the next 50004, and so on.
        nCode = 50003
        ' The upper bound is gSetPos(1) - 1, as with gHeadSave4's gSetPos(eTaget) - 1.
        For LoopCountX As Short = lRow To gSetPos(1) - 1
            gclsDataHead.Add()
            gclsDataHead.HeadNo = nHeadNo
            gclsDataHead.ID = LoopCountX
            With _GridHead_0
                gclsDataHead.表示 = .Rows(LoopCountX).Visible
                Select Case .Item(LoopCountX, 2)
                    ' A ReCode such as "2500" keeps the grid's own code from column 1. A value
                    ' such as "4000" takes the next generated code.
                    Case "1100" To "1998", "2100" To "2998", "3100" To "3998"
                        gclsDataHead.Code = .Item(LoopCountX, 1)
                    Case Else
                        gclsDataHead.Code = nCode
                        nCode = nCode + 1
                End Select
                gclsDataHead.ReCode = .Item(LoopCountX, 2)
                gclsDataHead.NowCode = .Item(LoopCountX, 3)
                ' NewReCode comes from the cell's UserData, not from its displayed text.
                gclsDataHead.NewReCode = .GetCellRange(LoopCountX, 2).UserData
                gclsDataHead.Level0 = .Item(LoopCountX, 4)
                gclsDataHead.Level1 = .Item(LoopCountX, 5)
                gclsDataHead.Level2 = .Item(LoopCountX, 6)
                gclsDataHead.Level3 = .Item(LoopCountX, 7)
                gclsDataHead.hName = .Item(LoopCountX, 8)
                gclsDataHead.hStand = .Item(LoopCountX, 9)
                gclsDataHead.hUnit = .Item(LoopCountX, 10)
            End With
            With _GridHead_1
                ' iTemp 0..3 gives the field suffixes 1..4. GetColHead1 maps each field kind and
                ' slot to its column in _GridHead_1.
                For iTemp = 0 To 3
                    ' Each head row owns two _GridHead_1 rows. For LoopCountX 3, the odd row 5
                    ' supplies Quantity, Price, Total, FPrice, FTotal, SPrice and STotal.
                    gclsDataHead.SetData("Quantity" & iTemp + 1, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, iTemp)))
                    gclsDataHead.SetData("Price" & iTemp + 1, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, iTemp)))
                    gclsDataHead.SetData("Total" & iTemp + 1, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, iTemp)))
                    gclsDataHead.SetData("FPrice" & iTemp + 1, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eFPrice1, iTemp)))
                    gclsDataHead.SetData("FTotal" & iTemp + 1, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eFTotal1, iTemp)))
                    gclsDataHead.SetData("SPrice" & iTemp + 1, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eSPrice1, iTemp)))
                    gclsDataHead.SetData("STotal" & iTemp + 1, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eSTotal1, iTemp)))

                    ' The even row (6 for LoopCountX 3) reuses the Price, Total, FPrice and FTotal
                    ' columns to supply ZPrice, ZTotal, KPrice and KTotal. It also supplies
                    ' UKPrice and UGPrice.
                    gclsDataHead.SetData("ZPrice" & iTemp + 1, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.ePrice1, iTemp)))
                    gclsDataHead.SetData("ZTotal" & iTemp + 1, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eTotal1, iTemp)))
                    gclsDataHead.SetData("KPrice" & iTemp + 1, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eFPrice1, iTemp)))
                    gclsDataHead.SetData("KTotal" & iTemp + 1, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eFTotal1, iTemp)))
                    gclsDataHead.SetData("UKPrice" & iTemp + 1, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eUKPrice1, iTemp)))
                    gclsDataHead.SetData("UGPrice" & iTemp + 1, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eUGPrice1, iTemp)))
                Next
            End With
            With _GridHead_2
                ' _GridHead_2 is read only on the odd row of each pair.
                gclsDataHead.Outline1 = .Item(LoopCountX * 2 - 1, 3)
                gclsDataHead.Outline2 = .Item(LoopCountX * 2 - 1, 4)
                gclsDataHead.Outline3 = .Item(LoopCountX * 2 - 1, 5)
                gclsDataHead.Outline4 = .Item(LoopCountX * 2 - 1, 6)
                gclsDataHead.Outline5 = .Item(LoopCountX * 2 - 1, 7)
                gclsDataHead.Outline6 = .Item(LoopCountX * 2 - 1, 8)
                gclsDataHead.Outline7 = .Item(LoopCountX * 2 - 1, 9)
                gclsDataHead.Outline8 = .Item(LoopCountX * 2 - 1, 10)
                gclsDataHead.hStand1 = .Item(LoopCountX * 2 - 1, 11)
                gclsDataHead.hStand2 = .Item(LoopCountX * 2 - 1, 12)
                gclsDataHead.UserCode = .Item(LoopCountX * 2 - 1, 13)
                gclsDataHead.Reference = .Item(LoopCountX * 2 - 1, 14)
                gclsDataHead.Makeday = .Item(LoopCountX * 2 - 1, 15)
            End With
        Next
        ' Clearing here keeps any error raised in the loop from reaching the caller.
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub gHeadSave4(ByRef sFieldCode As String, ByRef eTaget As genumOptMain)
        ' Any error jumps to L0 and abandons the remaining rows. Records already added in earlier
        ' passes stay in gclsDataHead.
        On Error GoTo L0
        Dim nCodeType As Short
        ' Maps the target to 0, 3, 6... For example, target 1 gives 0, target 2 gives 3 and target
        ' 3 gives 6. The check below therefore admits only targets numbered below 3.
        nCodeType = (eTaget - 1) * 3
        ' Unlike gSave_工種内訳書, there is no marker search and no deletion first. Every row from 1
        ' through gSetPos(eTaget) - 1 is written.
        For LoopCountX As Integer = 1 To gSetPos(eTaget) - 1
            gclsDataHead.Add()
            gclsDataHead.HeadNo = sFieldCode
            gclsDataHead.ID = LoopCountX
            With _GridHead_0
                If eTaget = genumOptMain.eKousyu Then
                    If .Rows(LoopCountX).Visible = True Then
                        ' The stored flag is the row's visibility, as gSave_工種内訳書 stores it.
                        ' Other targets do not set it here.
                        gclsDataHead.表示 = True
                    Else
                        gclsDataHead.表示 = False
                    End If
                End If

                Dim Length As Integer
                ' A Code cell whose ThatsNull result has length 0 is saved with the blank-row code
                ' from gtCriCodeRange.通常単価.空白行. Any other value is saved from the Code column as
                ' it stands.
                Length = Len(ThatsNull(.Item(LoopCountX, "Code")))
                If Length = 0 Then
                    gclsDataHead.Code = gtCriCodeRange.通常単価.空白行
                Else
                    gclsDataHead.Code = .Item(LoopCountX, "Code")
                End If
                gclsDataHead.ReCode = .Item(LoopCountX, 2)
                gclsDataHead.NewReCode = .GetCellRange(LoopCountX, 2).UserData
                gclsDataHead.NowCode = .Item(LoopCountX, 3)
                gclsDataHead.Level0 = .Item(LoopCountX, 4)
                gclsDataHead.Level1 = .Item(LoopCountX, 5)
                gclsDataHead.Level2 = .Item(LoopCountX, 6)
                gclsDataHead.Level3 = .Item(LoopCountX, 7)
                gclsDataHead.hName = .Item(LoopCountX, 8)
                gclsDataHead.hStand = .Item(LoopCountX, 9)
                gclsDataHead.hUnit = .Item(LoopCountX, 10)
            End With
            With _GridHead_1
                For nCnt As Short = 1 To 4
                    gclsDataHead.SetData("Quantity" & nCnt, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nCnt - 1)))
                    gclsDataHead.SetData("Price" & nCnt, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nCnt - 1)))
                    gclsDataHead.SetData("Total" & nCnt, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nCnt - 1)))
                    gclsDataHead.SetData("FPrice" & nCnt, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eFPrice1, nCnt - 1)))
                    gclsDataHead.SetData("FTotal" & nCnt, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eFTotal1, nCnt - 1)))
                    gclsDataHead.SetData("SPrice" & nCnt, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eSPrice1, nCnt - 1)))
                    gclsDataHead.SetData("STotal" & nCnt, .Item(LoopCountX * 2 - 1, GetColHead1(genumColHead1Index.eSTotal1, nCnt - 1)))

                    gclsDataHead.SetData("ZPrice" & nCnt, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.ePrice1, nCnt - 1)))
                    gclsDataHead.SetData("ZTotal" & nCnt, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eTotal1, nCnt - 1)))
                    gclsDataHead.SetData("KPrice" & nCnt, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eFPrice1, nCnt - 1)))
                    gclsDataHead.SetData("KTotal" & nCnt, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eFTotal1, nCnt - 1)))
                    ' UKPrice and UGPrice are written only when nCodeType is below 6. For other
                    ' targets those fields are not set by this routine.
                    If nCodeType < 6 Then
                        gclsDataHead.SetData("UKPrice" & nCnt, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eUKPrice1, nCnt - 1)))
                        gclsDataHead.SetData("UGPrice" & nCnt, .Item(LoopCountX * 2 - 0, GetColHead1(genumColHead1Index.eUGPrice1, nCnt - 1)))
                    End If
                Next
            End With
            With _GridHead_2
                gclsDataHead.Outline1 = .Item(LoopCountX * 2 - 1, 3)
                gclsDataHead.Outline2 = .Item(LoopCountX * 2 - 1, 4)
                gclsDataHead.Outline3 = .Item(LoopCountX * 2 - 1, 5)
                gclsDataHead.Outline4 = .Item(LoopCountX * 2 - 1, 6)
                gclsDataHead.Outline5 = .Item(LoopCountX * 2 - 1, 7)
                gclsDataHead.Outline6 = .Item(LoopCountX * 2 - 1, 8)
                gclsDataHead.Outline7 = .Item(LoopCountX * 2 - 1, 9)
                gclsDataHead.Outline8 = .Item(LoopCountX * 2 - 1, 10)
                gclsDataHead.hStand1 = .Item(LoopCountX * 2 - 1, 11)
                gclsDataHead.hStand2 = .Item(LoopCountX * 2 - 1, 12)
                gclsDataHead.UserCode = .Item(LoopCountX * 2 - 1, 13)
                gclsDataHead.Reference = .Item(LoopCountX * 2 - 1, 14)
                gclsDataHead.Makeday = .Item(LoopCountX * 2 - 1, 15)
            End With
        Next
L0:
        ' The message box shows the error number and description. Clearing the error afterwards
        ' keeps it from reaching the caller.
        If Err.Number Then
            MsgBox("データの保存に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, , "エラーメッセージ")
            Err.Clear()
        End If
    End Sub
End Class

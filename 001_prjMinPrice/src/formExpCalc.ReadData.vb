' Restores the settings of the expense-calculation form for the current display type meExpTemp
' from stored records, working through kinds -1, 0 and 1 in that order. For each kind it first
' walks the matching records of gclsDataExp with FindFirst and FindNext. When that finds nothing,
' it reads the ExpOption table through gclsDbExp instead and applies a near-identical Mdl-keyed
' mapping with some defaults of its own. Kind -1 fills the option grids, check boxes, combo boxes,
' the seasonal-correction control mn施工時期補正 and the equipment structure mudtKiki, while kinds 0 and
' 1 fill the rounding combos and rate grids of the two breakdowns. After the loop it loads the
' public-building rate rows, settles the seasonal-correction rate and, for the public-building
' type, re-sums the direct cost.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form
#Region "Event"
    '   単価入力経歴から入力データを読み込みます。
    '   機能説明　      :単価入力経歴から入力データを読み込みます。
    Private Sub ReadData()
        ' Any runtime error in the procedure, such as a failed implicit cast of a stored value or
        ' an array index outside the sized range, is skipped and execution resumes at the next
        ' statement, so a bad record leaves its control unchanged instead of aborting the load.
        ' The pending error is cleared at the very end.
        On Error Resume Next

        ' bExpExist is reset at the start of every pass, so after the loop it only tells whether
        ' records were found for kind 1. The public-building block and the correction-rate block
        ' further down both depend on that final value.
        Dim bExpExist As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim lFloatPoint As String = ""
        ' nExpKind starts at -1 and is incremented at the end of each pass until it exceeds 1,
        ' giving exactly three passes: -1 for general options, 0 for the first breakdown and 1 for
        ' the second.
        Dim nExpKind As Integer
        Dim sSQLcmd As String
        nExpKind = -1
        Do
            bExpExist = False
            ' Only the display type and the current kind are fixed here, and -999999 is passed for
            ' the two middle filters. The boolean result chooses between walking gclsDataExp and
            ' falling back to the ExpOption table for this kind.
            If gclsDataExp.FindFirst(meExpTemp, -999999, -999999, nExpKind, 0) Then
                bExpExist = True
            Else
                bExpExist = False
            End If
            If bExpExist Then
                ' The walk starts from this FindFirst call and advances with FindNext at the
                ' bottom of the loop until NoMatch is set.
                gclsDataExp.FindFirst(meExpTemp, -999999, -999999, nExpKind, 0)
                Do Until gclsDataExp.NoMatch
                    Select Case nExpKind
                        Case -1

                            ' Under kind -1 each Mdl code selects one form setting. Codes listed
                            ' with no body, such as 1, 3, 4, 6, 8, 12, 28 and 34, match but change
                            ' nothing, and codes not listed at all are ignored the same way.
                            Select Case gclsDataExp.Mdl
                                Case 1
                                ' This branch hands the raw Result to Set_gridOpt, whereas the
                                ' table branch wraps the same value in ThatsNullNum with a default
                                ' of 0.
                                Case 2 'ExpOption.Mdl = 2(工期計算)の場合
                                    'DB読込み -> ExpOpiton.Result
                                    Set_gridOpt(grid工種区分, gclsDataExp.Result)
                                Case 3
                                Case 4
                                Case 5
                                    Set_gridOpt(grid工事場所区分, gclsDataExp.Result)
                                Case 6
                                Case 7
                                    Set_gridOpt(grid前払金割合区分, gclsDataExp.Result)
                                Case 8
                                Case 9
                                    ' Result is assigned straight to cboTiiki_ItemData; Option
                                    ' Strict Off lets the conversion happen implicitly.
                                    Me.mn施工時期補正.cboTiiki_ItemData = gclsDataExp.Result
                                Case 10
                                    Set_gridOpt(grid契約保障, gclsDataExp.Result)
                                Case 11
                                    ' CheckState takes the numeric Result through implicit
                                    ' conversion, so 0, 1 and 2 become Unchecked, Checked and
                                    ' Indeterminate. A value outside that range raises an error,
                                    ' which On Error Resume Next skips, leaving the box as it was.
                                    Me.chk輸送.CheckState = gclsDataExp.Result
                                Case 12
                                Case 13
                                    Me.chkSabou.CheckState = gclsDataExp.Result
                                Case 14 ' 道路工事情報
                                    ' Every item is compared and SelectedIndex is set on each
                                    ' match, so if several items share the same ItemData the last
                                    ' one wins, and no match leaves the selection as it was. The
                                    ' table branch uses SelectComboIndex instead of this scan.
                                    For i = 0 To Me.cboDouroIji.Items.Count - 1
                                        If mdlProc.ThatsNullNum(Me.cboDouroIji.Items.Item(i).ItemData, 0) = gclsDataExp.Result Then
                                            Me.cboDouroIji.SelectedIndex = i
                                        End If
                                    Next i
                                Case 17
                                    Me.chkImageUp.CheckState = gclsDataExp.Result
                                Case 18
                                    Me.chkTax.CheckState = gclsDataExp.Result
                                Case 19
                                    Me.chkExpDisp.CheckState = gclsDataExp.Result
                                Case 22
                                    ' The correction index arrives here in the kind -1 pass, while
                                    ' the matching rate (Mdl 21) arrives in the kind 0 pass. The
                                    ' two are combined only after the loop finishes.
                                    Me.mn施工時期補正.補正.補正Index = gclsDataExp.Result
                                Case 24
                                    ' Both dates are taken from the LclStr1 text rather than from
                                    ' Result, and pass through ThatsNullDate before reaching the
                                    ' picker.
                                    Me.mn施工時期補正.DTPic0 = mdlProc.ThatsNullDate(gclsDataExp.LclStr1)
                                Case 25
                                    Me.mn施工時期補正.DTPic1 = mdlProc.ThatsNullDate(gclsDataExp.LclStr1)
                                Case 26
                                    Me.mn施工時期補正.cboHosei_ItemData = gclsDataExp.Result
                                Case 27
                                    mdlProc.SelectComboIndex(cboDaitoshi, mdlProc.ThatsNullInt(gclsDataExp.Result))
                                Case 28
                                Case 29
                                    Me.chk機器間接費.CheckState = gclsDataExp.Result    '機器間接を表示するかどうか
                                Case 33
                                    Me.chkHisaiRoumu.CheckState = gclsDataExp.Result    '被災地労務費加算を表示するかどうか（東北）
                                Case 34
                                Case 35
                                    ' Mdl 35 packs the equipment data into Sml codes. -1 carries
                                    ' the setubi index, -2000 and -1000 carry array upper bounds,
                                    ' and the ranges -1999 to -1001 and -999 to -2 each carry one
                                    ' array element.
                                    Select Case gclsDataExp.Sml
                                        Case -1
                                            mudtKiki.lSetubiIndex = gclsDataExp.Result
                                        Case -2000
                                            ' ReDim Preserve uses Result as the upper bound, so
                                            ' Result 3 yields slots 0 to 3 and keeps values
                                            ' already stored. The parallel arrays sCode, cQuantA
                                            ' and cQuantB are resized together so that one index
                                            ' addresses a code and its two quantities.
                                            ReDim Preserve mudtKiki.sCode(gclsDataExp.Result)
                                            ReDim Preserve mudtKiki.cQuantA(mdlProc.ThatsNullNum(gclsDataExp.Result, 0))
                                            ReDim Preserve mudtKiki.cQuantB(mdlProc.ThatsNullNum(gclsDataExp.Result, 0))
                                        Case -1999 To -1001
                                            ' The index is Sml + 1999, so Sml -1999 fills slot 0
                                            ' and -1996 fills slot 3; LclStr1 gives the code,
                                            ' Result quantity A and Total quantity B. The slot
                                            ' must already exist from a -2000 record, otherwise
                                            ' the write fails and is skipped.
                                            mudtKiki.sCode(gclsDataExp.Sml + 1999) = gclsDataExp.LclStr1
                                            mudtKiki.cQuantA(gclsDataExp.Sml + 1999) = mdlProc.ThatsNullNum(gclsDataExp.Result, 0)
                                            mudtKiki.cQuantB(gclsDataExp.Sml + 1999) = mdlProc.ThatsNullNum(gclsDataExp.Total, 0)
                                        Case -1000
                                            ' Same sizing rule as the -2000 record, applied to the
                                            ' SI arrays sCodeSI, cQuantSIA and cQuantSIB.
                                            ReDim Preserve mudtKiki.sCodeSI(gclsDataExp.Result)
                                            ReDim Preserve mudtKiki.cQuantSIA(mdlProc.ThatsNullNum(gclsDataExp.Result, 0))
                                            ReDim Preserve mudtKiki.cQuantSIB(mdlProc.ThatsNullNum(gclsDataExp.Result, 0))
                                        Case -999 To -2
                                            ' The index is Sml + 999, so Sml -999 fills slot 0 and
                                            ' -997 fills slot 2. As with the code arrays, the slot
                                            ' must have been created by a -1000 record.
                                            mudtKiki.sCodeSI(gclsDataExp.Sml + 999) = gclsDataExp.LclStr1
                                            mudtKiki.cQuantSIA(gclsDataExp.Sml + 999) = mdlProc.ThatsNullNum(gclsDataExp.Result, 0)
                                            mudtKiki.cQuantSIB(gclsDataExp.Sml + 999) = mdlProc.ThatsNullNum(gclsDataExp.Total, 0)
                                    End Select
                                Case 37
                                    Select Case gclsDataExp.Sml

                                        Case -1
                                            ' Under Mdl 37, Sml -1 holds the equipment index and
                                            ' Sml -2 holds the equipment correction factor
                                            ' cKikiHosei.
                                            mudtKiki.lKikiIndex = gclsDataExp.Result
                                        Case -2
                                            mudtKiki.cKikiHosei = gclsDataExp.Result

                                    End Select

                            End Select
                        Case 0
                            ' Kind 0 records configure the first breakdown, whose controls end in
                            ' 0: the rounding position and kind for four amounts, the
                            ' seasonal-correction rate and, for eMinkan, the rate grid.
                            Select Case gclsDataExp.Mdl
                                Case 15
                                    ' Result is held as a string, and its length minus one becomes
                                    ' the position index, so Result 1000 gives "1000" and index 3,
                                    ' while Result 1 gives index 0. LclStr1 read as a number is
                                    ' the rounding-kind index, and null becomes 0.
                                    lFloatPoint = gclsDataExp.Result
                                    cboTyokuRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                    cboTyokuRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                Case 16
                                    lFloatPoint = gclsDataExp.Result
                                    cboTotalRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                    cboTotalRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                Case 201
                                    lFloatPoint = gclsDataExp.Result
                                    cboKyotuRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                    cboKyotuRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                Case 202
                                    lFloatPoint = gclsDataExp.Result
                                    cboGenbaRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                    cboGenbaRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                Case 21
                                    ' Only a record whose Kind field is 0 sets the
                                    ' seasonal-correction rate.
                                    If gclsDataExp.Kind = 0 Then
                                        Me.mn施工時期補正.補正.補正率 = gclsDataExp.Result
                                    End If
                            End Select
                            ' After the rounding codes, a second switch on display type handles
                            ' the rate grid. Only eMinkan uses Mdl 51 here, writing it to row 1 of
                            ' the Per column of gridRitu0.
                            Select Case meExpTemp
                                Case genumExpDisp.eMinkan
                                    Select Case gclsDataExp.Mdl
                                        Case 51
                                            Me.gridRitu0(1, Me.gridRitu0.Cols("Per").Index) = gclsDataExp.Result
                                    End Select
                            End Select
                        Case 1
                            ' Kind 1 applies the same rounding mapping to the second breakdown's
                            ' controls, which end in 1.
                            Select Case gclsDataExp.Mdl
                                Case 15
                                    lFloatPoint = gclsDataExp.Result
                                    cboTyokuRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                    cboTyokuRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                Case 16
                                    lFloatPoint = gclsDataExp.Result
                                    cboTotalRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                    cboTotalRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                ' <<<<<<<< <2021/03/16
                                Case 201
                                    lFloatPoint = gclsDataExp.Result
                                    cboKyotuRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                    cboKyotuRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                Case 202
                                    lFloatPoint = gclsDataExp.Result
                                    cboGenbaRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                    cboGenbaRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(gclsDataExp.LclStr1, 0)
                                    ' >>>>>>>> 2021/03/16
                            End Select
                            ' Which Mdl codes are forwarded to ReadData_GridRitu1 depends on the
                            ' display type: 51 to 56 for eDenki, 51 to 58 for eSuidouSai and 51 to
                            ' 54 for every other type except eMinkan. eMinkan writes code 51
                            ' directly into row 1 of gridRitu1 instead.
                            Select Case meExpTemp
                                Case genumExpDisp.eMinkan
                                    Select Case gclsDataExp.Mdl
                                        Case 51
                                            Me.gridRitu1(1, Me.gridRitu1.Cols("Per").Index) = gclsDataExp.Result
                                    End Select

                                Case genumExpDisp.eDenki
                                    Select Case gclsDataExp.Mdl
                                        Case 51, 52, 53, 54, 55, 56
                                            Call ReadData_GridRitu1(gclsDataExp.Mdl, gclsDataExp.Result)
                                    End Select
                                Case genumExpDisp.eSuidouSai
                                    Select Case gclsDataExp.Mdl
                                        Case 51 To 58
                                            Call ReadData_GridRitu1(gclsDataExp.Mdl, gclsDataExp.Result)
                                    End Select

                                Case Else

                                    Select Case gclsDataExp.Mdl
                                        Case 51, 52, 53, 54
                                            Call ReadData_GridRitu1(gclsDataExp.Mdl, gclsDataExp.Result)

                                    End Select


                            End Select
                    End Select
                    ' Advances with the same filters as the FindFirst call; the Do Until test ends
                    ' the walk once NoMatch is set.
                    gclsDataExp.FindNext(meExpTemp, -999999, -999999, nExpKind)
                Loop
            Else
                ' This fallback runs only when gclsDataExp has no match for this kind. It selects
                ' the ExpOption rows whose Big equals the display type and whose Kind equals the
                ' current kind, sorted by Mdl ascending; both concatenated values are numeric.
                sSQLcmd = "SELECT * FROM ExpOption WHERE [Big] = " & meExpTemp & " And [Kind] = " & nExpKind & " ORDER BY [Mdl]      ;"

                ' Using disposes the table when the block ends. A Nothing result or zero rows
                ' leaves the form untouched for this kind.
                Using dtb As DataTable = gclsDbExp.DataTable(sSQLcmd)

                    If dtb IsNot Nothing Then

                        If dtb.Rows.Count > 0 Then

                            For i = 0 To dtb.Rows.Count - 1

                                ' The row's Mdl goes into k and drives the same mapping as above,
                                ' except that most values are wrapped in ThatsNullNum so that a
                                ' null becomes 0.
                                k = dtb.Rows.Item(i)("Mdl")
                                Select Case nExpKind
                                    Case -1

                                        Select Case k
                                            Case 1
                                            Case 2 'ExpOption.Mdl = 2(工期計算)の場合
                                                'DB読込み -> ExpOpiton.Result
                                                Set_gridOpt(grid工種区分, mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0))
                                            Case 3
                                            Case 4
                                            Case 5
                                                Set_gridOpt(grid工事場所区分, mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0))
                                            Case 6
                                            Case 7
                                                Set_gridOpt(grid前払金割合区分, mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0))
                                            Case 8
                                            Case 9
                                                Me.mn施工時期補正.cboTiiki_ItemData = dtb.Rows.Item(i)("Result")
                                            Case 10
                                                Set_gridOpt(grid契約保障, mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0))
                                            Case 11
                                                Me.chk輸送.CheckState = dtb.Rows.Item(i)("Result")
                                            Case 12
                                            Case 13
                                                Me.chkSabou.CheckState = dtb.Rows.Item(i)("Result")
                                            Case 14 ' 道路工事情報
                                                ' Here the road combo is set through
                                                ' SelectComboIndex rather than the ItemData scan
                                                ' used in the first branch.
                                                mdlProc.SelectComboIndex(cboDouroIji, mdlProc.ThatsNullInt(dtb.Rows.Item(i)("Result")))

                                            Case 17
                                                Me.chkImageUp.CheckState = dtb.Rows.Item(i)("Result")
                                            Case 18
                                                Me.chkTax.CheckState = dtb.Rows.Item(i)("Result")
                                            Case 19
                                                Me.chkExpDisp.CheckState = dtb.Rows.Item(i)("Result")

                                            Case 22
                                                Me.mn施工時期補正.補正.補正Index = dtb.Rows.Item(i)("Result")
                                            Case 24
                                                Me.mn施工時期補正.DTPic0 = mdlProc.ThatsNullDate(dtb.Rows.Item(i)("LclStr1"))
                                            Case 25
                                                Me.mn施工時期補正.DTPic1 = mdlProc.ThatsNullDate(dtb.Rows.Item(i)("LclStr1"))
                                            Case 26
                                                Me.mn施工時期補正.cboHosei_ItemData = dtb.Rows.Item(i)("Result")
                                            Case 27
                                                mdlProc.SelectComboIndex(cboDaitoshi, mdlProc.ThatsNullInt(dtb.Rows.Item(i)("Result")))
                                            Case 28
                                            Case 29
                                                Me.chk機器間接費.CheckState = dtb.Rows.Item(i)("Result")    '機器間接を表示するかどうか
                                            Case 33
                                                Me.chkHisaiRoumu.CheckState = dtb.Rows.Item(i)("Result")    '被災地労務費加算を表示するかどうか（東北）
                                            Case 34
                                            Case 35
                                                ' From the table the equipment data gets only its
                                                ' setubi index, and sCode and sCodeSI are reset to
                                                ' single-slot arrays, discarding earlier contents.
                                                ' The quantity arrays are not resized here.
                                                mudtKiki.lSetubiIndex = dtb.Rows.Item(i)("Result")
                                                ReDim mudtKiki.sCode(0)
                                                ReDim mudtKiki.sCodeSI(0)
                                            Case 37
                                                mudtKiki.lKikiIndex = dtb.Rows.Item(i)("Result")
                                                ' cKikiHosei is set to 1 rather than read from the
                                                ' row.
                                                mudtKiki.cKikiHosei = 1
                                        End Select
                                    Case 0
                                        '内訳１ & 端数処理 & 施工時期補正
                                        Select Case k
                                            Case 15
                                                ' A null Result becomes 0, which converts to "0" of
                                                ' length 1, so the position combo lands on index 0.
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboTyokuRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                                cboTyokuRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)

                                            Case 16
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboTotalRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                                cboTotalRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)

                                            ' <<<<<<<< <2021/03/16
                                            Case 201
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboKyotuRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                                cboKyotuRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)

                                            Case 202
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboGenbaRoundPos0.SelectedIndex = Len(lFloatPoint) - 1
                                                cboGenbaRoundKind0.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)
                                            ' >>>>>>>> 2021/03/16

                                            Case 21
                                                ' The Kind column of the row is tested the same way
                                                ' gclsDataExp.Kind is tested in the first branch.
                                                If dtb.Rows.Item(i)("Kind") = 0 Then
                                                    Me.mn施工時期補正.補正.補正率 = dtb.Rows.Item(i)("Result")
                                                End If

                                        End Select

                                        ' As in the first branch, the eMinkan rate for breakdown 1
                                        ' goes straight into row 1 of gridRitu0's Per column.
                                        Select Case meExpTemp
                                            Case genumExpDisp.eMinkan
                                                Select Case k
                                                    Case 51
                                                        Me.gridRitu0(1, Me.gridRitu0.Cols("Per").Index) = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                End Select
                                        End Select
                                    Case 1
                                        '内訳２ 
                                        Select Case k
                                            Case 15
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboTyokuRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                                cboTyokuRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)
                                            Case 16
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboTotalRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                                cboTotalRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)
                                            Case 201
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboKyotuRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                                cboKyotuRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)
                                            Case 202
                                                lFloatPoint = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                cboGenbaRoundPos1.SelectedIndex = Len(lFloatPoint) - 1
                                                cboGenbaRoundKind1.SelectedIndex = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("LclStr1"), 0)
                                        End Select

                                        ' The display-type rules for breakdown 2 match those in
                                        ' the first branch, with values passed through
                                        ' ThatsNullNum.
                                        Select Case meExpTemp
                                            Case genumExpDisp.eMinkan


                                                Select Case k
                                                    Case 51
                                                        Me.gridRitu1(1, Me.gridRitu1.Cols("Per").Index) = mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0)
                                                End Select

                                            Case genumExpDisp.eDenki
                                                Select Case k
                                                    Case 51, 52, 53, 54, 55, 56
                                                        Call ReadData_GridRitu1(k, mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0))
                                                End Select


                                            Case genumExpDisp.eSuidouSai
                                                Select Case k
                                                    Case 51 To 58
                                                        Call ReadData_GridRitu1(k, mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0))
                                                End Select


                                            Case Else
                                                Select Case k
                                                    Case 51, 52, 53, 54
                                                        Call ReadData_GridRitu1(mdlProc.ThatsNullNum(k, 0), mdlProc.ThatsNullNum(dtb.Rows.Item(i)("Result"), 0))
                                                End Select

                                        End Select
                                End Select
                            Next
                        End If
                    End If
                End Using

            End If
            ' Moving to the next kind happens whichever source served this pass, so every kind is
            ' loaded from exactly one of the two sources.
            nExpKind = nExpKind + 1
        Loop Until nExpKind > 1

        '公共建築限定...
        If meExpTemp = genumExpDisp.eKoukyo Then

            ' bExpExist here reflects only the kind 1 pass, so the public-building rate rows are
            ' read only when gclsDataExp had kind 1 records.
            If bExpExist Then

                ' Kind is passed as -999999 like the other two filters, and the loop filters by
                ' Kind itself. Only kinds 0, 2 and 3 with Mdl 150 to 152 or 160 to 162 are
                ' forwarded, with Total as the value along with Mdl and Kind.
                gclsDataExp.FindFirst(meExpTemp, -999999, -999999, -999999, 0)
                Do Until gclsDataExp.NoMatch

                    Select Case gclsDataExp.Kind
                        Case 0, 2, 3
                            Select Case gclsDataExp.Mdl
                                Case 150, 151, 152
                                    Call ReadData_GridRitu_公共建築(gclsDataExp.Total, gclsDataExp.Mdl, gclsDataExp.Kind)
                                Case 160, 161, 162
                                    Call ReadData_GridRitu_公共建築(gclsDataExp.Total, gclsDataExp.Mdl, gclsDataExp.Kind)
                            End Select
                    End Select
                    If gclsDataExp.Mdl = 164 Then
                    End If
                    ' Advances with the same filters as the FindFirst call above until NoMatch
                    ' ends the walk.
                    gclsDataExp.FindNext(meExpTemp, -999999, -999999, -999999)

                Loop


            End If

        End If

        ' This step runs after every pass, so both the index (from kind -1) and the rate (from
        ' kind 0) are in place. Index 1 keeps the stored rate, index 2 replaces it with the value
        ' from Set_施工時期補正_緊急工事, and any other index sets it to 0.
        If bExpExist Then
            Select Case Me.mn施工時期補正.補正.補正Index
                Case 1
                    Me.mn施工時期補正.補正.補正率 = Me.mn施工時期補正.補正.補正率
                Case 2
                    Me.mn施工時期補正.補正.補正率 = Set_施工時期補正_緊急工事()
                Case Else
                    Me.mn施工時期補正.補正.補正率 = 0
            End Select
        End If
        '↓↓2014/04/24 ADD  ------------------------------
        If meExpTemp = genumExpDisp.eKoukyo Then
            ' Runs after all rates and grid values are loaded, so the public-building direct cost
            ' is summed from the restored figures.
            Call Sum公共建築直接工事費()
        End If
        '↑↑2014/04/24 ADD  ------------------------------

        If Err.Number Then Err.Clear()
    End Sub
#End Region
End Class

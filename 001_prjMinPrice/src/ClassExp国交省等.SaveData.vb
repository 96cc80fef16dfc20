' Loads the descriptive names of expense formulas from the Expenses table and derives each
' estimate's consumption tax and construction cost. It writes the computed totals, rates and
' adjustment settings back to the expense data store and folds the separate adjustment rates into
' their base rates. The shared state is a set of arrays indexed 0 to 3, one entry per estimate:
' mtExpPrice, mtExpPer, mtExpCalcMode, mn式, mn金額訂正の方法 and mDisp.消費税前値引き. geExp selects the Big
' category used for every read and write. The Mdl codes that Get_経費の式の説明の取得 looks up are the same
' codes that Save_ExpData writes rate rows under. Most methods use On Error Resume Next, so a
' failing step moves on to the next one without a message.
Option Strict Off
Option Explicit On



Partial Friend Class ClassExp国交省等

    '✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕　経費の計算　✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕✕

    '経費の式の説明の取得
    Private Sub Get_経費の式の説明の取得()
        ' Any runtime error jumps to L0, which shows the error number and description in a message
        ' box and then clears the error. Names already filled in before the failure are kept.
        On Error GoTo L0

        Dim s As String
        Dim res As DataTable
        Dim r() As DataRow

        ' Reads every row of the current category, ordered by Mdl and then Sml. The lookups below
        ' filter this one result in memory rather than querying once per item.
        s = "SELECT * FROM Expenses WHERE ([Big] = " & CInt(geExp) & ") ORDER BY [Mdl], [Sml] ;"
        res = gclsDbExp.DataTable(s)

        ' Using disposes the DataTable when the block ends. A Nothing result or a result with no
        ' rows skips all lookups and leaves every Name unchanged.
        Using res

            If Not res Is Nothing Then
                If res.Rows.Count > 0 Then
                    ' Each formula item repeats the same pattern. It is looked up only when its
                    ' Used flag is set. The row with the item's Mdl code and Sml = -1 supplies the
                    ' text in column 式Name, and only the first matching row is read. When no row
                    ' matches, Name keeps its previous value. These Sml = -1 rows survive the
                    ' delete loop in Save_ExpData, which removes only rows with Sml > -1.
                    If mnExp.共通仮設費.工種区分.Used = True Then
                        r = res.Select("[Mdl] = 2 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.共通仮設費.工種区分.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.共通仮設費.工事場所区分.Used = True Then
                        r = res.Select("[Mdl] = 5 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.共通仮設費.工事場所区分.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.共通仮設費.海上輸送.Used = True Then
                        r = res.Select("[Mdl] = 11 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.共通仮設費.海上輸送.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.共通仮設費.維持補正.Used = True Then
                        r = res.Select("[Mdl] = 14 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.共通仮設費.維持補正.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.共通仮設費.大都市補正.Used = True Then
                        r = res.Select("[Mdl] = 27 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.共通仮設費.大都市補正.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.共通仮設費.被災地労働.Used = True Then
                        r = res.Select("[Mdl] = 34 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.共通仮設費.被災地労働.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.共通仮設費.市街地特別.Used = True Then
                        r = res.Select("[Mdl] = 38 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.共通仮設費.市街地特別.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If

                    ' The ImageUp items use Mdl codes 8 and 6. These are the same codes
                    ' Save_ExpData writes their per-estimate rates under.
                    If mnExp.ImageUp.基本率.Used = True Then
                        r = res.Select("[Mdl] = 8 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.ImageUp.基本率.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.ImageUp.工事場所区分.Used = True Then
                        r = res.Select("[Mdl] = 6 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.ImageUp.工事場所区分.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If

                    ' The site management items use Mdl codes 1, 4, 13, 28, 21, 33 and 39. Each
                    ' code matches a rate row written in Save_ExpData.
                    If mnExp.現場管理費.工種区分.Used = True Then
                        r = res.Select("[Mdl] = 1 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.現場管理費.工種区分.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.現場管理費.工事場所区分.Used = True Then
                        r = res.Select("[Mdl] = 4 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.現場管理費.工事場所区分.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.現場管理費.砂防補正.Used = True Then
                        r = res.Select("[Mdl] = 13 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.現場管理費.砂防補正.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.現場管理費.大都市補正.Used = True Then
                        r = res.Select("[Mdl] = 28 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.現場管理費.大都市補正.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.現場管理費.時期補正.Used = True Then
                        r = res.Select("[Mdl] = 21 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.現場管理費.時期補正.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.現場管理費.被災地労働.Used = True Then
                        r = res.Select("[Mdl] = 33 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.現場管理費.被災地労働.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.現場管理費.市街地特別.Used = True Then
                        r = res.Select("[Mdl] = 39 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.現場管理費.市街地特別.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If

                    ' The general management items use Mdl codes 3, 7 and 10.
                    If mnExp.一般管理費.基本率.Used = True Then
                        r = res.Select("[Mdl] = 3 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.一般管理費.基本率.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.一般管理費.前払金.Used = True Then
                        r = res.Select("[Mdl] = 7 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.一般管理費.前払金.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.一般管理費.契約保証.Used = True Then
                        r = res.Select("[Mdl] = 10 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.一般管理費.契約保証.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If

                    ' The equipment indirect items use Mdl codes 29, 35, 36 and 37. Save_ExpData
                    ' writes rate rows only for codes 35, 36 and 37.
                    If mnExp.機器間接費.機器間接費.Used = True Then
                        r = res.Select("[Mdl] = 29 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.機器間接費.機器間接費.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.機器間接費.技術者間接費.Used = True Then
                        r = res.Select("[Mdl] = 35 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.機器間接費.技術者間接費.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.機器間接費.機器管理費.Used = True Then
                        r = res.Select("[Mdl] = 36 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.機器間接費.機器管理費.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                    If mnExp.機器間接費.機器管理補正.Used = True Then
                        r = res.Select("[Mdl] = 37 And [Sml] = -1 ")
                        If Not r Is Nothing Then
                            If r.Length > 0 Then
                                mnExp.機器間接費.機器管理補正.Name = ThatsNull(r(0).Item("式Name"))
                            End If
                        End If
                    End If
                End If
            End If
        End Using

' Normal completion also falls through to this label. Err.Number is nonzero only when a jump came
' from an error.
L0:
        If Err.Number <> 0 Then
            MsgBox("経費の式の説明の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
        End If
    End Sub

    '消費税の表示
    Public Sub Set_消費税の表示()
        ' Copies each estimate's 工事価格 into temporary arrays and passes them to Write_消費税の表示
        ' together with the tax display flag. It then copies the price, tax and total-cost results
        ' back into mtExpPrice. Errors are cleared without a message.
        On Error Resume Next

        Dim mit As Integer
        Dim tmpPrice(3) As Decimal
        Dim tmpIE(3) As Decimal
        Dim tmpTax(3) As Decimal

        ' The tax and total-cost arrays are zeroed before the call, so they start at 0 when
        ' Write_消費税の表示 fills them.
        Array.Clear(tmpTax, 0, tmpTax.Length)
        Array.Clear(tmpIE, 0, tmpIE.Length)

        For mit = 0 To 3
            tmpPrice(mit) = mtExpPrice(mit).工事価格
        Next

        ' Arrays are reference types, so the values Write_消費税の表示 stores into them are visible here
        ' afterwards. The price array is written back as well, which keeps any change the call
        ' makes to 工事価格.
        Write_消費税の表示(mDisp.消費税表示.Value, tmpPrice, tmpIE, tmpTax)

        For mit = 0 To 3
            mtExpPrice(mit).工事価格 = tmpPrice(mit)
            mtExpPrice(mit).消費税 = tmpTax(mit)
            mtExpPrice(mit).工事費 = tmpIE(mit)
        Next


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '積上金額の登録
    Public Sub Save_ExpData(Optional ByVal nMitSitei As Integer = -1)
        ' The totals of all four estimates are saved whatever nMitSitei is, since the delete below
        ' removes them all. A failed write moves on to the next statement without
        ' a message.
        On Error Resume Next

        Dim mit As Integer

        ' Walks the whole store and deletes every row of this category whose Sml is above -1. Rows
        ' of other categories and the Sml = -1 description rows remain. The cursor advances only
        ' in the Else branch, so after a delete the loop tests whichever row the cursor then
        ' stands on.
        gclsDataExp.MoveFirst()
        Do While gclsDataExp.EOF = False
            If gclsDataExp.Big = CInt(geExp) And gclsDataExp.Sml > -1 Then
                gclsDataExp.Delete(-1)
            Else
                gclsDataExp.MoveNext()
            End If
        Loop

        ' The total rows 50 to 54, like the rate and adjustment rows below, are
        ' always written for all four estimates.
        For mit = 0 To 3
            ' The property assignments after each Add fill in the row just added. Row 50 stores
            ' the construction price in Total with Result 0 and a fixed label in LclStr1.
            gclsDataExp.Add(CInt(geExp), 50, 0, mit)
            gclsDataExp.Result = 0
            gclsDataExp.Total = mtExpPrice(mit).工事価格
            gclsDataExp.LclStr1 = "工事価格"

            ' Row 51 holds the common temporary cost. Result takes the overall rate and Total the
            ' amount. Move takes the calculation-mode enum converted through CInt to a Decimal.
            ' LclStr1 takes the formula text and LclStr2 its description. Rows 52 to 54 follow the
            ' same layout.
            gclsDataExp.Add(CInt(geExp), 51, 0, mit)
            gclsDataExp.Result = mtExpPer(mit).共通仮設費.全体率
            gclsDataExp.Total = mtExpPrice(mit).共通仮設費
            gclsDataExp.Move = CDec(CInt(mtExpCalcMode(mit).共通仮設費))
            gclsDataExp.LclStr1 = mn式(mit).共通仮設費.計算式
            gclsDataExp.LclStr2 = mn式(mit).共通仮設費.説明

            ' Row 52 is added only while the ImageUp display flag is on. With the flag off, no row
            ' 52 exists for any estimate.
            If mDisp.ImageUp.Value = True Then
                gclsDataExp.Add(CInt(geExp), 52, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).ImageUp.全体率
                gclsDataExp.Total = mtExpPrice(mit).ImageUp
                gclsDataExp.Move = CDec(CInt(mtExpCalcMode(mit).ImageUp))
                gclsDataExp.LclStr1 = mn式(mit).ImageUp.計算式
                gclsDataExp.LclStr2 = mn式(mit).ImageUp.説明
            End If

            gclsDataExp.Add(CInt(geExp), 53, 0, mit)
            gclsDataExp.Result = mtExpPer(mit).現場管理費.全体率
            gclsDataExp.Total = mtExpPrice(mit).現場管理費
            gclsDataExp.Move = CDec(CInt(mtExpCalcMode(mit).現場管理費))
            gclsDataExp.LclStr1 = mn式(mit).現場管理費.計算式
            gclsDataExp.LclStr2 = mn式(mit).現場管理費.説明

            gclsDataExp.Add(CInt(geExp), 54, 0, mit)
            gclsDataExp.Result = mtExpPer(mit).一般管理費.全体率
            gclsDataExp.Total = mtExpPrice(mit).一般管理費
            gclsDataExp.Move = CDec(CInt(mtExpCalcMode(mit).一般管理費))
            gclsDataExp.LclStr1 = mn式(mit).一般管理費.計算式
            gclsDataExp.LclStr2 = mn式(mit).一般管理費.説明
        Next


        ' Rate rows carry only Result. One row is written per estimate for each item whose Used
        ' flag is set, under the same Mdl code that Get_経費の式の説明の取得 reads that item's name from.
        If mnExp.共通仮設費.工種区分.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 2, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).共通仮設費.工種区分
            Next
        End If
        If mnExp.共通仮設費.工事場所区分.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 5, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).共通仮設費.工事場所区分
            Next
        End If
        If mnExp.共通仮設費.海上輸送.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 11, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).共通仮設費.海上輸送
            Next
        End If
        If mnExp.共通仮設費.維持補正.Used = True Then
            ' The maintenance correction is written only when the work-type value is 7, in
            ' addition to its Used flag. Otherwise no row 14 is stored even if the item is used.
            If mnExp.共通仮設費.工種区分.Value = 7 Then
                For mit = 0 To 3
                    gclsDataExp.Add(CInt(geExp), 14, 0, mit)
                    gclsDataExp.Result = mtExpPer(mit).共通仮設費.維持補正
                Next
            End If
        End If
        If mnExp.共通仮設費.大都市補正.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 27, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).共通仮設費.大都市補正
            Next
        End If
        If mnExp.共通仮設費.被災地労働.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 34, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).共通仮設費.被災地労働
            Next
        End If
        If mnExp.共通仮設費.市街地特別.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 38, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).共通仮設費.市街地特別
            Next
        End If

        If mnExp.ImageUp.基本率.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 8, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).ImageUp.基本率
            Next
        End If
        If mnExp.ImageUp.工事場所区分.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 6, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).ImageUp.工事場所区分
            Next
        End If

        If mnExp.現場管理費.工種区分.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 1, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).現場管理費.工種区分
            Next
        End If
        If mnExp.現場管理費.工事場所区分.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 4, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).現場管理費.工事場所区分
            Next
        End If
        If mnExp.現場管理費.砂防補正.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 13, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).現場管理費.砂防補正
            Next
        End If
        If mnExp.現場管理費.大都市補正.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 28, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).現場管理費.大都市補正
            Next
        End If
        If mnExp.現場管理費.時期補正.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 21, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).現場管理費.時期補正
            Next
        End If
        If mnExp.現場管理費.被災地労働.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 33, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).現場管理費.被災地労働
            Next
        End If
        If mnExp.現場管理費.市街地特別.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 39, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).現場管理費.市街地特別
            Next
        End If

        If mnExp.一般管理費.基本率.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 3, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).一般管理費.基本率
            Next
        End If
        If mnExp.一般管理費.前払金.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 7, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).一般管理費.前払金
            Next
        End If
        If mnExp.一般管理費.契約保証.Used = True Then
            For mit = 0 To 3
                gclsDataExp.Add(CInt(geExp), 10, 0, mit)
                gclsDataExp.Result = mtExpPer(mit).一般管理費.契約保証
            Next
        End If

        ' Writes one row 71 per estimate whose pre-tax discount is in use. It stores the rate in
        ' Result and the discount total in Total. LclStr1 holds "0" when sStr is empty and "1"
        ' otherwise. LclStr2 holds the Method value as text, passed through ThatsNullNum with 0 as
        ' its second argument.
        For mit = 0 To 3
            With mDisp.消費税前値引き(mit)
                If .IsUsed = True Then
                    gclsDataExp.Add(CInt(geExp), 71, 0, mit)
                    gclsDataExp.Result = .Per
                    gclsDataExp.Total = .Total
                    Select Case .sStr
                        Case ""
                            gclsDataExp.LclStr1 = "0"
                        Case Else
                            gclsDataExp.LclStr1 = "1"
                    End Select
                    gclsDataExp.LclStr2 = ThatsNullNum(mDisp.消費税前値引き(mit).Method, 0).ToString
                End If
            End With
            ' Row 73 records a price correction for estimates where one is in use. The adjustment
            ' method enum is stored as a Decimal in Result and the amount in Total. The
            ' construction price is stored as text in LclStr1, and a fixed label goes in LclStr2.
            With mn金額訂正の方法(mit)
                If .Used = True Then
                    gclsDataExp.Add(CInt(geExp), 73, 0, mit)
                    gclsDataExp.Result = CDec(CInt(mn金額訂正の方法(mit).調整方法))
                    gclsDataExp.Total = mn金額訂正の方法(mit).金額
                    gclsDataExp.LclStr1 = mn金額訂正の方法(mit).工事価格.ToString
                    gclsDataExp.LclStr2 = "金額訂正の方法"
                End If
            End With
        Next

        ' Equipment indirect rows are written only while the equipment indirect display flag is
        ' on. Each of the two items below also needs its own Used flag.
        If mDisp.機器間接費.Value = True Then
            If mnExp.機器間接費.技術者間接費.Used = True Then
                For mit = 0 To 3
                    ' Row 58 gets the full layout: rate, amount, mode, formula and description.
                    ' Row 35 repeats the same rate, with 技術者間接費SI stored in Total.
                    gclsDataExp.Add(CInt(geExp), 58, 0, mit)
                    gclsDataExp.Result = mtExpPer(mit).機器間接費.技術者間接費

                    gclsDataExp.Total = mtExpPrice(mit).技術者間接費
                    gclsDataExp.Move = CDec(CInt(mtExpCalcMode(mit).技術者間接費))
                    gclsDataExp.LclStr1 = mn式(mit).技術者間接費.計算式
                    gclsDataExp.LclStr2 = mn式(mit).技術者間接費.説明

                    gclsDataExp.Add(CInt(geExp), 35, 0, mit)
                    gclsDataExp.Result = mtExpPer(mit).機器間接費.技術者間接費
                    gclsDataExp.Total = mtExpPer(mit).機器間接費.技術者間接費SI
                Next
            End If

            If mnExp.機器間接費.機器管理費.Used = True Then
                For mit = 0 To 3
                    ' Row 59 stores the base equipment management rate with its amount, mode,
                    ' formula and description. Rows 36 and 37 store only the base rate and the
                    ' correction rate, matching the lookup codes 36 and 37.
                    gclsDataExp.Add(CInt(geExp), 59, 0, mit)
                    gclsDataExp.Result = mtExpPer(mit).機器間接費.機器管理費基本

                    gclsDataExp.Total = mtExpPrice(mit).機器管理費
                    gclsDataExp.Move = CDec(CInt(mtExpCalcMode(mit).機器管理費))
                    gclsDataExp.LclStr1 = mn式(mit).機器管理費.計算式
                    gclsDataExp.LclStr2 = mn式(mit).機器管理費.説明

                    gclsDataExp.Add(CInt(geExp), 36, 0, mit)
                    gclsDataExp.Result = mtExpPer(mit).機器間接費.機器管理費基本
                    gclsDataExp.Add(CInt(geExp), 37, 0, mit)
                    gclsDataExp.Result = mtExpPer(mit).機器間接費.機器管理補正
                Next
            End If
        End If


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Public Sub Set_grid経費()
        ' Runs Set_Grid経費の記載 and discards any error it raises.
        On Error Resume Next

        Set_Grid経費の記載()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '経費の計算
    Public Sub GoExpCalc1()
        ' Runs the loading steps in a fixed sequence: correction amounts, environment, ranges,
        ' correction rates and accumulated amounts, then the equipment indirect initialisation.
        ' Resume Next lets later steps still run when an earlier one fails.
        On Error Resume Next

        Get_補正金額の取得()
        Get_経費環境の取得()
        Get_経費範囲の取得()

        Get_経費の補正率の取得()

        Get_積上金額の取得()

        Sum_Exp_機器間接費Init()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Works on the single estimate given by nMit, which must be a valid index into the 0 to 3
    ''' arrays. Each group of rates is combined into its base field, and the folded fields are reset
    ''' to neutral values: 0 for added terms and 1 for multipliers. Recombining the group therefore
    ''' yields the same rate. Each result is also copied into mtExpPerBefore, which is not per
    ''' estimate, so the last call overwrites it.
    ''' </summary>
    Public Sub GoExpCalc3_経費率の一時保存(ByVal nMit As Integer)
        On Error Resume Next

        Dim mit As Integer = nMit

        '一時保存 

        mtExpPer(mit).共通仮設費.工種区分 = mtExpPer(mit).共通仮設費.工種区分 + mtExpPer(mit).共通仮設費.工事場所区分 + mtExpPer(mit).共通仮設費.海上輸送
        ' The previous line added the location and sea transport rates into the work-type rate,
        ' for example 1.5 + 0.3 + 0.2 = 2.0. Zeroing them here keeps the group sum at 2.0.
        mtExpPer(mit).共通仮設費.工事場所区分 = 0
        mtExpPer(mit).共通仮設費.海上輸送 = 0
        mtExpPerBefore.共通仮設費.工種区分 = mtExpPer(mit).共通仮設費.工種区分

        ' Same folding for ImageUp: the location rate is added into the base rate, then reset to
        ' 0.
        mtExpPer(mit).ImageUp.基本率 = mtExpPer(mit).ImageUp.基本率 + mtExpPer(mit).ImageUp.工事場所区分
        mtExpPer(mit).ImageUp.工事場所区分 = 0
        mtExpPerBefore.ImageUp.基本率 = mtExpPer(mit).ImageUp.基本率

        ' Multiplies work type, metropolitan and urban factors and rounds to 2 places. It then
        ' adds the location, erosion control and season terms, multiplies by the disaster-area
        ' labour factor and rounds again. Example: 10 × 1.1 × 1.0 = 11.00, plus 0.5 + 0 + 0.3 =
        ' 11.80, times 1.0 gives 11.80.
        mtExpPer(mit).現場管理費.工種区分 = Round(((Round((mtExpPer(mit).現場管理費.工種区分 * mtExpPer(mit).現場管理費.大都市補正 * mtExpPer(mit).現場管理費.市街地特別), 2) + mtExpPer(mit).現場管理費.工事場所区分 + mtExpPer(mit).現場管理費.砂防補正 + mtExpPer(mit).現場管理費.時期補正) * mtExpPer(mit).現場管理費.被災地労働), 2)
        mtExpPer(mit).現場管理費.工事場所区分 = 0
        mtExpPer(mit).現場管理費.砂防補正 = 0
        mtExpPer(mit).現場管理費.時期補正 = 0
        ' Multipliers reset to 1 and added terms to 0 above, so recomputing the formula on the
        ' folded values returns the same rate.
        mtExpPer(mit).現場管理費.大都市補正 = 1
        mtExpPer(mit).現場管理費.被災地労働 = 1
        mtExpPer(mit).現場管理費.市街地特別 = 1
        mtExpPerBefore.現場管理費.工種区分 = mtExpPer(mit).現場管理費.工種区分

        ' For eDenki the base rate is kept as it is, yet the advance-payment and guarantee fields
        ' are still reset below, so their values are dropped. Other categories compute base ×
        ' advance payment + guarantee, for example 10 × 1.02 + 0.05 = 10.25.
        Select Case geExp
            Case genumExpDisp.eDenki
                mtExpPer(mit).一般管理費.基本率 = mtExpPer(mit).一般管理費.基本率
            Case Else
                mtExpPer(mit).一般管理費.基本率 = (mtExpPer(mit).一般管理費.基本率 * mtExpPer(mit).一般管理費.前払金) + mtExpPer(mit).一般管理費.契約保証
        End Select
        mtExpPer(mit).一般管理費.前払金 = 1
        mtExpPer(mit).一般管理費.契約保証 = 0
        mtExpPerBefore.一般管理費.基本率 = mtExpPer(mit).一般管理費.基本率

        ' The correction factor is multiplied into the base equipment management rate and then
        ' reset to 1, for example 5 × 1.1 = 5.5. The technician rates are copied to mtExpPerBefore
        ' unchanged.
        mtExpPer(mit).機器間接費.機器管理費基本 = mtExpPer(mit).機器間接費.機器管理費基本 * mtExpPer(mit).機器間接費.機器管理補正
        mtExpPer(mit).機器間接費.機器管理補正 = 1
        mtExpPerBefore.機器間接費.技術者間接費 = mtExpPer(mit).機器間接費.技術者間接費
        mtExpPerBefore.機器間接費.技術者間接費SI = mtExpPer(mit).機器間接費.技術者間接費SI
        mtExpPerBefore.機器間接費.機器管理費基本 = mtExpPer(mit).機器間接費.機器管理費基本

        ' Any error from the folding above is cleared here, so callers never see it.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
End Class

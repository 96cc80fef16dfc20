' Holds expense-calculation state for four parallel estimates, indexed 0 to 3, and the routines
' that fill it. Ratios are applied through single Before snapshots: the save routines copy current
' values into the _Before fields, and the scaling routines compute only from those copies, so a
' save must run before scaling. The stacked-amount routines walk the header grid, classify each
' row by the numeric code in column 2, and add the matching totals from the detail grid into m積上.
' Sum_Exp_機器間接費Init reads equipment codes from the expense data, counts their quantities into two
' ClassExp国交省等GijyutusyaCounter lists through a hidden dialog, and then prices each listed code
' from the Cri table.
Option Strict Off
Option Explicit On
Partial Friend Class ClassExp国交省等
    '--------------------------------
    '------------------------------------------
    '-----------------------------------------------------------------------
    '経費計算画面に表示する内容を設定
    '-----------------------------------------------------------------------
    Private Structure mtypeExpDisp
        Dim 直接工事費の切捨 As mtypeDispDetail切捨
        Dim 共通仮設費の切捨 As mtypeDispDetail切捨
        Dim 現場管理費の切捨 As mtypeDispDetail切捨
        Dim 工事価格の切捨 As mtypeDispDetail切捨
        Dim ImageUp As mtypemDispDetail
        Dim 内訳記載 As mtypemDispDetail
        Dim 消費税表示 As mtypemDispDetail
        ''' <summary>
        ''' Sized to four entries, 0 to 3, only when Initialize runs; until then it is Nothing.
        ''' </summary>
        Dim 消費税前値引き() As mtypeDispDetail値引き
        Dim 機器間接費 As mtypemDispDetail
        ''' <summary>
        ''' Each 切捨 sub-structure must be initialized before its Pos is written, because its
        ''' Initialize is what allocates Pos. The loop then sets position 3 for 共通仮設費 and 現場管理費 in
        ''' every estimate slot, while 直接工事費 and 工事価格 keep the default 0.
        ''' </summary>
        Friend Sub Initialize()
            直接工事費の切捨.Initialize()
            共通仮設費の切捨.Initialize()
            現場管理費の切捨.Initialize()
            工事価格の切捨.Initialize()
            ReDim 消費税前値引き(3)
            Dim nMit As Integer
            For nMit = 0 To 3
                共通仮設費の切捨.Pos(nMit) = 3
                現場管理費の切捨.Pos(nMit) = 3
            Next
        End Sub
    End Structure

    '国交省等に含まれている機器で必要な値を格納

    '-----------------------------------------------------------------------
    ' 概要: 経費率を一定比率で落とした値を求める
    ' 引数: nMit:  cPer: 比率 (0.9など)
    '-----------------------------------------------------------------------
    Public Sub GoExpCalc3_経費率を一定比率で落とす(ByVal nMit As Integer, ByVal cPer As Decimal)
        ' A failing assignment skips only that field, so the remaining fields are still scaled,
        ' and the error is cleared so the caller never sees it.
        On Error Resume Next

            ' Each rate is read from mtExpPerBefore, never from mtExpPer, so a second call with
            ' another cPer replaces the result rather than compounding it. For example, a saved
            ' 12.5 with cPer 0.9 gives 11.25, which is then passed to RoundDown with 2 places.
            mtExpPer(nMit).共通仮設費.工種区分 = RoundDown(mtExpPerBefore.共通仮設費.工種区分 * cPer, 2)
            mtExpPer(nMit).ImageUp.基本率 = RoundDown(mtExpPerBefore.ImageUp.基本率 * cPer, 2)
            mtExpPer(nMit).現場管理費.工種区分 = RoundDown(mtExpPerBefore.現場管理費.工種区分 * cPer, 2)
            mtExpPer(nMit).一般管理費.基本率 = RoundDown(mtExpPerBefore.一般管理費.基本率 * cPer, 2)
            mtExpPer(nMit).機器間接費.技術者間接費 = RoundDown(mtExpPerBefore.機器間接費.技術者間接費 * cPer, 2)
            mtExpPer(nMit).機器間接費.技術者間接費SI = RoundDown(mtExpPerBefore.機器間接費.技術者間接費SI * cPer, 2)
            mtExpPer(nMit).機器間接費.機器管理費基本 = RoundDown(mtExpPerBefore.機器間接費.機器管理費基本 * cPer, 2)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '-----------------------------------------------------------------------
    ' 概要: 積上の一時保存処理
    ' 引数: nMitIndex 
    '-----------------------------------------------------------------------
    Public Sub GoExpCalc2_金額訂正の積上の一時保存(ByVal nMit As Integer)
        On Error Resume Next

            ' Only these three amounts are snapshotted. m積上_Before is a single copy, so the later
            ' scaling uses whichever estimate was saved last.
            m積上_Before.共通仮設費 = m積上(nMit).共通仮設費
            m積上_Before.現場管理費 = m積上(nMit).現場管理費
            m積上_Before.一般管理費 = m積上(nMit).一般管理費

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    '-----------------------------------------------------------------------
    ' 概要: 積上金額に比率をかける処理
    ' 引数: cPer 比(0.9など) nMitIndex
    '-----------------------------------------------------------------------
    Public Sub GoExpCalc2_金額訂正の積上を一定比率で落とす(ByVal nMit As Integer, ByVal cPer As Decimal)
        On Error Resume Next

            ' For example, a saved 共通仮設費 of 123457 with cPer 0.9 gives 111111.3, which is passed
            ' to GW_RoundDown with 0 places. Calling this without the matching save scales stale
            ' or zero values.
            m積上(nMit).共通仮設費 = GW_RoundDown(m積上_Before.共通仮設費 * cPer, 0)
            m積上(nMit).現場管理費 = GW_RoundDown(m積上_Before.現場管理費 * cPer, 0)
            m積上(nMit).一般管理費 = GW_RoundDown(m積上_Before.一般管理費 * cPer, 0)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    '-----------------------------------------------------------------------
    ' 概要: 積上金額を取得する
    '-----------------------------------------------------------------------
    Public Sub Get_積上金額の取得()
        On Error Resume Next
        Dim i As Integer

        Dim nChange() As Boolean
        ReDim nChange(2)

        With frmHead._GridHead_0
            Array.Clear(nChange, 0, nChange.Length)
            ' Rows start after the fixed header rows. A code outside all three ranges, such as
            ' 1999 or 0, is skipped.
            For i = .Rows.Fixed To .Rows.Count - 1
                Select Case ThatsNullNum(.Item(i, 2), 0)
                    Case 1101 To 1998   '共仮
                        ' Pattern 1 only reads the totals already in the detail grid and does not
                        ' recompute them. Amounts are added onto m積上 as it stands, and nothing
                        ' here zeroes it first.
                        Write_積上金額_Detail(0, i, 1)
                        nChange(0) = True

                    Case 2101 To 2998   '現管
                        Write_積上金額_Detail(1, i, 1)
                        nChange(1) = True

                    Case 3101 To 3998   '一管
                        Write_積上金額_Detail(2, i, 1)
                        nChange(2) = True

                End Select
            Next
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Public Sub Write_積上金額()
        On Error Resume Next
        Dim i As Integer

        Dim nChange() As Boolean
        ReDim nChange(2)

        With frmHead._GridHead_0
            Array.Clear(nChange, 0, nChange.Length)
            For i = .Rows.Fixed To .Rows.Count - 1
                Select Case ThatsNullNum(.Item(i, 2), 0)
                    Case 1101 To 1998   '共仮
                        ' Pattern 0 recomputes each qualifying row's total from its quantity and
                        ' price before adding it.
                        Write_積上金額_Detail(0, i, 0)
                        nChange(0) = True

                    Case 2101 To 2998   '現管
                        Write_積上金額_Detail(1, i, 0)
                        nChange(1) = True

                    Case 3101 To 3998   '一管
                        Write_積上金額_Detail(2, i, 0)
                        nChange(2) = True

                End Select
            Next
            ' A bucket's 工種 calculation runs only when at least one row in its code range was met.
            ' It receives the range bounds and the four per-estimate totals.
            If nChange(0) Then Exp_工種の計算(1101, 1998, m積上(0).共通仮設費, m積上(1).共通仮設費, m積上(2).共通仮設費, m積上(3).共通仮設費, False)
            If nChange(1) Then Exp_工種の計算(2101, 2998, m積上(0).現場管理費, m積上(1).現場管理費, m積上(2).現場管理費, m積上(3).現場管理費, False)
            If nChange(2) Then Exp_工種の計算(3101, 3998, m積上(0).一般管理費, m積上(1).一般管理費, m積上(2).一般管理費, m積上(3).一般管理費, False)
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' nPtn is passed ByRef but only read, and any value other than 0 leaves the grid untouched. An
    ''' nMode outside 0 to 2 adds nothing.
    ''' </summary>
    Private Sub Write_積上金額_Detail(ByVal nMode As Integer, ByVal nRow As Integer, ByRef nPtn As Integer)
        On Error Resume Next
        Dim nMit As Integer
        Dim Price(3) As Decimal
        Dim Quant(3) As Decimal
        Dim strCode As String

        strCode = ThatsNull(frmHead._GridHead_0.Item(nRow, 1))
        ' And binds tighter than Or, so a row qualifies when its code is at least Code桁数.手入力 long,
        ' or exactly Code桁数.明細 long and starting with "99". Any other row contributes nothing.
        If Len(strCode) >= Code桁数.手入力 Or Len(strCode) = Code桁数.明細 And Left(strCode, 2) = "99" Then
            With frmHead._GridHead_1
                ' The same row is handled for every estimate 0 to 3. Header row nRow maps to
                ' detail-grid row nRow*2-1, so header row 3 reads row 5.
                For nMit = 0 To 3
                    Select Case nPtn
                        Case 0
                            Price(nMit) = ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nMit)), 0)
                            ' The quantity is rounded down using gMoveWay(0), passed through
                            ' RoundQuantity, and converted back to a number with 0 as the null
                            ' default.
                            Quant(nMit) = ThatsNullNum(RoundQuantity(ThatsNull(RoundDown(ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nMit)), 0), gMoveWay(0)))), 0)
                            ' Int drops the fraction of the product: quantity 2.5 at price 1001
                            ' gives 2502.5 and writes 2502. Int moves downward on negatives, so
                            ' -2502.5 gives -2503.
                            .Item(nRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nMit)) = Int(Quant(nMit) * Price(nMit))
                    End Select
                    ' The total is re-read from the grid cell rather than taken from the local
                    ' arrays, so under pattern 1 whatever value is already in the cell gets
                    ' summed.
                    Select Case nMode
                        Case 0
                            m積上(nMit).共通仮設費 = m積上(nMit).共通仮設費 + ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nMit)), 0)
                        Case 1
                            m積上(nMit).現場管理費 = m積上(nMit).現場管理費 + ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nMit)), 0)
                        Case 2
                            m積上(nMit).一般管理費 = m積上(nMit).一般管理費 + ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nMit)), 0)
                    End Select
                Next
            End With
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '-----------------------------------------------------------------------
    ' 概要: 内訳記載を作成
    '-----------------------------------------------------------------------
    Public Sub Write_経費内訳記載()
        On Error Resume Next
        ' ExpDispRtrn runs only when the 内訳記載 display setting is on; otherwise the method does
        ' nothing.
        If mDisp.内訳記載.Value Then
            ExpDispRtrn()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    '-----------------------------------------------------------------------
    ' 概要: 補正の一時保存処理
    ' 引数: nMitIndex 
    '-----------------------------------------------------------------------
    Public Sub GoExpCalc2_金額訂正の補正の一時保存(ByVal nMit As Integer)
        On Error Resume Next

        ' Twelve fields are copied. Like m積上_Before, m補正_Before is one snapshot shared by all
        ' estimates.
        m補正_Before.共通仮設費.支給品 = m補正(nMit).共通仮設費.支給品
        m補正_Before.共通仮設費.桁等購入 = m補正(nMit).共通仮設費.桁等購入
        m補正_Before.共通仮設費.事業損失防止費 = m補正(nMit).共通仮設費.事業損失防止費
        m補正_Before.共通仮設費.補正額 = m補正(nMit).共通仮設費.補正額
        m補正_Before.共通仮設費.機器単体費 = m補正(nMit).共通仮設費.機器単体費
        m補正_Before.現場管理費.支給品 = m補正(nMit).現場管理費.支給品
        m補正_Before.現場管理費.補正額 = m補正(nMit).現場管理費.補正額
        m補正_Before.現場管理費.機器単体費 = m補正(nMit).現場管理費.機器単体費
        m補正_Before.一般管理費.補正額 = m補正(nMit).一般管理費.補正額
        m補正_Before.一般管理費.機器単体費 = m補正(nMit).一般管理費.機器単体費
        m補正_Before.処分費.共仮内処分費 = m補正(nMit).処分費.共仮内処分費
        m補正_Before.処分費.直工内処分費 = m補正(nMit).処分費.直工内処分費

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '選択されている機器を国交省等に含まれるかを判断する
    Friend Sub Sum_Exp_機器間接費Init()
        Dim sGijyut() As Decimal = Nothing
        Dim sGijyutCode As String = ""
        Dim sShisakuKikiCode As String = ""

        Dim sClsFcode() As String
        Dim sClsSIFcode() As String

        Dim nMit As Integer
        Dim cnt As Integer


        ' When the equipment indirect cost is not in use, nothing is loaded and both counters keep
        ' their previous contents.
        If mnExp.機器間接費.機器間接費.Used = False Then Exit Sub

        '研究会対応
        gclsDataExp.FindFirst(geExp.eExp機器間接費, 地区設定, -2, -1, 0)
        ' The correction value is used only when a 地区設定 record is found and the 機器管理補正 option is
        ' 4. It then goes to all four estimates; otherwise mtExpPer is untouched.
        If gclsDataExp.NoMatch = False Then
            If mnExp.機器間接費.機器管理補正.Value = 4 Then
                For nMit = 0 To 3
                    mtExpPer(nMit).機器間接費.機器管理補正 = ThatsNullNum(gclsDataExp.Result, 0)
                Next
            End If
        End If
        '研究会対応

        ReDim sClsFcode(0) : sClsFcode(0) = ""
        ' Both arrays start with one empty entry, so with no matching records each stays at length
        ' 1 with "" in slot 0.
        ReDim sClsSIFcode(0) : sClsSIFcode(0) = ""
        gclsDataExp.FindFirst(geExp.eExp機器間接費, 国交省等, -999999, -1, 0)
        Do Until gclsDataExp.NoMatch = True
            ' Sml encodes both array sizes and positions, and Case order matters because -2000 and
            ' -1000 must match before the ranges that contain them. -2000 sets the upper bound of
            ' sClsFcode from Result, and -1999 to -1001 store LclStr1 at Sml+1999, so -1999 goes
            ' to 0 and -1998 to 1. -1000 sizes sClsSIFcode, and -999 to -2 store at Sml+999, so
            ' -999 goes to 0. Values below -2000, and -1 or above, are ignored.
            Select Case gclsDataExp.Sml
                Case Is < -2000 '無処理
                Case -2000
                    ReDim Preserve sClsFcode(ThatsNullInt(gclsDataExp.Result))
                Case Is < -1000
                    sClsFcode(gclsDataExp.Sml + 1999) = gclsDataExp.LclStr1
                Case -1000
                    ReDim Preserve sClsSIFcode(ThatsNullInt(gclsDataExp.Result))
                Case Is < -1
                    sClsSIFcode(gclsDataExp.Sml + 999) = gclsDataExp.LclStr1
            End Select
            gclsDataExp.FindNext(geExp.eExp機器間接費, 国交省等, -999999, -1)
        Loop

        ' The dialog is used only when the first code of either list is non-empty. Otherwise
        ' quantities are neither cleared nor counted, and only the pricing loops below run.
        If Len(ThatsNull(sClsFcode(0))) + Len(ThatsNull(sClsSIFcode(0))) > 0 Then
            Using tF As New DlgExpCalcKiki
                tF.NotReadSetting = False
                tF.HideMode = True

                '機器ファイルの設定を取得する
                Call tF.GetNumGijyutusya("INIT", Nothing, "", "")
                '計上されている機器を調べる
                For nMit = 0 To UBound(sClsFcode)
                    ' Each lookup fills sGijyut, sShisakuKikiCode and sGijyutCode. The loops below
                    ' read sGijyut(0) through (7), and this method has no error handler, so a
                    ' shorter or missing array raises to the caller.
                    Call tF.GetNumGijyutusya(sClsFcode(nMit), sGijyut, sShisakuKikiCode, sGijyutCode)

                    With mclsGijyutusya

                        ' Quantities of every entry, including the two codes registered in the
                        ' constructor, are zeroed once before the first code is counted. Codes and
                        ' prices are kept.
                        If nMit = 0 Then Call .ClearQuant()
                        ' AddCode also moves the cursor to that code, so the Quant additions that
                        ' follow land on it. Elements 4 to 7 go to sGijyutCode and elements 0 to 3
                        ' to sShisakuKikiCode, one per estimate.
                        Call .AddCode(sGijyutCode)

                        '施工用機器で働単価分をカウント
                        For cnt = 0 To 3
                            .Quant(cnt) += sGijyut(cnt + 4)
                        Next
                        '施工用機器
                        Call .AddCode(sShisakuKikiCode)
                        For cnt = 0 To 3
                            .Quant(cnt) += sGijyut(cnt)
                        Next

                    End With
                Next

                '積算用数量
                For nMit = 0 To UBound(sClsSIFcode)
                    ' This is the same accumulation as the loop above, but into the SI counter.
                    Call tF.GetNumGijyutusya(sClsSIFcode(nMit), sGijyut, sShisakuKikiCode, sGijyutCode)

                    With mclsGijyutusyaSI

                        If nMit = 0 Then Call .ClearQuant()
                        Call .AddCode(sGijyutCode)

                        '施工用機器で働単価分をカウント
                        For cnt = 0 To 3
                            .Quant(cnt) += sGijyut(cnt + 4)
                        Next
                        '施工用機器
                        Call .AddCode(sShisakuKikiCode)
                        For cnt = 0 To 3
                            .Quant(cnt) += sGijyut(cnt)
                        Next

                    End With
                Next
                tF.Close()
                tF.Dispose()
            End Using
        End If

        '研究会対応ここから追加
        mclsGijyutusya.MoveFirst()
        Do Until mclsGijyutusya.EOF = True
            ' Single quotes in the code are doubled so that it stays a single SQL string literal.
            Using dbCriTable As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri WHERE Code='" & Replace(mclsGijyutusya.Code, "'", "''") & "'")
                If Not dbCriTable Is Nothing Then
                    If dbCriTable.Rows.Count > 0 Then
                        If dbCriTable.Rows.Count > 0 Then
                            For nMit = 0 To 3
                                ' gUseCriNo is indexed with 1 for estimate 1 and with 0 for
                                ' estimates 0, 2 and 3, so those three estimates share one price
                                ' column. A code with no Cri row keeps its earlier prices.
                                mclsGijyutusya.Price(nMit) = ThatsNullNum(dbCriTable.Rows(0).Item("Price" & gUseCriNo(0, ThatsNullInt(IIf(nMit = 1, 1, 0)))), 0)
                            Next
                        End If
                    End If
                End If
            End Using
            ' After the last entry the cursor becomes -1, which makes EOF true and ends the loop.
            mclsGijyutusya.MoveNext()
        Loop

        mclsGijyutusyaSI.MoveFirst()
        Do Until mclsGijyutusyaSI.EOF = True
            Using dbCriTable As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri WHERE Code='" & Replace(mclsGijyutusyaSI.Code, "'", "''") & "'")
                If Not dbCriTable Is Nothing Then
                    If dbCriTable.Rows.Count > 0 Then
                        If dbCriTable.Rows.Count > 0 Then
                            For nMit = 0 To 3
                                mclsGijyutusyaSI.Price(nMit) = ThatsNullNum(dbCriTable.Rows(0).Item("Price" & gUseCriNo(0, ThatsNullInt(IIf(nMit = 1, 1, 0)))), 0)
                            Next
                        End If
                    End If
                End If
            End Using
            mclsGijyutusyaSI.MoveNext()
        Loop
        '研究会対応ここまで追加
    End Sub

    Public Sub New()
        MyBase.New()
        ' Each per-estimate array gets four slots, 0 to 3, matching the nMit loops used
        ' throughout.
        ReDim mtExpPrice(3)
        ReDim m合算(3)
        ReDim mtTargetPriceGassan(3)
        ReDim mtTargetPrice(3)
        ReDim mtExpPer(3)
        ReDim mtExpCalcMode(3)
        ReDim m補正(3)
        ReDim m積上(3)
        ReDim mn式(3)
        ReDim mn金額訂正の方法(3)
        mDisp.Initialize()

        ' Both counters start with the same two fixed codes, so those codes always take part in
        ' the pricing loops of Sum_Exp_機器間接費Init.
        mclsGijyutusya = New ClassExp国交省等GijyutusyaCounter
        mclsGijyutusya.Init()
        mclsGijyutusya.AddCode("8103050010")
        mclsGijyutusya.AddCode("8103050020")

        mclsGijyutusyaSI = New ClassExp国交省等GijyutusyaCounter
        mclsGijyutusyaSI.Init()
        mclsGijyutusyaSI.AddCode("8103050010")
        mclsGijyutusyaSI.AddCode("8103050020")

    End Sub

    Private Structure mtypeDispDetail切捨
        Dim Pos() As Integer
        Dim Kind() As Integer       '切捨てを行う単位 (数量、単価、計など)
        ''' <summary>
        ''' Pos and Kind get one slot per estimate here and are Nothing until this runs.
        ''' </summary>
        Public Sub Initialize()
            ReDim Pos(3)
            ReDim Kind(3)
        End Sub
        Dim Name1 As String         'Mult.と表示を行う場合の１行目
        Dim Name2 As String         'Mult.と表示を行う場合の２行目
    End Structure

    '国交省等に含まれている機器で必要な値を格納
    Private Class ClassExp国交省等GijyutusyaCounter
        Private Structure mtypeGijyutusya
            Public Code As String
            Public Quant1 As Decimal
            Public Quant2 As Decimal
            Public Quant3 As Decimal
            Public Quant4 As Decimal
            Public Price1 As Decimal
            Public Price2 As Decimal
            Public Price3 As Decimal
            Public Price4 As Decimal

            Friend Sub Init()
                Code = ""
                Quant1 = 0
                Quant2 = 0
                Quant3 = 0
                Quant4 = 0
                Price1 = 0
                Price2 = 0
                Price3 = 0
                Price4 = 0
            End Sub
        End Structure

        ''' <summary>
        ''' Each entry holds one code with a quantity and a price per estimate. nCount counts live
        ''' entries and can be below the array length, since Init leaves one empty slot with nCount
        ''' 0. nIndex is the cursor shared by every member, with -1 meaning no current entry.
        ''' </summary>
        Private tGijyutusya() As mtypeGijyutusya
        Private nCount As Integer
        Private nIndex As Integer

        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Must run before the other members, because tGijyutusya is Nothing until then and Code,
        ''' Price, Quant and ClearQuant read its Length.
        ''' </summary>
        Friend Sub Init()
            ReDim tGijyutusya(0)
            tGijyutusya(0).Init()
            nCount = 0
            nIndex = -1
        End Sub

        ''' <summary>
        ''' Adds a code only when it is absent and leaves the cursor on it either way, so duplicates
        ''' merge. An empty code never matches in FindCode, so each AddCode("") appends a new blank
        ''' entry. The first add after Init reuses slot 0, since ReDim Preserve to nCount - 1 keeps
        ''' the length at 1.
        ''' </summary>
        Friend Sub AddCode(ByVal sCode As String)
            FindCode(sCode)
            If nIndex = -1 Then
                nCount += 1
                ReDim Preserve tGijyutusya(nCount - 1)
                tGijyutusya(nCount - 1).Init()
                tGijyutusya(nCount - 1).Code = sCode
                nIndex = nCount - 1
            End If
        End Sub

        Friend Sub FindCode(ByVal sCode As String)
            Dim cnt As Integer

            nIndex = -1
            ' The search is linear over the nCount live entries, and an empty sCode always leaves
            ' the cursor at -1.
            If sCode <> "" Then
                For cnt = 0 To nCount - 1
                    If tGijyutusya(cnt).Code = sCode Then
                        nIndex = cnt
                        Exit For
                    End If
                Next
            End If
        End Sub

        Friend Sub MoveFirst()
            If nCount = 0 Then
                nIndex = -1
            Else
                nIndex = 0
            End If
        End Sub

        Friend Sub MoveNext()
            If nCount = 0 Then
                nIndex = -1
            Else
                ' Stepping past the last entry sets -1, not nCount. From -1 with entries present,
                ' a further MoveNext lands on entry 0 again.
                If nIndex + 1 > nCount - 1 Then
                    nIndex = -1
                Else
                    nIndex += 1
                End If
            End If
        End Sub

        Friend ReadOnly Property Count() As Integer
            Get
                Count = nCount
            End Get
        End Property

        Friend ReadOnly Property EOF() As Boolean
            Get
                If nCount = 0 Then
                    EOF = True
                ElseIf nIndex = -1 Then
                    EOF = True
                ElseIf nIndex > nCount - 1 Then
                    EOF = True
                Else
                    EOF = False
                End If
            End Get
        End Property

        Friend ReadOnly Property Code() As String
            Get
                Code = ""
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Code = tGijyutusya(nIndex).Code
                End If
            End Get
        End Property


        ''' <summary>
        ''' Default property. Index 0 to 3 maps to Price1 to Price4; any other index, or no current
        ''' entry, reads 0 and ignores writes.
        ''' </summary>
        Default Friend Property Price(ByVal nMitIndex As Integer) As Decimal
            Get
                Price = 0
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            Price = tGijyutusya(nIndex).Price1
                        Case 1
                            Price = tGijyutusya(nIndex).Price2
                        Case 2
                            Price = tGijyutusya(nIndex).Price3
                        Case 3
                            Price = tGijyutusya(nIndex).Price4
                    End Select
                End If
            End Get
            Set(ByVal Value As Decimal)
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            tGijyutusya(nIndex).Price1 = Value
                        Case 1
                            tGijyutusya(nIndex).Price2 = Value
                        Case 2
                            tGijyutusya(nIndex).Price3 = Value
                        Case 3
                            tGijyutusya(nIndex).Price4 = Value
                    End Select
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same index mapping and guards as Price, but is not the default property.
        ''' </summary>
        Friend Property Quant(ByVal nMitIndex As Integer) As Decimal
            Get
                Quant = 0
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            Quant = tGijyutusya(nIndex).Quant1
                        Case 1
                            Quant = tGijyutusya(nIndex).Quant2
                        Case 2
                            Quant = tGijyutusya(nIndex).Quant3
                        Case 3
                            Quant = tGijyutusya(nIndex).Quant4
                    End Select
                End If
            End Get
            Set(ByVal Value As Decimal)
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            tGijyutusya(nIndex).Quant1 = Value
                        Case 1
                            tGijyutusya(nIndex).Quant2 = Value
                        Case 2
                            tGijyutusya(nIndex).Quant3 = Value
                        Case 3
                            tGijyutusya(nIndex).Quant4 = Value
                    End Select
                End If
            End Set
        End Property


        ''' <summary>
        ''' Zeroes quantities across the whole array, including the unused slot Init leaves. Codes
        ''' and prices stay.
        ''' </summary>
        Friend Sub ClearQuant()
            Dim cnt As Integer

            On Error Resume Next         '追加 '02/06/15

            For cnt = 0 To tGijyutusya.Length - 1
                tGijyutusya(cnt).Quant1 = 0
                tGijyutusya(cnt).Quant2 = 0
                tGijyutusya(cnt).Quant3 = 0
                tGijyutusya(cnt).Quant4 = 0
            Next

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Each Japanese member has an English alias with the same value, so the two names compare
    ''' equal.
    ''' </summary>
    Private Enum genumExpAutoCorrectAdjustMode
        調整なし = 0
        摘要に記載 = 1
        一般管理費 = 2
        eNone = 0
        eOutline = 1
        eAddKeihi = 2
    End Enum

    Private Enum genumExpCalcMode
        eCalc = 0
        eFixedPer = 1
        eFixedPrice = 2
    End Enum

    Friend Enum genumExpData
        eCurrent = 0
        eTemp = 1
        eEnd = 2
    End Enum

    Private Enum genumExpDiscountMode
        ePer = 0
        ePrice = 1
    End Enum

    Private Enum genumExpKisoMenu
        ePerSister = 4
        eKyoukasetsu = 5
        eKasetsuKyouka = 6
        ePerGeneral_Maebaraikin = 7
        ePerGeneral_Kei_Keiyaku = 10
        eKyouka_Umi = 11
        ePerSister_Sabou = 13
        eKyouka_Iji = 14
        ePerSister_Jiki = 21
        eShuyou_Daitoshi = 27
        ePerSister_Daitoshi = 28
        ePerSister_Rousan = 33
        eSaiwaritigaku = 34
        eKikaikanrihosei = 37
        eShigaiti = 38
        ePerSister_Shigaichi = 39
        eGassan = 72
    End Enum
    ''' <summary>
    ''' These are the category keys passed to gclsDataExp.FindFirst and FindNext in
    ''' Sum_Exp_機器間接費Init.
    ''' </summary>
    Private Const 国交省等 As Integer = 35
    Private Const 地区設定 As Integer = 37

    Private Structure mtypeDispDetail値引き
        Dim IsUsed As Boolean
        Dim AllowCur As Decimal
        Dim sStr As String
        Dim Per As Decimal
        Dim Total As Decimal
        ''' <summary>
        ''' Chooses between the rate-based (ePer) and amount-based (ePrice) discount mode.
        ''' </summary>
        Dim Method As genumExpDiscountMode
    End Structure

    Private Structure mtypeExp
        Dim 共通仮設費 As mtypemnExp共通仮設費
        Dim 現場管理費 As mtypemnExp現場管理費
        Dim 一般管理費 As mtypemnExp一般管理費
        Dim ImageUp As mtypemnExpImageUp
        Dim 機器間接費 As mtypemnExp機器間接費 '研究会対応
    End Structure

End Class

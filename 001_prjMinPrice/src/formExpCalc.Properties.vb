' Stores and returns equipment indirect-cost selections, restores a seasonal-correction dialog
' from saved form state, and manages the rate grids of the calculation form. Set機器間接費 copies
' caller arrays into the form-level mudtKiki record and Get機器間接費 copies them back out, so one
' dialog can save its choices before it closes and a later caller can read them. The grid routines
' decide per cell whether editing is allowed, locate summary rows by their Kind and Result1 = 99
' markers, load direct-cost totals from gclsDataPublic into those rows, round them and fill the
' Result1 = 1 rows with the remainder. Every routine runs under an error handler that clears the
' error, and only the direct-cost loader reports a failure to the user.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form
    '--------------------------------------------------------------------------------
    '    プロパティ等
    '--------------------------------------------------------------------------------

    '--------------------------------------------------------------------------------
    '    Public Sub/Function機器間接費(機器損料並びに設置手間等)
    '       機能 : DlgExpBukka*** を閉じる前に(Unload前)に取得した
    '              機器間接費(項目Index、コード、数量等)をセットする
    '       引数 : lSetubiIndex
    '              lKikiIndex
    '              sCode()                      機器コード
    '              sCodeSI()                    設置手間のコード
    '              cQuantA() As Currency        定額の数量
    '              cQuantB() As Currency        期間の数量
    '              cQuantSIA() As Currency      設置手間の定額の数量
    '              cQuantSIB() As Currency      設置手間の期間の数量
    '    マニフェスト 内部 079 Mod End   '07/07/25
    '--------------------------------------------------------------------------------
    Public Sub Set機器間接費(ByRef lSetubiIndex As Integer, _
                             ByRef lKikiIndex As Integer, _
                             ByRef sCode() As String, _
                             ByRef sCodeSI() As String, _
                             ByVal cKikiHosei As Decimal, _
                             ByRef cQuantA() As Decimal, _
                             ByRef cQuantB() As Decimal, _
                             ByRef cQuantSIA() As Decimal, _
                             ByRef cQuantSIB() As Decimal)
        ' Any failure during the copy leaves mudtKiki partly updated instead of raising to the
        ' caller; the error is cleared without a message at the end.
        On Error Resume Next

        ' The indexes and the correction value are stored before any array work, so they are kept
        ' even if a later copy step fails.
        mudtKiki.lSetubiIndex = lSetubiIndex
        mudtKiki.lKikiIndex = lKikiIndex
        mudtKiki.cKikiHosei = cKikiHosei

                    Dim lIndex As Integer
                    ' The stored arrays are resized to the input arrays before the entries are
                    ' copied. An input array that is shorter than sCode or sCodeSI raises errors
                    ' that Resume Next skips.
                    ReDim mudtKiki.sCode(UBound(sCode))
                    ReDim mudtKiki.cQuantA(UBound(sCode))
                    ReDim mudtKiki.cQuantB(UBound(sCode))
                    ReDim mudtKiki.sCodeSI(UBound(sCodeSI))
                    ReDim mudtKiki.cQuantSIA(UBound(sCodeSI))
                    ReDim mudtKiki.cQuantSIB(UBound(sCodeSI))
                    For lIndex = 0 To UBound(mudtKiki.sCode)
                        mudtKiki.sCode(lIndex) = sCode(lIndex)
                        mudtKiki.cQuantA(lIndex) = cQuantA(lIndex)
                        mudtKiki.cQuantB(lIndex) = cQuantB(lIndex)
                    Next

                    ' The installation-labour arrays are sized from sCodeSI independently of the
                    ' equipment arrays, so the two lists may differ in length, e.g. three
                    ' equipment codes and one installation code.
                    For lIndex = 0 To UBound(mudtKiki.sCodeSI)
                        mudtKiki.sCodeSI(lIndex) = sCodeSI(lIndex)
                        mudtKiki.cQuantSIA(lIndex) = cQuantSIA(lIndex)
                        mudtKiki.cQuantSIB(lIndex) = cQuantSIB(lIndex)
                    Next

        '一応、エラートラップ
        If Err.Number <> 0 Then
            ' The caller gets no signal that the copy was incomplete.
            Err.Clear()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '    Private Function Set_施工時期補正_緊急工事 As Currency
    '       機能 : 施工時期補正の緊急工事の補正率を返す
    '--------------------------------------------------------------------------------
    Private Function Set_施工時期補正_緊急工事() As Decimal
        ' Any error jumps to the label, where the function result is replaced by 0.
        On Error GoTo Err_Set_施工時期補正_緊急工事

        ' The rate is Field1 of the Expenses row whose Big is the current expense type meExpTemp,
        ' with Mdl 12 and Sml 1. On success control falls through into the label with Err.Number
        ' 0, so the queried value is kept.
        Set_施工時期補正_緊急工事 = gclsDbExp.ExecuteScalarNum("SELECT [Field1] FROM Expenses WHERE [Big]= " & CStr(meExpTemp) & " And [Mdl] = 12 AND [Sml] = 1;")


Err_Set_施工時期補正_緊急工事:
        ' Reached only after an error: a failed query yields a rate of 0.
        If Err.Number Then
            Err.Clear()
            Set_施工時期補正_緊急工事 = 0
        End If
    End Function

    '--------------------------------------------------------------------------------
    '    Public Sub Get_施工時期補正(ByRef dlgExpCalcTouki As DlgExpCalcTouki)
    '       機能 : 
    '--------------------------------------------------------------------------------
    Public Sub Get_施工時期補正(ByRef dlgExpCalcToukiTemp As DlgExpCalcTouki)
        ' Pushes the saved mn施工時期補正 state back into the dialog's controls. A control that cannot
        ' be set is skipped and the rest still run.
        On Error Resume Next

        Dim lIdx As Integer


        With dlgExpCalcToukiTemp
            With .cboTiiki
                ' The region entry is matched by its ItemData, not by its position in the list; if
                ' no item matches, the current selection is left unchanged.
                For lIdx = 0 To .Items.Count - 1
                    If .Items(lIdx).ItemData = mn施工時期補正.cboTiiki_ItemData Then
                        .SelectedIndex = lIdx
                        Exit For
                    End If
                Next
            End With
            With .Cbohosei
                For lIdx = 0 To .Items.Count - 1
                    If .Items(lIdx).ItemData = mn施工時期補正.cboHosei_ItemData Then
                        .SelectedIndex = lIdx
                        Exit For
                    End If
                Next
            End With

            ' The ranges are set before the values, so the start picker cannot go past the saved
            ' end date and the end picker cannot go before the saved start date.
            .dtp0.MaxDate = mn施工時期補正.DTPic1
            .dtp1.MinDate = mn施工時期補正.DTPic0

            .dtp0.Value = mn施工時期補正.DTPic0
            .dtp1.Value = mn施工時期補正.DTPic1

            ' Index 0 and 1 pick their own option buttons; any other value, including an
            ' out-of-range one, picks _Opt_2.
            Select Case mn施工時期補正.補正.補正Index
                Case 0
                    ._Opt_0.Checked = True
                Case 1
                    ._Opt_1.Checked = True
                Case Else
                    ._Opt_2.Checked = True
            End Select

            ' TxtPer is written after Get_冬季率 runs, so the saved rate 補正率 is the last value this
            ' routine puts into the box.
            .Get_冬季率()
            .TxtPer.Text = CStr(mn施工時期補正.補正.補正率)
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '    Public Sub Get機器間接費
    '    (機器損料並びに設置手間等)
    '       機能 : DlgExpBukka*** で取得した
    '              機器間接費(項目Index、コード、数量等)を渡す
    '       引数 :(ByRef)
    '               lSetubiIndex
    '               lKikiIndex
    '               sCode()                      機器コード
    '               cQuantA() As Currency        定額の数量
    '               cQuantB() As Currency        期間の数量
    '               sCodeSI()                    設置手間のコード
    '               cQuantSIA() As Currency      設置手間の定額の数量
    '               cQuantSIB() As Currency      設置手間の期間の数量
    '    マニフェスト 内部 079 Mod End   '07/07/25
    '--------------------------------------------------------------------------------
    Public Sub Get機器間接費(ByRef lSetubiIndex As Integer, _
                              ByRef lKikiIndex As Integer, _
                              ByRef sCode() As String, _
                              ByRef sCodeSI() As String, _
                              ByRef cKikiHosei As Decimal, _
                              ByRef cQuantA() As Decimal, _
                              ByRef cQuantB() As Decimal, _
                              ByRef cQuantSIA() As Decimal, _
                              ByRef cQuantSIB() As Decimal)
        ' All outputs are ByRef. The caller's arrays are reallocated and overwritten with the
        ' stored copies.
        On Error Resume Next

        lSetubiIndex = mudtKiki.lSetubiIndex
        lKikiIndex = mudtKiki.lKikiIndex
        cKikiHosei = mudtKiki.cKikiHosei

        ' When bInit is False, every stored array is reset to a single blank element and bInit is
        ' set. A caller then receives one empty code with zero quantities instead of an
        ' unallocated array.
        If mudtKiki.bInit = False Then
            ReDim mudtKiki.sCode(0)
            ReDim mudtKiki.cQuantA(0)
            ReDim mudtKiki.cQuantB(0)
            ReDim mudtKiki.sCodeSI(0)
            ReDim mudtKiki.cQuantSIA(0)
            ReDim mudtKiki.cQuantSIB(0)
            mudtKiki.bInit = True
        End If

        '機器(Kiki)
        ReDim sCode(UBound(mudtKiki.sCode))
        ' The caller's arrays are reallocated without Preserve to the stored length, so earlier
        ' contents are lost; a stored UBound of 2 gives three-element output arrays.
        ReDim cQuantA(UBound(mudtKiki.sCode))
        ReDim cQuantB(UBound(mudtKiki.sCode))

        Dim lIndex As Integer
        For lIndex = 0 To UBound(mudtKiki.sCode)
            sCode(lIndex) = mudtKiki.sCode(lIndex)
            cQuantA(lIndex) = mudtKiki.cQuantA(lIndex)
            cQuantB(lIndex) = mudtKiki.cQuantB(lIndex)
        Next

        '設置手間(SetubiTema)
        ReDim sCodeSI(UBound(mudtKiki.sCodeSI))
        ReDim cQuantSIA(UBound(mudtKiki.sCodeSI))
        ReDim cQuantSIB(UBound(mudtKiki.sCodeSI))

        ' The installation-labour outputs follow the length of the stored sCodeSI, which can
        ' differ from the equipment list.
        For lIndex = 0 To UBound(mudtKiki.sCodeSI)
            sCodeSI(lIndex) = mudtKiki.sCodeSI(lIndex)
            cQuantSIA(lIndex) = mudtKiki.cQuantSIA(lIndex)
            cQuantSIB(lIndex) = mudtKiki.cQuantSIB(lIndex)
        Next

        '一応、エラートラップ
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '    Private Sub IMEONOFF_gridRitu(ByRef gridTarget As C1FlexGrid)
    '       機能 : ＩＭＥｏｆｆする
    '       引数 : 
    '       備考 : 
    '    Update： 2007/02/07（水） 14:20
    '--------------------------------------------------------------------------------
    Private Sub IMEONOFF_gridRitu(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next
        ' Turns the IME off so the grid takes keyboard input directly, without Japanese
        ' conversion.
        gridTarget.ImeMode = System.Windows.Forms.ImeMode.Off
        '一応、エラートラップ
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '    Private Sub EditChk_gridRitu(ByRef gridTarget As C1FlexGrid)
    '       機能 : 編集するかのチェックをする
    '       引数 : 
    '       備考 : 
    '    Revision History:
    '        2006/09/09
    '            項目の追加に伴う修正
    '                マニフェスト 内部 079 Mod Start '07/06/26
    '--------------------------------------------------------------------------------
    Private Sub EditChk_gridRitu(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
        ' Sets AllowEditing and FocusRect for the grid's current cell, so the same grid becomes
        ' editable or locked as the cursor moves.
        On Error Resume Next
        With gridTarget
            ' When there is no current cell (Row or Col is -1), the editing flags keep their
            ' previous state.
            If .Row < 0 Or .Row > .Rows.Count - 1 Then Exit Sub
            If .Col < 0 Or .Col > .Cols.Count - 1 Then Exit Sub
            Select Case meExpTemp
                Case genumExpDisp.eKoukyo
                    ' Comparing hash codes tells whether the target grid is the gridRitu0
                    ' instance; any other grid falls to Case Else.
                    Select Case gridTarget.GetHashCode
                        Case gridRitu0.GetHashCode
                            Select Case .Cols(.Col).Name
                                Case "Total1", "Total2"
                                    ' In gridRitu0, only Total1 and Total2 can be edited, and only
                                    ' when the cell's displayed back colour is neither
                                    ' mlEditBackColor nor the Level4 colour. For example, a Total1
                                    ' cell painted in the Level4 colour stays locked.
                                    Select Case (System.Drawing.ColorTranslator.ToOle(.GetCellRange(.Row, .Col).StyleDisplay.BackColor))
                                        Case mlEditBackColor, Color_Value.工種の背景色.Level4
                                            .AllowEditing = False
                                            .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
                                        Case Else
                                            .AllowEditing = True
                                            .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
                                    End Select
                                Case Else
                                    .AllowEditing = False
                                    .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
                            End Select
                        Case Else
                            ' In the other public-works grids, only the Per column is editable.
                            Select Case .Cols(.Col).Name
                                Case "Per"
                                    .AllowEditing = True
                                    .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
                                Case Else
                                    .AllowEditing = False
                                    .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
                            End Select
                    End Select
                Case Else
                    ' For all other expense types, only the Per column can be edited, and some
                    ' rows within it have extra conditions.
                    Select Case .Cols(.Col).Name
                        Case "Per"
                            Select Case (.Item(.Row, .Cols("Mdl").Index))
                                ' Rows whose Mdl is 52 are always editable for eSuidouSai; for
                                ' other types they are editable only while chkImageUp is checked.
                                ' Per cells in rows with any other Mdl are always editable.
                                Case 52
                                    '現場環境改善以外?
                                    If meExpTemp <> genumExpDisp.eSuidouSai Then
                                        '活き活き職場チェック判定
                                        Select Case chkImageUp.CheckState
                                            Case CheckState.Checked
                                                .AllowEditing = True
                                                .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
                                            Case Else
                                                .AllowEditing = False
                                                .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
                                        End Select
                                    Else
                                        '現場環境改善かつ労務単価
                                        .AllowEditing = True
                                        .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
                                    End If
                                Case Else
                                    .AllowEditing = True
                                    .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
                            End Select
                        Case Else
                            .AllowEditing = False
                            .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
                    End Select
            End Select
        End With

        '一応、エラートラップ
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '    Private Sub 直接工事費の取得
    '       機能 : 計算表の内訳書の取得
    '       引数 : 
    '       備考 : 
    '--------------------------------------------------------------------------------
    Private Sub 直接工事費の取得_公共建築()
        ' Copies direct-cost figures from gclsDataPublic into the Total1 column of gridRitu0's
        ' summary rows.
        On Error Resume Next

        Dim lRow As Integer
        With gridRitu0
            ' Records are walked with FindFirst and FindNext until NoMatch. ID 100 fills the Kind
            ' 0 row, 300 the Kind 2 row and 400 the Kind 3 row; any other ID, including 200,
            ' leaves lRow at -1 and is skipped, so the Kind 1 row is never filled here.
            Call gclsDataPublic.FindFirst(100, 400, 0)
            Do While gclsDataPublic.NoMatch = False
                lRow = -1
                Select Case gclsDataPublic.ID
                    Case 100
                        lRow = 直接工事費の場所の取得(0)
                    Case 300
                        lRow = 直接工事費の場所の取得(2)
                    Case 400
                        lRow = 直接工事費の場所の取得(3)
                End Select

                ' -1 from the lookup means there is no summary row; row 0 is excluded as well.
                If lRow > 0 Then
                    .Item(lRow, .Cols("Total1").Index) = gclsDataPublic.LclStr1
                    ' The loaded value is also stored as the cell's user data. Sum公共建築直接工事費 reads
                    ' that user data back as its unrounded source, so it keeps the loaded figure
                    ' even after the displayed cell is rounded.
                    Call SetGridUserData(gridRitu0, lRow, .Cols("Total1").Index, CStr(.Item(lRow, .Cols("Total1").Index)))
                End If

                Call gclsDataPublic.FindNext(100, 400)
            Loop
        End With

        ' Unlike the other routines, a failure here is shown to the user with the error number and
        ' description.
        If Err.Number Then
            MsgBox("直接工事費の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '    Private Function 直接工事費の場所の取得 As Integer
    '       機能 : 直接工事費の場所を返す
    '       引数 : Kind => 0:直接工事費,1：現場管理費, 2:一般管理費，3:消費税相当額
    '       備考 : 
    '    マニフェスト 内部 079 Mod End   '07/07/10
    '--------------------------------------------------------------------------------
    Private Function 直接工事費の場所の取得(ByVal Kind As Integer) As Integer
        ' Scans from the first non-fixed row and returns the first row whose Kind equals the
        ' argument and whose Result1 is 99, or -1 if there is none.
        On Error Resume Next

        Dim lRow As Integer

        With gridRitu0
            For lRow = .Rows.Fixed To .Rows.Count - 1
                Select Case .Item(lRow, "Kind")
                    Case Kind
                        Select Case .Item(lRow, "Result1")
                            Case 99
                                直接工事費の場所の取得 = lRow
                                Exit Function
                        End Select
                End Select
            Next lRow
        End With

        直接工事費の場所の取得 = -1

        '一応、エラートラップ
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    '--------------------------------------------------------------------------------
    '   Sub 公共建築直接工事費の集計
    '       直接工事費を視点として集計する（共通費を得るため）
    '       労務、機械、雑の総額を出すのは複雑になる為、割愛する
    '    マニフェスト 内部 079 Mod End   '07/07/10
    '--------------------------------------------------------------------------------
    Private Sub Sum公共建築直接工事費()
        ' Rounds each Kind's summary total and sets the Result1 = 1 rows to whatever their Kind's
        ' total has left after the detail rows.
        On Error Resume Next

        Dim lRow As Integer
        Dim 直接工事費(3) As Decimal
        Dim mnParent(3) As Decimal
        Dim lKind As Integer
        Dim lRoundPos As Integer
        Dim lRoundKind As Integer

        With gridRitu0
            ' The rounding position is the length of the text in cboTyokuRoundPos0 minus one; a
            ' four-character entry such as 1000 gives 3, which is passed to RoundExpPrice as -3.
            lRoundPos = Len(VB6.Format(Me.cboTyokuRoundPos0.Text, "")) - 1

            lRoundKind = cboTyokuRoundKind0.SelectedIndex
            ' Only values below -1 are replaced by 0; -1, meaning no selection, is passed on
            ' unchanged.
            If lRoundKind < -1 Then lRoundKind = 0

            For lKind = 0 To 3
                lRow = -1
                lRow = 直接工事費の場所の取得(lKind)
                If lRow > 0 Then
                    lRoundPos = Len(VB6.Format(Me.cboTyokuRoundPos0.Text, "")) - 1
                    直接工事費(lKind) = mdlProc.ThatsNullNum(mdlGridConvert.GetGridCellUserData(gridRitu0, lRow, .Cols("Total1").Index), 0)
                    ' The source is the cell's user data, with 0 if it is missing. The rounded
                    ' result is written to the cell and read back, so the later subtraction uses
                    ' the rounded total and not the loaded one.
                    .Item(lRow, .Cols("Total1").Index) = RoundExpPrice(直接工事費(lKind), -lRoundPos, lRoundKind)
                    直接工事費(lKind) = .Item(lRow, .Cols("Total1").Index)
                End If
            Next

            Array.Clear(mnParent, 0, mnParent.Length)

            ' Adds Total1 for each Kind over the detail rows only, skipping rows whose Result1 is
            ' 1, 98 or 99. A Kind outside 0 to 3 raises an index error that Resume Next skips, so
            ' that row is left out of the sum.
            For lRow = .Rows.Fixed To .Rows.Count - 1
                Select Case .Item(lRow, "Result1")
                    Case 1, 99, 98
                    Case Else
                        lKind = .Item(lRow, "Kind")
                        mnParent(lKind) += .Item(lRow, "Total1")
                End Select
            Next lRow

            ' Each Result1 = 1 row gets its Kind's rounded total minus that Kind's detail sum; a
            ' total of 1,000,000 with details of 850,000 gives 150,000. If several such rows share
            ' a Kind, each gets the same remainder.
            For lRow = .Rows.Fixed To .Rows.Count - 1
                Select Case .Item(lRow, "Result1")
                    Case 1
                        lKind = .Item(lRow, "Kind")
                        .Item(lRow, "Total1") = 直接工事費(lKind) - mnParent(lKind)
                End Select
            Next lRow

        End With

        '一応、エラートラップ
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    '----------------------------------------------------------------------
    '   Set_ColImage
    '       機能 : grid内の任意列OPTにチェック部品の画像をセット
    '       入力 : なし
    '       出力 : なし
    '       備考 : 
    '----------------------------------------------------------------------
    Private Sub Set_ColImage(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid)
        ' Sets the check image in the Opt column of each row from that row's Value column.
        On Error Resume Next
        Dim lRow As Integer
        Dim nNOW As Integer
        Dim nOFF As Integer
        With grid
            ' A grid without an Opt column is left untouched; the exit happens before BeginUpdate,
            ' so no update is left open.
            If .Cols("Opt") Is Nothing Then Exit Sub
            .BeginUpdate()

            ' imgList images 0 and 1 are the off and on pictures for an enabled grid, and 2 and 3
            ' are the off and on pictures for a disabled grid.
            If grid.Enabled = True Then
                nNOW = 1                    '#On
                nOFF = 0                    '#Off
            Else
                nNOW = 3                    '#OnDiseble
                nOFF = 2                    '#OffDiseable
            End If

            If .Rows.Count - 1 >= .Rows.Fixed Then
                .SetCellImage(.Rows.Fixed, .Cols("Opt").Index, (Me.imgList.Images(nOFF)))
            End If

            For lRow = .Rows.Fixed To .Rows.Count - 1
                ' A Value of exactly 1 shows the on image; any other value, including an empty
                ' cell, shows the off image.
                If .Item(lRow, .Cols("Value").Index) = 1 Then
                    '#change 2014-05-14%-------------------------------------------------------------------------------------------------------------------
                    .SetCellImage(lRow, .Cols("Opt").Index, (Me.imgList.Images(nNOW)))
                    '----------------------------------------------------------------------------------------------------------------------------#
                Else
                    .SetCellImage(lRow, .Cols("Opt").Index, (Me.imgList.Images(nOFF)))
                End If
            Next lRow
            ' Because Resume Next skips errors inside the loop, EndUpdate still runs and redrawing
            ' resumes.
            .EndUpdate()
        End With

        '一応、エラートラップ
        If Err.Number Then
            Err.Clear()
        End If
    End Sub


End Class

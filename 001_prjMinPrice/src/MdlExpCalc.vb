' Calculates and lays out the expense section of an estimate on frmHead's three linked grids. Each
' row r of _GridHead_0 pairs with rows 2r-1 and 2r of _GridHead_1 and _GridHead_2, and gSetPos(1)
' marks the next free row of _GridHead_0. ExpCalc opens the work connection and, for geExp values
' outside its named cases, runs ExpCalc_その他, which drives a ClassExp国交省等 object through a fixed
' sequence of fetch, sum, write and save steps before the row numbers are redrawn. Header rows are
' either built from the Expenses table (ExpNewSet) or reloaded from gclsDataHead (ExpWordDisp),
' and gSave_工種内訳書 writes them back under the same field names. GoExpCalc2 and GoExpCalc3 search
' digit by digit for an input amount or rate that makes the object's 工事価格 reach a corrected
' amount. The module field mnSumFlg, set by ExpCalc, decides whether row access and writes target
' frmHead (0) or dlgExpRateTemp.GridWord, and most routines swallow errors with On Error Resume
' Next and clear Err on exit.
Imports System.Data.OleDb
Imports prjMinPrice.mdlMe
Imports prjMinPrice.mdlGridConvert
Imports prjMinPrice.MdlDatabase
Imports prjMinPrice.mdlProc
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Module MdlExpCalc

   ''' <summary>
   ''' Per-item working values for the four amount columns. sParentCode picks the grid rows to
   ''' match, and cTotal holds the per-unit totals that CalcTotalPriceOneCriKHead multiplies by each
   ''' matching row's quantity. The three arrays exist only after Initialize has been called.
   ''' </summary>
   Private Structure mtConstEst
      Public sParentCode As String
      Public sCode As String
      Public cUnitQuant As Decimal
      Public bReady As Boolean
      Public bCaled As Boolean
      Public cQuant() As Decimal
      Public cPrice() As Decimal
      Public cTotal() As Decimal

      ''' <summary>
      ''' ReDim with an upper bound of 3 gives indexes 0 to 3, matching the four-column loops (nKind
      ''' and nMit run 0 to 3) used throughout the module. Call it before any element is read or
      ''' written.
      ''' </summary>
      Public Sub Initialize()
         ReDim cQuant(3)
         ReDim cPrice(3)
         ReDim cTotal(3)
      End Sub
   End Structure


   Public Const gsSANKAKU As String = ChrW(&H3000) & ChrW(&H25B2)
   ''' <summary>
   ''' Copied from ExpCalc's argument and kept between calls. A value of 0 means the frmHead grids
   ''' are live. Any other value sends Get_ReCode, Get_nStartRow and Get_nEndRow to
   ''' dlgExpRateTemp.GridWord and skips the grid writes guarded by it. The 合算 and 金額訂正 paths pass
   ''' this last stored value on to their calculation objects.
   ''' </summary>
   Private mnSumFlg As Short
   ''' <summary>
   ''' Code text for the next expense row. `mNowCode + 1` converts the text to a number, adds one
   ''' and stores the result back as text, so "50002" becomes "50003".
   ''' </summary>
   Private mNowCode As String

   ''' <summary>
   ''' SumFlg is only read. Storing it in mnSumFlg first matters because ExpCalc_その他 and the grid
   ''' helpers read the module field, not this argument.
   ''' </summary>
   Public Sub ExpCalc(ByRef SumFlg As Short)
      On Error Resume Next

      mnSumFlg = SumFlg

      ' cSub is passed to the open call and to each close call below, so every exit path closes
      ' with the same label and the same False argument it opened with.
      Dim cSub As String = "cmdRestore_Click"
      '２重処理の場合は、ここでgclsDbWorkのDBへ接続しておく
      gclsDbWork.ConnectionOpen(cSub, False)

      ' Every named geExp value closes the connection and returns here, so the renumbering below
      ' runs only for the other values.
      Select Case geExp
         Case genumExpDisp.eKoukyo
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         Case genumExpDisp.eMinkan
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         Case genumExpDisp.eDenki
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         Case genumExpDisp.ePrice
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         Case genumExpDisp.eUser1, genumExpDisp.eUser2, genumExpDisp.eUser3, genumExpDisp.eUser4, genumExpDisp.eUser5
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         Case genumExpDisp.eKokudoUnit
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         Case genumExpDisp.eUserUnit
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         Case genumExpDisp.eSuidouSai
            gclsDbWork.ConnectionClose(cSub, False)
            Exit Sub
         ' This is the one path that runs the calculation. The connection opened above stays open
         ' through it and is closed right after the Select.
         Case Else
            ExpCalc_その他()
      End Select

      gclsDbWork.ConnectionClose(cSub, False)


      ' Renumbering comes last so that column 0 reflects whichever rows the calculation left
      ' visible.
      Call LineNumber_Draw()
      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Writes a running number into column 0 of each shown row of _GridHead_0, starting at 1 from
   ''' the first non-fixed row, and blanks the cell of every other row. Example: rows that are
   ''' visible, hidden and visible get 1, empty and 2.
   ''' </summary>
   Public Sub LineNumber_Draw()
      On Error Resume Next

      Dim nRow As Integer
      Dim nNo As Integer

      With frmHead._GridHead_0

         nNo = 1
         For nRow = .Rows.Fixed To .Rows.Count - 1
            ' A row is numbered only when it is both marked visible and drawn with a height above
            ' zero. If either test fails, its cell is blanked and nNo does not advance.
            If .Rows(nRow).Visible And .Rows(nRow).HeightDisplay > 0 Then
               .Item(nRow, 0) = nNo
               nNo += 1
            Else
               .Item(nRow, 0) = ""
            End If
         Next

      End With

      If Err.Number <> 0 Then Err.Clear()

   End Sub


   ''' <summary>
   ''' Builds a fresh ClassExp国交省等 and calls its steps in the order shown. Environment, direct cost,
   ''' combined expense, build-up amounts, correction amounts, ranges, rates and the indirect-cost
   ''' init come before Sum_Exp; formulas, written amounts, the save and the tax display follow it.
   ''' When mnSumFlg is not 0, the screen-only steps (RedrawON, Exp_DispSet, Set_用語設定, Set_grid経費,
   ''' Write_経費内訳記載) are skipped, so the same figures are computed without touching frmHead.
   ''' </summary>
   Private Sub ExpCalc_その他()
      On Error Resume Next

      Dim clsExp As ClassExp国交省等

      clsExp = New ClassExp国交省等
      clsExp.SumFlg = mnSumFlg

      '経費 = 一般管理費 + 共通仮設費
      If mnSumFlg = 0 Then

         Call RedrawON(1)
         Call RedrawON(2)

         Call Exp_DispSet()

      End If
      ' geOpt is set to eKousyu in both modes before the class steps run. Write_消費税の表示 switches it
      ' to eHead in its on-screen, tax-hidden branch.
      geOpt = genumOptMain.eKousyu

      If mnSumFlg = 0 Then

         Call clsExp.Set_用語設定()

      End If

      '・経費環境の取得
      Call clsExp.Get_経費環境の取得()

      '・金額の取得
      Call clsExp.Get_直接工事費の取得()

      '・合算経費の取得
      Call clsExp.Exp_合算経費の取得()

      '・工事価格の初期化
      Call clsExp.Write_積上金額()

      '・補正額の処理
      Call clsExp.Get_補正金額の取得()

      '・経費の範囲の取得
      Call clsExp.Get_経費範囲の取得()

      '・経費の補正率の取得
      Call clsExp.Get_経費の補正率の取得()

      Call clsExp.Sum_Exp_機器間接費Init()

      '・経費の計算
      Call clsExp.Sum_Exp()

      '・経費の式の取得
      Call clsExp.Get_経費の式の取得()

      '・金額の記載
      Call clsExp.Set_経費記載()

      Call clsExp.Save_ExpData(-1)

      '・消費税の表示
      Call clsExp.Set_消費税の表示()

      If mnSumFlg = 0 Then

         ' Breakdown writes happen only in on-screen mode, after the save and the tax display.
         Call clsExp.Set_grid経費()

         Call clsExp.Write_経費内訳記載()

      End If

      '---------------------------------------------------

      clsExp = Nothing

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Fills cTotal(0..3) with each column's direct construction cost from gclsDataPublic, rounded
   ''' down to a precision read from gclsDataExp. The rounded figure is written back into the same
   ''' record, so the stored value and the returned one agree. bSetUnitPrice picks LclStr2 instead
   ''' of LclStr1. cTotal must have at least four elements, and a column whose ID is not found keeps
   ''' its previous value.
   ''' </summary>
   Public Sub Set_直接工事費の設定(ByRef cTotal() As Decimal, ByVal bSetUnitPrice As Boolean)
      On Error Resume Next

      Dim nMit As Short
      Dim nRound(3) As Short

      '直接工事費の合計
      gclsDataExp.FindFirst(geExp, 15, -999999, -999999, 0)
      Do While Not gclsDataExp.NoMatch
         nMit = gclsDataExp.Kind
         If nMit >= 0 And nMit <= 3 Then
            ' The precision comes from the length of the Result text. A Result of "1000" has
            ' length 4, giving nRound = -(4-1) = -3, which is the digit position handed to
            ' GW_RoundDown. Kinds outside 0 to 3 are ignored, and a kind with no record keeps
            ' nRound at 0.
            nRound(nMit) = (Len(ThatsNull(gclsDataExp.Result)) - 1) * -1
         End If
         gclsDataExp.FindNext(geExp, 15, -999999, -999999)
      Loop

      gclsDataPublic.MoveFirst()
      Do While Not gclsDataPublic.EOF

         ' Record IDs 100, 200, 300 and 400 map to columns 0 to 3. Every other ID is skipped
         ' through nMit = -1.
         Select Case gclsDataPublic.ID
            Case 100
               nMit = 0
            Case 200
               nMit = 1
            Case 300
               nMit = 2
            Case 400
               nMit = 3
            Case Else
               nMit = -1
         End Select

         If nMit >= 0 Then

            If Not bSetUnitPrice Then
               cTotal(nMit) = GW_RoundDown(ThatsNullNum(gclsDataPublic.LclStr1), nRound(nMit))
               gclsDataPublic.LclStr1 = cTotal(nMit)
            Else
               cTotal(nMit) = GW_RoundDown(ThatsNullNum(gclsDataPublic.LclStr2), nRound(nMit))
               gclsDataPublic.LclStr2 = cTotal(nMit)
            End If

         End If

         gclsDataPublic.MoveNext()

      Loop

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Writes the opening marker row and then the expense heading rows into _GridHead_0, but only
   ''' when the mnSumFlg argument is 0. The parameter mnSumFlg hides the module field of the same
   ''' name, so the argument passed here decides, not the value stored by ExpCalc.
   ''' </summary>
   Public Sub Write_用語設定(ByRef mnSumFlg As Integer, ByRef bTFlg As Boolean)
      On Error Resume Next

      If mnSumFlg = 0 Then

         Dim nMin As Short

         With frmHead._GridHead_0

            ' The marker row gets code 50001 and ReCode -1. gSave_工種内訳書 and TopPosRowVisibleKHead
            ' find this row by searching column 2 for "-1", so the value must stay -1. The row is
            ' written only when gSetPos(1) is past the first non-fixed row.
            If gSetPos(1) > .Rows.Fixed Then
               mNowCode = "50001"
               .Item(gSetPos(1), 1) = mNowCode
               .Item(gSetPos(1), 2) = -1
               .Item(gSetPos(1), 8) = ""
               gSetPos(1) += 1
               mNowCode = mNowCode + 1
            End If

         End With

         ' Only -5, -4 and -3 count as saved head numbers. Any other minimum, for example 7, is
         ' treated as 0, and the rows are built new from the Expenses table; a minimum of -4
         ' reloads the rows saved under head number -4.
         nMin = gclsDataHead.GetHeadNoMin()

         Select Case nMin

            Case -5, -4, -3

            Case Else
               nMin = 0

         End Select

         Select Case nMin

            Case 0    '新規の見積
               Call ExpNewSet()

            Case Else
               Call ExpWordDisp(nMin)

         End Select

      End If

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   Public Sub Exp_DispSet()
      On Error Resume Next

   End Sub

   ''' <summary>
   ''' Creates the default expense rows for the current geExp from the Expenses table (Mdl 99,
   ''' ordered by Sml), one grid-0 row per record at gSetPos(1), with codes counting up from 50002.
   ''' Field5 becomes the ReCode, Field2 the item text, the unit is 式 and each grid-1 quantity is 1.
   ''' A record whose Field3 is zero still gets a row, but hidden in all three grids.
   ''' </summary>
   Private Sub ExpNewSet()
      ' On any error, control jumps to Last. Rows already written stay in place, and gSetPos(1)
      ' points after the last complete one.
      On Error GoTo Last

      '経費の登録に使用されるコード
      mNowCode = "50002"

      Dim sSQL As String

      Dim dt As DataTable
      Dim bDel As Boolean
      Dim i As Integer
      Dim n As Short
      Dim dQuant As Decimal

      ' geExp is inserted as its integer value; no other variable value enters the query text.
      sSQL = "SELECT * FROM Expenses" _
      & " WHERE [Big]=" & CType(geExp, Integer) _
      & " AND [Mdl]=99" _
      & " ORDER BY [Sml];"

      dt = gclsDbExp.DataTable(sSQL)

      ' Using disposes the table on exit. The Nothing check covers a query that returned no table,
      ' in which case no rows are added.
      Using dt
         If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then

               For i = 0 To dt.Rows.Count - 1

                  bDel = False

                  ' A zero or empty Field3 marks the row to be hidden rather than skipped, so its
                  ' code number is still used up.
                  dQuant = ThatsNullNum(dt.Rows(i).Item("Field3"))
                  If dQuant = 0 Then
                     bDel = True
                  Else
                     bDel = False
                  End If

                  With frmHead._GridHead_0
                     .Item(gSetPos(1), 1) = mNowCode
                     .Item(gSetPos(1), 2) = ThatsNull(dt.Rows(i).Item("Field5"))
                     .Item(gSetPos(1), 10) = "式"
                     ' Field4 is the level column (4 to 8) where the text starts, and the same
                     ' text is copied into every later column up to 8. Example: Field4 = 6 fills
                     ' columns 6, 7 and 8 and leaves 4 and 5 untouched. A value outside 4 to 8
                     ' writes no text.
                     Select Case dt.Rows(i).Item("Field4")
                        Case 4
                           .Item(gSetPos(1), 4) = ThatsNull(dt.Rows(i).Item("Field2"))
                           .Item(gSetPos(1), 5) = .Item(gSetPos(1), 4)
                           .Item(gSetPos(1), 6) = .Item(gSetPos(1), 4)
                           .Item(gSetPos(1), 7) = .Item(gSetPos(1), 4)
                           .Item(gSetPos(1), 8) = .Item(gSetPos(1), 4)
                        Case 5
                           .Item(gSetPos(1), 5) = ThatsNull(dt.Rows(i).Item("Field2"))
                           .Item(gSetPos(1), 6) = .Item(gSetPos(1), 5)
                           .Item(gSetPos(1), 7) = .Item(gSetPos(1), 5)
                           .Item(gSetPos(1), 8) = .Item(gSetPos(1), 5)
                        Case 6
                           .Item(gSetPos(1), 6) = ThatsNull(dt.Rows(i).Item("Field2"))
                           .Item(gSetPos(1), 7) = .Item(gSetPos(1), 6)
                           .Item(gSetPos(1), 8) = .Item(gSetPos(1), 6)
                        Case 7
                           .Item(gSetPos(1), 7) = ThatsNull(dt.Rows(i).Item("Field2"))
                           .Item(gSetPos(1), 8) = .Item(gSetPos(1), 7)
                        Case 8
                           .Item(gSetPos(1), 8) = ThatsNull(dt.Rows(i).Item("Field2"))
                     End Select

                     ' Column 8 of each expense row gets left-center alignment, whichever level
                     ' column received the text.
                     Call SetGridTextAlign(frmHead._GridHead_0, gSetPos(1), 8, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)

                     .Rows(gSetPos(1)).Visible = Not bDel

                  End With

                  With frmHead._GridHead_1

                     For n = 0 To 3
                        ' Grid-0 row r corresponds to rows 2r-1 and 2r of grids 1 and 2; for r = 4
                        ' these are rows 7 and 8. The quantity sits on the first row of the pair,
                        ' once per column 0 to 3.
                        .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, n)) = 1
                     Next
                     .Rows(gSetPos(1) * 2 - 1).Visible = Not bDel
                     .Rows(gSetPos(1) * 2 - 0).Visible = Not bDel
                  End With

                  With frmHead._GridHead_2
                     .Rows(gSetPos(1) * 2 - 1).Visible = Not bDel
                     .Rows(gSetPos(1) * 2 - 0).Visible = Not bDel
                  End With


                  gSetPos(1) += 1
                  mNowCode = mNowCode + 1
               Next
               ' Merging runs once after all rows are added, and only when the query returned at
               ' least one row.
               Call frmHead.SetGridHead1KousyuMerge(frmHead._GridHead_0)
            End If

         End If

      End Using

Last:
      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Reloads the header rows saved under nHeadNo from gclsDataHead into the three grids, starting
   ''' at gSetPos(1) and advancing it past each record. The field names and columns mirror those
   ''' used by gSave_工種内訳書, so a save followed by a reload restores the same layout.
   ''' </summary>
   Private Sub ExpWordDisp(ByRef nHeadNo As Short)

      On Error Resume Next

      Dim cr As C1.Win.C1FlexGrid.CellRange
      Dim i As Short
      Dim nBasePos As Short   ''共通経費にリンクするための基準となる場所

      If geExp = genumExpDisp.eMinkan Then
         '１．発注者名
         '２．工事名称
         '３．基準となる行
         nBasePos = gSetPos(1) + 3
      Else
         '１．発注者名
         '２．工事種別
         '３．工種区分
         '４．工事名称
         '５．作業所名
         '６．基準となる行
         nBasePos = gSetPos(1) + 5
      End If

      ' RemainPos and ResumePos bracket the search, so the record position of gclsDataHead is the
      ' same after this routine as before it.
      gclsDataHead.RemainPos()

      '変更されているヘッダーデータを表示する
      gclsDataHead.FindFirstHeadNo(nHeadNo, -999999, 0)
      Do While (gclsDataHead.NoMatch = 0)

         ' If the current row already holds a code, such as the marker row, move on first so it is
         ' not overwritten.
         If frmHead._GridHead_0.Item(gSetPos(1), 1) <> "" Then
            gSetPos(1) += 1
         End If

         ' The saved 表示 flag is inverted because View_経費項目の非表示 hides a row when its second
         ' argument is True.
         View_経費項目の非表示(gSetPos(1), Not gclsDataHead.表示)

         With frmHead._GridHead_0
            cr = .GetCellRange(gSetPos(1), 2)
            ' NewReCode is kept in the UserData of column 2 rather than in a cell, and gSave_工種内訳書
            ' reads it back from there with GetGridCellUserData.
            cr.UserData = ThatsNull(gclsDataHead.NewReCode)
            .Item(gSetPos(1), 1) = gclsDataHead.Code
            .Item(gSetPos(1), 2) = gclsDataHead.ReCode
            .Item(gSetPos(1), 3) = gclsDataHead.NowCode

            .Item(gSetPos(1), 4) = gclsDataHead.Level0
            .Item(gSetPos(1), 5) = gclsDataHead.Level1
            .Item(gSetPos(1), 6) = gclsDataHead.Level2
            .Item(gSetPos(1), 7) = gclsDataHead.Level3
            .Item(gSetPos(1), 8) = gclsDataHead.hName
            ' Left alignment of the name applies only to rows whose code has the 経費 digit count
            ' and starts with 5, and whose NowCode also has that digit count.
            If Len(.Item(gSetPos(1), 1)) = Code桁数.経費 And Left(.Item(gSetPos(1), 1), 1) = "5" Then
               If Len(.Item(gSetPos(1), 3)) = Code桁数.経費 Then
                  Call SetGridTextAlign(frmHead._GridHead_0, gSetPos(1), 8, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
               End If
            End If
            .Item(gSetPos(1), 9) = gclsDataHead.hStand
            .Item(gSetPos(1), 10) = gclsDataHead.hUnit
         End With

         With frmHead._GridHead_1
            For i = 0 To 3

               ' Field names are built as the prefix plus i + 1, so columns 0 to 3 map to
               ' Quantity1 to Quantity4 and so on. The first row of the pair holds quantity,
               ' price, total and the F and S amounts; the second row holds the Z, K, UK and UG
               ' amounts.
               .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, i)) = gclsDataHead.GetData("Quantity" & i + 1)
               .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, i)) = gclsDataHead.GetData("Price" & i + 1)
               .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, i)) = gclsDataHead.GetData("Total" & i + 1)
               .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.eFPrice1, i)) = gclsDataHead.GetData("FPrice" & i + 1)
               .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.eFTotal1, i)) = gclsDataHead.GetData("FTotal" & i + 1)
               .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.eSPrice1, i)) = gclsDataHead.GetData("SPrice" & i + 1)
               .Item(gSetPos(1) * 2 - 1, GetColHead1(genumColHead1Index.eSTotal1, i)) = gclsDataHead.GetData("STotal" & i + 1)
               .Item(gSetPos(1) * 2 - 0, GetColHead1(genumColHead1Index.ePrice1, i)) = gclsDataHead.GetData("ZPrice" & i + 1)
               .Item(gSetPos(1) * 2 - 0, GetColHead1(genumColHead1Index.eTotal1, i)) = gclsDataHead.GetData("ZTotal" & i + 1)
               .Item(gSetPos(1) * 2 - 0, GetColHead1(genumColHead1Index.eFPrice1, i)) = gclsDataHead.GetData("KPrice" & i + 1)
               .Item(gSetPos(1) * 2 - 0, GetColHead1(genumColHead1Index.eFTotal1, i)) = gclsDataHead.GetData("KTotal" & i + 1)
               .Item(gSetPos(1) * 2 - 0, GetColHead1(genumColHead1Index.eUKPrice1, i)) = gclsDataHead.GetData("UKPrice" & i + 1)
               .Item(gSetPos(1) * 2 - 0, GetColHead1(genumColHead1Index.eUGPrice1, i)) = gclsDataHead.GetData("UGPrice" & i + 1)

            Next
         End With

         With frmHead._GridHead_2
            ' The outline, standard, user code, reference and date values go to columns 3 to 15 of
            ' the first row of the pair in grid 2.
            .Item(gSetPos(1) * 2 - 1, 3) = gclsDataHead.Outline1
            .Item(gSetPos(1) * 2 - 1, 4) = gclsDataHead.Outline2
            .Item(gSetPos(1) * 2 - 1, 5) = gclsDataHead.Outline3
            .Item(gSetPos(1) * 2 - 1, 6) = gclsDataHead.Outline4
            .Item(gSetPos(1) * 2 - 1, 7) = gclsDataHead.Outline5
            .Item(gSetPos(1) * 2 - 1, 8) = gclsDataHead.Outline6
            .Item(gSetPos(1) * 2 - 1, 9) = gclsDataHead.Outline7
            .Item(gSetPos(1) * 2 - 1, 10) = gclsDataHead.Outline8
            .Item(gSetPos(1) * 2 - 1, 11) = gclsDataHead.hStand1
            .Item(gSetPos(1) * 2 - 1, 12) = gclsDataHead.hStand2
            .Item(gSetPos(1) * 2 - 1, 13) = gclsDataHead.UserCode
            .Item(gSetPos(1) * 2 - 1, 14) = gclsDataHead.Reference
            .Item(gSetPos(1) * 2 - 1, 15) = gclsDataHead.Makeday
         End With

         gSetPos(1) += 1

         gclsDataHead.FindNextHeadNo(nHeadNo, -999999)

      Loop

      gclsDataHead.ResumePos()

      Call frmHead.SetGridHead1KousyuMerge(frmHead._GridHead_0)

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Finds the marker row by searching column 2 for ReCode -1 from row 0. When the marker is row
   ''' 1, row 1 of grid 0 and rows 1 and 2 of grids 1 and 2 are hidden. If the marker is elsewhere
   ''' or not found (FindRow returns -1), those rows are shown.
   ''' </summary>
   Private Sub TopPosRowVisibleKHead()
      On Error Resume Next
      '機器単価表の消し方


      '行
      Dim lRow As Integer
      Dim bVal As Boolean
      With frmHead
         lRow = ._GridHead_0.FindRow("-1", 0, 2, True, True, False)
         '同じコードのレコードが見つかった場合は表示にする
         If lRow = 1 Then
            bVal = True
         Else
            bVal = False
         End If
         ._GridHead_0.Rows(1).Visible = Not bVal
         ._GridHead_1.Rows(1).Visible = Not bVal
         ._GridHead_1.Rows(2).Visible = Not bVal
         ._GridHead_2.Rows(1).Visible = Not bVal
         ._GridHead_2.Rows(2).Visible = Not bVal

      End With
      If Err.Number <> 0 Then Err.Clear()

   End Sub


   ''' <summary>
   ''' Totals the Total and UUTotal cells of grid 1 for grid-0 rows before gSetPos(1) whose ReCode
   ''' lies in nCode1 to nCode2. It writes group totals into heading or subtotal rows along the way
   ''' and returns the overall per-column totals in cTotalA to cTotalD. cTotal and cTotalKHead keep
   ''' one running sum per level 0 to 3 and column. Each detail row adds to all four levels, and a
   ''' group row reads one level and resets that level and the deeper ones, so outer levels keep
   ''' accumulating.
   ''' </summary>
   Public Sub Exp_工種の計算(ByVal nCode1 As Short _
      , ByVal nCode2 As Short _
      , ByRef cTotalA As Decimal _
      , ByRef cTotalB As Decimal _
      , ByRef cTotalC As Decimal _
      , ByRef cTotalD As Decimal _
      , ByVal bUnitPrice As Boolean _
      )
      On Error Resume Next

      Dim nKind As Short
      Dim nMit As Short
      Dim nMe As Short
      Dim cTotal(3, 3) As Decimal
      Dim cTotalHead(3) As Decimal
      Dim cTotalKHead(3, 3) As Decimal
      Dim cTotalKHeadOne(3) As Decimal
      Dim iRow As Integer
      Dim sCode As String

      System.Array.Clear(cTotal, 0, cTotal.Length)

      With frmHead

         ' When gMoveWay(7) = 0, the walk goes upward from the last used row, so each 工種 heading
         ' (code starting with 6 and of 工種 length) receives the sum of the detail rows below it.
         ' Otherwise rows are walked downward, and named subtotal codes close the groups above
         ' them.
         If gMoveWay(7) = 0 Then
            For iRow = gSetPos(1) - 1 To ._GridHead_0.Rows.Fixed Step -1

               Select Case ThatsNullNum(._GridHead_0.Item(iRow, 2))
                  Case nCode1 To nCode2
                     sCode = ._GridHead_0.Item(iRow, 1)
                     If Left(sCode, 1) = "6" And Len(sCode) = Code桁数.工種 Then
                        ' All running sums are rounded per column with RoundHeadTotal before a
                        ' heading takes its value.
                        For nKind = 0 To 3
                           For nMit = 0 To 3
                              cTotal(nMit, nKind) = RoundHeadTotal(cTotal(nMit, nKind), nKind)
                              cTotalKHead(nMit, nKind) = RoundHeadTotal(cTotalKHead(nMit, nKind), nKind)
                           Next nMit
                           cTotalHead(nKind) = RoundHeadTotal(cTotalHead(nKind), nKind)
                           cTotalKHeadOne(nKind) = RoundHeadTotal(cTotalKHeadOne(nKind), nKind)
                        Next nKind
                        ' The last digit of the heading code is its level. A code ending in 2
                        ' receives cTotal(2, column) and clears levels 2 and 3, while levels 0 and
                        ' 1 keep growing for their own headings further up.
                        nMit = CType(Right(sCode, 1), Short)
                        ._GridHead_0.Item(iRow, 10) = "式"
                        For nKind = 0 To 3
                           ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nKind)) = 1
                           ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nKind)) = ""
                           ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind)) = cTotal(nMit, nKind)
                           For nMe = nMit To 3
                              cTotal(nMe, nKind) = 0
                           Next
                           ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUPrice1, nKind)) = ""
                           ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind)) = cTotalKHead(nMit, nKind)
                           For nMe = nMit To 3
                              cTotalKHead(nMe, nKind) = 0
                           Next
                        Next
                     Else
                        ' Detail rows add their Total to every level and to cTotalHead, and their
                        ' UUTotal to the matching K sums. cTotalHead is never reset, so it ends as
                        ' the grand total of all detail rows in range.
                        For nKind = 0 To 3
                           For nMit = 0 To 3
                              cTotal(nMit, nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind))
                              cTotalKHead(nMit, nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind))
                           Next nMit
                           cTotalHead(nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind))
                           cTotalKHeadOne(nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind))
                        Next nKind

                     End If

               End Select
            Next iRow
         Else
            For iRow = ._GridHead_0.Rows.Fixed To gSetPos(1) - 1

               Select Case ThatsNullNum(._GridHead_0.Item(iRow, 2))
                  Case nCode1 To nCode2
                     sCode = ._GridHead_0.Item(iRow, 1)

                     ' Subtotal rows first round all running sums; the next Select then decides
                     ' which level they read.
                     Select Case sCode
                        Case gtCriCodeRange.通常単価.小計1, gtCriCodeRange.通常単価.小計2 _
                           , gtCriCodeRange.通常単価.計1, gtCriCodeRange.通常単価.計2 _
                           , gtCriCodeRange.通常単価.合計, gtCriCodeRange.通常単価.総計
                           '小計の計算
                           For nKind = 0 To 3
                              For nMit = 0 To 3
                                 cTotal(nMit, nKind) = RoundHeadTotal(cTotal(nMit, nKind), nKind)
                                 cTotalKHead(nMit, nKind) = RoundHeadTotal(cTotalKHead(nMit, nKind), nKind)
                              Next nMit
                              cTotalHead(nKind) = RoundHeadTotal(cTotalHead(nKind), nKind)
                              cTotalKHeadOne(nKind) = RoundHeadTotal(cTotalKHeadOne(nKind), nKind)
                           Next nKind
                     End Select

                     Select Case sCode
                        ' Level map for the downward walk: 小計1 and 小計2 read level 3, 計1 and 計2
                        ' level 2, 合計 level 1 and 総計 level 0, each clearing its own and deeper
                        ' levels. Example: after details of 100 and 200, a 小計1 row shows 300 and
                        ' resets level 3, while a later 計1 still sees 300 at level 2 plus whatever
                        ' follows.
                        Case gtCriCodeRange.通常単価.小計1, gtCriCodeRange.通常単価.小計2
                           For nKind = 0 To 3
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind)) = cTotal(3, nKind)
                              For nMit = 3 To 3
                                 cTotal(nMit, nKind) = 0
                              Next nMit
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUPrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind)) = cTotalKHead(3, nKind)
                              For nMit = 3 To 3
                                 cTotalKHead(nMit, nKind) = 0
                              Next nMit
                           Next nKind
                           '計の計算
                        Case gtCriCodeRange.通常単価.計1, gtCriCodeRange.通常単価.計2
                           For nKind = 0 To 3
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind)) = cTotal(2, nKind)
                              For nMit = 2 To 3
                                 cTotal(nMit, nKind) = 0
                              Next nMit
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUPrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind)) = cTotalKHead(2, nKind)
                              For nMit = 2 To 3
                                 cTotalKHead(nMit, nKind) = 0
                              Next nMit
                           Next nKind
                           '合計の計算
                        Case gtCriCodeRange.通常単価.合計
                           For nKind = 0 To 3
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind)) = cTotal(1, nKind)
                              For nMit = 1 To 3
                                 cTotal(nMit, nKind) = 0
                              Next nMit
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUPrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind)) = cTotalKHead(1, nKind)
                              For nMit = 1 To 3
                                 cTotalKHead(nMit, nKind) = 0
                              Next nMit
                           Next nKind
                           '総計の計算
                        Case gtCriCodeRange.通常単価.総計
                           For nKind = 0 To 3
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind)) = cTotal(0, nKind)
                              For nMit = 0 To 3
                                 cTotal(nMit, nKind) = 0
                              Next nMit
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUPrice1, nKind)) = ""
                              ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind)) = cTotalKHead(0, nKind)
                              For nMit = 0 To 3
                                 cTotalKHead(nMit, nKind) = 0
                              Next nMit
                           Next nKind
                        Case Else
                           ' In the downward walk, a 工種 heading gets unit 式, quantity 1 and blank
                           ' amounts, and it is not added to any sum.
                           If Left(sCode, 1) = "6" And Len(sCode) = Code桁数.工種 Then
                              ._GridHead_0.Item(iRow, 10) = "式"
                              For nKind = 0 To 3
                                 ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, nKind)) = 1
                                 ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, nKind)) = ""
                                 ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind)) = ""
                                 ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUPrice1, nKind)) = ""
                                 ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind)) = ""
                              Next
                           Else
                              For nKind = 0 To 3
                                 For nMit = 0 To 3
                                    cTotal(nMit, nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind))
                                    cTotalKHead(nMit, nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind))
                                 Next nMit
                                 cTotalHead(nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, nKind))
                                 cTotalKHeadOne(nKind) += ._GridHead_1.Item(iRow * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, nKind))
                              Next nKind
                           End If
                     End Select
               End Select
            Next iRow
         End If

         ' The grand totals are rounded once more per column before being returned.
         For nKind = 0 To 3
            cTotalHead(nKind) = RoundHeadTotal(cTotalHead(nKind), nKind)
            cTotalKHeadOne(nKind) = RoundHeadTotal(cTotalKHeadOne(nKind), nKind)
         Next nKind

         ' bUnitPrice selects the UUTotal-based grand totals instead of the Total-based ones.
         If Not bUnitPrice Then
            cTotalA = cTotalHead(0)
            cTotalB = cTotalHead(1)
            cTotalC = cTotalHead(2)
            cTotalD = cTotalHead(3)
         Else
            cTotalA = cTotalKHeadOne(0)
            cTotalB = cTotalKHeadOne(1)
            cTotalC = cTotalKHeadOne(2)
            cTotalD = cTotalKHeadOne(3)
         End If

      End With
      '------------------------------------------------------
      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Shows the adjustment note in the eOut2 cell of column nMit on grid 2 (row lRow*2-1), only in
   ''' on-screen mode and only for a row other than 0. The cell is cleared first, so it ends blank
   ''' unless Used is True and 調整方法 is 1. In that case it reads 調整費 followed by the TenChaun text of
   ''' the amount.
   ''' </summary>
   Public Sub Write_金額訂正の調整費を書く(ByRef lRow As Integer _
      , ByRef nMit As Integer _
      , ByRef Used As Boolean _
      , ByVal 調整方法 As Integer _
      , ByRef 調整費 As Decimal _
      )
      On Error Resume Next

      If mnSumFlg <> 0 Then Exit Sub
      If lRow = 0 Then Exit Sub

      With frmHead._GridHead_2
         .Item(lRow * 2 - 1, GetColHead2(genumColHead2Index.eOut2, nMit)) = ""
         If Used = False Then Exit Sub

         Select Case 調整方法

            Case 0   '//調整しない
               Exit Sub
            Case 1   '//定額を（－）で書く
               .Item(lRow * 2 - 1, GetColHead2(genumColHead2Index.eOut2, nMit)) = "調整費 " _
                  & TenChaun(調整費)

            Case 2   '//比率を書く
               Exit Sub
         End Select
         '調整方法によって書くときと書かないときがある。
      End With

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   Public Sub ExpDispRtrn()
      On Error Resume Next

   End Sub

   ''' <summary>
   ''' Get_ReCode, Get_nEndRow and Get_nStartRow read the same logical value from
   ''' frmHead._GridHead_0 when mnSumFlg is 0, and from dlgExpRateTemp.GridWord otherwise. This lets
   ''' Write_消費税の表示 loop over either grid with one body. In the dialog grid, the ReCode is read by
   ''' column name rather than by index 2.
   ''' </summary>
   Public Function Get_ReCode(ByRef lRow As Integer) As String
      On Error Resume Next

      Select Case mnSumFlg

         Case 0
            Get_ReCode = frmHead._GridHead_0.Item(lRow, 2)
         Case Else
            Get_ReCode = dlgExpRateTemp.GridWord.Item(lRow, "ReCode")

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Function

   Public Function Get_nEndRow() As Short
      On Error Resume Next

      Select Case mnSumFlg

         Case 0
            Get_nEndRow = frmHead._GridHead_0.Rows.Count - 1
         Case Else
            Get_nEndRow = dlgExpRateTemp.GridWord.Rows.Count - 1

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Function

   Public Function Get_nStartRow() As Short
      On Error Resume Next

      Select Case mnSumFlg

         Case 0
            Get_nStartRow = frmHead._GridHead_0.Rows.Fixed
         Case Else
            Get_nStartRow = dlgExpRateTemp.GridWord.Rows.Fixed

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Function


   Public Sub GoExpCalc_合算(ByRef 合算金額() As Decimal, ByRef nMit As Short)
      On Error Resume Next

      ' The Select has only Case Else, so every geExp value goes to GoExpCalc_合算_その他.
      Select Case geExp

         Case Else
            GoExpCalc_合算_その他(合算金額, nMit)

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   Private Sub GoExpCalc_合算_その他(ByRef 合算金額() As Decimal _
      , ByRef nMit As Short _
      )
      On Error Resume Next

      Dim clsExp As ClassExp国交省等

      clsExp = New ClassExp国交省等

      Call GoExpCalc_合算_Detail(clsExp _
         , 合算金額 _
         , nMit _
         )

      clsExp = Nothing

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' cls is late-bound, so its members are resolved by name at run time. After recalculating on
   ''' cls, the direct cost for nMit is read once and used for each column processed. nMit = -1
   ''' processes columns 0 to 3; any other value processes just that column. Columns whose amount is
   ''' 0 stay 0, and the others are replaced by the value GoExpCalc2 finds with nType 1.
   ''' </summary>
   Private Sub GoExpCalc_合算_Detail(ByRef cls As Object _
      , ByRef 合算金額() As Decimal _
      , ByRef nMit As Short _
      )
      On Error Resume Next

      Dim cTotal As Decimal
      Dim i As Short
      Dim nStart As Short
      Dim nEnd As Short

      cls.SumFlg = mnSumFlg

      cls.GoExpCalc1()

      cls.Get_直接工事費の取得()
      cTotal = cls.直接工事費(nMit)

      Select Case nMit
         Case -1
            nStart = 0
            nEnd = 3
         Case Else
            nStart = nMit
            nEnd = nMit
      End Select

      For i = nStart To nEnd
         Select Case 合算金額(i)
            Case 0
               'skip
            Case Else
               合算金額(i) = GoExpCalc2(cls, 合算金額(i), i, cTotal, 1)
         End Select
      Next i

      If Err.Number <> 0 Then Err.Clear()

   End Sub


   '// For Sum_Temp_Order の金額訂正
   Public Sub GoExpCalc_金額訂正(ByRef 訂正金額 As Decimal _
      , ByRef nMit As Short _
      , ByRef n金額訂正の種類 As Short _
      , ByRef c直接工事費 As Decimal _
      )
      On Error Resume Next

      ' Only Case Else exists, so every geExp value goes to GoExpCalc_金額訂正_その他.
      Select Case geExp

         Case Else
            GoExpCalc_金額訂正_その他(訂正金額, nMit, n金額訂正の種類, c直接工事費)

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   Private Sub GoExpCalc_金額訂正_その他(ByRef 訂正金額 As Decimal _
      , ByRef nMit As Short _
      , ByRef n金額訂正の種類 As Short _
      , ByRef c直接工事費 As Decimal _
      )
      On Error Resume Next

      Dim clsExp As ClassExp国交省等

      clsExp = New ClassExp国交省等

      Call GoExpCalc_金額訂正_Detail(clsExp _
         , 訂正金額 _
         , nMit _
         , n金額訂正の種類 _
         , c直接工事費 _
         )

      clsExp = Nothing

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   '// For Sum_Temp_Order の金額訂正
   Private Sub GoExpCalc_金額訂正_Detail(ByRef cls As Object _
      , ByRef 訂正金額 As Decimal _
      , ByRef nMit As Short _
      , ByRef n金額訂正の種類 As Short _
      , ByRef c直接工事費 As Decimal _
      )
      ' Recalculates on cls, passing nMit only for eKoukyo, then adjusts according to the
      ' correction kind. Kind 2 refetches the direct cost and searches for a rate with GoExpCalc3,
      ' leaving 訂正金額 unchanged. Kinds 1 and 0 both replace 訂正金額 with the amount GoExpCalc2 finds
      ' using nType 0. Any other kind only recalculates.
      On Error Resume Next

      cls.SumFlg = mnSumFlg

      Select Case geExp

         Case genumExpDisp.eKoukyo
            cls.GoExpCalc1(nMit)
         Case Else
            cls.GoExpCalc1()

      End Select

      Select Case n金額訂正の種類

         Case 2
            '// 補正型
            cls.Get_直接工事費の取得()
            Call GoExpCalc3(cls, 訂正金額, nMit)


         Case 1
            '//エリア外比率
            訂正金額 = GoExpCalc2(cls, 訂正金額, nMit, c直接工事費, 0)

         Case 0
            '//定額型
            訂正金額 = GoExpCalc2(cls, 訂正金額, nMit, c直接工事費, 0)

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Hides (bValue True) or shows grid-0 row lRow together with its pair of rows 2*lRow-1 and
   ''' 2*lRow in grids 1 and 2, keeping the three grids aligned.
   ''' </summary>
   Public Sub View_経費項目の非表示(ByVal lRow As Integer, ByVal bValue As Boolean)
      On Error Resume Next

      With frmHead._GridHead_0
         .Rows(lRow).Visible = Not bValue
      End With

      With frmHead._GridHead_1
         .Rows(lRow * 2 - 1).Visible = Not bValue
         .Rows(lRow * 2 - 0).Visible = Not bValue
      End With

      With frmHead._GridHead_2
         .Rows(lRow * 2 - 1).Visible = Not bValue
         .Rows(lRow * 2 - 0).Visible = Not bValue
      End With

      If Err.Number <> 0 Then Err.Clear()

   End Sub


   ''' <summary>
   ''' Searches one decimal digit at a time, most significant first, for the value to put into
   ''' cls.直接工事費(nMit) so that cls.工事価格(nMit) equals c訂正金額 after Sum_Exp_Detail. The number of
   ''' digits comes from the text length of c訂正金額. cPrevCalc(0) holds the digits settled so far and
   ''' cPrevCalc(1) the price from the previous try. With nType 0, each try first applies the
   ''' ratio-drop step with cRev = trial / c直接工事費 (0 when the direct cost is 0), except for eDenki.
   ''' It also stores cRev in 補正額, except for eMinkan, the user types and eDenki.
   ''' </summary>
   Public Function GoExpCalc2(ByRef cls As Object _
      , ByRef c訂正金額 As Decimal _
      , ByRef nMit As Short _
      , ByRef c直接工事費 As Decimal _
      , ByRef nType As Short _
      ) As Decimal
      On Error Resume Next

      Dim cPrevCalc(1) As Decimal
      Dim lcCriGe As Decimal
      Dim cRev As Decimal
      Dim nPow As Short
      Dim i As Short
      Dim sStr As String

      '2重処理画面表示の為
      Select Case geExp
         Case genumExpDisp.eDenki
            'No Proc
         Case Else
            ' Both temporary saves run once, before any trial. eDenki skips the first, and
            ' eMinkan, the user types, eDenki and eKoukyo skip the second.
            cls.GoExpCalc2_金額訂正の積上の一時保存(nMit)

      End Select

      Select Case geExp
         Case genumExpDisp.eMinkan _
            , genumExpDisp.eUser1 To genumExpDisp.eUser5 _
            , genumExpDisp.eDenki _
            , genumExpDisp.eKoukyo
            'No Proc
         Case Else
            cls.GoExpCalc2_金額訂正の補正の一時保存(nMit)
      End Select

      cPrevCalc(0) = 0

      For nPow = Len(ThatsNull(c訂正金額)) - 1 To 0 Step -1

         cPrevCalc(1) = 0
         lcCriGe = 10 ^ nPow

         ' The trial is the settled prefix followed by 1 and nPow zeros. Example: with prefix 10
         ' and nPow = 2, "10" & "100" gives 10100. On the first pass the prefix is 0, so "0" &
         ' "10000" is read as 10000.
         lcCriGe = ThatsNullNum(cPrevCalc(0) & lcCriGe)

         If c直接工事費 = 0 Then
            cRev = 0
         Else
            cRev = lcCriGe / c直接工事費
         End If

         ' At most 94 tries are made per digit. Mid(sStr, Len(sStr) - nPow, 1) is the digit being
         ' tuned, and Left(sStr, Len(sStr) - nPow) is the prefix through it. Example: sStr =
         ' "11000" with nPow = 3 gives digit 1 (second character) and prefix "11".
         For i = 0 To 93

            Select Case nType

               Case 0
                  Select Case geExp

                     Case genumExpDisp.eDenki
                        'No Proc
                     Case Else
                        cls.GoExpCalc2_金額訂正の積上を一定比率で落とす(nMit, cRev)

                  End Select

            End Select

            cls.直接工事費(nMit) = lcCriGe

            '補正の場合
            Select Case nType
               Case 0
                  Select Case geExp
                     Case genumExpDisp.eMinkan _
                        , genumExpDisp.eUser1 To genumExpDisp.eUser5 _
                        , genumExpDisp.eDenki
                        'No Proc
                     Case Else
                        cls.補正額(nMit) = cRev
                  End Select
            End Select

            cls.Sum_Exp_Detail(nMit)

            sStr = lcCriGe

            Select Case cls.工事価格(nMit)
               ' Price still below the target. If the previous try was above it, or the digit is
               ' already 9, the prefix through this digit is settled and the search moves one
               ' place right. Otherwise the digit goes up by one, and cRev is recomputed for the
               ' next try.
               Case Is < c訂正金額
                  If cPrevCalc(1) > c訂正金額 Or Mid(sStr, Len(sStr) - nPow, 1) = 9 Then
                     cPrevCalc(0) = ThatsNullNum(Left(sStr, Len(sStr) - nPow))
                     Exit For
                  Else
                     lcCriGe = ThatsNullNum(Left(sStr, Len(sStr) - (nPow + 1)) _
                                          & CStr(CDbl(Mid(sStr, Len(sStr) - nPow, 1)) + 1) _
                                          & Right(sStr, nPow))
                     If c直接工事費 = 0 Then
                        cRev = 0
                     Else
                        cRev = lcCriGe / c直接工事費
                     End If
                  End If
               ' An exact match ends this digit and, through the check after the loop, the whole
               ' search.
               Case c訂正金額
                  Exit For
               ' Price above the target. The condition groups as (no prefix settled and prefix
               ' equal to 1) or (digit 0), and in that case the prefix minus one is settled;
               ' otherwise the digit goes down by one. Example with settled prefix 1 and nPow = 3:
               ' trial 11000 is too high, so the next trial is 10000. If that is too low, prefix
               ' 10 is settled by the branch above, and the next place starts at 10100.
               Case Else
                  If cPrevCalc(0) = 0 And Left(sStr, Len(sStr) - nPow) = 1 Or Mid(sStr, Len(sStr) - nPow, 1) = 0 Then
                     cPrevCalc(0) = (Left(sStr, Len(sStr) - (nPow + 1)) _
                        & Mid(sStr, Len(sStr) - nPow, 1)) - 1
                     Exit For

                  Else
                     lcCriGe = ThatsNullNum(Left(sStr, Len(sStr) - (nPow + 1)) _
                                          & CStr(CDbl(Mid(sStr, Len(sStr) - nPow, 1)) - 1) _
                                          & Right(sStr, nPow))
                     If c直接工事費 = 0 Then
                        cRev = 0
                     Else
                        cRev = lcCriGe / c直接工事費
                     End If
                  End If
            End Select

            ' Remembered so the next try can tell that the price crossed the target between two
            ' neighbouring digits.
            cPrevCalc(1) = cls.工事価格(nMit)
         Next i

         ' Stops the outer loop as soon as the last try hit the target exactly.
         Select Case c訂正金額
            Case cls.工事価格(nMit)
               Exit For
         End Select

      Next nPow

      ' The returned value is the last trial, which is the exact match when one was found, and
      ' otherwise the value of the final try.
      GoExpCalc2 = lcCriGe

      If Err.Number <> 0 Then Err.Clear()

   End Function

   ''' <summary>
   ''' Searches for the rate given to cls.GoExpCalc3_経費率を一定比率で落とす that brings cls.工事価格(nMit) to
   ''' c訂正金額, then saves through cls.Save_ExpData. Returns True after showing a message when no rate
   ''' fits, and False otherwise. The first loop finds the order of magnitude by trying 1000, 100,
   ''' 10 and so on down to 0.001, until the price is at or below the target.
   ''' </summary>
   Public Function GoExpCalc3(ByRef cls As Object, ByRef c訂正金額 As Decimal, ByRef nMit As Short) As Boolean
      On Error Resume Next

      Dim cRate As Decimal
      Dim cPrevCalc(1) As Decimal
      Dim nPow As Short
      Dim i As Short
      Dim nStartPow As Short

      cls.GoExpCalc3_経費率の一時保存(nMit)

      For nPow = 3 To -3 Step -1

         cPrevCalc(0) = 10 ^ nPow

         cls.GoExpCalc3_経費率を一定比率で落とす(nMit, cPrevCalc(0))

         '//合算型
         cls.Sum_Exp_Detail(nMit)
         ' If the price is already below the target at 1000, the loop stops at nPow = 3. A price
         ' equal to the target at 1000 also stops there through the next check, and both cases
         ' lead to the too-large message.
         If nPow = 3 Then
            Select Case cls.工事価格(nMit)
               Case Is < c訂正金額
                  Exit For
            End Select
         End If

         Select Case cls.工事価格(nMit)
            Case Is <= c訂正金額

               Exit For
         End Select

      Next nPow

      ' nPow = 3 means the largest try already reached the target. nPow = -4 means the loop ran
      ' through 0.001 without reaching it, because the For loop leaves its counter one step past
      ' the last value.
      Select Case nPow

         Case 3

            Call MsgBox("金額の訂正に失敗しました。金額が大きすぎます。" & vbCrLf & vbCrLf & "もう一度金額を確認して下さい。", MsgBoxStyle.Exclamation, "確認メッセージ")
            GoExpCalc3 = True
            Exit Function

         Case -4
            MsgBox("金額の訂正に失敗しました。金額が小さすぎます。" & vbCrLf & vbCrLf & "もう一度金額を確認して下さい。", MsgBoxStyle.Exclamation, "確認メッセージ")
            GoExpCalc3 = True
            Exit Function
      End Select

      ' Second phase: from the found magnitude down to the 0.0001 place, digits 9 down to 0 are
      ' tried. The first digit whose price falls below the target is added to cRate, and the
      ' search moves one place right. Example: if the price first reached the target at 10, the
      ' tens place tries 90, 80 and so on, then the ones place tries cRate + 9 and downward.
      nStartPow = nPow
      For nPow = nStartPow To -4 Step -1

         For i = 9 To 0 Step -1

            Select Case nPow

               Case 3
                  cPrevCalc(0) = 1000 * i

               Case 2
                  cPrevCalc(0) = 100 * i

               Case 1
                  cPrevCalc(0) = 10 * i

               Case 0
                  cPrevCalc(0) = 1 * i

               Case -1
                  cPrevCalc(0) = 0.1 * i

               Case -2
                  cPrevCalc(0) = 0.01 * i

               Case -3
                  cPrevCalc(0) = 0.001 * i

               Case -4
                  cPrevCalc(0) = 0.0001 * i

            End Select

            ' At the starting place, the trial is the digit value alone; later places add it to
            ' the rate built so far.
            Select Case nPow
               Case nStartPow
                  cPrevCalc(1) = cPrevCalc(0)
               Case Else
                  cPrevCalc(1) = cRate + cPrevCalc(0)
            End Select

            cls.GoExpCalc3_経費率を一定比率で落とす(nMit, cPrevCalc(1))

            cls.Sum_Exp_Detail(nMit)

            Select Case cls.工事価格(nMit)
               Case Is < c訂正金額
                  cRate = cRate + cPrevCalc(0)
                  Exit For
               Case c訂正金額
                  Exit For
            End Select

            ' A place where no digit drops below the target adds 0, since cPrevCalc(0) is 0 when i
            ' is 0.
            If i = 0 Then cRate = cRate + cPrevCalc(0)

         Next i

         ' Once the last try is at or above the target, the finer places are not tried.
         Select Case cls.工事価格(nMit)
            Case Is >= c訂正金額
               Exit For
         End Select

      Next nPow

      ' The save happens whether the search ended exactly or not; the two failure cases returned
      ' earlier without saving.
      Call cls.Save_ExpData()
      If Err.Number <> 0 Then Err.Clear()

   End Function

   ''' <summary>
   ''' Replaces every gclsDataHead record under HeadNo with one record per grid-0 row, from just
   ''' after the marker row up to gSetPos(1) - 1. ID is the grid row index, and 表示 records the row's
   ''' visibility. Field names and columns mirror ExpWordDisp.
   ''' </summary>
   Public Sub gSave_工種内訳書(ByRef HeadNo As Short)
      On Error Resume Next

      Dim i As Short
      Dim n As Short
      Dim k As Short
      Dim sCode As Integer

      gclsDataHead.DeleteHeadNo(HeadNo, -999999)

      With frmHead._GridHead_0
         k = -1
         ' The search for ReCode -1 starts at row 0. With no marker, saving starts at the first
         ' non-fixed row; with the marker at row 2, it starts at row 3.
         k = .FindRow(CStr(-1), 0, 2, True, True, False)

         Select Case k
            Case -1
               k = .Rows.Fixed
            Case Else
               k = k + 1
         End Select

      End With

      ' Rows that are not parent unit prices get fresh sequential codes from 50003 in row order,
      ' replacing whatever code the grid shows. Parent unit price rows (ReCode 1100 to 1998, 2100
      ' to 2998 or 3100 to 3998) keep their grid code.
      sCode = 50003

      For i = k To gSetPos(1) - 1
         gclsDataHead.Add()
         gclsDataHead.HeadNo = HeadNo
         gclsDataHead.ID = i

         With frmHead._GridHead_0

            gclsDataHead.表示 = .Rows(i).Visible

            Select Case ThatsNullNum(.Item(i, 2))
               Case 1100 To 1998, 2100 To 2998, 3100 To 3998
                  '親単価
                  gclsDataHead.Code = .Item(i, 1)
               Case Else
                  '経費の項目
                  gclsDataHead.Code = sCode
                  sCode = sCode + 1
            End Select

            gclsDataHead.ReCode = .Item(i, 2)
            gclsDataHead.NowCode = .Item(i, 3)
            gclsDataHead.NewReCode = GetGridCellUserData(frmHead._GridHead_0, i, 2)

            gclsDataHead.Level0 = .Item(i, 4)
            gclsDataHead.Level1 = .Item(i, 5)
            gclsDataHead.Level2 = .Item(i, 6)
            gclsDataHead.Level3 = .Item(i, 7)
            gclsDataHead.hName = .Item(i, 8)
            gclsDataHead.hStand = .Item(i, 9)
            gclsDataHead.hUnit = .Item(i, 10)

         End With

         With frmHead._GridHead_1
            For n = 0 To 3
               gclsDataHead.SetData("Quantity" & n + 1, .Item(i * 2 - 1, GetColHead1(genumColHead1Index.eQuant1, n)))
               gclsDataHead.SetData("Price" & n + 1, .Item(i * 2 - 1, GetColHead1(genumColHead1Index.ePrice1, n)))
               gclsDataHead.SetData("Total" & n + 1, .Item(i * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, n)))
               gclsDataHead.SetData("FPrice" & n + 1, .Item(i * 2 - 1, GetColHead1(genumColHead1Index.eFPrice1, n)))
               gclsDataHead.SetData("FTotal" & n + 1, .Item(i * 2 - 1, GetColHead1(genumColHead1Index.eFTotal1, n)))
               gclsDataHead.SetData("SPrice" & n + 1, .Item(i * 2 - 1, GetColHead1(genumColHead1Index.eSPrice1, n)))
               gclsDataHead.SetData("STotal" & n + 1, .Item(i * 2 - 1, GetColHead1(genumColHead1Index.eSTotal1, n)))
               gclsDataHead.SetData("ZPrice" & n + 1, .Item(i * 2 - 0, GetColHead1(genumColHead1Index.ePrice1, n)))
               gclsDataHead.SetData("ZTotal" & n + 1, .Item(i * 2 - 0, GetColHead1(genumColHead1Index.eTotal1, n)))
               gclsDataHead.SetData("KPrice" & n + 1, .Item(i * 2 - 0, GetColHead1(genumColHead1Index.eFPrice1, n)))
               gclsDataHead.SetData("KTotal" & n + 1, .Item(i * 2 - 0, GetColHead1(genumColHead1Index.eFTotal1, n)))
               gclsDataHead.SetData("UKPrice" & n + 1, .Item(i * 2 - 0, GetColHead1(genumColHead1Index.eUKPrice1, n)))
               gclsDataHead.SetData("UGPrice" & n + 1, .Item(i * 2 - 0, GetColHead1(genumColHead1Index.eUGPrice1, n)))
            Next

         End With

         With frmHead._GridHead_2
            gclsDataHead.Outline1 = .Item(i * 2 - 1, 3)
            gclsDataHead.Outline2 = .Item(i * 2 - 1, 4)
            gclsDataHead.Outline3 = .Item(i * 2 - 1, 5)
            gclsDataHead.Outline4 = .Item(i * 2 - 1, 6)
            gclsDataHead.Outline5 = .Item(i * 2 - 1, 7)
            gclsDataHead.Outline6 = .Item(i * 2 - 1, 8)
            gclsDataHead.Outline7 = .Item(i * 2 - 1, 9)
            gclsDataHead.Outline8 = .Item(i * 2 - 1, 10)
            gclsDataHead.hStand1 = .Item(i * 2 - 1, 11)
            gclsDataHead.hStand2 = .Item(i * 2 - 1, 12)
            gclsDataHead.UserCode = .Item(i * 2 - 1, 13)
            gclsDataHead.Reference = .Item(i * 2 - 1, 14)
            gclsDataHead.Makeday = .Item(i * 2 - 1, 15)
         End With
      Next

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   Public Sub Del_内訳書の経費()
      On Error Resume Next

   End Sub

   Public Sub Set_Grid経費の記載()
      On Error Resume Next

   End Sub

   ''' <summary>
   ''' Shows or hides the tax rows and fills the tax and total amounts for columns 0 to 3; ReCode
   ''' 4001 marks the tax row and 5000 the total row. With 消費税の表示 True, the 4001 row fills 消費税 and
   ''' the 5000 row uses it, so the 4001 row must come first; otherwise the 5000 row adds whatever
   ''' 消費税 held on entry. 工事費 is returned per column and, in on-screen mode, is also passed to
   ''' SetCoverPrice with kind 0.
   ''' </summary>
   Public Sub Write_消費税の表示(ByRef 消費税の表示 As Boolean _
      , ByRef 工事価格() As Decimal _
      , ByRef 工事費() As Decimal _
      , ByRef 消費税() As Decimal _
      )
      On Error Resume Next

      Dim i As Integer
      Dim n As Short

      If 消費税の表示 = False Then

         geOpt = genumOptMain.eKousyu

         Select Case mnSumFlg

            Case 0

               If mnSumFlg = 0 Then
                  ' Rows with ReCode 4001 to 5000 are hidden, and gSetPos(1) is moved past each
                  ' one. The loop ends at the 5000 row.
                  For i = Get_nStartRow() To Get_nEndRow()

                     Dim dReCode As Decimal
                     dReCode = ThatsNullNum(Get_ReCode(i))
                     If dReCode >= 4001 And dReCode <= 5000 Then
                        View_経費項目の非表示(i, True)
                        gSetPos(1) = i + 1
                        If Get_ReCode(i) = 5000 Then Exit For
                     End If
                  Next
               End If


               '-----------------------------------------------------
               geOpt = genumOptMain.eHead
               ' The local setting is compared case-insensitively with TRUE. When it is anything
               ' else, 工事費 equals 工事価格, and 消費税 is left as passed in.
               If UCase(GetLocalSettingStr("表紙", "税込表示", False)) <> "TRUE" Then
                  For n = 0 To 3
                     Call SetCoverPrice(1, 0, n)
                     工事費(n) = 工事価格(n)
                  Next
               Else
                  For n = 0 To 3
                     消費税(n) = CalcSyouhizei(工事価格(n), False)
                     Call SetCoverPrice(1, 消費税(n), n)
                     工事費(n) = 工事価格(n) + 消費税(n)
                  Next
               End If

               ' Both loops start at row 0 and match ReCode as text. The 4001 row, though hidden
               ' above, still receives the tax, and the 5000 row receives the price plus tax, both
               ' computed afresh with CalcSyouhizei.
               For i = 0 To frmHead._GridHead_0.Rows.Count - 1
                  If ThatsNull(frmHead._GridHead_0.Item(i, 2)) = "4001" Then
                     For n = 0 To 3
                        frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, n)) = CalcSyouhizei(工事価格(n), False)
                     Next
                  End If
               Next

               For i = 0 To frmHead._GridHead_0.Rows.Count - 1
                  If ThatsNull(frmHead._GridHead_0.Item(i, 2)) = "5000" Then
                     For n = 0 To 3
                        frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, n)) = CalcSyouhizei(工事価格(n), True)
                     Next
                  End If
               Next

         End Select


         '-----------------------------------------------------
      Else
         For i = Get_nStartRow() To Get_nEndRow()

            Dim dReCode As Decimal
            dReCode = ThatsNullNum(Get_ReCode(i))
            Select Case dReCode
               Case 4001
                  Select Case mnSumFlg
                     Case 0
                        Call View_経費項目の非表示(i, False)
                     Case Else

                  End Select
                  For n = 0 To 3

                     消費税(n) = CalcSyouhizei(工事価格(n), False)

                     Select Case mnSumFlg

                        Case 0

                           frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, n)) = 消費税(n)
                           frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, n)) = frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, n))
                           ' The rate is formatted with two decimals and right-aligned in six
                           ' characters before ％; a rate of 10 gives " 10.00％".
                           frmHead._GridHead_2.Item(i * 2 - 1, GetColHead2(genumColHead2Index.eOut2, n)) = Right("      " & VB6.Format(gcSyouhizei, "0.00"), 6) & "％"
                           Call SetCoverPrice(1, 消費税(n), n)

                        Case Else

                           ' Dialog columns are named with the column number itself, Total0 to
                           ' Total3 and Ritu0 to Ritu3, unlike the 1-based field names used for
                           ' gclsDataHead.
                           dlgExpRateTemp.GridWord.Item(i, "Total" & CType(n, Integer)) = 消費税(n)
                           dlgExpRateTemp.GridWord.Item(i, "Ritu" & CType(n, Integer)) = VB6.Format(gcSyouhizei, "0.00")

                     End Select

                  Next

               Case 5000
                  Select Case mnSumFlg
                     Case 0
                        Call View_経費項目の非表示(i, False)
                     Case Else

                  End Select
                  For n = 0 To 3

                     工事費(n) = 工事価格(n) + 消費税(n)

                     Select Case mnSumFlg

                        Case 0

                           frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, n)) = 工事費(n)
                           frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eUUTotal1, n)) = frmHead._GridHead_1.Item(i * 2 - 1, GetColHead1(genumColHead1Index.eTotal1, n))

                        Case Else

                           dlgExpRateTemp.GridWord.Item(i, "Total" & CType(n, Integer)) = 工事費(n)

                     End Select

                  Next

                  Select Case mnSumFlg

                     Case 0
                        ' In on-screen mode, gSetPos(1) ends just after the 5000 row.
                        gSetPos(1) = i + 1

                     Case Else

                  End Select

            End Select
         Next
      End If

      Select Case mnSumFlg

         Case 0
            For n = 0 To 3
               Call SetCoverPrice(0, 工事費(n), n)
            Next

         Case Else

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' In on-screen mode, and for any geExp other than eMinkan, blanks iData of the Cover rows in
   ''' gdsWork with ID 17 to 24, 52, 55, 58 or 61.
   ''' </summary>
   Private Sub Delete_Net()
      On Error Resume Next

      Select Case mnSumFlg

         Case 0

            If geExp <> genumExpDisp.eMinkan Then

               Dim DR() As DataRow
               Dim i As Integer

               DR = gdsWork.Tables("Cover").Select("(ID>=17 And ID<=24) OR (ID=52) OR (ID=55) OR (ID=58) OR (ID=61)")

               For i = 0 To DR.Length - 1
                  DR(i)("iData") = ""
               Next

            End If

      End Select

      If Err.Number <> 0 Then Err.Clear()

   End Sub

   Public Function SetCoverPrice(ByRef nKind As Short, ByRef cPrice As Decimal, ByRef nMit As Short) As String
      On Error Resume Next

      SetCoverPrice = ""

   End Function

   Public Sub ResetCoverPrice(ByRef nMit As Short)
      On Error Resume Next

   End Sub

   '必要なら、第二引数で読み方を変える。
   Public Function CalcSyouhizei(ByVal cTargetPrice As Decimal _
      , ByVal bPlusTargetPrice As Boolean _
      ) As Decimal
      ' Computes the tax on cTargetPrice at gcSyouhizei percent, rounded to a whole amount
      ' according to gnSyouhizeiRound: 1 rounds, 2 rounds up and any other value rounds down.
      ' Example at 10%: 12345 gives 1234.5, so 1234 when rounded down and 1235 when rounded up.
      ' With bPlusTargetPrice the base is added, giving 13579 in the round-down case.
      On Error Resume Next

      Dim cResult As Decimal

      Select Case gnSyouhizeiRound
         Case 1
            '四捨五入
            cResult = GW_Round(cTargetPrice * (gcSyouhizei / 100), 0)
         Case 2
            '切り上げ
            cResult = RoundUp(cTargetPrice * (gcSyouhizei / 100), 0)
         Case Else
            '端数切り捨て
            cResult = GW_RoundDown(cTargetPrice * (gcSyouhizei / 100), 0)
      End Select


      If bPlusTargetPrice Then
         cResult = cResult + cTargetPrice
      End If
      CalcSyouhizei = cResult

      If Err.Number <> 0 Then Err.Clear()
   End Function

   '消費税を外す際
   Public Function CalcSyouhizeiRemove(ByVal cTargetPrice As Decimal) As Decimal
      ' Recovers the pre-tax amount from a tax-inclusive one. The tax share cTargetPrice -
      ' cTargetPrice / (1 + rate/100) is rounded by the same gnSyouhizeiRound rule and then
      ' subtracted. Example at 10%: 11000 gives a share of 1000 and a result of 10000.
      On Error Resume Next

      Dim cNoTax As Decimal

      'NoTax = 消費税額引き算前の金額 - (消費税額引き算前の金額 / ((消費税率 / 100)+1))
      cNoTax = (cTargetPrice - (cTargetPrice / (gcSyouhizei / 100 + 1)))

      '各種設定の処理に応じて内部処理を切り替える。
      Select Case gnSyouhizeiRound
         Case 1
            cNoTax = GW_Round(cNoTax, 0)
         Case 2
            cNoTax = RoundUp(cNoTax, 0)
         Case Else
            cNoTax = GW_RoundDown(cNoTax, 0)
      End Select

      CalcSyouhizeiRemove = cTargetPrice - cNoTax


      Dim cTrial As Decimal

      ' Check by adding tax back with CalcSyouhizei. If that overshoots the input, the result is
      ' lowered by 1, and only one such step is taken. For 11000 the check gives 11000, which is
      ' not above the input, so 10000 stands.
      cTrial = CalcSyouhizei(CalcSyouhizeiRemove, True)
      If cTrial > cTargetPrice Then
         CalcSyouhizeiRemove = CalcSyouhizeiRemove - 1
      End If

      If Err.Number <> 0 Then Err.Clear()

   End Function

   '直接工事費の中で、機器単価表(UsedArry)を使っていれば、使っている分だけここでプラスする。
   Public Sub CalcTotalKikiAndProv(ByRef cTotal() As Decimal)
      ' Collects the codes of gclsDataUsedCris records flagged both CheckProvide and CheckKiki,
      ' totals them with CalcTotalPriceOneCri on SUsedPrice, and adds the per-column head totals
      ' to cTotal(0..3). cTotal is added to, not reset, so the caller supplies the starting
      ' values.
      On Error Resume Next

      Dim cTotalPriceHead(3) As Decimal
      Dim cTotalPriceKHead(3) As Decimal

      Dim nCount As Integer
      Dim i As Short
      Dim sCodes(0) As String

      '单価表记录的代价を拾う。
      gclsDataUsedCris.RemainPos()
      gclsDataUsedCris.MoveFirst()
      Do While Not gclsDataUsedCris.EOF
         If gclsDataUsedCris.CheckProvide = True _
         And gclsDataUsedCris.CheckKiki = True Then
            '机器使用代价本による代価を拾うが、この場合的中か失格していないことが前提。
            nCount += 1
            ' sCodes grows by one per match with ReDim Preserve, and nCount tracks its length. The
            ' totals step runs only when at least one code matched.
            ReDim Preserve sCodes(nCount - 1)
            sCodes(nCount - 1) = gclsDataUsedCris.Code
         End If
         gclsDataUsedCris.MoveNext()
      Loop
      ' Restores the position saved before the scan, so the caller's position in gclsDataUsedCris
      ' is unchanged.
      gclsDataUsedCris.ResumePos()

      If nCount > 0 Then
         CalcTotalPriceOneCri(sCodes, cTotalPriceHead, cTotalPriceKHead, "SUsedPrice")

         For i = 0 To 3
            cTotal(i) += cTotalPriceHead(i)
         Next i
      End If

      If Err.Number <> 0 Then Err.Clear()
   End Sub

   ''' <summary>
   ''' Same scan as CalcTotalKikiAndProv, but for CheckGenka records priced on UsedPrice, and adding
   ''' only the head totals. This scan does not save and restore the position, so gclsDataUsedCris
   ''' is left at its end.
   ''' </summary>
   Public Sub CalcTotalKeihiHoseiGenka(ByRef cTotal() As Decimal)
      On Error Resume Next

      Dim cTotalPriceHead(3) As Decimal
      Dim cTotalPriceKHead(3) As Decimal

      Dim nCount As Long
      Dim i As Integer
      Dim sCodes(0) As String

      '单価表记录的代价を拾う。
      gclsDataUsedCris.MoveFirst()
      Do While Not gclsDataUsedCris.EOF
         If gclsDataUsedCris.CheckGenka = True Then
            '   販売費及び一般管理費 estate as 事務所費等
            nCount += 1
            ReDim Preserve sCodes(nCount - 1)
            sCodes(nCount - 1) = gclsDataUsedCris.Code
         End If
         gclsDataUsedCris.MoveNext()
      Loop

      If nCount > 0 Then
         CalcTotalPriceOneCri(sCodes, cTotalPriceHead, cTotalPriceKHead, "UsedPrice")

         For i = 0 To 3
            cTotal(i) += cTotalPriceHead(i)
         Next i
      End If

      If Err.Number <> 0 Then Err.Clear()
   End Sub


   ''' <summary>
   ''' Same scan for CheckGijyutu records on UsedPrice. The head totals are added to cTotal and the
   ''' K totals to cTotalKHead, and the record position is left at the end.
   ''' </summary>
   Public Sub CalcTotalKeihiHoseiGijyutu(ByRef cTotal() As Decimal, ByRef cTotalKHead() As Decimal)
      On Error Resume Next

      Dim cTotalPriceHead(3) As Decimal
      Dim cTotalPriceKHead(3) As Decimal

      Dim nCount As Long
      Dim i As Integer
      Dim sCodes(0) As String

      '单価表记录的代价を拾う。
      gclsDataUsedCris.MoveFirst()
      Do While Not gclsDataUsedCris.EOF
         If gclsDataUsedCris.CheckGijyutu = True Then
            '   販売費及び一般管理費 estate as 事務所費等
            nCount += 1
            ReDim Preserve sCodes(nCount - 1)
            sCodes(nCount - 1) = gclsDataUsedCris.Code
         End If
         gclsDataUsedCris.MoveNext()
      Loop

      If nCount > 0 Then
         CalcTotalPriceOneCri(sCodes, cTotalPriceHead, cTotalPriceKHead, "UsedPrice")

         For i = 0 To 3
            cTotal(i) += cTotalPriceHead(i)
            cTotalKHead(i) += cTotalPriceKHead(i)
         Next i
      End If

      If Err.Number <> 0 Then Err.Clear()
   End Sub


   '機器使用代価本による代価
   Public Sub CalcTotalKeihiHoseiScrap(ByRef cTotal() As Decimal, ByRef cTotalKHead() As Decimal)
      ' Same scan for CheckScrap records on UsedPrice, adding head totals to cTotal and K totals
      ' to cTotalKHead.
      On Error Resume Next

      Dim cTotalPriceHead(3) As Decimal
      Dim cTotalPriceKHead(3) As Decimal

      Dim nCount As Long
      Dim i As Integer
      Dim sCodes(0) As String

      '单価表记录的代价を拾う。
      gclsDataUsedCris.MoveFirst()
      Do While Not gclsDataUsedCris.EOF
         If gclsDataUsedCris.CheckScrap = True Then
            '   販売費及び一般管理費 estate as 事務所費等
            nCount += 1
            ReDim Preserve sCodes(nCount - 1)
            sCodes(nCount - 1) = gclsDataUsedCris.Code
         End If
         gclsDataUsedCris.MoveNext()
      Loop

      If nCount > 0 Then
         CalcTotalPriceOneCri(sCodes, cTotalPriceHead, cTotalPriceKHead, "UsedPrice")

         For i = 0 To 3
            cTotal(i) += cTotalPriceHead(i)
            cTotalKHead(i) += cTotalPriceKHead(i)
         Next i
      End If

      If Err.Number <> 0 Then Err.Clear()
   End Sub

   ''' <summary>
   ''' Same scan for CheckKanzai records, adding the UsedPrice head totals and then the SUsedPrice
   ''' head totals to cTotal.
   ''' </summary>
   Public Sub CalcTotalKeihiHoseiKanzai(ByRef cTotal() As Decimal)
      On Error Resume Next

      Dim cTotalPriceHead(3) As Decimal
      Dim cTotalPriceKHead(3) As Decimal

      Dim nCount As Long
      Dim i As Integer
      Dim sCodes(0) As String

      '单価表记录的代价を拾う。
      gclsDataUsedCris.MoveFirst()
      Do While Not gclsDataUsedCris.EOF
         If gclsDataUsedCris.CheckKanzai = True Then
            '   販売費及び一般管理費 estate as 事務所費等
            nCount += 1
            ReDim Preserve sCodes(nCount - 1)
            sCodes(nCount - 1) = gclsDataUsedCris.Code
         End If
         gclsDataUsedCris.MoveNext()
      Loop

      If nCount > 0 Then
         CalcTotalPriceOneCri(sCodes, cTotalPriceHead, cTotalPriceKHead, "UsedPrice")

         For i = 0 To 3
            cTotal(i) += cTotalPriceHead(i)
         Next i

         CalcTotalPriceOneCri(sCodes, cTotalPriceHead, cTotalPriceKHead, "SUsedPrice")

         For i = 0 To 3
            cTotal(i) += cTotalPriceHead(i)
         Next i

      End If

      ' Every column of cTotal is then halved and cut to a whole number with Int, whether or not
      ' any code matched, so the whole incoming total is halved. For example, 1001 gives 500 and
      ' -3 gives -2, since Int rounds toward negative infinity.
      For i = 0 To 3
         cTotal(i) = Int(cTotal(i) / 2)
      Next i

      If Err.Number <> 0 Then Err.Clear()
   End Sub

   Private Sub CalcTotalPriceOneCri(ByVal sCodes() As String, ByVal cTotalHead() As Decimal, ByVal cTotalKHead() As Decimal, ByVal sPriceFieldName As String)


      On Error Resume Next
   End Sub

   Private Sub CalcTotalPriceOneCriValCalc(ByRef tConstVal() As mtConstEst)
      On Error Resume Next

      Exit Sub
   End Sub

   Private Sub CalcTotalPriceOneCriHead(ByRef cTotal() As Decimal, ByRef tConstVal() As mtConstEst)
      On Error Resume Next

      Exit Sub

   End Sub

   ''' <summary>
   ''' For each entry, finds every grid-0 row that carries its parent code and adds Int(row quantity
   ''' x entry total) to cTotal per column. An array passed ByVal still refers to the caller's
   ''' array, so the additions are visible to the caller.
   ''' </summary>
   Private Sub CalcTotalPriceOneCriKHead(ByVal cTotal() As Decimal, ByRef tConstVal() As mtConstEst)
      On Error Resume Next

      Dim cUnitQuant As Decimal
      Dim i As Integer
      Dim lRow As Integer
      Dim nChk As Integer
      Dim nKind As Integer
      Dim sCode As String


      '単価表の使用本数
      For i = 0 To UBound(tConstVal)

         sCode = tConstVal(i).sParentCode

         ' Codes at least Code桁数.代価表.Start long are matched against column 3, shorter ones against
         ' column 1, and an empty code is skipped.
         Select Case Len(sCode)
            Case Is >= Code桁数.代価表.Start
               nChk = 3
            Case 0
               nChk = -1
            Case Else
               nChk = 1
         End Select

         If nChk > -1 Then
            With frmHead._GridHead_0
               lRow = .FindRow(sCode, 0, nChk, True, True, False)
               ' FindRow is repeated from lRow + 1, so each matching row counts once. It returns
               ' -1 when no further row matches, which ends the loop.
               Do While lRow > -1
                  For nKind = 0 To 3
                     cUnitQuant = ThatsNullNum(mdlMe.RoundQuantity(frmHead._GridHead_1.Item(lRow * 2 - 1, mdlMe.GetColHead1(mdlMe.genumColHead1Index.eQuant1, nKind))))
                     ' The quantity is first rounded with RoundQuantity, and the product is then
                     ' cut with Int. Example: quantity 2.5 and total 1003 give 2507.5, which is
                     ' added as 2507.
                     cTotal(nKind) += Int(cUnitQuant * tConstVal(i).cTotal(nKind))
                  Next
                  lRow = .FindRow(sCode, lRow + 1, nChk, True, True, False)
               Loop
            End With
         End If
      Next
      If Err.Number <> 0 Then Err.Clear()

   End Sub

   ''' <summary>
   ''' Stores cTotalHosei(0..3) into gclsDataExp under the key (-1, lMdl, lSml, column). A missing
   ''' record is added with Result and Total both set. An existing record always gets the new Total,
   ''' while its Result is replaced only when its Move value is 0.
   ''' </summary>
   Public Sub SaveWorkDbExpHoseiPrice(ByVal lMdl As Long, ByVal lSml As Long, ByVal cTotalHosei() As Decimal)
      On Error Resume Next

      Dim i As Long


      For i = 0 To 3
         If gclsDataExp.FindFirst(-1, lMdl, lSml, i, 0) = False Then
            Call gclsDataExp.Add(-1, lMdl, lSml, i)
            gclsDataExp.Result = cTotalHosei(i)
            gclsDataExp.Total = cTotalHosei(i)
         Else
            If gclsDataExp.Move = 0 Then gclsDataExp.Result = cTotalHosei(i)
            gclsDataExp.Total = cTotalHosei(i)
         End If
      Next

      If Err.Number <> 0 Then Err.Clear()
   End Sub


   '       Call Save_ExpDataに移行
   Public Sub SaveWorkDbExpHoseiAPrice(ByVal clsDataExp As classDataExp, ByVal lMdl As Long, ByVal lSml As Long, ByVal nMit As Integer, ByVal cATotalHosei As Decimal)
      ' Single-column form of SaveWorkDbExpHoseiPrice, working on the given classDataExp instead
      ' of gclsDataExp, with the same add-or-update rule for Result and Total.
      On Error Resume Next


      If clsDataExp.FindFirst(-1, lMdl, lSml, nMit, 0) = False Then
         Call clsDataExp.Add(-1, lMdl, lSml, nMit)
         clsDataExp.Result = cATotalHosei
         clsDataExp.Total = cATotalHosei
      Else
         If clsDataExp.Move = 0 Then clsDataExp.Result = cATotalHosei
         clsDataExp.Total = cATotalHosei
      End If

      If Err.Number <> 0 Then Err.Clear()
   End Sub

   ''' <summary>
   ''' Rounds cPrice at digit position lRoundPos: kind 0 rounds down, 1 uses Round, 2 rounds up and
   ''' any other kind rounds down. An error during rounding makes the result 0 rather than a partial
   ''' value.
   ''' </summary>
   Public Function RoundExpPrice(ByVal cPrice As Decimal, ByVal lRoundPos As Integer, ByVal lRoundKind As Integer) As Decimal
      On Error Resume Next
      RoundExpPrice = 0
      Select Case lRoundKind
         Case 0 '切捨
            RoundExpPrice = GW_RoundDown(CDec(cPrice), CInt(lRoundPos))
         Case 1 '四捨五入
            RoundExpPrice = Round(CDec(cPrice), CInt(lRoundPos))
         Case 2 '切上
            RoundExpPrice = RoundUp(CDec(cPrice), CInt(lRoundPos))
         Case Else
            RoundExpPrice = GW_RoundDown(CDec(cPrice), CInt(lRoundPos))
      End Select

      If Err.Number <> 0 Then
         RoundExpPrice = 0
         Err.Clear()
      End If
   End Function

End Module

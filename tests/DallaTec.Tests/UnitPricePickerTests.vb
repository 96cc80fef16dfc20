Imports C1.Win.C1FlexGrid
Imports DallaTec
Imports Xunit
Imports H = DallaTec.Tests.Host

' 単価ウィンドウ（formIntoCri）を、利用者と同じく特殊代価の単価グリッドのダブルクリックから開く。
Public Class UnitPricePickerTests

    Private Const SPE As String = "010000000001"     'アスファルト舗装工
    Private Const VAL As String = "01000000000000001"

    ''' <summary>特殊代価の単価グリッドの 1 行目をダブルクリックする手順（単価ウィンドウが閉じるまで戻らない）。</summary>
    Private Function OpenPicker() As H.Step
        ' The picker opens from row 1 of grid 8 on sheet 1. mbPicked is set only after DoubleClick
        ' returns; xUnit makes a new instance for each test, so the flag starts False every time.
        Return H.Wait(Function() H.Sheet(1) IsNot Nothing,
                      Sub()
                          DoubleClick(H.Ctl(Of C1FlexGrid)(H.Sheet(1), 8), 1)
                          mbPicked = True
                      End Sub)
    End Function

    ''' <summary>OpenPicker のダブルクリックが戻った（単価ウィンドウの ShowDialog から戻り、選んだ単価がグリッドに書かれた）。</summary>
    Private mbPicked As Boolean

    Private Shared Function Picker() As Form
        ' The form is matched by type name and visibility, so a hidden or closed picker gives
        ' Nothing.
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "formIntoCri")
    End Function

    Private Shared Function Codes(ByVal grid As C1FlexGrid) As String
        ' Data rows start after the fixed rows, and rows that are hidden or have an empty CODE are
        ' skipped. Each kept row gives CODE:PRICE, joined by commas. Because PRICE carries its own
        ' thousands comma, two rows read like "0101010010:12,000,0101010020:3,500".
        Return String.Join(",", Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).Where(Function(r) grid.Rows(r).Visible AndAlso Len(grid(r, "CODE")) > 0).Select(Function(r) grid(r, "CODE") & ":" & grid(r, "PRICE")))
    End Function

    ''' <summary>
    ''' 単価ウィンドウの OK の後、特殊代価の OK を押す手順。グリッドの 1 行目を読んでおく。
    ''' Mono は OK の FormClosed で単価ウィンドウを OpenForms から外すが、その ShowDialog はまだメッセージを回していて、
    ''' 特殊代価がグリッドに書くのは ShowDialog から戻った後。だから Picker() Is Nothing ではなく、ダブルクリックが戻るのを待つ。
    ''' </summary>
    Private Function SheetOK(ByVal got As Dictionary(Of String, String)) As H.Step
        ' Waiting on mbPicked rather than on the picker closing makes sure the chosen item is
        ' already in the grid when row 1 is read.
        Return H.Wait(Function() mbPicked AndAlso H.Sheet(1) IsNot Nothing,
                      Sub()
                          Dim grid As C1FlexGrid = H.Ctl(Of C1FlexGrid)(H.Sheet(1), 8)
                          ' Row 1 is the row that was double-clicked, so this records what the
                          ' picker wrote there.
                          got("grid") = grid(1, "CODE") & ":" & grid(1, "STAND")
                          H.Named(H.Sheet(1), "cmdOK").PerformClick()
                      End Sub)
    End Function

    <Fact>
    Sub KindTree_PrefecturePrice_TreePrices_AndOKReturnTheItemToTheGrid()
        Dim host As New H
        Dim got As New Dictionary(Of String, String)
        ' The steps run in order: open the picker, work in it, then confirm the sheet.
        Dim sCode As String = host.ShowForm(SPE, VAL, "", OpenPicker(),
            H.Wait(Function() Picker() IsNot Nothing,
                   Sub()
                       Dim f As Form = Picker()
                       Dim g0 As C1FlexGrid = Find(Of C1FlexGrid)(f, "gridCriGroup0"), g3 As C1FlexGrid = Find(Of C1FlexGrid)(f, "gridCriGroup3")
                       Dim list As C1FlexGrid = Find(Of C1FlexGrid)(f, "gridCriList")
                       ' For each of the four group grids, the last column of its current row is
                       ' taken and joined with "/". This gives the tree path the picker opened at
                       ' for row 1's item, followed by the list shown under it.
                       got("jump") = String.Join("/", {g0, Find(Of C1FlexGrid)(f, "gridCriGroup1"), Find(Of C1FlexGrid)(f, "gridCriGroup2"), g3}.Select(Function(g) g(g.Row, g.Cols.Count - 1))) & " " & Codes(list)
                       ' Moving a group grid's current row refills the list, so each Codes call
                       ' reads the list for the new choice.
                       g0.Row = 9                                   '樹木単価（造園）: 高木 → ケヤキ
                       got("wood") = Codes(list)
                       ' With group 0 on row 2 and group 3 on row 2, the list holds both the
                       ' ordinary code priced 120 and its prefecture variant priced 125.
                       g0.Row = 2 : g3.Row = 2                      '材料単価 → 乳剤（県単価つき）
                       got("ken") = Codes(list)
                       ' Selecting list row 2, the prefecture item, fills lblKenCode before OK
                       ' sends that item back.
                       list.Row = 2
                       got("label") = Find(Of Label)(f, "lblKenCode").Text
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub),
            SheetOK(got))

        Assert.Equal("材料単価/舗装材料/アスファルト・路盤材/混合物・路盤材 0101010010:12,000,0101010020:3,500", got("jump"))
        Assert.Equal("1405010010:15,000,1405010020:21,000", got("wood"))
        Assert.Equal("0101010030:120,01010100300001:125", got("ken"))
        Assert.Equal("県コード ： OITA-0301", got("label"))
        Assert.Equal("01010100300001:PK-3（県単価）", got("grid"))
        ' The prefecture code reaches the returned code, and UsedCri stores its price of 125 as
        ' UsedPrice1.
        Assert.Contains("01010100300001", sCode)
        Assert.Equal(125D, host.UsedCri.Select("Code='01010100300001'")(0)("UsedPrice1"))
    End Sub

    <Fact>
    Sub FindWithTwoTerms_AndOr_KeepsTheHistoryInWork()
        Dim host As New H
        Dim got As New Dictionary(Of String, String)
        host.ShowForm(SPE, VAL, "", OpenPicker(),
            H.Wait(Function() Picker() IsNot Nothing,
                   Sub()
                       Dim f As Form = Picker()
                       Dim grid As C1FlexGrid = Find(Of C1FlexGrid)(f, "gridFind")
                       ' Tab 1 is the search page. cboCase index 1 joins the two terms with AND,
                       ' and index 0 with OR.
                       Find(Of TabControl)(f, "tabPage").SelectedIndex = 1      '検索
                       Find(Of ComboBox)(f, "cboFind0").Text = "PK"
                       Find(Of ComboBox)(f, "cboCase").SelectedIndex = 1        'AND
                       Find(Of ComboBox)(f, "cboFind1").Text = "県"
                       Find(Of Button)(f, "cmdFind0").PerformClick()
                       ' With AND, only the item matching both PK and 県 is found. With OR and RC,
                       ' three items match, which lblHelp also reports.
                       got("and") = Codes(grid)
                       Find(Of ComboBox)(f, "cboCase").SelectedIndex = 0        'OR
                       Find(Of ComboBox)(f, "cboFind1").Text = "RC"
                       Find(Of Button)(f, "cmdFind0").PerformClick()
                       got("or") = Codes(grid)
                       got("help") = Find(Of Label)(f, "lblHelp").Text
                       ' First throws if 0101010020 is not among the results.
                       grid.Row = Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).First(Function(r) grid(r, "CODE") = "0101010020")
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub),
            SheetOK(got))

        Assert.Equal("01010100300001:125", got("and"))
        Assert.Equal("0101010020:3,500,0101010030:120,01010100300001:125", got("or"))
        Assert.Equal("検索結果: 3 件", got("help"))
        Assert.Equal("0101010020:RC-40", got("grid"))
        ' The entered terms are kept in the work database's _Public table, one per ID above 800.
        Assert.Equal({"851:PK", "901:RC", "902:県"}, host.Rows("LpWork", "SELECT ID, LclStr1 FROM _Public WHERE ID>800 ORDER BY ID").Cast(Of DataRow)().Select(Function(r) r("ID") & ":" & r("LclStr1")))
    End Sub

    <Fact>
    Sub MyItems_OnlyForStaff_CopyACell_AndOK()
        Dim host As New H(bStaff:=True)
        ' The two rows added to UsedCri, one labour and one material, are what the made-items page
        ' lists.
        host.UsedCri.Rows.Add("8100000010", "普通作業員", "", "人", 20500D)
        host.UsedCri.Rows.Add("985000000001", "カラー骨材", "赤", "kg", 320D)
        Dim got As New Dictionary(Of String, String)
        host.ShowForm(SPE, VAL, "", OpenPicker(),
            H.Wait(Function() Picker() IsNot Nothing,
                   Sub()
                       Dim f As Form = Picker()
                       Dim grid As C1FlexGrid = Find(Of C1FlexGrid)(f, "gridMade")
                       Find(Of TabControl)(f, "tabPage").SelectedIndex = 2      '作成済（マイ商品）
                       got("labour") = Codes(grid)
                       Find(Of RadioButton)(f, "optMade2").Checked = True       '資材
                       got("material") = Codes(grid)
                       ' The current column is set to NAME so that Ctrl+C copies that cell's text.
                       ' Only KeyDown is sent.
                       grid.Col = grid.Cols("NAME").Index
                       KeyDown(grid, Keys.C Or Keys.Control)
                       got("clip") = Clipboard.GetText()
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub),
            SheetOK(got))

        Assert.Equal("8100000010:20,500", got("labour"))
        Assert.Equal("985000000001:320", got("material"))
        Assert.Equal("カラー骨材", got("clip"))
        ' After OK, row 1 of the sheet grid shows the material's code and its spec, 赤.
        Assert.Equal("985000000001:赤", got("grid"))
    End Sub

End Class

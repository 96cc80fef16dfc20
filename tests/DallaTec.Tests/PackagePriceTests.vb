Imports C1.Win.C1FlexGrid
Imports DallaTec
Imports Xunit
Imports H = DallaTec.Tests.Host

' 施工パッケージ型（特殊代価コードが "P" で始まる）を、親アプリと同じく clsSpecialB.ShowForm から動かす。
Public Class PackagePriceTests

    Private Const VAL As String = "01000000000000003"     '舗装版切断

    <Fact>
    Sub PackageOK_CascadesTheInputsAndWritesValHistoryUsedCri()
        Dim host As New H
        Dim sCascade As String = "", bAdd As Boolean
        ' The one step waits for the package window, does all its reading and input, and then
        ' clicks OK.
        Dim sCode As String = host.ShowForm("P1", VAL, "",
            H.Wait(Function() Shown(Of formPackageSpe)() IsNot Nothing,
                   Sub()
                       Dim f As Form = Shown(Of formPackageSpe)()
                       Dim opt As userOptionBox = All(Of userOptionBox)(f)(0)
                       Dim grids As List(Of C1FlexGrid) = All(Of C1FlexGrid)(f)
                       opt.ListIndex = 1       'ワイヤーソー: 切断厚・ブレード（"-" で使えない）・機械・標準単価が変わる
                       ' The label text "2,500円/m" carries its own comma, so the expected string
                       ' below has five comma-separated parts for four values.
                       sCascade = String.Join(",", All(Of TextBox)(f)(0).Text, grids(0).Enabled, grids(1)(1, "CODE"), All(Of Label)(f).First(Function(l) l.Text.EndsWith("円/m")).Text)
                       opt.ListIndex = 0       'カッター
                       All(Of TextBox)(f)(0).Text = "12.5"
                       grids(0).Row = 2        'ブレード 径 400mm
                       grids(1).Row = 1        'コンクリートカッタ
                       bAdd = All(Of CheckBox)(f).Single(Function(c) c.Text = "計上する").Checked
                       H.Named(f, "cmdOK").PerformClick()
                   End Sub))

        Assert.Equal("20,False,8200000030,2,500円/m", sCascade)
        Assert.True(bAdd)
        ' The parts add up to 17+5+14+14+14+51+5 = 120 characters, the code length that the cancel
        ' tests count with LENGTH(Code)=120.
        Assert.Equal(VAL & "00101" & "00000000125000" & "01030000200000" & "82000000200000" & New String("0"c, 51) & "00001", sCode)
        Dim head As DataRow = host.Rows("LpVal", "SELECT * FROM Val010 WHERE Code='" & sCode & "'")(0)
        Assert.Equal({"舗装版切断", "ｱｽﾌｧﾙﾄ舗装 ｶｯﾀｰ 12.5cm 径 400mm 湿式 30cm"}, {head("vName"), head("vStand")})
        Dim lines = host.Rows("LpVal", "SELECT Code, PackageStandardCode FROM Val010s WHERE ValCode='" & sCode & "' ORDER BY ID").Cast(Of DataRow)()
        Assert.Equal({"0000000101", "0000000102", "0000000103", "0000000104", "0103000020", "8200000020", "8100000010001"}, lines.Select(Function(r) CStr(r("Code"))))
        Assert.Equal("PACKAGE", host.Rows("LpVal", "SELECT History FROM SpeHistory WHERE Special='P1' AND Code='" & sCode & "'")(0)(0))
        Dim used As DataRow = host.UsedCri.Rows.Cast(Of DataRow)().Single()
        ' The price is compared as the text of a Decimal, so the test does not depend on the boxed
        ' type the column returns.
        Assert.Equal({"8100000010001", "切断厚12.5cm", "25000"}, {used("Code"), used("cStand"), CStr(CDec(used("UsedPrice1")))})
    End Sub

    <Fact>
    Sub PackageWithOneComboOfOneItem_SkipsTheWindow()
        Dim host As New H
        ' No steps are given, so the test relies on no window appearing. If one did, the Host's
        ' 30-second timeout would hide it and ShowForm would throw.
        Dim sCode As String = host.ShowForm("P2", "01000000000000004", "")

        Assert.StartsWith("01000000000000004" & "00101", sCode)
        Assert.Equal("ｳｫｰﾀｰｼﾞｪｯﾄ", host.Rows("LpVal", "SELECT vStand FROM Val010 WHERE Code='" & sCode & "'")(0)(0))
    End Sub

    <Fact>
    Sub PackageCancel_ReturnsMinus2AndWritesNothing()
        Dim host As New H
        Dim sCode As String = host.ShowForm("P1", VAL, "", H.Wait(Function() Shown(Of formPackageSpe)() IsNot Nothing, Sub() H.Named(Shown(Of formPackageSpe)(), "cmdCancel").PerformClick()))

        Assert.Equal("-2", sCode)
        ' No 120-character value code may exist after a cancel.
        Assert.Equal(0, host.Rows("LpVal", "SELECT Code FROM Val010 WHERE LENGTH(Code)=120").Count)
    End Sub

    <Fact>
    Sub PackageOK_AWriteThatFails_IsReportedWritesNothingAndKeepsTheWindow()
        Dim host As New H
        ' Dropping the detail table makes writing the lines fail partway, after the header could
        ' already have been written.
        host.Execute("LpVal", "DROP TABLE Val010s")
        Dim bReported As Boolean
        ' The three steps run in order: click OK, dismiss the error box, then cancel. The third
        ' waits until the box is gone and the package window is still shown, which proves the
        ' window was kept.
        Dim sCode As String = host.ShowForm("P1", VAL, "",
            H.Wait(Function() Shown(Of formPackageSpe)() IsNot Nothing, Sub() H.Named(Shown(Of formPackageSpe)(), "cmdOK").PerformClick()),
            H.Wait(Function() H.OpenForm("エラーメッセージ") IsNot Nothing,
                   Sub()
                       bReported = True
                       H.OpenForm("エラーメッセージ").Controls.OfType(Of Button)().First().PerformClick()
                   End Sub),
            H.Wait(Function() H.OpenForm("エラーメッセージ") Is Nothing AndAlso Shown(Of formPackageSpe)() IsNot Nothing, Sub() H.Named(Shown(Of formPackageSpe)(), "cmdCancel").PerformClick()))

        Assert.True(bReported)
        Assert.Equal("-2", sCode)
        Assert.Equal(0, host.Rows("LpVal", "SELECT Code FROM Val010 WHERE LENGTH(Code)=120").Count)
    End Sub

    <Fact>
    Sub OptionBox_ItemsComeEnabled_ItemTextReadsTheIndexGiven_AClickIsOneButtonClick()
        Using box As New userOptionBox
            box.AddItem("カッター")
            box.AddItem("ワイヤーソー")
            Dim nClicks As Integer
            AddHandler box.ButtonClick, Sub() nClicks += 1
            Dim buttons As List(Of RadioButton) = box.Controls.OfType(Of RadioButton)().ToList()
            ' H.Click raises Click as a user click would, so ButtonClick is counted once and
            ' ListIndex moves to the clicked item, index 1, as the last assertion reads.
            H.Click(buttons.Single(Function(b) b.Text = "ワイヤーソー"))     'the one added last

            Assert.Equal({True, True}, buttons.Select(Function(b) b.Enabled))
            Assert.Equal(1, nClicks)
            Assert.Equal({"カッター", "ワイヤーソー"}, {box.ItemText(0), box.ItemText(box.ListIndex)})
        End Using
    End Sub

End Class

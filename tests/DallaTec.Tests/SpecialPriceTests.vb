Imports DallaTec
Imports Xunit
Imports H = DallaTec.Tests.Host

' 005 の特殊代価を、親アプリと同じく clsSpecialB.ShowForm から動かす（データは examples/DallaTecHost の SQL）。
Public Class SpecialPriceTests

    Private Const SPE As String = "010000000001"     'アスファルト舗装工
    Private Const VAL As String = "01000000000000001"

    ''' <summary>画面 1 に答えを入れて OK を押す手順。</summary>
    Private Shared Function AnswerAndOK() As H.Step
        ' The step waits for sheet 1, then fills six answers (length 20, the three lists at index
        ' 1, the option box at 1, the check box on) and presses OK. Tests that reuse it therefore
        ' get the same code.
        Return H.Wait(Function() H.Sheet(1) IsNot Nothing,
                      Sub()
                          Dim f As Form = H.Sheet(1)
                          H.Ctl(Of TextBox)(f, 2).Text = "20"
                          H.Ctl(Of ComboBox)(f, 3).SelectedIndex = 1
                          H.Ctl(Of ComboBox)(f, 4).SelectedIndex = 1
                          H.Ctl(Of ListBox)(f, 5).SelectedIndex = 1
                          H.Ctl(Of userOptionBox)(f, 6).ListIndex = 1
                          H.Ctl(Of CheckBox)(f, 7).Checked = True
                          H.Named(f, "cmdOK").PerformClick()
                      End Sub)
    End Function

    <Fact>
    Sub NewSheetOK_WritesValHistoryUsedCriAndReturnsTheCode()
        Dim host As New H
        ' With an empty third argument, the answers come from the window rather than from
        ' automatic input.
        Dim sCode As String = host.ShowForm(SPE, VAL, "", AnswerAndOK())

        ' The code is 120 characters long: the 17-character VAL and the 12-character SPE come
        ' first, followed by the answers in fixed-width fields.
        Assert.Equal(120, sCode.Length)
        ' 延長 20, 厚さ 10, 種別 01, 場所 01, 方法 01, 夜間 1, 材料 0101010010
        Assert.StartsWith(VAL & SPE & "0000200000" & "0000100000" & "01" & "01" & "01" & "1" & "00000101010010", sCode)
        Dim head As DataRow = host.Rows("LpVal", "SELECT * FROM Val010 WHERE Code='" & sCode & "'")(0)
        Assert.Equal("厚10cm B種 歩道", head("vStand"))
        Assert.Equal("機械施工 延長20m", head("vStand2"))
        Dim lines = host.Rows("LpVal", "SELECT Code, Quantity FROM Val010s WHERE ValCode='" & sCode & "' ORDER BY ID").Cast(Of DataRow)()
        Assert.Equal({"0101010010", "8200000010", "0201000010"}, lines.Select(Function(r) CStr(r("Code"))))
        ' The quantity is compared to six decimal places, so a tiny rounding difference in 4.8
        ' does not fail the test.
        Assert.Equal(4.8, CDbl(lines(0)("Quantity")), 6)
        Assert.Equal(1, host.Rows("LpVal", "SELECT Code FROM SpeHistory WHERE Code='" & sCode & "'").Count)
        ' UsedCri lists the same three unit-price codes as the detail lines, in the same order.
        Assert.Equal({"0101010010", "8200000010", "0201000010"}, host.UsedCri.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Code"))))
        ' MakeInfo holds the code, the name and the spec separated by tabs.
        Assert.Contains(sCode & vbTab & "アスファルト舗装工" & vbTab & "厚10cm B種 歩道", host.Spe.MakeInfo)
    End Sub

    <Fact>
    Sub NewSheetOK_AWriteThatFails_IsReportedAndLeavesNoPartOfThePriceTable()
        Dim host As New H
        ' Dropping the detail table makes the write of the detail lines fail.
        host.Execute("LpVal", "DROP TABLE Val010s")
        Dim bReported As Boolean
        ' After the answers, a second step waits for the error window, records that it appeared,
        ' and presses its first button to close it.
        Dim sCode As String = host.ShowForm(SPE, VAL, "", AnswerAndOK(),
            H.Wait(Function() H.OpenForm("エラーメッセージ") IsNot Nothing,
                   Sub()
                       bReported = True
                       H.OpenForm("エラーメッセージ").Controls.OfType(Of Button)().First().PerformClick()
                   End Sub))

        Assert.True(bReported)
        ' No head row keyed by the returned code may remain after the failed write.
        Assert.Equal(0, host.Rows("LpVal", "SELECT Code FROM Val010 WHERE Code='" & sCode & "'").Count)
    End Sub

    <Fact>
    Sub Cancel_ReturnsMinus2AndWritesNothing()
        Dim host As New H
        ' Cancel is pressed on sheet 1 before anything is answered.
        Dim sCode As String = host.ShowForm(SPE, VAL, "", H.Wait(Function() H.Sheet(1) IsNot Nothing, Sub() H.Named(H.Sheet(1), "cmdCancel").PerformClick()))

        Assert.Equal("-2", sCode)
        ' A cancelled sheet adds no history row and records no used unit prices.
        Assert.Equal(0, host.Rows("LpVal", "SELECT Code FROM SpeHistory").Count)
        Assert.Equal(0, host.UsedCri.Rows.Count)
    End Sub

    <Fact>
    Sub ReopenFromHistory_RestoresTheAnswersAndKeepsTheCode()
        Dim host As New H
        ' The first call writes a new code. The second call passes that code back in VAL's place,
        ' which reopens the same sheet.
        Dim sCode As String = host.ShowForm(SPE, VAL, "", AnswerAndOK())
        Dim sText As String = "", sPlace As String = "", nMethod As Integer = -1, bCancel As Boolean = True

        Dim sAgain As String = host.ShowForm(SPE, sCode, "",
            H.Wait(Function() H.Sheet(1) IsNot Nothing,
                   Sub()
                       Dim f As Form = H.Sheet(1)
                       sText = H.Ctl(Of TextBox)(f, 2).Text
                       sPlace = H.Ctl(Of ListBox)(f, 5).Text
                       nMethod = H.Ctl(Of userOptionBox)(f, 6).ListIndex
                       ' Cancel's state is read while the sheet is reopened; the assertion below
                       ' expects it to be disabled.
                       bCancel = H.Named(f, "cmdCancel").Enabled
                       H.Named(f, "cmdOK").PerformClick()
                   End Sub))

        ' The length comes back as "20.0", with one decimal, although "20" was typed.
        Assert.Equal({"20.0", "歩道"}, {sText, sPlace})
        Assert.Equal(1, nMethod)
        Assert.False(bCancel)
        ' Pressing OK without changes returns the same code as before.
        Assert.Equal(sCode, sAgain)
    End Sub

    <Fact>
    Sub AutoCalculation_WritesTheSheetWithoutShowingIt()
        Dim host As New H
        ' No step is given, so the answers come from the third argument and no window is answered.
        Dim sCode As String = host.ShowForm(SPE, VAL, "植栽;GC1001250;SM1000000;")

        ' The length field reads "0000125000", which in the six-plus-three-plus-one layout is
        ' 12.5. That matches 延長12.5m in MakeInfo.
        Assert.StartsWith(VAL & SPE & "0000125000", sCode)
        Assert.Equal(1, host.Rows("LpVal", "SELECT Code FROM Val010 WHERE Code='" & sCode & "'").Count)
        Assert.Contains("人力施工 延長12.5m", host.Spe.MakeInfo)
    End Sub

    <Fact>
    Sub AutoCalculation_CodesTheFractionInThreeDigits()
        ' Only the prefix up to the length field is checked.
        Dim sCode As String = New H().ShowForm(SPE, VAL, "植栽;GC1001230;SM1000000;")

        ' 延長 12.3 → 整数 6 桁 000012 + 小数 3 桁 300 + 0
        Assert.StartsWith(VAL & SPE & "000012" & "3000", sCode)
    End Sub

    <Fact>
    Sub CommandButton_OpensTheChildSheetAndCopiesItsAnswersBack()
        Dim host As New H
        Dim sHip As String = ""
        ' Three steps run in order: button 9 on sheet 1 opens sheet 2; sheet 2 gets length 20 and
        ' OK; once sheet 2 is gone, the value copied back is read and sheet 1 is confirmed.
        Dim sCode As String = host.ShowForm(SPE, VAL, "",
            H.Wait(Function() H.Sheet(1) IsNot Nothing, Sub() H.Ctl(Of Button)(H.Sheet(1), 9).PerformClick()),
            H.Wait(Function() H.Sheet(2) IsNot Nothing,
                   Sub()
                       H.Ctl(Of TextBox)(H.Sheet(2), 2).Text = "20"
                       H.Named(H.Sheet(2), "cmdOK").PerformClick()
                   End Sub),
            H.Wait(Function() H.Sheet(2) Is Nothing AndAlso H.Sheet(1) IsNot Nothing,
                   Sub()
                       ' The copied answer appears as a visible label reading "20" in the same
                       ' container as button 9.
                       sHip = H.Ctl(Of Button)(H.Sheet(1), 9).Parent.Controls.OfType(Of Label)().Where(Function(l) l.Visible AndAlso l.Text = "20").Select(Function(l) l.Text).FirstOrDefault()
                       H.Named(H.Sheet(1), "cmdOK").PerformClick()
                   End Sub))

        Assert.Equal("20", sHip)
        ' The child sheet's own 120-character code is stored as one of the parent's detail lines.
        Dim sChild As String = host.Rows("LpVal", "SELECT Code FROM Val010s WHERE ValCode='" & sCode & "' AND LEN(Code)=120")(0)("Code")
        ' The child code's VAL and SPE parts end in 2 instead of 1, and are followed by its own
        ' length field for 20.
        Assert.StartsWith("01000000000000002" & "010000000002" & "0000200000", sChild)
        Assert.Equal("厚20cm", host.Rows("LpVal", "SELECT vStand FROM Val010 WHERE Code='" & sChild & "'")(0)(0))
        ' The parent's history string holds an entry for the child after the H.Sep separator.
        Assert.Contains(H.Sep & "-01042000000010000000002", CStr(host.Rows("LpVal", "SELECT History FROM SpeHistory WHERE Code='" & sCode & "'")(0)(0)))
    End Sub

    <Fact>
    Sub VersionButton_InStaffMode_ShowsTheVersion()
        Dim host As New H(bStaff:=True)
        Dim bVisible As Boolean, sBox As String = ""
        ' The last step waits until the version box has closed, then cancels sheet 1, which is why
        ' ShowForm returns -2.
        Dim sCode As String = host.ShowForm(SPE, VAL, "",
            H.Wait(Function() H.Sheet(1) IsNot Nothing,
                   Sub()
                       bVisible = H.Named(H.Sheet(1), "cmdVersion").Visible
                       H.Named(H.Sheet(1), "cmdVersion").PerformClick()
                   End Sub),
            H.Wait(Function() H.OpenForm("バージョン情報") IsNot Nothing,
                   Sub()
                       ' Mono のメッセージボックスは本文を msgbox_text に持つ
                       Dim frmBox As Form = H.OpenForm("バージョン情報")
                       sBox = CStr(frmBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frmBox))
                       H.OpenForm("バージョン情報").Close()
                   End Sub),
            H.Wait(Function() H.OpenForm("バージョン情報") Is Nothing, Sub() H.Named(H.Sheet(1), "cmdCancel").PerformClick()))

        Assert.True(bVisible)
        ' The box text is the version, a blank line, then the folder of the assembly holding
        ' clsSpecialB ending in a backslash.
        Assert.Equal("バージョン = 1.0.0" & vbCrLf & vbCrLf & "パス = " & IO.Path.GetDirectoryName(GetType(clsSpecialB).Assembly.Location) & "\", sBox)
        Assert.Equal("-2", sCode)
    End Sub

    <Fact>
    Sub ItemAndFrameTitles_OpenTheInfoWindow()
        Dim host As New H
        Dim sTitles As New List(Of String)
        ' The returned code is not used. Cancel is pressed only after both titles have been tried.
        host.ShowForm(SPE, VAL, "",
            H.Wait(Function() H.Sheet(1) IsNot Nothing,
                   Sub()
                       For Each sTitle As String In {"延長", "施工条件"}
                           ' Clicking an item title or a frame title opens a window captioned with
                           ' that title, and its type name shows it is formInfo.
                           H.Click(H.Labels(H.Sheet(1)).First(Function(l) l.Text = sTitle))
                           sTitles.Add(H.OpenForm(sTitle).GetType().Name & ":" & sTitle)
                       Next
                       H.Named(H.Sheet(1), "cmdCancel").PerformClick()
                   End Sub))

        Assert.Equal({"formInfo:延長", "formInfo:施工条件"}, sTitles)
    End Sub

End Class

Imports DallaTec
Imports Xunit
Imports H = DallaTec.Tests.Host

' 植栽の台帳計算（特殊代価コード 90001-99999）を、親アプリと同じく clsSpecialB.ShowForm から動かす。
Public Class PlantCalcTests

    Private Const VAL As String = "0100010001500001"     '高木植栽 H1.5m（7-12 文字目 000150 → HC 1.5）

    <Fact>
    Sub PlantOK_WritesTheDerivedValRecordAndReturnsItsCode()
        Dim host As New H
        Dim sTitles As String = ""
        ' The code "90210" opens formPlantCalc. The step's condition uses Shown, which gives
        ' Nothing until a visible formPlantCalc exists, so its action only runs against the open
        ' window.
        Dim sCode As String = host.ShowForm("90210", VAL, "",
            H.Wait(Function() Shown(Of formPlantCalc)() IsNot Nothing,
                   Sub()
                       Dim f As Form = Shown(Of formPlantCalc)()
                       ' All sorts controls by their screen height, so this lists the captions of
                       ' the visible check boxes and labels from top to bottom.
                       sTitles = String.Join(",", All(Of Control)(f).Where(Function(c) c.Visible AndAlso (TypeOf c Is CheckBox OrElse TypeOf c Is Label)).Select(Function(c) c.Text))
                       Find(Of CheckBox)(f, "_ChkCondition_0").Checked = True        '夜間作業
                       Find(Of ComboBox)(f, "_CboCondition1_0").Text = "20"           '運搬 20km
                       Find(Of ComboBox)(f, "_CboCondition2_1").SelectedIndex = 1     '施工規模 50本未満
                       Find(Of Button)(f, "Cmd_OK").PerformClick()
                   End Sub))

        Assert.Equal("夜間作業,運搬,km,施工規模", sTitles)
        ' 元のコード + 運搬 20km（002000）+ 当てはまった条件の組（夜間 2 + 運搬 4 + 施工規模 8）で 35 文字
        Assert.Equal(VAL & "002000" & "0000000000014", sCode)
        ' The returned code is the key of the new head row in Val010. Indexing (0) fails the test
        ' if no such row was written.
        Dim head As DataRow = host.Rows("LpVal", "SELECT * FROM Val010 WHERE Code='" & sCode & "'")(0)
        Assert.Equal({"高木植栽", "夜間作業 運搬20km 50本未満", "0,0,0,0,0,0,0,20.00"}, {head("vName"), head("vStand2"), head("Zappi")})
        ' Ordering by ID gives the detail lines in the order they were written.
        Dim lines = host.Rows("LpVal", "SELECT Code, Quantity FROM Val010s WHERE ValCode='" & sCode & "' ORDER BY ID").Cast(Of DataRow)()
        Assert.Equal({"1405010010", "8100000010", "8100000010", "0000000010", "0000000003", "0000000001", "0000000100"}, lines.Select(Function(r) CStr(r("Code"))))
        ' Only the first three quantities are pinned: 1 for the first line, then 0.75 and 0.2 for
        ' the two lines that share code 8100000010.
        Assert.Equal({1, 0.75, 0.2}, lines.Take(3).Select(Function(r) CDbl(r("Quantity"))))
    End Sub

    <Fact>
    Sub PlantCancel_ReturnsMinus2AndWritesNothing()
        Dim host As New H
        Dim sCode As String = host.ShowForm("90210", VAL, "", H.Wait(Function() Shown(Of formPlantCalc)() IsNot Nothing, Sub() Find(Of Button)(Shown(Of formPlantCalc)(), "Cmd_Cancel").PerformClick()))

        Assert.Equal("-2", sCode)
        ' Every derived plant code is 35 characters long, so a row of that length would have come
        ' from the cancelled window.
        Assert.Equal(0, host.Rows("LpVal", "SELECT Code FROM Val010 WHERE LENGTH(Code)=35").Count)
    End Sub

    <Fact>
    Sub PlantTableError_ReturnsMinus1AndWritesNothing()
        Dim host As New H
        ' 施工規模の見出しに [ ] がないと、画面の部品を作るところで誤りになる
        host.Execute("LpVal", "UPDATE PlantTable SET Disp='施工規模' WHERE Kind='0210' AND Code='S1'")
        ' The count is taken after the damaging update. Comparing it after the failed call shows
        ' the error left Val010 unchanged.
        Dim nVals As Integer = host.Rows("LpVal", "SELECT Code FROM Val010").Count
        Dim sCode As String = host.ShowForm("90210", VAL, "")

        Assert.Equal("-1", sCode)
        Assert.Equal(nVals, host.Rows("LpVal", "SELECT Code FROM Val010").Count)
    End Sub

End Class

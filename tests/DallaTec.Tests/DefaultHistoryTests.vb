Imports DallaTec
Imports Xunit
Imports H = DallaTec.Tests.Host

' 既定の履歴（clsSpecialB.MakeDefaultHistory）: 親アプリが ShowForm の外で呼び、次の ShowForm がその履歴で開く。
Public Class DefaultHistoryTests

    Private Const SPE As String = "010000000001"     'アスファルト舗装工
    Private Const VAL As String = "01000000000000001"

    <Fact>
    Sub MakeDefaultHistory_WritesTheHistoryTheNextSheetOpensWith()
        Dim host As New H
        host.Spe.MakeDefaultHistory(SPE, VAL)

        ' Single fails the test unless exactly one SpeHistory row has this value code, so a second
        ' MakeDefaultHistory call that added a row would be caught here.
        Dim saved = host.Rows("LpVal", "SELECT Special, History FROM SpeHistory WHERE Code='" & VAL & "'").Cast(Of DataRow)().Single()
        Assert.Equal(SPE, saved("Special"))
        ' The separator after the value shows that the field ends at "10.0" and does not run on
        ' into another digit.
        Assert.Contains("00200910000010.0" & H.Sep, CStr(saved("History")))     '延長の既定値 10
        Dim sText As String = "", bCancel As Boolean
        ' The step reads the sheet while it is open, because the form is gone once ShowForm
        ' returns; it then clicks OK so that ShowDialog ends.
        Dim sCode As String = host.ShowForm(SPE, VAL, "",
            H.Wait(Function() H.Sheet(1) IsNot Nothing,
                   Sub()
                       sText = H.Ctl(Of TextBox)(H.Sheet(1), 2).Text
                       bCancel = H.Named(H.Sheet(1), "cmdCancel").Enabled
                       H.Named(H.Sheet(1), "cmdOK").PerformClick()
                   End Sub))

        Assert.Equal("10.0", sText)
        Assert.True(bCancel)
        Assert.StartsWith(VAL & SPE & "0000100000", sCode)
    End Sub

End Class

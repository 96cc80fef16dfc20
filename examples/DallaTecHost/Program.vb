Imports DallaTec

''' <summary>
''' 親アプリ（積算）の役：clsSpecialB に 4 つのデータベースと UsedCri を渡して特殊代価を開き、結果を表示する。
''' 使い方: DallaTecHost.exe 特殊代価コード [代価表コード] [自動計算条件] [/staff] [/default]
''' /default は画面を出さずに既定の履歴を作る（MakeDefaultHistory）。
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim sArgs As New List(Of String)(args)
        ' List.Remove returns True only when the switch was there and takes out its first
        ' occurrence, so /staff and /default may sit anywhere and what remains is purely
        ' positional.
        Dim bStaff As Boolean = sArgs.Remove("/staff")
        Dim bDefault As Boolean = sArgs.Remove("/default")
        ' Given no arguments or only switches, nothing is left for the special price code, so the
        ' usage line is printed and the exit code is 1.
        If sArgs.Count = 0 Then
            Console.WriteLine("使い方: DallaTecHost.exe 特殊代価コード [代価表コード] [自動計算条件] [/staff] [/default]")
            Return 1
        End If
        Dim sSpeCode As String = sArgs(0)
        ' Missing optional arguments become empty strings and are passed on as they are.
        Dim sValCode As String = If(sArgs.Count > 1, sArgs(1), "")
        Dim sAutoCalc As String = If(sArgs.Count > 2, sArgs(2), "")

        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim dtUsedCri As DataTable = NewUsedCriTable()
        ' 親アプリが持つ使用単価（LpWork の UsedCri）
        Dim dbWork As New ClassHandleDatabase
        dbWork.ConnectionPath = IO.Path.Combine(sDir, "LpWork.mdb")
        ' ImportRow copies each LpWork UsedCri row into the schema that NewUsedCriTable builds, so
        ' the host's table keeps its own column types.
        For Each dr As DataRow In dbWork.DataTable("SELECT * FROM UsedCri;").Rows
            dtUsedCri.ImportRow(dr)
        Next
        dbWork.ConnectionClose("", True)
        Dim clsSpe As New clsSpecialB
        clsSpe.LpValPath = IO.Path.Combine(sDir, "LpVal.mdb")
        clsSpe.LpCriPath = IO.Path.Combine(sDir, "LpCri.mdb")
        clsSpe.LpSetPath = IO.Path.Combine(sDir, "LpSet.mdb")
        clsSpe.LpWorkPath = IO.Path.Combine(sDir, "LpWork.mdb")
        clsSpe.DataTableUsedCri = dtUsedCri
        clsSpe.StaffMode = bStaff

        ' With /default no window is opened: the default history is built and the program ends
        ' with 0.
        If bDefault Then
            clsSpe.MakeDefaultHistory(sSpeCode, sValCode)
            Console.WriteLine("既定の履歴を作りました: " & sSpeCode & " " & sValCode)
            Return 0
        End If

        Dim sRet As String
        ' The host form is shown before ShowForm and passed to it, and the Using disposes the form
        ' once ShowForm returns.
        Using frmHost As New Form
            frmHost.Text = "DallaTecHost"
            frmHost.Show()
            sRet = clsSpe.ShowForm(sSpeCode, sValCode, frmHost, sAutoCalc)
        End Using

        Console.WriteLine("戻り値: " & sRet)
        Console.WriteLine("MakeInfo:")
        ' MakeInfo holds tab-separated entries, and empty pieces, such as one after a trailing
        ' tab, are skipped.
        For Each sEntry As String In Split(clsSpe.MakeInfo, vbTab)
            If sEntry.Length > 0 Then Console.WriteLine("  " & sEntry)
        Next
        Console.WriteLine("UsedCri:")
        ' dtUsedCri is the same table handed over as DataTableUsedCri, so this prints whatever
        ' rows and values the class left in it.
        For Each dr As DataRow In dtUsedCri.Rows
            Console.WriteLine("  " & String.Join(" | ", dr("Code"), dr("cName"), dr("cStand"), dr("cUnit"), dr("UsedPrice1"), dr("EntPrice1"), dr("EntPrice2"), dr("CriKind")))
        Next
        Return 0
    End Function

    ''' <summary>親アプリが持つ使用単価の表（005 が行を足し、値を書き換える）。</summary>
    Function NewUsedCriTable() As DataTable
        ' Builds 26 columns: four text columns, six decimal prices and the CriKind short. Then for
        ' each of F, S and Z it adds a Boolean (FactChk, ProvideChk, ZandoChk) and four decimals,
        ' for example FUsedPrice1 to FUsedPrice4.
        Dim dt As New DataTable("UsedCri")
        For Each sName As String In {"Code", "cName", "cStand", "cUnit"}
            dt.Columns.Add(sName, GetType(String))
        Next
        For Each sName As String In {"UsedPrice1", "UsedPrice2", "UsedPrice3", "UsedPrice4", "EntPrice1", "EntPrice2"}
            dt.Columns.Add(sName, GetType(Decimal))
        Next
        dt.Columns.Add("CriKind", GetType(Short))
        For Each sKind As String In {"F", "S", "Z"}
            dt.Columns.Add(If(sKind = "F", "FactChk", If(sKind = "S", "ProvideChk", "ZandoChk")), GetType(Boolean))
            For i As Integer = 1 To 4
                dt.Columns.Add(sKind & "UsedPrice" & i, GetType(Decimal))
            Next
        Next
        Return dt
    End Function

End Module

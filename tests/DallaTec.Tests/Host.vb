Imports DallaTec

''' <summary>
''' 親アプリの役：例と同じデータベースを一時フォルダに写して clsSpecialB に渡し、ShowForm を呼ぶ。
''' 開いた画面は、ShowDialog の中で回るタイマーから手順（Ready が真になったら Act）の順に操作する。
''' </summary>
Friend Class Host

    ''' <summary>
    ''' Ready is polled on every timer tick. Act runs once, on the first tick where Ready returns
    ''' True, and only after every earlier step has run.
    ''' </summary>
    Friend Structure [Step]
        Public Ready As Func(Of Boolean)
        Public Act As Action
    End Structure

    Public ReadOnly Dir As String
    Public ReadOnly UsedCri As New DataTable("UsedCri")
    Public ReadOnly Spe As New clsSpecialB

    Sub New(Optional ByVal bStaff As Boolean = False)
        ' A new GUID folder per Host means each test writes to its own copies of the databases and
        ' Info2 files, never to the ones in the output folder.
        Dir = IO.Path.Combine(IO.Path.GetTempPath(), "DallaTecTests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(Dir, "Info2"))
        Dim sOut As String = AppDomain.CurrentDomain.BaseDirectory
        For Each sFile As String In IO.Directory.GetFiles(sOut, "*.mdb")
            IO.File.Copy(sFile, IO.Path.Combine(Dir, IO.Path.GetFileName(sFile)))
        Next
        For Each sFile As String In IO.Directory.GetFiles(IO.Path.Combine(sOut, "Info2"))
            IO.File.Copy(sFile, IO.Path.Combine(Dir, "Info2", IO.Path.GetFileName(sFile)))
        Next
        ' These four paths point clsSpecialB at the copies, so anything a test writes stays in
        ' Dir.
        Spe.LpValPath = IO.Path.Combine(Dir, "LpVal.mdb")
        Spe.LpCriPath = IO.Path.Combine(Dir, "LpCri.mdb")
        Spe.LpSetPath = IO.Path.Combine(Dir, "LpSet.mdb")
        Spe.LpWorkPath = IO.Path.Combine(Dir, "LpWork.mdb")
        ' These are the UsedCri columns that clsSpecialB fills; PackagePriceTests reads its row
        ' back from this table by these names.
        For Each sName As String In {"Code", "cName", "cStand", "cUnit"}
            UsedCri.Columns.Add(sName, GetType(String))
        Next
        For Each sName As String In {"UsedPrice1", "UsedPrice2", "UsedPrice3", "UsedPrice4", "EntPrice1", "EntPrice2"}
            UsedCri.Columns.Add(sName, GetType(Decimal))
        Next
        UsedCri.Columns.Add("CriKind", GetType(Short))
        ' For each kind this adds a Boolean column and then four Decimal prices: for example, "S"
        ' gives ProvideChk and then SUsedPrice1 to SUsedPrice4.
        For Each sKind As String In {"F", "S", "Z"}
            UsedCri.Columns.Add(If(sKind = "F", "FactChk", If(sKind = "S", "ProvideChk", "ZandoChk")), GetType(Boolean))
            For i As Integer = 1 To 4
                UsedCri.Columns.Add(sKind & "UsedPrice" & i, GetType(Decimal))
            Next
        Next
        Spe.DataTableUsedCri = UsedCri
        Spe.StaffMode = bStaff
    End Sub

    ''' <summary>手順がいつまでも進まなければ 30 秒で開いている画面を閉じ、ShowForm を戻す。</summary>
    Function ShowForm(ByVal sSpeCode As String, ByVal sValCode As String, ByVal sAutoCalc As String, ByVal ParamArray steps() As [Step]) As String
        ' frmHost is the owner passed to Spe.ShowForm. Each Act is posted to it with BeginInvoke,
        ' so the act runs from the message loop after the tick handler has returned. The nested
        ' loop that ShowDialog runs also pumps these posted calls.
        Using frmHost As New Form
            frmHost.Show()
            Dim nTicks, nDone As Integer
            Dim sHidden As New List(Of String)
            ' The Tick event runs on the UI thread, including while a modal dialog's loop is
            ' running, so it can poll the open windows.
            Dim tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     nTicks += 1
                                     ' Only the next step is tested, so the steps run strictly in
                                     ' order and at most one step starts per tick.
                                     If nDone < steps.Length AndAlso steps(nDone).Ready() Then
                                         Dim act As Action = steps(nDone).Act
                                         nDone += 1
                                         frmHost.BeginInvoke(act)
                                     ElseIf nTicks > 300 Then
                                         ' The loop runs over a copy, so hiding forms cannot
                                         ' change the collection being walked.
                                         For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                             If frm IsNot frmHost AndAlso frm.Visible Then sHidden.Add(frm.Text) : frm.Hide()
                                         Next
                                     End If
                                 End Sub
            tmr.Start()
            Dim sRet As String = Spe.ShowForm(sSpeCode, sValCode, frmHost, sAutoCalc)
            ' The timer is disposed before the check below, so no tick can hide a form after
            ' ShowForm has returned.
            tmr.Dispose()
            If sHidden.Count > 0 Then Throw New Exception("手順が進まず閉じた画面: " & String.Join(", ", sHidden))
            Return sRet
        End Using
    End Function

    Shared Function Wait(ByVal ready As Func(Of Boolean), ByVal act As Action) As [Step]
        Return New [Step] With {.Ready = ready, .Act = act}
    End Function

    ''' <summary>n 番目の特殊代価の画面（表示中のとき）。</summary>
    Shared Function Sheet(ByVal n As Integer) As Form
        ' Returns Nothing when n is past gnSpeCount, when the slot is empty, or when the sheet is
        ' hidden, so Wait conditions can poll it before the sheet exists.
        If mdlSpe.gnSpeCount < n OrElse mdlSpe.frmSpecials(n) Is Nothing OrElse Not mdlSpe.frmSpecials(n).Visible Then Return Nothing
        Return mdlSpe.frmSpecials(n)
    End Function

    ''' <summary>SpeExe のグループ番号（Tag）で画面の入力コントロールを探す。</summary>
    Shared Function Ctl(Of T As Control)(ByVal frm As Control, ByVal nGroup As Integer) As T
        ' Depth-first search in Controls order, so the first match wins. A Tag that CInt cannot
        ' convert makes the search throw.
        For Each c As Control In frm.Controls
            If TypeOf c Is T AndAlso c.Tag IsNot Nothing AndAlso CInt(c.Tag) = nGroup Then Return CType(c, T)
            Dim found As T = Ctl(Of T)(c, nGroup)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Shared Function Labels(ByVal c As Control) As IEnumerable(Of Label)
        ' Returns the direct child labels first, then the labels of each child's subtree in turn.
        Return c.Controls.OfType(Of Label)().Concat(c.Controls.Cast(Of Control)().SelectMany(Function(child) Labels(child)))
    End Function

    ''' <summary>表示中の、題名が sText のフォーム（情報ウィンドウ、メッセージボックスなど）。</summary>
    Shared Function OpenForm(ByVal sText As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Text = sText)
    End Function

    ''' <summary>
    ''' Chr(1) sits between the fields of a History value; DefaultHistoryTests uses it to check
    ''' where a field ends.
    ''' </summary>
    Public Shared ReadOnly Sep As String = Chr(1)

    Shared Function Named(ByVal frm As Control, ByVal sName As String) As Button
        ' Searches all descendants. A name that is not found gives Nothing, and a control of that
        ' name that is not a Button makes the cast throw.
        Return CType(frm.Controls.Find(sName, True).FirstOrDefault(), Button)
    End Function

    ''' <summary>ラベルなどのクリック（利用者のクリックと同じく Click イベントを起こす）。</summary>
    Shared Sub Click(ByVal c As Control)
        ' OnClick is protected, so it is reached by reflection. Invoke still dispatches to the
        ' control's own override, so the control's handlers run as they would for a real click.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>渡したデータベースの中身（005 自身のデータベースクラスで読む）。</summary>
    Function Rows(ByVal sDb As String, ByVal sSql As String) As DataRowCollection
        ' For example, sDb "LpVal" reads Dir\LpVal.mdb, which is the copy clsSpecialB was given,
        ' not the file in the output folder.
        Dim db As New ClassHandleDatabase
        db.ConnectionPath = IO.Path.Combine(Dir, sDb & ".mdb")
        Return db.DataTable(sSql).Rows
    End Function

    ''' <summary>渡すデータベースを書き換える（例にない行を試すとき）。</summary>
    Sub Execute(ByVal sDb As String, ByVal sSql As String)
        Dim db As New ClassHandleDatabase
        db.ConnectionPath = IO.Path.Combine(Dir, sDb & ".mdb")
        db.Execute(sSql)
    End Sub

End Class

' A modal dialog that lets the user edit three decimal amounts and reports whether the edit was
' cancelled. The caller sets KPrice, GPrice and IPrice before showing it. Load copies those fields
' into the three text boxes through TenChaun, and each box reformats itself with SetCommaText as
' its text changes. OK parses the boxes back into the fields with ThatsNullNum, so the caller
' reads the properties and Cancel once ShowDialog returns. Every member except the closing handler
' swallows its own errors with On Error Resume Next and clears Err before leaving.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class dlgTumiage
    Inherits System.Windows.Forms.Form
    '---------------------------------------------------------------------------------------
    ' Procedure : cmdCancel_Click
    ' DateTime  : 2005/10/07 11:11
    ' Purpose   : ウィンドウを閉じて処理を中止
    '---------------------------------------------------------------------------------------
    '
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' A failing step does not stop the rest; the final check clears any pending error so it
        ' does not reach the caller.
        On Error Resume Next

        'キャンセルフラグオン
        mbCancel = True
        ' Setting DialogResult on a modal form closes it, so the cancel flag is set first and is
        ' already in place when the caller's ShowDialog returns.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : cmdOK_Click
    ' DateTime  : 2005/10/07 10:58
    ' Purpose   : 入力値を保存してウィンドウを閉じる
    '---------------------------------------------------------------------------------------
    '
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        On Error Resume Next

        ' ThatsNullNum turns the box's text into the stored amount, falling back to 0. If the call
        ' raises an error, the assignment is skipped, the field keeps its earlier value and the
        ' next line still runs.
        mcKPrice = ThatsNullNum(txtKPrice.Text, 0) '共通仮設費積上額
        mcGPrice = ThatsNullNum(txtGPrice.Text, 0) '現場管理費積上額

        mcIPrice = ThatsNullNum(txtIPrice.Text, 0) '一般管理費積上額

        'キャンセルフラグオフ
        mbCancel = False
        ' Closing with OK lets FormClosing see the OK result and leave mbCancel false.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then Err.Clear()

    End Sub
    ''' <summary>
    ''' The three fields back the public properties: they hold the caller's values until OK, then
    ''' the user's entries.
    ''' </summary>
    Private mcKPrice As Decimal
    Private mcGPrice As Decimal
    Private mcIPrice As Decimal
    ''' <summary>
    ''' The flag is reset to False by Load, kept False by OK, and set True by the Cancel button or
    ''' any user close that is not an OK.
    ''' </summary>
    Private mbCancel As Boolean
    Public Property KPrice() As Decimal
        Get
            On Error Resume Next
            KPrice = mcKPrice
            If Err.Number <> 0 Then Err.Clear()
            Exit Property
        End Get
        Set(ByVal Value As Decimal)
            On Error Resume Next
            mcKPrice = Value
            If Err.Number <> 0 Then Err.Clear()
            Exit Property
        End Set
    End Property
    Public Property GPrice() As Decimal
        Get
            On Error Resume Next
            GPrice = mcGPrice
            If Err.Number <> 0 Then Err.Clear()
            Exit Property
        End Get
        Set(ByVal Value As Decimal)
            On Error Resume Next
            mcGPrice = Value
            If Err.Number <> 0 Then Err.Clear()
            Exit Property
        End Set
    End Property
    Public Property IPrice() As Decimal
        Get
            On Error Resume Next
            IPrice = mcIPrice
            If Err.Number <> 0 Then Err.Clear()
            Exit Property
        End Get
        Set(ByVal Value As Decimal)
            On Error Resume Next
            mcIPrice = Value
            If Err.Number <> 0 Then Err.Clear()
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Callers should check this after ShowDialog, because on cancel the amount fields still hold
    ''' whatever was set before the dialog opened.
    ''' </summary>
    Public ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next
            Cancel = mbCancel
            If Err.Number <> 0 Then Err.Clear()
            Exit Property
        End Get
    End Property

    ''' <summary>
    ''' This also catches closes that bypass cmdCancel, such as the title-bar close box.
    ''' </summary>
    Private Sub dlgTumiage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Mono reports a close by OK (its dialog result set) as UserClosing too; that one is no cancel.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult <> DialogResult.OK Then
            mbCancel = True
        End If

    End Sub

    Private Sub dlgTumiage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The help provider opens the compiled help file under gLpPath by topic id, using the
        ' keyword 31, when help is requested on this form.
        On Error Resume Next
        'ヘルプの表示
        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, CType(31, String))

        ' Filling the boxes fires their TextChanged handlers, so the initial values are
        ' comma-formatted as well.
        txtKPrice.Text = TenChaun(ThatsNull(mcKPrice))
        txtGPrice.Text = TenChaun(mcGPrice)
        txtIPrice.Text = TenChaun(ThatsNull(mcIPrice))

        mbCancel = False

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub txtGPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGPrice.TextChanged

        On Error Resume Next

        ' The box is reformatted on every edit; the other two boxes follow the same pattern.
        Call SetCommaText(txtGPrice)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub txtGPrice_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGPrice.Enter

        On Error Resume Next

        ' Selecting the whole text on entry means typing replaces the old amount instead of
        ' appending to it.
        txtGPrice.SelectionStart = 0
        txtGPrice.SelectionLength = Len(txtGPrice.Text)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub txtIPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIPrice.TextChanged

        On Error Resume Next

        Call SetCommaText(txtIPrice)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub txtIPrice_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIPrice.Enter

        On Error Resume Next

        txtIPrice.SelectionStart = 0
        txtIPrice.SelectionLength = Len(txtIPrice.Text)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub txtKPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKPrice.TextChanged

        On Error Resume Next

        Call SetCommaText(txtKPrice)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub txtKPrice_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKPrice.Enter

        On Error Resume Next

        txtKPrice.SelectionStart = 0
        txtKPrice.SelectionLength = Len(txtKPrice.Text)

        If Err.Number <> 0 Then Err.Clear()

    End Sub
End Class

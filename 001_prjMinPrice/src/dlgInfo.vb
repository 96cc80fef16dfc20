' Dialog that edits an order name, an item name, a planned price, a calculation method, an
' error-adjustment choice and the tax rate. The caller sets the properties before showing it: Load
' copies them into the controls, and OK validates the input and copies it back. OK also saves the
' order combo history and stores the tax rate in the global gcSyouhizei and in SetOption row ID 7.
' The order history lives in ten option settings, slot 0 first, and is read back into the combo on
' Load.
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports C1.Win.C1FlexGrid

Friend Class dlgInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each accessor reads or writes its backing field. Values set before the dialog is shown seed
    ''' the controls, and after OK they hold what the user entered. If the user cancels, they keep
    ''' what the caller set.
    ''' </summary>
    Public Property ConstOrder() As String
        Get
            On Error Resume Next
            ConstOrder = msOrder
            Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msOrder = Value
            Err.Clear()
        End Set
    End Property

    Public Property ConstName() As String
        Get
            On Error Resume Next
            ConstName = msName
            Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msName = Value
            Err.Clear()
        End Set
    End Property

    Public Property ConstPrice() As Decimal
        Get
            On Error Resume Next
            ConstPrice = mcPrice
            Err.Clear()
        End Get
        Set(ByVal Value As Decimal)
            On Error Resume Next
            mcPrice = Value
            Err.Clear()
        End Set
    End Property

    Public Property ConstCalcMethod() As genumConstCalcMethod
        Get
            On Error Resume Next
            ConstCalcMethod = meConstCalcMethod
            Err.Clear()
        End Get
        Set(ByVal Value As genumConstCalcMethod)
            On Error Resume Next
            meConstCalcMethod = Value
            Err.Clear()
        End Set
    End Property

    Public Property AdjustError() As genumAdjustError
        Get
            On Error Resume Next
            AdjustError = meAdjustError
            Err.Clear()
        End Get
        Set(ByVal Value As genumAdjustError)
            On Error Resume Next
            meAdjustError = Value
            Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' True only after the cancel button is pressed, because both Load and OK reset it to False.
    ''' </summary>
    Public ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next
            Cancel = mbCancel
            Err.Clear()
        End Get
    End Property

    Private msOrder, msName As String
    Private mcPrice As Decimal
    Private meConstCalcMethod As genumConstCalcMethod
    Private meAdjustError As genumAdjustError
    Private mbCancel As Boolean

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        mbCancel = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Err.Clear()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        Dim sSQL As String
        ' The checks run in this order: a non-numeric price, a zero price, a negative price, then
        ' a non-numeric tax rate. Each failure focuses the offending box and leaves the dialog
        ' open. Because zero is caught first, the <= 0 branch only ever meets negative values.
        If Not IsNumeric(txtPrice.Text) Then
            MsgBox("予定価格を再設定してください", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtPrice.Focus()
            Exit Sub
        End If
        If ThatsNullNum(txtPrice.Text, 0) = 0 Then
            MsgBox("予定価格を入力してください", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtPrice.Focus()
            Exit Sub
        ElseIf ThatsNullNum(txtPrice.Text, 0) <= 0 Then
            MsgBox("予定価格にマイナスの値は設定できません", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtPrice.Focus()
            Exit Sub
        ElseIf Not IsNumeric(txtTax.Text) Then
            MsgBox("消費税率を設定してください", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtTax.Focus()
            Exit Sub
        End If

        msOrder = cboOrder.Text
        msName = txtName.Text
        mcPrice = ThatsNullNum(txtPrice.Text, 0)
        ' If no option is checked, the field keeps its earlier value. Load checks an option by the
        ' enum's numeric value, so the enum values must match the option indexes.
        If optMethod(0).Checked = True Then
            meConstCalcMethod = genumConstCalcMethod.geConstCalcMethod直接工事費
        ElseIf optMethod(1).Checked = True Then
            meConstCalcMethod = genumConstCalcMethod.geConstCalcMethod予定価格税抜
        ElseIf optMethod(2).Checked = True Then
            meConstCalcMethod = genumConstCalcMethod.geConstCalcMethod予定価格税込
        End If
        If optAdjustError(0).Checked = True Then
            meAdjustError = genumAdjustError.geAdjustErrorNone
        ElseIf optAdjustError(1).Checked = True Then
            meAdjustError = genumAdjustError.geAdjustErrorLowerPricePlus
        ElseIf optAdjustError(2).Checked = True Then
            meAdjustError = genumAdjustError.geAdjustErrorUpperPriceMinus
        End If

        ' Runs before the tax update. It does nothing when the order combo is empty.
        SaveOrderList()
        '-- Ver1.2.0 コメント -------
        gcSyouhizei = ThatsNullNum(txtTax.Text, 0)
        ' Sets the global rate and writes it to SetOption row ID 7. The value is joined into the
        ' SQL text through ThatsNull.
        sSQL = "UPDATE SetOption SET Result=" & ThatsNull(gcSyouhizei)
        sSQL = sSQL & " WHERE [ID]=7"
        gclsDbSet.Execute(sSQL)
        '----------------------------

        mbCancel = False
        ' Setting DialogResult closes the modal dialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Err.Clear()
    End Sub

    Private Sub dlgInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Help comes from MinPrice.chm under gLpPath and opens at topic ID 11.
        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, CStr(11))

        ' The items are filled first, so setting Text afterwards still shows an order name that is
        ' not in the history.
        LoadOrderList()
        cboOrder.Text = msOrder
        txtName.Text = (msName)
        txtPrice.Text = TenChaun(CStr(mcPrice))
        ' None falls back to option 1. Any other value is used directly as the index, so enum
        ' value 2 checks optMethod(2).
        If meConstCalcMethod = genumConstCalcMethod.geConstCalcMethodNone Then
            optMethod(1).Checked = True
        Else
            optMethod(CShort(meConstCalcMethod)).Checked = True
        End If
        ' The stored adjust-error value is used directly as the option index, with no None
        ' fallback.
        optAdjustError(CShort(meAdjustError)).Checked = True
        '-- Ver1.2.0 コメント -------
        txtTax.Text = gcSyouhizei.ToString
        '----------------------------

        mbCancel = False
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Only the newly checked button acts. While option 0 is selected, the whole adjust-error frame
    ''' and its three options are disabled.
    ''' </summary>
    Private Sub optMethod_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMethod.CheckedChanged
        If CBool(eventSender.Checked) Then
            Dim Index As Short = optMethod.GetIndex(CType(eventSender, System.Windows.Forms.RadioButton))

            On Error Resume Next

            fraAdjustError.Enabled = Not optMethod(0).Checked
            optAdjustError(0).Enabled = Not optMethod(0).Checked
            optAdjustError(1).Enabled = Not optMethod(0).Checked
            optAdjustError(2).Enabled = Not optMethod(0).Checked

            Err.Clear()
        End If
    End Sub

    Private Sub txtName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.Enter
        On Error Resume Next
        ' Selects the whole text on entry, so typing replaces the old name.
        txtName.SelectionStart = 0
        txtName.SelectionLength = Len(txtName.Text)
        Err.Clear()
    End Sub

    Private Sub txtPrice_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPrice.TextChanged
        On Error Resume Next
        ' Hands the price box to SetCommaText on every text change, including the change Load
        ' makes.
        Call SetCommaText(txtPrice)
        Err.Clear()
    End Sub

    Private Sub txtPrice_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPrice.Enter
        On Error Resume Next
        txtPrice.SelectionStart = 0
        txtPrice.SelectionLength = Len(txtPrice.Text)
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Keeps a most-recent-first list of up to ten order names. The current name goes to slot 0,
    ''' and the old entries that differ from it move to slots 1 to 9 in their old order. For
    ''' example, if the old list is A,B,C and B is chosen, the result is B,A,C followed by the old
    ''' empty slots. If a new name D meets a full list, old slot 9 is dropped once j passes 9.
    ''' </summary>
    Private Sub SaveOrderList()
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim sOrder(9) As String

        ' An empty order name leaves the stored list unchanged.
        If cboOrder.Text = "" Then Exit Sub
        For i = 0 To 9
            ' All ten old slots are read before anything is written, because the writes below
            ' overwrite these same keys.
            sOrder(i) = GetDBSettingStrValue(genumSettingType.geOption, "制限価格sOrderList" & VB6.Format(i), False, "")
        Next
        Call SaveDBSetting(genumSettingType.geOption, "制限価格sOrderList0", cboOrder.Text, -999999999, False)

        j = 1
        For i = 0 To 9
            If sOrder(i) = cboOrder.Text Then
            Else
                Call SaveDBSetting(genumSettingType.geOption, "制限価格sOrderList" & VB6.Format(j), sOrder(i), -999999999, False)
                j = j + 1
                If j > 9 Then Exit Sub
            End If
        Next
        Err.Clear()
    End Sub

    Private Sub LoadOrderList()
        On Error Resume Next
        Dim sVal As String
        Dim i As Integer

        ' The combo is cleared and then filled from slots 0 to 9 in order, so the most recent name
        ' comes first and empty slots are skipped.
        cboOrder.Items.Clear()

        For i = 0 To 9
            sVal = GetDBSettingStrValue(genumSettingType.geOption, "制限価格sOrderList" & VB6.Format(i), False, "")
            If sVal <> "" Then
                cboOrder.Items.Add(sVal)
            End If
        Next

        Err.Clear()
    End Sub

End Class

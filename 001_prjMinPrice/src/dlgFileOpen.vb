''' <summary>
''' Lists the subfolders of gLpPath's File folder that contain LpExp.mdb, lets the user pick one,
''' and hands the chosen folder name back to the owner form. The owner should set MdbDir and Explain
''' before showing the dialog, because the Load handler reads both to preselect a folder and fill
''' the description label. After the dialog closes, the owner reads MdbDir and Cancel. The 開く button
''' or a double-click stores the list's current text and returns DialogResult.OK, while the cancel
''' button or a user close marks the dialog cancelled. Each member runs under On Error Resume Next,
''' so runtime errors are cleared rather than raised to the owner.
''' </summary>
Friend Class dlgFileOpen
    Inherits System.Windows.Forms.Form
    Private msMdbDir As String = ""                          'ｵｰﾅｰ ﾌｫｰﾑに返すﾀﾞｲｱﾛｸﾞで選択されたﾌｧｲﾙ
    Private mbCancel As Boolean = False                      'cmdCancel_Click =TRUE
    Private gbStaffMode As Boolean = False

#Region "ｲﾍﾞﾝﾄ ﾌﾟﾛｼｰｼﾞｬおよび関数"

#Region "ロード時"

    'ﾌｫｰﾑ ﾛｰﾄﾞ時
    Private Sub dlgFileOpen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        Dim i As Short
        Dim j As Short
        Dim nh As Integer
        Dim ss() As String = Nothing
        Dim s As String
        Dim n As Short

        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, 121)

        '説明ラベル
        nh = Me.lbl.Height
        Me.lbl.Text = msExplain
        ' nh becomes the change in the label's height after its text is set. For example, a label
        ' growing from 24 to 48 pixels gives nh = 24, so the form grows by 24 and every control
        ' below the label moves down by 24.
        nh = (Me.lbl.Height - nh)
        If nh <> 0 Then
            Me.Height = Me.Height + nh
            Me.lblPath.Top = Me.lblPath.Top + nh
            Me.lst.Top = Me.lst.Top + nh
            Me.cmdOK.Top = Me.cmdOK.Top + nh
            Me.cmdCancel.Top = Me.cmdCancel.Top + nh
        End If

        Me.lblPath.Text = gLpPath & "File\"

        n = 0
        ' ss starts with one empty slot and grows by one for each folder found, through ReDim
        ' Preserve with the running count n.
        ReDim ss(0)
        ' Dir with the Directory attribute also returns plain files, so GetAttr below keeps only
        ' real directories. The "." and ".." entries are skipped.
        s = Dir(gLpPath & "File\*", FileAttribute.Directory)
        Do While Len(s) <> 0
            If Not (s = "." Or s = "..") Then
                If (GetAttr(gLpPath & "File\" & s) And FileAttribute.Directory) <> 0 Then
                    ReDim Preserve ss(n)
                    ss(n) = s
                    n = n + 1
                End If
            End If
            s = Dir$()
        Loop

        ' Only the folders that hold an LpExp.mdb file reach the list, so every listed name can be
        ' opened.
        For i = LBound(ss) To UBound(ss)
            If System.IO.File.Exists(gLpPath & "File\" & ss(i) & "\LpExp.mdb") Then
                Me.lst.Items.Add(ss(i))
            End If
        Next
        Erase ss

        ' The comparison ignores case. If no item matches, the loop leaves j equal to Count.
        For j = 0 To Me.lst.Items.Count - 1
            If Me.lst.Items(j).ToString.ToUpper = msMdbDir.ToString.ToUpper Then
                Me.lst.SelectedIndex = j
                Exit For
            End If
        Next j
        ' This is the fallback for a missing match. With 3 items and no match, j = 3 > 2, so the
        ' first item is selected.
        If Me.lst.Items.Count > 0 And j > Me.lst.Items.Count - 1 Then
            Me.lst.SelectedIndex = 0
        End If
        ' With nothing listed, 開く stays disabled, and only cancelling or closing the dialog
        ' remains.
        Me.cmdOK.Enabled = Me.lst.Items.Count > 0

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
            Err.Clear()
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

#Region "Property"
    'ｵｰﾅｰ ﾌｫｰﾑ:「開く」ﾀﾞｲｱﾛｸﾞによって選択されたMDBﾌｧｲﾙ名を返す
    Public Property MdbDir() As String
        Get
            On Error Resume Next

            MdbDir = msMdbDir
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next

            msMdbDir = Value
            If Err.Number <> 0 Then Err.Clear()

        End Set
    End Property

    'cmdCancel_Click=TRUE
    Public Property Cancel() As Boolean
        Get
            On Error Resume Next

            Cancel = mbCancel
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next

            mbCancel = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Private msExplain As String = ""
    Public Property Explain() As String
        Get
            On Error Resume Next

            Explain = msExplain
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next

            msExplain = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
#End Region

#Region "ｷｬﾝｾﾙﾎﾞﾀﾝをｸﾘｯｸした時"

    'ﾕｰｻﾞｰが「ｷｬﾝｾﾙ」ﾎﾞﾀﾝをｸﾘｯｸ した時
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        mbCancel = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

#Region "開くﾎﾞﾀﾝをｸﾘｯｸした時"

    'ﾕｰｻﾞｰが一覧をﾀﾞﾌﾞﾙｸﾘｯｸした時
    Private Sub lst_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst.DoubleClick
        On Error Resume Next

        ' The double-click goes through the same path as the 開く button, so both ways of choosing
        ' store the folder and set the result the same way.
        cmdOK_Click(Me.cmdOK, New System.EventArgs())
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    'ﾕｰｻﾞｰが「開く」ﾎﾞﾀﾝをｸﾘｯｸした時
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        ' This guard keeps an empty list from storing a blank folder name and returning OK.
        If lst.Items.Count <= 0 Then
            Exit Sub
        End If

        ' lst.Text is the text of the selected item, which the Load handler always sets when the
        ' list has items.
        msMdbDir = lst.Text
        mbCancel = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

    'ﾌｫｰﾑのアンロード時
    Private Sub dlgFileOpen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next

        ' A close by the user marks the dialog cancelled; a close by 開く (its dialog result is OK) does not.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then mbCancel = True

        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region 

End Class

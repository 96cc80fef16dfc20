''' <summary>
''' A user control that builds a vertical stack of radio buttons at run time and keeps, for each
''' one, an integer data value and an enabled flag. AddItem creates each button, places it below the
''' previous one and grows the control to fit. Clicks on any button go through opt_Click, which
''' stores the selected index and raises ButtonClick; setting ListIndex checks a button and raises
''' the same event. A button is enabled only when both the control and that item's flag are enabled,
''' and this is reapplied whenever the control's Enabled changes.
''' </summary>
Friend Class userOptionBox
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Arrays declared with upper bound 99 hold 100 slots, indices 0 to 99.
    ''' </summary>
    Private Const mnMAXITEMS As Integer = 99
    Private mnListIndex As Integer
    Private mnItemCount As Integer
    Private mnItemData(mnMAXITEMS) As Integer
    Private mbItemEnabled(mnMAXITEMS) As Boolean
    Private opt(mnMAXITEMS) As RadioButton
    Private WithEvents optTemp As RadioButton
    Private mbEnabledState As Boolean


    Public Event ButtonClick(ByVal Sender As Object, ByVal e As System.EventArgs)

    Public Sub Clear()
        Dim nNdx As Integer

        On Error Resume Next

        ' Only buttons below mnItemCount are disposed; disposing a control also removes it from
        ' this control's Controls collection.
        For nNdx = 0 To mnItemCount - 1
            If opt(nNdx) IsNot Nothing Then
                opt(nNdx).Dispose()
                opt(nNdx) = Nothing
            End If
        Next nNdx

        mnItemCount = 0
        ' Every slot is reset, not only the used ones, so each later AddItem starts with data 0
        ' and enabled True.
        For nNdx = 0 To mnMAXITEMS
            mnItemData(nNdx) = 0
            mbItemEnabled(nNdx) = True
        Next nNdx

        mnListIndex = -1

        Me.Height = 0

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    Public Sub AddItem(ByVal sItem As String)

        On Error Resume Next

        'Add control to container control
        mnItemCount += 1
        optTemp = New RadioButton()
        opt(mnItemCount - 1) = optTemp
        opt(mnItemCount - 1).Name = ("opt_" + mnItemCount.ToString())
        AddHandler opt(mnItemCount - 1).Click, AddressOf Me.opt_Click
        Me.Controls.Add(opt(mnItemCount - 1))
        If mnItemCount > 1 Then
            ' Only the location is set, so AutoSize decides the size; for example, if the first
            ' button sits at top 2 with height 20, the second goes to 2 + 20 + 2 = 24.
            opt(mnItemCount - 1).SetBounds(0, (opt(mnItemCount - 2).Top + opt(mnItemCount - 2).Height + 2), 0, 0, BoundsSpecified.Location)
        Else
            opt(mnItemCount - 1).SetBounds(0, 2, 0, 0, BoundsSpecified.Location)
        End If

        opt(mnItemCount - 1).Enabled = (Me.Enabled And mbItemEnabled(mnItemCount - 1))

        opt(mnItemCount - 1).AutoSize = True

        opt(mnItemCount - 1).Text = [sItem]

        opt(mnItemCount - 1).Visible = True

        opt(mnItemCount - 1).BringToFront()

        ' The control's height ends at the bottom of the newest button.
        Me.Height = opt(mnItemCount - 1).Top + opt(mnItemCount - 1).Height

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Default Public Property ItemData(ByVal nListIndex As Integer) As Long
        Get
            Return mnItemData(nListIndex)
        End Get
        Set(ByVal Value As Long)
            mnItemData(nListIndex) = Value
        End Set
    End Property
    Public Property ItemEnabled(ByVal nListIndex As Integer) As Boolean
        Get
            Return mbItemEnabled(nListIndex)
        End Get
        Set(ByVal bValue As Boolean)
            mbItemEnabled(nListIndex) = bValue
            ' While the control is disabled, only the flag is stored; the EnabledChanged handler
            ' applies it later.
            If Me.Enabled Then opt(nListIndex).Enabled = bValue
        End Set
    End Property
    Public ReadOnly Property ItemText(ByVal nListIndex As Integer) As String
        Get
            ' Returns text of the item at nListIndex
            Return (CStr(Me.opt(nListIndex).Text.ToString))
        End Get
    End Property
    Public ReadOnly Property ListCount() As Integer
        Get
            Return mnItemCount
        End Get
    End Property
    Public Property ListIndex() As Integer

        Get
            Return mnListIndex
        End Get
        Set(ByVal Val As Integer)
            mnListIndex = Val
            ' A value of -1 or below clears the selection without unchecking any button and raises
            ' no event.
            If mnListIndex > -1 Then
                opt(Val).Checked = True
                ' Setting Checked in code does not raise Click, so the event is raised here
                ' instead of through opt_Click.
                RaiseEvent ButtonClick(Me, New System.EventArgs())
            End If

        End Set
    End Property
    Private Sub opt_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        For i = 0 To mnItemCount - 1
            ' The sender is matched by reference to find its index.
            If sender Is opt(i) Then
                mnListIndex = i
                RaiseEvent ButtonClick(Me, New System.EventArgs())
            End If
        Next i

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' A new control starts with no selection, every item enabled and zero height until the
        ' first AddItem.
        mnListIndex = -1



        'Clear the contents of the control
        mnItemCount = 0
        For nNdx As Integer = 0 To mnMAXITEMS
            mbItemEnabled(nNdx) = True
        Next nNdx
        Me.Height = 0

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub
    Private Sub userOptionBox_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged

        Dim nNdx As Integer
        Dim bNewState As Boolean
        bNewState = Me.Enabled 'Get new control state
        On Error Resume Next

        For nNdx = 0 To mnItemCount - 1
            opt(nNdx).Enabled = (bNewState And mbItemEnabled(nNdx))
        Next nNdx
        Me.Refresh()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class

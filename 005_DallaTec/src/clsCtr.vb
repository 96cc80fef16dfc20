''' <summary>
''' Keeps four parallel arrays, indexed 0 through Count, of display text, display condition, a value
''' and a Boolean flag, plus a free-form link string. Setting Count resizes all four together and
''' keeps existing entries, so indexed properties must stay within that range. TrueValue and
''' TrueValueList read the value slots picked out by the flags. Clear or a negative Count shrinks
''' everything back to one empty slot.
''' </summary>
Friend Class clsCtr
    Private mnCount As Short
    Private msFancyValue() As String
    Private msFancyCondition() As String
    Private mvRealValue() As Object
    Private mbRealCondition() As Boolean
    Private msLink As String

    ''' <summary>
    ''' Leaves each array with a single slot at index 0, so a Count of 0 still means one usable
    ''' entry; any error raised during the reset is swallowed.
    ''' </summary>
    Private Sub InitializeClass()
        On Error Resume Next
        mnCount = 0
        msLink = ""
        ReDim msFancyValue(0)
        ReDim msFancyCondition(0)
        ReDim mvRealValue(0)
        ReDim mbRealCondition(0)
        If Err.Number Then Err.Clear()
    End Sub

    Public Sub New()
        InitializeClass()
    End Sub

    Private Sub TerminateClass()
        InitializeClass()
    End Sub

    Public Sub Clear()
        InitializeClass()
    End Sub

    Public Property Link() As String
        Get
            Return msLink
        End Get
        Set(value As String)
            msLink = value
        End Set
    End Property

    Public Property Count() As Short
        Get
            Return mnCount
        End Get
        Set(value As Short)
            ' A negative value resets the object instead of raising an error.
            If value < 0 Then
                InitializeClass()
                Exit Property
            End If

            ' Count is the upper bound, not the number of slots: Count = 3 gives indices 0 to 3.
            ' Preserve keeps existing entries, and shrinking drops those above the new bound.
            mnCount = value
            ReDim Preserve msFancyValue(mnCount)
            ReDim Preserve msFancyCondition(mnCount)
            ReDim Preserve mvRealValue(mnCount)
            ReDim Preserve mbRealCondition(mnCount)

        End Set
    End Property

    Default Public Property FancyValue(ByVal Index As Short) As String
        Get
            Return msFancyValue(Index)
        End Get
        Set(value As String)
            msFancyValue(Index) = value
        End Set
    End Property

    Public Property FancyCondition(ByVal Index As Short) As String
        Get
            Return msFancyCondition(Index)
        End Get
        Set(value As String)
            msFancyCondition(Index) = value
        End Set
    End Property

    Public Property TrueValue() As Object
        Get
            Dim nIdx As Short

            ' Searches downward, so the highest flagged index wins; with flags at 1 and 3, slot 3
            ' is returned.
            For nIdx = mnCount To 0 Step -1
                If mbRealCondition(nIdx) Then Exit For
            Next

            ' If nothing is flagged, the loop ends with nIdx at -1, so slot 0 is returned.
            If nIdx >= 0 Then
                TrueValue = mvRealValue(nIdx)
            Else
                TrueValue = mvRealValue(0)
            End If
        End Get
        Set(value As Object)
            Dim nIdx As Short

            ' Writes only into the highest flagged slot; if no flag is set, the value is
            ' discarded.
            For nIdx = mnCount To 0 Step -1
                If mbRealCondition(nIdx) Then mvRealValue(nIdx) = value : Exit For
            Next
        End Set
    End Property

    Public ReadOnly Property TrueValueList() As Object
        Get
            ' Starts at -1 so that it ends as the result's upper bound: two flagged slots give 1,
            ' which makes an array of two.
            Dim nCountTrueValue As Short = -1
            Dim nTrueIdx As Short
            Dim nIdx As Short
            Dim vTrueValueList() As Object

            For nIdx = 0 To mnCount
                If mbRealCondition(nIdx) Then nCountTrueValue = nCountTrueValue + 1
            Next

            ' If nothing is flagged, the result still has one slot, left as Nothing.
            If nCountTrueValue < 0 Then nCountTrueValue = 0
            ReDim vTrueValueList(nCountTrueValue)

            nTrueIdx = 0
            For nIdx = 0 To mnCount
                If mbRealCondition(nIdx) Then vTrueValueList(nTrueIdx) = mvRealValue(nIdx) : nTrueIdx = nTrueIdx + 1
            Next

            ' Values come back in ascending index order, as a copy.
            TrueValueList = vTrueValueList.Clone()
        End Get
    End Property

    Public Property RealValue(ByVal Index As Short) As Object
        Get
            Return mvRealValue(Index)
        End Get
        Set(value As Object)
            mvRealValue(Index) = value
        End Set
    End Property

    Public Property RealCondition(ByVal Index As Short) As Boolean
        Get
            Return mbRealCondition(Index)
        End Get
        Set(value As Boolean)
            mbRealCondition(Index) = value
        End Set
    End Property

End Class

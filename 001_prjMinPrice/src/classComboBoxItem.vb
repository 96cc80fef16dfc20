''' <summary>
''' Holds a display name paired with an integer ID; ToString returns the name, so a list control
''' shows the name while ItemData keeps the ID.
''' </summary>
Friend Class classComboBoxItem

    Private sName As String
    Private iID As Integer

    Public Sub New()
        sName = ""
        iID = 0
    End Sub

    Public Sub New(ByVal Name As String, ByVal ID As Integer)
        sName = Name
        iID = ID
    End Sub

    Public Property Name() As String
        Get
            Name = sName
        End Get
        Set(ByVal value As String)
            sName = value
        End Set
    End Property

    Public Property ItemData() As Integer
        Get
            ItemData = iID
        End Get
        Set(ByVal value As Integer)
            iID = value
        End Set
    End Property

    ''' <summary>
    ''' Without this override, the default ToString would return the type name instead.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = sName
    End Function

End Class

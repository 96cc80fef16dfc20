Module mdlConstans


    Public Const FORMATYMD = "yyyy/MM/dd"
    Public Const FORMATYM = "yyyy/MM"

    ''' <summary>
    ''' Document element of the XML settings file; lookups use Root/section/key paths.
    ''' </summary>
    Public Const ROOT_SECTION As String = "Root"

    Public Const dbsDBdataFileName As String = "minprice.mdb"
    Public Const dbsDBsettingFileName As String = "setting.mdb"

End Module

''' <summary>
''' Holds shared constants: date format patterns, the root element name for XML setting paths, the
''' two database file names, and fixed index values used elsewhere in the program.
''' </summary>
Module mdlConstans


    Public Const FORMATYMD = "yyyy/MM/dd"
    Public Const FORMATYM = "yyyy/MM"

    Public Const ROOT_SECTION As String = "Root"

    Public Const dbsDBdataFileName As String = "minprice.mdb"
    Public Const dbsDBsettingFileName As String = "setting.mdb"

    Public Enum DB_FILE_INDEX As Integer
        DB_FILE_WORK = 1
    End Enum
    Public Const DATA_TUMIAGE_INDEX As Integer = -3
    Public Const DATA_MAIN_INDEX As Integer = -3
    Public Const CONST_KEY_COLUMN As Integer = 2
    Public Const CONST_TUMIAGE_NUM As Integer = 3

End Module

' Holds a partial form class's fields: public codes, a result and display flags that other code
' can read or set, plus private arrays of controls and arguments.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Partial Friend Class formSpe

    Public gnResult As Integer
    Public gsSpeCode As String
    Public gsValCode As String
    Public gsNewValCode As String

    Public gsParentCode As String '上位項目コード

    Public gsHistory As String '履歴ID
    Public gsCoeffi As String '項目の係数型タイプ
    Public gbMakeVals As Boolean '初期表示バリューの内容

    Private mbUsedHarborLevel As Boolean '港格外観を使う場合True
    Private mbEventPass As Boolean
    Private mnAlready As Short
    Private mcCtr(,) As clsCtr
    Private mbResizeFinish As Boolean
    Private msBeforeText As String
    ''' <summary>
    ''' Bound 100 means indices 0 to 100, so this array and the next three each hold 101 slots.
    ''' </summary>
    Private mvArgv(100) As Object
    Private gridCri(100) As C1FlexGrid
    Private userOpt(100) As userOptionBox
    Private fra(100) As Object
    Private mbTextBoxEnter As Boolean
End Class

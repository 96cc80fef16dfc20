' Holds one record of 55 fields, each behind a property that only reads or writes its backing
' field: codes, names, specifications, five groups of four Decimal prices plus two more, condition
' texts, replacement codes and eight Boolean flags. GetData and SetData reach any field through a
' string key, so callers that walk a list of keys can move values in and out without naming each
' property. GetData takes either the field's index, 0 to 54, as a string or its property name,
' while SetData takes only the property name. Both run under On Error Resume Next, so neither
' raises an error to the caller. Option Strict Off lets SetData rely on implicit, late-bound
' conversion from Object to each field's type.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
''' <summary>
''' Every field starts as an empty string, zero or False, so a new instance reads as blank until
''' SetData or the properties fill it.
''' </summary>
Public Class classDataUsedCri
    ''' <summary>
    ''' The numbers in the trailing comments, down to RoumuHosei, are the same indexes GetData
    ''' accepts as strings. A field's place in this list and its Case in GetData must change
    ''' together.
    ''' </summary>
    Private sCode As String = ""                 '        0: 資器材コード
    ''' <summary>
    ''' Held as a Double, not a String, so GetData returns it as a boxed Double and SetData converts
    ''' the incoming value numerically; a value that is not numeric leaves it unchanged.
    ''' </summary>
    Private wHC As Double = 0                 '        1: 品種コード （コード変更用）
    Private sName As String = ""             '        2: 品単名称
    Private sStand As String = ""            '        3: 資器材規格
    Private sStand2 As String = ""               '    4：追加規格（工区名）
    Private sUnit As String = ""                 '        5: 資器材単位
    ''' <summary>
    ''' Prices come in groups of four, here and in the F, S, Z and K groups below. Suffixes 1 to 4
    ''' name the same kind of price in every group, and each is a Decimal, so amounts keep exact
    ''' decimal digits.
    ''' </summary>
    Private cUsedPrice1 As Decimal = 0            '  6    標準刃先単価
    Private cUsedPrice2 As Decimal = 0                '  7    標準Ｖ形単価
    Private cUsedPrice3 As Decimal = 0                '  8    標準ガタ単価
    Private cUsedPrice4 As Decimal = 0                '  9    標準サイバン単価
    Private cFUsedPrice1 As Decimal = 0            '  10    工　刃先単価
    Private cFUsedPrice2 As Decimal = 0                '  11    工　Ｖ形単価
    Private cFUsedPrice3 As Decimal = 0                '  12    工　ガタ単価
    Private cFUsedPrice4 As Decimal = 0                '  13    工　サイバン単価
    Private cSUsedPrice1 As Decimal = 0            '  14    総　刃先単価
    Private cSUsedPrice2 As Decimal = 0                '  15    総　Ｖ形単価
    Private cSUsedPrice3 As Decimal = 0                '  16    総　ガタ単価
    Private cSUsedPrice4 As Decimal = 0                '  17    総　サイバン単価
    Private cZUsedPrice1 As Decimal = 0            '  18    雑刃先単価
    Private cZUsedPrice2 As Decimal = 0                '  19    雑Ｖ形単価
    Private cZUsedPrice3 As Decimal = 0                '  20    雑ガタ単価
    Private cZUsedPrice4 As Decimal = 0                '  21    雑サイバン単価
    ''' <summary>
    ''' EntPrice1 and EntPrice2 sit outside the four-price groups and have their own keys, 22 and
    ''' 23.
    ''' </summary>
    Private cEntPrice1 As Decimal = 0            '  22    採用単価１
    Private cEntPrice2 As Decimal = 0                '  23    採用単価2　(機械経費用　総括と同じ)
    ''' <summary>
    ''' Held as text, not as a date; SetData passes it through ThatsNull like the other text fields,
    ''' so no date parsing happens in this class.
    ''' </summary>
    Private sEntPriceDay As String = ""  '   24:  採用単価2適応公示年月日
    ''' <summary>
    ''' Eight condition strings with consecutive indexes 25 to 32; code that loops over them by
    ''' index relies on that order.
    ''' </summary>
    Private sOutline1 As String = "" '    25：条件１
    Private sOutline2 As String = "" '    26：条件２
    Private sOutline3 As String = "" '    27：条件3
    Private sOutline4 As String = "" '    28：条件4
    Private sOutline5 As String = "" '    29：条件5
    Private sOutline6 As String = "" '    30：条件6
    Private sOutline7 As String = "" '    31：条件7
    Private sOutline8 As String = "" '    32：条件8
    ''' <summary>
    ''' Unlike the replacement codes at 39 to 41, this one is stored through ThatsNull by SetData.
    ''' </summary>
    Private sChangeCode As String = ""       '   33:  変化後コード（総括でセット）
    ''' <summary>
    ''' The Integer accepts any value: no range check is made here, and SetData stores whatever
    ''' converts.
    ''' </summary>
    Private lCriKind As Integer = 0    '   34:  限界種類 1:中止 2:繰上
    ''' <summary>
    ''' SetData writes the four area names without ThatsNull, so they take the incoming value as the
    ''' runtime converts it to String.
    ''' </summary>
    Private sAreaName1 As String = ""    '   35:  工場名（単価の対象）
    Private sAreaName2 As String = ""    '   36:  庁舎名（単価の対象）
    Private sAreaName3 As String = ""    '   37:  機械名（単価の対象）
    Private sAreaName4 As String = ""    '   38:  現場事務所名（単価の対象）
    ''' <summary>
    ''' Read at indexes 39 to 41; like the area names, SetData stores these three without ThatsNull.
    ''' </summary>
    Private sNewNowCode As String = ""       '   39:  変化後コード
    Private sNewCriCode1 As String = ""      '   40:  変化後コード(H20価格版)
    Private sNewCriCode2 As String = ""      '   41:  変化後コード(H21回帰モデル繰上)
    ''' <summary>
    ''' The K group takes indexes 42 to 45, after the codes, so it does not sit next to the other
    ''' price groups in index order.
    ''' </summary>
    Private cKUsedPrice1 As Decimal = 0            '  42    機械経費　刃先単価
    Private cKUsedPrice2 As Decimal = 0                '  43    機械経費　Ｖ形単価
    Private cKUsedPrice3 As Decimal = 0                '  44    機械経費　ガタ単価（仮）
    Private cKUsedPrice4 As Decimal = 0                '  45    機械経費　サイバン単価（仮）

    ''' <summary>
    ''' Though it is text, SetData fills it through CObj rather than ThatsNull, the same path the
    ''' numeric and flag fields use.
    ''' </summary>
    Private sRoumuHosei As String = ""   '   46:  労務比補正
    ''' <summary>
    ''' The eight flags carry no trailing numbers, but GetData answers them at indexes 47 to 54 in
    ''' the order declared here.
    ''' </summary>
    Private bCheckFactory As Boolean = False    '他ファイル対象のチェックボックス
    Private bCheckProvide As Boolean = False
    Private bCheckSyobun As Boolean = False
    Private bCheckKiki As Boolean = False
    Private bCheckGenka As Boolean = False
    Private bCheckGijyutu As Boolean = False
    Private bCheckScrap As Boolean = False
    Private bCheckKanzai As Boolean = False
    ''' <summary>
    ''' 55 is the count of indexes GetData answers, 0 through 54. Adding or removing a field means
    ''' changing this value as well as both Select Case blocks.
    ''' </summary>
    Private nCountFields As Integer = 55

    ''' <summary>
    ''' Each property below stores exactly what it is given, with no checks, so an empty string or a
    ''' zero is kept as is.
    ''' </summary>
    Public Property Code() As String
        Get
            Code = sCode
        End Get
        Set(ByVal Value As String)
            sCode = Value
        End Set
    End Property
    Public Property HC() As Double
        Get
            HC = wHC
        End Get
        Set(ByVal Value As Double)
            wHC = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property
    Public Property Stand() As String
        Get
            Stand = sStand
        End Get
        Set(ByVal Value As String)
            sStand = Value
        End Set
    End Property
    Public Property Stand2() As String
        Get
            Stand2 = sStand2
        End Get
        Set(ByVal Value As String)
            sStand2 = Value
        End Set
    End Property
    Public Property Unit() As String
        Get
            Unit = sUnit
        End Get
        Set(ByVal Value As String)
            sUnit = Value
        End Set
    End Property
    Public Property UsedPrice1() As Decimal
        Get
            UsedPrice1 = cUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cUsedPrice1 = Value
        End Set
    End Property
    Public Property UsedPrice2() As Decimal
        Get
            UsedPrice2 = cUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cUsedPrice2 = Value
        End Set
    End Property
    Public Property UsedPrice3() As Decimal
        Get
            UsedPrice3 = cUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cUsedPrice3 = Value
        End Set
    End Property
    Public Property UsedPrice4() As Decimal
        Get
            UsedPrice4 = cUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cUsedPrice4 = Value
        End Set
    End Property
    Public Property FUsedPrice1() As Decimal
        Get
            FUsedPrice1 = cFUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice1 = Value
        End Set
    End Property
    Public Property FUsedPrice2() As Decimal
        Get
            FUsedPrice2 = cFUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice2 = Value
        End Set
    End Property
    Public Property FUsedPrice3() As Decimal
        Get
            FUsedPrice3 = cFUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice3 = Value
        End Set
    End Property
    Public Property FUsedPrice4() As Decimal
        Get
            FUsedPrice4 = cFUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice4 = Value
        End Set
    End Property
    Public Property SUsedPrice1() As Decimal
        Get
            SUsedPrice1 = cSUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice1 = Value
        End Set
    End Property
    Public Property SUsedPrice2() As Decimal
        Get
            SUsedPrice2 = cSUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice2 = Value
        End Set
    End Property
    Public Property SUsedPrice3() As Decimal
        Get
            SUsedPrice3 = cSUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice3 = Value
        End Set
    End Property
    Public Property SUsedPrice4() As Decimal
        Get
            SUsedPrice4 = cSUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice4 = Value
        End Set
    End Property
    Public Property ZUsedPrice1() As Decimal
        Get
            ZUsedPrice1 = cZUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice1 = Value
        End Set
    End Property
    Public Property ZUsedPrice2() As Decimal
        Get
            ZUsedPrice2 = cZUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice2 = Value
        End Set
    End Property
    Public Property ZUsedPrice3() As Decimal
        Get
            ZUsedPrice3 = cZUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice3 = Value
        End Set
    End Property
    Public Property ZUsedPrice4() As Decimal
        Get
            ZUsedPrice4 = cZUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice4 = Value
        End Set
    End Property
    Public Property EntPrice1() As Decimal
        Get
            EntPrice1 = cEntPrice1
        End Get
        Set(ByVal Value As Decimal)
            cEntPrice1 = Value
        End Set
    End Property
    Public Property EntPrice2() As Decimal
        Get
            EntPrice2 = cEntPrice2
        End Get
        Set(ByVal Value As Decimal)
            cEntPrice2 = Value
        End Set
    End Property
    Public Property EntPriceDay() As String
        Get
            EntPriceDay = sEntPriceDay
        End Get
        Set(ByVal Value As String)
            sEntPriceDay = Value
        End Set
    End Property
    Public Property Outline1() As String
        Get
            Outline1 = sOutline1
        End Get
        Set(ByVal Value As String)
            sOutline1 = Value
        End Set
    End Property
    Public Property Outline2() As String
        Get
            Outline2 = sOutline2
        End Get
        Set(ByVal Value As String)
            sOutline2 = Value
        End Set
    End Property
    Public Property Outline3() As String
        Get
            Outline3 = sOutline3
        End Get
        Set(ByVal Value As String)
            sOutline3 = Value
        End Set
    End Property
    Public Property Outline4() As String
        Get
            Outline4 = sOutline4
        End Get
        Set(ByVal Value As String)
            sOutline4 = Value
        End Set
    End Property
    Public Property Outline5() As String
        Get
            Outline5 = sOutline5
        End Get
        Set(ByVal Value As String)
            sOutline5 = Value
        End Set
    End Property
    Public Property Outline6() As String
        Get
            Outline6 = sOutline6
        End Get
        Set(ByVal Value As String)
            sOutline6 = Value
        End Set
    End Property
    Public Property Outline7() As String
        Get
            Outline7 = sOutline7
        End Get
        Set(ByVal Value As String)
            sOutline7 = Value
        End Set
    End Property
    Public Property Outline8() As String
        Get
            Outline8 = sOutline8
        End Get
        Set(ByVal Value As String)
            sOutline8 = Value
        End Set
    End Property
    Public Property ChangeCode() As String
        Get
            ChangeCode = sChangeCode
        End Get
        Set(ByVal Value As String)
            sChangeCode = Value
        End Set
    End Property
    ''' <summary>
    ''' No validation: values other than those named in the field comment are stored as they come.
    ''' </summary>
    Public Property CriKind() As Integer
        Get
            CriKind = lCriKind
        End Get
        Set(ByVal Value As Integer)
            lCriKind = Value
        End Set
    End Property
    Public Property AreaName1() As String
        Get
            AreaName1 = sAreaName1
        End Get
        Set(ByVal Value As String)
            sAreaName1 = Value
        End Set
    End Property
    Public Property AreaName2() As String
        Get
            AreaName2 = sAreaName2
        End Get
        Set(ByVal Value As String)
            sAreaName2 = Value
        End Set
    End Property
    Public Property AreaName3() As String
        Get
            AreaName3 = sAreaName3
        End Get
        Set(ByVal Value As String)
            sAreaName3 = Value
        End Set
    End Property
    Public Property AreaName4() As String
        Get
            AreaName4 = sAreaName4
        End Get
        Set(ByVal Value As String)
            sAreaName4 = Value
        End Set
    End Property
    Public Property NewNowCode() As String
        Get
            NewNowCode = sNewNowCode
        End Get
        Set(ByVal Value As String)
            sNewNowCode = Value
        End Set
    End Property
    Public Property NewCriCode1() As String
        Get
            NewCriCode1 = sNewCriCode1
        End Get
        Set(ByVal Value As String)
            sNewCriCode1 = Value
        End Set
    End Property
    Public Property NewCriCode2() As String
        Get
            NewCriCode2 = sNewCriCode2
        End Get
        Set(ByVal Value As String)
            sNewCriCode2 = Value
        End Set
    End Property

    Public Property KUsedPrice1() As Decimal
        Get
            KUsedPrice1 = cKUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice1 = Value
        End Set
    End Property
    Public Property KUsedPrice2() As Decimal
        Get
            KUsedPrice2 = cKUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice2 = Value
        End Set
    End Property
    Public Property KUsedPrice3() As Decimal
        Get
            KUsedPrice3 = cKUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice3 = Value
        End Set
    End Property
    Public Property KUsedPrice4() As Decimal
        Get
            KUsedPrice4 = cKUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice4 = Value
        End Set
    End Property

    Public Property RoumuHosei() As String
        Get
            RoumuHosei = sRoumuHosei
        End Get
        Set(ByVal Value As String)
            sRoumuHosei = Value
        End Set
    End Property
    ''' <summary>
    ''' Flags stay False until set through their property or through SetData.
    ''' </summary>
    Public Property CheckFactory() As Boolean
        Get
            CheckFactory = bCheckFactory
        End Get
        Set(ByVal Value As Boolean)
            bCheckFactory = Value
        End Set
    End Property
    Public Property CheckProvide() As Boolean
        Get
            CheckProvide = bCheckProvide
        End Get
        Set(ByVal Value As Boolean)
            bCheckProvide = Value
        End Set
    End Property
    Public Property CheckSyobun() As Boolean
        Get
            CheckSyobun = bCheckSyobun
        End Get
        Set(ByVal Value As Boolean)
            bCheckSyobun = Value
        End Set
    End Property
    Public Property CheckKiki() As Boolean
        Get
            CheckKiki = bCheckKiki
        End Get
        Set(ByVal Value As Boolean)
            bCheckKiki = Value
        End Set
    End Property
    Public Property CheckGenka() As Boolean
        Get
            CheckGenka = bCheckGenka
        End Get
        Set(ByVal Value As Boolean)
            bCheckGenka = Value
        End Set
    End Property
    Public Property CheckGijyutu() As Boolean
        Get
            CheckGijyutu = bCheckGijyutu
        End Get
        Set(ByVal Value As Boolean)
            bCheckGijyutu = Value
        End Set
    End Property

    Public Property CheckScrap() As Boolean
        Get
            CheckScrap = bCheckScrap
        End Get
        Set(ByVal Value As Boolean)
            bCheckScrap = Value
        End Set
    End Property
    Public Property CheckKanzai() As Boolean
        Get
            CheckKanzai = bCheckKanzai
        End Get
        Set(ByVal Value As Boolean)
            bCheckKanzai = Value
        End Set
    End Property


    ''' <summary>
    ''' Looks up one field by a string key and returns it boxed as Object. Strings stay strings,
    ''' prices come back as Decimal, HC as Double, CriKind as Integer and the flags as Boolean. For
    ''' example, GetData("6") and GetData("UsedPrice1") both return the value of cUsedPrice1.
    ''' </summary>
    Public Function GetData(ByVal sFieldName As String) As Object
        ' Any runtime error moves on to the next statement, so the function never throws; the
        ' result then keeps whatever was assigned before the error, at worst the empty string set
        ' just below.
        On Error Resume Next
        ' Sets the default first, so a key that matches nothing returns an empty string rather
        ' than Nothing.
        GetData = ""
        ' Each Case accepts the field's position as a string and its property name. Keys are
        ' compared as written, so "06" or " 6" matches nothing and falls to Case Else.
        Select Case sFieldName
            Case "0", "Code"
                GetData = Code
            Case "1", "HC"
                GetData = HC
            ' Name, Stand and Unit also answer to a c-prefixed name, but SetData accepts only the
            ' plain names.
            Case "2", "Name", "cName"
                GetData = Name
            Case "3", "Stand", "cStand"
                GetData = Stand
            Case "4", "Stand2"
                GetData = Stand2
            Case "5", "Unit", "cUnit"
                GetData = Unit
            Case "6", "UsedPrice1"
                GetData = UsedPrice1
            Case "7", "UsedPrice2"
                GetData = UsedPrice2
            Case "8", "UsedPrice3"
                GetData = UsedPrice3
            Case "9", "UsedPrice4"
                GetData = UsedPrice4
            Case "10", "FUsedPrice1"
                GetData = FUsedPrice1
            Case "11", "FUsedPrice2"
                GetData = FUsedPrice2
            Case "12", "FUsedPrice3"
                GetData = FUsedPrice3
            Case "13", "FUsedPrice4"
                GetData = FUsedPrice4
            Case "14", "SUsedPrice1"
                GetData = SUsedPrice1
            Case "15", "SUsedPrice2"
                GetData = SUsedPrice2
            Case "16", "SUsedPrice3"
                GetData = SUsedPrice3
            Case "17", "SUsedPrice4"
                GetData = SUsedPrice4
            Case "18", "ZUsedPrice1"
                GetData = ZUsedPrice1
            Case "19", "ZUsedPrice2"
                GetData = ZUsedPrice2
            Case "20", "ZUsedPrice3"
                GetData = ZUsedPrice3
            Case "21", "ZUsedPrice4"
                GetData = ZUsedPrice4
            Case "22", "EntPrice1"
                GetData = EntPrice1
            Case "23", "EntPrice2"
                GetData = EntPrice2
            Case "24", "EntPriceDay"
                GetData = EntPriceDay
            Case "25", "Outline1"
                GetData = Outline1
            Case "26", "Outline2"
                GetData = Outline2
            Case "27", "Outline3"
                GetData = Outline3
            Case "28", "Outline4"
                GetData = Outline4
            Case "29", "Outline5"
                GetData = Outline5
            Case "30", "Outline6"
                GetData = Outline6
            Case "31", "Outline7"
                GetData = Outline7
            Case "32", "Outline8"
                GetData = Outline8
            Case "33", "ChangeCode"
                GetData = ChangeCode
            Case "34", "CriKind"
                GetData = CriKind
            Case "35", "AreaName1"
                GetData = AreaName1
            Case "36", "AreaName2"
                GetData = AreaName2
            Case "37", "AreaName3"
                GetData = AreaName3
            Case "38", "AreaName4"
                GetData = AreaName4
            Case "39", "NewNowCode"
                GetData = NewNowCode
            Case "40", "NewCriCode1"
                GetData = NewCriCode1
            Case "41", "NewCriCode2"
                GetData = NewCriCode2
            Case "42", "KUsedPrice1"
                GetData = KUsedPrice1
            Case "43", "KUsedPrice2"
                GetData = KUsedPrice2
            Case "44", "KUsedPrice3"
                GetData = KUsedPrice3
            Case "45", "KUsedPrice4"
                GetData = KUsedPrice4
            ' Index 46 is the last one with a numbered field comment; the flags that follow
            ' continue the sequence up to 54.
            Case "46", "RoumuHosei"
                GetData = RoumuHosei
            ' The flags come back as Boolean, so a caller expecting text gets True or False rather
            ' than an empty string.
            Case "47", "CheckFactory"
                GetData = CheckFactory
            Case "48", "CheckProvide"
                GetData = CheckProvide
            Case "49", "CheckSyobun"
                GetData = CheckSyobun
            Case "50", "CheckKiki"
                GetData = CheckKiki
            Case "51", "CheckGenka"
                GetData = CheckGenka
            Case "52", "CheckGijyutu"
                GetData = CheckGijyutu
            Case "53", "CheckScrap"
                GetData = CheckScrap
            Case "54", "CheckKanzai"
                GetData = CheckKanzai
            ' An unknown key yields an empty string, which the caller cannot tell apart from an
            ' empty text field.
            Case Else
                GetData = ""
        End Select
    End Function

    ''' <summary>
    ''' Writes one field chosen only by its property name. The numeric keys and the c-prefixed
    ''' aliases that GetData accepts match no Case here, so SetData("6", 100) changes nothing. A
    ''' name that matches nothing is ignored without error.
    ''' </summary>
    Public Sub SetData(ByVal sFieldName As String, ByVal oValue As Object)
        ' A value that cannot be converted to the field's type raises an error inside the
        ' assignment. Resuming at the next statement skips that assignment, so the field keeps its
        ' old value; SetData("UsedPrice1", "abc") leaves cUsedPrice1 as it was.
        On Error Resume Next
        Select Case sFieldName
            Case "Code"
                ' Text fields from Code through ChangeCode go through ThatsNull before being
                ' stored; the area and replacement-code fields further down do not.
                Code = ThatsNull(oValue)
            Case "HC"
                ' CObj only boxes the value. The real conversion to Double happens in the implicit
                ' assignment that Option Strict Off allows, so a string such as "12.5" is stored
                ' as 12.5.
                HC = CObj(oValue)
            Case "Name"
                Name = ThatsNull(oValue)
            Case "Stand"
                Stand = ThatsNull(oValue)
            Case "Stand2"
                Stand2 = ThatsNull(oValue)
            Case "Unit"
                Unit = ThatsNull(oValue)
            Case "UsedPrice1"
                UsedPrice1 = CObj(oValue)
            Case "UsedPrice2"
                UsedPrice2 = CObj(oValue)
            Case "UsedPrice3"
                UsedPrice3 = CObj(oValue)
            Case "UsedPrice4"
                UsedPrice4 = CObj(oValue)
            Case "FUsedPrice1"
                FUsedPrice1 = CObj(oValue)
            Case "FUsedPrice2"
                FUsedPrice2 = CObj(oValue)
            Case "FUsedPrice3"
                FUsedPrice3 = CObj(oValue)
            Case "FUsedPrice4"
                FUsedPrice4 = CObj(oValue)
            Case "SUsedPrice1"
                SUsedPrice1 = CObj(oValue)
            Case "SUsedPrice2"
                SUsedPrice2 = CObj(oValue)
            Case "SUsedPrice3"
                SUsedPrice3 = CObj(oValue)
            Case "SUsedPrice4"
                SUsedPrice4 = CObj(oValue)
            Case "ZUsedPrice1"
                ZUsedPrice1 = CObj(oValue)
            Case "ZUsedPrice2"
                ZUsedPrice2 = CObj(oValue)
            Case "ZUsedPrice3"
                ZUsedPrice3 = CObj(oValue)
            Case "ZUsedPrice4"
                ZUsedPrice4 = CObj(oValue)
            Case "EntPrice1"
                EntPrice1 = CObj(oValue)
            Case "EntPrice2"
                EntPrice2 = CObj(oValue)
            Case "EntPriceDay"
                EntPriceDay = ThatsNull(oValue)
            Case "Outline1"
                Outline1 = ThatsNull(oValue)
            Case "Outline2"
                Outline2 = ThatsNull(oValue)
            Case "Outline3"
                Outline3 = ThatsNull(oValue)
            Case "Outline4"
                Outline4 = ThatsNull(oValue)
            Case "Outline5"
                Outline5 = ThatsNull(oValue)
            Case "Outline6"
                Outline6 = ThatsNull(oValue)
            Case "Outline7"
                Outline7 = ThatsNull(oValue)
            Case "Outline8"
                Outline8 = ThatsNull(oValue)
            Case "ChangeCode"
                ChangeCode = ThatsNull(oValue)
            Case "CriKind"
                ' Converted to Integer on assignment, so a fractional number is rounded by the
                ' runtime conversion rather than truncated.
                CriKind = CObj(oValue)
            Case "AreaName1"
                ' Stored with only the implicit conversion to String; the seven fields from here
                ' to NewCriCode2 skip ThatsNull.
                AreaName1 = oValue
            Case "AreaName2"
                AreaName2 = oValue
            Case "AreaName3"
                AreaName3 = oValue
            Case "AreaName4"
                AreaName4 = oValue
            Case "NewNowCode"
                NewNowCode = oValue
            Case "NewCriCode1"
                NewCriCode1 = oValue
            Case "NewCriCode2"
                NewCriCode2 = oValue


            ' The K prices take the same CObj path as the other price groups; Nothing converts to
            ' 0 and a string must parse as a number.
            Case "KUsedPrice1"
                KUsedPrice1 = CObj(oValue)
            Case "KUsedPrice2"
                KUsedPrice2 = CObj(oValue)
            Case "KUsedPrice3"
                KUsedPrice3 = CObj(oValue)
            Case "KUsedPrice4"
                KUsedPrice4 = CObj(oValue)
            Case "RoumuHosei"
                ' A text field taken through CObj, so it is converted implicitly to String, like
                ' AreaName1 to NewCriCode2, rather than passed through ThatsNull.
                RoumuHosei = CObj(oValue)
            Case "CheckFactory"
                ' Flags convert implicitly to Boolean: zero becomes False and any other number
                ' True, and strings such as "True" or "False" are parsed. Other strings fail to
                ' convert and leave the flag unchanged.
                CheckFactory = CObj(oValue)
            Case "CheckProvide"
                CheckProvide = CObj(oValue)
            Case "CheckSyobun"
                CheckSyobun = CObj(oValue)
            Case "CheckKiki"
                CheckKiki = CObj(oValue)
            Case "CheckGenka"
                CheckGenka = CObj(oValue)
            Case "CheckGijyutu"
                CheckGijyutu = CObj(oValue)
            Case "CheckScrap"
                CheckScrap = CObj(oValue)
            Case "CheckKanzai"
                CheckKanzai = CObj(oValue)
        End Select
    End Sub
End Class

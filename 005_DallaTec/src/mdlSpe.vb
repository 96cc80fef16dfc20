' Shared state and helpers for the 特殊代価 screens: database handles, colour settings, code-range
' tables and the array of open formSpe windows. GN_ShowSpe resolves a special code and a
' unit-price code, reuses or creates a form, and either shows it or, when hidden, runs its OK
' handler so it saves without user input. MakePlantValData builds a new unit-price record from a
' Val header row and Planttable rules driven by an auto-calculation condition string, then
' replaces the header and detail rows inside one transaction. GetCriPrice, GetCriPriceCalc and
' AddUsedCri choose prices by kind, and the kind is found by string comparison against the ranges
' InitCriCodeRange fills, so InitCriCodeRange and the gUseCriNo settings must be in place before
' any of them run. The other routines cache settings from the _Public table, log errors, colour
' and resize grids and normalise unit names.
Imports C1.Win.C1FlexGrid
Imports LpSpeInfo2015
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mdlSpe
    ''' <summary>
    ''' Caption of the message box that G_SpeError raises.
    ''' </summary>
    Friend Const gsTITLE As String = "特殊代価"

    ''' <summary>
    ''' One header row of a Val table as MakePlantValData reads and writes it. vStand2 is not read
    ''' from the source row; it is built from the labels of the Planttable rules that apply, and
    ''' OutLine is always written empty.
    ''' </summary>
    Friend Structure ValType
        Dim Code As String
        Dim vName As String
        Dim vStand As String
        Dim vStand2 As String
        Dim vQuite As String
        Dim vUnit As String
        Dim Zappi As String
        Dim OutLine As String
        Dim ReCode As String
        Dim UserCode As String
        Dim Reference As String
        Dim MakeDay As String
        Dim Search1 As String
        Dim Search2 As String
        Dim Search3 As String
        Dim Message1 As String
        Dim Message2 As String
        Dim JPer As Single
        ''' <summary>
        ''' Structure string fields start as Nothing; this sets each to the empty string so the Len,
        ''' Right and concatenation steps in MakePlantValData start from a known value, and JPer
        ''' from zero.
        ''' </summary>
        Friend Sub Initialize()
            Code = ""
            vName = ""
            vStand = ""
            vStand2 = ""
            vQuite = ""
            vUnit = ""
            Zappi = ""
            OutLine = ""
            ReCode = ""
            UserCode = ""
            Reference = ""
            MakeDay = ""
            Search1 = ""
            Search2 = ""
            Search3 = ""
            Message1 = ""
            Message2 = ""
            JPer = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Parallel arrays holding the detail rows of one unit price, where slot i of every array
    ''' describes the same row. ID keeps each row's original position while Planttable rules insert,
    ''' move or delete rows, so a later rule can still find a row by the number it had before those
    ''' changes.
    ''' </summary>
    Friend Structure ValWorkType
        Dim Code() As String
        Dim Zappi() As String
        Dim ID() As Short
        Dim Quantity() As Decimal
        Dim Quantity2() As Decimal
        Dim OutLine() As String
        ''' <summary>
        ''' Allocates 41 slots (0 to 40) although the row loops use 0 to 39; the extra slot lets the
        ''' shift loops write to index n + 1 when n is 39 without leaving the array.
        ''' </summary>
        Friend Sub Initialize()
            ReDim Code(40)
            ReDim Zappi(40)
            ReDim ID(40)
            ReDim Quantity(40)
            ReDim Quantity2(40)
            ReDim OutLine(40)
            For i As Integer = 0 To 40
                Code(i) = ""
                Zappi(i) = ""
                ID(i) = 0
                Quantity(i) = 0
                Quantity2(i) = 0
                OutLine(i) = ""
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' Database handles shared by every form and routine here. In this module gclsDbVal serves the
    ''' Val tables and Planttable, gclsDbCri the Cri and Cri_Relation price tables, and gclsDbWork
    ''' the _Public settings table.
    ''' </summary>
    Friend gclsDbCri As ClassHandleDatabase
    Friend gclsDbVal As ClassHandleDatabase
    Friend gclsDbSet As ClassHandleDatabase
    Friend gclsDbWork As ClassHandleDatabase

    Friend gsDbValPath As String
    Friend gsDbCriPath As String
    Friend gsDbSetPath As String
    Friend gsDbWorkPath As String
    ''' <summary>
    ''' In-memory table of price items used by the estimate; AddUsedCri looks rows up by Code and
    ''' adds or updates them.
    ''' </summary>
    Friend gdtUsedCri As DataTable
    Friend gdtWorkSetting As DataTable

    Friend gbStaffMode As Boolean

    Friend gsMakeInfo As String

    Friend gsSep As String

    ''' <summary>
    ''' Special code reported by G_SpeError and passed to the progress callback in GN_HarborLevel.
    ''' </summary>
    Friend gsSpeCodeOya As String

    Friend gfrmParent As Form
    ''' <summary>
    ''' Set at the start of most routines so G_SpeError can report where the last error arose; it
    ''' holds whichever routine set it last, so a nested call overwrites the caller's name.
    ''' </summary>
    Friend gsProcName As String
    ''' <summary>
    ''' Zero means not yet loaded; GN_HarborLevel fills it on the first call and returns the cached
    ''' value after that.
    ''' </summary>
    Friend gnHarborLevel As Short

    Friend gbOnceInfo2 As Boolean

    Friend gClsSpe As clsSpecialB

    'フォームコレクション
    Friend frmSpecials() As formSpe
    ''' <summary>
    ''' Number of open forms in frmSpecials. The array is used from index 1 to this count and slot 0
    ''' never holds a form, which is why GN_FrmNo can use 0 to mean not found.
    ''' </summary>
    Friend gnSpeCount As Short
    ''' <summary>
    ''' Last value returned by GN_UsePrice. While it is nonzero GN_UsePrice answers from its static
    ''' cache without a query; G_DelSpe sets it back to 0 to force a reload.
    ''' </summary>
    Private mnUsePrice As Short

    Friend gclsInfo As classInfo

    ''' <summary>
    ''' When non-empty, a hidden first form still has its OK handler run in GN_ShowSpe.
    ''' </summary>
    Friend gsAutoCalcCondition As String

    Friend gcolorGridFocusForeColor As Color
    Friend gcolorGridFocusBackColor As Color
    Friend gcolorGridHighlightForeColor As Color
    Friend gcolorGridHighlightBackColor As Color

    ''' <summary>
    ''' OyaApp decides whether wood codes use the Woody tables in GetCriPrice and whether they reach
    ''' the wood tab in GetTabCriKindIndex.
    ''' </summary>
    Friend Structure mtypOyaInfo
        Dim OyaYear As Integer      '親アプリバージョン（年度）
        Dim OyaVersion As Integer   '親アプリバージョン（１年間の内で更新した場合++）
        Dim OyaApp As geOyaApp
    End Structure

    Friend Enum geOyaApp As System.Int32
        eOyaZouen = 0
        eOyaDoboku = 1
    End Enum
    Friend gtOyaInfo As mtypOyaInfo

    ''' <summary>
    ''' Grid text colours stored as OLE colour integers, the form ColorTranslator.ToOle produces, so
    ''' SetGridForeColorOLE can take them directly; InitColor fills them and SetGridEnabledColor
    ''' picks one per row from the code length.
    ''' </summary>
    Friend glColorHand As Integer
    Friend glColorCri As Integer
    Friend glColorLand As Integer
    Friend glColorArrow As Integer
    Friend glColorUser As Integer
    Friend glColorKen As Integer
    Friend glColorAuto As Integer

    Friend glColorCellBackColor As Integer '20100105250 色の変更
    Friend glColorCellTitleBackColor As Integer

    Friend gcolorWordRed As Color
    Friend gcolorBackGray As Color
    Friend gcolorBackSoftGray As Color

    ''' <summary>
    ''' The values are distinct powers of two, so several kinds can be combined into one mask with
    ''' Or and tested with And.
    ''' </summary>
    Friend Enum genmCriKind As System.Int32
        eCri = 1            '積算資料代価表のみの検索結果を表示
        eMan = 2            '手間代価表のみの検索結果を表示
        eExterior = 4       'エクステリア積算資料代価表のみの検索結果を表示
        eUser = 8           'ユーザ設定資材代価表のみの検索結果を表示
    End Enum

    Friend Enum genmControl As System.Int32
        eForm = 1
        eFrame = 2          ' = "Frame"
        eCboList = 3        ' = "ComboBox"
        eCboText = 4
        eOptionBox = 5      ' = "OptionBox"
        eTextBox = 6        ' = "TextBox"
        eLabel = 7          ' = "Label"
        eCheckBox = 8       ' = "CheckBox"
        eListBox = 9
        eGrid = 10
        eCommandButton = 11 ' = "CommandButton"
        eValInfo = 12
        eValContent = 13
        eControlEnd = 14
    End Enum
    Friend gtVariable() As gtypVariable

    Friend Structure gtypVariable
        Dim Key As String
        Dim Item As String
    End Structure

    Friend Enum genumSettingType As System.Int32
        eSave = 1
        eTemp = 2
        LpSpeString = 3     '親アプリの DataTableWorkSetting（Type 列）での特殊代価の設定
    End Enum

    ''' <summary>
    ''' The second block reuses numbers from the first, so an alias and its original, such as
    ''' eControl and eType, address the same slot. ePropertyEnd sizes gePropertyOrder, so any new
    ''' property needs a number below it and ePropertyEnd must move up with it.
    ''' </summary>
    Friend Enum genmProperty As System.Int32
        ePropertyStart = 0
        eType = 1
        eItem = 2
        eGridItem = 3
        eNo = 4
        eListIndex = 5
        eCaption = 6
        eRound = 7
        eNumOnly = 8
        eText = 9
        eValue = 10
        eVisible = 11
        eHeadBold = 12
        eHead = 13
        eTitleBold = 14
        eTitle = 15
        eHip = 16
        eInfo1 = 17
        eInfo2 = 18
        eEnabled = 19
        eLimit = 20
        eMaxBytes = 21
        eLocked = 22
        eLines = 23
        eEditable = 24
        ecCode = 25
        eCName = 26
        ecStand = 27
        eCUnit = 28
        eCPrice = 29
        ePosition = 30
        eArgv = 31
        eAns1 = 32
        eAns2 = 33
        eAns3 = 34
        eAns4 = 35
        eAns5 = 36
        eAns6 = 37
        eAns7 = 38
        eAns8 = 39
        eAns9 = 40
        eAns10 = 41
        eOther = 42
        eOther2 = 43
        eWidth = 44
        eHistory = 45
        ePropertyEnd = 46
        '別の版の名前（同じ番号）
        eControl = 1
        eDecimal = 7
        eMustInput = 11     'CheckInputErr: 枠と項目が表示・有効で、ePackFlag（Limit）が偽の項目を入力エラーにする
        eLink = 13
        eDataSource = 15
        ePackFlag = 20      'Limit が偽（題名が赤）の項目を入力エラーにする
        eCalcHeight = 23
        efCode = 25
        efName = 26
        efStand = 27
        efUnit = 28
        efPrice = 29
        eFSpe = 30
        eList = 31
        eMulti = 42
        eUnitQty = 45
        eButtonSize = 45
    End Enum

    'グリッドの配置（genmProperty.eFSpe = ePosition の値）
    Friend Enum genmFSpe As System.Int32
        eNormal = 0
        ePicLeft = 1
        ePicRight = 2
        ePicUnder = 3
        eValUp = 4
        eValUnder = 5
    End Enum

    '------------------------------------------------------------------------------------------------------------------------------------
    '＜＜ＩＮＤＥＸ！！び＞＞
    'びi:初期化
    'び①：GN_ShowSpe()
    'び②：G_DelSpe()
    'び③：GN_HarborLevel()
    'び④：G_SpeError()
    'びj:SQL生成
    'び⑤：GS_SqlFindPrice()
    'び⑥：AddUsedCri()
    'び⑦：MakePlantValData()
    'び⑧：SetGridEnabledColor()
    'び⑨：GetCriPrice()
    'び⑩：ResizeControlDpiAuto()、ResizeControlAuto2()
    'び⑪：InitColor
    '------------------------------------------------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------------------------------------------------------
    '+++初期化
    Friend gePropertyOrder(genmProperty.ePropertyEnd) As genmProperty        'プロパティ出力順。

    ''' <summary>
    ''' When False, GetCriPriceCalc returns the 積算資料 price unchanged and GetCriPrice never looks up
    ''' the related 建設物価 row.
    ''' </summary>
    Friend gbCriExistKensetu As Boolean          '建設物価１含まれる
    Friend gbCriExistMaker As Boolean = False          'メーカー代価表１含まれる
    Friend gbCriExistExterior As Boolean         'エクステリア代価表１含まれる
    ''' <summary>
    ''' First index is a genumUseCriKindIndex from 0 to 3; second index picks one of two price
    ''' settings, 0 for the column read into cPrice1 and EntPrice1 and 1 for cPrice2 and EntPrice2.
    ''' nCriNo is appended to "Price" to name the column, so a value of 3 reads Price3.
    ''' </summary>
    Friend gUseCriNo(genumUseCriKindIndex.eEnd - 1, 1) As gtypeUseCriNo            'index = 0:労務、1:資材、2:樹木、3:機械

    Friend Structure gtypeUseCriNo
        Dim eCriHikaku As genumCriUseHikaku     '複数の場合の資料－物価の使用設定
        Dim nCriNo As Integer   '使用資料No
        Dim nCriRound() As gtypeCriUseCriRound        '端数処理設定
        Friend Structure gtypeCriUseCriRound
            Dim nPos As Integer             '端数処理の位
            Dim nMethod As genumCriRoundMethod        '端数処理方法
        End Structure
        ''' <summary>
        ''' Defaults are average comparison, price column 1, and six rounding slots that all round
        ''' down at position 0. The six slots match the indexes 0 to 5 that GetCriPriceCalc derives
        ''' from the size of an averaged price, so the array needs at least six entries.
        ''' </summary>
        Friend Sub Init()
            eCriHikaku = genumCriUseHikaku.eAverage
            nCriNo = 1
            ReDim nCriRound(5)
            For i As Integer = 0 To 5
                nCriRound(i).nPos = 0
                nCriRound(i).nMethod = genumCriRoundMethod.eRoundDown
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' The values are bit flags (1, 2, 4, 8), so the combinations described in the comments below
    ''' can be held in one value.
    ''' </summary>
    Friend Enum genumGridCriEditable As System.Int32          '空白行以外が編集可能であるか？　控え
        eFalse = 0
        ePriceOnly = 1
        eTrue = 2
        eNewCode = 4 'eTrue = 2 or eNewCode = 4 : 代価表直接入力；新コードの場合のみ編集可能
        eDontUnit = 8 'eTrue = 2 or eNewCode = 4 : ユーザー設定資材代価表；単位と備考を編集不可
    End Enum

    Friend Enum genumGridCriEdited As System.Int32
        eFalse = 0
        ePriceOnly = 1
        eTrue = 2
    End Enum

    ''' <summary>
    ''' Code lengths that tell price sources apart; callers compare the length of a code with these,
    ''' for example a 10-character code is treated as 積算資料 and a 15-character one as 建設物価. Some also
    ''' serve as start positions and lengths for Mid, as in G_GetSpeCodeValCode, so changing a value
    ''' moves those substrings too.
    ''' </summary>
    Friend Const gnCodeKeta工種 As Integer = 5
    Friend Const gnCodeKeta経費 As Integer = 5       '旧代価表 sNum = 3
    Friend Const gnCodeKeta明細 As Integer = 6       '旧代価表 sNum = 4
    Friend Const gnCodeKeta計算 As Integer = 8       '旧代価表 sNum = 5, 合計項目(sNum=CriItemTotalNum)='00000000; suujyou.Visible
    Friend Const gnCodeKeta手入力 As Integer = 9       '旧代価表 sNum = 6
    Friend Const gnCodeKeta積算資料 As Integer = 10      '旧代価表 sNum = 6
    Friend Const gnCodeKetaランド As Integer = 11      '旧代価表 sNum = 6
    Friend Const gnCodeKeta保存単価 As Integer = 12      '旧代価表 sNum = 7
    Friend Const gnCodeKeta自動保存 As Integer = 13      '旧代価表 sNum = 8
    Friend Const gnCodeKeta県単価 As Integer = 14      '旧代価表 sNum = 7
    Friend Const gnCodeKeta建設物価 As Integer = 15
    Friend Const gnCodeKeta代価表MinOld As Integer = 15
    Friend Const gnCodeKeta代価表Min As Integer = 16   '旧代価表 sNum = 9(?), Val.Code
    Friend Const gnCodeKeta代価表SpeMadeMin As Integer = 35   '旧代価表 sNum = 9(?), Val.Code
    Friend Const gnCodeKeta保存代価表 As Integer = 18   '旧代価表 Special Code
    Friend Const gnCodeKeta代価表自動保存 As Integer = 19   '旧代価表 Special Code

    Friend gtCriCodeRange As gtypeCriCodeRangeKind

    ''' <summary>
    ''' Code ranges filled by InitCriCodeRange. Each Min and Max pair is read as a half-open string
    ''' range, Min included and Max excluded, and the comparisons are on strings, so a
    ''' four-character bound such as "8100" acts as a prefix limit for ten-digit codes.
    ''' </summary>
    Friend Structure gtypeCriCodeRangeKind
        Dim 雑費 As gtypeCodeRangeDetail
        Dim 空白行 As String
        Dim 計算式 As gtypeCodeRangeDetail
        Dim 労務 As gtypeCodeRangeDetail
        Dim 機械1 As gtypeCodeRangeDetail
        Dim 機械2 As gtypeCodeRangeDetail
        Dim 機械3 As gtypeCodeRangeDetail
        Dim 機械4 As gtypeCodeRangeDetail
        Dim 機械5 As gtypeCodeRangeDetail
        Dim 樹木1 As gtypeCodeRangeDetail
        Dim 樹木2 As gtypeCodeRangeDetail
        Dim 樹木3 As gtypeCodeRangeDetail
        Dim 樹木4 As gtypeCodeRangeDetail
        Dim 改良材1 As gtypeCodeRangeDetail
        Dim 改良材2 As gtypeCodeRangeDetail
        Dim 市場単価 As gtypeCodeRangeDetail
        Dim 費用項目 As gtypeCodeRangeDetail
        Dim 資材 As gtypeCodeRangeDetail
        Dim 新体系目次 As gtypeCodeRangeDetail
        Dim エクステリア As gtypeCodeRangeDetail
        Dim Maker As gtypeCodeRangeDetail
        Dim ユーザ設定 As gtypeCodeRangeDetail
        Dim その他1 As gtypeCodeRangeDetail
        Dim その他2 As gtypeCodeRangeDetail
        Dim その他3 As gtypeCodeRangeDetail
        Dim 小計1 As String
        Dim 小計2 As String
        Dim 計1 As String
        Dim 計2 As String
        Dim 合計 As String
        Dim 総計 As String
        Dim 植栽割増費 As String
        Dim 諸雑費 As String
        Dim PackageK As String
        Dim PackageR As String
        Dim PackageZ As String
        Dim PackageS As String
        Dim PackageFuyou As String
        Dim 諸雑費User As gtypeCodeRangeDetail
        Dim 諸雑費Stand As gtypeCodeRangeDetail
        Dim 基準単価1 As gtypeCodeRangeDetail
        Dim 基準単価2 As gtypeCodeRangeDetail
        Dim 基準単価3 As gtypeCodeRangeDetail
        Dim 基準単価4 As gtypeCodeRangeDetail
    End Structure

    Friend Structure gtypeCodeRangeDetail
        Dim Min As String
        Dim Max As String
    End Structure

    '■初期化
    Friend Enum genumCriUseHikaku As System.Int32                    '複数項目: 資料あり、物価あり、の場合の使用設定
        eAverage = 0
        eLower = 1
        eHigher = 2
        eSekisan = 3
        eKensetu = 4
        eNotCompare = 5
    End Enum
    Friend Enum genumCriRoundMethod As System.Int32
        eRound = 0
        eRoundDown = 1
        eRoundUp = 2
    End Enum
    ''' <summary>
    ''' eEnd is both the first-dimension bound of gUseCriNo and the no-kind result
    ''' GetUseCriKindIndex gives for codes shorter than ten characters.
    ''' </summary>
    Friend Enum genumUseCriKindIndex As System.Int32
        eRoumu = 0
        eSizai = 1
        eWood = 2
        eKikai = 3
        eEnd = 4
    End Enum

    ''' <summary>
    ''' Several names share a number (eSizaiKensetu and eComposite are both 5), so a Select on these
    ''' values cannot tell them apart.
    ''' </summary>
    Friend Enum genumTabCriKindIndex As System.Int32
        eRoumu = 1
        eSizaiSekisan = 2
        eSizaiKensetu = 5
        eComposite = 5      '建設物価（Cri_KB）
        eKikai = 6
        eOther = 7
        eExterior = 3
        eUserMade = 4
        eMaker = 8
        eRefresh = 9
        eWoodSekisan = 10
        eWoodKensetu = 11
        eEnd = 12
    End Enum

    ''' <summary>
    ''' Opens or reuses the form for one special code and returns its index in frmSpecials. The
    ''' codes are resolved on local copies, so the caller's sSpeCode and sValCode are not rewritten
    ''' by G_GetSpeCodeValCode. A reused form only gets the new arguments and bMakeVals; a new one
    ''' is appended at gnSpeCount + 1 and loaded through ShowSpecial.
    ''' </summary>
    Public Function GN_ShowSpe(ByRef sSpeCode As String, ByRef sValCode As String, ByRef sParentCode As String, ByRef sHistory As String, ByRef vArgv As Object, ByRef bVisible As Boolean, ByRef bMakeVals As Boolean) As Short
        Dim nFrmNo As Short
        Dim sSpeCodeWork As String
        Dim sValCodeWork As String

        ' The codes are part of the name so an error report shows which special code was being
        ' opened.
        gsProcName = "mdlSpe.GN_ShowSpe(" & sSpeCode & "," & sValCode & "," & sParentCode & ")"
        sSpeCodeWork = sSpeCode
        sValCodeWork = sValCode
        G_GetSpeCodeValCode(sSpeCodeWork, sValCodeWork, sHistory)
        nFrmNo = GN_FrmNo(sSpeCodeWork)
        If nFrmNo <> 0 Then
            frmSpecials(nFrmNo).RefreshArgv(vArgv)
            frmSpecials(nFrmNo).gbMakeVals = bMakeVals
        Else
            ' ReDim Preserve grows the array by one slot and keeps the forms already open.
            nFrmNo = gnSpeCount + 1
            gnSpeCount = nFrmNo
            ReDim Preserve frmSpecials(gnSpeCount)
            frmSpecials(nFrmNo) = New formSpe
            frmSpecials(nFrmNo).ShowSpecial(sSpeCodeWork, sValCodeWork, sParentCode, sHistory, vArgv, bMakeVals)
        End If
        ' A visible call puts the form on top and shows it through G_ShowDialog with gfrmParent.
        If bVisible Then
            frmSpecials(nFrmNo).TopMost = True
            G_ShowDialog(frmSpecials(nFrmNo), gfrmParent)
        Else
            frmSpecials(nFrmNo).Visible = False
            ' A hidden call runs the OK handler directly so the form saves without user input. And
            ' binds tighter than Or, so the test reads nFrmNo > 1 Or (nFrmNo = 1 And a condition
            ' string exists); the first form with no auto-calc condition is left unsaved, and a
            ' form that already has a new unit-price code is not run again.
            If (nFrmNo > 1 Or nFrmNo = 1 And gsAutoCalcCondition.Length > 0) AndAlso Len(frmSpecials(nFrmNo).gsNewValCode) = 0 Then
                frmSpecials(nFrmNo).cmdOK_Click(frmSpecials(nFrmNo), New System.EventArgs())
            End If
            ' The result is cleared so a later hidden call does not see the outcome of this one.
            ' A form whose OK stopped on an input error has no new code and keeps its result.
            If Len(frmSpecials(nFrmNo).gsNewValCode) <> 0 Then frmSpecials(nFrmNo).gnResult = 0
        End If
        Return nFrmNo
    End Function

    ''' <summary>
    ''' Fills whichever of sSpeCode and sValCode is empty; the results come back only through the
    ''' ByRef arguments. Order matters: the special code is taken first, from a long unit-price code
    ''' or from the history, because the table lookups below use its first three characters.
    ''' </summary>
    Public Function G_GetSpeCodeValCode(ByRef sSpeCode As String, ByRef sValCode As String, ByRef sHistory As String) As String
        gsProcName = "mdlSpe.G_GetSpeCodeValCode"
        Dim sRet As String = ""
        ' A unit-price code of 120 characters or more holds the special code as 12 characters from
        ' position 18, with gnCodeKeta保存代価表 used as the start and gnCodeKeta保存単価 as the length.
        If Len(sSpeCode) = 0 AndAlso Len(sValCode) >= 120 Then
            sSpeCode = Mid(sValCode, gnCodeKeta保存代価表, gnCodeKeta保存単価)
        End If
        If Len(sSpeCode) = 0 AndAlso Len(sHistory) <> 0 Then
            ' A history string holds the special code from position 13 and the unit-price code
            ' from position 38.
            sSpeCode = Mid(sHistory, gnCodeKeta自動保存, gnCodeKeta保存単価)
        End If
        If Len(sValCode) = 0 AndAlso Len(sHistory) <> 0 Then
            sValCode = Mid(sHistory, 38, 17)
        End If
        Dim sTables() As String
        Dim i As Integer
        ' Still no unit-price code: take one row whose Special column equals the special code,
        ' from the table named Val plus the first three characters of the special code, so special
        ' "12345" searches Val123.
        If Len(sValCode) = 0 Then
            sValCode = ThatsNull(gclsDbVal.ExecuteScalarString("SELECT TOP 1 Code FROM Val" & Left(sSpeCode, 3) & " WHERE Special='" & Replace(sSpeCode, "'", "''") & "';"))
        End If
        ' Fallback: scan every other table whose upper-case name is VAL followed by three digits
        ' and stop at the first that yields a code; the table already searched above is skipped.
        If Len(sValCode) = 0 Then
            sTables = gclsDbVal.GetDbTableNames()
            For i = 0 To sTables.GetUpperBound(0)
                If UCase(sTables(i)) Like "VAL###" And Not (UCase(sTables(i)) = "VAL" & Left(sSpeCode, 3)) Then
                    sValCode = ThatsNull(gclsDbVal.ExecuteScalarString("SELECT TOP 1 Code FROM " & sTables(i) & " WHERE Special='" & Replace(sSpeCode, "'", "''") & "';"))
                    If Len(sValCode) <> 0 Then
                        Exit For
                    End If
                End If
            Next
        End If
        Return sRet
    End Function

    ''' <summary>
    ''' Linear search over slots 1 to gnSpeCount; the first form whose special code matches wins,
    ''' and 0 means none, which works because slot 0 never holds a form.
    ''' </summary>
    Public Function GN_FrmNo(ByRef sSpeCode As String) As Short
        Dim nRet As Short
        Dim i As Short
        For i = 1 To gnSpeCount
            If frmSpecials(i).gsSpeCode = sSpeCode Then
                nRet = i
                Exit For
            End If
        Next
        Return nRet
    End Function

    ''' <summary>
    ''' Closes and disposes the forms from the last down, then shrinks the array back to its empty
    ''' slot 0. On Error Resume Next lets the loop go on if one form fails to close. Resetting
    ''' mnUsePrice makes the next GN_UsePrice call read _Public again.
    ''' </summary>
    Public Sub G_DelSpe()
        On Error Resume Next
        mnUsePrice = 0
        Do While gnSpeCount >= 1
            frmSpecials(gnSpeCount).Close()
            frmSpecials(gnSpeCount).Dispose()
            gnSpeCount = gnSpeCount - 1
        Loop
        ReDim frmSpecials(0)
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Reads the _Public row with ID 30 once and caches it in gnHarborLevel. The cache is set to 1
    ''' before the query, so a missing row or null Result leaves 1 and the query is not repeated on
    ''' later calls. The progress callback on gClsSpe fires only on that first load.
    ''' </summary>
    Public Function GN_HarborLevel() As Short
        gsProcName = "mdlSpe.GN_HarborLevel"
        If gnHarborLevel = 0 Then
            gnHarborLevel = 1
            Dim sSql As String = "SELECT TOP 1 [Result] FROM _Public WHERE [ID]=30;"
            Using dt As DataTable = gclsDbWork.DataTable(sSql)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item("Result")) Then
                    gnHarborLevel = CShort(dt.Rows(0).Item("Result"))
                End If
            End Using
            If Not gClsSpe Is Nothing Then
                gClsSpe.G_ProgressProc(gsSpeCodeOya, "")
            End If
        End If
        Return gnHarborLevel
    End Function

    ''' <summary>
    ''' Reports the pending Err state, if any: builds a text block with version, error data and
    ''' gsProcName, shows it, writes it to LpSpeErr.ini beside the executable and hides every open
    ''' form. The file is appended to while it exists and is under 32000 bytes; otherwise it is
    ''' recreated holding only this report, which keeps its size bounded. The final Clear leaves Err
    ''' empty for the caller.
    ''' </summary>
    Public Sub G_SpeError()
        Dim bAppend As Boolean
        Dim nFileNo As Short
        Dim sMsg As String = ""
        If Err.Number <> 0 Then
            sMsg = sMsg & "日付 : " & VB6.Format(Now, "yy/MM/dd hh:mm") & vbCrLf
            sMsg = sMsg & "アプリケーション名 : " & Err.Source & vbCrLf
            sMsg = sMsg & "アプリケーションパス : " & My.Application.Info.DirectoryPath & vbCrLf
            Dim sPath As String
            Dim i As Integer
            sMsg = sMsg & "アプリケーションバージョン : " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & vbCrLf
            sMsg = sMsg & "Special : " & gsSpeCodeOya & vbCrLf
            sMsg = sMsg & "エラー内容 : " & Err.Description & vbCrLf
            sMsg = sMsg & "エラー番号 : " & Err.Number & vbCrLf
            sMsg = sMsg & "エラー発生場所 : " & gsProcName & vbCrLf
            sMsg = sMsg & "ヘルプ コンテキスト番号 : " & Err.HelpContext & vbCrLf
            sMsg = sMsg & "ヘルプ ファイルパス : " & Err.HelpFile & vbCrLf
            sMsg = sMsg & "最後に呼び出したDLL : " & Err.LastDllError & vbCrLf
            ' Resume Next from here on keeps a failing file write or form hide from raising a
            ' second error inside the error report.
            On Error Resume Next
            Cursor.Current = Cursors.Default
            MsgBox(sMsg, MsgBoxStyle.Critical, gsTITLE)
            sPath = My.Application.Info.DirectoryPath
            ' Adds the separator only when the folder path lacks one, so the file name is joined
            ' with exactly one backslash.
            If Right(sPath, 1) <> "\" Then
                sPath = sPath & "\"
            End If
            sPath = sPath & "LpSpeErr.ini"
            nFileNo = CShort(FreeFile())
            If System.IO.File.Exists(sPath) Then
                If FileLen(sPath) < 32000 Then
                    bAppend = True
                End If
            End If
            If bAppend Then
                FileOpen(nFileNo, sPath, OpenMode.Append)
            Else
                FileOpen(nFileNo, sPath, OpenMode.Output)
            End If
            PrintLine(nFileNo, sMsg)
            FileClose(nFileNo)
            For i = 1 To gnSpeCount
                frmSpecials(i).Hide()
            Next
            If Err.Number Then Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns the setting for _Public ID nID, 22 by default, one of IDs 21 to 26. Rows are copied
    ''' into a Static array from index 21 in the order the query returns them, so an array slot
    ''' equals its ID only when the IDs from 21 upward are all present and come back in order.
    ''' </summary>
    Public Function GN_UsePrice(Optional ByRef nID As Short = 22) As Short
        Static nUsePrice(26) As Short
        gsProcName = "mdlSpe.GN_UsePrice"
        ' The cache test uses mnUsePrice, which holds the last value returned; if that value is 0
        ' the next call queries again. G_DelSpe sets it to 0 to force a reload.
        If mnUsePrice = 0 Then
            Dim nIndex As Short
            Dim sSql As String = "SELECT Result FROM _Public WHERE [ID]>=21 AND [ID]<=26;"
            Using dt As DataTable = gclsDbWork.DataTable(sSql)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    nIndex = 21
                    For i As Integer = 0 To dt.Rows.Count - 1
                        nUsePrice(nIndex) = CShort(dt.Rows(i).Item("Result"))
                        nIndex = nIndex + 1
                    Next
                End If
            End Using
        End If
        mnUsePrice = nUsePrice(nID)
        Return mnUsePrice
    End Function

    ''' <summary>
    ''' Builds a SELECT column list naming Price1 up to the larger of 10 and GetPriceFieldCnt(),
    ''' filling columns a table lacks with "0 AS PriceN" so two sources line up by column. Index 1
    ''' reads Cri.Price1 to Price10 and pads the rest; Index 2 reads Cri_Base up to
    ''' GetPriceFieldCnt() and pads to 10. Any other Index yields an empty string.
    ''' </summary>
    Public Function GS_SqlFindPrice(ByRef Index As Short) As String
        Dim nCol As Short
        Dim sRet As String = ""
        On Error Resume Next
        Select Case Index
            Case 1
                For nCol = 1 To gnCodeKeta積算資料
                    If Len(sRet) <> 0 Then sRet = sRet & ","
                    sRet = sRet & "Cri.Price" & nCol
                Next
                ' After the first loop nCol is 11, so this loop continues the numbering; with
                ' GetPriceFieldCnt() = 12 the result is Cri.Price1 to Cri.Price10 followed by "0
                ' AS Price11,0 AS Price12".
                For nCol = nCol To GetPriceFieldCnt()
                    If Len(sRet) <> 0 Then sRet = sRet & ","
                    sRet = sRet & "0 AS Price" & nCol
                Next
            Case 2
                For nCol = 1 To GetPriceFieldCnt()
                    If Len(sRet) <> 0 Then sRet = sRet & ","
                    sRet = sRet & "Cri_Base.Price" & nCol
                Next
                For nCol = nCol To gnCodeKeta積算資料
                    If Len(sRet) <> 0 Then sRet = sRet & ","
                    sRet = sRet & "0 AS Price" & nCol
                Next
        End Select
        GS_SqlFindPrice = sRet
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Derives a new unit-price record from the Val row sValCode and the Planttable rules for the
    ''' special code, saves it and returns the new code, or "-1" when the source row is missing.
    ''' Steps: load the header, read rates from the condition string, apply Planttable rows to the
    ''' 40-slot ValWork list, append the fixed closing rows, build the new code from the applied
    ''' rule bits and sizes, carry over JPer and Quantity2 from an existing record with that code,
    ''' then replace header and details in one transaction. On Error Resume Next means a failing
    ''' step continues with whatever values are current.
    ''' </summary>
    Public Function MakePlantValData(ByVal sValCode As String, ByVal sSpeCode As String, ByVal sAutoCalcCondition As String) As String
        Dim bQuantity2 As Boolean
        Dim nCodeSub As Integer
        Dim nCodeSize As Integer
        Dim nGroup As Integer
        On Error Resume Next
        Dim bNoCheckQuant As Boolean
        Dim cHC As Decimal
        Dim dtPlant0 As DataTable
        Dim i As Integer
        Dim n As Integer
        Dim nEnd As Integer
        Dim nStart As Integer
        Dim nRow As Short
        Dim nPos As Short
        Dim sZappiCond As String
        Dim sNewCode As String
        Dim sZappiNew As String
        Dim sKind As String
        Dim sSql As String
        Dim sWord As String
        Dim sCond As String
        Dim sDisp As String
        Dim sTable As String
        Dim bSkip As Boolean
        Dim ValData As ValType
        ValData.Initialize()
        Dim ValWork As ValWorkType
        ValWork.Initialize()
        sWord = ""
        sCond = ""
        sDisp = ""
        Dim cWork(5) As Decimal
        Dim dRate(3) As Double
        Dim bZappi(8) As Boolean
        ' The source table is Val plus the first three characters of the unit-price code, so a
        ' code starting 904 is read from Val904.
        sTable = "Val" & Left(sValCode, 3)
        Dim nRec As Integer
        Dim nRec0 As Integer
        Dim sDisp2 As String
        Dim sRate As String
        Dim nHC As Integer
        Dim nDetail As Integer

        sSql = "SELECT * FROM " & sTable & " WHERE CODE ='" & Replace(sValCode, "'", "''") & "';"
        Using dtVal As DataTable = gclsDbVal.DataTable(sSql)
            If Not dtVal Is Nothing AndAlso dtVal.Rows.Count > 0 Then
                ValData.Code = ThatsNull(dtVal.Rows(0).Item("Code"))
                ValData.vName = ThatsNull(dtVal.Rows(0).Item("vName"))
                ValData.vStand = ThatsNull(dtVal.Rows(0).Item("vStand"))
                ValData.vQuite = ThatsNull(dtVal.Rows(0).Item("vQuite"))
                ValData.vUnit = ThatsNull(dtVal.Rows(0).Item("vUnit"))
                ValData.Zappi = ThatsNull(dtVal.Rows(0).Item("Zappi"))
                ValData.OutLine = ""
                ValData.ReCode = ThatsNull(dtVal.Rows(0).Item("ReCode"))
                ValData.UserCode = ThatsNull(dtVal.Rows(0).Item("UserCode"))
                ValData.Reference = ThatsNull(dtVal.Rows(0).Item("Reference"))
                ValData.MakeDay = ThatsNull(dtVal.Rows(0).Item("MakeDay"))
                ValData.Search1 = ThatsNull(dtVal.Rows(0).Item("Search1"))
                ValData.Search2 = ThatsNull(dtVal.Rows(0).Item("Search2"))
                ValData.Search3 = ThatsNull(dtVal.Rows(0).Item("Search3"))
                ValData.Message1 = ThatsNull(dtVal.Rows(0).Item("Message1"))
                ValData.Message2 = ThatsNull(dtVal.Rows(0).Item("Message2"))
                ValData.JPer = CSng(ThatsNullCur(dtVal.Rows(0).Item("JPer"), 0))
            Else
                MakePlantValData = "-1"
                Exit Function
            End If
        End Using

        ' Fixed notes for two special codes. For 90410 the number in characters 8 to 12 of the
        ' unit-price code decides: below 5 leaves Message2 as read, 5 or more sets the note.
        Select Case sSpeCode
            Case "90410"
                If ThatsNullCur(Mid(sValCode, 8, 5), 0) < 5 Then
                ElseIf ThatsNullCur(Mid(sValCode, 8, 5), 0) < 60 Then
                    ValData.Message2 = "補植において枯木の撤去を行った場合、枯木の運搬は含まれるが処分費は別途計上すること。"
                Else
                    ValData.Message2 = "補植において枯木の撤去を行った場合、枯木の運搬は含まれるが処分費は別途計上すること。"
                End If
            Case "90411"
                ValData.Message2 = "移植工には､堀り取り後の埋戻し土(不足土)の材料費及び運搬費は別途計上する｡また低木は根巻きを含まない｡樹木運搬における運搬距離は問わない｡"
        End Select

        sNewCode = sValCode
        ' sKind, the last four characters of the special code, selects the Planttable rules; cHC,
        ' characters 7 to 12 of the unit-price code divided by 100, selects the rows for this
        ' size, so "000250" gives 2.5.
        sKind = Right(sSpeCode, 4)
        cHC = CDec(ThatsNullCur(Mid(sValCode, 7, 6), 0) * 0.01)
        sZappiCond = ""
        bNoCheckQuant = False

        ' Rates come from tagged numbers in the condition string: each tag such as GC1 is followed
        ' by six characters read with Val and divided by 100, so "GC1012.50" gives 0.125. The
        ' third character of the special code decides how the SM, ME and LA figures are grouped
        ' into the four slots that action 10 tests. If a tag is absent InStr returns 0 and the six
        ' characters are read from position 3 of the string.
        If Mid(sSpeCode, 3, 1) = "2" Then
            dRate(0) = Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
            dRate(1) = (Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6))) * 0.01
            dRate(2) = Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6)) * 0.01
            dRate(3) = dRate(2)
        ElseIf Mid(sSpeCode, 3, 1) = "4" Then
            If Right(sSpeCode, 1) = "1" Then
                dRate(0) = Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
                dRate(1) = (Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6)) + Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6))) * 0.01
                dRate(2) = dRate(1)
                dRate(3) = Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "LA1") + 3, 6)) * 0.01
            Else
                dRate(0) = Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
                dRate(1) = (Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6))) * 0.01
                dRate(2) = (Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6)) + Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "LA1") + 3, 6))) * 0.01
                dRate(3) = dRate(2)
            End If
        Else
            dRate(0) = Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
            dRate(1) = (Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6))) * 0.01
            dRate(2) = Val(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6)) * 0.01
            dRate(3) = dRate(2)
        End If

        ' IDs start equal to the slot index so rules can address rows by original number; inserted
        ' rows get -1 and never match such a lookup.
        nRow = 0
        For i = 0 To 39
            ValWork.ID(i) = CShort(i)
        Next

        ' dtPlant0 holds the HC = 0 rows, the condition templates for each column; dtPlant holds
        ' the rows for this cHC, applied in Col order.
        sSql = "SELECT * FROM Planttable WHERE Kind = '" & Replace(sKind, "'", "''") & "'AND HC = 0 ORDER BY Col,HC;"
        dtPlant0 = gclsDbVal.DataTable(sSql)
        sSql = "SELECT * FROM Planttable WHERE Kind='" & Replace(sKind, "'", "''") & "' AND HC=" & cHC & " ORDER BY Col,HC;"
        Using dtPlant As DataTable = gclsDbVal.DataTable(sSql)
            If Not dtPlant Is Nothing AndAlso dtPlant.Rows.Count > 0 Then
                For nRec = 0 To dtPlant.Rows.Count - 1
                    ' Col 0 to 49 are base rows applied in order without conditions; Col 50 to 98
                    ' are conditional rules, each matched by Col to a template in dtPlant0. Rows
                    ' with any other Col are ignored.
                    Select Case ThatsNullNum(dtPlant.Rows(nRec).Item("Col"), 0)
                        Case 0 To 49
                            If Len(ThatsNull(dtPlant.Rows(nRec).Item("Code"))) > 0 Then
                                Select Case ThatsNull(dtPlant.Rows(nRec).Item("Code"))
                                    ' Base code "5" changes one entry of the comma list Zappi
                                    ' instead of adding a row. nRow is reused here as the entry
                                    ' counter, so the next base row is stored from the slot where
                                    ' that count ended.
                                    Case "5"
                                        nRow = 1
                                        nPos = CShort(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 3))
                                        sWord = ""
                                        sZappiNew = ""
                                        ' A trailing comma is added so the loop also closes the
                                        ' last entry, and is removed afterwards. The chosen entry
                                        ' (1-based, Number item 3) combines as percentages: an
                                        ' existing 10 and a new 20 give 110 × 120 × 0.01 − 100 =
                                        ' 32.00, while an empty or zero entry takes the new value
                                        ' as is. bZappi marks the entry so a row is added for it
                                        ' after the detail rows.
                                        ValData.Zappi = ValData.Zappi & IIf(Right(ValData.Zappi, 1) = ",", "", ",")
                                        bZappi(nPos) = True
                                        For n = 1 To Len(ValData.Zappi)
                                            If Mid(ValData.Zappi, n, 1) = "," Then
                                                If nRow = nPos Then
                                                    If Val(sWord) <> 0 Then
                                                        sZappiNew = sZappiNew & VB6.Format((ThatsNullCur(sWord, 0) + 100) * (ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0) + 100) * 0.01 - 100, "0.00") & ","
                                                    Else
                                                        sZappiNew = sZappiNew & VB6.Format(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), "0.00") & ","
                                                    End If
                                                Else
                                                    sZappiNew = sZappiNew & sWord & ","
                                                End If
                                                nRow = nRow + 1
                                                sWord = ""
                                            Else
                                                sWord = sWord & Mid(ValData.Zappi, n, 1)
                                            End If
                                        Next
                                        ValData.Zappi = Left(sZappiNew, Len(sZappiNew) - 1)
                                    Case Else
                                        ' Any other code becomes a detail row at slot nRow with
                                        ' the row's Zappi, Code, and its Number as the quantity.
                                        ValWork.Zappi(nRow) = ThatsNull(dtPlant.Rows(nRec).Item("Zappi"))
                                        ValWork.Code(nRow) = ThatsNull(dtPlant.Rows(nRec).Item("Code"))
                                        ValWork.Quantity(nRow) = CDec(ThatsNull(dtPlant.Rows(nRec).Item("Number")))
                                        ValWork.OutLine(nRow) = ""
                                End Select
                                nRow = nRow + 1
                            End If
                        ' nGroup counts every conditional row reached, applied or not, so each
                        ' rule keeps a fixed bit position; only rows that pass the checks add 2 ^
                        ' nGroup to nCodeSub at the end. Rules at positions 1 and 3 applied give
                        ' nCodeSub = 2 + 8 = 10.
                        Case 50 To 98
                            If nGroup < 1 Then
                                nGroup = 1
                            Else
                                nGroup = nGroup + 1
                            End If
                            ' Only rows whose Number holds a semicolon are rules; the others
                            ' change nothing but nGroup.
                            If InStr(ThatsNull(dtPlant.Rows(nRec).Item("Number")), ";") <> 0 Then
                                If Not dtPlant0 Is Nothing Then
                                    For nRec0 = 0 To dtPlant0.Rows.Count - 1
                                        If ThatsNull(dtPlant0.Rows(nRec0).Item("Col")) = ThatsNull(dtPlant.Rows(nRec).Item("Col")) Then
                                            sCond = ThatsNull(dtPlant0.Rows(nRec0).Item("Code"))
                                            sDisp = ThatsNull(dtPlant0.Rows(nRec0).Item("Disp"))
                                            sZappiCond = ThatsNull(dtPlant0.Rows(nRec0).Item("Zappi"))
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' The rule applies only if one of its template's Code items
                                ' appears anywhere in the condition string; items are read in turn
                                ' until an empty one is returned, and Continue For skips the rule
                                ' when none is found.
                                nPos = 0
                                For n = 1 To 39
                                    sWord = ChooseData(sCond, CShort(n))
                                    If Len(sWord) = 0 Then
                                        Exit For
                                    End If
                                    If InStr(sAutoCalcCondition, sWord) > 0 Then
                                        nPos = 1
                                        Exit For
                                    End If
                                Next
                                If nPos = 0 Then
                                    Continue For
                                End If
                                ' Template Zappi items work the other way: if any of them appears
                                ' in the condition string the rule is skipped.
                                If Len(sZappiCond) > 0 Then
                                    bSkip = False
                                    For n = 1 To 39
                                        If Len(ChooseData(sZappiCond, CShort(n))) = 0 Then
                                            Exit For
                                        End If
                                        If InStr(sAutoCalcCondition, ChooseData(sZappiCond, CShort(n))) > 0 Then
                                            bSkip = True
                                            Exit For
                                        End If
                                    Next
                                    If bSkip Then
                                        Continue For
                                    End If
                                End If
                                ' Number item 3 minus 1 is the original row number the rule
                                ' targets. If no slot has an ID at or above it, Exit For leaves
                                ' the record loop, so every later Planttable row is ignored as
                                ' well.
                                nRow = CShort(ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 3), 0) - 1)
                                For nPos = 0 To 39
                                    If ValWork.ID(nPos) >= nRow Then
                                        Exit For
                                    End If
                                Next
                                If nPos = 40 Then
                                    Exit For
                                End If
                                ' Number item 2 selects the action: 1 replace, 2 insert, 3 delete,
                                ' 4 and 5 adjust Zappi entries, 10 a scale-dependent row, 21 and
                                ' 22 add to or multiply a quantity, 25 pick one option, 100 to 114
                                ' quantity and size calculations, 999 clear the label.
                                Select Case ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 2)
                                    Case "1"
                                        ' Replace overwrites the row whose ID equals the target
                                        ' and keeps its ID, so later rules can still find it.
                                        For nPos = 0 To 39
                                            If ValWork.ID(nPos) = nRow Then
                                                Exit For
                                            End If
                                        Next
                                        If nPos = 40 Then
                                            Exit For
                                        End If
                                        ValWork.Zappi(nPos) = ThatsNull(dtPlant.Rows(nRec).Item("Zappi"))
                                        ValWork.Code(nPos) = ThatsNull(dtPlant.Rows(nRec).Item("Code"))
                                        ValWork.Quantity(nPos) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0)
                                        ValWork.OutLine(nPos) = ""
                                    Case "2"
                                        ' Insert shifts the rows from the first ID at or above the
                                        ' target down one slot, moving slot 39 into the spare slot
                                        ' 40, and marks the new row with ID -1 so later ID lookups
                                        ' pass over it.
                                        For nPos = 0 To 39
                                            If ValWork.ID(nPos) >= nRow Then
                                                Exit For
                                            End If
                                        Next
                                        If nPos = 40 Then
                                            Exit For
                                        End If
                                        For n = 39 To nPos Step -1
                                            ValWork.Zappi(n + 1) = ValWork.Zappi(n)
                                            ValWork.ID(n + 1) = ValWork.ID(n)
                                            ValWork.Code(n + 1) = ValWork.Code(n)
                                            ValWork.Quantity(n + 1) = ValWork.Quantity(n)
                                            ValWork.OutLine(n + 1) = ValWork.OutLine(n)
                                        Next
                                        ValWork.Zappi(nPos) = ThatsNull(dtPlant.Rows(nRec).Item("Zappi"))
                                        ValWork.ID(nPos) = -1
                                        ValWork.Code(nPos) = ThatsNull(dtPlant.Rows(nRec).Item("Code"))
                                        ValWork.Quantity(nPos) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0)
                                        ValWork.OutLine(nPos) = ""
                                    Case "3"
                                        ' Delete pulls the rows after the target up one slot and
                                        ' blanks slot 39 with ID -1.
                                        For nPos = 0 To 39
                                            If ValWork.ID(nPos) = nRow Then
                                                Exit For
                                            End If
                                        Next
                                        If nPos = 40 Then
                                            Exit For
                                        End If
                                        For n = nPos + 1 To 39
                                            ValWork.Zappi(n - 1) = ValWork.Zappi(n)
                                            ValWork.ID(n - 1) = ValWork.ID(n)
                                            ValWork.Code(n - 1) = ValWork.Code(n)
                                            ValWork.Quantity(n - 1) = ValWork.Quantity(n)
                                            ValWork.OutLine(n - 1) = ValWork.OutLine(n)
                                        Next
                                        ValWork.Zappi(39) = ""
                                        ValWork.ID(39) = -1
                                        ValWork.Code(39) = ""
                                        ValWork.Quantity(39) = 0
                                        ValWork.OutLine(39) = ""
                                    Case "4"
                                        ' Action 4 always adjusts Zappi entry 8, and its item 1 is
                                        ' a factor rather than a percentage: with factor 1.1 an
                                        ' empty entry becomes 1.1 × 100 − 100 = 10.00 and an
                                        ' existing 10 becomes 110 × 110 × 0.01 − 100 = 21.00.
                                        nRow = 1
                                        nPos = 8
                                        sWord = ""
                                        sZappiNew = ""
                                        ValData.Zappi = ValData.Zappi & IIf(Right(ValData.Zappi, 1) = ",", "", ",")
                                        bZappi(nPos) = True
                                        For n = 1 To Len(ValData.Zappi)
                                            If Mid(ValData.Zappi, n, 1) = "," Then
                                                If nRow = nPos Then
                                                    If Val(sWord) <> 0 Then
                                                        sZappiNew = sZappiNew & VB6.Format((ThatsNullCur(sWord, 0) + 100) * (ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0) * 100) * 0.01 - 100, "0.00") & ","
                                                    Else
                                                        sZappiNew = sZappiNew & VB6.Format(ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0) * 100 - 100, "0.00") & ","
                                                    End If
                                                Else
                                                    sZappiNew = sZappiNew & sWord & ","
                                                End If
                                                nRow = nRow + 1
                                                sWord = ""
                                            Else
                                                sWord = sWord & Mid(ValData.Zappi, n, 1)
                                            End If
                                        Next
                                        ValData.Zappi = Left(sZappiNew, Len(sZappiNew) - 1)
                                    Case "5"
                                        ' Action 5 is the same percentage update as base code 5,
                                        ' except that an item 1 of exactly "0" writes 0.00 where
                                        ' the formula would have kept the old entry.
                                        nRow = 1
                                        nPos = CShort(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 3))
                                        sWord = ""
                                        sZappiNew = ""
                                        ValData.Zappi = ValData.Zappi & IIf(Right(ValData.Zappi, 1) = ",", "", ",")
                                        bZappi(nPos) = True
                                        For n = 1 To Len(ValData.Zappi)
                                            If Mid(ValData.Zappi, n, 1) = "," Then
                                                If nRow = nPos Then
                                                    If ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1) = "0" Then
                                                        sZappiNew = sZappiNew & "0.00,"
                                                    ElseIf Val(sWord) <> 0 Then
                                                        sZappiNew = sZappiNew & VB6.Format((ThatsNullCur(sWord, 0) + 100) * (ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0) + 100) * 0.01 - 100, "0.00") & ","
                                                    Else
                                                        sZappiNew = sZappiNew & VB6.Format(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), "0.00") & ","
                                                    End If
                                                Else
                                                    sZappiNew = sZappiNew & sWord & ","
                                                End If
                                                nRow = nRow + 1
                                                sWord = ""
                                            Else
                                                sWord = sWord & Mid(ValData.Zappi, n, 1)
                                            End If
                                        Next
                                        ValData.Zappi = Left(sZappiNew, Len(sZappiNew) - 1)
                                    Case "10"
                                        ' Action 10 picks a rate by size: cHC below 0.02 uses
                                        ' none, below 0.05 dRate(0), below 0.6 dRate(1), below 3
                                        ' dRate(2), otherwise dRate(3). The rule matches when that
                                        ' rate lies from Number item 4 up to, but not including,
                                        ' item 5; cHC 0.3 with dRate(1) 0.12 and items 0.1 and 0.2
                                        ' matches.
                                        sCond = ""
                                        Select Case Mid(sSpeCode, 3, 1)
                                            Case "2", "6"
                                                If cHC < 0.02 Then
                                                ElseIf cHC < 0.05 Then
                                                    If dRate(0) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(0) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf cHC < 0.6 Then
                                                    If dRate(1) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(1) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf cHC < 3 Then
                                                    If dRate(2) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(2) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf dRate(3) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(3) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                    sCond = "YES"
                                                End If
                                            Case "4"
                                                If cHC < 0.02 Then
                                                ElseIf cHC < 0.05 Then
                                                    If dRate(0) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(0) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf cHC < 0.6 Then
                                                    If dRate(1) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(1) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf cHC < 3 Then
                                                    If dRate(2) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(2) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf dRate(3) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(3) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                    sCond = "YES"
                                                End If
                                            Case Else
                                                If cHC < 0.02 Then
                                                ElseIf cHC < 0.05 Then
                                                    If dRate(0) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(0) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf cHC < 0.6 Then
                                                    If dRate(1) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(1) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf cHC < 3 Then
                                                    If dRate(2) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(2) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                        sCond = "YES"
                                                    End If
                                                ElseIf dRate(3) >= ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 4), 0) And dRate(3) < ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 5), 0) Then
                                                    sCond = "YES"
                                                End If
                                        End Select
                                        ' No match: Continue For moves to the next Planttable row,
                                        ' so the rule adds no label and no code bit.
                                        If Len(sCond) = 0 Then
                                            Continue For
                                        End If
                                        ' On a match 施工規模 is appended to the local condition
                                        ' string so later rules can test for it, Zappi entry 8
                                        ' gets the percentage update, and the first slot whose ID
                                        ' reaches Number item 6 minus 1 is overwritten. A Disp
                                        ' item 2 of % (after narrowing) scales the quantity by
                                        ' 0.01, and the text between the brackets in Disp becomes
                                        ' the label.
                                        If sCond = "YES" Then
                                            bZappi(8) = True
                                            sAutoCalcCondition = sAutoCalcCondition & "施工規模"
                                            nRow = 1
                                            nPos = 8
                                            sWord = ""
                                            sZappiNew = ""
                                            ValData.Zappi = ValData.Zappi & IIf(Right(ValData.Zappi, 1) = ",", "", ",")
                                            bZappi(nPos) = True
                                            For n = 1 To Len(ValData.Zappi)
                                                If Mid(ValData.Zappi, n, 1) = "," Then
                                                    If nRow = nPos Then
                                                        If Val(sWord) <> 0 Then
                                                            sZappiNew = sZappiNew & VB6.Format((ThatsNullCur(sWord, 0) + 100) * (ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0) + 100) * 0.01 - 100, "0.00") & ","
                                                        Else
                                                            sZappiNew = sZappiNew & VB6.Format(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), "0.00") & ","
                                                        End If
                                                    Else
                                                        sZappiNew = sZappiNew & sWord & ","
                                                    End If
                                                    nRow = nRow + 1
                                                    sWord = ""
                                                Else
                                                    sWord = sWord & Mid(ValData.Zappi, n, 1)
                                                End If
                                            Next
                                            ValData.Zappi = Left(sZappiNew, Len(sZappiNew) - 1)
                                            nRow = CShort(ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 6), 0) - 1)
                                            For nPos = 0 To 39
                                                If ValWork.ID(nPos) >= nRow Then
                                                    Exit For
                                                End If
                                            Next
                                            If nPos = 40 Then
                                                Exit For
                                            End If
                                            ValWork.Zappi(nPos) = ThatsNull(dtPlant.Rows(nRec).Item("Zappi"))
                                            ValWork.Code(nPos) = ThatsNull(dtPlant.Rows(nRec).Item("Code"))
                                            ValWork.Quantity(nPos) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0) * IIf(StrConv(ThatsNull(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Disp")), 2)), VbStrConv.Narrow, 0) = "%", 0.01, 1)
                                            ValWork.OutLine(nPos) = ""
                                            sDisp2 = ThatsNull(dtPlant.Rows(nRec).Item("Disp"))
                                            If InStr(sDisp2, "[") <> 0 Then
                                                sCond = Mid(sDisp2, InStr(sDisp2, "[") + 1, InStr(sDisp2, "]") - InStr(sDisp2, "[") - 1)
                                            Else
                                                sCond = ""
                                            End If
                                        End If
                                    Case "21"
                                        ' Adds Number item 1 to the quantity of the row whose
                                        ' original number is the target; an unknown target ends
                                        ' the record loop.
                                        For nPos = 0 To 39
                                            If ValWork.ID(nPos) = nRow Then
                                                Exit For
                                            End If
                                        Next
                                        If nPos = 40 Then
                                            Exit For
                                        End If
                                        ValWork.Quantity(nPos) = ValWork.Quantity(nPos) + ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0)
                                    Case "22"
                                        ' Multiplies the target row's quantity by Number item 1
                                        ' and rounds it to 4 decimals through RoundCur2.
                                        For nPos = 0 To 39
                                            If ValWork.ID(nPos) = nRow Then
                                                Exit For
                                            End If
                                        Next
                                        If nPos = 40 Then
                                            Exit For
                                        End If
                                        ValWork.Quantity(nPos) = RoundCur2(ValWork.Quantity(nPos) * ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0), 4)
                                    Case "25"
                                        ' Action 25 walks the template items until one appears in
                                        ' the condition string; each option passed over adds its
                                        ' own bit 2 ^ nGroup and moves nGroup on, so every option
                                        ' keeps a distinct bit. The position n then picks the code
                                        ' (Code item n) and the factor (Number item n + 2) for
                                        ' that option.
                                        For n = 1 To 39
                                            If InStr(sAutoCalcCondition, ChooseData(sCond, CShort(n))) > 0 Then
                                                Exit For
                                            End If
                                            nCodeSub = CInt(nCodeSub + 2 ^ nGroup)
                                            nGroup = nGroup + 1
                                        Next
                                        sWord = ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), CShort(n + 2))
                                        sCond = ChooseData(sCond, CShort(n))
                                        ' nPos still holds the slot found by the first-ID search
                                        ' above the action switch; slot 0 is never written here.
                                        If nPos > 0 And Len(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Code")), CShort(n))) > 0 Then
                                            ValWork.Code(nPos) = ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Code")), CShort(n))
                                            ValWork.Quantity(nPos) = ThatsNullCur(sWord, 0)
                                        End If
                                        ' A Zappi list names original row numbers (1-based) whose
                                        ' quantities are multiplied by the factor, and "99" means
                                        ' none. With no Zappi the factor instead updates Zappi
                                        ' entry 8 the same way as action 4.
                                        If Len(ThatsNull(dtPlant.Rows(nRec).Item("Zappi"))) > 0 Then
                                            If ThatsNull(dtPlant.Rows(nRec).Item("Zappi")) <> "99" Then
                                                For n = 1 To 40
                                                    If Len(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Zappi")), CShort(n))) = 0 Then
                                                        Exit For
                                                    End If
                                                    nRow = CShort(ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Zappi")), CShort(n)), 0) - 1)
                                                    For nPos = 0 To 39
                                                        If ValWork.ID(nPos) = nRow Then
                                                            ValWork.Quantity(nPos) = ValWork.Quantity(nPos) * ThatsNullCur(sWord, 0)
                                                            Exit For
                                                        End If
                                                    Next
                                                Next
                                            End If
                                        Else
                                            sRate = sWord
                                            nRow = 1
                                            nPos = 8
                                            sWord = ""
                                            sZappiNew = ""
                                            ValData.Zappi = ValData.Zappi & IIf(Right(ValData.Zappi, 1) = ",", "", ",")
                                            bZappi(nPos) = True
                                            For n = 1 To Len(ValData.Zappi)
                                                If Mid(ValData.Zappi, n, 1) = "," Then
                                                    If nRow = nPos Then
                                                        If ThatsNullNum(sWord, 0) <> 0 Then
                                                            sZappiNew = sZappiNew & VB6.Format((ThatsNullCur(sWord, 0) + 100) * (ThatsNullCur(sRate, 0) * 100) * 0.01 - 100, "0.00") & ","
                                                        Else
                                                            sZappiNew = sZappiNew & VB6.Format(ThatsNullCur(sRate, 0) * 100 - 100, "0.00") & ","
                                                        End If
                                                    Else
                                                        sZappiNew = sZappiNew & sWord & ","
                                                    End If
                                                    nRow = nRow + 1
                                                    sWord = ""
                                                Else
                                                    sWord = sWord & Mid(ValData.Zappi, n, 1)
                                                End If
                                            Next
                                            ValData.Zappi = Left(sZappiNew, Len(sZappiNew) - 1)
                                        End If
                                        ' Code item 1 is appended to the local condition string so
                                        ' later rules can test for this choice.
                                        sAutoCalcCondition = sAutoCalcCondition & ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Code")), 1)
                                    Case "100"
                                        ' Actions 100 and 101 only store parameters for action
                                        ' 102: cWork(1) the base limit and cWork(2) the base
                                        ' quantity, cWork(3) the step and cWork(4) the increment
                                        ' per step.
                                        cWork(1) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 3), 0)
                                        cWork(2) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0)
                                        sCond = ""
                                    Case "101"
                                        cWork(3) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 3), 0)
                                        cWork(4) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0)
                                        sCond = ""
                                    Case "102"
                                        ' Action 102 reads the number between the template markers
                                        ' sCond item 1 and item 2 in the condition string. Up to
                                        ' the limit the quantity is the base; above it each
                                        ' started step adds the increment, so limit 10, base 2,
                                        ' step 5, increment 1 and value 22 give 2 + 3 = 5.
                                        cWork(0) = ThatsNullCur(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sCond, 1)) + Len(ChooseData(sCond, 1)), InStr(sAutoCalcCondition, ChooseData(sCond, 2)) - InStr(sAutoCalcCondition, ChooseData(sCond, 1)) - Len(ChooseData(sCond, 1))), 0)
                                        If cWork(0) <= cWork(1) Then
                                            cWork(5) = cWork(2)
                                        Else
                                            cWork(5) = cWork(2)
                                            cWork(0) = cWork(0) - cWork(1)
                                            Do While cWork(0) > 0
                                                cWork(5) = cWork(5) + cWork(4)
                                                cWork(0) = cWork(0) - cWork(3)
                                            Loop
                                        End If
                                        For nPos = 0 To 39
                                            If ValWork.ID(nPos) = nRow Then
                                                Exit For
                                            End If
                                        Next
                                        If nPos = 40 Then
                                            Continue For
                                        End If
                                        ValWork.Quantity(nPos) = cWork(5)
                                        ' The value times 100, rounded, becomes the size part of
                                        ' the new code, so 22 gives 2200; the label becomes the
                                        ' condition text from the first marker to two characters
                                        ' into the second.
                                        nCodeSize = CInt(RoundCur2(ThatsNullNum(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sCond, 1)) + Len(ChooseData(sCond, 1)), InStr(sAutoCalcCondition, ChooseData(sCond, 2)) - InStr(sAutoCalcCondition, ChooseData(sCond, 1)) - Len(ChooseData(sCond, 1))), 0) * 100, 0))
                                        sCond = Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sCond, 1)), InStr(sAutoCalcCondition, ChooseData(sCond, 2)) - InStr(sAutoCalcCondition, ChooseData(sCond, 1)) + 2)
                                    Case "105"
                                        cWork(0) = ThatsNullCur(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sCond, 1)) + Len(ChooseData(sCond, 1)), InStr(sAutoCalcCondition, ChooseData(sCond, 2)) - InStr(sAutoCalcCondition, ChooseData(sCond, 1)) - Len(ChooseData(sCond, 1))), 0)
                                        nCodeSize = CInt(RoundCur2(cWork(0) * 100, 0))
                                        sCond = Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sCond, 1)), InStr(sAutoCalcCondition, ChooseData(sCond, 2)) - InStr(sAutoCalcCondition, ChooseData(sCond, 1)) + 2)
                                        ' When none of 8t, 4t or 2t appears in the condition
                                        ' string, 8t is appended as the default for later rules.
                                        If InStr(sAutoCalcCondition, "8t") + InStr(sAutoCalcCondition, "4t") + InStr(sAutoCalcCondition, "2t") = 0 Then
                                            sAutoCalcCondition = sAutoCalcCondition & "8t"
                                        End If
                                    Case "106"
                                        ' Action 106 treats a missing value as 1, with size 1 and
                                        ' a 運搬1㎞ prefix on the label, then takes the code of the
                                        ' first HC > 0 row of the same Kind and Col whose Number
                                        ' item 1 is at or above the value, scanning in HC order.
                                        If cWork(0) = 0 Then
                                            cWork(0) = 1
                                            nCodeSize = 1
                                            sCond = "運搬1㎞ " & sCond
                                        End If
                                        sSql = "SELECT * FROM PlantTable WHERE Kind ='" & Replace(ThatsNull(dtPlant.Rows(nRec).Item("Kind")), "'", "''") & "' AND COL = " & ThatsNull(dtPlant.Rows(nRec).Item("Col")) & " AND HC > 0 ORDER BY HC;"
                                        Using dtHC As DataTable = gclsDbVal.DataTable(sSql)
                                            If Not dtHC Is Nothing AndAlso dtHC.Rows.Count > 0 Then
                                                For nHC = 0 To dtHC.Rows.Count - 1
                                                    If cWork(0) <= Val(ChooseData(ThatsNull(dtHC.Rows(nHC).Item("Number")), 1)) Then
                                                        ValWork.Code(nPos) = CStr(dtHC.Rows(nHC).Item("Code"))
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End Using
                                        ' This label goes in front of vStand2, unlike the general
                                        ' step after the switch, which appends; it is skipped when
                                        ' vStand2 already contains it.
                                        If Len(ValData.vStand2) = 0 Then
                                            ValData.vStand2 = sCond
                                        ElseIf InStr(ValData.vStand2, sCond) = 0 Then
                                            ValData.vStand2 = sCond & " " & ValData.vStand2
                                        End If
                                        sCond = ""
                                    Case "107"
                                        cWork(2) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0)
                                        ' The quantity is 1000 divided by Number item 1, to 2
                                        ' decimals, so an item 1 of 250 gives 4.00.
                                        ValWork.Quantity(nPos) = ThatsNullCur(RoundCur2(1000 / cWork(2), 2), 0)
                                        sCond = ""
                                    Case "110"
                                        cWork(0) = ThatsNullCur(Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sCond, 1)) + Len(ChooseData(sCond, 1)), InStr(sAutoCalcCondition, ChooseData(sCond, 2)) - InStr(sAutoCalcCondition, ChooseData(sCond, 1)) - Len(ChooseData(sCond, 1))), 0)
                                        ' Unlike 102 and 105, the scaled value is written to
                                        ' nCodeSub rather than nCodeSize, replacing the bits
                                        ' gathered so far; this rule's own bit is added after the
                                        ' switch.
                                        nCodeSub = CInt(RoundCur2(cWork(0) * 100, 0))
                                        sCond = Mid(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sCond, 1)), InStr(sAutoCalcCondition, ChooseData(sCond, 2)) - InStr(sAutoCalcCondition, ChooseData(sCond, 1)) + 2)
                                    Case "111"
                                        sCond = ""
                                        ' Action 111 compares the value with the thresholds in
                                        ' Number items 4 to 23 and uses the first that is not
                                        ' smaller: its position n gives the code from Disp item n
                                        ' + 1, and the quantity is vQuite divided by Number item
                                        ' 1, to 2 decimals.
                                        If cWork(0) = 0 Then
                                            cWork(0) = 1
                                            nCodeSub = 1
                                        End If
                                        For n = 1 To 20
                                            If cWork(0) <= Val(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), CShort(n + 3))) Then
                                                sCond = ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Disp")), 1) & sCond
                                                ValWork.Code(nPos) = ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Disp")), CShort(n + 1))
                                                ValWork.Quantity(nPos) = ThatsNullCur(RoundCur2(ThatsNullCur(ValData.vQuite, 0) / ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0), 2), 0)
                                                Exit For
                                            End If
                                        Next
                                        If Len(ValData.vStand2) = 0 Then
                                            ValData.vStand2 = sCond
                                        ElseIf InStr(ValData.vStand2, sCond) = 0 Then
                                            ValData.vStand2 = sCond & " " & ValData.vStand2
                                        End If
                                        sCond = ""
                                    Case "112"
                                        ' Actions 112 and 113 read the number between the sDisp
                                        ' markers into cWork(0) and cWork(1), searching for the
                                        ' end marker only after the start; when the end marker is
                                        ' not found after it, the value is 0. The label is sCond
                                        ' item 1, the number, then sCond item 2.
                                        nStart = InStr(sAutoCalcCondition, ChooseData(sDisp, 1)) + Len(ChooseData(sDisp, 1))
                                        nEnd = InStr(nStart, sAutoCalcCondition, ChooseData(sDisp, 2))
                                        If nEnd > nStart Then
                                            cWork(0) = ThatsNullCur(Mid(sAutoCalcCondition, nStart, nEnd - nStart), 0)
                                        Else
                                            cWork(0) = 0
                                        End If
                                        sCond = ChooseData(sCond, 1) & cWork(0) & ChooseData(sCond, 2)
                                    Case "113"
                                        nStart = InStr(sAutoCalcCondition, ChooseData(sDisp, 1)) + Len(ChooseData(sDisp, 1))
                                        nEnd = InStr(nStart, sAutoCalcCondition, ChooseData(sDisp, 2))
                                        If nEnd > nStart Then
                                            cWork(1) = ThatsNullCur(Mid(sAutoCalcCondition, nStart, nEnd - nStart), 0)
                                        Else
                                            cWork(1) = 0
                                        End If
                                        sCond = ChooseData(sCond, 1) & cWork(1) & ChooseData(sCond, 2)
                                    Case "114"
                                        cWork(2) = ThatsNullCur(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 1), 0)
                                        ' The quantity is vQuite × (cWork(0) + cWork(1)) × Number
                                        ' item 1 to 4 decimals, and the size part packs both
                                        ' numbers: 3 and 2 give 3 × 10000 + 2 × 100 = 30200.
                                        ' bNoCheckQuant makes the whole record skip
                                        ' CheckValWorkQuant.
                                        ValWork.Quantity(nPos) = ThatsNullCur(RoundCur2(ThatsNullCur(ValData.vQuite, 0) * (cWork(0) + cWork(1)) * cWork(2), 4), 0)
                                        nCodeSize = CInt(cWork(0) * 10000 + cWork(1) * 100)
                                        bNoCheckQuant = True
                                    Case "999"
                                        sCond = ""
                                End Select
                                ' When the row has an action, its label is appended to vStand2
                                ' unless already present, and its bit is added to nCodeSub.
                                If Len(ChooseData(ThatsNull(dtPlant.Rows(nRec).Item("Number")), 2)) > 0 Then
                                    If Len(ValData.vStand2) = 0 Then
                                        ValData.vStand2 = sCond
                                    ElseIf InStr(ValData.vStand2, sCond) = 0 Then
                                        ValData.vStand2 = ValData.vStand2 & " " & sCond
                                    End If
                                End If
                                nCodeSub = CInt(nCodeSub + 2 ^ nGroup)
                            End If
                    End Select
                Next
            End If
        End Using
        dtPlant0.Dispose()
        dtPlant0 = Nothing

        ' IDs are renumbered 1 to 40 by slot, and the scan from the bottom finds the last detail
        ' row: a code of 15 or more characters, or one whose first ten characters sort above
        ' 0000002000. The added Zappi rows and the closing rows go after it, and capping at 37
        ' leaves room for them.
        nRow = 999
        For i = 39 To 0 Step -1
            ValWork.ID(i) = CShort(i + 1)
            If nRow = 999 Then
                If Len(ValWork.Code(i)) >= 15 Then
                    nRow = CShort(i)
                ElseIf Left(ValWork.Code(i), gnCodeKeta積算資料) > "0000002000" Then
                    nRow = CShort(i)
                End If
            End If
        Next
        If nRow > 37 Then
            nRow = 37
        End If
        ' Each marked Zappi entry from 2 to 8 gets a row with code i + 2 as ten digits and
        ' quantity 1, inserted after the last detail row, so entry 8 gives 0000000010.
        For i = 2 To 8
            If bZappi(i) Then
                For n = 39 To nRow + 1 Step -1
                    ValWork.Zappi(n + 1) = ValWork.Zappi(n)
                    ValWork.Code(n + 1) = ValWork.Code(n)
                    ValWork.Quantity(n + 1) = ValWork.Quantity(n)
                    ValWork.OutLine(n + 1) = ValWork.OutLine(n)
                Next
                ValWork.Zappi(nRow + 1) = ""
                ValWork.Code(nRow + 1) = VB6.Format(i + 2, "0000000000")
                ValWork.Quantity(nRow + 1) = 1
                ValWork.OutLine(nRow + 1) = ""
                nRow = nRow + 1
            End If
        Next
        If nRow > 38 Then
            nRow = 38
        End If
        ' Opens three slots after nRow and fills them with 0000000003, 0000000001 and 0000000100,
        ' the values InitCriCodeRange gives 諸雑費, 計1 and 空白行; 0000000001 is also where
        ' CheckValWorkQuant stops.
        For i = 1 To 3
            For n = 39 To nRow + 1 Step -1
                ValWork.Zappi(n + 1) = ValWork.Zappi(n)
                ValWork.Code(n + 1) = ValWork.Code(n)
                ValWork.Quantity(n + 1) = ValWork.Quantity(n)
                ValWork.OutLine(n + 1) = ValWork.OutLine(n)
            Next
        Next
        ValWork.Zappi(nRow + 1) = ""
        ValWork.Code(nRow + 1) = "0000000003"
        ValWork.Quantity(nRow + 1) = 1
        ValWork.OutLine(nRow + 1) = ""
        ValWork.Zappi(nRow + 2) = ""
        ValWork.Code(nRow + 2) = "0000000001"
        ValWork.Quantity(nRow + 2) = 0
        ValWork.OutLine(nRow + 2) = ""
        ValWork.Zappi(nRow + 3) = ""
        ValWork.Code(nRow + 3) = "0000000100"
        ValWork.Quantity(nRow + 3) = 0
        ValWork.OutLine(nRow + 3) = ""
        ValOneErase(False, ValWork)

        ' The new code is the source code plus the bit number, zero-padded to a total of
        ' gnCodeKeta代価表SpeMadeMin (35) characters; with a size, six size digits come first and the
        ' bits are padded to 29 minus the source length, which again totals 35. A 20-character
        ' source with nCodeSub 10 and no size gets 000000000000010 appended.
        sTable = "Val" & Left(sNewCode, 3)
        If nCodeSize = 0 Then
            sNewCode = sNewCode & VB6.Format(nCodeSub, New String("0"c, gnCodeKeta代価表SpeMadeMin - Len(sNewCode)))
        Else
            sNewCode = sNewCode & VB6.Format(nCodeSize, "000000") & VB6.Format(nCodeSub, New String("0"c, 29 - Len(sNewCode)))
        End If

        ' If a record with the new code already exists, its JPer and any positive Quantity2 values
        ' are kept; Quantity2 is matched by row order, so detail row k of the old record feeds
        ' slot k.
        sSql = "SELECT JPer FROM " & sTable & " WHERE Code='" & Replace(sNewCode, "'", "''") & "';"
        Using dtJPer As DataTable = gclsDbVal.DataTable(sSql)
            If Not dtJPer Is Nothing AndAlso dtJPer.Rows.Count > 0 Then
                If Len(ThatsNull(dtJPer.Rows(0).Item(0))) > 0 Then
                    ValData.JPer = CSng(ThatsNullCur(dtJPer.Rows(0).Item(0), 0))
                End If
                bQuantity2 = False
                sSql = "SELECT [ID],[Code],[Quantity2] FROM  " & sTable & "s WHERE ValCode = '" & Replace(sNewCode, "'", "''") & "' ORDER BY [ID];"
                Using dtDetail As DataTable = gclsDbVal.DataTable(sSql)
                    If Not dtDetail Is Nothing AndAlso dtDetail.Rows.Count > 0 Then
                        For nDetail = 0 To dtDetail.Rows.Count - 1
                            If ThatsNullCur(dtDetail.Rows(nDetail).Item("Quantity2"), 0) > 0 Then
                                bQuantity2 = True
                                ValWork.Quantity2(nDetail) = ThatsNullCur(dtDetail.Rows(nDetail).Item("Quantity2"), 0)
                            End If
                        Next
                    End If
                End Using
            End If
        End Using

        If Not bNoCheckQuant Then
            CheckValWorkQuant(ValWork)
        End If

        ' Header and details are replaced in one transaction: old rows for the new code are
        ' deleted, the header is written with an empty Special, and one detail row is written per
        ' slot with a code. Quantity2 is written only when the earlier record had one.
        gclsDbVal.BeginTrans()
        gclsDbVal.Execute("DELETE * FROM " & sTable & " WHERE Code = '" & Replace(sNewCode, "'", "''") & "';")
        gclsDbVal.AddNew(sTable)
        gclsDbVal.AddData("Special", "")
        gclsDbVal.AddData("Code", sNewCode)
        gclsDbVal.AddData("vName", ValData.vName)
        gclsDbVal.AddData("vStand", ValData.vStand)
        gclsDbVal.AddData("vQuite", ValData.vQuite)
        gclsDbVal.AddData("vUnit", ValData.vUnit)
        gclsDbVal.AddData("Zappi", ValData.Zappi)
        gclsDbVal.AddData("outLine", ValData.OutLine)
        gclsDbVal.AddData("ReCode", ValData.ReCode)
        gclsDbVal.AddData("UserCode", ValData.UserCode)
        gclsDbVal.AddData("Reference", ValData.Reference)
        gclsDbVal.AddData("MakeDay", ValData.MakeDay)
        gclsDbVal.AddData("Search1", ValData.Search1)
        gclsDbVal.AddData("Search2", ValData.Search2)
        gclsDbVal.AddData("Search3", ValData.Search3)
        gclsDbVal.AddData("vStand2", ValData.vStand2)
        gclsDbVal.AddData("Message1", ValData.Message1)
        gclsDbVal.AddData("Message2", ValData.Message2)
        ' A negative JPer is stored as an empty value.
        gclsDbVal.AddData("Jper", IIf(ValData.JPer >= 0, ValData.JPer, ""))
        gclsDbVal.AddUpdate()
        gclsDbVal.Execute("DELETE * FROM " & sTable & "s WHERE ValCode = '" & Replace(sNewCode, "'", "''") & "';")
        For i = 0 To 39
            If ValWork.Code(i).Length > 0 Then
                gclsDbVal.AddNew(sTable & "s")
                gclsDbVal.AddData("ValCode", sNewCode)
                gclsDbVal.AddData("Zappi", ValWork.Zappi(i))
                gclsDbVal.AddData("ID", ValWork.ID(i))
                gclsDbVal.AddData("Code", ValWork.Code(i))
                gclsDbVal.AddData("Quantity", ValWork.Quantity(i))
                gclsDbVal.AddData("OutLine", ValWork.OutLine(i))
                If bQuantity2 Then
                    gclsDbVal.AddData("Quantity2", ValWork.Quantity2(i))
                End If
                gclsDbVal.AddUpdate()
            End If
        Next
        gclsDbVal.CommitTrans()
        ValData.Code = sNewCode
        MakePlantValData = sNewCode
    End Function

    ''' <summary>
    ''' Scanning from slot 38 upward, removes each row whose code is shorter than 15 characters,
    ''' whose ten-character prefix is a number above 100 and below 2000, and whose quantity is 1,
    ''' except the four listed codes. Going upward means the row moved into slot i has already been
    ''' checked. 0000000100 and the 0000000004 to 0000000010 rows fall outside the range and stay.
    ''' </summary>
    Private Function ValOneErase(ByVal mFlg As Boolean, ByRef ValWork As ValWorkType) As String
        On Error GoTo L1
        Dim i As Short
        Dim sRet As String = ""
        For i = 38 To 0 Step -1
            If Len(ValWork.Code(i)) < 15 And Val(Left(ValWork.Code(i), gnCodeKeta積算資料)) > 100 And Val(Left(ValWork.Code(i), gnCodeKeta積算資料)) < 2000 AndAlso ValWork.Quantity(i) = "1" Then
                If Not (ValWork.Code(i) = "0000000160" Or ValWork.Code(i) = "0000000353" Or ValWork.Code(i) = "00000019056" Or ValWork.Code(i) = "00000019194") Then
                    ValWorkMove(i + 1, 39, -1, ValWork)
                End If
            End If
        Next
        Return sRet
L1:
        Err.Clear()
    End Function

    ''' <summary>
    ''' Shifts Zappi, Code, Quantity and OutLine, but not ID or Quantity2, for rows M_min to M_max
    ''' by M_cnt slots. A positive count moves rows down starting from the end and blanks the opened
    ''' slots; a negative count moves rows up starting from the top, and with -1 only slot M_max is
    ''' blanked, so (5, 39, -1) moves 5 to 39 into 4 to 38 and clears 39.
    ''' </summary>
    Private Sub ValWorkMove(ByVal M_min As Short, ByVal M_max As Short, ByVal M_cnt As Short, ByRef ValWork As ValWorkType)
        Dim i As Short
        If M_cnt > 0 Then
            For i = 0 To M_max - M_min
                ValWork.Zappi(M_max - i + M_cnt) = ValWork.Zappi(M_max - i)
                ValWork.Code(M_max - i + M_cnt) = ValWork.Code(M_max - i)
                ValWork.Quantity(M_max - i + M_cnt) = ValWork.Quantity(M_max - i)
                ValWork.OutLine(M_max - i + M_cnt) = ValWork.OutLine(M_max - i)
            Next
            For i = M_min To M_min + M_cnt - 1
                ValWork.Zappi(i) = ""
                ValWork.Code(i) = ""
                ValWork.Quantity(i) = 0
                ValWork.OutLine(i) = ""
            Next
        Else
            For i = M_min To M_max
                ValWork.Zappi(i + M_cnt) = ValWork.Zappi(i)
                ValWork.Code(i + M_cnt) = ValWork.Code(i)
                ValWork.Quantity(i + M_cnt) = ValWork.Quantity(i)
                ValWork.OutLine(i + M_cnt) = ValWork.OutLine(i)
            Next
            For i = M_max To M_max + M_cnt + 1
                ValWork.Zappi(i) = ""
                ValWork.Code(i) = ""
                ValWork.Quantity(i) = 0
                ValWork.OutLine(i) = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rounds quantities to two decimals in the rows before the 0000000001 row: codes of 9 to 14
    ''' characters are padded to ten digits and tested against the 労務 range 8100000000 to
    ''' 8200000000, and codes of 15 or more are tested against a 15-digit range beginning 15. Other
    ''' rows, including empty slots, are left as they are.
    ''' </summary>
    Private Sub CheckValWorkQuant(ByRef ValWork As ValWorkType)
        Dim i As Integer
        For i = 0 To 40
            Dim sCode As String = ValWork.Code(i)
            If sCode = "0000000001" Then
                Exit For
            End If
            Select Case Len(sCode)
                Case Is < 9
                Case Is < 15
                    sCode = Left(sCode & "00000", gnCodeKeta積算資料)
                    Select Case sCode
                        Case Is < "8100000000"
                        Case Is < "8200000000"
                            ValWork.Quantity(i) = RoundCur2(ValWork.Quantity(i), 2)
                    End Select
                Case Else
                    sCode = Left(sCode & "000000", 15)
                    Select Case sCode
                        Case Is < "150000000000000"
                        Case Is < "160000000000000"
                            ValWork.Quantity(i) = RoundCur2(ValWork.Quantity(i), 2)
                    End Select
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Colours the item columns 2 to 6 of a price grid by the kind of each row, or greys columns 3
    ''' to 6 of every row when disabled. The highlight styles are switched on only when the grid has
    ''' more than two rows; with fewer, focus takes the normal colours so no cell stands out.
    ''' </summary>
    Friend Sub SetGridEnabledColor(ByRef gridCri As C1FlexGrid, ByVal bEnabled As Boolean)
        On Error Resume Next
        Dim nRow As Integer
        Dim nColorCri As Integer
        With gridCri
            If bEnabled Then    'セル色変更
                If .Rows.Count > 2 Then     '1:フォーカスを受け取った時のセルの色をデフォルト色を無効にしユーザー定義可にする
                    .HighLight = HighLightEnum.Always
                    .Styles.Editor.BackColor = gcolorGridFocusBackColor
                    .Styles.Editor.ForeColor = gcolorGridFocusForeColor
                    .Styles.Focus.BackColor = gcolorGridHighlightBackColor
                    .Styles.Focus.ForeColor = gcolorGridHighlightForeColor
                Else
                    .HighLight = HighLightEnum.Never
                    .Styles.Focus.BackColor = .Styles.Normal.BackColor
                    .Styles.Focus.ForeColor = .Styles.Normal.ForeColor
                End If

                'F:項目名
                SetGridForeColor(gridCri, 0, 2, 0, 6, SystemColors.ControlText)

                For nRow = 1 To .Rows.Count - 1
                    ' Bit value 2 in column 0 gives glColorHand and overrides the length test;
                    ' otherwise the code length in column 2 decides: 10 gives glColorCri, 11 gives
                    ' glColorArrow when column 4 holds ⇒ and glColorLand otherwise, 12
                    ' glColorUser, 14 glColorKen, and any other length glColorHand.
                    If (ThatsNullInt(.Item(nRow, 0), 0) And 2) <> 0 Then
                        nColorCri = glColorHand
                    Else
                        Select Case Len(.Item(nRow, 2))
                            Case 10
                                nColorCri = glColorCri
                            Case 11
                                If InStr(CStr(.Item(nRow, 4)), "⇒") <> 0 Then   '雑費にて表示のみ
                                    nColorCri = glColorArrow
                                Else
                                    nColorCri = glColorLand
                                End If
                            Case 12
                                nColorCri = glColorUser
                            Case 14
                                nColorCri = glColorKen
                            Case Else
                                nColorCri = glColorHand
                        End Select
                    End If
                    SetGridForeColorOLE(gridCri, nRow, 2, nRow, 6, nColorCri)
                Next
            Else 'すべて淡く
                If .Rows.Count >= 1 Then
                    SetGridForeColor(gridCri, 0, 3, .Rows.Count - 1, 6, SystemColors.GrayText)
                End If
                .HighLight = HighLightEnum.Never
            End If
        End With
        If Err.Number Then Err.Clear()
    End Sub

#Region "資料追加"
    ''' <summary>
    ''' Records a price item in gdtUsedCri, adding it with all four used prices set to sPrice or
    ''' updating the row with the same code. The price columns come from gUseCriNo for the item's
    ''' kind, and their Cri values go into EntPrice1 and EntPrice2, staying "0" when the row or
    ''' value is absent; codes shorter than ten characters have no kind and are ignored.
    ''' </summary>
    Friend Sub AddUsedCri(ByVal sCode As String, _
                                  ByVal sName As String, _
                                  ByVal sStand As String, _
                                  ByVal sUnit As String, _
                                  ByVal sPrice As String)
        Dim foundRows() As DataRow
        Dim nKindIndex As genumUseCriKindIndex
        Dim sPriceCol As String
        Dim sEntPriceCol As String
        Dim sEntPrice As String
        Dim sEntPrice2 As String
        Dim sWhere As String
        Dim dr As DataRow

        gsProcName = "formSpe.AddUsedCri"

        sPrice = ThatsNullNum(sPrice, 0).ToString
        '登録対象労務資料の基準単価のインデックス取得
        nKindIndex = GetUseCriKindIndex(sCode)
        If nKindIndex = genumUseCriKindIndex.eEnd Then Exit Sub

        '対象労務基準単価の項目名取得
        sPriceCol = "Price" & gUseCriNo(nKindIndex, 0).nCriNo.ToString
        sEntPriceCol = "Price" & gUseCriNo(nKindIndex, 1).nCriNo.ToString
        sEntPrice = "0"
        sEntPrice2 = "0"

        '見つかればそれを設定（価格も代入）
        With gclsDbCri
            Using dt As DataTable = .DataTable("SELECT " & sPriceCol & "," & sEntPriceCol & " FROM Cri WHERE [Code]='" & Replace(sCode, "'", "''") & "';")
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    If Not IsDBNull(dt.Rows(0).Item(sPriceCol)) Then
                        sEntPrice = CStr(dt.Rows(0).Item(sPriceCol))
                    End If
                    If Not IsDBNull(dt.Rows(0).Item(sEntPriceCol)) Then
                        sEntPrice2 = CStr(dt.Rows(0).Item(sEntPriceCol))
                    End If
                End If
            End Using
        End With

        sWhere = "Code='" & Replace(sCode, "'", "''") & "'"
        foundRows = gdtUsedCri.Select(sWhere)
        ' New rows get CriKind 6 and both EntPrice values; an existing row keeps its EntPrice and
        ' CriKind and only has its names and prices overwritten.
        If foundRows Is Nothing OrElse foundRows.Length = 0 Then
            '見つからないときは登録データに加える
            dr = gdtUsedCri.NewRow
            dr.Item("Code") = sCode
            dr.Item("cName") = sName
            dr.Item("cStand") = sStand
            dr.Item("cUnit") = sUnit
            dr.Item("UsedPrice1") = sPrice
            dr.Item("UsedPrice2") = sPrice
            dr.Item("UsedPrice3") = sPrice
            dr.Item("UsedPrice4") = sPrice

            dr.Item("EntPrice1") = sEntPrice
            dr.Item("EntPrice2") = sEntPrice2
            dr.Item("CriKind") = 6S
            gdtUsedCri.Rows.Add(dr)
        Else

            foundRows(0).Item("cName") = sName
            foundRows(0).Item("cStand") = sStand
            foundRows(0).Item("cUnit") = sUnit

            foundRows(0).Item("UsedPrice1") = sPrice
            foundRows(0).Item("UsedPrice2") = sPrice
            foundRows(0).Item("UsedPrice3") = sPrice
            foundRows(0).Item("UsedPrice4") = sPrice
            ' The F, S and Z price sets are overwritten only for rows whose FactChk, ProvideChk or
            ' ZandoChk flag is set and not null.
            If Not IsDBNull(foundRows(0).Item("FactChk")) AndAlso foundRows(0).Item("FactChk") Then
                foundRows(0).Item("FUsedPrice1") = sPrice
                foundRows(0).Item("FUsedPrice2") = sPrice
                foundRows(0).Item("FUsedPrice3") = sPrice
                foundRows(0).Item("FUsedPrice4") = sPrice
            End If
            If Not IsDBNull(foundRows(0).Item("ProvideChk")) AndAlso foundRows(0).Item("ProvideChk") Then
                foundRows(0).Item("SUsedPrice1") = sPrice
                foundRows(0).Item("SUsedPrice2") = sPrice
                foundRows(0).Item("SUsedPrice3") = sPrice
                foundRows(0).Item("SUsedPrice4") = sPrice
            End If
            If Not IsDBNull(foundRows(0).Item("ZandoChk")) AndAlso foundRows(0).Item("ZandoChk") Then
                foundRows(0).Item("ZUsedPrice1") = sPrice
                foundRows(0).Item("ZUsedPrice2") = sPrice
                foundRows(0).Item("ZUsedPrice3") = sPrice
                foundRows(0).Item("ZUsedPrice4") = sPrice
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Scales a form laid out for 96 DPI to the current DPI and returns True only when it did. At
    ''' 144 DPI the ratio is 1.5, so a 600-pixel form becomes 900 and is re-centred horizontally in
    ''' its working area; height and top stay as they are.
    ''' </summary>
    Friend Function ResizeControlDpiAuto(ByRef frmTarget As Form) As Boolean
        On Error Resume Next
        ResizeControlDpiAuto = False
        Dim gRatei As Decimal
        Dim g As Graphics = frmTarget.CreateGraphics()

        gRatei = CDec(g.DpiX / 96)
        g.Dispose()
        If gRatei <> 1 Then
            'DPI設定なら開いていた画面サイズにする
            frmTarget.Width = CInt(CDec(frmTarget.Width) * gRatei)
            frmTarget.Left = CInt(Screen.GetWorkingArea(frmTarget).Left + (Screen.GetWorkingArea(frmTarget).Width - frmTarget.Width) / 2)
            ResizeControlAuto2(frmTarget, gRatei)
            ResizeControlDpiAuto = True
        Else
            ResizeControlDpiAuto = False
        End If
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Recursively multiplies the Left and Width of every child control by the ratio, leaving
    ''' heights and tops alone. In a C1FlexGrid each visible column is scaled too, and unless
    ''' ExtendLastCol is set the last visible column takes up the difference between the client
    ''' width and the total of visible columns, so rounding leaves no gap or overflow at the right
    ''' edge.
    ''' </summary>
    Private Sub ResizeControlAuto2(ByRef ctl As System.Windows.Forms.Control, ByVal cHoseiPer As Decimal)
        On Error Resume Next
        Dim ctlChild As System.Windows.Forms.Control
        Dim gridCri As C1FlexGrid
        Dim nColCri As Integer
        Dim i As Integer
        Dim cWidth As Decimal

        For Each ctlChild In ctl.Controls
            ctlChild.Left = CInt(CDec(ctlChild.Left) * cHoseiPer)
            ctlChild.Width = CInt(CDec(ctlChild.Width) * cHoseiPer)
            If TypeOf ctlChild Is C1FlexGrid Then
                gridCri = DirectCast(ctlChild, C1FlexGrid)
                For i = 0 To gridCri.Cols.Count - 1
                    If gridCri.Cols(i).Visible Then
                        gridCri.Cols(i).Width = CInt(CDec(gridCri.Cols(i).Width) * cHoseiPer)
                        nColCri = i
                    End If
                Next
                If gridCri.ExtendLastCol = False Then
                    cWidth = 0
                    For i = 0 To gridCri.Cols.Count - 1
                        If gridCri.Cols(i).Visible Then
                            cWidth = cWidth + gridCri.Cols(i).Width
                        End If
                    Next
                    gridCri.Cols(nColCri).Width = CInt(gridCri.Cols(nColCri).Width + (gridCri.ClientSize.Width - cWidth))
                End If
            End If
            If ctlChild.HasChildren Then
                ResizeControlAuto2(ctlChild, cHoseiPer)
            End If
        Next
        If Err.Number Then Err.Clear()
    End Sub

    'グリッド色変更
    Friend Sub InitColor()
        ' Picks one of two colour sets by the HighContrast value under FontSize in the local
        ' settings file, compared case-insensitively with TRUE. The gl values are OLE colour
        ' integers, with red in the low byte, for SetGridForeColorOLE; the gcolor values are Color
        ' objects.
        If GetXmlSettingStr(GetLocalSettingFilePath(True), "FontSize", "HighContrast").ToUpper <> "TRUE" Then
            glColorHand = &HC000C0
            glColorCri = ColorTranslator.ToOle(SystemColors.ControlText)
            glColorLand = &H800000
            glColorArrow = &H808080
            glColorUser = ColorTranslator.ToOle(Color.Blue)
            glColorKen = &H6000
            glColorAuto = &HC000C0
            glColorCellBackColor = &HFEF0F1
            glColorCellTitleBackColor = &HFED1D3

            gcolorWordRed = Color.Red 'RGB(255, 0, 0)
            gcolorBackGray = Color.FromArgb(64, 64, 64) 'RGB(64, 64, 64)
            gcolorBackSoftGray = SystemColors.AppWorkspace
        Else
            glColorHand = &HDC00DC
            glColorCri = ColorTranslator.ToOle(SystemColors.ControlText)
            glColorLand = &HFFD0D0
            glColorUser = &HFFA0A0
            glColorAuto = &HEC00EC
            glColorKen = &HD000
            glColorArrow = &HA0A0A0
            glColorCellBackColor = &H403030
            glColorCellTitleBackColor = &H402020

            gcolorWordRed = ColorTranslator.FromOle(RGB(255, 48, 48))
            gcolorBackGray = ColorTranslator.FromOle(RGB(224, 224, 224))
            gcolorBackSoftGray = ColorTranslator.FromOle(RGB(128, 128, 128))
        End If
    End Sub

    Public Structure TempCriType
        Dim gCode As String
        Dim gName As String
        Dim gStand As String
        Dim gUnit As String
        Dim gPrice As Decimal
        Dim gQuant As Decimal
    End Structure

    ''' <summary>
    ''' Returns the two price settings of one Cri row in cPrice1 and cPrice2, the 積算資料 and 建設物価
    ''' prices in cPriceS and cPriceK, and a label of the choice in sKind. All outputs are zeroed
    ''' first, so a null row or a code without a kind gives zeros. The related row is looked up only
    ''' when 建設物価 data exists, the code has 10, 11 or 15 characters, is a material or wood item in a
    ''' 基準単価 range, and column 0 is not set to eNotCompare.
    ''' </summary>
    Friend Sub GetCriPrice(ByVal drCri As DataRow, _
                    ByRef cPrice1 As Decimal, _
                    ByRef cPrice2 As Decimal, _
             Optional ByVal bSourceIsSekisan As Boolean = True, _
                Optional ByRef sKind As String = "", _
                    Optional ByRef cPriceS As Decimal = 0, _
                    Optional ByRef cPriceK As Decimal = 0)
        On Error Resume Next
        Dim cPrice As Decimal
        Dim eCriKind As genumUseCriKindIndex
        Dim sCode As String
        Dim cPriceA As Decimal
        Dim cPriceB As Decimal
        Dim sSql As String
        Dim cPriceHikaku1 As Decimal
        Dim cPriceHikaku2 As Decimal

        cPrice = 0
        cPrice1 = 0
        cPrice2 = 0
        cPriceS = 0
        cPriceK = 0

        If Not drCri Is Nothing Then
            sCode = ThatsNull(drCri.Item("Code"))
            eCriKind = GetUseCriKindIndex(sCode)
            If eCriKind = genumUseCriKindIndex.eEnd Then Exit Sub

            If bSourceIsSekisan Then                        '資料代価から単価を取り出すとき
                cPriceA = CDec(drCri.Item("Price" & gUseCriNo(eCriKind, 0).nCriNo))
                cPriceB = CDec(drCri.Item("Price" & gUseCriNo(eCriKind, 1).nCriNo))
                cPriceS = cPriceA
            Else                                            '代価表の内部をグリッドへ読み込むとき
                cPriceA = CDec(drCri.Item("Price" & gUseCriNo(eCriKind, 0).nCriNo))
                cPriceB = CDec(drCri.Item("Price" & gUseCriNo(eCriKind, 1).nCriNo))
                cPriceK = cPriceA
            End If

            If gbCriExistKensetu AndAlso (sCode.Length = gnCodeKeta積算資料 Or sCode.Length = gnCodeKetaランド Or sCode.Length = gnCodeKeta建設物価) AndAlso (eCriKind = genumUseCriKindIndex.eSizai Or eCriKind = genumUseCriKindIndex.eWood) AndAlso IsKijyunTanka(sCode) Then
                If gUseCriNo(eCriKind, 0).eCriHikaku = genumCriUseHikaku.eNotCompare Then
                    cPrice = cPriceA
                    If sCode.Length <> gnCodeKetaランド Then
                        If bSourceIsSekisan Then
                            sKind = "資料"
                        Else
                            sKind = "物価"
                        End If
                    Else
                        sKind = ""
                    End If
                Else
                    sSql = ""
                    If bSourceIsSekisan Then
                        sKind = "資料"
                        ' For wood under a parent other than eOyaDoboku the related prices come
                        ' from the Woody tables, otherwise from Cri_KB or Cri; Cri_Relation links
                        ' the row's code to the code on the other side.
                        If eCriKind <> genumUseCriKindIndex.eWood OrElse gtOyaInfo.OyaApp = geOyaApp.eOyaDoboku Then
                            sSql = "SELECT CodeK, Price" & gUseCriNo(eCriKind, 0).nCriNo & ", Price" & gUseCriNo(eCriKind, 1).nCriNo _
                                & " FROM Cri_Relation LEFT JOIN Cri_KB ON Cri_Relation.CodeK=Cri_KB.Code WHERE CodeS='" & Replace(sCode, "'", "''") & "';"
                        Else
                            sSql = "SELECT CodeK, Price" & gUseCriNo(eCriKind, 0).nCriNo & ", Price" & gUseCriNo(eCriKind, 1).nCriNo _
                                & " FROM Cri_Relation LEFT JOIN Woody_KB ON Cri_Relation.CodeK=Woody_KB.Code WHERE CodeS='" & Replace(sCode, "'", "''") & "';"
                        End If
                    Else
                        sKind = "物価"
                        If eCriKind <> genumUseCriKindIndex.eWood OrElse gtOyaInfo.OyaApp = geOyaApp.eOyaDoboku Then
                            sSql = "SELECT CodeS, Price" & gUseCriNo(eCriKind, 0).nCriNo & ", Price" & gUseCriNo(eCriKind, 1).nCriNo _
                                & " FROM Cri_Relation LEFT JOIN Cri ON Cri_Relation.CodeS=Cri.Code WHERE CodeK='" & Replace(sCode, "'", "''") & "';"
                        Else
                            sSql = "SELECT CodeS, Price" & gUseCriNo(eCriKind, 0).nCriNo & ", Price" & gUseCriNo(eCriKind, 1).nCriNo _
                                & " FROM Cri_Relation LEFT JOIN Woody ON Cri_Relation.CodeS=Woody.Code WHERE CodeK='" & Replace(sCode, "'", "''") & "';"
                        End If
                    End If

                    '-----------USED PRICE による比較
                    Using dtHikaku As DataTable = gclsDbCri.DataTable(sSql)
                        ' With no related row, or an empty related code, the row's own price is
                        ' kept. When the first related row has a zero first price and a second row
                        ' exists, the second row's prices are used instead.
                        If dtHikaku Is Nothing OrElse dtHikaku.Rows.Count = 0 Then
                            cPrice = cPriceA
                        ElseIf ThatsNull(dtHikaku.Rows(0).Item(0)) = "" Then
                            cPrice = cPriceA
                        Else
                            cPriceHikaku1 = ThatsNullNum(dtHikaku.Rows(0).Item(1), 0)
                            cPriceHikaku2 = ThatsNullNum(dtHikaku.Rows(0).Item(2), 0)
                            If cPriceHikaku1 = 0 AndAlso dtHikaku.Rows.Count >= 2 Then
                                cPriceHikaku1 = ThatsNullNum(dtHikaku.Rows(1).Item(1), 0)
                                cPriceHikaku2 = ThatsNullNum(dtHikaku.Rows(1).Item(2), 0)
                            End If

                            ' GetCriPriceCalc always takes the 積算資料 price first and the 建設物価 price
                            ' second, so the arguments swap with the source side. Column 1 is
                            ' given a literal for its label, so only column 0 sets sKind.
                            If bSourceIsSekisan Then
                                cPriceA = GetCriPriceCalc(sCode, cPriceA, cPriceHikaku1, eCriKind, 0, sKind)
                                cPriceB = GetCriPriceCalc(sCode, cPriceB, cPriceHikaku2, eCriKind, 1, "")
                                cPriceK = cPriceHikaku1
                            Else
                                cPriceA = GetCriPriceCalc(sCode, cPriceHikaku1, cPriceA, eCriKind, 0, sKind)
                                cPriceB = GetCriPriceCalc(sCode, cPriceHikaku2, cPriceB, eCriKind, 1, "")
                                cPriceS = cPriceHikaku1
                            End If
                        End If
                    End Using

                    ' Eleven-character codes never keep the 資料 or 物価 label, though 平均, 安値 and 高値
                    ' remain.
                    If sCode.Length = gnCodeKetaランド Then
                        If sKind = "資料" OrElse sKind = "物価" Then
                            sKind = ""
                        End If
                    End If
                End If
            Else
                cPrice = cPriceA
                sKind = ""
            End If
            cPrice1 = cPriceA
            cPrice2 = cPriceB
        End If
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Combines a 積算資料 price and a 建設物価 price by the comparison setting for kind eCriKind and
    ''' setting nMit (0 or 1), and sets sKind to the label of the result. Without 建設物価 data the
    ''' first price is returned and sKind is left as passed. For average, lower and higher a zero on
    ''' one side returns the other; eNotCompare matches no case, so the result stays 0.
    ''' </summary>
    Friend Function GetCriPriceCalc(ByVal sCode As String, _
                                        ByVal cPriceS As Decimal, _
                                        ByVal cPriceK As Decimal, _
                                        ByVal eCriKind As genumUseCriKindIndex, _
                                        ByVal nMit As Integer, _
                                    Optional ByRef sKind As String = "") As Decimal
        On Error Resume Next
        GetCriPriceCalc = 0

        If eCriKind = genumUseCriKindIndex.eEnd Then Return 0
        If sCode Is Nothing Then Return 0

        If gbCriExistKensetu = False Then
            Return cPriceS
        End If

        Select Case gUseCriNo(eCriKind, nMit).eCriHikaku
            Case genumCriUseHikaku.eAverage, genumCriUseHikaku.eLower, genumCriUseHikaku.eHigher
                If cPriceK = 0 Then
                    GetCriPriceCalc = cPriceS
                    sKind = "資料"
                ElseIf cPriceS = 0 Then
                    GetCriPriceCalc = cPriceK
                    sKind = "物価"
                Else
                    Select Case gUseCriNo(eCriKind, nMit).eCriHikaku
                        Case genumCriUseHikaku.eAverage
                            GetCriPriceCalc = (cPriceS + cPriceK) / 2
                            Dim nDecPos As Integer
                            ' The size of the average picks a rounding slot: under 10 slot 5,
                            ' under 100 slot 4, under 1000 slot 3, under 10000 slot 2, under
                            ' 100000 slot 1, otherwise slot 0. Prices 1200 and 1300 average 1250,
                            ' which uses slot 2 and its method and position from gUseCriNo.
                            Select Case GetCriPriceCalc
                                Case Is < 10
                                    nDecPos = 5
                                Case Is < 100
                                    nDecPos = 4
                                Case Is < 1000
                                    nDecPos = 3
                                Case Is < 10000
                                    nDecPos = 2
                                Case Is < 100000
                                    nDecPos = 1
                                Case Else
                                    nDecPos = 0
                            End Select
                            Select Case gUseCriNo(eCriKind, nMit).nCriRound(nDecPos).nMethod
                                Case genumCriRoundMethod.eRound
                                    GetCriPriceCalc = RoundCur2(GetCriPriceCalc, CShort(gUseCriNo(eCriKind, nMit).nCriRound(nDecPos).nPos))
                                Case genumCriRoundMethod.eRoundDown
                                    GetCriPriceCalc = RoundDownCur(GetCriPriceCalc, CShort(gUseCriNo(eCriKind, nMit).nCriRound(nDecPos).nPos))
                                Case genumCriRoundMethod.eRoundUp
                                    GetCriPriceCalc = RoundUpCur(CDbl(GetCriPriceCalc), CShort(gUseCriNo(eCriKind, nMit).nCriRound(nDecPos).nPos))
                            End Select
                            sKind = "平均"
                        Case genumCriUseHikaku.eLower
                            If cPriceS > cPriceK Then
                                GetCriPriceCalc = cPriceK
                            Else
                                GetCriPriceCalc = cPriceS
                            End If
                            sKind = "安値"
                        Case genumCriUseHikaku.eHigher
                            If cPriceS < cPriceK Then
                                GetCriPriceCalc = cPriceK
                            Else
                                GetCriPriceCalc = cPriceS
                            End If
                            sKind = "高値"
                    End Select
                End If
            Case genumCriUseHikaku.eSekisan
                GetCriPriceCalc = cPriceS
                sKind = "資料"
            Case genumCriUseHikaku.eKensetu
                GetCriPriceCalc = cPriceK
                sKind = "物価"
        End Select
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Maps a code to a gUseCriNo kind by the first range it falls in, tested in order: 労務, 機械1 to
    ''' 5, 樹木1 to 4, then the 基準単価 ranges; codes under ten characters give eEnd and unmatched codes
    ''' default to eSizai. Order matters because ranges overlap: a wood code such as 1405000000 also
    ''' lies inside 基準単価1 but matches wood first.
    ''' </summary>
    Friend Function GetUseCriKindIndex(ByVal sCode As String) As genumUseCriKindIndex
        On Error Resume Next
        Select Case True
            Case sCode Is Nothing OrElse sCode.Length < gnCodeKeta積算資料
                GetUseCriKindIndex = genumUseCriKindIndex.eEnd
            Case sCode >= gtCriCodeRange.労務.Min AndAlso sCode < gtCriCodeRange.労務.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eRoumu
            Case sCode >= gtCriCodeRange.機械1.Min AndAlso sCode < gtCriCodeRange.機械1.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械2.Min AndAlso sCode < gtCriCodeRange.機械2.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械3.Min AndAlso sCode < gtCriCodeRange.機械3.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械4.Min AndAlso sCode < gtCriCodeRange.機械4.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械5.Min AndAlso sCode < gtCriCodeRange.機械5.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.樹木1.Min AndAlso sCode < gtCriCodeRange.樹木1.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eWood
            Case sCode >= gtCriCodeRange.樹木2.Min AndAlso sCode < gtCriCodeRange.樹木2.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eWood
            Case sCode >= gtCriCodeRange.樹木3.Min AndAlso sCode < gtCriCodeRange.樹木3.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eWood
            Case sCode >= gtCriCodeRange.樹木4.Min AndAlso sCode < gtCriCodeRange.樹木4.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eWood
            Case sCode >= gtCriCodeRange.基準単価1.Min AndAlso sCode < gtCriCodeRange.基準単価1.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eSizai
            Case sCode >= gtCriCodeRange.基準単価2.Min AndAlso sCode < gtCriCodeRange.基準単価2.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eSizai
            Case sCode >= gtCriCodeRange.基準単価3.Min AndAlso sCode < gtCriCodeRange.基準単価3.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eSizai
            Case sCode >= gtCriCodeRange.基準単価4.Min AndAlso sCode < gtCriCodeRange.基準単価4.Max
                GetUseCriKindIndex = genumUseCriKindIndex.eSizai
            Case Else
                GetUseCriKindIndex = genumUseCriKindIndex.eSizai
        End Select
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Maps a code to the tab that lists it, testing ranges in order; wood ranges count only when
    ''' the parent is eOyaZouen, so for other parents a wood code falls through to the later tests.
    ''' Codes below 資材.Min (0000010000) go to eOther, an unmatched 15-character code is
    ''' eSizaiKensetu, and the rest eSizaiSekisan. Unlike GetUseCriKindIndex there is no length
    ''' check first.
    ''' </summary>
    Friend Function GetTabCriKindIndex(ByVal sCode As String) As genumTabCriKindIndex
        On Error Resume Next
        Select Case True
            Case sCode >= gtCriCodeRange.労務.Min AndAlso sCode < gtCriCodeRange.労務.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eRoumu
            Case sCode >= gtCriCodeRange.機械1.Min AndAlso sCode < gtCriCodeRange.機械1.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械2.Min AndAlso sCode < gtCriCodeRange.機械2.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械3.Min AndAlso sCode < gtCriCodeRange.機械3.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械4.Min AndAlso sCode < gtCriCodeRange.機械4.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.機械5.Min AndAlso sCode < gtCriCodeRange.機械5.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eKikai
            Case sCode >= gtCriCodeRange.樹木1.Min AndAlso sCode < gtCriCodeRange.樹木1.Max AndAlso gtOyaInfo.OyaApp = geOyaApp.eOyaZouen
                GetTabCriKindIndex = genumTabCriKindIndex.eWoodSekisan
            Case sCode >= gtCriCodeRange.樹木2.Min AndAlso sCode < gtCriCodeRange.樹木2.Max AndAlso gtOyaInfo.OyaApp = geOyaApp.eOyaZouen
                GetTabCriKindIndex = genumTabCriKindIndex.eWoodSekisan
            Case sCode >= gtCriCodeRange.樹木3.Min AndAlso sCode < gtCriCodeRange.樹木3.Max AndAlso gtOyaInfo.OyaApp = geOyaApp.eOyaZouen
                GetTabCriKindIndex = genumTabCriKindIndex.eWoodSekisan
            Case sCode >= gtCriCodeRange.樹木4.Min AndAlso sCode < gtCriCodeRange.樹木4.Max AndAlso gtOyaInfo.OyaApp = geOyaApp.eOyaZouen
                GetTabCriKindIndex = genumTabCriKindIndex.eWoodSekisan
            Case sCode >= gtCriCodeRange.エクステリア.Min AndAlso sCode < gtCriCodeRange.エクステリア.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eExterior
            Case sCode >= gtCriCodeRange.Maker.Min AndAlso sCode < gtCriCodeRange.Maker.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eMaker
            Case sCode >= gtCriCodeRange.ユーザ設定.Min AndAlso sCode < gtCriCodeRange.ユーザ設定.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eUserMade
            Case sCode < gtCriCodeRange.資材.Min
                GetTabCriKindIndex = genumTabCriKindIndex.eOther
            Case sCode >= gtCriCodeRange.その他1.Min AndAlso sCode < gtCriCodeRange.その他1.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eOther
            Case sCode >= gtCriCodeRange.その他2.Min AndAlso sCode < gtCriCodeRange.その他2.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eOther
            Case sCode >= gtCriCodeRange.その他3.Min AndAlso sCode < gtCriCodeRange.その他3.Max
                GetTabCriKindIndex = genumTabCriKindIndex.eOther
            Case sCode.Length = gnCodeKeta建設物価
                GetTabCriKindIndex = genumTabCriKindIndex.eSizaiKensetu
            Case Else
                GetTabCriKindIndex = genumTabCriKindIndex.eSizaiSekisan
        End Select
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' True only for codes of 10 to 15 characters inside one of the four 基準単価 prefix ranges;
    ''' 8500123456 qualifies for 基準単価2 because it sorts at or after 8500 and before 8600.
    ''' </summary>
    Friend Function IsKijyunTanka(ByVal sCode As String) As Boolean
        On Error Resume Next
        If sCode Is Nothing OrElse sCode.Length < gnCodeKeta積算資料 OrElse sCode.Length >= gnCodeKeta代価表Min Then
            IsKijyunTanka = False
        ElseIf sCode >= gtCriCodeRange.基準単価1.Min AndAlso sCode < gtCriCodeRange.基準単価1.Max Then
            IsKijyunTanka = True
        ElseIf sCode >= gtCriCodeRange.基準単価2.Min AndAlso sCode < gtCriCodeRange.基準単価2.Max Then
            IsKijyunTanka = True
        ElseIf sCode >= gtCriCodeRange.基準単価3.Min AndAlso sCode < gtCriCodeRange.基準単価3.Max Then
            IsKijyunTanka = True
        ElseIf sCode >= gtCriCodeRange.基準単価4.Min AndAlso sCode < gtCriCodeRange.基準単価4.Max Then
            IsKijyunTanka = True
        End If
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Fills gtCriCodeRange; the kind, tab and 基準単価 lookups compare codes against these strings, so
    ''' this must run before any of them. Each pair is half-open, and neighbouring ranges share
    ''' their boundary value, so 8200000000 ends 労務 and begins 機械1.
    ''' </summary>
    Friend Sub InitCriCodeRange()
        On Error Resume Next
        With gtCriCodeRange
            .計算式.Min = "0000000000"
            .計算式.Max = "0000002000"
            .費用項目.Min = "0000002000"
            .費用項目.Max = "0000009000"
            .新体系目次.Min = "0000009000"
            .新体系目次.Max = "0000010000"
            .労務.Min = "8100000000"
            .労務.Max = "8200000000"
            .機械1.Min = "8200000000"
            .機械1.Max = "8300000000"
            .機械2.Min = "8300000000"
            .機械2.Max = "8400000000"
            .機械3.Min = "8400000000"
            .機械3.Max = "8500000000"
            .機械4.Min = "8600000000"   '改良剤を挟んでいる
            .機械4.Max = "8700000000"
            .機械5.Min = "8800000000"   '改良剤を挟んでいる
            .機械5.Max = "8900000000"
            .市場単価.Min = "9600000000"
            .市場単価.Max = "9700000000"
            .樹木1.Min = "1405000000"
            .樹木1.Max = "1425000000"
            .樹木2.Min = "1400000000"
            .樹木2.Max = "1401000000"
            .樹木3.Min = "1425010000"
            .樹木3.Max = "1425030000"
            .樹木4.Min = "1425040000"
            .樹木4.Max = "1425050000"
            .改良材1.Min = "1427000000"
            .改良材1.Max = "1427070000"
            .改良材2.Min = "1427090000"
            .改良材2.Max = "1427100000"


            ' 資材 has only a lower bound; GetTabCriKindIndex uses Min alone.
            .資材.Min = "0000010000"
            .資材.Max = ""

            .エクステリア.Min = "9950000000"
            .エクステリア.Max = "9952000000"
            .Maker.Min = "9952000000"
            .Maker.Max = "9953000000"
            .ユーザ設定.Min = "9850000000"
            .ユーザ設定.Max = "9900000000"

            .その他1.Min = "9700000000"
            .その他1.Max = "9850000000"
            .その他2.Min = "9900000000"
            .その他2.Max = "9950000000"
            .その他3.Min = "9990000000"
            .その他3.Max = "9999999999"

            .雑費.Min = ""
            .雑費.Max = "0000000100"


            .諸雑費Stand.Min = "0000000003"
            .諸雑費Stand.Max = "0000000012"
            .諸雑費User.Min = "00000000401"
            .諸雑費User.Max = "00000000450"

            .諸雑費 = "0000000003"
            .植栽割増費 = "0000000009"
            .空白行 = "0000000100"

            .PackageK = "0000000101"
            .PackageR = "0000000102"
            .PackageZ = "0000000103"
            .PackageS = "0000000104"
            .PackageFuyou = "0000000105"

            .小計1 = "0000000002"
            .小計2 = "10000004"
            .計1 = "0000000001"
            .計2 = "10000003"
            .合計 = "10000002"
            .総計 = "10000001"

            ' Four-character bounds compare as prefixes against ten-digit codes, so 基準単価1 covers
            ' codes from those starting 0001 up to, but not including, those starting 8100.
            .基準単価1.Min = "0001"
            .基準単価1.Max = "8100"
            .基準単価2.Min = "8500"
            .基準単価2.Max = "8600"
            .基準単価3.Min = "8700"
            .基準単価3.Max = "8800"
            .基準単価4.Min = "8900"
            .基準単価4.Max = "9700"
        End With
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns one spelling for a unit. The input is first converted to narrow katakana form, so
    ''' full-width letters and katakana meet the ASCII and half-width cases below; the first
    ''' matching Case wins, and an unknown unit comes back in its converted form. For example ｷﾛｸﾞﾗﾑ
    ''' and kg both become ㎏.
    ''' </summary>
    Friend Function ConvertStandardUnit(ByVal sUnit As String) As String
        On Error Resume Next
        sUnit = StrConv(sUnit, VbStrConv.Katakana Or VbStrConv.Narrow, 0)
        Dim sRet As String
        Select Case sUnit
            Case ("m2"), ("㎡") : sRet = "m2"
            Case ("km"), ("㎞") : sRet = "㎞"
            Case ("mm"), ("㎜") : sRet = "㎜"
            Case ("m2"), ("㎡") : sRet = "㎡"
            Case ("a"), ("ｱｰﾙ") : sRet = "a"
            Case ("ha"), ("ﾍｸﾄｱｰﾙ"), ("ﾍｸﾀｰﾙ") : sRet = "ha"
            Case ("km2"), ("k㎡") : sRet = "k㎡"
            Case ("mm2"), ("m㎡") : sRet = "m㎡"
            Case ("㍑"), ("l"), ("ﾘｯﾄﾙ") : sRet = "ﾘｯﾄﾙ"
            Case ("k㍑"), ("kl"), ("ｷﾛﾘｯﾄﾙ") : sRet = "ｷﾛﾘｯﾄﾙ"
            Case ("cc"), ("㏄"), ("ｼｰｼｰ") : sRet = "㏄"
            Case ("g"), ("ｸﾞﾗﾑ") : sRet = "g"
            Case ("kg"), ("㎏"), ("ｷﾛｸﾞﾗﾑ") : sRet = "㎏"
            Case ("mg"), ("㎎"), ("ﾐﾘｸﾞﾗﾑ") : sRet = "㎎"
            Case ("t"), ("ﾄﾝ"), ("ton") : sRet = "t"
            Case ("秒"), ("sec") : sRet = "秒"
            Case ("分"), ("min") : sRet = "分"
            Case ("時間"), ("hr"), ("h") : sRet = "時間"
            Case Else : sRet = sUnit
        End Select
        ConvertStandardUnit = sRet
        If Err.Number Then Err.Clear()
    End Function
End Module

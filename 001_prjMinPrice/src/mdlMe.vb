''' <summary>
''' Holds the program-wide state that other code shares through module-level fields: display and
''' option settings, color and code-range tables, and the enums that name grid columns, option slots
''' and expense kinds. The startup procedures fill the color table, the code-width table, the
''' code-range table and the display words, using fixed values or values from the settings file.
''' Until those procedures run, the fields keep their default values, so any painting or comparing
''' that reads them must come after. GetColHead1 and GetColHead2 turn a column family and a 0-based
''' index into one concrete column number. SetGridHeadBackColor uses the level colors to paint the
''' header grids on frmHead. RoundQuantity and RoundHeadTotal format and round values according to
''' the gMoveWay and gnHeadRound settings, and each module-level procedure runs under On Error
''' Resume Next and clears Err before returning.
''' </summary>
Friend Module mdlMe
    ''' <summary>
    ''' A single print form instance, created when the module is initialised and shared by every
    ''' caller through this field.
    ''' </summary>
    Friend frmPrint As New formPrint()
    Friend dlgExpCalc As formExpCalc = New formExpCalc()   'add-13-06-10 掛け率設定画面を追加
    ''' <summary>
    ''' Declared with upper bound 2, so it holds three paths at indices 0 to 2; the existing comment
    ''' names only the first two.
    ''' </summary>
    Friend gLpDbPath(2) As String               '0:Base 1:User
    Friend Const gnYear As Integer = 2015
    Friend gLpPath As String
    ''' <summary>
    ''' Two-dimensional with upper bounds 2 and 1, giving three rows of two entries each.
    ''' </summary>
    Friend gUseCriNo(2, 1) As Short             'データベース使用中のNo

    Friend gCboItem(1) As Byte
    Friend gGridRows(30) As Short
    Friend gSetPos(41) As Integer
    ''' <summary>
    ''' Option slots indexed by genumMoveWay: upper bound 35 gives 36 entries, matching
    ''' genumMoveWay.eEnd = 36.
    ''' </summary>
    Friend gMoveWay(35) As Short
    Friend gcSyouhizei As Decimal           '消費税率
    Friend gnSyouhizeiRound As Decimal

    ''' <summary>
    ''' The first index selects the setting and the second the estimate index 0 to 3 used by
    ''' RoundHeadTotal. Row 0 holds the number of digits and row 1 the rounding mode, where 0 means
    ''' Round, 1 means GW_RoundDown and 2 means RoundUp.
    ''' </summary>
    Friend gnHeadRound(1, 3) As Short

    ''' <summary>
    ''' An enum field starts at its underlying default 0, which is eMinkan, so it reads as eMinkan
    ''' rather than eNone (-1) until something assigns it; the same holds for geExp below.
    ''' </summary>
    Friend geExpBefore As genumExpDisp     'add-05-06-24 前の直接工事費の端数計算の丸め方法
    Friend geExp As genumExpDisp           'add-02-06-04 直接工事費の端数計算の丸め方法
    Friend dlgExpRateTemp As DlgExpRate    'add-03-06-16 : for 掛け率表示フォーム

    Friend gTitleHeight As Short
    Friend gGridHeight As Short
    Friend gDispMagH As Single
    Friend gDispMagW As Single
    ''' <summary>
    ''' Upper bound 14 gives 15 words; GetWordSet fills only indices 7 to 14 and leaves 0 to 6 as
    ''' they were.
    ''' </summary>
    Friend gLpWord(14) As String            '表示ワード
    Friend gDispHeight As Integer            '画面の高さ
    Friend gDispWidth As Integer             '画面の幅
    Friend gDispToolBarH As Integer          '画面のToolBarの高さ

    Friend gsMitTitle1 As String
    Friend gsMitTitle2 As String
    Friend gsMitTitle3 As String
    Friend gsMitTitle4 As String

    ''' <summary>
    ''' Filled by Start_Color_Value_Set, after which every entry holds an OLE color integer: either
    ''' a fixed value or a System.Drawing color converted with ColorTranslator.ToOle. These are the
    ''' values SetGridHeadBackColor hands to SetGridBackColorOLE.
    ''' </summary>
    Friend Color_Value As TypeOriginal_Color
    Friend Structure TypeOriginal_Color
        Public 工種の背景色 As TypeBackColor_工種
        Public 単価の文字色 As TypeForeColor_単価
        Public 文字色 As TypeForeColor_編集
        Public 経費背景 As TypeBackColor_経費
        Public 条件表の背景色 As TypeBackColor_条件表の目次
        Public 条件表の複合単価 As TypeBackColor_条件表の複合単価
        Public 内訳書下段背景色 As Integer
    End Structure

    ''' <summary>
    ''' Background colors for hierarchy levels 0 to 5 of the header rows; SetGridHeadBackColor reads
    ''' them either by field or through GetLevelColor.
    ''' </summary>
    Friend Structure TypeBackColor_工種
        Public Level0 As Integer
        Public Level1 As Integer
        Public Level2 As Integer
        Public Level3 As Integer
        Public Level4 As Integer
        Public Level5 As Integer

        ''' <summary>
        ''' Maps a level number to its color: 0 to 4 return Level0 to Level4 directly, while 5 and
        ''' every other value, negatives included, fall to Level5. SetGridHeadBackColor relies on
        ''' this when it passes iCol - 4; for example, mode 3 with iCol 2 gives -2 and so Level5.
        ''' </summary>
        Friend Function GetLevelColor(ByVal n As Integer) As Integer
            Select Case n
                Case 0
                    Return Level0

                Case 1
                    Return Level1

                Case 2
                    Return Level2

                Case 3
                    Return Level3

                Case 4
                    Return Level4

                Case Else
                    Return Level5
            End Select
        End Function
    End Structure
    Friend Structure TypeBackColor_条件表の目次
        Public 目次 As Integer
    End Structure

    Friend Structure TypeBackColor_条件表の複合単価
        Public Enabled_True As Integer
        Public Enabled_False As Integer
    End Structure

    Friend Structure TypeBackColor_経費
        Public 共通仮設費 As Integer
        Public イメージアップ経費 As Integer
        Public 現場管理費 As Integer
        Public 一般管理費 As Integer
    End Structure

    ''' <summary>
    ''' Text colors keyed by where a unit price came from. Start_Color_Value_Set gives 手入力 and 自動保存
    ''' the same value, and both 建設物価 and 代価表 follow SystemColors.ControlText.
    ''' </summary>
    Friend Structure TypeForeColor_単価
        Public 手入力 As Integer              'add-03-06-03  
        Public 建設物価 As Integer            '　"      "   
        Public ランド As Integer              'add-03-06-03
        Public 保存単価 As Integer            '　"      "
        Public 自動保存 As Integer            'add-05-07-01  

        Public 県単価 As Integer
        Public 矢印 As Integer
        Public 代価表 As Integer               'add-06-10-15
        Public 条件表 As TypeForeColor_単価_条件表
    End Structure

    Friend Structure TypeForeColor_単価_条件表
        Public 複合単価 As Integer
    End Structure

    Friend Structure TypeForeColor_編集
        Public 禁止 As Integer              'add-03-06-16
        Public OK As Integer                '　"      "   
    End Structure

    '
    '補正方法
    '
    Friend Enum genumAdjustError As Integer
        geAdjustErrorNone = 0
        geAdjustErrorLowerPricePlus = 1
        geAdjustErrorUpperPriceMinus = 2
    End Enum

    ''' <summary>
    ''' Names the slots of gMoveWay, and the numeric value is the array index, so renumbering or
    ''' reordering members changes which setting each slot holds. The eNone members keep the
    ''' numbering contiguous.
    ''' </summary>
    Friend Enum genumMoveWay As Integer
        ''' <summary>
        ''' RoundQuantity reads slot 0 as the count of decimal digits kept and slot 1 (e桁揃え有無) as
        ''' the flag, nonzero meaning on, that pads those digits with zeros.
        ''' </summary>
        e小数表示桁 = 0
        e桁揃え有無 = 1
        eNone2 = 2
        e自動反映有 = 3
        e複単優先1 = 4
        eNone5 = 5
        e工種自動設定 = 6
        e工種金額表示 = 7
        e消費税率 = 8
        eNone9 = 9
        eNone10 = 10
        e明細書表示 = 11
        e二段表示 = 12
        e代価赤字Check = 13
        e内訳書Backup = 14
        e実行率 = 15
        e表示工種Level = 16                     'add-03-06-12
        e複単優先2 = 17
        e複単優先3 = 18
        e複単優先4 = 19
        e予備1表示 = 20
        e予備2表示 = 21
        e機械排対 = 22
        e港湾Rank = 23
        e植栽環境表示 = 24
        e印刷時再計算 = 25
        e確認画面状態 = 26
        e上下段表示 = 27
        e実行数量優先 = 28
        e計語句設定 = 29
        e雑費丸め有1 = 30
        e雑費丸め有2 = 31
        e雑費丸め有3 = 32
        e雑費丸め有4 = 33
        e代価自動計算 = 34
        e機械被災地 = 35
        eEnd = 36
    End Enum
    Friend Enum enSeisanWaySelect As Integer
        ''' <summary>
        ''' Takes its value from genumMoveWay.e二段表示, so it equals 12, the same number as that slot
        ''' index.
        ''' </summary>
        eshoMoveRow = genumMoveWay.e二段表示
    End Enum
    Friend Enum genumOTMoveWay As Integer
        eColMove = 0
    End Enum
    Friend Enum EnmColNumber As Integer
        ''' <summary>
        ''' Also 12, taken from genumMoveWay.e二段表示, so it shares that value with
        ''' enSeisanWaySelect.eshoMoveRow.
        ''' </summary>
        eCalcReCodeOrder = genumMoveWay.e二段表示
    End Enum
    Friend Enum EnmPosition_Wf As Integer
        eRow = 0
    End Enum
    ''' <summary>
    ''' Values 13 to 16 have no member, so a loop from 0 up to the largest value would meet numbers
    ''' with no name.
    ''' </summary>
    Friend Enum eGHPrice As Integer
        eNo = 0
        eNouki = 1
        eKakaku = 2
        eKaisu = 3
        eSyouhin = 4
        eSoukesu = 5
        eBaika = 6
        eSiiresaki = 7
        eKeisuu = 8
        ekKeisu = 9
        eStandard = 10
        eHead1 = 11
        es3No = 12
        Ekumiawase = 17
        ekumiawase2 = 18
    End Enum
    Friend Enum enumChkBool As Integer
        NotCheck = 0
        Check = 1
    End Enum

    ''' <summary>
    ''' geConstCalcMethodNone is -1, so an unassigned variable of this type, holding the default 0,
    ''' reads as the 直接工事費 method rather than None.
    ''' </summary>
    Friend Enum genumConstCalcMethod As Integer
        geConstCalcMethodNone = -1
        geConstCalcMethod直接工事費 = 0
        geConstCalcMethod予定価格税抜 = 1
        geConstCalcMethod予定価格税込 = 2
    End Enum

    '
    '表示経費のINDEX
    '
    Friend Enum genumExpDisp As Integer
        ''' <summary>
        ''' eNone is -1, while the enum default is 0 (eMinkan). The values are not contiguous: 10
        ''' has no member, the user slots run from 11 to 17, ePrice is 20, and the rest sit at 30 to
        ''' 34 and 41. Because of these gaps the members cannot be walked as a simple range.
        ''' </summary>
        eNone = -1              '未設定
        eMinkan = 0             '民建
        eKokudo = 1             '国土
        eTosi = 2               '都市
        eKoukyo = 3
        eDouro = 4              '道路
        eTotikairyo = 5         '土地改良
        eRindou = 6             '林道
        eKouwan = 7
        eSaigai = 8             '災害
        eSuidou = 9             '水道
        eSuidouSai = 32         '03.08.06 追加（水道災害）
        eOkugai = 33            '03.08.06 追加（屋側給水）
        eJyosen = 34            '03.08.06 追加
        eUser1 = 11             'ユーザー設定
        eUser2 = 12             'ユーザー設定
        eUser3 = 13             'ユーザー設定
        eUser4 = 14             'ユーザー設定
        eUser5 = 15             'ユーザー設定
        eUserPublic = 16        'ユーザー設定
        eUserUnit = 17          'ユーザー設定
        ePrice = 20             '直接工事費
        eVer98 = 30
        eDenki = 31             '電気設備工事
        eKokudoUnit = 41
        ''' <summary>
        ''' An alias of eKokudo with the same value 1, so a Select Case on this enum cannot tell the
        ''' two apart.
        ''' </summary>
        eExp機器間接費 = eKokudo
    End Enum

    '管理名比較用
    Friend Structure gtypeCriCodeRange通常単価
        ''' <summary>
        ''' Single members hold one code string and range members a Start and EndRange pair;
        ''' Start_Code_Price_Set assigns all of them.
        ''' </summary>
        Public 雑費 As String
        Public 空白行 As String
        Public 計算式 As gtypeCriCodeRangeDetail
        Public 労務 As gtypeCriCodeRangeDetail
        Public 機械1 As gtypeCriCodeRangeDetail
        Public 機械2 As gtypeCriCodeRangeDetail
        Public 機械3 As gtypeCriCodeRangeDetail
        Public 樹木1 As gtypeCriCodeRangeDetail
        Public 樹木2 As gtypeCriCodeRangeDetail
        Public 樹木3 As gtypeCriCodeRangeDetail
        Public 樹木4 As gtypeCriCodeRangeDetail
        Public 改良材1 As gtypeCriCodeRangeDetail
        Public 改良材2 As gtypeCriCodeRangeDetail
        Public 市場単価 As gtypeCriCodeRangeDetail
        Public 複合単価 As gtypeCriCodeRangeDetail
        Public 資材 As String
        Public かっこ As gtypeCriCodeRangeDetail
        Public 小計1 As String
        Public 小計2 As String
        Public 計1 As String
        Public 計2 As String
        Public 合計 As String
        Public 総計 As String
        Public 植栽割増費 As String
        Public 諸雑費 As String
    End Structure

    ''' <summary>
    ''' A pair of code strings bounding a range. In Start_Code_Price_Set several ranges share a
    ''' boundary value; for example, 機械2 ends at the string where 機械3 starts. A code equal to such a
    ''' boundary therefore matches both unless the comparing code leaves one end out.
    ''' </summary>
    Friend Structure gtypeCriCodeRangeDetail
        Public Start As String
        Public EndRange As String
    End Structure

    ''' <summary>
    ''' Holds small index numbers rather than codes: Start_Code_Price_Set assigns 0 to 8 in field
    ''' order, giving each hand-entered price kind a distinct number.
    ''' </summary>
    Friend Structure gtCriCodeRange手入力単価
        Public 労務 As Short
        Public 機械 As Short
        Public 資材 As Short
        Public 樹木 As Short
        Public 改良材 As Short
        Public 市場単価 As Short
        Public 手入力 As Short
        Public 複合単価 As Short
        Public その他 As Short
    End Structure

    Friend Structure gtypeCriCodeRangeKind
        Public 通常単価 As gtypeCriCodeRange通常単価
        Public 手入力単価 As gtCriCodeRange手入力単価
    End Structure

    ''' <summary>
    ''' Filled by Start_Code_Price_Set; until then every string member is Nothing and every index
    ''' member is 0.
    ''' </summary>
    Friend gtCriCodeRange As gtypeCriCodeRangeKind

    Friend gReDisp As Boolean
    ''' <summary>
    ''' Filled by Start_Code桁_Set; all members stay 0 until it runs.
    ''' </summary>
    Friend Code桁数 As TypeCode桁数
    Friend Structure TypeCode桁数
        'Add-Start 代価表追加
        Public 工種 As Short
        Public 経費 As Short
        Public 明細 As Short
        Public 計算 As Short
        Public 手入力 As Short
        Public 建設物価 As Short
        Public ランド As Short
        Public 保存単価 As Short
        Public 自動保存 As Short
        Public 県単価 As Short
        ''' <summary>
        ''' A range, 15 to 35 after Start_Code桁_Set, that contains the single values of 保存代価表 (18)
        ''' and 代価表自動保存 (19).
        ''' </summary>
        Public 代価表 As TypeCode桁数_代価表
        Public 保存代価表 As Short
        Public 代価表自動保存 As Short
    End Structure

    Friend Structure TypeCode桁数_代価表
        Public Start As Short
        Public EndRange As Short
        'Add-End 2003.05.27
    End Structure

    '総合件名のタイプ

    Friend geOpt As genumOptMain          'add-03-06-06

    '
    Friend gTotalChangeFlg As Short       '定数処理の状態フラグ

    Friend Sub Start_Code桁_Set()
        ' A failing statement is skipped and the next one runs, so an error part way through still
        ' leaves the later assignments made. The closing Err.Clear keeps the error number from
        ' reaching the caller.
        On Error Resume Next

        Code桁数.工種 = 5
        Code桁数.経費 = 5
        Code桁数.明細 = 6
        Code桁数.計算 = 8
        Code桁数.手入力 = 9
        Code桁数.建設物価 = 10
        Code桁数.ランド = 11
        Code桁数.保存単価 = 12
        Code桁数.自動保存 = 13
        Code桁数.県単価 = 14
        Code桁数.代価表.Start = 15
        Code桁数.代価表.EndRange = 35
        Code桁数.保存代価表 = 18
        Code桁数.代価表自動保存 = 19

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Friend Sub Start_Color_Value_Set()
        On Error Resume Next

        ' The fixed integers are stored as OLE color values as they stand. The SystemColors
        ' entries are read at the moment this runs, so they reflect the system colors of that
        ' moment and change only if this runs again.
        Color_Value.単価の文字色.手入力 = 12583104
        Color_Value.単価の文字色.建設物価 = ColorTranslator.ToOle(SystemColors.ControlText)
        Color_Value.単価の文字色.ランド = 8388608
        Color_Value.単価の文字色.保存単価 = ColorTranslator.ToOle(Color.Blue)
        Color_Value.単価の文字色.自動保存 = 12583104
        Color_Value.単価の文字色.県単価 = 24576
        Color_Value.単価の文字色.矢印 = 8421504
        Color_Value.単価の文字色.代価表 = ColorTranslator.ToOle(SystemColors.ControlText)
        Color_Value.単価の文字色.条件表.複合単価 = 8421504
        Color_Value.条件表の背景色.目次 = 12632319
        Color_Value.条件表の複合単価.Enabled_False = 8421504
        Color_Value.条件表の複合単価.Enabled_True = ColorTranslator.ToOle(SystemColors.ControlText)
        Color_Value.工種の背景色.Level0 = 16695492
        Color_Value.工種の背景色.Level1 = 16699859
        Color_Value.工種の背景色.Level2 = 16703715
        Color_Value.工種の背景色.Level3 = 16707825
        ' Levels 4 and 5 both take SystemColors.Window, so rows at those levels share the ordinary
        ' window background; only levels 0 to 3 have fixed values.
        Color_Value.工種の背景色.Level4 = ColorTranslator.ToOle(SystemColors.Window)
        Color_Value.工種の背景色.Level5 = ColorTranslator.ToOle(SystemColors.Window)
        Color_Value.文字色.禁止 = ColorTranslator.ToOle(SystemColors.GrayText)
        Color_Value.文字色.OK = ColorTranslator.ToOle(SystemColors.WindowText)
        Color_Value.経費背景.共通仮設費 = 12640511
        Color_Value.経費背景.イメージアップ経費 = 12648447
        Color_Value.経費背景.現場管理費 = 12648384
        Color_Value.経費背景.一般管理費 = 12632319
        Color_Value.内訳書下段背景色 = 12648447

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns the column number for member nIndex of the family that eColHead belongs to. nIndex
    ''' is clamped to 0 to 3 and passed to Choose, which is 1-based. Any member of a family, or its
    ''' aggregate such as ePrice, selects the same family: eTotal2 with nIndex 2 returns eTotal3 =
    ''' 12, and nIndex 7 is clamped to 3 and returns eTotal4 = 15. A member that no case lists, such
    ''' as eUTPrice or eColEnd, leaves the result at its default 0.
    ''' </summary>
    Friend Function GetColHead1(ByVal eColHead As genumColHead1Index, ByVal nIndex As Integer) As Integer
        On Error Resume Next

        Select Case nIndex
            Case Is < 0
                nIndex = 0

            Case Is > 3
                nIndex = 3
        End Select

        Select Case eColHead
            Case genumColHead1Index.eQuant1, genumColHead1Index.eQuant2, genumColHead1Index.eQuant3, genumColHead1Index.eQuant4
                ' Choose returns Object, so CInt converts the chosen enum value back to an Integer
                ' column number.
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eQuant1, genumColHead1Index.eQuant2, genumColHead1Index.eQuant3, genumColHead1Index.eQuant4))

            Case genumColHead1Index.ePrice, genumColHead1Index.ePrice1, genumColHead1Index.ePrice2, genumColHead1Index.ePrice3, genumColHead1Index.ePrice4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.ePrice1, genumColHead1Index.ePrice2, genumColHead1Index.ePrice3, genumColHead1Index.ePrice4))

            Case genumColHead1Index.eTotal, genumColHead1Index.eTotal1, genumColHead1Index.eTotal2, genumColHead1Index.eTotal3, genumColHead1Index.eTotal4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eTotal1, genumColHead1Index.eTotal2, genumColHead1Index.eTotal3, genumColHead1Index.eTotal4))

            Case genumColHead1Index.eFQuant1, genumColHead1Index.eFQuant2, genumColHead1Index.eFQuant3, genumColHead1Index.eFQuant4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eFQuant1, genumColHead1Index.eFQuant2, genumColHead1Index.eFQuant3, genumColHead1Index.eFQuant4))

            Case genumColHead1Index.eFPrice1, genumColHead1Index.eFPrice2, genumColHead1Index.eFPrice3, genumColHead1Index.eFPrice4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eFPrice1, genumColHead1Index.eFPrice2, genumColHead1Index.eFPrice3, genumColHead1Index.eFPrice4))

            Case genumColHead1Index.eFTotal1, genumColHead1Index.eFTotal2, genumColHead1Index.eFTotal3, genumColHead1Index.eFTotal4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eFTotal1, genumColHead1Index.eFTotal2, genumColHead1Index.eFTotal3, genumColHead1Index.eFTotal4))

            Case genumColHead1Index.eSQuant1, genumColHead1Index.eSQuant2, genumColHead1Index.eSQuant3, genumColHead1Index.eSQuant4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eSQuant1, genumColHead1Index.eSQuant2, genumColHead1Index.eSQuant3, genumColHead1Index.eSQuant4))

            Case genumColHead1Index.eSPrice1, genumColHead1Index.eSPrice2, genumColHead1Index.eSPrice3, genumColHead1Index.eSPrice4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eSPrice1, genumColHead1Index.eSPrice2, genumColHead1Index.eSPrice3, genumColHead1Index.eSPrice4))

            Case genumColHead1Index.eSTotal1, genumColHead1Index.eSTotal2, genumColHead1Index.eSTotal3, genumColHead1Index.eSTotal4
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eSTotal1, genumColHead1Index.eSTotal2, genumColHead1Index.eSTotal3, genumColHead1Index.eSTotal4))

            ' This family answers with genumColHead2Index values rather than genumColHead1Index
            ' ones. For example, nIndex 1 gives eOut3 = 5, which in the first enum would be
            ' ePrice1.
            Case genumColHead1Index.eIntQuant
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead2Index.eOut1, genumColHead2Index.eOut3, genumColHead2Index.eOut5, genumColHead2Index.eOut7))

            ' Takes the even eOut members, paired with the odd ones used for eIntQuant: nIndex 0
            ' to 3 gives 4, 6, 8 and 10.
            Case genumColHead1Index.eReQuant
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead2Index.eOut2, genumColHead2Index.eOut4, genumColHead2Index.eOut6, genumColHead2Index.eOut8))

            Case genumColHead1Index.eUKPrice1, genumColHead1Index.eUKPrice2, genumColHead1Index.eUKPrice3, genumColHead1Index.eUKPrice4, genumColHead1Index.eUKPrice
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eUKPrice1, genumColHead1Index.eUKPrice2, genumColHead1Index.eUKPrice3, genumColHead1Index.eUKPrice4))

            Case genumColHead1Index.eUGPrice1, genumColHead1Index.eUGPrice2, genumColHead1Index.eUGPrice3, genumColHead1Index.eUGPrice4, genumColHead1Index.eUGPrice
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eUGPrice1, genumColHead1Index.eUGPrice2, genumColHead1Index.eUGPrice3, genumColHead1Index.eUGPrice4))

            Case genumColHead1Index.eUUPrice1, genumColHead1Index.eUUPrice2, genumColHead1Index.eUUPrice3, genumColHead1Index.eUUPrice4, genumColHead1Index.eUUPrice
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eUUPrice1, genumColHead1Index.eUUPrice2, genumColHead1Index.eUUPrice3, genumColHead1Index.eUUPrice4))

            Case genumColHead1Index.eUUTotal1, genumColHead1Index.eUUTotal2, genumColHead1Index.eUUTotal3, genumColHead1Index.eUUTotal4, genumColHead1Index.eUUTotal
                GetColHead1 = CInt(Choose(nIndex + 1, genumColHead1Index.eUUTotal1, genumColHead1Index.eUUTotal2, genumColHead1Index.eUUTotal3, genumColHead1Index.eUUTotal4))

        End Select

        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Applies the same clamping and Choose lookup as GetColHead1 to the second header enum.
    ''' eOutline1 and eOut1, eOut3, eOut5, eOut7 map to eOut1, eOut3, eOut5, eOut7, and eOutline2
    ''' and the even eOut members map to eOut2 through eOut8. For example, eOut4 with nIndex 2
    ''' returns eOut6 = 8. Other members, such as eZappi or eStand1, return 0.
    ''' </summary>
    Friend Function GetColHead2(ByVal eColHead As genumColHead2Index, ByVal nIndex As Integer) As Integer
        On Error Resume Next

        Select Case nIndex
            Case Is < 0
                nIndex = 0

            Case Is > 3
                nIndex = 3
        End Select

        Select Case eColHead
            Case genumColHead2Index.eOutline1, genumColHead2Index.eOut1, genumColHead2Index.eOut3, genumColHead2Index.eOut5, genumColHead2Index.eOut7
                GetColHead2 = CInt(Choose(nIndex + 1, genumColHead2Index.eOut1, genumColHead2Index.eOut3, genumColHead2Index.eOut5, genumColHead2Index.eOut7))

            Case genumColHead2Index.eOutline2, genumColHead2Index.eOut2, genumColHead2Index.eOut4, genumColHead2Index.eOut6, genumColHead2Index.eOut8
                GetColHead2 = CInt(Choose(nIndex + 1, genumColHead2Index.eOut2, genumColHead2Index.eOut4, genumColHead2Index.eOut6, genumColHead2Index.eOut8))

        End Select

        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Paints header row backgrounds on frmHead by hierarchy level. _GridHead_0 uses columns 4 to 7
    ''' as the four level columns (eLevel1 to eLevel4 in genumColHead0Index) and 8 to 10 for name,
    ''' standard and unit. Row r of it corresponds to rows 2r-1 and 2r of _GridHead_1 and
    ''' _GridHead_2, so row 3 maps to rows 5 and 6. iMode picks the job: 0 and 3 color one row up to
    ''' level column iCol, 1 recolors every level column, 2 resets one row, and 4 colors one row
    ''' from level iCol.
    ''' </summary>
    Friend Sub SetGridHeadBackColor(ByVal iMode As Short, ByVal iRow As Short, ByVal iCol As Short, ByRef enTaget As genumOptMain)
        On Error Resume Next

        With My.Forms.frmHead
            Select Case iMode
                Case 0, 3
                    ' Mode 3 forces iCol into a level column: values above 7 become 7 and 0
                    ' becomes 4. Values 1 to 3 are left alone, match no case below, and still
                    ' reach the painting at the end with GetLevelColor of a negative number, which
                    ' is Level5.
                    If iMode = 3 And iCol > 7 Then iCol = 7
                    If iMode = 3 And iCol = 0 Then iCol = 4

                    ' Each level column up to iCol takes its own level color, and the chosen color
                    ' is stretched to column 7. For example, iCol 5 paints column 4 with Level0
                    ' and columns 5 to 7 with Level1.
                    Select Case iCol
                        Case 4
                            SetGridBackColorOLE(._GridHead_0, iRow, 4, iRow, 7, Color_Value.工種の背景色.Level0)

                        Case 5
                            SetGridBackColorOLE(._GridHead_0, iRow, 4, Color_Value.工種の背景色.Level0)
                            SetGridBackColorOLE(._GridHead_0, iRow, 5, iRow, 7, Color_Value.工種の背景色.Level1)

                        Case 6
                            SetGridBackColorOLE(._GridHead_0, iRow, 4, Color_Value.工種の背景色.Level0)
                            SetGridBackColorOLE(._GridHead_0, iRow, 5, Color_Value.工種の背景色.Level1)
                            SetGridBackColorOLE(._GridHead_0, iRow, 6, iRow, 7, Color_Value.工種の背景色.Level2)

                        ' 8 reaches this case only in mode 0, because mode 3 has already clamped
                        ' it to 7.
                        Case 7, 8
                            SetGridBackColorOLE(._GridHead_0, iRow, 4, Color_Value.工種の背景色.Level0)
                            SetGridBackColorOLE(._GridHead_0, iRow, 5, Color_Value.工種の背景色.Level1)
                            SetGridBackColorOLE(._GridHead_0, iRow, 6, Color_Value.工種の背景色.Level2)
                            SetGridBackColorOLE(._GridHead_0, iRow, 7, Color_Value.工種の背景色.Level3)
                    End Select

                    ' In mode 0 with iCol 8 or more this is skipped, so only the level columns
                    ' change. Otherwise the rest of the row, and its two rows in the other grids,
                    ' take the color of level iCol - 4; for example, iCol 6 gives Level2.
                    If iCol < 8 Or iMode = 3 Then
                        SetGridBackColorOLE(._GridHead_0, iRow, 8, iRow, 10, Color_Value.工種の背景色.GetLevelColor(iCol - 4))
                        SetGridBackColorOLE(._GridHead_1, iRow * 2 - 1, 0, iRow * 2, ._GridHead_1.Cols.Count - 1, Color_Value.工種の背景色.GetLevelColor(iCol - 4))
                        ' Here _GridHead_2 is painted over columns 0 and 1, while modes 2 and 4
                        ' cover columns 0 to 3.
                        SetGridBackColorOLE(._GridHead_2, iRow * 2 - 1, 0, iRow * 2, 1, Color_Value.工種の背景色.GetLevelColor(iCol - 4))
                    End If

                Case 1
                    ' Ignores iRow and iCol and repaints only the four level columns of every row
                    ' from 1 down, leaving row 0 and columns 8 to 10 as they are.
                    SetGridBackColorOLE(._GridHead_0, 1, 4, ._GridHead_0.Rows.Count - 1, 4, Color_Value.工種の背景色.Level0)
                    SetGridBackColorOLE(._GridHead_0, 1, 5, ._GridHead_0.Rows.Count - 1, 5, Color_Value.工種の背景色.Level1)
                    SetGridBackColorOLE(._GridHead_0, 1, 6, ._GridHead_0.Rows.Count - 1, 6, Color_Value.工種の背景色.Level2)
                    SetGridBackColorOLE(._GridHead_0, 1, 7, ._GridHead_0.Rows.Count - 1, 7, Color_Value.工種の背景色.Level3)

                Case 2
                    ' Resets a single row: level columns get their own level colors, and
                    ' everything else in the row and in its two rows of the other grids gets
                    ' Level5.
                    SetGridBackColorOLE(._GridHead_0, iRow, 4, Color_Value.工種の背景色.Level0)
                    SetGridBackColorOLE(._GridHead_0, iRow, 5, Color_Value.工種の背景色.Level1)
                    SetGridBackColorOLE(._GridHead_0, iRow, 6, Color_Value.工種の背景色.Level2)
                    SetGridBackColorOLE(._GridHead_0, iRow, 7, Color_Value.工種の背景色.Level3)
                    SetGridBackColorOLE(._GridHead_0, iRow, 8, iRow, 10, Color_Value.工種の背景色.Level5)
                    SetGridBackColorOLE(._GridHead_1, iRow * 2 - 1, 0, iRow * 2, ._GridHead_1.Cols.Count - 1, Color_Value.工種の背景色.Level5)
                    SetGridBackColorOLE(._GridHead_2, iRow * 2 - 1, 0, iRow * 2, 3, Color_Value.工種の背景色.Level5)

                Case 4
                    ' Here iCol is a level number, not a column, and painting starts at column
                    ' iCol + 4. For example, iCol 2 paints columns 6 to 10 of _GridHead_0 with
                    ' Level2.
                    SetGridBackColorOLE(._GridHead_0, iRow, iCol + 4, iRow, 10, Color_Value.工種の背景色.GetLevelColor(iCol))
                    SetGridBackColorOLE(._GridHead_1, iRow * 2 - 1, 0, iRow * 2, ._GridHead_1.Cols.Count - 1, Color_Value.工種の背景色.GetLevelColor(iCol))
                    SetGridBackColorOLE(._GridHead_2, iRow * 2 - 1, 0, iRow * 2, 3, Color_Value.工種の背景色.GetLevelColor(iCol))
            End Select
        End With

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Writes a running number into column 0 of each visible row, starting at row 1 so the header
    ''' row is untouched. Hidden rows are skipped and keep whatever they held: rows 1, 2 and 3 with
    ''' row 2 hidden get 1, unchanged and 2.
    ''' </summary>
    Friend Sub NumberSet(ByRef iVsg As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next

        Dim nRow As Short
        Dim nNo As Short

        For nRow = 1 To iVsg.Rows.Count - 1
            If iVsg.Rows(nRow).Visible Then
                nNo = nNo + 1
                iVsg(nRow, 0) = nNo
            End If
        Next

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Twenty-one positions from 0 to 20, with geColHeaderEnd as the end marker rather than a
    ''' column.
    ''' </summary>
    Friend Enum genumColHeader As Integer
        geColHeaderNumber = 0       'Column Header 1 (No)
        geColHeaderLevel1 = 1       'Column Header 1 (Level No) 1
        geColHeaderLevel2 = 2       'Column Header 1 (Level No) 2
        geColHeaderLevel3 = 3       'Column Header 1 (Level No) 3
        geColHeaderLevel4 = 4       'Column Header 1 (Level No) 4
        geColHeaderName = 5         'Column Header 1 (Name)
        geColHeaderStand = 6        'Column Header 1 (Stand)
        geColHeaderUnit = 7         'Column Header 1 (Unit)
        geColHeaderQuant = 8        'Column Header 1 (Quantity)
        geColHeaderReQuant = 9      'Column Header 1 (ReQuantity)
        geColHeaderPrice = 10        'Column Header 1 (Price)
        geColHeaderTotal = 11        'Column Header 1 (Total)
        geColHeaderUUPrice = 12
        geColHeaderUUTotal = 13
        geColHeaderUTPrice = 14
        geColHeaderUKPrice = 15
        geColHeaderUGPrice = 16
        geColHeaderOutline1 = 17      'Column Header 2 (Outline)
        geColHeaderOutline2 = 18    'Column Header 2 (Outline)
        geColHeaderZappi = 19       'Column Header 2 (ZappiPrice)
        geColHeaderEnd = 20         'Column Header Endposition
    End Enum

    ''' <summary>
    ''' The literals 4 to 7 and 8 to 10 in SetGridHeadBackColor are the eLevel and eName to eUnit
    ''' values here; renumbering this enum does not move those literals.
    ''' </summary>
    Friend Enum genumColHead0Index As Integer
        eNo = 0
        eCode = 1
        eReCode = 2
        eNowCode = 3
        eLevel1 = 4
        eLevel2 = 5
        eLevel3 = 6
        eLevel4 = 7
        eName = 8
        eStand = 9
        eUnit = 10
        eColEnd = 11
    End Enum

    ''' <summary>
    ''' Columns are laid out in fixed strides. For each index k from 1 to 4, Quant, Price and Total
    ''' follow in threes (plain from 4, F from 16, S from 28), and the U group takes four values per
    ''' index from 40. GetColHead1 maps the aggregates ePrice, eTotal, eUUPrice, eUUTotal, eUKPrice
    ''' and eUGPrice onto their numbered members, but eUTPrice has no numbered run.
    ''' </summary>
    Friend Enum genumColHead1Index As Integer
        eIntQuant = 0
        eReQuant = 1
        ePrice = 2    'Price
        eTotal = 3    'Total
        eQuant1 = 4   '数量1
        ePrice1 = 5   '単価1
        eTotal1 = 6   '金額1
        eQuant2 = 7
        ePrice2 = 8
        eTotal2 = 9
        eQuant3 = 10
        ePrice3 = 11
        eTotal3 = 12
        eQuant4 = 13
        ePrice4 = 14
        eTotal4 = 15
        eFQuant1 = 16    '数量1
        eFPrice1 = 17   '単価1
        eFTotal1 = 18   '金額1
        eFQuant2 = 19
        eFPrice2 = 20
        eFTotal2 = 21
        eFQuant3 = 22
        eFPrice3 = 23
        eFTotal3 = 24
        eFQuant4 = 25
        eFPrice4 = 26
        eFTotal4 = 27
        eSQuant1 = 28   '数量1
        eSPrice1 = 29   '単価1
        eSTotal1 = 30   '金額1
        eSQuant2 = 31
        eSPrice2 = 32
        eSTotal2 = 33
        eSQuant3 = 34
        eSPrice3 = 35
        eSTotal3 = 36
        eSQuant4 = 37
        eSPrice4 = 38
        eSTotal4 = 39
        eUKPrice1 = 40
        eUGPrice1 = 41
        eUUPrice1 = 42
        eUUTotal1 = 43
        eUKPrice2 = 44
        eUGPrice2 = 45
        eUUPrice2 = 46
        eUUTotal2 = 47
        eUKPrice3 = 48
        eUGPrice3 = 49
        eUUPrice3 = 50
        eUUTotal3 = 51
        eUKPrice4 = 52
        eUGPrice4 = 53
        eUUPrice4 = 54
        eUUTotal4 = 55
        eUUPrice = 56
        eUUTotal = 57
        eUTPrice = 58
        eUKPrice = 59
        eUGPrice = 60
        eColEnd = 61
    End Enum
    ''' <summary>
    ''' eOut1 to eOut8 are 3 to 10; GetColHead1 and GetColHead2 pick eOut1, eOut3, eOut5, eOut7 for
    ''' one column family and eOut2, eOut4, eOut6, eOut8 for the other.
    ''' </summary>
    Friend Enum genumColHead2Index As Integer
        eOutline1 = 0    'Column Header 2 (Outline)
        eOutline2 = 1  'Column Header 2 (Outline)
        eZappi = 2    'Column Header 2 (ZappiPrice)
        eOut1 = 3
        eOut2 = 4
        eOut3 = 5
        eOut4 = 6
        eOut5 = 7
        eOut6 = 8
        eOut7 = 9
        eOut8 = 10
        eStand1 = 11
        eStand2 = 12
        eUser = 13
        eBook = 14
        eFPrice = 15
        eKDate = 16
        eUnknown = 17
        eColEnd = 18
    End Enum

    '総合件名のタイプ
    Friend Enum genumOptMain As Integer
        eCover = 0
        eKousyu = 1
        eHead = 2
        eMeisai = 3
        eVal = 4
        eValInp = 5
        eSValInp = 20
        eSVal = 21
        eValCalc = 40
        eValCalcS = 41
        eOptNone = 999
    End Enum

    Friend Enum genumHelpContextID As Integer
        IDH_NONE = 1              ' ヘルプ目次
        IDH_1 = 11      ' :「1.画面について」
        IDH_2 = 21      ' :「2.各シートについて」
        IDH_3 = 31      ' :「3.画面の基本操作」
        IDH_4 = 41      ' :「4.キー一覧」
        IDH_5 = 51      ' :「5.制限価格の表示方法」
        IDH_5A = 52     ' :「(1)表示経費を選択して必要な経費を表示」
        IDH_5B = 53     ' :「(2)条件を設定して必要な単価のみを表示」
        IDH_FILESAVE = 101  ' :「ファイル－上書き保存」
        IDH_FILELOAD = 102  ' :「ファイル－開く」
        IDH_FILEINIT = 103  ' :「ファイル－新規作成」
        IDH_TUR = 111
        IDH_FORMULA = 121   ' :「計算式ユーティリティを開く」
    End Enum

    ''' <summary>
    ''' Fills gtCriCodeRange. Several ranges meet end to end: 計算式 runs into 複合単価, which runs into
    ''' かっこ, whose end equals the 資材 code. The 機械1 range contains the whole 労務 range, and 雑費 and 空白行
    ''' share one code string.
    ''' </summary>
    Friend Sub Start_Code_Price_Set()
        On Error Resume Next

        'Add-Start 05.03.30
        gtCriCodeRange.手入力単価.労務 = 0
        gtCriCodeRange.手入力単価.機械 = 1
        gtCriCodeRange.手入力単価.資材 = 2
        gtCriCodeRange.手入力単価.樹木 = 3
        gtCriCodeRange.手入力単価.改良材 = 4
        gtCriCodeRange.手入力単価.市場単価 = 5
        gtCriCodeRange.手入力単価.手入力 = 6
        gtCriCodeRange.手入力単価.複合単価 = 7
        gtCriCodeRange.手入力単価.その他 = 8

        gtCriCodeRange.通常単価.計算式.Start = "0000000000"
        gtCriCodeRange.通常単価.計算式.EndRange = "0000002000"

        'Add-Start 05.03.30
        gtCriCodeRange.通常単価.労務.Start = "8100000000"
        gtCriCodeRange.通常単価.労務.EndRange = "8200000000"

        gtCriCodeRange.通常単価.機械1.Start = "8020000000"
        gtCriCodeRange.通常単価.機械1.EndRange = "8300000000"

        gtCriCodeRange.通常単価.機械2.Start = "8300000000"
        gtCriCodeRange.通常単価.機械2.EndRange = "8400000000"

        gtCriCodeRange.通常単価.機械3.Start = "8400000000"
        gtCriCodeRange.通常単価.機械3.EndRange = "8500000000"

        gtCriCodeRange.通常単価.樹木1.Start = "1405000000"
        gtCriCodeRange.通常単価.樹木1.EndRange = "1425000000"

        gtCriCodeRange.通常単価.樹木2.Start = "1400000000"
        gtCriCodeRange.通常単価.樹木2.EndRange = "1401000000"

        gtCriCodeRange.通常単価.樹木3.Start = "1425010000"
        gtCriCodeRange.通常単価.樹木3.EndRange = "1425030000"

        gtCriCodeRange.通常単価.樹木4.Start = "1425040000"
        gtCriCodeRange.通常単価.樹木4.EndRange = "1425050000"

        gtCriCodeRange.通常単価.改良材1.Start = "1427000000"
        gtCriCodeRange.通常単価.改良材1.EndRange = "1427070000"

        gtCriCodeRange.通常単価.改良材2.Start = "1427090000"
        gtCriCodeRange.通常単価.改良材2.EndRange = "1427100000"

        gtCriCodeRange.通常単価.市場単価.Start = "9600000000"
        gtCriCodeRange.通常単価.市場単価.EndRange = "9700000000"

        gtCriCodeRange.通常単価.資材 = "0000010000"
        '複合単価
        gtCriCodeRange.通常単価.複合単価.Start = "0000002000"
        gtCriCodeRange.通常単価.複合単価.EndRange = "0000009000"

        gtCriCodeRange.通常単価.雑費 = "0000000100"
        gtCriCodeRange.通常単価.空白行 = "0000000100"

        gtCriCodeRange.通常単価.小計1 = "0000000002"
        ' 小計2, 計2, 合計 and 総計 are eight-character codes, while every other code set here has ten
        ' characters.
        gtCriCodeRange.通常単価.小計2 = "10000004"
        gtCriCodeRange.通常単価.計1 = "0000000001"
        gtCriCodeRange.通常単価.計2 = "10000003"
        gtCriCodeRange.通常単価.合計 = "10000002"
        gtCriCodeRange.通常単価.総計 = "10000001"

        gtCriCodeRange.通常単価.植栽割増費 = "0000000003"

        gtCriCodeRange.通常単価.かっこ.Start = "0000009000"
        gtCriCodeRange.通常単価.かっこ.EndRange = "0000010000"

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    '数量の表示桁数を実行
    '四捨五入後の数量をStringで戻す。
    '
    Friend Function RoundQuantity(ByVal iLclStr As String) As String
        On Error Resume Next

        Dim LI_Position As Short
        Dim LST_seisu As String
        Dim LST_shosu As String = ""

        If Len(iLclStr) > 0 Then
            LI_Position = InStr(1, iLclStr, ".")
            If gMoveWay(0) > 0 Then
                If LI_Position > 0 Then 'add-22-08-05 
                    If gMoveWay(1) Then
                        ' Padding appends five zeros before cutting, so at most five zeros can be
                        ' added: with 7 digits, '1.5' gives '1.500000', only six places.
                        LST_shosu = Left(Mid(iLclStr, LI_Position + 1, Len(iLclStr) - LI_Position) & "00000", gMoveWay(0))
                    Else
                        LST_shosu = Mid(iLclStr, LI_Position + 1, gMoveWay(0))
                    End If
                    LST_seisu = Left(iLclStr, LI_Position - 1)
                Else
                    If gMoveWay(1) Then LST_shosu = Left("00000", gMoveWay(0))
                    LST_seisu = iLclStr
                End If
                ' Removing every '0' and testing the length tells whether any kept digit is
                ' non-zero.
                If Len(Replace(LST_shosu, "0", "")) > 0 Then
                    RoundQuantity = LST_seisu & "." & LST_shosu
                Else
                    RoundQuantity = LST_seisu
                End If
            Else
                LST_seisu = iLclStr
                RoundQuantity = LST_seisu
            End If
        Else
            RoundQuantity = ""
        End If
        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Loads display words 7 to 14 from section 単価摘要 of the local settings file, keeping a built-in
    ''' word for each key that reads back as an empty string. When GetLocalSettingFilePath returns
    ''' an empty path, all eight built-in words are used and nothing is read.
    ''' </summary>
    Friend Sub GetWordSet()
        On Error Resume Next
        Dim SST_inifile As String

        SST_inifile = GetLocalSettingFilePath(False) 'add-16-06-02

        If Len(SST_inifile) = 0 Then
            gLpWord(7) = "桁等購入費"
            gLpWord(8) = "支給品費"
            gLpWord(9) = "処分費等"
            gLpWord(10) = "機器単体費"
            gLpWord(11) = "工場製作原価"
            gLpWord(12) = "土壌調査等費"
            gLpWord(13) = "現場発生材費"
            gLpWord(14) = "管材費"
        Else
            gLpWord(7) = GetXmlSettingStr(SST_inifile, "単価摘要", "桁等購入")
            If gLpWord(7) = "" Then gLpWord(7) = "桁等購入費" 'add-16-06-02
            gLpWord(8) = GetXmlSettingStr(SST_inifile, "単価摘要", "支給品")
            If gLpWord(8) = "" Then gLpWord(8) = "支給品費" 'add-16-06-02
            gLpWord(9) = GetXmlSettingStr(SST_inifile, "単価摘要", "処分費")
            If gLpWord(9) = "" Then gLpWord(9) = "処分費等" 'add-16-06-02
            gLpWord(10) = GetXmlSettingStr(SST_inifile, "単価摘要", "機器単体")
            If gLpWord(10) = "" Then gLpWord(10) = "機器単体費" 'add-16-06-02
            gLpWord(11) = GetXmlSettingStr(SST_inifile, "単価摘要", "工場製作原価")
            If gLpWord(11) = "" Then gLpWord(11) = "工場製作原価" 'add-16-06-02
            gLpWord(12) = GetXmlSettingStr(SST_inifile, "単価摘要", "土壌調査等費")
            If gLpWord(12) = "" Then gLpWord(12) = "土壌調査等費" 'add-16-06-02
            gLpWord(13) = GetXmlSettingStr(SST_inifile, "単価摘要", "現場発生材費")
            If gLpWord(13) = "" Then gLpWord(13) = "現場発生材費" 'add-16-06-02
            gLpWord(14) = GetXmlSettingStr(SST_inifile, "単価摘要", "管材費")
            If gLpWord(14) = "" Then gLpWord(14) = "管材費" 'add-16-06-02
            Dim SST_ret As String
            SST_ret = GetXmlSettingStr(SST_inifile, "FontSize", "BigSize")
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub


    'ROUNDING HAHSU
    Friend Function RoundHeadTotal(ByVal cTotal As Decimal, ByVal nMitIndex As Short) As Decimal
        On Error Resume Next
        ' An nMitIndex outside 0 to 3 is beyond the second bound of gnHeadRound and raises an
        ' error here.
        Select Case gnHeadRound(1, nMitIndex)
            Case 0
                RoundHeadTotal = Round(CDbl(cTotal), gnHeadRound(0, nMitIndex))
            Case 1
                RoundHeadTotal = GW_RoundDown(cTotal, CInt(gnHeadRound(0, nMitIndex)))
            Case 2
                RoundHeadTotal = RoundUp(cTotal, gnHeadRound(0, nMitIndex))
        End Select
        If Err.Number Then
            RoundHeadTotal = 0
            Err.Clear()
        End If
    End Function
End Module

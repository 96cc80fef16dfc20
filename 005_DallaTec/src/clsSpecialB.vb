' Exposes a COM-visible entry point that opens the special-pricing sheets, or a plant-calculation
' or package form, for a given spe code and val code, and returns the resulting code string.
' ShowForm opens any missing database handlers from the stored paths and loads parent settings,
' criteria and colors. It then routes by code: some codes go to a dedicated form, the others build
' sheets in frmSpecials from saved history and write outputs once the dialog closes. Handlers it
' opened itself are closed afterwards, and every global handler reference is cleared. Callers set
' paths or live connections and the mode flags through the properties before calling.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

<ProgId("clsSpe_NET.clsSpe")> _
Public Class clsSpecialB

    Public Event Progress(ByRef sSpeCode As String, ByRef sProgress As String)

    ''' <summary>
    ''' Lets code outside this class raise Progress on this object, since an event can only be
    ''' raised inside its own class. The arguments are ByRef, so a handler that changes them changes
    ''' the caller's strings too.
    ''' </summary>
    Public Sub G_ProgressProc(ByRef sSpeCode As String, ByRef sProgress As String)
        RaiseEvent Progress(sSpeCode, sProgress)
    End Sub

    Private Sub M_LoadValVariable()
        '-----------------------------------------------------------------------
        '   機能    : 設計書パラメータ関連情報の読込
        '   出力    : なし
        '-----------------------------------------------------------------------
        Dim sSetFile As String
        Dim dSet() As String = Nothing

        '   LandSetting.xmlのパスセット
        sSetFile = My.Application.Info.DirectoryPath
        If Right(sSetFile, 1) <> "\" Then
            sSetFile = sSetFile & "\"
        End If
        sSetFile = sSetFile & "LandSetting.xml"

        ' This replaces the one-slot array ShowForm leaves with seven key/value pairs; each value
        ' is read from the ValVariable section under its own key.
        ReDim gtVariable(6)

        gtVariable(0).Key = "算"
        gtVariable(0).Item = GetXmlSettingStr(sSetFile, "ValVariable", gtVariable(0).Key)
        gtVariable(1).Key = "式"
        gtVariable(1).Item = GetXmlSettingStr(sSetFile, "ValVariable", gtVariable(1).Key)
        gtVariable(2).Key = "円"
        gtVariable(2).Item = GetXmlSettingStr(sSetFile, "ValVariable", gtVariable(2).Key)
        gtVariable(3).Key = "数"
        gtVariable(3).Item = GetXmlSettingStr(sSetFile, "ValVariable", gtVariable(3).Key)
        gtVariable(4).Key = "数A"
        gtVariable(4).Item = GetXmlSettingStr(sSetFile, "ValVariable", gtVariable(4).Key)
        gtVariable(5).Key = "材"
        gtVariable(5).Item = GetXmlSettingStr(sSetFile, "ValVariable", gtVariable(5).Key)
        gtVariable(6).Key = "単"
        gtVariable(6).Item = GetXmlSettingStr(sSetFile, "ValVariable", gtVariable(6).Key)

    End Sub

    ''' <summary>
    ''' Returns the code produced by the chosen path, "-2" when the sheet dialog is left with its
    ''' cancel result, or an empty string when nothing was produced.
    ''' </summary>
    Public Function ShowForm(ByRef sSpeCode As String, ByRef sValCode As String, frmParent As Form, sAutoCalcCondition As String) As String
        Const sProcName As String = "clsSpe.ShowForm"
        Dim bDbConectCri As Boolean
        Dim bDbConectVal As Boolean
        Dim bDbConectSet As Boolean
        Dim bDbConectWork As Boolean
        Dim sHistory As String
        Dim rtnString As String
        Dim sVal() As String
        Dim nIdx As Short
        Dim vArg(0) As Object

        sHistory = ""
        rtnString = ""

        ' A handler is created only when none exists and a path is set; the flag records that this
        ' call owns it, so only owned handlers are closed and disposed at Final.
        If gclsDbCri Is Nothing AndAlso gsDbCriPath.Length > 0 Then
            gclsDbCri = New ClassHandleDatabase
            gclsDbCri.ConnectionPath = gsDbCriPath
            bDbConectCri = True
        End If
        If gclsDbVal Is Nothing AndAlso gsDbValPath.Length > 0 Then
            gclsDbVal = New ClassHandleDatabase
            gclsDbVal.ConnectionPath = gsDbValPath
            bDbConectVal = True
        End If
        If gclsDbSet Is Nothing AndAlso gsDbSetPath.Length > 0 Then
            gclsDbSet = New ClassHandleDatabase
            gclsDbSet.ConnectionPath = gsDbSetPath
            bDbConectSet = True
        End If
        If gclsDbWork Is Nothing AndAlso gsDbWorkPath.Length > 0 Then
            gclsDbWork = New ClassHandleDatabase
            gclsDbWork.ConnectionPath = gsDbWorkPath
            bDbConectWork = True
        End If

        '   ------ 変数定義型中の 親フォーム関連情報を取得し格納する
        Call GetParentInfo()
        Call InitCriCodeRange()
        Call InitColor()

        ' Chr(1) is the separator later used to split a saved history into one entry per sheet.
        gsSep = Chr(1)

        '   台帳計算
        If (ThatsNullNum(sSpeCode, 0) > 90000 And ThatsNullNum(sSpeCode, 0) < 100000) Then
            ' Reached for codes whose numeric value lies strictly between 90000 and 100000, e.g.
            ' 95000. The plant form is shown only without an auto-calc condition; if it returns
            ' nothing, MakePlantValData builds the result with the condition the form may have
            ' updated.
            If sAutoCalcCondition.Length = 0 Then
                Using Frm = New formPlantCalc()
                    Frm.ValCode = sValCode
                    Frm.SpeCode = sSpeCode
                    Frm.AutoCalcCondition = sAutoCalcCondition
                    rtnString = Frm.ShowForm(frmParent)
                    sAutoCalcCondition = Frm.AutoCalcCondition
                    Frm.Close()
                    Frm.Dispose()
                End Using
            End If
            If rtnString = "" Then
                rtnString = MakePlantValData(sValCode, sSpeCode, sAutoCalcCondition)
            End If
            ' The plant and package paths jump past the Try block, so its Finally cleanup does not
            ' run for them; only the handler cleanup at Final does.
            GoTo Final
        End If
        '   ----- 特殊処理設定一括設定
        If sSpeCode.Substring(0, 1) = "P" Then
            ' Codes starting with "P" go to the package form instead of the sheets.
            Using frmPack = New formPackageSpe()
                rtnString = frmPack.ShowForm(frmParent, sSpeCode, sValCode)
                frmPack.Close()
                frmPack.Dispose()
            End Using
            GoTo Final
        End If

        '   代価表計上
        Try
            ' gsProcName is updated at each stage so that the step being run can be read from it.
            gsProcName = sProcName & " (履歴を取得中)"

            vArg(0) = ""
            '-----------------------------------------------------------------------
            '   グローバル変数等の初期値設定
            '-----------------------------------------------------------------------
            gnHarborLevel = 0
            gbOnceInfo2 = False
            gsSpeCodeOya = sSpeCode
            gsMakeInfo = ""
            ' Shrinking gtVariable here and setting gClsSpe and gfrmParent must come before any
            ' sheet is built, because the sheets work through these globals.
            ReDim gtVariable(0)
            gClsSpe = Me
            gfrmParent = frmParent
            gsAutoCalcCondition = sAutoCalcCondition

            Call M_SetPropertyOrder()
            '   設計書パラメータ関連情報の読込
            Call M_LoadValVariable()

            '-----------------------------------------------------------------------
            '   特殊代価表履歴の取得（１件のみ）
            '-----------------------------------------------------------------------
            If Len(sValCode) >= 120 Then
                ' Long val codes (120 characters or more) fetch history by exact code, from the
                ' val database when the parent year is 2002 and from the work database otherwise.
                ' Shorter codes take the first history of this spe code whose Code is 17
                ' characters long.
                Select Case gtOyaInfo.OyaYear
                Case 2002
                    sHistory = gclsDbVal.ExecuteScalarString("SELECT TOP 1 History FROM SpeHistory WHERE Code='" & Replace(sValCode, "'", "''") & "';")
                Case Else
                    sHistory = gclsDbWork.ExecuteScalarString("SELECT TOP 1 History FROM SpeHistory WHERE Code='" & Replace(sValCode, "'", "''") & "';")
                End Select
            Else
                sHistory = gclsDbVal.ExecuteScalarString("SELECT TOP 1 History FROM SpeHistory WHERE Special='" & Replace(sSpeCode, "'", "''") & "' AND LEN(Code)=17;")
            End If

            gsProcName = sProcName & " (フォームを表示中...)"
            ' Without history or an auto-calc condition the sheet is shown fresh; with a condition
            ' it is built using it. Only the history branch below shows the dialog from this
            ' method.
            If sHistory.Length = 0 AndAlso sAutoCalcCondition.Length = 0 Then
                GN_ShowSpe(sSpeCode, sValCode, "", "", vArg, True, True)
            ElseIf sAutoCalcCondition.Length > 0 Then
                GN_ShowSpe(sSpeCode, sValCode, "", "", vArg, False, True)
            Else
                ' Splitting on Chr(1) & "-01" drops that marker, so each later piece gets "-01"
                ' put back. For example "A" & Chr(1) & "-01B" gives "A" and "-01B". Only the first
                ' piece carries the spe and val codes.
                sVal = Split(sHistory, gsSep & "-01")
                For nIdx = 0 To UBound(sVal)
                    If nIdx = 0 Then
                        GN_ShowSpe(sSpeCode, sValCode, "", sVal(nIdx), vArg, False, False)
                    Else
                        sVal(nIdx) = "-01" & sVal(nIdx)
                        GN_ShowSpe("", "", "", sVal(nIdx), vArg, False, False)
                    End If
                Next nIdx

                M_RefreshAllCmd()

                ' Cancel is allowed only for short val codes. gnResult is preset to -2, so if the
                ' dialog leaves it unchanged, no output is written below.
                frmSpecials(1).cmdCancel.Enabled = (Len(sValCode) < 120)
                frmSpecials(1).gnResult = -2
                G_ShowDialog(frmSpecials(1), Nothing)
            End If

            Cursor.Current = Cursors.WaitCursor

            gsProcName = sProcName & " (代価表を作成中...)"

            If (frmSpecials(1).gnResult = -2) Then
                rtnString = "-2"
            Else
                ' Sheets are processed from the last index down to the root at 1. Each sheet with
                ' result 0 updates its grid prices and, when gbMakeVals is set, writes its vals.
                ' History is written only if the root sheet also ended with 0, and the work
                ' history only in staff mode for parent year 2003 or later.
                For nIdx = gnSpeCount To 1 Step -1
                    If frmSpecials(nIdx).gnResult = 0 Then
                        Call frmSpecials(nIdx).UpdateGridPrice()
                        If frmSpecials(nIdx).gbMakeVals Then
                            Call frmSpecials(nIdx).G_ValOutput()
                        End If

                        If frmSpecials(nIdx).gbMakeVals And frmSpecials(1).gnResult = 0 Then
                            Call frmSpecials(nIdx).OutputHistoryVal()
                            If gbStaffMode = True And gtOyaInfo.OyaYear >= 2003 Then
                                Call frmSpecials(nIdx).OutputHistoryWork()
                            End If
                        End If
                    End If
                Next nIdx
                rtnString = frmSpecials(1).gsNewValCode
            End If
        Finally

            ' This runs even when a step above throws. The sheets are destroyed and gtVariable is
            ' cleared so the next call starts from scratch.
            RaiseEvent Progress(sSpeCode, "終了しています...")

            G_DelSpe()
            If gclsInfo IsNot Nothing Then
                gclsInfo.UnloadForm()
            End If
            gclsInfo = Nothing
            gtVariable = Nothing
        End Try

' All four global handler references are set to Nothing here, including ones supplied through
' SetDbLp*. A later call must then rebuild them from the stored paths.
Final:

        '2008/06/16追加ここから

        If bDbConectCri Then
            gclsDbCri.ConnectionClose("", True)
            gclsDbCri.ConnectionDispose()
        End If
        gclsDbCri = Nothing
        If bDbConectVal Then
            gclsDbVal.ConnectionClose("", True)
            gclsDbVal.ConnectionDispose()
        End If
        gclsDbVal = Nothing
        If bDbConectSet Then
            gclsDbSet.ConnectionClose("", True)
            gclsDbSet.ConnectionDispose()
        End If
        gclsDbSet = Nothing
        If bDbConectWork Then
            gclsDbWork.ConnectionClose("", True)
            gclsDbWork.ConnectionDispose()
        End If
        gclsDbWork = Nothing

        Cursor.Current = Cursors.Default

        '2008/06/16追加ここまで

        If Err.Number <> 0 Then
            ' Clears any leftover VB error state so that the caller does not see it.
            Err.Clear()
        End If

        Return rtnString

    End Function

    ''' <summary>
    ''' Builds default history for one spe/val pair. It works on the sheets already open in
    ''' ShowForm, or on one hidden sheet built just for this call.
    ''' </summary>
    Public Sub MakeDefaultHistory(ByVal sSpeCode As String, ByVal sValCode As String)
        Dim bOwnDb(3) As Boolean
        Dim bBuild As Boolean

        gsSep = Chr(1)

        gsSpeCodeOya = sSpeCode
        gClsSpe = Me      '--- 複数代価対応

        ' Outside ShowForm no sheet is open, so the one asked for is built hidden, after the same
        ' preparation ShowForm makes (databases from the paths, parent info, property order).
        bBuild = (GN_FrmNo(sSpeCode) = 0)
        If bBuild Then
            bOwnDb(0) = OpenDb(gclsDbCri, gsDbCriPath)
            bOwnDb(1) = OpenDb(gclsDbVal, gsDbValPath)
            bOwnDb(2) = OpenDb(gclsDbSet, gsDbSetPath)
            bOwnDb(3) = OpenDb(gclsDbWork, gsDbWorkPath)
            Call GetParentInfo()
            Call InitCriCodeRange()
            Call InitColor()
            Call M_SetPropertyOrder()
            gsAutoCalcCondition = ""
            gnSpeCount = 1
            ' Resetting frmSpecials to a single sheet at index 1 discards any earlier array, which
            ' is why this is done only when no matching sheet exists.
            ReDim frmSpecials(1)
            frmSpecials(1) = New formSpe
            frmSpecials(1).gsSpeCode = sSpeCode
            frmSpecials(1).gsValCode = sValCode
        End If

        ' Every open sheet whose spe and val codes both match gets the default history, so
        ' duplicates each get one.
        For nIdx As Integer = 1 To gnSpeCount
            If frmSpecials(nIdx).gsSpeCode = sSpeCode And _
                frmSpecials(nIdx).gsValCode = sValCode Then
                '   デフォルト設定を取得し、ヒストリ作成
                frmSpecials(nIdx).MakeDefaultHistory(sSpeCode, sValCode)
            End If
        Next nIdx

        If bBuild Then
            G_DelSpe()
            ' Only handlers that OpenDb created here are closed, disposed and cleared; ones that
            ' already existed are left as they were.
            If bOwnDb(0) Then gclsDbCri.ConnectionClose("", True) : gclsDbCri.ConnectionDispose() : gclsDbCri = Nothing
            If bOwnDb(1) Then gclsDbVal.ConnectionClose("", True) : gclsDbVal.ConnectionDispose() : gclsDbVal = Nothing
            If bOwnDb(2) Then gclsDbSet.ConnectionClose("", True) : gclsDbSet.ConnectionDispose() : gclsDbSet = Nothing
            If bOwnDb(3) Then gclsDbWork.ConnectionClose("", True) : gclsDbWork.ConnectionDispose() : gclsDbWork = Nothing
        End If

        ' gClsSpe is cleared even when this runs inside an open ShowForm session.
        gClsSpe = Nothing

    End Sub

    ''' <summary>
    ''' Opens a database given only by its path, as ShowForm does. True when this call opened it.
    ''' </summary>
    Private Function OpenDb(ByRef clsDb As ClassHandleDatabase, ByVal sPath As String) As Boolean
        ' Returns False without changes when a handler already exists or the path is empty.
        If clsDb IsNot Nothing OrElse Len(sPath) = 0 Then Return False
        clsDb = New ClassHandleDatabase
        clsDb.ConnectionPath = sPath
        Return True
    End Function

    Public Sub SetDbLpVal(ByVal Value As OleDb.OleDbConnection)

        ' The existing handler object is reused when present and gets the supplied connection. Its
        ' path is then stored, so a later ShowForm can reopen from the path after it has cleared
        ' the handler.
        If gclsDbVal Is Nothing Then
            gclsDbVal = New ClassHandleDatabase()
        End If
        gclsDbVal.SetCon(Value)
        gsDbValPath = gclsDbVal.ConnectionPath()

    End Sub
    Public Sub SetDbLpCri(ByRef Value As OleDb.OleDbConnection)

        If gclsDbCri Is Nothing Then
            gclsDbCri = New ClassHandleDatabase()
        End If
        gclsDbCri.SetCon(Value)
        gsDbCriPath = gclsDbCri.ConnectionPath()

    End Sub
    Public Sub SetDbLpSet(ByRef Value As OleDb.OleDbConnection)

        If gclsDbSet Is Nothing Then
            gclsDbSet = New ClassHandleDatabase()
        End If
        gclsDbSet.SetCon(Value)
        gsDbSetPath = gclsDbSet.ConnectionPath()
    End Sub

    Public Sub SetDbLpWork(ByRef Value As OleDb.OleDbConnection)

        If gclsDbWork Is Nothing Then
            gclsDbWork = New ClassHandleDatabase()
        End If
        gclsDbWork.SetCon(Value)
        gsDbWorkPath = gclsDbWork.ConnectionPath()
    End Sub

    Public WriteOnly Property LpValPath() As String
        Set(Value As String)
            ' Only the path is stored; ShowForm creates a handler from it when none exists.
            gsDbValPath = Value
        End Set
    End Property
    Public WriteOnly Property LpCriPath() As String
        Set(Value As String)
            gsDbCriPath = Value
        End Set
    End Property
    Public WriteOnly Property LpSetPath() As String
        Set(Value As String)
            gsDbSetPath = Value
        End Set
    End Property
    Public WriteOnly Property LpWorkPath() As String
        Set(Value As String)
            gsDbWorkPath = Value
        End Set
    End Property

    Public Property DataTableUsedCri As DataTable
        Get
            Return gdtUsedCri
        End Get
        Set(value As DataTable)
            gdtUsedCri = value
        End Set
    End Property

    Public WriteOnly Property DataTableWorkSetting As DataTable
        Set(value As DataTable)
            gdtWorkSetting = value
        End Set
    End Property

    Public Property StaffMode() As Boolean
        Get
            Return gbStaffMode
        End Get
        Set(ByVal Value As Boolean)
            gbStaffMode = Value
        End Set
    End Property

    Public Property MakeInfo() As String
        Get
            Return gsMakeInfo
        End Get
        Set(ByVal Value As String)
            gsMakeInfo = Value
        End Set
    End Property

    Public ReadOnly Property Version() As String
        Get
            Dim rtnString As String
            rtnString = My.Application.Info.Version.Major & _
                    "." & My.Application.Info.Version.Minor & _
                    "." & My.Application.Info.Version.Revision
            Return rtnString
        End Get

    End Property

    Private Sub GetParentInfo()
        ' 機能      : ロード時、親フォームの情報を取得してセット
        On Error Resume Next
        Dim sSql As String
        Dim sArray() As String
        Dim dtPass As DataTable

        gtOyaInfo.OyaApp = geOyaApp.eOyaZouen
        gtOyaInfo.OyaYear = 2002
        gtOyaInfo.OyaVersion = 10000
        sSql = "SELECT TOP 1 SetName FROM Environ WHERE [ID]=60;"
        Using dtTemp As DataTable = gclsDbSet.DataTable(sSql)
            If dtTemp IsNot Nothing AndAlso dtTemp.Rows.Count > 0 Then
                If Not IsDBNull(dtTemp.Rows(0).Item("SetName")) Then
                    gtOyaInfo.OyaApp = ThatsNull(dtTemp.Rows(0).Item("SetName"))
                End If
            End If
        End Using

        sSql = "SELECT TOP 1 SetName FROM Environ WHERE [ID]=61;"
        Using dtTemp As DataTable = gclsDbSet.DataTable(sSql)
            If dtTemp IsNot Nothing AndAlso dtTemp.Rows.Count > 0 Then
                '   表記 [2003,5.7,1]
                If Len(dtTemp.Rows(0).Item("SetName")) Then
                    sArray = Split(dtTemp.Rows(0).Item("SetName"), ",")
                    If UBound(sArray) = 3 Then
                        gtOyaInfo.OyaYear = Trim(sArray(0))
                        gtOyaInfo.OyaVersion = (Trim(sArray(1)) * 10000) + (Trim(sArray(2)) * 100) + (Trim(sArray(3)))
                    End If
                End If
            End If
        End Using

        ' The flag is true when any Cri_Ind StrtCode begins with "995".
        gbCriExistExterior = (gclsDbCri.ExecuteScalarInteger("SELECT COUNT(StrtCode) AS CNT FROM Cri_Ind WHERE LEFT(StrtCode,3)='995';") > 0)

        gbCriExistMaker = False

        ' A missing Cri_KB table counts the same as an empty one.
        If gclsDbCri.IsExistTable("Cri_KB") Then
            gbCriExistKensetu = (gclsDbCri.ExecuteScalarDecimal("SELECT COUNT(Code) FROM Cri_KB") > 0)
        Else
            gbCriExistKensetu = False
        End If

        ' Every entry is reset first, and then child slot 1 of each parent gets 2. These become
        ' the defaults passed to the reads below.
        For nIdxParent As Integer = 0 To gUseCriNo.GetUpperBound(0)
            For nIdxChild As Integer = 0 To gUseCriNo.GetUpperBound(1)
                gUseCriNo(nIdxParent, nIdxChild).Init()
            Next
            gUseCriNo(nIdxParent, 1).nCriNo = 2
        Next

        For nIdxParent As Integer = 0 To gUseCriNo.GetUpperBound(0)
            For nIdxChild As Integer = 0 To gUseCriNo.GetUpperBound(1)
                With gUseCriNo(nIdxParent, nIdxChild)
                    ' Setting keys append the parent and child indexes as digits, and for rounding
                    ' also the round index 0 to 5. For example, parent 1, child 0, round 3 gives
                    ' suffix "103". An absent setting keeps the current value.
                    .nCriNo = GetDBSettingNumValueInteger(genumSettingType.LpSpeString, "使用単価_積算資料" & nIdxParent & nIdxChild, True, gUseCriNo(nIdxParent, nIdxChild).nCriNo)
                    .eCriHikaku = GetDBSettingNumValueInteger(genumSettingType.LpSpeString, "使用単価_比較方法" & nIdxParent & nIdxChild, True, gUseCriNo(nIdxParent, nIdxChild).eCriHikaku)
                    For nIdxCriRound As Integer = 0 To 5
                        With gUseCriNo(nIdxParent, nIdxChild).nCriRound(nIdxCriRound)
                            .nPos = GetDBSettingNumValueInteger(genumSettingType.LpSpeString, "使用単価_平均丸め桁" & nIdxParent & nIdxChild & nIdxCriRound, True, gUseCriNo(nIdxParent, nIdxChild).nCriRound(nIdxCriRound).nPos)
                            .nMethod = GetDBSettingNumValueInteger(genumSettingType.LpSpeString, "使用単価_平均丸め方法" & nIdxParent & nIdxChild & nIdxCriRound, True, gUseCriNo(nIdxParent, nIdxChild).nCriRound(nIdxCriRound).nMethod)
                        End With
                    Next
                End With
            Next
        Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub M_RefreshAllCmd()
        Const sProcName As String = "clsSpe.M_RefreshAllCmd"
        '-----------------------------------------------------------------------
        '   機能      : 全フォームの「原価明細書」「台帳表示」「作仮設」ボタンをリフレッシュ
        '   返り値    : なし
        '-----------------------------------------------------------------------
        Dim sOyaChild As String
        Dim sChildCode() As String
        Dim i As Short
        Dim sSpeCode As String
        Dim nFrmNo As Short
        gsProcName = sProcName

        ' The root spe code and its child codes are joined with tabs and split again into one
        ' list. They are refreshed from the last child back to the root. When GetChildSpeCode
        ' returns nothing, no form is refreshed, not even the root.
        sOyaChild = frmSpecials(1).gsSpeCode
        sSpeCode = frmSpecials(1).GetChildSpeCode(sOyaChild)

        If Len(sSpeCode) Then
            sChildCode = Split(frmSpecials(1).gsSpeCode & vbTab & sSpeCode, vbTab)
            For i = UBound(sChildCode) To 0 Step -1
                nFrmNo = GN_FrmNo(sChildCode(i))
                Call frmSpecials(nFrmNo).RefreshCmd()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fills all 47 slots, 0 to 46, with the start marker first and the end marker last; the array
    ''' position gives each property's place in the order.
    ''' </summary>
    Private Sub M_SetPropertyOrder()
        gePropertyOrder(0) = genmProperty.ePropertyStart
        gePropertyOrder(1) = genmProperty.eType
        gePropertyOrder(2) = genmProperty.eItem
        gePropertyOrder(3) = genmProperty.eGridItem
        gePropertyOrder(4) = genmProperty.eNo
        gePropertyOrder(5) = genmProperty.eListIndex
        gePropertyOrder(6) = genmProperty.eCaption
        gePropertyOrder(7) = genmProperty.eRound
        gePropertyOrder(8) = genmProperty.eNumOnly
        gePropertyOrder(9) = genmProperty.eText
        gePropertyOrder(10) = genmProperty.eValue
        gePropertyOrder(11) = genmProperty.eVisible
        gePropertyOrder(12) = genmProperty.eHeadBold
        gePropertyOrder(13) = genmProperty.eHead
        gePropertyOrder(14) = genmProperty.eTitleBold
        gePropertyOrder(15) = genmProperty.eTitle
        gePropertyOrder(16) = genmProperty.eHip
        gePropertyOrder(17) = genmProperty.eInfo1
        gePropertyOrder(18) = genmProperty.eInfo2
        gePropertyOrder(19) = genmProperty.eEnabled
        gePropertyOrder(20) = genmProperty.eLimit
        gePropertyOrder(21) = genmProperty.eMaxBytes
        gePropertyOrder(22) = genmProperty.eLocked
        gePropertyOrder(23) = genmProperty.eLines
        gePropertyOrder(24) = genmProperty.eEditable
        gePropertyOrder(25) = genmProperty.ecCode
        gePropertyOrder(26) = genmProperty.eCName
        gePropertyOrder(27) = genmProperty.ecStand
        gePropertyOrder(28) = genmProperty.eCUnit
        gePropertyOrder(29) = genmProperty.eCPrice
        gePropertyOrder(30) = genmProperty.ePosition
        gePropertyOrder(31) = genmProperty.eArgv
        gePropertyOrder(32) = genmProperty.eAns1
        gePropertyOrder(33) = genmProperty.eAns2
        gePropertyOrder(34) = genmProperty.eAns3
        gePropertyOrder(35) = genmProperty.eAns4
        gePropertyOrder(36) = genmProperty.eAns5
        gePropertyOrder(37) = genmProperty.eAns6
        gePropertyOrder(38) = genmProperty.eAns7
        gePropertyOrder(39) = genmProperty.eAns8
        gePropertyOrder(40) = genmProperty.eAns9
        gePropertyOrder(41) = genmProperty.eAns10
        gePropertyOrder(42) = genmProperty.eOther
        gePropertyOrder(43) = genmProperty.eOther2
        gePropertyOrder(44) = genmProperty.eWidth
        gePropertyOrder(45) = genmProperty.eHistory
        gePropertyOrder(46) = genmProperty.ePropertyEnd
    End Sub

End Class

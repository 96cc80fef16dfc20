Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' 005 の各フォームが呼ぶ共通ヘルパー（mdlSpeProc.xxx としても呼ばれる）のうち、参照先 001 の mdlProc・mdlGridConvert に無いもの。
''' ThatsNullInt（既定値を取る）と GetLocalSettingFilePath（親アプリのフォルダを見る）は 001 の同名のものと動きが違うので、ここに置く。
''' </summary>
Module mdlSpeProc

    '---------------------------------------------------------------------------------------
    '   NULL・型変換
    '---------------------------------------------------------------------------------------
    ''' <summary>VB6 の Currency と同じく小数 4 桁の数値。</summary>
    Public Function ThatsNullCur(ByVal vValue As Object, Optional ByVal cInitValue As Decimal = 0) As Decimal
        ' Math.Round without a mode rounds half to even, so 1.00005 becomes 1.0000 while 1.00015
        ' becomes 1.0002.
        Return Math.Round(ThatsNullNum(vValue, cInitValue), 4)
    End Function

    ''' <summary>Int と同じく切り捨て（-2.5 は -3）。True（"True" も）は -1。数値でなければ既定値。</summary>
    Public Function ThatsNullInt(ByVal vValue As Object, Optional ByVal nInitValue As Integer = 0) As Integer
        Try
            ' Booleans and the words TRUE and FALSE, in any letter case, are caught before the
            ' numeric test, because IsNumeric would reject the words; CBool then CInt maps them to
            ' -1 and 0.
            If TypeOf vValue Is Boolean OrElse UCase(ThatsNull(vValue)) = "TRUE" OrElse UCase(ThatsNull(vValue)) = "FALSE" Then Return CInt(CBool(vValue))
            ' Nothing, DBNull and non-numeric text all give the default, so "abc" with default 5
            ' returns 5.
            If vValue Is Nothing OrElse IsDBNull(vValue) OrElse Not IsNumeric(vValue) Then Return nInitValue
            ' Int floors rather than truncating, so -0.1 gives -1 and 2.9 gives 2.
            Return CInt(Int(CDec(vValue)))
        Catch
            Err.Clear()
            Return nInitValue
        End Try
    End Function

    Public Function ThatsNullBln(ByVal vValue As Object, ByVal bInitValue As Boolean) As Boolean
        ' Only empty text counts as unset here. Any other text goes to GetBool, so "abc" returns
        ' False rather than bInitValue.
        If vValue Is Nothing OrElse IsDBNull(vValue) OrElse Len(ThatsNull(vValue)) = 0 Then Return bInitValue
        Return GetBool(vValue)
    End Function

    ''' <summary>
    ''' 特殊代価の論理プロパティ用。未設定（Nothing・空文字）は既定の True（Visible/Enabled/History の既定と同じ）。
    ''' </summary>
    Public Function GetToBln(ByVal vValue As Object) As Boolean
        ' Unlike ThatsNullBln, the text is trimmed first, so a value of only spaces also counts as
        ' unset and returns True.
        If vValue Is Nothing OrElse IsDBNull(vValue) OrElse Len(Trim(ThatsNull(vValue))) = 0 Then Return True
        Return GetBool(vValue)
    End Function

    ''' <summary>値そのものの真偽。未設定・解釈できない値は False。</summary>
    Public Function GetBool(ByVal vValue As Object) As Boolean
        If vValue Is Nothing OrElse IsDBNull(vValue) Then Return False
        If TypeOf vValue Is Boolean Then Return CBool(vValue)
        Dim s As String = Trim(ThatsNull(vValue))
        ' Any non-zero number is true, so "0.5" and "-1" give True and "0" gives False.
        If IsNumeric(s) Then Return CDec(s) <> 0
        ' Only TRUE in any letter case is accepted, so "YES" or "ON" fall through to False.
        Select Case UCase(s)
            Case "TRUE"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>True は -1、False は 0（履歴の論理値と同じ表記）。</summary>
    Public Function GetBlnToNum(ByVal bValue As Boolean) As Integer
        ' CInt(True) is -1 in Visual Basic.
        Return CInt(bValue)
    End Function

    '---------------------------------------------------------------------------------------
    '   文字列
    '---------------------------------------------------------------------------------------
    ''' <summary>文字列中の数字だけを数値にする（"2UP" → 2、"ARGV12" → 12）。</summary>
    Public Function GetInNum(ByVal vValue As Object) As Integer
        Dim sNum As String = ""
        For Each c As Char In ThatsNull(vValue)
            ' Digits are joined from anywhere in the text, so "1A2B" gives 12. With no digits the
            ' empty string makes ThatsNullInt return 0, and an over-long digit run also ends as 0.
            If c >= "0"c And c <= "9"c Then sNum &= c
        Next
        Return ThatsNullInt(sNum, 0)
    End Function

    ''' <summary>文字列中の数字以外（"2UP" → "UP"）。</summary>
    Public Function GetInStr(ByVal vValue As Object) As String
        Dim sStr As String = ""
        For Each c As Char In ThatsNull(vValue)
            ' Characters keep their order and only the outer spaces are trimmed, so "a 1 b" gives
            ' "A  B" with both inner spaces.
            If Not (c >= "0"c And c <= "9"c) Then sStr &= c
        Next
        Return UCase(Trim(sStr))
    End Function

    ''' <summary>";" 区切りの n 番目（1 から）。無ければ ""。</summary>
    Public Function ChooseData(ByVal sData As String, ByVal nIndex As Integer) As String
        Dim sItem() As String = Split(ThatsNull(sData), ";")
        ' An empty input splits into one empty item, so index 1 returns "" and index 2 is out of
        ' range.
        If nIndex < 1 OrElse nIndex > sItem.Length Then Return ""
        Return sItem(nIndex - 1)
    End Function

    ''' <summary>半角・全角の空白をすべて取り除く。</summary>
    Public Function Atrim(ByVal vValue As Object) As String
        ' Only the half-width space and the ideographic space are removed; tabs and line breaks
        ' stay.
        Return ThatsNull(vValue).Replace(" ", "").Replace("　", "")
    End Function

    ''' <summary>単価の表示書式（3 桁区切り、小数 2 桁まで）。数値でなければ ""。</summary>
    Public Function GetNumFormat(ByVal vValue As Object) As String
        If Not IsNumeric(vValue) Then Return ""
        ' 1234.567 formats as "1,234.57" and 5 as "5", because trailing decimal zeros are dropped.
        Return Format(CDec(vValue), "#,##0.##")
    End Function

    Public Sub SortArray(ByRef sArray() As String)
        ' Ordinal order compares character codes, so "B" sorts before "a" and "10" before "9".
        Array.Sort(sArray, StringComparer.Ordinal)
    End Sub

    '---------------------------------------------------------------------------------------
    '   丸め（計算式の ROUND/ROUNDUP/ROUNDDOWN/FRACT/EFFECT...）
    '---------------------------------------------------------------------------------------
    ''' <summary>小数 n 桁に四捨五入（n が負なら 10^-n の位）。</summary>
    Public Function RoundCur(ByVal vValue As Object, ByVal nPos As Object) As Decimal
        ' The scale is 10 to the power nPos, so nPos 2 gives 100 and nPos -1 gives 0.1.
        Dim c10 As Decimal = CDec(10 ^ ThatsNullInt(nPos, 0))
        ' Scaling, rounding half away from zero, then unscaling works at any position. 2.345 at 2
        ' becomes 234.5, then 235, then 2.35. 125 at -1 becomes 12.5, then 13, then 130.
        Return Math.Round(ThatsNullNum(vValue, 0) * c10, MidpointRounding.AwayFromZero) / c10
    End Function

    Public Function RoundCur2(ByVal cValue As Decimal, ByVal nPos As Integer) As Decimal
        Return RoundCur(cValue, nPos)
    End Function

    ''' <summary>小数 n 桁に切り上げ（0 から遠い方へ）。</summary>
    Public Function RoundUpCur(ByVal vValue As Object, ByVal nPos As Object) As Decimal
        Dim c10 As Decimal = CDec(10 ^ ThatsNullInt(nPos, 0))
        Dim c As Decimal = ThatsNullNum(vValue, 0) * c10
        ' Ceiling is taken on the absolute value and the sign restored, so -1.21 at 1 decimal
        ' becomes -12.1, then 13, then -1.3.
        Return Math.Sign(c) * Math.Ceiling(Math.Abs(c)) / c10
    End Function

    ''' <summary>小数 n 桁に切り捨て（0 の方へ）。</summary>
    Public Function RoundDownCur(ByVal vValue As Object, ByVal nPos As Object) As Decimal
        Dim c10 As Decimal = CDec(10 ^ ThatsNullInt(nPos, 0))
        ' Truncate drops the fraction toward zero, so -1.29 at 1 decimal becomes -1.2.
        Return Decimal.Truncate(ThatsNullNum(vValue, 0) * c10) / c10
    End Function

    ''' <summary>端数処理。sRound は桁数と "UP"/"DOWN"（無ければ四捨五入）、ProcRoundValue と同じ書き方。</summary>
    Public Function Fract(ByVal vValue As Object, ByVal sRound As Object) As Decimal
        ' GetInStr supplies the mode and GetInNum the digit count. "2UP" rounds up at 2 decimals,
        ' and "DOWN" alone truncates at 0 decimals. A minus sign is dropped as a non-digit, so
        ' negative positions cannot be given this way.
        Select Case GetInStr(sRound)
            Case "UP"
                Return RoundUpCur(vValue, GetInNum(sRound))
            Case "DOWN"
                Return RoundDownCur(vValue, GetInNum(sRound))
            Case Else
                Return RoundCur(vValue, GetInNum(sRound))
        End Select
    End Function

    ''' <summary>有効数字 n 桁に四捨五入。</summary>
    Public Function Effect(ByVal vValue As Object, ByVal nDigits As Object) As Decimal
        Return RoundCur(vValue, GetEffectPos(vValue, nDigits))
    End Function

    Public Function EffectUp(ByVal vValue As Object, ByVal nDigits As Object) As Decimal
        Return RoundUpCur(vValue, GetEffectPos(vValue, nDigits))
    End Function

    Public Function EffectDown(ByVal vValue As Object, ByVal nDigits As Object) As Decimal
        Return RoundDownCur(vValue, GetEffectPos(vValue, nDigits))
    End Function

    ''' <summary>有効数字 n 桁を残す小数桁（123.4 で 2 桁なら -1）。</summary>
    Private Function GetEffectPos(ByVal vValue As Object, ByVal nDigits As Object) As Integer
        ' The magnitude comes from the floor of Log10. For 0.0456 with 3 digits, floor(-1.34) is
        ' -2, so the position is 3 + 2 - 1 = 4 and the value stays 0.0456.
        Dim d As Double = Math.Abs(CDbl(ThatsNullNum(vValue, 0)))
        ' Zero is handled first because Log10(0) is negative infinity.
        If d = 0 Then Return 0
        Return ThatsNullInt(nDigits, 0) - CInt(Math.Floor(Math.Log10(d))) - 1
    End Function

    '---------------------------------------------------------------------------------------
    '   ファイル・設定
    '---------------------------------------------------------------------------------------
    ''' <summary>パスのフォルダ部分（末尾の区切り文字まで）。</summary>
    Public Function GetFilePath(ByVal sPath As String) As String
        ' Whichever of backslash or slash comes later ends the folder. With neither, the position
        ' is 0 and "" is returned.
        Dim nPos As Integer = Math.Max(InStrRev(ThatsNull(sPath), "\"), InStrRev(ThatsNull(sPath), "/"))
        Return Left(ThatsNull(sPath), nPos)
    End Function

    ''' <summary>親アプリのフォルダの LandSetting.xml。無ければ ""（bShowErrMessage ならメッセージ）。</summary>
    Public Function GetLocalSettingFilePath(Optional ByVal bShowErrMessage As Boolean = True) As String
        Dim sSettingFileName As String = My.Application.Info.DirectoryPath
        ' A backslash is added only when missing, so a root directory is not doubled.
        If Right(sSettingFileName, 1) <> "\" Then sSettingFileName &= "\"
        sSettingFileName &= "LandSetting.xml"
        If Not File.Exists(sSettingFileName) Then
            If bShowErrMessage Then
                MsgBox("ファイル「" & sSettingFileName & "」が見つかりません", MsgBoxStyle.OkOnly, "エラーメッセージ")
            End If
            Return ""
        End If
        Return sSettingFileName
    End Function

    ''' <summary>
    ''' 親アプリの設定値。bWorkFile なら親から渡された DataTableWorkSetting（Type/Name/NumValue）、
    ''' そうでなければ Set データベースの Setting 表。無ければ nInitValue。
    ''' </summary>
    Public Function GetDBSettingNumValueInteger(ByVal eSettingType As genumSettingType, ByVal sName As String, ByVal bWorkFile As Boolean, ByVal nInitValue As Integer) As Integer
        ' The quoted filter is used only for the in-memory DataTable.Select, with single quotes
        ' doubled. The database path below uses parameters instead.
        Dim sWhere As String = "[Type]=" & CInt(eSettingType) & " AND [Name]='" & Replace(sName, "'", "''") & "'"
        If bWorkFile Then
            If gdtWorkSetting Is Nothing Then Return nInitValue
            Dim dtr As DataRow() = gdtWorkSetting.Select(sWhere)
            If dtr.Length = 0 Then Return nInitValue
            Return ThatsNullInt(dtr(0)("NumValue"), nInitValue)
        End If
        ' OLE DB parameters are positional, so the Add order must stay Type then Name to match the
        ' two question marks.
        Using cmd As New OleDbCommand("SELECT NumValue FROM Setting WHERE [Type]=? AND [Name]=?", gclsDbSet.GetCon())
            cmd.Parameters.Add("Type", OleDbType.Integer).Value = CInt(eSettingType)
            cmd.Parameters.Add("Name", OleDbType.WChar).Value = sName
            gclsDbSet.ConnectionOpen(cmd)
            Try
                ' ExecuteScalar gives Nothing when no row matches and DBNull for a null value, and
                ' ThatsNullInt returns nInitValue for both.
                Return ThatsNullInt(cmd.ExecuteScalar(), nInitValue)
            Finally
                ' The connection is closed even when the query throws.
                gclsDbSet.ConnectionClose(cmd)
            End Try
        End Using
    End Function

    ''' <summary>都道府県 ID：Work の Cri_Base_Ind で使用中（Used&gt;0）の県。無ければ -1（県別単価なし）。</summary>
    Public Function GetKenId() As Short
        ' With several prefectures in use, ORDER BY makes the smallest ID the one returned.
        Using dt As DataTable = gclsDbWork.DataTable("SELECT 県ID FROM Cri_Base_Ind WHERE Used>0 ORDER BY 県ID;")
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return -1
            Return CShort(ThatsNullInt(dt.Rows(0)(0), -1))
        End Using
    End Function

    ''' <summary>Cri_Base の価格列（Price1..Pricen）の数。</summary>
    Public Function GetPriceFieldCnt() As Integer
        Dim nCnt As Integer
        Dim sNames() As String = gclsDbCri.GetDbFieldNames("Cri_Base")
        If sNames Is Nothing Then Return 0
        For Each sName As String In sNames
            ' The pattern needs at least one digit right after PRICE, so "PRICE12" counts while
            ' "PRICE" or "PRICEX" do not. UCase makes the test case-insensitive.
            If UCase(sName) Like "PRICE#*" Then nCnt += 1
        Next
        Return nCnt
    End Function

    '---------------------------------------------------------------------------------------
    '   コントロール
    '---------------------------------------------------------------------------------------
    ''' <summary>入力できる長さ（TextBox/ComboBox の MaxLength）。</summary>
    Public Sub G_InputMaxBytes(ByVal objCtrl As Object, ByVal nMaxBytes As Integer)
        ' Controls of any other type are left unchanged.
        If TypeOf objCtrl Is TextBox Then
            CType(objCtrl, TextBox).MaxLength = nMaxBytes
        ElseIf TypeOf objCtrl Is ComboBox Then
            CType(objCtrl, ComboBox).MaxLength = nMaxBytes
        End If
    End Sub

    ''' <summary>
    ''' モーダル表示。OK・キャンセルはフォームを隠して閉じるが、Mono は隠して終わったダイアログのために
    ''' 無効にした他のフォームを戻さず、一度 Show して隠したフォームは自分も無効のまま出すので、
    ''' 表示中は自分を、終わったら表示前に有効だったフォームを有効に戻す。
    ''' </summary>
    Public Sub G_ShowDialog(ByVal frm As Form, ByVal frmOwner As Form)
        ' The snapshot is taken before the dialog opens, so only forms that were enabled at that
        ' moment are re-enabled afterwards.
        Dim frmEnabled() As Form = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Enabled AndAlso f IsNot frm).ToArray()
        ' The handler re-enables the dialog each time it becomes visible. It is removed after
        ' ShowDialog returns, so later showings of the same form are not affected.
        Dim hVisible As EventHandler = Sub() If frm.Visible Then frm.Enabled = True
        AddHandler frm.VisibleChanged, hVisible
        frm.ShowDialog(frmOwner)
        RemoveHandler frm.VisibleChanged, hVisible
        For Each f As Form In frmEnabled
            ' Forms disposed while the dialog was open are skipped.
            If Not f.IsDisposed Then f.Enabled = True
        Next
    End Sub

    Public ReadOnly Property GetScrollBarWidth() As Integer
        Get
            Return SystemInformation.VerticalScrollBarWidth
        End Get
    End Property

    ''' <summary>負の値を 0 にする。</summary>
    Public Sub ToZeroIjou(ByRef n1 As Integer)
        If n1 < 0 Then n1 = 0
    End Sub

    Public Sub ToZeroIjou(ByRef n1 As Integer, ByRef n2 As Integer)
        ' Each argument is clamped on its own, so (-3, 5) becomes (0, 5).
        ToZeroIjou(n1)
        ToZeroIjou(n2)
    End Sub

End Module

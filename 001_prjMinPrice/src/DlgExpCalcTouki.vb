' Builds a winter construction-period correction for the Expenses category in eBig. Region rows
' (Mdl 26) supply a winter window, and coefficient rows (Mdl 9) supply a multiplier. The winter
' ratio is the share of days in the dtp0–dtp1 range that fall inside the window. Multiplied by the
' coefficient, it gives the correction rate shown in TxtPer. Every combo or date change reloads
' the relevant value into mn冬季補正 and recalculates. Load runs DispInit before
' dlgExpCalc.Get_施工時期補正, and OK hands this form to dlgExpCalc.Set_施工時期補正.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class DlgExpCalcTouki
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Big key used by every query here, so it must be set before the form loads.
	''' </summary>
	Public eBig As genumExpDisp
	
	''' <summary>
	''' Holds the label captions captured in DispInit, so each update rewrites them as caption plus
	''' value instead of appending repeatedly.
	''' </summary>
	Private Structure TypeLblStr
		Dim 冬季率 As String
		Dim 補正係数 As String
	End Structure
	Dim msLblStr As TypeLblStr
	
	''' <summary>
	''' Get_冬季率 fills 冬季率 and Get_冬季補正係数 fills 補正係数; 冬季率の計算 multiplies them into 補正率.
	''' </summary>
	Private mn冬季補正 As Typemn施工時期補正
	
	Private Structure Typemn施工時期補正
		Dim 冬季率 As Decimal '//冬季率
		Dim 補正係数 As Decimal '//冬季率の補正係数
		Dim 補正率 As Decimal
	End Structure
	
	Private Sub Cbohosei_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbohosei.SelectedIndexChanged
		
		'（補正係数の取り出し）
		
		On Error Resume Next
		
		' The coefficient must be refreshed before the calculation reads it.
		Get_冬季補正係数()
		
		冬季率の計算()
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	''' <summary>
	''' Takes Field1 from the first Mdl 9 row for the selected Sml, and uses 0 when there is no row
	''' or any error occurs.
	''' </summary>
	Private Sub Get_冬季補正係数()
        On Error GoTo ErrorHandler

        Dim sSQL As String
        Dim cDt As Data.DataTable

        Dim Smlindex As Short

        ' With no selection, SelectedIndex is -1 and this raises an error, which the handler turns
        ' into a coefficient of 0.
        Smlindex = Cbohosei.Items(Cbohosei.SelectedIndex).ItemData

        sSQL = "SELECT * FROM Expenses WHERE [Big] = " & CStr(eBig) & " And [Mdl] = 9" & " And [Sml] = " & CStr(Smlindex) & " ORDER BY [ID];"

        cDt = gclsDbExp.DataTable(sSQL)
        Using cDt
            If cDt IsNot Nothing AndAlso cDt.Rows.Count > 0 Then
                mn冬季補正.補正係数 = ThatsNullNum(cDt.Rows(0).Item("Field1"), 0)
            Else
                mn冬季補正.補正係数 = CDec(0)
            End If
        End Using

' Success also falls through here with Err.Number 0, so only the label refresh runs.
ErrorHandler:
        If Err.Number Then
            mn冬季補正.補正係数 = CDec(0)
            Err.Clear()
        End If
        Lbl補正係数.Text = msLblStr.補正係数 & " " & mn冬季補正.補正係数
    End Sub
	
	Private Sub cboTiiki_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTiiki.SelectedIndexChanged
		
		'（冬季率の取り出しも局ではなく冬のみで行う）
		
		On Error Resume Next
		
		Get_冬季率()
		
		冬季率の計算()
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub 冬季率の計算()
        On Error Resume Next

        ' Worked example: a ratio of 0.64 times a coefficient of 0.5 gives 0.32, rounded to two
        ' decimals.
        mn冬季補正.補正率 = Round(CDbl(mn冬季補正.冬季率 * mn冬季補正.補正係数), 2)

        TxtPer.Text = mn冬季補正.補正率     '//補正率

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
	''' <summary>
	''' Public so callers outside the form can refresh the ratio after changing the dates or region.
	''' </summary>
	Public Sub Get_冬季率()
		
		On Error GoTo ErrorHandler
		
		Dim idx, d冬季率 As Integer
		Dim WorkKotei As Double
        Dim sSQL As String
        Dim strYyyy As String
		Dim strMmdd(1) As String
        Dim cDt As Data.DataTable

        strYyyy = ""
		Dim smlIdx As Short

        smlIdx = cboTiiki.Items(cboTiiki.SelectedIndex).ItemData

        sSQL = "SELECT * FROM Expenses " & "WHERE [Big] = " & CStr(eBig) & " And [Mdl] = 26" & " And [Sml] = " & CStr(smlIdx) & " ORDER BY [ID];"

        cDt = gclsDbExp.DataTable(sSQL)
        Using cDt
            If cDt IsNot Nothing AndAlso cDt.Rows.Count > 0 Then
                ' Field2 and Field3 are formatted as zero-padded MM/dd, so plain string comparison
                ' below orders them by calendar date.
                strMmdd(0) = VB6.Format(ThatsNull(cDt.Rows(0).Item("Field2")), "MM/dd")
                strMmdd(1) = VB6.Format(ThatsNull(cDt.Rows(0).Item("Field3")), "MM/dd")
            Else
                ' With no matching row, no error is raised, so the handler leaves the previous 冬季率
                ' in place and only refreshes the label.
                GoTo ErrorHandler
            End If
        End Using

        ' Inclusive day count: 02/20 to 03/05 in a non-leap year gives 14.
        d冬季率 = CInt(DateDiff(Microsoft.VisualBasic.DateInterval.Day, dtp0.Value, dtp1.Value) + 1)
        If d冬季率 < 1 Then
            GoTo ErrorHandler
        End If

        '工期を求める
        idx = 0
        For WorkKotei = dtp0.Value.ToOADate To dtp1.Value.ToOADate
            If ThatsNullNum(strYyyy, 0) <> CDec(Year(Date.FromOADate(WorkKotei))) Then
                strYyyy = Year(Date.FromOADate(WorkKotei))
            End If
            ' The window is treated as wrapping the year end: it counts days from the start date
            ' through 12/31, and days from 01/01 up to but not including the end date.
            If strMmdd(0) <= VB6.Format(WorkKotei, "MM/dd") And VB6.Format(WorkKotei, "MM/dd") <= "12/31" Then
                idx = idx + 1
            ElseIf "01/01" <= VB6.Format(WorkKotei, "MM/dd") And VB6.Format(WorkKotei, "MM/dd") < strMmdd(1) Then
                idx = idx + 1
            End If
        Next
        ' Example: a window of 12/01–03/01 and a range of 02/20–03/05 counts 9 of 14 days;
        ' CShort(64.28) is 64, so the ratio is 0.64.
        mn冬季補正.冬季率 = CShort(100 * idx / d冬季率) / 100

' On an error, shows a message and resets the ratio to 0; the label is refreshed on every path.
ErrorHandler:
        If Err.Number Then
            MsgBox("冬季率の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
            mn冬季補正.冬季率 = CDec(0)
        End If
        Lbl冬季率.Text = msLblStr.冬季率 & " " & mn冬季補正.冬季率
    End Sub
	
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		
		On Error Resume Next
		
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		
		On Error Resume Next
		
		' The caller reads the values before DialogResult is set, because setting it closes the
		' modal dialog.
		dlgExpCalc.Set_施工時期補正(Me)
		
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Each picker bounds the other so the end date cannot precede the start date.
	''' </summary>
	Private Sub dtp_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtp1.ValueChanged, dtp0.ValueChanged
		
		On Error Resume Next
		
		If sender Is dtp0 Then
			dtp1.MinDate = dtp0.Value
		Else
			dtp0.MaxDate = dtp1.Value
		End If
		
		Get_冬季率()
		
		冬季率の計算()
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	
	Private Sub DlgExpCalcTouki_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		On Error Resume Next
		
        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, CStr(21))

        DispInit()

        ' DispInit must run first so the lists and caption prefixes exist before saved values are
        ' applied.
        dlgExpCalc.Get_施工時期補正(Me)

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    Private Sub DispInit()

        On Error GoTo ErrorHandler

        msLblStr.冬季率 = Lbl冬季率.Text
        msLblStr.補正係数 = Lbl補正係数.Text

        Cbohosei.Items.Clear()
        cboTiiki.Items.Clear()

        Dim sSQL As String

        Dim cDt As Data.DataTable

        ' One query fetches both the coefficient rows (9) and the region rows (26).
        sSQL = "SELECT * FROM Expenses " & _
               "WHERE [Big] = " & CStr(eBig) & " And ([Mdl] = 9 OR [Mdl] = 26)" & _
               " ORDER BY [ID], [Mdl];"

        cDt = gclsDbExp.DataTable(sSQL)
        Using cDt
            If cDt IsNot Nothing AndAlso cDt.Rows.Count > 0 Then
                For CNT As Integer = 0 To cDt.Rows.Count - 1
                    Select Case cDt.Rows(CNT).Item("Sml")
                        ' Only Sml 0–99 is used. Mdl 9 rows show 経費Name in Cbohosei, other rows
                        ' show Field1 in cboTiiki, and Sml becomes ItemData for the later lookups.
                        Case 0 To 99
                            Select Case cDt.Rows(CNT).Item("Mdl")
                                Case 9
                                    With Cbohosei
                                        .Items.Add(New classComboBoxItem(ThatsNull(cDt.Rows(CNT).Item("経費Name")), CInt(ThatsNullNum(cDt.Rows(CNT).Item("Sml"), 0))))
                                    End With
                                Case Else
                                    With cboTiiki
                                        .Items.Add(New classComboBoxItem(ThatsNull(cDt.Rows(CNT).Item("Field1")), CInt(ThatsNullNum(cDt.Rows(CNT).Item("Sml"), 0))))
                                    End With
                            End Select
                    End Select
                Next
            End If
        End Using

        If Cbohosei.Items.Count > 0 Then
            ' Selecting an item raises SelectedIndexChanged, which loads the values and
            ' recalculates.
            Cbohosei.SelectedIndex = 0
        End If

        If cboTiiki.Items.Count > 0 Then
            cboTiiki.SelectedIndex = 0
        End If

        dtp0.Value = Today
        dtp1.Value = Today

ErrorHandler:
        If Err.Number Then
            MsgBox("冬季補正の画面の作成に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
        End If

    End Sub
	Private Sub Opt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Opt_2.CheckedChanged, _Opt_1.CheckedChanged, _Opt_0.CheckedChanged
		Dim Enabled As Boolean
		
		' Unchecking also raises this event, so only the newly checked option is acted on.
		If sender.Checked Then
			
			On Error Resume Next
			
			' The sender is identified by comparing hash codes; only _Opt_1 enables the
			' winter-correction controls.
			Select Case sender.GetHashCode
				Case _Opt_0.GetHashCode
					Enabled = False
				Case _Opt_1.GetHashCode
					Enabled = True
				Case _Opt_2.GetHashCode
					Enabled = False
			End Select
			
			fra冬季補正.Enabled = Enabled
			_LblHosei_0.Enabled = Enabled
			_LblHosei_1.Enabled = Enabled
			_LblHosei_2.Enabled = Enabled
			_LblHosei_3.Enabled = Enabled
			_LblHosei_4.Enabled = Enabled
			_LblHosei_5.Enabled = Enabled
			_LblHosei_6.Enabled = Enabled
			
			Lbl冬季率.Enabled = Enabled
			Lbl補正係数.Enabled = Enabled
			
			TxtPer.Enabled = Enabled
			dtp0.Enabled = Enabled
			dtp1.Enabled = Enabled
			cboTiiki.Enabled = Enabled
			Cbohosei.Enabled = Enabled
			
			If Err.Number Then
				Err.Clear()
			End If
		End If
	End Sub
End Class

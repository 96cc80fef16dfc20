' Event handlers for the option checkboxes and rounding combo boxes of the expense calculation
' form. Almost every handler ends by enabling cmdRenewal, so any option change leaves the form
' ready to be refreshed. The Enter and GotFocus handlers fill txtToolTip from the Expenses table,
' keyed by meExpTemp as Big, a fixed Mdl per control and Sml -1. Each rounding position combo
' pairs a DropDown handler, which stores the current SelectedIndex in its mnCbo…Index array, with
' a SelectedIndexChanged handler that compares against that stored value. Errors are swallowed:
' each handler clears Err before leaving.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Partial Friend Class formExpCalc
	Inherits System.Windows.Forms.Form

	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cboDouroIji As System.Windows.Forms.ComboBox
	Public WithEvents lblDouroIji As System.Windows.Forms.Label
	Public WithEvents hlp As System.Windows.Forms.HelpProvider
	''' <summary>
	''' Controls with suffix 0 and 1 come in pairs; the shared handlers below resolve the sender to
	''' an array slot through the Get…Index helpers.
	''' </summary>
	Public WithEvents cboGenbaRoundKind0 As System.Windows.Forms.ComboBox
	Public WithEvents cboKyotuRoundKind0 As System.Windows.Forms.ComboBox
	Public WithEvents cboTotalRoundKind0 As System.Windows.Forms.ComboBox
	Public WithEvents cboTyokuRoundKind0 As System.Windows.Forms.ComboBox
	Public WithEvents cboGenbaRoundPos0 As System.Windows.Forms.ComboBox
	Public WithEvents cboKyotuRoundPos0 As System.Windows.Forms.ComboBox
	Public WithEvents lblRoundGenba0 As System.Windows.Forms.Label
	Public WithEvents lblRoundKyotu0 As System.Windows.Forms.Label
	Public WithEvents cboGenbaRoundKind1 As System.Windows.Forms.ComboBox
	Public WithEvents cboKyotuRoundKind1 As System.Windows.Forms.ComboBox
	Public WithEvents cboTyokuRoundKind1 As System.Windows.Forms.ComboBox
	Public WithEvents cboTotalRoundKind1 As System.Windows.Forms.ComboBox
	Public WithEvents cboGenbaRoundPos1 As System.Windows.Forms.ComboBox
	Public WithEvents lblRoundGenba1 As System.Windows.Forms.Label
	Public WithEvents cboKyotuRoundPos1 As System.Windows.Forms.ComboBox
	Public WithEvents lblRoundKyotu1 As System.Windows.Forms.Label
	Public WithEvents cboTyokuRoundPos1 As System.Windows.Forms.ComboBox
	Public WithEvents cboTotalRoundPos1 As System.Windows.Forms.ComboBox
	Public WithEvents lblRoundTyoku1 As System.Windows.Forms.Label
	Public WithEvents lblRoundTotal1 As System.Windows.Forms.Label
	Public WithEvents chkHisaiRoumu As System.Windows.Forms.CheckBox
	Private WithEvents cboDaitoshi As System.Windows.Forms.ComboBox

	''' <summary>
	''' Enables cmdRenewal on any click, without checking whether the selection actually changed,
	''' unlike the rounding position combos below.
	''' </summary>
	Private Sub cboDouroIji_Click()
		On Error Resume Next
		cmdRenewal.Enabled = True
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboDouroIji_GotFocus()
		On Error GoTo Err_cboDouroIji_GotFocus

		' The query is built by concatenation, so meExpTemp's numeric value goes straight into the
		' text; if it is 3, the filter reads [Big] = 3 And [Mdl] = 14 And [Sml] = -1.
		txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 14 And [Sml] = -1;")

' Reached both by falling through and by the error jump; on error the assignment never ran, so
' txtToolTip keeps its previous text.
Err_cboDouroIji_GotFocus: 
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub chkExpDisp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkExpDisp.CheckStateChanged
		On Error Resume Next
		cmdRenewal.Enabled = True
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' For four display types only cmdRenewal is enabled; for all others the row whose Mdl column
	''' is 52 is restyled from Name through Per to look editable when checked and inactive when
	''' unchecked.
	''' </summary>
	Private Sub chkImageUp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkImageUp.CheckStateChanged

		Dim lngRow As Integer

		On Error Resume Next

		Select Case meExpTemp
			' These display types deliberately leave gridRitu1 untouched.
			Case mdlMe.genumExpDisp.eMinkan, mdlMe.genumExpDisp.eDenki, mdlMe.genumExpDisp.eSuidouSai, mdlMe.genumExpDisp.eOkugai

			Case Else
				With gridRitu1
					' Searches from row 0 for an exact, case-sensitive match without wrapping; -1
					' means no such row, and then no styling is done.
					lngRow = .FindRow(52, 0, .Cols("Mdl").Index, True, True, False)
					If lngRow > -1 Then
						If chkImageUp.CheckState = System.Windows.Forms.CheckState.Checked Then
							' Window background with Flat text is the editable look; Control
							' background with Inset text below is the inactive look.
							SetGridBackColor(gridRitu1, lngRow, .Cols("Name").Index, lngRow, .Cols("Per").Index, System.Drawing.SystemColors.Window)
							SetGridTextEffect(gridRitu1, lngRow, .Cols("Name").Index, lngRow, .Cols("Per").Index, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
						Else
							SetGridBackColor(gridRitu1, lngRow, .Cols("Name").Index, lngRow, .Cols("Per").Index, System.Drawing.SystemColors.Control)
							SetGridTextEffect(gridRitu1, lngRow, .Cols("Name").Index, lngRow, .Cols("Per").Index, C1.Win.C1FlexGrid.TextEffectEnum.Inset)
						End If
					End If
				End With
		End Select
		cmdRenewal.Enabled = True
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub chkSabou_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSabou.CheckStateChanged
		On Error Resume Next
		cmdRenewal.Enabled = True
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub chkSabou_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSabou.Enter
		On Error GoTo Err_chkSabou_Enter
		' Same lookup pattern as the other focus handlers, with Mdl 13.
		txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 13 And [Sml] = -1;")
Err_chkSabou_Enter: 
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub chk機器間接費_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chk機器間接費.CheckStateChanged
		On Error Resume Next

		' The button follows the checkbox only while the checkbox is enabled; a disabled checkbox
		' disables the button even if it is still checked.
		If chk機器間接費.Enabled Then
			cmd機器間接費.Enabled = (chk機器間接費.CheckState = System.Windows.Forms.CheckState.Checked)
		Else
			cmd機器間接費.Enabled = False
		End If

		cmdRenewal.Enabled = True

		If Err.Number Then Err.Clear()
	End Sub

	Private Sub chk機器間接費_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chk機器間接費.Enter
		On Error GoTo Err_機器間接費_Enter
		' Same lookup pattern, with Mdl 29.
		txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " AND [Mdl] = 29 AND [Sml] = -1;")
Err_機器間接費_Enter: 
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

	Private Sub chkHisaiRoumu_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHisaiRoumu.CheckStateChanged
		On Error Resume Next
		cmdRenewal.Enabled = True
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub chkHisaiRoumu_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHisaiRoumu.Enter
		On Error GoTo Err_chkHisaiRoumu_Enter
		' Same lookup pattern, with Mdl 33.
		txtToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 33 And [Sml] = -1;")

Err_chkHisaiRoumu_Enter: 
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub ChkTax_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTax.CheckStateChanged
		On Error Resume Next
		cmdRenewal.Enabled = True
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboTotalRoundPos_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboTotalRoundPos0.SelectedIndexChanged, cboTotalRoundPos1.SelectedIndexChanged
		' Resolved before On Error Resume Next takes effect, so an exception in the helper is not
		' swallowed by this handler.
		Dim Index As Integer = GetCboTotalRoundPosIndex(eventSender)
		On Error Resume Next
		' Renewal is enabled only when the selection differs from the value stored at DropDown: if
		' 2 was stored, choosing 2 again does nothing, while choosing 3 enables it. A change made
		' without opening the list is compared against whatever was stored last.
		If mnCboTotalRoundPosIndex(Index) <> GetCboTotalRoundPosObject(Index).SelectedIndex Then
			cmdRenewal.Enabled = True
		End If
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboTotalRoundPos_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboTotalRoundPos0.DropDown, cboTotalRoundPos1.DropDown
		Dim Index As Integer = GetCboTotalRoundPosIndex(eventSender)
		On Error Resume Next
		' Snapshot taken when the list opens, so the matching SelectedIndexChanged can tell a real
		' change from reselecting the same item.
		mnCboTotalRoundPosIndex(Index) = GetCboTotalRoundPosObject(Index).SelectedIndex
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboTyokuRoundPos_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboTyokuRoundPos0.SelectedIndexChanged, cboTyokuRoundPos1.SelectedIndexChanged
		Dim Index As Integer = GetCboTyokuRoundPosIndex(eventSender)
		On Error Resume Next
		If mnCboTyokuRoundPosIndex(Index) <> GetCboTyokuRoundPosObject(Index).SelectedIndex Then
			' Only the first combo of the pair, and only for the eKoukyo display type,
			' recalculates the direct cost before renewal is enabled; every other combination just
			' enables renewal.
			If Index = 0 AndAlso meExpTemp = mdlMe.genumExpDisp.eKoukyo Then

				'************************************************************
				'** Function: Sum公共建築直接工事費()'
				'**
				'**           ※呼び出し条件
				'**           ・直工端数処理の変更(旧仕様では公共建築のみである）
				'************************************************************
				Sum公共建築直接工事費()
			End If
			cmdRenewal.Enabled = True
		End If
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboTyokuRoundPos_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboTyokuRoundPos0.DropDown, cboTyokuRoundPos1.DropDown
		Dim Index As Integer = GetCboTyokuRoundPosIndex(eventSender)
		On Error Resume Next
		' Stores the index at open time for the comparison in
		' cboTyokuRoundPos_SelectedIndexChanged.
		mnCboTyokuRoundPosIndex(Index) = GetCboTyokuRoundPosObject(Index).SelectedIndex
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboKyotuRoundPos_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboKyotuRoundPos0.SelectedIndexChanged, cboKyotuRoundPos1.SelectedIndexChanged
		Dim Index As Integer = GetcboKyotuRoundPosIndex(eventSender)
		On Error Resume Next
		' Same change test as the total position combo, using the Kyotu index array.
		If mnCboKyotuRoundPosIndex(Index) <> GetcboKyotuRoundPosObject(Index).SelectedIndex Then
			cmdRenewal.Enabled = True
		End If
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboKyotuRoundPos_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboKyotuRoundPos0.DropDown, cboKyotuRoundPos1.DropDown
		Dim Index As Integer = GetcboKyotuRoundPosIndex(eventSender)
		On Error Resume Next
		' Snapshot consumed by cboKyotuRoundPos_SelectedIndexChanged.
		mnCboKyotuRoundPosIndex(Index) = GetcboKyotuRoundPosObject(Index).SelectedIndex
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboGenbaRoundPos_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboGenbaRoundPos0.SelectedIndexChanged, cboGenbaRoundPos1.SelectedIndexChanged
		Dim Index As Integer = GetcboGenbaRoundPosIndex(eventSender)
		On Error Resume Next
		' Same change test, using the Genba index array.
		If mnCboGenbaRoundPosIndex(Index) <> GetcboGenbaRoundPosObject(Index).SelectedIndex Then
			cmdRenewal.Enabled = True
		End If
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboGenbaRoundPos_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboGenbaRoundPos0.DropDown, cboGenbaRoundPos1.DropDown
		Dim Index As Integer = GetcboGenbaRoundPosIndex(eventSender)
		On Error Resume Next
		' Snapshot consumed by cboGenbaRoundPos_SelectedIndexChanged.
		mnCboGenbaRoundPosIndex(Index) = GetcboGenbaRoundPosObject(Index).SelectedIndex
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub cboTotalRoundKind_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboTotalRoundKind0.SelectedIndexChanged, cboTotalRoundKind1.SelectedIndexChanged
		Dim Index As Integer = GetCboTotalRoundKindIndex(eventSender)
		On Error Resume Next
		' Compares against mnCboTotalRoundKindIndex for the slot resolved from the sender, and
		' enables renewal only when the stored value and the current SelectedIndex differ.
		If mnCboTotalRoundKindIndex(Index) <> GetCboTotalRoundKindObject(Index).SelectedIndex Then
			cmdRenewal.Enabled = True
		End If
		If Err.Number Then Err.Clear()
	End Sub

End Class

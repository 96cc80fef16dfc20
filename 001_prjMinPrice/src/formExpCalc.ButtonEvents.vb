'********************************************************************************
'*　クラス名　　：DlgExpCalc                                                                          *
'*　機能　　　　：金額見積、見積条件入力部分                                                          *
'*　作成日　　　：02/01/10                                                                            *
'********************************************************************************
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid.RowColCollection
Imports prjMinPrice.clsEstimateInput

Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

    '20070110   1_3_0_0

    Private Sub cboTotalRoundKind_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTotalRoundKind0.DropDown, cboTotalRoundKind1.DropDown

        Dim nIndex As Integer

        nIndex = GetCboTotalRoundKindIndex(sender)

        On Error Resume Next

        ' Records the selection as the list opens, so the matching SelectedIndexChanged handler
        ' can tell a real change from reselecting the same item.
        mnCboTotalRoundKindIndex(nIndex) = GetCboTotalRoundKindObject(nIndex).SelectedIndex

        ' Any error raised after On Error Resume Next is swallowed here and the handler returns
        ' quietly; the index lookup above runs before it, so a failure there is not suppressed.
        If Err.Number Then Err.Clear()

    End Sub
	Private Sub cboTyokuRoundKind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTyokuRoundKind0.SelectedIndexChanged, cboTyokuRoundKind1.SelectedIndexChanged

        Dim nIndex As Integer

        nIndex = GetCboTyokuRoundKindIndex(sender)

        On Error Resume Next

        ' Compares with the index stored by cboTyokuRoundKind_DropDown. If nothing was stored yet,
        ' the comparison uses the array's current value, which still counts as a change when it
        ' differs.
        If mnCboTyokuRoundKindIndex(nIndex) <> GetCboTyokuRoundKindObject(nIndex).SelectedIndex Then

            ' Only the first combo (index 0), and only on the eKoukyo screen, recalculates the
            ' direct construction total at once; the other cases just enable the renewal button.
            If nIndex = 0 Then
                If meExpTemp = genumExpDisp.eKoukyo Then

                    Call Sum公共建築直接工事費()

                End If
            End If

            ' Enabling cmdRenewal signals that the shown amounts are stale until the user renews.
            cmdRenewal.Enabled = True
        End If

        If Err.Number Then Err.Clear()

    End Sub
    Private Sub cboTyokuRoundKind_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTyokuRoundKind0.DropDown, cboTyokuRoundKind1.DropDown

        Dim nIndex As Integer

        nIndex = GetCboTyokuRoundKindIndex(sender)

        On Error Resume Next

        ' Same snapshot as the Total handler; cboTyokuRoundKind_SelectedIndexChanged reads it back
        ' for this nIndex.
        mnCboTyokuRoundKindIndex(nIndex) = GetCboTyokuRoundKindObject(nIndex).SelectedIndex

        If Err.Number Then Err.Clear()

    End Sub
    Private Sub cboKyotuRoundKind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKyotuRoundKind0.SelectedIndexChanged, cboKyotuRoundKind1.SelectedIndexChanged

        Dim nIndex As Integer

        nIndex = GetcboKyotuRoundKindIndex(sender)

        On Error Resume Next

        ' Stays disabled when the user reselects the item recorded at DropDown, so an unchanged
        ' choice does not force a renewal.
        If mnCboKyotuRoundKindIndex(nIndex) <> GetcboKyotuRoundKindObject(nIndex).SelectedIndex Then

            cmdRenewal.Enabled = True
        End If


        If Err.Number Then Err.Clear()

    End Sub
    Private Sub cboKyotuRoundKind_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKyotuRoundKind0.DropDown, cboKyotuRoundKind1.DropDown

        Dim nIndex As Integer

        On Error Resume Next

        ' Here the index lookup sits after On Error Resume Next, so an unknown sender is swallowed
        ' rather than raised.
        nIndex = GetcboKyotuRoundKindIndex(sender)

        mnCboKyotuRoundKindIndex(nIndex) = GetcboKyotuRoundKindObject(nIndex).SelectedIndex

        If Err.Number Then Err.Clear()

    End Sub
    Private Sub cboGenbaRoundKind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGenbaRoundKind0.SelectedIndexChanged, cboGenbaRoundKind1.SelectedIndexChanged

        On Error Resume Next

        Dim nIndex As Integer

        nIndex = GetcboGenbaRoundKindIndex(sender)

        ' For example, if DropDown stored 2 and the user picks 2 again, nothing happens; picking 1
        ' enables cmdRenewal.
        If mnCboGenbaRoundKindIndex(nIndex) <> GetcboGenbaRoundKindObject(nIndex).SelectedIndex Then

            cmdRenewal.Enabled = True
        End If


        If Err.Number Then Err.Clear()

    End Sub
    Private Sub cboGenbaRoundKind_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGenbaRoundKind0.DropDown, cboGenbaRoundKind1.DropDown

        On Error Resume Next

        Dim nIndex As Integer
        nIndex = GetcboGenbaRoundKindIndex(sender)

        ' Snapshot used by cboGenbaRoundKind_SelectedIndexChanged.
        mnCboGenbaRoundKindIndex(nIndex) = GetcboGenbaRoundKindObject(nIndex).SelectedIndex

        If Err.Number Then Err.Clear()

    End Sub
    Private Sub chk輸送_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk輸送.CheckStateChanged

        On Error Resume Next

        ' Any check-state change, even toggling back, enables renewal, because no previous state
        ' is stored.
        cmdRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub
	Private Sub cmdHosei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHosei.Click
		
		On Error Resume Next
		
		' eDenki opens nothing; every other screen kind opens DlgExpOther.
		Select Case (meExpTemp)
			
			
			Case genumExpDisp.eDenki 
				'電機設備
			Case Else
				'電動機以外
				Using Dialog As New DlgExpOther
                    ' Passes 0 and the current screen kind; the dialog's display is driven by
                    ' LoadForm.
                    Dialog.LoadForm(0, meExpTemp)
                    Dialog.Dispose()
                End Using
			
		End Select
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Sub cmd機器間接費_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd機器間接費.Click
		
		On Error Resume Next
		
        Using dlgCalcKiki As New DlgExpCalcKiki
            ' False lets the dialog read its settings when it shows; it is shown modally with this
            ' form as owner.
            dlgCalcKiki.NotReadSetting = False
            dlgCalcKiki.ShowDialog(Me)
            dlgCalcKiki.Dispose()
        End Using
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Sub cmd冬季_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd冬季.Click
		
		On Error Resume Next
		
        Using dlgTouki As New DlgExpCalcTouki

            ' The current screen kind must be set before ShowDialog so the dialog can use it while
            ' loading.
            dlgTouki.eBig = meExpTemp
            dlgTouki.ShowDialog()
            dlgTouki.Dispose()
        End Using
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Sub DlgExpCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		On Error Resume Next
		
		' The help file is resolved under gLpPath, so F1 opens it from the installation's Help
		' folder.
		hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        ' With the TopicId navigator, the keyword is the topic number, so this form opens help
        ' topic 21.
        hlp.SetHelpKeyword(Me, CStr(21))
		
		txtToolTip.Text = ""
		
		If Err.Number Then Err.Clear()
		
	End Sub
End Class

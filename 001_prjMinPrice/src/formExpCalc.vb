' Designer-managed half of a Windows Forms dialog, declaring its controls, its private state, its
' construction and its disposal. The constructor builds every control through InitializeComponent,
' so no control field is set before that call returns. Dispose releases the components container
' and then hands off to the base form.
Option Strict On
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class formExpCalc
	Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so managed components are left
        ' alone when the form is finalized instead.
        If Disposing Then
            ' The components field stays Nothing when nothing was placed in it, and this guard
            ' avoids a null reference in that case.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether or not Disposing is True, so the form's own resources are
        ' always released.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new object to a
    ''' field moves those handlers to it.
    ''' </summary>
    Public WithEvents gridOther As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents txtToolTip As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdRenewal As System.Windows.Forms.Button
    Public WithEvents chkExpDisp As System.Windows.Forms.CheckBox
    Public WithEvents cmdHosei As System.Windows.Forms.Button
    Public WithEvents chkTax As System.Windows.Forms.CheckBox
    Public WithEvents imgList As System.Windows.Forms.ImageList
    Public WithEvents gridRitu1 As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents fraRitu1 As System.Windows.Forms.GroupBox
    Public WithEvents fraRound1 As System.Windows.Forms.GroupBox
    Public WithEvents fraMain1 As System.Windows.Forms.TabPage
    Public WithEvents cmd機器間接費 As System.Windows.Forms.Button
    Public WithEvents cmd冬季 As System.Windows.Forms.Button
    Public WithEvents chk機器間接費 As System.Windows.Forms.CheckBox
    Public WithEvents gridRitu0 As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents fraRitu0 As System.Windows.Forms.GroupBox
    Public WithEvents chk輸送 As System.Windows.Forms.CheckBox
    Public WithEvents grid契約保障 As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents fra契約保障 As System.Windows.Forms.GroupBox
    Public WithEvents cboTotalRoundPos0 As System.Windows.Forms.ComboBox
    Public WithEvents cboTyokuRoundPos0 As System.Windows.Forms.ComboBox
    Public WithEvents lblRoundTotal0 As System.Windows.Forms.Label
    Public WithEvents lblRoundTyoku0 As System.Windows.Forms.Label
    Public WithEvents fraRound0 As System.Windows.Forms.GroupBox
    Public WithEvents chkSabou As System.Windows.Forms.CheckBox
    Public WithEvents grid工種区分 As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents fra工種区分 As System.Windows.Forms.GroupBox

    Private meExpTemp As genumExpDisp

	
	Dim mbHideMode As Boolean = False
	
	''' <summary>
	''' New Integer(1) {} creates two elements, indexes 0 and 1, because a Visual Basic array bound
	''' gives the highest index rather than the length.
	''' </summary>
	Private mnCboTotalRoundPosIndex() As Integer = New Integer(1) {}
	Private mnCboTyokuRoundPosIndex() As Integer = New Integer(1) {}
	Private mnCboKyotuRoundPosIndex() As Integer = New Integer(1) {}
	Private mnCboGenbaRoundPosIndex() As Integer = New Integer(1) {}
	
	Private mnCboTotalRoundKindIndex() As Integer = New Integer(1) {}
	Private mnCboTyokuRoundKindIndex() As Integer = New Integer(1) {}
	Private mnCboKyotuRoundKindIndex() As Integer = New Integer(1) {}
	Private mnCboGenbaRoundKindIndex() As Integer = New Integer(1) {}
	
	Private mnCboDouroIjiIndex As Integer
	Private mnCboDaitoshiIndex As Integer


    Private mn施工時期補正 As Typemn施工時期補正

    Private mValue As TypemValue

    Private mudtKiki As mudtypeKiki

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The Form base is constructed first so that InitializeComponent adds controls to a ready
        ' form.
        MyBase.New()
        InitializeComponent()
    End Sub

End Class

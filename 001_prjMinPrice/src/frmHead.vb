' Declares a Windows Forms window's controls (command buttons, C1FlexGrid grids, labels, a help
' provider and open/save file dialogs) along with the private state the form keeps, and handles
' its construction and teardown. The constructor calls InitializeComponent so every control field
' is set before use. Dispose releases the components container before the base form. The fields
' hold constant-price data, three amount totals, the file name, an edited flag and layout values
' kept for resizing.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmHead
    Inherits System.Windows.Forms.Form

    ' -----------------------------------------------------------------------------
    ' <summary>
    '       制限価格メインフォーム
    ' </summary>
    ' <remarks>
    '       制限価格の調整税率とは、一つの工事に対して複数の種類区分で設計額
    '   を求める場合がある。NBS を実行するにあたって、この複数の設計額最後に
    '   １単価にしなければならない（例えば、ガス工事の場合、ガス栓・塗装・吊・
    '   管明示・風呂）。
    '       また、複数の設計額を求める場合は、種類区分毎に積注とするため
    '   設定出来る調整率も種類区分毎だが、調整率を設定するのは1つの表という
    '   事はなく、造り付けに関する調整率は”０．７５％”に決まっている。以前、
    '   各種類区分で調整率を設定させていたが、”０．７５％”という調態値が
    '   あり、特異な値も存在しなかった。（「名占屋テレビ塔」では３０％とい
    '   うのがあったが）。そのため、複数に表にかかる特異値については、
    '   その都度、設計課だけで編集してもらう。（但し、LISMという機能を用いる
    '   場合、種類区分毎に調整率を入力する欄があるため、コンバートする時は
    '   手をいれないと大変な事になってしまう）。
    '       また、説明書に掲載されているもの以外に特異値が存在する場合も考え
    '   られるが、この場合、列見出し名を信用せず、金額項目と金額項目の間全てを
    '   調整率項目と見なす。もし、この間に見出し名称のない項目があるならば、
    '   解析された時、設計額＋、調整額－とする。
    ' </remarks>
    ' -----------------------------------------------------------------------------

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and Friend
    ''' access leaves them reachable from anywhere in the assembly.
    ''' </summary>
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents cmdSetting As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdInit As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdExpItiran As System.Windows.Forms.Button
    Friend WithEvents cmdConstInfo As System.Windows.Forms.Button
    Friend WithEvents cmdExpHosei As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents _vsgHeder_1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _fraMain_1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdMinPrice As System.Windows.Forms.Button
    Friend WithEvents cmdExpTumiage As System.Windows.Forms.Button
    Friend WithEvents cmdExpMain As System.Windows.Forms.Button
    Friend WithEvents vsgExplain As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblExpMain As System.Windows.Forms.Label
    Friend WithEvents lblExpTumiage As System.Windows.Forms.Label
    Friend WithEvents lblExpHosei As System.Windows.Forms.Label
    Friend WithEvents lblMinPrice As System.Windows.Forms.Label
    Friend WithEvents lblConstInfo As System.Windows.Forms.Label
    Friend WithEvents _lblBackButton_3 As System.Windows.Forms.Label
    Friend WithEvents _lblBackButton_4 As System.Windows.Forms.Label
    Friend WithEvents _lblBackButton_2 As System.Windows.Forms.Label
    Friend WithEvents _lblBackButton_1 As System.Windows.Forms.Label
    Friend WithEvents _lblBackButton_0 As System.Windows.Forms.Label
    Friend WithEvents _lblBackLabel_4 As System.Windows.Forms.Label
    Friend WithEvents _lblBackLabel_3 As System.Windows.Forms.Label
    Friend WithEvents _lblBackLabel_2 As System.Windows.Forms.Label
    Friend WithEvents _lblBackLabel_1 As System.Windows.Forms.Label
    Friend WithEvents _lblBackLabel_0 As System.Windows.Forms.Label
    Friend WithEvents _GridHead_2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _GridHead_1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _GridHead_0 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cdSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cdOpen As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' A VB bound of 19 gives 20 elements, indexed 0 through 19.
    ''' </summary>
    Private mnColSizeKHead(19) As Short

    ''' <summary>
    ''' Field initializers run after MyBase.New and before InitializeComponent, so this object
    ''' already exists when the controls are built.
    ''' </summary>
    Private mclsMinPrice As New ClassMinPrice

    Private mlMinPriceBigIndex As Integer


    '制限価格の定数データ
    Private msConstName As String  '定数名称
    Private msConstOrder As String '順位
    ''' <summary>
    ''' Decimal holds base-10 fractions such as 0.75 exactly, so amounts do not pick up binary
    ''' rounding.
    ''' </summary>
    Private mcConstPrice As Decimal '定数金額
    Private meConstCalcMethod As mdlMe.genumConstCalcMethod '定数計算方法

    '制限価格調整率の誤差の許容値
    Private meAdjustError As mdlMe.genumAdjustError '制限価格調整率の誤差の許容値

    ''' <summary>
    ''' All three totals start at zero until code assigns them.
    ''' </summary>
    Private mcTumiageKPrice As Decimal '工事価格
    Private mcTumiageGPrice As Decimal '合計金額
    Private mcTumiageIPrice As Decimal '内訳金額

    Private mlFormWidth As Integer 'フォームの横幅
    Private mlFormHeight As Integer 'フォームの高さ


    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is ReDim'd.
    ''' </summary>
    Private mtCtlPlace() As mtypeCtlPlace 'コントロールのサイズ、位置調整の構造体
    ''' <summary>
    ''' The width from before a resize is kept so it can be compared with the width afterwards.
    ''' </summary>
    Private mlGridHeaderWidthBefore As Integer 'グリッドのヘッダカラムのカラム幅(リサイズ前)

    Private msFileName As String
    ''' <summary>
    ''' Starts False for a new form instance.
    ''' </summary>
    Private mbEdited As Boolean

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' A VB constructor must call the base constructor on its first line.
        MyBase.New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' AndAlso skips the call when components is Nothing, and when Disposing is False, as on
        ' the finalizer path, the managed components are left untouched.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed on every call, whatever the branch above did.
        MyBase.Dispose(Disposing)
    End Sub
End Class

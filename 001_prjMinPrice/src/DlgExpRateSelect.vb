' Shows a modal list of expense kinds read from the Exp_Ind table. Depending on the mode passed to
' LoadForm, it either opens the rate editor for the chosen kind or runs the calculation dialog and
' returns that dialog's result. LoadForm sets the mode, builds and fills the grid, then blocks in
' ShowDialog. The OK button and a grid double-click both branch on the mode, while Cancel and a
' user close reset the shared result field mExpSelect to eNone. The global geExp decides which row
' is selected when the list opens.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Friend Class DlgExpRateSelect
	Inherits System.Windows.Forms.Form
	'=========================================================================
	'
	'タイトル: 経費の種類選択
	'
	'
	'=========================================================================
	'
	'
	'=========================================================================
    Private Enum menumLoadType
        ''' <summary>
        ''' The mode of the dialog. By declaration order e環境 is 0 and e計算 is 1, and LoadForm takes
        ''' the mode as a Short, so callers pass 0 or 1.
        ''' </summary>
        e環境
        e計算
    End Enum

	
	'キャンセルされた時はCANCELFLGにByValで1が格納されて返ってくる
	Private mCancel As Short
    ''' <summary>
    ''' Set only in LoadForm. It is read by the row filter, by the OK handler to pick an action, and
    ''' by the Load handler to set the captions.
    ''' </summary>
    Private mnFormType As menumLoadType
    ''' <summary>
    ''' The value LoadForm returns. Only the calculation path, Cancel and a user close write it, so
    ''' in edit mode LoadForm returns whatever the field already held.
    ''' </summary>
    Private mExpSelect As genumExpDisp
	'
    Public Function LoadForm(ByRef nFormPtn As Short) As genumExpDisp
        On Error Resume Next
        mnFormType = nFormPtn
        mCancel = 0
        DispInit_gridExpSelect()
        ReadData_gridExpSelect()
        '
        'フォームを表示
        Me.ShowDialog()
        LoadForm = mExpSelect
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Resets the grid to no rows and two columns. Column 0 is a fixed, zero-width "Big" column
    ''' that holds the kind code the handlers read back; column 1 is the visible "Name" column.
    ''' Later code finds both columns by name, so the names here must not change.
    ''' </summary>
    Private Sub DispInit_gridExpSelect()
        On Error Resume Next

        With gridExpSelect
            '行数初期化
            .Rows.Count = 0
            .Rows.Fixed = 0
            'ヘディング数初期化
            .Cols.Count = 2
            .Cols.Fixed = 1
            'Big
            .Cols(0).Name = "Big"
            .Cols("Big").Width = 0
            ' Name
            .Cols(1).Name = "Name"
            .Cols("Name").Width = 10
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Appends one grid row for each visible Exp_Ind record, in ID order, that passes the mode
    ''' filter. It then sets the row height and moves the cursor to the row whose code equals geExp.
    ''' Any error jumps to the handler at the end, which shows the error number and description and
    ''' leaves the grid partly filled.
    ''' </summary>
    Private Sub ReadData_gridExpSelect()
        Dim lRow As Integer
        Dim r As Integer
        Dim tbl As DataTable
        Dim bFlag As Boolean
        ' ｴﾗｰｼｮﾘﾝｸﾞ
        On Error GoTo ErrorHandler
        '
        With gridExpSelect
            ' 変更部分取得
            tbl = gclsDbExp.DataTable("SELECT * FROM Exp_Ind WHERE [Visible] = True ORDER BY [ID];")
            '
            Using tbl
                If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then
                    For lRow = 0 To tbl.Rows.Count - 1
                        ' bFlag decides whether the record is added. In e環境 mode every Big value
                        ' except 20 is kept, including a null Big, which is read as 0. In e計算 mode
                        ' only the listed values pass. For example, Big 33 appears in both modes,
                        ' Big 3 only in e環境, and Big 20 in neither.
                        bFlag = False
                        Select Case mnFormType
                            Case menumLoadType.e環境
                                If 20 <> ThatsNullNum(tbl.Rows(lRow)("Big"), 0) Then
                                    bFlag = True
                                End If
                            Case menumLoadType.e計算
                                Select Case ThatsNullNum(tbl.Rows(lRow)("Big"), 0)
                                    Case 1, 2, 4, 5, 6, 9, 33, 34, 16
                                        bFlag = True
                                    Case Else
                                        bFlag = False
                                End Select
                        End Select

                        If bFlag Then
                            ' The grid grows one row at a time and has no fixed rows, so each new
                            ' row sits at Rows.Count - 1 and the first kept record lands in row 0.
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, .Cols("Big").Index) = ThatsNull(tbl.Rows(lRow)("Big"))
                            .Item(.Rows.Count - 1, "Name") = ThatsNull(tbl.Rows(lRow)("Name"))
                        End If

                    Next
                End If
            End Using

            'Gridの行の高さを設定
            SetGridAllRowHeight(.Rows, 16)

            ' Looks for the row whose hidden code matches geExp, a loose comparison under Option
            ' Strict Off. If no row matches, the loop leaves Row unchanged.
            If geExp <> genumExpDisp.eNone Then
                For r = .Rows.Fixed To .Rows.Count - 1
                    If .Item(r, .Cols("Big").Index) = geExp Then
                        .Row = r
                        Exit For
                    End If
                Next
            End If

            ' If nothing is selected but rows exist, the first non-fixed row is used, and ShowCell
            ' scrolls the current cell into view. With an empty list Row stays below Fixed and
            ' nothing scrolls.
            If .Row < .Rows.Fixed AndAlso .Rows.Count > .Rows.Fixed Then .Row = .Rows.Fixed
            If .Row >= .Rows.Fixed Then .ShowCell(.Row, .Col)

        End With

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("経費種類の呼込に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Called by the button and by a grid double-click; the mode chooses which action runs.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        Select Case mnFormType
            Case menumLoadType.e環境
                cmdOK_経費編集()
            Case menumLoadType.e計算
                cmdOK_経費計算()
        End Select
        If Err.Number <> 0 Then Err.Clear()
    End Sub
	
	''' <summary>
	''' Reads the kind code from the hidden column of the current row. For each listed kind it sets
	''' DialogResult to OK before opening DlgExpRate for that kind with 0 and True, so this dialog
	''' closes once the handler returns. Any other code, such as an empty selection, shows a message
	''' and leaves the dialog open for another choice.
	''' </summary>
	Private Sub cmdOK_経費編集()
        On Error Resume Next
        Dim eExp As genumExpDisp
        Dim MyDisp As DlgExpRate

        ' 新規登録
        eExp = gridExpSelect.Item(gridExpSelect.Row, gridExpSelect.Cols("Big").Index)

        MyDisp = New DlgExpRate

        Using MyDisp
            Select Case eExp

                Case genumExpDisp.eDenki
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eDenki, 0, True)
                Case genumExpDisp.eMinkan
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eMinkan, 0, True)
                Case genumExpDisp.eKokudo
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eKokudo, 0, True)
                Case genumExpDisp.eTosi
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eTosi, 0, True)
                Case genumExpDisp.eKoukyo
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eKoukyo, 0, True)
                Case genumExpDisp.eDouro
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eDouro, 0, True)
                Case genumExpDisp.eTotikairyo
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eTotikairyo, 0, True)
                Case genumExpDisp.eOkugai
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eOkugai, 0, True)
                Case genumExpDisp.eRindou
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eRindou, 0, True)
                Case genumExpDisp.eKouwan
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eKouwan, 0, True)
                Case genumExpDisp.eSuidou
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eSuidou, 0, True)
                Case genumExpDisp.eSuidouSai
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eSuidouSai, 0, True)
                Case genumExpDisp.eJyosen
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eJyosen, 0, True)
                Case genumExpDisp.eUser1
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eUser1, 0, True)
                Case genumExpDisp.eUser2
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eUser2, 0, True)
                Case genumExpDisp.eUser3
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eUser3, 0, True)
                Case genumExpDisp.eUser4
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eUser4, 0, True)
                Case genumExpDisp.eUser5
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eUser5, 0, True)
                Case genumExpDisp.eUserPublic
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eUserPublic, 0, True)
                Case genumExpDisp.eUserUnit
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eUserUnit, 0, True)
                Case genumExpDisp.eKokudoUnit
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    MyDisp.LoadForm(genumExpDisp.eKokudoUnit, 0, True)
                Case Else
                    MsgBox("経費の種類が選択されていません。もう一度選択してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                    Exit Sub
            End Select

            MyDisp.Dispose()
        End Using
        If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Reads the code and name of the current row. ePrice becomes the result directly. Any other
	''' kind goes to the shared dlgExpCalc, which is created again if it is missing or disposed, and
	''' its LoadForm result becomes the value this dialog returns.
	''' </summary>
	Private Sub cmdOK_経費計算()
        On Error Resume Next
        Dim eExp As genumExpDisp
        Dim sName As String

        ' 新規登録
        eExp = gridExpSelect.Item(gridExpSelect.Row, gridExpSelect.Cols("Big").Index)
        sName = CStr(gridExpSelect.Item(gridExpSelect.Row, gridExpSelect.Cols("Name").Index))

        With gridExpSelect
            Select Case eExp
                Case genumExpDisp.ePrice
                    mExpSelect = genumExpDisp.ePrice
                Case Else
                    If dlgExpCalc Is Nothing OrElse dlgExpCalc.IsDisposed Then dlgExpCalc = New formExpCalc
                    mExpSelect = dlgExpCalc.LoadForm(eExp, sName, False)
                    dlgExpCalc.Close()
            End Select
        End With

        ' eNone means the calculation produced no choice, so the list stays on screen for another
        ' pick. Any other result sets OK, which ends ShowDialog in LoadForm.
        Select Case mExpSelect
            Case genumExpDisp.eNone
                Me.Visible = True
            Case Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Select

        If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	
	''' <summary>
	''' Clears the result before closing so that LoadForm returns eNone.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        mExpSelect = genumExpDisp.eNone
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Points help at MinPrice.chm under gLpPath with topic id 21. The captions depend on
	''' mnFormType, which LoadForm sets before ShowDialog raises this event.
	''' </summary>
	Private Sub DlgExpRateSelect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, 21)
        Select Case mnFormType
            Case menumLoadType.e計算
                Me.Text = "経費計算"
                fra.Text = " 計算する経費を選択して下さい "
                cmdOK.Text = "計算"
            Case menumLoadType.e環境
                Me.Text = "経費環境"
                fra.Text = " 変更する経費を選択して下さい "
                cmdOK.Text = "編集"
        End Select
        If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	''' <summary>
	''' A user close without OK resets the result to eNone, while a close that follows OK keeps the
	''' chosen value.
	''' </summary>
	Private Sub DlgExpRateSelect_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
		If eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso DialogResult <> System.Windows.Forms.DialogResult.OK Then
            mExpSelect = genumExpDisp.eNone
        End If
        If Err.Number <> 0 Then Err.Clear()
	End Sub

    ''' <summary>
    ''' A double-click acts on the current row in the same way as the OK button.
    ''' </summary>
    Private Sub gridExpSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gridExpSelect.DoubleClick
        On Error Resume Next
        cmdOK_Click(cmdOK, New System.EventArgs)
        If Err.Number <> 0 Then Err.Clear()
    End Sub
End Class

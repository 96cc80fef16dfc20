' Shows a modal grid dialog of expense rows for groups (Mdl) 80 to 84, read from the Exp_Marume
' table, and writes the grid's values back to gclsDataExp for groups 80 to 83. LoadForm stores the
' form type and calls ShowDialog. The Load handler then builds the grid (DispInit), hides rows
' whose Kind is 2, 3 or 4 (SetMoveWay), sizes grid, buttons and form (ResizeMe), and fills saved
' values (ReadData), in that order because each step relies on rows or columns made by the one
' before. Whether a cell can be edited is encoded in its back colour, and an edit is copied by
' SetSameData to linked cells in the same column. OK runs SaveData before closing, and the caller
' then reads Cancel.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class DlgExpOther
	Inherits System.Windows.Forms.Form
	
	Private Const Get_Banpei As String = "@@@@@@@@@@@@@@@@@@@@@@"
	
	'定数
	Private Const mnGridHeight As Short = 18 'ｸﾞﾘｯﾄﾞ１行の高さ
	''' <summary>
	''' Besides colouring, this value acts as a read-only marker: DispInit paints locked Mit cells
	''' with it, and HandleEditable turns editing off for any cell whose back colour converts back
	''' to it, so changing it here changes both.
	''' </summary>
	Private Const mlNotEditBackColor As Integer = 14737632 '変更禁止のｾﾙの背景色(色:224,224,224)
	
	'フォームタイプ
	Private Enum menumFormType
		''' <summary>
		''' Chosen by the caller through LoadForm. ReadData fills the Mit1 column of groups 80 to 82
		''' only when the type is me経費計算後, so in the other type those cells keep the 0 written by
		''' DispInit.
		''' </summary>
		me経費計算前
		me経費計算後
	End Enum
	
	Private meFormType As menumFormType
	
	''' <summary>
	''' Set by LoadForm from its eExp argument, or from the global geExp when that argument is
	''' negative.
	''' </summary>
	Private meExp As mdlMe.genumExpDisp
	Private WithEvents menuRightClick As System.Windows.Forms.ContextMenuStrip
	Private mbMenuRightClickClose As Boolean = False
	''' <summary>
	''' A Boolean starts as False, so if the dialog is closed without either button the Cancel
	''' property reports False.
	''' </summary>
	Private mbCancel As Boolean
	
	''==============================================================================
	'' キャンセルしたか
	''
	''==============================================================================
	Friend ReadOnly Property Cancel() As Boolean
		Get
			Cancel = mbCancel
		End Get
	End Property
	
	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		
		' The flag is set before DialogResult, because assigning DialogResult closes the modal
		' form and the caller reads Cancel after ShowDialog returns.
		mbCancel = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        ' SaveData runs while the grid still holds the edited values. Any error inside it is
        ' cleared there, and the dialog still closes with OK.
        SaveData()
        mbCancel = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the stored entries for groups 80 to 83 so that they match the grid. Stored rows
    ''' that no longer qualify disappear, because nothing is kept from before the deletes below.
    ''' </summary>
    Private Sub SaveData()
        On Error Resume Next

        Dim nRow As Integer
        Dim nCol As Integer
        Dim nColKakusei As Integer
        Dim i As Integer, r As Integer

        '経費マルメテーブルのデータを全て削除
        gclsDataExp.DeleteRange(-1, 80, -999999, -999999)
        gclsDataExp.DeleteRange(-1, 81, -999999, -999999)
        gclsDataExp.DeleteRange(-1, 82, -999999, -999999)
        gclsDataExp.DeleteRange(-1, 83, -999999, -999999)

        With Me.gridExp

            For r = 0 To .Rows.Count - 1
                ' Rows of group 84, which DispInit can also load, are not written, and the Sml >=
                ' 0 test skips the heading rows with Sml = -1.
                Select Case ThatsNullNum(.Item(r, "Mdl"))
                    Case 80 To 83
                        If ThatsNullNum(.Item(r, "Sml")) >= 0 Then
                            For i = 1 To 4
                                nColKakusei = .Cols.Item("Mit" & i).Index
                                nCol = .Cols.Item("MitOriginal" & i).Index
                                ' And binds tighter than Or, so a cell is saved when it differs
                                ' from its MitOriginal value, or when it equals it and is
                                ' non-zero; cells where both are 0 are not stored. Example: Mit1 =
                                ' 500 with MitOriginal1 = 500 is saved with Move 0, and Mit1 = 300
                                ' with MitOriginal1 = 500 is saved with Move 1.
                                If .Item(r, nColKakusei) = .Item(r, nCol) And ThatsNullNum(.Item(r, nColKakusei)) <> 0 _
                                    Or .Item(r, nColKakusei) <> .Item(r, nCol) Then
                                    '手修正したか
                                    gclsDataExp.Add(-1, CInt(ThatsNullNum(CObj(.Item(r, "Mdl")))), CInt(ThatsNullNum(CObj(.Item(r, "Sml")))), nColKakusei - .Cols.Item("Mit1").Index)
                                    ' The last argument of Add above is the offset from Mit1, 0 to
                                    ' 3. ReadData turns it back into a column with Kind + 1, so
                                    ' with Mit1 at column 6, Mit3 at column 8 is stored as 2 and
                                    ' read back into "Mit3". Result holds the shown value and
                                    ' Total the original one.
                                    gclsDataExp.Result = ThatsNullNum(.Item(r, nColKakusei))
                                    gclsDataExp.Total = ThatsNullNum(.Item(r, nCol))
                                    gclsDataExp.LclStr1 = .Item(r, "LclStr1")
                                    gclsDataExp.LclStr2 = .Item(r, "Title")
                                    ' 0 when the cell still equals its original amount, 1
                                    ' otherwise.
                                    gclsDataExp.Move = IIf(.Item(r, nColKakusei) = .Item(r, nCol), 0, 1)
                                End If
                            Next
                        End If
                End Select
            Next

        End With

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
	
	'
	''==============================================================================
	'' フォームのロード
	''
	''==============================================================================
    Public Sub LoadForm(ByRef nFormType As Short, Optional ByRef eExp As mdlMe.genumExpDisp = mdlMe.genumExpDisp.eNone)
        On Error Resume Next

        ' nFormType is taken as a menumFormType value, so by enum order 0 is me経費計算前 and 1 is
        ' me経費計算後.
        Me.meFormType = nFormType
        If eExp > -1 Then
            Me.meExp = eExp
        Else
            Me.meExp = geExp
        End If

        ' ShowDialog blocks until a button sets DialogResult. The Load handler fires inside this
        ' call, so meFormType and meExp must be assigned before it.
        Me.ShowDialog()

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub DlgExpOther_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' The help file path is built from gLpPath, and this dialog's topic is picked by keyword
        ' 41 with TopicId navigation.
        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, CStr(41))

        ' Order matters: DispInit creates columns and rows, SetMoveWay may hide rows, ResizeMe
        ' measures only visible rows and columns, and ReadData finds rows by the Key column that
        ' DispInit filled.
        DispInit()
        SetMoveWay()
        ResizeMe()
        ReadData()

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Walks every gclsDataExp record with FindFirst/FindNext and copies those of groups 80 to 83
    ''' into the grid row whose hidden Key equals "Mdl,Sml", for example "81,3". Records with no
    ''' matching row are ignored. So are rows whose Mit1 cell has the fixed back colour, which
    ''' DispInit gives to Sml = -1 rows.
    ''' </summary>
    Private Sub ReadData()
        On Error Resume Next

        Dim nColKakusei As Integer
        Dim nCol As Integer
        Dim nRow As Integer
        Dim bDisp As Boolean
        Dim sKey As String

        With Me.gridExp
            '経費対象金額データを読み込み

            gclsDataExp.FindFirst(-1, -999999, -999999, -999999, 0)
            While Not gclsDataExp.NoMatch
                If gclsDataExp.Mdl >= 80 And gclsDataExp.Mdl <= 83 Then
                    bDisp = False
                    sKey = gclsDataExp.Mdl & "," & gclsDataExp.Sml
                    nRow = .FindRow(sKey, 0, .Cols.Item("Key").Index, True, True, False)
                    If nRow > -1 Then
                        If GetGridCellBackColor(Me.gridExp, nRow, .Cols.Item("Mit1").Index) <> .Styles.Fixed.BackColor Then
                            ' Kind 0 to 3 selects Mit1 to Mit4 and the matching MitOriginal
                            ' column, mirroring the offset that SaveData stores.
                            nColKakusei = .Cols.Item("Mit" & CStr(gclsDataExp.Kind + 1)).Index
                            nCol = .Cols.Item("MitOriginal" & CStr(gclsDataExp.Kind + 1)).Index
                            Select Case gclsDataExp.Mdl
                                Case 80, 81, 82
                                    '工事原価の場合、原価計算する前なら補正額は表示しない

                                    Select Case nColKakusei
                                        ' Cols.Fixed is 6 after DispInit, which is the index of
                                        ' Mit1, so this branch handles the correction-amount
                                        ' column.
                                        Case .Cols.Fixed
                                            Select Case meFormType
                                                Case menumFormType.me経費計算後
                                                    .Item(nRow, nColKakusei) = TenChaun(ThatsNullNum(gclsDataExp.Result))
                                            End Select
                                        Case Else
                                            .Item(nRow, nColKakusei) = TenChaun(ThatsNullNum(gclsDataExp.Result))
                                    End Select
                                Case Else
                                    .Item(nRow, nColKakusei) = TenChaun(ThatsNullNum(gclsDataExp.Result))
                            End Select
                            ' The original amount is restored whatever the form type, so SaveData
                            ' can later compare it with the Mit value.
                            .Item(nRow, nCol) = TenChaun(ThatsNullNum(gclsDataExp.Total))
                            SetDataForeColor(nRow, nColKakusei) '補正額、上代の文字色を設定
                        End If
                    End If
                End If
                gclsDataExp.FindNext(-1, -999999, -999999, -999999)
            End While

        End With

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: 16 named columns with the first six fixed, one header row,
    ''' and one row per Exp_Marume record of groups 80 to 84 that passes the LclStr4 display rules.
    ''' Only Title and Mit1 stay visible. The other columns hold keys, flags and original amounts
    ''' used by ReadData, SaveData and SetSameData.
    ''' </summary>
    Private Sub DispInit()
        On Error Resume Next

        Dim bDisp As Boolean
        Dim bHidden As Boolean
        Dim i As Integer
        Dim nRow As Integer
        Dim lColHead As Long
        Dim vCond As Object, vBuf() As String
        Dim vKeyValue() As String
        Dim vKey() As String
        Dim sKey As String
        Dim rs As System.Data.DataTable
        Dim c As Integer
        Dim nLine As Long
        Dim nWidth As Long, nCnt As Long

        With Me.gridExp
            ' Repainting is suspended until EndUpdate at the end, while columns and rows are added
            ' one at a time.
            .BeginUpdate()

            .Cols.Count = 16
            ' Setting Rows.Count to 1 drops any earlier data rows and keeps only the header row
            ' filled below.
            .Rows.Count = 1
            .Cols.Fixed = 6
            .Rows.Fixed = 1

            .ScrollBars = System.Windows.Forms.ScrollBars.None
            .HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never

            .Cols(0).Name = "Mdl"
            .Cols(1).Name = "Sml"
            .Cols(2).Name = "Kind"
            .Cols(3).Name = "Key" '表示されない見出し
            .Cols(4).Name = "LclStr1"
            .Cols(5).Name = "Title"
            .Cols(6).Name = "Mit1"
            .Cols(7).Name = "Mit2"
            .Cols(8).Name = "Mit3"
            .Cols(9).Name = "Mit4"
            .Cols(10).Name = "MitOriginal1"
            .Cols(11).Name = "MitOriginal2"
            .Cols(12).Name = "MitOriginal3"
            .Cols(13).Name = "MitOriginal4"
            .Cols(14).Name = "LclStr2"
            .Cols(15).Name = "LclStr3"

            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            'ｱﾗｲﾒﾝﾄ設定
            Call SetGridAllColTextAlignFixed(Me.gridExp.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)

            .Item(0, "Title") = "項目名"
            .Item(0, "Mit1") = "補正額"
            .Item(0, "Mit2") = gsMitTitle2
            .Item(0, "Mit3") = gsMitTitle3
            .Item(0, "Mit4") = gsMitTitle4

            '経費項目の名称を取得
            rs = gclsDbExp.DataTable("SELECT * FROM Exp_Marume WHERE [Mdl] BETWEEN 80 And 84 ORDER BY [Mdl],[ID];")
            Using rs
                If Not rs Is Nothing Then
                    If rs.Rows.Count > 0 Then
                        For i = 0 To rs.Rows.Count - 1
                            bDisp = True
                            bHidden = False
                            ' LclStr4 holds comma-separated rules of the form NAME:value, compared
                            ' with geExp. Example with geExp = 2: "NOT:2" or "ONLY:3" keeps the
                            ' row out of the grid, while "HIDDEN:2" or "HIDDEN:ALL" adds the row
                            ' but makes it invisible.
                            If Len(ThatsNull(rs.Rows(i).Item("LclStr4"))) > 0 Then
                                vKeyValue = Split(ThatsNull(rs.Rows(i).Item("LclStr4")), ",")
                                For c = 0 To UBound(vKeyValue)
                                    If Len(vKeyValue(c)) > 0 Then
                                        vKey = Split(vKeyValue(c), ":")
                                        ' This makes sure vKey(1) exists even when an entry has no
                                        ' colon, so the value read below is empty rather than an
                                        ' index error.
                                        ReDim Preserve vKey(1)
                                        Select Case UCase(vKey(0))
                                            Case "NOT"
                                                If geExp = ThatsNullNum(vKey(1)) Then bDisp = False
                                            Case "ONLY"
                                                If geExp <> ThatsNullNum(vKey(1)) Then bDisp = False
                                                ' ONLY ends rule parsing, so entries after it in the
                                                ' same list are ignored.
                                                Exit For
                                            Case "HIDDEN"
                                                If UCase(vKey(1)) = "ALL" Then
                                                    bHidden = True
                                                Else
                                                    If geExp = ThatsNullNum(vKey(1)) Then bHidden = True
                                                End If
                                        End Select
                                    End If
                                Next
                            End If
                            If bDisp Then
                                sKey = CStr(rs.Rows(i).Item("Mdl") & "," & rs.Rows(i).Item("Sml"))
                                ' If two records share the same Mdl,Sml key, only the first in ID
                                ' order is added, because later ones already find a row.
                                If .FindRow(sKey, 0, .Cols.Item("Key").Index, True, True, False) = -1 Then
                                    .Rows.Count = .Rows.Count + 1
                                    .Item(.Rows.Count - 1, "Mdl") = ThatsNullNum(CObj(rs.Rows(i).Item("Mdl")))
                                    .Item(.Rows.Count - 1, "Sml") = ThatsNullNum(CObj(rs.Rows(i).Item("Sml")))
                                    .Item(.Rows.Count - 1, "Kind") = 0
                                    .Item(.Rows.Count - 1, "Key") = sKey '表示されない見出し
                                    .Item(.Rows.Count - 1, "Title") = ThatsNull(rs.Rows(i).Item("Value"))
                                    .Item(.Rows.Count - 1, "LclStr1") = ThatsNull(rs.Rows(i).Item("LclStr1"))
                                    .Item(.Rows.Count - 1, "LclStr2") = ThatsNullNum((rs.Rows(i).Item("LclStr2")))
                                    .Item(.Rows.Count - 1, "LclStr3") = ThatsNullNum((rs.Rows(i).Item("LclStr3")))
                                    ' LclStr2 is stored through ThatsNullNum and compared with
                                    ' "1". Any other value paints all four Mit cells with the
                                    ' read-only colour, which HandleEditable later uses to block
                                    ' editing.
                                    If .Item(.Rows.Count - 1, "LclStr2") <> "1" Then
                                        'ユーザーが手修正できないように
                                        For c = .Cols("Mit1").Index To .Cols("Mit4").Index
                                            SetGridBackColorOLE(Me.gridExp, .Rows.Count - 1, c, mlNotEditBackColor)
                                        Next
                                    End If
                                    ' Sml = -1 rows are headings. The whole row gets the fixed
                                    ' back colour, so it cannot be edited, ReadData skips it and
                                    ' OwnerDrawCell draws a line on it. Other rows start all Mit
                                    ' and MitOriginal cells at 0, so SaveData always has numbers
                                    ' to compare.
                                    If ThatsNullNum(rs.Rows(i).Item("Sml")) = -1 Then
                                        SetGridBackColor(Me.gridExp, .Rows.Count - 1, 0, _
                                                        .Rows.Count - 1, .Cols.Count - 1, _
                                                        .Styles.Fixed.BackColor)
                                    Else
                                        .Item(.Rows.Count - 1, "Mit1") = 0
                                        .Item(.Rows.Count - 1, "Mit2") = 0
                                        .Item(.Rows.Count - 1, "Mit3") = 0
                                        .Item(.Rows.Count - 1, "Mit4") = 0
                                        .Item(.Rows.Count - 1, "MitOriginal1") = 0
                                        .Item(.Rows.Count - 1, "MitOriginal2") = 0
                                        .Item(.Rows.Count - 1, "MitOriginal3") = 0
                                        .Item(.Rows.Count - 1, "MitOriginal4") = 0
                                    End If
                                    If bHidden Then
                                        .Rows(.Rows.Count - 1).Visible = False
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End Using

            Call SetGridAllColWidth(.Cols, 100)
            ' The title column gets 50 * 4 + 33 = 233 pixels; the other widths come from
            ' SetGridAllColWidth.
            .Cols("Title").Width = 50 * 4 + 33

            For c = 0 To .Cols.Count - 1
                Select Case .Cols(c).Name
                    Case "Mdl", "Sml", "Kind", "Key", "LclStr1", "LclStr2", "LclStr3", _
                        "MitOriginal1", "MitOriginal2", "MitOriginal3", "MitOriginal4"
                        .Cols(c).Width = 0
                        .Cols(c).Visible = False
                    Case Else
                End Select
            Next c

            ' Only Mit1 stays visible. Mit2 to Mit4 still exist so ReadData and SaveData can
            ' address them by Kind.
            .Cols("Mit2").Visible = False
            .Cols("Mit3").Visible = False
            .Cols("Mit4").Visible = False

            nWidth = 0
            For c = 0 To .Cols.Count - 1
                If .Cols(c).Visible = True Then
                    nWidth = nWidth + .Cols(c).WidthDisplay
                    nCnt = nCnt + 1
                End If
            Next

            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Sizes the grid to its visible rows and columns plus 2 pixels for the border; for example,
    ''' visible widths of 233 and 100 give a 335-pixel grid at (10, 10). If the grid, the buttons
    ''' below it and the title height would not fit inside frmHead, the grid is cut to the space
    ''' left and widened by the system scroll-bar width to make room for the vertical bar.
    ''' </summary>
    Private Sub ResizeMe()
        On Error Resume Next

        Dim nIdx As Short
        Dim rcPos As System.Drawing.Rectangle

        With Me.gridExp
            '大きさ
            rcPos.X = 10
            rcPos.Y = 10

            rcPos.Width = 0
            For nIdx = 0 To .Cols.Count - 1
                If .Cols(nIdx).Visible = True Then
                    rcPos.Width = rcPos.Width + .Cols(nIdx).WidthDisplay
                End If
            Next nIdx

            rcPos.Width = rcPos.Width + 2

            rcPos.Height = 0

            For nIdx = 0 To .Rows.Count - 1
                If .Rows(nIdx).Visible = True Then
                    rcPos.Height = rcPos.Height + .Rows(nIdx).HeightDisplay
                End If
            Next nIdx

            rcPos.Height = rcPos.Height + 2

            Call .SetBounds(rcPos.X, rcPos.Y, rcPos.Width, rcPos.Height)
        End With
        '画面に乗らなかったら、スクロールバーをつける
        If (Me.gridExp.Top + Me.gridExp.Height + 10 + cmdCancel.Height + gTitleHeight) > frmHead.Height Then
            Call Me.gridExp.SetBounds(Me.gridExp.Left, Me.gridExp.Top, _
                                        Me.gridExp.Width + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, _
                                        frmHead.Height - (Me.gridExp.Top + 10 + cmdCancel.Height + gTitleHeight))
            Me.gridExp.ScrollBars = ScrollBars.Vertical
        End If

        'コマンドボタンの位置とフォームの大きさ

        rcPos.X = Me.gridExp.Left + Me.gridExp.Width - cmdCancel.Width
        rcPos.Y = Me.gridExp.Top + Me.gridExp.Height + 10
        ' Cancel lines up with the grid's right edge, 10 pixels below it. Only X and Y are passed
        ' as BoundsSpecified, so the button keeps its size.
        Call cmdCancel.SetBounds(rcPos.X, rcPos.Y, 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)

        ' OK sits 6 pixels to the left of Cancel on the same row.
        rcPos.X = (cmdCancel.Left - cmdOK.Width) - 6
        rcPos.Y = cmdCancel.Top
        Call cmdOK.SetBounds(rcPos.X, rcPos.Y, 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)

        ' The form's size follows the Cancel button: a 12-pixel right margin, and gTitleHeight
        ' plus 6 below it for the caption and border.
        Me.Width = (cmdCancel.Left + cmdCancel.Width) + 12
        Me.Height = (cmdCancel.Top + cmdCancel.Height) + gTitleHeight + 6

        ' The form is centred in the working area of its screen.
        Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Left + (System.Windows.Forms.Screen.GetWorkingArea(Me).Width - Me.Width) / 2
        Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Top + (System.Windows.Forms.Screen.GetWorkingArea(Me).Height - Me.Height) / 2

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
	
	Private Sub HandleIme()
		On Error Resume Next
		
		' Cells hold amounts that ValidateEdit checks as numbers, so the input method is kept off
		' whenever the grid gains focus, is clicked, changes cell or finishes an edit.
		Me.gridExp.ImeMode = System.Windows.Forms.ImeMode.Off
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Sets AllowEditing and the focus rectangle from the current cell's back colour. Fixed-colour
	''' cells get neither editing nor a focus rectangle, read-only-colour cells get a light
	''' rectangle but no editing, and all others can be edited. The range checks return early when
	''' there is no valid current cell.
	''' </summary>
	Private Sub HandleEditable()
		On Error Resume Next
		
		With Me.gridExp
			If .Row < 0 Or .Row > .Rows.Count - 1 Then
				Exit Sub
			End If
			If .Col < 0 Or .Col > .Cols.Count - 1 Then
				Exit Sub
			End If
			
			Select Case GetGridCellBackColor(Me.gridExp, .Row, .Col)
				Case .Styles.Fixed.BackColor
					.AllowEditing = False
					.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
				Case System.Drawing.ColorTranslator.FromOle(mlNotEditBackColor)
					.AllowEditing = False
					.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
				Case Else
					.AllowEditing = True
					.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
			End Select
		End With
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub gridExp_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridExp.AfterEdit
		On Error Resume Next
		
		Dim nColKakusei As Integer
		Dim nCol As Integer
		Dim nRow As Integer
		
		' The value is reformatted with TenChaun and written back before SetSameData reads it, so
		' linked cells receive the formatted text.
		Me.gridExp.Item(e.Row, e.Col) = TenChaun(Me.gridExp.Item(Me.gridExp.Row, Me.gridExp.Col))
		Call SetDataForeColor(e.Row, e.Col)
		
		Call SetSameData()
		Call HandleIme()
		Call HandleEditable()
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Enter, MouseDown, RowColChange and AfterEdit all refresh IME and editability, so the current
	''' cell's state is set however it was reached.
	''' </summary>
	Private Sub gridExp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridExp.Enter
		On Error Resume Next
		
		Call HandleIme()
		Call HandleEditable()
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub gridExp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridExp.KeyDown
		On Error Resume Next
		
		HandleGridClipBoard(CType(sender, C1.Win.C1FlexGrid.C1FlexGrid), e, False)
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub gridExp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridExp.MouseDown
		On Error Resume Next
		
		Call HandleIme()
		Call HandleEditable()
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub SetMoveWay()
		On Error Resume Next
		
		Dim nRow As Integer
		
		With Me.gridExp
			' The loop starts at Rows.Fixed, so the header row is never hidden.
			For nRow = .Rows.Fixed To .Rows.Count - 1
				Select Case ThatsNullNum(.Item(nRow, "Kind"))
					Case 2, 3, 4
						'年間計、計、平均は移動先とはならない
						.Rows(nRow).Visible = False
					Case Else
				End Select
			Next nRow
		End With
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub menuRightClick_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles menuRightClick.Closing
		mbMenuRightClickClose = True
	End Sub
	
	Private Sub gridExp_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles gridExp.OwnerDrawCell
		With Me.gridExp
			Dim r As Integer
			For r = 0 To .Rows.Count - 1
				' The test uses the row being drawn, e.Row, so every cell of a row with negative
				' Sml gets the black line; these are the heading rows that DispInit paints with
				' the fixed colour.
				If CDec(ThatsNullNum(CObj(.Item(e.Row, "Sml")))) < 0 Then '総合計の下の線
					Call DrawGridLine(Me.gridExp, e, System.Drawing.Color.Black, 1, 0, 0, 0)
				End If
			Next
		End With
	End Sub
	
	Private Sub gridExp_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridExp.RowColChange
		On Error Resume Next
		
		Call HandleIme()
		Call HandleEditable()
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub gridExp_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridExp.ValidateEdit
		' Setting e.Cancel to True keeps the editor open. The text is cut to 20 by CarefulLeftB,
		' an empty entry becomes "0", ValidateEditQuant decides whether to reject, and an accepted
		' value is passed through GW_RoundDown with 0 digits.
		On Error GoTo Err_ValidateEdit
		
		With Me.gridExp
			.Editor.Text = CarefulLeftB(.Editor.Text, 20)
			If .Editor.Text = "" Then
				.Editor.Text = "0"
			End If
			e.Cancel = ValidateEditQuant(.Editor.Text)
			If e.Cancel = False Then
				.Editor.Text = GW_RoundDown(ThatsNullNum(.Editor.Text), 0)
			End If
		End With
		
' Normal completion also falls through this label; Err.Number is then 0 and nothing changes.
Err_ValidateEdit: 
        'データベース項目の型が不正な場合、編集モードのまま入力できない
        If Err.Number Then
            Err.Clear()
            e.Cancel = True
            Exit Sub
        End If

    End Sub

    Private Sub SetDataForeColor(ByVal nRow As Integer, ByVal nCol As Integer)
        On Error Resume Next
    End Sub
	
	''' <summary>
	''' Copies the current cell's value and fore colour to the cells linked to it in the same
	''' column. Links are "Mdl,Sml" pairs separated by semicolons, and each group lists all of its
	''' members, itself included, so the same group is reached from any member. Example: editing row
	''' 82,2 gives "80,5; 81,3; 82,2", and the value goes to rows 80,5 and 81,3.
	''' </summary>
	Private Sub SetSameData()
		On Error Resume Next

        Dim c As Integer
        Dim nLine As Long
        Dim nMdl As Long
        Dim nSml As Long
        Dim nColor As Long
        Dim nMdl2 As Long
        Dim nSml2 As Long
        Dim sSamePos As String = ""
        Dim sValue As String
        Dim sSame() As String
        Dim sBuf() As String

        With Me.gridExp
            nMdl = ThatsNullNum(CObj(.Item(.Row, "Mdl")))
            nSml = ThatsNullNum(CObj(.Item(.Row, "Sml")))
            sValue = CStr(.Item(.Row, .Col))

            ' The fore colour is read from the displayed style as an OLE value, so
            ' SetGridForeColorOLE can apply it unchanged to linked cells.
            nColor = System.Drawing.ColorTranslator.ToOle(.GetCellStyleDisplay(.Row, .Col).ForeColor)
            Select Case nMdl
                Case 80 To 83
                    Select Case nMdl
                        '80:工事原価
                        Case 80
                            Select Case nSml
                                Case 1 To 11
                                    Select Case nSml
                                        Case 1
                                            sSamePos = "80,1; 81,1"
                                        Case 2
                                            sSamePos = "80,2"
                                        Case 3
                                            sSamePos = "80,3"
                                        Case 4
                                            sSamePos = "80,4"
                                        Case 5
                                            sSamePos = "80,5; 81,3; 82,2"
                                        Case 6
                                            sSamePos = "80,6; 83,1"
                                        Case 7
                                            sSamePos = "80,7; 81,4; 82,3"
                                        Case 8
                                            sSamePos = "80,8; 81,5"
                                        Case 9
                                            sSamePos = ""
                                        Case 10
                                            sSamePos = "80,10; 81,8"
                                        Case 11
                                            sSamePos = ""
                                    End Select
                            End Select
                            '81:事務所経費
                        Case 81
                            Select Case nSml
                                Case 1 To 8
                                    Select Case nSml
                                        Case 1
                                            sSamePos = "80,1; 81,1"
                                        Case 2
                                            sSamePos = ""
                                        Case 3
                                            sSamePos = "80,5; 81,3; 82,2"
                                        Case 4
                                            sSamePos = "80,7; 81,4; 82,3"
                                        Case 5
                                            sSamePos = "80,8; 81,5"
                                        Case 6
                                            sSamePos = ""
                                        Case 7
                                            sSamePos = ""
                                        Case 8
                                            sSamePos = "80,10; 81,8"
                                    End Select
                            End Select
                            '82:現場管理費
                        Case 82
                            Select Case nSml
                                Case 1 To 5
                                    Select Case nSml
                                        Case 1
                                            sSamePos = "82,1"
                                        Case 2
                                            sSamePos = "80,5; 81,3; 82,2"
                                        Case 3
                                            sSamePos = "80,7; 81,4; 82,3"
                                        Case 4
                                            sSamePos = ""
                                        Case 5
                                            sSamePos = ""
                                    End Select
                            End Select
                        Case 83
                            Select Case nSml
                                Case 0 To 1
                                    Select Case nSml
                                        Case 0
                                            sSamePos = "83,0"
                                        Case 1
                                            sSamePos = "80,6;83,1"
                                    End Select
                            End Select
                    End Select
            End Select

            ' Trim below removes the space after each semicolon, so "80,6;83,1" and "80,5; 81,3"
            ' parse the same way.
            sSame = Split(sSamePos, ";")
            For nLine = 0 To UBound(sSame)
                sBuf = Split(Trim(sSame(CInt(nLine))), ",")
                ' This makes sure index 1 exists even if a pair has no comma.
                ReDim Preserve sBuf(2)
                nMdl2 = ThatsNullNum(CObj(sBuf(0)))
                nSml2 = ThatsNullNum(CObj(sBuf(1)))
                ' The source cell is skipped, so only the other rows listed in the group are
                ' written.
                If Not (nMdl2 = nMdl And nSml2 = nSml) Then
                    For c = .Rows.Fixed To .Rows.Count - 1
                        If ThatsNullNum(CObj(.Item(c, "Mdl"))) = nMdl2 And ThatsNullNum(CObj(.Item(c, "Sml"))) = nSml2 Then
                            .Item(c, .Col) = sValue
                            SetGridForeColorOLE(Me.gridExp, c, .Col, CInt(nColor))
                            ' Only the first row with a matching Mdl and Sml is updated, in line
                            ' with DispInit adding one row per key.
                            Exit For
                        End If
                    Next
                End If
            Next nLine
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub menuRightClick_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuRightClick.VisibleChanged
    End Sub

End Class

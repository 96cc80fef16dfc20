' Creates the specification form's runtime controls and provides two small name lookups. The two
' factory methods put a new C1FlexGrid or userOptionBox into the first empty slot of gridCri or
' userOpt. They attach one shared set of event handlers, add the control to a parent container or
' to the form, and return its slot index so callers can reach it later. On first use, slot 0 of
' each array gets a hidden placeholder, so the returned indices start at 1. GetControlName removes
' the "_n" suffix that the factories add to control names, and GetPropertyIdToName turns property
' enum values into their key strings.
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class formSpe
    Inherits System.Windows.Forms.Form

    '#####################################################################################################
    '###   Module Name     : frmSpe.frm
    '###   Description     : Specification Form
    '#####################################################################################################

    Private Function GetPropertyIdToName(ByRef eProperty As mdlSpe.genmProperty) As String
        '***********************************************************************************************
        '   機能        : 引数で指定されたプロパティのIDに対応する名称を取得する
        '   返り値      :
        '   機能説明    :
        '   備考        :
        '   -----------------------------------------------------------------------------------------
        '   停止条件    :  なし
        '   -----------------------------------------------------------------------------------------
        '   履歴        :
        '***********************************************************************************************

        Dim sRtn As String
        ' Each genmProperty member maps to a fixed key string. A value that no Case matches
        ' returns the string "NOTHING" instead of raising an error, so callers have to check for
        ' that sentinel.
        Select Case eProperty
            Case mdlSpe.genmProperty.eType
                sRtn = "Type"
            Case mdlSpe.genmProperty.eCaption
                sRtn = "Caption"
            Case mdlSpe.genmProperty.eEnabled
                sRtn = "Enabled"
            Case mdlSpe.genmProperty.eVisible
                sRtn = "Visible"
            Case mdlSpe.genmProperty.eValue
                sRtn = "Value"
            Case mdlSpe.genmProperty.eLines
                sRtn = "Lines"
            Case mdlSpe.genmProperty.eItem
                sRtn = "Item"
            Case mdlSpe.genmProperty.eGridItem
                sRtn = "GridItem"
            Case mdlSpe.genmProperty.eListIndex
                sRtn = "ListIndex"
            Case mdlSpe.genmProperty.eNo
                sRtn = "No"
            Case mdlSpe.genmProperty.eTitle
                sRtn = "Title"
            Case mdlSpe.genmProperty.eTitleBold
                sRtn = "TitleBold"
            Case mdlSpe.genmProperty.eHead
                sRtn = "Head"
            Case mdlSpe.genmProperty.eHeadBold
                sRtn = "HeadBold"
            Case mdlSpe.genmProperty.eHip
                sRtn = "Hip"
            Case mdlSpe.genmProperty.eInfo1
                sRtn = "Info1"
            Case mdlSpe.genmProperty.eInfo2
                sRtn = "Info2"
            Case mdlSpe.genmProperty.eText
                sRtn = "Text"
            Case mdlSpe.genmProperty.eAns1, _
                    mdlSpe.genmProperty.eAns2, _
                    mdlSpe.genmProperty.eAns3, _
                    mdlSpe.genmProperty.eAns4, _
                    mdlSpe.genmProperty.eAns5, _
                    mdlSpe.genmProperty.eAns6, _
                    mdlSpe.genmProperty.eAns7, _
                    mdlSpe.genmProperty.eAns8, _
                    mdlSpe.genmProperty.eAns9, _
                    mdlSpe.genmProperty.eAns10
                ' The name comes from the enum's integer value, so it relies on eAns1 being 32 and
                ' the ten Ans members being numbered one after another: 32 gives "Ans1", 33 gives
                ' "Ans2" and 41 gives "Ans10". Renumbering the enum would shift these names.
                sRtn = "Ans" & CStr(CInt(eProperty) - 32 + 1)
            Case mdlSpe.genmProperty.eMaxBytes
                sRtn = "MaxBytes"
            Case mdlSpe.genmProperty.eNumOnly
                sRtn = "NumOnly"
            Case mdlSpe.genmProperty.eLimit
                sRtn = "Limit"
            Case mdlSpe.genmProperty.eLocked
                sRtn = "Locked"
            Case mdlSpe.genmProperty.eRound
                sRtn = "Round"
            Case mdlSpe.genmProperty.ecCode
                sRtn = "CCode"
            Case mdlSpe.genmProperty.eCName
                sRtn = "CName"
            Case mdlSpe.genmProperty.ecStand
                sRtn = "CStand"
            Case mdlSpe.genmProperty.eCUnit
                sRtn = "CUnit"
            Case mdlSpe.genmProperty.eCPrice
                sRtn = "CPrice"
            Case mdlSpe.genmProperty.eEditable
                sRtn = "Editable"
            Case mdlSpe.genmProperty.eOther
                sRtn = "Other"
            Case mdlSpe.genmProperty.eOther2
                sRtn = "Other2"
            Case mdlSpe.genmProperty.ePosition
                sRtn = "Position"
            Case mdlSpe.genmProperty.eArgv
                sRtn = "Argv"
            Case mdlSpe.genmProperty.eHistory
                sRtn = "History"
            Case Else
                ' This sentinel is also returned for members that exist in the enum but have no
                ' Case here.
                sRtn = "NOTHING"
        End Select

        ' The result is assigned through the function name, the form used throughout this file.
        GetPropertyIdToName = sRtn
    End Function

    ''' <summary>
    ''' objParent is used late-bound, so any object with a Controls collection works, and Nothing
    ''' means the form itself. The return value is the gridCri slot where the new grid was stored.
    ''' </summary>
    Private Function AddContorolGrid(ByVal objParent As Object) As Integer
        '***********************************************************************************************
        '   機能        : 検索用グリッドコントロールを動的に追加する
        '   返り値      : 追加されたコントロールの番号
        '   機能説明    :
        '   備考        :
        '   -----------------------------------------------------------------------------------------
        '   停止条件    :  なし
        '   -----------------------------------------------------------------------------------------
        '   履歴        :
        '***********************************************************************************************
        Dim nSize As Integer
        Dim nCurControl As Integer

        Const NO_INDEX As Integer = 0

        ' gridCri must already be dimensioned. The scan only searches indices 0 to nSize, so the
        ' array needs a free slot in that range before the new grid can be stored.
        nSize = gridCri.GetUpperBound(0)

        ' After this loop, nCurControl holds the first slot that is Nothing. If every slot is
        ' filled, it ends at nSize + 1, which is outside the array.
        For nCurControl = NO_INDEX To nSize
            If gridCri(nCurControl) Is Nothing Then
                Exit For
            End If
        Next

        ' An empty slot 0 means this is the first grid. The placeholder created here stays hidden,
        ' gets no handlers and is never added to a Controls collection.
        If nCurControl = 0 Then

            'フォームデザイナでコントロール作ったときのデフォルトプロパティ設定

            gridCri(0) = New C1FlexGrid
            gridCri(0).Visible = False

            nCurControl = 1

        End If

        gridCri(nCurControl) = New C1FlexGrid

        ' GetControlName strips the "_n" suffix added here to get back the shared base name.
        gridCri(nCurControl).Name = "gridCri_" & nCurControl.ToString

        ' Every grid shares these handlers, so the handlers have to use the sender to tell grids
        ' apart.
        AddHandler gridCri(nCurControl).AfterEdit, AddressOf gridCri_AfterEdit
        AddHandler gridCri(nCurControl).AfterRowColChange, AddressOf gridCri_AfterRowColChange
        AddHandler gridCri(nCurControl).BeforeEdit, AddressOf gridCri_BeforeEdit
        AddHandler gridCri(nCurControl).DoubleClick, AddressOf gridCri_DoubleClick
        AddHandler gridCri(nCurControl).Enter, AddressOf gridCri_Enter
        AddHandler gridCri(nCurControl).KeyDown, AddressOf gridCri_KeyDown
        AddHandler gridCri(nCurControl).ValidateEdit, AddressOf gridCri_ValidateEdit

        With gridCri(nCurControl)

            ' Seven columns: a hidden-by-default edit flag, an index, a code, then name, standard,
            ' unit and price. Row 0 holds the header captions written below.
            .Cols.Count = 7

            .Item(0, 0) = "Edit"
            .Item(0, 1) = "Index"
            .Item(0, 2) = "Code"
            .Item(0, 3) = "名称"
            .Item(0, 4) = "規格"
            .Item(0, 5) = "単位"
            .Item(0, 6) = "単価"

            .Cols(0).TextAlign = TextAlignEnum.RightCenter
            .Cols(1).TextAlign = TextAlignEnum.RightCenter
            .Cols(2).TextAlign = TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = TextAlignEnum.LeftCenter
            .Cols(5).TextAlign = TextAlignEnum.CenterCenter
            .Cols(6).TextAlign = TextAlignEnum.RightCenter

            ' This call sets the alignment of the fixed header cells separately from the data
            ' alignments above.
            Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterTop)

            ' The edit, index and code columns appear only when gbStaffMode is True. Ordinary
            ' users see just name, standard, unit and price.
            .Cols(0).Visible = gbStaffMode
            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = gbStaffMode

            .Cols(0).Width = 10
            .Cols(1).Width = 10
            .Cols(2).Width = 10
            .Cols(5).Width = 33

            ' These column names let other code find columns by name instead of by position.
            .Cols(0).Name = "EDIT"
            .Cols(1).Name = "INDEX"
            .Cols(2).Name = "CODE"
            .Cols(3).Name = "NAME"
            .Cols(4).Name = "STAND"
            .Cols(5).Name = "UNIT"
            .Cols(6).Name = "PRICE"

            .AllowEditing = True
            .FocusRect = FocusRectEnum.Light
            .HighLight = HighLightEnum.Always
            .KeyActionEnter = KeyActionEnum.None
            .SelectionMode = SelectionModeEnum.Row

            ' These form-wide colour variables are copied from each new grid's default focus and
            ' highlight styles. Each call overwrites them, so they always hold the values from the
            ' most recently created grid.
            gcolorGridFocusBackColor = .Styles.Focus.BackColor
            gcolorGridFocusForeColor = .Styles.Focus.ForeColor
            gcolorGridHighlightBackColor = .Styles.Highlight.BackColor
            gcolorGridHighlightForeColor = .Styles.Highlight.ForeColor

        End With

        ' With no parent given, the grid goes on the form directly. Otherwise the late-bound
        ' Controls.Add call works on any container, such as a panel or tab page.
        If objParent Is Nothing Then
            Me.Controls.Add(gridCri(nCurControl))
        Else
            objParent.Controls.Add(gridCri(nCurControl))
        End If

        ' BringToFront keeps the new grid above sibling controls that were added earlier to the
        ' same container.
        gridCri(nCurControl).BringToFront()

        AddContorolGrid = nCurControl

    End Function

    ''' <summary>
    ''' Works the same way as AddContorolGrid, but for userOptionBox controls in the userOpt array.
    ''' The same rules apply: the array must be pre-sized, slot 0 is a hidden placeholder, and
    ''' returned indices start at 1.
    ''' </summary>
    Private Function AddContorolUserOpt(ByVal objParent As Object) As Integer
        '***********************************************************************************************
        '   機能        : ユーザーオプション用コントロールを動的に追加する
        '   返り値      : 追加されたコントロールの番号
        '   機能説明    :
        '   備考        :
        '   -----------------------------------------------------------------------------------------
        '   停止条件    :  なし
        '   -----------------------------------------------------------------------------------------
        '   履歴        :
        '***********************************************************************************************

        Dim nSize As Integer
        Dim nCurControl As Integer

        Const NO_INDEX As Integer = 0

        nSize = userOpt.GetUpperBound(0)

        ' Leaves nCurControl at the first empty userOpt slot, or at nSize + 1 when every slot is
        ' filled.
        For nCurControl = NO_INDEX To nSize
            If userOpt(nCurControl) Is Nothing Then
                Exit For
            End If
        Next

        ' On the first call, slot 0 gets a hidden placeholder that is never added to a container,
        ' so returned indices start at 1.
        If nCurControl = 0 Then

            'フォームデザイナでコントロール作ったときのデフォルトプロパティ設定

            userOpt(0) = New userOptionBox
            userOpt(0).Visible = False

            nCurControl = 1

        End If

        userOpt(nCurControl) = New userOptionBox

        userOpt(nCurControl).Name = "userOpt_" & nCurControl.ToString

        ' Only ButtonClick is connected, and all option boxes share userOpt_Click.
        AddHandler userOpt(nCurControl).ButtonClick, AddressOf userOpt_Click

        If objParent Is Nothing Then
            Me.Controls.Add(userOpt(nCurControl))
        Else
            objParent.Controls.Add(userOpt(nCurControl))
        End If

        userOpt(nCurControl).BringToFront()

        AddContorolUserOpt = nCurControl

    End Function

    ''' <summary>
    ''' The name is cut at its last underscore, so "gridCri_3" becomes "gridCri" and "a_b_2" becomes
    ''' "a_b". A name with no underscore comes back unchanged, and any name containing an underscore
    ''' is cut, even if it does not belong to an array.
    ''' </summary>
    Private Function GetControlName(ByVal sName As String) As String
        '***********************************************************************************************
        '   機能        : 配列の場合はコントロールの名称だけ返す
        '   返り値      : コントロールの名称
        '   機能説明    :
        '   備考        :
        '   -----------------------------------------------------------------------------------------
        '   停止条件    :  なし
        '   -----------------------------------------------------------------------------------------
        '   履歴        :
        '***********************************************************************************************

        If sName.LastIndexOf("_") > -1 Then
            sName = sName.Substring(0, sName.LastIndexOf("_"))
        End If

        GetControlName = sName

    End Function

    ''' <summary>
    ''' Reads and writes mbEventPass directly with no other side effects.
    ''' </summary>
    Friend Property EventPass() As Boolean
        Get
            EventPass = mbEventPass
        End Get
        Set(ByVal Value As Boolean)
            mbEventPass = Value
        End Set
    End Property

End Class

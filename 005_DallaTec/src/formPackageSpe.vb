' Builds a dialog of up to nine input controls from the Special_Package rows of one special code,
' shows it and returns a result code. ShowForm reads the rows in DataOrder order: 0 sets the
' caption, 1 the labels, 2 the control kinds, 3 the parent links and 10 to 99 per-column options.
' These go into mudObjects, then MakeObject creates the controls. Rows above 100 supply the
' choices for root combo boxes and option boxes, and the first root control gets a default
' selection. When the form holds only a single combo with one item, the OK handler runs without
' showing the dialog; msResultCode carries the answer back.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
''' <summary>
''' 施工パッケージ型の単位取得
''' </summary>
''' <remarks></remarks>
Partial Public Class formPackageSpe


    ''' <summary>
    ''' Lives only for the duration of ShowForm; it is disposed and set to Nothing before ShowForm
    ''' returns.
    ''' </summary>
    Private dtSpe As DataTable       '単位変換型の読込み
    ''' <summary>
    ''' Nine entries, index 0 to 8, one per column J1 to J9 of every Special_Package row.
    ''' </summary>
    Private mudObjects(8) As mudObject
    Private mlObjectIndex As Integer = 0
    Private msSpeCode As String = ""
    Private msValCode As String = ""
    ''' <summary>
    ''' ShowForm returns this value; it is "-2" when no rows are found, otherwise whatever is left
    ''' in it after the dialog or the OK handler.
    ''' </summary>
    Private msResultCode As String = ""
    Private msHistoryVal As String = ""
    Private msNewStandardCode As String    '標準デー名
    Private msBeforeText As String = ""

    Private mbGridCriEdited As Boolean = False
    Private mbEventPass As Boolean = False
    Private mbTextBoxEnter As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' パッケージ型のデータの処理
    ''' </summary>
    ''' <param name="frmParent"></param>
    ''' <param name="sSpeCode"></param>
    ''' <param name="sValCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowForm(ByVal frmParent As Form, ByVal sSpeCode As String, ByVal sValCode As String) _
    As String

        Dim nRow As New Integer, i As New Integer
        Dim nPos As New Integer
        Dim nFirstProperty As New Integer, bFlag As Boolean, sKey As String = ""
        Dim bOneOnly As Boolean
        ' Any runtime error from here on moves on to the next statement; the error is cleared
        ' before returning, so the caller only sees msResultCode.
        On Error Resume Next
        Dim nSpeId As Integer

        ' Drops the first character of the code and converts the rest, with 0 as fallback, so
        ' "S12" queries SpecialCode 12.
        nSpeId = ThatsNullInt(sSpeCode.Substring(1), 0)

        nFirstProperty = -1

        msSpeCode = sSpeCode : msValCode = sValCode
        msHistoryVal = ""

        ' The ordering matters: the loop below stops at the first row with DataOrder of 100 or
        ' more, so configuration rows must come before choice rows.
        dtSpe = gclsDbVal.DataTable("SELECT * FROM Special_Package " & _
        "WHERE SpecialCode=" & ThatsNull(nSpeId) & _
        " ORDER BY DataOrder;")

        '//End Refer code.

        If dtSpe Is Nothing OrElse dtSpe.Rows.Count = 0 Then
            dtSpe.Dispose()
            dtSpe = Nothing
            msResultCode = "-2"
            Return msResultCode
        End If
        ' refer code
        For i = 0 To 8
            mudObjects(i).Init()
            mudObjects(i).nLinkParent = i - 1   'default link on last objects
            'lblText() not init
        Next
        For nRow = 0 To dtSpe.Rows.Count - 1
            Select Case ThatsNullNum(dtSpe.Rows(nRow).Item("DataOrder"), 0)
                Case 0  ' type name
                    Me.Text = ThatsNull(dtSpe.Rows(nRow).Item("J1")) & " " & _
                    ThatsNull(dtSpe.Rows(nRow).Item("J2")) & "当り　（施工パッケージ型）"

                Case 1  'set title
                    For i = 0 To 8
                        mudObjects(i).sLabelText = _
                        ThatsNull(dtSpe.Rows(nRow).Item("J" & i + 1))
                        ' A blank label marks the column unused; because the kind row comes later,
                        ' a non-blank kind there can still enable it.
                        If mudObjects(i).sLabelText = "" Then
                            mudObjects(i).eKind = menumObjectKind.eNone
                        End If
                    Next
                Case 2  'set kind of object
                    For i = 0 To 8
                        Select Case ThatsNull(dtSpe.Rows(nRow).Item("J" & i + 1)).ToUpper
                            'comboBox,InputBox,optionButton, criList
                            Case "COMBO"
                                mudObjects(i).eKind = menumObjectKind.eComboBox
                            Case "OPTION"
                                mudObjects(i).eKind = menumObjectKind.eOptionButton
                            Case "INPUT"
                                mudObjects(i).eKind = menumObjectKind.eInputBox
                            Case "CRI"
                                mudObjects(i).eKind = menumObjectKind.eCriGrid
                            Case "CRI2"
                                mudObjects(i).eKind = menumObjectKind.eCriGrid2
                            Case "LABEL"    'Default is none
                                mudObjects(i).eKind = menumObjectKind.eLabel
                            Case "HELP"
                                mudObjects(i).eKind = menumObjectKind.eLabelHelp
                            ' A blank kind cell keeps the current kind, e.g. eNone from a blank
                            ' label.
                            Case ""
                            Case Else
                                mudObjects(i).eKind = menumObjectKind.eNone
                        End Select
                    Next
                Case 3  'link
                    For i = 0 To 8
                        Dim sLink As String = ThatsNull(dtSpe.Rows(nRow).Item("J" & _
                        i + 1)).ToUpper
                        ' "J1" to "J9" map to zero-based indexes 0 to 8; any other non-blank text
                        ' is converted to an index via ThatsNullInt.
                        Select Case sLink
                            Case "J1"
                                mudObjects(i).nLinkParent = 0
                            Case "J2"
                                mudObjects(i).nLinkParent = 1
                            Case "J3"
                                mudObjects(i).nLinkParent = 2
                            Case "J4"
                                mudObjects(i).nLinkParent = 3
                            Case "J5"
                                mudObjects(i).nLinkParent = 4
                            Case "J6"
                                mudObjects(i).nLinkParent = 5
                            Case "J7"
                                mudObjects(i).nLinkParent = 6
                            Case "J8"
                                mudObjects(i).nLinkParent = 7
                            Case "J9"
                                mudObjects(i).nLinkParent = 8
                            Case ""
                            Case Else
                                mudObjects(i).nLinkParent = _
                                ThatsNullInt(dtSpe.Rows(nRow).Item("J" & i + 1), 0)
                        End Select
                    Next
                ' DataOrder 4 to 9 carry nothing and are skipped.
                Case Is < 10
                    Exit Select
                ' Each cell of a 10 to 99 row is an option written as NAME:value, e.g. "WIDTH:120"
                ' sets cWidth to 120; a cell without a colon gives an empty value, which suits
                ' flags like CRISHOWCHECKADD.
                Case Is < 100  '//Other Opinion.
                    For i = 0 To 8
                        Dim sTmp As String, sOtherInfo As String
                        sTmp = ThatsNull(dtSpe.Rows(nRow).Item("J" & i + 1))
                        sOtherInfo = ""
                        If sTmp.Length > 0 Then
                            If InStr(sTmp, ":") <> 0 Then
                                Dim strSplit() As String
                                strSplit = Split(sTmp, ":")
                                ' Only the text up to the second colon is used; anything after it
                                ' is dropped.
                                sTmp = strSplit(0) : sOtherInfo = strSplit(1)
                            End If

                            Select Case sTmp.ToUpper
                                Case "CRILIST"      '//For GridInput CRI List.
                                    ' Accumulates over rows, each entry ended by Chr(1), so
                                    ' several option rows can each add one list entry to the same
                                    ' column.
                                    mudObjects(i).sCriList &= sOtherInfo & Chr(1)

                                Case "CRIROWS"      '//GridCriListRows.
                                    ' A zero, negative or non-numeric value is ignored and the
                                    ' existing row count stays.
                                    If ThatsNullNum(sOtherInfo, 0) > 0 _
                                    Then mudObjects(i).nCriRows = ThatsNullNum(sOtherInfo, 0)

                                Case "CRISHOWCHECKADD"
                                    mudObjects(i).bCriShowCheckAdd = True

                                Case "TARGETCODE", "REPLACECODE"    '//Replace Standard Code.
                                    ' The code is kept as text, but only when it reads as a
                                    ' positive number.
                                    If ThatsNullNum(sOtherInfo, 0) > 0 _
                                    Then mudObjects(i).sTargetStandardCode = sOtherInfo

                                'Const
                                Case "UNIT"
                                    mudObjects(i).sUnitText = sOtherInfo

                                Case "WIDTH"
                                    mudObjects(i).cWidth = ThatsNullNum(sOtherInfo, 0)
                                Case "INPUTNUMROUND"    'default round up 0 ex 0  0.2 -> 0, 0.5>1
                                    mudObjects(i).nInputNumRound = ThatsNullNum(sOtherInfo, 0)

                                'Refer std data
                                Case "STANDFORMULA", "FORMULASTAND"
                                    mudObjects(i).sTargetStandFormula = sOtherInfo
                                Case "UNITFORMULA", "FORMULAUNIT"
                                    mudObjects(i).sTargetUnitFormula = sOtherInfo
                                Case "PRICEFORMULA", "FORMULAPRICE"
                                    mudObjects(i).sTargetPriceFormula = sOtherInfo
                                Case "OUTLINEFORMULA", "FORMULAOUTLINE"
                                    mudObjects(i).sTargetOutlineFormula = sOtherInfo
                                    ' The outline formula is stored twice, as formula and as
                                    ' outline target.
                                    mudObjects(i).sTargetOutline = sOtherInfo
                                Case "STANDARDPRICEFORMULA", "FORMULASTANDARDPRICE"
                                    mudObjects(i).sTargetStandardPriceFormula = sOtherInfo
                                    'cri list property
                                Case "CRILISTANSWERTEXTCOL"
                                    mudObjects(i).nCriListAnswerTextCol = ThatsNullNum(sOtherInfo, 0)
                                Case "CRILISTTARGETCODECOL"
                                    mudObjects(i).nCriListTargetCodeCol = ThatsNullNum(sOtherInfo, 0)
                                Case "CRILISTANSWERSTANDCOL"
                                    mudObjects(i).nCriListAnswerStandCol = ThatsNullNum(sOtherInfo, 0)
                                Case "CRILISTNEWSTANDARDCODE"
                                    mudObjects(i).nCriListNewStandardCodeCol = ThatsNullNum(sOtherInfo, 0)
                                Case "CRILISTNOTADDSTAND"   '一覧選択時の標準値を加算しない
                                    mudObjects(i).bCriListNotAddStand = GetBool( _
                                    sOtherInfo)


                                Case ""

                            End Select
                        End If
                    Next
                Case Else
                    Exit For
            End Select
        Next
        ' Creates the controls into objSelf; it must run after kinds are settled and before the
        ' items are filled in below.
        MakeObject()

        For i = 0 To 8
            Select Case mudObjects(i).eKind
                Case menumObjectKind.eComboBox
                    With CType(mudObjects(i).objSelf, ComboBox)

                        ' Only root controls (link -1) get items here; nFirstProperty remembers
                        ' the first root among combos, option boxes and grids.
                        If mudObjects(i).nLinkParent = -1 Then
                            If nFirstProperty = -1 Then nFirstProperty = i
                            Dim sOldText As String = ""

                            ' Choice rows are those above 100; only adjacent repeats collapse, so
                            ' cells A, A, B, A add A, B, A, and a leading blank cell is skipped
                            ' because sOldText starts empty.
                            For nRow = 0 To dtSpe.Rows.Count - 1
                                If ThatsNullNum(dtSpe.Rows(nRow)("DataOrder"), 0) > 100 _
                                Then
                                    If sOldText <> ThatsNull(dtSpe.Rows(nRow) _
                                    ("J" & i + 1)) Then
                                        sOldText = ThatsNull(dtSpe.Rows(nRow)("J" & _
                                            i + 1))
                                        .Items.Add(sOldText)
                                    End If
                                End If
                            Next

                        End If

                    End With
                Case menumObjectKind.eOptionButton
                    With CType(mudObjects(i).objSelf, userOptionBox)

                        If mudObjects(i).nLinkParent = -1 Then
                            If nFirstProperty = -1 Then nFirstProperty = i
                            Dim sOldText As String = ""

                            For nRow = 0 To dtSpe.Rows.Count - 1
                                If ThatsNullNum(dtSpe.Rows(nRow)("DataOrder"), 0) > 100 _
                                Then
                                    If sOldText <> ThatsNull(dtSpe.Rows(nRow)("J" & _
                                    i + 1)) Then
                                        sOldText = ThatsNull(dtSpe.Rows(nRow)("J" & i + _
                                        1))
                                        ' Every option added here is made selectable.
                                        .AddItem(sOldText)
                                        '- 2010/8/5 initialize
                                        .ItemEnabled(.ListCount - 1) = True
                                    End If
                                End If
                            Next

                        End If

                    End With
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                    If mudObjects(i).nLinkParent = -1 Then
                        If nFirstProperty = -1 Then nFirstProperty = i
                    End If
            End Select
        Next

        'set default to first property
        If nFirstProperty <> -1 Then
            ' The first root starts on its first item; a grid instead puts its cursor on the first
            ' non-fixed row in the Price column.
            Select Case mudObjects(nFirstProperty).eKind
                Case menumObjectKind.eComboBox
                    With CType(mudObjects(nFirstProperty).objSelf, ComboBox)
                        If .Items.Count > 0 Then .SelectedIndex = 0
                    End With
                Case menumObjectKind.eOptionButton
                    With CType(mudObjects(nFirstProperty).objSelf, userOptionBox)
                        If .ListCount > 0 Then .ListIndex = 0
                    End With
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                    With CType(mudObjects(nFirstProperty).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                        If .Rows.Count > .Rows.Fixed Then
                            .Row = .Rows.Fixed
                            .Col = .Cols("Price").Index
                        End If
                    End With
            End Select
        End If

        ' Counts the leading columns before the first eNone, e.g. Combo, Input, None gives 2; an
        ' unused J1 also leaves 1.
        nPos = 1
        For i = 0 To 8
            If mudObjects(i).eKind = menumObjectKind.eNone Then Exit For

            nPos = i + 1
        Next i

        ' True for a single control, and also when J1 is unused.
        bOneOnly = (nPos = 1)
        If bOneOnly Then
            If mudObjects(0).eKind = menumObjectKind.eComboBox Then
                With CType(mudObjects(0).objSelf, ComboBox)

                    ' Exactly one choice means nothing to ask, so the dialog is skipped.
                    If .Items.Count = 1 Then
                        bFlag = True
                    End If
                End With
            End If
        End If

        If Not bFlag Then
            ' Modal; msResultCode is set by the dialog's handlers.
            Me.ShowDialog()
        Else
            ' Runs the OK handler directly with no event args, as if the single choice had been
            ' confirmed.
            cmdOK_Click(cmdOK, Nothing)
        End If

        ' Released on both the dialog and the skipped-dialog paths.
        dtSpe.Dispose()
        dtSpe = Nothing

        ' Clears any error that On Error Resume Next let pass.
        If Err.Number <> 0 Then Err.Clear()
        Return msResultCode
    End Function

End Class

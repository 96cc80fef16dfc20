' Drives a specification-entry dialog. ShowSpecial and MakeDefaultHistory reset shared globals,
' load control definitions for a spec code through LoadCtr and LoadControl, and then either
' restore a saved history or apply each control's properties in the order that gePropertyOrder
' gives. mcCtr is a two-dimensional table indexed by control row and property column. The event
' handlers read it for rounding, info numbers and answers. GetChildSpeCode walks frmSpecials
' recursively to collect descendant spec codes, and the title-label clicks open an info viewer
' that is created on first use and then reused.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports LpSpeInfo2015

Partial Friend Class formSpe
    Inherits System.Windows.Forms.Form

    Private WithEvents cmdVersion As System.Windows.Forms.Button
    Private WithEvents _cmd_0 As System.Windows.Forms.Button
    Private WithEvents _cboText_0 As System.Windows.Forms.ComboBox
    Private WithEvents _fra_0 As System.Windows.Forms.GroupBox
    Private WithEvents _lst_0 As System.Windows.Forms.ListBox
    Private WithEvents _txt_0 As System.Windows.Forms.TextBox
    Private WithEvents _cboList_0 As System.Windows.Forms.ComboBox
    Private WithEvents _chk_0 As System.Windows.Forms.CheckBox
    Private WithEvents _lbl_0 As System.Windows.Forms.Label
    Private WithEvents _lblHip_0 As System.Windows.Forms.Label
    Private WithEvents _lblFraTitle_0 As System.Windows.Forms.Label
    Private WithEvents _lblHead_0 As System.Windows.Forms.Label
    Private WithEvents _lblInfo1_0 As System.Windows.Forms.Label
    Private WithEvents _lblTitle_0 As System.Windows.Forms.Label
    Private WithEvents picScrollData As System.Windows.Forms.Panel
    Private WithEvents picScrollBase As System.Windows.Forms.Panel
    Private WithEvents cmdOK As System.Windows.Forms.Button
    ''' <summary>
    ''' Control-array wrappers. Each handler recovers the element's index from eventSender through
    ''' GetIndex.
    ''' </summary>
    Private WithEvents cboList As VB6.ComboBoxArray
    Private WithEvents cboText As VB6.ComboBoxArray
    Private WithEvents chk As VB6.CheckBoxArray
    Private WithEvents cmd As VB6.ButtonArray
    Private WithEvents lbl As VB6.LabelArray
    Private WithEvents lblFraTitle As VB6.LabelArray
    Private WithEvents lblHead As VB6.LabelArray
    Private WithEvents lblHip As VB6.LabelArray
    Private WithEvents lblInfo1 As VB6.LabelArray
    Private WithEvents lblTitle As VB6.LabelArray
    Private WithEvents lst As VB6.ListBoxArray
    Private WithEvents txt As VB6.TextBoxArray
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' The globals are reset before loading so that values from an earlier spec do not carry into
    ''' this one; properties are then either rebuilt from sHistory or applied from vArgv.
    ''' </summary>
    Public Sub ShowSpecial(ByRef sSpeCode As String, ByRef sValCode As String, ByRef sParentCode As String, ByRef sHistory As String, ByRef vArgv As Object, ByRef bMakeVals As Boolean)
        On Error GoTo ErrHandler
        Dim nProp As genmProperty
        Dim c As Short

        gsProcName = "formSpe.ShowSpecial"

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        gsSpeCode = sSpeCode
        gsValCode = sValCode
        gsNewValCode = ""
        gsParentCode = sParentCode
        gsHistory = ""
        ' -2 is the same value that cmdCancel_Click assigns.
        gnResult = -2
        gbMakeVals = bMakeVals
        gsCoeffi = ""
        mbUsedHarborLevel = False
        ' Starts at -1 and is incremented once per mcCtr row, so after the loop it holds the last
        ' row index; lblTitle_Click scans rows 1 to mnAlready.
        mnAlready = -1
        mbResizeFinish = False
        mbEventPass = False

        ' Paired with ResumeLayout on both the normal exit and the error path, so the form is
        ' never left with layout suspended.
        Me.SuspendLayout()
        LoadCtr(gsSpeCode)
        LoadControl()

        If Len(sHistory) <> 0 Then
            SetHistory(sHistory)
            RefreshRank(sHistory)
        Else
            ' After this loop c equals UBound(vArgv)+1, so the next loop blanks only the remaining
            ' slots. For example, with bounds 2 and 5, slots 0–2 are copied and 3–5 are cleared.
            ' vArgv must not be longer than mvArgv, or the copy jumps to ErrHandler.
            For c = 0 To UBound(vArgv)
                mvArgv(c) = vArgv(c)
            Next c
            For c = c To UBound(mvArgv)
                mvArgv(c) = ""
            Next c
            For c = 0 To mcCtr.GetUpperBound(0)
                mnAlready = mnAlready + 1
                ' Rows whose type code is 12 or 13 still count toward mnAlready but get no
                ' properties applied.
                If mcCtr(c, 1)(0) <> CStr(12) And mcCtr(c, 1)(0) <> CStr(13) Then
                    ' Properties eType through eUnitQty are applied in the sequence mapped by
                    ' gePropertyOrder, not in enum order.
                    For nProp = mdlSpe.genmProperty.eType To mdlSpe.genmProperty.eUnitQty
                        SetCtrProp(c, gePropertyOrder(nProp))
                    Next nProp
                End If
            Next c
        End If

        ResizeMe()
        ' The flag is raised only after ResizeMe has laid out the controls, and DPI scaling then
        ' runs on the finished layout.
        mbResizeFinish = True
        ResizeControlDpiAuto(CType(Me, Form))
        ' An empty message clears the progress display.
        gClsSpe.G_ProgressProc(gsSpeCode, "")

        Me.ResumeLayout()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Exit Sub

ErrHandler:

        Me.ResumeLayout()
        Call G_SpeError()

    End Sub

    ''' <summary>
    ''' Hides instead of closing, so the form instance and the result code stay readable by the
    ''' caller.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        gnResult = -2
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Returns a tab-separated list of sSpeCode (omitted when it is this form's own code) followed
    ''' by all its descendants. With own code A, children B and C of A, and D a child of B, the
    ''' result for A is B, tab, D, tab, C.
    ''' </summary>
    Function GetChildSpeCode(ByRef sSpeCode As String) As String
        GetChildSpeCode = ""
        Dim c As Short
        gsProcName = "formSpe.GetChildSpeCode(" & sSpeCode & ")"
        If sSpeCode <> gsSpeCode Then
            GetChildSpeCode = sSpeCode
        End If
        For c = 1 To gnSpeCount
            If sSpeCode = frmSpecials(c).gsParentCode Then
                ' A nonzero length acts as True, so tabs appear only between entries.
                If Len(GetChildSpeCode) Then
                    GetChildSpeCode = GetChildSpeCode & vbTab
                End If
                GetChildSpeCode = GetChildSpeCode & GetChildSpeCode(frmSpecials(c).gsSpeCode)
            End If
        Next c
    End Function

    ''' <summary>
    ''' Runs the same load as ShowSpecial without user input: arguments blank, gnHarborLevel 1,
    ''' gbMakeVals True, gnResult 0. It then records the resulting history and closes.
    ''' </summary>
    Sub MakeDefaultHistory(ByRef sSpeCode As String, ByRef sValCode As String)
        Dim nProp As genmProperty
        Dim c As Short
        gsProcName = "formSpe.MakeDefaultHistory(" & sSpeCode & ")"
        
        gnHarborLevel = 1

        gsSpeCode = sSpeCode
        gsNewValCode = sValCode
        gsValCode = sValCode
        gbMakeVals = True
        gsParentCode = ""
        gnResult = 0
        mbUsedHarborLevel = False
        gsCoeffi = ""
        mnAlready = -1
        mbResizeFinish = False
        mbEventPass = False

        LoadCtr(gsSpeCode)
        LoadControl()

        For c = 0 To UBound(mvArgv)
            mvArgv(c) = ""
        Next c

        ' UBound without a dimension gives the first dimension, the same as GetUpperBound(0) in
        ' ShowSpecial.
        For c = 0 To UBound(mcCtr)
            mnAlready = mnAlready + 1
            If mcCtr(c, 1)(0) <> CStr(12) And mcCtr(c, 1)(0) <> CStr(13) Then
                For nProp = mdlSpe.genmProperty.eType To mdlSpe.genmProperty.eUnitQty
                    SetCtrProp(c, gePropertyOrder(nProp))
                Next nProp
            End If
        Next c

        ' Taken after every row's properties are set, so the history reflects default values.
        gsHistory = GetHistoryMine()
        OutputHistoryVal()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads row 0 at column Index+32; Index 0 reads column 32.
    ''' </summary>
    Public Function GetPropAns(ByRef Index As Short) As Object
        gsProcName = "formSpe.GetPropAns"
        Return mcCtr(0, Index + 32).TrueValue
    End Function

    ''' <summary>
    ''' The combo's Tag holds its mcCtr row. When column 8 is true, column 9 is rounded according to
    ''' column 7, and any mismatch is written back to both the data and the text.
    ''' </summary>
    Private Sub cboText_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cboText.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim c As Short
        Dim Index As Short = cboText.GetIndex(eventSender)
        gsProcName = "formSpe.cboText_Validate"

        Dim i As Short
        Dim sTemp As String

        i = CType(cboText(Index).Tag, Short)
        If GetToBln(mcCtr(i, 8).TrueValue) Then
            sTemp = mcCtr(i, 9).TrueValue
            sTemp = ProcRoundValue(sTemp, mcCtr(i, 7).TrueValue)
            If cboText(Index).Text <> sTemp Then
                ' Every RealValue slot from 0 through Count receives the same rounded value.
                For c = 0 To mcCtr(i, 9).Count
                    mcCtr(i, 9).RealValue(c) = sTemp
                Next c
                cboText(Index).Text = sTemp
            End If
        End If
        ' Cancel is written back unchanged, so this check never blocks a focus change.
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Shows Major.Minor.Revision (Build is not included) and the application directory, with a
    ''' trailing backslash added if missing.
    ''' </summary>
    Private Sub cmdVersion_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVersion.Click
        Dim sPath As String
        Dim sMsg As String

        sPath = My.Application.Info.DirectoryPath
        If VB.Right(sPath, 1) <> "\" Then
            sPath = sPath & "\"
        End If
        sMsg = "バージョン = " & My.Application.Info.Version.Major & "." & _
         My.Application.Info.Version.Minor & "." & _
         My.Application.Info.Version.Revision & vbCrLf & vbCrLf
        sMsg = sMsg & "パス = " & sPath
        MsgBox(sMsg, MsgBoxStyle.Information, "バージョン情報")
    End Sub
    Private Sub lblFraTitle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblFraTitle.Click
        Dim Index As Short = lblFraTitle.GetIndex(eventSender)
        ' The frame's Tag holds its mcCtr row; column 18 is the info number, and an empty value
        ' means no viewer is opened.
        Dim c0 As Short = fra(Index).Tag
        Dim cNo As String
        cNo = mcCtr(c0, 18).TrueValue
        Dim sTitle As String
        sTitle = lblFraTitle(Index).Text

        If Len(cNo) Then
            ' gbOnceInfo2 guards a one-time setup of classInfo: InfoDir points to the Info2 folder
            ' beside the value database and TempDir to Help under the application directory.
            If gbOnceInfo2 = False Then
                gClsSpe.G_ProgressProc(gsSpeCode, "Info2を表示するためのActiveX.exeをロード中...")
                gclsInfo = New classInfo
                gclsInfo.InfoDir = GetFilePath(gsDbValPath) & "Info2\"
                Dim sTempPath As String
                sTempPath = My.Application.Info.DirectoryPath
                If sTempPath.Length > 0 AndAlso sTempPath.Substring(sTempPath.Length - 1, 1) <> "\" Then
                    sTempPath = sTempPath & "\"
                End If
                gclsInfo.TempDir = sTempPath & "Help\"
                gClsSpe.G_ProgressProc(gsSpeCode, "")
                gbOnceInfo2 = True
            End If
            gclsInfo.ShowForm(cNo, sTitle)
        End If
    End Sub

    ''' <summary>
    ''' Maps the label index to an mcCtr row by counting rows from 1. Type-2 rows are counted in ct2
    ''' and added as an offset. For Index 2 with rows 1, 2 and 3 of types 5, 2 and 5, the loop stops
    ''' at row 3 with ct2 = 1, giving c0 = 3.
    ''' </summary>
    Private Sub lblTitle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTitle.Click
        Dim Index As Short = lblTitle.GetIndex(eventSender)
        Dim c, ct1, ct2 As Short
        Dim c0 As Short
        Dim cNo As String
        Dim sTitle As String
        ' Errors are shown in a message box and cleared, unlike ShowSpecial, which routes them to
        ' G_SpeError.
        On Error GoTo ErrHandler

        For c = 1 To mnAlready
            If mcCtr(c, 1)(0) = CStr(2) Then
                ct2 = ct2 + 1
            Else
                ct1 = ct1 + 1
            End If
            If ct1 >= Index Then
                Exit For
            End If
        Next c
        c0 = ct2 + Index



        cNo = mcCtr(c0, 18).TrueValue
        sTitle = lblTitle(Index).Text
        If Len(cNo) Then
            If gbOnceInfo2 = False Then
                gClsSpe.G_ProgressProc(gsSpeCode, "Info2を表示するためのActiveX.exeをロード中...")
                gclsInfo = New classInfo
                gclsInfo.InfoDir = GetFilePath(gsDbValPath) & "Info2\"
                Dim sTempPath As String
                sTempPath = My.Application.Info.DirectoryPath
                If sTempPath.Length > 0 AndAlso sTempPath.Substring(sTempPath.Length - 1, 1) <> "\" Then
                    sTempPath = sTempPath & "\"
                End If
                gclsInfo.TempDir = sTempPath & "Help\"
                gClsSpe.G_ProgressProc(gsSpeCode, "")
                gbOnceInfo2 = True
            End If
            gclsInfo.ShowForm(cNo, sTitle)
        End If
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        Err.Clear()
    End Sub


    ''' <summary>
    ''' 「テキストボックスにフォーカスが移った場合」
    ''' </summary>
    Private Sub txt_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt.Enter
        ' Errors, including a sender that is not a TextBox, are ignored.
        On Error Resume Next

        'テキストボックスを取得
        Dim txtBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)

        'テキストボックスの内容をすべて選択する
        txtBox.SelectAll()

        ' Marks that focus just arrived so that the next mouse click, which would place the caret
        ' and drop the selection, selects all again once.
        mbTextBoxEnter = True
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' クリックされた場合
    ''' </summary>
    Private Sub txt_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txt.MouseClick
        On Error Resume Next

        'テキストボックスを取得
        Dim txtBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)

        'フラグが立っていたら…
        If mbTextBoxEnter = True Then
            'テキストボックスの内容をすべて選択する
            txtBox.SelectAll()

            'テキストボックス内にフォーカスが移った際に一度だけ
            'クリック時の処理を行い、フラグを下ろす
            mbTextBoxEnter = False
        End If
        ' Once the flag has been lowered, later clicks in the same box place the caret normally
        ' until focus re-enters.
        If Err.Number Then Err.Clear()
    End Sub

End Class

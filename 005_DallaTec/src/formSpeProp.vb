' Enables or disables a group box along with its recognised child input controls and their linked
' companion controls, and sorts a grid's rows. ProcFrameEnabled sets the frame first. It then
' takes each child's control number from its Tag, looks up the stored enabled flag and the linked
' controls, and applies the state to them. SortGridCri reorders the rows with a selection sort
' driven by GetCompareRow. All three routines run under On Error Resume Next, so a failing
' statement is skipped instead of stopping the routine.
Partial Friend Class formSpe
    Inherits System.Windows.Forms.Form

#Region "コントロール配列"
#End Region


#Region "Option-Frame有効(変更)イベント発生時処理"
    '/**************************************************************
    '* Sub Name       : ProcFrameEnabled
    '* Description    : Option-Frame有効(変更)イベント処理
    '*                : 
    '* Arguments      : fra    [IN]   target Frame Object
    '*                : bEnabled    変更する有効値
    '* Returns        : 
    '* Create         : 2003.12.15(Mon)
    '* 
    '***************************************************************
    Private Sub ProcFrameEnabled(ByRef fra As GroupBox, ByRef bEnabled As Boolean)
        ' Any failure, such as a non-numeric Tag or a linked control that cannot be set, is
        ' skipped and execution continues with the next statement.
        On Error Resume Next


        Dim obj As Control
        Dim sName As String
        Dim bActEnabled As Boolean
        Dim iCtrNo As Short
        Dim vBuf As Object

        '「枠」自身を有効化
        fra.Enabled = bEnabled

        '子要素を有効化
        For Each obj In fra.Controls
            '「枠」自身は飛ばす
            If obj Is picScrollBase Or obj Is picScrollData Or obj Is fra Then
                GoTo OBJ_CONTINUE
            End If
            If (obj.Parent Is fra) Then
                sName = GetControlName(obj.Name)
                Select Case sName
                    Case "cboList", "cboText", "lbl", "chk", "txt", "gridCri", "lst", "userOpt"
                        ' The child's Tag holds its control number, which indexes the mcCtr table
                        ' and the linked-control lookups below.
                        iCtrNo = obj.Tag

                        ' Enabling the frame does not force every child on: each child takes the
                        ' stored flag in column 19 of its mcCtr row. Disabling turns every
                        ' matching child off.
                        If bEnabled = True Then
                            bActEnabled = GetToBln(mcCtr(iCtrNo, 19).TrueValue)
                        Else
                            bActEnabled = False
                        End If

                        obj.Enabled = bActEnabled

                        ' Grids also get colours that match their new state.
                        If TypeOf obj Is C1.Win.C1FlexGrid.C1FlexGrid Then
                            SetGridEnabledColor(obj, bActEnabled)
                        End If

                        '連動するコントロールも有効にする
                        vBuf = GetCtrNo2Object(iCtrNo, genmProperty.eHead)
                        ' The head, title, hip and Info1 controls tied to the same control number
                        ' follow the child's state.
                        vBuf.Enabled = bActEnabled
                        vBuf = GetCtrNo2Object(iCtrNo, genmProperty.eTitle)
                        vBuf.Enabled = bActEnabled
                        vBuf = GetCtrNo2Object(iCtrNo, genmProperty.eHip)
                        vBuf.Enabled = bActEnabled
                        vBuf = GetCtrNo2Object(iCtrNo, genmProperty.eInfo1)
                        vBuf.Enabled = bActEnabled

                        If bEnabled Then
                            'Info2,3...で設定する額用の有効、無効を引き継ぐ
                            RefreshCtr(iCtrNo, genmProperty.eEnabled)
                        End If

                End Select
            End If
OBJ_CONTINUE:
        Next

        ' Clears any error left by skipped steps so it does not reach the caller through Err.
        If Err.Number Then Err.Clear()
    End Sub
#End Region

#Region "G(Grid)表の並び順を変更する"
    '/**************************************************************
    '* Sub Name       : SortGridCri
    '* Description    : G(Grid)表の並び順を変更する。
    '* Arguments      : gridTarget    : コントロール指定
    '* Returns        : 
    '* Create         : 2003.12.23(Tue)
    '* 
    '***************************************************************
    Private Sub SortGridCri(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next
        Dim i As Integer, j As Integer, minIndex As Integer

        With gridTarget
            ' Each pass finds, among rows i onward, the row that belongs first and moves it to
            ' position i. Fixed header rows are never touched.
            For i = .Rows.Fixed To .Rows.Count - 2
                minIndex = i
                For j = i + 1 To .Rows.Count - 1
                    ' A result of -1 means row j belongs ahead of the current candidate.
                    If GetCompareRow(gridTarget, minIndex, j) = -1 Then
                        minIndex = j
                    End If
                Next j
                .Rows(minIndex).Move(i)
            Next i
        End With
        If Err.Number Then Err.Clear()
    End Sub
#End Region

#Region "GridTarget 行比較処理"
    '/**************************************************************
    '* Sub Name       : GetCompareRow
    '* Description    : GridTarget 行比較処理
    '* Arguments      : obj    : コントロール指定
    '* Returns        : 
    '* Create         : 2003.12.23(Tue)
    '* 
    '***************************************************************
    Private Function GetCompareRow(ByVal obj As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRow1 As Integer, ByVal lRow2 As Integer) As Short
        On Error Resume Next

        Dim lCode As Integer
        Dim lIndex As Integer
        With obj
            ' Columns are looked up by key, so the grid needs columns keyed INDEX and CODE.
            lIndex = obj.Cols("INDEX").Index
            lCode = obj.Cols("CODE").Index

            ' Rows whose CODE is exactly 14 characters sort before all others. For example, a
            ' 14-character code goes ahead of "ABC" whatever their INDEX values.
            If Len(.Item(lRow1, lCode)) = 14 And Len(.Item(lRow2, lCode)) <> 14 Then
                GetCompareRow = 1
                Exit Function
            End If
            If Len(.Item(lRow1, lCode)) <> 14 And Len(.Item(lRow2, lCode)) = 14 Then
                GetCompareRow = -1
                Exit Function
            End If

            'Index比較
            If .Item(lRow1, lIndex) < .Item(lRow2, lIndex) Then
                GetCompareRow = 1
                Exit Function
            ElseIf .Item(lRow1, lIndex) > .Item(lRow2, lIndex) Then
                GetCompareRow = -1
                Exit Function
            End If

            'コード比較
            If .Item(lRow1, lCode) < .Item(lRow2, lCode) Then
                GetCompareRow = 1
                Exit Function
            ElseIf .Item(lRow1, lCode) > .Item(lRow2, lCode) Then
                GetCompareRow = -1
                Exit Function
            End If
        End With

        ' When both keys are equal the function returns its default of 0, so the sort keeps the
        ' current candidate.
        If Err.Number Then Err.Clear()
    End Function
#End Region

End Class

Option Strict Off
Option Explicit On

''' <summary>
''' 特殊処理用帳票の見出しを手動で設定する画面。ShowMethod0 は指定帳票の gdtHead の行を表に出し、
''' 名称・規格・単位・数量をその場で直させる(閉じるまで戻らない)。
''' </summary>
Friend Class frmSpecial
    Inherits Form

    Private WithEvents grdHead As New DataGridView
    Private WithEvents cmdOK As New Button

    Public Sub New()
        Me.Text = "見出しの設定"
        Me.ClientSize = New Size(640, 420)
        Me.StartPosition = FormStartPosition.CenterScreen
        cmdOK.Text = "OK"
        ' Setting DialogResult lets the button close the modal dialog without a click handler.
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.Dock = DockStyle.Bottom
        grdHead.Dock = DockStyle.Fill
        grdHead.AllowUserToAddRows = False
        grdHead.AllowUserToDeleteRows = False
        Me.Controls.Add(grdHead)
        Me.Controls.Add(cmdOK)
        Me.AcceptButton = cmdOK
    End Sub

    ''' <summary>国土交通省単価契約: eTargetReport の行を ReportNo, LineNo 順に出して直させる</summary>
    Friend Sub ShowMethod0(ByVal eTargetReport As clsPdfDef.menmReport)
        ' The view shows only gdtHead rows whose ReportId equals the enum's number, ordered by
        ' ReportNo then LineNo, and edits in the grid write straight into those rows.
        Dim dv As New DataView(gdtHead, "ReportId=" & CInt(eTargetReport), "ReportNo,LineNo", DataViewRowState.CurrentRows)

        grdHead.AutoGenerateColumns = False
        Dim sCol() As String = {"ReportNo", "LineNo", "hName", "hStand", "hUnit", "Quantity1"}
        Dim sHeader() As String = {"番号", "行", "名称", "規格", "単位", "数量"}
        For i As Integer = 0 To UBound(sCol)
            ' Only the first two columns, ReportNo and LineNo, are read-only, so they identify
            ' each row while the other four can be edited.
            grdHead.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = sCol(i), .HeaderText = sHeader(i), .ReadOnly = (i < 2)})
        Next
        grdHead.DataSource = dv
        Me.ShowDialog()
        ' EndEdit commits a cell still being edited when the dialog closed, so its last typed
        ' value reaches the row.
        grdHead.EndEdit()
    End Sub

End Class

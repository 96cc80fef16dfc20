' 起動: My.Application の主フォームを既定のインスタンス My.Forms.frmHead にする（MdlExpCalc などは frmHead. でグリッドを読む）
Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.prjMinPrice.My.Forms.frmHead
        End Sub
    End Class
End Namespace

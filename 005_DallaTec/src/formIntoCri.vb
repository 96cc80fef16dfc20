' Partial Windows Forms form that keeps search-argument fields and a guidance flag, and frees its
' designer component container when disposed.
Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class formIntoCri
	Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Dim mnFindStop As Short

    ' 検索引数
    Private msCriDetail As String
    Private msCode As String
    Private msUnit As String

    ' 案内中は条件を入れない
    Private mbLoadingNotShowCri As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose call, and only when the container
        ' exists.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form always gets the call, even when Disposing is False.
        MyBase.Dispose(Disposing)
    End Sub
End Class

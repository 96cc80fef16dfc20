Imports C1.Win.C1FlexGrid

''' <summary>画面の部品を探し、利用者と同じ操作をする（パッケージ・植栽・単価ウィンドウのテストで使う）。</summary>
Friend Module Ui

    ''' <summary>表示中の型 T のフォーム。</summary>
    Function Shown(Of T As Form)() As T
        ' Hidden forms are skipped. When no matching form is shown the result is Nothing, which
        ' the Wait conditions rely on.
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>c の中の型 T の部品（画面の上から順）。</summary>
    Function All(Of T As Control)(ByVal c As Control) As List(Of T)
        ' Controls are collected at every nesting depth, then sorted by their top edge on screen.
        ' Controls with equal tops keep the order of the depth-first walk.
        Dim found As New List(Of T)
        For Each child As Control In c.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(All(Of T)(child))
        Next
        Return found.OrderBy(Function(x) x.PointToScreen(Point.Empty).Y).ToList()
    End Function

    Function Find(Of T As Control)(ByVal frm As Control, ByVal sName As String) As T
        ' The search reaches nested controls. First throws when the name is missing, and CType
        ' throws when the type differs.
        Return CType(frm.Controls.Find(sName, True).First(), T)
    End Function

    ''' <summary>グリッドの行をマウスで選んでダブルクリックする（左から 1/3 の列の上で）。</summary>
    Sub DoubleClick(ByVal grid As C1FlexGrid, ByVal nRow As Integer)
        Dim x As Integer = grid.ClientSize.Width \ 3
        ' The pointer moves down one pixel at a time until the grid reports the wanted row under
        ' it, then press, release and double-click are sent there. A row that is never reached
        ' throws.
        For y As Integer = 0 To grid.ClientSize.Height
            Invoke(grid, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
            If grid.MouseRow = nRow Then
                Invoke(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
                Invoke(grid, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
                Invoke(grid, "OnDoubleClick", EventArgs.Empty)
                Return
            End If
        Next
        Throw New Exception("行 " & nRow & " が見えない")
    End Sub

    ''' <summary>キーを押す（KeyDown だけ。Ctrl+C などのショートカット）。</summary>
    Sub KeyDown(ByVal c As Control, ByVal keys As Keys)
        Invoke(c, "OnKeyDown", New KeyEventArgs(keys))
    End Sub

    Private Sub Invoke(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        ' The method is looked up by the exact type of e, so the arguments must match its
        ' parameter; calling it raises the event without real input.
        c.GetType().GetMethod(sMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

End Module

''' <summary>
''' Shows the form as a modal dialog or, when hidden, only marks its result OK; both members ignore
''' runtime errors and clear Err before returning.
''' </summary>
Friend Class DlgExpRate
	Inherits System.Windows.Forms.Form
'====================================================================================
'   機能        : 経費率画面
'====================================================================================

	Public WriteOnly Property CheckNeedSave() As Boolean
		Set(ByVal Value As Boolean)
			
			On Error Resume Next
			
			Dim vValue As Object = Value
			
			If Err.Number Then
				Err.Clear()
			End If
			
		End Set
	End Property
	
	
	Public Sub LoadForm(ByVal eExpKind As mdlMe.genumExpDisp, ByVal nLoadType As Short, ByVal bVisible As Boolean)
		
		On Error Resume Next
		
		Dim vType, vVisible As Object
		Dim vKind As Object = eExpKind
		vVisible = bVisible
		vType = -1
		vType = nLoadType
		If bVisible Then
			' ShowDialog blocks until the user closes the form, so LoadForm returns only after
			' that.
			Me.ShowDialog()
		Else
			' A hidden load never displays the form but still reports OK through DialogResult.
			Me.DialogResult = System.Windows.Forms.DialogResult.OK
		End If
		If Err.Number Then
			Err.Clear()
		End If
		
	End Sub
End Class

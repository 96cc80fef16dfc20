' Stand-in for the control arrays of Microsoft.VisualBasic.Compatibility.VB6 (LabelArray, ButtonArray,
' CheckBoxArray, ComboBoxArray, ListBoxArray, TextBoxArray, PanelArray, RadioButtonArray): controls
' held by the index the designer gives them, the events of each raised through the array with the
' control as sender, and Load(Index) cloning the lowest element onto its parent as VB6 does.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

	Public MustInherit Class BaseControlArray(Of T As {Control, New})
		Inherits Component
		Implements ISupportInitialize

		' Load が元の要素から写すプロパティ（この順に設定する）
		Private Shared ReadOnly CopyNames() As String = {"AutoSize", "Font", "BackColor", "ForeColor", "BorderStyle", "Cursor", "RightToLeft", "ImeMode",
			"AcceptsReturn", "MaxLength", "DropDownStyle", "ItemHeight", "UseMnemonic", "UseVisualStyleBackColor", "TextAlign", "Text", "Enabled", "Size", "Location"}

		Private ReadOnly mItems As New SortedList(Of Short, T)
		Private ReadOnly mIndex As New Dictionary(Of T, Short)

		Protected Sub New(ByVal Container As IContainer)
			If Container IsNot Nothing Then Container.Add(Me)
		End Sub

		' 要素に加わったコントロールのイベントを配列のイベントへつなぐ
		Protected MustOverride Sub HookUpControl(ByVal o As T)

		Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
			mItems(Index) = o
			mIndex(o) = Index
			HookUpControl(o)
		End Sub

		Public Function GetIndex(ByVal o As T) As Short
			Return mIndex(o)
		End Function

		Default Public ReadOnly Property Item(ByVal Index As Short) As T
			Get
				Return mItems(Index)
			End Get
		End Property

		Public Function UBound() As Short
			Return If(mItems.Count = 0, CShort(-1), mItems.Keys(mItems.Count - 1))
		End Function

		' VB6 の Load：最小の要素を写した新しいコントロールを、非表示で同じ親に置く
		Public Sub Load(ByVal Index As Short)
			If mItems.ContainsKey(Index) Then Throw New InvalidOperationException("Object already loaded: " & Index)
			Dim src As T = mItems.Values(0)
			Dim o As New T
			For Each sName As String In CopyNames
				Dim p As PropertyInfo = FindProperty(sName)
				If p IsNot Nothing AndAlso p.CanRead AndAlso p.CanWrite Then p.SetValue(o, p.GetValue(src, Nothing), Nothing)
			Next
			o.Visible = False
			SetIndex(o, Index)
			If src.Parent IsNot Nothing Then src.Parent.Controls.Add(o)
		End Sub

		' 派生側で隠されたプロパティもあるので、いちばん派生した宣言を使う
		Private Shared Function FindProperty(ByVal sName As String) As PropertyInfo
			Dim t As Type = GetType(T)
			Do While t IsNot Nothing
				Dim p As PropertyInfo = t.GetProperty(sName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
				If p IsNot Nothing Then Return p
				t = t.BaseType
			Loop
			Return Nothing
		End Function

		Public Sub BeginInit() Implements ISupportInitialize.BeginInit
		End Sub

		Public Sub EndInit() Implements ISupportInitialize.EndInit
		End Sub

	End Class

	''' <summary>
	''' Each array here forwards only the events it declares, each raised with the element as
	''' sender. The library's arrays of the same names carry the other events of their control as
	''' well. A form that handles an event not declared here therefore has nothing to attach to in
	''' this stub.
	''' </summary>
	Public Class LabelArray
		Inherits BaseControlArray(Of Label)
		Public Event Click As EventHandler
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		Protected Overrides Sub HookUpControl(ByVal o As Label)
			AddHandler o.Click, Sub(s, e) RaiseEvent Click(s, e)
		End Sub
	End Class

	Public Class ButtonArray
		Inherits BaseControlArray(Of Button)
		Public Event Click As EventHandler
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		Protected Overrides Sub HookUpControl(ByVal o As Button)
			AddHandler o.Click, Sub(s, e) RaiseEvent Click(s, e)
		End Sub
	End Class

	Public Class CheckBoxArray
		Inherits BaseControlArray(Of CheckBox)
		Public Event CheckStateChanged As EventHandler
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		Protected Overrides Sub HookUpControl(ByVal o As CheckBox)
			' Mono の CheckBox は Checked の設定では CheckStateChanged を起こさない。ThreeState を使わない
			' 限り二つは同時に変わるので、どちらの設定でも起きる CheckedChanged から起こす
			AddHandler o.CheckedChanged, Sub(s, e) RaiseEvent CheckStateChanged(s, e)
		End Sub
	End Class

	Public Class ComboBoxArray
		Inherits BaseControlArray(Of ComboBox)
		Public Event KeyPress As KeyPressEventHandler
		Public Event SelectedIndexChanged As EventHandler
		Public Event TextChanged As EventHandler
		Public Event Validating As CancelEventHandler
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		Protected Overrides Sub HookUpControl(ByVal o As ComboBox)
			AddHandler o.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
			AddHandler o.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(s, e)
			AddHandler o.TextChanged, Sub(s, e) RaiseEvent TextChanged(s, e)
			AddHandler o.Validating, Sub(s, e) RaiseEvent Validating(s, e)
		End Sub
	End Class

	Public Class ListBoxArray
		Inherits BaseControlArray(Of ListBox)
		Public Event SelectedIndexChanged As EventHandler
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		Protected Overrides Sub HookUpControl(ByVal o As ListBox)
			AddHandler o.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(s, e)
		End Sub
	End Class

	Public Class TextBoxArray
		Inherits BaseControlArray(Of TextBox)
		Public Event Enter As EventHandler
		Public Event KeyPress As KeyPressEventHandler
		Public Event MouseClick As MouseEventHandler
		Public Event TextChanged As EventHandler
		Public Event Validating As CancelEventHandler
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		Protected Overrides Sub HookUpControl(ByVal o As TextBox)
			AddHandler o.Enter, Sub(s, e) RaiseEvent Enter(s, e)
			AddHandler o.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
			AddHandler o.MouseClick, Sub(s, e) RaiseEvent MouseClick(s, e)
			AddHandler o.TextChanged, Sub(s, e) RaiseEvent TextChanged(s, e)
			AddHandler o.Validating, Sub(s, e) RaiseEvent Validating(s, e)
		End Sub
	End Class

	Public Class PanelArray
		Inherits BaseControlArray(Of Panel)
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		''' <summary>
		''' No Panel event is forwarded in this stub, unlike the library's PanelArray, which raises
		''' the events of its panels.
		''' </summary>
		Protected Overrides Sub HookUpControl(ByVal o As Panel)
		End Sub
	End Class

	Public Class RadioButtonArray
		Inherits BaseControlArray(Of RadioButton)
		Public Event CheckedChanged As EventHandler
		Public Sub New(ByVal Container As IContainer)
			MyBase.New(Container)
		End Sub
		Protected Overrides Sub HookUpControl(ByVal o As RadioButton)
			AddHandler o.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(s, e)
		End Sub
	End Class

End Namespace

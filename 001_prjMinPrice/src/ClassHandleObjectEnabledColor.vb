' Records the original colours of form controls and later greys them out or restores them when
' their enabled state changes. Init (or the constructor followed by Init) fills two parallel
' tables, one of name keys and one of colours. SetEnabledChild walks a form's controls and picks
' the controls that belong to a given container. It passes each one to SetEnabledControl or
' SetEnabledGrid by the kind GetObjectType reports. Those two methods read the saved colours back
' through LoadColorProperty or LoadGridColorProperty, so Init must run before enabling for the
' original colours to return.
Option Strict Off
Option Explicit On

''' <summary>
''' Column i of mcolorObjectColorProperty holds the colours for the key in msObjectName(i), so both
''' arrays are always grown together and share one index.
''' </summary>
Friend Class ClassHandleObjectEnabledColor
	
	''' <summary>
	''' Kinds returned by GetObjectType; meDoNothing marks controls whose enabled state and colours
	''' are left alone.
	''' </summary>
	Private Enum menumObjectType
		meTypeCheckBox
		meTypeCombo
		meTypeFrame
		meTypeLabel
		meTypeText
		meTypeVSGrid
		meTypeImageList
		meTypeCommandButton
		meTypeOption
		meTypeDTPicker
		meTypeUpDown
		meTypeTreeView
		meTypeLabelA
		meTypeListBox
        meTypeNumericUpDown
        meDoNothing
	End Enum
	
	''' <summary>
	''' Row indexes into the colour table; meObjectColorPropertyEnd is 13, so rows 0 to 12 hold the
	''' 13 stored properties.
	''' </summary>
	Private Enum menumObjectColorProperty
		meBackColor
		meBackColorBkg
		meBackColorFixed
		meBackColorSel
		meBackColorAlternate
		meBackColorFrozen
		meForeColor
		meForeColorFixed
		meForeColorSel
		meGridColor
		meGridColorFixed
		meTextStyle
		meTextStyleFixed
		meObjectColorPropertyEnd
	End Enum
	
	' 名前 <formname.objectname>
	Private msObjectName() As String
	' objectColorProperty
	Private mcolorObjectColorProperty(,) As Object
	
	''' <summary>
	''' Enables or disables every control whose Parent is ctrParent, searching from the form's
	''' top-level controls down through nested containers.
	''' </summary>
	Public Sub SetEnabledChild(ByRef frmTarget As System.Windows.Forms.Form, ByRef ctrParent As Object, ByVal bEnabled As Boolean)
		' Late-bound members such as Controls, Parent or Enabled may not exist on every object,
		' and errors here are skipped rather than raised.
		On Error Resume Next
		
		Dim bObjectProcessed As Boolean
		Dim objTarget As Object
		
		For	Each objTarget In frmTarget.Controls
			bObjectProcessed = False
			
			'個別に設定が必要なコントロール類をすべて検索する
			Select Case GetObjectType(objTarget)
				Case menumObjectType.meDoNothing
					
				Case Else
					' The container itself is skipped, and only its direct children are changed
					' here; deeper controls are reached through their own container.
					If Not (objTarget Is ctrParent) Then
						If objTarget.Parent Is ctrParent Then
							Select Case GetObjectType(objTarget)
								Case menumObjectType.meTypeFrame 
									' A GroupBox is handled by walking the whole form again with
									' the GroupBox as the parent, so its children are changed
									' before the box itself.
									SetEnabledChild(frmTarget, objTarget, bEnabled)
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
								' These kinds only have Enabled toggled, so their colours stay as
								' they are.
								Case menumObjectType.meTypeCheckBox, menumObjectType.meTypeCommandButton, menumObjectType.meTypeDTPicker, menumObjectType.meTypeUpDown, menumObjectType.meTypeTreeView
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
								Case menumObjectType.meTypeLabel 
									' Only labels drawn Flat or Standard are recoloured; other
									' labels are left unprocessed and fall through to the child
									' search below.
									If DirectCast(objTarget, System.Windows.Forms.Label).FlatStyle = System.Windows.Forms.FlatStyle.Flat Or DirectCast(objTarget, System.Windows.Forms.Label).FlatStyle = System.Windows.Forms.FlatStyle.Standard Then
										SetEnabledControl(objTarget, bEnabled)
										bObjectProcessed = True
									End If
								Case menumObjectType.meTypeCombo, menumObjectType.meTypeListBox, menumObjectType.meTypeNumericUpDown, menumObjectType.meTypeText, menumObjectType.meTypeOption 
									' SetEnabledControl sets Enabled itself; the next line sets it
									' again to the same value.
									SetEnabledControl(objTarget, bEnabled)
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
								Case menumObjectType.meTypeVSGrid 
									SetEnabledGrid(objTarget, bEnabled)
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
							End Select
						End If
					End If
			End Select
			
			' Controls not handled above but holding children, such as Panels (always
			' meDoNothing), are searched further.
			If (Not bObjectProcessed And objTarget.Controls.Count > 0) Then
				If (TypeOf objTarget Is System.Windows.Forms.Panel OrElse TypeOf objTarget Is System.Windows.Forms.TabControl) AndAlso objTarget.Parent Is ctrParent Then
					' A Panel or TabControl directly under ctrParent becomes the parent of its own children.
					Dim objContainer As Object = objTarget
					SetEnabledChildFindControls(objTarget, objContainer, bEnabled)
				Else
					' A container that is not directly under ctrParent keeps ctrParent as the
					' parent to match, so its deeper descendants are still compared against it.
					SetEnabledChildFindControls(objTarget, ctrParent, bEnabled)
				End If
			End If
		Next objTarget
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Same selection as SetEnabledChild, but it walks one control's Controls collection instead of
	''' the form's, and it has no error handler of its own, so an error here ends this call and
	''' resumes in the caller.
	''' </summary>
	Private Sub SetEnabledChildFindControls(ByRef objTarget As System.Object, ByRef ctrParent As Object, ByVal bEnabled As Boolean)
		' The ByRef parameter doubles as the loop variable, so each pass reassigns the caller's
		' variable to the current child.
		For	Each objTarget In objTarget.Controls
			Dim bObjectProcessed As Boolean = False
			
			'個別に設定が必要なコントロール類をすべて検索する
			Select Case GetObjectType(objTarget)
				Case menumObjectType.meDoNothing
					
				Case Else
					If Not (objTarget Is ctrParent) Then
						If objTarget.Parent Is ctrParent Then
							Select Case GetObjectType(objTarget)
								Case menumObjectType.meTypeFrame 
									' A copy is passed so that the recursive loop rebinds
									' objFrame, not objTarget, which is still needed on the next
									' line.
									Dim objFrame As Object = objTarget
									SetEnabledChildFindControls(objFrame, ctrParent, bEnabled)
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
								Case menumObjectType.meTypeCheckBox, menumObjectType.meTypeCommandButton, menumObjectType.meTypeDTPicker, menumObjectType.meTypeUpDown, menumObjectType.meTypeTreeView
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
								Case menumObjectType.meTypeLabel 
									If DirectCast(objTarget, System.Windows.Forms.Label).FlatStyle = System.Windows.Forms.FlatStyle.Flat Or DirectCast(objTarget, System.Windows.Forms.Label).FlatStyle = System.Windows.Forms.FlatStyle.Standard Then
										SetEnabledControl(objTarget, bEnabled)
										bObjectProcessed = True
									End If
								Case menumObjectType.meTypeCombo, menumObjectType.meTypeListBox, menumObjectType.meTypeNumericUpDown, menumObjectType.meTypeText, menumObjectType.meTypeOption 
									SetEnabledControl(objTarget, bEnabled)
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
								Case menumObjectType.meTypeVSGrid 
									SetEnabledGrid(objTarget, bEnabled)
									objTarget.Enabled = bEnabled
									bObjectProcessed = True
							End Select
						End If
					End If
			End Select
			
			' An unhandled control with children is searched further, exactly as in
			' SetEnabledChild.
			If (Not bObjectProcessed And objTarget.Controls.Count > 0) Then
				If (TypeOf objTarget Is System.Windows.Forms.Panel OrElse TypeOf objTarget Is System.Windows.Forms.TabControl) AndAlso objTarget.Parent Is ctrParent Then
					' A Panel or TabControl directly under ctrParent becomes the parent of its own children.
					Dim objContainer As Object = objTarget
					SetEnabledChildFindControls(objTarget, objContainer, bEnabled)
				Else
					SetEnabledChildFindControls(objTarget, ctrParent, bEnabled)
				End If
			End If
		Next objTarget
	End Sub
	
	''' <summary>
	''' Enabling restores the colours Init saved, or system Control colours when none were saved;
	''' disabling always applies Control background and GrayText foreground.
	''' </summary>
	Public Sub SetEnabledControl(ByRef objTarget As Object, ByVal bEnabled As Boolean)
		On Error Resume Next
		
		Dim bFlg As Boolean
		
		With objTarget
			If bEnabled = True Then
				Select Case GetObjectType(objTarget)
					Case menumObjectType.meTypeText, menumObjectType.meTypeCombo, menumObjectType.meTypeOption, menumObjectType.meTypeLabelA, menumObjectType.meTypeListBox, menumObjectType.meTypeNumericUpDown
						' LoadColorProperty returns True when it found and applied saved colours,
						' so bFlg is True only when the system defaults must be used instead.
						bFlg = Not LoadColorProperty(objTarget)
					Case menumObjectType.meTypeLabel
						bFlg = Not LoadColorProperty(objTarget)
					' CheckBoxes and other types without saved colours always get
					' the system Control colours back.
					Case Else
						bFlg = True
				End Select
				If (bFlg = True) Then
					.BackColor = System.Drawing.SystemColors.Control
					.ForeColor = System.Drawing.SystemColors.ControlText
				End If
				.Enabled = True
			Else
				.BackColor = System.Drawing.SystemColors.Control
				.ForeColor = System.Drawing.SystemColors.GrayText
				.Enabled = False
			End If
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Colours the grid through its Styles rather than BackColor and ForeColor, restoring saved
	''' styles on enable and applying a grey, inset look on disable.
	''' </summary>
	Public Sub SetEnabledGrid(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal bEnabled As Boolean)
		On Error Resume Next
		
		With gridTarget
			' BeginUpdate and EndUpdate wrap the many style changes so the grid repaints once at
			' the end.
			.BeginUpdate()
			If bEnabled = True Then
				' When no saved entry exists, for example because the grid was disabled during
				' Init, fixed system colours are applied.
				If LoadGridColorProperty(gridTarget) = False Then
					.Styles.Normal.BackColor = System.Drawing.SystemColors.Window
					.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.Window
					.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
					.Styles.Highlight.BackColor = System.Drawing.SystemColors.Highlight
					.Styles.Alternate.BackColor = System.Drawing.SystemColors.Window
					.Styles.Frozen.BackColor = System.Drawing.SystemColors.Window
					.Styles.Normal.ForeColor = System.Drawing.SystemColors.WindowText
					.Styles.Fixed.ForeColor = System.Drawing.SystemColors.WindowText
					.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText
					.Styles.Normal.Border.Color = System.Drawing.SystemColors.Control
					.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Window
					.Styles.Normal.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
					.Styles.Fixed.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
				End If
				.Enabled = True
			Else
				.Styles.Normal.BackColor = System.Drawing.SystemColors.Control
				.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.Control
				.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
				.Styles.Highlight.BackColor = System.Drawing.SystemColors.Control
				.Styles.Alternate.BackColor = System.Drawing.SystemColors.Control
				.Styles.Frozen.BackColor = System.Drawing.SystemColors.Control
				.Styles.Normal.ForeColor = System.Drawing.SystemColors.GrayText
				.Styles.Fixed.ForeColor = System.Drawing.SystemColors.GrayText
				.Styles.Highlight.ForeColor = System.Drawing.SystemColors.GrayText
				.Styles.Normal.Border.Color = System.Drawing.SystemColors.Control
				.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Control
				' Inset text together with GrayText gives disabled cells a sunken grey appearance.
				.Styles.Normal.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Inset
				.Styles.Fixed.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Inset
				.Enabled = False
			End If
			.EndUpdate()
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Stores the 13 style values of an enabled grid under the key "FormName.GridName", overwriting
	''' an existing entry for the same key.
	''' </summary>
	Private Sub SaveGridColorProperty(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
		
		On Error Resume Next
		Dim i As Integer
		
		' A grid that is already disabled would record the grey styles, so it is not saved and
		' later falls back to the defaults.
		If gridTarget.Enabled = False Then
			Exit Sub
		End If
		
		Dim sName As String = gridTarget.FindForm.Name & "." & gridTarget.Name
		' Linear search; when nothing matches, the loop ends with i at UBound + 1, for example 3
		' when UBound is 2.
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = sName Then
				Exit For
			End If
		Next 
		If (i > UBound(msObjectName)) Then
			ReDim Preserve msObjectName(i)
			' ReDim Preserve can only resize the last dimension, which is why entries are the
			' second index; the example above grows both arrays to 4 entries.
			ReDim Preserve mcolorObjectColorProperty(menumObjectColorProperty.meObjectColorPropertyEnd - 1, i)
			msObjectName(i) = sName
		End If
		
		With gridTarget
			mcolorObjectColorProperty(menumObjectColorProperty.meBackColor, i) = .Styles.Normal.BackColor
			mcolorObjectColorProperty(menumObjectColorProperty.meBackColorBkg, i) = .Styles.EmptyArea.BackColor
			mcolorObjectColorProperty(menumObjectColorProperty.meBackColorFixed, i) = .Styles.Fixed.BackColor
			mcolorObjectColorProperty(menumObjectColorProperty.meBackColorSel, i) = .Styles.Highlight.BackColor
			mcolorObjectColorProperty(menumObjectColorProperty.meBackColorAlternate, i) = .Styles.Alternate.BackColor
			mcolorObjectColorProperty(menumObjectColorProperty.meBackColorFrozen, i) = .Styles.Frozen.BackColor
			mcolorObjectColorProperty(menumObjectColorProperty.meForeColor, i) = .Styles.Normal.ForeColor
			mcolorObjectColorProperty(menumObjectColorProperty.meForeColorFixed, i) = .Styles.Fixed.ForeColor
			mcolorObjectColorProperty(menumObjectColorProperty.meForeColorSel, i) = .Styles.Highlight.ForeColor
			mcolorObjectColorProperty(menumObjectColorProperty.meGridColor, i) = .Styles.Normal.Border.Color
			mcolorObjectColorProperty(menumObjectColorProperty.meGridColorFixed, i) = .Styles.Fixed.Border.Color
			' TextEffect is an enum value kept in the Object table and is converted back to
			' Integer when loaded.
			mcolorObjectColorProperty(menumObjectColorProperty.meTextStyle, i) = .Styles.Normal.TextEffect
			mcolorObjectColorProperty(menumObjectColorProperty.meTextStyleFixed, i) = .Styles.Fixed.TextEffect
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Returns True and applies the stored styles when the grid's form-and-name key is found;
	''' otherwise it returns False and changes nothing.
	''' </summary>
	Private Function LoadGridColorProperty(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Boolean
		
		On Error Resume Next
		
		Dim i As Integer
		Dim sName As String = gridTarget.FindForm.Name & "." & gridTarget.Name
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = sName Then
				Exit For
			End If
		Next 
		If (i <= UBound(msObjectName)) Then
			With gridTarget
				.Styles.Normal.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.meBackColor, i)
				.Styles.EmptyArea.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.meBackColorBkg, i)
				.Styles.Fixed.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.meBackColorFixed, i)
				.Styles.Highlight.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.meBackColorSel, i)
				.Styles.Alternate.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.meBackColorAlternate, i)
				.Styles.Frozen.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.meBackColorFrozen, i)
				.Styles.Normal.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.meForeColor, i)
				.Styles.Fixed.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.meForeColorFixed, i)
				.Styles.Highlight.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.meForeColorSel, i)
				.Styles.Normal.Border.Color = mcolorObjectColorProperty(menumObjectColorProperty.meGridColor, i)
				.Styles.Fixed.Border.Color = mcolorObjectColorProperty(menumObjectColorProperty.meGridColorFixed, i)
				' With Option Strict Off, the Integer converts implicitly to the TextEffect enum
				' type.
				.Styles.Normal.TextEffect = CType(mcolorObjectColorProperty(menumObjectColorProperty.meTextStyle, i), Integer)
				.Styles.Fixed.TextEffect = CType(mcolorObjectColorProperty(menumObjectColorProperty.meTextStyleFixed, i), Integer)
			End With
			LoadGridColorProperty = True
		Else
			LoadGridColorProperty = False
		End If
		
		If Err.Number Then Err.Clear()
	End Function
	
	''' <summary>
	''' Keys ordinary controls by their immediate parent's name, for example "fraB.txtA" for a
	''' TextBox txtA inside GroupBox fraB, unlike grids, which use the form's name.
	''' </summary>
	Private Sub SaveColorProperty(ByRef objTarget As Object)
		
		On Error Resume Next
		
		Dim i As Integer
		Dim sName As String = objTarget.Parent.Name & "." & objTarget.Name
		If IsArray(objTarget) Then sName = sName & "." & objTarget.Index
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = sName Then
				Exit For
			End If
		Next 
		If (i > UBound(msObjectName)) Then
			ReDim Preserve msObjectName(i)
			ReDim Preserve mcolorObjectColorProperty(menumObjectColorProperty.meObjectColorPropertyEnd - 1, i)
			msObjectName(i) = sName
		End If
		
		With objTarget
			' Only the BackColor and ForeColor rows are filled for ordinary controls; the other
			' rows in the column stay unused.
			mcolorObjectColorProperty(menumObjectColorProperty.meBackColor, i) = .BackColor
			mcolorObjectColorProperty(menumObjectColorProperty.meForeColor, i) = .ForeColor
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Builds the same key as SaveColorProperty, so a control moved to another parent after Init
	''' will not find its saved colours.
	''' </summary>
	Private Function LoadColorProperty(ByRef objTarget As Object) As Boolean
		
		On Error Resume Next
		Dim sName As String
		Dim i As Integer
		
		sName = objTarget.Parent.Name & "." & objTarget.Name
		If IsArray(objTarget) Then sName = sName & "." & objTarget.Index
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = sName Then
				Exit For
			End If
		Next 
		If (i <= UBound(msObjectName)) Then
			With objTarget
				.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.meBackColor, i)
				.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.meForeColor, i)
			End With
			LoadColorProperty = True
		Else
			LoadColorProperty = False
		End If
		
		If Err.Number Then Err.Clear()
	End Function
	
	''' <summary>
	''' Clears every saved entry and then records the current colours of all controls under
	''' objParent, so it should run while those controls still show their normal enabled colours.
	''' </summary>
	Public Sub Init(ByRef objParent As Object)
		
		On Error Resume Next
		
		ReDim msObjectName(0)
		ReDim mcolorObjectColorProperty(menumObjectColorProperty.meObjectColorPropertyEnd - 1, 0)
		
		Dim objTarget As Object
		
		' Only the top level is looped here; Init2 descends into each child's Controls itself.
		For	Each objTarget In objParent.Controls
			Init2(objTarget)
		Next 
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Saves colours for the kinds that SetEnabledControl or SetEnabledGrid later restore, then
	''' recurses into every child collection whatever the control's kind.
	''' </summary>
	Private Sub Init2(ByRef objTarget As Object)
		Select Case GetObjectType(objTarget)
			Case menumObjectType.meTypeLabel
				SaveColorProperty(objTarget)
			Case menumObjectType.meTypeText
				SaveColorProperty(objTarget)
			Case menumObjectType.meTypeCombo
				SaveColorProperty(objTarget)
			Case menumObjectType.meTypeOption
				SaveColorProperty(objTarget)
			Case menumObjectType.meTypeFrame
				'Do Nothing
			Case menumObjectType.meTypeVSGrid
				SaveGridColorProperty(objTarget)
			Case menumObjectType.meTypeImageList
				' Do Nothing
			Case menumObjectType.meTypeLabelA
				SaveColorProperty(objTarget)
			Case menumObjectType.meTypeListBox
				SaveColorProperty(objTarget)
			Case menumObjectType.meTypeNumericUpDown
				SaveColorProperty(objTarget)
		End Select
		
		If objTarget.Controls.Count > 0 Then
			Dim obj As Object
			For Each obj In objTarget.Controls
				Init2(obj)
			Next obj
		End If
	End Sub
	
	''' <summary>
	''' Starts each array with one slot so UBound works in the searches even before Init is called.
	''' </summary>
	Public Sub New()
		MyBase.New()
		ReDim msObjectName(0)
		ReDim mcolorObjectColorProperty(menumObjectColorProperty.meObjectColorPropertyEnd - 1, 0)
	End Sub
	
	''' <summary>
	''' Classifies a control first by its .NET type and then, for other types, by the first three
	''' letters of its lower-cased Name.
	''' </summary>
	Private Function GetObjectType(ByRef objTarget As Object) As menumObjectType
		
		On Error Resume Next
		
		Dim sType As String
		
		sType = LCase(objTarget.Name)
		
		' The checks run in order, and the first type that matches decides the result.
		If TypeOf objTarget Is System.Windows.Forms.GroupBox Then
			GetObjectType = menumObjectType.meTypeFrame
		ElseIf TypeOf objTarget Is System.Windows.Forms.Label Then 
			GetObjectType = menumObjectType.meTypeLabel
		ElseIf TypeOf objTarget Is System.Windows.Forms.TextBox Then 
			GetObjectType = menumObjectType.meTypeText
		ElseIf TypeOf objTarget Is System.Windows.Forms.ComboBox Then 
			GetObjectType = menumObjectType.meTypeCombo
		ElseIf TypeOf objTarget Is System.Windows.Forms.CheckBox Then 
			GetObjectType = menumObjectType.meTypeCheckBox
		ElseIf TypeOf objTarget Is System.Windows.Forms.Button Then 
			GetObjectType = menumObjectType.meTypeCommandButton
		ElseIf TypeOf objTarget Is System.Windows.Forms.RadioButton Then 
			GetObjectType = menumObjectType.meTypeOption
		ElseIf TypeOf objTarget Is System.Windows.Forms.Panel Then 
			GetObjectType = menumObjectType.meDoNothing
		ElseIf TypeOf objTarget Is System.Windows.Forms.PictureBox Then 
			GetObjectType = menumObjectType.meDoNothing
		ElseIf TypeOf objTarget Is System.Windows.Forms.TreeView Then 
			GetObjectType = menumObjectType.meTypeTreeView
        ElseIf TypeOf objTarget Is System.Windows.Forms.ListBox Then
            GetObjectType = menumObjectType.meTypeListBox
        ElseIf TypeOf objTarget Is System.Windows.Forms.NumericUpDown Then
            GetObjectType = menumObjectType.meTypeNumericUpDown
        ElseIf TypeOf objTarget Is System.Windows.Forms.ImageList Then
            GetObjectType = menumObjectType.meDoNothing
        ElseIf TypeOf objTarget Is System.Windows.Forms.DateTimePicker Then
            GetObjectType = menumObjectType.meTypeDTPicker
        ElseIf TypeOf objTarget Is C1.Win.C1FlexGrid.C1FlexGrid Then
            GetObjectType = menumObjectType.meTypeVSGrid
        Else
            ' 個々の規則に基づく
            If Left(sType, 3) = "dlg" Then
                ' ＣＭＤＤＩＡＬＯＧは影響を受けない
                GetObjectType = menumObjectType.meDoNothing
            ElseIf Left(sType, 3) = "vst" Then
                ' Stuff検索ウィンドウは影響を受けない
                GetObjectType = menumObjectType.meDoNothing
            ElseIf Left(sType, 3) = "vsi" Then
                ' ＩＭＥコントロールは影響を受けない
                GetObjectType = menumObjectType.meDoNothing
            ElseIf Left(sType, 3) = "web" Then
                ' WebBrowserは影響を受けない
                GetObjectType = menumObjectType.meDoNothing
            ElseIf Left(sType, 3) = "lin" Then
                ' LineはmeDoNothing
                GetObjectType = menumObjectType.meDoNothing
            ElseIf Left(sType, 3) = "tre" Then
                ' TreeViewはmeDoNothing
                GetObjectType = menumObjectType.meDoNothing
            ElseIf Left(sType, 3) = "lbl" Then
                ' LabelはLabel・Frameともlbl１にする
                GetObjectType = menumObjectType.meTypeLabelA
            ElseIf Left(sType, 3) = "mnu" Then
                ' mnu
                GetObjectType = menumObjectType.meDoNothing
            ElseIf Left(sType, 3) = "opt" Then
                ' option
                GetObjectType = menumObjectType.meTypeOption
            ElseIf sType.Length > 0 Then
                ' A control whose Name is empty matches no branch, so the function returns the
                ' enum's first member, meTypeCheckBox.
                GetObjectType = menumObjectType.meDoNothing
            End If
        End If
		
		If Err.Number Then Err.Clear()
	End Function
End Class

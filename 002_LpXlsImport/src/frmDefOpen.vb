' Runs a modal picker over the global gsDefList table: gridFolder shows one row per distinct
' folder id, and gridFile shows the entries of the selected folder. On load the grids are set up
' and filled with folders, then the last folder and file chosen are restored from the local XML
' settings file. Moving to a folder row fires AfterRowColChange, which swaps the folder icons and
' refills gridFile through LoadFile. OK, or a double-click on a file row, saves the choice back to
' the settings file and sets DefId to the folder id joined to the file id.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid

Friend Class frmDefOpen
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Stays True from load until OK runs, so any other way of closing the dialog reports a cancel.
    ''' </summary>
    Private mbCancel As Boolean
    ''' <summary>
    ''' Holds the folder id followed directly by the file id, e.g. folder "01" and file "07" give
    ''' "0107"; it is empty unless OK ran.
    ''' </summary>
    Private msDefId As String
	
	Friend ReadOnly Property DefId() As String
		Get
On Error Resume Next
			
			DefId = msDefId
			
			If Err.Number Then Err.Clear()
			
		End Get
	End Property
	
	Friend ReadOnly Property Cancel() As Boolean
		Get
On Error Resume Next
			
			Cancel = mbCancel
			
			If Err.Number Then Err.Clear()
			
		End Get
	End Property
	
    Private Sub frmDefOpen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		' HelpFile Path
		hlp.HelpNamespace = gsMLAppPath & "Help\Help.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)
        hlp.SetHelpKeyword(Me, CStr(120))
		
		' Defaults assume a cancel until cmdOK_Click overrides them.
		mbCancel = True
		msDefId = ""
		
		InitForm()
		
		' LoadFolder must come before SetFolderFilePos, whose FindRow lookups need the folder rows
		' to exist; selecting a folder row there fires AfterRowColChange, which fills gridFile
		' before its own row lookup.
		LoadFolder()
		SetFolderFilePos()
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	
    Private Sub frmDefOpen_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
On Error Resume Next
		
		' A close by the user reports Cancel; callers should check Cancel before reading DefId. Mono
		' reports UserClosing for the close that OK's DialogResult starts too, so OK is left alone.
		If e.CloseReason = Windows.Forms.CloseReason.UserClosing AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
			mbCancel = True
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
		End If
		
	End Sub
	
	Private Sub InitForm()
		
		cmdOK.Enabled = False
		
		Dim range As C1.Win.C1FlexGrid.CellRange
		
		'Grid
        With gridFolder
            ' Drops every row below the header, leaving only the fixed rows.
            .Rows.Count = .Rows.Fixed
            .Cols.Count = 2
            
            .Item(0, 0) = ""
            .Item(0, 1) = "分類"
            
            SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.LeftCenter)
            range = .GetCellRange(0, 0, 0, .Cols.Count - 1)
            range.StyleNew.TextAlign = TextAlignEnum.CenterCenter
            
            ' The id column is shown only in staff mode, but it still holds the ids that every
            ' lookup and the result use.
            .Cols(0).Visible = gbStaffMode
            .Cols(0).Width = 1000
            .Cols(0).Name = "FolderId"
            
            .Cols(1).Name = "FolderName"
            
        End With
		
        'Grid
        With gridFile
            .Rows.Count = .Rows.Fixed
            .Cols.Count = 3
            
            .Item(0, 0) = ""
            .Item(0, 1) = "発注機関"
            .Item(0, 2) = "内容"
            
            SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.LeftCenter)
            range = .GetCellRange(0, 0, 0, .Cols.Count - 1)
            range.StyleNew.TextAlign = TextAlignEnum.CenterCenter
            
            .Cols(0).Visible = gbStaffMode
            .Cols(0).Width = 100
            .Cols(1).Width = 133
            
            .Cols(0).Name = "FileId"
            .Cols(1).Name = "FileName"
            .Cols(2).Name = "FileNaiyou"
            
        End With
		
	End Sub
	
	''' <summary>
	''' Restores the saved selection; a missing or unmatched folder id falls back to the first data
	''' row of each grid.
	''' </summary>
	Private Sub SetFolderFilePos()
	    Dim lRow As Integer
	    Dim sFolderId As String
	    Dim sFileId As String
        Dim sFile As String = GetLocalSettingFilePath(True)

        ' With no settings file neither grid gets a row chosen here.
        If Not System.IO.File.Exists(sFile) Then
            Exit Sub
		End If
		
        With gridFolder
			lRow = -1
            If .Rows.Count > .Rows.Fixed Then
                sFolderId = GetXmlSettingStr(sFile, "XlsDefOption", "XlsDefFolder")
                ' FindRow here matches case-sensitively on the whole cell, without wrapping, and
                ' returns -1 when nothing matches.
                If Len(sFolderId) > 0 Then lRow = .FindRow(sFolderId, 0, .Cols("FolderId").Index, True, True, False)
            End If
			' Going through header row 0 first makes the next assignment a real row change, so
			' AfterRowColChange fires and loads the files even if the target row was already
			' current.
			.Row = 0
            If lRow <= 0 Then
                .Row = .Rows.Fixed
            Else
                .Row = lRow
                .ShowCell(lRow, .Cols("FolderName").Index)
            End If
        End With
		
        With gridFile
            ' The saved file id is only looked up when the saved folder was found; otherwise lRow
            ' is still -1 or 0 and the first file row is taken.
            If lRow > 0 Then
                lRow = -1
                If .Rows.Count > .Rows.Fixed Then
                    sFileId = GetXmlSettingStr(sFile, "XlsDefOption", "XlsDefFile")
                    If Len(sFileId) > 0 Then lRow = .FindRow(sFileId, 0, .Cols("FileId").Index, True, True, False)
                End If
            End If
			.Row = 0
			If lRow <= 0 Then
				.Row = .Rows.Fixed
			Else
				.Row = lRow
				.ShowCell(lRow, .Cols("FileName").Index)
			End If
        End With
		
	End Sub
	
    ''' <summary>
    ''' Rebuilds gridFile from the gsDefList rows whose column 1 equals sFolderId, copying columns
    ''' 3, 4 and 5 into id, name and content; indexes run from LBound to one below UBound.
    ''' </summary>
    Private Sub LoadFile(ByRef sFolderId As String)
On Error Resume Next
		
		Dim lRow As Integer
		Dim lNowWid As Integer
		Dim lMaxWid As Integer
		
        With gridFile
		
			Call .BeginUpdate()
            .Rows.Count = .Rows.Fixed
			
			lRow = .Rows.Fixed
			For lNowWid = LBound(gsDefList, 1) To UBound(gsDefList, 1) - 1
                If gsDefList(lNowWid, 1) = sFolderId Then
					.Rows.Count = lRow + 1
					.Item(lRow, .Cols("FileId").Index) = gsDefList(lNowWid, 3)
                    .Item(lRow, .Cols("FileName").Index) = gsDefList(lNowWid, 4)
                    .Item(lRow, .Cols("FileNaiyou").Index) = gsDefList(lNowWid, 5)
					lRow = lRow + 1
				End If
			Next 
			
			.Row = 0
			If .Rows.Count > .Rows.Fixed Then
				.Row = .Rows.Fixed
                ' Keeps the wider of the current and the autosized width, so the name column only
                ' grows as folders are switched.
                lMaxWid = .Cols("FileName").Width
                Call .AutoSizeCol(.Cols("FileName").Index)
                If lMaxWid < .Cols("FileName").Width Then lMaxWid = .Cols("FileName").Width
                .Cols("FileName").Width = lMaxWid
                ' OK is enabled only while the chosen folder has at least one file.
                cmdOK.Enabled = True
			Else
                cmdOK.Enabled = False
			End If
			Call .EndUpdate()
			
		End With
        If Err.Number Then Err.Clear()
	End Sub
	
    ''' <summary>
    ''' Adds one row per distinct folder id, in first-seen order; the name comes from the first
    ''' gsDefList row with that id.
    ''' </summary>
    Private Sub LoadFolder()
On Error Resume Next
		
		Dim lNowWid As Integer
		
        With gridFolder
		
			Call .BeginUpdate()
            .Rows.Count = .Rows.Fixed
			
            For lNowWid = LBound(gsDefList, 1) To UBound(gsDefList, 1) - 1
                ' A result of -1 means the id is not in the grid yet, which keeps folders unique.
                If .FindRow(gsDefList(lNowWid, 1), 0, .Cols("FolderId").Index, True, True, False) = -1 Then
                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, .Cols("FolderId").Index) = gsDefList(lNowWid, 1)
                    .Item(.Rows.Count - 1, .Cols("FolderName").Index) = gsDefList(lNowWid, 2)
                    ' Column 1 is FolderName; every folder starts with the closed icon, and
                    ' AfterRowColChange swaps it.
                    .SetCellImage(.Rows.Count - 1, 1, ils.Images("CloseFolder"))
                End If
            Next 
			
			Call .EndUpdate()
			
		End With
        If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Returns True when either grid has no data row selected, which blocks OK.
	''' </summary>
	Private Function InputErr() As Boolean
		Dim bRet As Boolean
		
		bRet = False
		
        With gridFolder
            If .Row < .Rows.Fixed Or .Row >= .Rows.Count Then
                bRet = True
            End If
        End With
		
        With gridFile
            If .Row < .Rows.Fixed Or .Row >= .Rows.Count Then
                bRet = True
            End If
        End With
		
		InputErr = bRet
	End Function
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
On Error Resume Next
        If InputErr() Then Exit Sub

        Dim sFolderId As String = gridFolder.Item(gridFolder.Row, gridFolder.Cols("FolderId").Index)
        Dim sFileId As String = gridFile.Item(gridFile.Row, gridFile.Cols("FileId").Index)

        Dim sFile As String = GetLocalSettingFilePath(True)
        ' Without the settings file only the error is shown; the choice is still returned and the
        ' dialog still closes.
        If Not System.IO.File.Exists(sFile) Then
            ShowError()
        Else
            PutXmlSetting(sFile, "XlsDefOption", "XlsDefFolder", sFolderId)
            PutXmlSetting(sFile, "XlsDefOption", "XlsDefFile", sFileId)
        End If

        ' This id is what GetDefID rebuilds from gsDefList for the same entry.
        msDefId = sFolderId & sFileId

		mbCancel = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
On Error Resume Next
		
		msDefId = ""
		
		mbCancel = True
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
		
        If Err.Number Then Err.Clear()
	End Sub
	
    Private Sub gridFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridFile.DoubleClick
On Error Resume Next
		
        With gridFile
            ' Only a double-click on a data row acts; header rows and empty space below the last
            ' row are ignored.
            If .MouseRow >= .Rows.Fixed And .MouseRow < .Rows.Count Then
                .Row = .MouseRow
                Call cmdOK_Click(cmdOK, New System.EventArgs())
            End If
        End With
        If Err.Number Then Err.Clear()
	End Sub
	
    Private Sub gridFolder_AfterRowColChange(ByVal eventSender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridFolder.AfterRowColChange
On Error Resume Next
		
        With gridFolder
            ' The row being left gets the closed icon back, and the new row gets the open icon and
            ' its file list.
            If e.OldRange.r1 >= .Rows.Fixed And e.OldRange.r1 < .Rows.Count Then
                .SetCellImage(e.OldRange.r1, .Cols("FolderName").Index, ils.Images("CloseFolder"))
            End If
            If e.NewRange.r1 >= .Rows.Fixed And e.NewRange.r1 < .Rows.Count Then
                .SetCellImage(e.NewRange.r1, .Cols("FolderName").Index, ils.Images("OpenFolder"))
                LoadFile(.Item(e.NewRange.r1, .Cols("FolderId").Index))
            End If
        End With
        If Err.Number Then Err.Clear()
	End Sub
	
    ''' <summary>
    ''' Opens the help topic whose id is the leading digits of folder id plus file id, e.g. "12" and
    ''' "34" give topic "1234", while "12A3" stops at the letter and gives "12".
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
On Error Resume Next

		Dim sStr As String
		Dim sRet As String
		Dim sCode As String
        Dim lIndex As Integer
		
		If Not System.IO.File.Exists(gsMLAppPath & "Help\BookDef.chm") Then
			MsgBox("ヘルプファイル(BookDef.chm)が見つかりません。", MsgBoxStyle.Critical, "確認メッセージ")
		Else
			sStr = ""
	        With gridFolder
	            If .Row >= .Rows.Fixed And .Row < .Rows.Count Then
	                sStr = sStr & .Item(.Row, .Cols("FolderId").Index)
	            End If
	        End With
			
	        With gridFile
	            If .Row >= .Rows.Fixed And .Row < .Rows.Count Then
	                sStr = sStr & .Item(.Row, .Cols("FileId").Index)
	            End If
	        End With
			
			sRet = ""
			For lIndex = 1 To Len(sStr)
				sCode = Mid(sStr, lIndex, 1)
				Select Case sCode
					Case "0" To "9"
						sRet = sRet & sCode
					Case Else
						Exit For
				End Select
			Next lIndex
			
			Call Help.ShowHelp(Me, gsMLAppPath & "Help\BookDef.chm", HelpNavigator.TopicId, sRet)
		End If
        ' Resets DialogResult so a help click never closes the dialog.
        Me.DialogResult = Windows.Forms.DialogResult.None
If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Finds the gsDefList row whose folder id, file id, name and content, joined as
	''' folder+file_name_content, equal sDefPath, and returns folder id plus file id; e.g. "01",
	''' "02", "X", "Y" match "0102_X_Y" and return "0102".
	''' </summary>
	Friend Function GetDefID(ByVal sDefPath As String) As String
On Error Resume Next
		
		Dim sCode As String
		
		Dim lIndex As Integer
		
		For lIndex = 0 To UBound(gsDefList, 1)
			sCode = gsDefList(lIndex, 1) & gsDefList(lIndex, 3) & "_" & gsDefList(lIndex, 4) & "_" & gsDefList(lIndex, 5)
			If sCode = sDefPath Then Exit For
		Next 
        ' After Exit For, lIndex is the matching index; with no match it ends at UBound+1, and a
        ' match at UBound itself also returns the empty string.
        If lIndex < UBound(gsDefList, 1) Then
            GetDefID = gsDefList(lIndex, 1) & gsDefList(lIndex, 3)
		Else
			GetDefID = ""
		End If
		
	End Function
	
End Class

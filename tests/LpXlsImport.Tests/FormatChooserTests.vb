Option Strict Off
Imports Xunit

' frmDefOpen, the format chooser that XlsToMdb shows when the host gives no definition: the prefecture
' folders and their formats, the last choice from LandSetting.xml, the help button, OK and Esc.
Public Class FormatChooserTests

	Private Shared Function Setting(key As String) As String
		Return XDocument.Load("LandSetting.xml").Root.Element("XlsDefOption").Element(key).Value
	End Function

	<Fact>
	Sub ChoosesAFormatRemembersItAndCancelsOnEsc()
		Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "LpXlsImportChooser")
		IO.Directory.CreateDirectory(folder)
		Environment.CurrentDirectory = folder
		IO.File.WriteAllText("LandSetting.xml", "<Root><XlsDefOption><XlsDefFolder>944</XlsDefFolder><XlsDefFile>0002</XlsDefFile></XlsDefOption></Root>")
		Dim s As New Sheet("ESTIMA")
		s(1, 1) = "費目・工種・施工名称など"
		s(2, 3) = "土工"
		s(3, 1) = "直接工事費"
		s(4, 1) = "以上"
		Dim book As String = BookPath("chooser\内訳書.xlsx")
		WriteXlsx(book, s)

		' OK: the remembered folder and file are selected; help is asked for (no BookDef.chm here), then
		' the other 大分県 format is chosen.
		Dim seen As New List(Of String)
		Dim shown As New List(Of String)
		Dim stage As Integer = 0
		Dim rows = Import(book, "", shown, Function(frm)
											   If frm.Name <> "frmDefOpen" Then Return False
											   Dim folders As Object = frm.Controls("gridFolder"), files As Object = frm.Controls("gridFile")
											   If stage = 0 Then
												   stage = 1
												   seen.Add(folders.Rows.Count - 1 & " " & folders.Item(folders.Row, 0) & " " & files.Item(files.Row, 0) & " " & files.Item(files.Row, 1))
												   frm.BeginInvoke(Sub() CType(frm.Controls("cmdHelp"), Button).PerformClick())
											   ElseIf stage = 1 AndAlso shown.Count > 0 Then
												   stage = 2
												   files.Row = files.FindRow("0001", 1, 0, True, True, False)
												   CType(frm.Controls("cmdOK"), Button).PerformClick()
											   End If
											   Return True
										   End Function)
		Assert.Equal({"7 944 0002 大分県 総務部 振興局"}, seen)
		Assert.Equal({"確認メッセージ"}, shown)
		Assert.Equal({"4 1 1 1 | Level1=土工 hUnit=式 Quantity1=1", "6 -1 -1 -1 | Level3=UserCodeFormat hName=第,号代価表"}, rows)
		Assert.Equal("944", Setting("XlsDefFolder"))
		Assert.Equal("0001", Setting("XlsDefFile"))

		' Esc: the choice just made is selected, and Esc cancels.
		Dim worker As New LpXlsImport.XlsWorker
		seen.Clear()
		rows = Import(book, "", Nothing, Function(frm)
											 If frm.Name <> "frmDefOpen" Then Return False
											 Dim files As Object = frm.Controls("gridFile")
											 If seen.Count = 0 Then
												 seen.Add(files.Item(files.Row, 0))
												 frm.CancelButton.PerformClick()
											 End If
											 Return True
										 End Function, worker)
		Assert.Equal({"0001"}, seen)
		Assert.True(worker.Cancel)
		Assert.Empty(rows)
	End Sub

End Class

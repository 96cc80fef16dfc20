Option Strict Off
Option Explicit On

''' <summary>
''' 複数ブックの取り込みで同じ書類(内訳書、または同じ番号の表)が重複した時、取り込むものを選ぶ。
''' 選ばれなかったものを XlsWorker.SetMdbStreamHeadCheckMultipleBook が消す。
''' </summary>
Friend Class frmCheckMultipleBook
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Item i of lstDoc, msGroup and msDelete describe the same candidate, because
	''' CheckMultipleBook adds to all three together and reads them back by the same index.
	''' </summary>
	Private WithEvents lstDoc As System.Windows.Forms.CheckedListBox
	Private lblBook As System.Windows.Forms.Label
	Private WithEvents cmdOK As System.Windows.Forms.Button

	''' <summary>候補ごとの削除指定("4;開始頁.開始行;終了頁.終了行" または "ReportId;UserCode;PageNo")</summary>
	Private msDelete As New List(Of String)
	''' <summary>候補ごとの重複グループ</summary>
	Private msGroup As New List(Of String)

	Friend Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Private Sub InitializeComponent()
		Me.lblBook = New System.Windows.Forms.Label
		Me.lstDoc = New System.Windows.Forms.CheckedListBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.lblBook.Location = New System.Drawing.Point(11, 11)
		Me.lblBook.Size = New System.Drawing.Size(460, 60)
		Me.lstDoc.CheckOnClick = True
		Me.lstDoc.Location = New System.Drawing.Point(11, 76)
		Me.lstDoc.Size = New System.Drawing.Size(460, 220)
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.Location = New System.Drawing.Point(391, 306)
		Me.cmdOK.Size = New System.Drawing.Size(80, 25)
		Me.cmdOK.Text = "OK"
		Me.AcceptButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(482, 342)
		Me.Controls.Add(Me.lblBook)
		Me.Controls.Add(Me.lstDoc)
		Me.Controls.Add(Me.cmdOK)
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCheckMultipleBook"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "取り込む書類の選択"
		Me.ResumeLayout(False)
	End Sub

	''' <summary>
	''' 重複する書類を探し、取り込まないものの削除指定をカンマ区切りで返す。重複がなければ ""。
	''' gbDebugMultiBookAutoSelect の時は画面を出さず、各重複の最初を取り込む。
	''' </summary>
	''' <param name="sDocumentName">(0,ReportId)=書類名 (1,ReportId)=番号書式("第,号表" など)</param>
	Friend Function CheckMultipleBook(ByRef sDocumentName(,) As String) As String
		' With On Error Resume Next, a failing step is passed over and the next one runs. Any
		' error is reported once, after the result string has been built.
		On Error Resume Next

		Dim dr As DataRow
		Dim sKey As String
		Dim sFormat() As String
		Dim i As Integer

		' All three lists are emptied first, so a second call on the same form starts with no
		' candidates left over from the last one.
		CheckMultipleBook = ""
		msDelete.Clear()
		msGroup.Clear()
		lstDoc.Items.Clear()

		'内訳書: ReportNo ごとに一つ
		Using dt As DataTable = gclsDbWork.DataTable("SELECT ReportNo, MIN(PageNo) AS P1, MAX(PageNo) AS P2, MIN(LineNo) AS L1, MAX(LineNo) AS L2 FROM PdfStreamHead WHERE ReportId=4 AND LineNo>0 GROUP BY ReportNo ORDER BY MIN(PageNo)")
			' The breakdown document is listed only when two or more ReportNo groups exist, since
			' a single group has nothing to compete with. For example, P1=2, L1=1, P2=5, L2=30
			' gives the delete spec "4;2.1;5.30".
			If dt.Rows.Count > 1 Then
				For Each dr In dt.Rows
					msGroup.Add("4")
					msDelete.Add("4;" & dr("P1") & "." & dr("L1") & ";" & dr("P2") & "." & dr("L2"))
					lstDoc.Items.Add(sDocumentName(0, 4) & "  (" & dr("P1") & "～" & dr("P2") & "ページ)")
				Next
			End If
		End Using

		'表: 同じ ReportId と番号(UserCode)の見出しが複数
		Using dt As DataTable = gclsDbWork.DataTable("SELECT ReportId, UserCode, PageNo FROM PdfStreamHead WHERE LineNo=0 AND ReportId>4 ORDER BY ReportId, UserCode, PageNo")
			For Each dr In dt.Rows
				' A heading with no UserCode cannot be matched against others, so it is never
				' offered.
				If IsDBNull(dr("UserCode")) Then Continue For
				sKey = dr("ReportId") & ";" & dr("UserCode")
				' Every row whose ReportId and UserCode occur more than once is listed, so a group
				' of three adds three entries. The query's ORDER BY keeps each group's entries
				' next to each other.
				If dt.Select("ReportId=" & dr("ReportId") & " AND UserCode=" & dr("UserCode")).Length > 1 Then
					' The appended "," ensures sFormat(1) exists. For example, "第,号表" with
					' UserCode 3 displays "第3号表".
					sFormat = Split(sDocumentName(1, CInt(dr("ReportId"))) & ",", ",")
					msGroup.Add(sKey)
					msDelete.Add(sKey & ";" & dr("PageNo"))
					lstDoc.Items.Add(sFormat(0) & dr("UserCode") & sFormat(1) & "  (" & dr("PageNo") & "ページ)")
				End If
			Next
		End Using

		If msGroup.Count = 0 Then Exit Function

		'各重複の最初を選んでおく
		For i = 0 To msGroup.Count - 1
			' Because group members are adjacent, this checks the first entry of each group. For
			' example, groups "4","4","6;1","6;1" give checked, unchecked, checked, unchecked.
			lstDoc.SetItemChecked(i, i = 0 OrElse msGroup(i) <> msGroup(i - 1))
		Next

		' With the flag set, the pre-selection is used as it stands.
		If Not gbDebugMultiBookAutoSelect Then
			lblBook.Text = "同じ書類が複数あります。取り込むものにチェックを付けてください。" & vbCrLf & ReadBookNames()
			Me.ShowDialog()
		End If

		' The dialog result is not examined, so the checks as they are when the form closes decide
		' the result. If every entry is left checked, the function returns "" even though
		' duplicates exist.
		For i = 0 To msGroup.Count - 1
			If Not lstDoc.GetItemChecked(i) Then
				CheckMultipleBook = CheckMultipleBook & IIf(CheckMultipleBook = "", "", ",") & msDelete(i)
			End If
		Next

		If Err.Number <> 0 Then
			Call ShowError()
			Err.Clear()
		End If
	End Function

	'読み込んだブック名(選んだファイルのフォルダにあるもの)
	Private Function ReadBookNames() As String
		On Error Resume Next

		' sDir runs up to and including the last separator, with "/" treated as "\" when searching
		' for it; for example, "C:\a\b.xls" gives "C:\a\". Each listed name is followed by two
		' spaces.
		Dim sDir As String = Mid(gsXlsFileNameOriginal, 1, InStrRev(Replace(gsXlsFileNameOriginal, "/", "\"), "\"))
		Dim sName As Object

		ReadBookNames = ""
		For Each sName In gsXlsFileNames
			If System.IO.File.Exists(sDir & sName) Then ReadBookNames = ReadBookNames & sName & "  "
		Next
	End Function

End Class

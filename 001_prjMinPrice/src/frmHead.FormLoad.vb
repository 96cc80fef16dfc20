' Runs the main form's start-up plus its save, expense-file and expense-list buttons, all over a
' scratch work database, LpWorkMinPrice.mdb, in the File folder. On load, the settings database
' and the chosen expense and criteria databases are opened, and the work database is rebuilt from
' the empty template. Global display, tax and movement defaults are then set, and the grids are
' laid out. Saving writes the form's fields and data classes into the work database, closes it,
' and copies the file to the chosen .MLMP path. It then reopens the work copy, so editing goes on
' against the same scratch file.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmHead
	Inherits System.Windows.Forms.Form

	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		' Any failure from here jumps to ErrorGoto, which reopens the work database, so a failed
		' save never leaves the form without an open work connection.
		On Error GoTo ErrorGoto
        Dim vbFolder As String
        Dim vbFileName As String

        ' The default name comes from the order and construction name: order "A1" and name "B"
        ' give "A1_B.MLMP". When both are empty, the name is "無題.MLMP".
        If msFileName = "" Then
            If Len(msConstOrder & msConstName) > 0 Then
                vbFileName = msConstOrder & "_" & msConstName & ".MLMP"
            Else
                vbFileName = "無題.MLMP"
            End If
        Else
            vbFileName = msFileName
        End If

        ' The last folder used is kept as a user setting, with gLpPath & "Data" as the fallback.
        vbFolder = GetDBSettingStrValue(genumSettingType.USER, "制限価格sFolder", False, gLpPath & "Data")

        vbFileName = ZenkakuFileNameSet(vbFileName)
		' Names are cut to 100 as measured by mdlProc.GetLenB, both before the dialog and again on
		' the name the user picks.
		If mdlProc.GetLenB(vbFileName) > 100 Then
			vbFileName = mdlProc.CarefulLeftB(vbFileName, 100)
		End If

		cdSave.AddExtension = True
		cdSave.DefaultExt = "MLMP"
		cdSave.Filter = "制限価格逆算ファイル (*.MLMP)|*.MLMP"
		cdSave.FilterIndex = 0
		cdSave.FileName = vbFileName
        cdSave.InitialDirectory = vbFolder
        cdSave.OverwritePrompt = True

        If cdSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            vbFolder = mdlProc.GetFolderNameInPath(cdSave.FileName)
            msFileName = mdlProc.GetFileNameInPath(cdSave.FileName)

            If GetLenB(msFileName) > 100 Then
                msFileName = CarefulLeftB(msFileName, 100)
            End If

            ' A name typed without the extension gets it appended, e.g. "工事.txt" becomes
            ' "工事.txt.MLMP".
            If VB.Right(msFileName, 5) <> ".MLMP" Then
                msFileName = msFileName & ".MLMP"
            End If

            ' The folder is remembered only once the user confirms the dialog, so a cancelled save
            ' leaves the stored folder as it was.
            Call SaveDBSetting(genumSettingType.USER, "制限価格sFolder", vbFolder, -999999999D, False)

            ' Numeric fields pass the tab-wrapped "NotSave" marker in the string slot and their
            ' value in the numeric slot. String fields pass their text with -999999999D in the
            ' numeric slot.
            Call SaveDBSetting(genumSettingType.WORK, "制限価格mlMinPriceBigIndex", vbTab & "NotSave" & vbTab, mlMinPriceBigIndex, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格msConstName", msConstName, -999999999D, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格msConstOrder", msConstOrder, -999999999D, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格mcConstPrice", vbTab & "NotSave" & vbTab, mcConstPrice, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格meConstCalcMethod", vbTab & "NotSave" & vbTab, meConstCalcMethod, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格meAdjustError", vbTab & "NotSave" & vbTab, meAdjustError, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格mcTumiageKPrice", vbTab & "NotSave" & vbTab, mcTumiageKPrice, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格mcTumiageGPrice", vbTab & "NotSave" & vbTab, mcTumiageGPrice, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格mcTumiageIPrice", vbTab & "NotSave" & vbTab, mcTumiageIPrice, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格geExp", vbTab & "NotSave" & vbTab, geExp, True)
            Call SaveDBSetting(genumSettingType.WORK, "制限価格gcSyouhizei", vbTab & "NotSave" & vbTab, gcSyouhizei, True)

            ' These settings are flushed before the data classes write their tables, so the copied
            ' file holds both the form state and the data.
            Call SaveSettingWorkToDb()

            gclsDataExp.SaveWorkDB(gclsDbWork, "LpExp")
            gclsDataHead.SaveWorkDB(gclsDbWork, "LpHead")
            gclsDataPublic.SaveWorkDB(gclsDbWork, "[Public]")
            gclsDataUsedCris.SaveWorkDB(gclsDbWork, "UsedEntry")

            ' The work connection is closed and replaced by a fresh instance, so the .mdb file is
            ' not held open while it is copied. The fresh instance has no path until it is set
            ' below.
            If gclsDbWork.ConnectionPath.Length > 0 Then
                gclsDbWork.ConnectionClose("", True)
                gclsDbWork.ConnectionDispose()
                gclsDbWork = Nothing

                gclsDbWork = New classHandleDatabase
            End If

            ' An existing target is deleted first, and the copy is made only once the file is
            ' gone.
            If System.IO.File.Exists(vbFolder & msFileName) Then
                Call DeleteFile10Times(vbFolder & msFileName)
            End If

            If System.IO.File.Exists(vbFolder & msFileName) = False Then
                System.IO.File.Copy(gLpDbPath(1) & "LpWorkMinPrice.mdb", vbFolder & msFileName)
            Else
                MsgBox("エラーが発生しました。" & vbCrLf & VB.Err.Number & vbCrLf & VB.Err.Description)
            End If

            ' The saved file is a copy, so the form keeps working on the same work database and no
            ' longer points at the new file.
            gclsDbWork.ConnectionPath = gLpDbPath(1) & "LpWorkMinPrice.mdb"
            gclsDbWork.ConnectionOpen("FirstTime", False)

            ' Cleared only after a confirmed save; a cancelled dialog leaves the edited flag
            ' untouched.
            mbEdited = False
        End If
        Exit Sub

ErrorGoto:
        ' Errors numbered 32755 are passed over without a message; every other error is shown with
        ' its number and description.
        If VB.Err.Number <> 32755 Then
            MsgBox("エラーが発生しました。" & vbCrLf & VB.Err.Number & vbCrLf & VB.Err.Description)
        End If
        ' Len, because the instance made after the close above has no path yet.
        If Len(gclsDbWork.ConnectionPath) > 0 Then
            gclsDbWork.ConnectionClose("", True)
            gclsDbWork.ConnectionDispose()
            gclsDbWork = Nothing

            gclsDbWork = New classHandleDatabase
        End If

        ' After a failure the work database is opened again as it is, so the work goes on. Only a
        ' missing work database is replaced by a copy of the empty template.
        If System.IO.File.Exists(gLpDbPath(1) & "LpWorkMinPrice.mdb") = False Then
            System.IO.File.Copy(gLpDbPath(1) & "LpEmptyMinPrice.mdb", gLpDbPath(1) & "LpWorkMinPrice.mdb")
        End If

        ' Both the success path and this error path end with the work database open under the same
        ' path.
        gclsDbWork.ConnectionPath = gLpDbPath(1) & "LpWorkMinPrice.mdb"
        gclsDbWork.ConnectionOpen("FirstTime", False)

	End Sub

    Private Sub cmdExpItiran_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExpItiran.Click
        ' Any error from the dialog is swallowed and cleared at the end, so this button never
        ' interrupts the form.
        On Error Resume Next

        Using objTargetForm As New DlgExpItiran
            objTargetForm.ShowDialog()
            objTargetForm.Dispose()
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdSetting_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetting.Click
        On Error Resume Next

        ' Switches the expense and criteria databases to another folder under gLpPath & "File\".
        ' The folder name chosen in dlgFileOpen becomes gLpDbPath(2).
        Dim dlgFileOpen As New dlgFileOpen
        Dim OldOrder As String
        Dim OldConstName As String
        Dim OldConstPrice As Decimal
        Dim OldConstCalcMethod As genumConstCalcMethod
        Dim OldAdjustError As genumAdjustError

        dlgFileOpen.Cancel = False
        dlgFileOpen.Explain = "使用する経費ファイルを選択して下さい。" & vbCrLf & "※経費条件や基準価格などは初期化されます。"
        dlgFileOpen.MdbDir = GetDBSettingStrValue(genumSettingType.USER, "制限価格DbPath2", False, "")
        dlgFileOpen.ShowDialog()

        If dlgFileOpen.Cancel = False Then
            gLpDbPath(2) = gLpPath & "File\" & dlgFileOpen.MdbDir & "\"

            ' Each connection is closed before its path is changed, so neither stays bound to the
            ' previous folder's files.
            gclsDbExp.ConnectionClose("", True)
            gclsDbExp.ConnectionPath = gLpDbPath(2) & "LpExp.mdb"
            gclsDbCri.ConnectionClose("", True)
            gclsDbCri.ConnectionPath = gLpDbPath(2) & "LpCri.mdb"

            Call SaveDBSetting(genumSettingType.USER, "制限価格DbPath2", dlgFileOpen.MdbDir, -999999999D, False)

            Me.Text = My.Application.Info.Title & " - [" & dlgFileOpen.MdbDir & "]"

            ' InitData resets the form's data, but the order, name, price, calculation method and
            ' error adjustment are saved here and restored after it. Only the expense-dependent
            ' state is lost.
            OldOrder = msConstOrder
            OldConstName = msConstName
            OldConstPrice = mcConstPrice
            OldConstCalcMethod = meConstCalcMethod
            OldAdjustError = meAdjustError

            Call InitData()

            msConstOrder = OldOrder
            msConstName = OldConstName
            mcConstPrice = OldConstPrice
            meConstCalcMethod = OldConstCalcMethod
            meAdjustError = OldAdjustError

            ' Labels and button states are refreshed from the restored fields.
            Call SetLabelInfomation()
            Call SetEnabledButton()
        End If

        dlgFileOpen.Close()
        dlgFileOpen.Dispose()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

	Private Sub frmHead_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Under Resume Next, a failing step here does not stop the rest of the set-up; the error
		' is cleared at the end.
		On Error Resume Next
        Dim lCount As Integer
        Dim vbDbString As String


        Me.Text = My.Application.Info.Title
		' gLpPath always ends in "\" so the paths built below can be joined by plain
		' concatenation.
		gLpPath = My.Application.Info.DirectoryPath
		If (VB.Right(gLpPath, 1) <> "\") Then
			gLpPath = gLpPath & "\"
		End If

        ' The class instances must exist before any ConnectionPath below is set on them.
        Call MakeInstanceClassDB()
        Call MakeInstanceClassWork()
        Call InitWorkDataSet()


		gLpDbPath(1) = gLpPath & "File\"
        gclsDbSet.ConnectionPath = gLpDbPath(1) & "LpSetMinPrice.mdb"
        gclsDbSet.ConnectionOpen("FirstTime", False)

        ' GetDbPath2 supplies the expense folder. An empty result ends the load with a message and
        ' closes the form, before any other database is opened.
        gLpDbPath(2) = GetDbPath2()

        If gLpDbPath(2) = "" Then
            MsgBox("経費データベースを開くことができませんでした。処理を中止します。", MsgBoxStyle.OkOnly, "確認メッセージ")
            Me.Close()
            Return
        Else
            Dim vbFolder As String
            vbFolder = GetDBSettingStrValue(genumSettingType.USER, "制限価格DbPath2", False, "")
            If vbFolder.Length > 0 Then
                Me.Text = My.Application.Info.Title & " - [" & vbFolder & "]"
            End If
        End If

        ' Criteria and expense databases are opened only after a usable expense folder is known.
        gclsDbCri.ConnectionPath = gLpDbPath(2) & "LpCri.mdb"
        gclsDbCri.ConnectionOpen("FirstTime", False)
        gclsDbExp.ConnectionPath = gLpDbPath(2) & "LpExp.mdb"
        gclsDbExp.ConnectionOpen("FirstTime", False)

        ' The work database left from an earlier run is deleted, then recreated from
        ' LpEmptyMinPrice.mdb. If the delete fails, the copy is skipped and the old file is opened
        ' as it stands.
        If System.IO.File.Exists(gLpDbPath(1) & "LpWorkMinPrice.mdb") Then
            Call DeleteFile10Times(gLpDbPath(1) & "LpWorkMinPrice.mdb")
        End If

        If System.IO.File.Exists(gLpDbPath(1) & "LpWorkMinPrice.mdb") = False Then
            System.IO.File.Copy(gLpDbPath(1) & "LpEmptyMinPrice.mdb", gLpDbPath(1) & "LpWorkMinPrice.mdb")
        End If

        gclsDbWork.ConnectionPath = gLpDbPath(1) & "LpWorkMinPrice.mdb"
        gclsDbWork.ConnectionOpen("FirstTime", False)

        ' F1 help opens the MinPrice.chm topic with id 111 for this form.
        hlp.HelpNamespace = gLpPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, 111)

        '表示倍率(縦)を読む
        gDispMagH = _fraMain_1.Height / 460 '行倍率
        gDispMagW = _fraMain_1.Width / 646 '列倍率
        gDispWidth = _fraMain_1.Width '表示幅

        'タイトルバーの高さを取得
        gTitleHeight = Me.Height - Me.ClientRectangle.Height

        gSetPos(1) = 1 'デフォルト
        gGridRows(1) = 100 + 1 '行数
        geExp = genumExpDisp.eNone '経費は内部計算
        mlMinPriceBigIndex = -1
        meConstCalcMethod = genumConstCalcMethod.geConstCalcMethod予定価格税抜
        meAdjustError = genumAdjustError.geAdjustErrorNone

        ' Each of the three rows of gUseCriNo gets 1 and 2 in its two slots.
        gUseCriNo(0, 0) = 1
        gUseCriNo(0, 1) = 2

        gUseCriNo(1, 0) = 1
        gUseCriNo(1, 1) = 2

        gUseCriNo(2, 0) = 1
        gUseCriNo(2, 1) = 2

        '           0 : 拡散  1 : 1発  2 : 上右
        gMoveWay(0) = 3
        gMoveWay(1) = 0
        gMoveWay(3) = 1
        gMoveWay(4) = 0
        gMoveWay(6) = 1
        gMoveWay(7) = 1
        gcSyouhizei = 8
        gnSyouhizeiRound = 0

        ' The consumption tax rate is read from SetOption row ID 7. When that row is missing, the
        ' default 8 is written back, so later loads find it.
        Using rsData As DataTable = gclsDbSet.DataTable("SELECT * FROM SetOption WHERE [ID]=7")
            If rsData IsNot Nothing AndAlso rsData.Rows.Count > 0 Then
                gcSyouhizei = ThatsNullNum(rsData.Rows(0)("Result"), 0D)
            Else
                gcSyouhizei = 8
                vbDbString = "INSERT INTO SetOption ([ID],[Result],[Contents],[Comment]) VALUES (7," & ThatsNull(gcSyouhizei) & ", '','')"
                gclsDbSet.Execute(vbDbString)
            End If
        End Using

        gMoveWay(12) = 0
        gMoveWay(15) = 100 'DEFAULT
        gMoveWay(16) = 3
        gMoveWay(17) = 1
        gMoveWay(18) = 1
        gMoveWay(19) = 1
        gMoveWay(20) = 0
        gMoveWay(21) = 0
        gMoveWay(22) = 213 'DEFAULT

        gMoveWay(23) = 1
        gMoveWay(24) = 0
        gMoveWay(25) = 0
        gMoveWay(26) = 0
        gMoveWay(27) = 0
        gMoveWay(28) = 1
        gMoveWay(29) = 0

        gMoveWay(30) = 0 'DEFAULT
        gMoveWay(31) = 0 'DEFAULT
        gMoveWay(32) = 0
        gMoveWay(33) = 0
        gMoveWay(34) = 1

        If gMoveWay(12) Then
            gGridHeight = 15
        Else
            gGridHeight = 15
        End If

        ' The digit, colour and word tables are loaded before the grids are initialised, and the
        ' grids are set up before ResizeForm.
        Call Start_Code桁_Set()
        Call Start_Color_Value_Set()
        Call GetWordSet()

        ' Column counts are fixed here, before the DispInit_GridHead_* calls lay out the columns.
        _GridHead_0.Cols.Count = 11
        _GridHead_1.Cols.Count = 61
        _GridHead_2.Cols.Count = 18

        '内訳書
        Call DispInit_GridHead_0(genumOptMain.eKousyu, 0)
        Call DispInit_GridHead_1(genumOptMain.eKousyu, 0)
        Call DispInit_GridHead_2(genumOptMain.eKousyu, 0)
        Call ReSize_工種内訳書(genumOptMain.eKousyu, 0)

        '内訳書-番号 数量 換算数量 構成比 価格/率 基本単位

        Call DispInit_Hedar(genumOptMain.eKousyu)


        '初期化
        Call DispInit_MinPrice()

        Call ResizeForm(genumOptMain.eKousyu)

        mlFormWidth = Me.ClientRectangle.Width
        mlFormHeight = Me.ClientRectangle.Height

        ' mtCtlPlace is indexed like Me.Controls and records each control's bounds after
        ' ResizeForm. The entry for a control named "cdg" stays at its default values.
        ReDim mtCtlPlace(Me.Controls.Count - 1)

        For lCount = 0 To Me.Controls.Count - 1
            If (Not CObj(Me.Controls.Item(lCount)).Name = "cdg") Then
                mtCtlPlace(lCount).Left_Renamed = CObj(Me.Controls.Item(lCount)).Left
                mtCtlPlace(lCount).Top_Renamed = CObj(Me.Controls.Item(lCount)).Top
                mtCtlPlace(lCount).Width_Renamed = CObj(Me.Controls.Item(lCount)).Width
                mtCtlPlace(lCount).Height_Renamed = CObj(Me.Controls.Item(lCount)).Height
            End If
        Next lCount

        ' The header grid's width at load is kept as a baseline for later width changes.
        mlGridHeaderWidthBefore = _vsgHeder_1.Width


        Call SetLabelInfomation()
        Call SetEnabledButton()

        ' Cleared last, so the set-up above is not counted as an unsaved edit.
        mbEdited = False

        If VB.Err.Number() <> 0 Then
            VB.Err.Clear()
        End If
	End Sub
    ''' <summary>
    ''' Resets the vsgExplain grid to no rows and two columns. The first is a fixed, centred 80-wide
    ''' label column, and the second is left-aligned and stretched to the grid's width.
    ''' </summary>
    Private Sub DispInit_MinPrice()
        '初期化
        On Error Resume Next

        With Me.vsgExplain
            .Rows.Count = 0
            .Cols.Count = 2
            .Cols.Fixed = 1
            .Cols.Item(0).Width = 80
            .ExtendLastCol = True
            .Cols.Item(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols.Item(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        End With

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
End Class

' Reads the breakdown sheet of an Excel workbook into the PdfStreamHead work table through
' gclsDbWork. The Get* routines tell the caller which file, sheet and document names this importer
' handles. XlsToMdbInitType adds one format record. XlsToMdb passes the matching sheet to
' XlsToMdbUtiwake, which walks the rows and stores one record per recognised line. A row's depth
' is read from the leading full-width indentation in column 2, and the page number advances each
' time an indirect-cost block is skipped.
Option Strict Off
Option Explicit On
Public Class BreakdownSheetImporter

    '
    ' ファイルの取得
    '
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ' Resizing to one element discards whatever the caller passed in, so the result is always
        ' a single empty name.
        ReDim sFileNames(0)
        sFileNames(0) = ""
    End Sub

    '
    ' シートの取得
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)
        sSheetNames(0) = "内訳書"
    End Sub

    '
    ' 帳票名の取得
    '
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        ' The caller's array needs at least two rows and seven columns; with errors ignored,
        ' writes outside its bounds are silently dropped.
        Const CLS_SHEET_COL As Integer = 6

        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, CLS_SHEET_COL) = "代価表"
        sDocumentNames(1, CLS_SHEET_COL) = "第,号代価表"
    End Sub
    '
    '　XLS->MDB単価登録の前に実行する関数
    '
    Public Function XlsToMdbInitType() As Integer
        ' The return value is never assigned, so callers always receive 0.
        On Error Resume Next

        With gclsDbWork
            .AddNew("PdfStreamHead")
            .AddData("ReportId", genumReport.eDaika1)
            .AddData("ReportNo", -1)
            .AddData("LineNo", -1)
            .AddData("PageNo", -1)
            .AddData("Level3", "UserCodeFormat")
            .AddData("hName", "第,号代価表")
            .AddUpdate()
        End With
    End Function


    Public Function XlsToMdb(ByRef xlsBook As Object, ByRef sSheetName As String) As Integer
        On Error Resume Next


        If sSheetName = "内訳書" Then
            gclsXls.ProgressSub("内訳表を読込中...", "3/4", 10)
            XlsToMdb = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 90)

        End If

        If Err.Number <> 0 Then
            Call ShowError()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    Private Function XlsToMdbUtiwake(ByRef xlsBook As Object, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim sY As Integer
        '-------------------------------------------------------
        Dim xlsSheet As Object
        '-------------------------------------------------------

        Dim EndY As Integer

        Dim k As genumCol
        Dim sXls(40) As String
        Dim LineNo As Integer
        Dim PageNo As Integer

        Dim d As Integer
        Dim i As Integer
        Dim sTmp As String

        Dim lTmp As Integer
        Dim bSyou As Boolean

        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Worksheets("内訳書")

        EndY = xlsSheet.UsedRange.Rows.Count()
        PageNo = 1
        LineNo = 1
        sY = 1

        ' The heading row in column 2 marks where data starts; if it is absent, sY passes EndY and
        ' the main loop stores nothing.
        Do While sY <= EndY
            If xlsSheet.Cells(sY, 2).Text = "工事区分・工種・種別" Then
                sY = sY + 1
                Exit Do
            End If
            sY = sY + 1
        Loop

        Do While sY <= EndY
            ' Each row starts from cleared fields with the numeric columns preset to "0", so no
            ' value from the previous row carries over.
            System.Array.Clear(sXls, 0, sXls.Length)
            sXls(18) = "0"
            sXls(19) = "0"
            sXls(27) = "0" '調整前比率D9L
            sXls(28) = "0" '調整前比率C9L
            sXls(29) = "0" '調整前比率L
            sXls(30) = "0" '調整後比率D9L
            sXls(31) = "0" '調整後比率C9L
            sXls(32) = "0" '調整後比率L
            sXls(33) = "0"
            sXls(34) = "0"

            sTmp = Replace(ThatsNull(xlsSheet.Cells(sY, 2).Text), vbLf, "")
            sTmp = Replace(sTmp, vbCr, "")

            ' An indirect-cost row starts a skipped block: the scan moves to the next row whose
            ' column 2 begins with "【" and counts it as a new page. That row matches no
            ' indentation pattern, so it is not stored; bSyou carries the page break to the next
            ' stored record.
            If InStr(xlsSheet.Cells(sY, 2).Text, "・・・間接工事費") > 0 Then
                For lTmp = sY + 1 To EndY - 1
                    sTmp = ThatsNull(xlsSheet.Cells(lTmp, 2).Text)
                    If sTmp.Length > 0 Then
                        If sTmp.Substring(0, 1) = "【" Then
                            PageNo = PageNo + 1
                            bSyou = True
                            sY = lTmp
                            Exit For
                        End If
                    End If

                Next
                ' If the scan finds no match, lTmp is left at EndY and the import ends here.
                If lTmp > EndY - 1 Then
                    Exit Do
                End If

            End If

            ' The prefixes are tested from deepest to shallowest and the first match wins. Level d
            ' picks which of sXls(20) to sXls(24) receives the trimmed name; rows matching none
            ' get d = -1 and are ignored.
            If Left(sTmp, Len("　　　　　　　　")) = "　　　　　　　　" Then
                sXls(24) = Trim(sTmp)
                d = 4
            ElseIf Left(sTmp, Len("　　　　　　③")) = "　　　　　　③" Then
                sXls(23) = Trim(sTmp)
                d = 3

            ElseIf Left(sTmp, Len("　　　　　②")) = "　　　　　②" Then
                sXls(22) = Trim(sTmp)
                d = 2
            ElseIf Left(sTmp, Len("　　　　①")) = "　　　　①" Then
                sXls(21) = Trim(sTmp)
                d = 1
            ElseIf Left(sTmp, Len("・・・・直接")) = "・・・・直接" Then
                sXls(20) = Trim(sTmp)
                d = 0
            Else
                d = -1
            End If
            If d >= 0 Then
                ' Levels 0 to 3 are summary lines with unit "式" and quantity 1. Only level 4
                ' detail lines take specification, unit and quantity from columns 3, 5 and 4 and
                ' receive the running item number i.
                If d < 4 Then
                    sXls(26) = "式"
                    sXls(27) = "1"
                Else
                    sXls(25) = Replace(Replace(ThatsNull(xlsSheet.Cells(sY, 3).Text), vbLf, ""), vbCr, "")
                    sXls(26) = ThatsNull(xlsSheet.Cells(sY, 5).Text)
                    sXls(27) = ThatsNullNum(xlsSheet.Cells(sY, 4).Text, 0)
                    i = i + 1
                    sXls(33) = i
                    sXls(34) = 6
                End If

                If d >= 0 And d <= 4 Then
                    ' Only the first record after a page break carries "1" in sXls(19), because
                    ' the flag is reset at once.
                    If bSyou Then
                        sXls(19) = "1"
                        bSyou = False
                    End If
                    gclsDbWork.AddNew("PdfStreamHead")
                    gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
                    gclsDbWork.AddData("ReportNo", 1)
                    gclsDbWork.AddData("LineNo", LineNo)
                    gclsDbWork.AddData("PageNo", PageNo)


                    ' The unit column is stored as read; every other field is trimmed and passed
                    ' through DeleteDoubleSpace.
                    For k = genumCol.eMusi To 39

                        If k = genumCol.eUnit Then
                            gclsDbWork.AddData(gsColName(k), sXls(k))
                        Else
                            gclsDbWork.AddData(gsColName(k), DeleteDoubleSpace(Trim(sXls(k))))
                        End If

                    Next
                    gclsDbWork.AddUpdate()
                End If
                ' LineNo counts only recognised rows.
                LineNo = LineNo + 1
            End If
            sY = sY + 1

            ' Progress is reported every 10 rows, scaled between lMsgStart and lMsgEnd: with EndY
            ' 200 and sY 50, Int(50 / 200 * 80) + 10 gives 30.
            If (sY Mod 10) = 0 Then
                Call gclsXls.ProgressSub(sMsg1, sMsg2, Int(sY / EndY * (lMsgEnd - lMsgStart)) + lMsgStart)
            End If
        Loop


        xlsSheet = Nothing
        '-----------------------------------------------------------------------
        'エクセル情報収集用オブジェクトの開放
        '-----------------------------------------------------------------------
        XlsToMdbUtiwake = Err.Number
        ' The pending error number has just become the result; it is then shown once and cleared.
        If Err.Number <> 0 Then
            Call ShowError()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function


End Class

' Reads the ESTIMA sheet's cost table into PdfStreamHead through gclsDbWork, with the same entry
' points as the breakdown importer: name queries, a format record from XlsToMdbInitType, and
' XlsToMdb passing the sheet to XlsToMdbUtiwake. Here a row's depth comes from the rightmost
' filled name column among columns 2 to 5. A filled column 7 marks a detail line, and reading
' stops at the direct-cost row. PageNo never changes, so every record lands on page 1.
Option Strict Off
Option Explicit On
Public Class EstimateSheetImporter2

    '
    ' ファイルの取得
    '
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ' The caller's array is replaced by a single empty name.
        ReDim sFileNames(0)
        sFileNames(0) = ""
    End Sub

    '
    ' シートの取得
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)
        sSheetNames(0) = "ESTIMA"
    End Sub

    '
    ' 帳票名の取得
    '
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        ' The caller's array needs at least two rows and seven columns, or the ignored errors drop
        ' these writes.
        Const CLS_SHEET_COL As Integer = 6

        sDocumentNames(0, 4) = "工事費内訳表"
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


        If sSheetName = "ESTIMA" Then
            gclsXls.ProgressSub("工事費内訳表を読込中...", "3/4", 10)
            XlsToMdb = XlsToMdbUtiwake(xlsBook, "工事費内訳表を読込中...", "3/4", 10, 90)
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
        Dim i As Integer
        Dim index As Integer

        Dim k As genumCol
        Dim sXls(40) As String
        Dim LineNo As Integer
        Dim PageNo As Integer

        Dim d As Integer
        Dim sTmp As String
        Dim sTmp1 As String
        Dim sTmp2 As String
        Dim p As Integer

        Call gclsXls.ProgressSub(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Worksheets("ESTIMA")

        EndY = xlsSheet.UsedRange.Rows.Count()
        PageNo = 1
        LineNo = 1
        sY = 1

        ' If the heading is never found, sY ends past EndY, the next loop does not run and nothing
        ' is stored.
        Do While sY <= EndY
            If xlsSheet.Cells(sY, 1).Text = "費目・工種・施工名称など" Then
                sY = sY + 1
                Exit Do
            End If
            sY = sY + 1
        Loop

        Do While sY <= EndY

            ' Reading stops at the first row whose column 1 holds the direct-cost label; that row
            ' and any below it are not stored.
            If xlsSheet.Cells(sY, 1).Text = "直接工事費" Then
                Exit Do
            End If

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
            d = -1
            '名称等の読込み
            For index = 0 To 3   ' eHinmei To eBiko
                sXls(20 + index) = ThatsNull(xlsSheet.Cells(sY, index + 2).Text)
                If sXls(20 + index).Length > 0 Then
                    d = index
                End If
            Next
            '単価
            If ThatsNull(xlsSheet.Cells(sY, 6).Text).Length > 0 Then
                d = -1
            End If
            sTmp = ThatsNull(xlsSheet.Cells(sY, 7).Text)  '名称等
            sTmp1 = ""
            sTmp2 = ""
            If sTmp.Length > 0 Then
                d = 4
                ' Column 7 is split at its first line break: the first line becomes the name in
                ' sXls(24) and the rest the specification in sXls(25), with further breaks turned
                ' into spaces. "Pipe", LF, "100A", LF, "SGP" gives "Pipe" and "100A SGP". Text
                ' starting with a break gives p = 0 and stays whole in sXls(24).
                sTmp = Replace(Replace(sTmp, vbCr, vbLf), (vbCrLf), vbLf)
                p = sTmp.IndexOf(vbLf)
                If p > 0 Then
                    sTmp1 = sTmp.Substring(0, p)
                    sTmp2 = sTmp.Substring(p + 1, sTmp.Length - (p + 1))
                    sTmp2 = Replace(sTmp2, vbLf, " ")
                Else
                    sTmp1 = sTmp
                    sTmp2 = ""
                End If
                sXls(24) = sTmp1
                sXls(25) = sTmp2
            End If
            If d < 4 AndAlso Len(sXls(25)) > 0 Then
                sXls(20 + d) = sXls(20 + d) & " " & Replace(sXls(25), (vbCrLf), " ")
                sXls(25) = ""
            End If
            ' Non-detail rows get unit "式" and quantity 1. Detail rows read the unit from column 9
            ' and the quantity from column 8, falling back to "0" when it is not numeric.
            If d < 4 Then
                sXls(26) = "式"
                sXls(27) = "1"
            Else
                sXls(26) = DeleteDoubleSpace(xlsSheet.Cells(sY, 9).Text)
                ' The full-width space placeholder survives because the unit column is written
                ' without Trim.
                If Len(sXls(26)) = 0 Then sXls(26) = "　"
                sXls(27) = GetNumericString(xlsSheet.Cells(sY, 8).Text)
                If IsNumeric(sXls(27)) = False Then
                    sXls(27) = "0"
                End If
                i = i + 1
                sXls(33) = i
                sXls(34) = 6
            End If
            ' Rows left at d = -1 are skipped: all name columns empty, or column 6 filled without
            ' column 7.
            If d >= 0 AndAlso d <= 4 Then
                gclsDbWork.AddNew("PdfStreamHead")
                gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
                gclsDbWork.AddData("ReportNo", 1)
                gclsDbWork.AddData("LineNo", LineNo)
                gclsDbWork.AddData("PageNo", PageNo)
                For k = genumCol.eMusi To 39

                    If k = genumCol.eUnit Then
                        gclsDbWork.AddData(gsColName(k), sXls(k))
                    Else
                        gclsDbWork.AddData(gsColName(k), DeleteDoubleSpace(Trim(sXls(k))))
                    End If

                Next
                gclsDbWork.AddUpdate()
            End If
            ' LineNo advances on every row, stored or not, so skipped rows leave gaps in the line
            ' numbers.
            LineNo = LineNo + 1
            sY = sY + 1

            ' Progress is reported every 40 rows with the same scaling: sY 120 and EndY 400 give
            ' Int(120 / 400 * 80) + 10 = 34.
            If (sY Mod 40) = 0 Then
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

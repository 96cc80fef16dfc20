Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' PDF 変換の入口(002 の XlsWorker の PDF 版)。ホストが PDF、作業データベース、書式定義ファイルを渡す。
''' </summary>
<ProgId("clsPdf_NET.clsPdf")> _
Public Class PdfWorker

    '職員モードかのフラグ
    Property StaffMode() As Boolean
        Get
            ' The value lives in the global gbStaffMode, so setting it changes what every reader
            ' of that global sees.
            StaffMode = gbStaffMode
        End Get
        Set(ByVal Value As Boolean)
            gbStaffMode = Value
        End Set
    End Property

    ''' <summary>
    ''' pdfファイルからMDBファイルに工事費情報を登録する関数
    ''' </summary>
    ''' <param name="sFileFullName">pdfファイルフルパス</param>
    ''' <param name="sDbWorkPath">データベースファイルのパス名(PdfStreamTj, PdfStreamHead を持つこと)</param>
    ''' <param name="sDefPath">書式定義ファイルのパス名</param>
    ''' <returns>0: 正常 999: PDF、書式定義かデータベースが読めない</returns>
    Function PdfToMdb(ByVal sFileFullName As String, ByVal sDbWorkPath As String, ByVal sDefPath As String) As Integer
        Dim clsDbWork As New classHandleDatabase
        Dim clsDef As New clsPdfDef

        ' The PDF is read and turned into gdtTj and gdtHead before the database path is set. Any
        ' exception in any of these steps shows the error and makes the function return 999.
        Try
            InitWorkDataSet()
            ReadPdfToStreamTj(sFileFullName)
            clsDef.SetMdbStreamTjToMdbStreamHead(sDefPath)

            clsDbWork.ConnectionPath = sDbWorkPath
            ' Both tables are emptied before saving, so afterwards they hold only this PDF's rows.
            clsDbWork.Execute("DELETE * FROM PdfStreamTj WHERE 1;")
            clsDbWork.Execute("DELETE * FROM PdfStreamHead WHERE 1;")
            SaveTable(clsDbWork, gdtTj, "PdfStreamTj")
            SaveTable(clsDbWork, gdtHead, "PdfStreamHead")
        Catch ex As Exception
            ShowError()
            Return 999
        End Try
        Return 0
    End Function

    '表の行を同じ名前の列に 1 行ずつ追加する(削除済みの行は除く)
    Private Sub SaveTable(ByVal clsDbWork As classHandleDatabase, ByVal dt As DataTable, ByVal sTableName As String)
        On Error Resume Next
        ' Columns are written under the DataTable's own column names. Under On Error Resume Next,
        ' a failing AddData or AddUpdate is skipped and the loop continues with the next field or
        ' row.
        For Each dr As DataRow In dt.Select("", "", DataViewRowState.CurrentRows)
            clsDbWork.AddNew(sTableName)
            For Each col As DataColumn In dt.Columns
                clsDbWork.AddData(col.ColumnName, dr.Item(col))
            Next
            clsDbWork.AddUpdate()
        Next
    End Sub

End Class

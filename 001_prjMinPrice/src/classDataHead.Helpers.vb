' Helpers that work on the shared table dtHead and its view dvHead. Init resets one existing row
' to blank values, and CopyField copies one column into another across all rows. IsExistQuery and
' GetDataRows test for or fetch rows that match a DataColumn filter expression, and GetHeadNoMax
' and GetHeadNoMin scan the HeadNo column. Every method acts on rows already in dtHead, so the
' table and its columns must be set up before any of them is called. IsExistQuery leaves its
' filter on dvHead, which changes what that view shows to any later code.
Imports System.Data
Imports System.Data.OleDb
Partial Public Class classDataHead
    ''' <summary>
    ''' Resets the row at nInitIndex to blank values: HeadNo, ID and ChangeFlg become 0, 表示 becomes
    ''' False, and every other listed column becomes an empty string, including the quantity, price
    ''' and total columns. The index must name an existing row of dtHead and each listed column must
    ''' exist, or the lookup throws. Columns not listed here keep their values.
    ''' </summary>
    Private Sub Init(ByVal nInitIndex As Integer)
        dtHead.Rows(nInitIndex).Item("HeadNo") = 0
        dtHead.Rows(nInitIndex).Item("ID") = 0
        dtHead.Rows(nInitIndex).Item("Code") = ""
        dtHead.Rows(nInitIndex).Item("ReCode") = ""
        dtHead.Rows(nInitIndex).Item("NowCode") = ""
        dtHead.Rows(nInitIndex).Item("Level0") = ""
        dtHead.Rows(nInitIndex).Item("Level1") = ""
        dtHead.Rows(nInitIndex).Item("Level2") = ""
        dtHead.Rows(nInitIndex).Item("Level3") = ""
        dtHead.Rows(nInitIndex).Item("hName") = ""
        dtHead.Rows(nInitIndex).Item("hStand") = ""
        dtHead.Rows(nInitIndex).Item("hUnit") = ""
        dtHead.Rows(nInitIndex).Item("Quantity1") = ""
        dtHead.Rows(nInitIndex).Item("Price1") = ""
        dtHead.Rows(nInitIndex).Item("Total1") = ""
        dtHead.Rows(nInitIndex).Item("Quantity2") = ""
        dtHead.Rows(nInitIndex).Item("Price2") = ""
        dtHead.Rows(nInitIndex).Item("Total2") = ""
        dtHead.Rows(nInitIndex).Item("Quantity3") = ""
        dtHead.Rows(nInitIndex).Item("Price3") = ""
        dtHead.Rows(nInitIndex).Item("Total3") = ""
        dtHead.Rows(nInitIndex).Item("Quantity4") = ""
        dtHead.Rows(nInitIndex).Item("Price4") = ""
        dtHead.Rows(nInitIndex).Item("Total4") = ""
        dtHead.Rows(nInitIndex).Item("FPrice1") = ""
        dtHead.Rows(nInitIndex).Item("FTotal1") = ""
        dtHead.Rows(nInitIndex).Item("FPrice2") = ""
        dtHead.Rows(nInitIndex).Item("FTotal2") = ""
        dtHead.Rows(nInitIndex).Item("FPrice3") = ""
        dtHead.Rows(nInitIndex).Item("FTotal3") = ""
        dtHead.Rows(nInitIndex).Item("FPrice4") = ""
        dtHead.Rows(nInitIndex).Item("FTotal4") = ""
        dtHead.Rows(nInitIndex).Item("SPrice1") = ""
        dtHead.Rows(nInitIndex).Item("STotal1") = ""
        dtHead.Rows(nInitIndex).Item("SPrice2") = ""
        dtHead.Rows(nInitIndex).Item("STotal2") = ""
        dtHead.Rows(nInitIndex).Item("SPrice3") = ""
        dtHead.Rows(nInitIndex).Item("STotal3") = ""
        dtHead.Rows(nInitIndex).Item("SPrice4") = ""
        dtHead.Rows(nInitIndex).Item("STotal4") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice1") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal1") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice2") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal2") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice3") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal3") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice4") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal4") = ""
        dtHead.Rows(nInitIndex).Item("Outline1") = ""
        dtHead.Rows(nInitIndex).Item("Outline2") = ""
        dtHead.Rows(nInitIndex).Item("Outline3") = ""
        dtHead.Rows(nInitIndex).Item("Outline4") = ""
        dtHead.Rows(nInitIndex).Item("Outline5") = ""
        dtHead.Rows(nInitIndex).Item("Outline6") = ""
        dtHead.Rows(nInitIndex).Item("Outline7") = ""
        dtHead.Rows(nInitIndex).Item("Outline8") = ""
        dtHead.Rows(nInitIndex).Item("hStand1") = ""
        dtHead.Rows(nInitIndex).Item("hStand2") = ""
        dtHead.Rows(nInitIndex).Item("UserCode") = ""
        dtHead.Rows(nInitIndex).Item("Reference") = ""
        dtHead.Rows(nInitIndex).Item("Makeday") = ""
        dtHead.Rows(nInitIndex).Item("NewReCode") = ""
        dtHead.Rows(nInitIndex).Item("NewNowCode") = ""
        dtHead.Rows(nInitIndex).Item("ChangeFlg") = 0
        dtHead.Rows(nInitIndex).Item("表示") = False
        dtHead.Rows(nInitIndex).Item("UKPrice1") = ""
        dtHead.Rows(nInitIndex).Item("UGPrice1") = ""
        dtHead.Rows(nInitIndex).Item("UKPrice2") = ""
        dtHead.Rows(nInitIndex).Item("UGPrice2") = ""
        dtHead.Rows(nInitIndex).Item("UKPrice3") = ""
        dtHead.Rows(nInitIndex).Item("UGPrice3") = ""
        dtHead.Rows(nInitIndex).Item("UKPrice4") = ""
        dtHead.Rows(nInitIndex).Item("UGPrice4") = ""
        dtHead.Rows(nInitIndex).Item("KPrice1") = ""
        dtHead.Rows(nInitIndex).Item("KTotal1") = ""
        dtHead.Rows(nInitIndex).Item("KPrice2") = ""
        dtHead.Rows(nInitIndex).Item("KTotal2") = ""
        dtHead.Rows(nInitIndex).Item("KPrice3") = ""
        dtHead.Rows(nInitIndex).Item("KTotal3") = ""
        dtHead.Rows(nInitIndex).Item("KPrice4") = ""
        dtHead.Rows(nInitIndex).Item("KTotal4") = ""
    End Sub
    ''' <summary>
    ''' For every row of dtHead, overwrites sTargetField with the value in sSourceField; an empty
    ''' table is left unchanged. Both names must be columns of dtHead, and the source value must fit
    ''' the target column's type.
    ''' </summary>
    Public Sub CopyField(ByVal sSourceField As String, ByVal sTargetField As String)
        Dim lP As Integer
        For lP = 0 To dtHead.Rows.Count - 1
            dtHead.Rows(lP).Item(sTargetField) = dtHead.Rows(lP).Item(sSourceField)
        Next
    End Sub
    ''' <summary>
    ''' sWhere is a DataColumn filter expression such as HeadNo = 3. The filter is set on dvHead and
    ''' stays there after the call, so the view shows only the matching rows until something resets
    ''' RowFilter.
    ''' </summary>
    Public Function IsExistQuery(ByVal sWhere As String) As Boolean
        dvHead.RowFilter = sWhere
        Return (dvHead.Count > 0)
    End Function
    ''' <summary>
    ''' Returns the matching rows from DataTable.Select, or an empty array when none match, and
    ''' leaves dvHead's filter alone.
    ''' </summary>
    Public Function GetDataRows(ByVal sWhere As String) As DataRow()
        Dim drGet As DataRow() = dtHead.Select(sWhere)
        Return drGet
    End Function
    ''' <summary>
    ''' The running maximum starts at 0, so an empty table returns 0; for example, HeadNo values 3,
    ''' 7 and 5 give 7.
    ''' </summary>
    Public Function GetHeadNoMax() As Integer
        Dim lP As Integer
        Dim lMaxNumber As Integer = 0
        For lP = 0 To dtHead.Rows.Count - 1
            If lMaxNumber < dtHead.Rows(lP).Item("HeadNo") Then
                lMaxNumber = dtHead.Rows(lP).Item("HeadNo")
            End If
        Next
        Return lMaxNumber
    End Function
    ''' <summary>
    ''' Works the same way with a running minimum that also starts at 0, so an empty table returns
    ''' 0; for example, HeadNo values 4, -2 and 1 give -2.
    ''' </summary>
    Public Function GetHeadNoMin() As Integer
        Dim lP As Integer
        Dim lMinNumber As Integer = 0
        For lP = 0 To dtHead.Rows.Count - 1
            If lMinNumber > dtHead.Rows(lP).Item("HeadNo") Then
                lMinNumber = dtHead.Rows(lP).Item("HeadNo")
            End If
        Next
        Return lMinNumber
    End Function
End Class

' Each Save_ routine reads the chosen value for one expense item with GetExpDetailValue, keeps it
' in the matching mValue field, then calls gclsDataExp.Add with meExpTemp and an item number and
' sets Result and the LclStr fields, which the code treats as belonging to that call's item. Some
' routines write unconditionally, others only when the value is above -1, and some write the same
' value under two item numbers. Every routine runs under On Error Resume Next and clears Err at
' its end, so a failure leaves a partly filled item and the caller sees no error. Save_一般管理費 reads
' the value Save_工種区分 stores in mValue.工種区分.
Option Strict Off
Option Explicit On
Partial Friend Class formExpCalc
	Inherits System.Windows.Forms.Form

	'工種の区分
    Private Sub Save_工種区分(ByVal nMdl As Integer)

        ' Execution continues past a failing GetExpDetailValue or Add, so the remaining
        ' assignments still run.
        On Error Resume Next

        ' nMdl is both the detail index read and the item number written, unlike the routines
        ' below that use fixed numbers.
        mValue.工種区分.Value = GetExpDetailValue(nMdl)

        gclsDataExp.Add(meExpTemp, nMdl, -1, -1)
        gclsDataExp.Result = mValue.工種区分.Value
        gclsDataExp.LclStr1 = mValue.工種区分.Name1
        gclsDataExp.LclStr2 = mValue.工種区分.Name2
        gclsDataExp.LclStr3 = mValue.工種区分.Name3

        ' Clearing here leaves Err empty for the caller's own error checks.
        If Err.Number Then Err.Clear()

    End Sub

    '工事場所による補正
    Private Sub Save_工事場所(ByVal nMdl As Integer)

        On Error Resume Next

        mValue.工事場所.Value = GetExpDetailValue(nMdl)

        gclsDataExp.Add(meExpTemp, nMdl, -1, -1)
        gclsDataExp.Result = mValue.工事場所.Value
        gclsDataExp.LclStr1 = mValue.工事場所.Name1
        gclsDataExp.LclStr2 = mValue.工事場所.Name2

        If Err.Number Then Err.Clear()

    End Sub

    '砂防工事の補正
    Private Sub Save_砂防工事()

        On Error Resume Next

        mValue.砂防補正.Value = GetExpDetailValue(13)

        ' A value of -1 or lower writes nothing, so the item is left out of gclsDataExp.
        If mValue.砂防補正.Value > -1 Then
            gclsDataExp.Add(meExpTemp, 13, -1, -1)
            gclsDataExp.Result = mValue.砂防補正.Value
            gclsDataExp.LclStr1 = mValue.砂防補正.Name1
            gclsDataExp.LclStr2 = mValue.砂防補正.Name2
        End If

        If Err.Number Then Err.Clear()

    End Sub

    '大都市補正
    Private Sub Save_大都市補正()

        On Error Resume Next

        mValue.大都市補正.Value = GetExpDetailValue(27)

        If mValue.大都市補正.Value > -1 Then
            gclsDataExp.Add(meExpTemp, 27, -1, -1)
            gclsDataExp.Result = mValue.大都市補正.Value
            gclsDataExp.LclStr1 = mValue.大都市補正.Name1
            gclsDataExp.LclStr2 = mValue.大都市補正.Name2

            ' The same value and names are written again under item 28, so items 27 and 28 always
            ' match.
            gclsDataExp.Add(meExpTemp, 28, -1, -1)
            gclsDataExp.Result = mValue.大都市補正.Value
            gclsDataExp.LclStr1 = mValue.大都市補正.Name1
            gclsDataExp.LclStr2 = mValue.大都市補正.Name2
        End If

        If Err.Number Then Err.Clear()

    End Sub

    '被災地
    Private Sub Save_被災地労働()

        On Error Resume Next

        mValue.被災地労働.Value = GetExpDetailValue(33)

        If mValue.被災地労働.Value > -1 Then
            gclsDataExp.Add(meExpTemp, 33, -1, -1)
            gclsDataExp.Result = mValue.被災地労働.Value
            gclsDataExp.LclStr1 = mValue.被災地労働.Name1
            gclsDataExp.LclStr2 = mValue.被災地労働.Name2

            ' Item 34 repeats item 33's value and names.
            gclsDataExp.Add(meExpTemp, 34, -1, -1)
            gclsDataExp.Result = mValue.被災地労働.Value
            gclsDataExp.LclStr1 = mValue.被災地労働.Name1
            gclsDataExp.LclStr2 = mValue.被災地労働.Name2
        End If

        If Err.Number Then Err.Clear()

    End Sub

    '市街地特別補正
    Private Sub Save_市街地特別()

        On Error Resume Next

        mValue.市街地特別.Value = GetExpDetailValue(38)

        If mValue.市街地特別.Value > -1 Then
            gclsDataExp.Add(meExpTemp, 38, -1, -1)
            gclsDataExp.Result = mValue.市街地特別.Value
            gclsDataExp.LclStr1 = mValue.市街地特別.Name1
            gclsDataExp.LclStr2 = mValue.市街地特別.Name2
            ' Item 39 repeats item 38's value and names.
            gclsDataExp.Add(meExpTemp, 39, -1, -1)
            gclsDataExp.Result = mValue.市街地特別.Value
            gclsDataExp.LclStr1 = mValue.市街地特別.Name1
            gclsDataExp.LclStr2 = mValue.市街地特別.Name2
        End If

        If Err.Number Then Err.Clear()

    End Sub

    '機器据付間接費
    Private Sub Save_機器間接費()

        Dim i As Integer

        On Error Resume Next

        mValue.機器間接費.Value = GetExpDetailValue(29)
        If mValue.機器間接費.Value > -1 Then
            gclsDataExp.Add(meExpTemp, 29, -1, -1)
            gclsDataExp.Result = mValue.機器間接費.Value
            gclsDataExp.LclStr1 = mValue.機器間接費.Name1
            gclsDataExp.LclStr2 = mValue.機器間接費.Name2

            '機器の個数
            gclsDataExp.Add(meExpTemp, 35, -1, -1)
            gclsDataExp.Result = mudtKiki.lSetubiIndex       '機器の個数

            '通常機器
            gclsDataExp.Add(meExpTemp, 35, -2000, -1)
            ' Sub-key -2000 heads the normal-equipment list and holds UBound, the highest index,
            ' which is one less than the element count: five codes give 4.
            gclsDataExp.Result = UBound(mudtKiki.sCode)     '110902
            For i = 0 To UBound(mudtKiki.sCode)
                ' Index i is written under sub-key -(1999 - i), so 0 gives -1999 and 998 gives
                ' -1001; stopping at 998 keeps index 999 from producing -1000, the self-work
                ' header's key.
                If i > 998 Then Exit For
                ' Empty codes are skipped, leaving gaps in the sub-key sequence rather than
                ' renumbering.
                If Len(mudtKiki.sCode(i)) > 0 Then
                    gclsDataExp.Add(meExpTemp, 35, -(1999 - i), -1)
                    gclsDataExp.LclStr1 = mudtKiki.sCode(i)
                    gclsDataExp.Result = mudtKiki.cQuantA(i)
                    gclsDataExp.Total = mudtKiki.cQuantB(i)
                End If
            Next
            '自己施工(鉛直投影用)
            gclsDataExp.Add(meExpTemp, 35, -1000, -1)
            gclsDataExp.Result = UBound(mudtKiki.sCodeSI)       '110902
            For i = 0 To UBound(mudtKiki.sCodeSI)
                If i > 998 Then Exit For
                If Len(mudtKiki.sCodeSI(i)) > 0 Then
                    ' Index 0 goes to -999, counting up toward zero, and the cap at 998 keeps the
                    ' key negative.
                    gclsDataExp.Add(meExpTemp, 35, -(999 - i), -1)
                    gclsDataExp.LclStr1 = mudtKiki.sCodeSI(i)
                    gclsDataExp.Result = mudtKiki.cQuantSIA(i)
                    gclsDataExp.Total = mudtKiki.cQuantSIB(i)
                End If
            Next

            '機器損料の個数
            gclsDataExp.Add(meExpTemp, 37, -1, -1)
            gclsDataExp.Result = mudtKiki.lKikiIndex        '機器損料の個数
            '機器損料補正
            gclsDataExp.Add(meExpTemp, 37, -2, -1)
            ' The correction shares item 37 with the count, told apart by sub-key -2 versus -1.
            gclsDataExp.Result = mudtKiki.cKikiHosei        '機器損料補正
        End If

        If Err.Number Then Err.Clear()

    End Sub

    '一般管理費
    Private Sub Save_一般管理費()

        On Error Resume Next

        mValue.一般管理費率.Value = GetExpDetailValue(3)

        gclsDataExp.Add(meExpTemp, 3, -1, -1)
        gclsDataExp.LclStr3 = mValue.一般管理費率.Name3
        ' Result here is a selector, not the rate read above: 2 only for the road display with
        ' 工種区分 equal to 7, otherwise 1.
        Select Case meExpTemp
            Case mdlMe.genumExpDisp.eDouro
                If mValue.工種区分.Value = 7 Then
                    gclsDataExp.Result = 2
                Else
                    gclsDataExp.Result = 1
                End If
            Case Else
                gclsDataExp.Result = 1
        End Select
        gclsDataExp.LclStr2 = ""

        If Err.Number Then Err.Clear()

    End Sub

    '契約保障
    Private Sub Save_契約保障()

        On Error Resume Next

        mValue.契約保障.Value = GetExpDetailValue(10)

        ' Unlike the gated routines, this item is written even when the value is -1.
        gclsDataExp.Add(meExpTemp, 10, -1, -1)
        gclsDataExp.Result = mValue.契約保障.Value
        gclsDataExp.LclStr1 = mValue.契約保障.Name1
        gclsDataExp.LclStr2 = mValue.契約保障.Name2
        gclsDataExp.LclStr3 = mValue.契約保障.Name3

        If Err.Number Then Err.Clear()

    End Sub

    '前払い金の条件
    Private Sub Save_前払金()

        On Error Resume Next

        mValue.前払割合.Value = GetExpDetailValue(7)

        gclsDataExp.Add(meExpTemp, 7, -1, -1)
        gclsDataExp.Result = mValue.前払割合.Value
        gclsDataExp.LclStr1 = mValue.前払割合.Name1
        gclsDataExp.LclStr2 = mValue.前払割合.Name2
        gclsDataExp.LclStr3 = mValue.前払割合.Name3

        If Err.Number Then Err.Clear()

    End Sub

End Class

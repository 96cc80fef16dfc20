' Copies percentage rows from the form's rate grids into gclsDataExp records for the current
' display type meExpTemp and estimate index nMit. Each value is written by calling gclsDataExp.Add
' with a type, an item code, 1 and nMit, then setting Move and Result, so those two assignments
' must follow the Add they belong to. Grid rows are located by the value in their Mdl column, and
' a row that isn't found is skipped. A first pass runs only for types outside the listed ones and
' stores surcharge rates from gridRitu1. A second pass stores counts from gridRitu0 or gridRitu1,
' chosen by type and nMit.
Option Strict Off
Option Explicit On

Partial Friend Class formExpCalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' nMit is passed to every Add call as its last argument and also decides which grid the second
    ''' pass reads.
    ''' </summary>
    Private Sub Save_実行(ByVal nMit As Integer)

        ' Any error from a grid lookup or a record write is passed over, and execution continues
        ' with the next statement, so the remaining writes still run.
        On Error Resume Next

        Dim GridIndex As Integer
        Dim j As Integer
        Dim num As Integer      '代入する行数

        ' Decides whether Mdl row 52 is written in the Case Else branch of the second pass.
        Dim bKouhyou As Boolean
        ' Move value for every record written in the second pass; the first pass always uses 0.
        Dim e As Integer

        ' The listed types have empty cases and write nothing here; only other types, such as
        ' eDouro, reach Case Else.
        Select Case meExpTemp
            Case genumExpDisp.eKoukyo  '公共用施設
            Case genumExpDisp.eUser1, genumExpDisp.eUser2, genumExpDisp.eUser3, genumExpDisp.eUser4, genumExpDisp.eUser5
            Case genumExpDisp.eMinkan  '民間建物
            Case genumExpDisp.eDenki  '電気供給施設
            Case genumExpDisp.eSuidouSai   '水道廃水施設
            Case Else
                '○割増率
                With Me.gridRitu1
                    '■地盤条件割増(占用)
                    GridIndex = .FindRow(51, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        ' Mdl 51 stores its Per value under item 2 and resets items 5 and 11 to 0,
                        ' all with Move 0.
                        Call gclsDataExp.Add(meExpTemp, 2, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = .Item(GridIndex, "Per")
                        Call gclsDataExp.Add(meExpTemp, 5, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 0

                        Call gclsDataExp.Add(meExpTemp, 11, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 0


                        ' Only eDouro also gets item 14, set to 1.
                        Select Case meExpTemp
                            Case genumExpDisp.eDouro
                                'インフラ施設
                                Call gclsDataExp.Add(meExpTemp, 14, 1, nMit)
                                gclsDataExp.Move = 0
                                gclsDataExp.Result = 1

                        End Select
                    End If

                    '■以内(建築物制限)
                    GridIndex = .FindRow(52, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        ' Mdl 52 stores Per under item 8 and resets item 6 to 0.
                        Call gclsDataExp.Add(meExpTemp, 8, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = .Item(GridIndex, "Per")
                        Call gclsDataExp.Add(meExpTemp, 6, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 0
                    End If

                    '■建ぺい率(建築面積制限)
                    GridIndex = .FindRow(53, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        ' Mdl 53 stores Per under item 1 and resets items 4, 13 and 21 to 0.
                        Call gclsDataExp.Add(meExpTemp, 1, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = .Item(GridIndex, "Per")
                        Call gclsDataExp.Add(meExpTemp, 4, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 0


                        Call gclsDataExp.Add(meExpTemp, 13, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 0

                        Call gclsDataExp.Add(meExpTemp, 21, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 0

                    End If

                    '■容量
                    GridIndex = .FindRow(54, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        ' Mdl 54 stores Per under item 3, sets item 7 to 1 rather than 0, and
                        ' resets item 10 to 0.
                        Call gclsDataExp.Add(meExpTemp, 3, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = .Item(GridIndex, "Per")
                        Call gclsDataExp.Add(meExpTemp, 7, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 1
                        Call gclsDataExp.Add(meExpTemp, 10, 1, nMit)
                        gclsDataExp.Move = 0
                        gclsDataExp.Result = 0
                    End If

                End With

        End Select

        ' Picks grid index j and Move value e. Example: eMinkan with nMit 2 gives j 0 and e 0, so
        ' gridRitu0 is read and records get Move 0; eMinkan with nMit 1 gives j 1 and e 1. Other
        ' types use nMit itself as j, with Move 1.
        Select Case meExpTemp
            Case genumExpDisp.eMinkan
                Select Case nMit
                    Case 0, 2, 3
                        j = 0
                        e = 0
                    Case Else
                        j = 1
                        e = 1
                End Select

            Case Else

                j = nMit
                e = 1

        End Select


        ' Choose counts from 1, hence j + 1: j 0 selects gridRitu0 and j 1 selects gridRitu1.
        With Choose(j + 1, Me.gridRitu0, Me.gridRitu1)

            Select Case meExpTemp

                ' Item codes differ from Mdl numbers here: Mdl 51 goes to item 54, 53 to 51 and 54
                ' to 53, while 55 and 56 keep their own numbers. Mdl 52 is not read.
                Case genumExpDisp.eDenki  '電気供給施設
                    '■数 (公表)

                    GridIndex = .FindRow(51, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 54, 1, nMit)
                        gclsDataExp.Move = e

                        ' The Per cell passes through ThatsNullNum with fallback 0 and then
                        ' through GW_RoundDown with 2 before it is stored; every count below is
                        ' converted the same way.
                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)

                    End If
                    '■数 (不公表)
                    GridIndex = .FindRow(53, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 51, 1, nMit)
                        gclsDataExp.Move = e
                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)

                    End If

                    '■数 (非公表)
                    GridIndex = .FindRow(54, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 53, 1, nMit)
                        gclsDataExp.Move = e
                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)
                    End If
                    '■数 (簡易)
                    GridIndex = .FindRow(55, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 55, 1, nMit)
                        gclsDataExp.Move = e
                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)
                    End If

                    GridIndex = .FindRow(56, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 56, 1, nMit)
                        gclsDataExp.Move = e
                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)
                    End If

                Case genumExpDisp.eSuidouSai
                    ' Each Mdl value from 51 to 58 doubles as its item code, so Mdl 57 becomes
                    ' item 57. A missing row is skipped and the loop goes on.
                    For num = 51 To 58

                        GridIndex = .FindRow(num, 0, .Cols("Mdl").Index, True, True, False)
                        If GridIndex > -1 Then

                            Call gclsDataExp.Add(meExpTemp, num, 1, nMit)
                            gclsDataExp.Move = e

                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)

                        End If

                    Next num

                ' Other types store Mdl 51, 53 and 54 under the same item numbers, and store 52
                ' only when bKouhyou is set.
                Case Else

                    '■数 (公表)
                    GridIndex = .FindRow(51, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 51, 1, nMit)
                        gclsDataExp.Move = e

                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)

                    End If

                    ' Reset before the test, so eMinkan and eKoukyo never write item 52.
                    bKouhyou = False
                    Select Case meExpTemp
                        Case genumExpDisp.eMinkan, genumExpDisp.eKoukyo
                        Case Else
                            ' For the remaining types the flag is set only when
                            ' mValue.ImageUp.Value equals 1.
                            If (mValue.ImageUp.Value) = 1 Then
                                bKouhyou = True
                            End If
                    End Select
                    '■数 (不公表)
                    If (bKouhyou = True) Then
                        GridIndex = .FindRow(52, 0, .Cols("Mdl").Index, True, True, False)
                        If GridIndex > -1 Then
                            Call gclsDataExp.Add(meExpTemp, 52, 1, nMit)
                            gclsDataExp.Move = e
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)

                        End If
                    End If
                    '■数 (非公表)
                    GridIndex = .FindRow(53, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 53, 1, nMit)
                        gclsDataExp.Move = e
                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)
                    End If
                    '■数 (大きさ制限)
                    GridIndex = .FindRow(54, 0, .Cols("Mdl").Index, True, True, False)
                    If GridIndex > -1 Then
                        Call gclsDataExp.Add(meExpTemp, 54, 1, nMit)
                        gclsDataExp.Move = e
                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(GridIndex, "Per"), 0), 2)
                    End If
            End Select
        End With

        ' Clears any error left behind by Resume Next, so Err.Number reads 0 once the last write
        ' is done.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class

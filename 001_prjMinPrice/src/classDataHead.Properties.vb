' Exposes the fields of one row of the DataTable dtHead as properties and moves a cursor,
' mlCurrentPos, over its rows. Each property reads or writes the column of the same name in
' dtHead.Rows(mlCurrentPos), but only when CheckCurrentPotion() returns True; otherwise reads
' return a default and writes are dropped. GetData and SetData do the same for a column whose name
' is given at run time. Add appends a row, puts the cursor on it and sets bNeedSort, so the next
' MoveFirst or MoveLast calls Sort before repositioning. MoveNext and MovePrevious only step
' mlCurrentPos by one.
Partial Public Class classDataHead


    ''' <summary>
    ''' Reads and writes column FTotal2 of the current row; every String property below repeats this
    ''' shape with its own column name. The literal column name must exist in dtHead's schema, or
    ''' the DataRow indexer throws at run time, and nothing in these accessors catches that error.
    ''' </summary>
    Public Property FTotal2() As String
        Get
            ' Starts at "0" so that a read with no valid current row returns the text "0" rather
            ' than Nothing; the same "0" fallback is used further down for text columns such as
            ' UserCode and Reference.
            Dim sFTotal2 As String = "0"
            ' The row is touched only after CheckCurrentPotion() returns True. MoveNext and
            ' MovePrevious never limit mlCurrentPos themselves, so this call is the only guard
            ' between the cursor value and the Rows indexer.
            If CheckCurrentPotion() Then
                ' The raw cell Object is passed through ThatsNull and its result is returned, so
                ' any handling of the stored value, including a DBNull cell, is decided there and
                ' not in this getter.
                sFTotal2 = ThatsNull(dtHead.Rows(mlCurrentPos)("FTotal2"))
            End If
            Return sFTotal2
        End Get
        Set(ByVal Value As String)
            ' When CheckCurrentPotion() returns False the assignment is skipped without an error,
            ' so a caller cannot tell from the setter alone that the value was not stored.
            If CheckCurrentPotion() Then
                ' Value also goes through ThatsNull on the way in, so writes and reads of the same
                ' column pass through the same helper.
                dtHead.Rows(mlCurrentPos)("FTotal2") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price and Total columns that share an index are separate cells. Setting a price here does
    ''' not touch the matching total, so any total has to be computed and written by the caller.
    ''' </summary>
    Public Property FPrice3() As String
        Get
            Dim sFPrice3 As String = "0"
            If CheckCurrentPotion() Then
                sFPrice3 = ThatsNull(dtHead.Rows(mlCurrentPos)("FPrice3"))
            End If
            Return sFPrice3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("FPrice3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property FTotal3() As String
        Get
            Dim sFTotal3 As String = "0"
            If CheckCurrentPotion() Then
                sFTotal3 = ThatsNull(dtHead.Rows(mlCurrentPos)("FTotal3"))
            End If
            Return sFTotal3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("FTotal3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property FPrice4() As String
        Get
            Dim sFPrice4 As String = "0"
            If CheckCurrentPotion() Then
                sFPrice4 = ThatsNull(dtHead.Rows(mlCurrentPos)("FPrice4"))
            End If
            Return sFPrice4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("FPrice4") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property FTotal4() As String
        Get
            Dim sFTotal4 As String = "0"
            If CheckCurrentPotion() Then
                sFTotal4 = ThatsNull(dtHead.Rows(mlCurrentPos)("FTotal4"))
            End If
            Return sFTotal4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("FTotal4") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The S group starts here with the same read and write rules; SPrice1 through STotal4 map to
    ''' eight columns in index order, price before total.
    ''' </summary>
    Public Property SPrice1() As String
        Get
            Dim sSPrice1 As String = "0"
            If CheckCurrentPotion() Then
                sSPrice1 = ThatsNull(dtHead.Rows(mlCurrentPos)("SPrice1"))
            End If
            Return sSPrice1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("SPrice1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property STotal1() As String
        Get
            Dim sSTotal1 As String = "0"
            If CheckCurrentPotion() Then
                sSTotal1 = ThatsNull(dtHead.Rows(mlCurrentPos)("STotal1"))
            End If
            Return sSTotal1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("STotal1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property SPrice2() As String
        Get
            Dim sSPrice2 As String = "0"
            If CheckCurrentPotion() Then
                sSPrice2 = ThatsNull(dtHead.Rows(mlCurrentPos)("SPrice2"))
            End If
            Return sSPrice2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("SPrice2") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each setter changes only the row at mlCurrentPos; to update STotal2 on several rows the
    ''' caller must move the cursor to each row in turn.
    ''' </summary>
    Public Property STotal2() As String
        Get
            Dim sSTotal2 As String = "0"
            If CheckCurrentPotion() Then
                sSTotal2 = ThatsNull(dtHead.Rows(mlCurrentPos)("STotal2"))
            End If
            Return sSTotal2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("STotal2") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property SPrice3() As String
        Get
            Dim sSPrice3 As String = "0"
            If CheckCurrentPotion() Then
                sSPrice3 = ThatsNull(dtHead.Rows(mlCurrentPos)("SPrice3"))
            End If
            Return sSPrice3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("SPrice3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property STotal3() As String
        Get
            Dim sSTotal3 As String = "0"
            If CheckCurrentPotion() Then
                sSTotal3 = ThatsNull(dtHead.Rows(mlCurrentPos)("STotal3"))
            End If
            Return sSTotal3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("STotal3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property SPrice4() As String
        Get
            Dim sSPrice4 As String = "0"
            If CheckCurrentPotion() Then
                sSPrice4 = ThatsNull(dtHead.Rows(mlCurrentPos)("SPrice4"))
            End If
            Return sSPrice4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("SPrice4") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property STotal4() As String
        Get
            Dim sSTotal4 As String = "0"
            If CheckCurrentPotion() Then
                sSTotal4 = ThatsNull(dtHead.Rows(mlCurrentPos)("STotal4"))
            End If
            Return sSTotal4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("STotal4") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Z group mirrors the S group column for column, with the same "0" fallback and the same
    ''' silent skip on writes.
    ''' </summary>
    Public Property ZPrice1() As String
        Get
            Dim sZPrice1 As String = "0"
            If CheckCurrentPotion() Then
                sZPrice1 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZPrice1"))
            End If
            Return sZPrice1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZPrice1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property ZTotal1() As String
        Get
            Dim sZTotal1 As String = "0"
            If CheckCurrentPotion() Then
                sZTotal1 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZTotal1"))
            End If
            Return sZTotal1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZTotal1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property ZPrice2() As String
        Get
            Dim sZPrice2 As String = "0"
            If CheckCurrentPotion() Then
                sZPrice2 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZPrice2"))
            End If
            Return sZPrice2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZPrice2") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property ZTotal2() As String
        Get
            Dim sZTotal2 As String = "0"
            If CheckCurrentPotion() Then
                sZTotal2 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZTotal2"))
            End If
            Return sZTotal2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZTotal2") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ZPrice3 and ZTotal3 are independent like the other pairs; reading a total never recomputes
    ''' it from the price.
    ''' </summary>
    Public Property ZPrice3() As String
        Get
            Dim sZPrice3 As String = "0"
            If CheckCurrentPotion() Then
                sZPrice3 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZPrice3"))
            End If
            Return sZPrice3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZPrice3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property ZTotal3() As String
        Get
            Dim sZTotal3 As String = "0"
            If CheckCurrentPotion() Then
                sZTotal3 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZTotal3"))
            End If
            Return sZTotal3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZTotal3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property ZPrice4() As String
        Get
            Dim sZPrice4 As String = "0"
            If CheckCurrentPotion() Then
                sZPrice4 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZPrice4"))
            End If
            Return sZPrice4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZPrice4") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property ZTotal4() As String
        Get
            Dim sZTotal4 As String = "0"
            If CheckCurrentPotion() Then
                sZTotal4 = ThatsNull(dtHead.Rows(mlCurrentPos)("ZTotal4"))
            End If
            Return sZTotal4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("ZTotal4") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Outline1 to Outline8 are plain String accessors too; when no row is current they also yield
    ''' "0", which shows up literally if a caller displays the value as text.
    ''' </summary>
    Public Property Outline1() As String
        Get
            Dim sOutline1 As String = "0"
            If CheckCurrentPotion() Then
                sOutline1 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline1"))
            End If
            Return sOutline1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property Outline2() As String
        Get
            Dim sOutline2 As String = "0"
            If CheckCurrentPotion() Then
                sOutline2 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline2"))
            End If
            Return sOutline2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline2") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property Outline3() As String
        Get
            Dim sOutline3 As String = "0"
            If CheckCurrentPotion() Then
                sOutline3 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline3"))
            End If
            Return sOutline3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property Outline4() As String
        Get
            Dim sOutline4 As String = "0"
            If CheckCurrentPotion() Then
                sOutline4 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline4"))
            End If
            Return sOutline4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline4") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A caller filling all eight Outline columns must have a valid current row before the first
    ''' assignment, or every write in the sequence is dropped.
    ''' </summary>
    Public Property Outline5() As String
        Get
            Dim sOutline5 As String = "0"
            If CheckCurrentPotion() Then
                sOutline5 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline5"))
            End If
            Return sOutline5
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline5") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property Outline6() As String
        Get
            Dim sOutline6 As String = "0"
            If CheckCurrentPotion() Then
                sOutline6 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline6"))
            End If
            Return sOutline6
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline6") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property Outline7() As String
        Get
            Dim sOutline7 As String = "0"
            If CheckCurrentPotion() Then
                sOutline7 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline7"))
            End If
            Return sOutline7
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline7") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property Outline8() As String
        Get
            Dim sOutline8 As String = "0"
            If CheckCurrentPotion() Then
                sOutline8 = ThatsNull(dtHead.Rows(mlCurrentPos)("Outline8"))
            End If
            Return sOutline8
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Outline8") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' hStand1 and hStand2 follow the same pattern; the property and column names use the
    ''' lower-case h as written, and the column lookup must match that name.
    ''' </summary>
    Public Property hStand1() As String
        Get
            Dim shStand1 As String = "0"
            If CheckCurrentPotion() Then
                shStand1 = ThatsNull(dtHead.Rows(mlCurrentPos)("hStand1"))
            End If
            Return shStand1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("hStand1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property hStand2() As String
        Get
            Dim shStand2 As String = "0"
            If CheckCurrentPotion() Then
                shStand2 = ThatsNull(dtHead.Rows(mlCurrentPos)("hStand2"))
            End If
            Return shStand2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("hStand2") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' UserCode keeps the "0" fallback, so a returned "0" cannot be told apart from a stored "0"
    ''' without checking the position first.
    ''' </summary>
    Public Property UserCode() As String
        Get
            Dim sUserCode As String = "0"
            If CheckCurrentPotion() Then
                sUserCode = ThatsNull(dtHead.Rows(mlCurrentPos)("UserCode"))
            End If
            Return sUserCode
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UserCode") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reference is handled exactly like UserCode: a String read through ThatsNull, with "0" when
    ''' CheckCurrentPotion() returns False.
    ''' </summary>
    Public Property Reference() As String
        Get
            Dim sReference As String = "0"
            If CheckCurrentPotion() Then
                sReference = ThatsNull(dtHead.Rows(mlCurrentPos)("Reference"))
            End If
            Return sReference
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Reference") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Makeday is held and returned as a String, not a Date, so any parsing or formatting happens
    ''' outside these accessors; with no current row a caller parsing it receives "0".
    ''' </summary>
    Public Property Makeday() As String
        Get
            Dim sMakeday As String = "0"
            If CheckCurrentPotion() Then
                sMakeday = ThatsNull(dtHead.Rows(mlCurrentPos)("Makeday"))
            End If
            Return sMakeday
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("Makeday") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' NewReCode and NewNowCode are independent String columns; writing one does not change the
    ''' other.
    ''' </summary>
    Public Property NewReCode() As String
        Get
            Dim sNewReCode As String = "0"
            If CheckCurrentPotion() Then
                sNewReCode = ThatsNull(dtHead.Rows(mlCurrentPos)("NewReCode"))
            End If
            Return sNewReCode
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("NewReCode") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property NewNowCode() As String
        Get
            Dim sNewNowCode As String = "0"
            If CheckCurrentPotion() Then
                sNewNowCode = ThatsNull(dtHead.Rows(mlCurrentPos)("NewNowCode"))
            End If
            Return sNewNowCode
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("NewNowCode") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ChangeFlg is the Integer accessor in this group: both read and write pass through
    ''' ThatsNullNum with 0 as the second argument, and the fallback when no row is current is the
    ''' number 0 rather than the text "0".
    ''' </summary>
    Public Property ChangeFlg() As Integer
        Get
            Dim sChangeFlg As Integer = 0
            If CheckCurrentPotion() Then
                ' The result of ThatsNullNum is assigned to an Integer and so is converted
                ' implicitly; a numeric value outside the Integer range would throw an overflow
                ' here, and this getter does not catch it.
                sChangeFlg = ThatsNullNum(dtHead.Rows(mlCurrentPos)("ChangeFlg"), 0)
            End If
            Return sChangeFlg
        End Get
        Set(ByVal Value As Integer)
            If CheckCurrentPotion() Then
                ' Value is already an Integer, yet it still passes through ThatsNullNum before
                ' being stored, matching the read path.
                dtHead.Rows(mlCurrentPos)("ChangeFlg") = ThatsNullNum(Value, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 表示 is the Boolean accessor; its getter converts the stored value through ThatsNullNum, but
    ''' its setter stores the Boolean directly.
    ''' </summary>
    Public Property 表示() As Boolean
        Get
            ' False is the fallback, so with no current row the flag reads as off.
            Dim b表示 As Boolean = False
            If CheckCurrentPotion() Then
                ' The ThatsNullNum result is converted to Boolean implicitly: for a numeric result
                ' 0 gives False and any other number, such as 1 or -1, gives True.
                b表示 = ThatsNullNum(dtHead.Rows(mlCurrentPos)("表示"), 0)
            End If
            Return b表示
        End Get
        Set(ByVal Value As Boolean)
            If CheckCurrentPotion() Then
                ' No ThatsNullNum step on the way in: the column receives a Boolean object, and a
                ' later read sends that value through ThatsNullNum before converting it back to
                ' Boolean.
                dtHead.Rows(mlCurrentPos)("表示") = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The UKPrice and UGPrice columns alternate per index from 1 to 4 and follow the String
    ''' pattern; unlike the F, S, Z and K groups they have no Total columns among these accessors.
    ''' </summary>
    Public Property UKPrice1() As String
        Get
            Dim sUKPrice1 As String = "0"
            If CheckCurrentPotion() Then
                sUKPrice1 = ThatsNull(dtHead.Rows(mlCurrentPos)("UKPrice1"))
            End If
            Return sUKPrice1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UKPrice1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property UGPrice1() As String
        Get
            Dim sUGPrice1 As String = "0"
            If CheckCurrentPotion() Then
                sUGPrice1 = ThatsNull(dtHead.Rows(mlCurrentPos)("UGPrice1"))
            End If
            Return sUGPrice1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UGPrice1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property UKPrice2() As String
        Get
            Dim sUKPrice2 As String = "0"
            If CheckCurrentPotion() Then
                sUKPrice2 = ThatsNull(dtHead.Rows(mlCurrentPos)("UKPrice2"))
            End If
            Return sUKPrice2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UKPrice2") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property UGPrice2() As String
        Get
            Dim sUGPrice2 As String = "0"
            If CheckCurrentPotion() Then
                sUGPrice2 = ThatsNull(dtHead.Rows(mlCurrentPos)("UGPrice2"))
            End If
            Return sUGPrice2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UGPrice2") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property UKPrice3() As String
        Get
            Dim sUKPrice3 As String = "0"
            If CheckCurrentPotion() Then
                sUKPrice3 = ThatsNull(dtHead.Rows(mlCurrentPos)("UKPrice3"))
            End If
            Return sUKPrice3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UKPrice3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property UGPrice3() As String
        Get
            Dim sUGPrice3 As String = "0"
            If CheckCurrentPotion() Then
                sUGPrice3 = ThatsNull(dtHead.Rows(mlCurrentPos)("UGPrice3"))
            End If
            Return sUGPrice3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UGPrice3") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' UKPrice4 and UGPrice4 end the UK and UG group; as with the others, a write made while
    ''' CheckCurrentPotion() returns False is dropped without error.
    ''' </summary>
    Public Property UKPrice4() As String
        Get
            Dim sUKPrice4 As String = "0"
            If CheckCurrentPotion() Then
                sUKPrice4 = ThatsNull(dtHead.Rows(mlCurrentPos)("UKPrice4"))
            End If
            Return sUKPrice4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UKPrice4") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property UGPrice4() As String
        Get
            Dim sUGPrice4 As String = "0"
            If CheckCurrentPotion() Then
                sUGPrice4 = ThatsNull(dtHead.Rows(mlCurrentPos)("UGPrice4"))
            End If
            Return sUGPrice4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("UGPrice4") = ThatsNull(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' KPrice and KTotal pairs for indexes 1 to 4 follow the same shape as the S and Z groups.
    ''' </summary>
    Public Property KPrice1() As String
        Get
            Dim sKPrice1 As String = "0"
            If CheckCurrentPotion() Then
                sKPrice1 = ThatsNull(dtHead.Rows(mlCurrentPos)("KPrice1"))
            End If
            Return sKPrice1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KPrice1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property KTotal1() As String
        Get
            Dim sKTotal1 As String = "0"
            If CheckCurrentPotion() Then
                sKTotal1 = ThatsNull(dtHead.Rows(mlCurrentPos)("KTotal1"))
            End If
            Return sKTotal1
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KTotal1") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property KPrice2() As String
        Get
            Dim sKPrice2 As String = "0"
            If CheckCurrentPotion() Then
                sKPrice2 = ThatsNull(dtHead.Rows(mlCurrentPos)("KPrice2"))
            End If
            Return sKPrice2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KPrice2") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property KTotal2() As String
        Get
            Dim sKTotal2 As String = "0"
            If CheckCurrentPotion() Then
                sKTotal2 = ThatsNull(dtHead.Rows(mlCurrentPos)("KTotal2"))
            End If
            Return sKTotal2
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KTotal2") = ThatsNull(Value)
            End If
        End Set
    End Property
    Public Property KPrice3() As String
        Get
            Dim sKPrice3 As String = "0"
            If CheckCurrentPotion() Then
                sKPrice3 = ThatsNull(dtHead.Rows(mlCurrentPos)("KPrice3"))
            End If
            Return sKPrice3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KPrice3") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property KTotal3() As String
        Get
            Dim sKTotal3 As String = "0"
            If CheckCurrentPotion() Then
                sKTotal3 = ThatsNull(dtHead.Rows(mlCurrentPos)("KTotal3"))
            End If
            Return sKTotal3
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KTotal3") = ThatsNull(Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' KPrice4 and KTotal4 are the last typed accessors; any other column of dtHead can be reached
    ''' only through GetData and SetData.
    ''' </summary>
    Public Property KPrice4() As String
        Get
            Dim sKPrice4 As String = "0"
            If CheckCurrentPotion() Then
                sKPrice4 = ThatsNull(dtHead.Rows(mlCurrentPos)("KPrice4"))
            End If
            Return sKPrice4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KPrice4") = ThatsNull(Value)
            End If
        End Set
    End Property

    Public Property KTotal4() As String
        Get
            Dim sKTotal4 As String = "0"
            If CheckCurrentPotion() Then
                sKTotal4 = ThatsNull(dtHead.Rows(mlCurrentPos)("KTotal4"))
            End If
            Return sKTotal4
        End Get
        Set(ByVal Value As String)
            If CheckCurrentPotion() Then
                dtHead.Rows(mlCurrentPos)("KTotal4") = ThatsNull(Value)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads any column of the current row by name and returns the raw cell Object without
    ''' ThatsNull, so a null cell comes back as DBNull.Value rather than as a String.
    ''' </summary>
    Public Function GetData(ByVal sFieldName As String) As Object
        ' The fallback here is an empty String, not the "0" the properties use, so with no current
        ' row GetData("FTotal2") returns "" while FTotal2 returns "0".
        Dim sData As Object = ""
        Try
            ' Uses the same CheckCurrentPotion() gate as the properties, so GetData and the typed
            ' getters agree on when a row is readable.
            If CheckCurrentPotion() Then
                sData = dtHead.Rows(mlCurrentPos)(sFieldName)
            End If
        Catch
            ' Any exception from the lookup, such as a column name that dtHead does not have, is
            ' discarded and the "" fallback is returned, so a misspelled sFieldName looks the same
            ' as a missing row.
            Err.Clear()
        End Try
        GetData = sData
    End Function

    ''' <summary>
    ''' Writes oValue into the named column of the current row as given, with no ThatsNull step and
    ''' no CheckCurrentPotion() gate, unlike the typed setters.
    ''' </summary>
    Public Sub SetData(ByVal sFieldName As String, ByVal oValue As Object)

        Try
            ' An mlCurrentPos outside the row range, an unknown column name or a value the column
            ' rejects all throw here and land in the Catch, so a failed write leaves the row
            ' unchanged and the caller is not told.
            dtHead.Rows(mlCurrentPos)(sFieldName) = oValue

        Catch
            ' Err.Clear resets the VB Err object, which the Catch fills in, so later code that
            ' tests Err.Number does not see this failure.
            Err.Clear()
        End Try

    End Sub


    ''' <summary>
    ''' Appends an empty row to dtHead, makes it current and runs Init on it; the table is then
    ''' marked unsorted until the next MoveFirst or MoveLast.
    ''' </summary>
    Public Function Add() As Boolean
        Dim bRet As Boolean = False
        Dim newRow As DataRow
        ' NewRow builds a row with dtHead's columns, but that row is not part of the table until
        ' Rows.Add on the next line.
        newRow = dtHead.NewRow
        ' The new row always goes to the end of Rows, whatever order a previous Sort left the
        ' table in.
        dtHead.Rows.Add(newRow)
        ' With 3 rows already present the new row gets index 3 and the cursor moves to it, so the
        ' typed properties now address the new row.
        mlCurrentPos = dtHead.Rows.Count - 1
        ' Init receives the new row's index after the cursor has moved, so at this point
        ' mlCurrentPos and the argument both refer to the new row.
        Init(mlCurrentPos)
        ' bRet keeps its initial False, so mbNoMatch is set to True here and Add returns False on
        ' every call.
        mbNoMatch = Not bRet
        ' The flag is acted on only by MoveFirst and MoveLast; after Add, MoveNext or MovePrevious
        ' still walk the unsorted order with the new row last.
        bNeedSort = True
        Add = bRet
    End Function

    ''' <summary>
    ''' Puts the cursor on the first row, sorting first if rows were added since the last sort.
    ''' </summary>
    Public Sub MoveFirst()
        ' The sort runs before the cursor is reset because sorting can change which row sits at
        ' index 0; bNeedSort is not cleared in this method.
        If bNeedSort = True Then
            Call Sort()
        End If
        ' On an empty table index 0 has no row, and reads through the properties then rely on
        ' CheckCurrentPotion() to return their fallbacks.
        mlCurrentPos = 0
    End Sub

    ''' <summary>
    ''' Steps forward one row with no upper limit and no sort.
    ''' </summary>
    Public Sub MoveNext()
        ' From the last index of a 3-row table (2) this moves to 3, which equals Rows.Count and
        ' has no row, so loops must test the position themselves or stop on the property
        ' fallbacks.
        mlCurrentPos += 1
    End Sub

    ''' <summary>
    ''' Puts the cursor on the final row, sorting first if rows were added since the last sort.
    ''' </summary>
    Public Sub MoveLast()
        ' Sorting before reading Rows.Count - 1 means the cursor lands on the row that is last in
        ' sorted order, not on the row appended last.
        If bNeedSort = True Then
            Call Sort()
        End If

        ' Rows.Count - 1 gives -1 when dtHead is empty (0 rows → -1), leaving the cursor before
        ' the first row.
        mlCurrentPos = dtHead.Rows.Count - 1
    End Sub

    ''' <summary>
    ''' Steps back one row with no lower limit and never triggers Sort.
    ''' </summary>
    Public Sub MovePrevious()
        ' From index 0 this moves to -1, which is not a valid row index; later reads then depend
        ' on CheckCurrentPotion() for their fallbacks.
        mlCurrentPos -= 1
    End Sub


End Class

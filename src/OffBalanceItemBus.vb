' Wraps the off-balance item stored procedures as shared functions, so callers never touch the
' data layer directly. Each function puts a procedure name in the per-thread sp field. It then
' hands OffBalanceItemDataAccess either an OffBalanceItemEntity or a list of SqlParamValueEntity
' name/value pairs, and turns the returned DataSet into an ArrayList or Hashtable of entities or
' into its first DataTable. Write operations discard the DataSet and report 1.
' GetNewNumberOffBalanceItem builds the next sequential document number from the last stored one
' and a config flag read through ConfigBus.
Imports EntityTier
Imports DataAccessTier
Public Class OffBalanceItemBus

    ''' <summary>
    ''' Scratch entity reused by the loops, lookups and writes below. ThreadStatic gives each thread
    ''' its own copy, so calls running on different threads do not overwrite each other's value.
    ''' </summary>
    <ThreadStatic()> Private Shared Item As OffBalanceItemEntity
    ''' <summary>
    ''' Name of the procedure about to run; most functions set it just before calling the data layer
    ''' rather than relying on a value left by an earlier call.
    ''' </summary>
    <ThreadStatic()> Private Shared sp As String = String.Empty

    ''' <summary>
    ''' Runs the select-all procedure and wraps each row of the first table in a new entity; when
    ''' the data layer returns Nothing the list comes back empty rather than Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        sp = "spOffBalanceItem_SelectAction"
        Dim ds As DataSet = OffBalanceItemDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing Then
            For Each R As DataRow In ds.Tables(0).Rows
                ' Initilize the item pass in a Datarow
                Item = New OffBalanceItemEntity(R)
                ' Add to ArrayList
                arr.Add(Item)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim t As New DataTable
        sp = "spOffBalanceItem_SelectAction"
        Dim ds As DataSet = OffBalanceItemDataAccess.GetAction(sp, Nothing)
        ' Checking Tables.Count guards the ds.Tables(0) read; with no result an empty, unnamed
        ' DataTable is returned.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            t = ds.Tables(0)
            ' Gives the returned table the fixed name OffBalanceItem whatever name the data layer
            ' produced.
            t.TableName = "OffBalanceItem"
            Return t
        End If
        Return t
    End Function

    Public Shared Function ListInTimePeriod(ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataTable
        Dim t As New DataTable
        sp = "spOffBalanceItem_ListInTimePeriod"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@fromDate", fromDate))
        arr.Add(New SqlParamValueEntity("@toDate", toDate))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            t = ds.Tables(0)
            t.TableName = "OffBalanceItem"
            Return t
        End If
        Return t
    End Function

    ''' <summary>
    ''' Keys each entity by its ID. Hashtable.Add throws on a duplicate key, so two rows sharing an
    ''' ID make the whole call fail instead of one replacing the other.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim ha As New Hashtable
        sp = "spOffBalanceItem_SelectAction"
        Dim ds As DataSet = OffBalanceItemDataAccess.GetAction(sp, Nothing)
        If ds Is Nothing Then Return ha
        For Each R As DataRow In ds.Tables(0).Rows
            ' Initilize the user pass in a Datarow
            Item = New OffBalanceItemEntity(R)
            ' Add To HashTable
            ha.Add(Item.ID, Item)
        Next

        Return ha
    End Function
    ''' <summary>
    ''' Same row-to-entity loop as GetListArr but against the active-items procedure, so which rows
    ''' count as active is decided in the database.
    ''' </summary>
    Public Shared Function GetArrListActive() As ArrayList
        Dim arr As New ArrayList
        sp = "spOffBalanceItem_ListActive"
        Dim ds As DataSet = OffBalanceItemDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing Then
            For Each R As DataRow In ds.Tables(0).Rows
                ' Initilize the item pass in a Datarow
                Item = New OffBalanceItemEntity(R)
                ' Add to ArrayList
                arr.Add(Item)
            Next
        End If
        Return arr
    End Function
    ''' <summary>
    ''' Filters by type, month and year through three named parameters and returns entities, unlike
    ''' the Search functions, which return the raw table.
    ''' </summary>
    Public Shared Function ListByOffBalanceTypeID_Month_Year(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As ArrayList
        Dim arr As New ArrayList
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_ListByOffBalanceTypeID_Month_Year"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing Then
            For Each R As DataRow In ds.Tables(0).Rows
                ' Initilize the item pass in a Datarow
                Item = New OffBalanceItemEntity(R)
                ' Add to ArrayList
                arr.Add(Item)
            Next
        End If
        Return arr
    End Function
    ''' <summary>
    ''' Table form of GetArrListActive; unlike GetListTable it does not rename the table.
    ''' </summary>
    Public Shared Function GetTableListActive() As DataTable
        sp = "spOffBalanceItem_ListActive"
        Dim ds As DataSet = OffBalanceItemDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Only ID is set on the scratch entity before it is passed as the procedure input. The
    ''' procedure name is passed directly, so sp keeps whatever the last call on this thread set.
    ''' Only the first row is used; no row gives Nothing.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As OffBalanceItemEntity
        Item = New OffBalanceItemEntity
        Item.ID = ID
        Dim ds As DataSet = OffBalanceItemDataAccess.GetAction("spOffBalanceItem_GetItemByKey", Item)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New OffBalanceItemEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Reports whether the number is already used within the given type: any returned row means
    ''' True, while no DataSet or no rows means False.
    ''' </summary>
    Public Shared Function IsExistNumber(ByVal OffBalanceTypeID As Integer, ByVal Number As String) As Boolean
        sp = "spOffBalanceItem_IsExistNumber"
        Item = New OffBalanceItemEntity
        Item.OffBalanceTypeID = OffBalanceTypeID
        Item.Number = Number
        Dim ds As DataSet = OffBalanceItemDataAccess.GetAction(sp, Item)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The DataSet from the call is ignored and 1 is returned whatever the procedure did, so
    ''' callers cannot learn the outcome from the return value.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OffBalanceItemEntity) As Integer
        sp = "spOffBalanceItem_AddNew"
        OffBalanceItemDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As OffBalanceItemEntity) As Integer
        sp = "spOffBalanceItem_Update"
        OffBalanceItemDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same pattern as AddNew and Update; what Save does to the stored row is decided entirely by
    ''' its procedure.
    ''' </summary>
    Public Shared Function Save(ByVal obj As OffBalanceItemEntity) As Integer
        sp = "spOffBalanceItem_Save"
        OffBalanceItemDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As OffBalanceItemEntity) As Integer
        sp = "spOffBalanceItem_Delete"
        OffBalanceItemDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Builds an entity carrying only ID and Status, leaving its other fields at their defaults,
    ''' and returns 1 like the other writes.
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        sp = "spOffBalanceItem_UpdateStatus"
        Item = New OffBalanceItemEntity
        Item.ID = ID
        Item.Status = Status
        OffBalanceItemDataAccess.GetAction(sp, Item)
        Return 1
    End Function

    ''' <summary>
    ''' Loads every item through GetListHash just to test one key, so the cost grows with the whole
    ''' table, and a duplicate ID in the data makes this throw too.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds the next number for a type and period: a four-digit counter taken from the last
    ''' stored number, followed by /MMYY unless the PrefixYearMonth config turns that suffix off.
    ''' </summary>
    Public Shared Function GetNewNumberOffBalanceItem(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As String
        Try
            Dim newNumber As String = String.Empty
            sp = "spOffBalanceItem_GetNewNumberOffBalanceItem"
            Dim arrpr As New ArrayList
            arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
            arrpr.Add(New SqlParamValueEntity("@month", month))
            arrpr.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
            If ds Is Nothing Then Return String.Empty
            ' The first cell of the first row holds the last stored number; an empty result table
            ' makes Rows(0) throw, which the Catch turns into an empty string.
            Dim lastNumber As String = ds.Tables(0).Rows(0)(0).ToString()
            Dim IsPrefixDate As Boolean = True
            ' The suffix is dropped only when a PrefixYearMonth entry exists and its Value is
            ' exactly 00. Appending String.Empty turns a Nothing value into an empty string so the
            ' comparison still runs.
            If Not ConfigBus.GetItemByKey("PrefixYearMonth") Is Nothing Then
                If ConfigBus.GetItemByKey("PrefixYearMonth").Value & String.Empty = "00" Then
                    IsPrefixDate = False
                End If
            End If
            ' Only the first four characters are treated as the counter. Example: last number
            ' 0041/0324 gives 0041, then 42, then 00042, and Right keeps 0042. Padding with 000
            ' before Right keeps four digits; 9999 becomes 10000 and Right keeps 0000.
            If lastNumber.Length >= 4 Then
                lastNumber = lastNumber.Substring(0, 4)
                lastNumber = "000" & CStr(CInt(lastNumber) + 1)
                lastNumber = Right(lastNumber, 4)
                ' Month is zero-padded to two digits and year cut to its last two, so month 3 of
                ' 2024 gives 0042/0324.
                newNumber = lastNumber & IIf(IsPrefixDate, "/" & Right("00" & month.ToString(), 2) & Right(year.ToString(), 2), String.Empty)
                Return newNumber
            Else
                ' Values shorter than four characters, including an empty last number, restart the
                ' counter at 0001 with the same optional suffix.
                Return "0001" & IIf(IsPrefixDate, "/" & Right("00" & month.ToString(), 2) & Right(year.ToString(), 2), String.Empty)
            End If
        Catch ex As Exception
            ' A non-numeric counter makes CInt throw; the error is shown in a message box and an
            ' empty string returned, so callers must treat an empty string as failure.
            MsgBox(ex.ToString)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Each Search function sends the same type, month and year filter plus the search value; which
    ''' column is matched, and how, is up to the named procedure. An empty DataTable comes back when
    ''' there is no result.
    ''' </summary>
    Public Shared Function SearchByNumber(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchByNumber"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Here strSearch is a Date, so the procedure receives a date value rather than text.
    ''' </summary>
    Public Shared Function SearchByDate(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As Date) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchByDate"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByObjectName(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchByObjectName"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByTotalAmount(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchByTotalAmount"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByDetailAmount(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchByDetailAmount"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByDescription(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchByDescription"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByDetailDescription(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchByDetailDescription"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function


    ''' <summary>
    ''' Takes the same parameters as the single-field searches; the procedure decides which fields
    ''' the text is matched against.
    ''' </summary>
    Public Shared Function SearchAll(ByVal OffBalanceTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_SearchAll"
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", OffBalanceTypeID))
        arrpr.Add(New SqlParamValueEntity("@month", month))
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Filters only by year and type, with no month, and returns the first table or an empty one.
    ''' </summary>
    Public Shared Function ListByYear_OffBalanceTypeID(ByVal year As Integer, ByVal offBalanceTypeID As Integer) As DataTable
        Dim arrpr As New ArrayList
        sp = "spOffBalanceItem_ListByYear_OffBalanceTypeID"
        arrpr.Add(New SqlParamValueEntity("@year", year))
        arrpr.Add(New SqlParamValueEntity("@OffBalanceTypeID", offBalanceTypeID))
        Dim ds As DataSet = OffBalanceItemDataAccess.GetActionByAr(sp, arrpr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
End Class

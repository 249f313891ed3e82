' Wraps one data-access class so that callers get lists, tables, single records and flags for
' records of this kind without handling DataSets themselves. Each method builds its input, either
' as an entity with a few fields set or as an ArrayList of named SqlParamValueEntity values, and
' passes it with a command name to GetAction or GetActionByAr. It then turns the first returned
' table into entities, a Hashtable, a DataTable or a Boolean. All methods are Shared and keep no
' state between calls except two thread-static scratch fields that each call overwrites.
' GetNewNumberInnerImExport also reads a ConfigBus setting to decide the shape of the next
' document number.
Imports DataAccessTier
Imports EntityTier

Public Class InnerImExportBus
    ''' <summary>
    ''' Scratch entity reused as the parameter carrier by the key, number and status methods. It is
    ''' thread-static so that concurrent threads do not overwrite each other's carrier between
    ''' setting its fields and the data call.
    ''' </summary>
    <ThreadStatic()> Shared Private _Entity As InnerImExportEntity
    ''' <summary>
    ''' Holds the command name of the current call; each method assigns it before use, so its
    ''' earlier value never matters.
    ''' </summary>
    <ThreadStatic()> Shared strSQL As String = String.Empty

    ''' <summary>
    ''' Returns one entity per row of the first table, built through the DataRow constructor; a
    ''' Nothing DataSet gives an empty list rather than Nothing.
    ''' </summary>
    Shared Function GetListArr() As ArrayList
        Dim ArrList = New ArrayList
        strSQL = "InnerImExportSelectAll"
        Dim dstInnerImExports As DataSet = InnerImExportDataAccess.GetAction(strSQL, Nothing)
        If Not dstInnerImExports Is Nothing Then
            For Each dr As DataRow In dstInnerImExports.Tables(0).Rows
                Dim objInnerImExport As InnerImExportEntity = New InnerImExportEntity(dr)
                ArrList.Add(objInnerImExport)
            Next
        End If
        Return ArrList
    End Function

    ''' <summary>
    ''' Returns the first table renamed "InnerImExportEntity", which presumably lets consumers that
    ''' bind by table name find it. With no DataSet or no tables, callers get an empty, unnamed
    ''' table instead of Nothing.
    ''' </summary>
    Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        strSQL = "InnerImExportSelectAll"
        Dim ds As DataSet = InnerImExportDataAccess.GetAction(strSQL, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = "InnerImExportEntity"
            Return table
        End If
        Return table
    End Function

    ''' <summary>
    ''' Both dates go to the report command as named parameters. The result is shaped as in
    ''' GetListTable, with the same table name and the same empty-table fallback.
    ''' </summary>
    Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim table As New DataTable
        strSQL = "report_InnerImExport_ListInTimePeriod"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@fromDate", fromDate))
        arr.Add(New SqlParamValueEntity("@toDate", toDate))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = "InnerImExportEntity"
            Return table
        End If
        Return table
    End Function

    ''' <summary>
    ''' Keys each entity by its ID for lookups such as isExist. Hashtable.Add throws if two rows
    ''' share an ID, so the result relies on IDs being unique.
    ''' </summary>
    Shared Function GetListHash() As Hashtable
        Dim Hash = New Hashtable()
        strSQL = "InnerImExportSelectAll"
        Dim dstInnerImExports As DataSet = InnerImExportDataAccess.GetAction("InnerImExportSelectAll", Nothing)
        If Not dstInnerImExports Is Nothing Then
            For Each dr As DataRow In dstInnerImExports.Tables(0).Rows
                Dim objInnerImExport As InnerImExportEntity = New InnerImExportEntity(dr)
                Hash.Add(objInnerImExport.ID, objInnerImExport)
            Next
        End If
        Return Hash
    End Function

    ''' <summary>
    ''' Same row-to-entity loop as GetListArr, but against the status command with no parameters, so
    ''' any filtering happens on the database side.
    ''' </summary>
    Shared Function GetArrListActive() As ArrayList
        Dim ArrList = New ArrayList
        strSQL = "InnerImExport_SelectByStatus"
        Dim ds As DataSet = InnerImExportDataAccess.GetAction(strSQL, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As InnerImExportEntity = New InnerImExportEntity(dr)
                ArrList.Add(obj)
            Next
        End If
        Return ArrList
    End Function

    ''' <summary>
    ''' Filters by type, month and year through named parameters; an empty list means no rows or no
    ''' DataSet.
    ''' </summary>
    Shared Function ListByInnerImExTypeID_Month_Year(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As ArrayList
        Dim ArrList = New ArrayList
        strSQL = "InnerImExportSelectByInnerImExTypeID_Month_Year"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As InnerImExportEntity = New InnerImExportEntity(dr)
                ArrList.Add(obj)
            Next
        End If
        Return ArrList
    End Function

    ''' <summary>
    ''' Table form of GetArrListActive; unlike GetListTable it leaves the table name unchanged.
    ''' </summary>
    Shared Function GetTableListActive() As DataTable
        strSQL = "InnerImExport_SelectByStatus"
        Dim ds As DataSet = InnerImExportDataAccess.GetAction(strSQL, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    ''' <summary>
    ''' Only ID is set on the scratch entity before it is passed as the parameter source. Returns
    ''' Nothing when there is no DataSet or no row, and an entity from the first row otherwise.
    ''' </summary>
    Shared Function GetItemByKey(ByVal ID As String) As InnerImExportEntity
        _Entity = New InnerImExportEntity
        _Entity.ID = ID
        Dim ds As DataSet = InnerImExportDataAccess.GetAction("InnerImExportSelectByKey", _Entity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New InnerImExportEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' True as soon as the command returns at least one row for this type and number pair. That
    ''' lets callers reject a duplicate number before saving.
    ''' </summary>
    Shared Function IsExistNumber(ByVal innerImExTypeID As Integer, ByVal Number As String) As Boolean
        strSQL = "InnerImExportSelectByNumber"
        _Entity = New InnerImExportEntity
        _Entity.InnerImExTypeID = innerImExTypeID
        _Entity.Number = Number
        Dim ds As DataSet = InnerImExportDataAccess.GetAction(strSQL, _Entity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The result of GetAction is discarded and 1 is returned regardless, so callers cannot use the
    ''' return value to learn whether the insert affected a row. Update, Save and Delete below
    ''' follow the same pattern.
    ''' </summary>
    Shared Function AddNew(ByVal obj As InnerImExportEntity) As Integer
        strSQL = "InnerImExportInsert"
        InnerImExportDataAccess.GetAction(strSQL, obj)
        Return 1
    End Function

    Shared Function Update(ByVal obj As InnerImExportEntity) As Integer
        strSQL = "InnerImExportUpdate"
        InnerImExportDataAccess.GetAction(strSQL, obj)
        Return 1
    End Function

    Shared Function Save(ByVal obj As InnerImExportEntity) As Integer
        strSQL = "InnerImExportSave"
        InnerImExportDataAccess.GetAction(strSQL, obj)
        Return 1
    End Function

    Shared Function Delete(ByVal obj As InnerImExportEntity) As Integer
        strSQL = "InnerImExportDelete"
        InnerImExportDataAccess.GetAction(strSQL, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Status is typed Object, so any value the entity's Status property accepts can be passed;
    ''' only ID and Status are set on the carrier.
    ''' </summary>
    Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        strSQL = "InnerImExport_UpdateStatus"
        _Entity = New InnerImExportEntity
        _Entity.ID = ID
        _Entity.Status = Status
        InnerImExportDataAccess.GetAction("InnerImExport_UpdateStatus", _Entity)
        Return 1
    End Function

    ''' <summary>
    ''' Loads every record through GetListHash on each call and checks the key, so the cost grows
    ''' with the whole table rather than with one lookup.
    ''' </summary>
    Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds the next document number for a type, month and year. The first column of the first
    ''' row holds the current highest number, and its first four characters are read as an integer
    ''' and incremented. With month 5 and year 2047, a stored "0042.0547" becomes 42, then 43, then
    ''' "000043", then "0043", and the result is "0043.0547". A stored value of "9999..." becomes
    ''' 10000, and Right keeps "0000". Any exception, such as a non-numeric prefix or an empty
    ''' result table, is shown in a message box and gives an empty string.
    ''' </summary>
    Shared Function GetNewNumberInnerImExport(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As String
        Try
            Dim NumberID As String = String.Empty
            strSQL = "InnerImExportSelectNewNumber"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
            arr.Add(New SqlParamValueEntity("@month", month))
            arr.Add(New SqlParamValueEntity("@year", year))
            Dim ds As DataSet
            ds = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
            If ds Is Nothing Then Return String.Empty
            ' A DBNull value turns into an empty string here, which sends control to the "0001"
            ' branch below.
            Dim MaxInnerImExportNumber As String = ds.Tables(0).Rows(0)(0).ToString
            Dim hasMonthYear As Boolean = True
            ' The month-year suffix is dropped only when this setting exists and its value is
            ' exactly "00". Appending "" turns a Nothing value into an empty string before the
            ' comparison.
            If Not ConfigBus.GetItemByKey("ChungTuTiepTheoTrongThangNam") Is Nothing AndAlso ConfigBus.GetItemByKey("ChungTuTiepTheoTrongThangNam").Value & "" = "00" Then
                hasMonthYear = False
            End If

            If MaxInnerImExportNumber.Length >= 4 Then
                MaxInnerImExportNumber = MaxInnerImExportNumber.Substring(0, 4)
                ' Addition binds tighter than &, so the incremented integer is formed first and
                ' then left-padded with zeros.
                MaxInnerImExportNumber = "0000" & CType(MaxInnerImExportNumber, Integer) + 1
                MaxInnerImExportNumber = Right(MaxInnerImExportNumber, 4)
                ' The suffix is "." plus a two-digit month and the last two digits of the year.
                ' For example, month 7 gives "07" and year 2047 gives "47", so the suffix is
                ' ".0747".
                NumberID = MaxInnerImExportNumber & IIf(hasMonthYear, "." & Right("00" & month.ToString(), 2) & Right(year.ToString(), 2), String.Empty)
                Return NumberID
            Else
                ' Reached when the stored maximum is shorter than four characters, including the
                ' empty DBNull case, so numbering restarts at 0001 with the same optional suffix.
                Return "0001" & IIf(hasMonthYear, "." & Right("00" & month.ToString(), 2) & Right(year.ToString(), 2), String.Empty)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' The search methods below share one shape. They send type, month, year and the search term as
    ''' named parameters to a different command each and return its first table, or an empty
    ''' DataTable when nothing comes back.
    ''' </summary>
    Shared Function SearchByNumber(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchByNumber"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    ''' <summary>
    ''' Same as the text searches, except the search value is a DateTime and goes through unchanged.
    ''' </summary>
    Shared Function SearchByDate(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As System.DateTime) As DataTable
        strSQL = "InnerImExportSearchByDate"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    Shared Function SearchByObjectName(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchByObjectName"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    Shared Function SearchByTotalAmount(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchByTotalAmount"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    Shared Function SearchByDetailAmount(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchByDetailAmount"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    Shared Function SearchByDescription(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchByDescription"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    Shared Function SearchByDetailDescription(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchByDetailDescription"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    Shared Function SearchAll(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchAll"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    ''' <summary>
    ''' Uses a report-prefixed command name but keeps the same parameter set and fallback as the
    ''' other searches.
    ''' </summary>
    Shared Function SearchByObjectID(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExport_report_SearchByObjectID"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    Shared Function SearchAllForInvoice(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        strSQL = "InnerImExportSearchAllForInvoice"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    ''' <summary>
    ''' The invoice ID is added after the period parameters, although it is the first argument in
    ''' the signature.
    ''' </summary>
    Shared Function ListByInvoiceID(ByVal InvoiceID As String, ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        strSQL = "InnerImExportListByInvoiceID"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        arr.Add(New SqlParamValueEntity("@InvoiceID", InvoiceID))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row converted with CStr, or Nothing when there is no
    ''' row.
    ''' </summary>
    Shared Function GetAmountByKey(ByVal ID As String) As String
        _Entity = New InnerImExportEntity
        _Entity.ID = ID
        Dim ds As DataSet = InnerImExportDataAccess.GetAction("InnerImExportSelectByKeyAmount", _Entity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return CStr(ds.Tables(0).Rows(0).Item(0))
        End If
        Return Nothing
    End Function

    Shared Function ListByYear(ByVal year As Integer) As DataTable
        strSQL = "report_InnerImExport_ListByYear"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function

    'kiem ke tu dong
    Shared Function IsAutoAdjustInventory(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As Boolean
        strSQL = "InnerImExportSelectAdjustInventory"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then Return True
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first matching row as an entity, or a new empty entity rather than Nothing when
    ''' nothing matches, so callers must check its fields instead of testing for Nothing.
    ''' </summary>
    Shared Function GetItemAdjustInventory(ByVal InnerImExTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As InnerImExportEntity
        strSQL = "InnerImExportSelectAdjustInventory"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", InnerImExTypeID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then Return New InnerImExportEntity(ds.Tables(0).Rows(0))
            Return New InnerImExportEntity
        End If
        Return New InnerImExportEntity
    End Function

    ''' <summary>
    ''' Filters by type and year only, with no month. The command name passed is
    ''' "InnerImExportListForAppotion", spelled differently from the method name.
    ''' </summary>
    Shared Function ListForApportion(ByVal innerImExTypeID As Integer, ByVal year As Integer) As DataTable
        strSQL = "InnerImExportListForAppotion"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@InnerImExTypeID", innerImExTypeID))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = InnerImExportDataAccess.GetActionByAr(strSQL, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return New DataTable
    End Function
End Class

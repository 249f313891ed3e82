' Provides shared, stateless-looking access to import records through named stored procedures.
' Each method puts the procedure name in the thread-static field sp and builds its parameters in
' one of two ways: a populated ImportEntity sent through ImportDataAccess.GetAction, or an
' ArrayList of SqlParamValueEntity name/value pairs sent through GetActionByAr. Each method then
' turns the first table of the returned DataSet into ImportEntity objects, an ArrayList, a
' Hashtable keyed by ID, a DataTable, a flag or a single value. objInfo and sp are per-thread
' scratch values that every call overwrites, so no call order is required. GetNewNumberImport also
' reads a ConfigBus setting to build the next document number.
Imports EntityTier
Imports DataAccessTier

Public Class ImportBus

#Region "Define variable"
    ''' <summary>
    ''' Per-thread scratch entity used to carry key or filter values into GetAction. Each method
    ''' that uses it assigns a fresh ImportEntity first, so values from an earlier call never leak
    ''' into the parameters of a later one.
    ''' </summary>
    <ThreadStatic()> Private Shared objInfo As ImportEntity
    ''' <summary>
    ''' Name of the procedure for the current call, kept per thread. A ThreadStatic initializer runs
    ''' only on the thread that initializes the class, so other threads see Nothing here until a
    ''' method assigns it.
    ''' </summary>
    <ThreadStatic()> Private Shared sp As String = String.Empty
#End Region

    ''' <summary>
    ''' Loads every row returned by st_Import_SelectByParams (no parameters) and wraps each row in
    ''' an ImportEntity. A Nothing DataSet gives an empty list, and a non-null DataSet is expected
    ''' to contain at least one table.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim arl As New ArrayList
        sp = "st_Import_SelectByParams"
        Dim ds As DataSet = ImportDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportEntity(row)
                arl.Add(obj)
            Next
        End If
        Return arl
    End Function

    ''' <summary>
    ''' GetListTable
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        ' Starts from an empty table so callers get a usable, row-less DataTable instead of
        ' Nothing when the data layer returns nothing or no tables.
        Dim dt As New DataTable
        sp = "st_Import_SelectByParams"
        Dim ds As DataSet = ImportDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            ' Renames the result table to "Import" whatever name the data layer gave it, so
            ' consumers that look the table up by name find a fixed name.
            dt.TableName = "Import"
            Return dt
        End If
        Return dt
    End Function

    ''' <summary>
    ''' ListInTimePeriod
    ''' </summary>
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        ' Returns imports between fromDate and toDate as a DataTable named "Import". The two dates
        ' are passed as name/value pairs, and whether each bound is inclusive is decided by the
        ' procedure.
        Dim dt As New DataTable
        sp = "st_Import_ListInTimePeriod"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("FromDate", fromDate))
        listPara.Add(New SqlParamValueEntity("ToDate", toDate))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "Import"
            Return dt
        End If
        Return dt
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim has As New Hashtable
        sp = "st_Import_SelectByParams"
        ' Passes the procedure name as a literal. It is the same text as sp, so changing one
        ' without the other makes them disagree.
        Dim ds As DataSet = ImportDataAccess.GetAction("st_Import_SelectByParams", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportEntity(row)
                ' Hashtable.Add throws ArgumentException on a repeated key and
                ' ArgumentNullException on a Nothing key, so each returned row must carry a
                ' distinct, non-null ID or the whole load fails.
                has.Add(obj.ID, obj)
            Next
        End If
        Return has
    End Function

    ''' <summary>
    ''' GetArrListActive
    ''' </summary>
    Public Shared Function GetArrListActive() As ArrayList
        ' Same shape as GetListArr, but rows come from st_Import_GetListActive, so the procedure
        ' decides which records count as active.
        Dim arl As New ArrayList
        sp = "st_Import_GetListActive"
        Dim ds As DataSet = ImportDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportEntity(row)
                arl.Add(obj)
            Next
        End If
        Return arl
    End Function

    ''' <summary>
    ''' ListByImportTypeID_Month_Year
    ''' </summary>
    Public Shared Function ListByImportTypeID_Month_Year(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As ArrayList
        ' Builds ImportEntity objects for one import type in one month and year. The three filters
        ' go to the procedure by name, and an empty list comes back when the DataSet is Nothing.
        Dim arl As New Arraylist
        sp = "st_Import_ListByImportTypeID_Month_Year"
        Dim listPara As New Arraylist
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportEntity(row)
                arl.Add(obj)
            Next
        End If
        Return arl
    End Function

    ''' <summary>
    ''' GetTableListActive
    ''' </summary>
    Public Shared Function GetTableListActive() As DataTable
        ' Returns the active rows' table exactly as produced, without the "Import" rename that
        ' GetListTable applies.
        sp = "st_Import_GetListActive"
        Dim ds As DataSet = ImportDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    Public Shared Function GetItemByKey(ByVal ID As String) As ImportEntity
        ' Only ID is set on the fresh entity, so GetAction builds the key parameter from it. The
        ' first matching row becomes the result, and Nothing is returned when there is no DataSet
        ' or no row.
        objInfo = New ImportEntity
        objInfo.ID = ID
        Dim ds As DataSet = ImportDataAccess.GetAction("st_Import_SelectByPK", objInfo)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New ImportEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' IsExistNumber
    ''' </summary>
    Public Shared Function IsExistNumber(ByVal importTypeID As Integer, ByVal Number As String) As Boolean
        ' Reports True when st_Import_IsExistNumber returns at least one row for this import type
        ' and number. The contents of the row are never read, only whether one exists.
        sp = "st_Import_IsExistNumber"
        objInfo = New ImportEntity
        objInfo.ImportTypeID = importTypeID
        objInfo.Number = Number
        Dim ds As DataSet = ImportDataAccess.GetAction(sp, objInfo)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Runs the insert procedure and discards the DataSet it returns. The result is always 1, so it
    ''' does not reflect rows affected, and a failure can reach the caller only as an exception from
    ''' the data layer.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ImportEntity) As Integer
        sp = "st_Import_Insert"
        ImportDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same pattern as AddNew with st_Import_Update; the returned 1 carries no information about
    ''' the outcome.
    ''' </summary>
    Public Shared Function Update(ByVal obj As ImportEntity) As Integer
        sp = "st_Import_Update"
        ImportDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Save
    ''' </summary>
    Public Shared Function Save(ByVal obj As ImportEntity) As Integer
        ' Delegates to st_Import_Save, and the procedure decides between insert and update. Always
        ' returns 1.
        sp = "st_Import_Save"
        ImportDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Passes the whole entity to st_Import_Delete, so the key values must already be set on obj.
    ''' Always returns 1.
    ''' </summary>
    Public Shared Function Delete(ByVal obj As ImportEntity) As Integer
        sp = "st_Import_Delete"
        ImportDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    ''' <summary>
    ''' UpdateStatus
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        ' Only ID and Status are filled on a fresh entity, so every other property GetAction reads
        ' keeps its ImportEntity default. Status is typed Object and is passed through untouched.
        sp = "st_Import_UpdateStatus"
        objInfo = New ImportEntity
        objInfo.ID = ID
        objInfo.Status = Status
        ImportDataAccess.GetAction("st_Import_UpdateStatus", objInfo)
        Return 1
    End Function

    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Loads the whole import list into a Hashtable on every call and then checks one key, so
        ' the cost grows with the table size. Hashtable matching uses Equals, so the String passed
        ' here must match the type and value that ImportEntity.ID holds.
        Dim Has As Hashtable = GetListHash()
        If Has.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' GetNewNumberImport
    ''' </summary>
    Public Shared Function GetNewNumberImport(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As String
        ' Any exception, including a missing row or a non-numeric prefix, shows a message box and
        ' yields String.Empty. Callers must therefore treat an empty result as a failure.
        Try
            Dim Number As String = String.Empty
            sp = "st_Import_GetNewNumberImport"
            Dim listPara As New ArrayList
            listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
            listPara.Add(New SqlParamValueEntity("Month", month))
            listPara.Add(New SqlParamValueEntity("Year", year))
            Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
            ' A Nothing DataSet returns empty without showing a message. A DataSet with no rows
            ' instead throws on Rows(0) and ends in the Catch block.
            If ds Is Nothing Then
                Return String.Empty
            End If
            ' Takes the first cell of the first row as the existing number that the next one is
            ' derived from.
            Dim StringNumber As String = ds.Tables(0).Rows(0)(0).ToString()
            Dim hasMonthYear As Boolean = True
            ' Value + String.Empty turns a Nothing value into "". The month/year suffix is dropped
            ' only when the setting exists and is exactly "0", so a missing or different setting
            ' keeps the suffix.
            If Not ConfigBus.GetItemByKey("ExpenditureNumberContainsMonth") Is Nothing AndAlso ConfigBus.GetItemByKey("ExpenditureNumberContainsMonth").Value + String.Empty = "0" Then
                hasMonthYear = False
            End If
            ' Example: a stored value "0041C0330" with month 3 and year 2030 gives prefix "0041",
            ' then 41 + 1 = 42, then "000042", then Right 4 gives "0042". The suffix is "C" & "03"
            ' & "30", so the result is "0042C0330".
            If StringNumber.Length >= 4 Then
                StringNumber = StringNumber.Substring(0, 4)
                ' CInt throws if the first four characters are not digits, which ends in the Catch
                ' block. At 9999 the sum 10000 becomes "000010000", and taking four characters
                ' wraps it to "0000".
                StringNumber = "0000" + CStr(CInt(StringNumber) + 1)
                StringNumber = Right(StringNumber, 4)
                ' Month is left-padded to two digits ("0" + "12" becomes "012", and Right 2 gives
                ' "12") and the year is cut to its last two digits. IIf evaluates both branches,
                ' but both are plain strings here.
                Number = StringNumber & CStr(IIf(hasMonthYear, "C" & Right("0" + month.ToString(), 2) & Right(year.ToString(), 2), String.Empty))
                Return Number
            End If
            ' A stored value shorter than four characters, including an empty one, starts
            ' numbering at "0000" plus the same optional suffix.
            Return "0000" & CStr(IIf(hasMonthYear, "C" & Right("0" + month.ToString(), 2) & Right(year.ToString(), 2), String.Empty))
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' SearchByNumber
    ''' </summary>
    Public Shared Function SearchByNumber(ByVal ImportTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Text search on the number within one import type, month and year. It shares its
        ' parameter layout with the other Search methods, which differ only in the procedure they
        ' call.
        sp = "st_Import_SearchByNumber"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", ImportTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Same parameters as the other searches, except that Search is passed as a Date instead of a
    ''' string, so the procedure receives a typed date value.
    ''' </summary>
    Public Shared Function SearchByDate(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As Date) As DataTable
        sp = "st_Import_SearchByDate"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Searches by object name, with the matching rule defined by st_Import_SearchByObjectName. An
    ''' empty DataTable is returned when nothing comes back.
    ''' </summary>
    Public Shared Function SearchByObjectName(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchByObjectName"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' The amount is passed as a string, so any numeric parsing or comparison happens inside the
    ''' procedure.
    ''' </summary>
    Public Shared Function SearchByTotalAmount(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchByTotalAmount"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Searches on detail-line amounts using the same four named parameters as the other searches,
    ''' and the search text again goes through unconverted.
    ''' </summary>
    Public Shared Function SearchByDetailAmount(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchByDetailAmount"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Searches on the header description for one type, month and year, returning the first result
    ''' table or an empty one.
    ''' </summary>
    Public Shared Function SearchByDescription(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchByDescription"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Searches on detail-line descriptions, with the same period filtering and empty-table
    ''' fallback as the other searches.
    ''' </summary>
    Public Shared Function SearchByDetailDescription(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchByDetailDescription"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Passes one search string to st_Import_SearchAll, and that procedure decides which columns
    ''' the text is compared against.
    ''' </summary>
    Public Shared Function SearchAll(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchAll"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Searches by object ID given as text, with the same period filters as the other searches.
    ''' </summary>
    Public Shared Function SearchByObjectID(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchByObjectID"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Variant of SearchAll routed to st_Import_SearchAllForInvoice. Its parameters are identical,
    ''' so only the procedure's logic differs.
    ''' </summary>
    Public Shared Function SearchAllForInvoice(ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sp = "st_Import_SearchAllForInvoice"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Lists imports linked to one invoice within a type, month and year. The InvoiceID pair is
    ''' added last, after the shared period filters, and an empty DataTable is returned when nothing
    ''' comes back.
    ''' </summary>
    Public Shared Function ListByInvoiceID(ByVal InvoiceID As String, ByVal importTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        sp = "st_Import_ListByInvoiceID"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", importTypeID))
        listPara.Add(New SqlParamValueEntity("Month", month))
        listPara.Add(New SqlParamValueEntity("Year", year))
        listPara.Add(New SqlParamValueEntity("InvoiceID", InvoiceID))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function


    ''' <summary>
    ''' GetAmountByKey
    ''' </summary>
    Public Shared Function GetAmountByKey(ByVal ID As String) As String
        ' Returns the first cell of the first row as a string, or Nothing when there is no DataSet
        ' or no row. CStr throws InvalidCastException if that cell holds DBNull.
        objInfo = New ImportEntity
        objInfo.ID = ID
        Dim ds As DataSet = ImportDataAccess.GetAction("st_Import_GetAmountByKey", objInfo)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return CStr(ds.Tables(0).Rows(0)(0))
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' ListByYear
    ''' </summary>
    Public Shared Function ListByYear(ByVal year As Integer) As DataTable
        ' Lists every import in a year, with only the Year parameter and no type or month filter.
        sp = "st_Import_ListByYear"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Fetches rows of one import type for a whole year from st_Import_ListForApportion. An empty
    ''' DataTable is returned when the data layer gives nothing back.
    ''' </summary>
    Public Shared Function ListForApportion(ByVal ImportTypeID As Integer, ByVal year As Integer) As DataTable
        sp = "st_Import_ListForApportion"
        Dim listPara As New ArrayList
        listPara.Add(New SqlParamValueEntity("ImportTypeID", ImportTypeID))
        listPara.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = ImportDataAccess.GetActionByAr(sp, listPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

End Class

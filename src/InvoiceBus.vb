' Wraps InvoiceDataAccess with static calls for reading and writing invoices. Each call picks a
' SqlAction value and passes either an entity or a list of SqlParamValueEntity name/value pairs.
' Read calls turn the first table of the returned DataSet into InvoiceEntity objects, into a
' Hashtable keyed by ID, or hand back the table itself. Write calls pass the caller's entity
' straight to GetAction and report the constant 1. Both fields are ThreadStatic, so concurrent
' threads never share the last action or the probe entity, and no call needs another to have run
' first.
Imports DataAccessTier
Imports EntityTier

''' <summary>
''' Business methods for invoices, including month, declaration-item and active-status queries.
''' Each key-based call rebuilds the shared objInvoice field.
''' </summary>
Public Class InvoiceBus
    ''' <summary>
    ''' Per-thread probe entity. GetItemByKey fills it with only an ID, and UpdateStatus fills it
    ''' with an ID and a status, to carry query values. It keeps the last one built on that thread
    ''' until the next such call.
    ''' </summary>
    <ThreadStatic()> Private Shared objInvoice As InvoiceEntity
    ''' <summary>
    ''' Every method that reads this sets it first. Under ThreadStatic the initializer runs only for
    ''' the first thread that touches the type, but that never matters here.
    ''' </summary>
    <ThreadStatic()> Private Shared sqlStr As String = String.Empty
    ''' <summary>
    ''' Builds one InvoiceEntity per row of the first table, in the order the data layer returns
    ''' them. A Nothing DataSet yields an empty list rather than Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim lstInvoice As New ArrayList()
        sqlStr = SqlAction.SELECT_ALL
        Dim ds As DataSet = InvoiceDataAccess.GetAction(sqlStr, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New InvoiceEntity(row)
                'load listInvoice
                lstInvoice.Add(obj)
            Next
        End If
        Return lstInvoice
    End Function

    ''' <summary>
    ''' Returns the DataSet's own first table, renamed to Invoice, not a copy. When nothing comes
    ''' back the result is a new table with no columns and no rows, so callers never get Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable()
        Dim ds As DataSet
        sqlStr = SqlAction.SELECT_ALL
        ds = InvoiceDataAccess.GetAction(sqlStr, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "Invoice"
            Return dt
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Sends the two dates as the named parameters FromDate and ToDate through GetActionByAr, and
    ''' the query behind SelectByTime applies the range. A missing result gives an empty,
    ''' column-less table, as in GetListTable.
    ''' </summary>
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim dt As New DataTable()
        Dim ds As DataSet
        sqlStr = SqlAction.SelectByTime
        Dim lst As New ArrayList()
        lst.Add(New SqlParamValueEntity("FromDate", fromDate))
        lst.Add(New SqlParamValueEntity("ToDate", toDate))
        ds = InvoiceDataAccess.GetActionByAr(sqlStr, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "Invoice"
            Return dt
        End If
        Return dt
    End Function


    ''' <summary>
    ''' Hashtable.Add throws ArgumentException if two rows share an ID and ArgumentNullException for
    ''' an ID of Nothing, so every row needs a unique, non-empty ID for this to finish.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim ht As New Hashtable()
        sqlStr = SqlAction.SELECT_ALL
        Dim ds As DataSet
        ds = InvoiceDataAccess.GetAction(SqlAction.SELECT_ALL, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New InvoiceEntity(row)
                'load listInvoice
                ht.Add(obj.ID, obj)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    ''' The three integer filters go as DeclareItem, Month and Year. Unlike ListInTimePeriod, the
    ''' result is a list of entities, not a table.
    ''' </summary>
    Public Shared Function ListByDeclareItem_Month_Year(ByVal DeclareItem As Integer, ByVal month As Integer, ByVal year As Integer) As ArrayList
        Dim Items As New ArrayList()
        sqlStr = SqlAction.SelectByDeclareItem_Month_Year
        Dim lst As New ArrayList()
        lst.Add(New SqlParamValueEntity("DeclareItem", DeclareItem))
        lst.Add(New SqlParamValueEntity("Month", month))
        lst.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = InvoiceDataAccess.GetActionByAr(sqlStr, lst)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New InvoiceEntity(row)
                'load listInvoice
                Items.Add(obj)
            Next
        End If
        Return Items
    End Function

    ''' <summary>
    ''' The text filter travels under the name SearchField, while SearchAllImport and
    ''' SearchAllExport name theirs Search.
    ''' </summary>
    Public Shared Function ListByMonth_Year_InItems(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As ArrayList
        Dim Items As New ArrayList()
        sqlStr = SqlAction.SelectByMonth_Year_InItems
        Dim lst As New ArrayList()
        lst.Add(New SqlParamValueEntity("SearchField", strSearch))

        lst.Add(New SqlParamValueEntity("Month", month))
        lst.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = InvoiceDataAccess.GetActionByAr(sqlStr, lst)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New InvoiceEntity(row)
                'load listInvoice
                Items.Add(obj)
            Next
        End If
        Return Items
    End Function

    ''' <summary>
    ''' Unlike GetListTable, the table keeps whatever name the data layer gave it, and a missing
    ''' result gives a new empty table.
    ''' </summary>
    Public Shared Function ListActive() As DataTable
        sqlStr = SqlAction.ListActive
        Dim ds As DataSet = InvoiceDataAccess.GetAction(sqlStr, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return New DataTable
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches. The result is a new entity built from the row, not
    ''' the shared objInvoice field.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As InvoiceEntity
        objInvoice = New InvoiceEntity
        objInvoice.ID = ID
        Dim ds As DataSet = InvoiceDataAccess.GetAction(SqlAction.SELECT_BY_KEY, objInvoice)
        ' If the key matches more than one row, only the first becomes the result.
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New InvoiceEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The DataSet from GetAction is discarded and 1 is returned unconditionally. A failure reaches
    ''' the caller only as an exception from the data layer, if it throws one.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As InvoiceEntity) As Integer
        sqlStr = SqlAction.INSERT
        InvoiceDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same discard-and-return-1 shape as AddNew, which Save and Delete below also follow with
    ''' their own actions.
    ''' </summary>
    Public Shared Function Update(ByVal obj As InvoiceEntity) As Integer
        sqlStr = SqlAction.UPDATE
        InvoiceDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As InvoiceEntity) As Integer
        sqlStr = SqlAction.SAVE
        InvoiceDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As InvoiceEntity) As Integer
        sqlStr = SqlAction.DELETE_BY_KEY
        InvoiceDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Builds an entity holding only ID and Status, leaving every other property at its default,
    ''' and stores it in the per-thread field before sending it with the UpdateStatus action.
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        sqlStr = SqlAction.UpdateStatus
        objInvoice = New InvoiceEntity
        objInvoice.ID = ID
        objInvoice.Status = Status
        InvoiceDataAccess.GetAction(sqlStr, objInvoice)
        Return 1
    End Function
    ''' <summary>
    ''' Loads every invoice and builds the whole hashtable to test one key, so the cost grows with
    ''' the table. A duplicate ID in the data makes this throw from GetListHash instead of
    ''' returning.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' DeclareItem, Month, Year and Search go to SelectAllImportProduct. SearchAllExport below
    ''' differs only in using SelectAllExportProduct, and both return a new empty table when nothing
    ''' comes back.
    ''' </summary>
    Public Shared Function SearchAllImport(ByVal declareItem As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sqlStr = SqlAction.SelectAllImportProduct
        Dim lst As New ArrayList()
        lst.Add(New SqlParamValueEntity("DeclareItem", declareItem))
        lst.Add(New SqlParamValueEntity("Month", month))
        lst.Add(New SqlParamValueEntity("Year", year))
        lst.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = InvoiceDataAccess.GetActionByAr(sqlStr, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return New DataTable
        End If
    End Function
    Public Shared Function SearchAllExport(ByVal declareItem As Integer, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sqlStr = SqlAction.SelectAllExportProduct
        Dim lst As New ArrayList()
        lst.Add(New SqlParamValueEntity("DeclareItem", declareItem))
        lst.Add(New SqlParamValueEntity("Month", month))
        lst.Add(New SqlParamValueEntity("Year", year))
        lst.Add(New SqlParamValueEntity("Search", strSearch))
        Dim ds As DataSet = InvoiceDataAccess.GetActionByAr(sqlStr, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return New DataTable
        End If
    End Function

End Class

' Wraps Invoice_impCostDataAccess for rows that pair an InvoiceID with an ImportCostID, the two
' parts of each row's key. Reads shape the returned DataSet into an ArrayList, a Hashtable, a
' named DataTable or a single entity, and the date-range read sends named parameters rather than
' an entity. Writes discard the data-access result and return 1. The action name and filter entity
' are ThreadStatic, so each thread works on its own copy.
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier
Public Class Invoice_impCostBus
    <ThreadStatic()> Private Shared _invoice_impCostEntity As Invoice_impCostEntity
    <ThreadStatic()> Private Shared _actionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim list As New ArrayList
        _actionName = "getList"
        ' Nothing as the entity means no filter; Tables(0) is indexed without checking
        ' Tables.Count.
        Dim ds As DataSet = Invoice_impCostDataAccess.GetAction(_actionName, Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As Invoice_impCostEntity
            For Each _row In ds.Tables(0).Rows
                _item = New Invoice_impCostEntity(_row)
                list.Add(_item)
            Next
        End If
        Return list
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _actionName = "getList"
        Dim ds As DataSet = Invoice_impCostDataAccess.GetAction(_actionName, Nothing)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            ' The DataSet's own table is renamed, not a copy; with no result, an empty unnamed
            ' DataTable is returned.
            dt = ds.Tables(0)
            dt.TableName = "Invoice_impCost"
            Return dt
        Else : Return dt
        End If
    End Function
    Public Shared Function ListInTimePeriod(ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataTable
        Dim dt As New DataTable
        _actionName = "ListInTimePeriod"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("fromDate", fromDate))
        ls.Add(New SqlParamValueEntity("toDate", toDate))
        ' fromDate and toDate travel as named parameters; a missing DataSet or table gives an
        ' empty, unnamed DataTable rather than Nothing.
        Dim ds As DataSet = Invoice_impCostDataAccess.GetActionByAr(_actionName, ls)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            dt = ds.Tables(0)
            dt.TableName = "Invoice_impCost"
            Return dt
        Else : Return dt
        End If
    End Function
    ''' <summary>
    ''' The key is InvoiceID, a tab and ImportCostID: "INV1" and "C3" give "INV1<tab>C3".
    ''' isExist builds the same string, so the two must stay in step. Add throws on a duplicate key.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim list As New Hashtable
        _actionName = "getList"
        Dim ds As DataSet = Invoice_impCostDataAccess.GetAction("getList", Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As Invoice_impCostEntity
            For Each _row In ds.Tables(0).Rows
                _item = New Invoice_impCostEntity(_row)
                list.Add(_item.InvoiceID + vbTab + _item.ImportCostID, _item)
            Next
        End If
        Return list
    End Function
    Public Shared Function ListDataByInvoiceID(ByVal InvoiceID As String) As DataTable
        _actionName = "ListDataByInvoiceID"
        _invoice_impCostEntity = New Invoice_impCostEntity
        ' Only InvoiceID is set on the filter entity; an empty result returns Nothing, so callers
        ' need a null check.
        _invoice_impCostEntity.InvoiceID = InvoiceID
        Dim ds As DataSet = Invoice_impCostDataAccess.GetAction(_actionName, _invoice_impCostEntity)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
    Public Shared Function GetItemByKey(ByVal invoiceID As String, ByVal importCostID As String) As Invoice_impCostEntity
        _invoice_impCostEntity = New Invoice_impCostEntity
        _invoice_impCostEntity.InvoiceID = invoiceID
        _invoice_impCostEntity.ImportCostID = importCostID
        ' Both key parts go in the filter entity. Tables(0) is read without a count check, the
        ' first row alone becomes the result, and no rows gives Nothing.
        Dim ds As DataSet = Invoice_impCostDataAccess.GetAction("getbyPrimarykey", _invoice_impCostEntity)
        If Not (ds Is Nothing) AndAlso (ds.Tables(0).Rows.Count > 0) Then
            Return New Invoice_impCostEntity(ds.Tables(0).Rows(0))
        End If

        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As Invoice_impCostEntity) As Integer
        _actionName = "AddNew"
        ' The DataSet is dropped and 1 returned whatever happened; Update, Save and Delete behave
        ' the same, so only an exception reports failure.
        Invoice_impCostDataAccess.GetAction(_actionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As Invoice_impCostEntity) As Integer
        _actionName = "Update"
        Invoice_impCostDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Save(ByVal obj As Invoice_impCostEntity) As Integer
        _actionName = "Save"
        Invoice_impCostDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Delete(ByVal obj As Invoice_impCostEntity) As Integer
        _actionName = "Delete"
        Invoice_impCostDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function isExist(ByVal invoiceID As String, ByVal importCostID As String) As Boolean

        ' Loads every row into a new Hashtable on each call before testing one key, so the cost
        ' grows with the table, and a duplicate key in the data makes this throw from GetListHash.
        If GetListHash.ContainsKey(invoiceID + vbTab + importCostID) Then

            Return True
        Else
            Return False
        End If

    End Function
End Class

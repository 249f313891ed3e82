' Business-layer access for invoice page records through InvoicePageDataAccess, built on the same
' action-name pattern. Reads turn the first table of the returned DataSet into entities, a
' DataTable renamed "InvoicePage", a Hashtable keyed by ID or a single entity. Writes forward the
' caller's entity and return 1. ListByInvoiceListIssueID is the one method that filters by a
' parent key, sending it as a named SQL parameter through GetActionByAr. GetMaxID returns the
' scalar in the first cell, or 0 when there is none.
Imports EntityTier
Imports DataAccessTier

Public Class InvoicePageBus

    ''' <summary>
    ''' Set only by GetItemByKey, holding an entity whose only assigned field is ID.
    ''' </summary>
    <ThreadStatic()> Private Shared _entity As InvoicePageEntity
    <ThreadStatic()> Private Shared _action As String = String.Empty

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Gives an empty ArrayList when data access returns Nothing, otherwise one entity per row in
    ''' row order.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim _arr As New ArrayList
        _action = "GetAction"
        Dim _ds As DataSet = InvoicePageDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoicePageEntity(_dr)
                _arr.Add(_obj)
            Next
        End If
        Return _arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim _tbl As New DataTable
        _action = "GetAction"
        Dim _ds As DataSet = InvoicePageDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing AndAlso _ds.Tables.Count > 0 Then
            _tbl = _ds.Tables(0)
            _tbl.TableName = "InvoicePage"
            Return _tbl
        End If
        Return _tbl
    End Function

    ''' <summary>
    ''' Hashtable.Add throws ArgumentException when two rows share an ID.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim _hash As New Hashtable
        _action = "GetAction"
        Dim _ds As DataSet = InvoicePageDataAccess.GetAction("GetAction", Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoicePageEntity(_dr)
                _hash.Add(_obj.ID, _obj)
            Next
        End If
        Return _hash
    End Function

    ''' <summary>
    ''' ID is untyped, so it arrives as Object and is converted when assigned to the entity's ID
    ''' property.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID) As InvoicePageEntity
        _entity = New InvoicePageEntity
        _entity.ID = ID
        Dim _ds As DataSet = InvoicePageDataAccess.GetAction("GetItemByKey", _entity)
        If _ds IsNot Nothing AndAlso _ds.Tables(0).Rows.Count > 0 Then
            Return New InvoicePageEntity(_ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 on every path, independent of how many rows the data access call touched.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As InvoicePageEntity) As Integer
        _action = "AddNew"
        InvoicePageDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As InvoicePageEntity) As Integer
        _action = "Update"
        InvoicePageDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As InvoicePageEntity) As Integer
        _action = "Save"
        InvoicePageDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As InvoicePageEntity) As Integer
        _action = "Delete"
        InvoicePageDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Checks DBNull before CInt because CInt of DBNull throws; for example, a DBNull first cell
    ''' returns 0 and a cell holding 7 returns 7.
    ''' </summary>
    Public Shared Function GetMaxID() As Integer
        Dim _ds As DataSet = InvoicePageDataAccess.GetAction("GetMaxID", Nothing)
        If _ds IsNot Nothing AndAlso _ds.Tables(0).Rows.Count > 0 Then
            If IsDBNull(_ds.Tables(0).Rows(0).Item(0)) Then
                Return 0
            Else
                Return CInt(_ds.Tables(0).Rows(0).Item(0))
            End If
        End If
        Return 0
    End Function

    Public Shared Function ListByInvoiceListIssueID(ByVal invoiceListIssueID) As DataTable
        Dim _tbl As New DataTable
        _action = "ListByInvoiceListIssueID"
        Dim _arrSqlPara As New ArrayList
        _arrSqlPara.Add(New SqlParamValueEntity("@invoiceListIssueID", invoiceListIssueID))
        Dim _ds As DataSet = InvoicePageDataAccess.GetActionByAr(_action, _arrSqlPara)
        If _ds IsNot Nothing AndAlso _ds.Tables.Count > 0 Then
            _tbl = _ds.Tables(0)
            _tbl.TableName = "InvoicePage"
            Return _tbl
        End If
        Return _tbl
    End Function
End Class

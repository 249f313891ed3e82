' Business-layer access for invoice list issue records, following the same action-name pattern as
' the other Bus classes. Each method passes an action name with an entity or Nothing to
' InvoiceListIssueDataAccess. The first result table is shaped into a list, table, hash or single
' entity. Write methods hand the caller's entity through unchanged and return 1. GetMaxID reads
' one scalar from the first cell of the result and maps each missing case to 0.
Imports EntityTier
Imports DataAccessTier

Public Class InvoiceListIssueBus

    <ThreadStatic()> Private Shared _entity As InvoiceListIssueEntity
    <ThreadStatic()> Private Shared _action As String = String.Empty

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Gives an empty ArrayList when data access returns Nothing, otherwise one entity per row.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim _arr As New ArrayList
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceListIssueDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceListIssueEntity(_dr)
                _arr.Add(_obj)
            Next
        End If
        Return _arr
    End Function

    ''' <summary>
    ''' Renames the returned table to "InvoiceListIssue" in place; a Nothing DataSet or one without
    ''' tables yields a new empty DataTable.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim _tbl As New DataTable
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceListIssueDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing AndAlso _ds.Tables.Count > 0 Then
            _tbl = _ds.Tables(0)
            _tbl.TableName = "InvoiceListIssue"
            Return _tbl
        End If
        Return _tbl
    End Function

    ''' <summary>
    ''' Hashtable.Add throws if two rows share an ID, so duplicate keys in the data stop the whole
    ''' load.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim _hash As New Hashtable
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceListIssueDataAccess.GetAction("GetAction", Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceListIssueEntity(_dr)
                _hash.Add(_obj.ID, _obj)
            Next
        End If
        Return _hash
    End Function

    ''' <summary>
    ''' ID has no declared type, so it arrives as Object and is converted on assignment to the ID
    ''' property.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID) As InvoiceListIssueEntity
        _entity = New InvoiceListIssueEntity
        _entity.ID = ID
        Dim _ds As DataSet = InvoiceListIssueDataAccess.GetAction("GetItemByKey", _entity)
        If _ds IsNot Nothing AndAlso _ds.Tables(0).Rows.Count > 0 Then
            Return New InvoiceListIssueEntity(_ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 on every path, whatever the data access call did, unless it throws.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As InvoiceListIssueEntity) As Integer
        _action = "AddNew"
        InvoiceListIssueDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As InvoiceListIssueEntity) As Integer
        _action = "Update"
        InvoiceListIssueDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As InvoiceListIssueEntity) As Integer
        _action = "Save"
        InvoiceListIssueDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As InvoiceListIssueEntity) As Integer
        _action = "Delete"
        InvoiceListIssueDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Reads only row 0, column 0. No DataSet or no rows gives 0, and DBNull gives 0. Otherwise
    ''' CInt converts the value, so 41 gives 41 and a non-numeric string throws
    ''' InvalidCastException.
    ''' </summary>
    Public Shared Function GetMaxID() As Integer
        Dim _ds As DataSet = InvoiceListIssueDataAccess.GetAction("GetMaxID", Nothing)
        If _ds IsNot Nothing AndAlso _ds.Tables(0).Rows.Count > 0 Then
            If IsDBNull(_ds.Tables(0).Rows(0).Item(0)) Then
                Return 0
            Else
                Return CInt(_ds.Tables(0).Rows(0).Item(0))
            End If
        End If
        Return 0
    End Function
End Class

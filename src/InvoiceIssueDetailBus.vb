' Business-layer access for invoice issue detail records. Each method passes an action name,
' together with an entity, Nothing or a parameter list, to InvoiceIssueDetailDataAccess. The
' returned DataSet is turned into an ArrayList, a DataTable, a Hashtable keyed by ID or a single
' entity. Reads use only the first table, and a Nothing result gives an empty collection or
' Nothing rather than an exception. Writes forward the caller's entity and return 1. isExist
' builds on GetListHash, so each check reloads the full list.
Imports EntityTier
Imports DataAccessTier

''' <summary>
''' All members are Shared, and _entity and _action are one per thread. Each method sets
''' _action to the action name that the data access layer maps to its operation.
''' </summary>
Public Class InvoiceIssueDetailBus

    ''' <summary>
    ''' Holds the probe entity built by GetItemByKey, SearchByID and SearchByName; only the key or
    ''' name field is set before it goes to the data access layer.
    ''' </summary>
    <ThreadStatic()> Private Shared _entity As InvoiceIssueDetailEntity
    ''' <summary>
    ''' The String.Empty initializer runs only on the thread that performs the type's shared
    ''' initialization; on other threads _action is Nothing until a method assigns it.
    ''' </summary>
    <ThreadStatic()> Private Shared _action As String = String.Empty

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns one entity per row of the first result table, in row order, or an empty ArrayList
    ''' when the data access call returns Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim _arr As New ArrayList
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceIssueDetailEntity(_dr)
                _arr.Add(_obj)
            Next
        End If
        Return _arr
    End Function

    ''' <summary>
    ''' Returns the fetched table itself, renamed to "ArrayList", not a copy; a Nothing DataSet or
    ''' one with no tables gives a new empty DataTable.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim _tbl As New DataTable
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing AndAlso _ds.Tables.Count > 0 Then
            _tbl = _ds.Tables(0)
            _tbl.TableName = "ArrayList"
            Return _tbl
        End If
        Return _tbl
    End Function

    ''' <summary>
    ''' Keys each entity by its ID; Hashtable.Add throws ArgumentException if two rows share an ID
    ''' and ArgumentNullException if an ID is Nothing.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim _hash As New Hashtable
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetAction("GetAction", Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceIssueDetailEntity(_dr)
                _hash.Add(_obj.ID, _obj)
            Next
        End If
        Return _hash
    End Function

    Public Shared Function ListByInvoiceIssueID(ByVal invoiceIssueID As String) As DataTable
        Dim _tbl As New DataTable
        _action = "ListByInvoiceIssueID"
        Dim _arrSqlPara As New ArrayList
        _arrSqlPara.Add(New SqlParamValueEntity("@invoiceIssueID", invoiceIssueID))
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetActionByAr(_action, _arrSqlPara)
        If _ds IsNot Nothing AndAlso _ds.Tables.Count > 0 Then
            _tbl = _ds.Tables(0)
            _tbl.TableName = "ArrayList"
            Return _tbl
        End If
        Return _tbl
    End Function

    ''' <summary>
    ''' Builds an entity with only ID set and returns the first row as a new entity, or Nothing when
    ''' the DataSet is Nothing or its first table has no rows.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As InvoiceIssueDetailEntity
        _entity = New InvoiceIssueDetailEntity
        _entity.ID = ID
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetAction("GetItemByKey", _entity)
        If _ds IsNot Nothing AndAlso _ds.Tables(0).Rows.Count > 0 Then
            Return New InvoiceIssueDetailEntity(_ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Every write returns 1 on every path; the value does not come from the data access call, so a
    ''' failure reaches the caller only if GetAction throws.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As InvoiceIssueDetailEntity) As Integer
        _action = "AddNew"
        InvoiceIssueDetailDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As InvoiceIssueDetailEntity) As Integer
        _action = "Update"
        InvoiceIssueDetailDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As InvoiceIssueDetailEntity) As Integer
        _action = "Save"
        InvoiceIssueDetailDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As InvoiceIssueDetailEntity) As Integer
        _action = "Delete"
        InvoiceIssueDetailDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Hashtable compares keys with Equals, so ID must match the type of the entities' ID values;
    ''' for example, the String "5" does not match an Integer key 5.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim _hash As Hashtable = GetListHash()
        If _hash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike GetItemByKey, returns every matching row as an entity rather than just the first.
    ''' </summary>
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim _arr As New ArrayList
        _action = "SearchByID"
        _entity = New InvoiceIssueDetailEntity
        _entity.ID = ID
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetAction(_action, _entity)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceIssueDetailEntity(_dr)
                _arr.Add(_obj)
            Next
        End If
        Return _arr
    End Function

    ''' <summary>
    ''' Same flow as SearchByID, with Name set on the probe entity instead of ID.
    ''' </summary>
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim _arr As New ArrayList
        _action = "SearchByName"
        _entity = New InvoiceIssueDetailEntity
        _entity.Name = name
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetAction(_action, _entity)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceIssueDetailEntity(_dr)
                _arr.Add(_obj)
            Next
        End If
        Return _arr
    End Function

    ''' <summary>
    ''' Takes no filter and returns the first row of the GetItemIsUsing result, or Nothing when
    ''' there is none.
    ''' </summary>
    Public Shared Function GetItemIsUsing() As InvoiceIssueDetailEntity
        Dim _ds As DataSet = InvoiceIssueDetailDataAccess.GetAction("GetItemIsUsing", Nothing)
        If _ds IsNot Nothing AndAlso _ds.Tables(0).Rows.Count > 0 Then
            Return New InvoiceIssueDetailEntity(_ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

End Class

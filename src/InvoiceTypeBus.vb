' Business-layer access for invoice type records through InvoiceTypeDataAccess. Reads shape the
' first table of the returned DataSet into entities, a DataTable renamed "InvoiceType", a
' Hashtable keyed by ID or a single entity. Writes forward the caller's entity and return 1.
' isExist depends on GetListHash, so every existence check reloads the full type list.
Imports EntityTier
Imports DataAccessTier

Public Class InvoiceTypeBus

    <ThreadStatic()> Private Shared _entity As InvoiceTypeEntity
    <ThreadStatic()> Private Shared _action As String = String.Empty

    Public Sub New()
    End Sub

#Region "Module"
    ''' <summary>
    ''' Gives an empty ArrayList when data access returns Nothing, otherwise one entity per row.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim _arr As New ArrayList
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceTypeDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceTypeEntity(_dr)
                _arr.Add(_obj)
            Next
        End If
        Return _arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim _tbl As New DataTable
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceTypeDataAccess.GetAction(_action, Nothing)
        If _ds IsNot Nothing AndAlso _ds.Tables.Count > 0 Then
            _tbl = _ds.Tables(0)
            _tbl.TableName = "InvoiceType"
            Return _tbl
        End If
        Return _tbl
    End Function

    ''' <summary>
    ''' Hashtable.Add throws ArgumentException if two rows share an ID.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim _hash As New Hashtable
        _action = "GetAction"
        Dim _ds As DataSet = InvoiceTypeDataAccess.GetAction("GetAction", Nothing)
        If _ds IsNot Nothing Then
            For Each _dr As DataRow In _ds.Tables(0).Rows
                Dim _obj As New InvoiceTypeEntity(_dr)
                _hash.Add(_obj.ID, _obj)
            Next
        End If
        Return _hash
    End Function

    ''' <summary>
    ''' ID is untyped, so it is passed as Object and converted on assignment to the entity's ID
    ''' property.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID) As InvoiceTypeEntity
        _entity = New InvoiceTypeEntity
        _entity.ID = ID
        Dim _ds As DataSet = InvoiceTypeDataAccess.GetAction("GetItemByKey", _entity)
        If _ds IsNot Nothing AndAlso _ds.Tables(0).Rows.Count > 0 Then
            Return New InvoiceTypeEntity(_ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 on every path; a failure reaches the caller only as an exception from GetAction.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As InvoiceTypeEntity) As Integer
        _action = "AddNew"
        InvoiceTypeDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As InvoiceTypeEntity) As Integer
        _action = "Update"
        InvoiceTypeDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As InvoiceTypeEntity) As Integer
        _action = "Save"
        InvoiceTypeDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As InvoiceTypeEntity) As Integer
        _action = "Delete"
        InvoiceTypeDataAccess.GetAction(_action, obj)
        Return 1
    End Function

    ''' <summary>
    ''' ID is untyped and Hashtable matching uses Equals, so a value of a different type than the
    ''' entities' IDs returns False; for example, the String "3" does not match an Integer 3.
    ''' </summary>
    Public Shared Function isExist(ByVal ID) As Boolean
        Dim _hash As Hashtable = GetListHash()
        If _hash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
#End Region

End Class

' Gives static list, lookup and write calls for invoice issue records over InvoiceIssueDataAccess.
' Each picks a SqlAction, passes an entity or Nothing, and maps the first table's rows to
' InvoiceIssueEntity. Reads differ only in the container returned: a list, a table renamed
' InvoiceIssue, or a Hashtable keyed by ID. Writes return 1 without looking at the data layer's
' result, and both fields are kept per thread.
Imports DataAccessTier
Imports EntityTier


Public Class InvoiceIssueBus
    ''' <summary>
    ''' Per-thread probe entity that GetItemByKey and SearchByID fill with only an ID before passing
    ''' it to GetAction.
    ''' </summary>
    <ThreadStatic()> Private Shared objInvoiceIssue As InvoiceIssueEntity
    <ThreadStatic()> Private Shared strSql As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim lstInvoice As New ArrayList()
        strSql = SqlAction.SELECT_ALL
        Dim ds As DataSet = InvoiceIssueDataAccess.GetAction(strSql, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New InvoiceIssueEntity(row)
                'load listInvoice
                lstInvoice.Add(obj)
            Next
        End If
        Return lstInvoice
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable()
        Dim ds As DataSet
        strSql = SqlAction.SELECT_ALL
        ds = InvoiceIssueDataAccess.GetAction(strSql, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "InvoiceIssue"
            Return dt
        End If
        Return dt
    End Function


    ''' <summary>
    ''' Rows sharing an ID make Hashtable.Add throw ArgumentException, and isExist passes that
    ''' exception on to its caller.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim ht As New Hashtable()
        strSql = SqlAction.SELECT_ALL
        Dim ds As DataSet
        ds = InvoiceIssueDataAccess.GetAction(SqlAction.SELECT_ALL, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New InvoiceIssueEntity(row)
                'load listInvoice
                ht.Add(obj.ID, obj)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches and only the first row when several do. The result is a
    ''' new entity, not the probe held in the shared field.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As InvoiceIssueEntity
        objInvoiceIssue = New InvoiceIssueEntity
        objInvoiceIssue.ID = ID
        Dim ds As DataSet = InvoiceIssueDataAccess.GetAction(SqlAction.SELECT_BY_KEY, objInvoiceIssue)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New InvoiceIssueEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The returned 1 does not depend on what GetAction returns, and Update, Save and Delete below
    ''' follow the same pattern.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As InvoiceIssueEntity) As Integer
        strSql = SqlAction.INSERT
        InvoiceIssueDataAccess.GetAction(strSql, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As InvoiceIssueEntity) As Integer
        strSql = SqlAction.UPDATE
        InvoiceIssueDataAccess.GetAction(strSql, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As InvoiceIssueEntity) As Integer
        strSql = SqlAction.SAVE
        InvoiceIssueDataAccess.GetAction(strSql, obj)
        Return 1
    End Function


    Public Shared Function Delete(ByVal obj As InvoiceIssueEntity) As Integer
        strSql = SqlAction.DELETE_BY_KEY
        InvoiceIssueDataAccess.GetAction(strSql, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Rebuilds the full hashtable from every row on each call just to test one ID.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Uses the same ID probe as GetItemByKey but with the SearchByID action, and keeps every
    ''' returned row rather than the first. A Nothing DataSet gives an empty list.
    ''' </summary>
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim lstInvoice As New ArrayList()
        strSql = SqlAction.SearchByID
        objInvoiceIssue = New InvoiceIssueEntity
        objInvoiceIssue.ID = ID
        Dim ds As DataSet = InvoiceIssueDataAccess.GetAction(strSql, objInvoiceIssue)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New InvoiceIssueEntity(row)
                'load listInvoiceIssue
                lstInvoice.Add(obj)
            Next
        End If
        Return lstInvoice
    End Function
End Class

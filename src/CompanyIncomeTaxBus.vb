' Business-layer access to company income tax rows. Each Shared method sets a stored-procedure
' name and calls CompanyIncomeTaxDataAccess, passing either an entity or, for UpdateID, a list of
' named parameters. Reads turn the first table of the DataSet into entities listed or keyed by ID,
' or return the table itself. Writes return 1 whatever the procedure does.
Imports DataAccessTier
Imports EntityTier
Imports System
Imports System.Collections
''' <summary>
''' Every member is Shared; each thread has its own keyItem and sql fields.
''' </summary>
Public Class CompanyIncomeTaxBus
    ''' <summary>
    ''' Per-thread key entity, filled by GetItemByKey just before its lookup call.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As CompanyIncomeTaxEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        sql = "[CompanyIncomeTax_GetAll]"
        Dim ds As DataSet = CompanyIncomeTaxDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            ' No DataSet gives an empty list; otherwise there is one entity per row, in the order
            ' the procedure returns them.
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CompanyIncomeTaxEntity(r)
                lst.Add(en)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hs As New Hashtable
        sql = "[CompanyIncomeTax_GetAll]"
        Dim ds As DataSet
        ds = CompanyIncomeTaxDataAccess.GetAction("[CompanyIncomeTax_GetAll]", Nothing)
        If ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CompanyIncomeTaxEntity(r)
                ' Duplicate IDs make Hashtable.Add throw ArgumentException, so the first duplicate
                ' row aborts the whole load.
                hs.Add(en.ID, en)
            Next
        End If
        Return hs
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        sql = "[CompanyIncomeTax_GetAll]"
        Dim ds As DataSet
        ds = CompanyIncomeTaxDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            ' The name is set on the DataSet's own table object rather than on the empty table
            ' created above.
            tbl = ds.Tables(0)
            tbl.TableName = "Bảng thuế thu nhập doanh nghiệp"
            Return tbl
        End If
        ' Reached when there is no DataSet or it holds no table, so callers get an empty, unnamed
        ' table rather than Nothing.
        Return New DataTable
    End Function
    Public Shared Function GetItemByKey(ByVal ID As Integer) As CompanyIncomeTaxEntity
        keyItem = New CompanyIncomeTaxEntity
        keyItem.ID = ID
        Dim ds As DataSet = CompanyIncomeTaxDataAccess.GetAction("[CompanyIncomeTax_GetByKey]", keyItem)
        ' Tables(0) is read without counting the tables. No DataSet or an empty first table
        ' returns Nothing, and any rows after the first are ignored.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New CompanyIncomeTaxEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As CompanyIncomeTaxEntity) As Integer
        sql = "[CompanyIncomeTax_Insert]"
        CompanyIncomeTaxDataAccess.GetAction(sql, obj)
        ' Always 1 once GetAction returns; a failure in the call surfaces only as an exception.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As CompanyIncomeTaxEntity) As Integer
        sql = "[CompanyIncomeTax_Update]"
        CompanyIncomeTaxDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As CompanyIncomeTaxEntity) As Integer
        sql = "[CompanyIncomeTax_Save]"
        CompanyIncomeTaxDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As CompanyIncomeTaxEntity) As Integer
        sql = "[CompanyIncomeTax_Delete]"
        CompanyIncomeTaxDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function UpdateID(ByVal ID As Integer, ByVal newID As Integer) As Integer
        sql = "CompanyIncomeTax_UpdateID"
        Dim lst As New ArrayList
        ' The names @ID and @newID must match the parameter names of CompanyIncomeTax_UpdateID.
        lst.Add(New SqlParamValueEntity("@ID", ID))
        lst.Add(New SqlParamValueEntity("@newID", newID))
        ' GetActionByAr takes the list of name/value pairs instead of an entity, and its DataSet
        ' result is discarded.
        CompanyIncomeTaxDataAccess.GetActionByAr(sql, lst)
        Return 1
    End Function

End Class

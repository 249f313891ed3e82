Imports EntityTier
Imports DataAccessTier
Imports System.Data


Public Class IncomeStatementBus

    ''' <summary>
    ''' ThreadStatic gives each thread a separate value. sql is always assigned before it is read,
    ''' so the per-thread start value does not matter.
    ''' </summary>
    <ThreadStatic()> Private Shared objEntity As IncomeStatementEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
#Region "List Function"
    ''' <summary>
    ''' Each row of the first result table becomes an IncomeStatementEntity. An empty list is
    ''' returned when no DataSet comes back.
    ''' </summary>
    Public Shared Function [GetListArr]() As ArrayList
        Dim tbl As New ArrayList
        sql = "SP_IncomeStatement_List"
        Dim ds As DataSet = IncomeStatementDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objEntity As New IncomeStatementEntity(row)
                tbl.Add(objEntity)
            Next
        End If
        Return tbl
    End Function
    ''' <summary>
    ''' Gives back the DataSet's own first table renamed "IncomeStatement". If there is no DataSet
    ''' or it has no tables, a new empty table is returned.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        sql = "SP_IncomeStatement_List"
        Dim ds As DataSet = IncomeStatementDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            If ds.Tables.Count > 0 Then
                tbl = ds.Tables(0)
                tbl.TableName = "IncomeStatement"
                Return tbl
            Else
                Return tbl
            End If
        Else
            Return tbl
        End If
    End Function
    ''' <summary>
    ''' Keys each entity by its ID. A duplicate ID makes Hashtable.Add throw.
    ''' </summary>
    Public Shared Function [GetListHash]() As Hashtable
        Dim hash As New Hashtable
        sql = "SP_IncomeStatement_List"
        Dim ds As DataSet = IncomeStatementDataAccess.GetAction("SP_IncomeStatement_List", Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objEntity As New IncomeStatementEntity(row)
                hash.Add(objEntity.ID, objEntity)
            Next
        End If
        Return hash
    End Function
#End Region

#Region "Item by key"
    ''' <summary>
    ''' A throwaway entity holding only the ID is passed so the data tier can build the lookup
    ''' parameter. The first row found becomes the result; no DataSet or zero rows yields Nothing.
    ''' </summary>
    Public Shared Function [GetItemByKey](ByVal ID As Integer) As IncomeStatementEntity
        objEntity = New IncomeStatementEntity()
        objEntity.ID = ID

        Dim ds As DataSet = IncomeStatementDataAccess.GetAction("SP_IncomeStatement_Get_ByID", objEntity)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New IncomeStatementEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "CRUD Function"
    ''' <summary>
    ''' GetAction's result is discarded and 1 is always returned, so callers cannot tell success
    ''' from a no-op. The same holds for Update, Save and Delete.
    ''' </summary>
    Public Shared Function [AddNew](ByVal obj As IncomeStatementEntity) As Integer
        sql = "SP_IncomeStatement_Add"
        IncomeStatementDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function [Update](ByVal obj As IncomeStatementEntity) As Integer
        sql = "SP_IncomeStatement_Update"
        IncomeStatementDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function [Save](ByVal obj As IncomeStatementEntity) As Integer
        sql = "SP_IncomeStatement_Save"
        IncomeStatementDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function [Delete](ByVal obj As IncomeStatementEntity) As Integer
        sql = "SP_IncomeStatement_Delete"
        IncomeStatementDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Fetches the full list and tests the key. Cost grows with the table size on every call.
    ''' </summary>
    Public Shared Function [isExist](ByVal ID As Integer) As Boolean
        If GetListHash().ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "Add Function"
    Public Shared Function UpdateID(ByVal ID As Integer, ByVal newID As Integer) As Integer
        sql = "SP_IncomeStatement_UpdateID"
        Dim list As New ArrayList
        list.Add(New SqlParamValueEntity("@ID", ID))
        list.Add(New SqlParamValueEntity("@newID", newID))
        IncomeStatementDataAccess.GetActionByAr(sql, list)
        Return 1
    End Function
#End Region
End Class

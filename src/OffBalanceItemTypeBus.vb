' Reads and writes off-balance item types through OffBalanceItemTypeDataAccess.GetAction, which
' takes a SQL command constant and either an entity or Nothing, and returns a DataSet. The read
' methods turn the first table of that DataSet into one of four things: a list of entities, a
' named DataTable, a hashtable keyed by ID, or a single entity. isExist builds on the hashtable.
' The thread-static fields hold the command and the key entity per thread.
Imports DataAccessTier
Imports EntityTier

Public Class OffBalanceItemTypeBus
    ''' <summary>
    ''' Carries the ID into GetItemByKey; the loops below declare a local named entity, which hides
    ''' this field.
    ''' </summary>
    <ThreadStatic()> Private Shared entity As OffBalanceItemTypeEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim list As New ArrayList()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OffBalanceItemTypeDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim entity As New OffBalanceItemTypeEntity(row)
                list.Add(entity)
            Next
        End If
        Return list
    End Function

    ''' <summary>
    ''' Stays an empty, unnamed table when no data set or no table comes back; otherwise the first
    ''' table is returned renamed to ConstTable.OffBalanceItemType.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OffBalanceItemTypeDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OffBalanceItemType
            Return table
        End If
        Return table
    End Function
    ''' <summary>
    ''' Keys each entity by entity.ID, so two rows with an equal ID make Hashtable.Add throw.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim table As New Hashtable()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OffBalanceItemTypeDataAccess.GetAction(SQLConst.GET_LIST, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim entity As New OffBalanceItemTypeEntity(row)
                table.Add(entity.ID, entity)
            Next
        End If
        Return table
    End Function
    ''' <summary>
    ''' Only ID is set, so GET_ITEM_BYKEY gets its key from that property; gives Nothing when no row
    ''' comes back.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As Object) As OffBalanceItemTypeEntity
        entity = New OffBalanceItemTypeEntity()
        entity.ID = ID
        Dim ds As DataSet = OffBalanceItemTypeDataAccess.GetAction(SQLConst.GET_ITEM_BYKEY, entity)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New OffBalanceItemTypeEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 whatever GetAction does, because its result is discarded; Update, Save and Delete
    ''' follow the same pattern.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OffBalanceItemTypeEntity) As Integer
        sql = SQLConst.INSERT
        OffBalanceItemTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As OffBalanceItemTypeEntity) As Integer
        sql = SQLConst.UPDATE
        OffBalanceItemTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As OffBalanceItemTypeEntity) As Integer
        sql = SQLConst.SAVE
        OffBalanceItemTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As OffBalanceItemTypeEntity) As Integer
        sql = SQLConst.DELETE
        OffBalanceItemTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Reloads the whole list on every call and matches by Hashtable key equality, so a boxed
    ''' Integer 5 does not match a boxed Long 5.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As Object) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
End Class

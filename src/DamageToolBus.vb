' Business layer for DamageToolEntity records keyed by ProductID. Each method hands an EIConstant
' action code, and an entity where one is needed, to DamageToolDataAccess.GetAction and shapes the
' DataSet it returns. The list methods give the select-all rows as entities, a renamed DataTable
' or a hash keyed by ProductID. isExist searches that hash, so every call reloads all rows.
Imports EntityTier
Imports DataAccessTier

Public Class DamageToolBus

    ''' <summary>
    ''' Per-thread key entity for SELECTBYKEY, carrying only ProductID.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As DamageToolEntity
    <ThreadStatic()> Private Shared sqlAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim res As New ArrayList
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DamageToolDataAccess.GetAction(sqlAction, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DamageToolEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim res As New DataTable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DamageToolDataAccess.GetAction(sqlAction, Nothing)
        ' Returns the new empty DataTable when the DataSet is missing or has no tables.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            res = ds.Tables(0)
            res.TableName = DamageToolEntity.TABLE_NAME
            Return res
        Else
            Return res
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim res As New Hashtable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DamageToolDataAccess.GetAction(EIConstant.SELECTALL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DamageToolEntity(row)
                ' Keyed by ProductID alone; Hashtable.Add throws if two rows share one.
                res.Add(item.ProductID, item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetItemByKey(ByVal productID As String) As DamageToolEntity
        keyItem = New DamageToolEntity
        keyItem.ProductID = productID
        ' Only ProductID is set. No matching row returns Nothing.
        Dim ds As DataSet = DamageToolDataAccess.GetAction(EIConstant.SELECTBYKEY, keyItem)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New DamageToolEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As DamageToolEntity) As Integer
        sqlAction = EIConstant.INSERT
        DamageToolDataAccess.GetAction(sqlAction, obj)
        ' GetAction's result is ignored and 1 is returned in every case.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As DamageToolEntity) As Integer
        sqlAction = EIConstant.UPDATE
        DamageToolDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As DamageToolEntity) As Integer
        sqlAction = EIConstant.SAVE
        DamageToolDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As DamageToolEntity) As Integer
        sqlAction = EIConstant.DELETE
        DamageToolDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim found As Boolean = False
        Dim lstHash As Hashtable = GetListHash()
        ' True only when ID equals a ProductID key under Hashtable equality on the value.
        If lstHash.ContainsKey(ID) Then
            Return True
        End If
        Return found
    End Function


End Class

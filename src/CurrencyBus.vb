' Currency records are listed, fetched, written and checked for existence through
' CurrencyDataAccess, using stored procedures named Status_*. The entity ID is the key:
' GetListHash upper-cases it, and isExist upper-cases its argument the same way, so existence
' checks ignore case. Every isExist call reloads the full list through GetListHash.
Imports DataAccessTier
Imports EntityTier
Imports System
Imports System.Collections
Public Class CurrencyBus
    ''' <summary>
    ''' Per-thread key entity, filled by GetItemByKey just before its lookup.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As CurrencyEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        sql = "[Status_GetAll]"
        Dim ds As DataSet = CurrencyDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            ' One entity per row of the first table; no DataSet gives an empty list.
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CurrencyEntity(r)
                lst.Add(en)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        sql = "[Status_GetAll]"
        Dim ds As DataSet
        ds = CurrencyDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            ' Renames the DataSet's own table. With no DataSet or no table, the unnamed empty
            ' DataTable created above is returned.
            tbl = ds.Tables(0)
            tbl.TableName = "Loại tiền"
            Return tbl
        End If
        Return tbl
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim hs As New Hashtable
        sql = "[Status_GetAll]"
        Dim ds As DataSet
        ds = CurrencyDataAccess.GetAction("[Status_GetAll]", Nothing)
        If ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CurrencyEntity(r)
                ' IDs that differ only in case collapse to one key: "usd" and "USD" both become
                ' "USD", so Hashtable.Add throws ArgumentException on the second.
                hs.Add(en.ID.ToUpper, en)
            Next
        End If
        Return hs
    End Function
    Public Shared Function GetItemByKey(ByVal ID As String) As CurrencyEntity
        keyItem = New CurrencyEntity
        keyItem.ID = ID
        Dim ds As DataSet = CurrencyDataAccess.GetAction("[Status_GetByKey]", keyItem)
        ' No DataSet or an empty first table gives Nothing. The key sent here keeps the caller's
        ' casing.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New CurrencyEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As CurrencyEntity) As Integer
        sql = "[Status_Insert]"
        CurrencyDataAccess.GetAction(sql, obj)
        ' Returns 1 whenever GetAction does not throw.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As CurrencyEntity) As Integer
        sql = "[Status_Update]"
        CurrencyDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As CurrencyEntity) As Integer
        sql = "[Status_Save]"
        CurrencyDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As CurrencyEntity) As Integer
        sql = "[Status_Delete]"
        CurrencyDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim hs As Hashtable = GetListHash()
        ' Upper-casing matches the keys built in GetListHash, as CustomerTypeBus does.
        If hs.ContainsKey(ID.ToUpper) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class

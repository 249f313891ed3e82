' Reads and writes goods-and-service use-case records through UseCaseGoodsAndServiceDataAccess,
' turning the first table of each returned DataSet into entities, a Hashtable or a DataTable. A
' record is identified by a single ID held as Object. GetListHash indexes by that ID, and isExist
' looks it up after reloading every row. Writes pass the caller's entity through unchanged and
' report 1.
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class UseCaseGoodsAndServiceBus
    <ThreadStatic()> Private Shared item As UseCaseGoodsAndServiceEntity
    <ThreadStatic()> Private Shared mStrQuery As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim ListItems As New ArrayList
        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = UseCaseGoodsAndServiceDataAccess.GetAction(mStrQuery, Nothing)

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Tables(0).Rows
                item = New UseCaseGoodsAndServiceEntity(row)
                ListItems.Add(item)

            Next
        End If

        Return ListItems

    End Function
    ''' <summary>
    ''' Renames the first result table to DB_TABLE_USE_CASE_GOODS_AND_SERVICES; when there is no
    ''' data, a new unnamed empty table is returned.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim datatable As DataTable = New DataTable()
        mStrQuery = AppConstants.SELECT_ALL
        Dim myData As DataSet = UseCaseGoodsAndServiceDataAccess.GetAction(mStrQuery, Nothing)
        If myData IsNot Nothing AndAlso myData.Tables.Count > 0 Then
            datatable = myData.Tables(0)
            datatable.TableName = AppConstants.DB_TABLE_USE_CASE_GOODS_AND_SERVICES
            Return datatable
        Else
            Return datatable
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim dictionary As New Hashtable
        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = UseCaseGoodsAndServiceDataAccess.GetAction(AppConstants.SELECT_ALL, Nothing)

        If ds Is Nothing = False Then

            For Each row As DataRow In ds.Tables(0).Rows
                item = New UseCaseGoodsAndServiceEntity(row)
                ' The key is the ID object itself, so Add throws on a repeated ID. Lookups use
                ' that object's Equals, so a boxed Integer 5 does not match a boxed Long 5.
                dictionary.Add(item.ID, item)
            Next


        End If

        Return dictionary

    End Function
    ''' <summary>
    ''' Puts the ID into a new probe entity for SELECT_BY_KEY and returns a new entity from the
    ''' first row found, or Nothing when no row comes back.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As Object) As UseCaseGoodsAndServiceEntity

        item = New UseCaseGoodsAndServiceEntity
        item.ID = ID
        Dim ds = UseCaseGoodsAndServiceDataAccess.GetAction(AppConstants.SELECT_BY_KEY, item)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New UseCaseGoodsAndServiceEntity(ds.Tables(0).Rows(0))

        End If


    End Function
    ''' <summary>
    ''' Each write method returns 1 no matter what the data-access call did.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As UseCaseGoodsAndServiceEntity) As Integer

        mStrQuery = AppConstants.INSERT_NEW
        UseCaseGoodsAndServiceDataAccess.GetAction(mStrQuery, obj)
        Return 1

    End Function

    Public Shared Function Update(ByVal obj As UseCaseGoodsAndServiceEntity) As Integer
        mStrQuery = AppConstants.UPDATE_BY_KEY
        UseCaseGoodsAndServiceDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function


    Public Shared Function Save(ByVal obj As UseCaseGoodsAndServiceEntity) As Integer
        mStrQuery = AppConstants.SAVE_INSERT_UPDATE
        UseCaseGoodsAndServiceDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As UseCaseGoodsAndServiceEntity) As Integer
        mStrQuery = AppConstants.DELETE_BY_KEY
        UseCaseGoodsAndServiceDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Reloads all rows through GetListHash on every call, so the answer reflects the table at that
    ''' moment but costs a full read; the argument must match the stored ID's type as well as its
    ''' value.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As Object) As Boolean
        Dim myHash = GetListHash()
        If myHash.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class

' Reads and writes vendor types through VendorTypeDataAccess, turning the first table of each
' result into entities, a Hashtable or a DataTable. IDs are matched without regard to letter case.
' GetListHash upper-cases each stored ID, and isExist upper-cases its argument before the lookup.
' Writes pass the caller's entity through and return 1.
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class VendorTypeBus
    <ThreadStatic()> Private Shared item As VendorTypeEntity
    <ThreadStatic()> Private Shared mStrQuery As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim ListItems As New ArrayList

        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = VendorTypeDataAccess.GetAction(mStrQuery, Nothing)

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Tables(0).Rows
                item = New VendorTypeEntity(row)
                ListItems.Add(item)

            Next
        End If

        Return ListItems

    End Function
    ''' <summary>
    ''' Renames the first result table to DB_TABLE_Vendor_Type; otherwise returns a new unnamed
    ''' empty table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim datatable As DataTable = New DataTable()
        mStrQuery = AppConstants.SELECT_ALL
        Dim myData As DataSet = VendorTypeDataAccess.GetAction(mStrQuery, Nothing)
        If myData IsNot Nothing AndAlso myData.Tables.Count > 0 Then
            datatable = myData.Tables(0)
            datatable.TableName = AppConstants.DB_TABLE_Vendor_Type
            Return datatable

        Else
            Return datatable
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable

        Dim dictionary As New Hashtable
        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = VendorTypeDataAccess.GetAction(AppConstants.SELECT_ALL, Nothing)

        If ds Is Nothing = False Then

            For Each row As DataRow In ds.Tables(0).Rows
                item = New VendorTypeEntity(row)
                ' Upper-cased keys make "ab" and "AB" the same entry, so two rows whose IDs differ
                ' only in case make Add throw.
                dictionary.Add(item.ID.ToUpper, item)
            Next


        End If

        Return dictionary

    End Function
    ''' <summary>
    ''' Passes the ID unchanged to SELECT_BY_KEY, so case matching here depends on the query, unlike
    ''' isExist; no row yields Nothing.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As VendorTypeEntity

        item = New VendorTypeEntity
        item.ID = ID
        Dim ds = VendorTypeDataAccess.GetAction(AppConstants.SELECT_BY_KEY, item)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New VendorTypeEntity(ds.Tables(0).Rows(0))

        End If


    End Function
    ''' <summary>
    ''' Each write method returns 1 without inspecting the data-access result.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As VendorTypeEntity) As Integer

        mStrQuery = AppConstants.INSERT_NEW
        VendorTypeDataAccess.GetAction(mStrQuery, obj)
        Return 1

    End Function

    Public Shared Function Update(ByVal obj As VendorTypeEntity) As Integer
        mStrQuery = AppConstants.UPDATE_BY_KEY
        VendorTypeDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function


    Public Shared Function Save(ByVal obj As VendorTypeEntity) As Integer
        mStrQuery = AppConstants.SAVE_INSERT_UPDATE
        VendorTypeDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As VendorTypeEntity) As Integer
        mStrQuery = AppConstants.DELETE_BY_KEY
        VendorTypeDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Reloads every vendor type on each call; "abc" is found when a row has ID "ABC".
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim myHash = GetListHash()
        If myHash.ContainsKey(ID.ToUpper) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class

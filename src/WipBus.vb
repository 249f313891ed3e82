' Reads and writes Wip records through WipDataAccess, each identified by store, product and year.
' GetListHash joins those three parts with tabs, and isExist rebuilds the same text from its
' arguments after reloading every row. GetItemByKey sends the same three parts on a probe entity
' instead. ListByMonth_Year filters by named month and year parameters and returns the raw table.
' Writes return 1 without checking the outcome.
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class WipBus

    <ThreadStatic()> Private Shared item As WipEntity
    <ThreadStatic()> Private Shared mStrQuery As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim ListItems As New ArrayList
        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = WipDataAccess.GetAction(mStrQuery, Nothing)

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Tables(0).Rows
                item = New WipEntity(row)
                ListItems.Add(item)

            Next
        End If

        Return ListItems

    End Function
    ''' <summary>
    ''' Returns the first result table renamed to DB_TABLE_WIP, or a new empty table when the
    ''' DataSet is Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim datatable As DataTable = New DataTable()
        mStrQuery = AppConstants.SELECT_ALL
        Dim myData As DataSet = WipDataAccess.GetAction(mStrQuery, Nothing)
        If myData IsNot Nothing Then
            datatable = myData.Tables(0)
            datatable.TableName = AppConstants.DB_TABLE_WIP
            Return datatable
        Else
            Return datatable
        End If
    End Function
    ''' <summary>
    ''' Hashtable.Add throws if two rows give the same store, product and year text.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable

        Dim dictionary As New Hashtable
        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = WipDataAccess.GetAction(AppConstants.SELECT_ALL, Nothing)

        If ds Is Nothing = False Then

            For Each row As DataRow In ds.Tables(0).Rows
                item = New WipEntity(row)
                ' The key is store, product and year with a tab between each. For example, "S01",
                ' "P7" and 2023 give "S01<tab>P7<tab>2023".
                dictionary.Add(item.StoreID + vbTab + item.ProductID + vbTab + item.Year.ToString, item)
            Next
        End If

        Return dictionary

    End Function
    ''' <summary>
    ''' Fills a probe with the three key parts for SELECT_BY_KEY and returns an entity from the
    ''' first row, or Nothing when there is none.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal storeID As String, ByVal productID As String, ByVal year As Integer) As WipEntity

        item = New WipEntity
        item.StoreID = storeID
        item.ProductID = productID
        item.Year = year
        Dim ds = WipDataAccess.GetAction(AppConstants.SELECT_BY_KEY, item)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New WipEntity(ds.Tables(0).Rows(0))
        End If


    End Function
    ''' <summary>
    ''' Each write method returns 1 whatever the data-access call did.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As WipEntity) As Integer

        mStrQuery = AppConstants.INSERT_NEW
        WipDataAccess.GetAction(mStrQuery, obj)
        Return 1

    End Function

    Public Shared Function Update(ByVal obj As WipEntity) As Integer
        mStrQuery = AppConstants.UPDATE_BY_KEY
        WipDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function


    Public Shared Function Save(ByVal obj As WipEntity) As Integer
        mStrQuery = AppConstants.SAVE_INSERT_UPDATE
        WipDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As WipEntity) As Integer
        mStrQuery = AppConstants.DELETE_BY_KEY
        WipDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Builds the key exactly as GetListHash does, so store "S2", product "X", year 2022 is looked
    ''' up as "S2&lt;tab&gt;X&lt;tab&gt;2022"; the whole table is reloaded on each call.
    ''' </summary>
    Public Shared Function isExist(ByVal storeID As String, ByVal productID As String, ByVal year As Integer) As Boolean
        Dim myHash = GetListHash()
        If myHash.ContainsKey(storeID + vbTab + productID + vbTab + year.ToString) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Filters by month as well as year, although the key holds only year, passing both as named
    ''' parameters; an absent result gives a new empty DataTable.
    ''' </summary>
    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        mStrQuery = AppConstants.SELECT_BY_MONTH_YEAR
        Dim sqlParamList = New ArrayList
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_MONTH, month))
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_YEAR, year))
        Dim ds = WipDataAccess.GetActionByAr(mStrQuery, sqlParamList)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return New DataTable()
        End If

    End Function

End Class

' Reads and writes tool entry records by passing a query constant and either an entity or a
' parameter list to ToolEntriesDataAccess, then turning the first table of the returned DataSet
' into entities, a Hashtable or a DataTable. A row is identified by ID, month and year.
' GetListHash joins those into one text key, and isExist rebuilds that key from its arguments to
' test membership against a full reload. The write methods pass the caller's entity straight
' through and report 1 without looking at the result. The two thread-static fields are scratch
' values that each use overwrites, so nothing carries from one call to the next.
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class ToolEntriesBus
    ''' <summary>
    ''' Per-thread slot for the entity most recently built; methods overwrite it before reading it
    ''' and never rely on a value left by an earlier call.
    ''' </summary>
    <ThreadStatic()> Private Shared item As ToolEntriesEntity
    <ThreadStatic()> Private Shared mStrQuery As String = String.Empty
    ''' <summary>
    ''' Runs SELECT_ALL and wraps each row of the first table in a ToolEntriesEntity; when the
    ''' DataSet is Nothing the list comes back empty rather than Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim ListItems As New ArrayList

        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = ToolEntriesDataAccess.GetAction(mStrQuery, Nothing)

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Tables(0).Rows
                item = New ToolEntriesEntity(row)
                ListItems.Add(item)

            Next
        End If

        Return ListItems

    End Function
    ''' <summary>
    ''' Returns the first table of the SELECT_ALL result, renamed to DB_TABLE_Tool_Entries; when no
    ''' DataSet or no table comes back, a new unnamed empty DataTable is returned instead.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim datatable As DataTable = New DataTable()
        mStrQuery = AppConstants.SELECT_ALL
        Dim myData As DataSet = ToolEntriesDataAccess.GetAction(mStrQuery, Nothing)
        If myData IsNot Nothing AndAlso myData.Tables.Count > 0 Then
            datatable = myData.Tables(0)
            datatable.TableName = AppConstants.DB_TABLE_Tool_Entries
            Return datatable

        Else
            Return datatable
        End If
    End Function
    ''' <summary>
    ''' Loads every row and indexes it by a composite text key; Hashtable.Add throws if two rows
    ''' produce the same key text.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable

        Dim dictionary As New Hashtable
        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = ToolEntriesDataAccess.GetAction(AppConstants.SELECT_ALL, Nothing)

        If ds Is Nothing = False Then

            For Each row As DataRow In ds.Tables(0).Rows
                item = New ToolEntriesEntity(row)
                ' The key is ID, month and year as text with a tab between each. For example, ID
                ' 7, month 3 and year 2024 give "7<tab>3<tab>2024".
                dictionary.Add(item.ID.ToString + vbTab + item.Month.ToString + vbTab + item.Year.ToString, item)
            Next


        End If

        Return dictionary

    End Function
    ''' <summary>
    ''' Fills a probe entity with the three key parts for SELECT_BY_KEY and builds a new entity from
    ''' the first row returned; with no row the function ends without a Return and yields Nothing.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String, ByVal month As Integer, ByVal year As Integer) As ToolEntriesEntity

        item = New ToolEntriesEntity
        item.ID = ID
        item.Month = month
        item.Year = year
        Dim ds = ToolEntriesDataAccess.GetAction(AppConstants.SELECT_BY_KEY, item)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ToolEntriesEntity(ds.Tables(0).Rows(0))

        End If


    End Function
    ''' <summary>
    ''' AddNew, Update, Save and Delete differ only in the query constant; each returns 1 whatever
    ''' the data-access call did with the entity.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ToolEntriesEntity) As Integer

        mStrQuery = AppConstants.INSERT_NEW
        ToolEntriesDataAccess.GetAction(mStrQuery, obj)
        Return 1

    End Function

    Public Shared Function Update(ByVal obj As ToolEntriesEntity) As Integer
        mStrQuery = AppConstants.UPDATE_BY_KEY
        ToolEntriesDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function


    Public Shared Function Save(ByVal obj As ToolEntriesEntity) As Integer
        mStrQuery = AppConstants.SAVE_INSERT_UPDATE
        ToolEntriesDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As ToolEntriesEntity) As Integer
        mStrQuery = AppConstants.DELETE_BY_KEY
        ToolEntriesDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Reloads the whole table through GetListHash on each call and looks up the same tab-joined
    ''' key, so ID "A1", month 12, year 2023 is found only if a row produced
    ''' "A1&lt;tab&gt;12&lt;tab&gt;2023".
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String, ByVal month As Integer, ByVal year As Integer) As Boolean
        Dim myHash = GetListHash()
        If myHash.ContainsKey(ID.ToString + vbTab + month.ToString + vbTab + year.ToString) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Sends month and year as named parameters through GetActionByAr and returns the first result
    ''' table, or an empty DataTable when nothing comes back.
    ''' </summary>
    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        mStrQuery = AppConstants.SELECT_BY_MONTH_YEAR
        Dim datatable As DataTable = New DataTable()
        Dim sqlParamList = New ArrayList
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_MONTH, month))
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_YEAR, year))
        Dim myData = ToolEntriesDataAccess.GetActionByAr(mStrQuery, sqlParamList)
        If myData IsNot Nothing AndAlso myData.Tables.Count > 0 Then
            Return myData.Tables(0)
        Else
            Return datatable
        End If


    End Function
    ''' <summary>
    ''' Deletes by month and year with the same two parameters as ListByMonth_Year and returns 1
    ''' regardless of how many rows were removed.
    ''' </summary>
    Public Shared Function DeleteByMonth_Year(ByVal month As Integer, ByVal year As Integer) As Integer

        mStrQuery = AppConstants.DELETE_BY_MONTH_YEAR
        Dim sqlParamList = New ArrayList
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_MONTH, month))
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_YEAR, year))
        ToolEntriesDataAccess.GetActionByAr(mStrQuery, sqlParamList)
        Return 1
    End Function

End Class

' Manages links between users and branches through User_BranchDataAccess. Key-based queries use a
' probe entity, and per-user or per-branch queries use a list of named SQL parameters. A link is
' identified by the pair of user ID and branch ID. GetListHash joins them into one text key, and
' isExist expects the caller to pass that already-joined text. Lists come back as ArrayLists of
' entities, and writes report 1 without checking the outcome.
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class User_BranchBus
    <ThreadStatic()> Private Shared item As User_BranchEntity
    <ThreadStatic()> Private Shared mStrQuery As String = String.Empty
    ''' <summary>
    ''' Wraps every row of the SELECT_ALL result in an entity; a Nothing DataSet yields an empty
    ''' list.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim ListItems As New ArrayList

        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = User_BranchDataAccess.GetAction(mStrQuery, Nothing)

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Tables(0).Rows
                item = New User_BranchEntity(row)
                ListItems.Add(item)

            Next
        End If

        Return ListItems

    End Function
    ''' <summary>
    ''' Renames the first result table to DB_TABLE_User_Branch; if nothing comes back, the caller
    ''' gets a new empty, unnamed table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim datatable As DataTable = New DataTable()
        mStrQuery = AppConstants.SELECT_ALL
        Dim myData As DataSet = User_BranchDataAccess.GetAction(mStrQuery, Nothing)
        If myData IsNot Nothing AndAlso myData.Tables.Count > 0 Then
            datatable = myData.Tables(0)
            datatable.TableName = AppConstants.DB_TABLE_User_Branch
            Return datatable

        Else
            Return datatable
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable

        Dim dictionary As New Hashtable
        mStrQuery = AppConstants.SELECT_ALL
        Dim ds As DataSet = User_BranchDataAccess.GetAction(AppConstants.SELECT_ALL, Nothing)

        If ds Is Nothing = False Then

            For Each row As DataRow In ds.Tables(0).Rows
                item = New User_BranchEntity(row)
                ' The key is UserID and BranchID joined with no separator, the form isExist takes.
                ' For example, "u12" and "B3" give "u12B3"; a pair that joins to the same text
                ' keeps the later row.
                dictionary(item.UserID + item.BranchID) = item
            Next
        End If

        Return dictionary

    End Function
    ''' <summary>
    ''' Looks up one link by both IDs through SELECT_BY_KEY and returns a new entity from the first
    ''' row, or Nothing when there is none.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal UserID As String, ByVal BranchID As String) As User_BranchEntity

        item = New User_BranchEntity
        item.UserID = UserID
        item.BranchID = BranchID
        Dim ds = User_BranchDataAccess.GetAction(AppConstants.SELECT_BY_KEY, item)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New User_BranchEntity(ds.Tables(0).Rows(0))
        End If


    End Function
    ''' <summary>
    ''' Sets only UserID and IsPrimary on the probe for SELECT_User_PRIMARY, so if several rows
    ''' match, only the first one returned is used; no row yields Nothing.
    ''' </summary>
    Public Shared Function GetItemByUser_Primary(ByVal UserID As String, ByVal isPrimary As Boolean) As User_BranchEntity

        item = New User_BranchEntity
        item.UserID = UserID
        item.IsPrimary = isPrimary
        Dim ds = User_BranchDataAccess.GetAction(AppConstants.SELECT_User_PRIMARY, item)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New User_BranchEntity(ds.Tables(0).Rows(0))
        End If


    End Function

    ''' <summary>
    ''' AddNew, Update, Save and Delete differ only in the query constant, and each returns 1
    ''' regardless of the result.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As User_BranchEntity) As Integer

        mStrQuery = AppConstants.INSERT_NEW
        User_BranchDataAccess.GetAction(mStrQuery, obj)
        Return 1

    End Function

    Public Shared Function Update(ByVal obj As User_BranchEntity) As Integer
        mStrQuery = AppConstants.UPDATE_BY_KEY
        User_BranchDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function


    Public Shared Function Save(ByVal obj As User_BranchEntity) As Integer
        mStrQuery = AppConstants.SAVE_INSERT_UPDATE
        User_BranchDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As User_BranchEntity) As Integer
        mStrQuery = AppConstants.DELETE_BY_KEY
        User_BranchDataAccess.GetAction(mStrQuery, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Removes the rows for one user through DELETE_BY_User_Branch with a single user-ID parameter
    ''' and returns 1 whatever was deleted.
    ''' </summary>
    Public Shared Function DeleteByUserID(ByVal UserID As String) As Integer
        mStrQuery = AppConstants.DELETE_BY_User_Branch
        Dim sqlParamList = New ArrayList
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_USER_ID, UserID))
        User_BranchDataAccess.GetActionByAr(mStrQuery, sqlParamList)
        Return 1
    End Function
    ''' <summary>
    ''' ID must already be UserID and BranchID joined with no separator, exactly as GetListHash
    ''' builds keys: user "u1" with branch "B2" is checked as "u1B2". Every call reloads the whole
    ''' table.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim myHash = GetListHash()
        If myHash.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns one entity per row whose user ID matches, in the order the query yields them; a user
    ''' with no links gives an empty list.
    ''' </summary>
    Public Shared Function ListByUserID(ByVal UserID As String) As ArrayList
        Dim ListItems As New ArrayList
        mStrQuery = AppConstants.SELECT_BY_User_Branch
        Dim sqlParamList = New ArrayList
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_USER_ID, UserID))
        Dim ds As DataSet = User_BranchDataAccess.GetActionByAr(mStrQuery, sqlParamList)

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Tables(0).Rows
                item = New User_BranchEntity(row)
                ListItems.Add(item)

            Next
        End If

        Return ListItems
    End Function
    ''' <summary>
    ''' Works like ListByUserID but filters by branch ID through SELECT_BY_BRANCH and
    ''' PARAM_BRANCH_ID.
    ''' </summary>
    Public Shared Function ListByBranchID(ByVal BranchID As String) As ArrayList
        Dim ListItems As New ArrayList
        mStrQuery = AppConstants.SELECT_BY_BRANCH
        Dim sqlParamList = New ArrayList
        sqlParamList.Add(New SqlParamValueEntity(AppConstants.PARAM_BRANCH_ID, BranchID))
        Dim ds As DataSet = User_BranchDataAccess.GetActionByAr(mStrQuery, sqlParamList)

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Tables(0).Rows
                item = New User_BranchEntity(row)
                ListItems.Add(item)

            Next
        End If

        Return ListItems
    End Function

End Class

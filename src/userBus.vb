' Reads and writes application users through UserDataAccess. Most lookups return raw DataSets,
' while ListOfusersDB and GetItemByKey return entities. Key lookups build a probe UserEntity
' holding the user ID, plus the password for ListDataByUserIDPassWord, and hand it to the data
' layer with a query constant. The write methods are Subs with no return value.
Imports EntityTier
Imports DataAccessTier
Imports System.Data

Public Class UserBus

    <ThreadStatic()> Private Shared item As UserEntity

    Public Shared Sub AddNew(ByVal obj As UserEntity)

        UserDataAccess.GetAction(AppConstants.INSERT_NEW, obj)

    End Sub

    Public Shared Sub Update(ByVal obj As UserEntity)
        UserDataAccess.GetAction(AppConstants.UPDATE_BY_KEY, obj)
    End Sub
    Public Shared Sub Save(ByVal obj As UserEntity)
        UserDataAccess.GetAction(AppConstants.SAVE_INSERT_UPDATE, obj)
    End Sub

    ''' <summary>
    ''' Builds its own probe from the ID rather than taking an entity, so only userID is set for
    ''' DELETE_BY_KEY.
    ''' </summary>
    Public Shared Sub Delete(ByVal puserID As String)
        item = New UserEntity
        item.userID = puserID
        UserDataAccess.GetAction(AppConstants.DELETE_BY_KEY, item)
    End Sub

    Public Shared Function ListData() As DataSet

        Return UserDataAccess.GetAction(AppConstants.SELECT_ALL, Nothing)

    End Function

    ''' <summary>
    ''' Renames the first result table to DB_TABLE_AppUser; a Nothing DataSet gives a new empty
    ''' table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim myData = UserDataAccess.GetAction(AppConstants.SELECT_ALL, Nothing)
        Dim datatable As DataTable = New DataTable()
        If myData IsNot Nothing Then
            datatable = myData.Tables(0)
            datatable.TableName = AppConstants.DB_TABLE_AppUser
            Return datatable
        Else
            Return datatable
        End If
    End Function

    Public Shared Function ListDataByKey(ByVal puserID As String) As DataSet
        item = New UserEntity
        item.userID = puserID
        Return UserDataAccess.GetAction(AppConstants.SELECT_BY_KEY_1, item)
    End Function
    ''' <summary>
    ''' Runs the same SELECT_BY_KEY_1 lookup as ListDataByKey.
    ''' </summary>
    Public Shared Function ListDataByUserID(ByVal puserID As String) As DataSet
        item = New UserEntity
        item.userID = puserID
        Return UserDataAccess.GetAction(AppConstants.SELECT_BY_KEY_1, item)
    End Function
    ''' <summary>
    ''' Puts both user ID and password on the probe for SELECT_BY_KEY_PASS; the caller reads the
    ''' returned DataSet to see whether a row matched.
    ''' </summary>
    Public Shared Function ListDataByUserIDPassWord(ByVal puserID As String, ByVal pPass As String) As DataSet

        item = New UserEntity
        item.userID = puserID
        item.passWord = pPass
        Return UserDataAccess.GetAction(AppConstants.SELECT_BY_KEY_PASS, item)

    End Function
    ''' <summary>
    ''' Converts every row of the first table from ListData into a UserEntity, keeping the query's
    ''' row order.
    ''' </summary>
    Public Shared Function ListOfusersDB() As List(Of UserEntity)
        Dim list = New List(Of UserEntity)
        Dim mytable = ListData().Tables(0)
        For Each mrow As DataRow In mytable.Rows
            list.Add(New UserEntity(mrow))
        Next
        Return list

    End Function

    ''' <summary>
    ''' When no row matches, returns the probe entity itself rather than Nothing; that entity
    ''' carries only the requested userID, so callers cannot tell a miss from a non-Nothing result.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal puserID As String) As UserEntity

        item = New UserEntity
        item.userID = puserID
        Dim myData = UserDataAccess.GetAction(AppConstants.SELECT_BY_KEY_1, item)


        If myData.Tables.Count > 0 AndAlso myData.Tables(0).Rows.Count > 0 Then
            Return New UserEntity(myData.Tables(0).Rows(0))
        End If
        Return item

    End Function


End Class

' Manages authority records keyed by a user ID and an item ID, through AuthoritiesDataAccess. The
' write subs call stored procedures directly, while reads go through ListData, ListDataByKey and
' ListDataByUserID, which return raw data sets that the other readers convert into entities, a
' list or a named table. Each try block rethrows what it catches, so exceptions reach the caller
' with their type unchanged.
Imports DataAccessTier
Imports EntityTier
Public Class AuthoritiesBus
    ''' <summary>
    ''' Used only by DeleteListByUserID to carry the user ID into the entity overload of GetAction.
    ''' </summary>
    <ThreadStatic()> Private Shared _objEntity As AuthoritiesEntity
    <ThreadStatic()> Private Shared sprocName As String = String.Empty

#Region "Basic Oprators"

    ''' <summary>
    ''' The write subs return nothing; the GetAction result is ignored and errors reach the caller
    ''' as exceptions.
    ''' </summary>
    Public Shared Sub AddNew(ByVal entity As AuthoritiesEntity)
        Try
            sprocName = "usp_Authorities_InsertEntity"
            AuthoritiesDataAccess.GetAction(sprocName, entity)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Sub Update(ByVal entity As AuthoritiesEntity)
        Try
            sprocName = "usp_Authorities_UpdateEntity"
            AuthoritiesDataAccess.GetAction(sprocName, entity)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Sub Save(ByVal entity As AuthoritiesEntity)
        Try
            sprocName = "usp_Authorities_SaveEntity"
            AuthoritiesDataAccess.GetAction(sprocName, entity)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Sub Delete(ByVal entity As AuthoritiesEntity)
        Try
            sprocName = "usp_Authorities_DeleteEntity"
            AuthoritiesDataAccess.GetAction(sprocName, entity)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty list when ListData yields Nothing, otherwise one entity per row of the
    ''' first table.
    ''' </summary>
    Public Shared Function getList() As ArrayList
        Dim objList As New ArrayList
        Dim ds As DataSet
        Try
            Dim obj As New AuthoritiesEntity
            ds = ListData()
            If ds IsNot Nothing Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    obj = New AuthoritiesEntity(dr)
                    objList.Add(obj)
                Next
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return objList
    End Function

    ''' <summary>
    ''' Returns a new empty table when there is no data set or it has no tables; otherwise the first
    ''' table, renamed Authorities.
    ''' </summary>
    Public Shared Function getListTable() As DataTable
        Dim dt As New DataTable
        Try
            Dim obj As New AuthoritiesEntity
            Dim ds As DataSet = ListData()
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                dt.TableName = "Authorities"
                Return dt
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Looks up by both keys; if several rows come back only the first is used, and an empty result
    ''' gives Nothing.
    ''' </summary>
    Public Shared Function getItemByKey(ByVal userID As String, _
                                        ByVal itemID As String) As AuthoritiesEntity
        Dim obj As New AuthoritiesEntity
        Try
            Dim ds As DataSet = ListDataByKey(userID, itemID)
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                obj = New AuthoritiesEntity(ds.Tables(0).Rows(0))
                Return obj
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    Public Shared Function getListByUserID(ByVal userID As String) As ArrayList
        Dim objList As New ArrayList
        Try
            Dim ds As DataSet = ListDataByUserID(userID)
            If ds IsNot Nothing Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    Dim obj As New AuthoritiesEntity(dr)
                    objList.Add(obj)
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return objList
    End Function

    ''' <summary>
    ''' Calls the entity overload of GetAction with only userID set; DeleteByUserID reaches the same
    ''' procedure through the string overload.
    ''' </summary>
    Public Shared Sub DeleteListByUserID(ByVal userID As String)
        Try
            sprocName = "usp_Authorities_DeleteListByUserID"
            _objEntity = New AuthoritiesEntity
            _objEntity.userID = userID
            AuthoritiesDataAccess.GetAction(sprocName, _objEntity)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Function ListData() As DataSet
        sprocName = "usp_Authorities_GetAction"
        Return AuthoritiesDataAccess.GetAction(sprocName, Nothing)
    End Function

    Public Shared Function ListDataByKey(ByVal userID As String, ByVal itemID As String) As DataSet
        sprocName = "usp_Authorities_GetItemByKey"
        ' Uses the GetAction overload that takes the user and item IDs as strings rather than an
        ' entity.
        Return AuthoritiesDataAccess.GetAction(sprocName, userID, itemID)
    End Function

    Public Shared Function ListDataByUserID(ByVal puserID As String) As DataSet
        sprocName = "usp_Authorities_ListByUserID"
        Return AuthoritiesDataAccess.GetAction(sprocName, puserID)
    End Function

    Public Shared Sub DeleteByUserID(ByVal puserID As String)
        sprocName = "usp_Authorities_DeleteListByUserID"
        ' Passes String.Empty as the item ID so the two-string overload can be used for a delete
        ' by user alone.
        AuthoritiesDataAccess.GetAction(sprocName, puserID, String.Empty)
    End Sub

    Public Shared Function ListOfAuthoritiesEntity() As List(Of AuthoritiesEntity)
        Dim lst As New List(Of AuthoritiesEntity)
        ' ListData's result is not checked for Nothing here, so a missing data set raises
        ' NullReferenceException instead of giving an empty list as getList does.
        Dim dt As DataTable = ListData().Tables(0)
        For Each dr As DataRow In dt.Rows
            lst.Add(New AuthoritiesEntity(dr))
        Next
        Return lst

    End Function

#End Region

End Class

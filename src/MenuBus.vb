' Menu business layer: each shared method names a data-access action by string, gives
' MenuDataAccess a parameter entity or plain values, and reshapes the first table of the returned
' DataSet into a Hashtable keyed by itemID, a DataTable, a list or a single MenuEntity. Two
' per-thread scratch fields carry the action name and the parameter entity from being set to the
' call. Helpers compute the next item ID and display order under a parent, and separate actions
' shift display orders on insert, removal, moves and drag-and-drop.
Imports System.Data.SqlClient
Imports DataAccessTier

Public Class MenuBus
    ''' <summary>
    ''' Per-thread scratch entity, overwritten by each method that uses it, so concurrent requests
    ''' on other threads never see each other's parameters.
    ''' </summary>
    <ThreadStatic()> Shared _MenuEntity As EntityTier.MenuEntity
    ''' <summary>
    ''' Each method that reads this field assigns it first, so none depends on the initializer,
    ''' which for a ThreadStatic field runs on only one thread.
    ''' </summary>
    <ThreadStatic()> Shared _functionName As String = String.Empty

    ''' <summary>
    ''' Any failure, including a missing table or a duplicate itemID rejected by Hashtable.Add,
    ''' gives Nothing, while a Nothing DataSet gives an empty Hashtable.
    ''' </summary>
    Public Shared Function getListMenuByParentID(ByVal pID As String) As Hashtable
        Try

            _functionName = "GetAction"


            Dim menuItems As New Hashtable

            _MenuEntity = New EntityTier.MenuEntity
            _MenuEntity.parentID = pID
            Dim ds As DataSet = MenuDataAccess.GetAction(_functionName, _MenuEntity)


            If ds IsNot Nothing Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    ' The scratch field is reused for each row, and each new entity becomes the
                    ' value stored under its own itemID.
                    _MenuEntity = New EntityTier.MenuEntity(dr)
                    menuItems.Add(_MenuEntity.itemID, _MenuEntity)

                Next
            End If

            Return menuItems
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same shape and failure rules as getListMenuByParentID, but the parent and user IDs go to the
    ''' data layer as plain values rather than through an entity.
    ''' </summary>
    Public Shared Function getListMenuByParentID_UserID(ByVal parentID As String, ByVal UserID As String) As Hashtable
        Try

            _functionName = "GetAction_ParentID_UserID"

            Dim menuItems As New Hashtable
            Dim ds As DataSet = MenuDataAccess.GetAction_ParentID_UserID(_functionName, parentID, UserID)


            If ds IsNot Nothing Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    _MenuEntity = New EntityTier.MenuEntity(dr)
                    menuItems.Add(_MenuEntity.itemID, _MenuEntity)

                Next
            End If

            Return menuItems
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns an empty DataTable when the DataSet is Nothing and Nothing on any exception, so
    ''' callers must handle both.
    ''' </summary>
    Public Shared Function getListMenuByParentID_(ByVal pID As String) As DataTable
        Try

            _functionName = "GetAction"
            Dim res As New DataTable

            _MenuEntity = New EntityTier.MenuEntity
            _MenuEntity.parentID = pID
            Dim ds As DataSet = MenuDataAccess.GetAction(_functionName, _MenuEntity)


            If ds IsNot Nothing Then
                res = ds.Tables(0)
            End If

            Return res
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Shared Function GetItemByCommand(ByVal command As String) As EntityTier.MenuEntity
        Try


            _functionName = "GetActionByAr"

            Dim _listOfSqlParamValueEntity As New ArrayList
            ' The action receives its single parameter named "command" as a name/value entity in a
            ' list.
            _listOfSqlParamValueEntity.Add(New EntityTier.SqlParamValueEntity("command", command))
            Dim ds As DataSet = MenuDataAccess.GetActionByAr(_functionName, _listOfSqlParamValueEntity)

            ' No match gives an empty MenuEntity rather than Nothing; Nothing is kept for a thrown
            ' exception.
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                Return New EntityTier.MenuEntity(ds.Tables(0).Rows(0))
            Else
                Return New EntityTier.MenuEntity
            End If

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' No Try here, so data-layer exceptions reach the caller.
    ''' </summary>
    Public Shared Sub AddNew(ByVal obj As EntityTier.MenuEntity)
        _functionName = "AddNew"

        MenuDataAccess.GetAction(_functionName, obj)
    End Sub

    Public Shared Sub Update(ByVal obj As EntityTier.MenuEntity)
        _functionName = "Update"

        MenuDataAccess.GetAction(_functionName, obj)
    End Sub

    Public Shared Sub Delete(ByVal pitemID As String)
        Try
            _functionName = "Delete"
            _MenuEntity = New EntityTier.MenuEntity
            _MenuEntity.itemID = pitemID
            ' Passes the literal action name; the scratch field is set but not read on this path.
            MenuDataAccess.GetAction("Delete", _MenuEntity)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Function ListData() As DataTable
        _functionName = "List"

        ' No parameter entity is sent, and a Nothing DataSet or one without tables throws here,
        ' since nothing is checked.
        Dim ds As DataSet = MenuDataAccess.GetAction(_functionName, Nothing)

        Return ds.Tables(0)
    End Function

    Public Shared Function ListDataLimit() As DataTable
        _functionName = "ListLimit"


        Dim ds As DataSet = MenuDataAccess.GetAction(_functionName, Nothing)

        Return ds.Tables(0)
    End Function
    Public Shared Function ListDataByKey(ByVal pitemID As String) As DataSet
        _functionName = "GetAction_ItemID"
        _MenuEntity = New EntityTier.MenuEntity
        _MenuEntity.itemID = pitemID
        Dim ds As DataSet = MenuDataAccess.GetAction(_functionName, _MenuEntity)


        Return ds
    End Function

    Public Shared Function ListOfsysmenuDB() As Generic.List(Of EntityTier.MenuEntity)
        Dim objectList As New Generic.List(Of EntityTier.MenuEntity)
        ' Builds on ListData, so its exceptions propagate, and yields one MenuEntity per row in
        ' table order.
        Dim DataTableList As DataTable = ListData()
        For Each row As DataRow In DataTableList.Rows
            objectList.Add(New EntityTier.MenuEntity(row))
        Next


        Return objectList
    End Function

    Public Shared Function ListByIDParent(ByVal IDparentItem As String) As DataSet
        _functionName = "GetAction"
        _MenuEntity = New EntityTier.MenuEntity
        _MenuEntity.parentID = IDparentItem
        Dim ds As DataSet = MenuDataAccess.GetAction(_functionName, _MenuEntity)


        Return ds
    End Function

    Public Shared Function ListByIDParent_UserID(ByVal parentID As String, ByVal UserID As String) As DataSet
        _functionName = "GetAction_ParentID_UserID"

        Dim ds As DataSet = MenuDataAccess.GetAction_ParentID_UserID(_functionName, parentID, UserID)

        Return ds
    End Function


    ''' <summary>
    ''' An empty result gives the parent ID with "1" appended, e.g. "01" gives "011". Otherwise the
    ''' first cell is incremented: "5" gives "6" (same length), "05" gives "06" (one leading zero
    ''' added), "09" gives "10" (the ten case), "12" gives "13". A non-numeric cell makes CInt
    ''' throw, and the exception is thrown again.
    ''' </summary>
    Public Shared Function GetNewItemIDByParentID(ByVal parentID As String) As String
        Try


            _functionName = "GetNewItemIDByParentID"
            _MenuEntity = New EntityTier.MenuEntity
            _MenuEntity.parentID = parentID

            Dim ds As DataSet
            Dim value As String = String.Empty
            Dim countvalue As Integer = 0
            ds = MenuDataAccess.GetAction(_functionName, _MenuEntity)
            If (ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0) Then
                Return parentID & "1"
            Else
                value = ds.Tables(0).Rows(0).Item(0).ToString
                countvalue = CInt(value) + 1
                If countvalue = 10 Then
                    value = countvalue.ToString
                ElseIf value.Length = countvalue.ToString.Length Then
                    value = countvalue.ToString
                ElseIf countvalue.ToString.Substring(0, 1) <> "0" Then
                    value = "0" & countvalue.ToString
                Else
                    value = countvalue.ToString
                End If

                Return value
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Next display order under a parent: an empty result gives 1, otherwise the first cell plus
    ''' one, e.g. 7 gives 8; a null or non-numeric cell makes CInt throw.
    ''' </summary>
    Public Shared Function GetNewOrderDisplayByParentID(ByVal parentID As String) As Integer
        Try
            _functionName = "GetNewOrderDisplayByParentID"

            _MenuEntity = New EntityTier.MenuEntity
            _MenuEntity.parentID = parentID

            Dim ds As DataSet
            Dim countvalue As Integer = 1
            ds = MenuDataAccess.GetAction(_functionName, _MenuEntity)
            If (ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0) Then
                Return 1
            Else
                countvalue = CInt(ds.Tables(0).Rows(0).Item(0)) + 1
                Return countvalue
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This and the next three methods send no name through the scratch field; the increase and
    ''' decrease actions also receive the old and new order values.
    ''' </summary>
    Public Shared Sub UpdateOrderDisplayForInsert(ByVal obj As EntityTier.MenuEntity)
        MenuDataAccess.GetAction("UpdateOrderDisplayForInsert", obj)
    End Sub
    Public Shared Sub UpdateOrderDisplayForRemove(ByVal obj As EntityTier.MenuEntity)
        MenuDataAccess.GetAction("UpdateOrderDisplayForRemove", obj)
    End Sub
    Public Shared Sub UpdateOrderDisplayForIncrease(ByVal oldOrder As Integer, ByVal newOrder As Integer, ByVal obj As EntityTier.MenuEntity)
        MenuDataAccess.GetAction("UpdateOrderDisplayForIncrease", oldOrder, newOrder, obj)
    End Sub
    Public Shared Sub UpdateOrderDisplayForDecrease(ByVal oldOrder As Integer, ByVal newOrder As Integer, ByVal obj As EntityTier.MenuEntity)
        MenuDataAccess.GetAction("UpdateOrderDisplayForDecrease", oldOrder, newOrder, obj)
    End Sub
    Public Shared Sub UpdateByDrapDrop(ByVal _itemID As String, ByVal newItemID As String, ByVal newParentiD As String)
        ' Uses the separate GetAction_ entry point, which takes the current item ID, the new item
        ' ID and the new parent ID as strings.
        MenuDataAccess.GetAction_("UpdateByDrapDrop", _itemID, newItemID, newParentiD)
    End Sub

End Class

''' <summary>
''' Runs the procedures of Menu. The forms that take plain values hand them to the procedure's
''' parameters in order.
''' </summary>
Public Class MenuDataAccess
    ''' <summary>
    ''' DbHelper.ProcName joins this prefix with the action of every method below, whether the call
    ''' takes an entity, a list or plain values.
    ''' </summary>
    Private Const TABLE As String = "Menu"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As MenuEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function

    ''' <summary>
    ''' Only entity.parentID is read, so the entity must not be Nothing. Its other fields never
    ''' reach the procedure.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal oldOrder As Object, ByVal newOrder As Object, ByVal entity As MenuEntity) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), oldOrder, newOrder, entity.parentID)
    End Function

    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function

    ''' <summary>
    ''' The three values go in this order: itemID, newItemID, newParentID. Nothing here checks or
    ''' converts them.
    ''' </summary>
    Public Shared Function GetAction_(ByVal action As String, ByVal itemID As Object, ByVal newItemID As Object, ByVal newParentID As Object) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), itemID, newItemID, newParentID)
    End Function

    ''' <summary>
    ''' The two values go in this order: parentID, then userID. No entity is involved.
    ''' </summary>
    Public Shared Function GetAction_ParentID_UserID(ByVal action As String, ByVal parentID As Object, ByVal userID As Object) As DataSet
        Return DbHelper.RunValues(DbHelper.ProcName(TABLE, action), parentID, userID)
    End Function
End Class

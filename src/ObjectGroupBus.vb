' Object group business layer: each shared method names an action for ObjectGroupDataAccess,
' optionally with an ObjectGroupEntity, and returns the first result table as entities, a renamed
' table, a Hashtable keyed by ID, or one entity. Write methods return 1 whenever the call does not
' throw.
Imports System.Data.SqlClient
Imports DataAccessTier
Public Class ObjectGroupBus
    <ThreadStatic()> Shared _Entity As EntityTier.ObjectGroupEntity
    <ThreadStatic()> Shared _functionName As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim res As New ArrayList
        _functionName = "List"
        Dim ds As DataSet = ObjectGroupDataAccess.GetAction(_functionName, Nothing)
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Local variable shadowing the per-thread field, so the loop leaves that field
                ' unchanged.
                Dim _Entity As New EntityTier.ObjectGroupEntity(dr)
                res.Add(_Entity)
            Next
        End If

        Return res
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        _functionName = "List"

        Dim ds As DataSet = ObjectGroupDataAccess.GetAction(_functionName, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = "ObjectGroupTable"
            Return table
        Else
            Return table
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        _functionName = "List"

        Dim ds As DataSet = ObjectGroupDataAccess.GetAction("List", Nothing)
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim _Entity As New EntityTier.ObjectGroupEntity(dr)
                ' A repeated ID makes Hashtable.Add throw, and nothing here catches it.
                hash.Add(_Entity.ID, _Entity)
            Next
        End If
        Return hash
    End Function
    Public Shared Function GetItemByID(ByVal ID As String) As EntityTier.ObjectGroupEntity
        _Entity = New EntityTier.ObjectGroupEntity
        ' The ID arrives as a string but the entity holds an integer, so a non-numeric string
        ' makes CInt throw before any data access.
        _Entity.ID = CInt(ID)
        Dim ds As DataSet = ObjectGroupDataAccess.GetAction("GetAction_ID", _Entity)
        ' No match gives Nothing; a DataSet without tables throws at Tables(0).
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New EntityTier.ObjectGroupEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The fixed 1 only says the call did not throw, as with Update, Save and Delete below.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As EntityTier.ObjectGroupEntity) As Integer
        _functionName = "AddNew"
        ObjectGroupDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As EntityTier.ObjectGroupEntity) As Integer
        _functionName = "Update"

        ObjectGroupDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As EntityTier.ObjectGroupEntity) As Integer
        _functionName = "Save"

        ObjectGroupDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As EntityTier.ObjectGroupEntity) As Integer
        _functionName = "Delete"

        ObjectGroupDataAccess.GetAction(_functionName, obj)

        Return 1
    End Function
End Class

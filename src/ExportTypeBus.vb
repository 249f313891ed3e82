' Business layer for export types, built on the same pattern as the export detail class. Each
' method names an action, passes it with an entity or Nothing to ExportTypeDataAccess, and turns
' the DataSet into a list, a renamed table, an ID-keyed hashtable or one entity. The ID is typed
' Object here, so GetItemByKey and isExist accept whatever the caller passes. isExist matches that
' value by the Hashtable's equality rules: if entity IDs were integers, passing the string "5"
' would not find the key 5.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class ExportTypeBus
    ''' <summary>
    ''' Per-thread scratch entity used only by GetItemByKey, which replaces it on every call.
    ''' </summary>
    <ThreadStatic()> Private Shared objEntity As ExportTypeEntity
    <ThreadStatic()> Private Shared strAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim arr As ArrayList = New ArrayList
        strAction = "getAll"
        Dim ds As DataSet
        ds = ExportTypeDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As ExportTypeEntity
            For Each rw In ds.Tables(0).Rows
                it = New ExportTypeEntity(rw)
                arr.Add(it)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim d As New DataTable
        strAction = "getAll"
        Dim ds As DataSet
        ds = ExportTypeDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            d = ds.Tables(0)
            d.TableName = "ExportType"
            Return d
        End If
        Return d
    End Function


    ''' <summary>
    ''' Keys the table by each entity's ID; a repeated ID makes Hashtable.Add throw.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim h As New Hashtable
        strAction = "getAll"
        Dim ds As DataSet
        ds = ExportTypeDataAccess.GetAction("getAll", Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As ExportTypeEntity
            For Each rw In ds.Tables(0).Rows
                it = New ExportTypeEntity(rw)
                h.Add(it.ID, it)
            Next
        End If
        Return h
    End Function

    ''' <summary>
    ''' Returns Nothing when there is no DataSet or no row, otherwise a new entity built from the
    ''' first row.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As Object) As ExportTypeEntity
        objEntity = New ExportTypeEntity

        objEntity.ID = ID
        Dim ds As DataSet
        ds = ExportTypeDataAccess.GetAction("getItemByKey", objEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ExportTypeEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Each write method returns 1 regardless of what the data access call did.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ExportTypeEntity) As Integer
        strAction = "addnew"
        ExportTypeDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As ExportTypeEntity) As Integer
        strAction = "update"
        ExportTypeDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As ExportTypeEntity) As Integer
        strAction = "save"
        ExportTypeDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As ExportTypeEntity) As Integer
        strAction = "deleteEntity"
        ExportTypeDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Reads every row through GetListHash on each call before checking the key.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As Object) As Boolean
        If GetListHash().ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class

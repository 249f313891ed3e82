Imports EntityTier
Imports DataAccessTier
Imports System.Data


Public Class ImportTypeBus

    ''' <summary>
    ''' Each thread gets its own copy of these ThreadStatic fields, so calls on different threads do
    ''' not share or overwrite each other's value.
    ''' </summary>
    <ThreadStatic()> Private Shared objEntity As ImportTypeEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
#Region "List Function"
    ''' <summary>
    ''' Turns each row of the list procedure's first result table into an ImportTypeEntity. If no
    ''' DataSet comes back, an empty ArrayList is returned.
    ''' </summary>
    Public Shared Function [GetListArr]() As ArrayList
        Dim tbl As New ArrayList
        sql = "SP_ImportType_List"
        Dim ds As DataSet = ImportTypeDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objEntity As New ImportTypeEntity(row)
                tbl.Add(objEntity)
            Next
        End If
        Return tbl
    End Function
    ''' <summary>
    ''' Returns the first result table itself, renamed "ImportType", rather than a copy. If there is
    ''' no DataSet or it has no tables, an empty unnamed DataTable is returned.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        sql = "SP_ImportType_List"
        Dim ds As DataSet = ImportTypeDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            If ds.Tables.Count > 0 Then
                tbl = ds.Tables(0)
                tbl.TableName = "ImportType"
                Return tbl
            Else
                Return tbl
            End If
        Else
            Return tbl
        End If
    End Function
    ''' <summary>
    ''' Builds an ID-keyed lookup from the same list procedure. Hashtable.Add throws if two rows
    ''' share an ID.
    ''' </summary>
    Public Shared Function [GetListHash]() As Hashtable
        Dim hash As New Hashtable
        sql = "SP_ImportType_List"
        Dim ds As DataSet = ImportTypeDataAccess.GetAction("SP_ImportType_List", Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objEntity As New ImportTypeEntity(row)
                hash.Add(objEntity.ID, objEntity)
            Next
        End If
        Return hash
    End Function
#End Region

#Region "Item by key"
    Public Shared Function [GetItemByKey](ByVal ID As Object) As ImportTypeEntity
        ' The entity only carries the ID as the procedure's parameter; its other members are left
        ' at their defaults.
        objEntity = New ImportTypeEntity()
        objEntity.ID = ID

        Dim ds As DataSet = ImportTypeDataAccess.GetAction("SP_ImportType_Get_ByID", objEntity)
        ' Only the first matching row is used. Nothing is returned when there is no DataSet or the
        ' first table has no rows.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ImportTypeEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "CRUD Function"
    ''' <summary>
    ''' The value from GetAction is ignored, so every call reports 1 whatever the procedure did.
    ''' Update, Save and Delete below follow the same pattern.
    ''' </summary>
    Public Shared Function [AddNew](ByVal obj As ImportTypeEntity) As Integer
        sql = "SP_ImportType_Add"
        ImportTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function [Update](ByVal obj As ImportTypeEntity) As Integer
        sql = "SP_ImportType_Update"
        ImportTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function [Save](ByVal obj As ImportTypeEntity) As Integer
        sql = "SP_ImportType_Save"
        ImportTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function [Delete](ByVal obj As ImportTypeEntity) As Integer
        sql = "SP_ImportType_Delete"
        ImportTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Loads the whole list on each call and checks the key. The key must be the same type as the
    ''' stored IDs: a boxed Integer 5 does not match a Long 5.
    ''' </summary>
    Public Shared Function [isExist](ByVal ID As Object) As Boolean
        If GetListHash().ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
#End Region
End Class

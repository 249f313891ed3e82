' Gives shared access to other-transaction type records through OtherTransTypeDataAccess, turning
' each returned DataSet into entities, a Hashtable keyed by ID or a DataTable. Lookups by key or
' by name fill one field of a fresh entity in the thread-static obj and pass it with a fixed
' procedure name. ListInStrID instead sends one named strID value through GetActionByAr. The write
' methods return 1 without inspecting the result, and isExist reloads the whole list on each call.
Imports EntityTier
Imports DataAccessTier

Public Class OtherTransTypeBus
    ''' <summary>
    ''' ThreadStatic gives each thread its own copy. The String.Empty initializer runs only on the
    ''' thread that first initializes the class, so on other threads this field starts as Nothing
    ''' until a method assigns it.
    ''' </summary>
    <ThreadStatic()> Private Shared sqlCommand As String = String.Empty
    <ThreadStatic()> Private Shared obj As OtherTransTypeEntity

#Region "ListAsArrayList"
    Public Shared Function GetListArr() As ArrayList
        Dim objs As New ArrayList
        sqlCommand = "OtherTransType_GetList"
        Dim objDs As DataSet = Nothing
        objDs = OtherTransTypeDataAccess.GetAction(sqlCommand, Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            ' When objDs is not Nothing, the first table is read without a count check. A DataSet
            ' with no tables therefore throws here instead of yielding an empty list.
            For Each dr In objDs.Tables(0).Rows
                Dim obj As OtherTransTypeEntity = New OtherTransTypeEntity(dr)
                objs.Add(obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "ListAsDatatable"
    ''' <summary>
    ''' Returns the first table renamed "OtherTransType", or a new empty DataTable when there is no
    ''' DataSet or no table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim objs As New DataTable
        sqlCommand = "OtherTransType_GetList"
        Dim ds As DataSet = Nothing
        ds = OtherTransTypeDataAccess.GetAction(sqlCommand, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "OtherTransType"
                Return objs
            End If
        End If
        Return objs
    End Function
#End Region

#Region "GetListAsHashtable"
    'lay danh sách các OtherTransTypeEntity
    'day vào hashtable
    Public Shared Function GetListHash() As Hashtable
        Dim objs As New Hashtable
        sqlCommand = "OtherTransType_GetList"
        Dim objDs As DataSet = Nothing
        objDs = OtherTransTypeDataAccess.GetAction("OtherTransType_GetList", Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                Dim obj As OtherTransTypeEntity = New OtherTransTypeEntity(dr)
                ' A repeated or Nothing ID makes Hashtable.Add throw, which also stops isExist.
                objs.Add(obj.ID, obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "GetItemByKey"
    'lay doi tuong OtherTransTypeEntity theo key
    Public Shared Function GetItemByKey(ByVal ID As Object) As OtherTransTypeEntity
        ' ID is typed Object, and the assignment follows the type of the entity's ID property. The
        ' result is built from the first returned row, or is Nothing when there is none.
        obj = New OtherTransTypeEntity()
        obj.ID = ID
        Dim ds As DataSet = OtherTransTypeDataAccess.GetAction("OtherTransType_GetByKey", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New OtherTransTypeEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "GetItemByName"
    'lay doi tuong OtherTransTypeEntity theo name
    Public Shared Function GetItemByName(ByVal Name As String) As OtherTransTypeEntity
        ' Sets only Name on a fresh entity for OtherTransType_GetByName. When several rows come
        ' back, only the first becomes the result.
        obj = New OtherTransTypeEntity()
        obj.Name = Name
        Dim ds As DataSet = OtherTransTypeDataAccess.GetAction("OtherTransType_GetByName", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New OtherTransTypeEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "AddNew"
    ''' <summary>
    ''' Passes the caller's entity to OtherTransType_AddNew and discards the DataSet. The 1 does not
    ''' reflect the outcome, and exceptions from GetAction reach the caller. Update, Save and Delete
    ''' below follow the same shape.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OtherTransTypeEntity) As Integer
        sqlCommand = "OtherTransType_AddNew"
        OtherTransTypeDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Update"
    Public Shared Function Update(ByVal obj As OtherTransTypeEntity) As Integer
        sqlCommand = "OtherTransType_Update"
        OtherTransTypeDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Save"
    Public Shared Function Save(ByVal obj As OtherTransTypeEntity) As Integer
        sqlCommand = "OtherTransType_Save"
        OtherTransTypeDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Delete"
    Public Shared Function Delete(ByVal obj As OtherTransTypeEntity) As Integer
        sqlCommand = "OtherTransType_Delete"
        OtherTransTypeDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Reads the full type list through GetListHash on each check. Because ID is Object, a hit
    ''' needs a value equal to the stored key under Equals, so "5" does not match a stored 5.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As Object) As Boolean
        Dim has As Hashtable
        has = GetListHash()
        If has.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "Lay danh sach"
    ''' <summary>
    ''' strID travels as one string parameter, and how it is split or matched is left to
    ''' OtherTransType_ListInStrID. Rows come back as entities in result order, and a Nothing
    ''' DataSet yields an empty list.
    ''' </summary>
    Public Shared Function ListInStrID(ByVal strID As String) As ArrayList
        Dim objs As New ArrayList
        sqlCommand = "OtherTransType_ListInStrID"
        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("strID", strID))
        Dim objDs As DataSet
        objDs = OtherTransTypeDataAccess.GetActionByAr(sqlCommand, coll)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                Dim obj As OtherTransTypeEntity = New OtherTransTypeEntity(dr)
                objs.Add(obj)
            Next
        End If
        Return objs
    End Function
#End Region

End Class

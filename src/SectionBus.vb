' Wraps SectionDataAccess for section records, turning each action's DataSet into an ArrayList,
' Hashtable, DataTable or single entity. Every function sets an action name and, when a key or
' name is needed, builds a probe SectionEntity. It then calls GetAction and maps rows through the
' SectionEntity(DataRow) constructor. The two search functions return every matching row, while
' GetItemByKey returns only the first. The write functions ignore the data layer's result and
' return 1.
Imports DataAccessTier
Imports EntityTier


''' <summary>
''' objDtl and sqlStr are one per thread, so every call overwrites them, and objDtl keeps
''' the last entity built by a lookup or search on that thread.
''' </summary>
Public Class SectionBus

    <ThreadStatic()> Private Shared objDtl As SectionEntity
    <ThreadStatic()> Private Shared sqlStr As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        sqlStr = "GetList"
        Dim ds As DataSet = SectionDataAccess.GetAction(sqlStr, Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SectionEntity
            ' A non-Nothing data set is expected to hold at least one table, and rows keep the
            ' order the data layer returns.
            For Each drow In ds.Tables(0).Rows
                objEntity = New SectionEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim tblTmp As New DataTable
        sqlStr = "GetList"
        Dim dts As DataSet = SectionDataAccess.GetAction(sqlStr, Nothing)
        If dts Is Nothing = False AndAlso dts.Tables.Count > 0 Then
            tblTmp = dts.Tables(0)
            ' The table is renamed inside the returned data set. When no data comes back, the
            ' caller gets an empty unnamed table, never Nothing.
            tblTmp.TableName = "Section"
            Return tblTmp
        End If
        Return tblTmp
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hstbl As New Hashtable
        sqlStr = "GetList"
        Dim ds As DataSet = SectionDataAccess.GetAction("GetList", Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SectionEntity
            For Each drow In ds.Tables(0).Rows
                objEntity = New SectionEntity(drow)
                ' Add throws on a repeated or Nothing ID, so one duplicate row makes the whole
                ' call fail.
                hstbl.Add(objEntity.ID, objEntity)
            Next
        End If
        Return hstbl
    End Function

    Public Shared Function GetItemByKey(ID As String) As SectionEntity
        objDtl = New SectionEntity()
        objDtl.ID = ID
        Dim ds As DataSet = SectionDataAccess.GetAction("GetItemByKey", objDtl)
        ' Returns the first row only, or Nothing when there is none. sqlStr keeps whatever the
        ' previous call on this thread set.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New SectionEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(obj As SectionEntity) As Int32
        sqlStr = "AddNew"
        SectionDataAccess.GetAction(sqlStr, obj)
        ' Always 1, whatever GetAction returns, and the same holds for Update, Save and Delete.
        Return 1
    End Function

    Public Shared Function Update(obj As SectionEntity) As Int32
        sqlStr = "UpdateBy"
        SectionDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function
    Public Shared Function Save(obj As SectionEntity) As Int32
        sqlStr = "SaveBy"
        SectionDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function Delete(obj As SectionEntity) As Int32
        sqlStr = "DeleteBy"
        SectionDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function isExist(ID As String) As Boolean
        ' The full list is reloaded and hashed for every check.
        If GetListHash().ContainsKey(ID) Then Return True
        Return False
    End Function

    Public Shared Function SearchByID(ID As String) As ArrayList
        Dim arr As New ArrayList
        sqlStr = "SearchByID"
        objDtl = New SectionEntity
        objDtl.ID = ID
        ' Unlike GetItemByKey, every returned row becomes an entity, so no match gives an empty
        ' list instead of Nothing.
        Dim ds As DataSet = SectionDataAccess.GetAction(sqlStr, objDtl)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SectionEntity
            For Each drow In ds.Tables(0).Rows
                objEntity = New SectionEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

    Public Shared Function SearchByName(name As String) As ArrayList
        Dim arr As New ArrayList
        sqlStr = "SearchByName"
        objDtl = New SectionEntity
        ' Only Name is set on the probe, so how names are matched is decided by the data layer.
        objDtl.Name = name
        Dim ds As DataSet = SectionDataAccess.GetAction(sqlStr, objDtl)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SectionEntity
            For Each drow In ds.Tables(0).Rows
                objEntity = New SectionEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

End Class

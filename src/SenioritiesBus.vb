' Wraps SenioritiesDataAccess for seniority records keyed by Integer ID. It offers listing, keyed
' lookup, ID and name search, writes and a maximum-ID query. Each function sets an action name,
' passes Nothing or a probe entity to GetAction, and maps returned rows through
' SenioritiesEntity(DataRow). The per-thread fields obj and sqlStr are the only shared state, and
' each call overwrites them. No read depends on an earlier call.
Imports DataAccessTier
Imports EntityTier


Public Class SenioritiesBus

    ''' <summary>
    ''' Holds the probe entity from the last GetItemByKey or search on this thread. The write
    ''' functions take a parameter also named obj, which hides this field inside them.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As SenioritiesEntity
    <ThreadStatic()> Private Shared sqlStr As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        sqlStr = "GetList"
        Dim ds As DataSet = SenioritiesDataAccess.GetAction(sqlStr, Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SenioritiesEntity
            For Each drow In ds.Tables(0).Rows
                ' Rows become entities one to one. A Nothing data set yields an empty list, while
                ' a data set with no table throws.
                objEntity = New SenioritiesEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim tblTmp As New DataTable
        sqlStr = "GetList"
        Dim dts As DataSet = SenioritiesDataAccess.GetAction(sqlStr, Nothing)
        If dts Is Nothing = False AndAlso dts.Tables.Count > 0 Then
            tblTmp = dts.Tables(0)
            tblTmp.TableName = "Seniorities"
            Return tblTmp
        End If
        Return tblTmp
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hstbl As New Hashtable
        sqlStr = "GetList"
        Dim ds As DataSet = SenioritiesDataAccess.GetAction("GetList", Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SenioritiesEntity
            For Each drow In ds.Tables(0).Rows
                objEntity = New SenioritiesEntity(drow)
                ' Add throws on a repeated or Nothing ID, failing the whole call.
                hstbl.Add(objEntity.ID, objEntity)
            Next
        End If
        Return hstbl
    End Function

    Public Shared Function GetItemByKey(ID As Integer) As SenioritiesEntity
        obj = New SenioritiesEntity()
        obj.ID = ID
        Dim ds As DataSet = SenioritiesDataAccess.GetAction("GetItemByKey", obj)
        ' First row only, and Nothing on zero rows.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New SenioritiesEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(obj As SenioritiesEntity) As Int32
        sqlStr = "AddNew"
        ' This uses the argument, not the shared field of the same name, and returns 1 whatever
        ' GetAction does.
        SenioritiesDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function Update(obj As SenioritiesEntity) As Int32
        sqlStr = "UpdateBy"
        SenioritiesDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function
    Public Shared Function Save(obj As SenioritiesEntity) As Int32
        sqlStr = "SaveBy"
        SenioritiesDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function Delete(obj As SenioritiesEntity) As Int32
        sqlStr = "DeleteBy"
        SenioritiesDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function isExist(ID As Integer) As Boolean
        ' Loads and hashes the whole list on every check.
        If GetListHash().ContainsKey(ID) Then Return True
        Return False
    End Function

    Public Shared Function SearchByID(ID As Integer) As ArrayList
        Dim arr As New ArrayList
        sqlStr = "SearchByID"
        obj = New SenioritiesEntity
        obj.ID = ID
        Dim ds As DataSet = SenioritiesDataAccess.GetAction(sqlStr, obj)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SenioritiesEntity
            For Each drow In ds.Tables(0).Rows
                ' Every matching row is returned, unlike GetItemByKey.
                objEntity = New SenioritiesEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

    Public Shared Function SearchByName(name As String) As ArrayList
        Dim arr As New ArrayList
        sqlStr = "SearchByName"
        obj = New SenioritiesEntity
        obj.Name = name
        Dim ds As DataSet = SenioritiesDataAccess.GetAction(sqlStr, obj)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SenioritiesEntity
            For Each drow In ds.Tables(0).Rows
                objEntity = New SenioritiesEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetMaxID() As Integer
        sqlStr = "GetMaxID"
        ' Sends Nothing as the entity, unlike SectionDetailBus.GetMaxID, so the result never
        ' depends on earlier calls.
        Dim ds As DataSet = SenioritiesDataAccess.GetAction(sqlStr, Nothing)
        If ds IsNot Nothing Then
            ' The first cell converts to Integer, so a cell holding 12 returns 12. No rows throws
            ' IndexOutOfRangeException, and a DBNull cell throws InvalidCastException.
            Return ds.Tables(0).Rows(0)(0)
        End If
        ' -1 marks a missing data set, whereas SectionDetailBus returns 0 in the same case.
        Return -1
    End Function

End Class

' Wraps SectionDetailDataAccess for section detail rows, which are keyed by an Int32 ID and
' grouped by a section ID string. Functions set an action name, pass Nothing or a probe entity to
' GetAction, and map the returned rows into entities, a Hashtable or a DataTable. When the data
' set is missing, ListBySectionID and GetMaxID return a value rather than Nothing: an empty table
' and 0. The write functions return 1 regardless of outcome.
Imports DataAccessTier
Imports EntityTier


Public Class SectionDetailBus

    ''' <summary>
    ''' Set by GetItemByKey and ListBySectionID, and read back by GetMaxID, so those two calls shape
    ''' what GetMaxID sends.
    ''' </summary>
    <ThreadStatic()> Private Shared objDtl As SectionDetailEntity
    <ThreadStatic()> Private Shared sqlStr As String = String.Empty

    ''' <summary>
    ''' This class is Shared-only like SectionBus, with objDtl and sqlStr one per thread.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        sqlStr = "GetList"
        Dim ds As DataSet = SectionDetailDataAccess.GetAction(sqlStr, Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SectionDetailEntity
            ' Rows become entities one to one in returned order, and a Nothing data set gives an
            ' empty list.
            For Each drow In ds.Tables(0).Rows
                objEntity = New SectionDetailEntity(drow)
                arr.Add(objEntity)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim tblTmp As New DataTable
        sqlStr = "GetList"
        Dim dts As DataSet = SectionDetailDataAccess.GetAction(sqlStr, Nothing)
        If dts Is Nothing = False AndAlso dts.Tables.Count > 0 Then
            tblTmp = dts.Tables(0)
            tblTmp.TableName = "SectionDetail"
            Return tblTmp
        End If
        Return tblTmp
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hstbl As New Hashtable
        sqlStr = "GetList"
        Dim ds As DataSet = SectionDetailDataAccess.GetAction("GetList", Nothing)
        If ds Is Nothing = False Then
            Dim drow As DataRow
            Dim objEntity As SectionDetailEntity
            For Each drow In ds.Tables(0).Rows
                objEntity = New SectionDetailEntity(drow)
                ' Add throws on a repeated or Nothing ID. isExist looks keys up with a boxed
                ' Int32, which Hashtable matches by Equals.
                hstbl.Add(objEntity.ID, objEntity)
            Next
        End If
        Return hstbl
    End Function

    Public Shared Function GetItemByKey(ID As Int32) As SectionDetailEntity
        objDtl = New SectionDetailEntity()
        objDtl.ID = ID
        Dim ds As DataSet = SectionDetailDataAccess.GetAction("GetItemByKey", objDtl)
        ' First row only, and zero rows gives Nothing.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New SectionDetailEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(obj As SectionDetailEntity) As Int32
        sqlStr = "AddNew"
        SectionDetailDataAccess.GetAction(sqlStr, obj)
        ' The result is fixed at 1 here and in Update, Save and Delete.
        Return 1
    End Function

    Public Shared Function Update(obj As SectionDetailEntity) As Int32
        sqlStr = "UpdateBy"
        SectionDetailDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function
    Public Shared Function Save(obj As SectionDetailEntity) As Int32
        sqlStr = "SaveBy"
        SectionDetailDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function Delete(obj As SectionDetailEntity) As Int32
        sqlStr = "DeleteBy"
        SectionDetailDataAccess.GetAction(sqlStr, obj)
        Return 1
    End Function

    Public Shared Function isExist(ID As Int32) As Boolean
        ' The whole list is reloaded for each check.
        If GetListHash().ContainsKey(ID) Then Return True
        Return False
    End Function

    Public Shared Function ListBySectionID(sectionID As String) As DataTable
        sqlStr = "ListBySectionID"
        objDtl = New SectionDetailEntity
        objDtl.sectionID = sectionID
        Dim ds As DataSet = SectionDetailDataAccess.GetAction(sqlStr, objDtl)
        ' A data set without a table throws at Tables(0). No data set at all gives a new empty
        ' DataTable, so callers never receive Nothing, unlike ListBySaleReturnID.
        If ds IsNot Nothing Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    Public Shared Function GetMaxID() As Integer
        sqlStr = "GetMaxID"
        ' GetMaxID sends objDtl as the last call in this class on this thread left it, or Nothing
        ' before any call. The first cell converts to Integer, so no rows or a DBNull throws. 0
        ' means only that no data set came back.
        Dim ds As DataSet = SectionDetailDataAccess.GetAction(sqlStr, objDtl)
        If ds IsNot Nothing Then
            Return ds.Tables(0).Rows(0)(0)
        End If
        Return 0
    End Function

End Class

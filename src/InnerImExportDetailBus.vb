' Wraps InnerImExportDetailDataAccess: most methods set an action name, pass either an entity or a
' list of SqlParamValueEntity pairs, and reshape the returned DataSet into an ArrayList,
' Hashtable, DataTable, single entity or Double. Key lookups build a fresh entity that holds only
' the key fields and pass it as the filter. AddNew, Update, Save and Delete discard the
' data-access result and return 1, so callers learn of a failure only through an exception. The
' two fields are ThreadStatic, so each thread has its own copy and concurrent calls on different
' threads do not overwrite each other's scratch values.
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier
Public Class InnerImExportDetailBus
    ''' <summary>
    ''' Scratch filter entity, replaced with a new instance by each key lookup before use, so
    ''' nothing from an earlier call carries over.
    ''' </summary>
    <ThreadStatic()> Private Shared _innerImExportDetailEntity As InnerImExportDetailEntity
    ''' <summary>
    ''' With ThreadStatic the String.Empty initializer takes effect only on the thread that runs the
    ''' type's static setup; each method that passes this field assigns it first, so the starting
    ''' value is never read.
    ''' </summary>
    <ThreadStatic()> Private Shared _actionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim list As New ArrayList
        _actionName = "getList"
        ' Nothing as the entity means no filter. Only Tables(0) is read, and it is indexed without
        ' checking Tables.Count, so a non-null DataSet must hold at least one table.
        Dim ds As DataSet = InnerImExportDetailDataAccess.GetAction(_actionName, Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As InnerImExportDetailEntity
            For Each _row In ds.Tables(0).Rows
                _item = New InnerImExportDetailEntity(_row)
                list.Add(_item)
            Next
        End If
        Return list
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _actionName = "getList"
        Dim ds As DataSet = InnerImExportDetailDataAccess.GetAction(_actionName, Nothing)
        ' With no DataSet or no table, the caller gets an empty, unnamed DataTable rather than
        ' Nothing and can loop or bind without a null check.
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            dt = ds.Tables(0)
            ' dt refers to the DataSet's own table, not a copy, so this rename changes that table.
            dt.TableName = "InnerImExportDetail"
            Return dt
        Else : Return dt
        End If
    End Function
    Public Shared Function ListInTimePeriod(ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataTable
        Dim dt As New DataTable
        _actionName = "ListInTimePeriod"
        Dim ls As New ArrayList
        ' GetActionByAr takes named parameters instead of an entity; the bounds go in under the
        ' names fromDate and toDate.
        ls.Add(New SqlParamValueEntity("fromDate", fromDate))
        ls.Add(New SqlParamValueEntity("toDate", toDate))
        Dim ds As DataSet = InnerImExportDetailDataAccess.GetActionByAr(_actionName, ls)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            dt = ds.Tables(0)
            dt.TableName = "InnerImExportDetail"
            Return dt
        Else : Return dt
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim list As New Hashtable
        _actionName = "getList"
        Dim ds As DataSet = InnerImExportDetailDataAccess.GetAction("getList", Nothing)
        If Not (ds Is Nothing) Then
            Dim _row As DataRow
            Dim _item As InnerImExportDetailEntity
            For Each _row In ds.Tables(0).Rows
                _item = New InnerImExportDetailEntity(_row)
                ' Keyed by the entity's ID. Hashtable.Add throws ArgumentException when two rows
                ' share an ID and ArgumentNullException when an ID is Nothing, so one such row
                ' fails the whole call.
                list.Add(_item.ID, _item)
            Next
        End If
        Return list
    End Function
    Public Shared Function ListByInnerImExportID(ByVal InnerImExportID As String) As DataTable
        _actionName = "ListByInnerImExportID"
        ' Only InnerImExportID is set on the fresh entity, and that is all the filter this action
        ' receives.
        _innerImExportDetailEntity = New InnerImExportDetailEntity
        _innerImExportDetailEntity.InnerImExportID = InnerImExportID
        Dim ds As DataSet = InnerImExportDetailDataAccess.GetAction(_actionName, _innerImExportDetailEntity)
        ' Unlike GetListTable, an empty result here returns Nothing, so callers must test for it.
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
    Public Shared Function ListForAdjustInventoriesByInnerImExportID(ByVal InnerImExportID As String) As DataTable
        _actionName = "ListForAdjustInventoriesByInnerImExportID"
        _innerImExportDetailEntity = New InnerImExportDetailEntity
        _innerImExportDetailEntity.InnerImExportID = InnerImExportID
        Dim ds As DataSet = InnerImExportDetailDataAccess.GetAction(_actionName, _innerImExportDetailEntity)
        If Not (ds Is Nothing) AndAlso (ds.Tables.Count > 0) Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
    Public Shared Function GetItemByKey(ByVal ID As String) As InnerImExportDetailEntity
        _innerImExportDetailEntity = New InnerImExportDetailEntity
        _innerImExportDetailEntity.ID = ID
        ' Passes the literal action name and leaves _actionName as it was. Tables(0) is indexed
        ' without a count check; when rows come back, only the first becomes the returned entity.
        Dim ds As DataSet = InnerImExportDetailDataAccess.GetAction("getbyPrimarykey", _innerImExportDetailEntity)
        If Not (ds Is Nothing) AndAlso (ds.Tables(0).Rows.Count > 0) Then
            Return New InnerImExportDetailEntity(ds.Tables(0).Rows(0))
        End If

        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As InnerImExportDetailEntity) As Integer
        _actionName = "AddNew"
        InnerImExportDetailDataAccess.GetAction(_actionName, obj)
        ' The DataSet from GetAction is dropped and 1 is returned unconditionally; Update, Save
        ' and Delete below follow the same pattern.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As InnerImExportDetailEntity) As Integer
        _actionName = "Update"
        InnerImExportDetailDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Save(ByVal obj As InnerImExportDetailEntity) As Integer
        _actionName = "Save"
        InnerImExportDetailDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function Delete(ByVal obj As InnerImExportDetailEntity) As Integer
        _actionName = "Delete"
        InnerImExportDetailDataAccess.GetAction(_actionName, obj)
        Return 1 'cap nhat thanh cong
    End Function
    Public Shared Function isExist(ByVal ID As String) As Boolean

        ' Loads the full list through GetListHash on every call and then tests the key, so the
        ' cost grows with the table, and the duplicate-ID exception from GetListHash can surface
        ' here too.
        If GetListHash.ContainsKey(ID) Then

            Return True
        Else
            Return False
        End If

    End Function
    Public Shared Function GetSumDebitAmount(ByVal innerImExportID As String, ByVal DebitAccount As String, _
                                                ByVal DebitDetail1 As String, ByVal DebitDetail2 As String) As Double
        Try
            _actionName = "GetSumDebitAmount"
            Dim ls As New ArrayList
            ls.Add(New SqlParamValueEntity("InnerImExportID", innerImExportID))
            ls.Add(New SqlParamValueEntity("DebitAccount", DebitAccount))
            ls.Add(New SqlParamValueEntity("DebitDetail1", DebitDetail1))
            ls.Add(New SqlParamValueEntity("DebitDetail2", DebitDetail2))
            ' Tables(0) is read straight off the call's result, so a Nothing DataSet raises
            ' NullReferenceException inside the Try.
            Dim tbl As DataTable = InnerImExportDetailDataAccess.GetActionByAr(_actionName, ls).Tables(0)
            If tbl.Rows.Count > 0 Then
                ' The sum is the first column of the first row; no rows gives 0, and a DBNull in
                ' that cell makes CDbl throw InvalidCastException.
                Return CDbl(tbl.Rows(0)(0))
            Else : Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function GetSumCreditAmount(ByVal innerImExportID As String, ByVal CreditAccount As String, _
                                            ByVal CreditDetail1 As String, ByVal CreditDetail2 As String) As Double
        Try
            _actionName = "GetSumCreditAmount"
            Dim ls As New ArrayList
            ls.Add(New SqlParamValueEntity("InnerImExportID", innerImExportID))
            ls.Add(New SqlParamValueEntity("CreditAccount", CreditAccount))
            ls.Add(New SqlParamValueEntity("CreditDetail1", CreditDetail1))
            ls.Add(New SqlParamValueEntity("CreditDetail2", CreditDetail2))
            ' Mirrors GetSumDebitAmount with the credit account and its two detail fields as the
            ' named filters; the same empty-result and DBNull behaviour applies.
            Dim tbl As DataTable = InnerImExportDetailDataAccess.GetActionByAr(_actionName, ls).Tables(0)
            If tbl.Rows.Count > 0 Then
                Return CDbl(tbl.Rows(0)(0))
            Else : Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class

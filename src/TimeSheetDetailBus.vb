' Reads and writes time-sheet detail rows through TimeSheetDetailDataAccess. Each function sets an
' action name, then passes either a TimeSheetDetailEntity carrying key fields to GetAction or a
' list of named SqlParamValueEntity values to GetActionByAr. It then shapes the first result table
' into entities, a Hashtable or a DataTable. ListByTimeSheetID and ListForNewTimeSheet return
' Nothing when no table comes back, while the other list methods return empty collections, so
' callers must check those two for Nothing.
Imports EntityTier
Imports DataAccessTier

Public Class TimeSheetDetailBus


    ''' <summary>
    ''' Per-thread scratch entity that carries TimeSheetID or ID into GetAction. It is replaced with
    ''' a new instance before each use, so no earlier values leak into a query.
    ''' </summary>
    <ThreadStatic()> Shared objTimeSheetDetailEntity As TimeSheetDetailEntity
    ''' <summary>
    ''' Per-thread action name. Each method sets it immediately before the data-access call that
    ''' reads it.
    ''' </summary>
    <ThreadStatic()> Private Shared _process As String = String.Empty

    ''' <summary>
    ''' Builds one entity per row of the first table. Returns an empty list when the DataSet is
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim _list As New ArrayList
        _process = "TimeSheetDetailGetAll"
        Dim _dsTimeSheetDetailEntity As DataSet = TimeSheetDetailDataAccess.GetAction(_process, Nothing)
        If (Not _dsTimeSheetDetailEntity Is Nothing) Then
            Dim _row As DataRow
            For Each _row In _dsTimeSheetDetailEntity.Tables(0).Rows
                Dim _objTimeSheetDetailEntity As New TimeSheetDetailEntity(_row)
                _list.Add(_objTimeSheetDetailEntity)
            Next
        End If
        Return _list
    End Function

    ''' <summary>
    ''' Returns the first table renamed to TimeSheetDetail, or a fresh empty DataTable when nothing
    ''' comes back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim _TimeSheetDetailTable As New DataTable
        _process = "TimeSheetDetailGetAll"
        Dim _dsTimeSheetDetail As DataSet = TimeSheetDetailDataAccess.GetAction(_process, Nothing)
        If (Not _dsTimeSheetDetail Is Nothing) Then
            If (_dsTimeSheetDetail.Tables.Count > 0) Then
                _TimeSheetDetailTable = _dsTimeSheetDetail.Tables(0)
                _TimeSheetDetailTable.TableName = "TimeSheetDetail"
                Return _TimeSheetDetailTable
            End If
        End If
        Return _TimeSheetDetailTable
    End Function

    Public Shared Function ListInTimePeriod(fromDate As Date, toDate As Date) As DataTable
        Dim _TimeSheetDetailTable As New DataTable
        _process = "LisTimeSheetDetailInTime"
        Dim _paraList As New ArrayList

        _paraList.Add(New SqlParamValueEntity("@FromDate", fromDate))
        _paraList.Add(New SqlParamValueEntity("@ToDate", toDate))

        Dim _dsTimeSheetDetail As DataSet = TimeSheetDetailDataAccess.GetActionByAr(_process, _paraList)
        If (Not _dsTimeSheetDetail Is Nothing) Then
            If (_dsTimeSheetDetail.Tables.Count > 0) Then
                _TimeSheetDetailTable = _dsTimeSheetDetail.Tables(0)
                _TimeSheetDetailTable.TableName = "TimeSheetDetail"
                Return _TimeSheetDetailTable
            End If
        End If
        Return _TimeSheetDetailTable
    End Function

    ''' <summary>
    ''' Keys each entity by detail ID. A repeated ID makes Hashtable.Add throw ArgumentException.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim _list As New Hashtable
        _process = "TimeSheetDetailGetAll"
        Dim _dsTimeSheetDetailEntity As DataSet = TimeSheetDetailDataAccess.GetAction("TimeSheetDetailGetAll", Nothing)
        If (Not _dsTimeSheetDetailEntity Is Nothing) Then
            Dim _row As DataRow
            For Each _row In _dsTimeSheetDetailEntity.Tables(0).Rows
                Dim _objTimeSheetDetailEntity As New TimeSheetDetailEntity(_row)
                _list.Add(_objTimeSheetDetailEntity.ID, _objTimeSheetDetailEntity)
            Next
        End If
        Return _list
    End Function

    ''' <summary>
    ''' Lists the details of one time sheet by putting the parent ID on the scratch entity. Returns
    ''' Nothing, not an empty table, when there is no DataSet or no table.
    ''' </summary>
    Public Shared Function ListByTimeSheetID(TimeSheetID As String) As DataTable
        _process = "TimeSheetDetail_ListByTimeSheetID"
        objTimeSheetDetailEntity = New TimeSheetDetailEntity
        objTimeSheetDetailEntity.TimeSheetID = TimeSheetID
        Dim _ds As DataSet = TimeSheetDetailDataAccess.GetAction(_process, objTimeSheetDetailEntity)
        If _ds IsNot Nothing Then
            If _ds.Tables.Count > 0 Then
                Return _ds.Tables(0)
            End If
        End If
        Return Nothing
    End Function

    Public Shared Function ListForNewTimeSheet(userID As String) As DataTable
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@UserID", userID))
        _process = "TimeSheetDetailListForNewTimeSheet"
        Dim _ds As DataSet = TimeSheetDetailDataAccess.GetActionByAr(_process, _paraList)
        If _ds IsNot Nothing Then
            If _ds.Tables.Count > 0 Then
                Return _ds.Tables(0)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an entity built from the first row of the first table, or Nothing when no row is
    ''' found. This method does not set _process.
    ''' </summary>
    Public Shared Function GetItemByKey(ID As String) As TimeSheetDetailEntity
        objTimeSheetDetailEntity = New TimeSheetDetailEntity
        objTimeSheetDetailEntity.ID = ID
        Dim _dsTimeSheetDetail As DataSet = TimeSheetDetailDataAccess.GetAction("TimeSheetDetailGetByKey", objTimeSheetDetailEntity)
        If ((Not _dsTimeSheetDetail Is Nothing) AndAlso (_dsTimeSheetDetail.Tables(0).Rows.Count > 0)) Then
            Dim _objTimeSheetDetailEntity As New TimeSheetDetailEntity(_dsTimeSheetDetail.Tables(0).Rows(0))
            Return _objTimeSheetDetailEntity
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Insert. Returns 1 once GetAction comes back and ignores its DataSet; Update, Save and Delete
    ''' below follow the same rule.
    ''' </summary>
    Public Shared Function AddNew(obj As TimeSheetDetailEntity) As Integer
        _process = "TimeSheetDetailAddNew"
        TimeSheetDetailDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    Public Shared Function Update(obj As TimeSheetDetailEntity) As Integer
        _process = "TimeSheetDetailUpdate"
        TimeSheetDetailDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    Public Shared Function Save(obj As TimeSheetDetailEntity) As Integer
        _process = "TimeSheetDetailSave"
        TimeSheetDetailDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    Public Shared Function Delete(obj As TimeSheetDetailEntity) As Integer
        _process = "TimeSheetDetailDelete"
        TimeSheetDetailDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Loads all details into a Hashtable to test one ID, so each check costs a full read.
    ''' </summary>
    Public Shared Function isExist(ID As String) As Boolean
        If GetListHash().ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

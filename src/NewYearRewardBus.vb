' New-year reward business layer: shared methods send an action name and an optional
' NewYearRewardEntity to NewYearRewardDataAccess and turn the first result table into lists, a
' renamed table, a Hashtable keyed by position and seniority, or one entity. Write methods return
' 1 whenever the call does not throw. isExist depends on the key format built by GetListHash, so
' the two must change together.
Imports System.Data.SqlClient
Imports DataAccessTier
Public Class NewYearRewardBus
    ''' <summary>
    ''' Per-thread scratch entity for query parameters; the loops declare a local of the same name,
    ''' which shadows it, so they leave this field unchanged.
    ''' </summary>
    <ThreadStatic()> Shared _Entity As EntityTier.NewYearRewardEntity
    <ThreadStatic()> Shared _functionName As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim res As New ArrayList
        _functionName = "List"
        Dim ds As DataSet = NewYearRewardDataAccess.GetAction(_functionName, Nothing)
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Local variable, not the shared field, despite the same name.
                Dim _Entity As New EntityTier.NewYearRewardEntity(dr)
                res.Add(_Entity)
            Next
        End If

        Return res
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        _functionName = "List"

        Dim ds As DataSet = NewYearRewardDataAccess.GetAction(_functionName, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = "NewYearRewardTable"
            Return table
        Else
            Return table
        End If
    End Function
    ''' <summary>
    ''' Same handling as GetListTable but for the "ListForEdit" action; both give an empty DataTable
    ''' when nothing comes back.
    ''' </summary>
    Public Shared Function ListForEdit() As DataTable
        Dim table As New DataTable
        _functionName = "ListForEdit"

        Dim ds As DataSet = NewYearRewardDataAccess.GetAction(_functionName, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = "NewYearRewardTable"
            Return table
        Else
            Return table
        End If
    End Function
    ''' <summary>
    ''' The key is PositionID, a tab and SeniorityID, e.g. "P1" and 2 give "P1<tab>2". isExist
    ''' builds the same form. Hashtable.Add throws on a repeated key, and nothing here catches it.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        _functionName = "List"

        Dim ds As DataSet = NewYearRewardDataAccess.GetAction("List", Nothing)
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim _Entity As New EntityTier.NewYearRewardEntity(dr)
                hash.Add(_Entity.PositionID & vbTab & _Entity.SeniorityID.ToString, _Entity)
            Next
        End If
        Return hash
    End Function
    Public Shared Function GetItemByKey(ByVal positionID As String, ByVal seniorityID As Integer) As EntityTier.NewYearRewardEntity
        _Entity = New EntityTier.NewYearRewardEntity
        _Entity.PositionID = positionID
        _Entity.SeniorityID = seniorityID
        ' Uses the literal action "GetAction"; the scratch name field is not touched here.
        Dim ds As DataSet = NewYearRewardDataAccess.GetAction("GetAction", _Entity)
        ' No match gives Nothing, and a DataSet without tables throws at Tables(0).
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New EntityTier.NewYearRewardEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The fixed 1 only says the call did not throw; this and the other write methods do not report
    ''' affected rows.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As EntityTier.NewYearRewardEntity) As Integer
        _functionName = "AddNew"
        NewYearRewardDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As EntityTier.NewYearRewardEntity) As Integer
        _functionName = "Update"

        NewYearRewardDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As EntityTier.NewYearRewardEntity) As Integer
        _functionName = "Save"

        NewYearRewardDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As EntityTier.NewYearRewardEntity) As Integer
        _functionName = "Delete"

        NewYearRewardDataAccess.GetAction(_functionName, obj)

        Return 1
    End Function
    ''' <summary>
    ''' Loads and hashes the full list on every call, then tests the same position-tab-seniority
    ''' key, e.g. "P1" and 2 give "P1" + tab + "2".
    ''' </summary>
    Public Shared Function isExist(ByVal positionID As String, ByVal seniorityID As Integer) As Boolean
        Dim listHash As Hashtable = GetListHash()
        If listHash.ContainsKey(positionID + vbTab + seniorityID.ToString) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rows for one position become entities in result order; a Nothing DataSet gives an empty
    ''' list.
    ''' </summary>
    Public Shared Function SearchByPositionID(ByVal positionID As String) As ArrayList
        Dim res As New ArrayList
        _functionName = "GetAction_PositionID"
        _Entity = New EntityTier.NewYearRewardEntity
        _Entity.PositionID = positionID
        Dim ds As DataSet = NewYearRewardDataAccess.GetAction(_functionName, _Entity)
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New EntityTier.NewYearRewardEntity(dr)
                res.Add(obj)
            Next
        End If

        Return res
    End Function
    ''' <summary>
    ''' Same as SearchByPositionID but filtered on seniority alone, which is the only field set on
    ''' the parameter entity.
    ''' </summary>
    Public Shared Function SearchBySeniorityID(ByVal seniorityID As Integer) As ArrayList
        Dim res As New ArrayList
        _functionName = "GetAction_SeniorityID"
        _Entity = New EntityTier.NewYearRewardEntity
        _Entity.SeniorityID = seniorityID
        Dim ds As DataSet = NewYearRewardDataAccess.GetAction(_functionName, _Entity)
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New EntityTier.NewYearRewardEntity(dr)
                res.Add(obj)
            Next
        End If

        Return res
    End Function
End Class

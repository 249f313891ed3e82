' Maps CashFlowStatementDataAccess results to CashFlowStatementEntity lists, a DataTable and an
' ID-keyed Hashtable, and forwards entities for AddNew, Update, Save and Delete. Most functions
' pass a command value from f.ao, stored in mStrSQL, to GetAction together with an entity or
' Nothing. UpdateID instead sends two values as a SqlParamValueEntity list through GetActionByAr.
' IDs are Integers here, unlike the String keys of the other catalog classes.
Imports System
Imports EntityTier
Imports DataAccessTier
Imports System.Data
Imports System.Data.SqlClient

Public Class CashFlowStatementBus
    ''' <summary>
    ''' Per-thread filter entity; GetItemByKey sets only its ID before the call.
    ''' </summary>
    <ThreadStatic()> Private Shared mEntity As CashFlowStatementEntity
    <ThreadStatic()> Shared mStrSQL As String = String.Empty

#Region "  Get List  "
    Public Shared Function GetListArr() As ArrayList
        Dim ds As DataSet
        Dim obj As CashFlowStatementEntity

        Dim arrResult As New ArrayList
        mStrSQL = f.ao(-564473136)
        ds = CashFlowStatementDataAccess.GetAction(mStrSQL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                obj = New CashFlowStatementEntity(row)
                arrResult.Add(obj)
            Next
        End If
        Return arrResult

    End Function

    ''' <summary>
    ''' Renames the first table with f.ao(-564472335) on success. Otherwise it returns the empty
    ''' table made at the declaration, never Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable

        Dim dsResult As DataSet
        Dim dtbResult As New DataTable
        Dim TableName As String
        mStrSQL = f.ao(-564473136)
        dsResult = CashFlowStatementDataAccess.GetAction(mStrSQL, Nothing)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                dtbResult = dsResult.Tables(0)
                TableName = f.ao(-564472335)
                dtbResult.TableName = TableName
                Return dtbResult
            End If
        End If
        Return dtbResult

    End Function

    ''' <summary>
    ''' Hashtable.Add throws ArgumentException if two rows share an ID, so IDs must be unique in the
    ''' result.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim obj As CashFlowStatementEntity
        Dim arrResult As New Hashtable
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564473136)
        dsResult = CashFlowStatementDataAccess.GetAction(f.ao(-564473136), Nothing)
        If Not dsResult Is Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                obj = New CashFlowStatementEntity(row)
                arrResult.Add(obj.ID, obj)
            Next
        End If
        Return arrResult
    End Function
    ''' <summary>
    ''' Maps the first row only. It returns Nothing when there is no DataSet or no rows.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As Integer) As CashFlowStatementEntity
        Dim dsResult As DataSet
        mEntity = New CashFlowStatementEntity
        mEntity.ID = ID
        dsResult = CashFlowStatementDataAccess.GetAction(f.ao(-564473103), mEntity)
        If Not dsResult Is Nothing AndAlso dsResult.Tables(0).Rows.Count > 0 Then
            Return New CashFlowStatementEntity(dsResult.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

#End Region

#Region "  CRUD  "
    ''' <summary>
    ''' Returns 1 whenever GetAction returns; the DataSet result is never read.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As CashFlowStatementEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473108)
        dsResult = CashFlowStatementDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As CashFlowStatementEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473199)
        dsResult = CashFlowStatementDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As CashFlowStatementEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473205)
        dsResult = CashFlowStatementDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As CashFlowStatementEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473210)
        dsResult = CashFlowStatementDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Builds the full hashtable on every call. The Integer is boxed for ContainsKey, so a hit
    ''' needs a stored key equal to that boxed value.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As Integer) As Boolean
        Dim hasKey As Hashtable
        hasKey = GetListHash()
        If hasKey.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "  Update ID  "
    ''' <summary>
    ''' Passes ID first and newID second as two SqlParamValueEntity items under separate f.ao
    ''' arguments. It returns 1 whenever GetActionByAr returns.
    ''' </summary>
    Public Shared Function UpdateID(ByVal ID As Integer, ByVal newID As Integer) As Integer
        Dim dsResult As DataSet
        Dim arr As New ArrayList
        mStrSQL = f.ao(-564472777)
        arr.Add(New SqlParamValueEntity(f.ao(-564471948), ID))
        arr.Add(New SqlParamValueEntity(f.ao(-564472794), newID))
        dsResult = CashFlowStatementDataAccess.GetActionByAr(mStrSQL, arr)
        Return 1
    End Function
#End Region

End Class

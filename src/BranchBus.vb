' Maps BranchDataAccess results to BranchEntity lists, a DataTable and an ID-keyed Hashtable, and
' forwards entities for AddNew, Update, Save and Delete. Every function puts a command value from
' f.ao into mStrSQL and passes it to BranchDataAccess.GetAction, together with either Nothing or
' an entity. The BranchEntity(DataRow) constructor maps each row. Lookups and existence checks all
' go through the single ID field.
Imports System
Imports EntityTier
Imports DataAccessTier
Imports System.Data
Imports System.Data.SqlClient

Public Class BranchBus
    ''' <summary>
    ''' Per-thread filter entity that GetItemByKey, SearchByID and SearchByName each recreate and
    ''' fill with a single field before calling GetAction.
    ''' </summary>
    <ThreadStatic()> Private Shared mEntity As BranchEntity
    <ThreadStatic()> Shared mStrSQL As String = String.Empty

#Region "  Get List  "
    Public Shared Function GetListArr() As ArrayList
        Dim ds As DataSet
        Dim obj As BranchEntity

        Dim arrResult As New ArrayList
        mStrSQL = f.ao(-564473136)
        ds = BranchDataAccess.GetAction(mStrSQL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                obj = New BranchEntity(row)
                arrResult.Add(obj)
            Next
        End If
        Return arrResult

    End Function

    ''' <summary>
    ''' On success the first table is renamed with f.ao(-564472372). Otherwise the DataTable created
    ''' at the declaration is returned; it is empty, so the result is never Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable

        Dim dsResult As DataSet
        Dim dtbResult As New DataTable
        Dim TableName As String
        mStrSQL = f.ao(-564473136)
        dsResult = BranchDataAccess.GetAction(mStrSQL, Nothing)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                dtbResult = dsResult.Tables(0)
                TableName = f.ao(-564472372)
                dtbResult.TableName = TableName
                Return dtbResult
            End If
        End If
        Return dtbResult


    End Function

    ''' <summary>
    ''' Keyed by obj.ID. Hashtable.Add throws ArgumentException on a repeated ID, so the first table
    ''' must hold each ID only once.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim obj As BranchEntity
        Dim arrResult As New Hashtable
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564473136)
        dsResult = BranchDataAccess.GetAction(f.ao(-564473136), Nothing)
        If Not dsResult Is Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                obj = New BranchEntity(row)
                arrResult.Add(obj.ID, obj)
            Next
        End If
        Return arrResult
    End Function
    ''' <summary>
    ''' Maps only the first row. It returns Nothing when there is no DataSet or the first table has
    ''' zero rows.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As BranchEntity
        Dim dsResult As DataSet
        mEntity = New BranchEntity
        mEntity.ID = ID
        dsResult = BranchDataAccess.GetAction(f.ao(-564473103), mEntity)
        If Not dsResult Is Nothing AndAlso dsResult.Tables(0).Rows.Count > 0 Then
            Return New BranchEntity(dsResult.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

#End Region

#Region "  CRUD  "
    ''' <summary>
    ''' Returns 1 once GetAction returns, without reading the DataSet. Exceptions from the data
    ''' layer propagate because nothing here catches them.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As BranchEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473108)
        dsResult = BranchDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As BranchEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473199)
        dsResult = BranchDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As BranchEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473205)
        dsResult = BranchDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As BranchEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473210)
        dsResult = BranchDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Builds the complete hashtable on every call, so the lookup reflects the current data. The ID
    ''' must equal a stored key exactly for ContainsKey to succeed.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim hasKey As Hashtable
        hasKey = GetListHash()
        If hasKey.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "  search  "

    ''' <summary>
    ''' Sets only ID on a fresh filter entity and returns every mapped row, possibly more than one.
    ''' The list is empty when GetAction returns Nothing.
    ''' </summary>
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim arrResult As New ArrayList
        Dim dsResult As DataSet
        Dim obj As BranchEntity

        mStrSQL = f.ao(-564472139)
        mEntity = New BranchEntity
        mEntity.ID = ID
        dsResult = BranchDataAccess.GetAction(mStrSQL, mEntity)
        If Not dsResult Is Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                obj = New BranchEntity(row)
                arrResult.Add(obj)
            Next
        End If
        Return arrResult
    End Function

    ''' <summary>
    ''' Fills only Name on the filter entity. Every other field keeps the value New BranchEntity
    ''' gives it.
    ''' </summary>
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim arrResult As New ArrayList
        Dim dsResult As DataSet
        Dim obj As BranchEntity

        mStrSQL = f.ao(-564472154)
        mEntity = New BranchEntity

        mEntity.Name = name
        dsResult = BranchDataAccess.GetAction(mStrSQL, mEntity)
        If Not dsResult Is Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                obj = New BranchEntity(row)
                arrResult.Add(obj)
            Next
        End If
        Return arrResult
    End Function

#End Region

End Class

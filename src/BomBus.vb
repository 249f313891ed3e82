' Maps BomDataAccess results to BomEntity lists, DataTables and a Hashtable, and forwards entities
' for AddNew, Update, Save and Delete. Each function stores a command value from f.ao in mStrSQL
' and passes it to GetAction or GetActionByAr, along with an entity or a parameter list. The
' BomEntity(DataRow) constructor does all row mapping. Records are identified by the pair
' productID and product2ID, and isExist relies on GetListHash building keys the same way it looks
' them up.
Imports System
Imports EntityTier
Imports DataAccessTier
Imports System.Data
Imports System.Data.SqlClient

Public Class BomBus
    ''' <summary>
    ''' Key-only filter entity that GetItemByKey and SearchByID fill in before the call.
    ''' ThreadStatic gives each thread its own copy, so concurrent callers do not share it.
    ''' </summary>
    <ThreadStatic()> Private Shared mEntity As BomEntity
    <ThreadStatic()> Shared mStrSQL As String = String.Empty

#Region "  Get List  "
    ''' <summary>
    ''' Yields one BomEntity per row of the first table, in row order. The list is empty, not
    ''' Nothing, when GetAction returns Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim ds As DataSet
        Dim obj As BomEntity

        Dim arrResult As New ArrayList
        mStrSQL = f.ao(-564473136)
        ds = BomDataAccess.GetAction(mStrSQL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                obj = New BomEntity(row)
                arrResult.Add(obj)
            Next
        End If
        Return arrResult

    End Function

    ''' <summary>
    ''' Returns the first table renamed with f.ao(-564472790). It returns a new empty DataTable when
    ''' no DataSet or no table comes back, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable

        Dim dsResult As DataSet
        Dim dtbResult As New DataTable
        Dim TableName As String
        mStrSQL = f.ao(-564473136)
        dsResult = BomDataAccess.GetAction(mStrSQL, Nothing)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                dtbResult = dsResult.Tables(0)
                TableName = f.ao(-564472790)
                dtbResult.TableName = TableName
                Return dtbResult
            End If
        End If
        Return New DataTable

    End Function

    ''' <summary>
    ''' Uses the GetActionByAr path with a one-item SqlParamValueEntity list, the same list
    ''' DeleteByProductID builds. On no result it falls back to an empty DataTable.
    ''' </summary>
    Public Shared Function ListByProductID(ByVal productID As String) As DataTable
        Dim arr1 As ArrayList
        Dim dsResult As DataSet
        Dim dtbResult As New DataTable
        mStrSQL = f.ao(-564471816)
        arr1 = New ArrayList
        arr1.Add(New SqlParamValueEntity(f.ao(-564472356), productID))

        dsResult = BomDataAccess.GetActionByAr(mStrSQL, arr1)

        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                dtbResult = dsResult.Tables(0)
                Return dtbResult
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Hashtable.Add throws ArgumentException if two rows yield the same key, so each productID and
    ''' product2ID pair must be unique in the result.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim obj As BomEntity
        Dim arrResult As New Hashtable
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564473136)
        dsResult = BomDataAccess.GetAction(f.ao(-564473136), Nothing)
        If Not dsResult Is Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                obj = New BomEntity(row)
                ' The key is the two IDs with a tab between them, so "AB"+"C" and "A"+"BC" differ.
                arrResult.Add(obj.productID + vbTab + obj.product2ID, obj)
            Next
        End If
        Return arrResult
    End Function

    ''' <summary>
    ''' Only the first returned row is mapped. Nothing comes back when there is no DataSet or its
    ''' first table has zero rows.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal productID As String, ByVal product2ID As String) As BomEntity
        Dim dsResult As DataSet
        mEntity = New BomEntity
        mEntity.productID = productID
        mEntity.product2ID = product2ID
        dsResult = BomDataAccess.GetAction(f.ao(-564473103), mEntity)
        If Not dsResult Is Nothing AndAlso dsResult.Tables(0).Rows.Count > 0 Then
            Return New BomEntity(dsResult.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

#End Region

#Region "  CRUD  "
    ''' <summary>
    ''' Returns 1 whenever GetAction returns, without reading the DataSet. Exceptions from the data
    ''' layer reach the caller; Update, Save and Delete behave the same way.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As BomEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473108)
        dsResult = BomDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As BomEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473199)
        dsResult = BomDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As BomEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473205)
        dsResult = BomDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As BomEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473210)
        dsResult = BomDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Reloads every record through GetListHash on each call, then looks for the key built the same
    ''' way. For productID "P1" and product2ID "X", it looks for "P1", a tab, then "X".
    ''' </summary>
    Public Shared Function isExist(ByVal productID As String, ByVal product2ID As String) As Boolean
        Dim hasKey As Hashtable
        hasKey = GetListHash()
        If hasKey.ContainsKey(productID + vbTab + product2ID) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "  doi tuong  "
    ''' <summary>
    ''' Sets only productID on the filter, so one product can yield several entities.
    ''' </summary>
    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim arrResult As New ArrayList
        Dim dsResult As DataSet
        Dim obj As BomEntity

        mStrSQL = f.ao(-564472139)
        mEntity = New BomEntity
        mEntity.productID = ID

        dsResult = BomDataAccess.GetAction(mStrSQL, mEntity)
        If Not dsResult Is Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                obj = New BomEntity(row)
                arrResult.Add(obj)
            Next
        End If
        Return arrResult
    End Function
#End Region

    ''' <summary>
    ''' Returns 1 whatever the command affects, because the DataSet from GetActionByAr is never
    ''' read.
    ''' </summary>
    Public Shared Function DeleteByProductID(ByVal productID As String) As Integer
        Dim dsResult As DataSet
        Dim arr1 As New ArrayList
        mStrSQL = f.ao(-564471856)
        arr1.Add(New SqlParamValueEntity(f.ao(-564472356), productID))
        dsResult = BomDataAccess.GetActionByAr(mStrSQL, arr1)
        Return 1
    End Function

End Class

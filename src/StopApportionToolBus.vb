' Wraps StopApportionToolDataAccess for stop apportion tool records keyed by ProductID. The
' getters turn the first returned table into entities, a renamed DataTable or a ProductID-keyed
' Hashtable. The action methods pass an entity through under a named action. GetItemByKey fills a
' thread-local probe with the product ID before calling the data layer, and isExist reuses
' GetListHash.
Imports EntityTier
Imports DataAccessTier
Imports System.Data
Public Class StopApportionToolBus
    ''' <summary>
    ''' Thread-local probe that GetItemByKey fills with the product ID; each thread has its own
    ''' copy, and each lookup replaces it.
    ''' </summary>
    <ThreadStatic()> Private Shared currentEntity As StopApportionToolEntity
    ''' <summary>
    ''' Set by each call that passes it on. The String.Empty initializer applies only on the thread
    ''' that initializes the class; other threads start with Nothing.
    ''' </summary>
    <ThreadStatic()> Private Shared actionName As String = String.Empty

#Region "Getter methods"
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        actionName = "ArrayListALL"
        Dim ds As DataSet = StopApportionToolDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StopApportionToolEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the data layer's first table renamed StopApportionToolEntity, or an empty DataTable
    ''' with no columns when nothing comes back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim result As New DataTable
        actionName = "ArrayListALL"
        Dim ds As DataSet = StopApportionToolDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            result = ds.Tables(0)
            result.TableName = "StopApportionToolEntity"
            Return result
        Else
            Return result
        End If
    End Function
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim result As New DataTable
        actionName = "ListAllInTimePeriod"
        Dim list As New ArrayList
        list.Add(New SqlParamValueEntity("@fromDate", fromDate))
        list.Add(New SqlParamValueEntity("@toDate", toDate))
        Dim ds As DataSet = StopApportionToolDataAccess.GetActionByAr(actionName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            result = ds.Tables(0)
            result.TableName = "StopApportionToolEntity"
            Return result
        Else
            Return result
        End If
    End Function
    ''' <summary>
    ''' Keys by ProductID rather than an ID field, matching the key GetItemByKey uses. Two rows with
    ''' the same ProductID make Hashtable.Add throw ArgumentException.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        actionName = "ArrayListALL"
        Dim ds As DataSet = StopApportionToolDataAccess.GetAction("ArrayListALL", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StopApportionToolEntity(row)
                result.Add(obj.ProductID, obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns an entity built from the first row for the product, or Nothing when the table is
    ''' empty. A returned DataSet with no tables throws at Tables(0).
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal productID As String) As StopApportionToolEntity
        currentEntity = New StopApportionToolEntity
        currentEntity.ProductID = productID
        Dim ds As DataSet = StopApportionToolDataAccess.GetAction("GetItemByKey", currentEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New StopApportionToolEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
#End Region

#Region "Action methods"
    ''' <summary>
    ''' Each action method returns 1 no matter what GetAction reports; only an exception signals
    ''' failure.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As StopApportionToolEntity) As Integer
        actionName = "AddStopApportionTool"
        StopApportionToolDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As StopApportionToolEntity) As Integer
        actionName = "UpdateStopApportionTool"
        StopApportionToolDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As StopApportionToolEntity) As Integer
        actionName = "SaveStopApportionTool"
        StopApportionToolDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As StopApportionToolEntity) As Integer
        actionName = "DeleteStopApportionTool"
        StopApportionToolDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' The argument is matched as a ProductID, because GetListHash keys on ProductID. Each call
    ''' reloads the whole table, and matching is case-sensitive.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class

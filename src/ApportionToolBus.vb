' Reads and writes apportion tool records through ApportionToolDataAccess, turning the returned
' data sets into entities, a list, a named table or a hashtable keyed by ID. Each method names a
' stored procedure and hands the data access layer either an entity, Nothing, or a list of named
' parameters, then shapes whatever comes back. The thread-static fields give each thread its own
' copy, so concurrent callers do not overwrite one another's procedure name or lookup entity
' between assignment and use.
Imports DataAccessTier
Imports EntityTier
Imports System.Data.SqlClient
Public Class ApportionToolBus
    ''' <summary>
    ''' Lookup entity used by GetItemByKey; only its ID is set before it is passed to the data
    ''' access layer.
    ''' </summary>
    <ThreadStatic()> Private Shared _objEntity As ApportionToolEntity
    <ThreadStatic()> Private Shared sprocName As String = String.Empty

#Region "Basic Operations"

    ''' <summary>
    '''Get list
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetListArr() As ArrayList
        ' Returns an empty list when the data access call yields Nothing, otherwise one entity per
        ' row of the first table in row order, so the result is never Nothing.
        Dim lst As New ArrayList
        sprocName = "usp_ApportionTool_GetAction"
        Dim ds As DataSet = ApportionToolDataAccess.GetAction(sprocName, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New ApportionToolEntity(dr)
                lst.Add(obj)
            Next
        End If
        Return lst
    End Function
    ''' <summary>
    ''' Also guards against a data set with no tables, returning a new empty table in that case; a
    ''' found table is renamed ApportionTool before it is returned.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        sprocName = "usp_ApportionTool_GetAction"
        Dim ds As DataSet = ApportionToolDataAccess.GetAction(sprocName, Nothing)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "ApportionTool"
            Return dt
        Else : Return dt
        End If
    End Function
    ''' <summary>
    '''Get Hash
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetListHash() As Hashtable
        Dim ht As New Hashtable
        sprocName = "usp_ApportionTool_GetAction"

        ' Keys are entity IDs, and Hashtable.Add throws ArgumentException if two rows share an ID,
        ' so the procedure's rows must have unique IDs.
        Dim ds As DataSet = ApportionToolDataAccess.GetAction("usp_ApportionTool_GetAction", Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ApportionToolEntity(dr)
                ht.Add(obj.ID, obj)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    '''Get Dataset By Key
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetItemByKey(ByVal ID As String) As ApportionToolEntity
        ' Builds an entity carrying only the ID as the lookup argument; when rows come back only
        ' the first becomes the result, and an empty or missing result yields Nothing.
        _objEntity = New ApportionToolEntity
        _objEntity.ID = ID
        Dim ds As DataSet = ApportionToolDataAccess.GetAction("usp_ApportionTool_GetItemByKey", _objEntity)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ApportionToolEntity(ds.Tables(0).Rows(0))
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    '''Insert New
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function AddNew(ByVal obj As ApportionToolEntity) As Int32
        ' Always returns 1 because the data set from GetAction is discarded, so a failed insert
        ' shows up only as an exception from the data access layer.
        sprocName = "usp_ApportionTool_InsertEntity"
        ApportionToolDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Update
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Update(ByVal obj As ApportionToolEntity) As Int32
        sprocName = "usp_ApportionTool_UpdateEntity"
        ApportionToolDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Save: Check_Edit_Primarykey -- > Insert : update
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Save(ByVal obj As ApportionToolEntity) As Int32
        ' Whether the row is inserted or updated is left to the stored procedure; nothing here
        ' checks existence first, and the return value is fixed at 1.
        sprocName = "usp_ApportionTool_SaveEntity"
        ApportionToolDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Delete
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Delete(ByVal obj As ApportionToolEntity) As Int32
        sprocName = "usp_ApportionTool_DeleteEntity"
        ApportionToolDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function


    Public Shared Function DeleteByProductID(ByVal ProductID As String) As Int32

        ' Sends the product ID as a named parameter through GetActionByAr instead of an entity,
        ' and returns 1 however many rows are removed.
        sprocName = "usp_ApportionTool_DeleteByProductID"
        Dim lstParam As New ArrayList
        lstParam.Add(New SqlParamValueEntity("prmProductID", ProductID))
        ApportionToolDataAccess.GetActionByAr(sprocName, lstParam)
        Return 1

    End Function


    ''' <summary>
    '''Check : Add new or update 
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Loads every record through GetListHash on each call, so cost grows with the table; a
        ' match needs the argument to equal a stored ID under Hashtable's Equals comparison, so
        ' its type must match the entity's ID type.
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function ListByProductID(ByVal ProductID As String) As DataTable
        Dim lstParam As New ArrayList
        sprocName = "usp_ApportionTool_ListByProductID"
        lstParam.Add(New SqlParamValueEntity("prmProductID", ProductID))
        Dim ds As DataSet = ApportionToolDataAccess.GetActionByAr(sprocName, lstParam)
        ' Guards only against Nothing, so a returned data set is expected to hold at least one
        ' table; no result gives a new empty table, letting callers bind without a null check.
        If ds IsNot Nothing Then
            Return ds.Tables(0)
        End If
        Return New DataTable()
    End Function

#End Region


End Class

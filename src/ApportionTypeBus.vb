' Gives the same read and write pattern for apportion type records: each method picks a
' usp_ApportionType procedure, calls ApportionTypeDataAccess with an entity or Nothing, and
' converts the result into entities, a list, a named table or an ID-keyed hashtable. Writes return
' a fixed 1 and report failure only by exception. The thread-static fields keep each thread's
' procedure name and lookup entity apart.
Imports DataAccessTier
Imports EntityTier
Imports System.Data.SqlClient
Public Class ApportionTypeBus
    ''' <summary>
    ''' Lookup entity used by GetItemByKey, carrying only the requested ID.
    ''' </summary>
    <ThreadStatic()> Private Shared _objEntity As ApportionTypeEntity
    <ThreadStatic()> Private Shared sprocName As String = String.Empty

#Region "Basic Operations"

    ''' <summary>
    '''Get list
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetListArr() As ArrayList
        ' Empty list when the data set is Nothing; otherwise one entity per row of the first
        ' table.
        Dim lst As New ArrayList
        sprocName = "usp_ApportionType_GetAction"
        Dim ds As DataSet = ApportionTypeDataAccess.GetAction(sprocName, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New ApportionTypeEntity(dr)
                lst.Add(obj)
            Next
        End If
        Return lst
    End Function
    ''' <summary>
    ''' Returns a new empty table when there is no data set or no table, otherwise the first table
    ''' renamed ApportionType.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        sprocName = "usp_ApportionType_GetAction"
        Dim ds As DataSet = ApportionTypeDataAccess.GetAction(sprocName, Nothing)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "ApportionType"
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
        sprocName = "usp_ApportionType_GetAction"

        ' Hashtable.Add throws ArgumentException on a repeated ID, so duplicate rows from the
        ' procedure stop the whole load.
        Dim ds As DataSet = ApportionTypeDataAccess.GetAction("usp_ApportionType_GetAction", Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ApportionTypeEntity(dr)
                ht.Add(obj.ID, obj)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    '''Get Dataset By Key
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetItemByKey(ByVal ID As Object) As ApportionTypeEntity
        ' ID is typed Object and assigned straight onto the lookup entity, so any conversion
        ' follows that entity's ID property; only the first returned row is used, and no rows
        ' gives Nothing.
        _objEntity = New ApportionTypeEntity
        _objEntity.ID = ID
        Dim ds As DataSet = ApportionTypeDataAccess.GetAction("usp_ApportionType_GetItemByKey", _objEntity)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ApportionTypeEntity(ds.Tables(0).Rows(0))
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    '''Insert New
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function AddNew(ByVal obj As ApportionTypeEntity) As Int32
        ' The GetAction result is ignored and 1 is returned on every path that does not throw.
        sprocName = "usp_ApportionType_InsertEntity"
        ApportionTypeDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Update
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Update(ByVal obj As ApportionTypeEntity) As Int32
        sprocName = "usp_ApportionType_UpdateEntity"
        ApportionTypeDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Save: Check_Edit_Primarykey -- > Insert : update
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Save(ByVal obj As ApportionTypeEntity) As Int32
        ' Insert-or-update is decided inside the stored procedure; this method only forwards the
        ' entity and returns 1.
        sprocName = "usp_ApportionType_SaveEntity"
        ApportionTypeDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Delete
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Delete(ByVal obj As ApportionTypeEntity) As Int32
        sprocName = "usp_ApportionType_DeleteEntity"
        ApportionTypeDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Check : Add new or update 
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function isExist(ByVal ID As Object) As Boolean
        ' Because ID is Object, a boxed value matches only when both type and value equal the
        ' stored key; an Integer 5 does not match a key stored as the string "5".
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

#End Region


End Class

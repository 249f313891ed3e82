' Gives read and write access to balance sheet rows with an Integer ID through
' BalanceSheetDataAccess, plus UpdateID for changing a row's key. Readers turn the first table of
' each data set into entities, a table or an ID-keyed hashtable, and writers return a fixed 1. The
' thread-static fields hold each thread's own procedure name and lookup entity.
Imports DataAccessTier
Imports EntityTier
Imports System.Data.SqlClient
Public Class BalanceSheetBus
    ''' <summary>
    ''' Lookup entity used by GetItemByKey; only its ID is filled in.
    ''' </summary>
    <ThreadStatic()> Private Shared _objEntity As BalanceSheetEntity
    <ThreadStatic()> Private Shared sprocName As String = String.Empty

#Region "Basic Operations"

    ''' <summary>
    '''Get list
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetListArr() As ArrayList
        ' Empty list when the data set is Nothing, otherwise one entity per row of the first
        ' table.
        Dim lst As New ArrayList
        sprocName = "usp_BalanceSheet_GetAction"
        Dim ds As DataSet = BalanceSheetDataAccess.GetAction(sprocName, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New BalanceSheetEntity(dr)
                lst.Add(obj)
            Next
        End If
        Return lst
    End Function
    ''' <summary>
    ''' The first table keeps whatever name the data access layer gave it, unlike the other
    ''' GetListTable methods that rename it; no data set or no table gives a new empty table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        sprocName = "usp_BalanceSheet_GetAction"
        Dim ds As DataSet = BalanceSheetDataAccess.GetAction(sprocName, Nothing)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt
    End Function
    ''' <summary>
    '''Get Hash
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetListHash() As Hashtable
        Dim ht As New Hashtable
        sprocName = "usp_BalanceSheet_GetAction"

        ' Hashtable.Add throws ArgumentException on a repeated ID, so the procedure must return
        ' unique IDs.
        Dim ds As DataSet = BalanceSheetDataAccess.GetAction("usp_BalanceSheet_GetAction", Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New BalanceSheetEntity(dr)
                ht.Add(obj.ID, obj)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    '''Get Dataset By Key
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetItemByKey(ByVal ID As Integer) As BalanceSheetEntity
        ' Passes an entity holding only the Integer ID; the first returned row becomes the result,
        ' and no rows gives Nothing.
        _objEntity = New BalanceSheetEntity
        _objEntity.ID = ID
        Dim ds As DataSet = BalanceSheetDataAccess.GetAction("usp_BalanceSheet_GetItemByKey", _objEntity)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New BalanceSheetEntity(ds.Tables(0).Rows(0))
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    '''Insert New
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function AddNew(ByVal obj As BalanceSheetEntity) As Int32
        ' The GetAction result is discarded and 1 is returned on every path that does not throw.
        sprocName = "usp_BalanceSheet_InsertEntity"
        BalanceSheetDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Update
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Update(ByVal obj As BalanceSheetEntity) As Int32
        sprocName = "usp_BalanceSheet_UpdateEntity"
        BalanceSheetDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Save: Check_Edit_Primarykey -- > Insert : update
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Save(ByVal obj As BalanceSheetEntity) As Int32
        ' Insert-or-update is decided inside the stored procedure; the entity is only forwarded.
        sprocName = "usp_BalanceSheet_SaveEntity"
        BalanceSheetDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Delete
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Delete(ByVal obj As BalanceSheetEntity) As Int32
        sprocName = "usp_BalanceSheet_DeleteEntity"
        BalanceSheetDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    ''' <summary>
    '''Check : Add new or update 
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function isExist(ByVal ID As Integer) As Boolean
        ' ID is an Integer, so it matches only a stored key that is also an Integer of equal
        ' value; a key held as Int64 or String would not match.
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

#End Region
    ''' <summary>
    ''' Customize Operations
    ''' Update ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function UpdateID(ByVal ID As Int32, _
                                    ByVal newID As Int32) As Int32

        ' Renames a row's key from ID to newID through named parameters and returns 1 whether or
        ' not a row with ID existed; entities and hashtables read earlier still carry the old ID.
        sprocName = "usp_BalanceSheet_UpdateID"
        Dim lstSqlParam As New ArrayList
        lstSqlParam.Add(New SqlParamValueEntity("prmID", ID))
        lstSqlParam.Add(New SqlParamValueEntity("prmNewID", newID))
        BalanceSheetDataAccess.GetActionByAr(sprocName, lstSqlParam)
        Return 1
    End Function

End Class

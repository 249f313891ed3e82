' Exposes position records through shared functions that run a fixed SQL constant via
' PositionDataAccess. Each function turns the result rows into PositionEntity objects, a named
' DataTable or an ID-keyed Hashtable. Lookups build a throwaway PositionEntity holding only the
' search value and pass it as the parameter source. Writes pass the caller's entity straight
' through and return 1. The statement and probe entity sit in thread-static fields, so each thread
' keeps its own copies.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier

Public Class PositionBus
    ''' <summary>
    ''' Thread-static, so each thread keeps its own probe; every lookup that needs one replaces it
    ''' with a fresh entity.
    ''' </summary>
    <ThreadStatic()> Private Shared _pobj As PositionEntity
    ''' <summary>
    ''' Only the thread that initializes the class sees String.Empty here; elsewhere it starts as
    ''' Nothing until a function assigns it.
    ''' </summary>
    <ThreadStatic()> Private Shared _sql As String = String.Empty
#Region "Standard Function"

    Public Shared Function GetListArr() As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Position_GET
        Dim dsResult As DataSet = PositionDataAccess.GetAction(_sql, Nothing)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New PositionEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        _sql = SQL_Position_GET
        Dim ds As DataSet = PositionDataAccess.GetAction(_sql, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = TN_Position
            Return table
        End If
        Return table
    End Function


    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        _sql = SQL_Position_GET
        Dim dsResult As DataSet = PositionDataAccess.GetAction(SQL_Position_GET, Nothing)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New PositionEntity(dr)
                ' Duplicate IDs in the result make Hashtable.Add throw. Rows "A", "B", "A" fail on
                ' the third row, so IDs must be unique.
                hash.Add(obj.ID, obj)
            Next
        End If
        Return hash
    End Function

    Public Shared Function GetItemByKey(ByVal ID As String) As PositionEntity
        _pobj = New PositionEntity
        _pobj.ID = ID
        Dim ds As DataSet = PositionDataAccess.GetAction(SQL_Position_GET_ByKey, _pobj)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New PositionEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As PositionEntity) As Integer
        _sql = SQL_Position_INS
        PositionDataAccess.GetAction(_sql, obj)
        ' Always 1; the DataSet returned by the data tier is discarded.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As PositionEntity) As Integer
        _sql = SQL_Position_UPD
        PositionDataAccess.GetAction(_sql, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As PositionEntity) As Integer
        _sql = SQL_Position_SAV
        PositionDataAccess.GetAction(_sql, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As PositionEntity) As Integer
        _sql = SQL_Position_DEL
        PositionDataAccess.GetAction(_sql, obj)
        Return 1
    End Function


#End Region

    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Runs the full list query and builds the whole hashtable on every call, so cost grows
        ' with the table size; a Nothing ID makes ContainsKey throw.
        If GetListHash.ContainsKey(ID) Then Return True
        Return False
    End Function

    Public Shared Function SearchByID(ByVal ID As String) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Position_SearchByID
        _pobj = New PositionEntity
        ' ID is the only property set on the probe; the matching rule itself lives in
        ' SQL_Position_SearchByID.
        _pobj.ID = ID
        Dim dsResult As DataSet = PositionDataAccess.GetAction(_sql, _pobj)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New PositionEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj

    End Function

    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_Position_SearchByName
        _pobj = New PositionEntity
        ' Same flow as SearchByID, with Name as the sole probe value; zero matches give an empty
        ' list.
        _pobj.Name = name
        Dim dsResult As DataSet = PositionDataAccess.GetAction(_sql, _pobj)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New PositionEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj

    End Function


End Class

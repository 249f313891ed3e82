' Exposes tax declaration report rows through shared methods that all call
' TaxDeclareReportDataAccess directly. Reads return an ArrayList of entities, a DataTable or a
' Hashtable keyed by ID. Writes pass an entity, or a parameter list, together with a command name.
' Nothing is cached, so every read reloads all rows, and the two thread-static fields are set just
' before each use rather than carried between calls.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports DataAccessTier
Imports EntityTier

Public Class TaxDeclareReportBus

    ''' <summary>
    ''' Scratch entity that carries the key for GetItemByKey, with one copy per thread.
    ''' </summary>
    <ThreadStatic()> Private Shared Ent As TaxDeclareReportEntity
    ''' <summary>
    ''' Because this field is ThreadStatic, the String.Empty initializer runs only on the thread
    ''' that initializes the class; on any other thread it is Nothing until a method assigns it.
    ''' </summary>
    <ThreadStatic()> Private Shared _functionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        Dim item As TaxDeclareReportEntity
        Dim row As DataRow

        _functionName = SQL_COMMAND.SELECT_ALL
        Dim ds As DataSet = TaxDeclareReportDataAccess.GetAction(_functionName, Nothing)
        If (Not ds Is Nothing) Then
            ' Only the first table is read, and a Nothing dataset yields an empty list.
            For Each row In ds.Tables(0).Rows
                item = New TaxDeclareReportEntity(row)
                lst.Add(item)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TaxDeclareReportDataAccess.GetAction(_functionName, Nothing)

        If Not ds Is Nothing Then
            If (ds.Tables.Count > 0) Then
                ' When there is no dataset or table, the caller gets the new, empty, unnamed
                ' DataTable, never Nothing.
                dt = ds.Tables(0)
                dt.TableName = TAXDECLAREREPORT.TABLE_NAME
                Return dt
            End If
        End If
        Return dt
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        Dim item As TaxDeclareReportEntity
        Dim row As DataRow
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TaxDeclareReportDataAccess.GetAction(SQL_COMMAND.SELECT_ALL, Nothing)
        If (Not ds Is Nothing) Then
            For Each row In ds.Tables(0).Rows
                item = New TaxDeclareReportEntity(row)
                ' Hashtable.Add throws ArgumentException if two rows share an ID.
                lst.Add(item.ID, item)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetItemByKey(ByVal ID As Int32) As TaxDeclareReportEntity
        Ent = New TaxDeclareReportEntity
        Ent.ID = ID
        ' Ent only carries the ID to the data layer. The result is a new entity built from the
        ' first returned row, or Nothing when no row matches.
        Dim ds As DataSet = TaxDeclareReportDataAccess.GetAction(SQL_COMMAND.SELECT_BY_PK, Ent)
        If (Not ds Is Nothing = True) Then
            If (ds.Tables(0).Rows.Count > 0 = True) Then
                Return New TaxDeclareReportEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As TaxDeclareReportEntity) As Integer
        _functionName = SQL_COMMAND.INSERT
        TaxDeclareReportDataAccess.GetAction(_functionName, obj)
        ' Returns 1 whatever GetAction did, so a failure reaches the caller only as an exception
        ' from the data layer.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As TaxDeclareReportEntity) As Integer
        _functionName = SQL_COMMAND.UPDATE
        TaxDeclareReportDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As TaxDeclareReportEntity) As Integer
        _functionName = SQL_COMMAND.DELETE
        TaxDeclareReportDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As TaxDeclareReportEntity) As Integer
        _functionName = SQL_COMMAND.SAVE
        TaxDeclareReportDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function isExist(ByVal ID As Int32) As Boolean
        ' Loads every row through GetListHash just to test one key, so the cost grows with the
        ' table.
        If (GetListHash.ContainsKey(ID)) Then
            Return True
        End If
        Return False
    End Function
    Public Shared Function UpdateID(ByVal ID As Int32, ByVal newID As Int32) As Integer
        _functionName = TAXDECLAREREPORT.UPDATE_ID_BY_MONTH_YEAR
        Dim alParams As New ArrayList()
        alParams.Add(New SqlParamValueEntity(TAXDECLAREREPORT.PARAM_ID, ID))
        alParams.Add(New SqlParamValueEntity(TAXDECLAREREPORT.PARAM_NEWID, newID))

        TaxDeclareReportDataAccess.GetActionByAr(_functionName, alParams)
        Return 1
    End Function
End Class

' Provides shared access to tax rate rows, whose string ID is compared case-insensitively in
' GetListHash and isExist. GetItemByKey, by contrast, passes the ID to the data layer unchanged.
' Each method calls TaxRateDataAccess.GetAction with a command name and, for writes and key
' lookups, an entity. Every read reloads all rows.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports DataAccessTier
Imports EntityTier

Public Class TaxRateBus

    <ThreadStatic()> Private Shared Ent As TaxRateEntity
    <ThreadStatic()> Private Shared _functionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        Dim item As TaxRateEntity
        Dim row As DataRow

        _functionName = SQL_COMMAND.SELECT_ALL
        Dim ds As DataSet = TaxRateDataAccess.GetAction(_functionName, Nothing)
        If (Not ds Is Nothing) Then
            For Each row In ds.Tables(0).Rows
                item = New TaxRateEntity(row)
                lst.Add(item)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TaxRateDataAccess.GetAction(_functionName, Nothing)

        If Not ds Is Nothing Then
            If (ds.Tables.Count > 0) Then
                dt = ds.Tables(0)
                ' The table is renamed to TAXRATE.TABLE_NAME; otherwise the caller gets an empty
                ' DataTable, never Nothing.
                dt.TableName = TAXRATE.TABLE_NAME
                Return dt
            End If
        End If
        Return dt
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        Dim item As TaxRateEntity
        Dim row As DataRow
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TaxRateDataAccess.GetAction(SQL_COMMAND.SELECT_ALL, Nothing)
        If (Not ds Is Nothing) Then
            For Each row In ds.Tables(0).Rows
                item = New TaxRateEntity(row)
                ' Keys are upper-cased, so two rates whose IDs differ only in case collide, and
                ' Hashtable.Add throws ArgumentException.
                lst.Add(item.ID.ToUpper, item)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetItemByKey(ByVal ID As String) As TaxRateEntity
        Ent = New TaxRateEntity
        ' The ID goes to the primary-key select exactly as given, with no upper-casing.
        Ent.ID = ID
        Dim ds As DataSet = TaxRateDataAccess.GetAction(SQL_COMMAND.SELECT_BY_PK, Ent)
        If (Not ds Is Nothing = True) Then
            If (ds.Tables(0).Rows.Count > 0 = True) Then
                Return New TaxRateEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As TaxRateEntity) As Integer
        _functionName = SQL_COMMAND.INSERT
        TaxRateDataAccess.GetAction(_functionName, obj)
        ' Returns 1 regardless of the outcome, so errors reach the caller only as exceptions.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As TaxRateEntity) As Integer
        _functionName = SQL_COMMAND.UPDATE
        TaxRateDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As TaxRateEntity) As Integer
        _functionName = SQL_COMMAND.SAVE
        TaxRateDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As TaxRateEntity) As Integer
        _functionName = SQL_COMMAND.DELETE
        TaxRateDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Upper-casing the argument matches the GetListHash keys, so "abc" finds a row stored as
        ' "ABC". The whole table is loaded first, and a Nothing ID then throws
        ' NullReferenceException.
        If (GetListHash.ContainsKey(ID.ToUpper)) Then
            Return True
        End If
        Return False
    End Function

End Class

' Reads and writes control text entries through ControlTextDataAccess, keyed by Name. The list,
' hash and table readers index the DataSet directly without a Nothing check. GetItemByKey, by
' contrast, tests for a missing DataSet or an empty table and returns Nothing in that case.
Imports EntityTier
Imports DataAccessTier
Imports System
Imports System.Collections

Public Class ControlTextBus
    ''' <summary>
    ''' There is no initializer, so on every thread sql starts as Nothing until one of the methods
    ''' sets it.
    ''' </summary>
    <ThreadStatic()> Private Shared sql As String
    <ThreadStatic()> Private Shared keyItem As ControlTextEntity

    Public Shared Function GetListArr() As ArrayList
        sql = "ControlText_GetAll"
        Dim lst As New ArrayList
        Dim r As DataRow
        Dim ds As DataSet = ControlTextDataAccess.GetAction(sql, Nothing)
        ' The DataSet must be non-null and hold at least one table; a Nothing result makes this
        ' loop throw NullReferenceException.
        For Each r In ds.Tables(0).Rows
            Dim en As New ControlTextEntity(r)
            lst.Add(en)
        Next
        Return lst
    End Function
    Public Shared Function GetListHash() As Hashtable
        sql = "ControlText_GetAll"
        Dim r As DataRow
        Dim ds As DataSet
        Dim ha As New Hashtable
        ds = ControlTextDataAccess.GetAction(sql, Nothing)
        For Each r In ds.Tables(0).Rows
            Dim en As New ControlTextEntity(r)
            ' Names are upper-cased so lookups ignore case. Two names equal apart from case make
            ' Hashtable.Add throw ArgumentException.
            ha.Add(en.Name.ToUpper, en)
        Next
        Return ha
    End Function
    Public Shared Function GetListTable() As DataTable
        sql = "ControlText_GetAll"
        Dim ds As DataSet
        Dim tblResult As New DataTable
        ds = ControlTextDataAccess.GetAction(sql, Nothing)
        ' With no table, the unnamed DataTable created above is returned, so both paths return
        ' tblResult.
        If ds.Tables.Count > 0 Then
            tblResult = ds.Tables(0)
            tblResult.TableName = "Thuế suất GTGT"
            Return tblResult
        End If
        Return tblResult
    End Function
    Public Shared Function GetItemByKey(ByVal name As String) As ControlTextEntity
        keyItem = New ControlTextEntity()
        keyItem.Name = name
        Dim ds As DataSet = ControlTextDataAccess.GetAction("[ControlText_GetByKey]", keyItem)
        ' Returns the first matching row's entity, or Nothing when there is no DataSet or no row.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ControlTextEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As ControlTextEntity) As Integer
        sql = "[ControlText_Insert]"
        ' Returns 1 once GetAction completes; its DataSet is discarded.
        ControlTextDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As ControlTextEntity) As Integer
        sql = "[ControlText_Update]"
        ControlTextDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As ControlTextEntity) As Integer
        sql = "[ControlText_Delete]"
        ControlTextDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As ControlTextEntity) As Integer
        sql = "[ControlText_Save]"
        ControlTextDataAccess.GetAction(sql, obj)
        Return 1
    End Function

End Class

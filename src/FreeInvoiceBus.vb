' Reads free invoice records through stored procedures: as a whole list, by date range, by month
' and year, by active status and by ID. It also runs the add, update, save, delete and
' status-update procedures. Filtered reads build an ArrayList of SqlParamValueEntity and call
' GetActionByAr, while whole-list, key and write calls pass an entity or Nothing to GetAction.
' isExist reuses GetListHash, and UpdateStatus builds its own two-field entity instead of taking
' one from the caller.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class FreeInvoiceBus
    ''' <summary>
    ''' Carrier entity for GetItemByKey and UpdateStatus, reassigned on each call and held per
    ''' thread.
    ''' </summary>
    <ThreadStatic()> Private Shared _objFreeInvoiceEntity As FreeInvoiceEntity
    <ThreadStatic()> Private Shared _sql_cmd As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_FreeInvoice_List"
        Dim DS As DataSet = FreeInvoiceDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFreeInvoiceEntity = New FreeInvoiceEntity(row)
                lst.Add(objFreeInvoiceEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _sql_cmd = "pr_Ass_FreeInvoice_List"
        Dim DS As DataSet = FreeInvoiceDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            dt = DS.Tables(0)
            dt.TableName = "FreeInvoice"
            Return dt
        Else
            Return dt
        End If
    End Function

    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim dt As New DataTable
        _sql_cmd = "pr_Ass_FreeInvoice_ListInTimePeriod"
        Dim p As New ArrayList
        ' Both bounds go in as Date values. This method applies no filtering itself, so whether
        ' the range is inclusive is left to the procedure.
        p.Add(New SqlParamValueEntity("@fromDate", fromDate))
        p.Add(New SqlParamValueEntity("@toDate", toDate))
        Dim DS As DataSet = FreeInvoiceDataAccess.GetActionByAr(_sql_cmd, p)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            dt = DS.Tables(0)
            ' Renamed the same way as in GetListTable, so both methods return a table called
            ' FreeInvoice.
            dt.TableName = "FreeInvoice"
            Return dt
        Else
            Return dt
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        _sql_cmd = "pr_Ass_FreeInvoice_List"
        Dim DS As DataSet = FreeInvoiceDataAccess.GetAction("pr_Ass_FreeInvoice_List", Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFreeInvoiceEntity = New FreeInvoiceEntity(row)
                ' Keys are invoice IDs. A repeated ID makes Hashtable.Add throw, and that
                ' exception also comes out of isExist.
                lst.Add(objFreeInvoiceEntity.ID, objFreeInvoiceEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer) As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_FreeInvoice_ListByMonth_Year"
        Dim p As New ArrayList
        ' Both values are sent as the named parameters @month and @year, and each returned row
        ' becomes a FreeInvoiceEntity.
        p.Add(New SqlParamValueEntity("@month", month))
        p.Add(New SqlParamValueEntity("@year", year))
        Dim DS As DataSet = FreeInvoiceDataAccess.GetActionByAr(_sql_cmd, p)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFreeInvoiceEntity = New FreeInvoiceEntity(row)
                lst.Add(objFreeInvoiceEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function ListTableByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        Dim dt As New DataTable
        _sql_cmd = "pr_Ass_FreeInvoice_ListByMonth_Year"
        Dim p As New ArrayList
        p.Add(New SqlParamValueEntity("@month", month))
        p.Add(New SqlParamValueEntity("@year", year))

        Dim DS As DataSet = FreeInvoiceDataAccess.GetActionByAr(_sql_cmd, p)
        ' Returns the first table under whatever name the DataSet gave it, without renaming it.
        ' With no DataSet, the fresh empty dt is returned.
        If Not DS Is Nothing Then
            Return DS.Tables(0)
        End If
        Return dt
    End Function

    Public Shared Function SearchByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        Dim dt As New DataTable
        ' Same parameters and return path as ListTableByMonth_Year; only the procedure differs.
        _sql_cmd = "pr_Ass_FreeInvoice_SearchByMonth_Year"
        Dim p As New ArrayList
        p.Add(New SqlParamValueEntity("@month", month))
        p.Add(New SqlParamValueEntity("@year", year))

        Dim DS As DataSet = FreeInvoiceDataAccess.GetActionByAr(_sql_cmd, p)
        If Not DS Is Nothing Then
            Return DS.Tables(0)
        End If
        Return dt
    End Function

    Public Shared Function ListActive() As DataTable
        Dim lst As New ArrayList
        ' Returns the first table of the ListActive procedure, or a new empty DataTable when no
        ' DataSet or table comes back.
        _sql_cmd = "pr_Ass_FreeInvoice_ListActive"
        Dim DS As DataSet = FreeInvoiceDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            Return DS.Tables(0)
        Else
            Return New DataTable
        End If
    End Function


    Public Shared Function GetItemByKey(ByVal ID As String) As FreeInvoiceEntity
        _objFreeInvoiceEntity = New FreeInvoiceEntity()
        ' ID is a String, and no trimming or case change is applied before the lookup.
        _objFreeInvoiceEntity.ID = ID
        Dim DS As DataSet = FreeInvoiceDataAccess.GetAction("pr_Ass_FreeInvoice_SelectByPK", _objFreeInvoiceEntity)
        If Not DS Is Nothing AndAlso DS.Tables(0).Rows.Count > 0 Then
            Return New FreeInvoiceEntity(DS.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As FreeInvoiceEntity) As Integer
        _sql_cmd = "pr_Ass_FreeInvoice_Add"
        FreeInvoiceDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As FreeInvoiceEntity) As Integer
        _sql_cmd = "pr_Ass_FreeInvoice_Update"
        FreeInvoiceDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As FreeInvoiceEntity) As Integer
        _sql_cmd = "pr_Ass_FreeInvoice_Save"
        FreeInvoiceDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As FreeInvoiceEntity) As Integer
        _sql_cmd = "pr_Ass_FreeInvoice_Delete"
        FreeInvoiceDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Status is typed Object and copied straight onto the entity, so its type is whatever the
    ''' caller passes. Only ID and Status are set before the call, and 1 is returned regardless of
    ''' the outcome.
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        _sql_cmd = "pr_Ass_FreeInvoice_UpdateStatus"
        _objFreeInvoiceEntity = New FreeInvoiceEntity()
        _objFreeInvoiceEntity.ID = ID
        _objFreeInvoiceEntity.Status = Status
        FreeInvoiceDataAccess.GetAction(_sql_cmd, _objFreeInvoiceEntity)
        Return 1
    End Function

    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim found As Boolean = False
        ' Loads every invoice into a hashtable to test a single ID. The match is exact and
        ' case-sensitive, as with the string keys in FixedAssetBus.
        Dim ht As Hashtable = GetListHash()
        If ht.ContainsKey(ID) Then
            found = True
        End If
        Return found
    End Function
End Class

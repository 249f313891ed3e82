' Maps financial interpretation data between stored procedures and callers as lists, hashtables,
' DataTables or single entities. Each method names a procedure and passes it either an entity
' (through GetAction) or a list of SqlParamValueEntity parameters (through GetActionByAr). It then
' turns the first table of the returned DataSet into its result. The thread-static fields are the
' only shared state, and each method that reads one assigns it earlier in the same call, so no
' method relies on another having run first. Write methods return 1 and pass nothing from the
' DataSet back.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
''' <summary>
''' Business wrapper over the financial interpretation stored procedures. Every member is Shared;
''' the procedure name and key entity fields are one per thread and each method sets them
''' just before the call that uses them.
''' </summary>
Public Class FinancialInterpretationBus
    ''' <summary>
    ''' Holds the key-only entity built by GetItemByKey. It stays set on the calling thread after
    ''' the call returns, but no method reads a value left there by an earlier call.
    ''' </summary>
    <ThreadStatic()> Private Shared _objFinancialInterpretationEntity As FinancialInterpretationEntity
    ''' <summary>
    ''' ThreadStatic means this initializer runs only on the thread that first touches the class, so
    ''' on other threads the field starts as Nothing. Every method that reads it assigns it first,
    ''' so that starting value is never used.
    ''' </summary>
    <ThreadStatic()> Private Shared _sql_cmd As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_FinancialInterpretation_List"
        ' A Nothing DataSet leaves lst empty, so callers get an empty ArrayList rather than
        ' Nothing. Only the first table is read.
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFinancialInterpretationEntity = New FinancialInterpretationEntity(row)
                lst.Add(objFinancialInterpretationEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        _sql_cmd = "pr_Ass_FinancialInterpretation_List"
        ' The procedure name is passed as a literal rather than through _sql_cmd, though both hold
        ' the same text. Keys are entity IDs, and Hashtable.Add throws ArgumentException if two
        ' rows share an ID.
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetAction("pr_Ass_FinancialInterpretation_List", Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objFinancialInterpretationEntity = New FinancialInterpretationEntity(row)
                lst.Add(objFinancialInterpretationEntity.ID, objFinancialInterpretationEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _sql_cmd = "pr_Ass_FinancialInterpretation_List"
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            dt = DS.Tables(0)
            ' Renames the DataSet's own first table, not a copy, so the returned table carries the
            ' name FinancialInterpretation.
            dt.TableName = "FinancialInterpretation"
            Return dt
        Else
            Return New DataTable
        End If
    End Function

    Public Shared Function GetItemByKey(ByVal ID As Integer) As FinancialInterpretationEntity
        ' Only ID is set, so the rest of the entity stays at its defaults when it goes to
        ' GetAction as the key.
        _objFinancialInterpretationEntity = New FinancialInterpretationEntity()
        _objFinancialInterpretationEntity.ID = ID
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetAction("pr_Ass_FinancialInterpretation_SelectByPK", _objFinancialInterpretationEntity)
        ' No matching row yields Nothing, so callers must test the result before use.
        If Not DS Is Nothing AndAlso DS.Tables(0).Rows.Count > 0 Then
            Return New FinancialInterpretationEntity(DS.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As FinancialInterpretationEntity) As Integer
        _sql_cmd = "pr_Ass_FinancialInterpretation_Add"
        FinancialInterpretationDataAccess.GetAction(_sql_cmd, obj)
        ' Returns 1 whatever the procedure did, and the DataSet from GetAction is discarded, so
        ' the value says nothing about rows affected.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As FinancialInterpretationEntity) As Integer
        _sql_cmd = "pr_Ass_FinancialInterpretation_Update"
        FinancialInterpretationDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As FinancialInterpretationEntity) As Integer
        _sql_cmd = "pr_Ass_FinancialInterpretation_Save"
        FinancialInterpretationDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As FinancialInterpretationEntity) As Integer
        _sql_cmd = "pr_Ass_FinancialInterpretation_Delete"
        FinancialInterpretationDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

#Region "Report"

    Public Shared Function GetListForCommonInfo() As DataTable
        _sql_cmd = "pr_Ass_FinancialInterpretation_ForCommonInfo"
        Dim dt As New DataTable
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            Return DS.Tables(0)
        Else
            Return New DataTable
        End If
    End Function

    Public Shared Function GetListForCommonInfo_Year(ByVal year As Integer) As DataTable
        _sql_cmd = "pr_Ass_FinancialInterpretation_ForCommonInfo_Year"
        Dim p As New ArrayList
        ' The list pairs each procedure parameter name with its value; here it has a single entry,
        ' @year.
        p.Add(New SqlParamValueEntity("@year", year))
        Dim dt As New DataTable
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetActionByAr(_sql_cmd, p)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            Return DS.Tables(0)
        Else
            Return New DataTable
        End If
    End Function

    Public Shared Function GetListByGroup(ByVal group As Integer) As DataTable
        _sql_cmd = "pr_Ass_FinancialInterpretation_SelectByGroup"
        Dim p As New ArrayList
        ' Same shape as GetListForCommonInfo_Year but keyed by @group. GetListByGroupNoHeader
        ' below differs only in the procedure it names.
        p.Add(New SqlParamValueEntity("@group", group))
        Dim dt As New DataTable
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetActionByAr(_sql_cmd, p)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            Return DS.Tables(0)
        Else
            Return New DataTable
        End If
    End Function
    Public Shared Function GetListByGroupNoHeader(ByVal group As Integer) As DataTable
        _sql_cmd = "pr_Ass_FinancialInterpretation_SelectByGroupNoHeader"
        Dim p As New ArrayList
        p.Add(New SqlParamValueEntity("@group", group))
        Dim dt As New DataTable
        Dim DS As DataSet = FinancialInterpretationDataAccess.GetActionByAr(_sql_cmd, p)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            Return DS.Tables(0)
        Else
            Return New DataTable
        End If
    End Function
#End Region
End Class

' Business layer for balance rows identified by FAID together with a year. The list, table, lookup
' and write methods follow the same action-name pattern against FA_balanceDataAccess. Three query
' methods pass a month and year, and for two of them a FAID, as named parameters and read back one
' number. The hashtable key joins FAID and year as text, so GetListHash and isExist must build it
' the same way.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class FA_balanceBus
    ''' <summary>
    ''' Per-thread scratch entity that GetItemByKey fills with FAID and year before each lookup.
    ''' </summary>
    <ThreadStatic()> Private Shared objEntity As FA_balanceEntity
    <ThreadStatic()> Private Shared strAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim arr As ArrayList = New ArrayList
        strAction = "getAll"
        Dim ds As DataSet
        ds = FA_balanceDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As FA_balanceEntity
            For Each rw In ds.Tables(0).Rows
                it = New FA_balanceEntity(rw)
                arr.Add(it)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim d As New DataTable
        strAction = "getAll"
        Dim ds As DataSet
        ds = FA_balanceDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            d = ds.Tables(0)
            d.TableName = "FA_balance"
            Return d
        End If
        Return d
    End Function


    Public Shared Function GetListHash() As Hashtable
        Dim h As New Hashtable
        strAction = "getAll"
        Dim ds As DataSet
        ds = FA_balanceDataAccess.GetAction("getAll", Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As FA_balanceEntity
            For Each rw In ds.Tables(0).Rows
                it = New FA_balanceEntity(rw)
                ' The key is FAID followed directly by the year digits, with no separator: FAID
                ' "A1" and year 2021 give "A12021"; a repeated pair makes Add throw.
                h.Add(it.FAID + it.Year.ToString, it)
            Next
        End If
        Return h
    End Function

    ''' <summary>
    ''' Sends both key parts on the scratch entity; returns Nothing if there is no DataSet or no
    ''' row, else an entity from the first row.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal FAID As String, ByVal year As Integer) As FA_balanceEntity
        objEntity = New FA_balanceEntity

        objEntity.FAID = FAID
        objEntity.Year = year
        Dim ds As DataSet
        ds = FA_balanceDataAccess.GetAction("getItemByKey", objEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New FA_balanceEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The write methods return 1 whatever the data access call did.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As FA_balanceEntity) As Integer
        strAction = "addnew"
        FA_balanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As FA_balanceEntity) As Integer
        strAction = "update"
        FA_balanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As FA_balanceEntity) As Integer
        strAction = "save"
        FA_balanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As FA_balanceEntity) As Integer
        strAction = "deleteEntity"
        FA_balanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Rebuilds the FAID-plus-year key with &amp; exactly as GetListHash does, and loads every row
    ''' on each call.
    ''' </summary>
    Public Shared Function isExist(ByVal FAID As String, ByVal year As Integer) As Boolean
        If GetListHash().ContainsKey(FAID & year.ToString) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Converts the first cell of the first result row to Double; a Nothing DataSet or an empty
    ''' first table gives 0.
    ''' </summary>
    Public Shared Function GetApportionValueByMonth_Year(ByVal FAID As String, ByVal month As Integer, ByVal year As Integer) As Double
        strAction = "getApportionValueByMonth_Year"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@FAID", FAID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = FA_balanceDataAccess.GetActionByAr(strAction, arr)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return CType(ds.Tables(0).Rows(0)(0), Double)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same parameters and result handling as GetApportionValueByMonth_Year, with the
    ''' getProgressiveAppValueByMonth_Year action.
    ''' </summary>
    Public Shared Function GetProgressiveAppValueByMonth_Year(ByVal FAID As String, ByVal month As Integer, ByVal year As Integer) As Double
        strAction = "getProgressiveAppValueByMonth_Year"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@FAID", FAID))
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = FA_balanceDataAccess.GetActionByAr(strAction, arr)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return CType(ds.Tables(0).Rows(0)(0), Double)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Only month and year are sent, so this code does not narrow the figure to one FAID; an empty
    ''' result gives 0.
    ''' </summary>
    Public Shared Function GetTotalAppValueByMonth_Year(ByVal month As Integer, ByVal year As Integer) As Double
        strAction = "getTotalAppValueByMonth_Year"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet = FA_balanceDataAccess.GetActionByAr(strAction, arr)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return CType(ds.Tables(0).Rows(0)(0), Double)
        Else
            Return 0
        End If
    End Function
End Class

' Business layer for FA_depEntries rows, reached through FA_depEntriesDataAccess by action name.
' Besides the usual operations, it lists or deletes all rows for one month and year and reads the
' largest ID. Whole-table reads become a list, a renamed table or a hashtable keyed by ID, month
' and year. isExist depends on that hashtable and its key format. The month-year methods send
' @month and @year as named parameters through GetActionByAr.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class FA_depEntriesBus
    ''' <summary>
    ''' Per-thread scratch entity; GetItemByKey sets only its ID before each lookup.
    ''' </summary>
    <ThreadStatic()> Private Shared objEntity As FA_depEntriesEntity
    <ThreadStatic()> Private Shared strAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim arr As ArrayList = New ArrayList
        strAction = "getAll"
        Dim ds As DataSet
        ds = FA_depEntriesDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As FA_depEntriesEntity
            For Each rw In ds.Tables(0).Rows
                it = New FA_depEntriesEntity(rw)
                arr.Add(it)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim d As New DataTable
        strAction = "getAll"
        Dim ds As DataSet
        ds = FA_depEntriesDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            d = ds.Tables(0)
            d.TableName = "FA_depEntries"
            Return d
        End If
        Return d
    End Function


    Public Shared Function GetListHash() As Hashtable
        Dim h As New Hashtable
        strAction = "getAll"
        Dim ds As DataSet
        ds = FA_depEntriesDataAccess.GetAction("getAll", Nothing)
        If Not ds Is Nothing Then
            Dim rw As DataRow
            Dim it As FA_depEntriesEntity
            For Each rw In ds.Tables(0).Rows
                it = New FA_depEntriesEntity(rw)
                ' The key is ID, month and year joined as text, a tab between each. For example, ID
                ' 7, month 3 and year 2021 give "7<tab>3<tab>2021". isExist must build the key the
                ' same way.
                h.Add(it.ID.ToString + vbTab + it.Month.ToString + vbTab + it.Year.ToString, it)
            Next
        End If
        Return h
    End Function

    ''' <summary>
    ''' The lookup sends just the ID, converted with CStr, so 42 goes as "42"; with no DataSet or no
    ''' row the result is Nothing.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As Integer, ByVal month As Integer, ByVal year As Integer) As FA_depEntriesEntity
        objEntity = New FA_depEntriesEntity

        objEntity.ID = CStr(ID)
        Dim ds As DataSet
        ds = FA_depEntriesDataAccess.GetAction("getItemByKey", objEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New FA_depEntriesEntity(ds.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The write methods return 1 whatever the data access call did.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As FA_depEntriesEntity) As Integer
        strAction = "addnew"
        FA_depEntriesDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As FA_depEntriesEntity) As Integer
        strAction = "update"
        FA_depEntriesDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As FA_depEntriesEntity) As Integer
        strAction = "save"
        FA_depEntriesDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As FA_depEntriesEntity) As Integer
        strAction = "deleteEntity"
        FA_depEntriesDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Rebuilds the tab-joined key exactly as GetListHash does, and reads every row on each call.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As Integer, ByVal month As Integer, ByVal year As Integer) As Boolean
        If GetListHash().ContainsKey(ID.ToString & vbTab & month.ToString & vbTab & year.ToString) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row as Integer, or -1 when the data access returns
    ''' Nothing, so -1 means no result rather than an ID.
    ''' </summary>
    Public Shared Function GetMaxID() As Integer
        strAction = "getMaxID"
        Dim ds As DataSet = FA_depEntriesDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            Return CType(ds.Tables(0).Rows(0)(0), Integer)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the first table for that month and year, or a new empty DataTable when nothing comes
    ''' back; unlike GetListTable, it keeps the table's own name.
    ''' </summary>
    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        strAction = "listByMonth_Year"
        Dim d As New DataTable
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds = FA_depEntriesDataAccess.GetActionByAr(strAction, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return d
    End Function
    ''' <summary>
    ''' Runs the delete action for the given month and year and returns 1 whatever happened, so
    ''' callers cannot tell how many rows were removed.
    ''' </summary>
    Public Shared Function DeleteByMonth_Year(ByVal month As Integer, ByVal year As Integer) As Integer
        strAction = "deleteByMonth_Year"
        Dim d As New DataTable
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@month", month))
        arr.Add(New SqlParamValueEntity("@year", year))
        Dim ds = FA_depEntriesDataAccess.GetActionByAr(strAction, arr)
        Return 1
    End Function
End Class

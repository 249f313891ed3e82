' Reads and writes payroll records by running named procedures through PayrollDataAccess. The
' generic list, key lookup and write methods pass an entity or Nothing to GetAction. The month,
' year and salary-type methods build an ArrayList of named SqlParamValueEntity values, including
' the caller's userID, for GetActionByAr. Tables returned to callers are renamed "Payroll", so a
' pending list and an existing list look alike by name. Write methods return 1 regardless of
' outcome, and the ThreadStatic fields are the only shared state.
Imports EntityTier
Imports DataAccessTier

Public Class PayrollBus

    ''' <summary>
    ''' Per-thread copies: the String.Empty initializer runs on one thread only, so on other threads
    ''' sqlCommand starts as Nothing until a method sets it.
    ''' </summary>
    <ThreadStatic()> Private Shared sqlCommand As String = String.Empty
    ''' <summary>
    ''' Holds the lookup entity from GetItemByKey or GetItemByEmployeeID_month_year; parameters
    ''' named obj hide it in the write methods.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As PayrollEntity

#Region "ListAsArrayList"
    ''' <summary>
    ''' One PayrollEntity per row of the first table, or an empty list when GetAction returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim objs As New ArrayList
        sqlCommand = "Payroll_GetList"
        Dim objDs As DataSet = Nothing
        objDs = PayrollDataAccess.GetAction(sqlCommand, Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                Dim obj As PayrollEntity = New PayrollEntity(dr)
                objs.Add(obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "ListAsDatatable"
    ''' <summary>
    ''' First table renamed "Payroll", or a new empty DataTable when there is no DataSet or no
    ''' table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim objs As New DataTable
        sqlCommand = "Payroll_GetList"
        Dim ds As DataSet = Nothing
        ds = PayrollDataAccess.GetAction(sqlCommand, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "Payroll"
                Return objs
            End If
        End If
        Return objs
    End Function
#End Region

#Region "GetListAsHashtable"
    'lay danh sách các PayrollEntity
    'day vào hashtable
    Public Shared Function GetListHash() As Hashtable
        Dim objs As New Hashtable
        sqlCommand = "Payroll_GetList"
        Dim objDs As DataSet = Nothing
        objDs = PayrollDataAccess.GetAction("Payroll_GetList", Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                Dim obj As PayrollEntity = New PayrollEntity(dr)
                ' A repeated or Nothing ID makes Hashtable.Add throw, so no partial table is
                ' returned.
                objs.Add(obj.ID, obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "GetItemByKey"
    'lay doi tuong PayrollEntity theo key
    Public Shared Function GetItemByKey(ByVal ID As String) As PayrollEntity
        ' Returns a new entity from the first row, or Nothing when the first table has no rows.
        obj = New PayrollEntity()
        obj.ID = ID
        Dim ds As DataSet = PayrollDataAccess.GetAction("Payroll_GetByKey", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New PayrollEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "AddNew"
    ''' <summary>
    ''' Passes the caller's entity to Payroll_AddNew and ignores the result. The 1 says nothing
    ''' about rows affected, and exceptions from GetAction reach the caller. Update, Save and Delete
    ''' follow the same shape.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As PayrollEntity) As Integer
        sqlCommand = "Payroll_AddNew"
        PayrollDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Update"
    Public Shared Function Update(ByVal obj As PayrollEntity) As Integer
        sqlCommand = "Payroll_Update"
        PayrollDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Save"
    Public Shared Function Save(ByVal obj As PayrollEntity) As Integer
        sqlCommand = "Payroll_Save"
        PayrollDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region


#Region "Delete"
    Public Shared Function Delete(ByVal obj As PayrollEntity) As Integer
        sqlCommand = "Payroll_Delete"
        PayrollDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

    'update status
    Public Shared Function UpdateStatusByMonth_Year_SalaryTypeID(ByVal month As Integer, ByVal year As Integer, ByVal salaryTypeID As Integer, ByVal status As Integer, ByVal userID As String) As Integer
        ' Sends five named values, Month, Year, SalaryTypeID, Status and userID, so the status
        ' change covers whatever rows the procedure selects for that period and salary type. It
        ' returns 1 whatever happened.
        sqlCommand = "Payroll_UpdateStatusByMonth_Year_SalaryTypeID"
        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("Month", month))
        coll.Add(New SqlParamValueEntity("Year", year))
        coll.Add(New SqlParamValueEntity("SalaryTypeID", salaryTypeID))
        coll.Add(New SqlParamValueEntity("Status", status))
        coll.Add(New SqlParamValueEntity("userID", userID))
        PayrollDataAccess.GetActionByAr(sqlCommand, coll)
        Return 1
    End Function

    'liat ke bang luong theo thang nam, khoang thoi gian
    Public Shared Function ListByMonth_Year_SalaryTypeID(ByVal month As Integer, ByVal year As Integer, ByVal salaryTypeID As Integer, ByVal userID As String) As DataTable
        Dim objs As New DataTable

        ' Same four named values as ListNewPayroll. For example, month 3, year 2020 and
        ' salaryTypeID 1 go out as Month=3, Year=2020 and SalaryTypeID=1 together with userID.
        sqlCommand = "Payroll_ListByMonth_Year_SalaryTypeID"

        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("Month", month))
        coll.Add(New SqlParamValueEntity("Year", year))
        coll.Add(New SqlParamValueEntity("SalaryTypeID", salaryTypeID))
        coll.Add(New SqlParamValueEntity("userID", userID))

        Dim ds As DataSet
        ds = PayrollDataAccess.GetActionByAr(sqlCommand, coll)

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "Payroll"
                Return objs
            End If
        End If

        ' With no DataSet or no table, the caller gets an empty DataTable rather than Nothing.
        Return objs
    End Function

    'lay ra 1 so dong
    'voi cac employee chua co ban ghi trong payroll
    Public Shared Function ListNewPayroll(ByVal month As Integer, ByVal year As Integer, ByVal salaryTypeID As Integer, ByVal userID As String) As DataTable
        Dim objs As New DataTable

        ' A different procedure from ListByMonth_Year_SalaryTypeID but the same parameters and the
        ' same "Payroll" table name, so callers must track which of the two they asked for.
        sqlCommand = "Payroll_NewListByMonth_Year_SalaryTypeID"

        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("Month", month))
        coll.Add(New SqlParamValueEntity("Year", year))
        coll.Add(New SqlParamValueEntity("SalaryTypeID", salaryTypeID))
        coll.Add(New SqlParamValueEntity("userID", userID))

        Dim ds As DataSet
        ds = PayrollDataAccess.GetActionByAr(sqlCommand, coll)

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "Payroll"
                Return objs
            End If
        End If

        Return objs
    End Function

    'Update
    Public Shared Function UpdateForEmployee(ByVal obj As PayrollEntity) As Integer
        ' Runs Payroll_UpdateFromEmployee with the caller's entity and returns 1 whatever
        ' happened.
        sqlCommand = "Payroll_UpdateFromEmployee"
        PayrollDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Fills EmployeeID, Month and Year on the thread-static entity. It returns the first matching
    ''' row as a new entity, or Nothing when there is none.
    ''' </summary>
    Public Shared Function GetItemByEmployeeID_month_year(ByVal employeeID As String, ByVal month As Integer, ByVal year As Integer) As PayrollEntity
        sqlCommand = "Payroll_GetByEmployeeID_month_year"
        obj = New PayrollEntity()
        obj.EmployeeID = employeeID
        obj.Month = month
        obj.Year = year
        ' The literal is the same name just stored in sqlCommand, so the two must change together.
        Dim ds As DataSet = PayrollDataAccess.GetAction("Payroll_GetByEmployeeID_month_year", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New PayrollEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
End Class

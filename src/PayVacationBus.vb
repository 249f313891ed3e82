' Wraps the pay-vacation data access calls in shared functions. Read functions turn result rows
' into PayVacationEntity objects, a DataTable or a Hashtable, and write functions send an entity
' or a named parameter list to a write statement. Each function picks one SQL constant and hands
' it to PayVacationDataAccess together with either an entity or a list of SqlParamValueEntity,
' then shapes what comes back. The statement and probe entity live in thread-static fields, so
' concurrent threads never see each other's values. No call order between functions is required.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier

Public Class PayVacationBus
    ''' <summary>
    ''' One of each per thread. Each method overwrites _pobj or _sql, so they only ever hold
    ''' the thread's latest request's values.
    ''' </summary>
    <ThreadStatic()> Private Shared _pobj As PayVacationEntity
    ''' <summary>
    ''' The String.Empty initializer runs only on the thread that first initializes the class; on
    ''' other threads _sql starts as Nothing, and no function reads it before assigning it.
    ''' </summary>
    <ThreadStatic()> Private Shared _sql As String = String.Empty
#Region "Standard Function"

    Public Shared Function GetListArr() As ArrayList
        Dim listobj As New ArrayList
        _sql = SQL_PayVacation_GET
        Dim dsResult As DataSet = PayVacationDataAccess.GetAction(_sql, Nothing)
        If Not dsResult Is Nothing Then
            ' A non-null DataSet must carry at least one table, or Tables(0) throws; zero rows
            ' simply yield an empty list.
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New PayVacationEntity(dr)
                listobj.Add(obj)
            Next
        End If
        Return listobj
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        _sql = SQL_PayVacation_GET
        Dim ds As DataSet = PayVacationDataAccess.GetAction(_sql, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            ' Names the returned table TN_PayVacation whatever the data tier called it; the empty
            ' fallback table gets no such name.
            table.TableName = TN_PayVacation
            Return table
        End If
        Return table
    End Function


    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        _sql = SQL_PayVacation_GET
        Dim dsResult As DataSet = PayVacationDataAccess.GetAction(SQL_PayVacation_GET, Nothing)
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                Dim obj As New PayVacationEntity(dr)
                ' Keyed by ID. Rows with IDs "A" and "B" give two entries, but a second row with
                ' "A" makes Hashtable.Add throw, so the query must return unique IDs.
                hash.Add(obj.ID, obj)
            Next
        End If
        Return hash
    End Function

    Public Shared Function GetItemByKey(ByVal ID As String) As PayVacationEntity
        ' Only ID is set on this probe entity; it serves purely as the parameter source for the
        ' by-key query.
        _pobj = New PayVacationEntity
        _pobj.ID = ID
        Dim ds As DataSet = PayVacationDataAccess.GetAction(SQL_PayVacation_GET_ByKey, _pobj)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            ' Only the first row is used; no DataSet or zero rows gives Nothing.
            Return New PayVacationEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As PayVacationEntity) As Integer
        _sql = SQL_PayVacation_INS
        PayVacationDataAccess.GetAction(_sql, obj)
        ' Returns 1 whatever the statement did; the DataSet from GetAction is discarded, so no
        ' affected-row count reaches the caller.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As PayVacationEntity) As Integer
        _sql = SQL_PayVacation_UPD
        PayVacationDataAccess.GetAction(_sql, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As PayVacationEntity) As Integer
        _sql = SQL_PayVacation_SAV
        PayVacationDataAccess.GetAction(_sql, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As PayVacationEntity) As Integer
        _sql = SQL_PayVacation_DEL
        PayVacationDataAccess.GetAction(_sql, obj)
        Return 1
    End Function


#End Region


    Public Shared Function UpdateStatusByYear_SalaryTypeID(ByVal year As Integer, ByVal salaryTypeID As Integer, ByVal status As Integer) As Integer
        _sql = SQL_PayVacation_UPD_Status_ByYear_SalaryTypeID
        Dim _arr As New ArrayList()
        ' Values go by name through GetActionByAr rather than through entity properties, so these
        ' names must match the parameters in the SQL constant.
        _arr.Add(New SqlParamValueEntity("@Year", year))
        _arr.Add(New SqlParamValueEntity("@SalaryTypeID", salaryTypeID))
        _arr.Add(New SqlParamValueEntity("@Status", status))
        PayVacationDataAccess.GetActionByAr(_sql, _arr)
        Return 1
    End Function


    Public Shared Function ListByYear_SalaryTypeID(ByVal year As Integer, ByVal salaryTypeID As Integer) As DataTable
        Dim table As New DataTable
        _sql = SQL_PayVacation_List_ByYear_SalaryTypeID
        Dim _arr As New ArrayList()
        _arr.Add(New SqlParamValueEntity("@Year", year))
        _arr.Add(New SqlParamValueEntity("@SalaryTypeID", salaryTypeID))
        Dim ds As DataSet = PayVacationDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = TN_PayVacation
            Return table
        End If
        Return table

    End Function

    ''' <summary>
    ''' Same request shape as ListByYear_SalaryTypeID but with its own statement; both rename a
    ''' returned table to TN_PayVacation and give an empty table when nothing comes back.
    ''' </summary>
    Public Shared Function ListNewPayVacation(ByVal year As Integer, ByVal salaryTypeID As Integer) As DataTable
        Dim table As New DataTable
        _sql = SQL_PayVacation_List_NewPayVacation
        Dim _arr As New ArrayList()
        _arr.Add(New SqlParamValueEntity("@Year", year))
        _arr.Add(New SqlParamValueEntity("@SalaryTypeID", salaryTypeID))
        Dim ds As DataSet = PayVacationDataAccess.GetActionByAr(_sql, _arr)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = TN_PayVacation
            Return table
        End If
        Return table

    End Function

    Public Shared Function UpdateForEmployee(ByVal obj As PayVacationEntity) As Integer
        _sql = SQL_PayVacation_UPD_ForEmployee
        PayVacationDataAccess.GetAction(_sql, obj)
        Return 1
    End Function

    Public Shared Function GetItemByEmployeeID_year(ByVal employeeID As String, ByVal year As Integer) As PayVacationEntity
        _sql = SQL_Get_PayVacation_ByEmployeeID_Year
        ' The probe carries only EmployeeID and Year; as in GetItemByKey, the first matching row
        ' wins and no match gives Nothing.
        _pobj = New PayVacationEntity
        _pobj.EmployeeID = employeeID
        _pobj.Year = year
        Dim ds As DataSet = PayVacationDataAccess.GetAction(_sql, _pobj)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New PayVacationEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

End Class

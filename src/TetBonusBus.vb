' Wraps Tet bonus rows in shared methods over TetBonusDataAccess. Generic reads and writes follow
' the same pattern as the other business classes. The year/salary-type queries and the status
' update pass a SqlParamValueEntity list to GetActionByAr. Per-employee operations send an entity
' with a named command to GetAction. Table reads return a DataTable that is empty when the data
' layer gives nothing, and entity lookups return Nothing when no row matches.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports DataAccessTier
Imports EntityTier

Public Class TetBonusBus

    <ThreadStatic()> Private Shared Ent As TetBonusEntity
    ''' <summary>
    ''' Because this field is ThreadStatic, each thread keeps its own command name, which starts as
    ''' Nothing on every thread other than the one that initialized the class.
    ''' </summary>
    <ThreadStatic()> Private Shared _functionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        Dim item As TetBonusEntity
        Dim row As DataRow

        _functionName = SQL_COMMAND.SELECT_ALL
        Dim ds As DataSet = TetBonusDataAccess.GetAction(_functionName, Nothing)
        If (Not ds Is Nothing) Then
            For Each row In ds.Tables(0).Rows
                ' A Nothing dataset leaves the list empty; otherwise the list holds one entity per
                ' row of the first table.
                item = New TetBonusEntity(row)
                lst.Add(item)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TetBonusDataAccess.GetAction(_functionName, Nothing)

        If Not ds Is Nothing Then
            If (ds.Tables.Count > 0) Then
                dt = ds.Tables(0)
                dt.TableName = TETBONUS.TABLE_NAME
                Return dt
            End If
        End If
        Return dt
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        Dim item As TetBonusEntity
        Dim row As DataRow
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TetBonusDataAccess.GetAction(SQL_COMMAND.SELECT_ALL, Nothing)
        If (Not ds Is Nothing) Then
            For Each row In ds.Tables(0).Rows
                item = New TetBonusEntity(row)
                ' Rows are keyed by ID as stored, with no case folding, unlike TaxRateBus; a
                ' repeated ID makes Hashtable.Add throw ArgumentException.
                lst.Add(item.ID, item)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetItemByKey(ByVal ID As String) As TetBonusEntity
        Ent = New TetBonusEntity
        ' Only the ID is filled in before the primary-key select. The matching row, if any, comes
        ' back as a new entity.
        Ent.ID = ID
        Dim ds As DataSet = TetBonusDataAccess.GetAction(SQL_COMMAND.SELECT_BY_PK, Ent)
        If (Not ds Is Nothing = True) Then
            If (ds.Tables(0).Rows.Count > 0 = True) Then
                Return New TetBonusEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As TetBonusEntity) As Integer
        _functionName = SQL_COMMAND.INSERT
        TetBonusDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As TetBonusEntity) As Integer
        _functionName = SQL_COMMAND.UPDATE
        TetBonusDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As TetBonusEntity) As Integer
        _functionName = SQL_COMMAND.SAVE
        TetBonusDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As TetBonusEntity) As Integer
        _functionName = SQL_COMMAND.DELETE
        TetBonusDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Passes year, salary type ID and the new status as three parameters to the named command.
    ''' Returns 1 whatever the command affected.
    ''' </summary>
    Public Shared Function UpdateStatusByYear_SalaryTypeID(ByVal year As Integer, ByVal salaryTypeID As Integer, ByVal status As Integer) As Integer
        _functionName = TETBONUS.UPDATE_STATUS_BY_YEAR_SALARYTYPEID
        Dim alParams As New ArrayList()
        alParams.Add(New SqlParamValueEntity(TETBONUS.PARAM_YEAR, year))
        alParams.Add(New SqlParamValueEntity(TETBONUS.PARAM_SALARY_TYPE_ID, salaryTypeID))
        alParams.Add(New SqlParamValueEntity(TETBONUS.PARAM_STATUS, status))

        TetBonusDataAccess.GetActionByAr(_functionName, alParams)
        Return 1
    End Function

    ''' <summary>
    ''' The parameter list holds the year and salary type. The result table is renamed to
    ''' TETBONUS.TABLE_NAME, or an empty DataTable comes back.
    ''' </summary>
    Public Shared Function ListByYear_SalaryTypeID(ByVal year As Integer, ByVal salaryTypeID As Integer) As DataTable
        _functionName = TETBONUS.LIST_BY_YEAR_SALARYTYPEID
        Dim dt As New DataTable
        Dim ds As DataSet

        Dim alParams As New ArrayList()
        alParams.Add(New SqlParamValueEntity(TETBONUS.PARAM_YEAR, year))
        alParams.Add(New SqlParamValueEntity(TETBONUS.PARAM_SALARY_TYPE_ID, salaryTypeID))

        ds = TetBonusDataAccess.GetActionByAr(_functionName, alParams)
        If (Not ds Is Nothing) Then
            If (ds.Tables.Count > 0) Then
                dt = ds.Tables(0)
                dt.TableName = TETBONUS.TABLE_NAME
                Return dt
            End If
        End If

        Return dt
    End Function

    Public Shared Function ListNewTetBonus(ByVal toDate As Date, ByVal salaryTypeID As Integer) As DataTable
        _functionName = TETBONUS.LIST_NEW_TETBONUS
        Dim dt As New DataTable
        Dim ds As DataSet

        Dim alParams As New ArrayList()
        ' toDate is passed as a Date parameter alongside the salary type ID, with the same
        ' empty-table fallback as ListByYear_SalaryTypeID.
        alParams.Add(New SqlParamValueEntity(TETBONUS.PARAM_TO_DATE, toDate))
        alParams.Add(New SqlParamValueEntity(TETBONUS.PARAM_SALARY_TYPE_ID, salaryTypeID))

        ds = TetBonusDataAccess.GetActionByAr(_functionName, alParams)
        If Not ds Is Nothing Then
            If (ds.Tables.Count > 0) Then
                dt = ds.Tables(0)
                dt.TableName = TETBONUS.TABLE_NAME
                Return dt
            End If
        End If
        Return dt
    End Function
    Public Shared Function UpdateForEmployee(ByVal obj As TetBonusEntity) As Integer
        ' Sends the whole entity with the separate UPDATE_FOR_EMPLOYEE command rather than the
        ' generic UPDATE.
        _functionName = TETBONUS.UPDATE_FOR_EMPLOYEE
        TetBonusDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function

    Public Shared Function GetItemByEmployeeID_year(ByVal employeeID As String, ByVal year As Integer) As TetBonusEntity
        _functionName = TETBONUS.SELECT_BYEMPLOYEEID_YEAR
        ' Ent carries EmployeeID and Year to the named select. Only the first returned row becomes
        ' the result, and any further rows are ignored.
        Ent = New TetBonusEntity
        Ent.EmployeeID = employeeID
        Ent.Year = year

        Dim ds As DataSet = TetBonusDataAccess.GetAction(_functionName, Ent)
        If Not ds Is Nothing Then
            If (ds.Tables(0).Rows.Count > 0 = True) Then
                Return New TetBonusEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function

End Class

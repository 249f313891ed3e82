' Business layer for yearly balance records keyed by DEID and year. It passes every request to
' DE_balanceDataAccess and turns the DataSet it gets back into entities, a table or a hash. The
' CRUD and list methods send an EIConstant action code through GetAction. The three apportion
' queries instead send a stored procedure name and named parameters through GetActionByAr, then
' read the first cell of the first row. isExist builds on GetListHash, so both must form the
' lookup key the same way.
Imports EntityTier
Imports DataAccessTier

Public Class DE_balanceBus

    ''' <summary>
    ''' Per-thread key entity for SELECTBYKEY. ThreadStatic gives each thread its own copy, so
    ''' lookups running on different threads do not overwrite each other's DEID and Year.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As DE_balanceEntity
    ''' <summary>
    ''' Per-thread holder for the action code or procedure name. A method writes it just before its
    ''' data-access call, and no method here depends on a value left by an earlier call.
    ''' </summary>
    <ThreadStatic()> Private Shared sqlAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim res As New ArrayList
        sqlAction = EIConstant.SELECTALL
        ' Nothing as the entity means the select-all action needs no key values. A Nothing DataSet
        ' yields an empty list rather than an error.
        Dim ds As DataSet = DE_balanceDataAccess.GetAction(sqlAction, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DE_balanceEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim res As New DataTable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DE_balanceDataAccess.GetAction(sqlAction, Nothing)
        ' Falls back to the new empty DataTable when the DataSet is missing or has no tables, so
        ' the caller never receives Nothing.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            res = ds.Tables(0)
            ' Renames the returned table to the entity's table name so consumers can find it by
            ' that name.
            res.TableName = DE_balanceEntity.TABLE_NAME
            Return res
        Else
            Return res
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim res As New Hashtable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DE_balanceDataAccess.GetAction(EIConstant.SELECTALL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DE_balanceEntity(row)
                ' The key is DEID with the year appended and no separator: DEID "A1" and year 2015
                ' give "A12015". Hashtable.Add throws ArgumentException if two rows produce the
                ' same key, and isExist must build the identical string.
                res.Add(item.DEID & item.Year.ToString, item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetItemByKey(ByVal DEID As String, ByVal year As Integer) As DE_balanceEntity
        keyItem = New DE_balanceEntity
        keyItem.DEID = DEID
        keyItem.Year = year
        ' Only DEID and Year are set on the key entity; the data layer reads those two fields for
        ' the by-key select.
        Dim ds As DataSet = DE_balanceDataAccess.GetAction(EIConstant.SELECTBYKEY, keyItem)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            ' Only the first row becomes an entity. An empty result or a Nothing DataSet returns
            ' Nothing.
            Return New DE_balanceEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As DE_balanceEntity) As Integer
        sqlAction = EIConstant.INSERT
        DE_balanceDataAccess.GetAction(sqlAction, obj)
        ' The result of GetAction is discarded and 1 is returned in every case, so the return
        ' value does not report whether a row was written.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As DE_balanceEntity) As Integer
        sqlAction = EIConstant.UPDATE
        DE_balanceDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As DE_balanceEntity) As Integer
        sqlAction = EIConstant.SAVE
        ' SAVE is a separate action code from INSERT and UPDATE; the data layer decides what it
        ' runs.
        DE_balanceDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As DE_balanceEntity) As Integer
        sqlAction = EIConstant.DELETE
        DE_balanceDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function isExist(ByVal DEID As String, ByVal year As Integer) As Boolean
        Dim found As Boolean = False
        ' Loads every row through GetListHash and tests membership in memory. For DEID "A1" and
        ' year 2015 it looks up "A12015".
        Dim lstHash As Hashtable = GetListHash()
        If lstHash.ContainsKey(DEID & year.ToString) Then
            Return True
        End If
        Return found
    End Function

    ''' <summary>lay tong phan bo trong thang, nam cua  1 THIET BI</summary>
    ''' <param name="month">thang</param>
    ''' <param name="year">nam</param>
    ''' <returns>gia tri phan bo trong thang, nam</returns>
    Public Shared Function GetApportionValueByMonth_Year(ByVal DEID As String, ByVal month As Integer, ByVal year As Integer) As Double
        ' A stored procedure name rather than an EIConstant code, so the call goes through
        ' GetActionByAr with named parameters.
        sqlAction = "EIP_GetApportionValueByMonth_Year"
        Dim lstPara As New ArrayList
        lstPara.Add(New SqlParamValueEntity("DEID", DEID))
        lstPara.Add(New SqlParamValueEntity("month", month))
        lstPara.Add(New SqlParamValueEntity("year", year))
        Dim ds As DataSet = DE_balanceDataAccess.GetActionByAr(sqlAction, lstPara)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            ' The first column of the first row is converted with CDbl. With no rows or no DataSet
            ' the method returns 0.
            Return CDbl(ds.Tables(0).Rows(0)(0))
        End If
        Return 0
    End Function

    Public Shared Function GetProgressiveAppValueByMonth_Year(ByVal DEID As String, ByVal month As Integer, ByVal year As Integer) As Double
        ' Same parameters and return shape as GetApportionValueByMonth_Year, but sent to a
        ' different stored procedure.
        sqlAction = "EIP_GetProgressiveAppValueByMonth_Year"
        Dim lstPara As New ArrayList
        lstPara.Add(New SqlParamValueEntity("DEID", DEID))
        lstPara.Add(New SqlParamValueEntity("month", month))
        lstPara.Add(New SqlParamValueEntity("year", year))
        Dim ds As DataSet = DE_balanceDataAccess.GetActionByAr(sqlAction, lstPara)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return CDbl(ds.Tables(0).Rows(0)(0))
        End If
        Return 0
    End Function

    ''' <summary>lay tong phan bo trong thang, nam cua  tat cac THIET BI</summary>
    ''' <param name="month">thang</param>
    ''' <param name="year">nam</param>
    ''' <returns>gia tri phan bo trong thang, nam</returns>
    Public Shared Function GetTotalAppValueByMonth_Year(ByVal month As Integer, ByVal year As Integer) As Double
        ' Omits DEID, so the procedure receives only month and year.
        sqlAction = "EIP_GetTotalAppValueByMonth_Year"
        Dim lstPara As New ArrayList
        lstPara.Add(New SqlParamValueEntity("month", month))
        lstPara.Add(New SqlParamValueEntity("year", year))
        Dim ds As DataSet = DE_balanceDataAccess.GetActionByAr(sqlAction, lstPara)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return CDbl(ds.Tables(0).Rows(0)(0))
        End If
        Return 0
    End Function

End Class

' Business layer for the entries held by DE_depEntriesDataAccess, keyed by ID, month and year.
' Single-record, list and write methods pass EIConstant action codes through GetAction and shape
' the DataSet into entities, a table or a hash. The month-year methods send a stored procedure
' name and a month/year parameter list through GetActionByAr. isExist depends on GetListHash
' building its tab-separated key in the same field order.
Imports EntityTier
Imports DataAccessTier

Public Class DE_depEntriesBus

    ''' <summary>
    ''' Per-thread key entity for SELECTBYKEY, carrying only ID, Month and Year.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As DE_depEntriesEntity
    <ThreadStatic()> Private Shared sqlAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim res As New ArrayList
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DE_depEntriesDataAccess.GetAction(sqlAction, Nothing)
        ' A Nothing DataSet leaves the list empty.
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DE_depEntriesEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim res As New DataTable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DE_depEntriesDataAccess.GetAction(sqlAction, Nothing)
        ' Returns the new empty DataTable when the DataSet is missing or has no tables.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            res = ds.Tables(0)
            ' Renames the table to the entity's table name for consumers that look it up by name.
            res.TableName = DE_depEntriesEntity.TABLE_NAME
            Return res
        Else
            Return res
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim res As New Hashtable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DE_depEntriesDataAccess.GetAction(EIConstant.SELECTALL, Nothing)
        If Not ds Is Nothing Then
            ' Hashtable.Add throws if two rows share the same ID, month and year.
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DE_depEntriesEntity(row)
                ' The key joins ID, month and year as text with a tab between each. For
                ' example, ID "7", month 3 and year 2015 give "7<tab>3<tab>2015". isExist must build
                ' it in the same order.
                res.Add(item.ID.ToString & vbTab & item.Month.ToString & vbTab & item.Year.ToString, item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetItemByKey(ByVal ID As String, ByVal month As Integer, ByVal year As Integer) As DE_depEntriesEntity
        keyItem = New DE_depEntriesEntity
        keyItem.ID = ID
        keyItem.Month = month
        keyItem.Year = year
        ' The data layer reads the three key fields from keyItem. When no row matches, the method
        ' returns Nothing.
        Dim ds As DataSet = DE_depEntriesDataAccess.GetAction(EIConstant.SELECTBYKEY, keyItem)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New DE_depEntriesEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As DE_depEntriesEntity) As Integer
        sqlAction = EIConstant.INSERT
        ' GetAction's result is ignored and 1 is returned whatever happened.
        DE_depEntriesDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As DE_depEntriesEntity) As Integer
        sqlAction = EIConstant.UPDATE
        DE_depEntriesDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As DE_depEntriesEntity) As Integer
        sqlAction = EIConstant.SAVE
        DE_depEntriesDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As DE_depEntriesEntity) As Integer
        sqlAction = EIConstant.DELETE
        DE_depEntriesDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function isExist(ByVal ID As String, ByVal month As Integer, ByVal year As Integer) As Boolean
        Dim found As Boolean = False
        Dim lstHash As Hashtable = GetListHash()
        ' ID is already a String, so ToString leaves it unchanged. The whole table is reloaded on
        ' each call just to test one key.
        If lstHash.ContainsKey(ID.ToString & vbTab & month.ToString & vbTab & year.ToString) Then
            Return True
        End If
        Return found
    End Function
    ''' <summary>
    ''' lay table DM thiet bi theo thang- nam
    ''' </summary>
    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        ' Procedure name sent through GetActionByAr together with the month and year parameters.
        sqlAction = "EIP_ListDE_depEntriesByByMonth_Year"
        Dim res As New DataTable
        Dim lstPara As New ArrayList
        lstPara.Add(New SqlParamValueEntity("month", month))
        lstPara.Add(New SqlParamValueEntity("year", year))
        Dim ds As DataSet = DE_depEntriesDataAccess.GetActionByAr(sqlAction, lstPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' Unlike GetListTable, TableName is not set here, so the table keeps whatever name the
            ' data layer gave it.
            res = ds.Tables(0)
            Return res
        Else
            Return res
        End If
    End Function
    ''' <summary>
    ''' xoa TAT CA thiet bi cua thang- nam
    ''' </summary>
    Public Shared Function DeleteByMonth_Year(ByVal month As Integer, ByVal year As Integer) As Integer
        sqlAction = "EIP_DeleteDE_depEntriesByByMonth_Year"
        Dim lstPara As New ArrayList
        lstPara.Add(New SqlParamValueEntity("month", month))
        lstPara.Add(New SqlParamValueEntity("year", year))
        ' The DataSet is not inspected; 1 is returned whether or not any rows matched the month
        ' and year.
        Dim ds As DataSet = DE_depEntriesDataAccess.GetActionByAr(sqlAction, lstPara)
        Return 1
    End Function

End Class

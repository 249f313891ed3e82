' Reads and writes sale returns through SaleReturnDataAccess. GetAction takes SQL text or a
' procedure name plus an entity carrying the parameters, and GetActionByAr takes a procedure name
' plus a list of named SqlParamValueEntity values. Listing, active lists, month and year filters
' and the search family return either ArrayLists of entities or the first DataTable, and fall back
' to an empty list or table rather than Nothing. GetNewNumberSaleReturn derives the next return
' number from the latest stored one and the IsAddMonthYear setting. The write methods pass the
' caller's entity through and report 1.
Imports EntityTier
Imports DataAccessTier
Public Class SaleReturnBus
    ''' <summary>
    ''' One per thread and overwritten by each lookup, so it holds nothing worth reading
    ''' between calls.
    ''' </summary>
    <ThreadStatic()> Private Shared objInfo As SaleReturnEntity
    ''' <summary>
    ''' Assigned right before each call it names, so nothing reads a value left over from an earlier
    ''' call.
    ''' </summary>
    <ThreadStatic()> Private Shared sql As String = String.Empty
    ''' <summary>
    ''' Wraps every row of Table_Sys_SaleReturn in an entity in the order returned, and a missing
    ''' DataSet yields an empty list.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim lstArr As New ArrayList
        sql = "select * From Table_Sys_SaleReturn"
        Dim ds As DataSet = SaleReturnDataAccess.GetAction(sql, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SaleReturnEntity(row)
                lstArr.Add(itemInfo)
            Next
        End If
        Return lstArr
    End Function
    ''' <summary>
    ''' Renames the first table to Table_Sys_SaleReturn, and an empty DataTable stands in when
    ''' nothing comes back, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        sql = "select * From Table_Sys_SaleReturn"
        Dim ds As DataSet = SaleReturnDataAccess.GetAction(sql, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                dt.TableName = "Table_Sys_SaleReturn"
                Return dt
            End If
        End If
        Return dt
    End Function
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim dt As New DataTable
        sql = "SaleReturnListInTimePeriod"

        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@FromDate", fromDate))
        arrParam.Add(New SqlParamValueEntity("@ToDate", toDate))

        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                dt.TableName = "Table_Sys_SaleReturn"
                Return dt
            End If
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Keys each entity by its ID; Hashtable.Add throws on a repeated ID, so a single duplicate row
    ''' stops the whole load.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim lstHash As New Hashtable
        sql = "select * From Table_Sys_SaleReturn"
        Dim ds As DataSet = SaleReturnDataAccess.GetAction("select * From Table_Sys_SaleReturn", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SaleReturnEntity(row)
                lstHash.Add(itemInfo.ID, itemInfo)
            Next
        End If
        Return lstHash
    End Function
    ''' <summary>
    ''' Uses the same SaleReturnListActive procedure as GetTableListActive, returned as entities
    ''' instead of a table.
    ''' </summary>
    Public Shared Function GetArrListActive() As ArrayList
        Dim lstArr As New ArrayList
        sql = "SaleReturnListActive"
        Dim ds As DataSet = SaleReturnDataAccess.GetAction(sql, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SaleReturnEntity(row)
                lstArr.Add(itemInfo)
            Next
        End If
        Return lstArr
    End Function
    Public Shared Function ListBy_Month_Year(ByVal month As Integer, ByVal year As Integer) As ArrayList
        Dim lstArr As New ArrayList
        sql = "SaleReturnListByMonthAndYear"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SaleReturnEntity(row)
                lstArr.Add(itemInfo)
            Next
        End If
        Return lstArr
    End Function

    ''' <summary>
    ''' Unlike GetListTable, this keeps whatever table name the data tier assigned.
    ''' </summary>
    Public Shared Function GetTableListActive() As DataTable
        sql = "SaleReturnListActive"
        Dim ds As DataSet = SaleReturnDataAccess.GetAction(sql, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' The string ID is the only field set on the probe entity. Only the first returned row is
    ''' used, and Nothing means none came back.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As SaleReturnEntity
        objInfo = New SaleReturnEntity
        objInfo.ID = ID
        Dim ds As DataSet = SaleReturnDataAccess.GetAction("SaleReturnGetInformation", objInfo)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New SaleReturnEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Reports True as soon as SaleReturnIsExistNumber returns any row for the number; a missing
    ''' DataSet or zero rows gives False.
    ''' </summary>
    Public Shared Function IsExistNumber(ByVal Number As String) As Boolean
        sql = "SaleReturnIsExistNumber"
        objInfo = New SaleReturnEntity
        objInfo.Number = Number
        Dim ds As DataSet = SaleReturnDataAccess.GetAction(sql, objInfo)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Always returns 1, and the DataSet from GetAction is not read. Update, Save and Delete below
    ''' share this shape with their own procedure names.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As SaleReturnEntity) As Integer
        sql = "SaleReturnAddNew"
        SaleReturnDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As SaleReturnEntity) As Integer
        sql = "SaleReturnUpdate"
        SaleReturnDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As SaleReturnEntity) As Integer
        sql = "SaleReturnSave"
        SaleReturnDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As SaleReturnEntity) As Integer
        sql = "SaleReturnDelete"
        SaleReturnDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    ''' <summary>
    ''' The entity sent holds only ID and Status, so those are the only fields set for
    ''' SaleReturnUpdateStatus; the result is again always 1.
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        sql = "SaleReturnUpdateStatus"
        objInfo = New SaleReturnEntity
        objInfo.ID = ID
        objInfo.Status = Status
        SaleReturnDataAccess.GetAction("SaleReturnUpdateStatus", objInfo)
        Return 1
    End Function
    ''' <summary>
    ''' Loads the full table through GetListHash on every call and then checks the key, so the cost
    ''' grows with the number of returns.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns String.Empty both when no DataSet comes back and when any step throws, so callers
    ''' must treat an empty result as no number.
    ''' </summary>
    Public Shared Function GetNewNumberSaleReturn(ByVal month As Integer, ByVal year As Integer) As String
        Try

            Dim NewNumberSaleReturn As String = String.Empty
            sql = "SaleReturnGetMaxAIDByMonthYear"
            Dim arrParam As ArrayList
            arrParam = New ArrayList
            arrParam.Add(New SqlParamValueEntity("@Month", month))
            arrParam.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)

            If ds Is Nothing Then Return String.Empty

            ' If the first cell is DBNull, ToString gives an empty string, so the length test
            ' below sends it to the "0001" branch.
            Dim val As String = ds.Tables(0).Rows(0)(0).ToString
            Dim isAddMonthYear As Boolean = True
            ' The month/year suffix is appended unless the IsAddMonthYear setting holds
            ' exactly "False". A missing setting keeps the suffix.
            If Not ConfigBus.GetItemByKey("IsAddMonthYear") Is Nothing Then
                ' Concatenating String.Empty turns a Nothing Value into an empty string, so the
                ' comparison runs instead of failing on null.
                If ConfigBus.GetItemByKey("IsAddMonthYear").Value & String.Empty = "False" Then
                    isAddMonthYear = False
                End If
            End If
            ' Only the first four characters are read as the running counter, and the rest of
            ' the stored number is ignored. Example: "0041R0324" gives 41, then "000042", and
            ' Right keeps "0042".
            If val.Length >= 4 Then
                val = val.Substring(0, 4)
                ' CInt throws when the four characters are not numeric, which lands in the Catch.
                ' At "9999" the sum is 10000, giving "000010000", and Right keeps "0000".
                val = "0000" & CStr(CInt(val) + 1)

                val = Right(val, 4)
                ' The month is padded to two digits. Month 3 of 2024 gives "R0324", and month 11
                ' gives "R1124". So "0042" becomes "0042R0324".
                NewNumberSaleReturn = val & IIf(isAddMonthYear, "R" & Right("0" & month.ToString, 2) & Right(year.ToString, 2), String.Empty)
                Return NewNumberSaleReturn
            Else

                ' With no earlier number of four or more characters, the counter starts at
                ' "0001" with the same optional suffix.
                Return "0001" & IIf(isAddMonthYear, "R" & Right("0" & month.ToString, 2) & Right(year.ToString, 2), String.Empty)
            End If
        Catch ex As Exception
            ' The message box blocks until it is dismissed, and then the empty string is returned.
            MsgBox(ex.ToString)
            Return String.Empty
        End Try

    End Function
    Public Shared Function SearchByNumber(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sql = "SaleReturnSearchByNumber"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByDate(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As Date) As DataTable
        sql = "SaleReturnSearchByDate"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Same shape as SearchByNumber, calling SaleReturnSearchByObjectName.
    ''' </summary>
    Public Shared Function SearchByObjectName(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sql = "SaleReturnSearchByObjectName"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchByTotalAmount(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sql = "SaleReturnSearchByTotalAmount"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Same shape, calling SaleReturnSearchByDetailAmount with the text as given.
    ''' </summary>
    Public Shared Function SearchByDetailAmount(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sql = "SaleReturnSearchByDetailAmount"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Same shape, calling SaleReturnSearchByDescription.
    ''' </summary>
    Public Shared Function SearchByDescription(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sql = "SaleReturnSearchByDescription"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Same shape, calling SaleReturnSearchByDetailDescription.
    ''' </summary>
    Public Shared Function SearchByDetailDescription(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sql = "SaleReturnSearchByDetailDescription"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Passes the same three parameters to SaleReturnSearchAll.
    ''' </summary>
    Public Shared Function SearchAll(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        sql = "SaleReturnSearchAll"
        Dim arrParam As ArrayList
        arrParam = New ArrayList
        arrParam.Add(New SqlParamValueEntity("@Month", month))
        arrParam.Add(New SqlParamValueEntity("@Year", year))
        arrParam.Add(New SqlParamValueEntity("@strSearch", strSearch))
        Dim ds As DataSet = SaleReturnDataAccess.GetActionByAr(sql, arrParam)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row as a string, and Nothing rather than an empty string
    ''' when no row comes back.
    ''' </summary>
    Public Shared Function GetAmountByKey(ByVal ID As String) As String
        sql = "SaleReturnGetAmount"

        objInfo = New SaleReturnEntity
        objInfo.ID = ID
        Dim ds As DataSet = SaleReturnDataAccess.GetAction(sql, objInfo)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return CStr(ds.Tables(0).Rows(0)(0))
            End If
        End If
        Return Nothing
    End Function

End Class

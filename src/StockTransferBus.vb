' Wraps stored procedures for stock transfer records. It turns the DataSet each
' StockTransferDataAccess call returns into StockTransferEntity lists, a Hashtable keyed by ID, a
' single entity or a DataTable. Lookups by ID, number or status carry their values inside a
' StockTransferEntity, while month, year, date-range and search calls pass SqlParamValueEntity
' lists to GetActionByAr. The write methods return 1 once the data call returns, so failures show
' up only as exceptions. GetNewNumberStockTransfer builds the next voucher number from the current
' maximum plus an optional month-year suffix read from configuration.
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier


Public Class StockTransferBus

    ''' <summary>
    ''' Serves as a per-thread parameter carrier for GetItemByKey, IsExistNumber and UpdateStatus,
    ''' each of which assigns it before use; the write methods take their own obj parameter, which
    ''' hides this field.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As StockTransferEntity
    <ThreadStatic()> Private Shared ProcName As String = String.Empty

    ' Lay tat ca stockTransfer
    Public Shared Function GetListArr() As ArrayList
        ' Stays empty when the data layer returns Nothing; otherwise it gets one entity per row of
        ' the first table, in row order.
        Dim Ls As New ArrayList
        ProcName = "stockTransfer_GetAction"
        Dim ds As DataSet = StockTransferDataAccess.GetAction(ProcName, Nothing)
        If Not ds Is Nothing Then
            Dim row As DataRow
            Dim dto As StockTransferEntity
            For Each row In ds.Tables(0).Rows
                dto = New StockTransferEntity(row)
                Ls.Add(dto)
            Next
        End If
        Return Ls
    End Function

    ' Lay tat ca stockTransfer
    Public Shared Function GetListTable() As DataTable
        ' Starts as an empty table, so callers get a non-null result even when no DataSet or no
        ' table comes back.
        Dim dt As New DataTable
        ProcName = "stockTransfer_GetAction"
        Dim ds As DataSet = StockTransferDataAccess.GetAction(ProcName, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            ' Gives callers a fixed table name no matter what name the procedure's result carried.
            dt.TableName = "StockTransfer"
            Return dt
        End If
        Return dt
    End Function

    '' Lay tat ca stockTransfer theo khoang thoi gian
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim dt As New DataTable
        ProcName = "stockTransfer_ListInTimePeriod"
        Dim ListValue As New ArrayList
        ' Both bounds are passed as Date values; whether they are inclusive is decided by
        ' stockTransfer_ListInTimePeriod.
        ListValue.Add(New SqlParamValueEntity("@FromDate", fromDate))
        ListValue.Add(New SqlParamValueEntity("@ToDate", toDate))

        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "StockTransfer"
            Return dt
        End If
        Return dt
    End Function

    ' Lay tat ca stockTransfer
    Public Shared Function GetListHash() As Hashtable
        ' Keys are dto.ID, and Hashtable.Add throws ArgumentException when two rows share an ID,
        ' so this relies on IDs being unique in the result.
        Dim Ls As New Hashtable
        ProcName = "stockTransfer_GetAction"
        Dim ds As DataSet = StockTransferDataAccess.GetAction("stockTransfer_GetAction", Nothing)
        If Not ds Is Nothing Then
            Dim row As DataRow
            Dim dto As StockTransferEntity
            For Each row In ds.Tables(0).Rows
                dto = New StockTransferEntity(row)
                Ls.Add(dto.ID, dto)
            Next
        End If
        Return Ls
    End Function

    ' Lay tat ca StockTransfer dang hoat dong
    Public Shared Function GetArrListActive() As ArrayList
        Dim Ls As New ArrayList
        ' Same row-to-entity conversion as GetListArr, but against the procedure for active
        ' records.
        ProcName = "stockTransfer_GetByActive"
        Dim ds As DataSet = StockTransferDataAccess.GetAction(ProcName, Nothing)
        If Not ds Is Nothing Then
            Dim row As DataRow
            Dim dto As StockTransferEntity
            For Each row In ds.Tables(0).Rows
                dto = New StockTransferEntity(row)
                Ls.Add(dto)
            Next
        End If
        Return Ls
    End Function

    ' Lay tat ca StockTransfer theo thang nam
    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer) As ArrayList
        Dim list As New ArrayList
        ProcName = "stockTransfer_ListByMonth_Year"
        Dim ListValue As New ArrayList
        ' Month and year are passed unchecked, so values such as month 13 reach the procedure as
        ' they are.
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If Not ds Is Nothing Then
            Dim row As DataRow
            Dim dto As StockTransferEntity
            For Each row In ds.Tables(0).Rows
                dto = New StockTransferEntity(row)
                list.Add(dto)
            Next
        End If
        Return list
    End Function

    ' Lay tat ca StockTransfer dang hoat dong
    Public Shared Function GetTableListActive() As DataTable
        ' Unlike GetListTable, the table is returned under whatever name the data layer gave it.
        ProcName = "stockTransfer_GetByActive"
        Dim ds As DataSet = StockTransferDataAccess.GetAction(ProcName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ' Lay mot StockTransfer
    Public Shared Function GetItemByKey(ByVal ID As String) As StockTransferEntity
        ' The ID travels inside an entity because GetAction takes an entity rather than a
        ' parameter list; only the first matching row becomes the result, and Nothing means no
        ' row.
        obj = New StockTransferEntity
        obj.ID = ID
        Dim ds As DataSet = StockTransferDataAccess.GetAction("stockTransfer_GetByID", obj)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New StockTransferEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    'kiem tra da ton tai Number (So phieu) hay chua
    Public Shared Function IsExistNumber(ByVal Number As String) As Boolean

        ' Any returned row counts as a match, so the number of rows, not a value inside them,
        ' decides the answer.
        ProcName = "stockTransfer_IsExistNumber"
        obj = New StockTransferEntity
        obj.Number = Number
        Dim ds As DataSet = StockTransferDataAccess.GetAction(ProcName, obj)

        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return True
        End If

        Return False
    End Function

    ' Them StockTransfer
    Public Shared Function AddNew(ByVal obj As StockTransferEntity) As Integer
        ' Returns 1 whatever the insert did; a failure surfaces only as an exception from
        ' GetAction.
        ProcName = "stockTransfer_AddNew"
        StockTransferDataAccess.GetAction(ProcName, obj)
        Return 1
    End Function

    ' Sua StockTransfer
    Public Shared Function Update(ByVal obj As StockTransferEntity) As Integer
        ' As with AddNew, 1 is returned unconditionally once the call completes.
        ProcName = "stockTransfer_Update"
        StockTransferDataAccess.GetAction(ProcName, obj)
        Return 1

    End Function

    ' Luu StockTransfer
    Public Shared Function Save(ByVal obj As StockTransferEntity) As Integer
        ProcName = "stockTransfer_Save"
        StockTransferDataAccess.GetAction(ProcName, obj)
        Return 1

    End Function

    ' Xoa StockTransfer
    Public Shared Function Delete(ByVal obj As StockTransferEntity) As Integer
        ' The full caller-supplied entity is passed, so whichever fields the procedure reads must
        ' already be filled in.
        ProcName = "stockTransfer_Delete"
        StockTransferDataAccess.GetAction(ProcName, obj)
        Return 1
    End Function

    ' Cap nhat Trang Thai StockTransfer
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        ProcName = "stockTransfer_UpdateStatus"
        obj = New StockTransferEntity
        obj.ID = ID
        ' Status is typed Object, so whatever the caller supplies goes straight into the entity
        ' field.
        obj.Status = Status
        StockTransferDataAccess.GetAction("stockTransfer_UpdateStatus", obj)
        Return 1
    End Function

    ' Kiem tra ton tai key
    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Builds the full Hashtable of all records on every call and then checks the key, so the
        ' cost grows with the table; a duplicate ID throws from GetListHash before the check.
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    'Lay so phieu moi de hien thi tai form
    Public Shared Function GetNewNumberStockTransfer(ByVal month As Integer, ByVal year As Integer) As String

        Try
            Dim RNumber As String = String.Empty
            ProcName = "StockTransfer_GetMaxNumber"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
            If Not ds Is Nothing Then
                ' Only the first cell of the first row is read; an empty result set makes Rows(0)
                ' throw, which ends in the Catch below.
                Dim MaxNumber As String = ds.Tables(0).Rows(0).Item(0).ToString()
                Dim isShowMonth As Boolean = True
                ' The suffix is dropped only when the config entry exists and its value is exactly
                ' lowercase "false"; appending String.Empty turns a Nothing value into "", and any
                ' other text, such as "False", keeps the suffix.
                If ConfigBus.GetItemByKey("isShowMonth") IsNot Nothing AndAlso ConfigBus.GetItemByKey("isShowMonth").Value & String.Empty = "false" Then
                    isShowMonth = False
                End If
                ' Only the first four characters count as the running number, so a stored
                ' "0012CK0324" gives "0012" and its suffix is ignored.
                If MaxNumber.Length >= 4 Then

                    ' CInt below throws when these four characters are not numeric, which lands in
                    ' the Catch.
                    MaxNumber = MaxNumber.Substring(0, 4)
                    ' Addition binds tighter than &, so "0012" becomes "0000" & 13, which is "000013".
                    MaxNumber = "0000" & CInt(MaxNumber) + 1
                    ' Keeps four digits: "0013". A maximum of 9999 becomes "000010000" and is cut to "0000".
                    MaxNumber = Microsoft.VisualBasic.Right(MaxNumber, 4)
                    ' The suffix is "CK", then the two-digit month, then the last two digits of
                    ' the year: month 3 and year 2024 give "CK0324", so a maximum of "0012" yields
                    ' "0013CK0324".
                    RNumber = MaxNumber & IIf(isShowMonth, "CK" & Microsoft.VisualBasic.Right("00" & month.ToString(), 2) & Microsoft.VisualBasic.Right(year.ToString(), 2), String.Empty)
                    Return RNumber
                End If
                ' A maximum shorter than four characters, including the empty string a DBNull cell
                ' converts to, restarts the count, for example "0001CK0324".
                Return "0001" & IIf(isShowMonth, "CK" & Microsoft.VisualBasic.Right("00" & month.ToString(), 2) & Microsoft.VisualBasic.Right(year.ToString(), 2), String.Empty)
            End If
            ' A Nothing DataSet yields an empty string and shows no message.
            Return String.Empty
        Catch ex As Exception
            ' Errors reach the user in a message box, while the caller sees only an empty string,
            ' so callers must treat "" as no number.
            MsgBox(ex.ToString)
            Return String.Empty
        End Try
    End Function

    'tìm kiếm thông tin theo Số phiếu 
    Public Shared Function SearchByNumber(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' The search methods below share one shape: month and year narrow the period, @Param
        ' carries the search value, and an empty DataTable stands in for no result.
        ProcName = "StockTransfer_SearchByNumber"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    'tìm kiếm thông tin theo Ngày phiếu
    Public Shared Function SearchByDate(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As Date) As DataTable
        ' This is the one search that passes @Param as a Date, so the value reaches the procedure
        ' typed as a date rather than as text.
        ProcName = "StockTransfer_SearchByDate"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    'tìm kiếm thông tin theo Người nhận hàng
    Public Shared Function SearchByObjectName(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' The search text goes to StockTransfer_SearchByObjectName unchanged; no trimming or null
        ' check happens here.
        ProcName = "StockTransfer_SearchByObjectName"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    'tìm kiếm thông tin theo Tổng số tiền
    Public Shared Function SearchByTotalAmount(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' The amount arrives as a string; any numeric parsing or matching is left to
        ' StockTransfer_SearchByTotalAmount.
        ProcName = "StockTransfer_SearchByTotalAmount"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    'tìm kiếm thông tin theo Số tiền trong Chi tiết
    Public Shared Function SearchByDetailAmount(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Aims at amounts on detail lines rather than the header total, still passing the text
        ' unparsed.
        ProcName = "StockTransfer_SearchByDetailAmount"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    'tìm kiếm thông tin theo Diễn giải
    Public Shared Function SearchByDescription(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Matches against the header description, while SearchByDetailDescription below targets
        ' detail lines.
        ProcName = "StockTransfer_SearchByDescription"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    'tìm kiếm thông tin theo Diễn giải trong chi tiết
    Public Shared Function SearchByDetailDescription(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Detail-line counterpart of SearchByDescription, with the same three parameters.
        ProcName = "StockTransfer_SearchByDetailDescription"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function

    'tìm kiếm thông tin theo tất cả các giá trị
    Public Shared Function SearchAll(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Passes the same three parameters; which columns get matched is decided entirely by
        ' StockTransfer_SearchAll.
        ProcName = "StockTransfer_SearchAll"
        Dim ListValue As New ArrayList
        ListValue.Add(New SqlParamValueEntity("@Month", month))
        ListValue.Add(New SqlParamValueEntity("@Year", year))
        ListValue.Add(New SqlParamValueEntity("@Param", strSearch))
        Dim ds As DataSet = StockTransferDataAccess.GetActionByAr(ProcName, ListValue)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable

    End Function
End Class

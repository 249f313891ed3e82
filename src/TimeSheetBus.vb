' Exposes time-sheet reads and writes as shared functions. Each one picks an action name, packages
' its inputs and hands them to TimeSheetDataAccess, then shapes the first table of the returned
' DataSet into an ArrayList of TimeSheetEntity, a Hashtable keyed by ID, a bare DataTable, a
' Boolean or a generated number string. Calls with key fields go through GetAction with a
' TimeSheetEntity carrying those fields. Filtered queries go through GetActionByAr with a list of
' named SqlParamValueEntity values. The only state shared between calls is the per-thread scratch
' fields, which each method that uses them overwrites first, so the methods can be called in any
' order.
Imports EntityTier
Imports DataAccessTier

Public Class TimeSheetBus


    ''' <summary>
    ''' Per-thread scratch entity used only to carry key fields (ID, Number, Date, Sign, Status)
    ''' into GetAction. Each method that uses it first replaces it with a fresh instance, so no
    ''' values carry over between calls.
    ''' </summary>
    <ThreadStatic()> Shared objTimeSheetEntity As TimeSheetEntity
    ''' <summary>
    ''' Per-thread holder for the action name passed to the data access layer. ThreadStatic gives
    ''' each thread its own copy, so concurrent callers can't overwrite each other's name between
    ''' assignment and use.
    ''' </summary>
    <ThreadStatic()> Private Shared _process As String = String.Empty

    ''' <summary>
    ''' Builds one TimeSheetEntity per row of the first result table. A Nothing DataSet yields an
    ''' empty list rather than Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim _list As New ArrayList
        _process = "TimeSheetGetAll"
        Dim _dsTimeSheetEntity As DataSet = TimeSheetDataAccess.GetAction(_process, Nothing)
        If (Not _dsTimeSheetEntity Is Nothing) Then
            Dim _row As DataRow
            For Each _row In _dsTimeSheetEntity.Tables(0).Rows
                Dim _objTimeSheetEntity As New TimeSheetEntity(_row)
                _list.Add(_objTimeSheetEntity)
            Next
        End If
        Return _list
    End Function

    ''' <summary>
    ''' Returns the first result table renamed to TimeSheet. When the DataSet is Nothing or holds no
    ''' tables, it returns a new empty, unnamed DataTable instead, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim _TimeSheetTable As New DataTable
        _process = "TimeSheetGetAll"
        Dim _dsTimeSheet As DataSet = TimeSheetDataAccess.GetAction(_process, Nothing)
        If (Not _dsTimeSheet Is Nothing) Then
            If (_dsTimeSheet.Tables.Count > 0) Then
                _TimeSheetTable = _dsTimeSheet.Tables(0)
                ' The rename changes the table object still attached to its DataSet, so callers
                ' see TableName TimeSheet whatever name the data layer used.
                _TimeSheetTable.TableName = "TimeSheet"
                Return _TimeSheetTable
            End If
        End If
        Return _TimeSheetTable
    End Function

    Public Shared Function ListInTimePeriod(fromDate As Date, toDate As Date) As DataTable
        Dim _TimeSheetTable As New DataTable
        _process = "LisTimeSheetInTime"
        Dim _paraList As New ArrayList

        _paraList.Add(New SqlParamValueEntity("@FromDate", fromDate))
        _paraList.Add(New SqlParamValueEntity("@ToDate", toDate))

        Dim _dsTimeSheet As DataSet = TimeSheetDataAccess.GetActionByAr(_process, _paraList)
        If (Not _dsTimeSheet Is Nothing) Then
            If (_dsTimeSheet.Tables.Count > 0) Then
                _TimeSheetTable = _dsTimeSheet.Tables(0)
                _TimeSheetTable.TableName = "TimeSheet"
                Return _TimeSheetTable
            End If
        End If
        Return _TimeSheetTable
    End Function

    ''' <summary>
    ''' Keys each entity by its ID. Hashtable.Add throws ArgumentException if two rows share an ID,
    ''' so this depends on IDs being unique in the returned rows.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim _list As New Hashtable
        _process = "TimeSheetGetAll"
        ' Passes the literal action name rather than _process. Both hold the same text, so
        ' renaming one without the other would make them disagree.
        Dim _dsTimeSheetEntity As DataSet = TimeSheetDataAccess.GetAction("TimeSheetGetAll", Nothing)
        If (Not _dsTimeSheetEntity Is Nothing) Then
            Dim _row As DataRow
            For Each _row In _dsTimeSheetEntity.Tables(0).Rows
                Dim _objTimeSheetEntity As New TimeSheetEntity(_row)
                _list.Add(_objTimeSheetEntity.ID, _objTimeSheetEntity)
            Next
        End If
        Return _list
    End Function

    ''' <summary>
    ''' Filters by month, year and user, each sent as a named parameter. Returns an empty list, not
    ''' Nothing, when no DataSet comes back.
    ''' </summary>
    Public Shared Function ListByMonth_Year(month As Integer, year As Integer, userID As String) As ArrayList
        Dim _list As New ArrayList
        _process = "TimeSheet_ListByMonthAndYear"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        _paraList.Add(New SqlParamValueEntity("@UserID", userID))
        Dim _ds As DataSet = TimeSheetDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            Dim row As DataRow
            For Each row In _ds.Tables(0).Rows
                Dim _item As New TimeSheetEntity(row)
                _list.Add(_item)
            Next
        End If
        Return _list
    End Function

    ''' <summary>
    ''' Looks up one time sheet by ID, using the scratch entity as the parameter carrier. Returns an
    ''' entity built from the first row, or Nothing when the DataSet is Nothing or the first table
    ''' is empty. This method does not set _process.
    ''' </summary>
    Public Shared Function GetItemByKey(ID As String) As TimeSheetEntity
        objTimeSheetEntity = New TimeSheetEntity
        objTimeSheetEntity.ID = ID
        Dim _dsTimeSheet As DataSet = TimeSheetDataAccess.GetAction("TimeSheetGetByKey", objTimeSheetEntity)
        If ((Not _dsTimeSheet Is Nothing) AndAlso (_dsTimeSheet.Tables(0).Rows.Count > 0)) Then
            Dim _objTimeSheetEntity As New TimeSheetEntity(_dsTimeSheet.Tables(0).Rows(0))
            Return _objTimeSheetEntity
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' True only when the check action returns at least one row for the given Number. Any row
    ''' counts, whatever its content.
    ''' </summary>
    Public Shared Function IsExistNumber(Number As String) As Boolean
        _process = "TimeSheetCheckNumber"
        objTimeSheetEntity = New TimeSheetEntity
        objTimeSheetEntity.Number = Number
        Dim _dsTimeSheetEntity As DataSet = TimeSheetDataAccess.GetAction(_process, objTimeSheetEntity)
        If (Not _dsTimeSheetEntity Is Nothing) Then
            If (_dsTimeSheetEntity.Tables(0).Rows.Count > 0) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends ID, Date and Sign on a fresh scratch entity and reads one text value from the first
    ''' cell of the first row. Returns True only when that text equals the fixed literal below.
    ''' Returns False when there is no DataSet, no row, or any other text.
    ''' </summary>
    Public Shared Function IsExistDate(ID As String, [date] As Date, sign As String) As Boolean
        _process = "TimeSheetIsExistDate"
        objTimeSheetEntity = New TimeSheetEntity
        objTimeSheetEntity.ID = ID
        objTimeSheetEntity.Date = [date]
        objTimeSheetEntity.Sign = sign
        Dim _dsTimeSheetEntity As DataSet = TimeSheetDataAccess.GetAction(_process, objTimeSheetEntity)
        If (Not _dsTimeSheetEntity Is Nothing) Then
            If (_dsTimeSheetEntity.Tables(0).Rows.Count > 0) Then
                ' Concatenating String.Empty turns the cell's Object value into a String, so the
                ' comparison is textual. The literal must match the action's output exactly,
                ' accents included.
                If _dsTimeSheetEntity.Tables(0).Rows(0)(0) & String.Empty = "Không tồn tại" Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Inserts via the TimeSheetAddNew action. The DataSet from GetAction is discarded and 1 is
    ''' returned once the call comes back, so the value says nothing about rows affected.
    ''' </summary>
    Public Shared Function AddNew(obj As TimeSheetEntity) As Integer
        _process = "TimeSheetAddNew"
        TimeSheetDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Same pattern as AddNew with the update action; returns 1 regardless of what GetAction
    ''' produces.
    ''' </summary>
    Public Shared Function Update(obj As TimeSheetEntity) As Integer
        _process = "TimeSheetUpdate"
        TimeSheetDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Uses the separate TimeSheetSave action. Whether it inserts or updates is decided by that
    ''' action, not here.
    ''' </summary>
    Public Shared Function Save(obj As TimeSheetEntity) As Integer
        _process = "TimeSheetSave"
        TimeSheetDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    ''' <summary>
    ''' The whole entity goes to GetAction, so the caller must populate whatever fields the delete
    ''' action reads.
    ''' </summary>
    Public Shared Function Delete(obj As TimeSheetEntity) As Integer
        _process = "TimeSheetDelete"
        TimeSheetDataAccess.GetAction(_process, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Sets only ID and Status on a fresh scratch entity, so every other field travels at its
    ''' entity default. Status arrives as Object and is assigned without conversion here.
    ''' </summary>
    Public Shared Function UpdateStatus(ID As String, Status As Object) As Integer
        _process = "TimeSheet_UpdateStatus"
        objTimeSheetEntity = New TimeSheetEntity
        objTimeSheetEntity.ID = ID
        objTimeSheetEntity.Status = Status
        TimeSheetDataAccess.GetAction("TimeSheet_UpdateStatus", objTimeSheetEntity)

        Return 1
    End Function

    ''' <summary>
    ''' Loads every time sheet and builds the full Hashtable just to test one key, so each call
    ''' costs a full read. A duplicate ID in the data makes GetListHash throw before the test.
    ''' </summary>
    Public Shared Function isExist(ID As String) As Boolean
        If GetListHash().ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the next number in the form NNN-MMYY from the value that TimeSheet_GetNewNumberBy
    ''' returns for the month, year and sign. Returns an empty string when no DataSet comes back or
    ''' when any step throws.
    ''' </summary>
    Public Shared Function GetNewNumberTimeSheet(month As Integer, year As Integer, sign As String) As String
        Try
            Dim number As String = String.Empty
            _process = "TimeSheet_GetNewNumberBy"
            Dim _paraList As New ArrayList
            _paraList.Add(New SqlParamValueEntity("@Month", month))
            _paraList.Add(New SqlParamValueEntity("@Year", year))
            _paraList.Add(New SqlParamValueEntity("@Sign", sign))
            Dim _ds As DataSet = TimeSheetDataAccess.GetActionByAr(_process, _paraList)
            If _ds Is Nothing Then
                Return String.Empty
            End If
#Region "valid data return"
            ' The starting point is the first cell of the first row. A missing table or row throws
            ' here and lands in the Catch.
            Dim strResult As String = _ds.Tables(0).Rows(0)(0).ToString()

            ' A result of three or more characters is read as an existing number whose first three
            ' characters are digits. Example: 007-0324 gives 007, then 7 + 1 = 8, then 008.
            ' Padding with 00 and taking the rightmost three keeps three digits, so 999 becomes
            ' 001000 and then 000.
            If strResult.Length >= 3 Then
                strResult = strResult.Substring(0, 3)
                strResult = "00" & CStr(CInt(strResult) + 1)
                strResult = Microsoft.VisualBasic.Right(strResult, 3)
                ' The + between the dash and the month piece binds tighter than &, but with two
                ' strings it still concatenates: month 3 gives -03. Right(year, 2) keeps the last
                ' two digits, e.g. 2024 becomes 24, so the result is 008-0324.
                number = strResult & "-" + Right("0" + month.ToString(), 2) & Microsoft.VisualBasic.Right(year.ToString(), 2)

                Return number
            Else
                ' A shorter result, including an empty cell, starts the sequence at 001. For
                ' example, month 11 with year 2024 gives 001-1124.
                Return "001" & "-" & Microsoft.VisualBasic.Right("0" & month.ToString, 2) & Microsoft.VisualBasic.Right(year.ToString, 2)
            End If
#End Region
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the first result table for the month/year filter and search text, or a new empty
    ''' DataTable. Unlike GetListTable, the table keeps whatever name the data layer gave it.
    ''' </summary>
    Public Shared Function SearchByNumber(month As Integer, year As Integer, strSearch As String) As DataTable
        _process = "TimeSheetSearchByNumber"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        _paraList.Add(New SqlParamValueEntity("@FilterText", strSearch))
        Dim _ds As DataSet = TimeSheetDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            If _ds.Tables.Count > 0 Then
                Return _ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    Public Shared Function SearchByDate(month As Integer, year As Integer, strSearch As Date) As DataTable
        _process = "TimeSheetSearchByDate"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        _paraList.Add(New SqlParamValueEntity("@FilterText", strSearch))
        Dim _ds As DataSet = TimeSheetDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            If _ds.Tables.Count > 0 Then
                Return _ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Same pattern with the TimeSheetSearchAll action. How the filter text is matched is decided
    ''' by that action.
    ''' </summary>
    Public Shared Function SearchAll(month As Integer, year As Integer, strSearch As String) As DataTable
        _process = "TimeSheetSearchAll"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        _paraList.Add(New SqlParamValueEntity("@FilterText", strSearch))
        Dim _ds As DataSet = TimeSheetDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            If _ds.Tables.Count > 0 Then
                Return _ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Year-only filter; returns an empty DataTable when nothing comes back.
    ''' </summary>
    Public Shared Function ListByYear(year As Integer) As DataTable
        _process = "TimeSheetListByYear"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        Dim _ds As DataSet = TimeSheetDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            If _ds.Tables.Count > 0 Then
                Return _ds.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
End Class

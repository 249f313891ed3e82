' Wraps the OtherTrans stored procedures for callers that need lists, single records, searches,
' existence checks, writes and new voucher numbers. Each shared method picks a procedure name and
' builds its parameters in one of two ways: as an OtherTransEntity passed to
' OtherTransDataAccess.GetAction, or as an ArrayList of SqlParamValueEntity name/value pairs
' passed to GetActionByAr. It then reshapes the first table of the returned DataSet into an
' ArrayList of entities, a Hashtable keyed by ID, a DataTable, a Boolean or a formatted number
' string. The only shared state is the two thread-static scratch fields, which every call
' overwrites, so no call order is required. GetNewNumberOtherTrans also reads a ConfigBus setting
' to decide the number format.
Imports EntityTier
Imports DataAccessTier
Public Class OtherTransBus

#Region "Declare"
    ''' <summary>
    ''' Scratch parameter object, rebuilt from a fresh OtherTransEntity in every method that uses
    ''' it; being ThreadStatic, each thread has its own copy.
    ''' </summary>
    <ThreadStatic()> Private Shared entity As OtherTransEntity
    ''' <summary>
    ''' Each method that reads spName assigns it first, so its starting value on any thread is never
    ''' used; some methods pass the procedure name as a literal instead.
    ''' </summary>
    <ThreadStatic()> Private Shared spName As String = String.Empty
#End Region
    '''<summary>
    ''' Get Entire List
    ''' </summary>
    ''' <returns>ArrayList containt Entity</returns>
    Public Shared Function GetListArr() As ArrayList
        ' Builds one OtherTransEntity per row of the first table, in the order the procedure
        ' returns them; a Nothing DataSet gives an empty list, while a DataSet with no tables
        ' would fail at Tables(0).
        Dim result As New ArrayList
        spName = "OtherTrans_GetList"
        Dim ds As DataSet = OtherTransDataAccess.GetAction(spName, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objOtherTran As New OtherTransEntity(row)
                result.Add(objOtherTran)
            Next
        End If
        Return result
    End Function
    '''<summary>
    ''' Get Entire List
    ''' </summary>
    ''' <returns>DataTable containt Entity</returns>
    Public Shared Function GetListTable() As DataTable
        Dim result As New DataTable
        spName = "OtherTrans_GetList"
        Dim ds As DataSet = OtherTransDataAccess.GetAction(spName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            ' The DataSet's own table is returned and renamed "Entity"; when there is no DataSet
            ' or no table, the caller gets an empty, unnamed DataTable instead of Nothing.
            result = ds.Tables(0)
            result.TableName = "Entity"
            Return result
        End If
        Return result
    End Function


    ''' <summary>
    ''' Sends the two dates as the FromDate and ToDate pairs and returns the first table renamed
    ''' "Entity", or an empty DataTable when nothing comes back.
    ''' </summary>
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim t As New DataTable
        spName = "OtherTrans_ListInTimePeriod"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("FromDate", fromDate))
        ls.Add(New SqlParamValueEntity("ToDate", toDate))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            t = ds.Tables(0)
            t.TableName = "Entity"
            Return t
        End If
        Return t
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        spName = "OtherTrans_GetList"
        ' Calls the same procedure as spName, written as a literal here.
        Dim ds As DataSet = OtherTransDataAccess.GetAction("OtherTrans_GetList", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objOtherTran As New OtherTransEntity(row)
                ' Hashtable.Add throws ArgumentException on a key already present or on a Nothing
                ' key, so two rows with the same ID make the whole call fail instead of keeping
                ' one of them.
                result.Add(objOtherTran.ID, objOtherTran)
            Next
        End If
        Return result
    End Function
    '''<summary>
    ''' Get list isActive 
    ''' True : la vat dag active 
    ''' False : Vat tu xoa
    ''' </summary>
    ''' <returns>ArrayList containt Entity</returns>
    Public Shared Function GetArrListActive() As ArrayList
        ' Same row-to-entity loop as GetListArr, but against the active-list procedure.
        Dim result As New ArrayList
        spName = "OtherTrans_GetListActive"
        Dim ds As DataSet = OtherTransDataAccess.GetAction(spName, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objOtherTran As New OtherTransEntity(row)
                result.Add(objOtherTran)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    '''  List so chung tu nhap tu dong
    ''' </summary>
    Public Shared Function ListByTransTypeID_Month_Year_Autogeny(ByVal transTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As ArrayList
        ' Same TransTypeID, Month and Year parameters as ListByTransTypeID_Month_Year; only the
        ' procedure name differs. IsAutoGenyVoucher calls this same procedure and reports only
        ' whether it returned rows.
        Dim result As New ArrayList
        spName = "OtherTrans_ListByTransTypeID_Month_Year_Autogeny"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", transTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objOtherTran As New OtherTransEntity(row)
                result.Add(objOtherTran)
            Next
        End If
        Return result
    End Function
    '''<summary>
    ''' Get all list OtherTrans
    ''' note: Ban dang su dung funtion nay nhung van dat lai ten phuong thuc nay vi mot so cho su dung funtion nay
    ''' </summary>
    Public Shared Function ListByTransTypeID_Month_Year(ByVal transTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As ArrayList
        Dim result As New ArrayList
        spName = "OtherTrans_ListByTransTypeID_Month_Year"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", transTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objOtherTran As New OtherTransEntity(row)
                result.Add(objOtherTran)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Get entire list sort by TransTypeID
    ''' Note: Ban neen su dung day thay vi cai ben tren
    ''' </summary>
    Public Shared Function ListByStrTransTypeID_Month_Year(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer) As ArrayList
        ' Sends the type as a string under the same "TransTypeID" name the integer overload uses,
        ' so how the string is read is left to the procedure.
        Dim result As New ArrayList
        spName = "OtherTrans_ListByStrTransTypeID_Month_Year"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim objOtherTran As New OtherTransEntity(row)
                result.Add(objOtherTran)
            Next
        End If
        Return result
    End Function


    ''' <summary>
    ''' Unlike GetListTable, the returned table keeps whatever name the DataSet gave it.
    ''' </summary>
    Public Shared Function GetTableListActive() As DataTable
        spName = "OtherTrans_GetListActive"
        Dim ds As DataSet = OtherTransDataAccess.GetAction(spName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    '''<summary>
    ''' Get Item
    ''' </summary>
    ''' <returns>Entity</returns>
    Public Shared Function GetItemByKey(ByVal ID As String) As OtherTransEntity
        ' Only ID is set on the fresh entity before it is passed as the parameter object. Only the
        ' first returned row becomes the result, and no rows gives Nothing, so callers must check
        ' for Nothing.
        entity = New OtherTransEntity
        entity.ID = ID
        Dim ds As DataSet = OtherTransDataAccess.GetAction("OtherTrans_GetItemByKey", entity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New OtherTransEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    '''<summary>
    ''' Get Item entity by appVoucherID
    ''' </summary>
    ''' <returns>Entity</returns>
    Public Shared Function GetItemByAppVoucherID(ByVal appVoucherID As String) As OtherTransEntity
        ' Same pattern as GetItemByKey, keyed on AppVoucherID; extra rows beyond the first are
        ' ignored.
        entity = New OtherTransEntity
        entity.AppVoucherID = appVoucherID
        Dim ds As DataSet = OtherTransDataAccess.GetAction("OtherTrans_GetItemByAppVoucherID", entity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New OtherTransEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

#Region "Custom bussiness"

    Public Shared Function IsExistNumber(ByVal transTypeID As Integer, ByVal Number As String) As Boolean
        spName = "OtherTrans_IsExistNumber"
        ' TransTypeID and Number are the only fields set. The result is True exactly when the
        ' procedure returns at least one row, and False when the DataSet is Nothing.
        entity = New OtherTransEntity
        entity.TransTypeID = transTypeID
        entity.Number = Number
        Dim ds As DataSet = OtherTransDataAccess.GetAction(spName, entity)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Add new
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OtherTransEntity) As Integer
        ' The DataSet from GetAction is discarded and 1 is returned whatever the procedure did;
        ' only an exception from the data tier signals failure. Update, Save and Delete follow the
        ' same rule.
        spName = "OtherTrans_AddNew"
        OtherTransDataAccess.GetAction(spName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Update information
    ''' </summary>
    Public Shared Function Update(ByVal obj As OtherTransEntity) As Integer
        spName = "OtherTrans_Update"
        OtherTransDataAccess.GetAction(spName, obj)
        Return 1
    End Function
    '''<summary>
    ''' Insert or save entity object
    ''' </summary>
    Public Shared Function Save(ByVal obj As OtherTransEntity) As Integer
        ' Same call shape as AddNew and Update, with the whole entity passed as parameters to the
        ' Save procedure.
        spName = "OtherTrans_Save"
        OtherTransDataAccess.GetAction(spName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Delete
    ''' </summary>
    Public Shared Function Delete(ByVal obj As OtherTransEntity) As Integer
        ' The whole entity is passed, so which of its fields the Delete procedure reads is decided
        ' by that procedure.
        spName = "OtherTrans_Delete"
        OtherTransDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Update isActive
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        ' Status is typed Object and copied onto the entity unchanged; only ID and Status are set.
        spName = "OtherTrans_UpdateStatus"
        entity = New OtherTransEntity
        entity.ID = ID
        entity.Status = Status
        OtherTransDataAccess.GetAction("OtherTrans_UpdateStatus", entity)
        Return 1
    End Function


    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Loads every record through GetListHash on each call, so the cost grows with the table,
        ' and duplicate IDs in the data make this throw. The key match uses the Hashtable's
        ' default String equality, which is case-sensitive.
        Dim hash = GetListHash()
        If hash.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Tao so chung tu otherTrans
    ''' </summary>
    ''' <param name="transTypeID">ma tran typeID</param>
    ''' <param name="month">thang</param>
    ''' <param name="year">Nam</param>
    ''' <param name="sign">Ky tu dac biet</param>
    Public Shared Function GetNewNumberOtherTrans(ByVal transTypeID As Integer, ByVal month As Integer, ByVal year As Integer, Optional ByVal sign As String = "") As String
        ' Any exception inside this block, from the data tier, a missing row or a failed
        ' conversion, is reported by message box and the method returns String.Empty.
        Try
            spName = "OtherTrans_GetNumber"
            Dim ls As New ArrayList
            ls.Add(New SqlParamValueEntity("TransTypeID", transTypeID))
            ls.Add(New SqlParamValueEntity("Month", month))
            ls.Add(New SqlParamValueEntity("Year", year))
            ls.Add(New SqlParamValueEntity("Sign", sign))
            ' Month, year and sign go only to the procedure; sign is not used in the formatting
            ' below.
            Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
            If Not ds Is Nothing Then
                ' The first column of the first row is taken as the last number issued. With no
                ' rows, Rows(0) throws and the Catch returns String.Empty; a DBNull value becomes
                ' an empty string and goes to the "0001" branch.
                Dim lastNumber As String = ds.Tables(0).Rows(0).Item(0).ToString()
                Dim hasMonthYear As Boolean = True
                ' hasMonthYear stays True, which adds the month/year suffix, unless the config item
                ' exists and its value is exactly "0". The item is fetched twice, once for the
                ' Nothing check and once for the value.
                If ConfigBus.GetItemByKey(GlobalsConfig.sVoucherTypeOne) IsNot Nothing Then
                    If (ConfigBus.GetItemByKey(GlobalsConfig.sVoucherTypeOne).Value + String.Empty) = "0" Then
                        hasMonthYear = False
                    End If
                End If
                ' Only the first four characters are kept and read as an integer. "0012/0524"
                ' becomes "0012", then 13, then "00013", then Right gives "0013". Non-numeric
                ' leading characters make CInt throw. An input of 9999 gives "00010000", which
                ' Right cuts to "0000".
                If lastNumber.Length >= 4 Then
                    lastNumber = lastNumber.Substring(0, 4)
                    lastNumber = "000" & (CInt(lastNumber) + 1)
                    lastNumber = Right(lastNumber, 4)
                    ' With hasMonthYear True, the suffix is "/" plus a two-digit month and a two-digit
                    ' year. Month 5, year 2024 gives "/0524", so the result is "0013/0524". With
                    ' hasMonthYear False the result is the bare four digits.
                    Dim numberNew As String = lastNumber & IIf(hasMonthYear, "/" & Right("0" & month.ToString, 2) & Right(year.ToString, 2), String.Empty)
                    Return numberNew
                Else
                    ' Any last number shorter than four characters, the empty string included,
                    ' restarts the sequence at "0001", with the same optional month/year suffix.
                    Return "0001" & IIf(hasMonthYear, "/" & Right("0" & month.ToString, 2) & Right(year.ToString, 2), String.Empty)
                End If
            End If
        Catch ex As Exception
            ' Shows a UI message box from the business tier, then falls through to return
            ' String.Empty.
            MsgBox(ex.ToString)
        End Try
        Return String.Empty

    End Function

#Region "Pattern search"

    ''' <summary>
    ''' Search by Number
    ''' </summary>
    Public Shared Function SearchByNumber(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Every search method sends the same four pairs, TransTypeID, Month, Year and the search
        ' value under the name "Number". Only the procedure name differs between them. Each
        ' returns the first table or an empty DataTable.
        spName = "OtherTrans_SearchByNumber"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Search by date
    ''' </summary>
    Public Shared Function SearchByDate(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As DateTime) As DataTable
        ' The DateTime search value is still sent under the "Number" name, like the string
        ' searches.
        spName = "OtherTrans_SearchByDate"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Search by object name
    ''' </summary>
    Public Shared Function SearchByObjectName(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Object-name search; same parameter list and empty-table fallback as SearchByNumber.
        spName = "OtherTrans_SearchByObjectName"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Search by total amount
    ''' </summary>
    Public Shared Function SearchByTotalAmount(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Total-amount search; the amount arrives as a string and is passed through unconverted.
        spName = "OtherTrans_SearchByTotalAmount"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function


    ''' <summary>
    ''' Search by detail amount
    ''' </summary>
    Public Shared Function SearchByDetailAmount(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Detail-amount search; the string value is passed to the procedure as given.
        spName = "OtherTrans_SearchByDetailAmount"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Search by description
    ''' </summary>
    Public Shared Function SearchByDescription(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Description search; same four-pair parameter list as the other searches.
        spName = "OtherTrans_SearchByDescription"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Search by detail description
    ''' </summary>
    Public Shared Function SearchByDetailDescription(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Detail-description search; same four-pair parameter list as the other searches.
        spName = "OtherTrans_SearchByDetailDescription"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' Search all
    ''' </summary>
    Public Shared Function SearchAll(ByVal strTransTypeID As String, ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        ' Search across fields in one procedure; same four-pair parameter list as the single-field
        ' searches.
        spName = "OtherTrans_SearchAll"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", strTransTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        ls.Add(New SqlParamValueEntity("Number", strSearch))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

#End Region

    ''' <summary>
    ''' Here the Date pair is added before TransTypeID, and the integer type ID is sent rather than
    ''' a string. Returns the first table or an empty DataTable.
    ''' </summary>
    Public Shared Function ListByTransTypeID_Date(ByVal transTypeID As Integer, ByVal dat As Date) As DataTable
        spName = "OtherTrans_ListByTransTypeID_Date"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("Date", dat))
        ls.Add(New SqlParamValueEntity("TransTypeID", transTypeID))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' kiem tra xem co phai la danh cho chung tu nhap tu dong ko
    ''' </summary>
    Public Shared Function IsAutoGenyVoucher(ByVal transTypeID As Integer, ByVal month As Integer, ByVal year As Integer) As Boolean
        ' Reuses the procedure of ListByTransTypeID_Month_Year_Autogeny and returns True exactly
        ' when it yields at least one row; a Nothing DataSet and an empty table both give False.
        spName = "OtherTrans_ListByTransTypeID_Month_Year_Autogeny"
        Dim ls As New ArrayList
        ls.Add(New SqlParamValueEntity("TransTypeID", transTypeID))
        ls.Add(New SqlParamValueEntity("Month", month))
        ls.Add(New SqlParamValueEntity("Year", year))
        Dim ds As DataSet = OtherTransDataAccess.GetActionByAr(spName, ls)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function

End Class

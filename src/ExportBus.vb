' Runs the export-record stored procedures and reshapes their results. Each shared method sets a
' procedure name and builds its inputs, either as a new ExportEntity or as a list of
' SqlParamValueEntity name/value pairs. It then calls ExportDataAccess.GetAction or GetActionByAr
' and turns the returned DataSet into entities, a DataTable, a Hashtable, a flag or a string. When
' the DataSet is Nothing, the read methods return an empty list or table, Nothing or False, while
' the write methods ignore the result and return 1. GetNewNumberExport also reads the
' allowNumberDuplicated setting through ConfigBus to format the next document number.
Imports EntityTier
Imports DataAccessTier
Public Class ExportBus
    ''' <summary>
    ''' This entity and the procedure name below are shared by every method and overwritten at the
    ''' start of each call. Each thread has its own, so calls running at the same time do not mix.
    ''' </summary>
    <ThreadStatic()> Shared objEntity As ExportEntity
    ''' <summary>
    ''' The String.Empty initializer runs once, in the shared constructor, so other threads first
    ''' see Nothing here. Every method that reads this field assigns it beforehand.
    ''' </summary>
    <ThreadStatic()> Shared sprocName As String = String.Empty

    ''' <summary>
    ''' A Nothing DataSet yields an empty list. Otherwise each row of the first table becomes one
    ''' ExportEntity, kept in the order the procedure returns them.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim ar As New ArrayList()
        sprocName = "sy_Export_GetData"
        Dim ds As DataSet = ExportDataAccess.GetAction(sprocName, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim u As New ExportEntity(dr)
                ar.Add(u)
            Next
        End If
        Return ar
    End Function
    ''' <summary>
    ''' Returns the procedure's first table renamed to A1_Export. A Nothing DataSet or one with no
    ''' tables gives a new, unnamed empty table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dta As New DataTable
        sprocName = "sy_Export_GetData"
        Dim ds As DataSet = ExportDataAccess.GetAction(sprocName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dta = ds.Tables(0)
            ' The rename changes the table object that belongs to ds, not a copy.
            dta.TableName = "A1_Export"
            Return dta
        Else : Return dta
        End If
    End Function
    ''' <summary>
    ''' Returns the rows for a date range as the first result table, renamed to A1_Export like
    ''' GetListTable does. Missing results give an empty table.
    ''' </summary>
    Public Shared Function ListInTimePeriod(fromDate As DateTime, toDate As DateTime) As DataTable
        Dim dta As New DataTable
        sprocName = "sy_Export_ListInTimePeriod"
        Dim ar As New ArrayList()
        ar.Add(New SqlParamValueEntity("FromDate", fromDate))
        ar.Add(New SqlParamValueEntity("ToDate", toDate))

        ' GetActionByAr takes the name/value list in place of an entity, so the procedure gets
        ' FromDate and ToDate under those names.
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, ar)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dta = ds.Tables(0)
            dta.TableName = "A1_Export"
            Return dta
        Else : Return dta
        End If
    End Function
    ''' <summary>
    ''' Builds a lookup of all rows keyed by ExportEntity.ID. Hashtable.Add throws ArgumentException
    ''' on a repeated key, so two rows with the same ID make this call fail. isExist depends on this
    ''' method.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim ht As New Hashtable
        sprocName = "sy_Export_GetData"
        Dim ds As DataSet = ExportDataAccess.GetAction("sy_Export_GetData", Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim u As New ExportEntity(dr)
                ht.Add(u.ID, u)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    ''' Same shape as GetListArr, but calls the procedure that returns active records.
    ''' </summary>
    Public Shared Function GetArrListActive() As ArrayList
        Dim ar As New ArrayList()
        sprocName = "sy_Export_GetDataActive"
        Dim ds As DataSet = ExportDataAccess.GetAction(sprocName, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim u As New ExportEntity(dr)
                ar.Add(u)
            Next
        End If
        Return ar
    End Function

    ''' <summary>
    ''' Filters by export type and by a month/year pair, sent as three named parameters, and returns
    ''' one entity per row of the first table.
    ''' </summary>
    Public Shared Function ListByExportTypeID_Month_Year(ExportTypeID As Integer, month As Integer, year As Integer) As ArrayList
        Dim ar As New ArrayList()
        sprocName = "sy_Export_ListByExportTypeID_Month_Year"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", ExportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim u As New ExportEntity(dr)
                ar.Add(u)
            Next
        End If
        Return ar
    End Function

    ''' <summary>
    ''' Returns the first table as the procedure delivers it, without the A1_Export rename that
    ''' GetListTable applies.
    ''' </summary>
    Public Shared Function GetTableListActive() As DataTable
        sprocName = "sy_Export_GetDataActive"
        Dim ds As DataSet = ExportDataAccess.GetAction(sprocName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    ''' <summary>
    ''' Only ID is set on the probe entity, so it carries the key to GetAction. The first row of the
    ''' first table becomes the result, and no rows or a Nothing DataSet give Nothing.
    ''' </summary>
    Public Shared Function GetItemByKey(ID As String) As ExportEntity
        objEntity = New ExportEntity()
        objEntity.ID = ID
        Dim ds As DataSet = ExportDataAccess.GetAction("sy_Export_GetItemByKey", objEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New ExportEntity(ds.Tables(0).Rows(0))
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reports True when the procedure returns at least one row for this export type and number
    ''' pair, and False when it returns none or a Nothing DataSet.
    ''' </summary>
    Public Shared Function IsExistNumber(exportTypeID As Integer, Number As String) As Boolean
        sprocName = "sy_Export_IsExistNumber"
        objEntity = New ExportEntity()
        objEntity.ExportTypeID = exportTypeID
        objEntity.Number = Number

        Dim ds As DataSet = ExportDataAccess.GetAction(sprocName, objEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The DataSet returned by the procedure is discarded and 1 is returned in every case. This
    ''' holds for AddNew, Update, Save and Delete alike, so the return value says nothing about rows
    ''' affected.
    ''' </summary>
    Public Shared Function AddNew(obj As ExportEntity) As Integer

        sprocName = "sy_Export_AddNew"

        ExportDataAccess.GetAction(sprocName, obj)
        Return 1
    End Function

    Public Shared Function Update(obj As ExportEntity) As Integer
        sprocName = "sy_Export_Update"
        ExportDataAccess.GetAction(sprocName, obj)

        Return 1

    End Function

    Public Shared Function Save(obj As ExportEntity) As Integer

        sprocName = "sy_Export_Save"
        ExportDataAccess.GetAction(sprocName, obj)

        Return 1
    End Function

    Public Shared Function Delete(obj As ExportEntity) As Integer

        sprocName = "sy_Export_Delete"
        ExportDataAccess.GetAction(sprocName, obj)


        Return 1
    End Function

    ''' <summary>
    ''' Builds an entity holding only ID and Status and passes it to the status-update procedure.
    ''' Status is typed Object, so any value the entity's Status property accepts can be passed.
    ''' </summary>
    Public Shared Function UpdateStatus(ID As String, Status As Object) As Integer

        sprocName = "sy_Export_UpdateStatus"
        objEntity = New ExportEntity()
        objEntity.ID = ID
        objEntity.Status = Status
        ExportDataAccess.GetAction("sy_Export_UpdateStatus", objEntity)

        Return 1
    End Function


    ''' <summary>
    ''' Loads every record through GetListHash and checks whether ID is one of its keys. For
    ''' example, with stored IDs "A" and "B", isExist("B") is True and isExist("C") is False. Cost
    ''' grows with table size, and duplicate IDs make it throw.
    ''' </summary>
    Public Shared Function isExist(ID As String) As Boolean
        Dim found As Boolean = False

        If GetListHash.ContainsKey(ID) Then found = True
        Return found
    End Function

    ''' <summary>
    ''' Builds the next document number for an export type and month. The procedure's first cell
    ''' supplies the current number, whose first four characters are incremented and zero-padded to
    ''' four digits. A "/MMYY" suffix is added unless the allowNumberDuplicated setting is "0". Any
    ''' exception is shown in a message box and an empty string is returned.
    ''' </summary>
    Public Shared Function GetNewNumberExport(exportTypeID As Integer, month As Integer, year As Integer) As String
        Try
            Dim s As String = String.Empty
            sprocName = "sy_Export_GetNewNumber"
            Dim ar As New ArrayList()
            ar.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
            ar.Add(New SqlParamValueEntity("month", month))
            ar.Add(New SqlParamValueEntity("year", year))
            Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, ar)
            If ds Is Nothing Then Return String.Empty
            Dim number As String
            ' Reads the first cell of the first row. An empty result set throws here and ends in
            ' the Catch block.
            number = ds.Tables(0).Rows(0)(0).ToString
            Dim isAddMonthYear As Boolean = True
            ' Appending String.Empty turns a Nothing Value into "", so a missing setting or any
            ' value other than "0" keeps the month/year suffix.
            If Not ConfigBus.GetItemByKey("allowNumberDuplicated") Is Nothing AndAlso ConfigBus.GetItemByKey("allowNumberDuplicated").Value & String.Empty = "0" Then
                isAddMonthYear = False
            End If
            ' Worked example: a stored "0041/0324" with month 3 and year 2024 becomes "0041", then
            ' 42, then "000042", then "0042", giving "0042/0324". A stored "9999" gives
            ' "000010000", and Right keeps "0000". Non-numeric leading characters make CInt throw
            ' into the Catch block.
            If number.Length >= 4 Then
                number = number.Substring(0, 4)
                number = "0000" & CStr(CInt(number) + 1)
                number = Right(number, 4)
                s = number & IIf(isAddMonthYear, "/" & Right("0" & month.ToString, 2) & Right(year.ToString, 2), "")
                Return s
            Else
                ' Shorter or empty stored values start the sequence at 0001, for example
                ' "0001/0324" for March 2024 with the suffix on.
                Return "0001" & IIf(isAddMonthYear, "/" & Right("0" & month.ToString, 2) & Right(year.ToString, 2), "")
            End If
        Catch ex As Exception
            ' MsgBox shows a modal dialog, so this path needs an interactive session.
            MsgBox(ex.ToString())
            Return String.Empty
        End Try


    End Function
    ''' <summary>
    ''' Each search method sends the same four named parameters (ExportTypeID, month, year,
    ''' strSearch) and differs only in the procedure it calls. Each returns the first table, or an
    ''' empty table when there is no result.
    ''' </summary>
    Public Shared Function SearchByNumber(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable

        sprocName = "sy_Export_SearchByNumber"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    ''' <summary>
    ''' strSearch is a DateTime here and is passed to the procedure as a date value rather than as
    ''' text.
    ''' </summary>
    Public Shared Function SearchByDate(exportTypeID As Integer, month As Integer, year As Integer, strSearch As DateTime) As DataTable

        sprocName = "sy_Export_SearchByDate"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    Public Shared Function SearchByObjectName(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable

        sprocName = "sy_Export_SearchByObjectName"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    Public Shared Function SearchByTotalAmount(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable

        sprocName = "sy_Export_SearchByTotalAmount"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    Public Shared Function SearchByDetailAmount(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable

        sprocName = "sy_Export_SearchByDetailAmount"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    Public Shared Function SearchByDescription(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable

        sprocName = "sy_Export_SearchByDescription"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    Public Shared Function SearchByDetailDescription(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable

        sprocName = "sy_Export_SearchByDetailDescription"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function


    ''' <summary>
    ''' Passes the same four parameters to the procedure that searches across all fields.
    ''' </summary>
    Public Shared Function SearchAll(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable
        sprocName = "sy_Export_SearchAll"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    ''' <summary>
    ''' Same parameters as SearchAll, sent to the procedure variant used for invoices.
    ''' </summary>
    Public Shared Function SearchAllForInvoice(exportTypeID As Integer, month As Integer, year As Integer, strSearch As String) As DataTable
        sprocName = "sy_Export_SearchAllForInvoice"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("strSearch", strSearch))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    ''' <summary>
    ''' InvoiceID goes last in the list, after the export type, month and year parameters.
    ''' </summary>
    Public Shared Function ListByInvoiceID(InvoiceID As String, exportTypeID As Integer, month As Integer, year As Integer) As DataTable
        sprocName = "sy_Export_ListByInvoiceID"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("ExportTypeID", exportTypeID))
        list.Add(New SqlParamValueEntity("month", month))
        list.Add(New SqlParamValueEntity("year", year))
        list.Add(New SqlParamValueEntity("InvoiceID", InvoiceID))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row converted with CStr, or Nothing when there is no row
    ''' or no DataSet. Like GetItemByKey, it passes the key through an entity and leaves sprocName
    ''' untouched.
    ''' </summary>
    Public Shared Function GetAmountByKey(ID As String) As String
        objEntity = New ExportEntity()
        objEntity.ID = ID
        Dim ds As DataSet = ExportDataAccess.GetAction("sy_Export_GetAmountByKey", objEntity)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return CStr(ds.Tables(0).Rows(0)(0))
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Filters by year alone, with no export type or month, and returns the first table or an empty
    ''' one.
    ''' </summary>
    Public Shared Function ListByYear(year As Integer) As DataTable
        sprocName = "sy_Export_ListByYear"
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("year", year))
        Dim ds As DataSet = ExportDataAccess.GetActionByAr(sprocName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else : Return New DataTable()
        End If
    End Function
End Class

' Starts month-end closing procedures: each method builds a list of named SqlParamValueEntity
' pairs and passes it to AutoCloseEntriesDataAccess.GetActionByAr. InsertOther passes a full entry
' with debit and credit accounts and details, amounts, rate and description, while InsertProfit,
' InsertVat and PurchasingExpense pass only identifiers, update time, user, status and the month
' and year. Every method sends a date in year 1900 or earlier as Nothing, and each returns 1
' whatever the procedure did.
Imports DataAccessTier
Imports EntityTier
Public Class AutoCloseEntriesBus
    'ghi nhan tu do ton cuoi thang 
    Public Shared Function InsertOther(ByVal ID As String, ByVal IDDetail As String, ByVal debitAccount As String, _
                                       ByVal debitDetail1 As String, ByVal debitDetail2 As String, ByVal creditAccount As String, ByVal creditDetail1 As String, _
                                       ByVal creditDetail2 As String, ByVal source As String, ByVal amount As Object, ByVal amount2 As Object, _
                                       ByVal description As String, ByVal rate As Object, ByVal updateTime As Date, ByVal userID As String, ByVal status As Integer, ByVal month As Integer, ByVal year As Integer) As Int32
        ' The procedure name is a local variable here, so these methods keep no shared class state
        ' between calls.
        Dim sprocName As String = "usp_AutoCloseEntries_InsertOther"
        Dim lstParam As New ArrayList

        lstParam.Add(New SqlParamValueEntity("prmID", ID))
        lstParam.Add(New SqlParamValueEntity("prmIDDetail", IDDetail))
        lstParam.Add(New SqlParamValueEntity("prmDebitAccount", debitAccount))
        lstParam.Add(New SqlParamValueEntity("prmDebitDetail1", debitDetail1))
        lstParam.Add(New SqlParamValueEntity("prmDebitDetail2", debitDetail2))
        lstParam.Add(New SqlParamValueEntity("prmCreditAccount", creditAccount))
        lstParam.Add(New SqlParamValueEntity("prmCreditDetail1", creditDetail1))
        lstParam.Add(New SqlParamValueEntity("prmCreditDetail2", creditDetail2))

        lstParam.Add(New SqlParamValueEntity("prmSource", source))
        ' amount, amount2 and rate are Object, so a caller can pass Nothing or any numeric type
        ' and the value is handed over as given.
        lstParam.Add(New SqlParamValueEntity("prmAmount", amount))
        lstParam.Add(New SqlParamValueEntity("prmAmount2", amount2))

        lstParam.Add(New SqlParamValueEntity("prmDescription", description))
        lstParam.Add(New SqlParamValueEntity("prmRate", rate))
        ' IIf picks Nothing for any year of 1900 or earlier, so an unset Date (year 1) reaches the
        ' procedure as Nothing while a date in 1901 passes through; IIf evaluates both branches,
        ' which has no side effect here.
        lstParam.Add(New SqlParamValueEntity("prmUpdateTime", IIf(updateTime.Year <= 1900, Nothing, updateTime)))
        lstParam.Add(New SqlParamValueEntity("prmUserID", userID))

        ' status, month and year are sent as given, with no range check on month or year.
        lstParam.Add(New SqlParamValueEntity("prmStatus", status))
        lstParam.Add(New SqlParamValueEntity("prmMonth", month))
        lstParam.Add(New SqlParamValueEntity("prmYear", year))

        ' The result is discarded and 1 is returned even if the procedure writes nothing, so
        ' failure shows only as an exception.
        AutoCloseEntriesDataAccess.GetActionByAr(sprocName, lstParam)
        Return 1
    End Function

    ''' <summary>
    ''' Takes no account or amount parameters: only identifiers, update time, user, status and
    ''' period are sent.
    ''' </summary>
    Public Shared Function InsertProfit(ByVal ID As String, ByVal IDDetail As String, _
                                       ByVal updateTime As Date, ByVal userID As String, ByVal status As Integer, ByVal month As Integer, ByVal year As Integer) As Int32


        Dim sprocName As String = "usp_AutoCloseEntries_Profit"
        Dim lstParam As New ArrayList

        lstParam.Add(New SqlParamValueEntity("prmID", ID))
        lstParam.Add(New SqlParamValueEntity("prmIDDetail", IDDetail))

        ' Same 1900 cutoff as InsertOther, turning an unset date into Nothing.
        lstParam.Add(New SqlParamValueEntity("prmUpdateTime", IIf(updateTime.Year <= 1900, Nothing, updateTime)))
        lstParam.Add(New SqlParamValueEntity("prmUserID", userID))

        lstParam.Add(New SqlParamValueEntity("prmStatus", status))
        lstParam.Add(New SqlParamValueEntity("prmMonth", month))
        lstParam.Add(New SqlParamValueEntity("prmYear", year))

        AutoCloseEntriesDataAccess.GetActionByAr(sprocName, lstParam)
        Return 1
    End Function

    ''' <summary>
    ''' Same seven parameters as InsertProfit; only the procedure called differs.
    ''' </summary>
    Public Shared Function InsertVat(ByVal ID As String, ByVal IDDetail As String, _
                                    ByVal updateTime As Date, ByVal userID As String, ByVal status As Integer, ByVal month As Integer, ByVal year As Integer) As Int32

        Dim sprocName As String = "usp_AutoCloseEntries_Vat"
        Dim lstParam As New ArrayList

        lstParam.Add(New SqlParamValueEntity("prmID", ID))
        lstParam.Add(New SqlParamValueEntity("prmIDDetail", IDDetail))
        lstParam.Add(New SqlParamValueEntity("prmUpdateTime", IIf(updateTime.Year <= 1900, Nothing, updateTime)))
        lstParam.Add(New SqlParamValueEntity("prmUserID", userID))

        lstParam.Add(New SqlParamValueEntity("prmStatus", status))
        lstParam.Add(New SqlParamValueEntity("prmMonth", month))
        lstParam.Add(New SqlParamValueEntity("prmYear", year))
        AutoCloseEntriesDataAccess.GetActionByAr(sprocName, lstParam)
        Return 1
    End Function
    ''' <summary>
    ''' Same parameter set and call shape as InsertVat and InsertProfit despite lacking the Insert
    ''' prefix in its name.
    ''' </summary>
    Public Shared Function PurchasingExpense(ByVal ID As String, ByVal IDDetail As String, _
                                   ByVal updateTime As Date, ByVal userID As String, ByVal status As Integer, ByVal month As Integer, ByVal year As Integer) As Int32

        Dim sprocName As String = "usp_AutoCloseEntries_ExpensesPurchasing"
        Dim lstParam As New ArrayList

        lstParam.Add(New SqlParamValueEntity("prmID", ID))
        lstParam.Add(New SqlParamValueEntity("prmIDDetail", IDDetail))
        lstParam.Add(New SqlParamValueEntity("prmUpdateTime", IIf(updateTime.Year <= 1900, Nothing, updateTime)))
        lstParam.Add(New SqlParamValueEntity("prmUserID", userID))

        lstParam.Add(New SqlParamValueEntity("prmStatus", status))
        lstParam.Add(New SqlParamValueEntity("prmMonth", month))
        lstParam.Add(New SqlParamValueEntity("prmYear", year))

        AutoCloseEntriesDataAccess.GetActionByAr(sprocName, lstParam)
        Return 1
    End Function
End Class

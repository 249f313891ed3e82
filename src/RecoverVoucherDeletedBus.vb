' Runs one stored procedure per voucher kind to list records for a given month and year, plus one
' procedure that recovers a single record by ID and table name. Every method follows the same
' path. It stores the procedure name in the per-thread procName field, builds an ArrayList of
' SqlParamValueEntity name/value pairs, and passes both to
' RecoverVoucherDeletedDataAccess.GetActionByAr. The list methods return the first table of the
' resulting DataSet, or a new empty DataTable when the DataSet is Nothing. The recover method
' ignores the result and returns 1. Each method assigns procName before using it, so the methods
' can be called in any order.
Imports System.Data
Imports EntityTier
Imports DataAccessTier

Public Class RecoverVoucherDeletedBus
    ''' <summary>
    ''' Because this field is ThreadStatic, each thread holds its own copy. Two threads calling
    ''' these shared methods at once therefore cannot overwrite each other's procedure name between
    ''' the assignment and the data access call.
    ''' </summary>
    <ThreadStatic()> Private Shared procName As String = String.Empty

    Public Shared Function ListAll(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            ' For month 3 the list now holds @Month=3 followed by the year. This is the two-entry
            ' shape that ListAll, ListOthers, ListImport, ListExport, ListInnerImExport,
            ' ListSaleReturn, ListStockTransfer and ListOffBalanceItem all send.
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            ' Only a Nothing DataSet becomes an empty table. A DataSet with no tables makes
            ' Tables(0) throw, and the Catch passes that to the caller. The fallback table has no
            ' columns, so callers that read columns by name should check Columns or Rows.Count
            ' first.
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            ' Any exception from building parameters or from the data access call reaches the
            ' caller. None of these methods turns a failure into an empty result.
            Throw ex
        End Try
    End Function
    Public Shared Function ListReceipt(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedReceiptGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))
            ' @TypeID is sent as given, including 0 or negative values. Whatever filtering it
            ' causes is left entirely to the stored procedure.
            pList.Add(New SqlParamValueEntity("@TypeID", typeID))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the same three-parameter shape as ListReceipt; only the procedure name differs.
    ''' </summary>
    Public Shared Function ListExpense(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedExpenseGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))
            pList.Add(New SqlParamValueEntity("@TypeID", typeID))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            ' A Nothing DataSet becomes an empty DataTable here, exactly as in the other list
            ' methods.
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the same three-parameter shape as ListReceipt, running the debit note procedure
    ''' instead.
    ''' </summary>
    Public Shared Function ListDebitNote(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedDebitNoteGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))
            pList.Add(New SqlParamValueEntity("@TypeID", typeID))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the same three-parameter shape as ListReceipt, running the credit note procedure
    ''' instead.
    ''' </summary>
    Public Shared Function ListCreditNote(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedCreditNoteGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))
            pList.Add(New SqlParamValueEntity("@TypeID", typeID))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the same three-parameter shape as ListReceipt, running the bank procedure instead.
    ''' </summary>
    Public Shared Function ListBank(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedBankGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))
            pList.Add(New SqlParamValueEntity("@TypeID", typeID))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Like ListAll, this takes only month and year. The two-parameter methods from here to
    ''' ListOffBalanceItem differ only in the procedure name assigned on their first line.
    ''' </summary>
    Public Shared Function ListOthers(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedOthersGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the two-parameter shape of ListOthers, running the import procedure.
    ''' </summary>
    Public Shared Function ListImport(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedImportGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the two-parameter shape of ListOthers, running the export procedure.
    ''' </summary>
    Public Shared Function ListExport(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedExportGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function ListInnerImExport(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedInnerImExportGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function ListSaleReturn(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedSaleReturnGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the two-parameter shape of ListOthers, running the stock transfer procedure.
    ''' </summary>
    Public Shared Function ListStockTransfer(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedStockTransferGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' This has the two-parameter shape of ListOthers, running the off-balance item procedure.
    ''' </summary>
    Public Shared Function ListOffBalanceItem(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            procName = "spRecoverVoucherDeletedOffBalanceItemGetAll"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@Month", month))
            pList.Add(New SqlParamValueEntity("@Year", year))

            Dim ds As DataSet = RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            If ds IsNot Nothing Then Return ds.Tables(0)
            Return New DataTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function RecoverVoucherByID_tableName(ByVal ID As String, ByVal tableName As String) As Integer
        Try
            procName = "spRecoverVoucherDeletedGetAllItemByID"

            'Create the ArrayList for storing the parameters
            Dim pList As New ArrayList

            'Add paramaters in pList
            pList.Add(New SqlParamValueEntity("@ID", ID))
            pList.Add(New SqlParamValueEntity("@TableName", tableName))

            ' The DataSet this call returns is discarded, so the call matters only for what the
            ' stored procedure does in the database.
            DataAccessTier.RecoverVoucherDeletedDataAccess.GetActionByAr(procName, pList)
            ' This returns 1 whenever GetActionByAr returns without throwing. The value never
            ' signals failure; a failure reaches the caller only as the exception rethrown below.
            Return 1

        Catch ex As Exception
            ' Callers must handle errors from the recover procedure themselves, since this method
            ' neither logs nor converts them.
            Throw ex
        End Try
    End Function

End Class

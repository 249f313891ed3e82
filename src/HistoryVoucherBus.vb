' Wraps a family of voucher history lookups as shared functions. Each one writes a stored
' procedure name into the shared spName field and builds an ArrayList of named SqlParamValueEntity
' values. It then hands both to HistoryVoucherDataAccess.GetActionByAr. The returned DataSet is
' reduced to its first table, or to a new empty DataTable when the access layer returns Nothing,
' so callers never receive Nothing. Exceptions are caught only to be rethrown, leaving error
' handling to the caller, and the functions share no state beyond spName.
Imports System.Data
Imports EntityTier
Imports DataAccessTier
Public Class HistoryVoucherBus

#Region "Table SQ_ACT"
    ''' <summary>
    ''' Marked ThreadStatic, so each thread holds its own copy, and a call on one thread cannot
    ''' change the procedure name another thread is about to pass. The initializer runs on only one
    ''' thread, but every function here assigns the field before reading it, so no thread ever reads
    ''' an unset value.
    ''' </summary>
    <ThreadStatic()> Private Shared spName As String = String.Empty
    ''' <summary>
    ''' Lists SQ_ACT history filtered by month and year only. Both values are passed on unchecked,
    ''' so a month of 0 or 13 reaches the procedure as given.
    ''' </summary>
    Public Shared Function ListAll(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_ACT_SEARCH"
            ' Each entry pairs a parameter name with its value. These names need to line up with
            ' what the procedure declares, so renaming one here means renaming it there too.
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            ' A Nothing DataSet becomes an empty table, so callers can bind or loop without a null
            ' check. A DataSet that comes back with no tables would instead make Tables(0) throw.
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            ' Rethrows whatever the access layer raised; nothing is logged or swallowed at this
            ' level.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ListAll, with a third TypeID_ value so one month's receipts can be narrowed to
    ''' a single type.
    ''' </summary>
    Public Shared Function ListReceipt(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_REC_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))
            arr.Add(New SqlParamValueEntity("TypeID_", typeID))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Expense lookup taking the same month, year and type filter as ListReceipt, sent to its own
    ''' procedure.
    ''' </summary>
    Public Shared Function ListExpense(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_EXP_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))
            arr.Add(New SqlParamValueEntity("TypeID_", typeID))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Debit note lookup with the same three filters, differing from the expense lookup only in the
    ''' procedure name.
    ''' </summary>
    Public Shared Function ListDebitNote(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_DEB_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))
            arr.Add(New SqlParamValueEntity("TypeID_", typeID))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Credit note lookup using month, year and type, with the same empty-table fallback.
    ''' </summary>
    Public Shared Function ListCreditNote(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_CRE_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))
            arr.Add(New SqlParamValueEntity("TypeID_", typeID))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Bank lookup, the last of the type-filtered searches, built the same way as the receipt
    ''' search.
    ''' </summary>
    Public Shared Function ListBank(ByVal typeID As Integer, ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_BNK_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))
            arr.Add(New SqlParamValueEntity("TypeID_", typeID))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Month-and-year search like ListAll, with no type filter, for the remaining voucher kind.
    ''' </summary>
    Public Shared Function ListOthers(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_OTH_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Import lookup, taking only month and year.
    ''' </summary>
    Public Shared Function ListImport(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_INV_IMP_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Export lookup, built exactly like the import lookup but against its own procedure.
    ''' </summary>
    Public Shared Function ListExport(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_INV_EXP_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Month-and-year search for inner import and export vouchers.
    ''' </summary>
    Public Shared Function ListInnerImExport(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_INV_IOEXP_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Sale return lookup, filtered by month and year with no type value.
    ''' </summary>
    Public Shared Function ListSaleReturn(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_SR_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Stock transfer lookup using the same two-parameter pattern.
    ''' </summary>
    Public Shared Function ListStockTransfer(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_INV_TST_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Off-balance item lookup, the final month-and-year search in this group.
    ''' </summary>
    Public Shared Function ListOffBalanceItem(ByVal month As Integer, ByVal year As Integer) As DataTable
        Try
            spName = "GET_SQ_INV_IADJ_OB_SEARCH"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("Month_", month))
            arr.Add(New SqlParamValueEntity("Year_", year))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other lookups, this one keys on a root identifier and a table name rather than a
    ''' period. Both strings are passed through unchanged to fetch the modification rows for that
    ''' root ID in the named table.
    ''' </summary>
    Public Shared Function ListVoucherModifyByRootID_TableName(ByVal rootID As String, ByVal tableName As String) As DataTable
        Try
            spName = "GET_SQ_MODIFY_ACT"
            Dim arr As New ArrayList
            arr.Add(New EntityTier.SqlParamValueEntity("RootID_", rootID))
            arr.Add(New SqlParamValueEntity("TableName_", tableName))

            Dim ds As DataSet = HistoryVoucherDataAccess.GetActionByAr(spName, arr)
            If Not ds Is Nothing Then
                Return ds.Tables(0)
            Else
                Return New DataTable
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class

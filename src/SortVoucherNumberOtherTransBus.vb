' Passes a month, year and transaction type ID to the VoucherNumber_OtherTrans procedure through
' SortVoucherNumberOtherTransDataAccess, and throws any failure again.
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier


Public Class SortVoucherNumberOtherTransBus

    <ThreadStatic()> Private Shared ProcName As String = String.Empty

    Public Shared Sub SortVoucherNumberOtherTrans(ByVal month As Integer, ByVal year As Integer, ByVal transTypeID As Integer)
        Try
            ProcName = "VoucherNumber_OtherTrans"
            Dim ListValue As New ArrayList
            ListValue.Add(New SqlParamValueEntity("@Month", month))
            ListValue.Add(New SqlParamValueEntity("@Year", year))
            ' Unlike SortVoucherNumberBus, the transaction type travels as a parameter instead of
            ' being chosen by method and procedure name.
            ListValue.Add(New SqlParamValueEntity("@TransTypeID", transTypeID))
            SortVoucherNumberOtherTransDataAccess.GetActionByAr(ProcName, ListValue)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub
End Class

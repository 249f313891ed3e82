' Reads and writes invoice-voucher records through Invoice_VoucherDataAccess, keyed by VoucherID.
' Besides the usual list, table, hash and write calls, it runs single-value queries
' (GetMaxInvoice, CheckForPrintInvoice, GetTaxRate and SelectParam), each reading the first cell
' of the first row of the first table. Named parameters go as SqlParamValueEntity pairs through
' GetActionByAr, while key lookups pass an entity to GetAction. Both fields are ThreadStatic, so
' the last action and probe entity stay on their own thread.
Imports DataAccessTier
Imports EntityTier

Public Class Invoice_VoucherBus
    ''' <summary>
    ''' Per-thread probe that GetItemByKey fills with only VoucherID.
    ''' </summary>
    <ThreadStatic()> Private Shared Invoice_Voucher As Invoice_VoucherEntity
    <ThreadStatic()> Private Shared strSql As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim lstInvoice_Voucher As New ArrayList()
        strSql = SqlAction.SELECT_ALL
        Dim ds As DataSet = Invoice_VoucherDataAccess.GetAction(strSql, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New Invoice_VoucherEntity(row)
                'load listInvoice_Voucher
                lstInvoice_Voucher.Add(obj)
            Next
        End If
        Return lstInvoice_Voucher
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable()
        Dim ds As DataSet
        strSql = SqlAction.SELECT_ALL
        ds = Invoice_VoucherDataAccess.GetAction(strSql, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "Invoice_Voucher"
            Return dt
        End If
        Return dt
    End Function


    ''' <summary>
    ''' Keys are VoucherID values, so two rows with the same voucher make Hashtable.Add throw
    ''' ArgumentException.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim ht As New Hashtable()
        strSql = SqlAction.SELECT_ALL
        Dim ds As DataSet
        ds = Invoice_VoucherDataAccess.GetAction(SqlAction.SELECT_ALL, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New Invoice_VoucherEntity(row)
                ht.Add(obj.VoucherID, obj)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    ''' Only the first matching row becomes the result, and Nothing comes back when none match.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal voucherID As String) As Invoice_VoucherEntity
        Invoice_Voucher = New Invoice_VoucherEntity
        Invoice_Voucher.VoucherID = voucherID
        Dim ds As DataSet = Invoice_VoucherDataAccess.GetAction(SqlAction.SELECT_BY_KEY, Invoice_Voucher)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New Invoice_VoucherEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 1 comes back whatever GetAction does, so only an exception from the data layer would tell
    ''' the caller something failed. Update, Save and Delete below share this shape.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As Invoice_VoucherEntity) As Integer
        strSql = SqlAction.INSERT
        Invoice_VoucherDataAccess.GetAction(strSql, obj)
        Return 1
    End Function


    Public Shared Function Update(ByVal obj As Invoice_VoucherEntity) As Integer
        strSql = SqlAction.UPDATE
        Invoice_VoucherDataAccess.GetAction(strSql, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As Invoice_VoucherEntity) As Integer
        strSql = SqlAction.SAVE
        Invoice_VoucherDataAccess.GetAction(strSql, obj)
        Return 1
    End Function


    Public Shared Function Delete(ByVal obj As Invoice_VoucherEntity) As Integer
        strSql = SqlAction.DELETE_BY_KEY
        Invoice_VoucherDataAccess.GetAction(strSql, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Reads every voucher and builds the hash on each call. The argument must equal a stored
    ''' VoucherID under Hashtable's default key equality.
    ''' </summary>
    Public Shared Function isExist(ByVal voucherID As String) As Boolean
        If GetListHash.ContainsKey(voucherID) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the first cell of the GetMaxInvoice result as text, joined with String.Empty by VB's
    ''' &amp; operator. The literal INVC is returned only when the data layer gives no DataSet or no
    ''' table.
    ''' </summary>
    Public Shared Function GetNewInvoiceNumber() As String
        strSql = SqlAction.GetMaxInvoice
        Dim ds As DataSet
        ds = Invoice_VoucherDataAccess.GetAction(strSql, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0).Rows(0).Item(0) & String.Empty
        Else
            Return "INVC"
        End If
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row as text, or "" when no row comes back.
    ''' Callers get no other status.
    ''' </summary>
    Public Shared Function CheckForPrintInvoice(ByVal voucherID As String, ByVal seriNumber As String, ByVal invoiceNumber As String, ByVal invoiceDate As Date) As String
        strSql = SqlAction.CheckForPrintInvoice

        Dim lst As New ArrayList()
        Dim ds As DataSet
        Dim dt As New DataTable()
        ' The four values go as VoucherID, SeriNumber, InvoiceNumber and InvoiceDate. The query
        ' behind CheckForPrintInvoice decides what the returned text holds.
        lst.Add(New SqlParamValueEntity("VoucherID", voucherID))
        lst.Add(New SqlParamValueEntity("SeriNumber", seriNumber))
        lst.Add(New SqlParamValueEntity("InvoiceNumber", invoiceNumber))
        lst.Add(New SqlParamValueEntity("InvoiceDate", invoiceDate))
        ds = Invoice_VoucherDataAccess.GetActionByAr(strSql, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            dt = ds.Tables(0)
            Return dt.Rows(0).Item(0) & String.Empty
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Month and year are sent as separate integers. The table keeps the data layer's name, and a
    ''' missing result gives a new column-less table.
    ''' </summary>
    Public Shared Function ListInvoiceByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        strSql = SqlAction.SelectByMonth_Year
        Dim dt As New DataTable()
        Dim ds As DataSet
        Dim lst As New ArrayList()
        lst.Add(New SqlParamValueEntity("Month", month))
        lst.Add(New SqlParamValueEntity("Year", year))
        ds = Invoice_VoucherDataAccess.GetActionByAr(strSql, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            Return dt
        End If
        Return dt
    End Function

    ''' <summary>
    ''' CInt rounds half to even, so a stored 7.5 reads as 8 and 8.5 also as 8. A DBNull cell
    ''' throws InvalidCastException. 0 is returned when no row comes back, which looks
    ''' the same as a real zero rate.
    ''' </summary>
    Public Shared Function GetTaxRateValue(ByVal voucherID As String, ByVal type As String) As Integer
        strSql = SqlAction.GetTaxRate
        Dim lst As New ArrayList()
        Dim ds As DataSet
        Dim dt As New DataTable()
        lst.Add(New SqlParamValueEntity("VoucherID", voucherID))
        ' The type argument travels under the parameter name TaxType, alongside VoucherID.
        lst.Add(New SqlParamValueEntity("TaxType", type))
        ds = Invoice_VoucherDataAccess.GetActionByAr(strSql, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            dt = ds.Tables(0)
            Return CInt(dt.Rows(0).Item(0))
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Same shape as GetTaxRateValue: the first cell goes through CInt, and 0 is returned when
    ''' no row comes back.
    ''' </summary>
    Public Shared Function GetPrintNumberByVoucherID(ByVal voucherID As String) As Integer
        strSql = SqlAction.SelectParam
        Dim lst As New ArrayList()
        Dim ds As DataSet
        Dim dt As New DataTable()
        ' VoucherID is the only parameter sent to the SelectParam action.
        lst.Add(New SqlParamValueEntity("VoucherID", voucherID))
        ds = Invoice_VoucherDataAccess.GetActionByAr(strSql, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            dt = ds.Tables(0)
            Return CInt(dt.Rows(0).Item(0))
        End If
        Return 0
    End Function
End Class

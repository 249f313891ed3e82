' Manages rows that link an invoice to an import detail through Invoice_impdtDataAccess. Each row
' is identified by the pair InvoiceID and ImportDetailID rather than one key. List and table reads
' mirror the other classes, while GetListHash and isExist join the pair with a tab into one string
' key. ListDataByInvoiceID and GetItemByKey fill the per-thread _imp entity with the key parts
' they need before calling GetAction.
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier


Public Class Invoice_impdtBus
    ''' <summary>
    ''' Per-thread probe: ListDataByInvoiceID sets only InvoiceID, while GetItemByKey sets both key
    ''' parts.
    ''' </summary>
    <ThreadStatic()> Private Shared _imp As Invoice_impdtEntity
    <ThreadStatic()> Private Shared strSql As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim lstInvoice As New ArrayList()
        strSql = SqlAction.SELECT_ALL
        Dim ds As DataSet = Invoice_impdtDataAccess.GetAction(strSql, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New Invoice_impdtEntity(row)
                'load listInvoice

                lstInvoice.Add(obj)
            Next
        End If
        Return lstInvoice
    End Function

    ''' <summary>
    ''' Returns the DataSet's own first table renamed Invoice_impdt, or a new column-less table when
    ''' nothing comes back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable()
        Dim ds As DataSet
        strSql = SqlAction.SELECT_ALL
        ds = Invoice_impdtDataAccess.GetAction(strSql, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "Invoice_impdt"
            Return dt
        End If
        Return dt
    End Function


    ''' <summary>
    ''' Takes the same FromDate and ToDate parameters as the invoice version, with the table renamed
    ''' Invoice_impdt.
    ''' </summary>
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim dt As New DataTable()
        Dim ds As DataSet
        strSql = SqlAction.SelectByTime
        Dim lst As New ArrayList()
        lst.Add(New SqlParamValueEntity("FromDate", fromDate))
        lst.Add(New SqlParamValueEntity("ToDate", toDate))
        ds = Invoice_impdtDataAccess.GetActionByAr(strSql, lst)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "Invoice_impdt"
            Return dt
        End If
        Return dt
    End Function


    Public Shared Function GetListHash() As Hashtable
        Dim ht As New Hashtable()
        strSql = SqlAction.SELECT_ALL
        Dim ds As DataSet
        ds = Invoice_impdtDataAccess.GetAction(SqlAction.SELECT_ALL, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New Invoice_impdtEntity(row)
                ' The tab keeps pairs such as (A, BC) and (AB, C) apart, since plain joining would
                ' turn both into ABC, as long as neither part holds a tab. A repeated pair makes
                ' Add throw ArgumentException.
                ht.Add(obj.InvoiceID + vbTab + obj.ImportDetailID, obj)
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    ''' Returns every link row for one invoice. It gives Nothing rather than an empty table when no
    ''' DataSet or table comes back, so callers must check before reading rows.
    ''' </summary>
    Public Shared Function ListDataByInvoiceID(ByVal InvoiceID As String) As DataTable
        strSql = SqlAction.SelectByInvoiceID
        _imp = New Invoice_impdtEntity()
        _imp.InvoiceID = InvoiceID
        Dim ds As DataSet = Invoice_impdtDataAccess.GetAction(strSql, _imp)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Both key parts go into the probe, and only the first matching row is returned, or Nothing
    ''' when none match.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal invoiceID As String, ByVal importDetailID As String) As Invoice_impdtEntity
        _imp = New Invoice_impdtEntity
        _imp.InvoiceID = invoiceID
        _imp.ImportDetailID = importDetailID
        Dim ds As DataSet = Invoice_impdtDataAccess.GetAction(SqlAction.SELECT_BY_KEY, _imp)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New Invoice_impdtEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' 1 is returned without inspecting GetAction's result, and Update, Save and Delete follow
    ''' suit.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As Invoice_impdtEntity) As Integer
        strSql = SqlAction.INSERT
        Invoice_impdtDataAccess.GetAction(strSql, obj)
        Return 1
    End Function


    Public Shared Function Update(ByVal obj As Invoice_impdtEntity) As Integer
        strSql = SqlAction.UPDATE
        Invoice_impdtDataAccess.GetAction(strSql, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As Invoice_impdtEntity) As Integer
        strSql = SqlAction.SAVE
        Invoice_impdtDataAccess.GetAction(strSql, obj)
        Return 1
    End Function


    Public Shared Function Delete(ByVal obj As Invoice_impdtEntity) As Integer
        strSql = SqlAction.DELETE_BY_KEY
        Invoice_impdtDataAccess.GetAction(strSql, obj)
        Return 1
    End Function


    ''' <summary>
    ''' Reads every link row on each call. With the String arguments "INV1" and "D2" the key
    ''' looked up is "INV1", a tab, "D2".
    ''' </summary>
    Public Shared Function isExist(ByVal invoiceID As String, ByVal importDetailID As String) As Boolean
        ' The key must be built exactly as GetListHash builds it, in the same order with a tab
        ' between the parts, or existing pairs would not be found.
        If GetListHash.ContainsKey(invoiceID + vbTab + importDetailID) Then
            Return True
        End If
        Return False
    End Function


End Class

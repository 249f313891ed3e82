Imports EntityTier
Imports DataAccessTier
''' <summary>
''' Every member is Shared and picks its data-access action by a name string such as
''' "FreeInvoiceDetail.GetList".
''' </summary>
Public Class FreeInvoiceDetailBus
    <ThreadStatic()> Shared adeo As FreeInvoiceDetailEntity
    <ThreadStatic()> Shared acfl As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim vreturn As New ArrayList
        acfl = "FreeInvoiceDetail.GetList"
        Dim list As DataSet = FreeInvoiceDetailDataAccess.GetAction(acfl, Nothing)
        If Not list Is Nothing Then
            Dim dr As DataRow
            Dim im As FreeInvoiceDetailEntity
            For Each dr In list.Tables(0).Rows
                im = New FreeInvoiceDetailEntity(dr)
                vreturn.Add(im)
            Next
        End If
        Return vreturn
    End Function
    ''' <summary>
    ''' Returns an empty table, never Nothing, when the action yields no tables.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim vreturn As New DataTable
        acfl = "FreeInvoiceDetail.GetList"
        Dim list As DataSet = FreeInvoiceDetailDataAccess.GetAction(acfl, Nothing)
        If Not list Is Nothing AndAlso list.Tables.Count > 0 Then
            vreturn = list.Tables(0)
            vreturn.TableName = "FreeInvoiceDetail"
        End If
        Return vreturn
    End Function
    Public Shared Function ListInTimePeriod(fromDate As Date, toDate As Date) As DataTable
        Dim vreturn As New DataTable
        acfl = "FreeInvoiceDetail.ListByPeriod"
        Dim al As New ArrayList
        ' These names must match the parameters the ListByPeriod action declares. Both dates are
        ' passed as given, so that action decides whether the range is inclusive.
        al.Add(New SqlParamValueEntity("@vfromDate", fromDate))
        al.Add(New SqlParamValueEntity("@vtoDate", toDate))
        Dim ds As DataSet = FreeInvoiceDetailDataAccess.GetActionByAr(acfl, al)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            vreturn = ds.Tables(0)
            vreturn.TableName = "FreeInvoiceDetail"
        End If
        Return vreturn
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim vreturn As New Hashtable
        acfl = "FreeInvoiceDetail.GetList"
        Dim list As DataSet = FreeInvoiceDetailDataAccess.GetAction("FreeInvoiceDetail.GetList", Nothing)
        If Not list Is Nothing Then
            Dim dr As DataRow
            Dim im As FreeInvoiceDetailEntity
            For Each dr In list.Tables(0).Rows
                im = New FreeInvoiceDetailEntity(dr)
                ' Items are keyed by ID, and Hashtable.Add throws ArgumentException if two rows
                ' share the same ID.
                vreturn.Add(im.ID, im)
            Next
        End If
        Return vreturn
    End Function
    ''' <summary>
    ''' Unlike the other list methods, this returns Nothing when the action yields no tables, so
    ''' callers must check before reading rows.
    ''' </summary>
    Public Shared Function ListByFreeInvoiceID(FreeInvoiceID As String) As DataTable
        Dim al As New ArrayList
        acfl = "FreeInvoiceDetail.ListByFreeInvoiceID"
        adeo = New FreeInvoiceDetailEntity
        adeo.FreeInvoiceID = FreeInvoiceID
        Dim list As DataSet = DataAccessTier.FreeInvoiceDetailDataAccess.GetAction(acfl, adeo)
        If Not list Is Nothing AndAlso list.Tables.Count > 0 Then
            Return list.Tables(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Only the first matching row is used, and the result is Nothing when no row matches.
    ''' </summary>
    Public Shared Function GetItemByKey(ID As String) As FreeInvoiceDetailEntity
        adeo = New FreeInvoiceDetailEntity
        adeo.ID = ID
        Dim list As DataSet = FreeInvoiceDetailDataAccess.GetAction("FreeInvoiceDetail.GetItemByKey", adeo)
        If Not list Is Nothing AndAlso list.Tables(0).Rows.Count > 0 Then
            Dim dr As DataRow = list.Tables(0).Rows(0)
            Return New FreeInvoiceDetailEntity(dr)
        End If
        Return Nothing
    End Function
    Public Shared Function AddNew(obj As FreeInvoiceDetailEntity) As Integer
        acfl = "FreeInvoiceDetail.AddNew"
        FreeInvoiceDetailDataAccess.GetAction(acfl, obj)
        Return 1
    End Function
    Public Shared Function Update(obj As FreeInvoiceDetailEntity) As Integer
        acfl = "FreeInvoiceDetail.Update"
        FreeInvoiceDetailDataAccess.GetAction(acfl, obj)
        Return 1
    End Function
    Public Shared Function Save(obj As FreeInvoiceDetailEntity) As Integer
        acfl = "FreeInvoiceDetail.Save"
        FreeInvoiceDetailDataAccess.GetAction(acfl, obj)
        Return 1
    End Function
    Public Shared Function Delete(obj As FreeInvoiceDetailEntity) As Integer
        acfl = "FreeInvoiceDetail.Delete"
        FreeInvoiceDetailDataAccess.GetAction(acfl, obj)
        Return 1
    End Function
    ''' <summary>
    ''' True only when some item's ID equals invoiceID followed directly by importDetailID, e.g.
    ''' "INV1" and "07" match ID "INV107". The whole list is reloaded on every call.
    ''' </summary>
    Public Shared Function isExist(invoiceID As String, importDetailID As String) As Boolean
        If GetListHash.ContainsKey(invoiceID & importDetailID) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Sums postings stored as other-transaction details whose reference ID is this free invoice,
    ''' for one debit account and its two detail values.
    ''' </summary>
    Public Shared Function GetSumDebitAmount(FreeInvoiceID As String, DebitAccount As String, DebitDetail1 As String, DebitDetail2 As String) As Double
        Dim vreturn As Double
        Try
            acfl = "OtherTransDetail.GetDebitAmount"
            Dim al As New ArrayList
            al.Add(New SqlParamValueEntity("@vRefID", FreeInvoiceID))
            al.Add(New SqlParamValueEntity("@vDebitAccount", DebitAccount))
            al.Add(New SqlParamValueEntity("@vDebitDetail1", DebitDetail1))
            al.Add(New SqlParamValueEntity("@vDebitDetail2", DebitDetail2))
            Dim dt As DataTable
            dt = DataAccessTier.OtherTransDetailDataAccess.GetActionByAr(acfl, al).Tables(0)
            If dt.Rows.Count > 0 Then
                ' The first column of the first row is converted to Double, and only an empty
                ' result gives 0.
                vreturn = dt.Rows(0).Item(0)
            Else
                vreturn = 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return vreturn
    End Function

    ''' <summary>
    ''' Credit-side counterpart of GetSumDebitAmount, with the same parameter order and zero rule.
    ''' </summary>
    Public Shared Function GetSumCreditAmount(FreeInvoiceID As String, CreditAccount As String, CreditDetail1 As String, CreditDetail2 As String) As Double
        Dim vreturn As Double
        Try
            acfl = "OtherTransDetail.GetCreditAmount"
            Dim al As New ArrayList
            al.Add(New SqlParamValueEntity("@vRefID", FreeInvoiceID))
            al.Add(New SqlParamValueEntity("@vCreditAccount", CreditAccount))
            al.Add(New SqlParamValueEntity("@vCreditDetail1", CreditDetail1))
            al.Add(New SqlParamValueEntity("@vCreditDetail2", CreditDetail2))
            Dim dt As DataTable
            dt = DataAccessTier.OtherTransDetailDataAccess.GetActionByAr(acfl, al).Tables(0)
            If dt.Rows.Count > 0 Then
                vreturn = dt.Rows(0).Item(0)
            Else
                vreturn = 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return vreturn
    End Function
End Class

' Wraps the data-access calls for free invoice detail records. Most methods set an action name and
' pass either an entity or a list of SqlParamValueEntity parameters to a data-access GetAction or
' GetActionByAr call. They then shape the returned DataSet into an ArrayList, a DataTable, a
' Hashtable, one entity or a Double. The only shared state is two thread-static fields that a
' method overwrites before it uses them, so the methods need no particular call order.
Imports EntityTier
Imports DataAccessTier
Public Class FreeInvoiceDetailBus
    ''' <summary>
    ''' Holds the lookup criteria built by ListByFreeInvoiceID and GetItemByKey; ThreadStatic gives
    ''' each thread its own copy, so concurrent callers do not overwrite each other's criteria.
    ''' </summary>
    <ThreadStatic()> Shared objEntity As FreeInvoiceDetailEntity
    <ThreadStatic()> Shared strAction As String = String.Empty
    ''' <summary>
    ''' Wraps every row of the GetList result as an entity; a Nothing DataSet yields an empty list,
    ''' but Tables(0) is read without checking the table count.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim vreturn As New ArrayList
        strAction = "FreeInvoiceDetail.GetList"
        Dim ds As DataSet = FreeInvoiceDetailDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim im As FreeInvoiceDetailEntity
            For Each dr In ds.Tables(0).Rows
                im = New FreeInvoiceDetailEntity(dr)
                vreturn.Add(im)
            Next
        End If
        Return vreturn
    End Function
    ''' <summary>
    ''' Runs the same query as GetListArr; when there is no result, the caller gets an empty unnamed
    ''' DataTable rather than Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim vreturn As New DataTable
        strAction = "FreeInvoiceDetail.GetList"
        Dim ds As DataSet = FreeInvoiceDetailDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            vreturn = ds.Tables(0)
            vreturn.TableName = "FreeInvoiceDetail"
        End If
        Return vreturn
    End Function
    Public Shared Function ListInTimePeriod(fromDate As Date, toDate As Date) As DataTable
        Dim vreturn As New DataTable
        strAction = "FreeInvoiceDetail.ListByPeriod"
        Dim al As New ArrayList
        ' These parameter names must match those the ListByPeriod action binds; both dates are
        ' passed through unchanged.
        al.Add(New SqlParamValueEntity("@vfromDate", fromDate))
        al.Add(New SqlParamValueEntity("@vtoDate", toDate))
        Dim ds As DataSet = FreeInvoiceDetailDataAccess.GetActionByAr(strAction, al)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            vreturn = ds.Tables(0)
            vreturn.TableName = "FreeInvoiceDetail"
        End If
        Return vreturn
    End Function
    ''' <summary>
    ''' Keys each entity by its ID; Hashtable.Add throws ArgumentException if two rows share an ID.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim vreturn As New Hashtable
        strAction = "FreeInvoiceDetail.GetList"
        Dim ds As DataSet = FreeInvoiceDetailDataAccess.GetAction("FreeInvoiceDetail.GetList", Nothing)
        If Not ds Is Nothing Then
            Dim dr As DataRow
            Dim im As FreeInvoiceDetailEntity
            For Each dr In ds.Tables(0).Rows
                im = New FreeInvoiceDetailEntity(dr)
                vreturn.Add(im.ID, im)
            Next
        End If
        Return vreturn
    End Function
    ''' <summary>
    ''' Unlike GetListTable, returns Nothing when no table comes back, so callers must check for
    ''' Nothing; only FreeInvoiceID is set on the criteria entity.
    ''' </summary>
    Public Shared Function ListByFreeInvoiceID(FreeInvoiceID As String) As DataTable
        Dim al As New ArrayList
        strAction = "FreeInvoiceDetail.ListByFreeInvoiceID"
        objEntity = New FreeInvoiceDetailEntity
        objEntity.FreeInvoiceID = FreeInvoiceID
        Dim ds As DataSet = DataAccessTier.FreeInvoiceDetailDataAccess.GetAction(strAction, objEntity)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
    Public Shared Function GetItemByKey(ID As String) As FreeInvoiceDetailEntity
        objEntity = New FreeInvoiceDetailEntity
        objEntity.ID = ID
        Dim ds As DataSet = FreeInvoiceDetailDataAccess.GetAction("FreeInvoiceDetail.GetItemByKey", objEntity)
        ' Only the first row is used; any further rows returned for the same ID are ignored.
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim dr As DataRow = ds.Tables(0).Rows(0)
            Return New FreeInvoiceDetailEntity(dr)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' AddNew, Update, Save and Delete return 1 whatever the outcome, so failures reach the caller
    ''' only as exceptions from the data-access call.
    ''' </summary>
    Public Shared Function AddNew(obj As FreeInvoiceDetailEntity) As Integer
        strAction = "FreeInvoiceDetail.AddNew"
        FreeInvoiceDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function
    Public Shared Function Update(obj As FreeInvoiceDetailEntity) As Integer
        strAction = "FreeInvoiceDetail.Update"
        FreeInvoiceDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function
    Public Shared Function Save(obj As FreeInvoiceDetailEntity) As Integer
        strAction = "FreeInvoiceDetail.Save"
        FreeInvoiceDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function
    Public Shared Function Delete(obj As FreeInvoiceDetailEntity) As Integer
        strAction = "FreeInvoiceDetail.Delete"
        FreeInvoiceDetailDataAccess.GetAction(strAction, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Joins the two arguments with no separator, so "INV1" and "D2" give the key "INV1D2", which
    ''' matches only an entity whose ID is exactly that string; every call reloads the full list
    ''' through GetListHash.
    ''' </summary>
    Public Shared Function isExist(invoiceID As String, importDetailID As String) As Boolean
        If GetListHash.ContainsKey(invoiceID & importDetailID) Then
            Return True
        End If
        Return False
    End Function
    Public Shared Function GetSumDebitAmount(FreeInvoiceID As String, DebitAccount As String, DebitDetail1 As String, DebitDetail2 As String) As Double
        Dim vreturn As Double
        Try
            strAction = "OtherTransDetail.GetDebitAmount"
            Dim al As New ArrayList
            al.Add(New SqlParamValueEntity("@vRefID", FreeInvoiceID))
            al.Add(New SqlParamValueEntity("@vDebitAccount", DebitAccount))
            al.Add(New SqlParamValueEntity("@vDebitDetail1", DebitDetail1))
            al.Add(New SqlParamValueEntity("@vDebitDetail2", DebitDetail2))
            Dim dt As DataTable
            ' Reads Tables(0) directly, so a Nothing DataSet raises NullReferenceException, which
            ' the Catch rethrows.
            dt = DataAccessTier.OtherTransDetailDataAccess.GetActionByAr(strAction, al).Tables(0)
            If dt.Rows.Count > 0 Then
                ' The first column of the first row is converted implicitly to Double, so a DBNull
                ' there raises InvalidCastException rather than giving 0.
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
    ''' Mirrors GetSumDebitAmount, using the credit action and credit parameter names.
    ''' </summary>
    Public Shared Function GetSumCreditAmount(FreeInvoiceID As String, CreditAccount As String, CreditDetail1 As String, CreditDetail2 As String) As Double
        Dim vreturn As Double
        Try
            strAction = "OtherTransDetail.GetCreditAmount"
            Dim al As New ArrayList
            al.Add(New SqlParamValueEntity("@vRefID", FreeInvoiceID))
            al.Add(New SqlParamValueEntity("@vCreditAccount", CreditAccount))
            al.Add(New SqlParamValueEntity("@vCreditDetail1", CreditDetail1))
            al.Add(New SqlParamValueEntity("@vCreditDetail2", CreditDetail2))
            Dim dt As DataTable
            dt = DataAccessTier.OtherTransDetailDataAccess.GetActionByAr(strAction, al).Tables(0)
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

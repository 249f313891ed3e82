' Wraps the off-balance item detail procedures the same way the item class does. Each shared
' function sets the per-thread sp, passes an OffBalanceItemDetailEntity or a list of
' SqlParamValueEntity pairs to OffBalanceItemDetailDataAccess, and shapes the DataSet into
' entities or a table. Detail rows belong to an item through OffBalanceItemID, which the list,
' delete and sum functions filter on. The two sum functions return a single debit or credit total
' for one account and its two detail values within one item.
Imports EntityTier
Imports DataAccessTier
Public Class OffBalanceItemDetailBus

    ''' <summary>
    ''' Per-thread scratch entity used to carry lookup keys into the data layer and to hold each row
    ''' while lists are built.
    ''' </summary>
    <ThreadStatic()> Private Shared Item As OffBalanceItemDetailEntity
    <ThreadStatic()> Private Shared sp As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        sp = "spOffBalanceItemDetail_SelectAction"
        Dim ds As DataSet = OffBalanceItemDetailDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing Then
            For Each R As DataRow In ds.Tables(0).Rows
                ' Initilize the item pass in a Datarow
                Item = New OffBalanceItemDetailEntity(R)
                ' Add to ArrayList
                arr.Add(Item)
            Next
        End If
        Return arr
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim t As New DataTable
        sp = "spOffBalanceItemDetail_SelectAction"
        Dim ds As DataSet = OffBalanceItemDetailDataAccess.GetAction(sp, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            t = ds.Tables(0)
            t.TableName = "OffBalanceItemDetail"
            Return t
        End If
        Return t
    End Function

    Public Shared Function ListInTimePeriod(ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataTable
        Dim t As New DataTable
        sp = "spOffBalanceItemDetail_ListInTimePeriod"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@fromDate", fromDate))
        arr.Add(New SqlParamValueEntity("@toDate", toDate))
        Dim ds As DataSet = OffBalanceItemDetailDataAccess.GetActionByAr(sp, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            t = ds.Tables(0)
            t.TableName = "OffBalanceItemDetail"
            Return t
        End If
        Return t
    End Function

    ''' <summary>
    ''' Hashtable.Add throws when two rows share an ID, so duplicate IDs make the whole call fail.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim ha As New Hashtable
        sp = "spOffBalanceItemDetail_SelectAction"
        Dim ds As DataSet = OffBalanceItemDetailDataAccess.GetAction(sp, Nothing)
        If ds Is Nothing Then Return ha
        For Each R As DataRow In ds.Tables(0).Rows
            ' Initilize the user pass in a Datarow
            Item = New OffBalanceItemDetailEntity(R)
            ' Add To HashTable
            ha.Add(Item.ID, Item)
        Next

        Return ha
    End Function

    ''' <summary>
    ''' Unlike most table functions here, no result gives Nothing instead of an empty DataTable, so
    ''' callers must check for Nothing before reading rows.
    ''' </summary>
    Public Shared Function ListByOffBalanceItemID(ByVal OffBalanceItemID As String) As DataTable
        sp = "spOffBalanceItemDetail_ListByOffBalanceItemID"
        Item = New OffBalanceItemDetailEntity
        Item.OffBalanceItemID = OffBalanceItemID
        Dim ds As DataSet = OffBalanceItemDetailDataAccess.GetAction(sp, Item)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Passes the procedure name directly, leaving sp unchanged; returns an entity built from the
    ''' first row, or Nothing when no row comes back.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As OffBalanceItemDetailEntity
        Item = New OffBalanceItemDetailEntity
        Item.ID = ID
        Dim ds As DataSet = OffBalanceItemDetailDataAccess.GetAction("spOffBalanceItemDetail_GetItemByKey", Item)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New OffBalanceItemDetailEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The DataSet is discarded and 1 returned, so the return value carries no outcome; Update,
    ''' Save and Delete below follow the same rule.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OffBalanceItemDetailEntity) As Integer
        sp = "spOffBalanceItemDetail_AddNew"
        OffBalanceItemDetailDataAccess.GetAction(sp, obj)

        Return 1
    End Function

    Public Shared Function Update(ByVal obj As OffBalanceItemDetailEntity) As Integer
        sp = "spOffBalanceItemDetail_Update"
        OffBalanceItemDetailDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As OffBalanceItemDetailEntity) As Integer
        sp = "spOffBalanceItemDetail_Save"
        OffBalanceItemDetailDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As OffBalanceItemDetailEntity) As Integer
        sp = "spOffBalanceItemDetail_Delete"
        OffBalanceItemDetailDataAccess.GetAction(sp, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Loads all detail rows through GetListHash to test one ID.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes every detail of one item in a single call, passing the item ID as a named parameter
    ''' rather than through an entity; it returns 1 like the other writes.
    ''' </summary>
    Public Shared Function DeleteByOffBalanceItemID(ByVal OffBalanceItemID As String) As Integer
        sp = "spOffBalanceItemDetail_DeleteByOffBalanceItemID"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@OffBalanceItemID", OffBalanceItemID))
        OffBalanceItemDetailDataAccess.GetActionByAr(sp, arr)
        Return 1
    End Function
    ''' <summary>
    ''' Reads the first cell of the first row and converts it to Double implicitly; no rows gives 0.
    ''' A DBNull cell cannot convert, and a Nothing DataSet fails at Tables(0); either exception is
    ''' rethrown to the caller.
    ''' </summary>
    Public Shared Function GetSumDebitAmount(ByVal offBalanceItemID As String, ByVal DebitAccount As String, ByVal DebitDetail1 As String, ByVal DebitDetail2 As String) As Double
        Try
            sp = "spOffBalanceItemDetail_GetSumDebitAmount"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@OffBalanceItemID", offBalanceItemID))
            arr.Add(New SqlParamValueEntity("@DebitAccount", DebitAccount))
            arr.Add(New SqlParamValueEntity("@DebitDetail1", DebitDetail1))
            arr.Add(New SqlParamValueEntity("@DebitDetail2", DebitDetail2))
            Dim dt As DataTable = OffBalanceItemDetailDataAccess.GetActionByAr(sp, arr).Tables(0)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)(0)
            End If
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Credit-side counterpart of GetSumDebitAmount, with the same handling of rows, zero and
    ''' exceptions.
    ''' </summary>
    Public Shared Function GetSumCreditAmount(ByVal offBalanceItemID As String, ByVal CreditAccount As String, ByVal CreditDetail1 As String, ByVal CreditDetail2 As String) As Double
        Try
            sp = "spOffBalanceItemDetail_GetSumCreditAmount"
            Dim arr As New ArrayList
            arr.Add(New SqlParamValueEntity("@OffBalanceItemID", offBalanceItemID))
            arr.Add(New SqlParamValueEntity("@CreditAccount", CreditAccount))
            arr.Add(New SqlParamValueEntity("@CreditDetail1", CreditDetail1))
            arr.Add(New SqlParamValueEntity("@CreditDetail2", CreditDetail2))
            Dim dt As DataTable = OffBalanceItemDetailDataAccess.GetActionByAr(sp, arr).Tables(0)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)(0)
            End If
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class

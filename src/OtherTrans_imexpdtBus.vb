' Reads and writes OtherTrans_imexpdt entities, whose key is the pair ImexpDetailID and
' OtherTransID. Calls that take an entity go through OtherTrans_imexpdtDataAccess.GetAction with a
' SQL constant. Filtered queries and bulk deletes instead build an ArrayList of
' SqlParamValueEntity name and value pairs and send it through GetActionByAr. Methods that return
' a table rename the first result table to ConstTable.OtherTrans_imexpdt, or give back an empty
' table if none arrives. The thread-static sql field takes each command before the call is made.
Imports DataAccessTier
Imports EntityTier
Imports DataAccessTier.MySQL

Public Class OtherTrans_imexpdtBus
    ''' <summary>
    ''' Carries both key parts into GetItemByKey; the loops declare a local with the same name,
    ''' which hides it.
    ''' </summary>
    <ThreadStatic()> Private Shared entity As OtherTrans_imexpdtEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim list As New ArrayList()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim entity As New OtherTrans_imexpdtEntity(row)
                list.Add(entity)
            Next
        End If
        Return list
    End Function

    ''' <summary>
    ''' Gives the first result table renamed, or an empty unnamed table when no data set or table
    ''' comes back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_imexpdt
            Return table
        End If
        Return table
    End Function
    ''-----------------------------------------------------------------------------------------------------
    ' Get list transaction from startdate to enddate
    ''-----------------------------------------------------------------------------------------------------
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        ' Stays empty and unnamed if the date query returns no data set or no table.
        Dim table As New DataTable()
        sql = SQLConst.GET_LIST_WITHDATE
        ' Each SqlParamValueEntity pairs a parameter name with its value; the names must be the
        ' ones that GET_LIST_WITHDATE binds.
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("@FromDate", fromDate))
        list.Add(New SqlParamValueEntity("@ToDate", toDate))
        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetActionByAr(sql, list)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_imexpdt
            Return table
        End If
        Return table
    End Function
    ''' <summary>
    ''' The key is ImexpDetailID.ToUpper, a tab and OtherTransID.ToUpper, so "ab1" and "t9" give
    ''' "AB1<tab>T9". A Nothing ID throws on ToUpper, and a repeated key makes Hashtable.Add throw.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim table As New Hashtable()
        sql = SQLConst.GET_LIST
        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetAction(SQLConst.GET_LIST, Nothing)
        If ds IsNot Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim entity As New OtherTrans_imexpdtEntity(row)
                table.Add(entity.ImexpDetailID.ToUpper + vbTab + entity.OtherTransID.ToUpper, entity)
            Next
        End If
        Return table
    End Function
    ''' <summary>
    ''' Sets both key parts on the shared entity for GET_ITEM_BYKEY; the first returned row becomes
    ''' a new entity, and Nothing means no match.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal imexpDetailID As String, ByVal otherTransID As String) As OtherTrans_imexpdtEntity
        entity = New OtherTrans_imexpdtEntity()
        entity.ImexpDetailID = imexpDetailID
        entity.OtherTransID = otherTransID

        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetAction(SQLConst.GET_ITEM_BYKEY, entity)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New OtherTrans_imexpdtEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 whatever GetAction does, because its result is discarded; Update, Save and Delete
    ''' follow the same pattern.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OtherTrans_imexpdtEntity) As Integer
        sql = SQLConst.INSERT
        OtherTrans_imexpdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As OtherTrans_imexpdtEntity) As Integer
        sql = SQLConst.UPDATE
        OtherTrans_imexpdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As OtherTrans_imexpdtEntity) As Integer
        sql = SQLConst.SAVE
        OtherTrans_imexpdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As OtherTrans_imexpdtEntity) As Integer
        sql = SQLConst.DELETE
        OtherTrans_imexpdtDataAccess.GetAction(sql, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Builds the key the same way GetListHash does, uppercased and tab-joined, so ("ab1", "T9")
    ''' matches a row stored as ("AB1", "t9"). The full list is reloaded on every call, and a
    ''' Nothing argument throws on ToUpper.
    ''' </summary>
    Public Shared Function isExist(ByVal imexpDetailID As String, ByVal otherTransID As String) As Boolean
        If GetListHash.ContainsKey(imexpDetailID.ToUpper + vbTab + otherTransID.ToUpper) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Filters by one OtherTransID through GET_LIST_INNERIMEXPORT_BYOTHERTRANSID and names the
    ''' result like GetListTable does, so callers can treat both tables alike.
    ''' </summary>
    Public Shared Function ListInnerImExportByOtherTransID(ByVal otherTransID As String) As DataTable
        Dim table As New DataTable()
        sql = SQLConst.GET_LIST_INNERIMEXPORT_BYOTHERTRANSID
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("@OtherTransID", otherTransID))
        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetActionByAr(sql, list)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_imexpdt
            Return table
        End If
        Return table
    End Function

    ''' <summary>
    ''' Same shape as the method above, but runs OffbalanceImExp_DetailItem_SEL_BY_OTHERTRANSID.
    ''' </summary>
    Public Shared Function ListDetailByOtherTransID(ByVal otherTransID As String) As DataTable
        Dim table As New DataTable()
        sql = SQLConst.OffbalanceImExp_DetailItem_SEL_BY_OTHERTRANSID
        Dim list As New ArrayList()
        list.Add(New SqlParamValueEntity("@OtherTransID", otherTransID))
        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetActionByAr(sql, list)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            table = ds.Tables(0)
            table.TableName = ConstTable.OtherTrans_imexpdt
            Return table
        End If
        Return table
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row as a Double, or 0 when no data set, table or row
    ''' comes back; a DBNull cell makes CDbl throw.
    ''' </summary>
    Public Shared Function GetProgressiveAmountByImexpDetailID(ByVal imexpDetailID As String) As Double
        sql = SQLConst.OffbBal_SEL_GetProgressiveAmountByImexpDetailID
        Dim list As New ArrayList()
        ' The detail ID is bound under the name @IMPORTDETAILID, the same name the import version
        ' of this class uses.
        list.Add(New SqlParamValueEntity("@IMPORTDETAILID", imexpDetailID))
        Dim ds As DataSet = OtherTrans_imexpdtDataAccess.GetActionByAr(sql, list)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return CDbl(ds.Tables(0).Rows(0).Item(0))
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Deletes through DELETE_BY_OTHERTRANSID with one parameter; it returns 1 once GetActionByAr
    ''' returns, and any exception is thrown again to the caller.
    ''' </summary>
    Public Shared Function DeleteByOtherTransID(ByVal OtherTransID As String) As Integer

        Try
            sql = SQLConst.DELETE_BY_OTHERTRANSID
            Dim lst As New ArrayList()
            lst.Add(New SqlParamValueEntity("@OtherTransID", OtherTransID))
            OtherTrans_imexpdtDataAccess.GetActionByAr(sql, lst)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function

  Public Shared Function DeleteByInnerImExportID(ByVal InnerImExportID As String) As Integer

        Try
            sql = SQLConst.DELETE_BY_InnerImExportID
            Dim lst As New ArrayList()
            lst.Add(New SqlParamValueEntity("@InnerImExportID", InnerImExportID))
            OtherTrans_imexpdtDataAccess.GetActionByAr(sql, lst)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class

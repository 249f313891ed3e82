' Gives shared access to VAT invoice rows tied to other transactions by running named procedures
' through OtherTransVatInvoiceDataAccess. Reads shape the DataSet into entities, a Hashtable keyed
' by ID or a DataTable renamed "OtherTransVatInvoice". Per-transaction work goes through
' ListByOtherTransID, which passes a one-field entity, and DeleteByOtherTransID, which passes one
' named parameter. The ThreadStatic fields are the only shared state and are per thread. Write
' methods return 1 without inspecting the result.
Imports EntityTier
Imports DataAccessTier

Public Class OtherTransVatInvoiceBus

    <ThreadStatic()> Private Shared sqlCommand As String = String.Empty
    ''' <summary>
    ''' Holds the lookup entity from ListByOtherTransID or GetItemByKey until the next such call on
    ''' the thread. The parameter named obj hides it in AddNew, Update, Save and Delete.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As OtherTransVatInvoiceEntity

#Region "ListAsArrayList"
    ''' <summary>
    ''' Returns one entity per row of the first table in row order, or an empty list when GetAction
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim objs As New ArrayList
        sqlCommand = "OtherTransVatInvoice_GetList"
        Dim objDs As DataSet = Nothing
        objDs = OtherTransVatInvoiceDataAccess.GetAction(sqlCommand, Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                Dim obj As OtherTransVatInvoiceEntity = New OtherTransVatInvoiceEntity(dr)
                objs.Add(obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "ListAsDatatable"
    ''' <summary>
    ''' Returns the first table renamed "OtherTransVatInvoice". With no DataSet or no table, it
    ''' returns a new empty DataTable, never Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim objs As New DataTable
        sqlCommand = "OtherTransVatInvoice_GetList"
        Dim ds As DataSet = Nothing
        ds = OtherTransVatInvoiceDataAccess.GetAction(sqlCommand, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "OtherTransVatInvoice"
                Return objs
            End If
        End If
        Return objs
    End Function
#End Region

#Region "List Other Transaction In TimePeriod"
    ''' <summary>
    ''' Calls OtherTrans_ListInTimePeriod with named FromDate and ToDate values. The same procedure
    ''' and the same two parameters appear in OtherTransDetailBus, and only the table name given to
    ''' the result differs.
    ''' </summary>
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim objs As New DataTable
        sqlCommand = "OtherTrans_ListInTimePeriod"

        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("FromDate", fromDate))
        coll.Add(New SqlParamValueEntity("ToDate", toDate))

        Dim ds As DataSet
        ds = OtherTransVatInvoiceDataAccess.GetActionByAr(sqlCommand, coll)

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "OtherTransVatInvoice"
                Return objs
            End If
        End If

        Return objs
    End Function
#End Region

#Region "GetListAsHashtable"
    'lay danh sách các OtherTransVatInvoiceEntity
    'day vào hashtable
    Public Shared Function GetListHash() As Hashtable
        Dim objs As New Hashtable
        sqlCommand = "OtherTransVatInvoice_GetList"
        Dim objDs As DataSet = Nothing
        objDs = OtherTransVatInvoiceDataAccess.GetAction("OtherTransVatInvoice_GetList", Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                Dim obj As OtherTransVatInvoiceEntity = New OtherTransVatInvoiceEntity(dr)
                ' Keys are entity IDs, so a repeated or Nothing ID makes Add throw and the whole
                ' method fail.
                objs.Add(obj.ID, obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "ListByOtherTransID"
    ''' <summary>
    ''' Fills only OtherTransID on a fresh entity in the thread-static field. It returns the first
    ''' table, or Nothing rather than an empty table when none comes back, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Shared Function ListByOtherTransID(ByVal otherTransID As String) As DataTable
        sqlCommand = "OtherTransVatInvoice_ListByOtherTransID"
        obj = New OtherTransVatInvoiceEntity()
        obj.OtherTransID = otherTransID
        Dim ds As DataSet
        ds = OtherTransVatInvoiceDataAccess.GetAction(sqlCommand, obj)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
#End Region

#Region "GetItemByKey"
    'lay doi tuong OtherTransVatInvoiceEntity theo key
    Public Shared Function GetItemByKey(ByVal ID As String) As OtherTransVatInvoiceEntity
        ' Returns a new entity from the first row, or Nothing when the first table has no rows.
        obj = New OtherTransVatInvoiceEntity()
        obj.ID = ID
        Dim ds As DataSet = OtherTransVatInvoiceDataAccess.GetAction("OtherTransVatInvoice_GetByKey", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New OtherTransVatInvoiceEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "AddNew"
    ''' <summary>
    ''' Passes the caller's entity to OtherTransVatInvoice_AddNew and ignores the returned DataSet.
    ''' The result is 1 on every path that returns, and exceptions from GetAction reach the caller.
    ''' Update, Save and Delete follow the same shape.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OtherTransVatInvoiceEntity) As Integer
        sqlCommand = "OtherTransVatInvoice_AddNew"
        OtherTransVatInvoiceDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Update"
    Public Shared Function Update(ByVal obj As OtherTransVatInvoiceEntity) As Integer
        sqlCommand = "OtherTransVatInvoice_Update"
        OtherTransVatInvoiceDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Save"
    Public Shared Function Save(ByVal obj As OtherTransVatInvoiceEntity) As Integer
        sqlCommand = "OtherTransVatInvoice_Save"
        OtherTransVatInvoiceDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Delete"
    Public Shared Function Delete(ByVal obj As OtherTransVatInvoiceEntity) As Integer
        sqlCommand = "OtherTransVatInvoice_Delete"
        OtherTransVatInvoiceDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Each call rebuilds the full Hashtable through GetListHash. A match needs a stored ID equal
    ''' to this String under Equals, and a Nothing ID makes ContainsKey throw.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim has As Hashtable
        has = GetListHash()
        If has.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "Xoa OtherTransVatInvoice theo OtherTransID"
    ''' <summary>
    ''' Sends OtherTransID as the only named parameter to OtherTransVatInvoice_DeleteByOtherTransID
    ''' and returns 1 whatever it did.
    ''' </summary>
    Public Shared Function DeleteByOtherTransID(ByVal OtherTransID As String) As Integer
        sqlCommand = "OtherTransVatInvoice_DeleteByOtherTransID"
        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("OtherTransID", OtherTransID))
        OtherTransVatInvoiceDataAccess.GetActionByAr(sqlCommand, coll)
        Return 1
    End Function
#End Region
End Class

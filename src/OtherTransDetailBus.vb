' Gives shared, stateless-looking access to other-transaction detail rows by running named stored
' procedures through OtherTransDetailDataAccess. Each method picks a procedure name and calls
' either GetAction, passing an entity or Nothing, or GetActionByAr, passing an ArrayList of named
' SqlParamValueEntity values. It then shapes the returned DataSet into an entity, an ArrayList, a
' Hashtable keyed by ID, a DataTable or a Double. The two ThreadStatic fields are the only shared
' state, and each thread keeps its own copy. No method depends on another having been called
' first.
Imports EntityTier
Imports DataAccessTier

Public Class OtherTransDetailBus

    ''' <summary>
    ''' Each method sets this to the procedure it runs. One per thread, it holds whatever
    ''' name the latest call in this class on that thread assigned.
    ''' </summary>
    <ThreadStatic()> Private Shared sqlCommand As String = String.Empty
    ''' <summary>
    ''' Holds the lookup entity built by ListByOtherTransID and GetItemByKey, and each such call on
    ''' the thread replaces it. In AddNew, Update, Save and Delete the parameter named obj hides
    ''' this field, so inside those methods obj means the caller's argument.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As OtherTransDetailEntity

#Region "ListAsArrayList"
    ''' <summary>
    ''' Turns each row of the first result table into an OtherTransDetailEntity, in row order. When
    ''' GetAction returns Nothing, the caller gets an empty ArrayList rather than Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim objs As New ArrayList
        sqlCommand = "OtherTransDetail_GetList"
        Dim objDs As DataSet = Nothing
        objDs = OtherTransDetailDataAccess.GetAction(sqlCommand, Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                ' This local obj hides the thread-static field, so building the list never changes
                ' the field.
                Dim obj As OtherTransDetailEntity = New OtherTransDetailEntity(dr)
                objs.Add(obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "ListAsDatatable"
    ''' <summary>
    ''' Returns the first result table renamed "OtherTransDetail". When no DataSet or no table comes
    ''' back, the caller gets a new DataTable with no columns and no rows, not Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim objs As New DataTable
        sqlCommand = "OtherTransDetail_GetList"
        Dim ds As DataSet = Nothing
        ds = OtherTransDetailDataAccess.GetAction(sqlCommand, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "OtherTransDetail"
                Return objs
            End If
        End If
        Return objs
    End Function
#End Region

#Region "List Other Transaction In TimePeriod"
    ''' <summary>
    ''' Sends fromDate and toDate as the named parameters FromDate and ToDate to
    ''' OtherTrans_ListInTimePeriod. It returns that procedure's first table under the name
    ''' "OtherTransDetail", or an empty DataTable when nothing comes back. Whether the bounds are
    ''' inclusive is up to the procedure.
    ''' </summary>
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim objs As New DataTable
        sqlCommand = "OtherTrans_ListInTimePeriod"

        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("FromDate", fromDate))
        coll.Add(New SqlParamValueEntity("ToDate", toDate))

        Dim ds As DataSet
        ds = OtherTransDetailDataAccess.GetActionByAr(sqlCommand, coll)

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                objs = ds.Tables(0)
                objs.TableName = "OtherTransDetail"
                Return objs
            End If
        End If

        Return objs
    End Function
#End Region

#Region "GetListAsHashtable"
    'lay danh sách các OtherTransDetailEntity
    'day vào hashtable
    Public Shared Function GetListHash() As Hashtable
        Dim objs As New Hashtable
        sqlCommand = "OtherTransDetail_GetList"
        Dim objDs As DataSet = Nothing
        ' The literal is the same name just stored in sqlCommand, so the two must be changed
        ' together to stay in step.
        objDs = OtherTransDetailDataAccess.GetAction("OtherTransDetail_GetList", Nothing)
        If Not objDs Is Nothing Then
            Dim dr As DataRow
            For Each dr In objDs.Tables(0).Rows
                Dim obj As OtherTransDetailEntity = New OtherTransDetailEntity(dr)
                ' Hashtable.Add throws ArgumentException on a repeated ID and
                ' ArgumentNullException on a Nothing ID. The procedure's rows must therefore carry
                ' unique, non-null IDs for this method, and for isExist, to return.
                objs.Add(obj.ID, obj)
            Next
        End If
        Return objs
    End Function
#End Region

#Region "ListByOtherTransID"
    ''' <summary>
    ''' Sets only OtherTransID on a fresh entity and passes it with the procedure name. Unlike
    ''' GetListTable, this returns Nothing when no table comes back, so callers must test for
    ''' Nothing before reading rows.
    ''' </summary>
    Public Shared Function ListByOtherTransID(ByVal otherTransID As String) As DataTable
        sqlCommand = "OtherTransDetail_ListByOtherTransID"
        obj = New OtherTransDetailEntity()
        obj.OtherTransID = otherTransID
        Dim ds As DataSet
        ds = OtherTransDetailDataAccess.GetAction(sqlCommand, obj)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
#End Region

#Region "GetItemByKey"
    'lay doi tuong OtherTransDetailEntity theo key
    Public Shared Function GetItemByKey(ByVal ID As String) As OtherTransDetailEntity
        ' Returns a new entity built from the first row of the first table, or Nothing when that
        ' table is empty. The lookup entity stays in the thread-static field until the next lookup
        ' on this thread.
        obj = New OtherTransDetailEntity()
        obj.ID = ID
        Dim ds As DataSet = OtherTransDetailDataAccess.GetAction("OtherTransDetail_GetByKey", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New OtherTransDetailEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "AddNew"
    ''' <summary>
    ''' Passes the caller's entity to OtherTransDetail_AddNew and discards the returned DataSet. The
    ''' 1 is returned on every path that returns, so it says nothing about rows affected, and any
    ''' exception from GetAction reaches the caller.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As OtherTransDetailEntity) As Integer
        sqlCommand = "OtherTransDetail_AddNew"
        OtherTransDetailDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' Same shape as AddNew with OtherTransDetail_Update; the constant 1 does not show whether any
    ''' row matched.
    ''' </summary>
    Public Shared Function Update(ByVal obj As OtherTransDetailEntity) As Integer
        sqlCommand = "OtherTransDetail_Update"
        OtherTransDetailDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Save"
    Public Shared Function Save(ByVal obj As OtherTransDetailEntity) As Integer
        sqlCommand = "OtherTransDetail_Save"
        OtherTransDetailDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Same shape as AddNew with OtherTransDetail_Delete, returning 1 whatever the procedure did.
    ''' </summary>
    Public Shared Function Delete(ByVal obj As OtherTransDetailEntity) As Integer
        sqlCommand = "OtherTransDetail_Delete"
        OtherTransDetailDataAccess.GetAction(sqlCommand, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Loads every row through GetListHash and then tests the key, so each call costs a full list
    ''' read. Hashtable matching uses Equals and GetHashCode, so a stored ID of a non-String type
    ''' never matches this String argument. A Nothing ID makes ContainsKey throw
    ''' ArgumentNullException.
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

#Region "Xoa OtherTransDetail theo OtherTransID"
    ''' <summary>
    ''' Sends OtherTransID as the only named parameter to OtherTransDetail_DeleteByOtherTransID and
    ''' returns 1 whatever the procedure did.
    ''' </summary>
    Public Shared Function DeleteByOtherTransID(ByVal OtherTransID As String) As Integer
        sqlCommand = "OtherTransDetail_DeleteByOtherTransID"
        Dim coll As ArrayList
        coll = New ArrayList
        coll.Add(New SqlParamValueEntity("OtherTransID", OtherTransID))
        OtherTransDetailDataAccess.GetActionByAr(sqlCommand, coll)
        Return 1
    End Function
#End Region

    ''' <summary>
    ''' Passes the four filters as named parameters and converts the first row's first column with
    ''' CDbl. For example, a cell holding 1250.5 returns 1250.5, and a first table with no rows
    ''' returns 0.0.
    ''' </summary>
    Public Shared Function GetSumDebitAmount(ByVal OtherTransID As String, ByVal DebitAccount As String, ByVal DebitDetail1 As String, ByVal DebitDetail2 As String) As Double
        Try
            sqlCommand = "OtherTransDetail_GetSumDebitAmount"
            Dim coll As ArrayList
            coll = New ArrayList()
            coll.Add(New SqlParamValueEntity("OtherTransID", OtherTransID))
            coll.Add(New SqlParamValueEntity("DebitAccount", DebitAccount))
            coll.Add(New SqlParamValueEntity("DebitDetail1", DebitDetail1))
            coll.Add(New SqlParamValueEntity("DebitDetail2", DebitDetail2))
            Dim ds As DataSet = OtherTransDetailDataAccess.GetActionByAr(sqlCommand, coll)
            ' A Nothing DataSet, or one with no tables, raises an exception here instead of
            ' producing 0.0.
            Dim table As DataTable = ds.Tables(0)
            If table.Rows.Count > 0 Then
                ' CDbl throws InvalidCastException when the cell is DBNull, so a NULL sum from the
                ' procedure reaches the caller as an exception, not as 0.0.
                Return CDbl(table.Rows(0)(0))
            Else
                Return 0.0
            End If
        Catch ex As Exception
            ' Throw ex rethrows the same exception object but restarts its stack trace at this
            ' line, so callers see this method as the origin.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetSumDebitAmount for the credit account and its two detail fields. It returns 0.0
    ''' for no rows and throws on a Nothing DataSet or a DBNull cell.
    ''' </summary>
    Public Shared Function GetSumCreditAmount(ByVal OtherTransID As String, ByVal CreditAccount As String, ByVal CreditDetail1 As String, ByVal CreditDetail2 As String) As Double
        Try
            sqlCommand = "OtherTransDetail_GetSumCreditAmount"
            Dim coll As ArrayList
            coll = New ArrayList()
            coll.Add(New SqlParamValueEntity("OtherTransID", OtherTransID))
            coll.Add(New SqlParamValueEntity("CreditAccount", CreditAccount))
            coll.Add(New SqlParamValueEntity("CreditDetail1", CreditDetail1))
            coll.Add(New SqlParamValueEntity("CreditDetail2", CreditDetail2))
            Dim ds As DataSet = OtherTransDetailDataAccess.GetActionByAr(sqlCommand, coll)
            Dim table As DataTable = ds.Tables(0)
            If table.Rows.Count > 0 Then
                Return CDbl(table.Rows(0)(0))
            Else
                Return 0.0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetSumDebitAmount for the tax account and its two detail fields, using
    ''' OtherTransDetail_GetSumTaxAmount.
    ''' </summary>
    Public Shared Function GetSumTaxAmount(ByVal OtherTransID As String, ByVal TaxAccount As String, ByVal TaxDetail1 As String, ByVal TaxDetail2 As String) As Double
        Try
            sqlCommand = "OtherTransDetail_GetSumTaxAmount"
            Dim coll As ArrayList
            coll = New ArrayList()
            coll.Add(New SqlParamValueEntity("OtherTransID", OtherTransID))
            coll.Add(New SqlParamValueEntity("TaxAccount", TaxAccount))
            coll.Add(New SqlParamValueEntity("TaxDetail1", TaxDetail1))
            coll.Add(New SqlParamValueEntity("TaxDetail2", TaxDetail2))
            Dim ds As DataSet = OtherTransDetailDataAccess.GetActionByAr(sqlCommand, coll)
            Dim table As DataTable = ds.Tables(0)
            If table.Rows.Count > 0 Then
                Return CDbl(table.Rows(0)(0))
            Else
                Return 0.0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class

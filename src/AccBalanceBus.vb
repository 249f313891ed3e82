' Business layer for account balances, in two classes of shared functions. One is keyed by
' account, currency and year; the other also carries a detail ID. Each call pairs an action name
' with an entity and passes both to its data-access class's GetAction. Reads turn the first table
' of the returned DataSet into an ArrayList, a DataTable, a Hashtable of entities or a single
' entity. Writes pass the entity through and report 1, and report functions return the first cell
' of the first row as a Double. The action name and GetItemByKey's lookup entity live in
' per-thread fields, so concurrent threads never see each other's values.
Imports DataAccessTier
Imports EntityTier
''' <summary>
''' All members are Shared, so the only state is the two per-thread fields below.
''' </summary>
Public Class AccBalanceBus
    '================Declare new object==================================
    <ThreadStatic()> Private Shared obj As AccBalanceEntity
    ''' <summary>
    ''' One per thread, overwritten by each call on it; it only holds the last action name used.
    ''' </summary>
    <ThreadStatic()> Shared strAction As String = String.Empty
#Region "Tabblestore function return IList<> and DataSet"

    ''' <summary>
    ''' Returns an empty list when GetAction gives Nothing; otherwise one entity per row of the
    ''' first table, in row order, built by the entity's DataRow constructor. Tables(0) is read
    ''' without a count check, so a DataSet with no tables throws here.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        strAction = strGetListAction
        Dim ds As DataSet = AccBalanceDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim item As New AccBalanceEntity(dr)
                result.Add(item)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Unlike GetListArr, this checks that a table exists. The first table itself is returned, not
    ''' a copy, after its TableName is set to dbTblNameAccBalance. A missing result gives a fresh
    ''' empty table with no columns.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        strAction = strGetListAction
        'get Table
        Dim ds As DataSet = AccBalanceDataAccess.GetAction(strAction, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = dbTblNameAccBalance
            Return dt
        Else
            Return New DataTable
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        strAction = strGetListAction
        'get Table
        Dim ds As DataSet = AccBalanceDataAccess.GetAction(strGetListAction, Nothing)
        'get Hash 
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Hashtable.Add throws on a repeated key, so two rows with the same account,
                ' currency and year stop the whole load. Example: account 131, currency USD and
                ' year 2023 give the key "131<tab>USD<tab>2023", with Year turned to text by the &
                ' operator.
                Dim item As New AccBalanceEntity(dr)
                ' Keyed by account, currency and year, a tab between each: one account has a row
                ' for each currency and year.
                result.Add(item.AccountID & vbTab & item.CurrencyID & vbTab & item.Year, item)
            Next
        End If
        Return result
    End Function
#End Region

#Region "Function get item with key"

    ''' <summary>
    ''' Fills the per-thread obj with only the three key fields and sends it under strGetItemAction,
    ''' leaving strAction unchanged. Returns a new entity from the first row, or Nothing when the
    ''' DataSet is Nothing or its first table is empty. Any further rows are ignored.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal accID As String, ByVal currencyID As String, ByVal year As Integer) As AccBalanceEntity
        obj = New AccBalanceEntity
        obj.AccountID = accID
        obj.CurrencyID = currencyID
        obj.Year = year
        Dim ds As DataSet = AccBalanceDataAccess.GetAction(strGetItemAction, obj)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New AccBalanceEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
#End Region

#Region " function add,update,delete data "
    'add new 1 action 
    Public Shared Function AddNew(ByVal obj As AccBalanceEntity) As Integer
        ' The DataSet from GetAction is discarded and 1 is returned whatever the action did, so
        ' the value says nothing about rows affected. An exception from GetAction reaches the
        ' caller. The obj parameter hides the per-thread field of the same name, so writes leave
        ' that field untouched.
        strAction = strAddAction
        AccBalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    'update 1 action 
    Public Shared Function Update(ByVal obj As AccBalanceEntity) As Integer
        strAction = strUpdateAction
        AccBalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    'delete 1 action 
    Public Shared Function Delete(ByVal obj As AccBalanceEntity) As Integer
        strAction = strDeleteAction
        AccBalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    'save  action 
    Public Shared Function Save(ByVal obj As AccBalanceEntity) As Integer
        ' Same shape as AddNew, Update and Delete; only the action name differs.
        strAction = strSaveAction
        AccBalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function


#End Region
#Region "Report Data"
    ''' <summary>
    ''' Sends the named action with obj as its argument and converts the first cell of the first row
    ''' implicitly to Double. There is no check for Nothing, missing rows or DBNull, so any of those
    ''' raises an exception to the caller. The three functions below differ only in the action name.
    ''' </summary>
    Public Shared Function GetOpenDebitVND(ByVal obj As AccBalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenDebitVND"
        Return AccBalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
    Public Shared Function GetOpenDebitCurrency(ByVal obj As AccBalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenDebitCURRENCY"
        Return AccBalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
    Public Shared Function GetOpenCreditVND(ByVal obj As AccBalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenCreditVND"
        Return AccBalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
    Public Shared Function GetOpenCreditCurrency(ByVal obj As AccBalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenCreditCURRENCY"
        Return AccBalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function

    ''' <summary>
    ''' These two use the action names ending in CurrencyBalance and are otherwise identical to the
    ''' four above.
    ''' </summary>
    Public Shared Function GetSumOpenDebit(ByVal obj As AccBalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenDebitCurrencyBalance"
        Return AccBalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
    Public Shared Function GetSumOpenCredit(ByVal obj As AccBalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenCreditCurrencyBalance"
        Return AccBalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
#End Region


End Class
''' <summary>
''' Same design as AccBalanceBus, with Detail1ID as an extra key field carried through lookups and
''' hash keys, and its own data-access class and entity.
''' </summary>
Public Class AccDt1BalanceBus
    '================Declare new object==================================
    <ThreadStatic()> Private Shared obj As AccDt1BalanceEntity
    ''' <summary>
    ''' One per thread, overwritten by each call on it; it only holds the last action name used.
    ''' </summary>
    <ThreadStatic()> Shared strAction As String = String.Empty
#Region "Tabblestore function return IList<> and DataSet"

    ''' <summary>
    ''' Empty list on a Nothing DataSet, else one AccDt1BalanceEntity per row of the first table; as
    ''' above, Tables(0) is read without a count check.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        strAction = strGetListAction
        Dim ds As DataSet = AccDt1BalanceDataAccess.GetAction(strAction, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim item As New AccDt1BalanceEntity(dr)
                result.Add(item)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the first table itself, renamed to dbTblNameAccDt1Balance, or a new empty table when
    ''' no table came back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        strAction = strGetListAction
        'get Table
        Dim ds As DataSet = AccDt1BalanceDataAccess.GetAction(strAction, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = dbTblNameAccDt1Balance
            Return dt
        Else
            Return New DataTable
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        strAction = strGetListAction
        'get Table
        Dim ds As DataSet = AccDt1BalanceDataAccess.GetAction(strGetListAction, Nothing)
        'get Hash 
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Example: account 131, detail C01, currency USD and year 2023 give
                ' "131<tab>C01<tab>USD<tab>2023". A second row with the same four values makes
                ' Hashtable.Add throw.
                Dim item As New AccDt1BalanceEntity(dr)
                ' Keyed by account, detail, currency and year, a tab between each.
                result.Add(item.AccountID & vbTab & item.Detail1ID & vbTab & item.CurrencyID & vbTab & item.Year, item)
            Next
        End If
        Return result
    End Function
#End Region

#Region "Function get item with key"

    ''' <summary>
    ''' Only the four key fields are set on the per-thread obj before it goes out under
    ''' strGetItemAction. The first returned row becomes a new entity, and no rows or a Nothing
    ''' DataSet give Nothing.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal accID As String, ByVal dt1ID As String, ByVal currencyID As String, ByVal year As Integer) As AccDt1BalanceEntity
        obj = New AccDt1BalanceEntity
        obj.AccountID = accID
        obj.Detail1ID = dt1ID
        obj.CurrencyID = currencyID
        obj.Year = year
        Dim ds As DataSet = AccDt1BalanceDataAccess.GetAction(strGetItemAction, obj)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New AccDt1BalanceEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
#End Region

#Region " function add,update,delete data "
    'add new 1 action 
    Public Shared Function AddNew(ByVal obj As AccDt1BalanceEntity) As Integer
        ' Returns 1 without reading the DataSet, and Update, Delete and Save below do the same.
        ' The obj parameter hides the per-thread obj field.
        strAction = strAddAction
        AccDt1BalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    'update 1 action 
    Public Shared Function Update(ByVal obj As AccDt1BalanceEntity) As Integer
        strAction = strUpdateAction
        AccDt1BalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    'delete 1 action 
    Public Shared Function Delete(ByVal obj As AccDt1BalanceEntity) As Integer
        strAction = strDeleteAction
        AccDt1BalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function

    'save  action 
    Public Shared Function Save(ByVal obj As AccDt1BalanceEntity) As Integer
        strAction = strSaveAction
        AccDt1BalanceDataAccess.GetAction(strAction, obj)
        Return 1
    End Function


#End Region
#Region "Report Data"
    ''' <summary>
    ''' Same action names as AccBalanceBus's report functions, but the entity passed carries a
    ''' Detail1ID as well. The first cell of the first row is converted to Double, with no check for
    ''' missing rows or DBNull.
    ''' </summary>
    Public Shared Function GetOpenDebitVND(ByVal obj As AccDt1BalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenDebitVND"
        Return AccDt1BalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
    Public Shared Function GetOpenDebitCurrency(ByVal obj As AccDt1BalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenDebitCURRENCY"
        Return AccDt1BalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
    Public Shared Function GetOpenCreditVND(ByVal obj As AccDt1BalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenCreditVND"
        Return AccDt1BalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function
    Public Shared Function GetOpenCreditCurrency(ByVal obj As AccDt1BalanceEntity) As Double
        strAction = "sp_balance_GetSumOpenCreditCURRENCY"
        Return AccDt1BalanceDataAccess.GetAction(strAction, obj).Tables(0).Rows(0).Item(0)
    End Function

#End Region
End Class

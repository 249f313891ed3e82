' Business layer for balance records identified by account, detail 1, detail 2, currency and year.
' Each method names an action and calls AccDt1Dt2BalanceDataAccess.GetAction with Nothing, a
' key-filled entity or the caller's entity. List and lookup methods wrap rows of the first
' returned table in AccDt1Dt2BalanceEntity objects. The four GetOpen methods instead read a single
' value from the first cell. Write methods ignore the DataSet and return 1.
Imports DataAccessTier
Imports EntityTier

Public Class AccDt1Dt2BalanceBus

#Region "Variables"
    ''' <summary>
    ''' Per-thread scratch entity, used only by GetItemByKey to carry the five key fields. The
    ''' action methods' parameters of the same name shadow it.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As AccDt1Dt2BalanceEntity
    <ThreadStatic()> Private Shared str As String = String.Empty
#End Region
 

#Region "Get"

    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        str = "Get"
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction(str, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Dt2BalanceEntity(dr)
                arr.Add(temp)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Falls back to the empty table created at the top when no DataSet or no table arrives.
    ''' Otherwise the first table is renamed "AccBal".
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        str = "Get"
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction(str, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                table = ds.Tables(0)
                table.TableName = "AccBal"
                Return table
            Else : Return table
            End If
        Else : Return table
        End If
    End Function

    ''' <summary>
    ''' Each key joins five parts with tabs, and the integer Year is turned into text by &amp;. A
    ''' repeated five-part key makes Hashtable.Add throw.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        str = "Get"
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction("Get", Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Dt2BalanceEntity(dr)
                ' Keyed by account, both details, currency and year, a tab between each.
                hash.Add(temp.AccountID & vbTab & temp.Detail1ID & vbTab & temp.Detail2ID & vbTab & temp.CurrencyID & vbTab & temp.Year, temp)
            Next
        End If
        Return hash
    End Function

    ''' <summary>
    ''' All five key parts go into one entity for "GetItemByKey". Returns the first matching row as
    ''' an entity, or Nothing when the DataSet is absent or its first table is empty.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal accID As String, ByVal dt1ID As String, ByVal dt2ID As String, ByVal currencyID As String, ByVal year As Integer) As AccDt1Dt2BalanceEntity
        obj = New AccDt1Dt2BalanceEntity
        obj.AccountID = accID
        obj.Detail1ID = dt1ID
        obj.Detail2ID = dt2ID
        obj.CurrencyID = currencyID
        obj.Year = year
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction("GetItemByKey", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New AccDt1Dt2BalanceEntity(ds.Tables(0).Rows(0))
            Else
                Return Nothing ' return null if no item found
            End If
        End If
        Return Nothing
    End Function

#End Region
  
#Region "Action"

    ''' <summary>
    ''' Returns 1 regardless of the DataSet that GetAction produces.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As AccDt1Dt2BalanceEntity) As Integer
        str = "AddNew"
        AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As AccDt1Dt2BalanceEntity) As Integer
        str = "Update"
        AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As AccDt1Dt2BalanceEntity) As Integer
        str = "Delete"
        AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As AccDt1Dt2BalanceEntity) As Integer
        str = "Save"
        AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Reads the first cell of the first row as a Double, filtered by the caller's entity. The
    ''' DataSet must hold at least one row with a numeric first cell. A missing DataSet or row
    ''' raises an exception instead of yielding zero, and CDbl throws on DBNull.
    ''' </summary>
    Public Shared Function GetOpenDebitVND(ByVal obj As AccDt1Dt2BalanceEntity) As Double
        str = "GetOpenDebitVND"
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return CDbl(ds.Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' Uses the same single-cell read as GetOpenDebitVND under its own action name, with the same
    ''' need for a non-empty numeric result.
    ''' </summary>
    Public Shared Function GetOpenDebitCurrency(ByVal obj As AccDt1Dt2BalanceEntity) As Double
        str = "GetOpenDebitCurrency"
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return CDbl(ds.Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' Uses the same single-cell read as GetOpenDebitVND, with the same need for a non-empty
    ''' numeric result.
    ''' </summary>
    Public Shared Function GetOpenCreditVND(ByVal obj As AccDt1Dt2BalanceEntity) As Double
        str = "GetOpenCreditVND"
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return CDbl(ds.Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' Uses the same single-cell read as GetOpenDebitVND, with the same need for a non-empty
    ''' numeric result.
    ''' </summary>
    Public Shared Function GetOpenCreditCurrency(ByVal obj As AccDt1Dt2BalanceEntity) As Double
        str = "GetOpenCreditCurrency"
        Dim ds As DataSet = AccDt1Dt2BalanceDataAccess.GetAction(str, obj)
        Return CDbl(ds.Tables(0).Rows(0).Item(0))
    End Function
#End Region

   
End Class

' Reads and writes monthly foreign exchange records, keyed by currency, year and month, through
' stored procedures. GetListHash builds a composite string key from those three values, and
' isExist rebuilds the same key from its arguments, so the two must stay in step. GetItemByKey
' instead sends the three values to the select procedure on an entity.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports EntityTier
Imports DataAccessTier
Public Class ForeignExchangeBus
    ''' <summary>
    ''' Carries CurrencyID, Year and Month to the select procedure in GetItemByKey; it is set fresh
    ''' on each call.
    ''' </summary>
    <ThreadStatic()> Private Shared _objForeignExchangeEntity As ForeignExchangeEntity
    <ThreadStatic()> Private Shared _sql_cmd As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        _sql_cmd = "pr_Ass_ForeignExchange_List"
        Dim DS As DataSet = ForeignExchangeDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objForeignExchangeEntity = New ForeignExchangeEntity(row)
                lst.Add(objForeignExchangeEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        _sql_cmd = "pr_Ass_ForeignExchange_List"
        Dim DS As DataSet = ForeignExchangeDataAccess.GetAction(_sql_cmd, Nothing)
        If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
            dt = DS.Tables(0)
            dt.TableName = "ForeignExchange"
            Return dt
        Else
            Return dt
        End If
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        _sql_cmd = "pr_Ass_ForeignExchange_List"
        Dim DS As DataSet = ForeignExchangeDataAccess.GetAction("pr_Ass_ForeignExchange_List", Nothing)
        If Not DS Is Nothing Then
            For Each row As DataRow In DS.Tables(0).Rows
                Dim objForeignExchangeEntity = New ForeignExchangeEntity(row)
                ' The key is the upper-cased currency, then the year, then the month, with no
                ' separator. For example, currency "abc", year 7, month 3 gives "ABC73". Duplicate
                ' keys make Hashtable.Add throw.
                lst.Add(objForeignExchangeEntity.CurrencyID.ToUpper & objForeignExchangeEntity.Year.ToString & objForeignExchangeEntity.Month.ToString, objForeignExchangeEntity)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetItemByKey(ByVal currencyID As String, ByVal year As Integer, ByVal month As Integer) As ForeignExchangeEntity
        ' All three key parts are set. Unlike the hashtable path, the currency is passed as given,
        ' without upper-casing.
        _objForeignExchangeEntity = New ForeignExchangeEntity()
        _objForeignExchangeEntity.CurrencyID = currencyID
        _objForeignExchangeEntity.Year = year
        _objForeignExchangeEntity.Month = month
        Dim DS As DataSet = ForeignExchangeDataAccess.GetAction("pr_Ass_ForeignExchange_SelectByPK", _objForeignExchangeEntity)
        If Not DS Is Nothing AndAlso DS.Tables(0).Rows.Count > 0 Then
            Return New ForeignExchangeEntity(DS.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Like the other write methods, returns 1 and ignores the DataSet from GetAction.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ForeignExchangeEntity) As Integer
        _sql_cmd = "pr_Ass_ForeignExchange_Add"
        ForeignExchangeDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As ForeignExchangeEntity) As Integer
        _sql_cmd = "pr_Ass_ForeignExchange_Update"
        ForeignExchangeDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As ForeignExchangeEntity) As Integer
        _sql_cmd = "pr_Ass_ForeignExchange_Save"
        ForeignExchangeDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As ForeignExchangeEntity) As Integer
        _sql_cmd = "pr_Ass_ForeignExchange_Delete"
        ForeignExchangeDataAccess.GetAction(_sql_cmd, obj)
        Return 1
    End Function

    Public Shared Function isExist(ByVal currencyID As String, ByVal year As Integer, ByVal month As Integer) As Boolean
        Dim found As Boolean = False
        Dim ht As Hashtable = GetListHash()
        ' UCase here mirrors ToUpper in GetListHash, so "abc" and "ABC" both find the entry stored
        ' as "ABC73" for year 7, month 3. Changing either key format alone makes every lookup
        ' miss.
        If ht.ContainsKey(UCase(currencyID) & year.ToString & month.ToString) Then
            found = True
        End If
        Return found
    End Function
End Class

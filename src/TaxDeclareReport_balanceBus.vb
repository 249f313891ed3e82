' Gives shared read and write access to tax declaration balance rows, which are identified by ID
' together with month and year. Entity-based calls go through
' TaxDeclareReport_balanceDataAccess.GetAction with a command name. The month/year and ID-wide
' operations instead build a list of SqlParamValueEntity values and go through GetActionByAr.
' Reads return an ArrayList, a Hashtable keyed on all three key parts, or a DataTable that is
' never Nothing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports DataAccessTier
Imports EntityTier

Public Class TaxDeclareReport_balanceBus

    <ThreadStatic()> Private Shared Ent As TaxDeclareReport_balanceEntity
    <ThreadStatic()> Private Shared _functionName As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        Dim item As TaxDeclareReport_balanceEntity
        Dim row As DataRow


        _functionName = SQL_COMMAND.SELECT_ALL
        Dim ds As DataSet = TaxDeclareReport_balanceDataAccess.GetAction(_functionName, Nothing)
        If (Not ds Is Nothing) Then
            ' Reads only the first table; when the data layer returns Nothing, the list is simply
            ' empty.
            For Each row In ds.Tables(0).Rows
                item = New TaxDeclareReport_balanceEntity(row)
                lst.Add(item)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        Dim item As TaxDeclareReport_balanceEntity
        Dim row As DataRow
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TaxDeclareReport_balanceDataAccess.GetAction(SQL_COMMAND.SELECT_ALL, Nothing)
        If (Not ds Is Nothing) Then
            ' The tab separator keeps keys unambiguous: ID 1 with month 12 gives "1<tab>12<tab>…"
            ' and ID 11 with month 2 gives "11<tab>2<tab>…", which plain concatenation would both
            ' turn into "112…". A repeated triple makes Hashtable.Add throw ArgumentException.
            For Each row In ds.Tables(0).Rows
                item = New TaxDeclareReport_balanceEntity(row)
                ' A balance row is looked up by ID, month and year, so all three make the key, a tab
                ' between each.
                lst.Add(item.ID & vbTab & item.Month & vbTab & item.Year, item)
            Next
        End If
        Return lst
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TaxDeclareReport_balanceDataAccess.GetAction(_functionName, Nothing)

        If Not ds Is Nothing Then
            If (ds.Tables.Count > 0) Then
                ' The table is renamed to TAXDECLARE_BALANCE.TABLE_NAME. With no dataset or table,
                ' the new empty DataTable is returned instead.
                dt = ds.Tables(0)
                dt.TableName = TAXDECLARE_BALANCE.TABLE_NAME
                Return dt
            End If
        End If
        Return dt
    End Function
    Public Shared Function GetItemByKey(ByVal ID As Int32, ByVal month As Int32, ByVal year As Int32) As TaxDeclareReport_balanceEntity
        Ent = New TaxDeclareReport_balanceEntity
        Ent.ID = ID
        Ent.Month = month
        Ent.Year = year
        ' Ent carries all three key parts into the primary-key select. Nothing comes back when no
        ' row matches; otherwise the result is a new entity from the first row.
        Dim ds As DataSet = TaxDeclareReport_balanceDataAccess.GetAction(SQL_COMMAND.SELECT_BY_PK, Ent)
        If (Not ds Is Nothing = True) Then
            If (ds.Tables(0).Rows.Count > 0 = True) Then
                Return New TaxDeclareReport_balanceEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
    Public Shared Function AddNew(ByVal obj As TaxDeclareReport_balanceEntity) As Integer
        _functionName = SQL_COMMAND.INSERT
        TaxDeclareReport_balanceDataAccess.GetAction(_functionName, obj)
        ' Always returns 1 because the data layer's result is discarded, so failures surface only
        ' as exceptions.
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As TaxDeclareReport_balanceEntity) As Integer
        _functionName = SQL_COMMAND.UPDATE
        TaxDeclareReport_balanceDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As TaxDeclareReport_balanceEntity) As Integer
        _functionName = SQL_COMMAND.SAVE
        TaxDeclareReport_balanceDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As TaxDeclareReport_balanceEntity) As Integer
        _functionName = SQL_COMMAND.DELETE
        TaxDeclareReport_balanceDataAccess.GetAction(_functionName, obj)
        Return 1
    End Function
    Public Shared Function DeleteByID(ByVal ID As Int32) As Integer
        ' Only the ID is passed, with no month or year, unlike Delete, which sends a whole entity
        ' through GetAction.
        _functionName = TAXDECLARE_BALANCE.DELETE_BY_ID

        Dim alParams As New ArrayList()

        alParams.Add(New SqlParamValueEntity(TAXDECLARE_BALANCE.PARAM_ID, ID))

        TaxDeclareReport_balanceDataAccess.GetActionByAr(_functionName, alParams)
        Return 1
    End Function

    ''' <summary>
    ''' Runs the same query as GetListTable, but the table keeps whatever name the data layer gave
    ''' it.
    ''' </summary>
    Public Shared Function ListData() As DataTable
        Dim ds As DataSet

        _functionName = SQL_COMMAND.SELECT_ALL
        ds = TaxDeclareReport_balanceDataAccess.GetAction(_functionName, Nothing)
        If ((Not ds Is Nothing) AndAlso (ds.Tables.Count > 0)) Then
            Return ds.Tables(0)
        Else
            Return New DataTable
        End If
    End Function

    ''' <summary>
    ''' Month and year go as separate parameters to the named list command. An empty DataTable
    ''' stands in when nothing is returned.
    ''' </summary>
    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer) As DataTable
        _functionName = TAXDECLARE_BALANCE.LIST_BY_MONTH_YEAR

        Dim alParams As New ArrayList()
        alParams.Add(New SqlParamValueEntity(TAXDECLARE_BALANCE.PARAM_MONTH, month))
        alParams.Add(New SqlParamValueEntity(TAXDECLARE_BALANCE.PARAM_YEAR, year))

        Dim ds As DataSet
        ds = TaxDeclareReport_balanceDataAccess.GetActionByAr(_functionName, alParams)
        If ((ds IsNot Nothing) AndAlso (ds.Tables.Count > 0)) Then
            Return ds.Tables(0)
        Else
            Return New DataTable
        End If
    End Function

    ''' <summary>
    ''' Sends the old ID, new ID, month and year as four parameters in one GetActionByAr call.
    ''' Unlike TaxDeclareReportBus.UpdateID, the month and year here are supplied by the caller.
    ''' </summary>
    Public Shared Function UpdateID(ByVal ID As Int32, ByVal newID As Int32, ByVal month As Integer, ByVal year As Integer) As Integer
        _functionName = TAXDECLARE_BALANCE.UPDATE_ID_BY_MONTH_YEAR
        Dim alParams As New ArrayList()
        alParams.Add(New SqlParamValueEntity(TAXDECLARE_BALANCE.PARAM_ID, ID))
        alParams.Add(New SqlParamValueEntity(TAXDECLARE_BALANCE.PARAM_NEWID, newID))
        alParams.Add(New SqlParamValueEntity(TAXDECLARE_BALANCE.PARAM_MONTH, month))
        alParams.Add(New SqlParamValueEntity(TAXDECLARE_BALANCE.PARAM_YEAR, year))
        TaxDeclareReport_balanceDataAccess.GetActionByAr(_functionName, alParams)
        Return 1
    End Function
End Class

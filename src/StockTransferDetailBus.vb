' Reads stock transfer detail rows through StockTransferDetailDataAccess and returns them as
' entities, as a renamed DataTable or as a Hashtable keyed by ID. It also passes entities back to
' that layer to add, update, save and delete them. Each call picks a named action and hands the
' data layer one of two things: a StockTransferDetailEntity probe carrying the key, or an
' ArrayList of SqlParamValueEntity parameters. Reads use only the first table of the returned
' DataSet. The two sum functions return the first cell of their result as a Double. isExist is
' built on GetListHash, so it loads every row to answer for one key.
Option Strict On
Imports EntityTier
Imports DataAccessTier
Imports System.Data

''' <summary>
''' Static front over StockTransferDetailDataAccess. Every method writes the Shared actionName, and
''' some also currentEntity, so these fields hold only the values of the most recent call on the
''' thread.
''' </summary>
Public Class StockTransferDetailBus
    ''' <summary>
    ''' Probe entity that the key and transfer-ID lookups fill and pass to the data layer.
    ''' ThreadStatic gives each thread its own copy, so concurrent callers do not overwrite each
    ''' other's probe.
    ''' </summary>
    <ThreadStatic()> Private Shared currentEntity As StockTransferDetailEntity
    ''' <summary>
    ''' The String.Empty initializer runs only on the thread that initializes the class; on any
    ''' other thread the field starts as Nothing. Each method that passes actionName therefore
    ''' assigns it first.
    ''' </summary>
    <ThreadStatic()> Private Shared actionName As String = String.Empty

#Region "Getter methods"
    ''' <summary>
    ''' Maps each row of the first table to a StockTransferDetailEntity, in row order. A Nothing
    ''' DataSet yields an empty list, not Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        actionName = "ArrayListALL"
        Dim ds As DataSet = StockTransferDetailDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StockTransferDetailEntity(row)
                result.Add(obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the data layer's own first table, renamed StockTransferDetailEntity. With no DataSet
    ''' or no tables, the caller gets a new DataTable with no columns, never Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim result As New DataTable
        actionName = "ArrayListALL"
        Dim ds As DataSet = StockTransferDetailDataAccess.GetAction(actionName, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            result = ds.Tables(0)
            result.TableName = "StockTransferDetailEntity"
            Return result
        Else
            Return result
        End If
    End Function
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim result As New DataTable
        actionName = "ListAllInTimePeriod"
        Dim list As New ArrayList
        list.Add(New SqlParamValueEntity("@fromDate", fromDate))
        list.Add(New SqlParamValueEntity("@toDate", toDate))
        Dim ds As DataSet = StockTransferDetailDataAccess.GetActionByAr(actionName, list)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            result = ds.Tables(0)
            result.TableName = "StockTransferDetailEntity"
            Return result
        Else
            Return result
        End If
    End Function
    ''' <summary>
    ''' Keys the entities by ID. A second row with the same ID makes Hashtable.Add throw
    ''' ArgumentException.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        actionName = "ArrayListALL"
        Dim ds As DataSet = StockTransferDetailDataAccess.GetAction("ArrayListALL", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim obj As New StockTransferDetailEntity(row)
                result.Add(obj.ID, obj)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Unlike the other table getters, this returns Nothing when no DataSet or no table comes back,
    ''' so callers must test for Nothing before reading rows.
    ''' </summary>
    Public Shared Function ListByStockTransferID(ByVal StockTransferID As String) As DataTable
        actionName = "ListByStockTransferID"
        currentEntity = New StockTransferDetailEntity
        currentEntity.StockTransferID = StockTransferID
        Dim ds As DataSet = StockTransferDetailDataAccess.GetAction(actionName, currentEntity)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Sends a probe carrying only the ID under the literal GetItemByKey action; actionName is left
    ''' untouched. Builds an entity from the first row only, and returns Nothing when there are no
    ''' rows.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As StockTransferDetailEntity
        currentEntity = New StockTransferDetailEntity
        currentEntity.ID = ID
        Dim ds As DataSet = StockTransferDetailDataAccess.GetAction("GetItemByKey", currentEntity)
        ' Tables(0) is read without checking Tables.Count, so this relies on a non-Nothing DataSet
        ' holding at least one table.
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New StockTransferDetailEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first column of the first row as a Double, or 0 when no rows come back. For
    ''' example, a single row holding 1500 gives 1500.0.
    ''' </summary>
    Public Shared Function GetSumDebitAmount(ByVal stockTransferID As String, ByVal DebitAccount As String, ByVal DebitDetail1 As String, ByVal DebitDetail2 As String) As Double
        Try
            actionName = "GetSumDebitAmount"
            Dim list As New ArrayList
            list.Add(New SqlParamValueEntity("@stockTransferID", stockTransferID))
            list.Add(New SqlParamValueEntity("@debitAccount", DebitAccount))
            list.Add(New SqlParamValueEntity("@debitDetail1", DebitDetail1))
            list.Add(New SqlParamValueEntity("@debitDetail2", DebitDetail2))

            ' Tables(0) is read straight off the returned DataSet, so a Nothing DataSet or one
            ' with no tables throws here instead of giving 0.
            Dim table As DataTable = StockTransferDetailDataAccess.GetActionByAr(actionName, list).Tables(0)

            If (table.Rows.Count > 0) Then
                ' CDbl converts the boxed cell; a DBNull value throws InvalidCastException instead
                ' of returning 0.
                Return CDbl(table.Rows(0)(0))
            Else
                Return 0D
            End If
        Catch ex As Exception
            ' Every failure reaches the caller; nothing is swallowed.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same as GetSumDebitAmount, but for the credit account and its two detail values. It returns
    ''' 0 for no rows and throws in the same cases: a missing table or a DBNull cell.
    ''' </summary>
    Public Shared Function GetSumCreditAmount(ByVal stockTransferID As String, ByVal CreditAccount As String, ByVal CreditDetail1 As String, ByVal CreditDetail2 As String) As Double
        Try
            actionName = "GetSumCreditAmount"
            Dim list As New ArrayList
            list.Add(New SqlParamValueEntity("@stockTransferID", stockTransferID))
            list.Add(New SqlParamValueEntity("@creditAccount", CreditAccount))
            list.Add(New SqlParamValueEntity("@CreditDetail1", CreditDetail1))
            list.Add(New SqlParamValueEntity("@CreditDetail2", CreditDetail2))

            Dim table As DataTable = StockTransferDetailDataAccess.GetActionByAr(actionName, list).Tables(0)

            If (table.Rows.Count > 0) Then
                Return CDbl(table.Rows(0)(0))
            Else
                Return 0D
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "Action methods"
    ''' <summary>
    ''' Returns 1 whatever the data layer did; a failure shows only as an exception from GetAction.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As StockTransferDetailEntity) As Integer
        actionName = "AddStockTransferDetail"
        StockTransferDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As StockTransferDetailEntity) As Integer
        actionName = "UpdateStockTransferDetail"
        StockTransferDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Save goes to its own SaveStockTransferDetail action; how it differs from AddNew and Update
    ''' is decided in the data layer.
    ''' </summary>
    Public Shared Function Save(ByVal obj As StockTransferDetailEntity) As Integer
        actionName = "SaveStockTransferDetail"
        StockTransferDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As StockTransferDetailEntity) As Integer
        actionName = "DeleteStockTransferDetail"
        StockTransferDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Each call runs a full ArrayListALL query through GetListHash and inherits its duplicate-ID
    ''' exception. Key matching is case-sensitive, and a Nothing ID makes ContainsKey throw
    ''' ArgumentNullException.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class

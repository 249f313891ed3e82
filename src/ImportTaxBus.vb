' Business layer over ImportTaxDataAccess for import tax rows. Reads run a named procedure,
' through an ImportTaxEntity key or SqlParamValueEntity pairs, and convert the first result table
' to entities, a hash by ID, a renamed DataTable or one entity. Writes pass the caller's entity
' unchanged and return 1. Two sum methods total debit and credit amounts for one import and
' account filter, and isExist is answered from GetListHash.
Imports DataAccessTier
Imports EntityTier
''' <summary>
''' All members are Shared. objImportTax and spName are one per thread and
''' overwritten on each call.
''' </summary>
Public Class ImportTaxBus
    ''' <summary>
    ''' Scratch entity that ListByimportID and GetItemByKey fill with a key for GetAction; it is per
    ''' thread.
    ''' </summary>
    <ThreadStatic()> Private Shared objImportTax As ImportTaxEntity
    <ThreadStatic()> Private Shared spName As String = String.Empty
    ''' <summary>
    ''' Maps each row of the first result table to an ImportTaxEntity. A Nothing data set gives an
    ''' empty list, and a non-null data set must have a table.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim result As New ArrayList
        spName = "spt_ImportTax_SelImportTax"
        Dim ds As DataSet = ImportTaxDataAccess.GetAction(spName, Nothing)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportTaxEntity(dr)
                result.Add(obj)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Renames the table spt_importTax_SelImportTax, with a lower-case i, which is the exact string
    ''' callers see. It returns a new empty table when nothing comes back.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        spName = "spt_ImportTax_SelImportTax"
        Dim ds As DataSet = ImportTaxDataAccess.GetAction(spName, Nothing)
        If (Not (ds Is Nothing)) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "spt_importTax_SelImportTax"
            Return dt
        End If
        Return dt
    End Function

    Public Shared Function ListInTimePeriod(ByVal fromDate As DateTime, ByVal toDate As DateTime) As DataTable
        Dim dt As New DataTable
        spName = "spt_ImportTax_Date"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("@fromdate", fromDate))
        arr.Add(New SqlParamValueEntity("@todate", toDate))
        Dim ds As DataSet = ImportTaxDataAccess.GetActionByAr(spName, arr)
        If (Not (ds Is Nothing)) AndAlso ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            dt.TableName = "spt_importTax_SelImportTax"
            Return dt
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Keys entities by ID. Hashtable.Add throws on a repeated or Nothing ID, so the whole call
    ''' fails on one such row.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim result As New Hashtable
        spName = "spt_ImportTax_SelImportTax"
        Dim ds As DataSet = ImportTaxDataAccess.GetAction("spt_ImportTax_SelImportTax", Nothing)
        If Not (ds Is Nothing) Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj As New ImportTaxEntity(dr)
                result.Add(obj.ID, obj)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty table, when no result arrives.
    ''' </summary>
    Public Shared Function ListByimportID(ByVal importID As String) As DataTable
        spName = "spt_ImportTax_SelByImportID"
        objImportTax = New ImportTaxEntity

        objImportTax.ImportID = importID
        Dim ds As DataSet = ImportTaxDataAccess.GetAction(spName, objImportTax)
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return Nothing

    End Function


    ''' <summary>
    ''' Only the first row becomes the entity; it returns Nothing when there are no rows or no data
    ''' set.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As ImportTaxEntity
        objImportTax = New ImportTaxEntity
        objImportTax.ID = ID
        Dim ds As DataSet = ImportTaxDataAccess.GetAction("spt_ImportTax_SelItem", objImportTax)
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim obj As New ImportTaxEntity(ds.Tables(0).Rows(0))
            Return obj
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Discards the result of GetAction and returns 1 whenever no exception escapes; Update, Save
    ''' and Delete below follow the same contract.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ImportTaxEntity) As Integer
        spName = "spt_ImportTax_Add"
        ImportTaxDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As ImportTaxEntity) As Integer
        spName = "spt_ImportTax_Update"
        ImportTaxDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As ImportTaxEntity) As Integer
        spName = "spt_ImportTax_Save"
        ImportTaxDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As ImportTaxEntity) As Integer
        spName = "spt_ImportTax_Delete"
        ImportTaxDataAccess.GetAction(spName, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Rebuilds the full hash through GetListHash on each call. A Nothing ID makes ContainsKey
    ''' throw ArgumentNullException.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim hs As Hashtable = GetListHash()
        If hs.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Totals debit amounts for an import, filtered by debit account and two detail values. For
    ''' example, a first cell of 300 yields 300 and no rows yields 0. A DBNull cell or a Nothing
    ''' data set raises an exception that the Catch rethrows.
    ''' </summary>
    Public Shared Function GetSumDebitAmount(ByVal ImportID As String, ByVal debitAccount As String, ByVal debitDetail1 As String, ByVal debitDetail2 As String) As Double
        Try
            spName = "spt_ImportTax_SumTotalDebitAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@DebitAccount", debitAccount))
            arrAr.Add(New SqlParamValueEntity("@DebitDetail1", debitDetail1))
            arrAr.Add(New SqlParamValueEntity("@DebitDetail2", debitDetail2))
            Dim dt As DataTable = ImportTaxDataAccess.GetActionByAr(spName, arrAr).Tables(0)
            If (dt.Rows.Count > 0) Then
                Return CDbl(dt.Rows(0)(0))
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function GetSumCreditAmount(ByVal ImportID As String, ByVal creditAccount As String, ByVal creditDetail1 As String, ByVal creditDetail2 As String) As Double
        Try
            spName = "spt_ImportTax_SumTotalCreditAmount"
            Dim arrAr As New ArrayList
            arrAr.Add(New SqlParamValueEntity("@ImportID", ImportID))
            arrAr.Add(New SqlParamValueEntity("@CreditAccount", creditAccount))
            arrAr.Add(New SqlParamValueEntity("@CreditDetail1", creditDetail1))
            arrAr.Add(New SqlParamValueEntity("@CreditDetail2", creditDetail2))
            Dim dt As DataTable = ImportTaxDataAccess.GetActionByAr(spName, arrAr).Tables(0)
            If (dt.Rows.Count > 0) Then
                Return CDbl(dt.Rows(0)(0))
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class

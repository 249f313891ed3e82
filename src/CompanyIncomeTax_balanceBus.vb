' Reads and writes yearly company income tax balances, where a row is identified by an ID together
' with a year. Entity-based calls go through CompanyIncomeTax_balanceDataAccess.GetAction, while
' the year filter and the ID change build named parameter lists for GetActionByAr. GetListHash
' keys entities on the ID and year pair. GetItemByKey fills both parts of that pair on the
' per-thread key entity before its lookup.
Imports DataAccessTier
Imports EntityTier
Imports System
Imports System.Collections
Public Class CompanyIncomeTax_balanceBus
    ''' <summary>
    ''' Holds the ID and year of the current thread's lookup. Both are set because one ID has a row
    ''' for each year.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As CompanyIncomeTax_balanceEntity
    <ThreadStatic()> Private Shared sql As String = String.Empty
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList
        sql = "[CompanyIncomeTax_balance_GetAll]"
        Dim ds As DataSet = CompanyIncomeTax_balanceDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing Then
            ' One entity per row of the first table, in returned order; no DataSet gives an empty
            ' list.
            For Each r As DataRow In ds.Tables(0).Rows
                Dim en As New CompanyIncomeTax_balanceEntity(r)
                lst.Add(en)
            Next
        End If
        Return lst
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hs As New Hashtable
        sql = "[CompanyIncomeTax_balance_GetAll]"
        Dim ds As DataSet
        ds = CompanyIncomeTax_balanceDataAccess.GetAction("[CompanyIncomeTax_balance_GetAll]", Nothing)
        If ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                ' The tab keeps keys apart: without it, ID 1 with year 12 and ID 11 with year 2
                ' would both give 112. A repeated ID and year pair still makes Hashtable.Add throw
                ' ArgumentException.
                Dim en As New CompanyIncomeTax_balanceEntity(r)
                ' Keyed by ID and year, a tab between them: one ID has a row each year.
                hs.Add(en.ID & vbTab & en.Year, en)
            Next
        End If
        Return hs
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim tbl As New DataTable
        sql = "[CompanyIncomeTax_balance_GetAll]"
        Dim ds As DataSet
        ds = CompanyIncomeTax_balanceDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            ' The name is set on the DataSet's own table object. With no DataSet or no table, a
            ' fresh empty table is returned instead.
            tbl = ds.Tables(0)
            tbl.TableName = "Tình trạng"
            Return tbl
        End If
        Return New DataTable
    End Function
    Public Shared Function GetItemByKey(ByVal ID As Integer, ByVal year As Integer) As CompanyIncomeTax_balanceEntity
        keyItem = New CompanyIncomeTax_balanceEntity
        keyItem.ID = ID
        keyItem.Year = year
        Dim ds As DataSet = CompanyIncomeTax_balanceDataAccess.GetAction("[CompanyIncomeTax_balance_GetByKey]", keyItem)
        ' A missing DataSet or an empty first table returns Nothing. If several rows come back,
        ' only the first is used.
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New CompanyIncomeTax_balanceEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As CompanyIncomeTax_balanceEntity) As Integer
        sql = "[CompanyIncomeTax_balance_Insert]"
        ' The result of GetAction is dropped, and 1 is returned whenever the call does not throw.
        CompanyIncomeTax_balanceDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As CompanyIncomeTax_balanceEntity) As Integer
        sql = "[CompanyIncomeTax_balance_Update]"
        CompanyIncomeTax_balanceDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As CompanyIncomeTax_balanceEntity) As Integer
        sql = "[CompanyIncomeTax_balance_Save]"
        CompanyIncomeTax_balanceDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As CompanyIncomeTax_balanceEntity) As Integer
        sql = "[CompanyIncomeTax_balance_Delete]"
        CompanyIncomeTax_balanceDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function ListData() As DataTable
        sql = "[CompanyIncomeTax_balance_GetAll]"
        Dim ds As DataSet
        ds = CompanyIncomeTax_balanceDataAccess.GetAction(sql, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            ' Uses the same procedure as GetListTable, but the table keeps whatever name the
            ' DataSet gave it.
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function ListByYear(ByVal year As Integer) As DataTable
        sql = "CompanyIncomeTax_balance_Get_By_Year"
        Dim lstPara As New ArrayList
        ' @year must match the parameter name of CompanyIncomeTax_balance_Get_By_Year.
        lstPara.Add(New SqlParamValueEntity("@year", year))
        Dim ds As DataSet
        ' Rows come from the year-filtered procedure. No DataSet or no table gives an empty table
        ' instead of Nothing.
        ds = CompanyIncomeTax_balanceDataAccess.GetActionByAr(sql, lstPara)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function UpdateID(ByVal ID As Integer, ByVal newID As Integer, ByVal year As Integer) As Integer
        sql = "CompanyIncomeTax_balance_UpdateID"
        Dim lst As New ArrayList
        ' These names must match the parameters of CompanyIncomeTax_balance_UpdateID. year travels
        ' with both IDs because the ID and year pair identifies a row in GetListHash and
        ' GetItemByKey.
        lst.Add(New SqlParamValueEntity("@ID", ID))
        lst.Add(New SqlParamValueEntity("@newID", newID))
        lst.Add(New SqlParamValueEntity("@year", year))
        CompanyIncomeTax_balanceDataAccess.GetActionByAr(sql, lst)
        Return 1
    End Function

End Class

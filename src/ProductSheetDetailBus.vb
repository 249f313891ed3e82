' Wraps ProductSheetDetailDataAccess for product sheet detail rows in the same way ProductSheetBus
' handles sheets. Each method sets the thread-static actionName and passes either a
' ProductSheetDetailEntity holding filter fields or an ArrayList of SqlParamValueEntity pairs,
' then reshapes the first table of the returned DataSet. The product-sheet and employee filters go
' through the shared obj field, ListForNewProductSheet goes through a parameter list, and writes
' return 1 regardless of outcome.
Imports DataAccessTier
Imports EntityTier
Imports System.Data
Public Class ProductSheetDetailBus
#Region "Declare"
    ''' <summary>
    ''' One per thread and overwritten by each filter method. The non-query methods use
    ''' their own obj parameter instead.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As ProductSheetDetailEntity
    ''' <summary>
    ''' As in ProductSheetBus, the initial String.Empty holds only on the thread that initializes
    ''' the class. Every method that passes actionName sets it first.
    ''' </summary>
    <ThreadStatic()> Private Shared actionName As String = String.Empty

#End Region

#Region "Get"

    ''' <summary>
    ''' Returns each "GetAll" row as a ProductSheetDetailEntity, or an empty list when no DataSet
    ''' comes back. A DataSet without tables would throw at Tables(0).
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim resArr As New ArrayList
        actionName = "GetAll"
        Dim res As DataSet = ProductSheetDetailDataAccess.GetAction(actionName, Nothing)
        If Not res Is Nothing Then
            For Each row As DataRow In res.Tables(0).Rows
                Dim productSheetDetail As New ProductSheetDetailEntity(row)

                resArr.Add(productSheetDetail)

            Next
        End If
        Return resArr
    End Function
    ''' <summary>
    ''' Returns the first "GetAll" table itself renamed tblProductSheetDetail, or a new unnamed
    ''' empty table.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim res As DataSet
        Dim tblProductSheetDetail As New DataTable
        actionName = "GetAll"
        res = ProductSheetDetailDataAccess.GetAction(actionName, Nothing)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            tblProductSheetDetail = res.Tables(0)
            tblProductSheetDetail.TableName = "tblProductSheetDetail"
            Return tblProductSheetDetail
        End If
        Return tblProductSheetDetail
    End Function
    Public Shared Function ListInTimePeriod(ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Dim result As New DataTable()
        actionName = "ListByMonthYear"
        Dim paramVals As New ArrayList()
        Dim paramVal As SqlParamValueEntity
        paramVal = New SqlParamValueEntity("@fromDate", fromDate)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@toDate", toDate)
        paramVals.Add(paramVal)
        Dim res As DataSet = ProductSheetDetailDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            result = res.Tables(0)
            result.TableName = "tblProductSheetDetail"
            Return result
        End If
        Return result
    End Function
    ''' <summary>
    ''' Keys the detail entities by ID. Hashtable.Add throws if two rows share an ID, which also
    ''' makes isExist throw.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim resHash As New Hashtable
        actionName = "GetAll"
        Dim res As DataSet = ProductSheetDetailDataAccess.GetAction("GetAll", Nothing)
        If Not res Is Nothing Then
            For Each row As DataRow In res.Tables(0).Rows
                Dim productSheetDetail As New ProductSheetDetailEntity(row)

                resHash.Add(productSheetDetail.ID, productSheetDetail)

            Next
        End If
        Return resHash
    End Function
    ''' <summary>
    ''' The three ListByProductSheetID methods return Nothing, not an empty table, when no DataSet
    ''' or table comes back. Callers must check for Nothing before binding or iterating.
    ''' </summary>
    Public Shared Function ListByProductSheetID_GroupBy(ByVal ProductSheetID As String) As DataTable
        actionName = "ListByProductSheetID_GroupBy"
        obj = New ProductSheetDetailEntity()
        obj.ProductSheetID = ProductSheetID
        Dim res As DataSet = ProductSheetDetailDataAccess.GetAction(actionName, obj)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return Nothing
    End Function
    Public Shared Function ListByProductSheetID(ByVal ProductSheetID As String) As DataTable
        actionName = "ListByProductSheetID"
        obj = New ProductSheetDetailEntity()
        obj.ProductSheetID = ProductSheetID
        Dim res As DataSet = ProductSheetDetailDataAccess.GetAction(actionName, obj)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds EmployeeID to the ProductSheetID filter; the other fields of the fresh obj keep
    ''' whatever the entity's constructor sets.
    ''' </summary>
    Public Shared Function ListByProductSheetID_EmployeeID(ByVal ProductSheetID As String, ByVal employeeID As String) As DataTable
        actionName = "ListByProductSheetID_EmployeeID"
        obj = New ProductSheetDetailEntity()
        obj.ProductSheetID = ProductSheetID
        obj.EmployeeID = employeeID
        Dim res As DataSet = ProductSheetDetailDataAccess.GetAction(actionName, obj)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return Nothing
    End Function
    Public Shared Function ListForNewProductSheet(ByVal userID As String) As DataTable
        Dim paramVals As New ArrayList
        Dim paramVal As SqlParamValueEntity
        paramVal = New SqlParamValueEntity("@userID", userID)
        paramVals.Add(paramVal)
        actionName = "ListForNewProductSheet"
        Dim res As DataSet = ProductSheetDetailDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the entity from the first row of the "GetItemByKey" result. It returns Nothing for no
    ''' DataSet or zero rows, and a DataSet without tables would throw.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As ProductSheetDetailEntity
        obj = New ProductSheetDetailEntity
        obj.ID = ID
        Dim res As DataSet = ProductSheetDetailDataAccess.GetAction("GetItemByKey", obj)
        If Not res Is Nothing AndAlso res.Tables(0).Rows.Count > 0 Then
            Return New ProductSheetDetailEntity(res.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Non Query"
    ''' <summary>
    ''' Each write passes the caller's entity through with its action name and returns 1. Errors
    ''' surface only as exceptions from the data access call.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ProductSheetDetailEntity) As Integer
        actionName = "AddNew"
        ProductSheetDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As ProductSheetDetailEntity) As Integer
        actionName = "Update"
        ProductSheetDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As ProductSheetDetailEntity) As Integer
        actionName = "Save"
        ProductSheetDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As ProductSheetDetailEntity) As Integer
        actionName = "Delete"
        ProductSheetDetailDataAccess.GetAction(actionName, obj)
        Return 1
    End Function

#End Region
    ''' <summary>
    ''' Loads every detail row through GetListHash on each call just to test one ID.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim listItem As Hashtable = GetListHash()
        If listItem.ContainsKey(ID) Then Return True
        Return False
    End Function
End Class

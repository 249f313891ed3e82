' Wraps ProductSheetDataAccess for product sheets. Each shared method puts an action name in the
' thread-static actionName field and hands the data tier one of two things: a ProductSheetEntity
' carrying the key fields, or an ArrayList of SqlParamValueEntity name/value pairs. It then
' reshapes the returned DataSet. Reads turn the first table into a DataTable, an ArrayList, a
' Hashtable of entities keyed by ID, a single entity or a Boolean. Writes discard the result and
' return 1.
Imports System.Data
Imports DataAccessTier
Imports EntityTier
Public Class ProductSheetBus
#Region "Declare"
    ''' <summary>
    ''' One per thread, and methods overwrite it just before passing it on.
    ''' AddNew, Update, Save and Delete declare a parameter with the same name that hides this
    ''' field.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As ProductSheetEntity
    ''' <summary>
    ''' The String.Empty initializer holds only on the thread that first initializes the class, and
    ''' other threads start with Nothing. Every method that passes actionName to the data tier
    ''' assigns it first.
    ''' </summary>
    <ThreadStatic()> Private Shared actionName As String = String.Empty

#End Region

#Region "Get"

    ''' <summary>
    ''' Returns each row of the "GetAll" result as a ProductSheetEntity, in row order. It gives an
    ''' empty list when the data tier returns Nothing, but a DataSet with no tables would throw at
    ''' Tables(0).
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim resArr As New ArrayList
        actionName = "GetAll"
        Dim res As DataSet = ProductSheetDataAccess.GetAction(actionName, Nothing)
        If Not res Is Nothing Then
            For Each row As DataRow In res.Tables(0).Rows
                Dim productSheet As New ProductSheetEntity(row)

                resArr.Add(productSheet)

            Next
        End If
        Return resArr
    End Function
    ''' <summary>
    ''' Hands back the first "GetAll" table itself, renamed tblProductSheet. With no DataSet or no
    ''' table, the caller gets a new, unnamed, empty DataTable instead of Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim res As DataSet
        Dim tblProductSheet As New DataTable
        actionName = "GetAll"
        res = ProductSheetDataAccess.GetAction(actionName, Nothing)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            tblProductSheet = res.Tables(0)
            tblProductSheet.TableName = "tblProductSheet"
            Return tblProductSheet
        End If
        Return tblProductSheet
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
        Dim res As DataSet = ProductSheetDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            result = res.Tables(0)
            result.TableName = "tblProductSheet"
            Return result
        End If
        Return result
    End Function
    ''' <summary>
    ''' Indexes the "GetAll" rows by entity ID. Hashtable.Add throws if two rows share an ID or an
    ''' ID is Nothing, so the result relies on IDs being set and unique.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim resHash As New Hashtable
        actionName = "GetAll"
        Dim res As DataSet = ProductSheetDataAccess.GetAction("GetAll", Nothing)
        If Not res Is Nothing Then
            For Each row As DataRow In res.Tables(0).Rows
                Dim productSheet As New ProductSheetEntity(row)

                resHash.Add(productSheet.ID, productSheet)

            Next
        End If
        Return resHash
    End Function

    Public Shared Function ListByMonth_Year(ByVal month As Integer, ByVal year As Integer, ByVal userID As String) As ArrayList
        Dim resArr As New ArrayList
        actionName = "ListByMonth_Year"
        Dim paramVals As New ArrayList
        Dim paramVal As SqlParamValueEntity
        paramVal = New SqlParamValueEntity("@month", month)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@year", year)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@userID", userID)
        paramVals.Add(paramVal)
        Dim res As DataSet = ProductSheetDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing Then
            For Each row As DataRow In res.Tables(0).Rows
                Dim productSheet As New ProductSheetEntity(row)

                resArr.Add(productSheet)

            Next
        End If
        Return resArr
    End Function


    ''' <summary>
    ''' Sends only the ID, inside the shared obj, under the literal action "GetItemByKey" and builds
    ''' the entity from the first row. It returns Nothing for no DataSet or zero rows, and any extra
    ''' rows are ignored.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As String) As ProductSheetEntity
        obj = New ProductSheetEntity
        obj.ID = ID
        Dim res As DataSet = ProductSheetDataAccess.GetAction("GetItemByKey", obj)
        If Not res Is Nothing AndAlso res.Tables(0).Rows.Count > 0 Then
            Return New ProductSheetEntity(res.Tables(0).Rows(0))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns True when the "IsExistNumber" action returns any row for the Number, whatever that
    ''' row holds.
    ''' </summary>
    Public Shared Function IsExistNumber(ByVal Number As String) As Boolean

        actionName = "IsExistNumber"
        obj = New ProductSheetEntity()
        obj.Number = Number
        Dim res As DataSet = ProductSheetDataAccess.GetAction(actionName, obj)
        If Not res Is Nothing AndAlso res.Tables(0).Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Sends ID, Date and Sign in obj and then looks only at the first cell of the first row. It
    ''' returns True just when that cell's text is "0": a cell of 0 gives True, a cell of 2 gives
    ''' False, and so does an empty result or no DataSet.
    ''' </summary>
    Public Shared Function IsExistDate(ByVal ID As String, ByVal [date] As Date, ByVal sign As String) As Boolean

        actionName = "IsExistDate"
        obj = New ProductSheetEntity()
        obj.ID = ID
        obj.[Date] = [date]
        obj.Sign = sign
        Dim res As DataSet = ProductSheetDataAccess.GetAction(actionName, obj)
        If Not res Is Nothing AndAlso res.Tables(0).Rows.Count > 0 Then
            If res.Tables(0).Rows(0)(0) & String.Empty = "0" Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function
#End Region

#Region "Non Query"
    ''' <summary>
    ''' AddNew, Update, Save and Delete differ only in the action name. Each passes the caller's
    ''' entity straight through and returns 1 whatever the data tier does, so a failure reaches the
    ''' caller only as an exception from GetAction.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As ProductSheetEntity) As Integer
        actionName = "AddNew"
        ProductSheetDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As ProductSheetEntity) As Integer
        actionName = "Update"
        ProductSheetDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As ProductSheetEntity) As Integer
        actionName = "Save"
        ProductSheetDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As ProductSheetEntity) As Integer
        actionName = "Delete"
        ProductSheetDataAccess.GetAction(actionName, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Builds a fresh entity holding just ID and Status, so only those two values reach the
    ''' "UpdateStatus" action.
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal ID As String, ByVal Status As Object) As Integer
        actionName = "UpdateStatus"
        obj = New ProductSheetEntity()
        obj.ID = ID
        obj.Status = Status
        ProductSheetDataAccess.GetAction("UpdateStatus", obj)
        Return 1
    End Function

#End Region
    ''' <summary>
    ''' Fetches and indexes the whole table through GetListHash on every call just to test one key,
    ''' and it can throw for the same duplicate-ID reason.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim listItem As Hashtable = GetListHash()
        If listItem.ContainsKey(ID) Then Return True
        Return False
    End Function


    ''' <summary>
    ''' Builds the next number as NNN.MMYY from the last number the data tier reports. The first
    ''' three characters are parsed and incremented, then "00" is prefixed and the rightmost three
    ''' kept (+ binds tighter than &amp;). For example, "007.0324" with month 3 and year 2024 gives
    ''' "008.0324", and a leading 999 wraps to "000". A value shorter than three characters gives
    ''' "000.MMYY", and no DataSet gives an empty string.
    ''' </summary>
    Public Shared Function GetNewNumberProductSheet(ByVal month As Integer, ByVal year As Integer, ByVal sign As String) As String
        Try
            Dim newNumber As String = String.Empty
            actionName = "GetNewNumberProductSheet"
            Dim paramVals As New ArrayList
            paramVals.Add(New SqlParamValueEntity("@month", month))
            paramVals.Add(New SqlParamValueEntity("@year", year))
            paramVals.Add(New SqlParamValueEntity("@Sign", sign))
            Dim res As DataSet = ProductSheetDataAccess.GetActionByAr(actionName, paramVals)
            If Not res Is Nothing Then
                Dim lastNumber As String = res.Tables(0).Rows(0)(0).ToString
                If lastNumber.Length >= 3 Then
                    lastNumber = lastNumber.Substring(0, 3)
                    lastNumber = "00" & CInt(lastNumber) + 1

                    lastNumber = Right(lastNumber, 3)
                    newNumber = lastNumber + "." + Right("00" & month.ToString, 2) + Right(year.ToString, 2)
                    Return newNumber
                Else
                    Return "000." + Right("00" & month.ToString, 2) + Right(year.ToString, 2)
                End If
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            MsgBox(ex.ToString())
            Return String.Empty
        End Try
    End Function

    Public Shared Function SearchByNumber(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        actionName = "SearchByNumber"
        Dim paramVals As New ArrayList
        Dim paramVal As SqlParamValueEntity
        paramVal = New SqlParamValueEntity("@month", month)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@year", year)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@strSearch", strSearch)
        paramVals.Add(paramVal)
        Dim res As DataSet = ProductSheetDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return New DataTable
    End Function

    Public Shared Function SearchByDate(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As Date) As DataTable
        actionName = "SearchByDate"
        Dim paramVals As New ArrayList
        Dim paramVal As SqlParamValueEntity
        paramVal = New SqlParamValueEntity("@month", month)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@year", year)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@strSearch", strSearch)
        paramVals.Add(paramVal)
        Dim res As DataSet = ProductSheetDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return New DataTable
    End Function
    Public Shared Function SearchAll(ByVal month As Integer, ByVal year As Integer, ByVal strSearch As String) As DataTable
        actionName = "SearchAll"
        Dim paramVals As New ArrayList
        Dim paramVal As SqlParamValueEntity
        paramVal = New SqlParamValueEntity("@month", month)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@year", year)
        paramVals.Add(paramVal)
        paramVal = New SqlParamValueEntity("@strSearch", strSearch)
        paramVals.Add(paramVal)
        Dim res As DataSet = ProductSheetDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return New DataTable
    End Function


    Public Shared Function ListByYear(ByVal year As Integer) As DataTable
        actionName = "ListByYear"
        Dim paramVals As New ArrayList
        Dim paramVal As SqlParamValueEntity
        paramVal = New SqlParamValueEntity("@year", year)
        paramVals.Add(paramVal)
        Dim res As DataSet = ProductSheetDataAccess.GetActionByAr(actionName, paramVals)
        If Not res Is Nothing AndAlso res.Tables.Count > 0 Then
            Return res.Tables(0)
        End If
        Return New DataTable
    End Function
End Class

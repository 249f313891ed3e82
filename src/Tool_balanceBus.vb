' Handles tool balance rows, which are identified by the pair ProductID and Year rather than a
' single ID. Lookups and writes go through Tool_balanceDataAccess, either with a
' Tool_balanceEntity or with named SqlParamValueEntity lists. Each of the three value queries
' reads one number from the first cell of the first result row and falls back to 0 when no DataSet
' or no row comes back.
Imports EntityTier
Imports DataAccessTier

Public Class Tool_balanceBus


	''' <summary>
	''' Per-thread scratch entity carrying ProductID and Year into the key lookup. It is replaced
	''' with a new instance before each use.
	''' </summary>
	<ThreadStatic()> Shared objTool_balanceEntity As Tool_balanceEntity
	''' <summary>
	''' Per-thread action name, set right before each data-access call.
	''' </summary>
	<ThreadStatic()> Private Shared _process As String = String.Empty

	''' <summary>
	''' Builds one entity per row. Returns an empty list when the DataSet is Nothing.
	''' </summary>
	Public Shared Function GetListArr() As ArrayList
		Dim _list As New ArrayList
		_process = "Tool_balanceGetAll"
		Dim _dsTool_balanceEntity As DataSet = Tool_balanceDataAccess.GetAction(_process, Nothing)
		If (Not _dsTool_balanceEntity Is Nothing) Then
			Dim _row As DataRow
			For Each _row In _dsTool_balanceEntity.Tables(0).Rows
				Dim _objTool_balanceEntity As New Tool_balanceEntity(_row)
				_list.Add(_objTool_balanceEntity)
			Next
		End If
		Return _list
	End Function

	''' <summary>
	''' Returns the first table renamed to Tool_balance, or a fresh empty DataTable when no table
	''' comes back.
	''' </summary>
	Public Shared Function GetListTable() As DataTable
		Dim _Tool_balanceTable As New DataTable
		_process = "Tool_balanceGetAll"
		Dim _dsTool_balance As DataSet = Tool_balanceDataAccess.GetAction(_process, Nothing)
		If (Not _dsTool_balance Is Nothing) Then
			If (_dsTool_balance.Tables.Count > 0) Then
				_Tool_balanceTable = _dsTool_balance.Tables(0)
				_Tool_balanceTable.TableName = "Tool_balance"
				Return _Tool_balanceTable
			End If
		End If
		Return _Tool_balanceTable
	End Function

	''' <summary>
	''' Keys each entity by ProductID joined directly to the year's digits, e.g. P01 and 2023 give
	''' P012023. isExist builds the same key, so the two must stay in step. A repeated key makes
	''' Hashtable.Add throw.
	''' </summary>
	Public Shared Function GetListHash() As Hashtable
		Dim _list As New Hashtable
		_process = "Tool_balanceGetAll"
		Dim _dsTool_balanceEntity As DataSet = Tool_balanceDataAccess.GetAction("Tool_balanceGetAll", Nothing)
		If (Not _dsTool_balanceEntity Is Nothing) Then
			Dim _row As DataRow

			For Each _row In _dsTool_balanceEntity.Tables(0).Rows
				Dim _objTool_balanceEntity As New Tool_balanceEntity(_row)
				_list.Add(_objTool_balanceEntity.ProductID & _objTool_balanceEntity.Year.ToString(), _objTool_balanceEntity)
			Next
		End If
		Return _list
	End Function

	''' <summary>
	''' Composite-key lookup: both ProductID and Year go on the scratch entity. Returns Nothing when
	''' no row is found. This method does not set _process.
	''' </summary>
	Public Shared Function GetItemByKey(ProductID As String, year As Integer) As Tool_balanceEntity
		objTool_balanceEntity = New Tool_balanceEntity
		objTool_balanceEntity.ProductID = ProductID
		objTool_balanceEntity.Year = year
		Dim _dsTool_balance As DataSet = Tool_balanceDataAccess.GetAction("Tool_balanceGetByKey", objTool_balanceEntity)
		If ((Not _dsTool_balance Is Nothing) AndAlso (_dsTool_balance.Tables(0).Rows.Count > 0)) Then
			Dim _objTool_balanceEntity As New Tool_balanceEntity(_dsTool_balance.Tables(0).Rows(0))
			Return _objTool_balanceEntity
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Insert. Returns 1 once GetAction comes back; Update, Save and Delete follow the same rule.
	''' </summary>
	Public Shared Function AddNew(obj As Tool_balanceEntity) As Integer
		_process = "Tool_balanceAddNew"
		Tool_balanceDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	Public Shared Function Update(obj As Tool_balanceEntity) As Integer
		_process = "Tool_balanceUpdate"
		Tool_balanceDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	Public Shared Function Save(obj As Tool_balanceEntity) As Integer
		_process = "Tool_balanceSave"
		Tool_balanceDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	Public Shared Function Delete(obj As Tool_balanceEntity) As Integer
		_process = "Tool_balanceDelete"
		Tool_balanceDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	''' <summary>
	''' Rebuilds the concatenated key that GetListHash uses and tests it after loading every balance
	''' row.
	''' </summary>
	Public Shared Function isExist(ProductID As String, year As Integer) As Boolean
		If GetListHash().ContainsKey(ProductID & year.ToString()) Then
			Return True
		Else
			Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row, which Return converts implicitly from Object to
    ''' Double. Returns 0 when there is no DataSet or no row.
    ''' </summary>
    Public Shared Function GetApportionValueByMonth_Year(ProductID As String, month As Integer, year As Integer) As Double
        _process = "Tool_balanceGetApportionValue"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@ProductID", ProductID))
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        Dim _ds As DataSet = Tool_balanceDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            If _ds.Tables(0).Rows.Count > 0 Then
                Return _ds.Tables(0).Rows(0)(0)
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same shape as the apportion value query, using the progressive action. A result of 0 means
    ''' either a stored zero or nothing returned, and the caller cannot tell which.
    ''' </summary>
    Public Shared Function GetProgressiveAppValueByMonth_Year(ProductID As String, month As Integer, year As Integer) As Double
        _process = "Tool_balanceGetProgAppValue"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@ProductID", ProductID))
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        Dim _ds As DataSet = Tool_balanceDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            If _ds.Tables(0).Rows.Count > 0 Then
                Return _ds.Tables(0).Rows(0)(0)
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Total for the month and year across all products, so no ProductID is sent. Uses the same 0
    ''' fallback.
    ''' </summary>
    Public Shared Function GetTotalAppValueByMonth_Year(month As Integer, year As Integer) As Double
        _process = "Tool_balanceGetTotalAppValue"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        Dim _ds As DataSet = Tool_balanceDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            If _ds.Tables(0).Rows.Count > 0 Then
                Return _ds.Tables(0).Rows(0)(0)
            End If
        End If
        Return 0
    End Function
End Class

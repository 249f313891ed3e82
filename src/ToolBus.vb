' Wraps ToolDataAccess for tool records. Each function names an action and hands it either a
' ToolEntity or a list of named SqlParamValueEntity values, then converts the first result table
' into ToolEntity objects, a Hashtable keyed by ID, or a DataTable. Key lookup here sends an
' explicit @ID parameter through GetActionByAr. The period queries pass month and year the same
' way.
Imports EntityTier
Imports DataAccessTier

Public Class ToolBus


	<ThreadStatic()> Shared objToolEntity As ToolEntity
	''' <summary>
	''' Per-thread action name, set by each method just before the data-access call that reads it.
	''' </summary>
	<ThreadStatic()> Private Shared _process As String = String.Empty

	''' <summary>
	''' Builds one ToolEntity per row. Returns an empty list when the DataSet is Nothing.
	''' </summary>
	Public Shared Function GetListArr() As ArrayList
		Dim _list As New ArrayList
		_process = "ToolGetAll"
		Dim _dsToolEntity As DataSet = ToolDataAccess.GetAction(_process, Nothing)
		If (Not _dsToolEntity Is Nothing) Then
			Dim _row As DataRow
			For Each _row In _dsToolEntity.Tables(0).Rows
				Dim _objToolEntity As New ToolEntity(_row)
				_list.Add(_objToolEntity)
			Next
		End If
		Return _list
	End Function

	''' <summary>
	''' Returns the first table renamed to Tool, or a new empty DataTable when no table comes back.
	''' </summary>
	Public Shared Function GetListTable() As DataTable
		Dim _ToolTable As New DataTable
		_process = "ToolGetAll"
		Dim _dsTool As DataSet = ToolDataAccess.GetAction(_process, Nothing)
		If (Not _dsTool Is Nothing) Then
			If (_dsTool.Tables.Count > 0) Then
				_ToolTable = _dsTool.Tables(0)
				_ToolTable.TableName = "Tool"
				Return _ToolTable
			End If
		End If
		Return _ToolTable
	End Function

	''' <summary>
	''' Keys each entity by tool ID. Duplicate IDs make Hashtable.Add throw ArgumentException.
	''' </summary>
	Public Shared Function GetListHash() As Hashtable
		Dim _list As New Hashtable
		_process = "ToolGetAll"
		Dim _dsToolEntity As DataSet = ToolDataAccess.GetAction("ToolGetAll", Nothing)
		If (Not _dsToolEntity Is Nothing) Then
			Dim _row As DataRow
			For Each _row In _dsToolEntity.Tables(0).Rows
				Dim _objToolEntity As New ToolEntity(_row)
				_list.Add(_objToolEntity.ID, _objToolEntity)
			Next
		End If
		Return _list
    End Function

    Public Shared Function ListDataNotHide(hideYear As Integer) As ArrayList
        Dim _list As New ArrayList
        _process = "ToolListData"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@HideYear", hideYear))
        Dim _ds As DataSet = ToolDataAccess.GetActionByAr(_process, _paraList)
        If Not _ds Is Nothing Then
            Dim _row As DataRow
            For Each _row In _ds.Tables(0).Rows
                Dim objTool As New ToolEntity(_row)
                _list.Add(objTool)
            Next
        End If
        Return _list
    End Function

    Public Shared Function GetItemByKey(ID As String) As ToolEntity
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@ID", ID))
        Dim _dsTool As DataSet = ToolDataAccess.GetActionByAr("ToolGetByKeyArr", _paraList)
        If ((Not _dsTool Is Nothing) AndAlso (_dsTool.Tables(0).Rows.Count > 0)) Then
            Dim _objToolEntity As New ToolEntity(_dsTool.Tables(0).Rows(0))
            Return _objToolEntity
        Else
            Return Nothing
        End If
    End Function

	''' <summary>
	''' Insert. Returns 1 once GetAction comes back, whatever it produced; Update, Save and Delete
	''' follow the same rule.
	''' </summary>
	Public Shared Function AddNew(obj As ToolEntity) As Integer
		_process = "ToolAddNew"
		ToolDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	Public Shared Function Update(obj As ToolEntity) As Integer
		_process = "ToolUpdate"
		ToolDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	Public Shared Function Save(obj As ToolEntity) As Integer
		_process = "ToolSave"
		ToolDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	Public Shared Function Delete(obj As ToolEntity) As Integer
		_process = "ToolDelete"
		ToolDataAccess.GetAction(_process, obj)
		Return 1
	End Function

	''' <summary>
	''' Reads every tool into a Hashtable to test one ID, so each check costs a full read.
	''' </summary>
	Public Shared Function isExist(ID As String) As Boolean
		If GetListHash().ContainsKey(ID) Then
			Return True
		Else
			Return False
		End If
    End Function

    ''' <summary>
    ''' Sends month and year to the apportion action and returns its first table as is, without
    ''' renaming. Otherwise returns a new empty DataTable.
    ''' </summary>
    Public Shared Function GetTableToolForApportion(month As Integer, year As Integer) As DataTable
        Dim _ToolTable As New DataTable
        _process = "ToolGetAllAssetApportion"
        Dim _paraList As New ArrayList
        _paraList.Add(New SqlParamValueEntity("@Month", month))
        _paraList.Add(New SqlParamValueEntity("@Year", year))
        Dim _dsTool As DataSet = ToolDataAccess.GetActionByAr(_process, _paraList)
        If (Not _dsTool Is Nothing) Then
            If (_dsTool.Tables.Count > 0) Then
                Return _dsTool.Tables(0)
            End If
        End If
        Return _ToolTable
    End Function
End Class

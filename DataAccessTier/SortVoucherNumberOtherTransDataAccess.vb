''' <summary>
''' Runs the procedures of SortVoucherNumberOtherTrans.
''' </summary>
Public Class SortVoucherNumberOtherTransDataAccess
    Private Const TABLE As String = "SortVoucherNumberOtherTrans"

    ''' <summary>
    ''' Only list-based calls exist here; the procedure name comes from TABLE and the action.
    ''' </summary>
    Public Shared Function GetActionByAr(ByVal action As String, ByVal list As IEnumerable) As DataSet
        Return DbHelper.RunList(DbHelper.ProcName(TABLE, action), list)
    End Function
End Class

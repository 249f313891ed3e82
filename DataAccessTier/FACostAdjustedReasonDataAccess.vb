''' <summary>
''' Runs the procedures of FACostAdjustedReason.
''' </summary>
Public Class FACostAdjustedReasonDataAccess
    ''' <summary>
    ''' "GetList" runs FACostAdjustedReason_GetList; actions holding '_' run as named.
    ''' </summary>
    Private Const TABLE As String = "FACostAdjustedReason"

    ''' <summary>
    ''' Entity properties fill the parameters.
    ''' </summary>
    Public Shared Function GetAction(ByVal action As String, ByVal entity As FACostAdjustedReasonEntity) As DataSet
        Return DbHelper.RunEntity(DbHelper.ProcName(TABLE, action), entity)
    End Function
End Class

''' <summary>
''' Runs the SQL that RightBus gives on SQL Server, the only server that can give a SqlDataReader:
''' here the stand-in for it (stubs/SqlServer) that db/start.sh starts.
''' </summary>
Public Class RightDataAccess
    Public Shared Function GetDataReader(ByVal sql As String, ByVal entity As RightEntity) As SqlClient.SqlDataReader
        Dim conn As New SqlClient.SqlConnection(My.MySettings.Default.RightConnectionString)
        conn.Open()
        Dim cmd As New SqlClient.SqlCommand(sql, conn)
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
End Class

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the test database in a known state: empties tables and adds rows that no Bus call makes.
''' </summary>
Public Module Database
    Private ReadOnly ConnectionString As String = DataAccessTier.My.MySettings.Default.ConnectionString

    Public Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Using conn As New MySqlConnection(ConnectionString)
            conn.Open()
            Using cmd As New MySqlCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' The first cell of a query, read where no Bus call reads the table.
    Public Function Scalar(ByVal sql As String) As Object
        Using conn As New MySqlConnection(ConnectionString)
            conn.Open()
            Return New MySqlCommand(sql, conn).ExecuteScalar()
        End Using
    End Function

    Public Sub Empty(ByVal ParamArray tables() As String)
        For Each table As String In tables
            Execute("DELETE FROM " & table)
        Next
    End Sub
End Module

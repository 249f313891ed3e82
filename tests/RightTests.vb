''' <summary>
''' Inserts rights 1, 2 and 4, then reads them back through the SqlDataReader from ListData, mapping
''' each Value through getItemRightByValue. The values are sorted before comparing, and the reader
''' must report closed afterwards.
''' </summary>
Public Class RightTests
    <Fact>
    Public Sub TheRightsListReadsTheTableThroughSqlServer()
        Database.Empty("Table_Sys_Right")
        Database.Execute("INSERT INTO Table_Sys_Right (Value) VALUES (@p0), (@p1), (@p2)", 1, 2, 4)
        Dim values As New List(Of Integer)
        Dim reader As SqlClient.SqlDataReader = RightBus.ListData()
        While reader.Read()
            values.Add(RightBus.getItemRightByValue(reader("Value")).Value)
        End While
        reader.Close()
        values.Sort()
        Assert.Equal({1, 2, 4}, values.ToArray())
        Assert.True(reader.IsClosed)
    End Sub
End Class

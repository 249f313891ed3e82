' Exposes access rights: ListData opens a reader over every row of Table_Sys_Right, and
' getItemRightByValue builds a right entity from an integer.
Imports EntityTier
Imports DataAccessTier
Public Class RightBus
    <ThreadStatic()> Private Shared sql As String
    Public Shared Function getItemRightByValue(ByVal value As Integer) As RightEntity
        Return New RightEntity(value)
    End Function
    Public Shared Function ListData() As SqlClient.SqlDataReader
        sql = "select * From Table_Sys_Right"
        Return RightDataAccess.GetDataReader(sql, Nothing)
    End Function
End Class

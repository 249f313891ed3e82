Namespace MySQL
    ''' <summary>
    ''' Runs a stored procedure of the MariaDB database that stands in for SQL Server. The
    ''' parameters are derived from the procedure once and cached; every result set is filled into
    ''' one DataSet. Errors propagate as exceptions.
    ''' </summary>
    Public Class DbHelper
        Private Shared ReadOnly derived As New Dictionary(Of String, MySqlParameter())

        ''' <summary>
        ''' The procedure for an action: brackets go and '.' becomes '_'. A plain word, one with
        ''' no '_', gets the table in front: "GetList" of table "Menu" runs Menu_GetList.
        ''' </summary>
        Public Shared Function ProcName(ByVal table As String, ByVal action As String) As String
            Dim name As String = action.Replace("[", "").Replace("]", "").Replace("."c, "_"c)
            If table Is Nothing OrElse name.Contains("_") Then Return name
            Return table & "_" & name
        End Function

        ''' <summary>
        ''' Each parameter p_Name takes the entity's member Name (any case); DBNull where the
        ''' entity is Nothing or lacks it.
        ''' </summary>
        Public Shared Function RunEntity(ByVal proc As String, ByVal entity As Object) As DataSet
            Return Run(proc, Function(name As String, position As Integer) MemberValue(entity, name))
        End Function

        ''' <summary>
        ''' The list holds SqlParamValueEntity items; "@Name" or "Name" fills p_Name.
        ''' </summary>
        Public Shared Function RunList(ByVal proc As String, ByVal list As IEnumerable) As DataSet
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            If list IsNot Nothing Then
                For Each item As SqlParamValueEntity In list
                    values(item.Name.TrimStart("@"c)) = item.Value
                Next
            End If
            Return Run(proc, Function(name As String, position As Integer) If(values.ContainsKey(name), values(name), Nothing))
        End Function

        ''' <summary>
        ''' The values fill the procedure's parameters by position.
        ''' </summary>
        Public Shared Function RunValues(ByVal proc As String, ByVal ParamArray values() As Object) As DataSet
            Return Run(proc, Function(name As String, position As Integer) If(position < values.Length, values(position), Nothing))
        End Function

        Private Shared Function MemberValue(ByVal entity As Object, ByVal name As String) As Object
            If entity Is Nothing Then Return Nothing
            Dim p As PropertyInfo = entity.GetType().GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If p Is Nothing Then Return Nothing
            Return p.GetValue(entity, Nothing)
        End Function

        Private Shared Function Run(ByVal proc As String, ByVal valueOf As Func(Of String, Integer, Object)) As DataSet
            Using conn As New MySqlConnection(My.MySettings.Default.ConnectionString)
                conn.Open()
                Using cmd As New MySqlCommand(proc, conn)
                    cmd.CommandType = CommandType.StoredProcedure
                    Dim position As Integer = 0
                    For Each p As MySqlParameter In Parameters(cmd)
                        Dim name As String = p.ParameterName.TrimStart("@"c)
                        If name.StartsWith("p_", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(2)
                        p.Value = If(valueOf(name, position), DBNull.Value)
                        cmd.Parameters.Add(p)
                        position += 1
                    Next
                    Dim ds As New DataSet
                    Using adapter As New MySqlDataAdapter(cmd)
                        adapter.Fill(ds)
                    End Using
                    Return ds
                End Using
            End Using
        End Function

        ' New copies of the procedure's input parameters, derived on its first call.
        Private Shared Function Parameters(ByVal cmd As MySqlCommand) As List(Of MySqlParameter)
            Dim known As MySqlParameter() = Nothing
            SyncLock derived
                If Not derived.TryGetValue(cmd.CommandText, known) Then
                    MySqlCommandBuilder.DeriveParameters(cmd)
                    known = cmd.Parameters.Cast(Of MySqlParameter)().ToArray()
                    cmd.Parameters.Clear()
                    derived(cmd.CommandText) = known
                End If
            End SyncLock
            Dim copies As New List(Of MySqlParameter)
            For Each p As MySqlParameter In known
                If p.Direction = ParameterDirection.Input Then copies.Add(New MySqlParameter(p.ParameterName, p.MySqlDbType))
            Next
            Return copies
        End Function
    End Class
End Namespace

''' <summary>
''' Base of the entity classes: the row constructor fills each public property from the column
''' of the same name, where the row has it and it is not null.
''' </summary>
Public MustInherit Class RowEntity
    Protected Sub New()
    End Sub

    Protected Sub New(ByVal row As DataRow)
        For Each p As PropertyInfo In Me.GetType().GetProperties()
            If p.CanWrite AndAlso row.Table.Columns.Contains(p.Name) AndAlso Not row.IsNull(p.Name) Then
                Dim value As Object = row(p.Name)
                If p.PropertyType IsNot GetType(Object) Then value = Convert.ChangeType(value, p.PropertyType)
                p.SetValue(Me, value, Nothing)
            End If
        Next
    End Sub
End Class

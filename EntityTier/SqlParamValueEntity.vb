''' <summary>
''' A named value for GetActionByAr: "@Name" or "Name" fills the procedure's parameter p_Name.
''' </summary>
Public Class SqlParamValueEntity
    Public Property Name As String
    Public Property Value As Object

    Public Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

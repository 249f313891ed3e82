''' <summary>
''' Runs the procedures of ObjectGroup: ObjectGroup_ and the action, also where the action holds
''' a '_' (GetAction_ID).
''' </summary>
Public Class ObjectGroupDataAccess
    Private Const TABLE As String = "ObjectGroup"

    Public Shared Function GetAction(ByVal action As String, ByVal entity As ObjectGroupEntity) As DataSet
        Return DbHelper.RunEntity(TABLE & "_" & action, entity)
    End Function
End Class

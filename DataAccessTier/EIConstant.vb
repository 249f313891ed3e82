''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class EIConstant
    Public Const DELETE As String = "Delete"
    Public Const INSERT As String = "Insert"
    Public Const SAVE As String = "Save"
    Public Const SELECTALL As String = "SelectAll"
    Public Const SELECTBYKEY As String = "SelectByKey"
    Public Const UPDATE As String = "Update"
End Class

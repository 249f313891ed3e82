''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class SQL_COMMAND
    Public Const DELETE As String = "Delete"
    Public Const INSERT As String = "Insert"
    Public Const SAVE As String = "Save"
    Public Const SELECT_ALL As String = "SelectAll"
    Public Const SELECT_BY_PK As String = "SelectByPK"
    Public Const UPDATE As String = "Update"
End Class

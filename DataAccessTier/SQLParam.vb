''' <summary>
''' The parameter names that the business tier hands to the data access classes.
''' </summary>
Public Class SQLParam
    Public Const DateADJUSTMENT As String = "@DateAdjustment"
    Public Const FAID As String = "@FAID"
    Public Const GROUPID As String = "@GroupID"
    Public Const year As String = "@Year"
End Class

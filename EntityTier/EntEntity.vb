''' <summary>
''' The parameter names of the Detail2 searches.
''' </summary>
Public Class EntEntity
    Public Const AccountID As String = "@AccountID"
    Public Const Detail1ID As String = "@Detail1ID"
    Public Const txtSearch As String = "@txtSearch"
    Public Const txtSearchp As String = "@txtSearchp"
End Class

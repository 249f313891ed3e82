''' <summary>
''' A row of User_Branch.
''' </summary>
Public Class User_BranchEntity
    Inherits RowEntity

    Public Property BranchID As String
    Public Property IsPrimary As Boolean
    Public Property UserID As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes the row on to RowEntity; nothing here reads its columns.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

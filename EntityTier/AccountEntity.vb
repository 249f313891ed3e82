''' <summary>
''' A row of Account.
''' </summary>
Public Class AccountEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String
    ''' <summary>
    ''' ParentID is a String, the same type as ID, so it can hold another account's ID.
    ''' </summary>
    Public Property ParentID As String
    Public Property UpdateTime As Date

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

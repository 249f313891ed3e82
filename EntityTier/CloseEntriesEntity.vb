''' <summary>
''' A row of CloseEntries: a closing-entry definition, which closes the balance of FromAccountID
''' into ToAccountID in the job that Kind names.
''' </summary>
Public Class CloseEntriesEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String
    Public Property FromAccountID As String
    Public Property ToAccountID As String
    Public Property Kind As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

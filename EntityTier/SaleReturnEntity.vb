''' <summary>
''' A row of SaleReturn.
''' </summary>
Public Class SaleReturnEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Number As String
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

''' <summary>
''' A purchase voucher type.
''' </summary>
Public Class ImportTypeEntity
    Inherits RowEntity

    Public Property ID As Object
    Public Property Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

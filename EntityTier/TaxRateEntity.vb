''' <summary>
''' A row of TaxRate.
''' </summary>
Public Class TaxRateEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String
    Public Property TaxType As String
    Public Property Rate As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the row unchanged to RowEntity; nothing in this class reads its columns.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

''' <summary>
''' A purchase voucher (a row of Import).
''' </summary>
Public Class ImportEntity
    Inherits RowEntity

    Public Property ID As String
    ''' <summary>
    ''' ImportTypeID is an Integer while ImportTypeEntity.ID is Object, so comparing them needs a
    ''' conversion.
    ''' </summary>
    Public Property ImportTypeID As Integer
    Public Property Number As String
    Public Property [Date] As Date
    Public Property ObjectID As String
    Public Property ObjectName As String
    Public Property Description As String
    Public Property InvoiceID As String
    ''' <summary>
    ''' Status keeps the raw column value, unconverted.
    ''' </summary>
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

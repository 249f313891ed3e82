''' <summary>
''' A row of OtherTrans.
''' </summary>
Public Class OtherTransEntity
    Inherits RowEntity

    Public Property AppVoucherID As String
    Public Property ID As String
    Public Property Number As String
    Public Property Status As Integer
    Public Property TransTypeID As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

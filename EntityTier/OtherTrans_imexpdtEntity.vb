''' <summary>
''' A row of OtherTrans_imexpdt.
''' </summary>
Public Class OtherTrans_imexpdtEntity
    Inherits RowEntity

    Public Property ImexpDetailID As String
    Public Property OtherTransID As String
    ''' <summary>
    ''' Amount is 0 when its column is null, as for any Double filled by RowEntity.
    ''' </summary>
    Public Property Amount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

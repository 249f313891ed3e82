''' <summary>
''' A row of OtherTrans_impdt.
''' </summary>
Public Class OtherTrans_impdtEntity
    Inherits RowEntity

    Public Property ImportDetailID As String
    Public Property OtherTransID As String
    ''' <summary>
    ''' Amount comes from its own column and stays 0 when that column is null.
    ''' </summary>
    Public Property Amount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

''' <summary>
''' A row of Tool_balance.
''' </summary>
Public Class Tool_balanceEntity
    Inherits RowEntity

    Public Property ProductID As String
    Public Property Year As Integer
    Public Property Amount As Double
    Public Property ProgAppValue As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the row to RowEntity; no column is read into these properties by this class.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

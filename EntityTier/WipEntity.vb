''' <summary>
''' A row of Wip.
''' </summary>
Public Class WipEntity
    Inherits RowEntity

    Public Property StoreID As String
    Public Property ProductID As String
    Public Property Year As Integer
    Public Property Month As Integer
    Public Property Quantity As Double
    Public Property Amount As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the row to the RowEntity constructor; this class reads none of its columns into the
    ''' six properties.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

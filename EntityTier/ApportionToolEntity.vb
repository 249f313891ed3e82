''' <summary>
''' A row of ApportionTool.
''' </summary>
Public Class ApportionToolEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property ProductID As String
    Public Property AccountID As String
    ''' <summary>
    ''' Rate is a Double held beside the ProductID and AccountID it goes with; this class sets no
    ''' scale or range for it.
    ''' </summary>
    Public Property Rate As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

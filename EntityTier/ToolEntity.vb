''' <summary>
''' A row of Tool.
''' </summary>
Public Class ToolEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Name As String
    Public Property ApportionTypeID As Integer
    Public Property StartDate As Date
    Public Property Amount As Double
    Public Property Months As Integer
    Public Property DebitAccountID As String
    Public Property CreditAccountID As String
    Public Property CurrencyID As String
    Public Property HideYear As Integer

    ''' <summary>
    ''' Creates an empty entity whose properties a caller fills, for example with an object
    ''' initializer.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the row to the RowEntity constructor; this class reads none of its columns and
    ''' keeps no other state.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

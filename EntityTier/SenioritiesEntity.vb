''' <summary>
''' A row of Seniorities.
''' </summary>
Public Class SenioritiesEntity
    Inherits RowEntity

    Public Property ID As Integer
    Public Property Name As String
    ''' <summary>
    ''' Years is an Integer, so a fractional column value rounds half to even: 2.5 becomes 2.
    ''' </summary>
    Public Property Years As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

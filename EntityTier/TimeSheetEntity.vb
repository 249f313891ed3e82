''' <summary>
''' A row of TimeSheet.
''' </summary>
Public Class TimeSheetEntity
    Inherits RowEntity

    ''' <summary>
    ''' Date is bracketed because it is a Visual Basic keyword; the brackets make it an ordinary
    ''' property name.
    ''' </summary>
    Public Property [Date] As Date
    Public Property ID As String
    Public Property Number As String
    Public Property Sign As String
    Public Property Status As Object
    Public Property Description As String
    Public Property UserID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

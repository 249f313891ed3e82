''' <summary>
''' A row of TimeSheetDetail.
''' </summary>
Public Class TimeSheetDetailEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property TimeSheetID As String
    Public Property EmployeeID As String
    Public Property WorkDays As Double
    Public Property LeaveDays As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the row to RowEntity; this class reads no columns itself and keeps no state beyond
    ''' these properties.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

''' <summary>
''' A row of FACostAdjustment.
''' </summary>
Public Class FACostAdjustmentEntity
    Inherits RowEntity

    Public Property ID As String
    Public Property Number As String
    Public Property DateAdjustment As Date
    Public Property FAID As String
    ''' <summary>
    ''' An Integer, matching the Integer ID of FACostAdjustedReasonEntity.
    ''' </summary>
    Public Property ReasonID As Integer
    ''' <summary>
    ''' The increase and the decrease are kept as two separate fields rather than one signed amount.
    ''' </summary>
    Public Property AmountIncreased As Double
    Public Property AmountDecreased As Double
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

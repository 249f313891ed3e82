''' <summary>
''' A row of CompanyIncomeTax_balance.
''' </summary>
Public Class CompanyIncomeTax_balanceEntity
    Inherits RowEntity

    ''' <summary>
    ''' An Integer, like CompanyIncomeTaxEntity.ID; Year and Amount give its value for one year.
    ''' </summary>
    Public Property ID As Integer
    Public Property Year As Integer
    Public Property Amount As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

''' <summary>
''' The names of the Config items that the business tier reads.
''' </summary>
Public Class GlobalsConfig
    Public Const sVoucherTypeOne As String = "VoucherTypeOne"
End Class

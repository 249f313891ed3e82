''' <summary>
''' The table names that the business tier hands to the data access classes.
''' </summary>
Public Class ConstTable
    Public Const OffBalanceItemType As String = "OffBalanceItemType"
    Public Const OtherTrans_imexpdt As String = "OtherTrans_imexpdt"
    Public Const OtherTrans_impdt As String = "OtherTrans_impdt"
End Class

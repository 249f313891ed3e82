''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class TAXRATE
    Public Const TABLE_NAME As String = "TaxRate"
End Class

''' <summary>
''' A row of FALiquidation.
''' </summary>
Public Class FALiquidationEntity
    Inherits RowEntity

    ''' <summary>
    ''' FAID and ID are separate strings, and each one is filled only from a column of exactly its
    ''' own name.
    ''' </summary>
    Public Property FAID As String
    Public Property ID As String
    Public Property Number As String
    ''' <summary>
    ''' LiquidationDate keeps Date.MinValue when its column is missing or null in the source row.
    ''' </summary>
    Public Property LiquidationDate As Date
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

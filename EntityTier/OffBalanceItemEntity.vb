''' <summary>
''' A row of OffBalanceItem.
''' </summary>
Public Class OffBalanceItemEntity
    Inherits RowEntity

    Public Property ID As String
    ''' <summary>
    ''' OffBalanceTypeID is an Integer while OffBalanceItemTypeEntity.ID is Object, so comparisons
    ''' need a conversion.
    ''' </summary>
    Public Property OffBalanceTypeID As Integer
    Public Property Number As String
    Public Property [Date] As Date
    Public Property StoreID As String
    Public Property ObjectID As String
    Public Property ObjectName As String
    Public Property Description As String
    ''' <summary>
    ''' Status receives the unconverted column value, or stays Nothing when the column is null.
    ''' </summary>
    Public Property Status As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

''' <summary>
''' A row of Detail1.
''' </summary>
Public Class Detail1Entity
    Inherits RowEntity

    Public Property Address As String
    ''' <summary>
    ''' HideYear and ObjectGroupID are the only Integer fields; every other field, including TaxCode
    ''' and Tel, is a String, so leading zeros are kept.
    ''' </summary>
    Public Property HideYear As Integer
    Public Property ID As String
    Public Property Name As String
    Public Property ObjectGroupID As Integer
    Public Property TaxCode As String
    Public Property Tel As String
    ''' <summary>
    ''' The same String type as CustomerTypeEntity.ID.
    ''' </summary>
    Public Property CustomerTypeID As String
    Public Property VendorTypeID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

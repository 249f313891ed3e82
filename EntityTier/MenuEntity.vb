''' <summary>
''' A row of Menu.
''' </summary>
Public Class MenuEntity
    Inherits RowEntity

    ''' <summary>
    ''' Lower-case names still match columns such as ItemID, since DataColumnCollection lookups
    ''' ignore case.
    ''' </summary>
    Public Property itemID As String
    Public Property parentID As String
    Public Property itemName As String
    Public Property command As String
    ''' <summary>
    ''' orderDisplay defaults to 0 when its column is null.
    ''' </summary>
    Public Property orderDisplay As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

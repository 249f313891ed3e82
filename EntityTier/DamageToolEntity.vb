''' <summary>
''' A row of DamageTool.
''' </summary>
Public Class DamageToolEntity
    Inherits RowEntity

    ''' <summary>
    ''' A Const, so DamageToolEntity.TABLE_NAME can be read without an instance.
    ''' </summary>
    Public Const TABLE_NAME As String = "DamageTool"
    Public Property ProductID As String
    ''' <summary>
    ''' A Date, unlike the String ProductID it belongs to.
    ''' </summary>
    Public Property DamageDate As Date
    Public Property Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

''' <summary>
''' A row of SectionDetail.
''' </summary>
Public Class SectionDetailEntity
    Inherits RowEntity

    Public Property ID As Integer
    ''' <summary>
    ''' sectionID still matches a SectionID column, since column lookup ignores case.
    ''' </summary>
    Public Property sectionID As String
    Public Property Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal row As DataRow)
        MyBase.New(row)
    End Sub
End Class

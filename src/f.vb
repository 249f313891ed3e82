''' <summary>
''' Stand-in for the table of hidden strings that six files read their action, parameter and
''' table names from. The table is not part of the source, and its strings are not decoded:
''' every lookup throws.
''' </summary>
Public Class f
    Public Shared Function ao(ByVal number As Integer) As String
        Throw New NotSupportedException("The hidden string " & number & " is not part of the source.")
    End Function
End Class

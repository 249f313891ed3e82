''' <summary>
''' The procedure and table names of Position, reached by their bare names.
''' </summary>
Public Module PositionConstants
    Public Const SQL_Position_DEL As String = "Position_Delete"
    Public Const SQL_Position_GET As String = "Position_GetList"
    Public Const SQL_Position_GET_ByKey As String = "Position_GetByKey"
    Public Const SQL_Position_INS As String = "Position_Insert"
    Public Const SQL_Position_SAV As String = "Position_Save"
    Public Const SQL_Position_SearchByID As String = "Position_SearchByID"
    Public Const SQL_Position_SearchByName As String = "Position_SearchByName"
    Public Const SQL_Position_UPD As String = "Position_Update"
    Public Const TN_Position As String = "Position"
End Module

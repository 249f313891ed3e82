''' <summary>
''' The procedure and table names of AccBalance, reached by their bare names.
''' </summary>
Public Module AccBalanceConstants
    Public Const dbTblNameAccBalance As String = "AccBalance"
    Public Const dbTblNameAccDt1Balance As String = "AccDt1Balance"
    Public Const strAddAction As String = "Add"
    Public Const strDeleteAction As String = "Delete"
    Public Const strGetItemAction As String = "GetItem"
    Public Const strGetListAction As String = "GetList"
    Public Const strSaveAction As String = "Save"
    Public Const strUpdateAction As String = "Update"
End Module

''' <summary>
''' The actions, parameter and table names that the business tier hands to the data access classes.
''' </summary>
Public Class SQ
    Public Const AddNew As String = "AddNew"
    Public Const ByID As String = "ByID"
    Public Const Delete As String = "Delete"
    Public Const GetList As String = "GetList"
    Public Const ListDataNotInAccDt1 As String = "ListDataNotInAccDt1"
    Public Const Save As String = "Save"
    Public Const SearchByID As String = "SearchByID"
    Public Const SearchByID_AccDt1 As String = "SearchByIDAccDt1"
    Public Const SearchByID_NotInAccDt1 As String = "SearchByIDNotInAccDt1"
    Public Const SearchByName As String = "SearchByName"
    Public Const SearchByName_AccDt1 As String = "SearchByNameAccDt1"
    Public Const SearchByName_NotInAccDt1 As String = "SearchByNameNotInAccDt1"
    Public Const Update As String = "Update"
End Class

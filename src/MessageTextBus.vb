' Loads every message text through the "List" action and offers it three ways: as an ArrayList of
' MessageTextEntity, as the raw first table renamed "MessageTextDB", or as a Hashtable keyed by
' MessageID.
Imports System.Data.SqlClient
Imports DataAccessTier
Public Class MessageTextBus
    Public Shared Function GetListArr() As ArrayList
        Dim listMessageText As New ArrayList()

        Dim dsMessageText As DataSet
        Dim drMessageText As DataRow
        Dim oMessageText As EntityTier.MessageTextEntity

        ' No Nothing or table-count check, so a missing result throws.
        dsMessageText = MessageTextDataAccess.GetAction("List", Nothing)
        For Each drMessageText In dsMessageText.Tables(0).Rows
            oMessageText = New EntityTier.MessageTextEntity(drMessageText)
            listMessageText.Add(oMessageText)
        Next

        Return listMessageText
    End Function

    Public Shared Function GetListTable() As DataTable
        ' Only this method guards against a Nothing DataSet or no tables, returning an empty table
        ' in that case.
        Dim _dataTable As New DataTable
        Dim dsList As DataSet = MessageTextDataAccess.GetAction("List", Nothing)
        If (dsList IsNot Nothing) Then
            If (dsList.Tables.Count > 0) Then
                _dataTable = dsList.Tables(0)
                _dataTable.TableName = "MessageTextDB"
                Return _dataTable
            End If
        End If
        Return _dataTable
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim listMessageText As New Hashtable
        Dim dsMessageText As DataSet
        Dim drMessageText As DataRow
        Dim oMessageText As EntityTier.MessageTextEntity

        dsMessageText = MessageTextDataAccess.GetAction("List", Nothing)
        For Each drMessageText In dsMessageText.Tables(0).Rows
            oMessageText = New EntityTier.MessageTextEntity(drMessageText)
            ' A repeated MessageID makes Hashtable.Add throw, and nothing here catches it.
            listMessageText.Add(oMessageText.MessageID, oMessageText)
        Next

        Return listMessageText
    End Function


End Class

' Maps CloseBookDataAccess results to CloseBookEntity lists, a DataTable and a Hashtable, and
' forwards entities for AddNew, Update, Save and Delete. Records are identified by Month and Year.
' GetItemByKey and ListByYear send a fresh entity with only those fields set, together with a
' command value from f.ao stored in mStrSQL, to CloseBookDataAccess.GetAction.
Imports System
Imports EntityTier
Imports DataAccessTier
Imports System.Data
Imports System.Data.SqlClient

Public Class CloseBookBus
    ''' <summary>
    ''' Per-thread filter entity rebuilt by GetItemByKey and ListByYear before each call.
    ''' </summary>
    <ThreadStatic()> Private Shared mEntity As CloseBookEntity
    <ThreadStatic()> Shared mStrSQL As String = String.Empty

#Region "  Get List  "
    Public Shared Function GetListArr() As ArrayList
        Dim ds As DataSet
        Dim obj As CloseBookEntity
        Dim arrResult As New ArrayList
        mStrSQL = f.ao(-564473136)
        ds = CloseBookDataAccess.GetAction(mStrSQL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                obj = New CloseBookEntity(row)
                arrResult.Add(obj)
            Next
        End If
        Return arrResult

    End Function

    ''' <summary>
    ''' Renames the first table with f.ao(-564471078) on success. Otherwise it returns the empty
    ''' table made at the declaration, never Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable

        Dim dsResult As DataSet
        Dim dtbResult As New DataTable
        Dim TableName As String
        mStrSQL = f.ao(-564473136)
        dsResult = CloseBookDataAccess.GetAction(mStrSQL, Nothing)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                dtbResult = dsResult.Tables(0)
                TableName = f.ao(-564471078)
                dtbResult.TableName = TableName
                Return dtbResult
            End If
        End If
        Return dtbResult

    End Function

    ''' <summary>
    ''' The key is Month then Year as text with no separator, so Month 3 and Year 2021 give "32021".
    ''' Hashtable.Add throws ArgumentException if two rows produce the same string.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim obj As CloseBookEntity
        Dim arrResult As New Hashtable
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564473136)
        dsResult = CloseBookDataAccess.GetAction(f.ao(-564473136), Nothing)
        If Not dsResult Is Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                obj = New CloseBookEntity(row)
                arrResult.Add(obj.Month.ToString + obj.Year.ToString, obj)
            Next
        End If
        Return arrResult
    End Function
    ''' <summary>
    ''' Sets Month and Year on the filter and maps only the first row. It returns Nothing when there
    ''' is no DataSet or no row.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal month As Integer, ByVal year As Integer) As CloseBookEntity
        Dim dsResult As DataSet
        mEntity = New CloseBookEntity
        mEntity.Month = month
        mEntity.Year = year
        dsResult = CloseBookDataAccess.GetAction(f.ao(-564473103), mEntity)
        If Not dsResult Is Nothing AndAlso dsResult.Tables(0).Rows.Count > 0 Then
            Return New CloseBookEntity(dsResult.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

#End Region

#Region "  CRUD  "
    ''' <summary>
    ''' Returns 1 once GetAction returns; the DataSet is never read. Update, Save and Delete behave
    ''' the same way.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As CloseBookEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473108)
        dsResult = CloseBookDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As CloseBookEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473199)
        dsResult = CloseBookDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As CloseBookEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473205)
        dsResult = CloseBookDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As CloseBookEntity) As Integer
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564473210)
        dsResult = CloseBookDataAccess.GetAction(mStrSQL, obj)
        Return 1
    End Function

#End Region

#Region "  List by year  "


    ''' <summary>
    ''' Sets only Year, so the table can hold every month of that year. It returns the first table
    ''' without renaming it, or an empty DataTable when no DataSet comes back.
    ''' </summary>
    Public Shared Function ListByYear(ByVal year As Integer) As DataTable
        Dim dsResult As DataSet
        mStrSQL = f.ao(-564471094)
        mEntity = New CloseBookEntity
        mEntity.Year = year
        dsResult = CloseBookDataAccess.GetAction(mStrSQL, mEntity)
        If Not dsResult Is Nothing Then
            Return dsResult.Tables(0)
        End If
        Return New DataTable
    End Function

#End Region


End Class

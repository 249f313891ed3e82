' Runs searches through CheckKeepBussinessAccountDataAccess and hands back the first result table
' of each. Every method stores a command value from f.ao in mStrSQL and passes it to
' GetActionByAr. Apart from SearchAll, each method also supplies a one-item SqlParamValueEntity
' list holding the raw search string under the same first argument, f.ao(-564473041). Results stay
' as DataTables, with no entity mapping. Each method returns a new empty DataTable when no DataSet
' or no table comes back.
Imports System
Imports EntityTier
Imports DataAccessTier
Imports System.Data
Imports System.Data.SqlClient

Public Class CheckKeepBussinessAccountBus

    ''' <summary>
    ''' The only per-thread state in this class. There is no entity field because no entities are
    ''' built here.
    ''' </summary>
    <ThreadStatic()> Shared mStrSQL As String = String.Empty

#Region "  Search  "
    ''' <summary>
    ''' Passes Nothing instead of a parameter list, so the call carries no search value.
    ''' </summary>
    Public Shared Function SearchAll() As DataTable
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472422)
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, Nothing)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
    ''' <summary>
    ''' strSearch is passed exactly as given, with no trimming, conversion or empty check here.
    ''' </summary>
    Public Shared Function SearchByNumber(ByVal strSearch As String) As DataTable
        Dim arr As ArrayList
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472438)
        arr = New ArrayList
        arr.Add(New SqlParamValueEntity(f.ao(-564473041), strSearch))
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, arr)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' The date arrives as text and is forwarded unparsed, so a malformed value is not rejected
    ''' before the call.
    ''' </summary>
    Public Shared Function SearchByDate(ByVal strSearch As String) As DataTable
        Dim arr As ArrayList
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472409)
        arr = New ArrayList
        arr.Add(New SqlParamValueEntity(f.ao(-564473041), strSearch))
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, arr)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    Public Shared Function SearchByObjectName(ByVal strSearch As String) As DataTable
        Dim arr As ArrayList
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472494)
        arr = New ArrayList
        arr.Add(New SqlParamValueEntity(f.ao(-564473041), strSearch))
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, arr)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' The amount is also text and is not converted to a number here. Any numeric handling happens
    ''' beyond this method.
    ''' </summary>
    Public Shared Function SearchByTotalAmount(ByVal strSearch As String) As DataTable
        Dim arr As ArrayList
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472501)
        arr = New ArrayList
        arr.Add(New SqlParamValueEntity(f.ao(-564473041), strSearch))
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, arr)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Like SearchByTotalAmount, it forwards text unchanged and differs only in the command value
    ''' from f.ao.
    ''' </summary>
    Public Shared Function SearchByDetailAmount(ByVal strSearch As String) As DataTable
        Dim arr As ArrayList
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472467)
        arr = New ArrayList
        arr.Add(New SqlParamValueEntity(f.ao(-564473041), strSearch))
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, arr)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Forwards strSearch unchanged under f.ao(-564473041). It returns the first table, or an empty
    ''' DataTable when none comes back.
    ''' </summary>
    Public Shared Function SearchByDescription(ByVal strSearch As String) As DataTable
        Dim arr As ArrayList
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472576)
        arr = New ArrayList
        arr.Add(New SqlParamValueEntity(f.ao(-564473041), strSearch))
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, arr)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Same pattern as SearchByDescription, using a different command value.
    ''' </summary>
    Public Shared Function SearchByDetailDescription(ByVal strSearch As String) As DataTable
        Dim arr As ArrayList
        Dim dsResult As DataSet

        mStrSQL = f.ao(-564472518)
        arr = New ArrayList
        arr.Add(New SqlParamValueEntity(f.ao(-564473041), strSearch))
        dsResult = CheckKeepBussinessAccountDataAccess.GetActionByAr(mStrSQL, arr)
        If Not dsResult Is Nothing Then
            If dsResult.Tables.Count > 0 Then
                Return dsResult.Tables(0)
            End If
        End If
        Return New DataTable
    End Function
#End Region

End Class

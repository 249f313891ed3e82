' Business-layer wrapper for Detail2 records. Each shared function stores an SQ value in the
' thread-local Sqr, runs it through Detail2DataAccess, and converts the first table of the
' returned DataSet into Detail2Entity objects, a Hashtable keyed by ID, or a plain DataTable.
' Single-key lookups pass a Detail2Entity with only ID or Name filled to GetAction. The
' account-scoped searches instead build an ArrayList of SqlParamValueEntity name/value pairs for
' GetActionByAr. AddNew, Update, Save and Delete discard the result and return 1.
Imports System.Collections
Imports System.Data.SqlClient
Imports DataAccessTier
Imports EntityTier

Public Class Detail2Bus
    ''' <summary>
    ''' ThreadStatic gives each thread its own copy, so concurrent callers cannot overwrite each
    ''' other's value. Methods assign it before reading it, so the initializer, which runs only on
    ''' the thread that first touches the class, is never relied on.
    ''' </summary>
    <ThreadStatic()> Private Shared Sqr As String = String.Empty
    ''' <summary>
    ''' Per-thread probe entity that carries a single ID or Name to GetAction; it is replaced with a
    ''' fresh instance on each call that uses it.
    ''' </summary>
    <ThreadStatic()> Private Shared objEntity As Detail2Entity
    ''' <summary>
    ''' Get list
    ''' </summary>
    ''' <returns>arraylist</returns>
    Public Shared Function GetListArr() As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.GetList
        'run sqr 
        Dim ds As DataSet = Detail2DataAccess.GetAction(Sqr, Nothing)
        ' A Nothing DataSet yields an empty list. Otherwise every row of the first table becomes
        ' one entity, so three rows give a three-element list.
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function
    ''' <summary>
    ''' Get list
    ''' </summary>
    ''' <returns>datatable</returns>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        Sqr = SQ.GetList
        'run sqr 
        Dim ds As DataSet = Detail2DataAccess.GetAction(Sqr, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                ' Renames the table taken from the DataSet before returning it. When the DataSet
                ' is Nothing or has no tables, the new empty DataTable created above is returned
                ' instead.
                dt.TableName = "CustomerRouting.dt"
            End If
        End If

        Return dt
    End Function
    ''' <summary>
    ''' Get list
    ''' </summary>
    ''' <returns>hashtable</returns>
    Public Shared Function GetListHash() As Hashtable
        Dim lst As New Hashtable
        Sqr = SQ.GetList
        'run sqr 
        Dim ds As DataSet = Detail2DataAccess.GetAction(SQ.GetList, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                ' Keyed by entity ID. Hashtable.Add throws ArgumentException if two rows share an
                ' ID, so IDs must be unique in this result.
                lst.Add(t.ID, t)
            Next
        End If
        Return lst
    End Function
    ''' <summary>
    ''' Get item
    ''' </summary>
    ''' <returns>item</returns>
    Public Shared Function GetItemByID(ByVal ID As String) As Detail2Entity
        ' Only ID is set on the probe entity, which serves as the parameter source for the SQ.ByID
        ' call; this method does not assign Sqr.
        objEntity = New Detail2Entity

        objEntity.ID = ID

        Dim ds As DataSet = Detail2DataAccess.GetAction(SQ.ByID, objEntity)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                ' Only the first row is used even if several match. No rows, or no DataSet,
                ' returns Nothing.
                Return New Detail2Entity(ds.Tables(0).Rows(0))
            End If

        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Check ID is exist
    ''' </summary>
    ''' <returns>true or false</returns>
    Public Shared Function isExist(ByVal ID As String) As Boolean
        Dim hasht As Hashtable
        ' Loads and hashes the full list on every call, so the cost grows with the number of rows
        ' rather than being a single lookup. Hashtable.ContainsKey throws ArgumentNullException on
        ' a Nothing ID.
        hasht = GetListHash()

        'check
        If hasht.ContainsKey(ID) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Insert new  
    ''' </summary>
    ''' <returns>int</returns>
    Public Shared Function AddNew(ByVal obj As Detail2Entity) As Integer
        Sqr = SQ.AddNew
        'run sqr 
        Detail2DataAccess.GetAction(Sqr, obj)

        ' The result of GetAction is ignored, so 1 is returned whatever the action affected.
        ' Callers cannot treat it as a row count, and the same holds for Update, Save and Delete.
        Return 1
    End Function

    ''' <summary>
    ''' Update  
    ''' </summary>
    ''' <returns>int</returns>
    Public Shared Function Update(ByVal obj As Detail2Entity) As Integer
        Sqr = SQ.Update
        'run sqr 
        Detail2DataAccess.GetAction(Sqr, obj)

        Return 1
    End Function
    ''' <summary>
    ''' Save  
    ''' </summary>
    ''' <returns>int</returns>
    Public Shared Function Save(ByVal obj As Detail2Entity) As Integer
        Sqr = SQ.Save
        'run sqr 
        Detail2DataAccess.GetAction(Sqr, obj)

        Return 1
    End Function
    ''' <summary>
    ''' Delete  
    ''' </summary>
    ''' <returns>int</returns>
    Public Shared Function Delete(ByVal obj As Detail2Entity) As Integer
        Sqr = SQ.Delete

        'run sqr 
        Detail2DataAccess.GetAction(Sqr, obj)

        Return 1
    End Function

    ''' <summary>
    ''' Uses the same row-to-entity conversion as GetListArr, but with a probe entity carrying only
    ''' ID so the SQ.SearchByID action can filter on it.
    ''' </summary>
    Public Shared Function SearchByID(Byval ID As String) As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.SearchByID
        objEntity = New Detail2Entity
        objEntity.ID = ID

        'run sqr 
        Dim ds As DataSet = Detail2DataAccess.GetAction(Sqr, objEntity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Unlike GetListTable, the returned table keeps whatever name the data layer gave it; the
    ''' empty fallback applies as there.
    ''' </summary>
    Public Shared Function SearchTableByID(ByVal ID As String) As DataTable
        Dim dt As New DataTable

        Sqr = SQ.SearchByID
        objEntity = New Detail2Entity
        objEntity.ID = ID

        'run sqr 
        Dim ds As DataSet = Detail2DataAccess.GetAction(Sqr, objEntity)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
            End If
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Name-based counterpart of SearchByID; only Name is set on the probe entity, so ID stays at
    ''' the entity's default.
    ''' </summary>
    Public Shared Function SearchByName(Byval name As String) As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.SearchByName
        objEntity = New Detail2Entity
        objEntity.Name = name

        'run sqr 
        Dim ds As DataSet = Detail2DataAccess.GetAction(Sqr, objEntity)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function
    Public Shared Function SearchTableByName(ByVal name As String) As DataTable
        Dim dt As New DataTable

        Sqr = SQ.SearchByName
        objEntity = New Detail2Entity
        objEntity.Name = name

        'run sqr 
        Dim ds As DataSet = Detail2DataAccess.GetAction(Sqr, objEntity)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
            End If
        End If

        Return dt
    End Function


    Public Shared Function ListDataNotInAccDt1(ByVal AccountID As String, ByVal Detail1ID As String) As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.ListDataNotInAccDt1

        'run sqr         
        Dim arlPar As New ArrayList
        ' Parameters are passed as name/value pairs keyed by EntEntity members rather than through
        ' a probe entity, which is why GetActionByAr is used instead of GetAction. The AccountID
        ' pair is added before the Detail1ID pair.
        arlPar.Add(New SqlParamValueEntity(EntEntity.AccountID, AccountID))
        arlPar.Add(New SqlParamValueEntity(EntEntity.Detail1ID, Detail1ID))
        Dim ds As DataSet = Detail2DataAccess.GetActionByAr(Sqr, arlPar)

        'get kq
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function

    Public Shared Function SearchByName_NotInAccDt1(ByVal name As String, ByVal AccountID As String, ByVal Detail1ID As String) As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.SearchByName_NotInAccDt1

        'run sqr         
        Dim arlPar As New ArrayList
        ' The search text goes under EntEntity.txtSearch, while the ID-based variants below pass
        ' theirs under EntEntity.txtSearchp.
        arlPar.Add(New SqlParamValueEntity(EntEntity.txtSearch, name))
        arlPar.Add(New SqlParamValueEntity(EntEntity.AccountID, AccountID))
        arlPar.Add(New SqlParamValueEntity(EntEntity.Detail1ID, Detail1ID))
        Dim ds As DataSet = Detail2DataAccess.GetActionByAr(Sqr, arlPar)

        'get kq
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function

    Public Shared Function SearchByID_NotInAccDt1(ByVal ID As String, ByVal AccountID As String, ByVal Detail1ID As String) As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.SearchByID_NotInAccDt1

        'run sqr         
        Dim arlPar As New ArrayList
        arlPar.Add(New SqlParamValueEntity(EntEntity.txtSearchp, ID))
        arlPar.Add(New SqlParamValueEntity(EntEntity.AccountID, AccountID))
        arlPar.Add(New SqlParamValueEntity(EntEntity.Detail1ID, Detail1ID))
        Dim ds As DataSet = Detail2DataAccess.GetActionByAr(Sqr, arlPar)

        'get kq
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Same three-parameter shape and row conversion as SearchByName_NotInAccDt1, differing only in
    ''' the SQ value chosen.
    ''' </summary>
    Public Shared Function SearchByName_AccDt1(ByVal name As String, ByVal AccountID As String, ByVal Detail1ID As String) As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.SearchByName_AccDt1

        'run sqr         
        Dim arlPar As New ArrayList
        arlPar.Add(New SqlParamValueEntity(EntEntity.txtSearch, name))
        arlPar.Add(New SqlParamValueEntity(EntEntity.AccountID, AccountID))
        arlPar.Add(New SqlParamValueEntity(EntEntity.Detail1ID, Detail1ID))
        Dim ds As DataSet = Detail2DataAccess.GetActionByAr(Sqr, arlPar)

        'get kq
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function

    Public Shared Function SearchByID_AccDt1(ByVal ID As String, ByVal AccountID As String, ByVal Detail1ID As String) As ArrayList
        Dim lst As New ArrayList

        Sqr = SQ.SearchByID_AccDt1

        'run sqr         
        Dim arlPar As New ArrayList
        ' ID search text is passed under EntEntity.txtSearchp, matching SearchByID_NotInAccDt1,
        ' with AccountID and Detail1ID following in the same order.
        arlPar.Add(New SqlParamValueEntity(EntEntity.txtSearchp, ID))
        arlPar.Add(New SqlParamValueEntity(EntEntity.AccountID, AccountID))
        arlPar.Add(New SqlParamValueEntity(EntEntity.Detail1ID, Detail1ID))
        Dim ds As DataSet = Detail2DataAccess.GetActionByAr(Sqr, arlPar)

        'get kq
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim t As New Detail2Entity(dr)
                lst.Add(t)
            Next
        End If

        Return lst
    End Function

End Class

' Business layer for records linking an account to a detail-1 item. Each public method sets an
' action name and calls AccDt1DataAccess, mostly through GetAction with an AccDt1Entity that
' carries the filter keys. Read methods either wrap each row of the first returned table in a new
' AccDt1Entity, collected in an ArrayList or Hashtable, or return that table directly. When no
' DataSet comes back they return an empty collection or table instead. Write methods discard the
' DataSet and report 1.
Imports DataAccessTier
Imports EntityTier

Public Class AccDt1Bus

#Region "Variables"
    ''' <summary>
    ''' Scratch entity that carries the filter values for one query. ThreadStatic gives each thread
    ''' its own copy, so calls on different threads cannot overwrite each other's keys between
    ''' building the entity and passing it on.
    ''' </summary>
    <ThreadStatic()> Private Shared obj As AccDt1Entity
    ''' <summary>
    ''' Action name handed to the data layer, kept per thread for the same reason as obj. Each
    ''' method assigns it before use, so a value left over from an earlier call is never sent.
    ''' </summary>
    <ThreadStatic()> Private Shared str As String = String.Empty
#End Region

#Region "Get"
    ''' <summary>
    ''' Loads all rows with the "Get" action and turns each row into an AccDt1Entity, in row order.
    ''' When no DataSet comes back, the result is an empty list rather than Nothing.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList

        str = "Get"
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Entity(dr)
                arr.Add(temp)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Returns the first table of the "Get" result renamed to "AccDt1". When there is no DataSet or
    ''' no table it returns a new empty table, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim table As New DataTable
        str = "Get"
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                table = ds.Tables(0)
                table.TableName = "AccDt1"
                Return table
            Else
                Return New DataTable
            End If
        End If
        Return New DataTable
    End Function

    ''' <summary>
    ''' Builds a lookup of all rows keyed as noted below, e.g. account "111" with detail "A1" gives
    ''' "111", a tab, then "A1". Hashtable.Add throws if two rows produce the same key, so the pair
    ''' must be unique across the result.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim hash As New Hashtable
        str = "Get"
        ' Passes the literal "Get", the same action that str was just set to.
        Dim ds As DataSet = AccDt1DataAccess.GetAction("Get", Nothing)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Entity(dr)
                ' Keyed by the account and detail-1 pair, a tab between them.
                hash.Add(temp.AccountID & vbTab & temp.Detail1ID, temp)
            Next
        End If
        Return hash
    End Function

    ''' <summary>
    ''' Sends an entity holding only the two key fields under the "GetItemByKey" action and converts
    ''' the first row found. Returns Nothing both when no DataSet arrives and when the first table
    ''' has no rows.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal accID As String, ByVal Dt1ID As String) As AccDt1Entity
        obj = New AccDt1Entity
        obj.AccountID = accID
        obj.Detail1ID = Dt1ID
        Dim ds As DataSet = AccDt1DataAccess.GetAction("GetItemByKey", obj)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New AccDt1Entity(ds.Tables(0).Rows(0))
            Else
                Return Nothing ' return null if no item found
            End If
        End If
        Return Nothing
    End Function

#End Region
  
#Region "Action"
    ''' <summary>
    ''' The write actions pass the caller's entity straight through; its parameter shadows the
    ''' shared obj field. The DataSet from GetAction is ignored, so the result is 1 whatever the
    ''' data layer did.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As AccDt1Entity) As Integer
        str = "AddNew"
        AccDt1DataAccess.GetAction(str, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As AccDt1Entity) As Integer
        str = "Save"
        AccDt1DataAccess.GetAction(str, obj)
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As AccDt1Entity) As Integer
        str = "Update"
        AccDt1DataAccess.GetAction(str, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As AccDt1Entity) As Integer
        str = "Delete"
        AccDt1DataAccess.GetAction(str, obj)
        Return 1
    End Function

    ''' <summary>
    ''' Only Detail1ID is filled in on a fresh entity, and its other fields keep the entity's
    ''' defaults.
    ''' </summary>
    Public Shared Function DeleteByDetail1ID(ByVal Detail1ID As String) As Integer
        str = "DeleteByDetail1ID"
        obj = New AccDt1Entity
        obj.Detail1ID = Detail1ID
        AccDt1DataAccess.GetAction(str, obj)
        Return 1
    End Function

#End Region


#Region "ListDataBy"
    ''' <summary>
    ''' Filters by AccountID with the "ListDataByAccountID" action and returns one entity per row.
    ''' Returns an empty list when nothing comes back.
    ''' </summary>
    Public Shared Function ListDataByAccountID(ByVal AccountID As String) As ArrayList
        Dim arr As New ArrayList
        str = "ListDataByAccountID"
        obj = New AccDt1Entity
        obj.AccountID = AccountID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Entity(dr)
                arr.Add(temp)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Runs the same query as ListDataByAccountID but returns the first table as is, without
    ''' renaming it. AndAlso stops before Tables is read when ds is Nothing.
    ''' </summary>
    Public Shared Function TableByAccountID(ByVal AccountID As String) As DataTable
        Dim table As New DataTable
        str = "ListDataByAccountID"
        obj = New AccDt1Entity
        obj.AccountID = AccountID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return table
        End If
    End Function

#End Region

#Region "ListDataBy"

    ''' <summary>
    ''' Mirrors ListDataByAccountID, but the filter goes in Detail1ID under the
    ''' "ListDataByDetail1ID" action.
    ''' </summary>
    Public Shared Function ListDataByDetail1ID(ByVal Detail1ID As String) As ArrayList
        Dim arr As New ArrayList
        str = "ListDataByDetail1ID"
        obj = New AccDt1Entity
        obj.Detail1ID = Detail1ID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Entity(dr)
                arr.Add(temp)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Returns the raw first table for the Detail1ID filter, or a new empty table when there is no
    ''' DataSet or no table.
    ''' </summary>
    Public Shared Function TableByDetail1ID(ByVal Detail1ID As String) As DataTable
        Dim table As New DataTable
        str = "ListDataByDetail1ID"
        obj = New AccDt1Entity
        obj.Detail1ID = Detail1ID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return table
        End If
    End Function

#End Region

#Region "SearchBy"
    ''' <summary>
    ''' Uses the separate "SearchByAccountID" action. Row conversion and empty-result handling match
    ''' ListDataByAccountID.
    ''' </summary>
    Public Shared Function SearchByAccountID(ByVal AccountID As String) As ArrayList
        Dim arr As New ArrayList
        str = "SearchByAccountID"
        obj = New AccDt1Entity
        obj.AccountID = AccountID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Entity(dr)
                arr.Add(temp)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Uses the "SearchByDetail1ID" action with only Detail1ID set on the entity.
    ''' </summary>
    Public Shared Function SearchByDetail1ID(ByVal Detail1ID As String) As ArrayList
        Dim arr As New ArrayList
        str = "SearchByDetail1ID"
        obj = New AccDt1Entity
        obj.Detail1ID = Detail1ID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Entity(dr)
                arr.Add(temp)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Returns the table form of SearchByDetail1ID, with the same empty-table fallback.
    ''' </summary>
    Public Shared Function SearchTableByDetail1ID(ByVal Detail1ID As String) As DataTable
        Dim table As New DataTable

        str = "SearchByDetail1ID"
        obj = New AccDt1Entity
        obj.Detail1ID = Detail1ID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return table
        End If
    End Function

    ''' <summary>
    ''' Sets both keys on one entity, so the "SearchByDetail1ID_AccountID" action receives the pair
    ''' together.
    ''' </summary>
    Public Shared Function SearchTableByDetail1ID_AccountID(ByVal Detail1ID As String, ByVal AccountID As String) As DataTable
        Dim table As New DataTable

        str = "SearchByDetail1ID_AccountID"
        obj = New AccDt1Entity
        obj.Detail1ID = Detail1ID
        obj.AccountID = AccountID
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, obj)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return table
        End If
    End Function

    ''' <summary>
    ''' Passes the search text itself as the second argument of GetAction, instead of an entity.
    ''' </summary>
    Public Shared Function SearchByDetail1Name(ByVal name As String) As ArrayList
        Dim arr As New ArrayList
        str = "SearchByDetail1Name"
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, name)
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim temp As New AccDt1Entity(dr)
                arr.Add(temp)
            Next
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Returns the table form of SearchByDetail1Name, with the same plain string argument.
    ''' </summary>
    Public Shared Function SearchTableByDetail1Name(ByVal name As String) As DataTable
        Dim table As New DataTable
        str = "SearchByDetail1Name"
        Dim ds As DataSet = AccDt1DataAccess.GetAction(str, name)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return table
        End If
    End Function

    ''' <summary>
    ''' Sends the two values as SqlParamValueEntity name/value pairs, "Detail1Name" first and then
    ''' "AccountID", through GetActionByAr rather than GetAction.
    ''' </summary>
    Public Shared Function SearchTableByDetail1Name_AccountID(ByVal strSearch As String, ByVal AccountID As String) As DataTable
        Dim table As New DataTable
        str = "SearchByDetail1Name_AccountID"
        Dim arr As New ArrayList
        arr.Add(New SqlParamValueEntity("Detail1Name", strSearch))
        arr.Add(New SqlParamValueEntity("AccountID", AccountID))
        Dim ds As DataSet = AccDt1DataAccess.GetActionByAr(str, arr)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return table
        End If
    End Function
#End Region

End Class

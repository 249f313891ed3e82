' Reads and writes salary types through SalaryTypeDataAccess.GetAction. Each method passes either
' SQL text or a procedure name, together with an entity whose fields carry the parameters, or
' Nothing. The list methods return the same rows in three shapes: an ArrayList of entities, the
' first DataTable, or a Hashtable keyed by ID, and isExist builds on the Hashtable. Lookups and
' searches fill the thread-static objInfo just before the call, while the write methods pass the
' caller's entity straight through.
Imports EntityTier
Imports DataAccessTier
Public Class SalaryTypeBus
    ''' <summary>
    ''' One per thread and overwritten on each lookup or search, so it carries nothing
    ''' between calls.
    ''' </summary>
    <ThreadStatic()> Private Shared objInfo As SalaryTypeEntity
    ''' <summary>
    ''' Each thread has its own copy, and every method that uses it assigns it first, so no value
    ''' carries over from an earlier call.
    ''' </summary>
    <ThreadStatic()> Private Shared sql As String = String.Empty
    ''' <summary>
    ''' Wraps each row in an entity in the order the rows come back, and a missing DataSet gives an
    ''' empty list.
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim lstArr As New ArrayList
        sql = "select * From Table_Sys_SalaryType"
        Dim ds As DataSet = SalaryTypeDataAccess.GetAction(sql, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SalaryTypeEntity(row)
                lstArr.Add(itemInfo)
            Next
        End If
        Return lstArr
    End Function
    ''' <summary>
    ''' Returns an empty DataTable, never Nothing, when no DataSet or no table comes back; otherwise
    ''' it returns the first table renamed to Table_Sys_SalaryType.
    ''' </summary>
    Public Shared Function GetListTable() As DataTable
        Dim dt As New DataTable
        sql = "select * From Table_Sys_SalaryType"
        Dim ds As DataSet = SalaryTypeDataAccess.GetAction(sql, Nothing)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                dt.TableName = "Table_Sys_SalaryType"
                Return dt
            End If
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Hashtable.Add throws when two rows share an ID, so this load depends on IDs being unique.
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim lstHash As New Hashtable
        sql = "select * From Table_Sys_SalaryType"
        Dim ds As DataSet = SalaryTypeDataAccess.GetAction("select * From Table_Sys_SalaryType", Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SalaryTypeEntity(row)
                lstHash.Add(itemInfo.ID, itemInfo)
            Next
        End If
        Return lstHash
    End Function
    ''' <summary>
    ''' Sends the ID inside a fresh entity to SalaryTypeGetInformation and builds the result from
    ''' the first row only; Nothing means no row or no DataSet.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID As Integer) As SalaryTypeEntity
        objInfo = New SalaryTypeEntity
        objInfo.ID = ID
        Dim ds As DataSet = SalaryTypeDataAccess.GetAction("SalaryTypeGetInformation", objInfo)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                Return New SalaryTypeEntity(ds.Tables(0).Rows(0))
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns 1 whatever the call does, and the DataSet from GetAction is not read. Update, Save
    ''' and Delete follow the same pattern with their own procedure names.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As SalaryTypeEntity) As Integer
        sql = "SalaryTypeAddNew"
        SalaryTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As SalaryTypeEntity) As Integer
        sql = "SalaryTypeUpdate"
        SalaryTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As SalaryTypeEntity) As Integer
        sql = "SalaryTypeSave"
        SalaryTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As SalaryTypeEntity) As Integer
        sql = "SalaryTypeDelete"
        SalaryTypeDataAccess.GetAction(sql, obj)
        Return 1
    End Function
    ''' <summary>
    ''' Reloads every salary type through GetListHash on each call and then tests the key, so the
    ''' cost grows with the table.
    ''' </summary>
    Public Shared Function isExist(ByVal ID As Integer) As Boolean
        If GetListHash.ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function
    Public Shared Function SearchByID(ByVal ID As Integer) As ArrayList
        Dim lstArr As New ArrayList
        sql = "Select * From Table_Sys_SalaryType where ID like N'%' + @ID + '%'"
        objInfo = New SalaryTypeEntity
        objInfo.ID = ID
        Dim ds As DataSet = SalaryTypeDataAccess.GetAction(sql, objInfo)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SalaryTypeEntity(row)
                lstArr.Add(itemInfo)
            Next
        End If
        Return lstArr
    End Function
    ''' <summary>
    ''' Matches names containing the text anywhere: "an" matches every name that includes "an", and
    ''' a missing DataSet gives an empty list.
    ''' </summary>
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim lstArr As New ArrayList
        sql = "Select * From Table_Sys_SalaryType where Name like N'%' + @Name + '%'"
        objInfo = New SalaryTypeEntity
        objInfo.Name = name
        Dim ds As DataSet = SalaryTypeDataAccess.GetAction(sql, objInfo)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim itemInfo As New SalaryTypeEntity(row)
                lstArr.Add(itemInfo)
            Next
        End If
        Return lstArr
    End Function
    ''' <summary>
    ''' Reads the first cell of the first row from SalaryTypeGetMaxID; -1 signals that no DataSet
    ''' came back.
    ''' </summary>
    Public Shared Function GetMaxID() As Integer
        sql = "SalaryTypeGetMaxID"
        Dim ds As DataSet = SalaryTypeDataAccess.GetAction(sql, Nothing)
        If Not ds Is Nothing Then
            Return CInt(ds.Tables(0).Rows(0)(0))
        End If
        Return -1
    End Function
End Class

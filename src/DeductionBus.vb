' Business layer for DeductionEntity records keyed by an Integer ID. Every request goes through
' DeductionDataAccess.GetAction with either an EIConstant action code or a stored procedure name.
' Besides the list, keyed, write and isExist members, it adds an edit listing, searches by ID and
' by name, and a maximum-ID query. The searches reuse the per-thread keyItem to carry their single
' search field to the data layer. isExist relies on GetListHash and loads every row on each call.
Imports EntityTier
Imports DataAccessTier

Public Class DeductionBus

    ''' <summary>
    ''' Per-thread entity carrying the key for SELECTBYKEY and the single search field for
    ''' SearchByID and SearchByName.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As DeductionEntity
    <ThreadStatic()> Private Shared sqlAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim res As New ArrayList
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DeductionDataAccess.GetAction(sqlAction, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DeductionEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim res As New DataTable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DeductionDataAccess.GetAction(sqlAction, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            res = ds.Tables(0)
            res.TableName = DeductionEntity.TABLE_NAME
            Return res
        Else
            Return res
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim res As New Hashtable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DeductionDataAccess.GetAction(EIConstant.SELECTALL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DeductionEntity(row)
                ' Keyed by the entity's ID; duplicate IDs make Hashtable.Add throw.
                res.Add(item.ID, item)
            Next
        End If
        Return res
    End Function
    ''' <summary>lấy danh sach khoản giảm trừ cho trang edir</summary>
    ''' <returns>table chứa DS</returns>
    Public Shared Function ListForEdit() As DataTable
        Dim res As New DataTable
        ' A procedure name passed through GetAction with no entity, rather than through
        ' GetActionByAr. The table is renamed like GetListTable's, and the empty table comes back
        ' when nothing is returned.
        sqlAction = "EIP_ListDeductionForEdit"
        Dim ds As DataSet = DeductionDataAccess.GetAction(sqlAction, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            res = ds.Tables(0)
            res.TableName = DeductionEntity.TABLE_NAME
            Return res
        Else
            Return res
        End If
    End Function

    Public Shared Function GetItemByKey(ByVal ID As Integer) As DeductionEntity
        keyItem = New DeductionEntity
        ' Only ID is set. No matching row returns Nothing.
        keyItem.ID = ID
        Dim ds As DataSet = DeductionDataAccess.GetAction(EIConstant.SELECTBYKEY, keyItem)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New DeductionEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As DeductionEntity) As Integer
        sqlAction = EIConstant.INSERT
        DeductionDataAccess.GetAction(sqlAction, obj)
        ' GetAction's result is ignored and 1 is returned in every case.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As DeductionEntity) As Integer
        sqlAction = EIConstant.UPDATE
        DeductionDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As DeductionEntity) As Integer
        sqlAction = EIConstant.SAVE
        DeductionDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As DeductionEntity) As Integer
        sqlAction = EIConstant.DELETE
        DeductionDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function isExist(ByVal ID As Integer) As Boolean
        Dim found As Boolean = False
        Dim lstHash As Hashtable = GetListHash()
        ' ID is boxed as an Integer here, so it matches only if the hash keys built from the
        ' entity's ID are Integer values too.
        If lstHash.ContainsKey(ID) Then
            Return True
        End If
        Return found
    End Function

    ''' <summary>tim kiem giảm trừ theo id</summary>
    ''' <param name="ID">id cần tìm</param>
    ''' <returns>mảng đối tượng tìm đc</returns>
    Public Shared Function SearchByID(ByVal ID As Integer) As ArrayList
        Dim res As New ArrayList
        sqlAction = "EIP_SearchDeductionByID"
        ' Only ID is assigned before the call. Unlike GetItemByKey, every row the procedure
        ' returns is turned into an entity.
        keyItem = New DeductionEntity
        keyItem.ID = ID
        Dim ds As DataSet = DeductionDataAccess.GetAction(sqlAction, keyItem)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DeductionEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

    ''' <summary>tim kiem giảm trừ theo tên</summary>
    ''' <param name="name">tên giảm trừ cần tìm</param>
    ''' <returns>mảng đối tượng tìm đc</returns>
    Public Shared Function SearchByName(ByVal name As String) As ArrayList
        Dim res As New ArrayList
        sqlAction = "EIP_SearchDeductionByName"
        ' Only Name is assigned; whether the match is exact or partial is decided by the
        ' procedure.
        keyItem = New DeductionEntity
        keyItem.Name = name
        Dim ds As DataSet = DeductionDataAccess.GetAction(sqlAction, keyItem)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DeductionEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

    ''' <summary>láy id cực đại</summary>
    Public Shared Function GetMaxID() As Integer
        sqlAction = "EIP_GetMaxIDDeduction"
        Dim ds As DataSet = DeductionDataAccess.GetAction(sqlAction, Nothing)
        If Not ds Is Nothing Then
            ' Reads the first cell of the first row, converted implicitly to Integer. -1 is
            ' returned only when the DataSet is Nothing.
            Return ds.Tables(0).Rows(0)(0)
        End If
        Return -1
    End Function

End Class

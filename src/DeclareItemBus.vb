' Business layer for DeclareItemEntity records keyed by ID, plus two lookups filtered by
' InvoiceTypeID. The keyed, list and write methods pass EIConstant action codes to
' DeclareItemDataAccess.GetAction. The InvoiceTypeID lookups send a stored procedure name with one
' named parameter through GetActionByAr, returning either a renamed table or a list of entities.
' isExist searches the hash built by GetListHash, reloading all rows on each call.
Imports EntityTier
Imports DataAccessTier

Public Class DeclareItemBus

    ''' <summary>
    ''' Per-thread key entity for SELECTBYKEY, carrying only ID.
    ''' </summary>
    <ThreadStatic()> Private Shared keyItem As DeclareItemEntity
    <ThreadStatic()> Private Shared sqlAction As String = String.Empty

    Public Shared Function GetListArr() As ArrayList
        Dim res As New ArrayList
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DeclareItemDataAccess.GetAction(sqlAction, Nothing)
        ' A Nothing DataSet leaves the list empty.
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DeclareItemEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

    Public Shared Function GetListTable() As DataTable
        Dim res As New DataTable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DeclareItemDataAccess.GetAction(sqlAction, Nothing)
        ' Returns the new empty DataTable when the DataSet is missing or has no tables.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            res = ds.Tables(0)
            res.TableName = DeclareItemEntity.TABLE_NAME
            Return res
        Else
            Return res
        End If
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim res As New Hashtable
        sqlAction = EIConstant.SELECTALL
        Dim ds As DataSet = DeclareItemDataAccess.GetAction(EIConstant.SELECTALL, Nothing)
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DeclareItemEntity(row)
                ' Keyed by the entity's ID value; duplicate IDs make Hashtable.Add throw.
                res.Add(item.ID, item)
            Next
        End If
        Return res
    End Function

    ''' <summary>
    ''' ID has no declared type, so it arrives as Object and is converted at run time to the type of
    ''' keyItem.ID.
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal ID) As DeclareItemEntity
        keyItem = New DeclareItemEntity
        keyItem.ID = ID
        Dim ds As DataSet = DeclareItemDataAccess.GetAction(EIConstant.SELECTBYKEY, keyItem)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New DeclareItemEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function

    Public Shared Function AddNew(ByVal obj As DeclareItemEntity) As Integer
        sqlAction = EIConstant.INSERT
        DeclareItemDataAccess.GetAction(sqlAction, obj)
        ' GetAction's result is ignored and 1 is returned in every case.
        Return 1
    End Function

    Public Shared Function Update(ByVal obj As DeclareItemEntity) As Integer
        sqlAction = EIConstant.UPDATE
        DeclareItemDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Save(ByVal obj As DeclareItemEntity) As Integer
        sqlAction = EIConstant.SAVE
        DeclareItemDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function Delete(ByVal obj As DeclareItemEntity) As Integer
        sqlAction = EIConstant.DELETE
        DeclareItemDataAccess.GetAction(sqlAction, obj)
        Return 1
    End Function

    Public Shared Function isExist(ByVal ID) As Boolean
        Dim found As Boolean = False
        Dim lstHash As Hashtable = GetListHash()
        ' ContainsKey compares by the boxed value's type and equality, so the argument must have
        ' the same type as the entity's ID. An Integer 5 does not match a String "5" key.
        If lstHash.ContainsKey(ID) Then
            Return True
        End If
        Return found
    End Function

    ''' <summary>lấy mã khoản mục theo loại chứng từ</summary>
    ''' <param name="InvoiceTypeID">ID loại chứng từ</param>
    ''' <returns>table danh muc</returns>
    Public Shared Function ListTableByInvoiceTypeID(ByVal InvoiceTypeID As Integer) As DataTable
        ' The same procedure is used by ListByInvoiceTypeID; this method returns the rows as a
        ' table.
        sqlAction = "EIP_ListDeclareItemByInvoiceType"
        Dim res As New DataTable
        Dim lstPara As New ArrayList
        lstPara.Add(New SqlParamValueEntity("InvoiceTypeID", InvoiceTypeID))
        Dim ds As DataSet = DeclareItemDataAccess.GetActionByAr(sqlAction, lstPara)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            res = ds.Tables(0)
            ' Gives the filtered table the same name GetListTable uses.
            res.TableName = DeclareItemEntity.TABLE_NAME
            Return res
        Else
            Return res
        End If
    End Function

    ''' <summary>láy mã khoản mục theo loại chứng từ</summary>
    ''' <param name="InvoiceTypeID">ID loại chứng từ</param>
    ''' <returns>mảng danh mục</returns>
    Public Shared Function ListByInvoiceTypeID(ByVal InvoiceTypeID As Integer) As ArrayList
        Dim res As New ArrayList
        sqlAction = "EIP_ListDeclareItemByInvoiceType"
        Dim lstPara As New ArrayList
        lstPara.Add(New SqlParamValueEntity("InvoiceTypeID", InvoiceTypeID))
        Dim ds As DataSet = DeclareItemDataAccess.GetActionByAr(sqlAction, lstPara)
        ' A Nothing DataSet gives an empty list; otherwise every row becomes an entity.
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim item As New DeclareItemEntity(row)
                res.Add(item)
            Next
        End If
        Return res
    End Function

End Class

' Provides account lookups and changes through AccountDataAccess, with each operation named by a
' string key such as "Account.GetList". The GetAction overload that takes an AccountEntity carries
' filters in the entity's fields; a string overload and GetAction1 and GetAction2 carry a single
' string value. Rows come back as AccountEntity lists, a DataTable, or a Hashtable keyed by ID.
' The check methods build on these readers: isExist loads the full hash, and isHasChild runs the
' parent query. isParentChild compares account codes by prefix only and does not touch the data
' store.
Imports EntityTier, DataAccessTier
Public Class AccountBus
   
#Region "Declare Variables"
    ''' <summary>
    ''' Per-thread scratch key and entity; other threads start with Nothing rather than
    ''' String.Empty, which is harmless because each use assigns them first.
    ''' </summary>
    <ThreadStatic()> Shared _strKey As String = String.Empty
    <ThreadStatic()> Shared __AccountEntity As AccountEntity
#End Region

#Region "Get Methods"

    ''' <summary>
    ''' Trả về danh sách AccountEntity
    ''' </summary>
    ''' <returns>ArrayList</returns>
    Public Shared Function GetListArr() As ArrayList
        Dim arrAccount As New ArrayList
        _strKey = "Account.GetList"
        ' The CType tells the compiler to pick the GetAction overload that takes an AccountEntity;
        ' a bare Nothing could also match the String overload used further down.
        Dim ds As DataSet = AccountDataAccess.GetAction(_strKey, CType(Nothing, AccountEntity))
        If Not (ds Is Nothing) Then
            Dim drAccount As DataRow
            For Each drAccount In ds.Tables(0).Rows
                Dim objAcc As New AccountEntity(drAccount)
                arrAccount.Add(objAcc)
            Next drAccount
        End If
        Return arrAccount
    End Function
    Public Shared Function GetListTable() As DataTable
        Dim tblAccount As New DataTable
        _strKey = "Account.GetList"
        Dim ds As DataSet = AccountDataAccess.GetAction(_strKey, CType(Nothing, AccountEntity))
        If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
            ' The DataSet's own first table is renamed "Account" and returned; with no data the
            ' result is an empty DataTable, never Nothing.
            tblAccount = ds.Tables(0)
            tblAccount.TableName = "Account"
            Return tblAccount
        End If
        Return tblAccount
    End Function

    Public Shared Function GetListHash() As Hashtable
        Dim hstData As New Hashtable
        _strKey = "Account.GetList"
        Dim ds As DataSet = AccountDataAccess.GetAction("Account.GetList", CType(Nothing, AccountEntity))
        If Not (ds Is Nothing) Then
            Dim drAccount As DataRow
            For Each drAccount In ds.Tables(0).Rows
                Dim objAcc As New AccountEntity(drAccount)
                ' Keyed by account ID; a duplicate ID makes Hashtable.Add throw, which also breaks
                ' isExist.
                hstData.Add(objAcc.ID, objAcc)
            Next drAccount
        End If
        Return hstData
    End Function

    ''' <summary>
    ''' Trả về đối tượng AccountEntity
    ''' </summary>
    ''' <param name="ID">ID của đối tượng</param>
    ''' <returns>AccountEntity</returns>
    Public Shared Function GetItemByID(ByVal ID As String) As AccountEntity
        __AccountEntity = New AccountEntity
        __AccountEntity.ID = ID
        Dim ds As DataSet = AccountDataAccess.GetAction("Account.GetItemByID", __AccountEntity)
        ' Only the first matching row is used; the result is Nothing when no row is found.
        If Not (ds Is Nothing) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return New AccountEntity(ds.Tables(0).Rows(0))
        End If
        Return Nothing
    End Function


    Public Shared Function GetListByParentID(ByVal parentID As String) As ArrayList
        Dim list As New ArrayList
        _strKey = "Account.GetListByParentID"
        __AccountEntity = New AccountEntity
        __AccountEntity.ParentID = parentID
        ' Along with the parent, the filter entity carries today's date at midnight in UpdateTime,
        ' so any child test built on this method sends the same date.
        __AccountEntity.UpdateTime = Now.Date
        Dim ds As DataSet = AccountDataAccess.GetAction(_strKey, __AccountEntity)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                list.Add(obj)
            Next
        End If
        Return list
    End Function

#End Region

#Region "Checkes Methods"

    Public Shared Function isExist(ByVal ID As String) As Boolean
        ' Fetches and hashes every account on each call, so checking several IDs repeats the full
        ' query each time.
        If AccountBus.GetListHash().ContainsKey(ID) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Kiểm tra xem có phải định khoản cấp dưới của định khoản khác không?
    ''' </summary>
    ''' <param name="parentID">Định khoản cấp trên</param>
    ''' <param name="childID">Định khoản cấp dưới</param>
    Public Shared Function isParentChild(ByVal parentID As String, ByVal childID As String) As Boolean
        ' Pure prefix test on the code strings: the parent must be strictly shorter and the child
        ' must start with it. For example, "111" and "1111" gives True; "111" and "111" gives
        ' False because the lengths are equal; "112" and "1111" gives False. A Nothing argument
        ' throws.
        If parentID.Length >= childID.Length Then Return False
        Dim str As String = childID.Substring(0, parentID.Length)
        If Not str = parentID Then Return False
        Return True
    End Function
    Public Shared Function isHasChild(ByVal ID As String) As Boolean
        ' The Integer Count is converted to Boolean, so any non-zero count means True.
        If GetListByParentID(ID).Count Then Return True
        Return False
    End Function
#End Region

#Region "Action Methods"
    ''' <summary>
    ''' GetAction's result is ignored, so 1 comes back whenever the call returns and does not
    ''' confirm a change; Update, Save and Delete follow the same pattern.
    ''' </summary>
    Public Shared Function AddNew(ByVal obj As AccountEntity) As Integer
        _strKey = "Account.AddNew"
        AccountDataAccess.GetAction(_strKey, obj)
        Return 1
    End Function
    Public Shared Function Update(ByVal obj As AccountEntity) As Integer
        _strKey = "Account.Update"
        AccountDataAccess.GetAction(_strKey, obj)
        Return 1
    End Function
    Public Shared Function Save(ByVal obj As AccountEntity) As Integer
        _strKey = "Account.Save"
        AccountDataAccess.GetAction(_strKey, obj)
        Return 1
    End Function
    Public Shared Function Delete(ByVal obj As AccountEntity) As Integer
        _strKey = "Account.Delete"
        AccountDataAccess.GetAction(_strKey, obj)
        Return 1
    End Function

#End Region

#Region "Business Functions"

    ''' <summary>
    ''' No filter is sent; the "Account.ListDataIsChild" action alone decides which rows come back.
    ''' </summary>
    Public Shared Function ListDataIsChild() As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.ListDataIsChild"
        Dim ds As DataSet = AccountDataAccess.GetAction(_strKey, CType(Nothing, AccountEntity))
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function ListDataByAccCodeString(ByVal accCodeString As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.ListDataByAccCodeString"
        ' The code string goes through GetAction1 as a single string value rather than inside an
        ' entity.
        Dim ds As DataSet = AccountDataAccess.GetAction1(_strKey, accCodeString)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function ListDataByAccCodeString_Left4Char(ByVal accCodeString As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.ListDataByAccCodeStringLeft4Char"
        Dim ds As DataSet = AccountDataAccess.GetAction1(_strKey, accCodeString)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function SearchByID(ByVal strSearch As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.SearchByID"
        ' The search text goes through GetAction2, and SearchByName and SearchByPrefix use it the
        ' same way.
        Dim ds As DataSet = AccountDataAccess.GetAction2(_strKey, strSearch)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function SearchByName(ByVal strSearch As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.SearchByName"
        Dim ds As DataSet = AccountDataAccess.GetAction2(_strKey, strSearch)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function ListDataNotInDetail1ID(ByVal Detail1ID As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.ListDataNotDt1ID"
        ' Because Detail1ID is a String, this call binds to the GetAction overload that takes a
        ' string instead of an entity.
        Dim ds As DataSet = AccountDataAccess.GetAction(_strKey, Detail1ID)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function ListDataInDetail1ID(ByVal Detail1ID As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.ListDataInDt1ID"
        Dim ds As DataSet = AccountDataAccess.GetAction(_strKey, Detail1ID)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function SearchByPrefix(ByVal strSearch As String) As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.SearchByPrefix"
        Dim ds As DataSet = AccountDataAccess.GetAction2(_strKey, strSearch)
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

    Public Shared Function ListDataByOffBalanceItem() As ArrayList
        Dim data As New ArrayList
        _strKey = "Account.ListDataByOffBalanceItem"
        Dim ds As DataSet = AccountDataAccess.GetAction(_strKey, CType(Nothing, AccountEntity))
        If Not (ds Is Nothing) Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                Dim obj As New AccountEntity(dr)
                data.Add(obj)
            Next
        End If
        Return data
    End Function

#End Region
End Class

''' <summary>
''' Checks AccDt1Bus, which links an account to a Detail1 object, and AccDt1Dt2Bus, which adds a
''' Detail2 object to such a link, against a small fixture built in the constructor. xUnit makes a
''' new instance for each test, so every test starts from the same two objects of each kind, three
''' two-part links and three three-part links. The Links helper flattens rows or entities into
''' slash-joined strings in the order they come back, so each assertion fixes both content and
''' order. The tests cover lists, key lookups, hash keys, substring and name searches, saves and
''' deletes.
''' </summary>
Public Class AccDt1Tests
    Public Sub New()
        ' The counts asserted later, such as three links in each hash, hold only if these four
        ' tables carry nothing but the rows added below.
        Database.Empty("AccDt1", "AccDt1Dt2", "tbl_Detail1", "Detail2")
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "C01", .Name = "Alpha Trading"})
        Detail1Bus.AddNew(New Detail1Entity With {.ID = "C02", .Name = "Beta Foods"})
        Detail2Bus.AddNew(New Detail2Entity With {.ID = "P1", .Name = "Project one"})
        Detail2Bus.AddNew(New Detail2Entity With {.ID = "P2", .Name = "Project two"})
        AccDt1Bus.AddNew(New AccDt1Entity With {.AccountID = "131", .Detail1ID = "C01"})
        AccDt1Bus.AddNew(New AccDt1Entity With {.AccountID = "131", .Detail1ID = "C02"})
        AccDt1Bus.AddNew(New AccDt1Entity With {.AccountID = "331", .Detail1ID = "C01"})
        ' Under account 131, C01 gets P1 and P2 and C02 only P1, while account 331 gets no
        ' three-part link; the search and delete tests rely on this shape.
        AccDt1Dt2Bus.AddNew(New AccDt1Dt2Entity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P1"})
        AccDt1Dt2Bus.AddNew(New AccDt1Dt2Entity With {.AccountID = "131", .Detail1ID = "C01", .Detail2ID = "P2"})
        AccDt1Dt2Bus.AddNew(New AccDt1Dt2Entity With {.AccountID = "131", .Detail1ID = "C02", .Detail2ID = "P1"})
    End Sub

    ' Each link as "account/detail1" or "account/detail1/detail2".
    Private Shared Function Links(ByVal list As IEnumerable) As String()
        Dim result As New List(Of String)
        For Each item As Object In list
            ' A DataRow is told apart by whether its table has a Detail2ID column, so two-part and
            ' three-part rows share one helper.
            If TypeOf item Is DataRow AndAlso CType(item, DataRow).Table.Columns.Contains("Detail2ID") Then
                ' Indexing and member access on an Object are late-bound here, which Visual Basic
                ' allows only with Option Strict Off.
                result.Add(item("AccountID") & "/" & item("Detail1ID") & "/" & item("Detail2ID"))
            ElseIf TypeOf item Is DataRow Then
                result.Add(item("AccountID") & "/" & item("Detail1ID"))
            ElseIf TypeOf item Is AccDt1Dt2Entity Then
                ' Entities are told apart by type: only an AccDt1Dt2Entity gives the three-part
                ' form.
                result.Add(item.AccountID & "/" & item.Detail1ID & "/" & item.Detail2ID)
            Else
                ' Any other item, such as an AccDt1Entity, is read late-bound through AccountID
                ' and Detail1ID; a type without those members raises MissingMemberException.
                result.Add(item.AccountID & "/" & item.Detail1ID)
            End If
        Next
        ' The strings keep the enumeration order of the input, so Assert.Equal checks the order
        ' the bus returns as well.
        Return result.ToArray()
    End Function

    <Fact>
    Public Sub AccDt1ListsAndLookups()
        Assert.Equal({"131/C01", "131/C02", "331/C01"}, Links(AccDt1Bus.GetListArr()))
        Assert.Equal("AccDt1", AccDt1Bus.GetListTable().TableName)
        Assert.Equal({"131/C01", "131/C02"}, Links(AccDt1Bus.ListDataByAccountID("131")))
        Assert.Equal({"131/C01", "331/C01"}, Links(AccDt1Bus.ListDataByDetail1ID("C01")))
        ' Rows(1) of account 131 is its second link, C02, so the table must also carry the
        ' object's name, Beta Foods, beside its ID.
        Assert.Equal("Beta Foods", AccDt1Bus.TableByAccountID("131").Rows(1)("Detail1Name"))
        ' C01 is kept by both 131 and 331, hence two rows.
        Assert.Equal(2, AccDt1Bus.TableByDetail1ID("C01").Rows.Count)
        Assert.NotNull(AccDt1Bus.GetItemByKey("331", "C01"))
        ' 331 was linked only to C01, so the pair 331/C02 is expected to give Nothing, not an
        ' empty entity.
        Assert.Null(AccDt1Bus.GetItemByKey("331", "C02"))
    End Sub

    <Fact>
    Public Sub HashesKeyEachLinkWhenAnAccountHasSeveralDetails()
        Dim links As Hashtable = AccDt1Bus.GetListHash()
        Assert.Equal(3, links.Count)
        ' Hash keys join the key fields with a tab, so 131, a tab and C02 name exactly one link;
        ' 131 appearing in two links still gives two distinct keys.
        Assert.Equal("C02", CType(links("131" & vbTab & "C02"), AccDt1Entity).Detail1ID)
        Dim links2 As Hashtable = AccDt1Dt2Bus.GetListHash()
        Assert.Equal(3, links2.Count)
        ' The three-part keys include Detail2ID, so C01's two projects under 131 stay separate
        ' entries.
        Assert.True(links2.ContainsKey("131" & vbTab & "C01" & vbTab & "P2"))
    End Sub

    <Fact>
    Public Sub AccDt1SearchesMatchPartOfTheIDOrTheObjectName()
        ' Searches match part of the ID: 33 occurs only in 331, and 02 only in C02.
        Assert.Equal({"331/C01"}, Links(AccDt1Bus.SearchByAccountID("33")))
        Assert.Equal({"131/C02"}, Links(AccDt1Bus.SearchByDetail1ID("02")))
        Assert.Equal({"131/C02"}, Links(AccDt1Bus.SearchTableByDetail1ID("02").Rows))
        ' C0 matches both objects; the account limit 331 then leaves its single link.
        Assert.Equal({"331/C01"}, Links(AccDt1Bus.SearchTableByDetail1ID_AccountID("C0", "331").Rows))
        ' Foods matches only the name Beta Foods, which sits in the Detail1 table, so the search
        ' reaches the object's name and not just the link row.
        Assert.Equal({"131/C02"}, Links(AccDt1Bus.SearchByDetail1Name("Foods")))
        Assert.Equal({"131/C01", "331/C01"}, Links(AccDt1Bus.SearchTableByDetail1Name("Alpha").Rows))
        ' Trading matches C01 (Alpha Trading), kept by 131 and 331; the limit to 331 leaves one
        ' row.
        Assert.Equal({"331/C01"}, Links(AccDt1Bus.SearchTableByDetail1Name_AccountID("Trading", "331").Rows))
    End Sub

    <Fact>
    Public Sub AccDt1SaveAndDeletes()
        AccDt1Bus.Save(New AccDt1Entity With {.AccountID = "331", .Detail1ID = "C02"})
        ' Saving the same pair twice must leave one link, so Save of an existing key adds no
        ' duplicate.
        AccDt1Bus.Save(New AccDt1Entity With {.AccountID = "331", .Detail1ID = "C02"})
        Assert.Equal({"331/C01", "331/C02"}, Links(AccDt1Bus.ListDataByAccountID("331")))
        ' Removes every link of C01, 131/C01 and 331/C01, leaving C02's two links.
        AccDt1Bus.DeleteByDetail1ID("C01")
        Assert.Equal({"131/C02", "331/C02"}, Links(AccDt1Bus.GetListArr()))
        ' Delete matches on both key fields, so only 131/C02 goes and 331/C02 stays.
        AccDt1Bus.Delete(New AccDt1Entity With {.AccountID = "131", .Detail1ID = "C02"})
        Assert.Equal({"331/C02"}, Links(AccDt1Bus.GetListArr()))
    End Sub

    <Fact>
    Public Sub AccDt1Dt2ListsAndLookups()
        Assert.Equal({"131/C01/P1", "131/C01/P2", "131/C02/P1"}, Links(AccDt1Dt2Bus.GetListArr()))
        Assert.Equal("AccDt1Dt2", AccDt1Dt2Bus.GetListTable().TableName)
        ' P1 is used under 131/C01 and 131/C02, so the result lists those two account-object pairs
        ' as AccDt1Entity items rather than three-part entities.
        Dim pairs As ArrayList = AccDt1Dt2Bus.ListAccDt1ByDt2("P1")
        Assert.IsType(Of AccDt1Entity)(pairs(0))
        Assert.Equal({"131/C01", "131/C02"}, Links(pairs))
        Assert.Equal({"131/C01/P1", "131/C01/P2"}, Links(AccDt1Dt2Bus.ListDataByAccDt1("131", "C01")))
        ' Rows(1) of 131/C01 is its P2 link, so Detail2Name must come from the Detail2 table as
        ' Project two.
        Assert.Equal("Project two", AccDt1Dt2Bus.ListTableByAccDt1("131", "C01").Rows(1)("Detail2Name"))
        ' All three three-part links belong to account 131.
        Assert.Equal(3, AccDt1Dt2Bus.ListTableByAcc("131").Rows.Count)
        Assert.Equal({"131/C02/P1"}, Links(AccDt1Dt2Bus.ListTableByDt1("C02").Rows))
        Assert.NotNull(AccDt1Dt2Bus.GetItemByKey("131", "C02", "P1"))
        ' 131/C02 holds only P1, so the key with P2 finds nothing.
        Assert.Null(AccDt1Dt2Bus.GetItemByKey("131", "C02", "P2"))
    End Sub

    <Fact>
    Public Sub AccDt1Dt2SearchesAndLimitSearches()
        ' Among the Detail2 IDs, only P2 contains 2.
        Assert.Equal({"131/C01/P2"}, Links(AccDt1Dt2Bus.SearchByDetail2ID("2").Rows))
        ' Both projects match P, but the limit to 131/C02 leaves its single link.
        Assert.Equal({"131/C02/P1"}, Links(AccDt1Dt2Bus.SearchLimitAccDt1ByDetail2ID("131", "C02", "P").Rows))
        Assert.Equal({"131/C01/P1", "131/C02/P1"}, Links(AccDt1Dt2Bus.SearchLimitAccByDetail2ID("131", "P1").Rows))
        ' 331 has no three-part link, so even the broad pattern P finds nothing.
        Assert.Empty(AccDt1Dt2Bus.SearchLimitAccByDetail2ID("331", "P").Rows)
        Assert.Equal({"131/C01/P1", "131/C01/P2"}, Links(AccDt1Dt2Bus.SearchLimitDt1ByDetail2ID("C01", "P").Rows))
        Assert.Equal({"131/C01/P2"}, Links(AccDt1Dt2Bus.SearchByDetail2Name("two").Rows))
        Assert.Equal({"131/C02/P1"}, Links(AccDt1Dt2Bus.SearchLimitAccDt1ByDetail2Name("131", "C02", "Project").Rows))
        Assert.Equal({"131/C01/P1", "131/C02/P1"}, Links(AccDt1Dt2Bus.SearchLimitAccByDetail2Name("131", "one").Rows))
        ' C02 holds only Project one, so a search for two limited to C02 is empty.
        Assert.Empty(AccDt1Dt2Bus.SearchLimitDt1ByDetail2Name("C02", "two").Rows)
    End Sub

    <Fact>
    Public Sub AccDt1Dt2DeletesByDetailAndAccount()
        ' Adds 331/C01/P1 so the delete by account below has a row to remove.
        AccDt1Dt2Bus.Save(New AccDt1Dt2Entity With {.AccountID = "331", .Detail1ID = "C01", .Detail2ID = "P1"})
        AccDt1Dt2Bus.DeleteByDetail2ID("P2")
        Assert.Equal({"131/C01/P1", "131/C02/P1", "331/C01/P1"}, Links(AccDt1Dt2Bus.GetListArr()))
        ' Removes 131/C02/P1; the next line removes 331/C01/P1, leaving only 131/C01/P1.
        AccDt1Dt2Bus.DeleteByAccID_Dt1("131", "C02")
        AccDt1Dt2Bus.DeleteByAccountID("331")
        Assert.Equal({"131/C01/P1"}, Links(AccDt1Dt2Bus.GetListArr()))
        ' That last row belongs to C01, so the table ends empty.
        AccDt1Dt2Bus.DeleteByDetail1ID("C01")
        Assert.Empty(AccDt1Dt2Bus.GetListArr())
    End Sub
End Class

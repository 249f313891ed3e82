''' <summary>
''' Checks the currency list through its Bus. Before each test the constructor empties the table and
''' adds USD and VND. The tests then read them back as entity, list, table and hash, change them by
''' Update, Save and Delete, and look IDs up in either case.
''' </summary>
Public Class CurrencyTests
    Public Sub New()
        Database.Empty("Currency")
        CurrencyBus.AddNew(New CurrencyEntity With {.ID = "USD", .Name = "US dollar"})
        CurrencyBus.AddNew(New CurrencyEntity With {.ID = "VND", .Name = "Dong"})
    End Sub

    <Fact>
    Public Sub AddedCurrenciesAreReadBackInEveryShape()
        Assert.Equal("Dong", CurrencyBus.GetItemByKey("VND").Name)
        Assert.Equal({"USD", "VND"}, CurrencyBus.GetListArr().Cast(Of CurrencyEntity)().Select(Function(c) c.ID).ToArray())
        Dim table As DataTable = CurrencyBus.GetListTable()
        Assert.Equal(2, table.Rows.Count)
        Assert.Equal("Loại tiền", table.TableName)
        ' The hash is keyed by ID and holds the entities themselves.
        Assert.Equal("US dollar", CType(CurrencyBus.GetListHash()("USD"), CurrencyEntity).Name)
    End Sub

    <Fact>
    Public Sub UpdateSaveAndDeleteChangeTheStoredRows()
        CurrencyBus.Update(New CurrencyEntity With {.ID = "USD", .Name = "Dollar"})
        ' Save inserts EUR, which is not yet stored, and updates VND, which is; EUR is then
        ' deleted.
        CurrencyBus.Save(New CurrencyEntity With {.ID = "EUR", .Name = "Euro"})
        CurrencyBus.Save(New CurrencyEntity With {.ID = "VND", .Name = "Vietnam dong"})
        CurrencyBus.Delete(New CurrencyEntity With {.ID = "EUR"})
        Assert.Equal("Dollar", CurrencyBus.GetItemByKey("USD").Name)
        Assert.Equal("Vietnam dong", CurrencyBus.GetItemByKey("VND").Name)
        Assert.Null(CurrencyBus.GetItemByKey("EUR"))
    End Sub

    <Fact>
    Public Sub IsExistMatchesTheIDInAnyCase()
        ' The ID is stored in lower case, yet isExist finds it in either case.
        CurrencyBus.AddNew(New CurrencyEntity With {.ID = "eur", .Name = "Euro"})
        Assert.True(CurrencyBus.isExist("EUR"))
        Assert.True(CurrencyBus.isExist("eur"))
        Assert.False(CurrencyBus.isExist("GBP"))
    End Sub
End Class

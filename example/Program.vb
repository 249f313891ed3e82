''' <summary>
''' Saves two currencies and a parent account with two child accounts, reads them back by ID and
''' lists the parent's children.
''' </summary>
Module Program
    Sub Main()
        CurrencyBus.Save(New CurrencyEntity With {.ID = "VND", .Name = "Vietnamese dong"})
        CurrencyBus.Save(New CurrencyEntity With {.ID = "USD", .Name = "US dollar"})
        AccountBus.Save(New AccountEntity With {.ID = "112", .Name = "Cash in bank"})
        AccountBus.Save(New AccountEntity With {.ID = "1121", .Name = "Bank deposits in dong", .ParentID = "112"})
        AccountBus.Save(New AccountEntity With {.ID = "1122", .Name = "Bank deposits in foreign currency", .ParentID = "112"})

        For Each id As String In {"VND", "USD"}
            Dim currency As CurrencyEntity = CurrencyBus.GetItemByKey(id)
            Console.WriteLine("Currency {0}: {1}", currency.ID, currency.Name)
        Next
        Dim parent As AccountEntity = AccountBus.GetItemByID("112")
        Console.WriteLine("Account {0}: {1}", parent.ID, parent.Name)
        For Each child As AccountEntity In AccountBus.GetListByParentID(parent.ID)
            Console.WriteLine("  child {0}: {1}", child.ID, child.Name)
        Next
    End Sub
End Module

''' <summary>
''' Exercises the config, control-text and message-text lookups against rows reseeded before each
''' test. Config and control texts each go through Update, a Save that adds a new name, a Save that
''' overwrites an existing name, and a Delete of the added name. They are then read back by key,
''' through the hash, the array and the table. Hash lookups use the upper-cased name.
''' </summary>
Public Class SettingsTests
    Public Sub New()
        Database.Empty("Config", "ControlText", "MessageTextDB")
        ConfigBus.AddNew(New ConfigEntity With {.Name = DataAccessTier.GlobalsConfig.sVoucherTypeOne, .Value = "0"})
        ConfigBus.AddNew(New ConfigEntity With {.Name = "isShowMonth", .Value = "false"})
        ControlTextBus.AddNew(New ControlTextEntity With {.Name = "btnSave", .Text = "Save"})
        ControlTextBus.AddNew(New ControlTextEntity With {.Name = "btnClose", .Text = "Close"})
        ' The four parameters fill the two message rows in order, giving M01 and M02.
        Database.Execute("INSERT INTO MessageTextDB (MessageID, Text) VALUES (@p0, @p1), (@p2, @p3)", "M01", "Saved.", "M02", "Delete this row?")
    End Sub

    <Fact>
    Public Sub ConfigValuesByName()
        Assert.Equal("0", ConfigBus.GetItemByKey(DataAccessTier.GlobalsConfig.sVoucherTypeOne).Value)
        ConfigBus.Update(New ConfigEntity With {.Name = "isShowMonth", .Value = "true"})
        ConfigBus.Save(New ConfigEntity With {.Name = "PrefixYearMonth", .Value = "00"})
        ' Save on an existing name overwrites its value, turning "0" into "1".
        ConfigBus.Save(New ConfigEntity With {.Name = DataAccessTier.GlobalsConfig.sVoucherTypeOne, .Value = "1"})
        ConfigBus.Delete(New ConfigEntity With {.Name = "PrefixYearMonth"})
        Assert.Equal("1", ConfigBus.GetItemByKey(DataAccessTier.GlobalsConfig.sVoucherTypeOne).Value)
        Assert.Equal("true", CType(ConfigBus.GetListHash()("ISSHOWMONTH"), ConfigEntity).Value)
        ' The count is back to 2 because the added PrefixYearMonth was deleted.
        Assert.Equal(2, ConfigBus.GetListArr().Count)
        Assert.Equal(2, ConfigBus.GetListTable().Rows.Count)
        Assert.Null(ConfigBus.GetItemByKey("PrefixYearMonth"))
    End Sub

    <Fact>
    Public Sub ControlTextsByControlName()
        ControlTextBus.Update(New ControlTextEntity With {.Name = "btnSave", .Text = "Save all"})
        ControlTextBus.Save(New ControlTextEntity With {.Name = "btnAdd", .Text = "Add"})
        ControlTextBus.Save(New ControlTextEntity With {.Name = "btnClose", .Text = "Exit"})
        ControlTextBus.Delete(New ControlTextEntity With {.Name = "btnAdd"})
        Assert.Equal("Save all", ControlTextBus.GetItemByKey("btnSave").Text)
        ' Save on the existing btnClose replaced its text, so the hash now holds "Exit".
        Assert.Equal("Exit", CType(ControlTextBus.GetListHash()("BTNCLOSE"), ControlTextEntity).Text)
        Assert.Equal(2, ControlTextBus.GetListArr().Count)
        Assert.Equal(2, ControlTextBus.GetListTable().Rows.Count)
        Assert.Null(ControlTextBus.GetItemByKey("btnAdd"))
    End Sub

    <Fact>
    Public Sub MessageTextsByMessageID()
        Assert.Equal("Delete this row?", CType(MessageTextBus.GetListHash()("M02"), MessageTextEntity).Text)
        ' The array is expected in MessageID order.
        Assert.Equal({"M01", "M02"}, MessageTextBus.GetListArr().Cast(Of MessageTextEntity)().Select(Function(m) m.MessageID).ToArray())
        Assert.Equal("MessageTextDB", MessageTextBus.GetListTable().TableName)
    End Sub
End Class

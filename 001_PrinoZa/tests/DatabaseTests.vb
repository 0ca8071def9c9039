' The database layer (mdlDatabase over the SQLitening stand-in) in local mode.
Public Class DatabaseTests

    <Fact>
    Sub RowWithEncryptedFieldIsWrittenReadAndCounted()
        NewLocalDatabase()
        g2ndKey = GenerateKey()
        InputClear("tcasenote")
        InputAdd("7", "client_id")
        InputAdd("Visit: it's fine", "title", 1)
        InputUpdate()
        Assert.Equal(1, GetTotal("tcasenote WHERE title='" & InputEncrypt("Visit: it's fine", 1) & "'"))
        SelQuery("SELECT * FROM tcasenote WHERE client_id='7'", 0, 0, True)
        Assert.True(CBool(slsGetRow(0)))
        Assert.Equal("Visit: it's fine", InputGet("title", 1))
        ' Under another key the stored text does not come back.
        g2ndKey = GenerateKey()
        Assert.NotEqual("Visit: it's fine", InputGet("title", 1))
        InputCloseSelect(0)
    End Sub

    <Fact>
    Sub TextStartingWithAQuoteIsReadBackAsWritten()
        NewLocalDatabase()
        g2ndKey = GenerateKey()
        InputClear("tcasenote")
        InputAdd("8", "client_id")
        InputAdd("'Quoted' visit", "title", 1)
        InputUpdate()
        SelQuery("SELECT * FROM tcasenote WHERE client_id='8'", 0, 0, True)
        Assert.True(CBool(slsGetRow(0)))
        Assert.Equal("'Quoted' visit", InputGet("title", 1))
        InputCloseSelect(0)
    End Sub

    <Fact>
    Sub FirstBackupMakesTheFirstNumberedCopy()
        Dim Folder As String = NewLocalDatabase()
        Backup()
        Assert.True(File.Exists(Path.Combine(Folder, "database", "backup", "Database1.bak")))
    End Sub

    <Fact>
    Sub SelectOnMissingTableGivesNoRow()
        NewLocalDatabase()
        Assert.False(CheckTableExsists("tnothere"))
        SelQuery("SELECT * FROM tnothere", 0, 0, True)
        Assert.False(CBool(slsGetRow(0)))
        Assert.Equal(0, GetTotal("tnothere"))
    End Sub

End Class

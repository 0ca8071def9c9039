' The database layer (mdlDatabase over the SQLitening stand-in) in local mode.
Public Class DatabaseTests

    ' A text that starts with a quote is stored with its quotes as "||" (InputAdd) and read back
    ' as written.
    <Theory>
    <InlineData("Visit: it's fine", "Visit: it's fine")>
    <InlineData("'Quoted' visit", "||Quoted|| visit")>
    Sub RowWithEncryptedFieldIsWrittenReadAndCounted(Title As String, Stored As String)
        NewLocalDatabase()
        g2ndKey = GenerateKey()
        InputClear("tcasenote")
        InputAdd("7", "client_id")
        InputAdd(Title, "title", 1)
        InputUpdate()
        Assert.Equal(1, GetTotal("tcasenote WHERE title='" & InputEncrypt(Stored, 1) & "'"))
        SelQuery("SELECT * FROM tcasenote WHERE client_id='7'", 0, 0, True)
        Assert.True(CBool(slsGetRow(0)))
        Assert.Equal(Title, InputGet("title", 1))
        ' Under another key the stored text does not come back.
        g2ndKey = GenerateKey()
        Assert.NotEqual(Title, InputGet("title", 1))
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

    ''' <summary>The DSS update that UpdateTables runs on a database older than 2.42, over a record whose date
    ''' is empty: it goes on, and Bruno Clarke's record counts the two unidentified clients of his group.</summary>
    <Fact>
    Sub DSSUpdateGoesPastARecordWithNoDate()
        ReportTests.NewDatabaseWithClientAndService()
        ReportTests.AddRow("tlink_client", 2, "group_id", "50001", "client_id", "GENERIC", "add_count", "2")
        ReportTests.AddRow("tgservice", 40009, "date", "", "client_id", "30002")
        DSSMajorUpdate()
        InputSelectID("tgservice", 40001)
        Assert.Equal("2", InputGet("num_u_clients"))
    End Sub

End Class

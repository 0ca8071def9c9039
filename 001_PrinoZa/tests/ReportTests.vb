' Jobs 11 to 13: the global reports, the user log, the DSS data exchange file and the OASIS file,
' built by the program's own code from a database that holds a client and a service record.
Public Class ReportTests

    <Fact>
    Sub UserLogListsALoggedAction()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        CheckLogin("admin", "secret1")
        gLogIsOn = 1
        WriteLog("MODIFY", "Organisation Details")
        Forms.frmLog.Show()
        Assert.Equal("Organisation Details", Forms.frmLog.lvLog.Items(0).SubItems(3).Text)
        GenerateLog(New WebBrowser)
        Assert.Contains("<td align=""Left"">MODIFY</td><td align=""Left"">Organisation Details</td>", gExcelReport)
        Forms.frmLog.Close()
    End Sub

End Class

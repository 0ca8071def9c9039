' Design > Import a form, against the vendor-site stand-in (started as SyncTests starts it).
Public Class ImportOrderTests

    ''' <summary>Importing Client Details over the installed one keeps its fields' order.</summary>
    <Fact>
    Sub ReimportedClientDetailsKeepsFieldOrder()
        Dim Site As Process = Nothing, MainSite As String = gMainSite
        Try
            NewDatabaseLoggedIn()
            gMainSite = SyncTests.StartSite(Site)
            mdlImportExport.ImportForm("", "A50456") ' the first run's install
            mdlImportExport.ImportForm("", "A50456") ' Design > Import a form
            gEditMode = 0
            gClientID = 0
            Dim f As frmCustomForm = ClientTests.ShowNewRecordForm(1, "tclientdetails")
            Dim Top = Function(Label As String) Fields(f).First(Function(c) c.Label1.Text = Label AndAlso c.ID >= 0).PointToScreen(Point.Empty).Y
            Assert.True(Top("First Name") < Top("Last Name"))
            Assert.True(Top("Address") < Top("Street"))
        Finally
            If Site IsNot Nothing Then Site.Kill()
            gMainSite = MainSite
            Forms.frmCustomForm.Close()
            Forms.frmCustomForm = Nothing ' later tests take a new window
        End Try
    End Sub

    Private Shared Iterator Function Fields(c As Control) As IEnumerable(Of CustomField)
        For Each x As Control In c.Controls
            If TypeOf x Is CustomField Then Yield x
            For Each y In Fields(x) : Yield y : Next
        Next
    End Function

End Class

' A record's form converted to HTML, the page that its Print button has frmNote make
' (report -600, GenerateSurveyReport over CustomForm.GetHTMLFieldsSequenced and mdlHTML).
Public Class PrintFormTests

    <Fact>
    Sub PrintedFormHoldsItsFieldsWithTheirValues()
        NewDatabaseLoggedIn()
        ClientTests.ImportDefaultForm("A50456")
        gEditMode = 0
        gClientID = 0
        Dim f As frmCustomForm = ClientTests.ShowNewRecordForm(1, "tclientdetails")
        ClientTests.Field(f, "First Name").SetValue("Ann")
        ClientTests.Field(f, "Last Name").SetValue("Lee")

        ' As PrintForm sets frmNote, shown without its dialog.
        Forms.frmNote = Nothing
        Forms.frmNote.FormType = 1
        Forms.frmNote.ReportID = -600
        Forms.frmNote.Show()
        Forms.frmNote.Close()
        Forms.frmCustomForm = Nothing ' a record window left open makes a later form's save ask for its name

        Assert.Matches("<b>First Name</b>.*?>Ann</td>", gExcelReport)
        Assert.Matches("<b>Last Name</b>.*?>Lee</td>", gExcelReport)
    End Sub

End Class

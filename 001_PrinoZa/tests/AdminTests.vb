' A service form designed after a form import that found no form on the site.
Public Class AdminTests

    <Fact>
    Sub NewServiceAfterAFailedImportIsAClientServiceUnderItsOwnID()
        NewDatabaseLoggedIn()
        Dim Site As String = gMainSite
        gMainSite = "" ' no site answers
        mdlImportExport.ImportForm("", "A00000")
        gMainSite = Site

        ' Design > Services > New, after the client details form was shown.
        Forms.frmCustomForm.CustomContainer1.CustomForm1.IDCode = "tclientdetails"
        Dim cf As CustomForm = DesignTests.OpenNewServiceForm()
        Forms.frmCustomForm.txtServiceName.Text = "Home Visit"
        Forms.frmCustomForm.chkClient.Checked = True
        Assert.True(cf.Save())
        Forms.frmCustomForm.Hide()
        gEditMode = 0

        Assert.Equal("-1", CStr(cf.LoadFieldKey(-1, 62076, "glbFTClient")))
        Assert.Equal(CStr(cf.LoadFieldKey(-1, 1299, "glbIDCode")), cf.IDCode)
    End Sub

End Class

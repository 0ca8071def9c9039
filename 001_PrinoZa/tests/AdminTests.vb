' Job 8: a service form designed after a form import that found no form on the site.
Public Class AdminTests

    <Fact>
    Sub NewServiceAfterAFailedImportIsAClientServiceUnderItsOwnID()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
        Dim Site As String = gMainSite
        gMainSite = "" ' no site answers
        mdlImportExport.ImportForm("", "A00000")
        gMainSite = Site

        ' Design > Services > New, after the client details form was shown.
        gEditMode = 1
        Dim cf As CustomForm = Forms.frmCustomForm.CustomContainer1.CustomForm1
        cf.IDCode = "tclientdetails"
        cf.FormType = 2
        cf.FullResetFields()
        cf.nReadFromCacheList = False
        cf.InitTempForm()
        Assert.False(LoadFromDatabase(2, "Service", cf, "", ""))
        cf.FormName = "Service"
        cf.FormLoad = False
        Forms.frmCustomForm.Show()
        cf.LoadForm()
        Forms.frmCustomForm.txtServiceName.Text = "Home Visit"
        Forms.frmCustomForm.chkClient.Checked = True
        Assert.True(cf.Save())
        Forms.frmCustomForm.Hide()
        gEditMode = 0

        Assert.Equal("-1", CStr(cf.LoadFieldKey(-1, 62076, "glbFTClient")))
        Assert.Equal(CStr(cf.LoadFieldKey(-1, 1299, "glbIDCode")), cf.IDCode)
    End Sub

End Class

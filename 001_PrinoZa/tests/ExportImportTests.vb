' A service form saved in design mode goes to the vendor-site stand-in (SaveToDatabase's
' export, the zip of info.txt, service.txt, client.txt and resource.txt), and Design > Import on
' another database brings it back.
Public Class ExportImportTests

    <Fact>
    Sub ExportedServiceFormImportsWithItsFields()
        Dim Site As Process = Nothing, MainSite As String = gMainSite
        Try
            gMainSite = SyncTests.StartSite(Site)
            Dim cf As CustomForm = DesignTests.NewServiceForm()
            Dim Field As CustomField = DesignTests.AddField(cf, "Visit Reason")
            DesignTests.PressButton(Field, Field.txtEdit.Right + 5)
            Forms.frmCustomForm.txtServiceName.Text = "Home Visit"
            Assert.True(cf.Save())
            Forms.frmCustomForm.Hide()
            gEditMode = 0

            NewDatabaseLoggedIn()
            Dim Import As frmImportForm = Forms.frmImportForm
            Import.Show()
            Import.lstCategories.SelectedItem = "Organisation"
            Import.chkServiceModules.SetItemChecked(Import.chkServiceModules.Items.IndexOf("Home Visit"), True)
            Import.btnImport.PerformClick()
            Dim Again As New CustomForm
            Assert.True(LoadFromDatabase(2, "", Again, "", "Home Visit"))
            Assert.Equal("Visit Reason", Again.LoadFieldKey(0, 23645, "LabelName"))
            Assert.True(ColumnNameExists(Again.IDCode, Again.LoadFieldKey(0, 65172, "FieldName")))
        Finally
            If Site IsNot Nothing Then Site.Kill()
            gMainSite = MainSite
        End Try
    End Sub

End Class

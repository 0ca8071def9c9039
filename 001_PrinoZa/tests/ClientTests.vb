' Jobs 4 to 7: the client record with its client details form, search, service records and their
' history, case notes. The forms come from the vendor-site stand-in's catalogue of default forms.
Public Class ClientTests

    ''' <summary>Installs a default form of the stand-in's catalogue as ImportForm does with its zip.</summary>
    Private Shared Sub ImportDefaultForm(FormID As String)
        Dim Folder As String = Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "VendorSite", "forms", FormID)
        Dim Info As String = File.ReadAllText(Path.Combine(Folder, "info.txt"))
        Dim FileName As String = IIf(Val(InputGetFromString(Info, "FormType")) = 1, "client.txt", "service.txt")
        Dim cf As New CustomForm
        cf.InitTempForm()
        gDownloadSave = 1
        LoadFromDatabase(Val(InputGetFromString(Info, "FormType")), InputGetFromString(Info, "IDCode"), cf, File.ReadAllText(Path.Combine(Folder, FileName)).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf), "")
        SaveToDatabase(cf, True)
        gDownloadSave = 0
    End Sub

    Private Shared Sub NewDatabaseWithForms()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
        ImportDefaultForm("A50456")
        ImportDefaultForm("B47618")
    End Sub

    <Fact>
    Sub Probe()
        NewDatabaseWithForms()
        gEditMode = 0
        ShowSearchForm(1, "tclientdetails", 0, 0)
        Application.DoEvents()
        Console.WriteLine("== first show filter=" & Forms.frmFind.CustomContainer1.CustomForm1.ClientFilterID & " combo=" & Forms.frmFind.cmbSearchOptions.Text & " contvis=" & Forms.frmFind.CustomContainer1.Visible)
        Walk(Forms.frmFind)
        Forms.frmFind.cmbSearchOptions.SelectedIndex = -1
        Forms.frmFind.cmbSearchOptions.Text = "Client Details"
        Application.DoEvents()
        Console.WriteLine("== after select filter=" & Forms.frmFind.CustomContainer1.CustomForm1.ClientFilterID)
        Walk(Forms.frmFind)
        Forms.frmFind.Hide()
        ShowSearchForm(1, "tclientdetails", 0, 0)
        Application.DoEvents()
        Console.WriteLine("== second show filter=" & Forms.frmFind.CustomContainer1.CustomForm1.ClientFilterID)
        Walk(Forms.frmFind)
        Forms.frmFind.Hide()
    End Sub

    Private Shared Sub Walk(c As Control)
        For Each x As Control In c.Controls
            If TypeOf x Is CustomField AndAlso CType(x, CustomField).Label1.Text <> "" Then
                Dim cf As CustomField = x
                Console.WriteLine(cf.Label1.Text & " type=" & cf.Type & " id=" & cf.ID & " visible=" & cf.Visible & " items=" & cf.cmbEdit.Items.Count & " style=" & cf.cmbEdit.DropDownStyle.ToString & " cmbvis=" & cf.cmbEdit.Visible & " lblvis=" & cf.Label1.Visible & " bounds=" & cf.Bounds.ToString)
            Else
                Walk(x)
            End If
        Next
    End Sub

End Class

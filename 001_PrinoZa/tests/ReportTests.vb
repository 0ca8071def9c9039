' The global reports, the user log, the DSS data exchange file and the OASIS file,
' built by the program's own code from a database that holds a client and a service record.
Public Class ReportTests

    Const ClientID As Long = 30001, CaseID As Long = 40001, GroupID As Long = 50001

    ''' <summary>Installs a default form of the vendor-site stand-in's catalogue as ImportForm does.</summary>
    Friend Shared Sub ImportDefaultForm(FormID As String, FileName As String)
        Dim Folder As String = Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "VendorSite", "forms", FormID)
        Dim Info As String = File.ReadAllText(Path.Combine(Folder, "info.txt"))
        Dim cf As New CustomForm
        cf.InitTempForm()
        gDownloadSave = 1
        LoadFromDatabase(Val(InputGetFromString(Info, "FormType")), InputGetFromString(Info, "IDCode"), cf, File.ReadAllText(Path.Combine(Folder, FileName)).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf), "")
        SaveToDatabase(cf, True)
        gDownloadSave = 0
    End Sub

    ''' <summary>Writes one row from column and value pairs; a column marked "*" is encrypted as the forms
    ''' keep their text, one marked "#" as tgservice keeps its form code.</summary>
    Friend Shared Sub AddRow(Table As String, ID As Long, ParamArray Fields() As String)
        InputClear(Table)
        For i As Integer = 0 To Fields.Length - 1 Step 2
            InputAdd(Fields(i + 1), Fields(i).TrimStart("*"c, "#"c), InStr("*#", Fields(i)(0)))
        Next
        InputUpdate(ID, True)
    End Sub

    ''' <summary>
    ''' The default Client Details and Emergency Relief forms, and client Bruno Clarke with one
    ''' Emergency Relief record of today (50.00, a food parcel, no reason for assistance ticked) in the DSS activity of Emergency Relief (7), service type 2,
    ''' saved in the rows the service form writes.
    ''' </summary>
    Friend Shared Sub NewDatabaseWithClientAndService()
        NewDatabaseLoggedIn()
        ImportDefaultForm("A50456", "client.txt")
        ImportDefaultForm("B47618", "service.txt")
        Dim Now As String = DateTimeNow(), Emp As String = CStr(gEmployeeID)
        AddRow("tclientdetails", ClientID, "*f_c4f58ac347409", "Bruno", "*f_c4f58b67f8629", "Clarke", "f_c4f58c79dc989", "1980-03-04",
               "*f_c4f782901bf10", "Male", "*f_c4f58fb876629", "5 Low Rd", "*f_c4f590e37f1e9", "Hobart", "*f_c4f591d3057a9", "TAS",
               "*f_c4f591195a3a9", "7000", "f_c4f58e80c8589", "1.00", "date", Now, "emp_id", Emp, "client_type", "1")
        AddRow("tlink_client", 0, "group_id", GroupID, "client_id", ClientID)
        AddRow("tgservice", CaseID, "date", Now, "emp_id", Emp, "client_id", ClientID, "#form_idcode", "cid_c4f8151a57020",
               "*description", "Food parcel", "outqty", "1.00", "debit", "50.00", "shared_id", GroupID, "dss_outlet_activity", "7",
               "ref_source", "SELF")
        AddRow("cid_c4f8151a57020", 0, "date", Now, "emp_id", Emp, "client_id", ClientID, "group_id", CaseID, "case_id", CaseID,
               "session_id", "1000001", "shared_id", GroupID, "dss_outlet_activity", "7", "dss_service", "2",
               "f_c4f7f54882000", "50.00", "f_c4f7f1e2555a0", "1.00", "*f_c4f7f9a0b1c20", "Food parcel")
        ' Client Cara Doyle, whose only record, in the same activity and service, is of the day before.
        Dim Before As String = Format(Today.AddDays(-1), "yyyy-MM-dd") & " 12:00:00"
        AddRow("tclientdetails", ClientID + 1, "*f_c4f58ac347409", "Cara", "*f_c4f58b67f8629", "Doyle", "f_c4f58c79dc989", "1975-06-07",
               "*f_c4f782901bf10", "Female", "*f_c4f58fb876629", "9 Hill St", "*f_c4f590e37f1e9", "Hobart", "*f_c4f591d3057a9", "TAS",
               "*f_c4f591195a3a9", "7000", "f_c4f58e80c8589", "1.00", "date", Before, "emp_id", Emp, "client_type", "1")
        AddRow("tgservice", CaseID + 1, "date", Before, "emp_id", Emp, "client_id", ClientID + 1, "#form_idcode", "cid_c4f8151a57020",
               "*description", "Food parcel", "debit", "50.00", "shared_id", "0", "dss_outlet_activity", "7", "ref_source", "SELF")
        AddRow("cid_c4f8151a57020", 2, "date", Before, "emp_id", Emp, "client_id", ClientID + 1, "group_id", CaseID + 1, "case_id", CaseID + 1,
               "session_id", "1000002", "shared_id", "0", "dss_outlet_activity", "7", "dss_service", "2", "f_c4f7f54882000", "50.00")
        GetOrganisationActivitData()
        gReportStartDate = Format(Today, "yyyy-MM-dd")
        gReportEndDate = gReportStartDate & " 23:59:59"
    End Sub

    <Fact>
    Sub ServiceClientDataReportHoldsTheClientsRow()
        NewDatabaseWithClientAndService()
        ResetReport()
        GenerateClientServiceData(New WebBrowser, "cid_c4f8151a57020", True, 0)
        Assert.Contains("Total Clients:" & vbTab & vbTab & "1", gExcelReport)
        Assert.Contains(">" & ClientID & "</td><td align=""Left"">Bruno</td><td align=""Left"">Clarke</td><td align=""Left"">1980-03-04</td>", gExcelReport)
    End Sub

    ''' <summary>Clients Summary from yesterday: Bruno and Cara are both new, in the header and in the Address check box's table,
    ''' and both are counted in their age bracket (the form's glbAgeBrackets).</summary>
    <Fact>
    Sub ClientSummaryCountsTwoNewClientsInItsTables()
        NewDatabaseWithClientAndService()
        ResetReport()
        gReportStartDate = Format(Today.AddDays(-1), "yyyy-MM-dd")
        GenerateAutoReportClient(New WebBrowser)
        Assert.Contains("New clients accessing services in the reporting period:" & vbTab & vbTab & "2</p>", gExcelReport)
        Dim Address As String = gExcelReport.Substring(gExcelReport.IndexOf("<b>Address</b>"))
        Assert.Contains("<th align=""Left"">Total</th><th align=""Left"">2</th><th align=""Left"">2</th>", Address)
        Dim Age As String = gExcelReport.Substring(gExcelReport.IndexOf("<b>Age</b>"))
        Assert.Contains("<td align=""Left"">40 to 64</td><td align=""Left"">2</td><td align=""Left"">2</td>", Age) ' born 1980 and 1975
    End Sub

    ''' <summary>Custom Report from yesterday with Report Filters and its Custom Filter ticked, and Define Filter
    ''' answered with OK and nothing filled in: Emergency Relief still counts both clients.</summary>
    <Fact>
    Sub CustomReportWithAnEmptyFilterListsTheRecords()
        NewDatabaseWithClientAndService()
        ResetReport()
        Forms.frmNote.ReportID = -101
        Forms.frmNote.Service = "tclientdetails"
        Dim Answer As New Timer With {.Interval = 200}
        AddHandler Answer.Tick, Sub() If Forms.frmReportFilter.Visible Then Forms.frmReportFilter.btnOK.PerformClick()
        Answer.Start()
        With Forms.frmReportGenSettings
            .ServiceName = "tclientdetails"
            .Show()
            .StartDate.Value = Today.AddDays(-1)
            .chkEndDate.Checked = True
            .EndDate.Value = Today
            .chkFilter.Checked = True
            .chkCustom.Checked = True
            .btnDefineFilter.PerformClick()
            .btnOK.PerformClick()
        End With
        Answer.Dispose()
        Dim lvCustom As New ListView, Html As String = ""
        GenerateAutoReportStats(New WebBrowser, "cid_c4f8151a57020", lvCustom)
        BuildTable(lvCustom, Html, True)
        Assert.Contains("[Total Clients]</th><th align=""Left"">2</th>", Html)
    End Sub

    <Fact>
    Sub StatisticsCountOneCaseForAClientWithOneRecord()
        NewDatabaseWithClientAndService()
        ResetReport()
        GenerateAutoReportStats(New WebBrowser, "cid_c4f8151a57020")
        Dim Repeats As String = gExcelReport.Substring(gExcelReport.IndexOf("Case Repeats"))
        Assert.StartsWith("<tr><td align=""Left"">1</td><td align=""Left"">1</td><td align=""Left"">1</td></tr>", Repeats.Substring(Repeats.IndexOf("<tr><td")))
    End Sub

    ''' <summary>A client typed into the installed client details form and saved, and an Emergency Relief
    ''' session of the given day typed in for that client, as Add Client and the client's service form do.</summary>
    Shared Function TypeClientWithSession(FirstName As String, LastName As String, Day As Date) As Long
        gEditMode = 0
        gClientID = 0
        gCopyClient = -1
        gCreatedFromFind = True
        Dim f As frmCustomForm = ClientTests.ShowNewRecordForm(1, "tclientdetails")
        ClientTests.Field(f, "First Name").SetValue(FirstName)
        ClientTests.Field(f, "Last Name").SetValue(LastName)
        ClientTests.Field(f, "Date of Birth").SetValue("1980-03-04")
        ClientTests.Field(f, "Gender").SetValue("Female")
        ClientTests.Field(f, "Street").SetValue("5 Low Rd")
        ClientTests.Field(f, "Suburb").SetValue("Hobart")
        ClientTests.Field(f, "State").SetValue("TAS")
        ClientTests.Field(f, "Postcode").SetValue("7000")
        f.btnSave.PerformClick()
        Assert.False(f.Visible)
        f = ClientTests.ShowNewRecordForm(2, "cid_c4f8151a57020")
        f.CustomContainer1.CustomForm1.CustomFieldDate.SetValue(Format(Day, "yyyy-MM-dd"))
        ClientTests.Field(f, "Resource").SetValue("Food Parcel")
        ClientTests.Field(f, "Amount").SetValue("50")
        f.btnSave.PerformClick()
        Assert.False(f.Visible)
        Return gClientID
    End Function

    <Fact>
    Sub DexFileOfClientsTypedInHoldsTheirSessionsAndValidates()
        NewDatabaseLoggedIn()
        ImportDefaultForm("A50456", "client.txt")
        ImportDefaultForm("B47618", "service.txt")
        For Each Name As String In {"DEXReferenceData.xml", "OrganisationData.xml", "DEXFileUpload.xsd"}
            File.Copy(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "data", Name), Path.Combine(gLocalPath, Name))
        Next
        gDEXReferenceData.Load(Path.Combine(gLocalPath, "DEXReferenceData.xml"))
        gActivityData.Load(Path.Combine(gLocalPath, "OrganisationData.xml"))
        GetActivitData()
        ' What Setup Outlet Activity/Organisation Data stores for the chosen file and the one office.
        ExeQuery("Create Table If Not Exists toutletactivity (id INTEGER PRIMARY KEY AUTOINCREMENT,date NUMERIC,mod_date NUMERIC,outlet_activity_data,prefix)")
        InputClear("toutletactivity")
        InputAdd("[FILEPATH]" & Path.Combine(gLocalPath, "OrganisationData.xml"), "outlet_activity_data", 1, True)
        InputUpdate()
        AddRow("toutlet", 1, "#name", "Main Office", "#dss_outlet_name", "Outlet 1")
        SetSetting("Outlet", "Main Office")
        GetOrganisationActivitData()
        ' The office's activities are what a service record may choose from.
        Dim Activities As New ComboBox
        OutletActivitiesDropDown(Activities)
        Assert.Contains("Financial Crisis and Material Aid - Emergency Relief", Activities.Items.Cast(Of String))
        ' The resource that the sessions give, matched with its DSS service type in the resource editor
        ' (its table made as the program's start makes it).
        InitDefaultTable(LoadResource("Resources"))
        Dim r As frmCustomForm = ClientTests.ShowNewRecordForm(3, "Resources", 1)
        r.btnAdd.PerformClick()
        ClientTests.Field(r, "Resource Name").SetValue("Food Parcel")
        ClientTests.Field(r, "Services").SetValue("ALL_SERVICES")
        r.CustomContainer1.CustomForm1.CF_ServiceType.SetValue("Material aid")
        r.btnAdd.PerformClick()
        r.btnCancel.PerformClick()
        Dim First As Long = TypeClientWithSession("Alice", "Brown", Today)
        Dim Second As Long = TypeClientWithSession("Bob", "Green", Today)
        Dim Before As Long = TypeClientWithSession("Cara", "Doyle", Today.AddDays(-1))
        gReportStartDate = Format(Today, "yyyy-MM-dd")
        gReportEndDate = gReportStartDate & " 23:59:59"
        Dim Dex As String = Path.Combine(gLocalPath, "dex.xml")
        With Forms.frmDSS_ReportSettings
            .Show()
            .txtPath.Text = Dex
            .btnOK.PerformClick()
        End With
        GenerateXML_DSS_Data(New WebBrowser)
        Assert.Equal("", LoadValidatedXmlDocument(Dex, Path.Combine(gLocalPath, "DEXFileUpload.xsd")))
        Dim Xml As String = Replace(Replace(Replace(File.ReadAllText(Dex), vbCr, ""), vbLf, ""), " ", "")
        For Each ID As Long In {First, Second}
            Assert.Contains("<Client><ClientId>" & ID & "</ClientId>", Xml)
            Assert.Contains("<CaseClient><ClientId>" & ID & "</ClientId>", Xml)
        Next
        ' Both sessions, with the service type of their resource.
        Assert.Equal(2, UBound(Split(Xml, "<ServiceTypeId>2</ServiceTypeId>")))
        Assert.DoesNotContain("<ClientId>" & Before & "</ClientId>", Xml)
    End Sub

    <Fact>
    Sub ImportDexDataAddsTheClientsOfTheDexPage()
        NewDatabaseLoggedIn()
        ImportDefaultForm("A50456", "client.txt")
        ' A client's details as the DEX website shows them, in the marks that LoadDexHtmlFile looks for.
        Dim Page As String = Path.Combine(gLocalPath, "dex.html")
        Dim Fields As String = ""
        For Each Pair As String In Split("Nameprovidedisapseudonym=No|Estimateddateofbirth=No|ResidentialAddress=5 Low Rd Hobart TAS 7000|Countryofbirth=Australia|" &
                "Mainlanguagespokenathome=English|IstheclientofAboriginalorTorresStraitIslanderorigin=Neither|Intellectuallearning=No|Psychiatric=Yes|Sensoryspeech=No|Physicaldiverse=No", "|")
            Fields &= "<SPAN id=""lbl" & Split(Pair, "=")(0) & """ aria-describedby=""lbl" & Split(Pair, "=")(0) & """ class=""labelmulti"">" & Split(Pair, "=")(1) & "</SPAN>" & vbCrLf
        Next
        File.WriteAllText(Page, "<html><body><SPAN class=""h"">Name</SPAN><A href=""#c"">alice BROWN</A>" & vbCrLf &
            "<H4 class=""h4-heading"">Client ID</H4><SPAN id=""lblClientID"" class=""labelmulti"">1078</SPAN>" & vbCrLf &
            "<H4 class=""h4-heading"">Date of Birth</H4><SPAN id=""lblDateofBirth"" class=""labelmulti"">1980-03-04</SPAN>" & vbCrLf &
            "<H4 class=""h4-heading"">Gender</H4><SPAN id=""lblGender"" class=""labelmulti"">Female</SPAN>" & vbCrLf &
            "<H4 class=""h4-heading"">Created</H4><SPAN id=""lblCreated"" class=""labelmulti"">2024-05-06</SPAN>" & vbCrLf & Fields & "</body></html>")
        Forms.frmMain.LoadDexHtmlFile(Page)
        Assert.True(InputSelectID("tclientdetails", 1078, 0, 0))
        Assert.Equal("Alice", InputGet("f_c4f58ac347409", 1))
        Assert.Equal("Brown", InputGet("f_c4f58b67f8629", 1))
        Assert.Equal("1980-03-04", InputGet("f_c4f58c79dc989"))
        Assert.Equal("5 Low Rd", InputGet("f_c4f58fb876629", 1))
        Assert.Equal("Hobart", InputGet("f_c4f590e37f1e9", 1))
        Assert.Equal("Australia", InputGet("f_fe94518c0a1d9", 1))
        Assert.Equal("1.00", InputGet("f_caf751c54a8b6"))
        Assert.Equal("1.00", InputGet("f_fec55eeba70a8"))
        InputCloseSelect()
    End Sub

    ''' <summary>A client file through Match Fields, Given and Family paired with First Name and Last Name,
    ''' whose row ends in a comma and so holds one value more than the header.</summary>
    <Fact>
    Sub MatchFieldsImportsARowWithMoreValuesThanTheHeader()
        NewDatabaseLoggedIn()
        ImportDefaultForm("A50456", "client.txt")
        Dim Csv As String = Path.Combine(gLocalPath, "clients.csv")
        File.WriteAllText(Csv, "Given,Family" & vbCrLf & "Dana,Ellis," & vbCrLf)
        With Forms.frmMatchFields
            .FileName = Csv
            .FileType = ".CVS"
            .Show()
            For Each Pair As String() In {({"Given", "First Name"}), ({"Family", "Last Name"})}
                .cmbFromField.SelectedItem = Pair(0)
                .cmbToFields.SelectedItem = "[Client Details] " & Pair(1)
                .btnAdd.PerformClick()
            Next
            .btnImport.PerformClick()
        End With
        SelQuery("SELECT * FROM tclientdetails", 0, 0, True)
        Assert.True(CBool(slsGetRow(0)))
        Assert.Equal("Dana", InputGet("f_c4f58ac347409", 1))
        Assert.Equal("Ellis", InputGet("f_c4f58b67f8629", 1))
        InputCloseSelect()
    End Sub

    <Fact>
    Sub OasisFileHoldsTheClientsRecord()
        NewDatabaseWithClientAndService()
        File.Copy(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "data", "Conversion.csv"), Path.Combine(gLocalPath, "Conversion.csv"))
        ImportDefaultForm("A67048", "service.txt")
        Dim Csv As String = Path.Combine(gLocalPath, "ccmds.csv")
        With Forms.frmOASIS
            .Show()
            .txtID.Text = "12345"
            .txtPath.Text = Csv
            .btnOK.PerformClick()
        End With
        ' Two hours of Domestic Assistance on the first day of the quarter chosen.
        AddRow("cid_1193ef367d37c1", 0, "date", gReportStartDate, "client_id", ClientID, "group_id", CaseID, "*f_1193ecb22809d2", "Domestic Assistance", "f_1193edb3001d00", "120")
        ' And one of Cara Doyle on the day before that quarter, which the file leaves out.
        AddRow("cid_1193ef367d37c1", 2, "date", Format(CDate(gReportStartDate).AddDays(-1), "yyyy-MM-dd"), "client_id", ClientID + 1, "group_id", CaseID + 1, "*f_1193ecb22809d2", "Domestic Assistance", "f_1193edb3001d00", "60")
        GenerateOASIS(New WebBrowser)
        Dim Lines() As String = File.ReadAllLines(Csv)
        Assert.StartsWith("STARTHEADER2,12345," & gOASIS_report_period & ",1,1,1,ENDHEADER2", Lines(0))
        Assert.StartsWith("STARTCLIENT2,LAKRU,04/03/1980,2,1,1101,1201,4,6,HOBART,7000,", Lines(1))
        ' The quarter before, generated next, holds Cara Doyle alone.
        gReportEndDate = Format(CDate(gReportStartDate).AddDays(-1), "yyyy-MM-dd") & " 23:59:59"
        gReportStartDate = Format(CDate(gReportStartDate).AddMonths(-3), "yyyy-MM-dd")
        GenerateOASIS(New WebBrowser)
        Dim Previous As String = File.ReadAllText(Csv)
        Assert.Contains(",1,ENDHEADER2", Previous)
        Assert.DoesNotContain("LAKRU", Previous)
    End Sub

    <Fact>
    Sub UserLogListsALoggedAction()
        NewDatabaseLoggedIn()
        gLogIsOn = 1
        WriteLog("MODIFY", "Organisation Details")
        Forms.frmLog.Show()
        Assert.Equal("Organisation Details", Forms.frmLog.lvLog.Items(0).SubItems(3).Text)
        GenerateLog(New WebBrowser)
        Assert.Contains("<td align=""Left"">MODIFY</td><td align=""Left"">Organisation Details</td>", gExcelReport)
        Forms.frmLog.Close()
    End Sub

End Class

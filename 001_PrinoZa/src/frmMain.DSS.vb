' Handles the main form's DEX/DSS menu actions, reporting dialogs, sync timers and a few related
' controls. The three checkboxes act as a one-of-three choice, saved to the current employee's
' mainbar column as 1, 2, 3, or 0 when none is set. Importing an OutletActivityData.xml or
' OrganisationData.xml file checks the file and saves its path in toutletactivity. It then pairs
' local outlets with the file's outlet names, either directly or through frmMatchOutletNames, and
' reloads gDSSOutletName for the current outlet. Generating the DSS report requires that import
' first, fills unset outlet-activity values, then runs DSSReport, while LoadDexHtmlFile reads
' client details from a saved HTML page and inserts clients not yet stored.
Imports System.IO
Imports System.Linq
Imports PrinoZa.mdlConvert
Imports PrinoZa.mdlDatabase
Imports PrinoZa.mdlDSS_Patch2015
Imports PrinoZa.mdlGlobal

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checking a box clears the other two, which fires their own handlers; each of those finds
    ''' this box still checked, so it writes nothing. For example, checking A while C is set runs
    ''' C's handler with A already True, both of its updates are skipped, and A then stores 1.
    ''' </summary>
    Private Sub chkA_CheckedChanged(sender As Object, e As EventArgs) Handles chkA.CheckedChanged
        If chkA.Checked Then
            chkB.Checked = False
            chkC.Checked = False
            ExeQuery("UPDATE temployee SET mainbar='" & "1" & "' WHERE id='" & JStrL(gEmployeeID) & "'")
        End If
        ' This check also runs when the box is being unchecked, so clearing the last checked box
        ' stores 0.
        If chkA.Checked = False And chkB.Checked = False And chkC.Checked = False Then
            ExeQuery("UPDATE temployee SET mainbar='" & "0" & "' WHERE id='" & JStrL(gEmployeeID) & "'")
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as chkA_CheckedChanged, storing 2 for this box.
    ''' </summary>
    Private Sub chkB_CheckedChanged(sender As Object, e As EventArgs) Handles chkB.CheckedChanged
        If chkB.Checked Then
            chkA.Checked = False
            chkC.Checked = False
            ExeQuery("UPDATE temployee SET mainbar='" & "2" & "' WHERE id='" & JStrL(gEmployeeID) & "'")
        End If
        If chkA.Checked = False And chkB.Checked = False And chkC.Checked = False Then
            ExeQuery("UPDATE temployee SET mainbar='" & "0" & "' WHERE id='" & JStrL(gEmployeeID) & "'")
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as chkA_CheckedChanged, storing 3 for this box.
    ''' </summary>
    Private Sub chkC_CheckedChanged(sender As Object, e As EventArgs) Handles chkC.CheckedChanged
        If chkC.Checked Then
            chkB.Checked = False
            chkA.Checked = False
            ExeQuery("UPDATE temployee SET mainbar='" & "3" & "' WHERE id='" & JStrL(gEmployeeID) & "'")
        End If
        If chkA.Checked = False And chkB.Checked = False And chkC.Checked = False Then
            ExeQuery("UPDATE temployee SET mainbar='" & "0" & "' WHERE id='" & JStrL(gEmployeeID) & "'")
        End If
    End Sub

    Private Sub DSSDataExchangeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DSSDataExchangeToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Runs the report gate, resets report state and hides windows before the OASIS dialog; the
    ''' note form opens only if that dialog leaves OK set.
    ''' </summary>
    Sub OASISReport()

        ' A False result stops here, before any report state is reset or windows hidden.
        If AllowGlobalReport() = False Then Exit Sub

        ResetReport()
        gEditMode = 0

        HideAllWindows()

        ' OK is cleared first because the dialog is a shared default instance, so a True left from
        ' an earlier run would otherwise open the note form without a new confirmation.
        frmOASIS.OK = False
        frmOASIS.ShowDialog()

        If frmOASIS.OK Then
            frmNote.FormType = 1
            frmNote.CaseNoteID = 0
            frmNote.ReportID = -295
            frmNote.Service = "OASIS"
            frmNote.ShowDialog(Me)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same sequence as OASISReport, but it uses frmDSS_ReportSettings and passes ReportID -195
    ''' with Service "DSS" to the note form.
    ''' </summary>
    Sub DSSReport()

        If AllowGlobalReport() = False Then Exit Sub

        ResetReport()
        gEditMode = 0

        HideAllWindows()

        frmDSS_ReportSettings.OK = False
        frmDSS_ReportSettings.ShowDialog()

        If frmDSS_ReportSettings.OK Then
            frmNote.FormType = 1
            frmNote.CaseNoteID = 0
            frmNote.ReportID = -195
            frmNote.Service = "DSS"
            frmNote.ShowDialog(Me)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick the activity XML and saves its path in toutletactivity. It then pairs
    ''' outlets with the names read from the file and refreshes gDSSOutletName.
    ''' </summary>
    Private Sub ImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportToolStripMenuItem.Click


        Dim i As Integer
        Dim i2 As Long
        Dim RecID(0 To 2) As Long
        Dim FirstSetup As Boolean = True
        Dim AddExtra As Boolean = False
        ' Cleared at the start, so the list stays empty if any later prompt or check ends the
        ' import early.
        gDSSOutletName.Clear()

        ' The menu text serves as the already-imported flag and is set at the end of a successful
        ' run. No to the update prompt leads to the alternative-account prompt, where No cancels
        ' and Yes sets AddExtra. Yes to the update prompt continues as a plain update with
        ' AddExtra False.
        If ImportToolStripMenuItem.Text = "Update OutletActivtyData.xml or OrganisationData.xml" Then
            If MsgBox("OutletActivityData.xml has been setup. Are you sure you want to update OutletActivityData.xml?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                If MsgBox("Do you want to add an alternative DEX account?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                Else
                    AddExtra = True
                End If
            End If
        End If

        MsgBox("Please Select OutletActivityData.xml or OrganisationData.xml File")

        ' The table and both outlet name columns are created when absent, so the writes below also
        ' work on a database that lacks them.
        ExeQuery("Create Table If Not Exists toutletactivity (id INTEGER PRIMARY KEY AUTOINCREMENT,date NUMERIC,mod_date NUMERIC,outlet_activity_data,prefix)")
        If ColumnNameExists("toutlet", "dss_outlet_name") = False Then
            ExeQuery("ALTER TABLE toutlet ADD dss_outlet_name")
        End If

        If ColumnNameExists("toutlet", "dss_outlet_name2") = False Then
            ExeQuery("ALTER TABLE toutlet ADD dss_outlet_name2")
        End If


        Dim filepath = ""
        Dim i3 As String = "", i4 As String = ""
        Dim objDialog As New OpenFileDialog()
        objDialog.FilterIndex = 2
        objDialog.RestoreDirectory = True
        If objDialog.ShowDialog(Me) = DialogResult.OK Then
            filepath = objDialog.FileName
            ' GetFileInfo fills i3 and i4 from the path; i4 is tested below as the extension.
            GetFileInfo(filepath, i3, i4)

            ' Upper-casing makes the test case-insensitive, so ".xml" and ".XML" both pass.
            If UCase(i4) <> ".XML" Then
                MsgBox("Setup Failed! Wrong File Type.")
                Exit Sub
            End If

            Dim result As String = ReadFileString(filepath)

            ' Plain text check before parsing: a file whose text has no OutletActivities anywhere
            ' is rejected before it is loaded as XML.
            If result.IndexOf("OutletActivities") = -1 Then
                MsgBox("ERROR Occurred! You Have Selected the wrong XML File.")
                Exit Sub
            End If

            gOutletActivityData.Load(filepath)

            Dim nodes As System.Xml.XmlNodeList
            ' The outlet layout is tried first. An empty result falls back to the organisation
            ' path, which is relative and so is evaluated from the document node.
            nodes = gOutletActivityData.SelectNodes("/OutletActivities/OutletActivity")

            If nodes.Count = 0 Then
                nodes = gOutletActivityData.SelectNodes("Organisation/OrganisationActivities/OrganisationActivity")
            End If

            'count activities with Service Types 
            Dim totActivities As Integer = 0
            ' Only ServiceType entries are counted, and totActivities is never changed. A total of
            ' zero opens the help page and stops before the file path is saved.
            Dim totServices As Long = 0
            For Each node As System.Xml.XmlNode In nodes
                Dim nodes2 As System.Xml.XmlNodeList = node.SelectNodes("ServiceTypes/ServiceType")
                For Each node2 As System.Xml.XmlNode In nodes2
                    totServices = totServices + 1
                Next
            Next

            If totServices = 0 Then
                MsgBox("ERROR Occurred! Your File Does NOT contain any Outlet Activities. Read the following instructions carefully!")
                LaunchWebsite("dss_update_report.html")
                Exit Sub
            End If

            ' Existing ids are collected with i starting at 0 and moving to 1 after the first row.
            ' The first id lands in RecID(0) and every later row's id goes to RecID(1), each
            ' overwriting the last. FirstSetup becomes False once any row exists.
            SelQuery("SELECT * FROM toutletactivity")
            While slsGetRow(0)


                RecID(i) = Val(InputGet("id", 0))
                FirstSetup = False
                If i = 0 Then i = i + 1

            End While

            ' Every write carries mod_date and the path prefixed with [FILEPATH]; date is added
            ' only on the first-setup and alternative-account paths.
            InputClear("toutletactivity")
            InputAdd(DateTimeNow, "mod_date", 0)
            InputAdd("[FILEPATH]" & filepath, "outlet_activity_data", 1, True)
            If FirstSetup = True Then
                'insert
                InputAdd(DateTimeNow, "date", 0)
                ' With no existing rows, RecID(0) is still 0 here.
                InputUpdate(RecID(0))
            Else
                ' For an alternative account the second stored id is used; if only one row exists,
                ' RecID(1) is still 0, the same value first setup passes.
                If AddExtra Then
                    InputAdd(DateTimeNow, "date", 0)
                    InputUpdate(RecID(1))
                Else
                    'update
                    InputUpdate(RecID(0))
                End If

            End If

            GetOrganisationActivitData()
            AddFieldsIfRequired()

            ' Counts local outlets; i2 ends holding the id of the last row read, which is the
            ' outlet updated when exactly one exists.
            Dim TotalOutlets = 0

            SelQuery("SELECT * FROM toutlet")
            While slsGetRow(0)
                i2 = Val(InputGet("id", 0))
                TotalOutlets = TotalOutlets + 1

            End While
            InputCloseSelect()

            ' Exactly one name from the file and one local outlet are paired without asking. Any
            ' other mix, such as two names for one outlet, opens frmMatchOutletNames with AddExtra
            ' and the last outlet id.
            If g_oulet_name_list.Count = 1 And TotalOutlets = 1 Then

                InputClear("toutlet")
                InputAdd(g_oulet_name_list(0), "dss_outlet_name", 2)
                ' i2 is 0 only if the single outlet's id read as 0 through Val, and then nothing
                ' is written.
                If i2 <> 0 Then
                    InputUpdate(i2)
                Else
                    MsgBox("Error ID=0")
                End If

            Else

                frmMatchOutletNames.AddExtra = AddExtra
                frmMatchOutletNames.ID2 = i2

                frmMatchOutletNames.ShowDialog()

            End If

            ' The current outlet is matched by gOutletName encrypted with mode 2, the same mode
            ' used to read its DSS names back. The first name is added even if blank; the second
            ' is added only when non-empty, so the list ends with one or two entries.
            SelQuery("SELECT * FROM toutlet WHERE name='" & InputEncrypt(gOutletName, 2) & "'")

            If slsGetRow(0) Then

                gDSSOutletName.Add(InputGet("dss_outlet_name", 2))

                Dim dss_outlet_name2 = InputGet("dss_outlet_name2", 2)
                If dss_outlet_name2.Length > 0 Then
                    gDSSOutletName.Add(dss_outlet_name2)
                End If

            End If
            InputCloseSelect()

            ' This text makes the next click take the update prompts at the top.
            ImportToolStripMenuItem.Text = "Update OutletActivtyData.xml or OrganisationData.xml"

        End If



    End Sub

    ''' <summary>
    ''' The report needs a row in toutletactivity left by an import. Users with gAccessLevel above 1
    ''' are told to log in as administrator; others, or any user when the table is missing, are told
    ''' to do the setup.
    ''' </summary>
    Private Sub GenerateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GenerateToolStripMenuItem.Click

        If CheckTableExsists("toutletactivity") = True Then
            If GetTotal("toutletactivity") = 0 Then
                If gAccessLevel > 1 Then
                    MsgBox("Please login as administrator and click on Setup OutletActivityData.xml or OrganisationData.xml")
                Else
                    MsgBox("You must first Setup OutletActivityData.xml or OrganisationData.xml")
                End If

                Exit Sub
            End If

        Else

            MsgBox("You must first Setup OutletActivityData.xml or OrganisationData.xml")
            Exit Sub

        End If

        ' The wait message covers the data preparation and is removed before DSSReport opens its
        ' dialogs, so it never sits over them.
        ShowWaitMessage("Please wait...", True)

        ''get resource list 
        LoadResourceList()
        UpdateEmergencyReliefServiceType()

        ' Empty or NULL dss_outlet_activity values become 7 in each form table and in tgservice
        ' rows whose form_idcode is that table name encrypted with mode 2. The second pair also
        ' treats '0' as unset.
        ExeQuery("UPDATE cid_c55b06c5c83e6 SET dss_outlet_activity='7' WHERE dss_outlet_activity='' OR dss_outlet_activity IS NULL ")
        ExeQuery("UPDATE tgservice SET dss_outlet_activity='7' WHERE (dss_outlet_activity='' OR dss_outlet_activity IS NULL) AND form_idcode='" & InputEncrypt("cid_c55b06c5c83e6", 2) & "'")

        ExeQuery("UPDATE cid_c4f8151a57020 SET dss_outlet_activity='7' WHERE dss_outlet_activity='' OR  dss_outlet_activity='0' OR dss_outlet_activity IS NULL ")
        ExeQuery("UPDATE tgservice SET dss_outlet_activity='7' WHERE (dss_outlet_activity='' OR  dss_outlet_activity='0' OR dss_outlet_activity IS NULL) AND form_idcode='" & InputEncrypt("cid_c4f8151a57020", 2) & "'")

        CheckValidDSS_SessionRecords()

        ShowWaitMessage("", False)

        DSSReport()


    End Sub

    Private Sub DSSDataExchangeWebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DSSDataExchangeWebsiteToolStripMenuItem.Click
        On Error Resume Next
        ' The microsoft-edge: scheme opens the site in Edge whatever the default browser is; where
        ' nothing opens it, as under Mono, the start fails and is passed over, as LaunchHelp's is.
        Process.Start("microsoft-edge:https://dex.dss.gov.au/")
    End Sub

    Private Sub picContactType_Click(sender As Object, e As EventArgs) Handles picContactType.Click

    End Sub

    Private Sub GenerateCCMDSFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GenerateCCMDSFileToolStripMenuItem.Click

        OASISReport()

    End Sub

    ''' <summary>
    ''' Disabled first so each enabling gives a single reload, and another tick cannot start while
    ''' the reload runs.
    ''' </summary>
    Private Sub TimerCloneUpdate_Tick(sender As Object, e As EventArgs) Handles TimerCloneUpdate.Tick
        TimerCloneUpdate.Enabled = False
        ClickTableViewReloadFromClone()
    End Sub

    ''' <summary>
    ''' Scans for each &gt;Name&lt;/SPAN&gt; marker and reads that client's fields in a fixed order,
    ''' each search starting where the previous field ended, so the fields must appear in that order
    ''' within a client's block. Every value is the text between the next quote-and-bracket and the
    ''' following closing tag. Collected clients are then inserted only if their id is new.
    ''' </summary>
    Sub LoadDexHtmlFile(nPath As String)

        Dim ClientDEXDetails As New List(Of ClientDexImport)
        Dim FileData As String = loadTextFile(nPath)
        ' With no marker anywhere the loop never runs, the list stays empty, and nothing is
        ' inserted.
        Dim StartLocation = FileData.ToLower.IndexOf(">Name</SPAN>".ToLower)
        Dim EndLocation As Integer
        While (StartLocation >= 0)

            ' Adding 2 skips the quote and bracket, landing on the first character of the link
            ' text.
            StartLocation = FileData.ToLower.IndexOf("""" & ">", CInt(StartLocation)) + 2
            Dim NewClientDEX As New ClientDexImport
            EndLocation = FileData.ToLower.IndexOf("</A>".ToLower, CInt(StartLocation))

            ' For markup ending in "Jane Doe</A>", Fullname is "Jane Doe".
            Dim Fullname = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

            ' The name is split at its last space. "A B C" gives FirstName "A B" and LastName "C".
            ' A name with no space goes whole into FirstName and leaves LastName empty.
            NewClientDEX.FirstName = If(Fullname.LastIndexOf(" ") = -1, Fullname, Fullname.Substring(0, Fullname.LastIndexOf(" ")))
            NewClientDEX.LastName = If(Fullname.LastIndexOf(" ") = -1, "", Fullname.Substring(Fullname.LastIndexOf(" ") + 1))

            Dim Search As Boolean = False

            ' Entries whose first name is Name or whose last name is hidden are not collected; the
            ' scan moves on from the name's position.
            If NewClientDEX.FirstName = "Name" Or NewClientDEX.LastName = "hidden" Then
                Search = True
            End If

            If Search = False Then


                '<H4 class="h4-heading">Client ID</H4>
                '<SPAN id="lblClientID" aria - label="Client ID" class="labelmulti" style="display:block;">1078</SPAN>

                StartLocation = FileData.ToLower.IndexOf("""" & ">", FileData.ToLower.IndexOf("Client ID</H4>".ToLower, CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.ClientID = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                StartLocation = FileData.ToLower.IndexOf("""" & ">", FileData.ToLower.IndexOf("Date of Birth</H4>".ToLower, CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.DateOfBirth = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                StartLocation = FileData.IndexOf("""" & ">", FileData.ToLower.IndexOf("Gender</H4>".ToLower, CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.Gender = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                StartLocation = FileData.IndexOf("""" & ">", FileData.ToLower.IndexOf("Created</H4>".ToLower, CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.DateCreated = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Name can be provided as a pseudonym.</H3>
                '<SPAN id="lblNameprovidedisapseudonym" aria - label="Name provided is a pseudonym" class="labelmulti" style="display:block;">
                '</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblNameprovidedisapseudonym", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.IsPseudonym = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Estimated month/year of birth.</H3>
                '<SPAN id="lblEstimatedmonth/yearofbirth" aria-describedby="lblEstimated month/year of birth" class="labelmulti" style="display:block;">
                '</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblEstimateddateofbirth", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.EstimatedDateOfBirth = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Residential address</H3>
                '<SPAN id="lblResidentialAddress" aria-describedby="lblResidential Address" class="labelmulti" style="display:block;"></SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblResidentialAddress", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                ' The address is split from the right at spaces, last word as postcode, then
                ' state, then suburb, and the rest as street. "1 High St Town NSW 2000" gives
                ' Postcode 2000, State NSW, Suburb Town and StreetAddress "1 High St"; a two-word
                ' suburb keeps only its last word here.
                Dim Address = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))
                Dim CommaLoc = Address.LastIndexOf(" ")
                NewClientDEX.Postcode = Address.Substring(CInt(CommaLoc) + 1)
                ' When no space was found, CommaLoc is -1, so the postcode took the whole string
                ' (-1 + 1 = 0); Math.Max keeps the length at 0, leaving Address empty instead of
                ' failing.
                Address = Address.Substring(0, Math.Max(CommaLoc, 0)).Trim
                CommaLoc = Address.LastIndexOf(" ")
                NewClientDEX.State = Address.Substring(CInt(CommaLoc) + 1)
                Address = Address.Substring(0, Math.Max(CommaLoc, 0)).Trim
                CommaLoc = Address.LastIndexOf(" ")

                ' A single remaining word becomes the suburb, and StreetAddress keeps its default.
                If CommaLoc = -1 Then
                    NewClientDEX.Suburb = Trim(Address)
                Else
                    NewClientDEX.Suburb = Address.Substring(CInt(CommaLoc) + 1)
                    NewClientDEX.StreetAddress = Address.Substring(0, CommaLoc)
                End If

                '<H3 class="h4-heading">Country of birth</H3>
                '<SPAN id="lblCountryofbirth" aria- describedby="lblCountry of birth" class="labelmulti" style="display: block;">Australia</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblCountryofbirth", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.Countryofbirth = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Main language spoken at home</H3>
                '<SPAN id="lblMainlanguagespokenathome" aria- describedby="lblMain language spoken at home" class="labelmulti" style="display: block;">English</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblMainlanguagespokenathome", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.LanguageAtHome = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Is the client of Aboriginal or Torres Straits Islander origin?</H3>
                '<SPAN id="lblIstheclientofAboriginalorTorresStraitIslanderorigin" aria - describedby="lblIs the client of Aboriginal or Torres Straits Islander origin?" class="labelmulti"
                'style="display: block;">Yes, Aboriginal Australian origin.</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblIstheclientofAboriginalorTorresStraitIslanderorigin", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.Heritage = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Intellectual learning</H3>
                '<SPAN id="lblIntellectuallearning" aria-describedby="lblIntellectual learning" class="labelmulti" style="display:block;">false</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblIntellectuallearning", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.Intellectuallearning = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Psychiatric</H3>
                '<SPAN id="lblPsychiatric" aria-describedby="lblPsychiatric" class="labelmulti" style="display:block;">false</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblPsychiatric", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.Psychiatric = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Sensory/speech</H3>
                '<SPAN id="lblSensoryspeech" aria-describedby="lblSensory/speech" class="labelmulti" style="display:block;">false</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblSensoryspeech", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.Sensoryspeech = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))

                '<H3 class="h4-heading">Physical/diverse</H3>
                '<SPAN id="lblPhysicaldiverse" aria-describedby="lblPhysical/diverse" class="labelmulti" style="display:block;">false</SPAN>

                StartLocation = FileData.IndexOf("""" & ">", FileData.IndexOf("aria-describedby=""lblPhysicaldiverse", CInt(StartLocation))) + 2
                EndLocation = FileData.ToLower.IndexOf("</SPAN>".ToLower, CInt(StartLocation))
                NewClientDEX.Physicaldiverse = FileData.Substring(CInt(StartLocation), CInt(EndLocation - StartLocation))


                ClientDEXDetails.Add(NewClientDEX)

            End If
            ' The next search starts after the last field read, or after the name for a skipped
            ' entry, so each client block is read once.
            StartLocation = FileData.ToLower.IndexOf(">Name</SPAN>".ToLower, CInt(StartLocation))
        End While

        ' Client id 1 is never imported, and an id already in tclientdetails is left alone, so
        ' rerunning on the same page adds only new clients. Ids go through Val and CLng, so "1078"
        ' is checked as 1078.
        For Each item In ClientDEXDetails

            If Val(item.ClientID) <> 1 And GetTotal("tclientdetails WHERE id='" & CLng(Val(item.ClientID)) & "'") = 0 Then

                InputClear("tclientdetails")
                ' The record's date and mod_date both take the DEX creation date, while employee,
                ' outlet, client type and data source are fixed at 1.
                InputAdd(item.GetDateCreated, "date", 0)
                InputAdd(item.GetDateCreated, "mod_date", 0)
                InputAdd("1", "emp_id", 0)
                InputAdd("1", "outlet_id", 0)
                InputAdd("1", "client_type", 0)
                InputAdd("1", "data_source", 0)

                InputAdd(GetAddressKey(item.GetStreetAddress), "sad", 1)


                InputAdd(item.GetFirstName, "f_c4f58ac347409", 1)
                InputAdd(item.GetLastName, "f_c4f58b67f8629", 1)
                InputAdd(item.GetDOB, "f_c4f58c79dc989", 0)
                InputAdd(item.GetGender, "f_c4f782901bf10", 1) 'lblGender
                InputAdd("1.00", "f_c4f58e80c8589", 0) 'lblEnglishLang

                InputAdd(item.GetStreetAddress, "f_c4f58fb876629", 1)
                InputAdd(item.GetSuburb, "f_c4f590e37f1e9", 1) 'lblSuburb
                InputAdd(item.GetPostcode, "f_c4f591195a3a9", 1) 'lblPostcodeOfSuburbOrTown
                InputAdd(item.GetState, "f_c4f591d3057a9", 1) 'lblState
                InputAdd(item.GetAboriginalStatus, "f_c54567555b640", 1) 'lblClientOriginStatus
                InputAdd(item.GetLanguageAtHome, "f_c5456d54c35b0", 1) 'lblLanguageAtHome
                InputAdd(item.GetCountryOfBirth, "f_fe94518c0a1d9", 1) 'lblCountryofbirth

                InputAdd(item.GetEstimatedDateOfBirth, "f_fe945056fe432", 0)
                InputAdd(item.GetIsPseudonym, "f_fe944f46b1af7", 0)
                InputAdd(item.IsDisability, "f_caf751c54a8b6", 0)

                InputAdd(item.GetIntellectuallearning, "f_fec55ef6929c7", 0)
                InputAdd(item.GetPsychiatric, "f_fec55eeba70a8", 0)
                InputAdd(item.GetSensoryspeech, "f_fec55edd7fc97", 0)
                InputAdd(item.GetPhysicaldiverse, "f_fec55ec5b1b04", 0)

                ' The DEX ClientID is passed as the record id, the same id the existence check
                ' above used.
                InputUpdate(item.ClientID, True)

            End If


        Next

    End Sub

    Private Sub btnDEXData_Click(sender As Object, e As EventArgs) Handles btnDEXData.Click
    End Sub

    ''' <summary>
    ''' Only the ASCII range is tested, so accented capitals return False.
    ''' </summary>
    Function IsUpperCase(inputChar As Char) As Boolean
        Return inputChar >= "A"c AndAlso inputChar <= "Z"c
    End Function

    ''' <summary>
    ''' Only the ASCII range is tested, so accented lower-case letters return False.
    ''' </summary>
    Function IsLowerCase(inputChar As Char) As Boolean
        Return inputChar >= "a"c AndAlso inputChar <= "z"c
    End Function

    ''' <summary>
    ''' Stopped while SendSyncFile runs so a slow sync cannot overlap the next tick. The first tick
    ''' uses the designer's interval, and every later tick comes 600000 ms (10 minutes) apart.
    ''' </summary>
    Private Sub TimerWebSync_Tick(sender As Object, e As EventArgs) Handles TimerWebSync.Tick

        TimerWebSync.Enabled = False

        TimerWebSync.Interval = 600000 '10min
        SendSyncFile()

        TimerWebSync.Enabled = True

    End Sub

    Private Sub lblStatus_Click(sender As Object, e As EventArgs) Handles lblStatus.Click

    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
    End Sub

    Private Sub ServicePermissionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServicePermissionsToolStripMenuItem.Click
        frmLimitAccess.Mode = 1
        frmLimitAccess.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Works only in web mode. Alt, Ctrl or Shift held alone while clicking picks a 180, 90 or 30
    ''' day window, and its start time is passed to TableExchange as yyyy-MM-dd HH:mm:ss.
    ''' ModifierKeys must equal the single key, so a combination such as Ctrl+Shift matches no
    ''' branch and does nothing.
    ''' </summary>
    Private Sub lblMode_Click(sender As Object, e As EventArgs) Handles lblMode.Click
        If gWebMode = 1 Then
            If ModifierKeys = Keys.Alt Then

                If MsgBox("Do you wish to sync table (6 Months)? Do not perform this action more than once!", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim iDate As Date = Date.Now.AddDays(-180)
                    TableExchange(Format(iDate, "yyyy-MM-dd HH:mm:ss"))
                End If

            ElseIf ModifierKeys = Keys.Control Then

                If MsgBox("Do you wish to sync table (3 Months)? Do not perform this action more than once!", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim iDate As Date = Date.Now.AddDays(-90)
                    TableExchange(Format(iDate, "yyyy-MM-dd HH:mm:ss"))
                End If

            ElseIf ModifierKeys = Keys.Shift Then

                If MsgBox("Do you wish to sync table (1 Months)? Do not perform this action more than once!", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim iDate As Date = Date.Now.AddDays(-30)
                    TableExchange(Format(iDate, "yyyy-MM-dd HH:mm:ss"))
                End If


            End If

        End If

    End Sub

    Private Sub UpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateToolStripMenuItem.Click


    End Sub

End Class

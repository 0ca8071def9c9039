' A client added through the client details form and found again by the search
' window; a service record in the client's history; a case note saved and loaded back. The forms
' are the vendor-site stand-in's default forms, installed as ImportForm installs its download.
Public Class ClientTests

    ''' <summary>
    ''' Installs one form folder from the forms directory five levels above the test output. It
    ''' loads info.txt and the form's data into a temporary CustomForm, then saves that form into
    ''' the open database.
    ''' </summary>
    Friend Shared Sub ImportDefaultForm(FormID As String)
        Dim Folder As String = Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "VendorSite", "forms", FormID)
        Dim Info As String = File.ReadAllText(Path.Combine(Folder, "info.txt"))
        ' Val returns 0 when the key is missing, so any FormType other than 1 reads service.txt.
        Dim FormType As Integer = Val(InputGetFromString(Info, "FormType"))
        Dim Data As String = File.ReadAllText(Path.Combine(Folder, IIf(FormType = 1, "client.txt", "service.txt")))
        Dim cf As New CustomForm
        cf.InitTempForm()
        ' The flag is set to 1 only while the load and save run, and reset to 0 straight after.
        gDownloadSave = 1
        ' CRLF is turned to LF first so the second replace cannot double a carriage return. For
        ' example, "a\r\nb\nc" becomes "a\nb\nc" and then "a\r\nb\r\nc".
        LoadFromDatabase(FormType, InputGetFromString(Info, "IDCode"), cf, Data.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf), "")
        SaveToDatabase(cf, True)
        gDownloadSave = 0
    End Sub

    ''' <summary>
    ''' Searches depth first through c.Controls, recursing into every child, including a CustomField
    ''' that did not match. It returns the first field with that caption and a non-negative ID, or
    ''' Nothing; a caller that then calls SetValue fails with NullReferenceException.
    ''' </summary>
    Friend Shared Function Field(c As Control, Label As String) As CustomField
        For Each x As Control In c.Controls
            If TypeOf x Is CustomField AndAlso CType(x, CustomField).Label1.Text = Label AndAlso CType(x, CustomField).ID >= 0 Then Return x
            Dim f As CustomField = Field(x, Label)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>A form of the database shown empty for a new record (or with the service record
    ''' GroupID), in a new window, as each ShowDialog of the program's makes the window's handle anew.</summary>
    Friend Shared Function ShowNewRecordForm(FormType As Integer, IDCode As String, Optional GroupID As Long = 0) As frmCustomForm
        ' Clearing the default instance makes the next read build a fresh window, so no field
        ' value from an earlier test carries over.
        Forms.frmCustomForm = Nothing
        Dim f As frmCustomForm = Forms.frmCustomForm
        f.CustomContainer1.CustomForm1.GroupID = GroupID
        ' ID 0 marks a new record. GroupID is set before LoadFromDatabase so the load sees it.
        f.CustomContainer1.CustomForm1.ID = 0
        Assert.True(LoadFromDatabase(FormType, IDCode, f.CustomContainer1.CustomForm1, "", ""))
        ' FormLoad and FormType are set after the load and before Show.
        f.CustomContainer1.CustomForm1.FormLoad = True
        f.CustomContainer1.CustomForm1.FormType = FormType
        f.Show()
        Return f
    End Function

    ''' <summary>A new database with the default forms, and a client typed into the client details
    ''' form and saved, as Add Client does (the form shown without its dialog).</summary>
    Friend Shared Function NewClient(FirstName As String, LastName As String, Optional InNewDatabase As Boolean = True) As Long
        ' With InNewDatabase False, the client is added to the database already open, and the two
        ' default forms are not imported again.
        If InNewDatabase Then
            NewDatabaseLoggedIn()
            ImportDefaultForm("A50456")
            ImportDefaultForm("B47618")
        End If
        gEditMode = 0
        ' gClientID is zeroed so that the value returned afterwards can only be the one the save
        ' wrote.
        gClientID = 0
        gCopyFromSearch = True
        gCopyClient = -1
        gCreatedFromFind = True
        Dim f As frmCustomForm = ShowNewRecordForm(1, "tclientdetails")
        Field(f, "First Name").SetValue(FirstName)
        Field(f, "Last Name").SetValue(LastName)
        Field(f, "Gender").SetValue("Female")
        f.btnSave.PerformClick()
        ' The window hides itself when the save succeeds, so a still-visible window means the save
        ' was refused.
        Assert.False(f.Visible)
        Return gClientID
    End Function

    <Fact>
    Sub ClientAddedThroughDetailsFormIsFoundBySearch()
        Dim ID As Long = NewClient("Jane", "Citizen")
        ' frmFind is given an MDI parent, which needs an MDI container form to be shown first.
        Dim host As New Form With {.IsMdiContainer = True}
        host.Show()
        Forms.frmFind.MdiParent = host
        ShowSearchForm(1, "tclientdetails", 0, 0)
        Field(Forms.frmFind, "Last Name").SetValue("Citizen")
        Forms.frmFind.btnFind.PerformClick()
        ' Single fails if the search returns no row or more than one.
        Dim Found = Forms.frmFind.lvResults.Items.Cast(Of ListViewItem).Single()
        ' Columns are looked up by header text, so these asserts do not depend on the column
        ' order.
        Dim Columns = Forms.frmFind.lvResults.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToList()
        Assert.Equal(JStrL(ID), Found.Text)
        Assert.Equal("Jane", Found.SubItems(Columns.IndexOf("First Name")).Text)
        Assert.Equal("Female", Found.SubItems(Columns.IndexOf("Gender")).Text)
        Forms.frmFind.Hide()
        host.Dispose()
    End Sub

    <Fact>
    Sub ServiceRecordSavedForClientShowsInHistory()
        NewClient("Ann", "Lee")
        Dim f As frmCustomForm = ShowNewRecordForm(2, "cid_c4f8151a57020")
        Field(f, "Amount").SetValue("50")
        f.txtDescription.Text = "Food Parcel"
        f.btnSave.PerformClick()
        Forms.frmClient.UpdateHistory()
        Dim Row = Forms.frmClient.lvHistory.Items.Cast(Of ListViewItem).Single()
        Assert.Equal("Emergency Relief", Row.SubItems(1).Text)
        Assert.Equal("Food Parcel", Row.SubItems(2).Text)
        ' Val lets a shown amount such as "50.00" compare equal to 50.
        Assert.Equal(50.0, Val(Row.SubItems(7).Text))
    End Sub

    <Fact>
    Sub CaseNoteSavedIsLoadedBack()
        NewClient("Bob", "Ray")
        Dim n As frmNote = Forms.frmNote
        n.FormType = frmNote.FormTypeEnum.CaseNote
        n.CaseNoteID = 0
        n.Show()
        n.cmbNoteTitle.Text = "Home visit"
        n.rtbNote.Text = "The client received the parcel."
        n.btnSave.PerformClick()
        ' slsGetRow returns non-zero when a row is read. InputGet reads from that current row, and
        ' InputCloseSelect ends the query.
        SelQuery("SELECT id FROM tcasenote WHERE client_id='" & JStrL(gClientID) & "'")
        Assert.True(CBool(slsGetRow()))
        Dim NoteID As Long = Val(InputGet("id"))
        InputCloseSelect()
        n = Forms.frmNote
        n.FormType = frmNote.FormTypeEnum.CaseNote
        ' A CaseNoteID other than 0 makes the note window load that saved note instead of starting
        ' empty.
        n.CaseNoteID = NoteID
        n.Show()
        Assert.Equal("Home visit", n.cmbNoteTitle.Text)
        Assert.Equal("The client received the parcel.", n.rtbNote.Text)
        n.Close()
    End Sub

    ''' <summary>ShowCustomForm, as the program opens every record and form in its one record window,
    ''' with Work done in the shown window; Work ends the dialog.</summary>
    Private Shared Sub InRecordWindow(FormType As Integer, IDCode As String, ID As Long, Work As Action(Of frmCustomForm))
        ' ShowCustomForm returns only when the window closes, so Work is queued on a timer started
        ' beforehand. The tick runs on the message loop about 100 ms later. Stop is called first
        ' so the tick runs once, and Finally hides the window so the dialog ends even when an
        ' assert inside Work throws.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Try
                                   Work(Forms.frmCustomForm)
                               Finally
                                   Forms.frmCustomForm.Hide()
                               End Try
                           End Sub
        t.Start()
        ShowCustomForm(FormType, IDCode, ID)
    End Sub

    <Fact>
    Sub NewRecordStartsWithoutTheEarlierRecordsDropDownValue()
        NewClient("Ann", "Lee")
        Forms.frmCustomForm = Nothing ' a window that only ShowCustomForm shows from here on
        Dim Values As New List(Of String)
        For Each Name In {"Cy", "Bob"}
            InRecordWindow(1, "tclientdetails", 0, Sub(f)
                                                       ' Cy's Gender is shown as a list that is not fixed (as another form's Outcome at its place).
                                                       If Name = "Cy" Then Field(f, "Gender").SetComboReadOnly(False) : Field(f, "Gender").SetValue("Female")
                                                       Values.Add(Field(f, "Gender").GetValue())
                                                       Field(f, "First Name").SetValue(Name)
                                                       Field(f, "Last Name").SetValue("Ng")
                                                       f.btnSave.PerformClick()
                                                   End Sub)
        Next
        InRecordWindow(1, "tclientdetails", gClientID, Sub(f) Values.Add(Field(f, "First Name").GetValue() & Field(f, "Gender").GetValue()))
        ' Cy's record shows "Female" after it is set. Bob's new record must start with "" rather
        ' than Cy's value. Reopening gClientID, which is Bob as the last client saved, gives "Bob"
        ' & "" = "Bob".
        Assert.Equal({"Female", "", "Bob"}, Values)
    End Sub

    <Fact>
    Sub CheckListTakesOnlyTheItemsOfTheValueSet()
        Dim f As New CustomField With {.Type = "Check List M"}
        f.CheckedListBox1.Items.AddRange({"Red", "Blue"})
        f.SetValue("Red|")
        f.SetValue("Blue|")
        ' SetValue replaces the ticked items rather than adding to them: after "Red|" and then
        ' "Blue|", only Blue is ticked. GetValue joins the ticked items, each followed by "|".
        Assert.Equal("Blue|", f.GetValue())
    End Sub

    <Fact>
    Sub NewServiceFormAndItsRecordCarryNothingOfTheEarlierForm()
        NewClient("Ann", "Lee")
        Forms.frmCustomForm = Nothing
        ImportDefaultForm("A67048")
        InRecordWindow(2, "cid_1193ef367d37c1", 0, Sub(f)
                                                       Field(f, "Service").SetValue("Personal Care")
                                                       f.btnSave.PerformClick()
                                                   End Sub)
        Dim Title As String = Nothing
        ' The "Service" code opened with gEditMode 1 gives the design window for a new service
        ' form.
        gEditMode = 1 ' Design > Services > New
        InRecordWindow(2, "Service", 0, Sub(f)
                                            Title = f.Text
                                            f.txtServiceName.Text = "Home Visit"
                                            f.btnSave.PerformClick()
                                        End Sub)
        gEditMode = 0
        ' GetIDCodeFromFN turns the name "Home Visit" into the table code of the form just
        ' designed.
        InRecordWindow(2, GetIDCodeFromFN("Home Visit"), 0, Sub(f) f.btnSave.PerformClick())
        Forms.frmClient.UpdateHistory()
        Dim Row = Forms.frmClient.lvHistory.Items.Cast(Of ListViewItem).Single(Function(r) r.SubItems(1).Text = "Home Visit")
        ' The title must be built from an empty code, and the new record's description must be
        ' empty. Either would show a leftover from the earlier Personal Care record.
        Assert.Equal({"Service - " & ConvertCodeToNumber(""), ""}, {Title, Row.SubItems(2).Text})
    End Sub

    <Fact>
    Sub ReopenedRecordShowsItsOwnSessionID()
        NewClient("Ann", "Lee")
        Forms.frmCustomForm = Nothing
        For Each Amount In {"50", "30"} ' the record window keeps the last record's session
            InRecordWindow(2, "cid_c4f8151a57020", 0, Sub(f)
                                                          Field(f, "Amount").SetValue(Amount)
                                                          f.btnSave.PerformClick()
                                                      End Sub)
        Next
        ' ORDER BY id makes the first row read the record saved with Amount 50, not the later one.
        SelQuery("SELECT group_id, session_id FROM cid_c4f8151a57020 ORDER BY id")
        Assert.True(CBool(slsGetRow()))
        Dim GroupID As Long = Val(InputGet("group_id")), SessionID As String = InputGet("session_id")
        InputCloseSelect()
        Dim Shown As String = Nothing
        InRecordWindow(2, "cid_c4f8151a57020", GroupID, Sub(f) Shown = f.CustomContainer1.CustomForm1.CustomFieldID.GetValue())
        ' JStrL(Val(...)) gives the stored session_id the same number text the field shows.
        Assert.Equal(JStrL(Val(SessionID)), Shown)
    End Sub

    <Fact>
    Sub EmptyDateStaysEmptyWhenTheRecordIsSavedAgain()
        ' A client loaded for editing with no date of birth must not save today's date.
        Dim f As New CustomField With {.Type = "Date"}
        f.SetValue("")
        Assert.Equal("", f.GetValue())
        f.SetValue("2001-02-03")
        Assert.Equal("2001-02-03", f.GetValue())
    End Sub

    <Fact>
    Sub EnteringADateFieldKeepsItsDateAndFillsAnEmptyOne()
        Dim f As New CustomField With {.Type = "Date"}
        ' OnGotFocus is protected, so it is invoked through reflection to act as entering the
        ' field without real keyboard focus.
        Dim Enter = Sub() GetType(Control).GetMethod("OnGotFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.dateEdit, {EventArgs.Empty})
        f.SetValue("2001-02-03")
        Enter()
        Assert.Equal("2001-02-03", f.GetValue())
        f.SetValue("")
        Enter()
        ' An empty date is filled with today's date in yyyy-MM-dd when the field is entered, while
        ' a set date is left as it is.
        Assert.Equal(Format(Date.Today, "yyyy-MM-dd"), f.GetValue())
    End Sub

End Class

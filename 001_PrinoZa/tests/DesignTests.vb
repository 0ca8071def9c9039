' Design mode (a new service form, its fields and drop-down list), resources with
' their adjustments and balance, and the settings dialog.
Public Class DesignTests

    ''' <summary>A new service form in design mode, as Design > Services > New opens it.</summary>
    Friend Shared Function NewServiceForm() As CustomForm
        ' Always starts from a fresh, logged-in database before opening the designer.
        NewDatabaseLoggedIn()
        Return OpenNewServiceForm()
    End Function

    ''' <summary>Design > Services > New on the open database.</summary>
    Friend Shared Function OpenNewServiceForm() As CustomForm
        ' Design mode must be on before the form loads, so that fields show their design buttons.
        gEditMode = 1
        Dim cf As CustomForm = Forms.frmCustomForm.CustomContainer1.CustomForm1
        cf.FormType = 2
        ' Clears the fields of whatever form the shared window showed before.
        cf.FullResetFields()
        cf.nReadFromCacheList = False
        cf.InitTempForm()
        ' No stored form is called "Service", so the load fails and the designer starts from an
        ' empty form. The assert checks that failure.
        Assert.False(LoadFromDatabase(2, "Service", cf, "", ""))
        cf.FormName = "Service"
        cf.FormLoad = False
        ' The window is shown before LoadForm lays out the fields.
        Forms.frmCustomForm.Show()
        cf.LoadForm()
        Return cf
    End Function

    ''' <summary>A press at X on a field's button strip, where the design buttons are drawn.</summary>
    Friend Shared Sub PressButton(Field As CustomField, X As Integer)
        ' Picks a design button by X alone, always at Y = 5 with one left click. The tests press X
        ' = 10 to add a field after this one, and 5 pixels right of txtEdit once a new field's
        ' settings are filled in.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(Field.picButtons, {New MouseEventArgs(MouseButtons.Left, 1, X, 5, 0)})
    End Sub

    ''' <summary>The add button of the last field gives a new field in edit (the last ID), labelled Label.</summary>
    Friend Shared Function AddField(cf As CustomForm, Label As String) As CustomField
        ' OfType is deferred, so the query is evaluated again after the press below and also sees
        ' the field the press added.
        Dim Fields = cf.btnDummyL.Parent.Controls.OfType(Of CustomField)
        ' If no field is marked IsLast, as on an empty form, the press goes to CustomFieldDate.
        PressButton(If(Fields.LastOrDefault(Function(c) c.IsLast), cf.CustomFieldDate), 10)
        ' A new field has the name "ButtonYes". Ordering by ID takes the newest field when several
        ' have that name.
        Dim Field As CustomField = Fields.Where(Function(c) c.Name = "ButtonYes").OrderBy(Function(c) c.ID).Last()
        Field.txtLabel.Text = Label
        Return Field
    End Function

    <Fact>
    Sub FieldAddedInDesignModeIsSavedAndLoadsAgain()
        ClientTests.NewClient("Ann", "Lee")
        Dim cf As CustomForm = OpenNewServiceForm()
        Dim Field As CustomField = AddField(cf, "Visit Reason")
        PressButton(Field, Field.txtEdit.Right + 5)
        Field = AddField(cf, "Contact By")
        Field.cmbEdit.Text = "Drop Down Menu"
        PressButton(Field, Field.txtEdit.Right + 5)
        cf.ShowListEdit(Field)
        Dim List As ListView = Forms.frmCustomForm.CustomContainer1.lvDropDown
        List.Items(List.Items.Count - 1).Selected = True ' [ADD TO LIST] adds a row "New"
        ' After the add, item 0 is renamed so that the saved list holds "Phone".
        List.Items(0).Text = "Phone"
        cf.SaveDropDownList()
        Forms.frmCustomForm.txtServiceName.Text = "Home Visit"
        Assert.True(cf.Save())
        Forms.frmCustomForm.Hide()
        gEditMode = 0

        Dim Again As New CustomForm
        Assert.True(LoadFromDatabase(2, "", Again, "", "Home Visit"))
        ' Field data is read back by key: index -1 gives form-wide values, and 0 and 1 give each
        ' field's own values.
        Assert.Equal("2", Again.LoadFieldKey(-1, 21230, "glbField_Count"))
        Assert.Equal({"Visit Reason", "Contact By"}, {Again.LoadFieldKey(0, 23645, "LabelName"), Again.LoadFieldKey(1, 23645, "LabelName")})
        Assert.Equal("Phone", Again.LoadFieldKey(1, 8918, "DL_", 0))
        For i = 0 To 1
            ' Each field must also have its column in the form's table, named by its FieldName.
            Assert.True(ColumnNameExists(Again.IDCode, Again.LoadFieldKey(i, 65172, "FieldName")))
        Next

        ' A record of the new form for the client, as frmClient opens it, then opened again from the history.
        Dim f As frmCustomForm = ClientTests.ShowNewRecordForm(2, Again.IDCode)
        ClientTests.Field(f, "Visit Reason").SetValue("Follow-up")
        ClientTests.Field(f, "Contact By").SetValue("Phone")
        f.btnSave.PerformClick()
        Forms.frmClient.UpdateHistory()
        Dim Row As ListViewItem = Forms.frmClient.lvHistory.Items.Cast(Of ListViewItem).Single()
        Assert.Equal("Home Visit", Row.SubItems(1).Text)
        ' The history row's Tag holds two parts split by ":"; the second part is the record's
        ' group ID, which reopens that record.
        f = ClientTests.ShowNewRecordForm(2, Again.IDCode, Val(CStr(Row.Tag).Split(":"c)(1)))
        Assert.Equal({"Follow-up", "Phone"}, {ClientTests.Field(f, "Visit Reason").GetValue(), ClientTests.Field(f, "Contact By").GetValue()})

        ' Design > Services > Edit in that window (ShowCustomForm's load): the drop-down stays one.
        gEditMode = 1
        Dim Design As CustomForm = f.CustomContainer1.CustomForm1
        Design.GroupID = 0
        Design.ID = 0
        ' GroupID and ID are zeroed first so that the design load reads the form and not the
        ' record.
        Assert.True(LoadFromDatabase(2, Again.IDCode, Design, "", ""))
        Design.LoadForm()
        gEditMode = 0
        f.Hide()
        Assert.Equal("Drop Down Menu", ClientTests.Field(f, "Contact By").Type)
    End Sub

    <Fact>
    Sub ClickOnFieldLabelEditsTheFieldOrFocusesItsInput()
        Dim Click As Reflection.MethodInfo = GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim cf As CustomForm = NewServiceForm()
        Dim Field As CustomField = AddField(cf, "Hours")
        PressButton(Field, Field.txtEdit.Right + 5)
        Click.Invoke(Field.Label1, {EventArgs.Empty})
        ' The state is captured before the window is hidden and design mode is turned off, so the
        ' assert below runs after that cleanup.
        Dim Edited As Boolean() = {Field.txtLabel.Visible, Field.Label1.Visible, Forms.frmCustomForm.CustomContainer1.pnlSettings.Visible}
        Forms.frmCustomForm.Hide()
        gEditMode = 0
        Assert.Equal({True, False, True}, Edited)

        ' In a client record the caption puts the focus in its field's input.
        ClientTests.ImportDefaultForm("A50456")
        Dim f As frmCustomForm = ClientTests.ShowNewRecordForm(1, "tclientdetails")
        Dim Phone As CustomField = ClientTests.Field(f, "Phone")
        Click.Invoke(Phone.Label1, {EventArgs.Empty})
        Dim Focused As Boolean = Phone.txtEdit.Focused
        f.Hide()
        Assert.True(Focused)
    End Sub

    <Fact>
    Sub DropDownListOpensUnderItsField()
        Dim cf As CustomForm = NewServiceForm()
        Dim Field As CustomField = AddField(cf, "Visit Reason")
        Field.cmbEdit.Text = "Drop Down Menu"
        PressButton(Field, Field.txtEdit.Right + 5)
        cf.ShowListEdit(Field)
        Dim List As ListView = Forms.frmCustomForm.CustomContainer1.lvDropDown
        Dim Shown As Boolean = List.Visible
        cf.SaveDropDownList()
        Forms.frmCustomForm.Hide()
        gEditMode = 0
        Assert.True(Shown)
        ' The list's top in container coordinates is the field's top in the form, plus the combo's
        ' bottom inside the field, plus the form's top. For example, 40 + 22 + 10 puts the list at
        ' 72.
        Assert.Equal(Field.Top + Field.cmbEdit.Bottom + cf.Top, List.Top)
    End Sub

    <Fact>
    Sub NewTotalFieldComputesItsFormulaInARecord()
        Dim cf As CustomForm = NewServiceForm()
        Dim Settings As CustomContainer = Forms.frmCustomForm.CustomContainer1
        ' The formula typed into frmMath, as Calculate Total opens it, and saved.
        Dim Formula As EventHandler = Sub(s, e)
                                          Forms.frmMath.txtCalcString.Text = "[Hours]*[Rate]"
                                          Forms.frmMath.btnSave.PerformClick()
                                      End Sub
        ' The handler is attached only while the three fields are added. Only Cost presses
        ' btnMath, so the formula goes to Cost alone.
        AddHandler Forms.frmMath.Shown, Formula
        For Each Label In {"Hours", "Rate", "Cost"}
            Dim Field As CustomField = AddField(cf, Label)
            ' The format is chosen before btnMath and before the press that ends the field's edit.
            Settings.cmbFormat.Text = If(Label = "Cost", "Total", "Decimal")
            If Label = "Cost" Then Settings.btnMath.PerformClick()
            PressButton(Field, Field.txtEdit.Right + 5)
        Next
        RemoveHandler Forms.frmMath.Shown, Formula
        Forms.frmCustomForm.txtServiceName.Text = "Home Visit"
        Assert.True(cf.Save())
        Forms.frmCustomForm.Hide()
        gEditMode = 0

        Dim f As frmCustomForm = ClientTests.ShowNewRecordForm(2, cf.IDCode)
        Dim Rate As CustomField = ClientTests.Field(f, "Rate")
        ClientTests.Field(f, "Hours").SetValue("2.5")
        Rate.txtEdit.Focus()
        Rate.txtEdit.Text = "40"
        ' Moving focus away from Rate lets the total be worked out: 2.5 * 40 = 100.
        ClientTests.Field(f, "Hours").txtEdit.Focus() ' Rate is left, as a Tab leaves it
        Dim Cost As String = ClientTests.Field(f, "Cost").GetValue()
        f.Hide()
        Assert.Equal(100.0, Val(Cost))
    End Sub

    <Fact>
    Sub ResourceBalanceFollowsItsAdjustments()
        NewDatabaseLoggedIn()
        ' Creates the resources table from the Resources form so that rows can be written into it.
        InitDefaultTable(LoadResource("Resources"))
        Dim Resources As New CustomForm
        Assert.True(LoadFromDatabase(3, "Resources", Resources, "", ""))
        Assert.Equal("tresources", Resources.IDCode)
        ' A resource stored under the resources form's own field names and encryption.
        Dim Values As New Dictionary(Of String, String) From {{"Resource Name", "Food Voucher"}, {"Active", "1.00"}}
        InputClear("tresources")
        InputAdd("1", "group_id", 0, False)
        For i As Integer = 0 To Val(Resources.LoadFieldKey(-1, 21230, "glbField_Count")) - 1
            Dim Label As String = Resources.LoadFieldKey(i, 23645, "LabelName")
            ' Each value goes under the column and encryption the form gives its label, so the
            ' form reads the value back as its own.
            If Values.ContainsKey(Label) Then InputAdd(Values(Label), Resources.LoadFieldKey(i, 65172, "FieldName"), Resources.IsEncryptedIndex(i), False)
        Next
        InputUpdate(0, False, 0)
        ' An adjustment of another resource, which this resource's list leaves out.
        InputClear("tadjustments")
        InputAdd("Bus Pass", "resource", 1, False)
        InputAdd("5.00", "qtyin", 0, False)
        ' This row names another resource, so it must not add to Food Voucher's quantity in.
        InputUpdate(0, False, 0)

        Dim Adjust As frmAdjustments = Forms.frmAdjustments
        Adjust.ResourceName = "Food Voucher"
        Adjust.Show()
        Adjust.btnAdd.PerformClick()
        Adjust.txtQuantity.Text = "20"
        Adjust.txtCreditDebit.Text = "500"
        ' Each btnAdd starts a new adjustment and each btnSave stores it. The first uses the
        ' defaults, quantity in and credit.
        Adjust.btnSave.PerformClick()
        Adjust.btnAdd.PerformClick()
        Adjust.cmbQuantity.Text = "Quantity Out"
        Adjust.txtQuantity.Text = "3"
        Adjust.cmbCreditDebit.Text = "Debit"
        Adjust.txtCreditDebit.Text = "75"
        Adjust.btnSave.PerformClick()
        Assert.Equal(2, Adjust.lvAdjustment.Items.Count)
        Adjust.Close()

        Dim Selector As frmSelectResource = Forms.frmSelectResource
        Selector.Show()
        Dim Row As ListViewItem = Selector.lvResources.Items(0)
        Selector.Close()
        ' 20 in less 3 out leaves 17. The Bus Pass row's 5 is not counted.
        Assert.Equal({"Food Voucher", "20", "3", "17"}, {Row.SubItems(1).Text, Row.SubItems(2).Text, Row.SubItems(3).Text, Row.SubItems(4).Text})
        ' The value is 500 credit less 75 debit, 425. Commas and a leading currency sign are
        ' stripped before Val, so "$425.00" reads as 425.
        Assert.Equal(425.0, Val(Row.SubItems(7).Text.Replace(",", "").TrimStart("¤$".ToCharArray)))
    End Sub

    <Fact>
    Sub SettingSavedBySettingsIsReadBack()
        NewDatabaseLoggedIn()
        Dim Settings As frmSettings = Forms.frmSettings
        Settings.DontLoadOtherSettings = False
        Settings.Show()
        Settings.cmbLogOut.Text = "1 Minute"
        Settings.chklog.Checked = True
        Settings.btnSave.PerformClick()
        ' The globals are overwritten after the save, so only a reload from stored settings can
        ' bring back 1 and 1.
        gAutoLogoutAfter = 10
        gLogIsOn = 0

        Settings = Forms.frmSettings
        Settings.DontLoadOtherSettings = False
        Settings.Show()
        Dim LogOut As String = Settings.cmbLogOut.Text
        ' The second save applies the values the dialog loaded, which sets the globals again.
        Settings.btnSave.PerformClick()
        Assert.Equal("1 Minute", LogOut)
        Assert.Equal(1, gAutoLogoutAfter)
        Assert.Equal(1, gLogIsOn)
    End Sub

End Class

' Jobs 8 to 10: design mode (a new service form, its fields and drop-down list), resources with
' their adjustments and balance, and the settings dialog.
Public Class DesignTests

    Friend Shared Sub NewDatabaseLoggedIn()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
    End Sub

    ''' <summary>A new service form in design mode, as Design > Services > New opens it.</summary>
    Private Shared Function NewServiceForm() As CustomForm
        NewDatabaseLoggedIn()
        Return OpenNewServiceForm()
    End Function

    ''' <summary>Design > Services > New on the open database.</summary>
    Friend Shared Function OpenNewServiceForm() As CustomForm
        gEditMode = 1
        Dim cf As CustomForm = Forms.frmCustomForm.CustomContainer1.CustomForm1
        cf.FormType = 2
        cf.FullResetFields()
        cf.nReadFromCacheList = False
        cf.InitTempForm()
        Assert.False(LoadFromDatabase(2, "Service", cf, "", ""))
        cf.FormName = "Service"
        cf.FormLoad = False
        Forms.frmCustomForm.Show()
        cf.LoadForm()
        Return cf
    End Function

    ''' <summary>A press at X on a field's button strip, where the design buttons are drawn.</summary>
    Private Shared Sub PressButton(Field As CustomField, X As Integer)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(Field.picButtons, {New MouseEventArgs(MouseButtons.Left, 1, X, 5, 0)})
    End Sub

    ''' <summary>The date field's add button gives a new field in edit, labelled Label.</summary>
    Private Shared Function AddField(cf As CustomForm, Label As String) As CustomField
        PressButton(cf.CustomFieldDate, 10)
        Dim Field As CustomField = cf.btnDummyL.Parent.Controls.OfType(Of CustomField).Single(Function(c) c.Name = "ButtonYes" AndAlso c.ID = 0)
        Field.txtLabel.Text = Label
        Return Field
    End Function

    <Fact>
    Sub FieldAddedInDesignModeIsSavedAndLoadsAgain()
        Dim cf As CustomForm = NewServiceForm()
        Dim Field As CustomField = AddField(cf, "Visit Reason")
        PressButton(Field, Field.txtEdit.Right + 5)
        Forms.frmCustomForm.txtServiceName.Text = "Home Visit"
        Assert.True(cf.Save())
        Forms.frmCustomForm.Hide()
        gEditMode = 0

        Dim Again As New CustomForm
        Assert.True(LoadFromDatabase(2, "", Again, "", "Home Visit"))
        Assert.Equal("1", Again.LoadFieldKey(-1, 21230, "glbField_Count"))
        Assert.Equal("Visit Reason", Again.LoadFieldKey(0, 23645, "LabelName"))
        Assert.True(ColumnNameExists(Again.IDCode, Again.LoadFieldKey(0, 65172, "FieldName")))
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
        Assert.Equal(Field.Top + Field.cmbEdit.Bottom + cf.Top, List.Top)
    End Sub

    <Fact>
    Sub ResourceBalanceFollowsItsAdjustments()
        NewDatabaseLoggedIn()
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
            If Values.ContainsKey(Label) Then InputAdd(Values(Label), Resources.LoadFieldKey(i, 65172, "FieldName"), Resources.IsEncryptedIndex(i), False)
        Next
        InputUpdate(0, False, 0)

        Dim Adjust As frmAdjustments = Forms.frmAdjustments
        Adjust.ResourceName = "Food Voucher"
        Adjust.Show()
        Adjust.btnAdd.PerformClick()
        Adjust.txtQuantity.Text = "20"
        Adjust.txtCreditDebit.Text = "500"
        Adjust.btnSave.PerformClick()
        Adjust.btnAdd.PerformClick()
        Adjust.cmbQuantity.Text = "Quantity Out"
        Adjust.txtQuantity.Text = "3"
        Adjust.cmbCreditDebit.Text = "Debit"
        Adjust.txtCreditDebit.Text = "75"
        Adjust.btnSave.PerformClick()
        Adjust.Close()

        Dim Selector As frmSelectResource = Forms.frmSelectResource
        Selector.Show()
        Dim Row As ListViewItem = Selector.lvResources.Items(0)
        Selector.Close()
        Assert.Equal({"Food Voucher", "20", "3", "17"}, {Row.SubItems(1).Text, Row.SubItems(2).Text, Row.SubItems(3).Text, Row.SubItems(4).Text})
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
        gAutoLogoutAfter = 10
        gLogIsOn = 0

        Settings = Forms.frmSettings
        Settings.DontLoadOtherSettings = False
        Settings.Show()
        Dim LogOut As String = Settings.cmbLogOut.Text
        Settings.btnSave.PerformClick()
        Assert.Equal("1 Minute", LogOut)
        Assert.Equal(1, gAutoLogoutAfter)
        Assert.Equal(1, gLogIsOn)
    End Sub

End Class

''' <summary>
''' Manages user accounts: creating them, viewing and editing them, activating, deactivating or
''' deleting them, and letting the logged-in user change their own password. The global
''' gEmployeeMode picks the layout in UpdateList. Load fills the access-level list from the tal
''' table and detects first-time setup when temployee is empty. Edits set nDoSave to 1 for detail
''' fields or 2 for password-panel fields; Closing and list selection read it to offer SaveUser or
''' SavePasswordChange. nID holds the temployee id being edited, where 0 means a new user, and every
''' query goes through cursor 0, which InputCloseSelect(0) frees before the next one.
''' </summary>
Public Class frmEmployee

    Private gEmployeeSelected As Long
    Private gPrevAccessLevel As Long
    Private gActive As Boolean
    ''' <summary>
    ''' Set only when temployee has no rows at load; Closing cancels only while this is set and
    ''' nDoSave is positive.
    ''' </summary>
    Private nDontAllowClose As Boolean   'Do not allow this window to close if password is not set
    ''' <summary>
    ''' 0 means nothing is pending, 1 means user details or the access level changed, and 2 means
    ''' the password-change fields changed. Closing uses the value to choose which save routine to
    ''' offer.
    ''' </summary>
    Private nDoSave As Integer
    ''' <summary>
    ''' Id of the temployee row shown in the fields. Zero makes SaveUser treat the fields as a new
    ''' user: it runs the duplicate checks, requires a password and generates an id.
    ''' </summary>
    Private nID As Long

    ''' <summary>
    ''' Lists every temployee row whose active value differs from the encrypted "-2", so rows with
    ''' that value never appear. Inactive rows get the suffix " (Deactivated)", which
    ''' lstUsers_SelectedIndexChanged strips to get the username back.
    ''' </summary>
    Sub ReloadUserList()
        On Error Resume Next
        ' The active column is compared with the InputEncrypt form of "-2" because values are read
        ' back through InputGet with the same mode.
        SelQuery("SELECT * FROM temployee WHERE active!='" & InputEncrypt("-2", 2, False) & "'", 0, 0, True)
        lstUsers.Items.Clear()
        Dim nUsername As String

        While slsGetRow(0)
            nUsername = InputGet("username", 2, False, 0)
            If GetBool(InputGet("active", 2, False, 0)) = False Then
                ' This exact suffix text is what lstUsers_SelectedIndexChanged looks for and
                ' removes by length, so both places must change together.
                lstUsers.Items.Add(nUsername & " (" & "Deactivated" & ")")
            Else
                lstUsers.Items.Add(nUsername)
            End If
Cont:
        End While
        ' Frees cursor 0 so the next SelQuery on it starts clean.
        InputCloseSelect(0)

    End Sub

    ''' <summary>
    ''' Sizes and shows the panels for the current gEmployeeMode. Later assignments to Width and
    ''' Height override earlier ones inside the same branch.
    ''' </summary>
    Private Sub UpdateList()
        On Error Resume Next
        ' Modes 0 and 1 both give the create layout. nID is zeroed so SaveUser inserts a row
        ' instead of updating the last one loaded.
        If gEmployeeMode = 1 Or gEmployeeMode = 0 Then    'ADD
            nID = 0

            txtUsername.Enabled = True
            Panel2.Visible = True
            Panel1.Visible = False
            Panel4.Visible = False

            Panel2.Top = 0
            Panel2.Left = 0

            Me.Height = Panel2.Height + 40
            Me.Text = "Create User"

            Me.Width = Panel1.Width
            ' With gEmployeeID zero, the access level is locked and the caption becomes "Create
            ' Administrator".
            If gEmployeeID = 0 Then
                cmbAccessLevel.Text = "Access Level 1"
                cmbAccessLevel.Enabled = False
                Me.Text = "Create Administrator"
            End If

            ' Puts Panel5 to the right of Panel2 and widens the form to hold both, replacing the
            ' width set from Panel1 above.
            Panel5.Left = Panel2.Width
            Me.Width = Panel5.Width + Panel2.Width
            btnCancel.Visible = True
            cmbCreate.Visible = True
            Panel2.Enabled = True
            btnCancel.Text = "Cancel"
        ElseIf gEmployeeMode = 2 Then    'Password change
            Panel4.Visible = True
            Panel1.Visible = False
            Panel2.Visible = False

            Panel4.Top = 0
            Panel4.Left = 0

            Me.Height = Panel4.Height + 40
            Me.Width = Panel4.Width
            Me.Text = "Change Password"
            btnCancel.Visible = True
            cmbCreate.Visible = True
        ElseIf gEmployeeMode = 3 Then    'VIEW

            Panel2.Visible = True
            Panel1.Visible = True
            Panel4.Visible = False
            Me.Height = Panel1.Height + 40
            Me.Width = Panel2.Width + Panel5.Width
            Me.Text = "User"
            btnCancel.Visible = False
            Panel2.Top = 0
            Panel2.Left = 0
            Panel5.Left = Panel2.Left + Panel2.Width

            Panel1.Top = Panel5.Top + Panel5.Height
            Panel1.Left = Panel5.Left
            Panel2.Enabled = False
            ReloadUserList()
            cmbAccessLevel.Enabled = False
            cmbCreate.Visible = False

            ' This final height follows Panel2 and replaces the height taken from Panel1 earlier
            ' in this branch.
            Me.Height = Panel2.Height + 40
        End If
    End Sub

    ''' <summary>
    ''' Offers to save pending changes when the form closes.
    ''' </summary>
    Private Sub frmEmployee_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        On Error Resume Next
        ' During first-run setup with unsaved input, the close starts as cancelled. Example:
        ' answering No keeps it cancelled, while answering Yes with a successful SaveUser sets
        ' e.Cancel back to False and the form closes.
        If nDontAllowClose And nDoSave > 0 Then
            e.Cancel = True
        End If

        If (nDoSave > 0) Then
            Dim retval As Integer

            retval = MsgBox("Do you want to save changes?",
            MsgBoxStyle.YesNo)

            If retval = MsgBoxResult.Yes Then
                ' SavePasswordChange sets nDoSave to 0 and closes the form itself on its normal
                ' path. Its validation exits leave nDoSave at 2, so this close is cancelled and
                ' the user can retype.
                If nDoSave = 2 Then
                    SavePasswordChange()
                    If nDoSave > 0 Then e.Cancel = True
                    Exit Sub
                ElseIf gEmployeeMode <> 2 Then
                    e.Cancel = Not SaveUser()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blanks every input on both panels and shows the password boxes again, since selecting one's
    ''' own record hides them. Clearing text can fire the TextChanged handlers that set nDoSave, so
    ''' callers set nDoSave afterwards.
    ''' </summary>
    Private Sub ResetFields()
        On Error Resume Next
        cmbTitle.Text = ""
        txtFirstName.Text = ""
        txtLastName.Text = ""
        txtDisplayName.Text = ""
        txtPosition.Text = ""
        txtEmail.Text = ""
        txtPhone.Text = ""
        txtMobile.Text = ""
        txtUsername.Text = ""
        txtPassword.Text = ""
        txtCPassword.Text = ""
        txtPassword.Visible = True
        txtCPassword.Visible = True
        Label4.Visible = True
        Label5.Visible = True

        txtOldPassword.Text = ""
        txtNPassword.Text = ""
        txtCPassword2.Text = ""
    End Sub

    ''' <summary>
    ''' Builds the access-level list, decides whether this is first-time setup, then lays out the
    ''' form for gEmployeeMode.
    ''' </summary>
    Private Sub frmEmployee_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        nID = 0
        nDoSave = 0
        cmbTitle.Items.Clear()
        cmbTitle.Items.Add("Mr")
        cmbTitle.Items.Add("Miss")
        cmbTitle.Items.Add("Mrs")
        cmbTitle.Items.Add("Ms")

        ResetFields()
        txtDescription.Text = ""
        txtDescription.ReadOnly = True
        cmbAccessLevel.Enabled = True
        cmbAccessLevel.Items.Clear()
        ' "None" and "Administrator" are fixed entries ahead of the active tal names. SaveUser
        ' maps "Administrator" to level 1 and rejects "None" unless a tal row has that name.
        cmbAccessLevel.Items.Add("None")
        cmbAccessLevel.Items.Add("Administrator")       'Control through UI check
        SelQuery("SELECT * FROM tal", 0, 0, True)
        While slsGetRow(0)
            If GetBool(InputGet("active", 2, False, 0)) = True Then
                cmbAccessLevel.Items.Add(InputGet("name", 2, False, 0))
            End If
        End While
        ' An empty temployee table means no account exists yet. The first account is forced to
        ' Administrator, the form refuses to close, and nDoSave is 1 so Closing prompts to save.
        If GetTotal("temployee", 0, 0, True) = 0 Then   'Default set up
            cmbAccessLevel.Text = "Administrator"
            cmbAccessLevel.Enabled = False
            nDontAllowClose = True
            nDoSave = 1
        Else
            nDoSave = 0
            ' Only the first administrator's window may refuse to close; this one is reused after it.
            nDontAllowClose = False

            cmbAccessLevel.Enabled = True
            cmbAccessLevel.Text = "None"
        End If
        InputCloseSelect(0)

        ' DropDownList limits the choice to the listed levels, so SaveUser's name lookup can only
        ' see those texts.
        cmbAccessLevel.AutoCompleteMode = AutoCompleteMode.Append
        cmbAccessLevel.DropDownStyle = ComboBoxStyle.DropDownList
        cmbAccessLevel.AutoCompleteSource = AutoCompleteSource.ListItems

        gEmployeeSelected = 0
        ' Runs after the access-level list is ready; in view mode this also fills lstUsers.
        UpdateList()

        ' The password panel always shows the logged-in username from gUsername, not a name the
        ' user typed.
        txtNUsername.Text = gUsername

        ' When gTestInit is set in create mode, the fields are prefilled with sample values so a
        ' save passes validation.
        If gTestInit = True And gEmployeeMode = 1 Then
            cmbTitle.Text = "Mr"
            txtFirstName.Text = "John"
            txtLastName.Text = "Smith"
            txtDisplayName.Text = "J.Smith"
            txtPosition.Text = "Doctor"
            txtEmail.Text = "Email"
            txtPhone.Text = "Phone"
            txtMobile.Text = "Mobile"
            txtUsername.Text = "test"
            txtPassword.Text = "123456"
            txtCPassword.Text = "123456"
        End If
    End Sub
    ''' <summary>
    ''' Checks the form, then inserts or updates the temployee row. A new user also gets a personal
    ''' tcalendar row. Returns True only when the write path finishes; it returns False on a failed
    ''' check or a runtime error, and callers then keep the form open.
    ''' </summary>
    Function SaveUser() As Boolean

        Dim bNewUser As Boolean = False

        Dim i As Integer
        On Error GoTo SaveUserErr

        ' This username is refused for any save from this form.
        If txtUsername.Text = "admin999" Then   'SPECIAL SECRET USER
            MsgBox("Invalid Username.")
            Return False
        End If
        ' Resolves the level code i. "Administrator" gives 1. Any other text gives the id_code of
        ' an active tal row with that name, and the last match wins. No match leaves i at 0, which
        ' is rejected after the other checks.
        If cmbAccessLevel.Text = "Administrator" Then
            i = 1
        Else
            SelQuery("SELECT * FROM tal", 0, 0, True)
            Dim nStr As String
            While slsGetRow(0)
                If GetBool(InputGet("active", 2, False, 0)) = True Then
                    nStr = InputGet("name", 2, False, 0)
                    If nStr = cmbAccessLevel.Text Then
                        i = Val(InputGet("id_code", 2, False, 0))

                    End If
                End If
            End While
            InputCloseSelect(0)
        End If


        If Len(Trim(txtFirstName.Text)) = 0 Then
            MsgBox("Please Enter First Name")
            Return False
        End If
        If Len(Trim(txtLastName.Text)) = 0 Then
            MsgBox("Please Enter Last Name")
            Return False
        End If

        If Len(Trim(txtDisplayName.Text)) = 0 Then
            MsgBox("Please Enter Display Name")
            Return False
        End If
        ' Duplicate checks run only for new users and compare encrypted values, the form in which
        ' the column is queried, with quotes doubled for the SQL literal.
        If nID = 0 And GetTotal("temployee WHERE displayname='" & Replace(InputEncrypt(txtDisplayName.Text, 2, False), "'", "''") & "'", 0, 0, True) > 0 Then
            MsgBox("Display Name already exists.")
            Return False
        End If


        If Len(Trim(txtUsername.Text)) = 0 Then
            MsgBox("Please Enter Username")
            Return False
        End If

        If nID = 0 Then bNewUser = True

        If nID = 0 And GetTotal("temployee WHERE username='" & Replace(InputEncrypt(txtUsername.Text, 2, False), "'", "''") & "'", 0, 0, True) > 0 Then
            MsgBox("Username already exists.")
            Return False
        End If
        ' New users must give a password. For existing users the length rule applies only if
        ' either box has text. The allowed range is 6 to 16 characters: 5 is rejected, 16 accepted
        ' and 17 rejected.
        If nID = 0 Or Len(txtPassword.Text) > 0 Or Len(txtCPassword.Text) > 0 Then
            If Len(txtPassword.Text) < 6 Then
                MsgBox("The password must be at least 6 characters long")
                Return False
            End If
            If Len(txtPassword.Text) > 16 Then
                MsgBox("The password must be less than 17 characters long")
                Return False
            End If
        End If

        ' For an existing user with both boxes blank this check passes and the stored password is
        ' kept.
        If txtPassword.Text <> txtCPassword.Text Then
            txtPassword.Text = ""
            txtCPassword.Text = ""

            MsgBox("Please retype the password")
            Return False
        End If
        If i = 0 Then
            MsgBox("Please assign a Security Access Level")
            Return False
        End If

        ' Starts a new column set for temployee. The queued InputAdd values are written by
        ' InputUpdate further down, and "date" is rewritten on edits as well.
        InputClear("temployee")
        InputAdd(DateNow(), "date", 0, False)
        InputAdd(DateTimeNow(), "mod_date", 0, False)
        InputAdd(Trim(cmbTitle.Text), "title", 2, False)
        InputAdd(Trim(txtFirstName.Text), "firstname", 2, False)
        InputAdd(Trim(txtLastName.Text), "lastname", 2, False)
        InputAdd(Trim(txtDisplayName.Text), "displayname", 2, False)
        InputAdd(Trim(txtUsername.Text), "username", 2, False)
        ' Password columns are written only when a password was typed. SavePasswordChange checks a
        ' password by decoding pass_word with it and comparing the result to the username, so the
        ' trimmed username here must match the stored username column.
        If Len((txtPassword.Text)) > 0 Then
            InputAddPassword(txtPassword.Text, Trim(txtUsername.Text), "pass_word")
            InputAddPassword(txtPassword.Text, g2ndKey, "nx")
        End If

        InputAdd(Trim(txtPosition.Text), "position", 2, False)
        InputAdd(Trim(txtEmail.Text), "email", 2, False)
        InputAdd(Trim(txtPhone.Text), "phone", 2, False)
        InputAdd(Trim(txtMobile.Text), "mobile", 2, False)
        InputAdd(Trim(Str(i)), "accesslevel", 2, False)
        ' Every save marks the row active; the Activate button relies on this to bring back a
        ' deactivated user through SaveUser.
        InputAdd("-1", "active", 2, False)

        Dim bNew As Boolean = False
        ' The new id comes from GenerateUserID on the username. If that id is already taken, the
        ' clash is reported as a duplicate username.
        If nID = 0 Then
            nID = GenerateUserID(Trim(txtUsername.Text))
            bNew = True
            If GetTotal("temployee WHERE id='" & JStrL(nID) & "'", 0, 0, True) > 0 Then
                MsgBox("Username already exists.")
                Return False
            End If
        End If

        ' Keeps the id returned by InputUpdate and clears nDoSave so Closing does not prompt
        ' again.
        nID = InputUpdate(nID, bNew, 0)
        nDoSave = 0
        ' bNewUser was captured before nID got a value, because nID is non-zero by this point.
        If bNewUser Then
            'New Employee default permissions and ceate Personal Calendar Settings
            InputClear("tcalendar")
            InputAdd(frmCalendar.GenerateCalendarColor(), "color", 2, False)
            InputAdd("0", "type", 0, False)
            InputAdd(JStrL(nID), "emp_id", 0, False)
            InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

            ' The read and write lists hold only the new user's id in brackets; for example, id 42
            ' gives "[42]".
            InputAdd("[" & JStrL(nID) & "]", "permread", 2, False)
            InputAdd("[" & JStrL(nID) & "]", "permwrite", 2, False)

            'Default Calendar Settings 'Hours
            InputAdd("3", "scale", 2, False)

            InputAdd("2", "view", 2, False)
            InputUpdate(nID, True, 0)
            WriteLog("NEW", "USER " & txtDisplayName.Text, 0, 0)
        Else
            WriteLog("MODIFY", "USER " & txtDisplayName.Text, 0, 0)
        End If
        Return True
' Any runtime error after the On Error GoTo lands here: its description is shown and False is
' returned.
SaveUserErr:
        MsgBox(Err.Description)
        Return False
    End Function
    ''' <summary>
    ''' The caption "Create" means a new record, so nID is reset and a previously selected user is
    ''' not overwritten. After a selection the caption is "Save", which keeps nID and updates that
    ''' row.
    ''' </summary>
    Private Sub cmbCreate_Click(sender As System.Object, e As System.EventArgs) Handles cmbCreate.Click
        On Error Resume Next
        WriteLog("CREATE", "Create new user", 0, 0)

        If cmbCreate.Text = "Create" Then
            nID = 0
        End If
        If SaveUser() Then Me.Close()

    End Sub

    Private Sub cmbAccessLevel_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbAccessLevel.SelectedIndexChanged
        On Error Resume Next

        ' A level-1 user editing their own record cannot pick another level; the combo is put back
        ' to Administrator.
        If nID = gEmployeeID And gAccessLevel = 1 Then   'Cannot set Administrator access level down, only delete
            cmbAccessLevel.Text = "Administrator"
        Else
            ' Any other choice marks details as changed. Only Administrator shows a description.
            nDoSave = 1
            If cmbAccessLevel.Text = "Administrator" Then
                txtDescription.Text = "This is the top Access Level and should only be assigned to the head of the department."
            Else
                txtDescription.Text = ""
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        On Error Resume Next

        ' Closing still runs, so pending changes are offered for saving there.
        Me.Close()

    End Sub

    Private Sub btnCancel2_Click(sender As System.Object, e As System.EventArgs)
        On Error Resume Next

        Me.Close()

    End Sub

    ''' <summary>
    ''' Changes the logged-in user's password after checking the old one. On its normal path it
    ''' clears nDoSave and closes the form. Validation failures exit early with nDoSave left at 2,
    ''' which keeps the form open through Closing.
    ''' </summary>
    Private Sub SavePasswordChange()
        On Error Resume Next

        ' The account is always the one in gUsername, whatever the box showed.
        txtNUsername.Text = gUsername
        SelQuery("SELECT * FROM temployee WHERE username='" & Replace(InputEncrypt(txtNUsername.Text, 2, False), "'", "''") & "'", 0, 0, True)
        If slsGetRow(0) = True Then
            ' Sets the padded old password as the decoding key. If pass_word decodes to the
            ' username, the old password is correct; SaveUser wrote pass_word keyed that way.
            SQLitening.slSetProcessMods(PadPassword(txtOldPassword.Text))
            If slsFNX("pass_word", "D", 0, 0) = txtNUsername.Text Then
                If txtNPassword.Text <> txtCPassword2.Text Then
                    txtNPassword.Text = ""
                    txtCPassword2.Text = ""

                    MsgBox("Please retype the password")
                    Exit Sub
                End If
                If Len(txtNPassword.Text) < 6 Then
                    MsgBox("The password must be at least 6 characters long")
                    txtNPassword.Text = ""
                    txtCPassword2.Text = ""

                    Exit Sub
                ElseIf Len(txtNPassword.Text) > 16 Then
                    MsgBox("The password must be less than 17 characters long")
                    txtNPassword.Text = ""
                    txtCPassword2.Text = ""

                    Exit Sub
                End If
                ' The lookup is closed before cursor 0 is reused to read the username of
                ' gEmployeeID.
                InputCloseSelect(0)
                Dim nUsername As String = ""
                'Retrieve Username
                InputSelectID("temployee", gEmployeeID, 0, 0)
                nUsername = InputGet("username", 2, False, 0)
                InputCloseSelect(0)

                InputClear("temployee")
                ' Only the two password columns are queued, so InputUpdate on gEmployeeID leaves
                ' the other columns as they were. pass_word is keyed by the stored username,
                ' matching SaveUser.
                InputAddPassword(txtNPassword.Text, Trim(nUsername), "pass_word")
                InputAddPassword(txtNPassword.Text, g2ndKey, "nx")

                InputUpdate(gEmployeeID, False, 0)
                If (txtNUsername.Text = "admin999") Then
                    MsgBox("Username: " & nUsername)
                End If
                WriteLog("MODIFY", "Password Changed", 0, 0)
            Else
                ' A wrong old password is logged and the session is logged out through
                ' frmMain.Logout.
                MsgBox("Incorrect Password")
                WriteLog("MODIFY", "Password change attempt failed. Incorrect Password.", 0, 0)
                frmMain.Logout(False)
            End If
        End If
        InputCloseSelect(0)
        ' nDoSave is cleared before closing, so Closing does not prompt again. If no row matched,
        ' the form simply closes.
        nDoSave = 0
        Me.Close()
    End Sub
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        On Error Resume Next

        SavePasswordChange()

    End Sub

    Private Sub btnCancel3_Click(sender As System.Object, e As System.EventArgs)
        On Error Resume Next

        Me.Close()

    End Sub

    Private Sub btnSave2_Click(sender As System.Object, e As System.EventArgs)
        On Error Resume Next

        If Len(txtFirstName.Text) = 0 Then
            MsgBox("Please Enter First Name")
            Exit Sub
        End If
        If Len(txtLastName.Text) = 0 Then
            MsgBox("Please Enter Last Name")
            Exit Sub
        End If
        If Len(txtUsername.Text) = 0 Then
            MsgBox("Please Enter Username")
            Exit Sub
        End If
        If Len((txtPassword.Text)) < 6 Then
            MsgBox("The password must be at least 6 characters long")
            Exit Sub

        End If
        If (txtPassword.Text) <> (txtCPassword.Text) Then
            txtPassword.Text = ""
            txtCPassword.Text = ""
            MsgBox("Please retype the password")
            Exit Sub
        End If
        UpdateList()
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next

        ' The timer runs once: it disables itself, then reapplies the layout.
        Timer1.Enabled = False
        UpdateList()

    End Sub

    Private Sub TextBox2_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPosition.TextChanged
        On Error Resume Next
        ' Position edits mark details as changed.
        nDoSave = 1
    End Sub

    Private Sub txtFirstName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFirstName.TextChanged
        On Error Resume Next
        ' The display name is rebuilt from the first initial and the last name, so a hand-edited
        ' display name is replaced whenever either name changes. For example, " John " and "Smith"
        ' give "J.Smith".
        txtDisplayName.Text = Mid(Trim(txtFirstName.Text), 1, 1) & "." & Trim(txtLastName.Text)
        nDoSave = 1
    End Sub

    Private Sub txtLastName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtLastName.TextChanged
        On Error Resume Next
        txtDisplayName.Text = Mid(Trim(txtFirstName.Text), 1, 1) & "." & Trim(txtLastName.Text)
        nDoSave = 1
    End Sub

    Private Sub Panel2_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub txtDisplayName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtDisplayName.TextChanged
        On Error Resume Next
        nDoSave = 1
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel3.Click
        Me.Close()
    End Sub

    Private Sub txtOldPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtOldPassword.TextChanged
        ' The password-panel fields set 2 so Closing routes the save to SavePasswordChange.
        nDoSave = 2
    End Sub

    Private Sub txtNPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtNPassword.TextChanged
        nDoSave = 2
    End Sub

    Private Sub txtCPassword2_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtCPassword2.TextChanged
        nDoSave = 2
    End Sub

    Private Sub txtEmail_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEmail.TextChanged
        ' Contact and login fields mark details as changed.
        nDoSave = 1
    End Sub

    Private Sub txtPhone_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPhone.TextChanged
        nDoSave = 1
    End Sub

    Private Sub txtMobile_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMobile.TextChanged
        nDoSave = 1
    End Sub

    Private Sub txtUsername_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtUsername.TextChanged
        nDoSave = 1
    End Sub

    Private Sub txtPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPassword.TextChanged
        nDoSave = 1
    End Sub

    Private Sub txtCPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtCPassword.TextChanged
        nDoSave = 1
    End Sub

    Private Sub txtNUsername_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtNUsername.TextChanged

    End Sub

    ''' <summary>
    ''' Loads the selected user into the fields and sets nID. Pending edits to the user shown before
    ''' are offered for saving first.
    ''' </summary>
    Private Sub lstUsers_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstUsers.SelectedIndexChanged
        On Error Resume Next

        Dim nUsername As String
        If IsNothing(lstUsers.SelectedItem) Then Exit Sub
        nUsername = lstUsers.SelectedItem.ToString

        Dim z As Integer
        z = lstUsers.SelectedIndex

        If z > -1 Then
            Dim empSelectedUsername As String = CType(lstUsers.Items(z), String)
            Dim bIsDeactivate As Boolean
            ' Strips the suffix by length. For example, "jdoe (Deactivated)" is 18 characters, and
            ' removing the 14 of " (Deactivated)" leaves "jdoe".
            If InStr(empSelectedUsername, "(Deactivated)") > 0 Then
                empSelectedUsername = Mid(empSelectedUsername, 1, Len(empSelectedUsername) - (Len(" (Deactivated)")))
                bIsDeactivate = True
            Else
                bIsDeactivate = False
            End If
            ' The fields still hold the user shown before, so SaveUser saves that user. If the
            ' save fails, the selection is cleared and the earlier data stays.
            If nID <> 0 And nDoSave > 0 Then
                Dim retval As Integer

                retval = MsgBox("Do you want to save changes?",
                                    MsgBoxStyle.YesNo)

                If retval = MsgBoxResult.Yes Then
                    If SaveUser() = False Then
                        lstUsers.ClearSelected()

                        Exit Sub
                    End If
                End If
                nDoSave = 0
                WriteLog("MODIFY", "Change User Details", 0, 0)
            End If

            ' Active users get a Delete button and the caption "Save", so cmbCreate updates them.
            ' Deactivated users are read-only, and the button offers "Activate".
            If bIsDeactivate = False Then
                Panel2.Enabled = True

                btnDelete.Visible = True
                btnDelete.Text = "Delete"
                cmbAccessLevel.Enabled = True
                cmbCreate.Text = "Save"
                cmbCreate.Visible = True
            Else
                Panel2.Enabled = False

                btnDelete.Visible = True
                btnDelete.Text = "Activate"
                cmbAccessLevel.Enabled = False
                cmbCreate.Visible = False
            End If

            SelQuery("SELECT * FROM temployee WHERE username='" & Replace(InputEncrypt(empSelectedUsername, 2, False), "'", "''") & "'", 0, 0, True)
            If slsGetRow(0) = True Then
                nID = Val(InputGet("id", 0, False, 0))
                ' When gOfficial is 1, the caption shows the loaded id.
                If (gOfficial = 1) Then Me.Text = "ID=" & JStrL(nID)
                cmbTitle.Text = InputGet("title", 2, False, 0)
                txtFirstName.Text = InputGet("firstname", 2, False, 0)
                txtLastName.Text = InputGet("lastname", 2, False, 0)
                txtDisplayName.Text = InputGet("displayname", 2, False, 0)
                txtPosition.Text = InputGet("position", 2, False, 0)
                txtEmail.Text = InputGet("email", 2, False, 0)
                txtPhone.Text = InputGet("phone", 2, False, 0)
                txtMobile.Text = InputGet("mobile", 2, False, 0)
                txtUsername.Text = InputGet("username", 2, False, 0)
                ' On one's own record the password boxes and the delete button are hidden, so
                ' one's own account can't be deleted here, and passwords are changed through the
                ' password panel.
                If nID = gEmployeeID Then
                    txtPassword.Visible = False
                    txtCPassword.Visible = False
                    Label4.Visible = False
                    Label5.Visible = False

                    btnDelete.Visible = False
                Else
                    txtPassword.Visible = True
                    txtCPassword.Visible = True
                    Label4.Visible = True
                    Label5.Visible = True

                    btnDelete.Visible = True
                End If
                ' The username is locked for existing records: SaveUser keys pass_word by it and
                ' skips its duplicate checks when nID is non-zero.
                txtUsername.Enabled = False

                ' Blank password boxes make SaveUser keep the stored password.
                txtPassword.Text = ""
                txtCPassword.Text = ""

                ' Codes above 1 are looked up in tal by id_code to show the level name; for
                ' example, a stored "3" shows the tal name with id_code 3. Codes of 1 or less show
                ' as Administrator.
                If Val(InputGet("accesslevel", 2, False, 0)) > 1 Then
                    empSelectedUsername = InputGet("accesslevel", 0, False, 0)
                    InputCloseSelect(0)
                    SelQuery("SELECT * FROM tal WHERE id_code='" & Replace(empSelectedUsername, "'", "''") & "'", 0, 0, True)
                    If slsGetRow(0) = True Then
                        cmbAccessLevel.Text = InputGet("name", 2, False, 0)
                    End If
                    InputCloseSelect(0)
                Else
                    cmbAccessLevel.Text = "Administrator"
                End If
                ' Filling the fields fired the TextChanged handlers, so the flag is cleared to
                ' keep loaded data from counting as an edit.
                nDoSave = 0
            End If
        Else
            btnDelete.Visible = False
        End If

        ' Frees cursor 0 on every path through the handler.
        InputCloseSelect(0)
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        On Error Resume Next
        Me.Close()
    End Sub


    ''' <summary>
    ''' Handles Activate, Deactivate and Delete for the user in nID, then clears the form and resets
    ''' nDoSave.
    ''' </summary>
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        On Error Resume Next
        Dim nString As String
        If btnDelete.Text = "Activate" Then
            ' Activation needs CheckMaxUsers to pass. SaveUser then rewrites the row with active
            ' set, using the loaded fields.
            If CheckMaxUsers() = False Then Exit Sub
            SaveUser()
            ReloadUserList()

            ResetFields()
            btnDelete.Visible = False
            cmbCreate.Visible = False
            Panel2.Enabled = False
            cmbAccessLevel.Text = "None"
            cmbAccessLevel.Enabled = False
            nDoSave = 0
        Else
            ' Users for whom CheckEmployeeRecord reports records can only be deactivated, by
            ' writing false to active. The others are deleted from temployee after confirmation.
            If CheckEmployeeRecord(nID) = True Then
                nString = "A user that has created records cannot be deleted. Do you want to Deactivate this user?"
                If MsgBox(nString, MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit Sub
                Else
                    InputClear("temployee")
                    InputAdd(GetBoolStr(False), "active", 2, False)
                    InputUpdate(nID, False, 0)
                    WriteLog("DEACTIVATE", "USER " & GetEmployeeDisplayName(nID), 0, 0)
                    ReloadUserList()

                    ResetFields()
                    btnDelete.Visible = False
                    cmbCreate.Visible = False
                    Panel2.Enabled = False
                    cmbAccessLevel.Text = "None"
                    cmbAccessLevel.Enabled = False
                    ' ResetFields fired the TextChanged handlers, so the flag is cleared again.
                    nDoSave = 0
                End If
            Else
                nString = "Are you sure you want to Delete this user?"
                If MsgBox(nString, MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
                ExeQuery("DELETE FROM temployee WHERE id='" & JStrL(nID) & "'", 0)
                WriteLog("DELETE", "USER " & GetEmployeeDisplayName(nID), 0, 0)
                ReloadUserList()

                ResetFields()
                btnDelete.Visible = False
                cmbCreate.Visible = False
                Panel2.Enabled = False
                cmbAccessLevel.Text = "None"
                cmbAccessLevel.Enabled = False
                ' Same cleanup as the other branches: after ResetFields, the flag is cleared so
                ' the emptied form is not offered for saving.
                nDoSave = 0
            End If
        End If

    End Sub

    Private Sub btnHelp1_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp1.Click
        On Error Resume Next
        LaunchHelp("h_administrator.html#user", "")
    End Sub

    Private Sub btnHelp2_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp2.Click
        On Error Resume Next
        LaunchHelp("h_administrator.html#changepassword", "")
    End Sub
End Class

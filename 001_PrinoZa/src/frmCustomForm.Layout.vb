' Sets up a custom service form window from global flags (gEditMode, gOfficial, gClientID,
' PreLoad, LoadFromClient) and from the embedded CustomForm1's FormType, IDCode, stored field keys
' and database rows. The HandleCreated handler decides, once per window handle, which controls
' show, the title, the description combo's contents and whether saving is allowed. UpdateContainer
' later rearranges the split view and button panel from the group check box, write access and edit
' mode, then calls UpdateList. TotalGroupService sums four mapped numeric columns for the current
' group into a caller's array. The mouse wheel scrolls the custom container by a twentieth of its
' range, and Resize keeps the width fixed.
Option Strict Off
Option Explicit On

Partial Public Class frmCustomForm
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

    ' On the window's HandleCreated: that comes before the Load of the custom form inside it
    ' (CustomForm_Load loads the fields with what is set here) under .NET and Mono alike, while
    ' Mono raises a UserControl's Load before its form's Load.
    Private Sub frmCustomForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated

        ' With On Error Resume Next, a statement that fails (a query, a missing row, a bad
        ' conversion) is skipped and setup continues with the next line, so later visibility and
        ' permission settings still apply.
        On Error Resume Next

        ' The duplicate count is reset to 0 each time the handle is created.
        txtDuplicate.Text = "0"
        txtDuplicate.Visible = True
        lblDuplicate.Visible = True

        pnlSettings.Visible = False
        ' Outside edit mode the deactivated filter is always cleared; in edit mode it keeps
        ' whatever state it had.
        If gEditMode = 0 Then chkShowDeactivated.Checked = False

        InitReasonsForAssistance()

        ' Only gOfficial = 1 shows the export and view-code buttons; any other value hides them.
        If gOfficial = 1 Then
            btnExport.Visible = True
            btnViewCode.Visible = True
        Else
            btnExport.Visible = False
            btnViewCode.Visible = False
        End If

        If Me.CustomContainer1.CustomForm1.FormType = 3 Then
            Me.ButtonPrint.Visible = False
            txtDescription.Visible = False
            lblDescription.Visible = False
            txtNumUClients.Visible = False
            lblNumUClients.Visible = False
        Else
            ' For non-type-3 forms in edit mode, the description and unique-client fields keep
            ' their earlier visibility; later branches decide them.
            If gEditMode = 0 Then
                txtDescription.Visible = True
                lblDescription.Visible = True
                txtNumUClients.Visible = True
                lblNumUClients.Visible = True
            End If
            Me.ButtonPrint.Visible = True
        End If
        ' This runs after the FormType check; edit mode hides ButtonPrint, type 3 forms keep it
        ' hidden, and the IDCode check near the end hides the button again.
        If gEditMode = 1 Then
            Me.ButtonPrint.Visible = False
            lblAge.Visible = True
            txtAgeBrackets.Visible = True
        Else
            Me.ButtonPrint.Visible = (Me.CustomContainer1.CustomForm1.FormType <> 3)
            lblAge.Visible = False
            txtAgeBrackets.Visible = False
        End If
        ' PreLoad = 1 builds the window only to run PreloadFields: the flag is cleared so the next
        ' creation shows normally, and the window is made invisible (opacity 0, no taskbar entry,
        ' hidden). None of the setup in the Else branch runs in that case.
        If PreLoad = 1 Then
            CustomContainer1.CustomForm1.PreloadFields()
            PreLoad = 0
            Me.Opacity = 0
            Me.ShowInTaskbar = False
            Me.Hide()
        Else
            Me.Opacity = 1
            Saved = False
            If gEditMode = 0 Then
                Me.chkShowDeactivated.Visible = False
            Else
                Me.chkShowDeactivated.Visible = True
            End If

            ' The share-with-related and support-client boxes are shown only for a type 2 form
            ' outside edit mode when gClientID is not 1; every other case hides them and clears
            ' the support flag.
            If gEditMode = 0 And Me.CustomContainer1.CustomForm1.FormType = 2 And gClientID <> 1 Then
                ' The default share state follows gDefaultShareService: 1 ticks it, any other
                ' value clears it.
                If gDefaultShareService = 1 Then
                    chkShareWithRealted.Checked = True
                Else
                    chkShareWithRealted.Checked = False
                End If
                If gClientID <> 1 Then
                    chkShareWithRealted.Visible = True
                    chkIsSupportClient.Visible = True
                Else
                    chkShareWithRealted.Visible = False
                    chkIsSupportClient.Visible = False
                End If
            Else
                chkShareWithRealted.Visible = False
                chkIsSupportClient.Visible = False
                chkIsSupportClient.Checked = False
            End If
            gOpenForm = CustomContainer1.CustomForm1.FormName
            ' The title joins the form name with ConvertCodeToNumber(IDCode); a type 2 form
            ' without write access, outside edit mode, also gets " (Read Only)".
            Me.Text = CustomContainer1.CustomForm1.FormName & " - " & ConvertCodeToNumber(CustomContainer1.CustomForm1.IDCode)
            If CustomContainer1.CustomForm1.AllowWrite = False And _
                CustomContainer1.CustomForm1.FormType = 2 And _
                gEditMode = 0 Then
                Me.Text = Me.Text & " (Read Only)"
            End If


            ' Each form-kind box is read from a stored key through LoadFieldKey with -1, a number
            ' and a glbFT key name, then turned into a Boolean by GetBool.
            chkGroup.Checked = GetBool(CustomContainer1.CustomForm1.LoadFieldKey(-1, 62970, "glbFTGroup"))
            chkClient.Checked = GetBool(CustomContainer1.CustomForm1.LoadFieldKey(-1, 62076, "glbFTClient"))
            chkGeneric.Checked = GetBool(CustomContainer1.CustomForm1.LoadFieldKey(-1, 16965, "glbFTGeneric"))
            chkEmployee.Checked = GetBool(CustomContainer1.CustomForm1.LoadFieldKey(-1, 62513, "glbFTEmployee"))
            chkOrganization.Checked = GetBool(CustomContainer1.CustomForm1.LoadFieldKey(-1, 36625, "glbFTOrganization"))
            chkSearch.Checked = GetBool(CustomContainer1.CustomForm1.LoadFieldKey(-1, 42581, "glbFTSearch"))
            chkGroupClients.Checked = GetBool(CustomContainer1.CustomForm1.LoadFieldKey(-1, 20000, "glbFTGroupClients"))

            ' The group picker appears only when group-clients is ticked outside edit mode, and
            ' GetGroups fills it; otherwise the picker, its count label and btnScore are all
            ' hidden.
            If chkGroupClients.Checked = True And CType(gEditMode, Integer) = 0 Then
                cmbSelectGroup.Visible = True
                lblNumberClientSelected.Visible = True
                frmSelectClient.GetGroups(cmbSelectGroup)
            Else
                cmbSelectGroup.Visible = False
                btnScore.Visible = False
                lblNumberClientSelected.Visible = False
            End If

            txtAgeBrackets.Text = CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, Trim("glbAgeBrackets"))

            ' A form name of zero or one character leaves the name box untouched and replaces the
            ' title with "New Service Module".
            If Len(CustomContainer1.CustomForm1.FormName) > 1 Then
                txtServiceName.Text = CustomContainer1.CustomForm1.FormName
            Else
                Me.Text = "New Service Module"
            End If

            'service_history
            If gClientID <> 1 And gEditMode = 0 And _
                CustomContainer1.CustomForm1.FormType = 2 And _
                CustomContainer1.CustomForm1.IDCode <> "cid_11a5ee8c0d9ff7" Then
                ' History shows for type 2 forms outside edit mode when gClientID is not 1, except
                ' on the form whose IDCode is cid_11a5ee8c0d9ff7.
                btnHistory.Visible = True
            Else
                btnHistory.Visible = False
            End If

            If Me.chkGroup.Checked = True And gEditMode = 0 And _
                CustomContainer1.CustomForm1.IDCode <> "cid_11a5ee8c0d9ff7" Then
                Me.btnReport.Visible = True
            Else
                Me.btnReport.Visible = False
            End If

            ' A name of exactly "Service" is blanked, and the form is switched to client with
            ' group off.
            If Me.txtServiceName.Text = "Service" Then
                Me.txtServiceName.Text = ""
                Me.chkClient.Checked = True
                Me.chkGroup.Checked = False
            End If

            ' Type 2 outside edit mode makes the description free text with autofill from
            ' tgservice.description. Any other case turns it into a fixed list of client type
            ' names captioned "Contact Type".
            If CustomContainer1.CustomForm1.FormType = 2 And gEditMode = 0 Then
                lblDescription.Text = "Description"
                btnSetting.Visible = False
                Me.txtDescription.Items.Clear()
                Me.txtDescription.AutoCompleteMode = AutoCompleteMode.None
                Me.txtDescription.DropDownStyle = ComboBoxStyle.DropDown
                Me.txtDescription.AutoCompleteSource = AutoCompleteSource.None
                AutoFill(txtDescription, "tgservice", "description")
                Panel4.Visible = True
            Else
                Panel4.Visible = False
                lblDescription.Text = "Contact Type"

                If gEditMode = 1 And _
                    gTestInit = True Then
                    Me.btnSetting.Visible = True
                Else
                    Me.btnSetting.Visible = False
                End If

                If gEditMode = 1 Or CustomContainer1.CustomForm1.FormType = 3 Then
                    lblDescription.Visible = False
                    txtDescription.Visible = False
                Else
                    lblDescription.Visible = True
                    txtDescription.Visible = True
                End If


                Me.txtDescription.Items.Clear()
                ' The loop runs from 0 to glbClientType_Count minus 1; a count of "3" reads
                ' glbClientTypeID0 to glbClientTypeID2, while "0" or a non-numeric value (Val
                ' gives 0) runs no iterations. A type whose ID is 3 is listed only for
                ' gAccessLevel 1 or when AccessLevelCheck("A012") passes.
                For nClientType As Integer = 0 To _
                    CInt(Val(CustomContainer1.CustomForm1.LoadFieldKey(-1, 31851, "glbClientType_Count"))) - 1
                    If Val(CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, "glbClientTypeID" & JStrL(nClientType))) <> 3 Or _
                        gAccessLevel = 1 Or AccessLevelCheck("A012", False) = True Then
                        txtDescription.Items.Add(CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, "glbClientTypeName" & JStrL(nClientType)))
                    End If

                Next
                Me.txtDescription.AutoCompleteMode = AutoCompleteMode.Append
                Me.txtDescription.DropDownStyle = ComboBoxStyle.DropDownList
                Me.txtDescription.AutoCompleteSource = AutoCompleteSource.ListItems
                ' gNoUodateGroup is True only for the length of this one assignment and False
                ' again straight after.
                gNoUodateGroup = True
                txtDescription.Text = "CLIENT"
                gNoUodateGroup = False
            End If

            ' Sets the label's right edge 5 pixels left of the combo, whichever caption was chosen
            ' above.
            lblDescription.Left = txtDescription.Left - lblDescription.Width - 5

            ''''Check access rights if new record
            Dim f As String
            f = ""
            Dim t As String
            t = ""
            ' Save starts enabled and is disabled only when CheckAllowDateEmp refuses, given the
            ' record's emp_id and mod_date. If no row is found, f and t stay empty and Val(f)
            ' gives 0.
            Me.btnSave.Enabled = True
            If gClientID <> 0 And _
                CustomContainer1.CustomForm1.FormType = 1 Then
                ' Type 1 forms with a client check tclientdetails for gClientID under code M004;
                ' the ElseIf branch checks tgservice for the group under MR01.
                SelQuery("SELECT * FROM tclientdetails WHERE id='" & JStrL(gClientID) & "'")
                If slsGetRow = True Then
                    f = InputGet("emp_id")
                    t = InputGet("mod_date")
                End If
                InputCloseSelect()
                If CheckAllowDateEmp("M004", Val(f), gEmployeeID, t) = False Then
                    Me.btnSave.Enabled = False
                End If

            ElseIf CustomContainer1.CustomForm1.GroupID <> 0 And _
                CustomContainer1.CustomForm1.FormType = 2 Then

                SelQuery("SELECT * FROM tgservice WHERE id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'")
                If slsGetRow = True Then
                    f = InputGet("emp_id")
                    t = InputGet("mod_date")
                    ClientList = InputGet("group_clients")
                    ' Selected clients are counted as the "[" characters in group_clients, so a
                    ' list holding two "[" characters gives 2.
                    Dim NumberClientSelected As Integer = CountCharacter(ClientList, "["c)

                    ' The stored group name is applied to the picker and to frmSelectClient only
                    ' when at least one client is selected and the name is not empty.
                    If NumberClientSelected > 0 Then
                        Dim GroupName As String = InputGet("group_name", 1)
                        If GroupName.Length > 0 Then
                            cmbSelectGroup.Text = GroupName
                            frmSelectClient.GroupName = GroupName
                        End If
                    End If
                    lblNumberClientSelected.Text = "Number of Clients Selected: " & JStrL(NumberClientSelected)
                End If
                InputCloseSelect()


                ' On refusal, the group form also clears AllowWrite, which UpdateContainer then
                ' reads to hide Save.
                If CheckAllowDateEmp("MR01", Val(f), gEmployeeID, t) = False Then
                    Me.btnSave.Enabled = False
                    CustomContainer1.CustomForm1.AllowWrite = False
                End If
            End If

            ' When saving is refused the window becomes view-only: Modify becomes View and Add is
            ' hidden. Otherwise Add is enabled and Modify and Delete start disabled.
            If Me.btnSave.Enabled = False Then
                btnModify.Text = "View"
                btnAdd.Text = "Close"
                Me.btnAdd.Visible = False
                txtDescription.Enabled = False
                chkShareWithRealted.Enabled = False
            Else
                btnModify.Text = "Modify"
                btnAdd.Text = "Add"
                btnAdd.Visible = True
                btnAdd.Enabled = True
                btnModify.Enabled = False
                btnDelete.Enabled = False
                txtDescription.Enabled = True
                chkShareWithRealted.Enabled = True
            End If

            ' LoadFromClient locks the description whatever the permission result above.
            If LoadFromClient = True Then
                txtDescription.Enabled = False
            End If

            ' For these two IDCodes the referral source and reasons-for-assistance pickers are
            ' hidden along with their labels.
            If CustomContainer1.CustomForm1.IDCode = "cid_11a5ee8c0d9ff7" Or _
                CustomContainer1.CustomForm1.IDCode = "cid_1193ef367d37c1" Then
                cmbRefSource.Visible = False
                Label2.Visible = False
                cmbReasonsForAssistance.Visible = False
                Label3.Visible = False
            Else
                cmbRefSource.Visible = True
                Label2.Visible = True
                cmbReasonsForAssistance.Visible = True
                Label3.Visible = True
            End If

            ' The cid_11a5ee8c0d9ff7 form also loses print and the unique-client count, overriding
            ' the earlier settings.
            If CustomContainer1.CustomForm1.IDCode = "cid_11a5ee8c0d9ff7" Then
                Me.ButtonPrint.Visible = False
                txtNumUClients.Visible = False
                lblNumUClients.Visible = False
            End If
        End If




    End Sub

    ''' <summary>
    ''' Later steps override earlier ones: for example, edit mode sets btnSave visible again even
    ''' when AllowWrite is False hid it.
    ''' </summary>
    Public Sub UpdateContainer()
        On Error Resume Next
        ' Single forms, and the form named "Client Details", hide Panel2. The splitter is moved to
        ' full height only while the window is visible and the container height is positive and at
        ' least Panel1MinSize, so no out-of-range distance is set.
        If CustomContainer1.CustomForm1.FormName = "Client Details" Or _
                                chkGroup.Checked = False Then

            Me.SplitContainer1.Panel2.Visible = False
            If SplitContainer1.Height >= SplitContainer1.Panel1MinSize And _
                Me.Visible = True And _
                SplitContainer1.Height > 0 Then
                SplitContainer1.SplitterDistance = SplitContainer1.Height
            End If


            If CustomContainer1.CustomForm1.AllowWrite = False Then
                btnSave.Visible = False
                txtDescription.Enabled = False
                chkShareWithRealted.Enabled = False
            Else
                btnSave.Visible = True
                txtDescription.Enabled = True
                chkShareWithRealted.Enabled = True
            End If

            If CustomContainer1.CustomForm1.FormType = 2 Then
                edit_list.Visible = True
            Else
                edit_list.Visible = False
            End If
        Else
            Me.SplitContainer1.Panel2.Visible = True

            ' In group view the splitter is set 400 pixels above the window bottom only when
            ' Panel1MinSize is at least 300; a window 900 high gives 500.
            If SplitContainer1.Panel1MinSize >= 300 Then
                SplitContainer1.SplitterDistance = Me.Height - 400
            End If
            btnSave.Visible = False
            If CustomContainer1.CustomForm1.FormType = 2 Then
                edit_list.Visible = True
            Else
                edit_list.Visible = False
            End If
        End If

        btnDelete.Enabled = False
        btnModify.Enabled = False

        If gEditMode = 1 Then
            btnSave.Visible = True
            btnAdd.Enabled = False
            lvGroup.Clear()
            lvTotal.Clear()
            pnlDelModAdd.Visible = False
        Else
            pnlDelModAdd.Visible = True
        End If

        ' An existing group (NewGroupID False) of type 2 or more, with group on and outside edit
        ' mode, collapses Panel1 and fixes the splitter, but only when Panel1MinSize is 0. Any
        ' other case labels Add as "Save".
        If CustomContainer1.CustomForm1.NewGroupID = False And _
            gEditMode = 0 And _
            CustomContainer1.CustomForm1.FormType >= 2 And _
            chkGroup.Checked = True Then

            If SplitContainer1.Panel1MinSize = 0 And SplitContainer1.Height > 0 Then
                SplitContainer1.SplitterDistance = 0
                SplitContainer1.IsSplitterFixed = True
            End If
            btnAdd.Text = "Add"
        Else
            btnAdd.Text = "Save"
            If chkGroup.Checked = True Then

                ' For group forms taller than 400 the splitter goes to window height minus 400;
                ' with a window 700 high that gives 300.
                If SplitContainer1.Height > 400 Then
                    SplitContainer1.SplitterDistance = (Me.Height - 400)
                End If
            End If
        End If

        ' The top panel shows only in edit mode on forms whose type is not 1.
        If gEditMode = 1 And CustomContainer1.CustomForm1.FormType <> 1 Then
            panelTop.Visible = True
        Else
            panelTop.Visible = False
        End If
        ' UpdateList runs after all layout flags are set, and LoadFromClient is applied last so it
        ' wins over the AllowWrite branch above.
        UpdateList()

        If LoadFromClient = True Then
            txtDescription.Enabled = False
        End If

    End Sub

    Private Sub frmCustomForm_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate

    End Sub

    Private Sub frmCustomForm_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' A positive Delta (wheel up) scrolls by minus one twentieth of the scroll range and a
        ' wheel down by plus; with Minimum 0 and Maximum 1000 that is a step of 50.
        If e.Delta > 0 Then
            Me.CustomContainer1.ScrollWheel((CustomContainer1.VScrollBar1.Maximum - CustomContainer1.VScrollBar1.Minimum) / -20)
        Else
            Me.CustomContainer1.ScrollWheel((CustomContainer1.VScrollBar1.Maximum - CustomContainer1.VScrollBar1.Minimum) / 20)
        End If

    End Sub

    Private Sub frmCustomForm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move

        On Error Resume Next
        Reposition()
    End Sub

    Private Sub frmCustomForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' The width is held at 988, so any resize that changes it is undone; only the height can
        ' change.
        If Me.Width <> 988 Then
            Me.Width = 988
        End If
    End Sub


    Private Sub CustomContainer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomContainer1.Load

    End Sub

    Public Sub Reposition()
        On Error Resume Next

    End Sub

    Private Sub CustomContainer1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomContainer1.MouseHover

    End Sub

    Private Sub CustomContainer1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CustomContainer1.MouseMove


    End Sub

    Private Sub CustomContainer1_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomContainer1.Move
    End Sub

    ''' <summary>
    ''' U must have indices 0 to 3: each is reset to "" and then set to the sum of the column mapped
    ''' to Quantity In, Quantity Out, Debit or Credit. The sums are taken over rows of the table
    ''' named by IDCode that have the current GroupID. A slot stays "" when its key maps to no
    ''' column or no row comes back.
    ''' </summary>
    Public Sub TotalGroupService(ByRef U() As String, Optional ByVal Resource As String = "")
        On Error Resume Next

        Dim FieldKey As String
        FieldKey = ""
        Dim sType As String
        Dim ResourceTable As String = CustomContainer1.CustomForm1.GetFieldFormatType("Resource")
        Dim QueryText As String = ""
        ' The Resource filter is added only when both the mapped column and the Resource argument
        ' are non-empty. It compares against InputEncrypt(Resource, 1), not the raw text.
        If Len(ResourceTable) > 0 And Len(Resource) > 0 Then
            QueryText = " AND " & ResourceTable & "='" & _
                InputEncrypt(Resource, 1) & "' "
        End If

        For T As Integer = 0 To 3
            U(T) = ""
            If T = 0 Then
                FieldKey = "Quantity In"
            ElseIf T = 1 Then
                FieldKey = "Quantity Out"
            ElseIf T = 2 Then
                FieldKey = "Debit"
            ElseIf T = 3 Then
                FieldKey = "Credit"
            End If

            sType = CustomContainer1.CustomForm1.GetFieldFormatType(FieldKey)
            If Len(sType) > 0 Then
                ' With Debit mapped to a column C and GroupID 12, the query is SELECT SUM(C) as
                ' nfield FROM <IDCode> WHERE group_id='12', plus any Resource filter.
                SelQuery("SELECT SUM(" & sType & ") as nfield" & _
                    " FROM " & CustomContainer1.CustomForm1.IDCode & _
                    " WHERE group_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'" & QueryText)
                If slsGetRow = True Then
                    U(T) = InputGet("nfield")
                End If
                InputCloseSelect()
            End If
        Next
    End Sub


End Class

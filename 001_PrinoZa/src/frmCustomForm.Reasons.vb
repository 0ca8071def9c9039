' Drives the reasons-for-assistance picker, the outlet-activity choice, form switching, group
' selection and group scoring on the custom form. Each reason radio button ticks the matching
' entry of CheckedListBoxReasonsForAssistance. When any radio loses focus, LostFocusReasons turns
' the checked entries into a pipe-separated code string in cmbReasonsForAssistance and hides
' pnlReason. The group handlers keep ClientList, a string of bracketed client ids, in step with
' frmSelectClient. btnScore_Click turns that list into records for each client and opens
' frmEditMode on them. State passes through form fields and globals such as gLaunchServiceName,
' gSessionID and gNoUodateGroup.
Partial Public Class frmCustomForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds a reason's display name next to its code.
    ''' </summary>
    Public Class ReasonsForAssistance
        Public Name As String
        Public Code As String
    End Class

    'list of clients

    Private Sub cmbOutletActivity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOutletActivity.SelectedIndexChanged
        ' The embedded form's service-type drop-down is refilled for the newly chosen activity
        ' before the support-client box is considered.
        ServiceTypeDropDown(CustomContainer1.CustomForm1.CF_ServiceType.cmbEdit, cmbOutletActivity.Text)

        ' Only when ID is 0 is the support-client box cleared and then worked out again from the
        ' tgservice rows of the current client for the chosen activity.
        If ID = 0 Then
            chkIsSupportClient.Checked = False
            SelQuery("SELECT participation_type FROM tgservice WHERE client_id='" & JStrL(gClientID) & "' AND dss_outlet_activity='" & JStrL(GetActivityID(cmbOutletActivity.Text)) & "'", 1, 0, True)
            While slsGetRow(1)
                ' The box ends up ticked if any matching row has participation_type "1" while the
                ' box is visible. Other values never untick it, so with no rows it stays cleared.
                If InputGet("participation_type", , , 1) = "1" And chkIsSupportClient.Visible = True Then
                    chkIsSupportClient.Checked = True
                End If
            End While
        End If


    End Sub

    Private Sub rdReason1_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason1.CheckedChanged
        ' Each radio handler records the current tick count in timeCheckRadio and ticks the list
        ' entry at the button number minus one, so rdReason1 maps to entry 0 and rdReason10 to
        ' entry 9. These handlers only ever tick entries and never clear them.
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(0, True)

    End Sub

    Private Sub rdReason2_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason2.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(1, True)
    End Sub

    Private Sub rdReason3_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason3.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(2, True)
    End Sub

    Private Sub rdReason4_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason4.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(3, True)
    End Sub

    Private Sub rdReason5_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason5.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(4, True)
    End Sub

    Private Sub rdReason6_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason6.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(5, True)
    End Sub

    Private Sub rdReason7_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason7.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(6, True)
    End Sub

    Private Sub rdReason8_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason8.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(7, True)
    End Sub

    Private Sub rdReason9_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason9.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(8, True)
    End Sub

    Private Sub rdReason10_CheckedChanged(sender As Object, e As EventArgs) Handles rdReason10.CheckedChanged
        timeCheckRadio = Now.Ticks
        CheckedListBoxReasonsForAssistance.SetItemChecked(9, True)
    End Sub

    Private Sub pnlReason_LostFocus(sender As Object, e As EventArgs) Handles pnlReason.LostFocus
    End Sub

    ''' <summary>
    ''' Walks the checked entries in list order. Each adds its code from findReasonCode, then "@"
    ''' when IsMainReasonRadio accepts its index, then "|". For example, checked codes A and B with
    ''' B as the main reason give "A|B@|". With nothing checked, the combo gets an empty string.
    ''' </summary>
    Public Sub LostFocusReasons()
        cmbReasonsForAssistance.Text = ""
        Dim selectedtext As String = ""
        Dim nValue As Integer
        Dim X As String
        For Each itemChecked As Object In CheckedListBoxReasonsForAssistance.CheckedItems
            X = ""
            nValue = findReasonIndexFromName(itemChecked)
            If (IsMainReasonRadio(nValue) = True) Then
                X = "@"
            End If

            selectedtext += findReasonCode(itemChecked) + X + "|"

        Next
        ' The combo is emptied and given the string as its only item, so the Text set next matches
        ' that item.
        cmbReasonsForAssistance.Items.Clear()
        cmbReasonsForAssistance.Items.Add(selectedtext)
        cmbReasonsForAssistance.Text = selectedtext
        ' Records when the panel was hidden, next to the radio tick time kept in timeCheckRadio.
        timeHideCheckboxList = Now.Ticks
        pnlReason.Visible = False

    End Sub

    Private Sub pnlReason_Paint(sender As Object, e As PaintEventArgs) Handles pnlReason.Paint

    End Sub

    Private Sub rdReason1_LostFocus(sender As Object, e As EventArgs) Handles rdReason1.LostFocus
        ' Whichever radio loses focus, the selection is turned into the code string and the panel
        ' closes.
        LostFocusReasons()
    End Sub

    Private Sub rdReason2_LostFocus(sender As Object, e As EventArgs) Handles rdReason2.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason3_LostFocus(sender As Object, e As EventArgs) Handles rdReason3.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason4_LostFocus(sender As Object, e As EventArgs) Handles rdReason4.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason5_LostFocus(sender As Object, e As EventArgs) Handles rdReason5.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason6_LostFocus(sender As Object, e As EventArgs) Handles rdReason6.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason7_LostFocus(sender As Object, e As EventArgs) Handles rdReason7.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason8_LostFocus(sender As Object, e As EventArgs) Handles rdReason8.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason9_LostFocus(sender As Object, e As EventArgs) Handles rdReason9.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub rdReason10_LostFocus(sender As Object, e As EventArgs) Handles rdReason10.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub ComboBoxFormLink_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxFormLink.SelectedIndexChanged
        On Error Resume Next
        ' Clearing the name first means text that matches no item leaves it empty, and SwitchForms
        ' then does nothing.
        gLaunchServiceName = ""
        For i As Integer = 0 To ComboBoxFormLink.Items.Count - 1
            ' Items are matched by text, and the code is taken from ComboIdCodeLinks at the same
            ' index, so both lists must stay in the same order. If texts repeat, the last match
            ' wins.
            If (ComboBoxFormLink.Text = ComboBoxFormLink.Items(i)) Then
                gLaunchServiceName = ComboIdCodeLinks(i)
            End If
        Next
        SwitchForms()
    End Sub

    ''' <summary>
    ''' Acts only when a launch name is set. It saves first if btnAdd shows "Save", then runs
    ''' EndClose and hides the form. gNoUodateGroup stays True through these steps and is reset
    ''' afterwards.
    ''' </summary>
    Sub SwitchForms()
        If (gLaunchServiceName.Length > 0) Then
            Me.SuspendLayout()
            gNoUodateGroup = True
            If btnAdd.Text = "Save" Then
                DoSave()
            End If
            EndClose()
            Me.Hide()
            gNoUodateGroup = False
            Me.ResumeLayout()
            ' The launch timer is enabled last, after this form is already hidden.
            frmClient.TimerLaunchForm.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Counts the occurrences of ch, giving 0 for Nothing or an empty string. For example,
    ''' "[12],[34]" with '[' gives 2, which the group handlers show as the client count.
    ''' </summary>
    Function CountCharacter(ByVal value As String, ByVal ch As Char) As Integer
        If IsNothing(value) Then Return 0

        Dim cnt As Integer = 0
        For Each c As Char In value
            If c = ch Then cnt += 1
        Next

        Return cnt
    End Function

    Private Sub btnSelectClients_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub chkGroupClients_CheckedChanged(sender As Object, e As EventArgs) Handles chkGroupClients.CheckedChanged
        ' In edit mode -1, ticking Group Clients forces Generic on and Client off.
        If gEditMode = -1 And chkGroupClients.Checked Then
            chkClient.Checked = False
            chkGeneric.Checked = True
        End If
    End Sub

    Private Sub ButtonPrint_Click(sender As Object, e As EventArgs) Handles ButtonPrint.Click
        PrintForm()
    End Sub


    Private Sub chkShareWithRealted_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub chkShareWithRealted_CheckedChanged_1(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmbSelectGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelectGroup.SelectedIndexChanged

        ' "[Create Group]" opens frmSelectClient modally with this form's name, idcode and current
        ' ClientList, then takes the edited ClientList back.
        If cmbSelectGroup.Text = "[Create Group]" Then
            frmSelectClient.FormName = CustomContainer1.CustomForm1.FormName
            frmSelectClient.idcode = CustomContainer1.CustomForm1.IDCode
            frmSelectClient.ClientList = ClientList
            frmSelectClient.ShowDialog()
            ClientList = frmSelectClient.ClientList
            Dim selectedCount As Integer = CountCharacter(ClientList, "[")
            lblNumberClientSelected.Text = "Number of Clients Selected: " & JStrL(selectedCount)
            ' Only when at least one client was chosen is the group list reloaded and the new
            ' group's name selected.
            If (selectedCount > 0) Then

                frmSelectClient.GetGroups(cmbSelectGroup)
                cmbSelectGroup.Text = frmSelectClient.GroupName


            End If
            ' Returning here stops the group lookup below from running with "[Create Group]" as
            ' the group name.
            Return

        End If

        ' For any other entry, frmSelectClient loads that group, and its ClientList and count
        ' replace this form's.
        Call frmSelectClient.SelectGroup(cmbSelectGroup.Text)

        ClientList = frmSelectClient.ClientList

        Dim count As Integer = CountCharacter(ClientList, "[")
        lblNumberClientSelected.Text = "Number of Clients Selected: " & JStrL(count)
    End Sub

    Private Sub btnScore_Click(sender As Object, e As EventArgs) Handles btnScore.Click


        ' Removing "]" and splitting on "[" turns "[12],[34]" into "", "12," and "34". The loop
        ' skips empty pieces and strips commas and spaces.
        Dim cleintArray As String() = ClientList.Replace("]", "").Split("["c)
        ' A non-zero length converts to True, so an empty ClientList does nothing at all.
        If ClientList.Length Then
            ' When rows already exist for the current GroupID, no new ones are created. Their ids
            ' are joined into an OR condition and opened in frmEditMode instead.
            If GetTotal("cid_fef0c13e05568 WHERE case_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'") > 0 Then
                Dim query As String = ""
                SelQuery("SELECT * FROM cid_fef0c13e05568 WHERE case_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'", 0, 0)
                While slsGetRow(0)

                    If query.Length > 0 Then query += " OR "

                    ' For example, rows with ids 5 and 7 give " id='5' OR  id='7'".
                    query += " id='" & InputGet("id") & "'"


                End While
                frmEditMode.LoadSessionList = True
                frmEditMode.SessionList = query
                frmEditMode.ShowDialog()
                Return
            End If

            Dim query_ As String = ""

            For Each idCode As String In cleintArray
                If idCode.Length > 0 Then
                    idCode = idCode.Replace(",", "")
                    idCode = idCode.Replace(" ", "")
                    ' For each client, a tgservice row is written under a new service id. A second
                    ' row then links the client, GroupID as case_id and that service id as
                    ' group_id, so the first InputUpdate must come before the second InputClear.
                    Dim id As Long = GenerateServiceID()

                    InputClear("tgservice")

                    InputAdd("cid_fef0c13e05568", "form_idcode", INPUTEnum.InputData)

                    InputAdd(idCode, "client_id")
                    InputAdd(JStrL(gEmployeeID), "emp_id")
                    InputAdd(JStrL(gOutletID), "outlet_id")
                    InputAdd(JStrL(CustomContainer1.CustomForm1.glbActivityID), "dss_outlet_activity")
                    InputAdd("Score", "description", INPUTEnum.InputNText)
                    InputAdd(DateTimeNow, "date")
                    InputAdd(DateTimeNow, "mod_date")

                    ' Every service row stores the whole ClientList, not just this client.
                    InputAdd(ClientList, "group_clients")
                    InputAdd("0", "num_u_clients")
                    InputAdd("", "group_name", INPUTEnum.InputNText)
                    InputAdd("0", "shared_id")
                    InputUpdate(id)

                    InputClear("cid_fef0c13e05568")

                    InputAdd(idCode, "client_id")
                    InputAdd("0", "shared_id")
                    InputAdd(JStrL(CustomContainer1.CustomForm1.GroupID), "case_id")
                    InputAdd(JStrL(id), "group_id")
                    InputAdd(JStrL(gEmployeeID), "emp_id")
                    InputAdd(JStrL(CustomContainer1.CustomForm1.glbServiceID), "dss_service")
                    InputAdd(JStrL(CustomContainer1.CustomForm1.glbActivityID), "dss_outlet_activity")
                    InputAdd(DateTimeNow, "date")
                    InputAdd(DateTimeNow, "mod_date")
                    ' A fresh session id is taken for each client and also stored on the embedded
                    ' form, so the last client's value is left there afterwards.
                    gSessionID = GetTimeID()

                    CustomContainer1.CustomForm1.SessionID = gSessionID
                    InputAdd(JStrL(CustomContainer1.CustomForm1.SessionID), "session_id")

                    ' The id returned by this insert goes into query_, so frmEditMode opens
                    ' exactly the rows just created.
                    Dim groupID As Long = InputUpdate()

                    If query_.Length > 0 Then
                        query_ += " OR "
                    End If
                    query_ += " id='" & JStrL(groupID) & "'"

                End If

            Next

            frmEditMode.LoadSessionList = True
            frmEditMode.SessionList = query_
            ' SessionListIDcode is set only on this path. The path for existing rows leaves it as
            ' it was.
            frmEditMode.SessionListIDcode = "cid_fef0c13e05568"
            frmEditMode.ShowDialog()

        End If


    End Sub

End Class

' Handles saving a custom form record and, for group services, keeping the group header row in
' tgservice and the on-screen group grid in step with the member rows. DoSave calls
' CustomForm1.Save once, or once per duplicate count. On success it calls UpdateGroupRecord, which
' rewrites the tgservice summary, and then UpdateList, which rereads that summary and relists the
' member rows with a totals strip. The text of btnAdd works as a state flag ("Add", "Save",
' "Close") that clickADDSave, DoSave and btnCancel_Click read and change. Saved, nSharedPrev,
' clientList and gNoUodateGroup are shared with the rest of the form: gNoUodateGroup is held True
' only while a save or close hides the form.
Imports PrinoZa.GC_Classes
Imports PrinoZa.mdlDatabase
Imports PrinoZa.mdlGlobal
Imports PrinoZa.mdlDTS
Imports System
Imports System.Management
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Data.SqlClient
Imports system.net
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class frmCustomForm
    Inherits Form


    ''' <summary>
    ''' Acts only for a group-service record (FormType 2) outside edit mode whose tgservice row
    ''' exists. It gathers the earliest member date, the distinct resources, the overall totals and
    ''' the per-resource totals. It then writes them, with the header controls' values, to the
    ''' tgservice row with id GroupID.
    ''' </summary>
    Public Sub UpdateGroupRecord()
        ' A runtime error moves on to the next statement instead of leaving the sub, so later
        ' InputAdd calls and the update still run.
        On Error Resume Next
        Dim strLoopGroupResource As New List(Of String)
        Dim strTempInput As String

        ' Set before the group checks, so it is True even when nothing below runs;
        ' frmCustomForm_VisibleChanged resets it to False.
        nIsSaved = True

        Dim strData(4) As String
        Dim strResourceData(4) As String

        If CustomContainer1.CustomForm1.FormType = 2 And gEditMode = 0 Then 'if record is part of a groupservice
            If GetTotal("tgservice WHERE id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'") > 0 Then
                ' strData is read below as in-quantity, out-quantity, debit and credit at indices
                ' 0 to 3.
                TotalGroupService(strData)

                Dim bRSE As Boolean = False
                Dim strResourceNames As String = ""
                Dim strResourceValues As String
                Dim NewDate As String

                ' Stays the current time when the group has no member rows.
                NewDate = DateTimeNow()

                ' The date column is sorted ascending, so the single row read is the earliest
                ' session date.
                SelQuery("SELECT date FROM " & CustomContainer1.CustomForm1.IDCode & " WHERE group_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "' ORDER BY date")
                If slsGetRow() Then
                    NewDate = InputGet("date")
                End If
                ' The select is closed before the next SelQuery opens another one.
                InputCloseSelect()
                ' An empty result means no Resource field, so the loop is skipped and res_info
                ' records ResourceCount=0.
                strTempInput = CustomContainer1.CustomForm1.GetFieldFormatType("Resource")
                If Len(strTempInput) > 0 Then
                    SelQuery("SELECT DISTINCT(" & strTempInput & ") as nfield FROM " & CustomContainer1.CustomForm1.IDCode & " WHERE group_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'")
                    Do While slsGetRow()
                        ' A separator is added only before the second and later names, so
                        ' resources A and B give "A, B".
                        If bRSE Then
                            strResourceNames = strResourceNames & ", "

                        End If


                        strResourceNames = strResourceNames & InputGet("nfield", 1)
                        strLoopGroupResource.Add(InputGet("nfield", 1))

                        bRSE = True
                    Loop
                End If

                ' An empty description is filled first from the resource names, unless they are
                ' exactly "Fees Charged", and otherwise from the outlet activity text; the check
                ' before InputAdd is a last fallback.
                If Len(txtDescription.Text) = 0 And strResourceNames.Length > 0 And strResourceNames <> "Fees Charged" Then
                    txtDescription.Text = strResourceNames

                ElseIf Len(txtDescription.Text) = 0 And cmbOutletActivity.Visible = True Then
                    txtDescription.Text = cmbOutletActivity.Text

                End If


                ' Builds a ";;"-separated list. For resources A and B it gives
                ' ResourceCount=2;;QtyIn_A=..;;QtyOut_A=..;;Debit_A=..;;Credit_A=..;; followed by
                ' the same four entries for B.
                strResourceValues = "ResourceCount=" & JStrL(strLoopGroupResource.Count) & ";;"
                For i As Integer = 0 To strLoopGroupResource.Count - 1
                    ' The same array is refilled for each resource, so its values must be used
                    ' before the next pass.
                    TotalGroupService(strResourceData, strLoopGroupResource(i))

                    strResourceValues += "QtyIn_" & strLoopGroupResource(i) & "=" & strResourceData(0) & ";;"
                    strResourceValues += "QtyOut_" & strLoopGroupResource(i) & "=" & strResourceData(1) & ";;"
                    strResourceValues += "Debit_" & strLoopGroupResource(i) & "=" & strResourceData(2) & ";;"
                    strResourceValues += "Credit_" & strLoopGroupResource(i) & "=" & strResourceData(3) & ";;"

                Next

                ' Starts a fresh field set for tgservice; the following InputAdd calls build it up
                ' and InputUpdate writes it.
                InputClear("tgservice")
                If CustomContainer1.CustomForm1.DescriptionField.Length > 0 And Trim(txtDescription.Text).Length = 0 Then
                    txtDescription.Text = CustomContainer1.CustomForm1.DescriptionFieldValue
                End If
                ' The trailing 1 is the same flag UpdateList passes to InputGet when it reads
                ' description back.
                InputAdd(txtDescription.Text, "description", 1)

                ' The activity is written only for an id above zero, so a zero id leaves the
                ' stored value untouched.
                If CustomContainer1.CustomForm1.glbActivityID > 0 Then
                    InputAdd(JStrL(CustomContainer1.CustomForm1.glbActivityID), "dss_outlet_activity")
                End If

                If cmbReasonsForAssistance.Text.Length > 0 Then
                    InputAdd(cmbReasonsForAssistance.Text, "reasons_for_assistance")
                End If
                If cmbRefSource.Text.Length > 0 Then
                    InputAdd(GetRefSourceCode(cmbRefSource.Text), "ref_source")

                End If
                ' participation_type is written only while the checkbox is visible. UpdateList
                ' reads "1" and "0" back into it.
                If chkIsSupportClient.Visible = True Then
                    If chkIsSupportClient.Checked = True Then
                        InputAdd("1", "participation_type")
                    Else
                        InputAdd("0", "participation_type")
                    End If
                End If
                ' With gClientID 1, an entry such as 1500 is cut to 999. ValidateNumUClients
                ' applies the same 0 to 999 range for every client.
                If gClientID = 1 And Val(txtNumUClients.Text) > 999 Then
                    txtNumUClients.Text = "999"
                    MsgBox("The Maximum number of unidentified clients for one record is 999")
                End If

                ' No real group is chosen, so no client list is stored.
                If (gClientID = 1 And cmbSelectGroup.Text = "[Create Group]") Or cmbSelectGroup.Text = "[Select Group]" Then
                    clientList = ""
                End If

                txtNumUClients.Text = ValidateNumUClients(txtNumUClients.Text)
                InputAdd(NewDate, "date")
                InputAdd(DateTimeNow(), "mod_date")
                InputAdd(JStrD(Val(strData(0))), "inqty")
                InputAdd(JStrD(Val(strData(1))), "outqty")
                InputAdd(JStrD(Val(strData(2))), "debit")
                InputAdd(JStrD(Val(strData(3))), "credit")
                InputAdd(strResourceValues, "res_info", 1)
                InputAdd(clientList, "group_clients")
                ' For gClientID 1 with the outlet activity shown, apart from the two listed
                ' IDCodes, a group with no clients and zero unidentified clients is saved with one
                ' unidentified client.
                If gClientID = 1 And cmbOutletActivity.Visible = True And CustomContainer1.CustomForm1.IDCode <> "cid_fef0c13e05568" And CustomContainer1.CustomForm1.IDCode <> "cid_c55b06c5c83e6" Then
                    If Trim(clientList).Length > 0 Then
                        'clients have been added to the group so no need to change the number unidentified clients
                    Else
                        If Val(txtNumUClients.Text) = 0 Then
                            MsgBox("No Group Clients have been selected and the number of unidentified clients has been set to one")
                            txtNumUClients.Text = "1"
                        End If
                    End If
                End If
                InputAdd(txtNumUClients.Text, "num_u_clients")

                If cmbSelectGroup.Text <> "[Select Group]" And cmbSelectGroup.Text <> "[Create Group]" Then
                    InputAdd(cmbSelectGroup.Text, "group_name", 1)
                End If

                ' For gClientID 1 the global gRelatedGroupID is also overwritten with 1, and the
                ' member-row update below then uses that value.
                If gClientID = 1 Then
                    'if GEF then set sharedid to 1
                    gRelatedGroupID = 1
                    InputAdd(JStrL(gRelatedGroupID), "shared_id")
                Else
                    If chkShareWithRealted.Checked = True Then
                        InputAdd(JStrL(gRelatedGroupID), "shared_id")
                    Else
                        InputAdd("0", "shared_id")
                    End If
                End If
                ' Writes the collected fields to the tgservice row whose id is GroupID.
                InputUpdate(CustomContainer1.CustomForm1.GroupID)
                WriteLog("UPDATE", "SERVICE", gClientID, CustomContainer1.CustomForm1.GroupID)
                ' Copies the same shared setting to every member row of the group, so the rows
                ' agree with the header.
                If chkShareWithRealted.Checked = True Then
                    ExeQuery("UPDATE " & CustomContainer1.CustomForm1.IDCode & " SET shared_id='" & JStrL(gRelatedGroupID) & "' WHERE group_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'")
                Else
                    ExeQuery("UPDATE " & CustomContainer1.CustomForm1.IDCode & " SET shared_id='0' WHERE group_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Offers to save before closing when an unsaved Add entry or an edit is in progress, or when
    ''' the share checkbox differs from nSharedPrev. VB's And binds tighter than Or, so a changed
    ''' share box alone is enough to reach the prompt.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        On Error Resume Next

        Me.SuspendLayout()
        gNoUodateGroup = True

        If CustomContainer1.FormType <> 3 Then
            If btnAdd.Text = "Save" And (btnAdd.Enabled = True Or gEditMode = 1) Or nSharedPrev <> chkShareWithRealted.Checked Then

                ' The prompt appears only when saving is enabled and the form allows writes;
                ' otherwise unsaved changes are dropped.
                If btnSave.Enabled = True And CustomContainer1.CustomForm1.AllowWrite = True Then
                    If MsgBox("Do you want to Save?", vbYesNo) = vbYes Then
                        DoSave()
                    End If
                End If

            End If
        Else
            ' Containers of FormType 3 get no save prompt; their resource list and emergency
            ' relief service type are refreshed instead.
            LoadResourceList()
            UpdateEmergencyReliefServiceType()
        End If

        ' EndClose runs before the form is hidden, while gNoUodateGroup is still True.
        EndClose()

        Me.Hide()
        gNoUodateGroup = False

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' In add mode with chkGroup checked, the form hides without saving here; member records are
    ''' saved through DoSave. Otherwise the form closes only when CustomForm1.Save returns True, so
    ''' a failed save keeps it open.
    ''' </summary>
    Public Sub ClickSave()
        Me.SuspendLayout()


        gNoUodateGroup = True

        If gEditMode = 0 And FormType = 2 And chkGroup.Checked = True Then ' if group is entered and main record is selected 
            Me.Hide()
        Else
            If CustomContainer1.CustomForm1.Save = True Then
                Saved = True
                EndClose()
                Me.Hide()
            End If
        End If
        gNoUodateGroup = False

        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' ClickSave has no error handler of its own, so errors it raises are skipped here.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        On Error Resume Next
        ClickSave()
    End Sub

    Private Sub chkShowDeactivated_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowDeactivated.CheckedChanged
        On Error Resume Next
        CustomContainer1.CustomForm1.ShowDeactivated(chkShowDeactivated.Checked)
    End Sub

    ''' <summary>
    ''' Opens the reports dialog modally for this form's service IDCode with ClientReportType 0.
    ''' </summary>
    Private Sub btnReport_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        frmReports.ClientReportType = 0
        frmReports.Service = CustomContainer1.CustomForm1.IDCode
        frmReports.ShowDialog(Me)
    End Sub


    Private Sub chkGroup_CheckedChanged(sender As Object, e As EventArgs) Handles chkGroup.CheckedChanged
        On Error Resume Next
        UpdateContainer()
    End Sub

    ''' <summary>
    ''' Text inside 0 to 999 is kept. Blank or out-of-range text is replaced with
    ''' frmRelatedClients.GetGenericCount. Examples: "12" gives "12", "abc" gives "0" because Val
    ''' returns 0, and "-3" or "1500" give the generic count.
    ''' </summary>
    Public Function ValidateNumUClients(strValue As String)
        Dim value As Integer = Val(strValue)
        If Trim(strValue).Length > 0 And value >= 0 And value <= 999 Then
            Return JStrL(value)
        Else
            Return JStrL(frmRelatedClients.GetGenericCount)
        End If

    End Function
    ''' <summary>
    ''' For group forms with a GroupID, loads the tgservice header into the controls. It then lists
    ''' every member row in lvGroup and shows the column sums as the headers of lvTotal.
    ''' </summary>
    Public Sub UpdateList()

        On Error Resume Next
        If CustomContainer1.CustomForm1.FormType >= 2 And CustomContainer1.CustomForm1.GroupID <> 0 Then
            cmbReasonsForAssistance.Items.Clear()
            SelQuery("SELECT * FROM tgservice WHERE id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'")
            If slsGetRow() = True Then
                cmbReasonsForAssistance.Items.Add(InputGet("reasons_for_assistance"))
                ' The combo holds only the stored reason, which becomes its text.
                cmbReasonsForAssistance.Text = cmbReasonsForAssistance.Items(0)
                Dim strParticipationType As String = InputGet("participation_type")
                ' Values other than "1" or "0" leave the checkbox as it was.
                If strParticipationType = "1" Then
                    chkIsSupportClient.Checked = True
                ElseIf strParticipationType = "0" Then
                    chkIsSupportClient.Checked = False
                End If
                txtDescription.Text = InputGet("description", 1)
                txtNumUClients.Text = InputGet("num_u_clients")
                cmbRefSource.Text = GetRefSource(InputGet("ref_source"))
                txtNumUClients.Text = ValidateNumUClients(txtNumUClients.Text)
                clientList = InputGet("group_clients")
                ' Chr(91) is "[", so each "[" in the stored client list counts as one selected
                ' client.
                Dim nCount As Integer = CountCharacter(clientList, Chr(91))
                lblNumberClientSelected.Text = "Number of Clients Selected: " & JStrL(nCount)
            End If
            InputCloseSelect()
            ' GetSummaryColumns fills cols and total; the loops below index cols from 0 to
            ' total-1. The select opened just before is read row by row later.
            Dim cols(1) As CustomForm.ColumnInfo
            SelQuery("SELECT * FROM " & CustomContainer1.CustomForm1.IDCode & " WHERE group_id='" & JStrL(CustomContainer1.CustomForm1.GroupID) & "'")
            Dim total As Long
            Dim nVisible As Integer = 0
            ' Group services reserve the first two columns for session date and session id, so the
            ' per-field loops start at nVisible.
            If CustomContainer1.CustomForm1.FormType = 2 Then
                nVisible = 2
            End If
            CustomContainer1.CustomForm1.GetSummaryColumns(cols, total, nVisible)
            ' These arrays have total+1 elements and are indexed by column position.
            Dim nSize(total) As Integer
            Dim nNewSize(total) As Integer
            Dim nExtend(total) As Boolean
            Dim nData(total) As Double
            With lvGroup
                .Clear()
                .View = View.Details
                .FullRowSelect = True
                .GridLines = True
            End With
            With lvTotal
                .Clear()
                .View = View.Details
                .FullRowSelect = True
                .GridLines = True
                If nVisible = 2 Then
                    .Columns.Add("", 90)
                    .Columns.Add("", 90)
                    lvGroup.Columns.Add("Session Date", 90)
                    lvGroup.Columns.Add("Session ID", 90)
                    nExtend(0) = False
                    nExtend(1) = False
                End If
                ' Each data column is added to both lists at 90 pixels; lvTotal headers stay blank
                ' until the sums are known.
                For i As Long = nVisible To total - 1
                    lvGroup.Columns.Add(cols(i).Name, 90)
                    .Columns.Add("", 90)
                    nSize(i) = Len(cols(i).Name)
                    nExtend(i) = False
                    nData(i) = 0
                Next
            End With
            Dim j As Integer = 0
            ' Column j of lvGroup lines up with cols(j), so money and total or decimal columns are
            ' right-aligned.
            For Each clmNew As ColumnHeader In lvGroup.Columns
                If cols(j).FType = "Debit" Or cols(j).FType = "Credit" Then
                    clmNew.TextAlign = HorizontalAlignment.Right
                ElseIf cols(j).Format = "Total" Or cols(j).Format = "Decimal" Then
                    clmNew.TextAlign = HorizontalAlignment.Right
                End If
                j += 1
            Next


            ' Each member row becomes one list item whose Tag is the row id.
            Do While slsGetRow()
                Dim itmX As New ListViewItem
                itmX.Tag = InputGet("id")
                If nVisible = 2 Then
                    nDate = InputGet("date")
                    itmX.Text = DateConvert(nDate)
                    itmX.SubItems.Add(InputGet("session_id"))
                End If
                For i As Long = nVisible To total - 1
                    ' A column whose IDCode is the asterisk marker shows that marker and adds
                    ' nothing to the sum. Its ten characters widen the column when the header is
                    ' shorter.
                    If cols(i).IDCode = "**********" Then
                        If i = 0 And nVisible = 0 Then
                            itmX.Text = "**********"
                        Else
                            itmX.SubItems.Add("**********")
                        End If
                        If 10 > nSize(i) Then
                            nExtend(i) = True
                        End If

                    Else
                        ' The sum uses Val, so "12.50" adds 12.5 and non-numeric text adds 0.
                        ' Length is measured before currency formatting is applied.
                        Dim RoundStr As String = CStr(InputGet(cols(i).IDCode, cols(i).Encrypted))
                        nData(i) = nData(i) + Val(RoundStr)
                        Dim nStrLen As Integer = Len(RoundStr)
                        If nStrLen > nSize(i) Then
                            nExtend(i) = True
                            nSize(i) = nStrLen
                        End If
                        If cols(i).FType = "Debit" Or cols(i).FType = "Credit" Then
                            RoundStr = JStrC(RoundStr)
                        End If
                        ' With no date columns the first field goes into the item's own Text, and
                        ' later fields go into subitems.
                        If i = 0 And nVisible = 0 Then
                            itmX.Text = RoundStr
                        Else
                            itmX.SubItems.Add(RoundStr)
                        End If
                    End If
                Next
                ' Overwritten on every row, so it ends with the last row's emp_id.
                nEmpID = Val(InputGet("emp_id"))

                lvGroup.Items.Add(itmX)

            Loop
            ' Columns with a value longer than the header fit their content; the others fit the
            ' header.
            For i As Long = 0 To total - 1
                If nExtend(i) = True Then
                    lvGroup.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
                Else
                    lvGroup.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.HeaderSize)
                End If


            Next

            j = 0
            ' Widths are stored before the last column is set to 8 pixels per header character, so
            ' lvTotal's last column keeps the auto-sized width.
            For Each clm As ColumnHeader In lvGroup.Columns
                nNewSize(j) = clm.Width
                If j = total - 1 Then
                    lvGroup.AutoResizeColumn(j, ColumnHeaderAutoResizeStyle.None)
                    clm.Width = Len(clm.Text) * 8
                End If
                j += 1

            Next


            j = 0
            ' Example: debit values 10 and 15.5 give a total column header of JStrC(25.5). A
            ' header longer than the widest value widens its column.
            For Each clm As ColumnHeader In lvTotal.Columns
                clm.Width = nNewSize(j)
                If cols(j).FType = "Debit" Or cols(j).FType = "Credit" Then
                    clm.Text = JStrC(nData(j))
                    If Len(clm.Text) > nSize(j) Then
                        clm.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
                    End If
                    clm.TextAlign = HorizontalAlignment.Right
                ElseIf cols(j).Format = "Total" Or cols(j).Format = "Decimal" Then
                    clm.Text = JStrD(nData(j))
                    If Len(clm.Text) > nSize(j) Then
                        clm.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
                    End If
                    clm.TextAlign = HorizontalAlignment.Right
                End If
                j += 1
            Next
            lvGroup.Update()

        End If
    End Sub
    ''' <summary>
    ''' Duplicates the entry txtDuplicate times when that is 1 or more; otherwise it saves once, and
    ''' non-numeric text counts as 0. After a save that succeeds it closes the entry panel, sets
    ''' btnAdd back to "Add", and calls UpdateGroupRecord before UpdateList. That order means the
    ''' list rereads the header just written.
    ''' </summary>
    Public Function DoSave()
        On Error Resume Next
        Dim bPoint As Boolean
        Dim nPoint As Integer = Val(txtDuplicate.Text)
        If nPoint > 10 Then
            ' Declining returns False without saving and leaves the duplicate fields visible.
            If MsgBox("Are you sure you want to duplicate this record " & JStrL(nPoint) & " times.", vbYesNo) = vbNo Then
                Return False
            End If
        End If


        If nPoint >= 1 Then
            WaitCursor(True)
            For i As Integer = 1 To nPoint
                ' ID and SessionID are cleared before each pass, as clickADDSave does when a new
                ' entry starts.
                CustomContainer1.CustomForm1.SessionID = 0
                CustomContainer1.CustomForm1.ID = 0
                bPoint = CustomContainer1.CustomForm1.Save

            Next
            ' Only the last Save result is kept in bPoint, so an earlier failure is not seen here.
            If bPoint Then
                nSharedPrev = chkShareWithRealted.Checked
                Saved = True

                SplitContainer1.Panel1.Visible = False
                If SplitContainer1.Height > 0 Then
                    SplitContainer1.SplitterDistance = 0
                End If
                btnAdd.Text = "Add"
                btnDelete.Enabled = False

                UpdateGroupRecord()
                UpdateList()
            End If
            ' The cursor is restored before a failure is returned.
            WaitCursor(False)
            If Not bPoint Then
                Return False
            End If
        Else
            Dim bSaved As Boolean = False
            bSaved = CustomContainer1.CustomForm1.Save
            If bSaved = True Then
                WaitCursor(True)
                nSharedPrev = chkShareWithRealted.Checked
                Saved = True
                SplitContainer1.Panel1.Visible = False
                If SplitContainer1.Height > 0 Then
                    SplitContainer1.SplitterDistance = 0
                End If
                btnAdd.Text = "Add"
                btnDelete.Enabled = False

                UpdateGroupRecord()
                UpdateList()
                WaitCursor(False)
            Else
                Return False
            End If
        End If
        ' The duplicate controls are hidden only on success; clickADDSave shows them again for the
        ' next Add.
        lblDuplicate.Visible = False
        txtDuplicate.Visible = False

        Return True
    End Function
    ''' <summary>
    ''' Saves only when the form is in the Save state.
    ''' </summary>
    Public Sub ClickSubSave()
        If btnAdd.Text = "Save" Then
            DoSave()
        End If
    End Sub
    ''' <summary>
    ''' Advances the btnAdd state: "Close" hides the entry panel and the button, "Save" saves, and
    ''' "Add" opens a blank entry and switches the button to "Save".
    ''' </summary>
    Public Sub clickADDSave()

        If btnAdd.Text = "Close" Then
            Saved = True
            SplitContainer1.Panel1.Visible = False
            If SplitContainer1.Height > 0 Then
                SplitContainer1.SplitterDistance = 0
            End If

            btnAdd.Visible = False
        ElseIf btnAdd.Text = "Save" Then
            If DoSave() <> False Then
                ' For this IDCode a successful DoSave has already set the text to "Add", so the
                ' recursive call opens the next blank entry at once.
                If CustomContainer1.CustomForm1.IDCode = "cid_11a5ee8c0d9ff7" Then
                    clickADDSave()
                End If
            End If

        ElseIf btnAdd.Text = "Add" Then
            CustomContainer1.CustomForm1.SessionID = 0
            CustomContainer1.CustomForm1.ID = 0

            ' Fields are cleared before defaults load, so the defaults are not overwritten.
            CustomContainer1.CustomForm1.ResetFields()

            CustomContainer1.CustomForm1.LoadDefaults()

            CustomContainer1.CustomForm1.Top = 0
            CustomContainer1.CustomForm1.nMaxHeight = CustomContainer1.CustomForm1.nPrevHeight

            SplitContainer1.Panel1.Visible = True
            ' A count of zero makes a plain save run once.
            txtDuplicate.Text = "0"
            txtDuplicate.Visible = True
            lblDuplicate.Visible = True


            ' The entry panel gets all but 400 pixels; for example, a height of 900 gives a
            ' splitter distance of 500.
            If SplitContainer1.Height > 400 Then
                SplitContainer1.SplitterDistance = SplitContainer1.Height - 400
            End If
            CustomContainer1.CustomForm1.UpdateGroup()

            ' The next click takes the Save branch.
            btnAdd.Text = "Save"
            CustomContainer1.CustomForm1.CustomFieldID.Focus()
        End If

    End Sub
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        On Error Resume Next
        clickADDSave()

    End Sub

    ''' <summary>
    ''' Runs on both show and hide. The link combos, gOpenForm and nIsSaved are reset every time,
    ''' and the rest runs only when the form becomes visible.
    ''' </summary>
    Private Sub frmCustomForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        On Error Resume Next
        nIsSaved = False

        ComboBoxFormLink.Items.Clear()
        ComboIdCodeLinks.Clear()

        gOpenForm = ""
        edit_list.Visible = False

        If Me.Visible = True Then
            PopulateComboLink()
            CustomContainer1.CustomForm1.AllowWrite = True
            If Me.Visible = True Then

                ' Places the form below the main form's top panel and menu, and fills the
                ' remaining height of the main form.
                Me.Top = frmMain.Panel1.Height + frmMain.MenuStrip1.Height + SystemInformation.CaptionHeight
                Me.Height = frmMain.Height - Me.Top - SystemInformation.CaptionHeight
                If CustomContainer1.CustomForm1.FormType = 1 Then
                    SplitContainer1.BackColor = Color.FromArgb(255, 224, 192)
                Else
                    SplitContainer1.BackColor = Color.FromArgb(242, 248, 255)

                End If
                chkNew.Checked = False

            End If
            ' A newly shown form starts unsaved before UpdateContainer runs.
            Saved = False
            UpdateContainer()
            WaitCursor(False)

        End If
    End Sub

End Class

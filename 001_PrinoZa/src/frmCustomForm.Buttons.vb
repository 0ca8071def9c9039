' Handles the buttons, list view and combo events of the custom form screen, where lvGroup lists
' saved records and CustomContainer1.CustomForm1 shows the record being edited. Selecting a row
' stores its Tag id in nID, which btnDelete_Click uses, while double click and Modify go through
' OpenForm to load that record into CustomForm1 and open the split panel. The report, history and
' print buttons set fields on frmNote before showing it as a dialog. The permission, shortcut and
' link buttons copy values into a dialog and copy them back into CustomForm1 after it closes.
' InitReasonsForAssistance builds two code/name lists, and the order of the reason list ties each
' index to a checked list item and to one of ten radio buttons, which checkRadio,
' IsMainReasonRadio and the combo click handler rely on.
Imports System.IO

Partial Public Class frmCustomForm
    Inherits Form

    ''' <summary>
    ''' Loads the first selected list row into CustomForm1 and shows the edit panel. The Exit Sub
    ''' inside the loop means only one row is opened, and with no selection nothing changes. The Tag
    ''' is read with Val, so a non-numeric Tag gives id 0. On Error Resume Next makes each later
    ''' step run even when an earlier one fails.
    ''' </summary>
    Public Sub OpenForm()
        On Error Resume Next

        Dim ItemId As Long
        Dim i As Integer

        For Each i In lvGroup.SelectedIndices
            ItemId = Val(lvGroup.Items(i).Tag)

            ' The container stays hidden while the old fields are deleted and the new ones loaded.
            ' It is shown again once nMaxHeight has been taken from nPrevHeight after LoadForm has
            ' run.
            CustomContainer1.Visible = False
            CustomContainer1.CustomForm1.ID = ItemId
            CustomContainer1.CustomForm1.DeleteAllFileds()
            CustomContainer1.CustomForm1.LoadForm()
            CustomContainer1.CustomForm1.nMaxHeight = CustomContainer1.CustomForm1.nPrevHeight
            CustomContainer1.Visible = True

            SplitContainer1.Panel1.Visible = True
            ' The splitter is moved only when the container is taller than 400. Otherwise
            ' SplitContainer1.Height - 400 could give a distance the splitter cannot take.
            If SplitContainer1.Height > 400 Then SplitContainer1.SplitterDistance = SplitContainer1.Height - 400
            ' Add reads Save while btnModify reads Modify, and Close otherwise. btnModify is
            ' disabled so the same record is not reopened until lvGroup_SelectedIndexChanged
            ' enables it again.
            If btnModify.Text = "Modify" Then btnAdd.Text = "Save" Else btnAdd.Text = "Close"
            btnAdd.Visible = True
            btnModify.Enabled = False
            Exit Sub
        Next

    End Sub

    Private Sub lvGroup_DoubleClick(sender As Object, e As EventArgs) Handles lvGroup.DoubleClick
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to run the edit procedure on double click.
        'Replacement Code: GRP_DOUBLECLICK

        lblDuplicate.Visible = False
        ' A double click opens the record for editing, so the duplicate count is reset to 0 and
        ' its controls are hidden before OpenForm runs.
        txtDuplicate.Text = "0"
        txtDuplicate.Visible = False
        OpenForm()

    End Sub

    ''' <summary>
    ''' Sorts lvGroup by the clicked column and marks the header with "&gt; " for ascending or "&lt;
    ''' " for descending; m_SortingColumn remembers the marked header between clicks. Example: a
    ''' first click on Name gives "&gt; Name" ascending, a second click sees the "&gt; " prefix and
    ''' gives "&lt; Name" descending, and a third click gives "&gt; Name" again. Clicking a
    ''' different column strips the two-character mark from the old header and starts the new column
    ''' ascending.
    ''' </summary>
    Private Sub lvGroup_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvGroup.ColumnClick
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'Event categorized into Column Click of List view.

        Dim new_sorting_column As ColumnHeader =
            lvGroup.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder

        ' Determine what the last sort order was and
        ' sort order.
        If m_SortingColumn Is Nothing Then
            ' With no earlier sort column there is no marker to strip, so the first sort is always
            ' ascending.
            sort_order = Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Reverse the current sort order.
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = Windows.Forms.SortOrder.Descending
                Else
                    sort_order = Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text = _
                m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        ' The new marker is added only after the old one was removed, so a header never carries
        ' two markers. clsListviewSorter then receives the column index and this order.
        If sort_order = Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer.
        lvGroup.ListViewItemSorter =
            New clsListviewSorter(e.Column, sort_order)

        ' Sort.
        lvGroup.Sort()

    End Sub

    ''' <summary>
    ''' Keeps nID in step with the selection: it is -1 when nothing is selected, and otherwise the
    ''' Val of the Tag at the last index in SelectedIndices. Delete and Modify are enabled only
    ''' while nID is not -1. Clearing the selection also collapses the split panel to 0 and resets
    ''' the Add button.
    ''' </summary>
    Private Sub lvGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvGroup.SelectedIndexChanged
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to set text of add button and splitcontainer
        'Replacement Code: GRP_SELECTED

        Dim i As Integer

        nID = -1
        For Each i In lvGroup.SelectedIndices
            nID = Val(lvGroup.Items(i).Tag)
        Next

        If nID <> -1 Then
            btnDelete.Enabled = True
            btnModify.Enabled = True
        Else
            btnAdd.Text = "Add"
            SplitContainer1.SplitterDistance = 0
            btnDelete.Enabled = False
            btnModify.Enabled = False
            ' After a deselect, Add stays visible only while btnModify reads Modify.
            If btnModify.Text = "Modify" Then btnAdd.Visible = True Else btnAdd.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the selected record like a double click, but leaves txtDuplicate's text as it is.
    ''' </summary>
    Private Sub btnModify_Click(sender As Object, e As EventArgs) Handles btnModify.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to call edit procedure on click of modify button.

        txtDuplicate.Visible = False
        lblDuplicate.Visible = False
        OpenForm()

    End Sub

    ''' <summary>
    ''' Deletes the record with id nID from the table named by CustomForm1.IDCode, then writes a log
    ''' entry, refreshes the list and resets the edit panel. For FormType 3 the user must confirm
    ''' first, and answering No ends the method.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'Delete is categorized into Click method of Delete Button

        If CustomContainer1.CustomForm1.FormType = 3 Then
            If MsgBox("Warning, if you delete this resource Reports may be affected. Do you want to delete this resource?", vbYesNo) = vbNo Then
                Exit Sub
            End If
        End If

        ' Nothing is deleted while no row is selected, which is when nID is -1.
        If nID = -1 Then Exit Sub

        ' Access level D002 is checked only when nDate differs from DateNow() or nEmpID differs
        ' from gEmployeeID. A failed check ends the method before the delete runs.
        If nDate <> DateNow() Or gEmployeeID <> nEmpID Then
            If AccessLevelCheck("D002", True) = False Then
                Exit Sub
            End If
        End If

        ' The id goes through JStrL and is quoted in the WHERE clause, and the table name is the
        ' form's IDCode.
        ExeQuery("DELETE FROM " + CustomContainer1.CustomForm1.IDCode + " WHERE id='" + JStrL(nID) + "'", 0)

        Call WriteLog("DELETE", "Service Record", gClientID, gGroupServiceID)
        ' UpdateList runs before the controls are reset. Splitter distance 0 collapses the edit
        ' panel, matching the no-selection state that lvGroup_SelectedIndexChanged sets.
        UpdateList()
        btnAdd.Text = "Add"

        SplitContainer1.SplitterDistance = 0
        btnDelete.Enabled = False
        btnModify.Enabled = False

    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'Export is categorized into Exporting of Files.

        ExportFormToWeb()

    End Sub

    Private Sub chkDefaultClient_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Opens frmNote as a modal report dialog for this form, with Service empty and CaseNoteID 0.
    ''' The ReportID depends only on whether CustomForm1's grid is visible: -601 when it is and -600
    ''' otherwise.
    ''' </summary>
    Public Sub PrintForm()
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to print the custom forms.
        'Replacement Code: RPT_CUSTOM_NETFORMS

        frmNote.FormType = 1
        frmNote.CaseNoteID = 0
        If CustomContainer1.CustomForm1.DataGridView1.Visible Then
            frmNote.ReportID = -601
        Else
            frmNote.ReportID = -600
        End If
        frmNote.Service = ""
        frmNote.ShowDialog(Me)

    End Sub

    Private Sub btnPrintForm_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub chkClient_CheckedChanged(sender As Object, e As EventArgs) Handles chkClient.CheckedChanged
        On Error Resume Next

        If chkClient.Checked = False And chkGeneric.Checked = False Then
        End If

    End Sub

    Private Sub chkGeneric_CheckedChanged(sender As Object, e As EventArgs) Handles chkGeneric.CheckedChanged
        On Error Resume Next

        If chkClient.Checked = False And chkGeneric.Checked = False Then
        End If

    End Sub

    ''' <summary>
    ''' Shows the results report, ReportID -660, with the window title passed as Service. gListView
    ''' is set to lvGroup before ShowDialog runs.
    ''' </summary>
    Private Sub btnReport_Click_1(sender As Object, e As EventArgs) Handles btnReport.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to load the results of form.
        'Replacement Code: RPT_RESULT

        frmNote.FormType = 1
        frmNote.CaseNoteID = 0
        frmNote.Service = Me.Text
        frmNote.ReportID = -660

        gListView = lvGroup
        frmNote.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' History is refused for forms whose CustomForm1 grid is visible. Otherwise Service is the
    ''' form's IDCode, and ResetReport runs before ReportID -620 is set and the dialog is shown.
    ''' </summary>
    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to view history click method.

        If CustomContainer1.CustomForm1.DataGridView1.Visible Then
            MsgBox("History is not available for this form.")
            Exit Sub
        End If

        frmNote.FormType = 1
        frmNote.CaseNoteID = 0

        frmNote.Service = CustomContainer1.CustomForm1.IDCode
        ResetReport()
        frmNote.ReportID = -620
        gListView = lvGroup
        frmNote.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Passes the form's read and write permissions into frmUserPermission with UserID 0 and copies
    ''' whatever the dialog leaves back into CustomForm1. It then stores both under glbRead and
    ''' glbWrite with key -1. If the dialog leaves them unchanged, the same values are stored again.
    ''' </summary>
    Private Sub btnPermission_Click(sender As Object, e As EventArgs) Handles btnPermission.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine presecribes permission for the form.

        frmUserPermission.WritePermission = CustomContainer1.CustomForm1.WritePermission
        frmUserPermission.ReadPermission = CustomContainer1.CustomForm1.ReadPermission
        frmUserPermission.UserID = 0
        frmUserPermission.ShowDialog(Me)
        CustomContainer1.CustomForm1.WritePermission = frmUserPermission.WritePermission
        CustomContainer1.CustomForm1.ReadPermission = frmUserPermission.ReadPermission

        CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbRead", CustomContainer1.CustomForm1.ReadPermission, False)
        CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbWrite", CustomContainer1.CustomForm1.WritePermission, False)

    End Sub

    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles btnSetting.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine open showdialog form.

        frmClientSettings.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Shift+Delete adds the current text to a bracketed list read through InputGet for excmenu and
    ''' removes it from the drop-down. Shift+Enter removes it from that list again. Each path writes
    ''' the list back through InputClear, InputAdd and InputUpdate. Example: a stored "[Visit]" with
    ''' text "Call" becomes "[Visit][Call]" on Shift+Delete, and Shift+Enter on "Visit" later leaves
    ''' "[Call]".
    ''' </summary>
    Private Sub txtDescription_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDescription.KeyDown
        Dim sString As String
        Dim i As Integer

        sString = ""

        If e.Shift = True And e.KeyCode = Keys.Delete Then
            For i = 0 To txtDescription.Items.Count - 1
                ' Only text that exactly matches an item is acted on. The first match is handled
                ' and the method returns at once, because removing item i shifts the indices the
                ' loop is walking.
                If txtDescription.Text = txtDescription.Items(i) Then
                    ' If InputSelectID returns False, sString stays empty, so the list written
                    ' back holds only the current name.
                    If InputSelectID("trwd", 1, 0, 0) Then
                        sString = InputGet("excmenu", 2, False, 0)
                    End If
                    InputCloseSelect(0)
                    ' The name is appended only if "[name]" is not already present, so a repeated
                    ' Shift+Delete does not add it twice.
                    If InStr(sString, "[" & txtDescription.Text & "]") = 0 Then sString = sString & "[" & txtDescription.Text & "]"
                    InputClear("trwd")
                    InputAdd(sString, "excmenu", 2, False)
                    InputUpdate(1, False, 0)

                    txtDescription.Items.RemoveAt(i)

                    Exit Sub
                End If
            Next
        End If

        If e.Shift = True And e.KeyCode = Keys.Enter Then
            'Save
            If InputSelectID("trwd", 1, 0, 0) Then
                sString = InputGet("excmenu", 2, False, 0)
            End If
            InputCloseSelect(0)

            ' Replace removes every "[name]" occurrence. The list is written back even when the
            ' name was not in it.
            sString = Replace(sString, "[" & txtDescription.Text & "]", "")

            InputClear("trwd")
            InputAdd(sString, "excmenu", 2, False)
            InputUpdate(1, False, 0)
        End If

    End Sub

    ''' <summary>
    ''' The shared AutoCompleteCombo_KeyUp helper is used only when the combo's AutoCompleteMode is
    ''' None (0).
    ''' </summary>
    Private Sub txtDescription_KeyUp(sender As Object, e As KeyEventArgs) Handles txtDescription.KeyUp
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'Used to apply AutoComplete Combo to textbox

        If txtDescription.AutoCompleteMode <> 0 Then
            Exit Sub
        End If

        Call AutoCompleteCombo_KeyUp(txtDescription, e)

    End Sub

    ''' <summary>
    ''' Like the KeyUp handler, AutoCompleteCombo_Leave runs only when AutoCompleteMode is None (0).
    ''' </summary>
    Private Sub txtDescription_Leave(sender As Object, e As EventArgs) Handles txtDescription.Leave
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'Used to apply AutoCompleteCombo_Leave for the AutoComplete combo.
        'Replacement Code: COMBO_LEAVE

        If txtDescription.AutoCompleteMode <> 0 Then
            Exit Sub
        End If

        Call AutoCompleteCombo_Leave(txtDescription)

    End Sub

    ''' <summary>
    ''' For FormType 1, maps the chosen description to a client type id by scanning the stored pairs
    ''' glbClientTypeName{i} and glbClientTypeID{i} for i from 0 to glbClientType_Count - 1, then
    ''' calls UpdateGroup. ClientFilterID starts at 0, so a name with no match leaves it at 0, and
    ''' when several names match, the last one wins. Example: with count 2, names "Adult" and
    ''' "Child" and text "Child", the id stored under glbClientTypeID1 is used.
    ''' </summary>
    Private Sub txtDescription_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txtDescription.SelectedIndexChanged
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'Used to update the combo according to user.
        'Replacement Code: GRP_COMBO_SELECTED

        If CustomContainer1.CustomForm1.FormType = 1 Then
            CustomContainer1.CustomForm1.ClientFilterID = 0

            ' Val turns a missing or non-numeric count into 0, and a count of 0 or less skips the
            ' loop.
            Dim ToCount As Long = Val(CustomContainer1.CustomForm1.LoadFieldKey(-1, 31851, "glbClientType_Count", -1))
            Dim i As Long

            For i = 0 To ToCount - 1
                If CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, "glbClientTypeName" + JStrL(i), -1) = txtDescription.Text Then
                    CustomContainer1.CustomForm1.ClientFilterID = CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, "glbClientTypeID" + JStrL(i), -1)
                End If
            Next i
            CustomContainer1.CustomForm1.UpdateGroup()
        End If
    End Sub

    ''' <summary>
    ''' The link dialog receives the service IDCode, the stored description field and the current
    ''' client field list. After it closes, its FieldList and DescriptionField replace CustomForm1's
    ''' values.
    ''' </summary>
    Private Sub btnLinkClientFields_Click(sender As Object, e As EventArgs) Handles btnLinkClientFields.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine takes user to frmLinkClientFields form.
        'Replacement Code: GRP_LINKSERVICEFIELDS
        'Incident: 4059

        frmLinkClientFields.ServiceName = CustomContainer1.CustomForm1.IDCode
        frmLinkClientFields.DescriptionField = CustomContainer1.CustomForm1.LoadFieldKey(-1, 37571, "glbDescriptionField", -1)
        frmLinkClientFields.FieldList = CustomContainer1.CustomForm1.ClientFields
        frmLinkClientFields.ShowDialog(Me)
        CustomContainer1.CustomForm1.ClientFields = frmLinkClientFields.FieldList
        CustomContainer1.CustomForm1.DescriptionField = frmLinkClientFields.DescriptionField

    End Sub

    ''' <summary>
    ''' In normal mode, gEditMode 0, the service module help opens at a topic that
    ''' ConvertCodeToNumber derives from IDCode. Any other mode opens the design help with no topic.
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        On Error Resume Next

        If gEditMode = 0 Then
            LaunchHelp("servicemodules.html", ConvertCodeToNumber(CustomContainer1.CustomForm1.IDCode))
        Else
            LaunchHelp("h_design.html", "")
        End If
    End Sub

    Private Sub txtServiceName_TextChanged(sender As Object, e As EventArgs) Handles txtServiceName.TextChanged

    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to show or hide the settings panel on click of settings button.
        'Replacement Code: BUT_SETTINGS_DEFAULT

        If pnlSettings.Visible Then
            pnlSettings.Visible = False
        Else
            pnlSettings.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' pnlSettingsHover records that the pointer has rested on the settings panel. It is set here
    ''' and is not reset by the leave handler below.
    ''' </summary>
    Private Sub pnlSettings_MouseHover(sender As Object, e As EventArgs) Handles pnlSettings.MouseHover
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to Mouse Hover click method.

        pnlSettingsHover = True

    End Sub

    Private Sub pnlSettings_MouseLeave(sender As Object, e As EventArgs) Handles pnlSettings.MouseLeave
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to Mouse leave click method.

        If pnlSettings.Visible = True And pnlSettingsHover = True Then
        End If

    End Sub

    Private Sub pnlSettings_Paint(sender As Object, e As PaintEventArgs) Handles pnlSettings.Paint

    End Sub

    ''' <summary>
    ''' Writes the form's GetFormData text to code.txt under gTempPath, replacing any earlier copy,
    ''' and opens it with notepad.exe. The writer is closed first so the text is flushed to disk
    ''' before the file is opened.
    ''' </summary>
    Private Sub btnViewCode_Click(sender As Object, e As EventArgs) Handles btnViewCode.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to open the "code.txt" file in gemporary folder.

        Dim sw As StreamWriter = File.CreateText(gTempPath + "code.txt")
        sw.Write(CustomContainer1.CustomForm1.GetFormData())
        sw.Close()
        OpenProcess(gTempPath + "code.txt", "notepad.exe")

    End Sub

    Private Sub btnAdd_GotFocus(sender As Object, e As EventArgs) Handles btnAdd.GotFocus

    End Sub

    ''' <summary>
    ''' Loads the stored glbKeyboardShortcut into the dialog and saves the dialog's value back after
    ''' it closes, even if it is unchanged. Unlike the other dialogs here, this one is shown without
    ''' an owner.
    ''' </summary>
    Private Sub btnKeyboardShortcut_Click(sender As Object, e As EventArgs) Handles btnKeyboardShortcut.Click
        On Error Resume Next

        '-------------------- Code Purpose --------------------
        'This subroutine is used to include keyboard shortcut to a service.
        'Replacement Code: CLICK_KEYBOARDSHORTCUT

        '------------------------ Incident ---------------------
        'Incident: 4059

        frmKeyboardShortcut.Keyboard = CustomContainer1.CustomForm1.LoadFieldKey(-1, 35655, "glbKeyboardShortcut", -1)
        frmKeyboardShortcut.ShowDialog()
        CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbKeyboardShortcut", frmKeyboardShortcut.Keyboard, False)

    End Sub

    ''' <summary>
    ''' Every text change, including each keystroke, is passed to NameFormatField.
    ''' </summary>
    Private Sub txtDescription_TextChanged(sender As Object, e As EventArgs) Handles txtDescription.TextChanged
        '-------------------- Code Purpose --------------------
        'This subroutine is used to reset the text of description field.

        NameFormatField(txtDescription)

    End Sub

    ''' <summary>
    ''' The trimmed age brackets text is saved under glbAgeBrackets each time the box loses focus,
    ''' whether or not it changed.
    ''' </summary>
    Private Sub txtAgeBrackets_LostFocus(sender As Object, e As EventArgs) Handles txtAgeBrackets.LostFocus
        '-------------------- Code Purpose --------------------
        'This subroutine is used to update the age bracket field.
        'Replacement Code: FRM_CF_LOSE_AG

        CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbAgeBrackets", Trim(txtAgeBrackets.Text), False)
    End Sub

    Private Sub txtAgeBrackets_TextChanged(sender As Object, e As EventArgs) Handles txtAgeBrackets.TextChanged

    End Sub

    Private Sub Grid_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The drop list editor, ListID 1, opens only when AccessLevelCheck for A017 passes.
    ''' </summary>
    Private Sub edit_list_Click(sender As Object, e As EventArgs) Handles edit_list.Click
        '-------------------- Code Purpose --------------------
        'This subroutine is used to edit the data list.
        'Incident: 36811

        If AccessLevelCheck("A017", True) Then

            frmDropList.ListID = 1
            frmDropList.ShowDialog(Me)

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the two lookup lists and the controls that show them; the find and GetRefSource
    ''' functions search only these lists. The order of the reason list sets each reason's index:
    ''' indices 0 to 9 are the checked list items in the same order and map to rdReason1 to
    ''' rdReason10 in checkRadio and IsMainReasonRadio. Inserting or reordering reasons therefore
    ''' shifts those pairings.
    ''' </summary>
    Public Sub InitReasonsForAssistance()
        Dim Reason As ReasonsForAssistance
        Dim i As Integer

        'Uncheck
        For i = 1 To CheckedListBoxReasonsForAssistance.Items.Count - 1
            CheckedListBoxReasonsForAssistance.SetItemCheckState(i, CheckState.Unchecked)
        Next
        pnlReason.Visible = False
        ' The panel is hidden and the reason list cleared so that repeated calls do not add the
        ' entries twice.
        listReasonsForAssistance.Clear()

        Reason = New ReasonsForAssistance
        Reason.Name = "Physical health"
        Reason.Code = "PHYSICAL"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Mental health"
        Reason.Code = "MENTAL"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Personal and family safety"
        Reason.Code = "PERSONAL"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Age-appropriate development"
        Reason.Code = "AGE"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Community participation & networks"
        Reason.Code = "COMMUNITY"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Family functioning"
        Reason.Code = "FAMILY"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Money management"
        Reason.Code = "MONEY"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Education / employment"
        Reason.Code = "EMPLOYMENT"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Material wellbeing"
        Reason.Code = "MATERIAL"
        listReasonsForAssistance.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Housing"
        Reason.Code = "HOUSING"
        listReasonsForAssistance.Add(Reason)

        'set combo items

        CheckedListBoxReasonsForAssistance.Items.Clear()
        ' The checked list is refilled from the list in order, which keeps each item's index equal
        ' to its index in listReasonsForAssistance.
        For Each Reason In listReasonsForAssistance
            CheckedListBoxReasonsForAssistance.Items.Add(Reason.Name)
        Next

        'REF SOURCE

        listRefSource.Clear()

        ' Referral sources use the same type but a separate list. Codes such as COMMUNITY and
        ' EMPLOYMENT appear in both lists, and each lookup searches only one of them, so the
        ' repeats do not collide.
        Reason = New ReasonsForAssistance
        Reason.Name = "Community services agency"
        Reason.Code = "COMMUNITY"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Educational agency"
        Reason.Code = "EDUCATIONAL"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Internal"
        Reason.Code = "INTERNAL"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Legal agency"
        Reason.Code = "LEGAL"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Employment/ job placement agency"
        Reason.Code = "EMPLOYMENT"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Centrelink / DHS"
        Reason.Code = "CENTRELINK"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Other agency"
        Reason.Code = "OTHERAGENCY"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Self"
        Reason.Code = "SELF"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Friends"
        Reason.Code = "FRIENDS"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "General Medical Practitioner"
        Reason.Code = "GP"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Other party"
        Reason.Code = "OTHERPARTY"
        listRefSource.Add(Reason)

        Reason = New ReasonsForAssistance
        Reason.Name = "Not stated/inadequately described"
        Reason.Code = "NOTSTATED"
        listRefSource.Add(Reason)


        'set combo items
        cmbRefSource.Items.Clear()
        ' cmbRefSource shows names only; GetRefSourceCode and GetRefSource convert between a shown
        ' name and its stored code.
        For Each Reason In listRefSource
            cmbRefSource.Items.Add(Reason.Name)
        Next

    End Sub

    ''' <summary>
    ''' Checks rdReason1 to rdReason10 for index 0 to 9. A call is ignored unless more than
    ''' 10,000,000 ticks, one second, have passed since the last accepted call. An accepted index
    ''' outside 0 to 9 checks nothing but still restarts the window. Example: calls at 0.0 s and 0.5
    ''' s check only the first index, and a call at 1.2 s is accepted.
    ''' </summary>
    Public Sub checkRadio(index As Integer)
        'check if Mark Radio has been accessed - prevent double access for functions by thread
        If ((Now.Ticks - timeCheckRadio) > 10000000) Then
            Select Case index
                Case 0
                    rdReason1.Checked = True
                Case 1
                    rdReason2.Checked = True
                Case 2
                    rdReason3.Checked = True
                Case 3
                    rdReason4.Checked = True
                Case 4
                    rdReason5.Checked = True
                Case 5
                    rdReason6.Checked = True
                Case 6
                    rdReason7.Checked = True
                Case 7
                    rdReason8.Checked = True
                Case 8
                    rdReason9.Checked = True
                Case 9
                    rdReason10.Checked = True
                Case Else
            End Select
            timeCheckRadio = Now.Ticks
        End If
    End Sub

    Private Sub cmbReasonsForAssistance_Click(sender As Object, e As EventArgs) Handles cmbReasonsForAssistance.Click
        Dim Index As Integer
        Dim i As Integer
        Dim sText As String
        Dim lp As Integer
        Dim selectedIndex As Integer

        ' The panel opens only when it is hidden and more than one second has passed since
        ' timeHideCheckboxList. Otherwise the click closes it through LostFocusReasons.
        If pnlReason.Visible = False And ((Now.Ticks - timeHideCheckboxList) > 10000000) Then

            ' IsStartingRadio stops the ItemCheck handler from choosing a main reason while the
            ' boxes are restored from the combo text here.
            IsStartingRadio = True

            pnlReason.Visible = True
            pnlReason.Left = cmbReasonsForAssistance.Left

            'Uncheck
            For i = 0 To CheckedListBoxReasonsForAssistance.Items.Count - 1
                CheckedListBoxReasonsForAssistance.SetItemCheckState(i, CheckState.Unchecked)
            Next

            'Browse Each Reason for Assistance and check the checkbox
            sText = ""
            Index = 0 'default case
            ' The loop runs while getNextAssistanceCode returns True, and each code it leaves in
            ' sText is checked. A "@" after the first character also makes that reason the main
            ' radio, while a leading "@" gives lp 0 and does not. Example: "MONEY@" finds index 6,
            ' checks item 6 and checks rdReason7.
            If getNextAssistanceCode(Index, cmbReasonsForAssistance.Text, sText) Then
                Do
                    lp = sText.IndexOf("@")
                    sText = Replace(sText, "@", "")
                    ' A code not found in the list gives index 0, so the first item is checked.
                    selectedIndex = findReasonIndexFromCode(sText)

                    If lp > 0 Then
                        checkRadio(selectedIndex) 'sub will check only if not checked before
                    End If

                    CheckedListBoxReasonsForAssistance.SetItemChecked(selectedIndex, True)

                Loop While getNextAssistanceCode(Index, cmbReasonsForAssistance.Text, sText) = True
            End If

            IsStartingRadio = False
        Else
            LostFocusReasons()
            pnlReason.Visible = False
        End If
    End Sub

    Private Sub cmbReasonsForAssistance_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbReasonsForAssistance.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Returns the code for an exact name match in the reason list, or an empty string when no name
    ''' matches.
    ''' </summary>
    Public Function findReasonCode(Name As String)
        Dim Reason As ReasonsForAssistance

        For Each Reason In listReasonsForAssistance
            If Reason.Name = Name Then
                Return Reason.Code
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Returns the index of the first reason with this code, or 0 when none matches, which is the
    ''' same value as a match on the first entry.
    ''' </summary>
    Public Function findReasonIndexFromCode(Code As String)
        Dim i As Integer

        For i = 0 To listReasonsForAssistance.Count - 1
            If listReasonsForAssistance.Item(i).Code = Code Then
                Return i
            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Returns the index of the first reason with this name, or 0 when none matches, which is the
    ''' same value as a match on the first entry.
    ''' </summary>
    Public Function findReasonIndexFromName(Name As String)
        Dim i As Integer

        For i = 0 To listReasonsForAssistance.Count - 1
            If listReasonsForAssistance.Item(i).Name = Name Then
                Return i
            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Maps a referral source name to its code, or returns an empty string when no name matches.
    ''' </summary>
    Public Function GetRefSourceCode(RefSource As String)
        Dim Reason As ReasonsForAssistance

        For Each Reason In listRefSource
            If Reason.Name = RefSource Then
                Return Reason.Code
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Maps a referral source code back to its name, the reverse of GetRefSourceCode, or returns an
    ''' empty string when no code matches.
    ''' </summary>
    Public Function GetRefSource(RefSource As String)
        Dim Reason As ReasonsForAssistance

        For Each Reason In listRefSource
            If Reason.Code = RefSource Then
                Return Reason.Name
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so CheckedItems still holds the earlier
    ''' state. When no box was checked yet, the box being changed becomes the main reason through
    ''' checkRadio. Nothing happens while IsStartingRadio is True during the combo click's restore.
    ''' </summary>
    Private Sub CheckedListBoxReasonsForAssistance_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBoxReasonsForAssistance.ItemCheck
        Dim isSelected As Boolean
        Dim item As Object

        If IsStartingRadio = False Then

            'handle unselect
            isSelected = False
            For Each item In CheckedListBoxReasonsForAssistance.CheckedItems
                isSelected = True
            Next
            If isSelected = False Then
                checkRadio(e.Index)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the radio paired with index is checked, rdReason1 for 0 through
    ''' rdReason10 for 9. Any other index gives False.
    ''' </summary>
    Public Function IsMainReasonRadio(index As Integer) As Boolean

        If (rdReason1.Checked = True And index = 0) Then
            Return True
        ElseIf (rdReason2.Checked = True And index = 1) Then
            Return True
        ElseIf (rdReason3.Checked = True And index = 2) Then
            Return True
        ElseIf (rdReason4.Checked = True And index = 3) Then
            Return True
        ElseIf (rdReason5.Checked = True And index = 4) Then
            Return True
        ElseIf (rdReason6.Checked = True And index = 5) Then
            Return True
        ElseIf (rdReason7.Checked = True And index = 6) Then
            Return True
        ElseIf (rdReason8.Checked = True And index = 7) Then
            Return True
        ElseIf (rdReason9.Checked = True And index = 8) Then
            Return True
        ElseIf (rdReason10.Checked = True And index = 9) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Leaving the checked list runs the same LostFocusReasons call as the click that closes the
    ''' combo.
    ''' </summary>
    Private Sub CheckedListBoxReasonsForAssistance_LostFocus(sender As Object, e As EventArgs) Handles CheckedListBoxReasonsForAssistance.LostFocus
        LostFocusReasons()
    End Sub

    Private Sub CheckedListBoxReasonsForAssistance_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedListBoxReasonsForAssistance.SelectedIndexChanged

    End Sub

End Class

' Handles the calendar window's menus, its tab strip, and the creating and deleting of calendars.
' When a tab is selected, the code restores that tab's highlighted list items and calls the
' matching index-change routine. That routine works out the active calendar ID, fills the per-list
' name and read/write slots, and passes a SQL filter to LoadItems. UpdateTitleBar then copies the
' slot chosen by nList into nAllowRead/nAllowWrite and sets the caption, so it has to run after
' the index-change routine. A DeepSkyBlue back colour marks the single active item and LightBlue
' marks the other items in a multi-selection. Both colours are read back later as selection state.
Partial Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the permission and name slots for the current nList into the shared globals and
    ''' writes the caption for the send mode shown in cmbTypeSend. If the text is none of the three
    ''' modes, nothing changes. Because of On Error Resume Next, a failing step such as an nList
    ''' outside the array bounds is skipped, and the lines after it still run.
    ''' </summary>
    Public Sub UpdateTitleBar()
        On Error Resume Next

        If cmbTypeSend.Text = "Calendar" Then 'Calendar

            gPlannerName = nIndexSelectedName(nList)

            nAllowRead = nIndexAllowRead(nList)
            nAllowWrite = nIndexAllowWrite(nList)

            lblCalendar.Text = "Save to calendar: " & gPlannerName

        ElseIf cmbTypeSend.Text = "Message" Then
            ' Message mode takes the name from nUserID rather than from the list slot. It also
            ' treats messages as seen: it calls FlagMessage with False for the current employee,
            ' hides the new-message label, resets gNewCalendarItem and stops the colour timer on
            ' frmMain.
            gPlannerName = GetEmployeeDisplayName(nUserID)
            nAllowRead = nIndexAllowRead(nList)
            nAllowWrite = nIndexAllowWrite(nList)
            lblCalendar.Text = "Send message to: " & gPlannerName
            gViewedMessages = True
            FlagMessage(gEmployeeID, False)
            frmMain.lblNewMessages.Visible = False
            gNewCalendarItem = False
            frmMain.TimerColorChange.Enabled = False

        ElseIf cmbTypeSend.Text = "List" Then                    'List

            gPlannerName = nIndexSelectedName(nList)

            nAllowRead = nIndexAllowRead(nList)
            nAllowWrite = nIndexAllowWrite(nList)

            lblCalendar.Text = "Save to list: " & gPlannerName

        End If
    End Sub


    Private Sub QuickContactToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Detaches the client from the pending new item and, when one is loaded, from the current item
    ''' too. The details text is then redrawn from the cleared IDs.
    ''' </summary>
    Private Sub NewClientToolStripMenuItem_Click(sender As Object, e As EventArgs)
        On Error Resume Next

        UpdateClient(0)
        NewListItem.ClientID = 0

        If Not IsNothing(CurrentItem) Then
            CurrentItem.ClientID = 0
            UpdateCurrentItem()
        End If

        UpdateDetailsText()

    End Sub

    ''' <summary>
    ''' Starts a blank entry that follows the previous one in time. The duration is read into
    ''' nDuration before ClearItem, so the start moves by the duration as it was before the clear.
    ''' </summary>
    Public Sub NewClick()
        On Error Resume Next

        Dim nDuration As Date
        nDuration = Duration.Value

        ClearItem()
        nSelectedClientID = 0
        gIDSelected = 0

        ' Duration is kept as a Date, so its time part is turned into minutes. For example, 1:15
        ' gives 1*60+15 = 75, which moves a 9:00 start to 10:15.
        StartTime.Value = DateAdd(DateInterval.Minute, nDuration.Hour * 60 + nDuration.Minute, StartTime.Value)
        ' Unlike the start, the end is moved by Duration.Value as it stands after ClearItem has
        ' run.
        EndTime.Value = DateAdd(DateInterval.Minute, Duration.Value.Hour * 60 + Duration.Value.Minute, EndTime.Value)


        UpdateDetailsText()
        lblLink.Visible = True
        lblUnlink.Visible = True

        ' Gives the save button an orange background with white text.
        btnSave.BackColor = Color.FromArgb(255, 240, 140, 95)
        btnSave.ForeColor = Color.FromArgb(255, 255, 255, 255)


    End Sub

    Private Sub lblNew_Click(sender As Object, e As EventArgs) Handles lblNew.Click
        NewClick()
    End Sub

    ''' <summary>
    ''' Each scale handler passes the same index to SelectScaleOption and UpdateScaleDatabase. The
    ''' indexes 0 to 5 follow the menu order from five minutes to sixty minutes, so index 3 means
    ''' fifteen minutes.
    ''' </summary>
    Private Sub FiveMinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FiveMinutesToolStripMenuItem.Click
        On Error Resume Next

        Call SelectScaleOption(0)
        Call UpdateScaleDatabase(0)

    End Sub

    Private Sub SixMinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SixMinutesToolStripMenuItem.Click
        On Error Resume Next

        Call SelectScaleOption(1)
        Call UpdateScaleDatabase(1)

    End Sub

    Private Sub TenMinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TenMinutesToolStripMenuItem.Click
        On Error Resume Next

        Call SelectScaleOption(2)
        Call UpdateScaleDatabase(2)

    End Sub

    Private Sub FifteenMinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FifteenMinutesToolStripMenuItem.Click
        On Error Resume Next

        Call SelectScaleOption(3)
        Call UpdateScaleDatabase(3)

    End Sub

    Private Sub ThirtyMinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ThirtyMinutesToolStripMenuItem.Click
        On Error Resume Next

        Call SelectScaleOption(4)
        Call UpdateScaleDatabase(4)

    End Sub

    Private Sub SixtyMinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SixtyMinutesToolStripMenuItem.Click
        On Error Resume Next

        Call SelectScaleOption(5)
        Call UpdateScaleDatabase(5)

    End Sub



    ''' <summary>
    ''' Each view handler passes one index to both SelectViewOption and UpdateViewDatabase. The
    ''' indexes run from 0 to 6 in menu order.
    ''' </summary>
    Private Sub DayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DayToolStripMenuItem.Click
        On Error Resume Next

        Call SelectViewOption(0)
        Call UpdateViewDatabase(0)

    End Sub

    Private Sub DaysToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DaysToolStripMenuItem.Click
        On Error Resume Next

        Call SelectViewOption(1)
        Call UpdateViewDatabase(1)

    End Sub


    Private Sub DaysToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DaysToolStripMenuItem1.Click
        On Error Resume Next

        Call SelectViewOption(2)
        Call UpdateViewDatabase(2)

    End Sub


    Private Sub DaysToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles DaysToolStripMenuItem2.Click
        On Error Resume Next

        Call SelectViewOption(3)
        Call UpdateViewDatabase(3)

    End Sub


    Private Sub DaysToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles DaysToolStripMenuItem3.Click
        On Error Resume Next

        Call SelectViewOption(4)
        Call UpdateViewDatabase(4)

    End Sub

    Private Sub DaysToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles DaysToolStripMenuItem4.Click
        On Error Resume Next

        Call SelectViewOption(5)
        Call UpdateViewDatabase(5)

    End Sub


    Private Sub DaysToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles DaysToolStripMenuItem5.Click
        On Error Resume Next

        Call SelectViewOption(6)
        Call UpdateViewDatabase(6)

    End Sub


    Private Sub DateToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the settings only when the current slot grants read access. ReportID is built from the
    ''' selected tab: tab 2 gives -500 - 2 = -502. The filter dialog and then the note dialog are
    ''' shown modally, one after the other.
    ''' </summary>
    Private Sub MyCalendarSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MyCalendarSettingsToolStripMenuItem.Click
        On Error Resume Next

        If Not nAllowRead Then
            MsgBox("You don't have read access")
        Else

            frmNote.FormType = 1
            frmNote.CaseNoteID = 0
            frmNote.ReportID = -500 - nTabIndexSelected
            frmNote.Service = "Planner"

            frmCalenderFilter.ShowDialog(Me)
            frmNote.ShowDialog(Me)

        End If
    End Sub


    ''' <summary>
    ''' Selecting runs before the tab changes, so e.TabPageIndex is the tab being moved to. The
    ''' calendar ID and the delete and permission buttons are reset here, and the index-change
    ''' routines turn them back on when a single calendar the user may manage is chosen.
    ''' </summary>
    Private Sub TabControl1_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Selecting
        On Error Resume Next

        Dim nBoolean As Boolean
        Dim ii As Integer

        nCalendarID = 0
        nListTypeSelected = e.TabPageIndex

        btnDeleteCalendar.Enabled = False
        btnPermission.Enabled = False

        If e.TabPageIndex = 0 Then    'User

            btnCreateCalendar.Enabled = False
            btnDeleteCalendar.Enabled = False
            btnPermission.Enabled = False

            ' The user tab cannot show page 2 of TabControl2, so it falls back to page 1.
            If e.TabPageIndex = 0 And TabControl2.SelectedIndex = 2 Then
                TabControl2.SelectedIndex = 1
            End If

            nBoolean = False

            ' Rebuilds the selection from the DeepSkyBlue marker left by the last visit. If no
            ' item carries it, the first item is selected, and an empty list selects nothing.
            For ii = 0 To lvUsers.Items.Count - 1
                If lvUsers.Items(ii).BackColor = Color.DeepSkyBlue Then
                    lvUsers.Items(ii).Selected = True
                    nBoolean = True
                Else
                    lvUsers.Items(ii).Selected = False
                End If
            Next

            If nBoolean = False And lvUsers.Items.Count > 0 Then
                lvUsers.Items(0).Selected = True
            End If

            lvUsers.Select()
            UserIndexChange()

        Else

            ' Only the non-user tabs can create calendars. nListTypeSelected, set above from the
            ' tab index, becomes the type of the new calendar.
            btnCreateCalendar.Enabled = True

            If e.TabPageIndex = 1 Or e.TabPageIndex = 2 Then
                TabControl2.SelectedIndex = 1
            End If

            ' The personal tab uses page 2 of TabControl2, while groups and locations use page 1.
            If e.TabPageIndex = 3 Then
                TabControl2.SelectedIndex = 2
            End If

            If e.TabPageIndex = 1 Then    'Groups
                nBoolean = False

                For ii = 0 To lvGroup.Items.Count - 1
                    If lvGroup.Items(ii).BackColor = Color.DeepSkyBlue Then
                        lvGroup.Items(ii).Selected = True
                        nBoolean = True
                    Else
                        lvGroup.Items(ii).Selected = False
                    End If
                Next

                If nBoolean = False And lvGroup.Items.Count > 0 Then
                    lvGroup.Items(0).Selected = True
                End If

                lvGroup.Select()

                GroupIndexChange()

            ElseIf e.TabPageIndex = 2 Then    'Locations

                nBoolean = False
                For ii = 0 To lvLocation.Items.Count - 1
                    If lvLocation.Items(ii).BackColor = Color.DeepSkyBlue Then
                        lvLocation.Items(ii).Selected = True
                        nBoolean = True
                    Else
                        lvLocation.Items(ii).Selected = False
                    End If
                Next

                If nBoolean = False And lvLocation.Items.Count > 0 Then
                    lvLocation.Items(0).Selected = True
                End If

                lvLocation.Select()

                LocationIndexChange()

            ElseIf e.TabPageIndex = 3 Then    'Personal
                ' The personal tab always selects only the first item, regardless of any earlier
                ' highlight.
                For ii = 0 To lvList.Items.Count - 1
                    If ii = 0 Then
                        lvList.Items(ii).Selected = True
                    Else
                        lvList.Items(ii).Selected = False
                    End If
                Next
                lvList.Select()

                ListIndexChange()

            End If

        End If


        ' nList is set only after the index-change routines have run. Those routines read nList
        ' for nIndexSelected before a single selection changes it, so until then it still holds
        ' the previous tab's value.
        nList = e.TabPageIndex

        Call UpdateTitleBar()


    End Sub

    ''' <summary>
    ''' Clears the shared name dialog and sets its ID to 0 before showing it.
    ''' </summary>
    Private Sub btnCreateCalendar_Click(sender As Object, e As EventArgs) Handles btnCreateCalendar.Click
        On Error Resume Next

        frmNameDescription.ID = 0
        frmNameDescription.txtName.Text = ""
        frmNameDescription.txtDescription.Text = ""

        frmNameDescription.ShowDialog(Me)

        ' Creation stops unless the dialog was ended with OK.
        If frmNameDescription.DialogResult <> DialogResult.OK Then Exit Sub

        ' Builds the new tcalendar row with the Input helpers. Read and write permissions both
        ' start as the creator's bracketed ID followed by [-1]. The InStr checks in the
        ' index-change routines treat [-1] as access for every user. Scale "3" and view "2" are
        ' the same indexes the menus use, so the default scale is fifteen minutes.
        InputClear("tcalendar")
        InputAdd(GenerateCalendarColor(), "color", 2, False)
        InputAdd(JStrL(nListTypeSelected), "type", 0, False)
        InputAdd(JStrL(gEmployeeID), "emp_id", 0, False)
        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
        InputAdd(frmNameDescription.txtName.Text, "name", 2, False)
        InputAdd(frmNameDescription.txtDescription.Text, "description", 2, False)
        InputAdd("[" + JStrL(gEmployeeID) + "][-1]", "permread", 2, False)
        InputAdd("[" + JStrL(gEmployeeID) + "][-1]", "permwrite", 2, False)
        InputAdd("3", "scale", 2, False)
        InputAdd("2", "view", 2, False)
        ' The row key comes from GenerateCalendarID. The list views are rebuilt afterwards so the
        ' new calendar appears.
        InputUpdate(GenerateCalendarID(), True, 0)

        Call WriteLog("CREATE", "Calendar " & frmNameDescription.txtName.Text, 0, 0)

        CreateListView()

    End Sub

    Private Sub btnDeleteCalendar_Click(sender As Object, e As EventArgs) Handles btnDeleteCalendar.Click
        On Error Resume Next

        Dim ReplyCalendar As Integer
        Dim sType As String

        ' Runs only after a Yes. The calendar's type is read first because the row is deleted just
        ' after.
        ReplyCalendar = MsgBox("Are you sure you want to delete " & nCalendarName & " ?", vbYesNo)

        If ReplyCalendar = vbYes Then
            sType = ""
            SelQuery("SELECT * FROM tcalendar  WHERE id='" & Str(nCalendarID) & "'", 0, 0, True)
            If slsGetRow(0) Then
                sType = InputGet("type", 0, False, 0)
            End If
            InputCloseSelect(0)

            ' Removes the calendar row and its items. Group items are removed only where user and
            ' location are 0, location items only where user and group are 0, and list items only
            ' where type is 3.
            ExeQuery("DELETE FROM tcalendar WHERE id='" + JStrL(nCalendarID) + "'", 0)
            ExeQuery("DELETE FROM tcalitem WHERE group_id='" + JStrL(nCalendarID) + "' AND user_id='0' AND location_id='0'", 0)
            ExeQuery("DELETE FROM tcalitem WHERE location_id='" + JStrL(nCalendarID) + "' AND user_id='0' AND group_id='0'", 0)
            ExeQuery("DELETE FROM tcalitem WHERE list_id='" + JStrL(nCalendarID) + "' AND type='3'", 0)
            WriteLog("DELETE", "Calendar", 0, 0)

            ' Type 3 is the personal-list kind, whose items are shown in lvListCalendar, so that
            ' view is emptied.
            If sType = "3" Then
                lvListCalendar.Items.Clear()
            End If
            nCalendarID = 0
            TabControl1.SelectedIndex = 0
        End If

        ' The lists are rebuilt whether or not the deletion was confirmed.
        CreateListView()

    End Sub

    ''' <summary>
    ''' Works out the state of the group tab from the current selection. It counts the selected
    ''' items, resets unselected items to white, and builds one group_id condition per selected item
    ''' from SubItems(4).Tag, joined by OR. With two items selected the filter holds two conditions.
    ''' With none it stays empty.
    ''' </summary>
    Public Sub GroupIndexChange()
        On Error Resume Next

        Dim ii As Integer
        Dim nUser As Long
        Dim nUserList As String
        Dim nCount As Integer

        nCalendarID = 0
        nUser = -1

        nCount = 0
        With lvGroup.SelectedIndices
            For Each ii In lvGroup.SelectedIndices
                nCount = nCount + 1
            Next

            nUserList = ""
            For ii = 0 To lvGroup.Items.Count - 1
                If .Contains(ii) = False Then
                    lvGroup.Items(ii).BackColor = Color.White
                Else
                    ' With several items selected, this slot ends up holding the highest selected
                    ' index.
                    nIndexSelected(nList) = ii
                    If Len(nUserList) > 0 Then
                        nUserList = nUserList & " OR "
                    End If
                    nUserList = nUserList + (" group_id='" + JStrL(lvGroup.Items(ii).SubItems(4).Tag) + "' ")
                End If

            Next

            ' Only a single selection sets the calendar ID, name, permissions and DeepSkyBlue
            ' marker. Read access comes from access level 1 or from the SubItems(2) tag containing
            ' [employeeID] or [-1]. Write access also covers the owner, whose ID is in the item
            ' Tag. A write tag of "[12][-1]" lets any employee add entries.
            If nCount = 1 Then
                For Each ii In lvGroup.SelectedIndices
                    If ii <> -1 Then

                        nUser = Val(lvGroup.Items(ii).Tag)
                        nSelectedUser = nUser

                        nCalendarName = lvGroup.Items(ii).SubItems(1).Text

                        nCalendarID = Val(lvGroup.Items(ii).SubItems(4).Tag)
                        nCalendarName = lvGroup.Items(ii).SubItems(1).Text
                        nIndexSelectedName(1) = nCalendarName


                        nListIndex = ii
                        nList = 1

                        If gAccessLevel = 1 Or InStr(lvGroup.Items(ii).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvGroup.Items(ii).SubItems(2).Tag, "[-1]") > 0 Then
                            nIndexAllowRead(1) = True
                        Else
                            nIndexAllowRead(1) = False
                        End If

                        If gAccessLevel = 1 Or nUser = gEmployeeID Or InStr(lvGroup.Items(ii).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvGroup.Items(ii).SubItems(3).Tag, "[-1]") > 0 Or gAccessLevel = 1 Then
                            Calendar1.AllowNew = True
                            nIndexAllowWrite(1) = True
                        Else
                            Calendar1.AllowNew = False
                            nIndexAllowWrite(1) = False
                        End If

                        lvGroup.Items(ii).BackColor = Color.DeepSkyBlue
                        Exit For
                    End If
                Next
            Else
                ' With several items selected, nCalendarID is still 0 here, so each selected item
                ' whose tag is not 0 is shaded LightBlue.
                For Each ii In lvGroup.SelectedIndices
                    If nCalendarID <> Val(lvGroup.Items(ii).SubItems(4).Tag) Then
                        lvGroup.Items(ii).BackColor = Color.LightBlue
                    End If
                Next
            End If

        End With

        ' Only the owner or access level 1 may delete the calendar or change its permissions. With
        ' a multi-selection nUser stays -1, so both buttons are turned off.
        If nUser = gEmployeeID Or gAccessLevel = 1 Then
            btnDeleteCalendar.Enabled = True
            btnPermission.Enabled = True
        Else
            btnDeleteCalendar.Enabled = False
            btnPermission.Enabled = False
        End If

        ' Loads the items matching the OR filter, which may be empty, and then refreshes the
        ' caption from the slots filled above.
        LoadItems(nUserList, False)

        UpdateTitleBar()

        ' Stops new entries when no single calendar is active, which overrides any AllowNew set
        ' above.
        If nCalendarID = 0 Then
            Calendar1.AllowNew = False
        End If

    End Sub
    ''' <summary>
    ''' Clears every highlight before the recount, so the DeepSkyBlue marker only ever reflects the
    ''' current selection.
    ''' </summary>
    Private Sub lvGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvGroup.SelectedIndexChanged
        On Error Resume Next

        Dim ii As Integer

        For ii = 0 To lvGroup.Items.Count - 1
            lvGroup.Items(ii).BackColor = Color.White
        Next

        GroupIndexChange()

    End Sub
    ''' <summary>
    ''' The personal tab always works on its first item, taking the calendar ID from
    ''' SubItems(4).Tag. An empty list leaves no active calendar.
    ''' </summary>
    Public Sub ListIndexChange()
        On Error Resume Next

        If lvList.Items.Count > 0 Then
            lvList.Items(0).BackColor = Color.DeepSkyBlue
            nCalendarID = Val(lvList.Items(0).SubItems(4).Tag)
            UpdateCalendarList()
        Else
            nCalendarID = 0
        End If

    End Sub

    ''' <summary>
    ''' Works like GroupIndexChange for the location tab. It filters on location_id and writes
    ''' permission slot 2.
    ''' </summary>
    Public Sub LocationIndexChange()
        On Error Resume Next

        Dim ii As Integer
        Dim nUser As Long
        Dim nUserList As String
        Dim nCount As Integer

        nCalendarID = 0
        nUser = -1

        nCount = 0
        With lvLocation.SelectedIndices
            For Each ii In lvLocation.SelectedIndices
                nCount = nCount + 1
            Next

            nUserList = ""
            For ii = 0 To lvLocation.Items.Count - 1
                If .Contains(ii) = False Then
                    lvLocation.Items(ii).BackColor = Color.White
                Else
                    nIndexSelected(nList) = ii
                    If Len(nUserList) > 0 Then
                        nUserList = nUserList & " OR "
                    End If
                    nUserList = nUserList + (" location_id='" + JStrL(lvLocation.Items(ii).SubItems(4).Tag) + "' ")
                End If

            Next

            If nCount = 1 Then
                For Each ii In lvLocation.SelectedIndices
                    If ii <> -1 Then

                        nUser = Val(lvLocation.Items(ii).Tag)
                        nSelectedUser = nUser

                        nCalendarName = lvLocation.Items(ii).SubItems(1).Text

                        nCalendarID = Val(lvLocation.Items(ii).SubItems(4).Tag)
                        nCalendarName = lvLocation.Items(ii).SubItems(1).Text

                        nIndexSelectedName(2) = nCalendarName

                        nListIndex = ii
                        nList = 2

                        If gAccessLevel = 1 Or InStr(lvLocation.Items(ii).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvLocation.Items(ii).SubItems(2).Tag, "[-1]") > 0 Then
                            nIndexAllowRead(2) = True
                        Else
                            nIndexAllowRead(2) = False
                        End If

                        ' Write access is granted by access level 1, ownership, the employee's
                        ' bracketed ID or [-1] in the write tag.
                        If gAccessLevel = 1 Or nUser = gEmployeeID Or InStr(lvLocation.Items(ii).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvLocation.Items(ii).SubItems(3).Tag, "[-1]") > 0 Or gAccessLevel = 1 Then
                            Calendar1.AllowNew = True
                            nIndexAllowWrite(2) = True
                        Else
                            Calendar1.AllowNew = False
                            nIndexAllowWrite(2) = False
                        End If

                        lvLocation.Items(ii).BackColor = Color.DeepSkyBlue
                        Exit For
                    End If
                Next
            Else
                For Each ii In lvLocation.SelectedIndices
                    If nCalendarID <> Val(lvLocation.Items(ii).SubItems(4).Tag) Then
                        lvLocation.Items(ii).BackColor = Color.LightBlue
                    End If
                Next
            End If

        End With

        ' As for groups, the manage buttons follow ownership or access level 1.
        If nUser = gEmployeeID Or gAccessLevel = 1 Then
            btnDeleteCalendar.Enabled = True
            btnPermission.Enabled = True
        Else
            btnDeleteCalendar.Enabled = False
            btnPermission.Enabled = False
        End If


        LoadItems(nUserList, False)

        UpdateTitleBar()

        If nCalendarID = 0 Then
            Calendar1.AllowNew = False
        End If

    End Sub

    ''' <summary>
    ''' Resets all location highlights and then recomputes them from the selection, as the group
    ''' handler does.
    ''' </summary>
    Private Sub lvLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvLocation.SelectedIndexChanged
        On Error Resume Next

        Dim ii As Integer

        For ii = 0 To lvLocation.Items.Count - 1
            lvLocation.Items(ii).BackColor = Color.White
        Next

        LocationIndexChange()

    End Sub

End Class

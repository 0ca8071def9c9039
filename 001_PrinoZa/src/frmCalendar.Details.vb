' Handles selection, permission, sharing, deletion and date/time events for the calendar form,
' keeping the list views, the grid and the current calendar item in step. Selecting a calendar in
' lvList records which list and row were chosen (nList, nListIndex, nCalendarID), and later
' permission and sharing dialogs read and write that row. Name and ID lookups scan lvUsers,
' lvGroup and lvLocation in place of querying the database. The date, time and duration handlers
' share the Loading flag so that values they set themselves do not fire the other handlers again.
' Every routine uses On Error Resume Next, so a failing statement is skipped and the next one
' runs.
Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Globalization
Imports Ionic.Zip
Imports ZedGraph

Partial Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets every row to white, then highlights each selected row and loads its calendar ID, name
    ''' and access rights into slot 3 of the nIndex arrays. With several rows selected, the last
    ''' one's values remain.
    ''' </summary>
    Sub ListSelectIndexChange()
        On Error Resume Next
        Dim nID As Long = -1
        Dim l As ListView.SelectedIndexCollection
        For i As Integer = 0 To lvList.Items.Count - 1
            lvList.Items(i).BackColor = Color.White
        Next
        l = Me.lvList.SelectedIndices
        Dim m As Integer
        For Each m In l
            nID = Val(lvList.Items(m).Tag)
            Me.lvList.Items(m).BackColor = Color.DeepSkyBlue

            nCalendarID = Val(lvList.Items(m).SubItems(4).Tag)
            nCalendarName = lvList.Items(m).SubItems(1).Text
            nIndexSelectedName(3) = nCalendarName

            ' Read access is granted at access level 1, or when the tag holds "[id]" for this
            ' employee or "[-1]". For example, with gEmployeeID 7 and a tag "[3][7]", InStr finds
            ' "[7]" at position 4. The leading bracket keeps "[7]" from matching "[17]".
            If gAccessLevel = 1 Or InStr(lvList.Items(m).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvList.Items(m).SubItems(2).Tag, "[-1]") > 0 Then
                nIndexAllowRead(3) = True
            Else
                nIndexAllowRead(3) = False
            End If

            ' Write access uses the same bracketed ID test on SubItems(3).Tag.
            If gAccessLevel = 1 Or InStr(lvList.Items(m).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvList.Items(m).SubItems(3).Tag, "[-1]") > 0 Then
                nIndexAllowWrite(3) = True
            Else
                nIndexAllowWrite(3) = False
            End If
            ' nList 3 with nListIndex tells btnPermission_Click to read and write lvList at this
            ' row.
            nListIndex = m
            nList = 3
            UpdateCalendarList()
        Next
        ' nID holds the Tag of the last selected row. With no selection it stays -1, so delete and
        ' permission stay disabled unless gEmployeeID is also -1.
        If nID = gEmployeeID Then
            btnDeleteCalendar.Enabled = True
            Me.btnPermission.Enabled = True
        Else
            btnDeleteCalendar.Enabled = False
            btnPermission.Enabled = False
        End If
        UpdateTitleBar()
    End Sub
    Private Sub lvList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvList.SelectedIndexChanged
        On Error Resume Next
        ListSelectIndexChange()
    End Sub
    ''' <summary>
    ''' nList picks the source list view: 0 users, 1 groups, 2 locations, 3 calendars.
    ''' SubItems(2).Tag holds the read list and SubItems(3).Tag the write list, in the same layout
    ''' ListSelectIndexChange reads.
    ''' </summary>
    Private Sub btnPermission_Click(sender As Object, e As EventArgs) Handles btnPermission.Click
        On Error Resume Next
        If nList = 0 Then
            frmUserPermission.UserID = Val(lvUsers.Items(nListIndex).Tag)
            frmUserPermission.WritePermission = lvUsers.Items(nListIndex).SubItems(3).Tag
            frmUserPermission.ReadPermission = lvUsers.Items(nListIndex).SubItems(2).Tag
        ElseIf nList = 1 Then
            frmUserPermission.UserID = Val(lvGroup.Items(nListIndex).Tag)
            frmUserPermission.WritePermission = lvGroup.Items(nListIndex).SubItems(3).Tag
            frmUserPermission.ReadPermission = lvGroup.Items(nListIndex).SubItems(2).Tag
        ElseIf nList = 2 Then
            frmUserPermission.UserID = Val(lvLocation.Items(nListIndex).Tag)
            frmUserPermission.WritePermission = lvLocation.Items(nListIndex).SubItems(3).Tag
            frmUserPermission.ReadPermission = lvLocation.Items(nListIndex).SubItems(2).Tag
        ElseIf nList = 3 Then
            frmUserPermission.UserID = Val(lvList.Items(nListIndex).Tag)
            frmUserPermission.WritePermission = lvList.Items(nListIndex).SubItems(3).Tag
            frmUserPermission.ReadPermission = lvList.Items(nListIndex).SubItems(2).Tag
        End If
        frmUserPermission.ShowDialog(Me)
        ' The edited permissions are written back to the row and saved only if the form is still
        ' visible after the modal dialog closes.
        If Me.Visible Then
            If nList = 0 Then
                lvUsers.Items(nListIndex).SubItems(3).Tag = frmUserPermission.WritePermission
                lvUsers.Items(nListIndex).SubItems(2).Tag = frmUserPermission.ReadPermission
            ElseIf nList = 1 Then
                lvGroup.Items(nListIndex).SubItems(3).Tag = frmUserPermission.WritePermission
                lvGroup.Items(nListIndex).SubItems(2).Tag = frmUserPermission.ReadPermission
            ElseIf nList = 2 Then
                lvLocation.Items(nListIndex).SubItems(3).Tag = frmUserPermission.WritePermission
                lvLocation.Items(nListIndex).SubItems(2).Tag = frmUserPermission.ReadPermission
            ElseIf nList = 3 Then
                lvList.Items(nListIndex).SubItems(3).Tag = frmUserPermission.WritePermission
                lvList.Items(nListIndex).SubItems(2).Tag = frmUserPermission.ReadPermission
            End If
            ' Both permission strings are stored in tcalendar on the row nCalendarID, which is the
            ' calendar recorded by ListSelectIndexChange.
            InputClear("tcalendar")
            InputAdd(frmUserPermission.ReadPermission, "permread", 2, False)
            InputAdd(frmUserPermission.WritePermission, "permwrite", 2, False)
            InputUpdate(nCalendarID, False, 0)
            WriteLog("UPDATE", "Calendar Permission", 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' Linear search of lvUsers matching the item Tag as an ID. Returns the name column, or "" when
    ''' no row matches.
    ''' </summary>
    Public Function GetUserName(ID As Long)
        On Error Resume Next
        For i As Integer = 0 To lvUsers.Items.Count - 1
            If Val(lvUsers.Items(i).Tag) = ID Then
                Return lvUsers.Items(i).SubItems(1).Text
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns the ID stored in the matching row's Tag, not the row position. Returns -1 when no
    ''' name matches, and the first match wins on duplicate names.
    ''' </summary>
    Public Function GetUserIndex(Name As String)
        On Error Resume Next
        For i As Integer = 0 To lvUsers.Items.Count - 1
            If lvUsers.Items(i).SubItems(1).Text = Name Then
                Return Val(lvUsers.Items(i).Tag)
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Group IDs live in SubItems(4).Tag, unlike users, whose ID is the item Tag. Returns "" when
    ''' none matches.
    ''' </summary>
    Public Function GetGroupName(ID As Long)
        On Error Resume Next
        For i As Integer = 0 To lvGroup.Items.Count - 1
            If Val(lvGroup.Items(i).SubItems(4).Tag) = ID Then
                Return lvGroup.Items(i).SubItems(1).Text
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Same layout as groups: the ID is in SubItems(4).Tag and the name is in column 1.
    ''' </summary>
    Public Function GetLocationName(ID As Long)
        On Error Resume Next
        For i As Integer = 0 To lvLocation.Items.Count - 1
            If Val(lvLocation.Items(i).SubItems(4).Tag) = ID Then
                Return lvLocation.Items(i).SubItems(1).Text
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Same search as GetUserIndex, but an unknown name yields 0 instead of -1.
    ''' </summary>
    Public Function GetUserID(Name As String)
        On Error Resume Next
        For i As Integer = 0 To lvUsers.Items.Count - 1
            If lvUsers.Items(i).SubItems(1).Text = Name Then
                Return Val(lvUsers.Items(i).Tag)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Returns 0 for a missing group name. Callers store that 0 directly as GroupID.
    ''' </summary>
    Public Function GetGroupID(Name As String)
        On Error Resume Next
        For i As Integer = 0 To lvGroup.Items.Count - 1
            If lvGroup.Items(i).SubItems(1).Text = Name Then
                Return Val(lvGroup.Items(i).SubItems(4).Tag)
            End If
        Next
        Return 0
    End Function
    Public Function GetLocationID(Name As String)
        On Error Resume Next
        For i As Integer = 0 To lvLocation.Items.Count - 1
            If lvLocation.Items(i).SubItems(1).Text = Name Then
                Return Val(lvLocation.Items(i).SubItems(4).Tag)
            End If
        Next
        Return 0
    End Function
    Private Sub UserToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Reads the choices made in frmCalendarSelect and converts names back to IDs, with unknown
    ''' names becoming 0. NewListItem always takes them, so the next new item inherits the sharing.
    ''' An existing CurrentListItem also takes them, and its tcalitem row is updated.
    ''' </summary>
    Sub UpdateShareCalendar()
        On Error Resume Next
        NewListItem.UserID = GetUserID(frmCalendarSelect.strUserName)
        NewListItem.UserShare = frmCalendarSelect.strUser
        NewListItem.GroupID = GetGroupID(frmCalendarSelect.strGroup)
        NewListItem.LocationID = GetLocationID(frmCalendarSelect.strLocation)
        If Not IsNothing(CurrentListItem) Then
            CurrentListItem.UserID = GetUserID(frmCalendarSelect.strUserName)
            CurrentListItem.UserShare = frmCalendarSelect.strUser
            CurrentListItem.GroupID = GetGroupID(frmCalendarSelect.strGroup)
            CurrentListItem.LocationID = GetLocationID(frmCalendarSelect.strLocation)

            InputClear("tcalitem")
            InputAdd(JStrL(CurrentListItem.UserID), "user_id", 0, False)
            InputAdd(CurrentListItem.UserShare, "user_share", 0, False)
            InputAdd(JStrL(CurrentListItem.GroupID), "group_id", 0, False)
            InputAdd(JStrL(CurrentListItem.LocationID), "location_id", 0, False)
            InputUpdate(CurrentListItem.ID, False, 0)
            WriteLog("UPDATE", "Calendar Event", 0, 0)
        End If
        UpdateDetailsText()
    End Sub
    ''' <summary>
    ''' Any subject edit reformats the field and marks the save button.
    ''' </summary>
    Private Sub cmbSubject_TextChanged(sender As Object, e As EventArgs) Handles cmbSubject.TextChanged
        On Error Resume Next
        NameFormatField(cmbSubject)
        YellowButton()
    End Sub
    ''' <summary>
    ''' Paints the save button yellow with black text. It is called after subject edits.
    ''' </summary>
    Sub YellowButton()
        btnSave.BackColor = Color.FromArgb(255, 255, 255, 0)
        btnSave.ForeColor = Color.FromArgb(255, 0, 0, 0)
    End Sub
    Private Sub btnContacts_Click(sender As Object, e As EventArgs) Handles btnContacts.Click
        On Error Resume Next
        ' Exits quietly when the A004 access check fails; the second argument is passed as True.
        If Not AccessLevelCheck("A004", True) Then
            Exit Sub
        End If
        ' The contact form is opened with source 3 only when the calendar item list has rows.
        If lvListCalendar.Items.Count = 0 Then
            MsgBox("There are no records")
        Else
            frmContact.Source = 3
            frmContact.ShowDialog(Me)
        End If
    End Sub
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchHelp("h_planner.html", "")
    End Sub
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        On Error Resume Next
        Dim nID As Long = -1
        ' Deleting requires write access on the current calendar or access level 1.
        If Not nAllowWrite And gAccessLevel <> 1 Then
            MsgBox("Access Denied")
            Exit Sub
        End If
        Dim n As ListView.SelectedIndexCollection
        n = Me.lvListCalendar.SelectedIndices
        Dim m As Integer
        For Each m In n
            ' Each selected row's Tag is the tcalitem id. The database row is deleted and logged
            ' before the list row is removed.
            nID = Val(lvListCalendar.Items(m).Tag)
            ExeQuery("DELETE FROM tcalitem WHERE id='" + JStrL(nID) + "'", 0)
            WriteLog("DELETE", "List Item", 0, 0)
            lvListCalendar.Items.RemoveAt(m)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds CurrentListItem from the selected row of lvListCalendar. The client ID comes from
    ''' SubItems(5).Tag, the subject from SubItems(2).Text and the message body from
    ''' SubItems(2).Tag.
    ''' </summary>
    Private Sub lvListCalendar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvListCalendar.SelectedIndexChanged
        On Error Resume Next
        For i As Integer = 0 To lvListCalendar.Items.Count - 1
            lvListCalendar.Items(i).BackColor = Color.White
        Next

        Dim lst As New ItemInfo
        Dim l As ListView.SelectedIndexCollection
        l = Me.lvListCalendar.SelectedIndices

        Dim m As Integer
        For Each m In l
            lvListCalendar.Items(m).BackColor = Color.DeepSkyBlue
            ' A single ItemInfo instance is reused for every selected row, so with several rows
            ' selected the last row's fields remain.
            CurrentListItem = lst
            CurrentListItem.ClientID = Val(lvListCalendar.Items(m).SubItems(5).Tag)
            CurrentListItem.ListID = Val(lvListCalendar.Items(m).Tag)
            CurrentListItem.Subject = lvListCalendar.Items(m).SubItems(2).Text
            Dim l3 As Integer = Len(lvListCalendar.Items(m).SubItems(3).Text)
            Dim l4 As Integer = Len(lvListCalendar.Items(m).SubItems(4).Text)
            ' Sharing targets are cleared to 0 and the owner is set to the signed-in employee, so
            ' the details text shows an unshared item.
            CurrentListItem.UserID = 0
            CurrentListItem.GroupID = 0
            CurrentListItem.LocationID = 0
            CurrentListItem.EmpID = gEmployeeID
            UpdateDetailsText()
            cmbSubject.Text = CurrentListItem.Subject
            RTMessage.Text = lvListCalendar.Items(m).SubItems(2).Tag
            lblWriteMessage.Visible = False
        Next
    End Sub
    Private Sub TimerCheck_Tick(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Showing the form reloads the planner; hiding it clears the current item.
    ''' </summary>
    Private Sub frmCalendar_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        On Error Resume Next
        If Me.Visible Then
            InitPlanner()
        Else
            ClearItem()
        End If
    End Sub
    Private Sub StartDate_ValueChanged(sender As Object, e As EventArgs) Handles StartDate.ValueChanged
        On Error Resume Next
        ' Loading stays True while the end date is recalculated, so EndDate_ValueChanged and
        ' similar handlers skip their own updates during that time.
        If Not Loading Then
            Loading = True
            UpdateStartDate(False)
            ' When Panel2 is visible, the end date simply copies the start date; otherwise
            ' UpdateEndDate recomputes it.
            If Panel2.Visible Then
                EndDate.Value = StartDate.Value
            Else
                UpdateEndDate()
            End If
            Loading = False
            ' These three assignments leave both ViewStart and ViewEnd on the new start date, so
            ' the calendar view collapses to that day.
            Calendar1.ViewStart = Calendar1.ViewEnd
            Calendar1.ViewEnd = StartDate.Value
            Calendar1.ViewStart = StartDate.Value
            UpdateView()
            UpdateDuration()
            AddItemToList(CurrentListItem, True)
            SortGridView()
        End If
    End Sub
    Private Sub StartTime_ValueChanged(sender As Object, e As EventArgs) Handles StartTime.ValueChanged
        On Error Resume Next
        ' nStartTimeChange lets other code set StartTime without triggering this recalculation.
        If Not Loading And Not nStartTimeChange Then
            UpdateStartDate(False)
            UpdateEndDate()
            ' nChangeEndDate is held False while the view, duration and list are refreshed, and is
            ' restored afterwards.
            nChangeEndDate = False
            UpdateView()
            UpdateDuration()
            SortGridView()
            AddItemToList(CurrentListItem, True)
            SortGridView()
            nChangeEndDate = True
        End If
    End Sub
    Private Sub cmbSelectEnd_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelectEnd.SelectedIndexChanged
        On Error Resume Next
        ' Only the exact text "End Date" shows the end date and time panel. Any other choice shows
        ' the duration panel, moved to the same spot.
        If cmbSelectEnd.Text = "End Date" Then
            pnlDateTime.Visible = True
            pnlDuration.Visible = False
        Else
            pnlDateTime.Visible = False
            pnlDuration.Top = pnlDateTime.Top
            pnlDuration.Left = pnlDateTime.Left
            pnlDuration.Visible = True
        End If
    End Sub
    Private Sub EndTime_ValueChanged(sender As Object, e As EventArgs) Handles EndTime.ValueChanged
        On Error Resume Next
        If Not Loading Then
            UpdateView()
            UpdateDuration()
        End If
    End Sub
    ''' <summary>
    ''' Derives the end from the start plus the duration. Only the Hour and Minute of Duration are
    ''' used, so durations run from 0:01 to 23:59.
    ''' </summary>
    Private Sub Duration_ValueChanged(sender As Object, e As EventArgs) Handles Duration.ValueChanged
        On Error Resume Next
        If Not Loading Then
            nChangeDuration = True
            ' Loading is set before Duration, EndDate and EndTime are assigned. Their ValueChanged
            ' handlers, including this one when re-raised, therefore do nothing.
            Loading = True
            ' Seconds are dropped from the start. For example, a start of 09:30 with a duration of
            ' 1:45 gives an end of 11:15.
            Dim dEnd As Date = New DateTime(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
            ' A zero duration is forced to one minute, so 09:30 with 0:00 becomes an end of 09:31.
            If Duration.Value.Hour = 0 And Duration.Value.Minute = 0 Then
                Duration.Value = New DateTime(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 0, 1, 0)
            End If
            ' AddHours rolls into the next day when needed, so 23:30 plus 1:00 gives 00:30 on the
            ' following date.
            dEnd = dEnd.AddHours(Duration.Value.Hour)
            dEnd = dEnd.AddMinutes(Duration.Value.Minute)
            EndDate.Value = dEnd
            EndTime.Value = dEnd
            Loading = False
            UpdateView()
            nChangeDuration = False
        End If
    End Sub
    Private Sub EndDate_ValueChanged(sender As Object, e As EventArgs) Handles EndDate.ValueChanged
        On Error Resume Next
        If Not Loading Then
            UpdateView()
            UpdateDuration()
        End If
    End Sub
    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click
        On Error Resume Next
        ' Read-only items cannot change their sharing.
        If Not IsNothing(CurrentListItem) AndAlso CurrentListItem.nReadOnly = 1 Then
            MsgBox("Read Only")
            Exit Sub
        End If
        ' The dialog is seeded with names resolved from the stored IDs, taken from the current
        ' item or from NewListItem when no item is selected.
        If Not IsNothing(CurrentListItem) Then
            frmCalendarSelect.strUserName = GetUserName(CurrentListItem.UserID)

            frmCalendarSelect.strUser = CurrentListItem.UserShare
            frmCalendarSelect.strGroup = GetGroupName(CurrentListItem.GroupID)
            frmCalendarSelect.strLocation = GetLocationName(CurrentListItem.LocationID)
            frmCalendarSelect.Type = CurrentListItem.CalendarType
        Else
            frmCalendarSelect.strUserName = GetUserName(NewListItem.UserID)
            frmCalendarSelect.strUser = NewListItem.UserShare
            frmCalendarSelect.strGroup = GetGroupName(NewListItem.GroupID)
            frmCalendarSelect.strLocation = GetLocationName(NewListItem.LocationID)
            frmCalendarSelect.Type = NewListItem.CalendarType
        End If
        frmCalendarSelect.ShowDialog(Me)

        ' Sharing is applied only if the form is still visible after the dialog. ClickSave runs
        ' either way.
        If Me.Visible Then
            UpdateShareCalendar()
        End If
        ClickSave()
    End Sub
    Sub UpdateGridList()
        On Error Resume Next
        ' The grid is refreshed only while it is shown.
        If DataGridView1.Visible Then
            UserIndexChange()
        End If
    End Sub
    Private Sub btnEmailClient_Click(sender As Object, e As EventArgs) Handles btnEmailClient.Click
        On Error Resume Next
        ' The button's Tag carries the client reference, and nothing opens while it is empty.
        If Len(btnEmailClient.Tag) > 0 Then
            frmContact.openclient(btnEmailClient.Tag, 1)
        End If
    End Sub
    Private Sub cmbTypeSend_Click(sender As Object, e As EventArgs) Handles cmbTypeSend.Click

    End Sub
    Sub ChangeInteface()
        On Error Resume Next
        ' In Calendar mode, the message box sits below the date panel. Otherwise it moves up under
        ' the subject, and the date and repeat panels are hidden.
        If cmbTypeSend.Text = "Calendar" Then
            Label2.Visible = True
            pnlDate.Visible = True
            RTMessage.Top = pnlDate.Bottom
            ' The message box stretches to 5 pixels above the save button, and the hint label sits
            ' 5 pixels inside its top.
            RTMessage.Height = btnSave.Top - RTMessage.Top - 5
            lblWriteMessage.Top = RTMessage.Top + 5
            pnlRepeat.Visible = True
            RectangleShape1.Refresh()
            lblTableCalendar.Visible = True
            lblMove.Visible = True
        Else
            RTMessage.Top = cmbSubject.Bottom + 5
            RTMessage.Height = btnSave.Top - RTMessage.Top - 5
            lblWriteMessage.Top = RTMessage.Top + 5
            RectangleShape1.Refresh()
            Label2.Visible = False
            pnlDate.Visible = False
            pnlRepeat.Visible = False
            lblTableCalendar.Visible = False
            lblMove.Visible = False
        End If
        lblLink.Visible = True
        lblUnlink.Visible = True
    End Sub
    Private Sub cmbTypeSend_TextChanged(sender As Object, e As EventArgs) Handles cmbTypeSend.TextChanged
        On Error Resume Next
        ChangeInteface()
    End Sub
    Sub RedrawCalendar()
        On Error Resume Next
        ' Tab 0 redraws by user, tab 1 by group and tab 2 by location. Any other tab does nothing.
        If TabControl1.SelectedIndex = 0 Then
            UserIndexChange()
        ElseIf TabControl1.SelectedIndex = 1 Then
            GroupIndexChange()
        ElseIf TabControl1.SelectedIndex = 2 Then
            LocationIndexChange()
        End If
    End Sub
    Private Sub cmbRepeat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRepeat.SelectedIndexChanged
        On Error Resume Next
        ' A repeat change updates the current item before redrawing, and is ignored while Loading
        ' is set.
        If Not Loading Then
            UpdateCurrentItem()
            RedrawCalendar()
        End If
    End Sub
    Private Sub VScrollBar1_Scroll_1(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll

        On Error Resume Next
        ' The scroll value is used as an hour, so 8 repositions to "8:00". nChangeEndDate is off
        ' during the reposition, and nNoScroll suppresses it entirely.
        nChangeEndDate = False
        If Not nNoScroll Then
            RepositionCalendar(JStrL(VScrollBar1.Value) + ":00")
        End If
        nChangeEndDate = True
    End Sub
    Private Sub btnView_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub lblLink_Click(sender As Object, e As EventArgs) Handles lblLink.Click
        On Error Resume Next
        ' The previous search selection is cleared before the client search over tclientdetails
        ' opens.
        gIDSelected = -1
        frmFind.Hide()
        frmFind.lvResults.SelectedItems.Clear()
        ShowSearchForm(1, "tclientdetails", 0, 1)
    End Sub
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        On Error Resume Next
        ' KeyValue 46 is the Delete key. The row is removed only when it is selected and
        ' Cells(1).Tag is 0; any other tag value reports Read Only.
        If e.KeyValue = 46 Then
            Dim nID As Integer = DataGridView1.CurrentRow.Index
            e.Handled = True
            If DataGridView1.Rows(nID).Selected Then
                If DataGridView1.Rows(nID).Cells(1).Tag = 0 Then
                    ' The row Tag identifies the item. After removal the grid is refreshed and
                    ' NewClick resets the editor.
                    Dim nNewID As Integer = Val(DataGridView1.Rows(nID).Tag)
                    DataGridView1.ClearSelection()
                    RemoveItem(CurrentItem, nNewID)
                    UpdateGridList()
                    NewClick()
                Else
                    MsgBox("Read Only")
                End If

            End If
        End If
    End Sub
    Private Sub DataGridView1_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.RowEnter
        On Error Resume Next
        ' Row entry is ignored during sorting and while the grid is hidden, so rows moving under a
        ' sort do not change the current item.
        If nSortGrid Then
            Exit Sub
        End If
        If Not DataGridView1.Visible Then
            Exit Sub
        End If
        Dim nIndex As Integer = Val(DataGridView1.Rows(e.RowIndex).Tag)
        ' While rows are being added, nothing is selected. Otherwise the first lst entry and the
        ' first _items entry whose ID equals the row Tag become current, and the details are
        ' loaded.
        If Not nAddingToGrid Then
            For i As Integer = 0 To lst.Count - 1
                If lst(i).ID = nIndex Then
                    CurrentListItem = lst(i)
                    Exit For
                End If
            Next

            For i As Integer = 0 To _items.Count - 1
                If _items(i).Tag = nIndex Then
                    CurrentItem = _items(i)
                    ClickDetails(_items(i).Tag)
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub lblUnlink_Click(sender As Object, e As EventArgs) Handles lblUnlink.Click
        On Error Resume Next
        ' Unlinking clears the client on the new item, the current item and both globals, saves,
        ' and re-adds the current item so the list reflects it.
        NewListItem.ClientID = 0
        CurrentListItem.ClientID = 0
        nSelectedClientID = 0
        gIDSelected = 0
        SaveClientDetails()
        AddItemToList(CurrentListItem, True)
    End Sub
End Class

' Maps list selections, menu choices and tab changes onto the shared calendar control and onto
' form-level state. Selecting rows in lvUsers builds an OR-joined user_id filter that is handed to
' LoadItems. A single selection also fills the current-calendar fields and the read/write flags,
' using bracketed ID lists stored in sub-item tags. View and scale options set Calendar1's day
' range or time scale and check the matching menu entry. The database variants write the chosen
' option to the tcalendar row of nCalendarID through the InputClear, InputAdd, InputUpdate
' sequence.
Imports System.Windows.Forms.Calendar

Partial Public Class frmCalendar
    Inherits Form

    ''' <summary>
    ''' Finds the first row whose sub-item 4 tag equals tCalenderID in the list chosen by ListType
    ''' (0 users, 1 groups, 2 locations) and reports access through the ByRef arguments. The
    ''' sub-item 3 tag grants privacy 2 and the sub-item 2 tag clears read-only. A grant happens
    ''' when gAccessLevel is 1 or the tag contains the employee ID in brackets or "[-1]". For
    ''' example, employee 12 and tag "[7][12]" match at position 4. The brackets stop employee 1
    ''' from matching inside "[12]".
    ''' </summary>
    Public Sub FindItemSettings(ListType As Integer, tCalenderID As Long, ByRef nPrivacy As Integer, ByRef nReadOnly As Integer)
        On Error Resume Next
        nPrivacy = 0
        ' These defaults are what the caller gets when no row matches or ListType is outside 0 to
        ' 2; a grant sets False, which stores 0 in the Integer.
        nReadOnly = 1

        If ListType = 0 Then 'User
            For a = 0 To lvUsers.Items.Count - 1
                If tCalenderID = Val(lvUsers.Items(a).SubItems(4).Tag) Then
                    If gAccessLevel = 1 Or
                        InStr(lvUsers.Items(a).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                        InStr(lvUsers.Items(a).SubItems(3).Tag, "[-1]") > 0 Then
                        nPrivacy = 2
                    End If
                    If gAccessLevel = 1 Or
                        InStr(lvUsers.Items(a).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                        InStr(lvUsers.Items(a).SubItems(2).Tag, "[-1]") > 0 Then
                        nReadOnly = False
                    End If
                    ' Only the first matching row counts.
                    Exit For
                End If
            Next
        ElseIf ListType = 1 Then 'Group
            For a = 0 To lvGroup.Items.Count - 1
                If tCalenderID = Val(lvGroup.Items(a).SubItems(4).Tag) Then
                    If gAccessLevel = 1 Or
                        InStr(lvGroup.Items(a).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                        InStr(lvGroup.Items(a).SubItems(3).Tag, "[-1]") > 0 Then
                        nPrivacy = 2
                    End If
                    If gAccessLevel = 1 Or
                        InStr(lvGroup.Items(a).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                        InStr(lvGroup.Items(a).SubItems(2).Tag, "[-1]") > 0 Then
                        nReadOnly = False
                    End If
                    Exit For
                End If
            Next
        ElseIf ListType = 2 Then 'Location
            For a = 0 To lvLocation.Items.Count - 1
                If tCalenderID = Val(lvLocation.Items(a).SubItems(4).Tag) Then
                    If gAccessLevel = 1 Or
                        InStr(lvLocation.Items(a).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                        InStr(lvLocation.Items(a).SubItems(3).Tag, "[-1]") > 0 Then
                        nPrivacy = 2
                    End If
                    If gAccessLevel = 1 Or
                        InStr(lvLocation.Items(a).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                        InStr(lvLocation.Items(a).SubItems(2).Tag, "[-1]") > 0 Then
                        nReadOnly = False
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub CheckForNewMessages()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        CreateListView()
    End Sub

    ''' <summary>
    ''' Rebuilds the filter from row colour rather than selection. Any row that UserIndexChange left
    ''' non-white (DeepSkyBlue or LightBlue) adds its tag, so rows tagged 5 and 9 give " user_id='5'
    ''' OR  user_id='9' ". With nothing highlighted an empty filter is passed on.
    ''' </summary>
    Public Sub ReloadItems(fromTimmer As Boolean)
        On Error Resume Next
        Dim tWhere = ""
        For a = 0 To lvUsers.Items.Count - 1
            If lvUsers.Items(a).BackColor <> Color.White Then
                ' " OR " goes in only after a first clause exists, so the string never starts with
                ' OR.
                If Len(tWhere) > 0 Then tWhere += " OR "
                tWhere += " user_id='" + lvUsers.Items(a).Tag + "' "
            End If
        Next
        LoadItems(tWhere, fromTimmer)
    End Sub

    ''' <summary>
    ''' Recolours lvUsers from its selection, builds the user_id filter and reloads items. A single
    ''' selection becomes the current calendar; a multiple selection only adds rows to the filter.
    ''' </summary>
    Public Sub UserIndexChange()
        On Error Resume Next
        ' While SkipUserIndexChange is True, selection changes leave colours, state and items
        ' untouched.
        If SkipUserIndexChange = True Then Exit Sub

        Dim getIndex As ListView.SelectedIndexCollection = lvUsers.SelectedIndices
        Dim getSelected As Integer
        Dim iCounter = 0
        Dim tWhere As String
        ' Counts the selected rows to tell a single selection from a multiple or empty one.
        For Each getSelected In getIndex
            iCounter = iCounter + 1
        Next
        tWhere = ""
        'Reset color
        For a = 0 To lvUsers.Items.Count - 1
            nList = 0
            If getIndex.Contains(a) = False Then
                lvUsers.Items(a).BackColor = Color.White
            Else
                If Len(tWhere) > 0 Then tWhere += " OR "
                If nList = 0 Then
                    tWhere += " user_id='" + lvUsers.Items(a).Tag + "' "
                End If
            End If
        Next
        ' With exactly one row selected, that row sets nListIndex, nUserID, nSelectedUser, the
        ' calendar name and nCalendarID, plus the read and write flags at index 0.
        If iCounter = 1 Then
            For Each getSelected In getIndex
                nListIndex = getSelected
                nUserID = Val(lvUsers.Items(getSelected).Tag)
                nSelectedUser = nUserID
                nCalendarName = lvUsers.Items(getSelected).SubItems(1).Text
                nCalendarID = Val(lvUsers.Items(getSelected).SubItems(4).Tag)

                nIndexSelectedName(0) = nCalendarName

                lvUsers.Items(getSelected).BackColor = Color.DeepSkyBlue

                ' The permissions button works only on the employee's own calendar.
                If nUserID = gEmployeeID Then
                    btnPermission.Enabled = True
                Else
                    btnPermission.Enabled = False
                End If
                ' Read access comes from the sub-item 2 tag. An access level of 1 or the
                ' employee's own calendar ID always passes.
                If gAccessLevel = 1 Or nCalendarID = gEmployeeID Or
                    InStr(lvUsers.Items(getSelected).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                    InStr(lvUsers.Items(getSelected).SubItems(2).Tag, "[-1]") > 0 Then
                    nIndexAllowRead(0) = True
                Else
                    nIndexAllowRead(0) = False
                End If

                ' Write access comes from the sub-item 3 tag and also decides whether Calendar1
                ' accepts new entries.
                If gAccessLevel = 1 Or nUserID = gEmployeeID Or
                    InStr(lvUsers.Items(getSelected).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or
                    InStr(lvUsers.Items(getSelected).SubItems(3).Tag, "[-1]") > 0 Then
                    Calendar1.AllowNew = True
                    nIndexAllowWrite(0) = True
                Else
                    Calendar1.AllowNew = False
                    nIndexAllowWrite(0) = False
                End If
            Next
        Else
            ' With several rows selected, nUserID keeps its earlier value, and every selected row
            ' of another user turns LightBlue. With none selected this loop does nothing and the
            ' filter stays empty.
            For Each getSelected In getIndex
                If nUserID <> Val(lvUsers.Items(getSelected).Tag) Then
                    lvUsers.Items(getSelected).BackColor = Color.LightBlue
                End If
            Next
        End If
        LoadItems(tWhere, False)
        ' On the employee's own calendar the button saves; on any other it sends.
        If nUserID = gEmployeeID Then
            btnSave.Text = "Save"
        Else
            btnSave.Text = "Send"
        End If
        UpdateTitleBar()
    End Sub
    ''' <summary>
    ''' A right click works only while the employee's own calendar is selected. It builds a menu
    ''' with one "Share with" entry per other user, and each entry is tagged "[id]" in the same form
    ''' as the share lists.
    ''' </summary>
    Private Sub lvUsers_MouseClick(sender As Object, e As MouseEventArgs) Handles lvUsers.MouseClick
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right And nSelectedUser = gEmployeeID Then
            Dim menu As New ContextMenuStrip
            For a = 0 To lvUsers.Items.Count - 1
                If lvUsers.Items(a).Tag <> gEmployeeID Then
                    Dim subitem = menu.Items.Add("Share with " & lvUsers.Items(a).SubItems(1).Text)
                    subitem.Tag = "[" + lvUsers.Items(a).Tag + "]"
                    AddHandler subitem.Click, AddressOf menuChoice
                    menu.Show(lvUsers, e.Location)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds the chosen "[id]" to user_share on every tcalitem row tied to nCalendarID as sharer,
    ''' owner, location or group, except rows of type 4. gBulkEnter stays True for the whole loop,
    ''' and RunBulkQuery(0) runs before it is cleared.
    ''' </summary>
    Private Sub menuChoice(sender As Object, e As EventArgs)
        On Error Resume Next
        With DirectCast(sender, ToolStripMenuItem)
            Dim selected As String = .Tag
            ' A menu entry with an empty tag changes nothing.
            If selected = "" Then Exit Sub

            gBulkEnter = True
            SelQuery("SELECT * FROM tcalitem WHERE (user_share LIKE '%[" + JStrL(nCalendarID) + "]%' OR user_id='" + JStrL(nCalendarID) + "' OR location_id='" + JStrL(nCalendarID) + "' OR group_id='" + JStrL(nCalendarID) + "') AND type<>'4'", 0, 0, True)
            Dim tUserList As String = ""
            Do While slsGetRow(0)
                tUserList = InputGet("user_share", 0, False, 0)
                Dim ID As Long = InputGet("id", 0, False, 0)
                ' Rows that already hold the ID are skipped, so repeated clicks add no duplicates.
                ' For example, "[3]" plus "[8]" becomes "[3][8]".
                If InStr(tUserList, selected) = 0 Then
                    ' The buffer is cleared for each row so that only user_share is written to
                    ' that row's ID.
                    InputClear("tcalitem")
                    tUserList += selected
                    InputAdd(tUserList, "user_share", 0, False)
                    InputUpdate(ID, False, 0)
                End If
            Loop
            RunBulkQuery(0)
            gBulkEnter = False
        End With
    End Sub
    Private Sub lvUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvUsers.SelectedIndexChanged
        On Error Resume Next
        UserIndexChange()
    End Sub
    Private Sub TimerUpdate_Tick(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Applies the stored nViewDefault again through the same path a menu choice uses.
    ''' </summary>
    Public Sub SetDefaultView()
        On Error Resume Next
        SelectViewOption(nViewDefault)
    End Sub
    ''' <summary>
    ''' Option N sets ViewEnd to ViewStart plus N days, so 0 shows one day and 6 shows seven; option
    ''' 3 starting Monday ends Thursday. nViewDefault is stored even for an unknown value, which
    ''' changes nothing else.
    ''' </summary>
    Public Sub SelectViewOption(OptionSelect As Integer)
        On Error Resume Next
        nViewDefault = OptionSelect
        If OptionSelect = 0 Then 'Day View
            Calendar1.ViewEnd = Calendar1.ViewStart
            DaysToolStripMenuItem.Checked = True
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem1.Checked = False
            DaysToolStripMenuItem2.Checked = False
            DaysToolStripMenuItem3.Checked = False
            DaysToolStripMenuItem4.Checked = False
            DaysToolStripMenuItem5.Checked = False
        ElseIf OptionSelect = 1 Then
            Calendar1.ViewEnd = Calendar1.ViewStart.AddDays(1)
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem.Checked = True
            DaysToolStripMenuItem1.Checked = False
            DaysToolStripMenuItem2.Checked = False
            DaysToolStripMenuItem3.Checked = False
            DaysToolStripMenuItem4.Checked = False
            DaysToolStripMenuItem5.Checked = False
        ElseIf OptionSelect = 2 Then
            Calendar1.ViewEnd = Calendar1.ViewStart.AddDays(2)
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem1.Checked = True
            DaysToolStripMenuItem2.Checked = False
            DaysToolStripMenuItem3.Checked = False
            DaysToolStripMenuItem4.Checked = False
            DaysToolStripMenuItem5.Checked = False
        ElseIf OptionSelect = 3 Then
            Calendar1.ViewEnd = Calendar1.ViewStart.AddDays(3)
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem1.Checked = False
            DaysToolStripMenuItem2.Checked = True
            DaysToolStripMenuItem3.Checked = False
            DaysToolStripMenuItem4.Checked = False
            DaysToolStripMenuItem5.Checked = False
        ElseIf OptionSelect = 4 Then
            Calendar1.ViewEnd = Calendar1.ViewStart.AddDays(4)
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem1.Checked = False
            DaysToolStripMenuItem2.Checked = False
            DaysToolStripMenuItem3.Checked = True
            DaysToolStripMenuItem4.Checked = False
            DaysToolStripMenuItem5.Checked = False
        ElseIf OptionSelect = 5 Then
            Calendar1.ViewEnd = Calendar1.ViewStart.AddDays(5)
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem1.Checked = False
            DaysToolStripMenuItem2.Checked = False
            DaysToolStripMenuItem3.Checked = False
            DaysToolStripMenuItem4.Checked = True
            DaysToolStripMenuItem5.Checked = False
        ElseIf OptionSelect = 6 Then
            Calendar1.ViewEnd = Calendar1.ViewStart.AddDays(6)
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem.Checked = False
            DaysToolStripMenuItem1.Checked = False
            DaysToolStripMenuItem2.Checked = False
            DaysToolStripMenuItem3.Checked = False
            DaysToolStripMenuItem4.Checked = False
            DaysToolStripMenuItem5.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Options 0 to 6 map to 5, 6, 10, 15, 30, 60 and 20 minutes, so 20 minutes comes last rather
    ''' than in size order. UpdateDurationLength uses the same numbering.
    ''' </summary>
    Public Sub SelectScaleOption(OptionSelect As Integer)
        On Error Resume Next
        nCalendarScale = OptionSelect
        If OptionSelect = 0 Then
            Calendar1.TimeScale = CalendarTimeScale.FiveMinutes
            FiveMinutesToolStripMenuItem.Checked = True
            SixMinutesToolStripMenuItem.Checked = False
            TenMinutesToolStripMenuItem.Checked = False
            FifteenMinutesToolStripMenuItem.Checked = False
            ThirtyMinutesToolStripMenuItem.Checked = False
            SixtyMinutesToolStripMenuItem.Checked = False
            TwentyMinutesToolStripMenuItem.Checked = False
        ElseIf OptionSelect = 1 Then
            Calendar1.TimeScale = CalendarTimeScale.SixMinutes
            FiveMinutesToolStripMenuItem.Checked = False
            SixMinutesToolStripMenuItem.Checked = True
            TenMinutesToolStripMenuItem.Checked = False
            FifteenMinutesToolStripMenuItem.Checked = False
            ThirtyMinutesToolStripMenuItem.Checked = False
            SixtyMinutesToolStripMenuItem.Checked = False
            TwentyMinutesToolStripMenuItem.Checked = False
        ElseIf OptionSelect = 2 Then
            Calendar1.TimeScale = CalendarTimeScale.TenMinutes
            FiveMinutesToolStripMenuItem.Checked = False
            SixMinutesToolStripMenuItem.Checked = False
            TenMinutesToolStripMenuItem.Checked = True
            FifteenMinutesToolStripMenuItem.Checked = False
            ThirtyMinutesToolStripMenuItem.Checked = False
            SixtyMinutesToolStripMenuItem.Checked = False
            TwentyMinutesToolStripMenuItem.Checked = False
        ElseIf OptionSelect = 3 Then
            Calendar1.TimeScale = CalendarTimeScale.FifteenMinutes
            FiveMinutesToolStripMenuItem.Checked = False
            SixMinutesToolStripMenuItem.Checked = False
            TenMinutesToolStripMenuItem.Checked = False
            FifteenMinutesToolStripMenuItem.Checked = True
            ThirtyMinutesToolStripMenuItem.Checked = False
            SixtyMinutesToolStripMenuItem.Checked = False
            TwentyMinutesToolStripMenuItem.Checked = False
        ElseIf OptionSelect = 4 Then
            Calendar1.TimeScale = CalendarTimeScale.ThirtyMinutes
            FiveMinutesToolStripMenuItem.Checked = False
            SixMinutesToolStripMenuItem.Checked = False
            TenMinutesToolStripMenuItem.Checked = False
            FifteenMinutesToolStripMenuItem.Checked = False
            ThirtyMinutesToolStripMenuItem.Checked = True
            SixtyMinutesToolStripMenuItem.Checked = False
            TwentyMinutesToolStripMenuItem.Checked = False
        ElseIf OptionSelect = 5 Then
            Calendar1.TimeScale = CalendarTimeScale.SixtyMinutes
            FiveMinutesToolStripMenuItem.Checked = False
            SixMinutesToolStripMenuItem.Checked = False
            TenMinutesToolStripMenuItem.Checked = False
            FifteenMinutesToolStripMenuItem.Checked = False
            ThirtyMinutesToolStripMenuItem.Checked = False
            SixtyMinutesToolStripMenuItem.Checked = True
            TwentyMinutesToolStripMenuItem.Checked = False
        ElseIf OptionSelect = 6 Then
            Calendar1.TimeScale = CalendarTimeScale.TwentyMinutes
            FiveMinutesToolStripMenuItem.Checked = False
            SixMinutesToolStripMenuItem.Checked = False
            TenMinutesToolStripMenuItem.Checked = False
            FifteenMinutesToolStripMenuItem.Checked = False
            ThirtyMinutesToolStripMenuItem.Checked = False
            SixtyMinutesToolStripMenuItem.Checked = False
            TwentyMinutesToolStripMenuItem.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the default length as a time of day on StartDate's date, equal to one slot of the
    ''' nTimeScale option; option 5 gives 01:00 and option 6 gives 00:20. It does nothing while
    ''' nChangeDuration is True or the option is outside 0 to 6.
    ''' </summary>
    Public Sub UpdateDurationLength()
        On Error Resume Next
        If nChangeDuration = True Then Exit Sub
        If nTimeScale = 0 Then
            Duration.Value = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 0, 5, 0)
        ElseIf nTimeScale = 1 Then
            Duration.Value = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 0, 6, 0)
        ElseIf nTimeScale = 2 Then
            Duration.Value = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 0, 10, 0)
        ElseIf nTimeScale = 3 Then
            Duration.Value = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 0, 15, 0)
        ElseIf nTimeScale = 4 Then
            Duration.Value = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 0, 30, 0)
        ElseIf nTimeScale = 5 Then
            Duration.Value = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 1, 0, 0)
        ElseIf nTimeScale = 6 Then
            Duration.Value = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, 0, 20, 0)
        End If
    End Sub

    ''' <summary>
    ''' Saves the scale option to the scale column of calendar nCalendarID. nTimeScale must be set
    ''' before UpdateDurationLength, which reads it. The calendar is then repositioned to 08:00.
    ''' Calendar1's own scale is not changed here.
    ''' </summary>
    Public Sub UpdateScaleDatabase(OptionSelect As Integer)
        On Error Resume Next
        ' Clearing first means the update writes only the fields added after this call.
        InputClear("tcalendar")
        nTimeScale = OptionSelect
        UpdateDurationLength()
        InputAdd(JStrL(OptionSelect), "scale", 2, False)
        InputUpdate(nCalendarID, False, 0)
        RepositionCalendar("08:00")
    End Sub
    ''' <summary>
    ''' Same clear, add, update sequence as UpdateScaleDatabase, writing the view column only.
    ''' </summary>
    Public Sub UpdateViewDatabase(OptionSelect As Integer)
        On Error Resume Next
        InputClear("tcalendar")
        InputAdd(JStrL(OptionSelect), "view", 2, False)
        InputUpdate(nCalendarID, False, 0)
    End Sub
    ''' <summary>
    ''' Hides the client windows, sets gIDSelected to -1 and clears earlier search results before
    ''' opening the search on tclientdetails.
    ''' </summary>
    Private Sub FindClientToolStripMenuItem_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        frmClient.Hide()
        frmRelatedClients.Hide()
        gIDSelected = -1
        Call frmFind.Hide()
        frmFind.lvResults.SelectedItems.Clear()
        Call ShowSearchForm(1, "tclientdetails", 0, 1)
        Reposition(True)
    End Sub
    ''' <summary>
    ''' An ID of 0 keeps the current client but still refreshes the details text.
    ''' </summary>
    Public Sub UpdateClient(ID As Long)
        On Error Resume Next
        If ID <> 0 Then
            nSelectedClientID = ID
            NewListItem.ClientID = nSelectedClientID
        End If
        UpdateDetailsText()
    End Sub
    ''' <summary>
    ''' Takes the client in gIDSelected. When an item is open, that item gets the client too and is
    ''' updated before ClickSave runs; otherwise only NewListItem changes.
    ''' </summary>
    Public Sub SaveClientDetails()
        On Error Resume Next
        UpdateClient(gIDSelected)
        If Not IsNothing(CurrentItem) Then
            CurrentItem.ClientID = gIDSelected
            UpdateCurrentItem()
            ClickSave()
        End If
    End Sub
    ''' <summary>
    ''' Opens the client of the open list item first, or else the client of the new item; when
    ''' neither has one, nothing opens.
    ''' </summary>
    Private Sub lblView_Click(sender As Object, e As EventArgs) Handles lblView.Click
        On Error Resume Next
        gCopyClient = -1
        gGeneric = 0
        If Not IsNothing(CurrentListItem) Then
            frmClient.Hide()
            ShowClient(CurrentListItem.ClientID)
            UpdateWindows()
        ElseIf NewListItem.ClientID <> 0 Then
            frmClient.Hide()
            ShowClient(NewListItem.ClientID)
            UpdateWindows()
        End If
    End Sub
    Private Sub SplitContainer2_Panel2_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer2.Paint

    End Sub

    ''' <summary>
    ''' Moves the splitter when the lower panel falls below 240 pixels. For example, height 600 and
    ''' distance 450 leave 150, so the distance becomes 380, leaving 220. Nothing happens while the
    ''' form is hidden or the container is 240 or less.
    ''' </summary>
    Private Sub SplitContainer2_SizeChanged(sender As Object, e As EventArgs) Handles SplitContainer2.SizeChanged
        On Error Resume Next
        If Me.Visible = True And SplitContainer2.Height > 240 Then
            If SplitContainer2.Height - SplitContainer2.SplitterDistance < 240 Then
                SplitContainer2.SplitterDistance = Math.Max(SplitContainer2.Height - 220, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes list deletions to RemoveItem with no sender.
    ''' </summary>
    Private Sub CalendarList1_DeleteItem(ID As Long) Handles CalendarList1.DeleteItem
        On Error Resume Next
        RemoveItem(Nothing, ID)
    End Sub
    ''' <summary>
    ''' After the details open, the link and unlink labels are hidden.
    ''' </summary>
    Private Sub CalendarList1_Details(ID As Long) Handles CalendarList1.Details
        On Error Resume Next
        ClickDetails(ID)
        lblLink.Visible = False
        lblUnlink.Visible = False

    End Sub

    Private Sub CalendarList1_Load(sender As Object, e As EventArgs) Handles CalendarList1.Load

    End Sub

    Private Sub CalendarList1_ReadItem(ID As Long) Handles CalendarList1.ReadItem
        On Error Resume Next
        UpdateReadItem(ID)
    End Sub

    ''' <summary>
    ''' Selecting runs before the page changes, so nTabIndexSelected and the send type are set
    ''' first. Tab 0 is Message, tab 1 is Calendar and tab 2 is List. Page 3 of TabControl1 belongs
    ''' to the List tab, so the Calendar tab moves away from it.
    ''' </summary>
    Private Sub TabControl2_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl2.Selecting
        On Error Resume Next
        nTabIndexSelected = e.TabPageIndex
        If e.TabPageIndex = 0 Then
            cmbTypeSend.Text = "Message"
            TabControl1.SelectedIndex = 0
            UserIndexChange()
        ElseIf e.TabPageIndex = 1 Then
            cmbTypeSend.Text = "Calendar"
            If TabControl1.SelectedIndex = 3 Then TabControl1.SelectedIndex = 0
            UserIndexChange()
        ElseIf e.TabPageIndex = 2 Then
            cmbTypeSend.Text = "List"
            TabControl1.SelectedIndex = 3
            ListSelectIndexChange()
        End If
    End Sub

End Class

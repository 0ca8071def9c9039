' Keeps the calendar form's selection, detail pane and stored items in step with one another.
' Events from Calendar1 (create, date change, text edit, delete, click and select) become saves
' through UpdateCalItem and UpdateListItem, and then refresh the detail controls through
' ClickDetails and UpdateDetailsText. SelectItem works the other way: it reads an item's row from
' tcalitem and moves the tabs, list views and calendar view to show that item. Two pieces of form
' state are shared by these paths: CurrentItem, the element in Calendar1, and CurrentListItem, the
' matching entry in lst. Edits made in the subject, message, repeat and colour controls are
' written back to CurrentItem by UpdateCurrentItem. Loading is raised while UpdateDetailsText
' fills controls, and the colour-change handler saves only while Loading is False.
Imports System.Windows.Forms.Calendar
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Drawing
Imports System.Threading.Thread
Partial Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Brings a stored calendar item into view by its id. An id of 0 does nothing. Reposition is
    ''' passed on to RepositionCalendar; when it is False, the view start still moves but the
    ''' time-of-day scroll is skipped.
    ''' </summary>
    Sub SelectItem(ByVal ID As Long, Optional ByVal Reposition As Boolean = True)

        On Error Resume Next
        If ID <> 0 Then
            ' Fetches the item's row into result slot 0. The slot is read only through
            ' slsGetRow(0) and InputGet, and is released by InputCloseSelect(0) below.
            SelQuery("SELECT * FROM tcalitem WHERE id='" + JStrL(ID) + "'", 0, 0, True)

            Dim nType As Long
            Dim nUserID As Long
            Dim nUserShare As String
            Dim nGroupID As Long
            Dim nLocationID As Long
            Dim nListID As Long


            ' If no row comes back, every field stays 0. The item then falls through to the final
            ' Else branch, which selects TabControl1 page 0 and TabControl2 page 1 and matches no
            ' list row.
            If slsGetRow(0) Then
                nType = Val(InputGet("type", 0, False, 0))
                nUserID = Val(InputGet("user_id", 0, False, 0))
                nUserShare = InputGet("user_share", 0, False, 0)
                nGroupID = Val(InputGet("group_id", 0, False, 0))
                nLocationID = Val(InputGet("location_id", 0, False, 0))
                nListID = Val(InputGet("list_id", 0, False, 0))
            End If
            InputCloseSelect(0)


            'Select the schedule at the top
            If nType = 3 Then
                ' Type 3 items are matched in lvList by list_id, then in lvListCalendar by their
                ' own id. The second loop does not exit early, so every row tagged with this id
                ' ends up selected.
                TabControl2.SelectedIndex = 2

                For cnt As Integer = 0 To lvList.Items.Count - 1
                    If lvList.Items(cnt).SubItems(4).Tag = JStrL(nListID) Then
                        lvList.Items(cnt).Selected = True
                        lvList.Select()
                        Exit For
                    End If
                Next

                For cnt As Integer = 0 To lvListCalendar.Items.Count - 1
                    If lvListCalendar.Items(cnt).Tag = JStrL(ID) Then
                        lvListCalendar.Items(cnt).Selected = True
                        lvListCalendar.Select()
                    End If

                Next
            ElseIf nType = 4 Then

                ' For type 4, CalendarList1.SelectID is called only once a user row with a
                ' matching tag is found. If no row matches, only the tab changes.
                TabControl2.SelectedIndex = 0
                If nUserID <> 0 Then

                    For cnt As Integer = 0 To lvUsers.Items.Count - 1
                        If lvUsers.Items(cnt).SubItems(4).Tag = JStrL(nUserID) Then
                            lvUsers.Items(cnt).Selected = True
                            lvUsers.Select()

                            CalendarList1.SelectID(ID)

                            Exit For
                        End If
                    Next
                End If
            Else

                ' The owner fields are checked in a fixed order: group, then location, then user.
                ' An item with both a group and a location is shown under its group.
                If nGroupID <> 0 Then
                    TabControl1.SelectedIndex = 1
                ElseIf nLocationID <> 0 Then
                    TabControl1.SelectedIndex = 2
                Else
                    TabControl1.SelectedIndex = 0
                End If


                TabControl2.SelectedIndex = 1
                If nGroupID <> 0 Then
                    For cnt As Integer = 0 To lvGroup.Items.Count - 1
                        If lvGroup.Items(cnt).SubItems(4).Tag = JStrL(nGroupID) Then
                            lvGroup.Items(cnt).Selected = True
                            lvGroup.Select()
                            Exit For
                        End If
                    Next
                ElseIf nLocationID <> 0 Then
                    For cnt As Integer = 0 To lvLocation.Items.Count - 1
                        If lvLocation.Items(cnt).SubItems(4).Tag = JStrL(nLocationID) Then
                            lvLocation.Items(cnt).Selected = True
                            lvLocation.Select()
                            Exit For
                        End If
                    Next
                ElseIf nUserID <> 0 Then
                    For cnt As Integer = 0 To lvUsers.Items.Count - 1
                        If lvUsers.Items(cnt).SubItems(4).Tag = JStrL(nUserID) Then
                            lvUsers.Items(cnt).Selected = True
                            lvUsers.Select()
                            Exit For
                        End If
                    Next
                End If
                ' CurrentListItem is set here from lst. ClickDetails below repeats the same
                ' search, so the two always agree.
                For cnt As Integer = 0 To lst.Count - 1
                    If lst(cnt).ID = ID Then
                        CurrentListItem = lst(cnt)
                        Exit For
                    End If
                Next



                ' ViewStart is set before SetDefaultView and RepositionCalendar. The calendar
                ' therefore lands on the item's day first, and only then scrolls to its start
                ' time, passed as an "HH:mm" string; for example, a 14:30 start gives "14:30".
                For cnt As Integer = 0 To _items.Count - 1
                    If _items(cnt).Tag = ID Then
                        CurrentItem = _items(cnt)
                        Call ClickDetails(_items(cnt).Tag)
                        Calendar1.ViewStart = _items(cnt).StartDate
                        SetDefaultView()
                        'Make sure we reposition calendar to current item
                        If Reposition Then
                            Call RepositionCalendar(Format(_items(cnt).StartDate, "HH:mm"))
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                Next


                'Scroll To Item
                For cnt As Integer = 0 To _items.Count - 1
                    ' Unlike the loop above, this one does not stop at the first match.
                    ' ActivateSelectMode is called for each element in _items whose Tag equals the
                    ' id.
                    If _items(cnt).Tag = ID Then
                        Calendar1.ActivateSelectMode(_items(cnt))
                    End If
                Next

            End If


        End If

    End Sub

    Private Sub MonthView1_SelectionChanged(sender As Object, e As EventArgs) Handles MonthView1.SelectionChanged
        On Error Resume Next

        ' Selections spanning more than 31 days are ignored. For example, Jan 1 to Feb 5 gives 35
        ' and is dropped, while Jan 1 to Feb 1 gives 31 and is applied.
        If DateDiff(DateInterval.Day, MonthView1.SelectionStart, MonthView1.SelectionEnd) > 31 Then
            Exit Sub
        End If

        Calendar1.SetViewRange(MonthView1.SelectionStart, MonthView1.SelectionEnd)
        StartDate.Value = MonthView1.SelectionStart
        Call ScrollGridView()


    End Sub


    Private Sub Calendar1_DayHeaderClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.Calendar.CalendarDayEventArgs) Handles Calendar1.DayHeaderClick
        On Error Resume Next
        ' Clicking a day header narrows the view to that single day by using the same date for
        ' start and end.
        Calendar1.SetViewRange(e.CalendarDay.Date, e.CalendarDay.Date)
    End Sub

    ''' <summary>
    ''' Copies the lst entry whose ID matches into CurrentListItem and then into the detail
    ''' controls. If no entry matches, CurrentListItem keeps its previous value, and the controls
    ''' are filled from that value. Only a CurrentListItem that was never set stops the method.
    ''' </summary>
    Sub ClickDetails(ByVal ID As Long)

        On Error Resume Next
        For cnt = 0 To lst.Count - 1
            If lst(cnt).ID = ID Then
                CurrentListItem = lst(cnt)
                Exit For
            End If
        Next

        If IsNothing(CurrentListItem) Then Exit Sub

        cmbSubject.Text = CurrentListItem.Subject
        RTMessage.Text = CurrentListItem.Text
        Call UpdateWriteMessage()
        ' Sets the colour picker from the item's MainColor. This happens outside any Loading
        ' guard.
        Mkc_ColorCombobox1.SelectedColor = CurrentListItem.MainColor
        Call UpdateDetailsText()

    End Sub


    Private Sub Calendar1_ItemClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemClick
        On Error Resume Next
        ' Passing Nothing as the event args clears the current selection and the detail pane
        ' instead of selecting an item.
        If IsNothing(e) Then
            CurrentItem = Nothing
            ClearItem()
            Exit Sub
        End If
        CurrentItem = e.Item
        ClickDetails(e.Item.Tag)


    End Sub

    ''' <summary>
    ''' Adds the item to _items when Create is set, then saves it under the form's current list.
    ''' This Add runs before On Error Resume Next, so an exception from it is not swallowed.
    ''' </summary>
    Sub UpdateCalItem(ByVal Item As CalendarItem, ByVal Create As Boolean)

        If Create Then
            _items.Add(Item)
        End If


        On Error Resume Next
        'Add it to the Database
        If nList = 0 Then
            UpdateListItem(Item, nUserID, -1, -1)
        ElseIf nList = 1 Then
            UpdateListItem(Item, -1, nCalendarID, -1)
        ElseIf nList = 2 Then
            UpdateListItem(Item, -1, -1, nCalendarID)
        ElseIf nList = 3 Then
            UpdateListItem(Item, nCalendarID, -1, -1)
        End If

        Call ClickDetails(Item.Tag)


        ' Items that repeat, or are clones, are redrawn in full so that every occurrence reflects
        ' the change.
        If Item.Repeat > 0 Or Item.IsClone = 1 Then
            Call RedrawCalendar()
        End If


    End Sub

    Private Sub Calendar1_ItemCreated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemCancelEventArgs) Handles Calendar1.ItemCreated
        On Error Resume Next

        ' A newly drawn item takes the colour currently in the picker, the current list type, and
        ' the selected client. A type colour is set only for lists 0, 1 and 2.
        e.Item.BackgroundColor = Mkc_ColorCombobox1.SelectedColor
        e.Item.CalendarType = nList
        If nList = 0 Then
            e.Item.CalendarTypeColor = GetUserColor(Val(nUserID))
        End If
        If nList = 1 Then
            e.Item.CalendarTypeColor = GetGroupColor(nCalendarID)
        End If
        If nList = 2 Then
            e.Item.CalendarTypeColor = GetLocationColor(nCalendarID)
        End If

        e.Item.ClientID = nSelectedClientID

        ' Passing True adds the item to _items before it is saved.
        Call UpdateCalItem(e.Item, True)

    End Sub

    Private Sub Calendar1_ItemDatesChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDatesChanged
        On Error Resume Next
        Call UpdateCalItem(e.Item, False)
    End Sub

    Private Sub Calendar1_ItemDeleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDeleted
        On Error Resume Next
        ' nIsDelete stays True only for the span of this handler and is reset at its end.
        nIsDelete = True
        _items.Remove(e.Item)
        RemoveItem(e.Item, -1)
        CurrentItem = Nothing
        NewClick()

        ' The item has already been taken out of _items and passed to RemoveItem when this check
        ' runs. For repeating or cloned items, the redraw then rebuilds the calendar.
        If e.Item.Repeat > 0 Or e.Item.IsClone = 1 Then
            MsgBox("PLease turn off Repeat to delete record.")
            RedrawCalendar()
        End If

        nIsDelete = False
    End Sub

    Private Sub Calendar1_ItemDeleting(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemCancelEventArgs) Handles Calendar1.ItemDeleting

    End Sub

    ''' <summary>
    ''' Selects, by display name in column 1, the row in whichever owner list TabControl1 shows: 0
    ''' users, 1 groups, 2 locations, and any other index lvList. Non-matching rows are deselected,
    ''' and every row whose text matches is selected. The matching IndexChange routine then reloads
    ''' that view.
    ''' </summary>
    Sub SelectCalList(ByVal Name As String)

        On Error Resume Next
        If TabControl1.SelectedIndex = 0 Then
            For cnt As Integer = 0 To lvUsers.Items.Count - 1
                If lvUsers.Items(cnt).SubItems(1).Text = Name Then
                    lvUsers.Items(cnt).Selected = True
                Else
                    lvUsers.Items(cnt).Selected = False
                End If
            Next
            lvUsers.Select()
            Call UserIndexChange()

            Exit Sub
        End If

        If TabControl1.SelectedIndex = 1 Then
            For cnt As Integer = 0 To lvGroup.Items.Count - 1
                If lvGroup.Items(cnt).SubItems(1).Text = Name Then
                    lvGroup.Items(cnt).Selected = True
                Else
                    lvGroup.Items(cnt).Selected = False
                End If
            Next
            lvGroup.Select()
            Call GroupIndexChange()
            Exit Sub
        End If
        If TabControl1.SelectedIndex = 2 Then
            For cnt As Integer = 0 To lvLocation.Items.Count - 1
                If lvLocation.Items(cnt).SubItems(1).Text = Name Then
                    lvLocation.Items(cnt).Selected = True
                Else
                    lvLocation.Items(cnt).Selected = False
                End If
            Next
            lvLocation.Select()
            Call LocationIndexChange()
            Exit Sub
        End If

        For cnt As Integer = 0 To lvList.Items.Count - 1
            If lvList.Items(cnt).SubItems(1).Text = Name Then
                lvList.Items(cnt).Selected = True
            Else
                lvList.Items(cnt).Selected = False
            End If
        Next
        lvList.Select()
        Call ListIndexChange()

    End Sub

    Private Sub Calendar1_ItemDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDoubleClick
        On Error Resume Next
        ' Edit mode opens only for items whose ReadOnly is 0. Any other value leaves double-click
        ' doing nothing.
        If e.Item.ReadOnly = 0 Then
            Calendar1.ActivateEditMode()
        End If

    End Sub

    Private Sub Calendar1_ItemMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemMouseHover
    End Sub

    Private Sub Calendar1_ItemSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemSelected
        On Error Resume Next
        CurrentItem = e.Item
        Call ClickDetails(e.Item.Tag)

    End Sub

    Private Sub Calendar1_ItemsPositioned(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calendar1.ItemsPositioned

    End Sub

    Private Sub Calendar1_ItemTextEdited(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemCancelEventArgs) Handles Calendar1.ItemTextEdited
        On Error Resume Next
        Call UpdateCalItem(e.Item, False)
    End Sub

    Private Sub Calendar1_LoadItems(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarLoadEventArgs) Handles Calendar1.LoadItems
        On Error Resume Next
        ' PlaceItems runs whenever the calendar asks for items, for example after the view range
        ' changes through SetViewRange.
        PlaceItems()
    End Sub

    Private Sub Calendar1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Calendar1.MouseWheel
        On Error Resume Next
        ' nNoScroll is True only while VScrollBar1.Value is set below, and is cleared once that is
        ' done.
        nNoScroll = True
        If nCalendarScale = 0 Then

        ElseIf nCalendarScale = 1 Then

        ElseIf nCalendarScale = 2 Then

        ElseIf nCalendarScale = 3 Then

        ElseIf nCalendarScale = 4 Then

        ElseIf nCalendarScale = 5 Then

        End If

        ' Scales the calendar's time offset into the 0–24 range of the scroll bar. For example,
        ' TimeUnitsOffset -36 at nCalendarScale 1 gives 36·2/288·24 = 6. Math.Abs keeps the result
        ' non-negative, and Math.Min caps it at 24.
        Dim PanelHeight = (Math.Abs(Calendar1.TimeUnitsOffset * (nCalendarScale + 1)) / 288) * 24
        VScrollBar1.Value = Math.Min(PanelHeight, 24)


        nNoScroll = False

    End Sub

    Private Sub Calendar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Calendar1.Scroll

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Calendar1.ExternalScroll(7)
    End Sub

    Private Sub VScrollBar1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs)

    End Sub


    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub
    Private Sub btnUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        ' nCurrentScroll counts the net number of single-step scrolls made by the up and down
        ' buttons: +1 for up, -1 for down.
        Calendar1.ExternalScroll(1)
        nCurrentScroll += 1
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub btnDown_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        Calendar1.ExternalScroll(-1)
        nCurrentScroll -= 1
    End Sub


    Private Sub cmbCreateType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub SplitContainer2_Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer2.Paint

    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub frmCalendar_MenuStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MenuStart

    End Sub

    Private Sub frmCalendar_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        On Error Resume Next
        ' Passing True to Reposition is done on every move of the form.
        Call Reposition(True)
    End Sub

    Private Sub frmCalender_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' The width is held at 988; any resize that changes it is undone. The scroll bar is then
        ' stretched from its top down to the bottom edge of Calendar1.
        If Me.Width <> 988 Then
            Me.Width = 988
        End If
        VScrollBar1.Height = Calendar1.Height - VScrollBar1.Top

    End Sub

    Private Sub pnlMessage_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Refreshes the clock label on each tick, using the long date and long time formats of the
        ' current culture.
        lblTimeNow.Text = "Today is " & DateTime.Now().ToLongDateString & " " & DateTime.Now().ToLongTimeString
    End Sub

    Private Sub RTMessage_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTMessage.GotFocus
        On Error Resume Next
        Call UpdateWriteMessage()

    End Sub

    ''' <summary>
    ''' Shows the lblWriteMessage label only when the message box is empty and not focused. Focus or
    ''' any text hides it.
    ''' </summary>
    Sub UpdateWriteMessage()
        On Error Resume Next

        If RTMessage.Focused = True Or Len(RTMessage.Text) > 0 Then
            lblWriteMessage.Visible = False
        ElseIf Len(RTMessage.Text) = 0 Then
            lblWriteMessage.Visible = True
        End If

    End Sub

    Private Sub RTMessage_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTMessage.LostFocus

        On Error Resume Next
        Call UpdateWriteMessage()


        ' Leaving the message box writes the subject, text, repeat and colour back to the selected
        ' item.
        Call UpdateCurrentItem()


    End Sub

    ''' <summary>
    ''' Builds a multi-line summary of start date, start time, end time and duration. The duration
    ''' is whole hours plus zero-padded minutes; for example, 09:00 to 10:45 is 105 minutes, which
    ''' gives 1 hour and 45 minutes and is shown as "1:45".
    ''' </summary>
    Function GetCalDatesString(ByVal StartTime As DateTime, ByVal EndTime As DateTime)

        On Error Resume Next
        Dim nMinutes As Integer
        Dim nStartDate As String
        Dim nEndDate As String
        Dim nDate As String
        Dim nHours As Integer
        Dim nMinutes2 As Integer

        nDate = ""
        nStartDate = StartTime.ToLongDateString
        nDate = nDate & "Start Date: " & nStartDate & vbCrLf
        nDate = nDate & "Start Time  " & StartTime.ToLongTimeString & vbCrLf

        nEndDate = EndTime.ToLongDateString
        nDate = nDate & "End Time:  " & EndTime.ToLongTimeString & vbCrLf
        nMinutes = DateDiff(DateInterval.Minute, StartTime, EndTime)
        nMinutes2 = nMinutes Mod 60
        nHours = (nMinutes - nMinutes2) / 60
        nDate = nDate & "Duration:     " & nHours.ToString & ":" & nMinutes2.ToString("D2") & vbCrLf
        GetCalDatesString = nDate
    End Function

    ''' <summary>
    ''' Fills the client panel and the date and duration controls from CurrentListItem. When
    ''' CurrentListItem is Nothing, NewListItem is used, which holds the values for an item not yet
    ''' created.
    ''' </summary>
    Sub UpdateDetailsText()

        On Error Resume Next
        Dim nMinutes As Integer
        Dim nHours As Integer
        Dim nMinutes2 As Integer

        Dim nStartTime As DateTime = DateTime.Now
        Dim nEndTime As DateTime
        Dim SQLString As String
        Dim nTitle As String
        Dim FieldCase As Integer
        Dim ClientID As Long = 0
        If Not IsNothing(CurrentListItem) Then
            ' The precedence is (privacy 2 Or own item) And a client is set. An item owned by
            ' someone else with privacy 1 hides the panel even when it has a client.
            If ((CurrentListItem.nPrivacy = 2) Or CurrentListItem.EmpID = gEmployeeID) And CurrentListItem.ClientID <> 0 Then
                lblView.Visible = True
                pnlClient.Visible = True
                ClientID = CurrentListItem.ClientID
            Else
                lblView.Visible = False
                pnlClient.Visible = False
            End If
        Else
            If NewListItem.ClientID <> 0 Then
                lblView.Visible = True
                pnlClient.Visible = True
                ClientID = NewListItem.ClientID
            Else
                lblView.Visible = False
                pnlClient.Visible = False
            End If

        End If
        ' Loading is raised while the repeat text is set. Repeat values outside 1–5 show "None".
        Loading = True
        If Not IsNothing(CurrentListItem) Then
            If CurrentListItem.Repeat = 1 Then
                cmbRepeat.Text = "Daily"
            ElseIf CurrentListItem.Repeat = 2 Then
                cmbRepeat.Text = "Weekly"
            ElseIf CurrentListItem.Repeat = 3 Then
                cmbRepeat.Text = "Fortnightly"
            ElseIf CurrentListItem.Repeat = 4 Then
                cmbRepeat.Text = "Monthly"
            ElseIf CurrentListItem.Repeat = 5 Then
                cmbRepeat.Text = "Yearly"
            Else
                cmbRepeat.Text = "None"
            End If
        End If
        Loading = False
        If ClientID <> 0 Then
            SelQuery("SELECT * FROM tclientdetails WHERE id='" + JStrL(ClientID) + "'", 0, 0, True)

            If slsGetRow(0) Then
                ' GetFieldOfType returns a column name and sets FieldCase, and both are then
                ' passed to InputGet. Each label is written only when the field is found, so a
                ' missing field leaves the text from the previous client in place.
                nTitle = GetFieldOfType("Organization", FieldCase)
                If Len(nTitle) > 0 Then
                    lblOrg.Text = "Organization: " & InputGet(nTitle, FieldCase, False, 0)
                End If

                nTitle = GetFieldOfType("FirstName", FieldCase)
                If Len(nTitle) > 0 Then
                    lblClientName.Text = "Name: " & InputGet(nTitle, FieldCase, False, 0)
                End If

                nTitle = GetFieldOfType("LastName", FieldCase)
                If Len(nTitle) > 0 Then
                    lblClientName.Text &= " " & InputGet(nTitle, FieldCase, False, 0)
                End If

                nTitle = GetFieldOfType("HomePhone", FieldCase)
                If Len(nTitle) > 0 Then
                    lblClientPhone.Text = "Phone: " & InputGet(nTitle, FieldCase, False, 0)
                End If


                nTitle = GetFieldOfType("Mobile", FieldCase)
                If Len(nTitle) > 0 Then
                    lblClientMobile.Text = "Mobile: " & InputGet(nTitle, FieldCase, False, 0)
                End If

                nTitle = GetFieldOfType("WorkPhone", FieldCase)
                If Len(nTitle) > 0 Then
                    lblClientWorkPhone.Text = "Work Ph: " & InputGet(nTitle, FieldCase, False, 0)
                End If

                nTitle = GetFieldOfType("Fax", FieldCase)
                If Len(nTitle) > 0 Then
                    lblClientFax.Text = "Fax: " & InputGet(nTitle, FieldCase, False, 0)
                End If


                ' The email address is kept in the button's Tag. With no Email field, the button
                ' is hidden and its Tag emptied.
                nTitle = GetFieldOfType("Email", FieldCase)
                If Len(nTitle) > 0 Then
                    btnEmailClient.Tag = InputGet(nTitle, FieldCase, False, 0)
                    btnEmailClient.Visible = True
                Else
                    btnEmailClient.Visible = False
                    btnEmailClient.Tag = ""
                End If

            End If

            InputCloseSelect(0)

        End If

        If NewListItem.IsSelectedDate = 1 Or Not IsNothing(CurrentListItem) Then
            If Not IsNothing(CurrentListItem) Then
                nStartTime = CurrentListItem.StartTime
                nEndTime = CurrentListItem.EndTime
                ' FieldCase is reused here to hold the calendar type. The date pickers are filled
                ' only for types below 2, and only while StartDate is visible and no duration
                ' change is in progress.
                FieldCase = CurrentListItem.CalendarType
            Else
                nStartTime = NewListItem.StartTime
                nEndTime = NewListItem.EndTime
                FieldCase = NewListItem.CalendarType
            End If

            Loading = True

            Dim nDate As String
            Dim nStartDate As String
            Dim nEndDate As String

            nDate = ""
            nStartDate = nStartTime.ToLongDateString


            If FieldCase < 2 And StartDate.Visible And nChangeDuration = False Then
                StartDate.Value = nStartTime
                StartTime.Value = nStartTime

                nEndDate = nEndTime.ToLongDateString
                EndDate.Value = nEndTime
                EndTime.Value = nEndTime
                ' The duration is clamped to the range 0:00–23:59, because it is shown as a time
                ' of day. For example, 30 hours clamps to 24 and becomes 23:59. Minus 30 minutes
                ' gives 0 hours and -30 minutes, and the minutes are raised to 0, giving 0:00.
                nMinutes = DateDiff(DateInterval.Minute, nStartTime, nEndTime)
                nMinutes2 = nMinutes Mod 60
                nHours = (nMinutes - nMinutes2) / 60
                nHours = Math.Max(Math.Min(nHours, 24), 0)

                If nHours = 24 Then
                    nHours = 23
                    nMinutes2 = 59
                End If

                nMinutes2 = Math.Max(nMinutes2, 0)
                Duration.Value = New DateTime(EndDate.Value.Year, EndDate.Value.Month, EndDate.Value.Day, nHours, nMinutes2, 0)
            End If

            Loading = False
        End If


    End Sub

    ''' <summary>
    ''' Writes the detail controls back to CurrentItem and saves it, but only when the item is
    ''' editable (ReadOnly = 0). AddItemToList runs whenever CurrentItem is set, even for read-only
    ''' items.
    ''' </summary>
    Sub UpdateCurrentItem()

        On Error Resume Next
        If Not IsNothing(CurrentItem) Then
            If CurrentItem.ReadOnly = 0 Then
                ' Clears the calendar's selected time range before the item is changed.
                Calendar1.SelectedElementStart = Nothing
                Calendar1.SelectedElementEnd = Nothing

                If cmbRepeat.Text = "None" Then
                    CurrentItem.Repeat = 0
                ElseIf cmbRepeat.Text = "Daily" Then
                    CurrentItem.Repeat = 1
                ElseIf cmbRepeat.Text = "Weekly" Then
                    CurrentItem.Repeat = 2
                ElseIf cmbRepeat.Text = "Fortnightly" Then
                    CurrentItem.Repeat = 3
                ElseIf cmbRepeat.Text = "Monthly" Then
                    CurrentItem.Repeat = 4
                ElseIf cmbRepeat.Text = "Yearly" Then
                    CurrentItem.Repeat = 5
                End If
                CurrentItem.Subject = cmbSubject.Text
                CurrentItem.Text = RTMessage.Text
                ' Pure black (0,0,0) in the picker is treated as "no colour chosen" and leaves the
                ' background unchanged. The fore colour is always reset to black.
                If Mkc_ColorCombobox1.SelectedColor.R = 0 And Mkc_ColorCombobox1.SelectedColor.G = 0 And Mkc_ColorCombobox1.SelectedColor.B = 0 Then
                Else
                    CurrentItem.BackgroundColor = Mkc_ColorCombobox1.SelectedColor
                End If
                CurrentItem.ForeColor = Color.Black

                ' This save always passes nUserID in the first argument, whatever nList is.
                UpdateListItem(CurrentItem, nUserID, -1, -1)


                UpdateDetailsText()
                If CurrentItem.Repeat > 0 Or CurrentItem.IsClone = 1 Then
                    RedrawCalendar()
                End If


            End If
            AddItemToList(CurrentListItem, True)
        End If


    End Sub


    Private Sub RTMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RTMessage.TextChanged
        Call YellowButton()
    End Sub

    Private Sub Mkc_ColorCombobox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mkc_ColorCombobox1.Load
    End Sub

    Private Sub Mkc_ColorCombobox1_SelectedColorChanged(SelectedColor As Color) Handles Mkc_ColorCombobox1.SelectedColorChanged

        On Error Resume Next

        ' Saves on a colour change only when the change did not happen while Loading was True.
        If Loading = False Then
            Call UpdateCurrentItem()
        End If


    End Sub

    Private Sub cmbSubject_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbSubject.KeyUp

        On Error Resume Next
        Call AutoCompleteCombo_KeyUp(cmbSubject, e)

    End Sub

    Private Sub cmbSubject_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSubject.Leave
        On Error Resume Next
        Call AutoCompleteCombo_Leave(cmbSubject)

    End Sub

    Private Sub cmbSubject_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSubject.LostFocus
        On Error Resume Next
        Call UpdateCurrentItem()
    End Sub


    Private Sub cmbSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSubject.SelectedIndexChanged
        On Error Resume Next
        Dim nText As String
        Dim nIndex As Integer
        ' Picks the colour that goes with the chosen subject. FindString returns the first item
        ' that begins with the text, and -1 falls back to index 0. gDropDownColors is indexed in
        ' step with the combo's items, and an empty entry leaves the current colour as it is.
        nText = cmbSubject.SelectedItem.ToString
        nIndex = cmbSubject.FindString(nText)
        If nIndex = -1 Then nIndex = 0
        If gDropDownColors(nIndex).Length > 0 Then
            Mkc_ColorCombobox1.SelectedColor = RGBfromString(gDropDownColors(nIndex))
        End If

    End Sub
End Class

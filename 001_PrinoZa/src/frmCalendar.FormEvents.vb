' Keeps the calendar form's edit state in step across three places: the in-memory list `lst`, the
' calendar control's items and the tcalitem table. Context-menu handlers restyle the selected
' items, and a set of routines keeps the start, end and duration pickers consistent with each
' other. Edits flow from a CalendarItem through UpdateListItem into an ItemInfo entry and then
' UpdateItem, and deletions go through RemoveItem. The shared `Loading` flag must be True around
' programmatic picker changes, because while it is set, duration recalculation and database writes
' from list updates are skipped. InitPlanner prepares the form, and closing the form only hides it
' so the same instance is shown again.
Imports PrinoZa.mdlGlobal
Imports PrinoZa.mdlDatabase
Imports System.Windows.Forms.Calendar
Imports System.Drawing.Drawing2D

Partial Public Class frmCalendar
    Inherits Form

    ''' <summary>
    ''' Deletes or unshares one event. With the default ID of -1 it finds the `lst` entry whose ID
    ''' equals the control item's Tag; otherwise it matches the numeric ID. Because of On Error
    ''' Resume Next, any failing statement is skipped and the method carries on.
    ''' </summary>
    Private Sub RemoveItem(Cal As CalendarItem, Optional ID As Long = -1)
        On Error Resume Next

        Dim nType As Integer = 0
        Dim nGroupID As Long = 0
        Dim nUserID As Long = 0
        Dim nLocationID As Long = 0
        Dim sUsers As String = ""

        ' The Tag path first reads the stored row, because whether the event is deleted outright
        ' or only unshared depends on its type, owner and the user's access level.
        If ID = -1 Then
            For nCount2 As Integer = 0 To lst.Count - 1 Step 1
                If lst(nCount2).ID = Cal.Tag Then
                    SelQuery("SELECT * FROM tcalitem WHERE id='" & JStrL(CLng(lst(nCount2).ID)) & "'", 0, 0, True)
                    If (slsGetRow(0)) Then
                        nType = Val(InputGet("type", 0, False, 0))
                        nGroupID = Val(InputGet("group_id", 0, False, 0))
                        nUserID = Val(InputGet("user_id", 0, False, 0))
                        nLocationID = Val(InputGet("location_id", 0, False, 0))
                        sUsers = InputGet("user_share", 0, False, 0)
                    End If
                    InputCloseSelect(0)

                    ' The user only unshares a type-0 event when someone else owns it and the
                    ' access level is not 1. For example, user_share "[3][7]" with gEmployeeID 7
                    ' becomes "[3]". The `lst` entry is kept in that case.
                    If (nType = 0 And nUserID <> gEmployeeID And gAccessLevel <> 1) Then
                        sUsers = Replace(sUsers, "[" & JStrL(gEmployeeID) & "]", "")
                        ' Single quotes in the share list are doubled so the value stays a valid
                        ' SQL string literal.
                        ExeQuery("UPDATE tcalitem SET user_share='" & Replace(sUsers, "'", "''") & "' WHERE id='" & JStrL(CLng(lst(nCount2).ID)) & "'", 0)
                    Else
                        ExeQuery("DELETE FROM tcalitem WHERE id='" & JStrL(CLng(lst(nCount2).ID)) & "'", 0)
                        WriteLog("DELETE", "Calendar Event", 0, 0)
                        ' Exit For right after RemoveAt is needed because the loop bound was fixed
                        ' at entry, so continuing would index past the shortened list.
                        lst.RemoveAt(nCount2)
                    End If
                    Exit For
                End If
            Next
        Else
            ' The explicit-ID path always deletes, with no ownership or share check.
            For nCount2 As Integer = 0 To lst.Count - 1 Step 1
                If Val(lst(nCount2).ID) = ID Then
                    ExeQuery("DELETE FROM tcalitem WHERE id='" & JStrL(CLng(lst(nCount2).ID)) & "'", 0)
                    WriteLog("DELETE", "Calendar Event", 0, 0)
                    lst.RemoveAt(nCount2)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the ItemInfo for a control item, creating it when no `lst` entry has an ID equal to
    ''' Cal.Tag. The optional IDs only fill fields that are still 0 and never overwrite an existing
    ''' owner, group or location.
    ''' </summary>
    Private Function UpdateListItem(Cal As CalendarItem,
                Optional UserID As Long = -1, Optional GroupID As Long = -1,
                Optional LocationID As Long = -1)

        On Error Resume Next

        Dim nExists As Boolean = False

        For nCount2 As Integer = 0 To lst.Count - 1 Step 1

            If lst(nCount2).ID = Cal.Tag Then

                CopyDetailFromCalendar(lst(nCount2), Cal)

                If (UserID <> -1 And lst(nCount2).UserID = 0) Then lst(nCount2).UserID = UserID
                If (GroupID <> -1 And lst(nCount2).GroupID = 0) Then lst(nCount2).GroupID = GroupID
                If (LocationID <> -1 And lst(nCount2).LocationID = 0) Then lst(nCount2).LocationID = LocationID

                ' Changed is set only for the duration of UpdateItem, so it reads True just while
                ' the entry is being written and is False again afterwards.
                lst(nCount2).Changed = True

                ' While Loading is True the entry is updated in memory only, with no database
                ' write.
                If (Loading = False) Then UpdateItem(lst(nCount2))

                lst(nCount2).Changed = False

                Return lst(nCount2)
            End If
        Next

        If (nExists = False) Then

            ' A new entry gets fixed defaults: nReadOnly 0, nPrivacy 2, the current employee as
            ' EmpID and the current time as creation time.
            lst.Add(New ItemInfo(Cal.StartDate, Cal.EndDate, Cal.Text, Cal.BackgroundColor))

            If (UserID <> -1 And lst(lst.Count - 1).UserID = 0) Then lst(lst.Count - 1).UserID = UserID
            If (GroupID <> -1 And lst(lst.Count - 1).GroupID = 0) Then lst(lst.Count - 1).GroupID = GroupID
            If (LocationID <> -1 And lst(lst.Count - 1).LocationID = 0) Then lst(lst.Count - 1).LocationID = LocationID

            lst(lst.Count - 1).Repeat = Cal.Repeat
            lst(lst.Count - 1).Subject = Cal.Subject
            lst(lst.Count - 1).nReadOnly = 0
            lst(lst.Count - 1).nPrivacy = 2
            lst(lst.Count - 1).CalendarType = Cal.CalendarType

            lst(lst.Count - 1).EmpID = gEmployeeID
            lst(lst.Count - 1).CreateDateTime = Date.Now
            lst(lst.Count - 1).ClientID = Cal.ClientID
            lst(lst.Count - 1).Changed = True
            ' Cal.Tag takes UpdateItem's return value, which links the control item to the list
            ' entry for later matching by Tag here and in RemoveItem. While Loading is True the
            ' Tag is left unchanged.
            If (Loading = False) Then Cal.Tag = UpdateItem(lst(lst.Count - 1))
            lst(lst.Count - 1).Changed = False

            Return lst(lst.Count - 1)

        End If

        Return Nothing

    End Function


    ''' <summary>
    ''' Pushes every control item through UpdateListItem without IDs, so stored user, group and
    ''' location values stay as they are, then drops the current selection.
    ''' </summary>
    Private Sub SaveChanges()
        On Error Resume Next

        For nCount = 0 To _items.Count - 1
            UpdateListItem(_items(nCount))
        Next

        CurrentItem = Nothing

    End Sub

    Private Sub otherColorTagToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Using dlg As New ColorDialog()
            ' The colour is applied only if the form is still visible when the dialog returns.
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK AndAlso Visible Then
                For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
                    item.ApplyColor(dlg.Color)
                    Calendar1.Invalidate(item)
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Each hatch handler sets one HatchStyle in red on every selected item and invalidates it so
    ''' it repaints.
    ''' </summary>
    Private Sub diagonalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.Pattern = HatchStyle.ForwardDiagonal
            item.PatternColor = Color.Red
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub verticalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.Pattern = HatchStyle.Vertical
            item.PatternColor = Color.Red
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub horizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.Pattern = HatchStyle.Horizontal
            item.PatternColor = Color.Red
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub hatchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.Pattern = HatchStyle.DiagonalCross
            item.PatternColor = Color.Red
            Calendar1.Invalidate(item)
        Next
    End Sub

    ''' <summary>
    ''' Uses Color.Empty as the pattern colour, with the style set to DiagonalCross.
    ''' </summary>
    Private Sub noneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.Pattern = HatchStyle.DiagonalCross
            item.PatternColor = Color.Empty
            Calendar1.Invalidate(item)
        Next
    End Sub

    ''' <summary>
    ''' Each of the four alignment handlers sets ImageAlign on every selected item and repaints it.
    ''' </summary>
    Private Sub northToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.ImageAlign = CalendarItemImageAlign.North
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub eastToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.ImageAlign = CalendarItemImageAlign.East
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub southToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.ImageAlign = CalendarItemImageAlign.South
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub westToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
            item.ImageAlign = CalendarItemImageAlign.West
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub selectImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Using dlg As New OpenFileDialog()
            dlg.Filter = "*.gif|*.gif|*.png|*.png|*.jpg|*.jpg"
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' One Image object is loaded and assigned to all selected items, so they share it.
                Dim img As Image = Bitmap.FromFile(dlg.FileName)
                For Each item As Calendar.CalendarItem In Calendar1.GetSelectedItems()
                    item.Image = img
                    Calendar1.Invalidate(item)
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Assigns through ByRef and returns the same value, which lets an assignment be used inside an
    ''' expression.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        On Error Resume Next

        target = value
        Return value
    End Function

    Private Sub frmCalendar_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    End Sub

    Private Sub frmCalendar_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' Cancels the close and hides the form instead, clearing the current selection so the next
    ''' showing starts without an item.
    ''' </summary>
    Private Sub frmCalender_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next

        If Me.Visible = True Then Me.Hide()
        CurrentItem = Nothing
        CurrentListItem = Nothing
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Centres the form horizontally in frmMain's client area; for example, a client width of 1200
    ''' and a form width of 800 give Left 200. The form sits below frmFind only when frmFind is
    ''' visible and findVisible is True; otherwise Top is 0.
    ''' </summary>
    Sub Reposition(Optional findVisible As Boolean = True)
        On Error Resume Next

        Me.Left = ((frmMain.ClientRectangle.Width / 2) - (Me.Width / 2))
        If (frmFind.Visible = False Or findVisible = False) Then
            Me.Top = 0
        Else
            Me.Top = frmFind.Height
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless the client form is open. It then switches to the second tab and loads
    ''' gClientID, except when gClientID is 1.
    ''' </summary>
    Sub SelectClient()
        On Error Resume Next

        If frmClient.Visible = False Then Exit Sub
        TabControl2.SelectedIndex = 1

        If (gClientID = 1) Then Exit Sub

        UpdateClient(gClientID)
    End Sub

    ''' <summary>
    ''' Returns the edit panel to its new-item state: no current item, zeroed NewListItem IDs, no
    ''' client, repeat "None", empty text, no selections and the save button in its default colours.
    ''' </summary>
    Public Sub ClearItem()
        On Error Resume Next

        CurrentItem = Nothing
        CurrentListItem = Nothing

        UpdateDurationLength()
        UpdateWriteMessage()

        NewListItem.IsSelectedDate = 0
        NewListItem.UserID = 0
        NewListItem.GroupID = 0
        NewListItem.LocationID = 0
        NewListItem.ClientID = 0

        lblView.Visible = False
        pnlClient.Visible = False

        UpdateClient(0)

        cmbRepeat.Text = "None"
        RTMessage.Text = ""
        cmbSubject.Text = ""

        CalendarList1.ClearSelect()
        DataGridView1.ClearSelection()

        btnSave.BackColor = Color.FromArgb(255, 240, 140, 95)
        btnSave.ForeColor = Color.FromArgb(255, 255, 255, 255)

    End Sub

    ''' <summary>
    ''' Scrolls the day view to the time given as "HH:mm" and syncs StartTime and the vertical
    ''' scrollbar. It exits at once while DontScroll is set.
    ''' </summary>
    Sub RepositionCalendar(Time As String)
        On Error Resume Next

        If DontScroll = True Then Exit Sub

        ' "24:00" cannot be parsed as a time of day, so it is mapped to 23:59.
        If Time = "24:00" Then Time = "23:59"
        Dim nInterval As Integer

        Dim timeValue As Date = DateTime.Parse(Time)

        ' nStartTimeChange marks this StartTime change as coming from here rather than from the
        ' user.
        nStartTimeChange = True
        StartTime.Value = timeValue
        nStartTimeChange = False
        If nChangeEndDate = True Then
            UpdateEndDate()
            UpdateDurationLength()
        End If

        ' nCalendarScale selects the minutes per row, with scale 6 mapping to 20 minutes. The
        ' target time is moved back by one row so it does not sit at the very top, except when it
        ' already falls inside the first row.
        If nCalendarScale = 0 Then
            nInterval = 5
            If timeValue.Hour >= 1 Or timeValue.Minute >= 5 Then
                timeValue = DateAdd(DateInterval.Minute, 0 - nInterval, timeValue)
            End If
        ElseIf nCalendarScale = 1 Then
            nInterval = 6
            If timeValue.Hour >= 1 Or timeValue.Minute >= 6 Then
                timeValue = DateAdd(DateInterval.Minute, 0 - nInterval, timeValue)
            End If
        ElseIf nCalendarScale = 2 Then
            nInterval = 10
            If timeValue.Hour >= 1 Or timeValue.Minute >= 10 Then
                timeValue = DateAdd(DateInterval.Minute, 0 - nInterval, timeValue)
            End If
        ElseIf nCalendarScale = 3 Then
            nInterval = 15
            If timeValue.Hour >= 1 Or timeValue.Minute >= 15 Then
                timeValue = DateAdd(DateInterval.Minute, 0 - nInterval, timeValue)
            End If
        ElseIf nCalendarScale = 6 Then
            nInterval = 20
            If timeValue.Hour >= 1 Or timeValue.Minute >= 20 Then
                timeValue = DateAdd(DateInterval.Minute, 0 - nInterval, timeValue)
            End If
        ElseIf nCalendarScale = 4 Then
            nInterval = 30
            If timeValue.Hour >= 1 Or timeValue.Minute >= 30 Then
                timeValue = DateAdd(DateInterval.Minute, 0 - nInterval, timeValue)
            End If
        ElseIf nCalendarScale = 5 Then
            nInterval = 60
            If timeValue.Hour >= 1 Then
                timeValue = DateAdd(DateInterval.Minute, 0 - nInterval, timeValue)
            End If
        End If

        ' Worked example for scale 2 (10 minutes) and "08:00": timeValue becomes 07:50, nDiff is
        ' 470 and the row offset is -47. With scale 3 and "08:05", the offset is -470/15, which
        ' rounds to -31.
        Dim dayStart = DateTime.Parse("00:00")

        Dim nDiff As Integer = DateDiff(DateInterval.Minute, dayStart, timeValue)

        ' The control is scrolled by 276 and then by the negative row offset. nCurrentScroll
        ' records the same sum, which is 229 in the 10-minute example.
        Calendar1.ExternalScroll(23 * 12)

        nCurrentScroll = 23 * 12
        nCurrentScroll += (nDiff * (-1)) / nInterval

        Calendar1.ExternalScroll((nDiff * (-1)) / nInterval)

        ' DontScroll stays True while the scrollbar value is set, so any resulting call back into
        ' this method exits at its first check.
        DontScroll = True
        ' The scrollbar gets the whole hour: "08:30" becomes "08.30", Val gives 8.3 and Int gives
        ' 8.
        Time = Replace(Time, ":", ".")
        VScrollBar1.Value = Int(Val(Time))
        DontScroll = False

    End Sub


    ''' <summary>
    ''' Stores the chosen range in NewListItem and flags it as selected. When an item is being
    ''' edited, it mirrors the range to CurrentItem and CurrentListItem, replaces the matching
    ''' control item by Tag in `_items`, and re-lays out the items.
    ''' </summary>
    Sub UpdateDates(DateStart As Date, DateEnd As Date)

        On Error Resume Next

        NewListItem.StartTime = DateStart
        NewListItem.EndTime = DateEnd
        NewListItem.IsSelectedDate = 1

        If IsNothing(CurrentItem) = False Then
            CurrentItem.StartDate = NewListItem.StartTime
            CurrentItem.EndDate = NewListItem.EndTime

            CurrentListItem.StartTime = NewListItem.StartTime
            CurrentListItem.EndTime = NewListItem.EndTime

            For nCount = 0 To _items.Count - 1
                If _items(nCount).Tag = CurrentItem.Tag Then
                    _items(nCount) = CurrentItem
                    Exit For
                End If
            Next
            PlaceItems()

        End If

        ' Scrolling is skipped during a delete. The hour and minute are zero-padded so
        ' RepositionCalendar receives "HH:mm".
        If Not nIsDelete Then RepositionCalendar(DateStart.Hour.ToString("D2") & ":" & DateStart.Minute.ToString("D2"))

        UpdateDetailsText()
    End Sub

    Private Sub frmCalendar_GiveFeedback(sender As Object, e As GiveFeedbackEventArgs) Handles Me.GiveFeedback

    End Sub

    Private Sub frmCalender_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' GetDates runs with Loading set so picker change handlers skip their recalculation. The
    ''' duration is then computed once at the end.
    ''' </summary>
    Sub InitDates()
        On Error Resume Next

        cmbSelectEnd.Items.Clear()
        cmbSelectEnd.Items.Add("End Date")
        cmbSelectEnd.Items.Add("Duration")
        cmbSelectEnd.AutoCompleteMode = AutoCompleteMode.Append
        cmbSelectEnd.DropDownStyle = ComboBoxStyle.DropDownList
        cmbSelectEnd.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbSelectEnd.Text = "Duration"

        Loading = True

        GetDates(StartDate.Value, EndDate.Value)
        EndTime.Value = EndDate.Value
        Loading = False

        UpdateDuration()
    End Sub


    Sub UpdateStartDate(ForceUpdate As Boolean)
        On Error Resume Next

        ' And binds tighter than Or, so this reads as (duration panel hidden And not loading) Or
        ' ForceUpdate. It merges StartDate's date with StartTime's hour and minute and zeroes the
        ' seconds.
        If pnlDuration.Visible = False And (Not Loading) Or ForceUpdate = True Then
            Loading = True
            Dim startDt As New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
            StartDate.Value = startDt
            Loading = False
        End If

    End Sub

    Sub UpdateEndDate()
        On Error Resume Next

        ' End equals start plus the Duration picker's hours and minutes; for example, 09:15 plus
        ' 1:30 gives 10:45. Adding past midnight rolls the end onto the next day.
        If pnlDuration.Visible = True And nChangeEndDate = True Then
            Loading = True
            Dim startDt As New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
            startDt = startDt.AddHours(Duration.Value.Hour)
            startDt = startDt.AddMinutes(Duration.Value.Minute)
            EndDate.Value = startDt
            EndTime.Value = startDt
            Loading = False
        End If
    End Sub

    Sub UpdateDuration()
        On Error Resume Next

        ' Derives the Duration picker from the start and end. It is skipped while loading, while
        ' nChangeDuration is set, or when the date-time panel is visible.
        If Loading = True Or nChangeDuration = True Then Exit Sub

        If pnlDateTime.Visible = True Then Exit Sub
        Dim startDt As New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
        Dim endDt As New Date(EndDate.Value.Year, EndDate.Value.Month, EndDate.Value.Day, EndTime.Value.Hour, EndTime.Value.Minute, 0)
        ' Example: 09:00 to 11:45 is 165 minutes, which splits into 2 hours and 45 minutes. Spans
        ' of a day or more are capped at 23:59 because the picker only holds a time of day.
        Dim nMin As Integer = DateDiff(DateInterval.Minute, startDt, endDt)
        Dim nMinOnly As Integer = nMin Mod 60
        Dim nHours As Integer = Math.Min(((nMin - nMinOnly) / 60), 24)
        If nHours = 24 Then
            nHours = 23
            nMinOnly = 59
        End If
        Duration.Value = New Date(EndDate.Value.Year, EndDate.Value.Month, EndDate.Value.Day, nHours, nMinOnly, 0)

    End Sub

    ''' <summary>
    ''' Enforces three rules in order: the end date is not before the start date, the end is not
    ''' before the start, and the two are at least a minute apart. The dates are rebuilt after each
    ''' step because the pickers may have changed.
    ''' </summary>
    Sub UpdateView()
        On Error Resume Next


        If Loading = True Then Exit Sub

        Dim nDays As Integer

        nDays = DateDiff(DateInterval.Day, StartDate.Value, EndDate.Value)
        If nDays < 0 Then
            Loading = True
            EndDate.Value = StartDate.Value
            Loading = False
        End If

        Dim startDt As New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
        Dim endDt As New Date(EndDate.Value.Year, EndDate.Value.Month, EndDate.Value.Day, EndTime.Value.Hour, EndTime.Value.Minute, 0)

        nDays = DateDiff(DateInterval.Second, startDt, endDt)
        If nDays < 0 Then
            Loading = True
            EndDate.Value = StartDate.Value
            EndTime.Value = StartTime.Value
            Loading = False
        End If

        startDt = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
        endDt = New Date(EndDate.Value.Year, EndDate.Value.Month, EndDate.Value.Day, EndTime.Value.Hour, EndTime.Value.Minute, 0)

        nDays = DateDiff(DateInterval.Second, startDt, endDt)
        ' Equal start and end times give 0 seconds here, so one minute is added to EndTime.
        If nDays < 60 Then
            endDt = endDt.AddMinutes(1)
            Loading = True
            EndTime.Value = endDt
            Loading = False
        End If

        startDt = New Date(StartDate.Value.Year, StartDate.Value.Month, StartDate.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
        endDt = New Date(EndDate.Value.Year, EndDate.Value.Month, EndDate.Value.Day, EndTime.Value.Hour, EndTime.Value.Minute, 0)

        SetDefaultView()

        ' The final, corrected range is pushed into the current item and the scroll position
        ' through UpdateDates.
        UpdateDates(startDt, endDt)
    End Sub


    ''' <summary>
    ''' Prepares the form for use. It sets up the date fields, then the combo boxes and the client,
    ''' then the saved scale and view, then the list view, the scroll position and finally the
    ''' initial selection.
    ''' </summary>
    Public Sub InitPlanner()
        On Error Resume Next

        InitDates()

        Mkc_ColorCombobox1.SelectedColor = Color.White
        CurrentItem = Nothing
        CurrentListItem = Nothing


        cmbTypeSend.Text = "Message"

        cmbRepeat.Items.Clear()
        cmbRepeat.Items.Add("None")
        cmbRepeat.Items.Add("Daily")
        cmbRepeat.Items.Add("Weekly")
        cmbRepeat.Items.Add("Fortnightly")
        cmbRepeat.Items.Add("Monthly")
        cmbRepeat.Items.Add("Yearly")
        cmbRepeat.AutoCompleteMode = AutoCompleteMode.Append
        cmbRepeat.DropDownStyle = ComboBoxStyle.DropDownList
        cmbRepeat.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbRepeat.Text = "None"

        nSelectedClientID = 0

        SelectClient()

        ' Scale and view come from the employee's tcalendar row. Without a row, the defaults are
        ' scale 2 and view 3.
        SelQuery("SELECT * FROM tcalendar WHERE emp_id='" & JStrL(gEmployeeID) & "'", 0, 0, True)
        If (slsGetRow(0)) Then
            nTimeScale = Val(InputGet("scale", 2, False, 0))
            SelectScaleOption(nTimeScale)
            SelectViewOption(Val(InputGet("view", 2, False, 0)))
        Else
            SelectScaleOption(2)
            SelectViewOption(3)
        End If
        InputCloseSelect(0)

        UpdateDurationLength()

        AutoFill(cmbSubject, "tcalitem", "subject", 1)

        ' All four selection slots start at -1.
        For nCount = 0 To 3
            nIndexSelected(nCount) = -1
        Next

        CreateListView()

        RepositionCalendar("08:00")

        ' A SelectedID of -1 means opening on the messages tab. Otherwise the item is selected,
        ' and if SelectItem leaves SelectedID at 0, the tab is switched away and back with change
        ' handling suppressed so that the second tab is shown.
        If SelectedID = -1 Then
            SelectMessages()
            SelectedID = 0
        Else
            SelectItem(SelectedID, True)
            If SelectedID = 0 Then
                SkipUserIndexChange = True
                TabControl2.SelectedIndex = 0
                TabControl2.SelectedIndex = 1
                SkipUserIndexChange = False
            End If
        End If

        ' Also for the messages: their tab and row may be selected already, so no change fires.
        SkipUserIndexChange = False
        ' Called directly because, as noted above, the selected tab and row may already match and
        ' raise no change.
        UserIndexChange()

    End Sub

    ''' <summary>
    ''' Opens the messages tab and selects the first user row whose fifth subitem Tag equals the
    ''' current employee ID as a string, then focuses the list.
    ''' </summary>
    Sub SelectMessages()
        On Error Resume Next

        TabControl2.SelectedIndex = 0

        For nCount = 0 To lvUsers.Items.Count - 1
            If (lvUsers.Items(nCount).SubItems(4).Tag = JStrL(gEmployeeID)) Then
                lvUsers.Items(nCount).Selected = True
                lvUsers.Select()
                Exit For
            End If
        Next

    End Sub

End Class

' Keeps calendar items and an entry grid for a form. It also saves an edited item to storage and
' manages the colours used to tag items. Colours travel as nine-digit strings: ColorStr builds
' them and RGBfromString turns them back into a Color, and the same strings are stored with items
' and checked for uniqueness. The grid is built by ClearListCalender with a hidden column at index
' 1 that holds each row's date. SortGridView orders the rows by that column and then calls
' ScrollGridView, which depends on that ascending order to find the first row for the day picked
' in the month view. Most methods use On Error Resume Next, so a failing statement is skipped
' rather than stopping the method.
Imports System.Windows.Forms.Calendar

Partial Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds every known item, including those outside the visible range; PlaceItems copies only
    ''' the ones inside the current view into Calendar1.
    ''' </summary>
    Private _items As New List(Of CalendarItem)()
    Private lst As New List(Of ItemInfo)
    Private NewListItem As New ItemInfo
    ''' <summary>
    ''' Each of these arrays has five elements, indices 0 to 4.
    ''' </summary>
    Private nIndexSelected(4) As Integer
    Private nIndexSelectedName(4) As String
    Private nIndexAllowRead(4) As Boolean
    Private nIndexAllowWrite(4) As Boolean
    Private DontScroll As Boolean = False
    Private nIsDelete As Boolean = False
    Private nNoScroll As Boolean = False
    Private nAddingToGrid As Boolean = False
    Private nChangeDuration As Boolean = False
    Private nStartTimeChange As Boolean = False
    ''' <summary>
    ''' Is True only while SortGridView is sorting and scrolling the grid.
    ''' </summary>
    Private nSortGrid As Boolean = False
    Private nChangeEndDate As Boolean = True


    ''' <summary>
    ''' Fills both ByRef outputs in priority order: the current calendar item's start and end, then
    ''' the pending new item if its IsSelectedDate is 1, and otherwise the present moment for both.
    ''' </summary>
    Public Sub GetDates(ByRef stDate As Object, ByRef enDate As Object)
        On Error Resume Next
        If (Not IsNothing(CurrentItem)) Then

            stDate = CurrentItem.StartDate
            enDate = CurrentItem.EndDate

        ElseIf (NewListItem.IsSelectedDate = 1) Then

            stDate = NewListItem.StartTime
            enDate = NewListItem.EndTime

        Else

            stDate = Date.Now
            enDate = Date.Now

        End If

    End Sub

    Public Sub New()
        On Error Resume Next
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.MonthView1.MonthTitleColor = InlineAssignHelper(Me.MonthView1.MonthTitleColorInactive, CalendarColorTable.FromHex("#C2DAFC"))
        Me.MonthView1.ArrowsColor = CalendarColorTable.FromHex("#77A1D3")
        Me.MonthView1.DaySelectedBackgroundColor = CalendarColorTable.FromHex("#F4CC52")
        ' Selected-day text uses the control's own fore colour, so only the background marks the
        ' selection.
        Me.MonthView1.DaySelectedTextColor = Me.MonthView1.ForeColor


    End Sub

    ''' <summary>
    ''' Adds matching items without clearing Calendar1.Items first.
    ''' </summary>
    Private Sub PlaceItems()
        On Error Resume Next

        Dim item As CalendarItem
        For Each item In _items
            If Calendar1.ViewIntersects(item) Then

                Calendar1.Items.Add(item)
            End If
        Next

    End Sub


    Private Sub calendar1_ItemClick(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs)

    End Sub

    ''' <summary>
    ''' The handlers below each set the calendar's time scale, which decides how finely the day view
    ''' is divided.
    ''' </summary>
    Private Sub hourToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Calendar1.TimeScale = CalendarTimeScale.SixtyMinutes

    End Sub

    Private Sub minutesToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Calendar1.TimeScale = CalendarTimeScale.ThirtyMinutes

    End Sub

    Private Sub toolStripMenuItem4_Click(sender As Object, e As EventArgs)
        Calendar1.TimeScale = CalendarTimeScale.FifteenMinutes


    End Sub

    Private Sub minutesToolStripMenuItem2_Click(sender As Object, e As EventArgs)
        Calendar1.TimeScale = CalendarTimeScale.SixMinutes
    End Sub

    Private Sub minutesToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        Calendar1.TimeScale = CalendarTimeScale.TenMinutes
    End Sub

    Private Sub minutesToolStripMenuItem3_Click(sender As Object, e As EventArgs)
        Calendar1.TimeScale = CalendarTimeScale.FiveMinutes
    End Sub

    Private Sub contextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Recolours each selected item and invalidates just that item, so only its area is redrawn;
    ''' the yellow, green and blue handlers below follow the same pattern.
    ''' </summary>
    Private Sub redTagToolStripMenuItem_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        For Each item As CalendarItem In Me.Calendar1.GetSelectedItems
            item.ApplyColor(Color.Red)
            Calendar1.Invalidate(item)
        Next

    End Sub

    Private Sub yellowTagToolStripMenuItem_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        For Each item As CalendarItem In Me.Calendar1.GetSelectedItems
            item.ApplyColor(Color.Gold)
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub greenTagToolStripMenuItem_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        For Each item As CalendarItem In Me.Calendar1.GetSelectedItems
            item.ApplyColor(Color.Green)
            Calendar1.Invalidate(item)
        Next

    End Sub

    Private Sub blueTagToolStripMenuItem_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        For Each item As CalendarItem In Me.Calendar1.GetSelectedItems
            item.ApplyColor(Color.DarkBlue)
            Calendar1.Invalidate(item)
        Next
    End Sub

    Private Sub editItemToolStripMenuItem_Click(sender As Object, e As EventArgs)
        On Error Resume Next
        Calendar1.ActivateEditMode()
    End Sub


    ''' <summary>
    ''' Zero-pads each component to three digits, so (12, 200, 5) becomes "012200005"; this fixed
    ''' width is what RGBfromString relies on to split the string back up.
    ''' </summary>
    Private Function ColorStr(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer)
        On Error Resume Next
        Return R.ToString("D3") & G.ToString("D3") & B.ToString("D3")

    End Function
    ''' <summary>
    ''' Writes a changed, writable item to storage and returns its ID. An item is rejected with ID 0
    ''' if the owner its type needs is zero: type 0 needs UserID, type 1 needs GroupID and type 2
    ''' needs LocationID. Items that are read-only or unchanged come back with their existing ID and
    ''' are not written.
    ''' </summary>
    Private Function UpdateItem(ByRef item As ItemInfo)
        On Error Resume Next
        If ((item.UserID = 0 And item.CalendarType = 0) Or (item.GroupID = 0 And item.CalendarType = 1) Or (item.LocationID = 0 And item.CalendarType = 2)) Then
            item.ID = 0
            Return 0
        End If

        Dim rtn As Long
        Dim clr As String

        If (item.nReadOnly = 0 And item.Changed = True) Then

            If (IsNothing(item.ID)) Then
                item.ID = 0
            End If


            Call InputClear("tcalitem")

            ' Text and subject are sent only when nPrivacy is 2.
            If (item.nPrivacy = 2) Then Call InputAdd(item.Text, "text", 1, False)
            If (item.nPrivacy = 2) Then Call InputAdd(item.Subject, "subject", 1, False)
            Call InputAdd(JStrL(item.CalendarType), "type", 0, False)

            ' Start and end times are written only for types below 4, in a sortable year-first
            ' format.
            If (item.CalendarType < 4) Then
                Call InputAdd(Format(item.StartTime, "yyyy-MM-dd HH:mm:ss"), "starttime", 0, False)
                Call InputAdd(Format(item.EndTime, "yyyy-MM-dd HH:mm:ss"), "endtime", 0, False)
            End If

            clr = ColorStr(item.MainColor.R, item.MainColor.G, item.MainColor.B)
            Call InputAdd(clr, "color", 1, False)
            ' Creator, outlet and creation date are sent only for new items, whose ID is still 0;
            ' later saves update only the modified date.
            If (item.ID = 0) Then Call InputAdd(JStrL(gEmployeeID), "emp_id", 0, False)
            If (item.ID = 0) Then Call InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

            Call InputAdd(DateTimeNow(), "mod_date", 0, False)
            If (item.ID = 0) Then Call InputAdd(DateTimeNow(), "date", 0, False)

            Call InputAdd(JStrL(item.ClientID), "client_id", 0, False)
            Call InputAdd(JStrL(item.Repeat), "rep", 0, False)
            If (IsNothing(item.UserShare)) Then item.UserShare = ""
            Call InputAdd(item.UserShare, "user_share", 0, False)
            Call InputAdd(JStrL(item.UserID), "user_id", 0, False)
            Call InputAdd(JStrL(item.GroupID), "group_id", 0, False)
            Call InputAdd(JStrL(item.LocationID), "location_id", 0, False)
            Call InputAdd(JStrL(frmRelatedClients.GetLinkGroup(item.ClientID, rtn)), "shared_id", 0, False)

            ' A new item counts as already read when the current employee creates it for
            ' themselves; otherwise it stays unread and FlagMessage is called for the target user.
            If (item.ID = 0) Then
                Call InputAdd("1", "changed", 0, False)
                If (gEmployeeID = item.UserID) Then
                    Call InputAdd("1", "read", 0, False)
                Else
                    Call InputAdd("0", "read", 0, False)
                    Call FlagMessage(item.UserID, True)
                End If
            End If

            Dim nNEW As Boolean = False

            ' The new ID must be generated before InputUpdate, which is given that ID and the nNEW
            ' flag; the value it returns becomes the item's final ID.
            If (item.ID = 0) Then
                Call WriteLog("NEW", "Calendar Event " & item.Subject, 0, 0)
                item.ID = GenerateCalItemID()
                nNEW = True
            Else
                Call WriteLog("UPDATE", "Calendar Event " & item.Subject, 0, 0)
            End If

            item.ID = JStrL(InputUpdate(Val(item.ID), nNEW, 0))

            ' When the calendar list is in use, the list 2 entry whose item matches this subject
            ' takes on the item's colour, so the list and the item show the same colour.
            If (gUsingCalenderList = True) Then

                ExeQuery("UPDATE tdlist SET color='" + InputEncrypt(clr, 1, False) + "' WHERE list_id='2' AND list_item='" + InputEncrypt(item.Subject, 1, False) + "'", 0)

            End If


            If (frmClient.Visible = True) Then frmClient.UpdateHistory()

        End If
        Return item.ID

    End Function

    ''' <summary>
    ''' Draws random components until two conditions hold: the largest pairwise difference is over
    ''' 100, and no tcalendar row already stores that colour. For example, (30, 200, 90) has
    ''' differences 170, 110 and 60, so it passes the spread test. It is kept only if the count for
    ''' its encoded string is 0. The loop keeps drawing for as long as either condition fails.
    ''' </summary>
    Public Function GenerateCalendarColor()

        On Error Resume Next
        Dim r As System.Random = New System.Random()
        Dim red, green, blue, Diff As Integer


        Do
            ' Random.Next excludes its upper bound, so each component falls between 0 and 254.
            red = r.[Next](0, 255)
            green = r.[Next](0, 255)
            blue = r.[Next](0, 255)
            Diff = Math.Abs(red - green)
            Diff = Math.Max(Diff, Math.Abs(green - blue))
            Diff = Math.Max(Diff, Math.Abs(red - blue))

        Loop Until Diff > 100 AndAlso GetTotal("tcalendar WHERE color='" + InputEncrypt(ColorStr(red, green, blue), 2, False) + "'", 0, 0, True) = 0

        Return ColorStr(red, green, blue)

    End Function

    ''' <summary>
    ''' Reverses ColorStr by reading characters 1-3, 4-6 and 7-9. "012200005" gives (12, 200, 5),
    ''' and any missing part reads as 0 through Val.
    ''' </summary>
    Public Function RGBfromString(ByVal Str As String)
        On Error Resume Next
        Dim r, g, b As Long
        r = Val(Mid(Str, 1, 3))
        g = Val(Mid(Str, 4, 3))
        b = Val(Mid(Str, 7, 3))
        Return Color.FromArgb(255, r, g, b)

    End Function
    ''' <summary>
    ''' Finds the row whose Tag parses to UserID and returns the Color stored in its second column's
    ''' Tag. If no row matches, it returns the default Color value.
    ''' </summary>
    Public Function GetUserColor(ByVal UserID As Long) As Color
        Dim I As Integer
        On Error Resume Next

        For I = 0 To Me.lvUsers.Items.Count - 1

            If (UserID = Val(Me.lvUsers.Items.Item(I).Tag)) Then Return CType(Me.lvUsers.Items.Item(I).SubItems(1).Tag, Color)

        Next


    End Function
    ''' <summary>
    ''' Like GetUserColor, but matches on the fifth column's Tag instead of the row's Tag.
    ''' </summary>
    Public Function GetGroupColor(ByVal GroupID As Long) As Color
        Dim I As Integer
        On Error Resume Next

        For I = 0 To Me.lvGroup.Items.Count - 1

            If (GroupID = Val(Me.lvGroup.Items.Item(I).SubItems(4).Tag)) Then Return CType(Me.lvGroup.Items.Item(I).SubItems(1).Tag, Color)

        Next

    End Function

    ''' <summary>
    ''' Matches the parameter against the fifth column's Tag of each location row, in the same way
    ''' as GetGroupColor.
    ''' </summary>
    Public Function GetLocationColor(ByVal UserID As Long) As Color
        Dim I As Integer
        On Error Resume Next

        For I = 0 To Me.lvLocation.Items.Count - 1

            If (UserID = Val(Me.lvLocation.Items.Item(I).SubItems(4).Tag)) Then Return CType(Me.lvLocation.Items.Item(I).SubItems(1).Tag, Color)

        Next

    End Function

    ''' <summary>
    ''' Rebuilds the grid from scratch with nine read-only columns, no new-row line and single
    ''' full-row selection. Column 1 is hidden, and the sort and scroll routines treat it as the
    ''' row's date.
    ''' </summary>
    Public Sub ClearListCalender()

        On Error Resume Next
        Me.DataGridView1.Columns.Clear()
        Me.DataGridView1.Rows.Clear()
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        Me.DataGridView1.Columns.Add("date", "Date")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "date"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Width = 130

        Me.DataGridView1.Columns.Add("date", "Date")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "id"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.Columns.Add("subject", "Subject")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "subject"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.Columns.Add("message", "Message")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "message"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.Columns.Add("name", "Name")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "name"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.Columns.Add("phone", "Phone")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "phone"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.Columns.Add("user", "User")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "user"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.Columns.Add("group", "Group")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "group"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.Columns.Add("location", "Location")
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "location"
        Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True

        Me.DataGridView1.DataSource = Nothing
        Me.DataGridView1.Columns(1).Visible = False
    End Sub

    ''' <summary>
    ''' Maps 1 to Mon through 7 to Sun, padding each label to six characters so they line up in
    ''' text; any other number gives an empty string.
    ''' </summary>
    Public Function GetDay(d As Integer)
        On Error Resume Next
        Select Case (d)
            Case 1
                Return "Mon   "
            Case 2
                Return "Tues  "
            Case 3
                Return "Wed   "
            Case 4
                Return "Thurs "
            Case 5
                Return "Fri   "
            Case 6
                Return "Sat   "
            Case 7
                Return "Sun   "
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Scrolls to the first row dated on or after the start of the day picked in the month view.
    ''' This assumes the rows are already in ascending order, as SortGridView leaves them.
    ''' </summary>
    Public Sub ScrollGridView()

        On Error Resume Next
        Dim I As Integer
        Dim dte2 As Date
        Dim dte As Date

        dte = MonthView1.SelectionStart
        ' Removes the time of day, so a selection at 14:30 becomes 00:00 of that day, and a row at
        ' 09:00 on the same day still qualifies.
        dte = dte.Subtract(dte.TimeOfDay)

        For I = 0 To DataGridView1.Rows.Count - 1

            dte2 = DataGridView1.Rows(I).Cells(1).Value

            If (DateDiff(DateInterval.Second, dte, dte2) >= 0) Then
                DataGridView1.FirstDisplayedScrollingRowIndex = I
                Exit For
            End If
        Next

    End Sub

    Public Sub SortGridView()
        On Error Resume Next
        nSortGrid = True
        ' Sorts on the hidden date column, clears the selection, and then scrolls, because the
        ' scroll search depends on this order.
        DataGridView1.Sort(DataGridView1.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        DataGridView1.ClearSelection()
        ScrollGridView()
        nSortGrid = False

    End Sub

End Class

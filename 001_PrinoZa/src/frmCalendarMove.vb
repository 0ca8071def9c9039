''' <summary>
''' Lets the user pick one calendar from the user, group and location lists on frmCalendar, showing
''' only those the current employee may reach. Each row is cloned into lvCal, and its fourth cell
''' tag is replaced with the calendar kind: 0 for user, 1 for group, 2 for location. The fifth cell
''' tag is carried over as the ID. Clicking a row stores both values in the public fields and closes
''' the form. CalendarType stays -1 if it closes without a pick.
''' </summary>
Public Class frmCalendarMove
    Public CalendarType As Integer
    Public SelectedID As Integer

    Private Sub frmCalendarMove_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim i, e1 As Integer
        Dim lvIt As ListViewItem
        CalendarType = -1
        lvCal.Items.Clear()
        ' Clear also removes the columns, so re-adding them below never duplicates them.
        lvCal.Clear()

        lvCal.View = View.Details
        lvCal.FullRowSelect = True
        lvCal.GridLines = True
        lvCal.Columns.Add("", 30)
        lvCal.Columns.Add("Calendar", 200)
        lvCal.Columns.Add("Online", 20)
        lvCal.SmallImageList = frmCalendar.ImageList1
        lvCal.HeaderStyle = ColumnHeaderStyle.None

        For i = 0 To frmCalendar.lvUsers.Items.Count - 1
            ' Cloned because a ListViewItem can belong to only one ListView. Mono's Clone keeps the
            ' selection (a selected item added to lvCal would raise its SelectedIndexChanged) and
            ' drops the cells' tags, so both are set as .NET's Clone leaves them.
            lvIt = frmCalendar.lvUsers.Items.Item(i).Clone
            lvIt.Selected = False
            lvIt.SubItems(4).Tag = frmCalendar.lvUsers.Items(i).SubItems(4).Tag
            e1 = Val(frmCalendar.lvUsers.Items(i).Tag)
            ' A row is kept when gAccessLevel is 1, when the row's own tag equals gEmployeeID, or
            ' when its fourth cell tag contains gEmployeeID or -1 in square brackets.
            If gAccessLevel = 1 Or e1 = gEmployeeID Or InStr(frmCalendar.lvUsers.Items(i).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(frmCalendar.lvUsers.Items(i).SubItems(3).Tag, "[-1]") > 0 Then
                ' The access marker was already read above, so the tag can now be overwritten with
                ' the kind code.
                lvIt.SubItems(3).Tag = 0
                lvIt.BackColor = Color.White
                lvCal.Items.Add(lvIt)
            End If
        Next i
        For i = 0 To frmCalendar.lvGroup.Items.Count - 1
            lvIt = frmCalendar.lvGroup.Items.Item(i).Clone
            lvIt.Selected = False
            lvIt.SubItems(4).Tag = frmCalendar.lvGroup.Items(i).SubItems(4).Tag
            e1 = Val(frmCalendar.lvGroup.Items(i).Tag)
            If gAccessLevel = 1 Or e1 = gEmployeeID Or InStr(frmCalendar.lvGroup.Items(i).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(frmCalendar.lvGroup.Items(i).SubItems(3).Tag, "[-1]") > 0 Or gAccessLevel = 1 Then
                lvIt.SubItems(3).Tag = 1
                lvIt.BackColor = Color.White
                lvCal.Items.Add(lvIt)
            End If
        Next i
        For i = 0 To frmCalendar.lvLocation.Items.Count - 1
            lvIt = frmCalendar.lvLocation.Items.Item(i).Clone
            lvIt.Selected = False
            lvIt.SubItems(4).Tag = frmCalendar.lvLocation.Items(i).SubItems(4).Tag
            e1 = Val(frmCalendar.lvLocation.Items(i).Tag)
            If gAccessLevel = 1 Or e1 = gEmployeeID Or InStr(frmCalendar.lvLocation.Items(i).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(frmCalendar.lvLocation.Items(i).SubItems(3).Tag, "[-1]") > 0 Or gAccessLevel = 1 Then
                lvIt.SubItems(3).Tag = 2
                lvIt.BackColor = Color.White
                lvCal.Items.Add(lvIt)
            End If
        Next i

    End Sub

    Private Sub lvCal_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lvCal.SelectedIndexChanged
        ' The values are read from the focused row, and Val turns the tags into numbers.
        CalendarType = Val(lvCal.Items.Item(lvCal.FocusedItem.Index).SubItems(3).Tag)
        SelectedID = Val(lvCal.Items.Item(lvCal.FocusedItem.Index).SubItems(4).Tag)
        ' Closing on the first change means one click picks the calendar, and the caller then
        ' reads the public fields.
        Me.Close()
    End Sub
End Class

' Handlers for the calendar form's buttons and menu items: moving the current item to another
' calendar, switching between the table and calendar views, opening the drop-list editor and
' setting the time scale. Moving shows a modal dialog, reads the chosen calendar type and ID from
' it, and writes them to the item's "tcalitem" record through the InputClear, InputAdd and
' InputUpdate calls. Every handler uses On Error Resume Next, so a failing step is skipped and the
' following steps still run.
Partial Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    Private Sub lblMove_Click(sender As Object, e As EventArgs) Handles lblMove.Click
        On Error Resume Next
        If IsNothing(CurrentListItem) Then
            Exit Sub
        End If

        ' All three IDs start at 0, so only the one matching the chosen type is nonzero; for
        ' example, moving to group 5 writes user_id 0, group_id 5, location_id 0.
        Dim nGroupID As Integer = 0
        Dim nUserID As Integer = 0
        Dim nLocationID As Integer = 0

        If CurrentListItem.nReadOnly = 0 Then
            Call frmCalendarMove.ShowDialog(Me)

            ' A type of -1 means no calendar was chosen, so nothing is written.
            If frmCalendarMove.CalendarType = -1 Then
                Exit Sub
            End If

            Select Case frmCalendarMove.CalendarType
                Case eCalendarType.Technician
                    nUserID = frmCalendarMove.SelectedID
                Case eCalendarType.Group
                    nGroupID = frmCalendarMove.SelectedID
                Case eCalendarType.Location
                    nLocationID = frmCalendarMove.SelectedID
            End Select

            'Update the current Item
            Call InputClear("tcalitem")
            ' The clear, add and update calls run in this order against the current item's ID.
            Call InputAdd(JStrL(nUserID), "user_id", 0, False)
            Call InputAdd(JStrL(nGroupID), "group_id", 0, False)
            Call InputAdd(JStrL(nLocationID), "location_id", 0, False)
            Call InputAdd(JStrL(frmCalendarMove.CalendarType), "type", 0, False)
            Call InputUpdate(CurrentListItem.ID, False, 0)

            ' The view is redrawn at 08:00 before the moved item is selected again, so it stays
            ' current.
            Call RepositionCalendar("08:00")
            Call SelectItem(CurrentListItem.ID, False)
        Else
            Call MsgBox("Read Only")
        End If
    End Sub

    Private Sub lblTableCalendar_Click(sender As Object, e As EventArgs) Handles lblTableCalendar.Click
        On Error Resume Next
        If DataGridView1.Visible = False Then
            DataGridView1.Visible = True
            DataGridView1.Dock = DockStyle.Fill
            lblTableCalendar.Text = "C"
            UserIndexChange()
        Else
            DataGridView1.Visible = False
            lblTableCalendar.Text = "T"
            ' The checks skip reselection when there is no current row, its index is negative or
            ' the row is not selected; Val gives 0 for a missing or non-numeric Tag.
            If Not IsNothing(DataGridView1.CurrentRow) Then
                If Not DataGridView1.CurrentRow.Index < 0 Then
                    If DataGridView1.Rows(DataGridView1.CurrentRow.Index).Selected = True Then
                        Dim nID As Integer = Val(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Tag)
                        Call RepositionCalendar("08:00")
                        Call SelectItem(nID, True)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub edit_list_Click(sender As Object, e As EventArgs) Handles edit_list.Click
        On Error Resume Next
        If AccessLevelCheck("A017", True) = False Then Exit Sub
        ' ListID is set before ShowDialog so the dialog opens on list 2.
        frmDropList.ListID = 2
        Call frmDropList.ShowDialog(Me)
    End Sub

    Private Sub TwentyMinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TwentyMinutesToolStripMenuItem.Click
        On Error Resume Next
        ' The same scale value goes to the view and to the database, so both agree.
        Call SelectScaleOption(6)
        Call UpdateScaleDatabase(6)
    End Sub

End Class

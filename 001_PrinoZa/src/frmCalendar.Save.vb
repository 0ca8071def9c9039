' Saves the editor's content in one of three modes chosen by cmbTypeSend, and rebuilds the side
' lists that show calendars and list entries. ClickSave first checks that nCalendarID names a
' tcalendar row of the matching type. It then either builds a CalendarItem and passes it to
' UpdateListItem (messages and appointments) or writes a tcalitem row through the InputClear,
' InputAdd and InputUpdate sequence (list entries), and ends by resetting the editor.
' UpdateCalendarList refills lvListCalendar from tcalitem, and CreateListView fills the user,
' group, location and list views in that order, setting nCalendarID to the signed-in user's
' calendar. Every routine uses On Error Resume Next, so a failing step is passed over and the
' steps after it still run.
Partial Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    Public Sub ClickSave()
        On Error Resume Next
        If DataGridView1.Visible Then DataGridView1.ClearSelection()
        If cmbTypeSend.Text = "Message" Then
            ' An nCalendarID of 0 means no calendar is chosen; Exit Sub leaves before ClearItem,
            ' so the editor is not reset either.
            If nCalendarID = 0 Then Exit Sub
            SelQuery("SELECT * FROM tcalendar  WHERE id='" + Str(nCalendarID) + "'")
            If slsGetRow() Then
                Dim nType As String = InputGet("type")
            End If
            InputCloseSelect()
            ' A message is saved only when the current calendar is a user calendar (type 0); for
            ' any other type the count is 0 and the save stops.
            If GetTotal("tcalendar WHERE id='" + Str(nCalendarID) + "' AND type='0'") = 0 Then Exit Sub
            Dim nItem As New System.Windows.Forms.Calendar.CalendarItem(Calendar1)
            nItem.Tag = "0"
            nItem.BackgroundColor = Mkc_ColorCombobox1.SelectedColor
            ' CalendarType 4 sets messages apart from the 0, 1 and 2 that the Calendar branch
            ' assigns from nList.
            nItem.CalendarType = 4
            nItem.CalendarTypeColor = GetUserColor(Val(nUserID))
            nItem.Subject = cmbSubject.Text
            nItem.Text = RTMessage.Text
            nItem.ClientID = nSelectedClientID
            nItem.StartDate = NewListItem.StartTime
            nItem.EndDate = NewListItem.EndTime
            ' UpdateListItem gets -1 for the group and location IDs here, and its result goes to
            ' CalendarList1.AddMessage with the current employee ID and
            ' NewListItem.IsSelectedDate.
            CalendarList1.AddMessage(UpdateListItem(nItem, nUserID, -1, -1), 0, gEmployeeID, NewListItem.IsSelectedDate)
        ElseIf cmbTypeSend.Text = "Calendar" Then
            If nCalendarID = 0 Then Exit Sub
            ' The save is refused only when both the message and the subject are empty; either one
            ' alone is enough.
            If RTMessage.Text.Length = 0 And cmbSubject.Text.Length = 0 Then
                MsgBox("Please Enter Message or Subject")
                Exit Sub
            End If
            SelQuery("SELECT * FROM tcalendar  WHERE id='" + Str(nCalendarID) + "'")
            If slsGetRow() Then
                Dim nType As String = InputGet("type")
            End If

            InputCloseSelect()
            ' The calendar's type must equal the selected tab index, and the tabs map to users,
            ' groups and locations as 0, 1 and 2. For example, on tab 1 a calendar with type 0
            ' gives a count of 0 and nothing is saved.
            If GetTotal("tcalendar WHERE id='" + Str(nCalendarID) + "' AND type='" + JStrL(TabControl1.SelectedIndex) + "'") = 0 Then Exit Sub

            ' AllowNew on Calendar1 acts as the write check here; when it is false the save stops
            ' before any item is built or changed.
            If Calendar1.AllowNew = False Then
                MsgBox("You don't have write access to this calendar.")
                Exit Sub
            End If

            ' When an appointment is selected (CurrentItem), it is rewritten in place with the
            ' owner IDs held in CurrentListItem. Otherwise a new item is built from the editor
            ' fields.
            If Not IsNothing(CurrentItem) Then
                UpdateListItem(CurrentItem, CurrentListItem.UserID, CurrentListItem.GroupID, CurrentListItem.LocationID)
            Else
                Dim nItem As New System.Windows.Forms.Calendar.CalendarItem(Calendar1)
                ' StartDate and EndDate are brought in line with the editor before their values
                ' are copied into NewListItem. UpdateDuration runs when pnlDateTime is visible and
                ' UpdateEndDate runs otherwise, so the copies below read the controls only after
                ' this update.
                UpdateStartDate(True)

                If pnlDateTime.Visible Then
                    UpdateDuration()
                Else
                    UpdateEndDate()
                End If

                NewListItem.EndTime = EndDate.Value
                NewListItem.StartTime = StartDate.Value

                nItem.Tag = "0"
                nItem.BackgroundColor = Mkc_ColorCombobox1.SelectedColor
                nItem.CalendarType = nList
                ' User colors are looked up by nUserID, while group and location colors are looked
                ' up by nCalendarID; any nList other than 0 or 1 takes the location color.
                If nList = 0 Then
                    nItem.CalendarTypeColor = GetUserColor(Val(nUserID))
                ElseIf nList = 1 Then
                    nItem.CalendarTypeColor = GetGroupColor(Val(nCalendarID))
                Else
                    nItem.CalendarTypeColor = GetLocationColor(Val(nCalendarID))
                End If
                nItem.Subject = cmbSubject.Text
                nItem.Text = RTMessage.Text
                nItem.ClientID = nSelectedClientID


                nItem.StartDate = NewListItem.StartTime
                nItem.EndDate = NewListItem.EndTime

                ' Only one owner field is set from the tab. For example, on tab 1 with nCalendarID
                ' 12, GroupID becomes 12 and CalendarType 1, while UserID and LocationID keep
                ' whatever NewListItem already held.
                If TabControl1.SelectedIndex = 0 Then
                    NewListItem.UserID = nCalendarID
                    NewListItem.CalendarType = 0
                ElseIf TabControl1.SelectedIndex = 1 Then
                    NewListItem.GroupID = nCalendarID
                    NewListItem.CalendarType = 1
                ElseIf TabControl1.SelectedIndex = 2 Then
                    NewListItem.LocationID = nCalendarID
                    NewListItem.CalendarType = 2
                End If

                ' When no owner ID is set at all, the item falls back to the signed-in user
                ' nUserID.
                If NewListItem.UserID = 0 And NewListItem.GroupID = 0 And NewListItem.LocationID = 0 Then NewListItem.UserID = nUserID

                UpdateListItem(nItem, NewListItem.UserID, NewListItem.GroupID, NewListItem.LocationID)
            End If

            ' Runs after both the edit path and the new-item path, for the same tab whose type was
            ' checked above.
            If TabControl1.SelectedIndex = 0 Then
                UserIndexChange()
            ElseIf TabControl1.SelectedIndex = 1 Then
                GroupIndexChange()
            ElseIf TabControl1.SelectedIndex = 2 Then
                LocationIndexChange()
            End If
        Else
            If nCalendarID = 0 Then Exit Sub
            ' The third mode works on lists, so the calendar must be type 3.
            If GetTotal("tcalendar WHERE id='" + Str(nCalendarID) + "' AND type='3'") = 0 Then Exit Sub

            For Each nIndex As Integer In lvList.SelectedIndices
                ' Checks write access for each selected list. Access level 1 passes; otherwise the
                ' list's permwrite tag (SubItems(3).Tag, set in CreateListView) must contain
                ' "[id]" for this employee or "[-1]". For example, gEmployeeID 7 matches a tag
                ' "[3][7]". One denied list stops the whole save before anything is written.
                If gAccessLevel = 1 Or InStr(lvList.Items(nIndex).SubItems(3).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvList.Items(nIndex).SubItems(3).Tag, "[-1]") > 0 Then
                Else
                    MsgBox("You don't have write access to this list.")
                    Exit Sub
                End If
            Next

            ' InputClear starts a new field set for tcalitem; the InputAdd calls collect column
            ' values and nothing reaches the table until InputUpdate.
            InputClear("tcalitem")
            Dim nShared As Integer
            ' The linked group ID for the chosen client is stored as shared_id on both the edit
            ' and the insert path.
            Dim nSharedID As Long = frmRelatedClients.GetLinkGroup(nSelectedClientID, nShared)

            InputAdd(JStrL(nSharedID), "shared_id")

            ' An edit keeps the row's date and emp_id, so the creation date and creator stay as
            ' they were. Only a new row sets them, under a generated ID. The row edited is the one
            ' selected in lvListCalendar (its ID in ListID), not an appointment still selected.
            If Not IsNothing(CurrentListItem) AndAlso CurrentListItem.ListID <> 0 Then
                InputAdd(JStrL(nCalendarID), "list_id")
                InputAdd("3", "type")
                ' The third argument 1 on subject and text matches the 1 that UpdateCalendarList
                ' passes to InputGet when it reads these columns back.
                InputAdd(cmbSubject.Text, "subject", 1)
                InputAdd(RTMessage.Text, "text", 1)
                InputAdd(JStrL(nSelectedClientID), "client_id")
                InputUpdate(CurrentListItem.ListID)
            Else
                InputAdd(DateTimeNow, "date")
                InputAdd("3", "type")
                InputAdd(JStrL(gEmployeeID), "emp_id")
                InputAdd(JStrL(nCalendarID), "list_id")
                InputAdd(cmbSubject.Text, "subject", 1)
                InputAdd(RTMessage.Text, "text", 1)
                InputAdd(JStrL(nSelectedClientID), "client_id")
                ' The insert passes a fresh ID from GenerateCalItemID together with True, while
                ' the edit above passes only the existing ListID.
                InputUpdate(GenerateCalItemID(), True)
            End If
            ' Reloads lvListCalendar so the saved entry shows, and refreshes the client history
            ' only while frmClient is visible.
            UpdateCalendarList()
            If frmClient.Visible Then frmClient.UpdateHistory()
        End If
        ' Shared by all three modes once they get past their checks: the editor is cleared, the
        ' details text is refreshed and both link labels are shown again.
        ClearItem()
        UpdateDetailsText()
        lblLink.Visible = True
        lblUnlink.Visible = True
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        On Error Resume Next
        ' nChangeDuration is raised for the save and the NewClick that follows. Because errors are
        ' passed over, the line that lowers it still runs if a step fails.
        nChangeDuration = True
        ClickSave()
        ' NewClick runs even when ClickSave left early.
        NewClick()
        nChangeDuration = False
    End Sub
    Private Sub lvResults_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvListCalendar.ColumnClick
        On Error Resume Next
        Dim new_sorting_column As ColumnHeader = lvListCalendar.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder

        ' The header text carries the sort state, "> " for ascending and "< " for descending.
        ' Clicking the column marked ascending switches it to descending; a column marked
        ' descending, or any other column, sorts ascending.
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            If new_sorting_column.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                sort_order = SortOrder.Ascending
            End If
            ' The two-character marker is stripped from the old column before the new column is
            ' marked, so at most one header carries a marker.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        m_SortingColumn = new_sorting_column

        If sort_order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " + m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " + m_SortingColumn.Text
        End If

        ' The sorter gets the column index and the order, and Sort applies it at once.
        lvListCalendar.ListViewItemSorter = New clsListviewSorter(e.Column, sort_order)
        lvListCalendar.Sort()
    End Sub

    Private Sub UpdateCalendarList()
        On Error Resume Next
        ' Each pass clears lvListCalendar and queries by nCalendarID, so when several lists are
        ' selected the view shows the outcome of the last pass.
        Dim ListIndexes As ListView.SelectedIndexCollection = lvList.SelectedIndices
        For Each nIndex As Integer In ListIndexes
            If Not nIndex = -1 Then
                ' Checks read access: level 1 passes, or the permread tag (SubItems(2).Tag) must
                ' hold "[employee id]" or "[-1]". ClickSave checks permwrite in SubItems(3)
                ' instead.
                If gAccessLevel = 1 Or InStr(lvList.Items(nIndex).SubItems(2).Tag, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(lvList.Items(nIndex).SubItems(2).Tag, "[-1]") > 0 Then
                    lvListCalendar.Clear()

                    lvListCalendar.View = View.Details
                    lvListCalendar.FullRowSelect = True
                    lvListCalendar.GridLines = True

                    lvListCalendar.Columns.Add("Date Created", 100)
                    lvListCalendar.Columns.Add("User", 70)
                    lvListCalendar.Columns.Add("Subject", 130)
                    lvListCalendar.Columns.Add("Organization", 90)
                    lvListCalendar.Columns.Add("First Name", 120)
                    lvListCalendar.Columns.Add("Last Name", 120)
                    Dim nOrg As String
                    Dim nFirst As String
                    Dim nLast As String
                    Dim nOrgRef As Integer
                    Dim nFirstRef As Integer
                    Dim nLastRef As Integer
                    ' GetFieldOfType returns the column name for each client field kind and fills
                    ' a reference value that is passed back to InputGet when that column is read.
                    nFirst = GetFieldOfType("FirstName", nFirstRef)
                    nLast = GetFieldOfType("LastName", nLastRef)
                    nOrg = GetFieldOfType("Organization", nOrgRef)
                    ' When no organization field is found, that column is left out of the select
                    ' list.
                    If nOrg.Length = 0 Then
                        ' Only items whose client_id matches a tclientdetails row come back here;
                        ' items with client_id 0 are read by the second query below.
                        SelQuery("SELECT tcalitem.id,tcalitem.date,tcalitem.emp_id,subject,tcalitem.client_id," + nFirst + "," + nLast + ",text FROM tcalitem, tclientdetails WHERE tcalitem.list_id='" + JStrL(nCalendarID) + "' AND tclientdetails.id=tcalitem.client_id")
                    Else
                        SelQuery("SELECT tcalitem.id,tcalitem.date,tcalitem.emp_id,subject,tcalitem.client_id," + nFirst + "," + nLast + "," + nOrg + ",text FROM tcalitem, tclientdetails WHERE tcalitem.list_id='" + JStrL(nCalendarID) + "' AND tclientdetails.id=tcalitem.client_id")
                    End If

                    Dim nListItem As ListViewItem
                    While slsGetRow()
                        nListItem = New ListViewItem
                        nListItem.Text = DateTimeConvert(InputGet("date"))
                        ' Row layout: Tag holds the item ID, SubItems(2).Tag holds the full text
                        ' and SubItems(5).Tag holds the client ID.
                        nListItem.Tag = InputGet("id")
                        nListItem.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
                        nListItem.SubItems.Add(InputGet("subject", 1))
                        nListItem.SubItems.Add(InputGet(nOrg, nOrgRef))
                        nListItem.SubItems.Add(InputGet(nFirst, nFirstRef))
                        nListItem.SubItems.Add(InputGet(nLast, nLastRef))
                        nListItem.SubItems(5).Tag = InputGet("client_id")
                        nListItem.SubItems(2).Tag = InputGet("text", 1)
                        lvListCalendar.Items.Add(nListItem)
                    End While
                    ' Items with no client get blank organization and name cells and no client-ID
                    ' tag.
                    SelQuery("SELECT * FROM tcalitem WHERE list_id='" + JStrL(nCalendarID) + "' AND client_id='0'")
                    While slsGetRow()
                        nListItem = New ListViewItem
                        nListItem.Text = DateTimeConvert(InputGet("date"))
                        nListItem.Tag = InputGet("id")
                        nListItem.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
                        nListItem.SubItems.Add(InputGet("subject", 1))
                        nListItem.SubItems.Add("")
                        nListItem.SubItems.Add("")
                        nListItem.SubItems.Add("")
                        nListItem.SubItems(2).Tag = InputGet("text", 1)
                        lvListCalendar.Items.Add(nListItem)
                    End While
                Else
                    ' Without read access, the view is replaced by a single "Access Denied" column
                    ' with no rows.
                    lvListCalendar.Clear()
                    lvListCalendar.View = View.Details
                    lvListCalendar.FullRowSelect = True
                    lvListCalendar.GridLines = True
                    lvListCalendar.Columns.Add("Access Denied", 200)
                End If
            End If
        Next
    End Sub

    Private Sub CreateListView()
        On Error Resume Next
        Dim lv As ListViewItem
        ' One 30x16 bitmap serves as the canvas. Each row paints its left 16x16 area and a copy
        ' goes into ImageList1, so each row's ImageIndex points at its own icon.
        Dim img As New Bitmap(30, 16)
        Dim nPictureBoxDrawing1 As Graphics
        nPictureBoxDrawing1 = Graphics.FromImage(img)
        ' ImageList1 is cleared once for all four views, so icon indices keep counting across
        ' them.
        ImageList1.Images.Clear()
        Dim nFrom As Integer = 0
        Dim nColor As Color
        Dim nDB_Color As String
        Dim nActive As Boolean
        ' nFrom runs from 0 to 3 for users, groups, locations and lists, the same number as the
        ' tcalendar type queried. Users come from a join of temployee and tcalendar on emp_id; the
        ' other kinds are read straight from tcalendar, sorted by name.
        While nFrom <= 3
            If nFrom = 0 Then
                SelQuery("SELECT temployee.id,tcalendar.id as cid,temployee.username,temployee.displayname,temployee.active,tcalendar.emp_id,tcalendar.color,tcalendar.permread,tcalendar.permwrite FROM temployee,tcalendar WHERE temployee.active='" + InputEncrypt("-1", 2) + "' AND temployee.id=tcalendar.emp_id AND tcalendar.type='0' ORDER BY temployee.displayname")
            Else
                SelQuery("SELECT * FROM tcalendar WHERE tcalendar.type='" + JStrL(nFrom) + "' ORDER BY name")
            End If
            If nFrom = 0 Then
                lvUsers.Clear()
                lvUsers.View = View.Details
                lvUsers.FullRowSelect = True
                lvUsers.GridLines = True
                lvUsers.Columns.Add("", 30)
                lvUsers.Columns.Add("User", 200)
                lvUsers.Columns.Add("Online", 20)
                lvUsers.SmallImageList = ImageList1
                lvUsers.HeaderStyle = ColumnHeaderStyle.None
            ElseIf nFrom = 1 Then
                lvGroup.Clear()
                lvGroup.View = View.Details
                lvGroup.FullRowSelect = True
                lvGroup.GridLines = True
                lvGroup.Columns.Add("", 30)
                lvGroup.Columns.Add("Group", 200)
                lvGroup.SmallImageList = ImageList1
                lvGroup.HeaderStyle = ColumnHeaderStyle.None
            ElseIf nFrom = 2 Then
                lvLocation.Clear()
                lvLocation.View = View.Details
                lvLocation.FullRowSelect = True
                lvLocation.GridLines = True
                lvLocation.Columns.Add("", 30)
                lvLocation.Columns.Add("Location", 200)
                lvLocation.SmallImageList = ImageList1
                lvLocation.HeaderStyle = ColumnHeaderStyle.None
            ElseIf nFrom = 3 Then
                lvList.Clear()
                lvList.View = View.Details
                lvList.FullRowSelect = True
                lvList.GridLines = True
                lvList.Columns.Add("", 30)
                lvList.Columns.Add("List", 200)
                lvList.SmallImageList = ImageList1
                lvList.HeaderStyle = ColumnHeaderStyle.None
            End If

            ' nUsername and nActive are read only on the user pass; on later passes the nFrom > 0
            ' tests let every row through.
            Dim nUsername As String = ""

            While slsGetRow()
                If nFrom = 0 Then nUsername = InputGet("username", 2)
                ' A user whose username is "admin999" is not listed, and the next test leaves out
                ' inactive users.
                If Not nUsername = "admin999" Or nFrom > 0 Then

                    If nFrom = 0 Then nActive = InputGet("active", 2)
                    If nActive = True Or nFrom > 0 Then
                        lv = New ListViewItem
                        Dim nImg As New SolidBrush(Color.FromArgb(255, 255, 255, 255))
                        ' A white fill clears the previous icon. The row's color is then drawn as
                        ' a circle for users, a square for groups, a triangle for locations, and a
                        ' square with three white lines for lists.
                        nPictureBoxDrawing1.FillRectangle(nImg, 0, 0, 16, 16)
                        nDB_Color = InputGet("color", 2)
                        nColor = RGBfromString(nDB_Color)
                        nImg = New SolidBrush(nColor)
                        If nFrom = 0 Then
                            nPictureBoxDrawing1.FillEllipse(nImg, 0, 0, 16, 16)
                        ElseIf nFrom = 1 Then
                            nPictureBoxDrawing1.FillRectangle(nImg, 0, 0, 16, 16)
                        ElseIf nFrom = 2 Then
                            'Location
                            Dim p(4) As Point
                            p(0).X = 0
                            p(0).Y = 16
                            p(1).X = 16
                            p(1).Y = 16
                            p(2).X = 8
                            p(2).Y = 0
                            p(3).X = 0
                            p(3).Y = 16
                            nPictureBoxDrawing1.FillPolygon(nImg, p)
                        ElseIf nFrom = 3 Then
                            nPictureBoxDrawing1.FillRectangle(nImg, 0, 0, 16, 16)
                            Dim myPen As Pen
                            myPen = New Pen(Color.FromArgb(255, 255, 255, 255), 2)
                            Dim p As New Point(2, 4)
                            Dim p2 As New Point(14, 4)
                            nPictureBoxDrawing1.DrawLine(myPen, p, p2)
                            p = New Point(2, 8)
                            p2 = New Point(14, 8)
                            nPictureBoxDrawing1.DrawLine(myPen, p, p2)
                            p = New Point(2, 12)
                            p2 = New Point(14, 12)
                            nPictureBoxDrawing1.DrawLine(myPen, p, p2)
                        End If
                        ' New Bitmap(img) copies the canvas, so drawing the next row does not
                        ' change icons already added.
                        ImageList1.Images.Add(New Bitmap(img))
                        lv.Text = ""
                        ' Row tags: Tag holds emp_id, SubItems(1).Tag the color, SubItems(2).Tag
                        ' permread, SubItems(3).Tag permwrite and SubItems(4).Tag the numeric id.
                        ' ClickSave and UpdateCalendarList read the permission tags by these
                        ' positions.
                        lv.Tag = InputGet("emp_id")
                        lv.ImageIndex = ImageList1.Images.Count - 1
                        If nFrom = 0 Then
                            lv.SubItems.Add(InputGet("displayname", 2))
                        Else
                            lv.SubItems.Add(InputGet("name", 2))
                        End If
                        lv.SubItems(1).Tag = nColor
                        lv.SubItems.Add("")
                        lv.SubItems.Add("")
                        lv.SubItems.Add("")
                        lv.SubItems(2).Tag = InputGet("permread", 2)
                        lv.SubItems(3).Tag = InputGet("permwrite", 2)
                        lv.SubItems(4).Tag = Val(InputGet("id"))

                        ' The signed-in user's row is placed first, and its calendar ID (cid)
                        ' becomes nCalendarID, which ClickSave and UpdateCalendarList use.
                        If nFrom = 0 Then
                            If gUsername = nUsername Then
                                lvUsers.Items.Insert(0, lv)
                                nCalendarID = Val(InputGet("cid"))
                            Else
                                lvUsers.Items.Add(lv)
                            End If
                        ElseIf nFrom = 1 Then
                            'group
                            lvGroup.Items.Add(lv)
                        ElseIf nFrom = 2 Then
                            'location
                            lvLocation.Items.Add(lv)
                        ElseIf nFrom = 3 Then
                            'list
                            lvList.Items.Add(lv)
                        End If

                    End If
                End If
            End While
            InputCloseSelect()
            If nFrom = 0 Then
                If lvUsers.Items.Count > 0 Then
                    ' SkipUserIndexChange is true only while the first user row is selected from
                    ' code, and it is reset right after.
                    SkipUserIndexChange = True
                    lvUsers.Refresh()
                    lvUsers.Items(0).Selected = True
                    lvUsers.Select()
                    SkipUserIndexChange = False
                End If
            End If
            nFrom += 1
        End While

    End Sub
End Class

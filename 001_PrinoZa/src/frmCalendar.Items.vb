' Fills the calendar form's grid, calendar view and message list from tcalitem rows. LoadItems
' queries one of two sets: the type-4 messages between the signed-in employee and nUserID, or the
' other item types tied to nCalendarID. It turns each row into an ItemInfo kept in lst, then
' passes each one to AddItemToList for a grid row and builds a CalendarItem that goes into _items
' or CalendarList1. CreateRepeats expands a repeating item into clones that share its ID,
' converting them back through toItemInfo for the grid. CopyDetailFromCalendar carries edits back
' from the view, and UpdateReadItem writes read state to the database.
Imports System.Globalization

Partial Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one item into DataGridView1, either as a new top row or, with Update, into the
    ''' existing row whose Tag equals the item ID. Cells are: 0 a weekday, day/month and time label;
    ''' 1 the date, with the read-only flag in its Tag; 2 subject; 3 text; 4 client name; 5 a phone;
    ''' 6 users; 7 group; 8 location. Errors are ignored, so a failing lookup just leaves its cell
    ''' unfilled.
    ''' </summary>
    Sub AddItemToList(ByVal newitem As ItemInfo, Optional ByVal Update As Boolean = False)
        Dim tmpNow, tmpThen As Date
        On Error Resume Next
        If IsNothing(newitem) Then Exit Sub
        Dim sql, S As String
        Dim fieldindex, i As Integer
        Dim nGetMobile As String
        Dim tmpDate As Date
        ' k stays 0 for an insert because Rows.Insert(0) puts the new row at index 0.
        Dim k As Integer = 0
        If Update = True Then
            k = -1
            For i = 0 To DataGridView1.Rows.Count - 1
                ' If no row carries the ID, no row is rewritten.
                If Val(DataGridView1.Rows(i).Tag) = newitem.ID Then
                    k = i
                    Exit For
                End If
            Next
            If k < 0 Then Exit Sub
        End If
        tmpNow = Date.Now
        ' tmpThen is midnight today, and items starting earlier are skipped, so the grid lists
        ' only today and later. An update to such an item leaves its old row as it was.
        tmpThen = tmpNow.Subtract(tmpNow.TimeOfDay)
        If DateDiff(DateInterval.Second, tmpThen, newitem.StartTime) < 0 Then
            Exit Sub
        End If
        If Update = False Then
            ' The row is inserted only after the date check, so past items never create an empty
            ' row.
            DataGridView1.Rows.Insert(0)
        End If
        DataGridView1.Rows(k).Tag = newitem.ID
        DataGridView1.Rows(k).DefaultCellStyle.BackColor = newitem.MainColor
        nGetMobile = ""

        tmpDate = ReturnDate(newitem.StartTime)
        DataGridView1.Rows(k).Cells.Item(1).Value = tmpDate
        DataGridView1.Rows(k).Cells.Item(1).Tag = newitem.nReadOnly
        DataGridView1.Rows(k).Cells.Item(0).Value = GetDay(Weekday(tmpDate, FirstDayOfWeek.Monday)) + " " + JStrL(tmpDate.Day) + "/" + Trim(tmpDate.Month.ToString("D2")) + "  " + TimeConvert(newitem.StartTime)
        DataGridView1.Rows(k).Cells.Item(2).Value = newitem.Subject
        DataGridView1.Rows(k).Cells.Item(3).Value = newitem.Text
        ' Client name and phone come from tclientdetails on cursor 1, which is closed afterwards
        ' whether or not a row was found.
        If newitem.ClientID > 0 Then
            SelQuery("SELECT * FROM tclientdetails WHERE id='" + JStrL(newitem.ClientID) + "'", 1, 0, True)
            If CBool(slsGetRow(1)) = True Then
                sql = GetFieldOfType("FirstName", fieldindex)
                DataGridView1.Rows(k).Cells.Item(4).Value = InputGet(sql, fieldindex, False, 1)
                sql = GetFieldOfType("LastName", fieldindex)
                DataGridView1.Rows(k).Cells.Item(4).Value += " " + InputGet(sql, fieldindex, False, 1)
                ' The phone cell takes the first non-empty value of Mobile, HomePhone and
                ' WorkPhone; a field is only read when GetFieldOfType returns a name for it.
                sql = GetFieldOfType("Mobile", fieldindex)
                If Len(sql) > 0 Then
                    nGetMobile = InputGet(sql, fieldindex, False, 1)
                End If
                If Len(nGetMobile) > 0 Then
                    DataGridView1.Rows(k).Cells.Item(5).Value = nGetMobile
                Else
                    sql = GetFieldOfType("HomePhone", fieldindex)
                    If Len(sql) > 0 Then
                        nGetMobile = InputGet(sql, fieldindex, False, 1)
                    End If
                    If Len(nGetMobile) > 0 Then
                        DataGridView1.Rows(k).Cells.Item(5).Value = nGetMobile
                    Else
                        sql = GetFieldOfType("WorkPhone", fieldindex)
                        If Len(sql) > 0 Then
                            nGetMobile = InputGet(sql, fieldindex, False, 1)
                        End If
                        If Len(nGetMobile) > 0 Then
                            DataGridView1.Rows(k).Cells.Item(5).Value = nGetMobile
                        End If
                    End If
                End If
            End If
            InputCloseSelect(1)
        End If
        DataGridView1.Rows(k).Cells.Item(6).Value = ""
        ' Shares are stored as bracketed IDs, and appending the owner lists the owner too.
        ' Example: UserShare "[3][7]" with UserID 5 gives "[3][7][5]", and every lvUsers entry
        ' tagged 3, 5 or 7 is joined with ", " in list order.
        S = newitem.UserShare
        S += "[" + JStrL(newitem.UserID) + "]"
        For i = 0 To lvUsers.Items.Count - 1
            If InStr(S, "[" + lvUsers.Items(i).Tag + "]") > 0 Then
                If Len(DataGridView1.Rows(k).Cells.Item(6).Value) > 0 Then DataGridView1.Rows(k).Cells.Item(6).Value += ", "
                DataGridView1.Rows(k).Cells.Item(6).Value += lvUsers.Items(i).SubItems(1).Text
            End If
        Next i

        ' Group and location names come from the first list entry whose fourth subitem Tag matches
        ' the ID; with no match the cell is left as it was.
        For i = 0 To lvGroup.Items.Count - 1
            If lvGroup.Items(i).SubItems(4).Tag = JStrL(newitem.GroupID) Then
                DataGridView1.Rows(k).Cells.Item(7).Value = lvGroup.Items(i).SubItems(1).Text
                Exit For
            End If
        Next
        For i = 0 To lvLocation.Items.Count - 1
            If lvLocation.Items(i).SubItems(4).Tag = JStrL(newitem.LocationID) Then
                DataGridView1.Rows(k).Cells.Item(8).Value = lvLocation.Items(i).SubItems(1).Text
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds every view of items, and an empty strUserSQL stops right after ClearListCalender.
    ''' Tab 0 loads messages, any other tab loads calendar items, and fromTimmer picks SelQueryT
    ''' over SelQuery.
    ''' </summary>
    Sub LoadItems(ByVal strUserSQL As String, ByVal fromTimmer As Boolean)
        On Error Resume Next
        ClearListCalender()
        If Len(strUserSQL) = 0 Then Exit Sub
        Loading = True
        ' lst, _items, the calendar and the message list are all emptied before reading, so
        ' nothing survives from the previous load.
        lst.Clear()
        _items.Clear()
        Calendar1.Items.Clear()
        CalendarList1.DeleteAll()

        Application.DoEvents()


        If TabControl2.SelectedIndex = 0 Then
            ' Viewing one's own messages returns every type-4 row the employee sent or received;
            ' viewing another user limits it to the rows exchanged between the two.
            If nUserID = gEmployeeID Then
                If fromTimmer = False Then
                    SelQuery("SELECT * FROM tcalitem WHERE (emp_id='" + JStrL(gEmployeeID) + "' OR user_id='" + JStrL(gEmployeeID) + "') AND type='4' ORDER BY date", 0, 0, True)
                Else
                    SelQueryT("SELECT * FROM tcalitem WHERE (emp_id='" + JStrL(gEmployeeID) + "' OR user_id='" + JStrL(gEmployeeID) + "') AND type='4' ORDER BY date", 0, 0)
                End If
            Else
                If fromTimmer = False Then
                    SelQuery("SELECT * FROM tcalitem WHERE ((emp_id='" + JStrL(gEmployeeID) + "' AND user_id='" + JStrL(CLng(nUserID)) + "') OR (emp_id='" + JStrL(CLng(nUserID)) + "' AND user_id='" + JStrL(gEmployeeID) + "')) AND type='4' ORDER BY date", 0, 0, True)
                Else
                    SelQueryT("SELECT * FROM tcalitem WHERE ((emp_id='" + JStrL(gEmployeeID) + "' AND user_id='" + JStrL(CLng(nUserID)) + "') OR (emp_id='" + JStrL(CLng(nUserID)) + "' AND user_id='" + JStrL(gEmployeeID) + "')) AND type='4' ORDER BY date", 0, 0)
                End If
            End If
        Else
            If fromTimmer = False Then
                ' Other tabs take every non-message item where nCalendarID is the owner, appears
                ' in user_share, or is the location or group ID.
                SelQuery("SELECT * FROM tcalitem WHERE ((user_id='" + JStrL(Me.nCalendarID) + "') OR user_share LIKE '%[" + JStrL(Me.nCalendarID) + "]%'  OR location_id='" + JStrL(Me.nCalendarID) + "' OR group_id='" + JStrL(Me.nCalendarID) + "')  AND type<>'4' ", 0, 0, True)
            Else
                SelQueryT("SELECT * FROM tcalitem WHERE (user_share LIKE '%[" + JStrL(Me.nCalendarID) + "]%' OR user_id='" + JStrL(Me.nCalendarID) + "' OR location_id='" + JStrL(Me.nCalendarID) + "' OR group_id='" + JStrL(Me.nCalendarID) + "') AND type<>'4'", 0, 0)
            End If
        End If
        ' nAddingToGrid stays set until the grid has been sorted at the end.
        nAddingToGrid = True
        Do While CBool(slsGetRow(0))
            Dim myitemID As Long
            Dim newitem As ItemInfo
            Dim myTempColor As String
            newitem = New ItemInfo
            myitemID = Val(InputGet("user_id", 0, False, 0))
            newitem.UserShare = InputGet("user_share", 0, False, 0)
            newitem.UserID = Val(InputGet("user_id", 0, False, 0))
            newitem.ClientID = Val(InputGet("client_id", 0, False, 0))
            newitem.GroupID = Val(InputGet("group_id", 0, False, 0))
            newitem.LocationID = Val(InputGet("location_id", 0, False, 0))
            newitem.Repeat = Val(InputGet("rep", 0, False, 0))
            newitem.Changed = False
            newitem.nStartTime = InputGet("starttime", 0, False, 0)
            newitem.nEndTime = InputGet("endtime", 0, False, 0)
            newitem.IsDate = 0
            newitem.CalendarType = Val(InputGet("type", 0, False, 0))
            ' FindItemSettings fills privacy and read-only for this type and calendar before
            ' privacy decides whether the body text is read.
            FindItemSettings(newitem.CalendarType, nCalendarID, newitem.nPrivacy, newitem.nReadOnly)
            newitem.EmpID = Val(InputGet("emp_id", 0, False, 0))
            ' Text is read only when privacy is 2 or the employee created or owns the item;
            ' otherwise it stays blank in the grid and calendar.
            If newitem.nPrivacy = 2 Or newitem.EmpID = gEmployeeID Or newitem.UserID = gEmployeeID Then
                newitem.Text = InputGet("text", 1, False, 0)
            Else
                newitem.Text = ""
            End If
            newitem.Subject = InputGet("subject", 1, False, 0)
            newitem.ID = InputGet("id", 0, False, 0)
            myTempColor = InputGet("color", 1, False, 0)
            newitem.MainColor = RGBfromString(myTempColor)
            newitem.Read = Val(InputGet("read", 0, False, 0))
            ' Type 0 takes the owner's colour, 1 the group's and 2 the location's; a type-0 item
            ' with no owner, or any other type, keeps the default.
            If newitem.UserID <> 0 And newitem.CalendarType = 0 Then
                newitem.CalendarTypeColor = GetUserColor(newitem.UserID)
            ElseIf newitem.CalendarType = 1 Then
                newitem.CalendarTypeColor = GetGroupColor(newitem.GroupID)
            ElseIf newitem.CalendarType = 2 Then
                newitem.CalendarTypeColor = GetLocationColor(newitem.LocationID)
            End If

            ' A date that fails to parse raises an error that On Error Resume Next skips, leaving
            ' CreateDateTime unset.
            newitem.CreateDateTime = DateTime.Parse(InputGet("date", 0, False, 0))


            ' Rows with an ID already in lst are dropped, so the first row read for an ID wins.
            Dim newAdd As Boolean = False
            For Each l As ItemInfo In lst
                If l.ID = newitem.ID Then
                    newAdd = True
                    Exit For
                End If
            Next

            If newAdd = False Then
                lst.Add(newitem)
            End If
        Loop

        For i As Integer = 0 To lst.Count - 1
            ' Start and end are only taken when both text values are present, and IsDate marks the
            ' items that got them.
            If Len(lst(i).nStartTime) > 0 And Len(lst(i).nEndTime) > 0 Then
                lst(i).StartTime = lst(i).nStartTime
                lst(i).EndTime = lst(i).nEndTime
                lst(i).IsDate = 1
            End If
            ' Every item, messages included, gets a grid row; rows are inserted at the top, so
            ' SortGridView at the end restores the order.
            AddItemToList(lst(i), False)
            Dim newcal As New System.Windows.Forms.Calendar.CalendarItem(Calendar1, lst(i).StartTime, lst(i).EndTime, lst(i).Text)
            newcal.ApplyColor(Color.FromArgb(255, 255, 255, 255))
            newcal.BackgroundColor = lst(i).MainColor
            newcal.Tag = lst(i).ID
            newcal.CalendarType = lst(i).CalendarType
            newcal.CalendarTypeColor = lst(i).CalendarTypeColor
            newcal.ReadOnly = lst(i).nReadOnly
            newcal.Privacy = lst(i).nPrivacy
            newcal.ClientID = lst(i).ClientID
            newcal.Subject = lst(i).Subject
            newcal.Repeat = lst(i).Repeat

            ' Types below 4 go to the calendar together with their repeats; type 4 and above go to
            ' the message list.
            If lst(i).CalendarType < 4 Then
                _items.Add(newcal)
                CreateRepeats(i, newcal)
            Else
                Dim mMsg As Integer
                mMsg = 0
                ' mMsg counts whether the item runs either way between nUserID and the employee;
                ' it is shown when either direction matches or when the employee is viewing their
                ' own list.
                If lst(i).UserID = nUserID And lst(i).EmpID = gEmployeeID Then mMsg = 1
                If lst(i).UserID = gEmployeeID And lst(i).EmpID = nUserID Then mMsg = mMsg + 1
                If nUserID = gEmployeeID Or mMsg >= 1 Then
                    Loading = True
                    CalendarList1.AddMessage(UpdateListItem(newcal, lst(i).UserID, -1, -1), lst(i).Read, lst(i).EmpID, lst(i).IsDate)
                    Loading = False
                End If
            End If

        Next
        Calendar1.UpdateRedraw()

        Loading = False
        SortGridView()
        nAddingToGrid = False

    End Sub
    ''' <summary>
    ''' Parses both strings in the invariant "yyyy-MM-dd HH:mm:ss" form and sets IsDate. If either
    ''' is empty nothing changes, and a string that does not parse leaves its field as before.
    ''' </summary>
    Sub AssignDate(ByVal tmp1 As String, ByVal tmp2 As String, ByRef newitem As ItemInfo)
        On Error Resume Next
        If Len(tmp1) > 0 And Len(tmp2) > 0 Then
            newitem.StartTime = DateTime.ParseExact(tmp1, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            newitem.EndTime = DateTime.ParseExact(tmp2, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            newitem.IsDate = 1
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds an ItemInfo from a calendar entry for the grid; user, group and location IDs are
    ''' passed in because the entries built in this class don't hold them.
    ''' </summary>
    Function toItemInfo(ByVal calItem As System.Windows.Forms.Calendar.CalendarItem, ByVal UserID As Long, ByVal GroupID As Long, ByVal LocationID As Long) As ItemInfo
        On Error Resume Next
        toItemInfo = New ItemInfo()
        toItemInfo.IsClone = calItem.IsClone
        toItemInfo.Repeat = calItem.Repeat
        toItemInfo.MainColor = calItem.BackgroundColor
        toItemInfo.ID = calItem.Tag
        toItemInfo.CalendarType = calItem.CalendarType
        toItemInfo.CalendarTypeColor = calItem.CalendarTypeColor
        toItemInfo.nReadOnly = calItem.ReadOnly
        toItemInfo.nPrivacy = calItem.Privacy
        toItemInfo.ClientID = calItem.ClientID
        toItemInfo.Subject = calItem.Subject

        toItemInfo.StartTime = calItem.StartDate
        toItemInfo.EndTime = calItem.EndDate
        toItemInfo.Subject = calItem.Subject
        toItemInfo.Text = calItem.Text
        toItemInfo.ClientID = calItem.ClientID
        toItemInfo.UserID = UserID
        toItemInfo.GroupID = GroupID
        toItemInfo.LocationID = LocationID
    End Function
    ''' <summary>
    ''' Adds clones of lst(i) to _items and, when the grid is visible, to the grid. Repeat 1 makes
    ''' 31 daily copies, 2 makes 26 weekly, 3 makes 26 fortnightly, 4 makes 12 monthly and 5 makes 5
    ''' yearly. Any other value makes none, since finish stays 0.
    ''' </summary>
    Sub CreateRepeats(ByVal i As Integer, ByVal calsource As System.Windows.Forms.Calendar.CalendarItem)
        On Error Resume Next
        If lst(i).Repeat = 0 Then Exit Sub
        Dim finish As Integer = 0
        Dim newcal As System.Windows.Forms.Calendar.CalendarItem
        If lst(i).Repeat = 1 Then 'Next Day
            finish = 31
        ElseIf lst(i).Repeat = 2 Then 'Next Week
            finish = 26
        ElseIf lst(i).Repeat = 3 Then 'Every 2 Weeks
            finish = 26
        ElseIf lst(i).Repeat = 4 Then 'Each Month
            finish = 12
        ElseIf lst(i).Repeat = 5 Then 'Each Year
            finish = 5
        End If
        Dim fromDate As Date = calsource.StartDate
        Dim tmpDate As Date = calsource.EndDate
        ' Daily, weekly, fortnightly and yearly copies step from the previous copy, so a weekly
        ' item yields copies 7 to 182 days after the source. A yearly item on Feb 29 moves to Feb
        ' 28 and stays there.
        For j As Integer = 1 To finish
            If lst(i).Repeat = 1 Then 'Next Day
                fromDate = DateAdd(DateInterval.Day, 1, fromDate)
                tmpDate = DateAdd(DateInterval.Day, 1, tmpDate)
            ElseIf lst(i).Repeat = 2 Then 'Next Week
                fromDate = DateAdd(DateInterval.Day, 7, fromDate)
                tmpDate = DateAdd(DateInterval.Day, 7, tmpDate)
            ElseIf lst(i).Repeat = 3 Then 'Every 2 Weeks
                fromDate = DateAdd(DateInterval.Day, 14, fromDate)
                tmpDate = DateAdd(DateInterval.Day, 14, tmpDate)
            ElseIf lst(i).Repeat = 4 Then 'Each Month
                ' DateAdd clamps to the last day of a shorter month, and each copy is built from
                ' the source, so a series that starts on Jan 31 runs Feb 28, Mar 31, Apr 30
                ' and keeps its original day wherever the month allows.
                fromDate = DateAdd(DateInterval.Month, j, calsource.StartDate)
                tmpDate = DateAdd(DateInterval.Month, j, calsource.EndDate)
            Else 'Each Year
                fromDate = DateAdd(DateInterval.Year, 1, fromDate)
                tmpDate = DateAdd(DateInterval.Year, 1, tmpDate)
            End If
            newcal = New System.Windows.Forms.Calendar.CalendarItem(Calendar1, fromDate, tmpDate, lst(i).Text)
            ' IsClone marks generated copies, and Tag keeps the source ID, so every copy maps to
            ' the one database row.
            newcal.IsClone = 1
            newcal.Repeat = calsource.Repeat
            newcal.BackgroundColor = lst(i).MainColor
            newcal.Tag = lst(i).ID
            newcal.CalendarType = lst(i).CalendarType
            newcal.CalendarTypeColor = lst(i).CalendarTypeColor
            newcal.ReadOnly = lst(i).nReadOnly
            newcal.Privacy = lst(i).nPrivacy
            newcal.ClientID = lst(i).ClientID
            newcal.Subject = lst(i).Subject
            _items.Add(newcal)
            If DataGridView1.Visible = True Then
                AddItemToList(toItemInfo(newcal, lst(i).UserID, lst(i).GroupID, lst(i).LocationID), False)
            End If
        Next j

    End Sub

    ''' <summary>
    ''' Copies the editable fields of a calendar entry back into an existing ItemInfo; user, group,
    ''' location and type are left as they were. ContactDetails is copied here but not by
    ''' toItemInfo.
    ''' </summary>
    Public Sub CopyDetailFromCalendar(ByRef item As ItemInfo, ByVal Cal As System.Windows.Forms.Calendar.CalendarItem)
        On Error Resume Next
        item.Repeat = Cal.Repeat
        item.IsClone = Cal.IsClone
        item.StartTime = Cal.StartDate
        item.EndTime = Cal.EndDate
        item.Text = Cal.Text
        item.Subject = Cal.Subject
        item.ID = Cal.Tag
        item.MainColor = Cal.BackgroundColor
        item.ClientID = Cal.ClientID
        item.ContactDetails = Cal.ContactDetails
    End Sub
    ''' <summary>
    ''' Marks item ID read and sets changed to 3, but only where the employee is the recipient of
    ''' someone else's item whose changed value is 2. gNewCalendarItem is cleared even if no row
    ''' matched.
    ''' </summary>
    Private Sub UpdateReadItem(Optional ByVal ID As Long = -1)
        On Error Resume Next
        ExeQuery("UPDATE tcalitem SET changed='3',read='1' WHERE (user_id<>emp_id AND user_id='" + JStrL(gEmployeeID) + "' AND changed='2') AND id='" + JStrL(ID) + "'", 0)
        gNewCalendarItem = False
    End Sub

End Class

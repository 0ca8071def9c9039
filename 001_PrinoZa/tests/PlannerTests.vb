' The Planner saves an appointment typed into its form, and shows it again on its day once
' the Planner is opened anew and reads its items back from the database; messages to other users,
' and the rights on a calendar.
Imports System.Reflection

Public Class PlannerTests

    <Fact>
    Sub AppointmentSavedInPlannerIsOnItsDayAfterReload()
        NewDatabaseLoggedIn()
        Dim day As Date = Date.Today.AddDays(2)
        Dim f As frmCalendar = Forms.frmCalendar
        f.Show()
        f.StartDate.Value = day
        f.StartTime.Value = day.AddHours(9)
        f.cmbSubject.Text = "Dentist"
        f.RTMessage.Text = "Check-up"
        f.btnSave.PerformClick()

        ' Hiding and showing the Planner clears it and loads its items from the database again.
        f.Hide()
        f.Show()
        f.Calendar1.SetViewRange(day, day)
        Dim item = f.Calendar1.Items.Single()
        Assert.Equal("Dentist", item.Subject)
        Assert.Equal("Check-up", item.Text)
        Assert.Equal(day.AddHours(9), item.StartDate)
        f.Hide()
    End Sub

    ''' <summary>A second user, made in frmEmployee with the preset access level "Full access".</summary>
    Private Sub AddUser(First As String, UserName As String, Password As String)
        gEmployeeMode = 1
        Dim f As New frmEmployee
        f.Show()
        f.txtFirstName.Text = First
        f.txtLastName.Text = "Test"
        f.txtUsername.Text = UserName
        f.txtPassword.Text = Password
        f.txtCPassword.Text = Password
        f.cmbAccessLevel.Text = "Full access"
        f.cmbCreate.PerformClick()
        f.Dispose()
    End Sub

    <Fact>
    Sub MessageFlagsItsReceiverUntilTheMessagesAreOpened()
        NewDatabaseLoggedIn()
        AddUser("Bob", "bob", "bobpass1")
        Dim f As frmCalendar = Forms.frmCalendar
        f.Show()
        f.TabControl2.SelectedIndex = 0 ' Messages
        f.lvUsers.Items.Cast(Of ListViewItem).Single(Function(u) u.SubItems(1).Text.StartsWith("B.")).Selected = True
        f.cmbSubject.Text = "Lunch"
        f.RTMessage.Text = "At noon"
        f.btnSave.PerformClick()
        f.Hide()
        Assert.False(DoCheckMessage())

        Assert.Equal(1, CInt(CheckLogin("bob", "bobpass1")))
        Assert.True(DoCheckMessage())
        ' What frmMain.lblNewMessages_Click and ShowCalendar do (but for the MDI parent): the Planner
        ' opens on the user's messages, here with its Messages tab in front as when it is new.
        f.SelectedID = -1
        f.SkipUserIndexChange = True
        f.Show()
        Dim Message = f.CalendarList1.pnlMain.Controls.OfType(Of CalendarListItem).Single()
        Assert.Equal("A.Admin (New)", Message.lblFrom.Text)
        Assert.Equal("Lunch", Message.lblSubject.Text)
        Assert.False(DoCheckMessage())
        f.Hide()
    End Sub

    ''' <summary>The administrator's meeting for tomorrow, saved in the Planner; returns its id.</summary>
    Private Function MeetingTomorrow(f As frmCalendar) As Long
        f.Show()
        f.StartDate.Value = Date.Today.AddDays(1)
        f.cmbSubject.Text = "Meeting"
        f.btnSave.PerformClick()
        f.Hide()
        SelQuery("SELECT * FROM tcalitem")
        Assert.True(CBool(slsGetRow()))
        MeetingTomorrow = Val(InputGet("id"))
        InputCloseSelect()
    End Function

    ''' <summary>Clicks Move while a timer hands each open form to Answer, which ends the modal ones.</summary>
    Private Sub ClickMove(f As frmCalendar, Answer As Action(Of Form))
        Dim Ticks As New Timer With {.Interval = 200}
        AddHandler Ticks.Tick, Sub() Application.OpenForms.Cast(Of Form).ToList().ForEach(Answer)
        Ticks.Start()
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.lblMove, {EventArgs.Empty})
        Ticks.Dispose()
    End Sub

    <Fact>
    Sub OwnerMovesHisItemToAnotherUsersCalendar()
        NewDatabaseLoggedIn()
        AddUser("Bob", "bob", "bobpass1")
        Dim f As frmCalendar = Forms.frmCalendar
        Dim ID As Long = MeetingTomorrow(f)
        f.Show()
        f.SelectItem(ID)
        Dim Bob As Long = 0
        ClickMove(f, Sub(Box)
                         If Not TypeOf Box Is frmCalendarMove Then Exit Sub
                         Dim Row = DirectCast(Box, frmCalendarMove).lvCal.Items.Cast(Of ListViewItem).FirstOrDefault(Function(r) r.SubItems(1).Text.StartsWith("B."))
                         If Row Is Nothing Then Box.DialogResult = DialogResult.Cancel : Exit Sub
                         Bob = Val(Row.Tag)
                         Row.Focused = True
                         Row.Selected = True
                     End Sub)
        f.Hide()
        Assert.Equal(1, GetTotal("tcalitem WHERE id='" & ID & "' AND user_id='" & Bob & "' AND type='0'"))
    End Sub

    <Fact>
    Sub UserWithoutRightsOnACalendarCannotMoveItsItem()
        NewDatabaseLoggedIn()
        AddUser("Bob", "bob", "bobpass1")
        Dim Admin As Long = gEmployeeID
        Dim f As frmCalendar = Forms.frmCalendar
        Dim ID As Long = MeetingTomorrow(f)

        ' The administrator's calendar has only his own id in its permread and permwrite.
        Assert.Equal(1, CInt(CheckLogin("bob", "bobpass1")))
        f.Show()
        f.SelectItem(ID)
        ' Move says "Read Only" in a message box; with rights it would open frmCalendarMove. Both are answered.
        Dim Said As String = ""
        ClickMove(f, Sub(Box)
                         Dim Text = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                         If Text IsNot Nothing Then Said &= Text.GetValue(Box)
                         If Text IsNot Nothing Or TypeOf Box Is frmCalendarMove Then Box.DialogResult = DialogResult.Cancel
                     End Sub)
        f.Hide()
        Assert.Equal("Read Only", Said)
        Assert.Equal(1, GetTotal("tcalitem WHERE id='" & ID & "' AND user_id='" & Admin & "'"))
    End Sub

    <Fact>
    Sub ListItemIsAddedAndEditedWithoutTouchingTheSelectedAppointment()
        NewDatabaseLoggedIn()
        Dim f As frmCalendar = Forms.frmCalendar
        Dim ID As Long = MeetingTomorrow(f)
        f.Show()
        f.SelectItem(ID)
        f.TabControl2.SelectedIndex = 2 ' List
        Dim Name As New Timer With {.Interval = 200}
        AddHandler Name.Tick, Sub()
                                  If Not Forms.frmNameDescription.Visible Then Exit Sub
                                  Forms.frmNameDescription.txtName.Text = "Waiting list"
                                  Forms.frmNameDescription.btnOK.PerformClick()
                              End Sub
        Name.Start()
        f.btnCreateCalendar.PerformClick()
        Name.Dispose()
        f.lvList.Items(0).Selected = True
        f.cmbSubject.Text = "Call"
        f.btnSave.PerformClick()
        f.lvListCalendar.Items(0).Selected = True
        f.cmbSubject.Text = "Called"
        f.btnSave.PerformClick()
        f.Hide()
        Assert.Equal(1, GetTotal("tcalitem WHERE id='" & ID & "' AND type='0'"))
        Assert.Equal(1, GetTotal("tcalitem WHERE type='3'"))
        SelQuery("SELECT * FROM tcalitem WHERE type='3'")
        slsGetRow()
        Assert.Equal("Called", InputGet("subject", 1))
        InputCloseSelect()
    End Sub

    ''' <summary>Clicks Create while a timer names the new list and closes its dialog, with OK or without.</summary>
    Private Sub CreateList(f As frmCalendar, Name As String, OK As Boolean)
        Dim Answer As New Timer With {.Interval = 200}
        AddHandler Answer.Tick, Sub()
                                    If Not Forms.frmNameDescription.Visible Then Exit Sub
                                    Forms.frmNameDescription.txtName.Text = Name
                                    If OK Then Forms.frmNameDescription.btnOK.PerformClick() Else Forms.frmNameDescription.Close()
                                End Sub
        Answer.Start()
        f.btnCreateCalendar.PerformClick()
        Answer.Dispose()
    End Sub

    <Fact>
    Sub ListIsMadeOnlyWhenItsNameIsGivenWithOK()
        NewDatabaseLoggedIn()
        Dim f As frmCalendar = Forms.frmCalendar
        f.Show()
        f.TabControl2.SelectedIndex = 2 ' List
        CreateList(f, "Closed list", False)
        Assert.Equal(0, GetTotal("tcalendar WHERE name='" & InputEncrypt("Closed list", 2, False) & "'"))
        CreateList(f, "Waiting list", True)
        f.Hide()
        Assert.Equal(1, GetTotal("tcalendar WHERE name='" & InputEncrypt("Waiting list", 2, False) & "'"))
    End Sub

End Class

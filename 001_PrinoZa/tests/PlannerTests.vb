' Job 14: the Planner saves an appointment typed into its form, and shows it again on its day once
' the Planner is opened anew and reads its items back from the database.
Public Class PlannerTests

    <Fact>
    Sub AppointmentSavedInPlannerIsOnItsDayAfterReload()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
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

End Class

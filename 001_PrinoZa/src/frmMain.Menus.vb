' Main-window handlers for menus, buttons and timers, sharing state through g-prefixed globals
' such as gEmployeeID, gEditMode, gInTimer and gViewedMessages. Most report menu handlers follow
' one order. They gate on AllowGlobalReport, call ResetReport and HideAllWindows, set public
' fields on a shared form and show it modally. They check gEmployeeID again after each dialog
' returns. CheckUserAndBackup and CheckCalendar both read through result slot 0 and close it with
' InputCloseSelect(0) before returning. TimerKeyboard polls Ctrl+letter keys and routes them to
' form switching, shortcuts, the calendar or search.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has no Handles clause; btnSearch.Click is handled by btnSearch_Click_1 further down, which
    ''' calls ClickSearch instead.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With On Error Resume Next, a runtime error in the call is skipped and the handler ends
        ' normally.
        On Error Resume Next
        ShowSearchForm(1, "tclientdetails", 0, 0)
    End Sub

    ''' <summary>
    ''' Gate for the report menu handlers: True only when AccessLevelCheck passes for code "A008".
    ''' It has no As clause, so it returns Object, and callers compare the result with = False.
    ''' </summary>
    Public Function AllowGlobalReport()
        On Error Resume Next
        If AccessLevelCheck("A008", True) = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same action as btnGeneralRecords_Click_1, so the label and the button open general records
    ''' alike.
    ''' </summary>
    Private Sub lblGeneralRecords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGeneralRecords.Click
        On Error Resume Next
        GeneralRecords()
    End Sub

    ''' <summary>
    ''' The services report lets the user pick a service first. The report opens only if the picker
    ''' was not cancelled, an employee is still logged in, and a non-empty service name came back.
    ''' </summary>
    Private Sub ServicesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServicesToolStripMenuItem1.Click
        On Error Resume Next

        If AllowGlobalReport() = False Then Exit Sub
        ResetReport()

        'Case Client
        gEditMode = 0
        HideAllWindows()
        ' Cleared before the picker opens, so a name left from an earlier pick cannot open the
        ' report when the picker returns without one.
        frmServiceForms.ServiceName = ""
        frmServiceForms.SelectOnly = True
        frmServiceForms.AllServices = 1
        frmServiceForms.ShowDialog(Me)
        If frmServiceForms.Cancel Then Exit Sub
        ' Checked after the modal picker returns, so no report opens when gEmployeeID is 0 at that
        ' point.
        If gEmployeeID <> 0 Then
            frmReports.ClientReportType = 1
            If Len(frmServiceForms.ServiceName) > 0 Then
                frmReports.Service = frmServiceForms.ServiceName
                frmReports.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The client report skips the picker: Service is set straight to "tclientdetails", and
    ''' frmNote.ReportType is set to 1 before frmReports opens.
    ''' </summary>
    Private Sub ClientToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientToolStripMenuItem.Click
        On Error Resume Next
        If AllowGlobalReport() = False Then Exit Sub
        ResetReport()

        gEditMode = 0
        frmNote.ReportType = 1
        HideAllWindows()

        frmReports.ClientReportType = 1
        frmReports.Service = "tclientdetails"
        frmReports.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Only resets gEditMode; no window is shown.
    ''' </summary>
    Private Sub ResourcesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResourcesToolStripMenuItem1.Click
        gEditMode = 0
    End Sub

    ''' <summary>
    ''' Opens the log viewer without the AllowGlobalReport check that the other report items use.
    ''' </summary>
    Private Sub LogToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogToolStripMenuItem1.Click
        On Error Resume Next
        ResetReport()
        HideAllWindows()
        gEditMode = 0
        frmLog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, and shows frmReportGenSettings without setting its ServiceName first.
    ''' </summary>
    Private Sub TestQueryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        frmReportGenSettings.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Public entry to the resource editor, gated on access code "A009" and opened through
    ''' ShowCustomForm with the form name "Resources".
    ''' </summary>
    Public Sub ShowResourceEdit()
        On Error Resume Next

        If AccessLevelCheck("A009", True) = False Then Exit Sub
        gEditMode = 0
        HideAllWindows()

        ShowCustomForm(3, "Resources", 1)
    End Sub

    Private Sub EditToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem1.Click
        ShowResourceEdit()
    End Sub

    ''' <summary>
    ''' Uses the same "A009" check as ShowResourceEdit but shows frmSelectResource, and leaves
    ''' gEditMode unchanged.
    ''' </summary>
    Private Sub AdjustmentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustmentsToolStripMenuItem.Click
        On Error Resume Next
        If AccessLevelCheck("A009", True) = False Then Exit Sub
        HideAllWindows()

        frmSelectResource.ShowDialog(Me)
    End Sub

    Private Sub ReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Callers set frmCalendar.SelectedID first: 0 from the calendar button, label and Ctrl+P, and
    ''' -1 from the new-messages label. There is no On Error here, so errors reach the callers, each
    ''' of which uses On Error Resume Next.
    ''' </summary>
    Public Sub ShowCalendar()
        If AccessLevelCheck("A003", True) = False Then Exit Sub
        CheckCalendar()
        CheckMessage()
        ' A calendar that is already visible is closed first, then shown again as an MDI child of
        ' this window.
        If frmCalendar.Visible Then frmCalendar.Close()
        frmCalendar.MdiParent = Me
        frmCalendar.SkipUserIndexChange = True
        frmCalendar.Show()
        frmCalendar.BringToFront()

        UpdateWindows()
    End Sub

    Private Sub lblCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCalendar.Click
        On Error Resume Next

        frmCalendar.SelectedID = 0
        ShowCalendar()

    End Sub

    Private Sub TimerLog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnGeneralRecords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Ends the login if another session holds it. The temployee row is read, and in desktop mode
    ''' (gWebMode 0) a logout follows when the session differs from gSessionID and access is at most
    ''' 480 minutes old. For example, access at 09:00 and now 16:30 gives 450, which forces logout,
    ''' but at 17:01 it gives 481, which does not.
    ''' </summary>
    Public Sub CheckUserAndBackup()
        Dim aEmployeeID As Long

        SelQueryT("SELECT * FROM temployee WHERE id='" + JStrL(gEmployeeID) + "'", 0, 0)
        While slsGetRow(0)
            aEmployeeID = Val(InputGet("id", 0, False, 0))
            Dim s As String = InputGet("access", 0, False, 0)
            If s.Length > 0 Then
                ' DateTime.Parse throws on text it cannot read; with no error handler in this
                ' method, the exception goes to the caller.
                Dim dt As DateTime = DateTime.Parse(s)
                Dim d2 As Long = DateDiff(DateInterval.Minute, dt, System.DateTime.Now)
                If gWebMode = 0 Then
                    If gEmployeeID = aEmployeeID And gSessionID <> Val(InputGet("session", 0, False, 0)) And d2 <= 60 * 8 Then
                        ' Slot 0 is closed before leaving early, just as it is after the loop, so
                        ' neither exit path leaves it open.
                        InputCloseSelect(0)
                        TimerCheckCalendar.Enabled = False
                        TimerMessage.Enabled = False
                        MsgBox("This user is already logged in.")
                        gInTimer = False
                        Logout(True)
                        Exit Sub
                    End If
                End If
            End If
        End While
        InputCloseSelect(0)

        ' Backup runs at most once every 15 minutes and UpdateUserLog at most once every 10
        ' seconds. Each time stamp is set before its call, so a failed call waits for the next
        ' interval.
        If gEmployeeID > 0 And DateDiff(DateInterval.Minute, gPrevBackupTime, System.DateTime.Now) >= 15 Then
            gPrevBackupTime = System.DateTime.Now
            Backup(False)
        End If
        If gEmployeeID > 0 And DateDiff(DateInterval.Second, gPrevUserLogTime, System.DateTime.Now) >= 10 Then
            gPrevUserLogTime = System.DateTime.Now
            UpdateUserLog()
        End If
    End Sub

    ''' <summary>
    ''' Runs at most once per 20 seconds. msec counts milliseconds since 1970-01-01 in local time,
    ''' and the body runs only when it is at least time_before + 20000. For example, with
    ''' time_before at 1,000,000, a call at 1,015,000 returns, while one at 1,020,000 runs and
    ''' stores 1,020,000.
    ''' </summary>
    Public Sub CheckCalendar()
        Dim UserID As Long
        Dim msec As Double
        Dim now As Date

        now = System.DateTime.Now
        msec = (now - New Date(1970, 1, 1)).TotalMilliseconds
        If msec < time_before + 20000 Then
            Exit Sub
        End If
        ' The stamp is stored before the login and busy-flag checks, so a call those checks stop
        ' still starts a new 20-second wait.
        time_before = msec

        If gEmployeeID <= 0 Then Exit Sub
        If gInClient Then Exit Sub
        If gSelQuery Then Exit Sub
        If gExeQuery Then Exit Sub


        ' With the calendar hidden and messages already viewed, there is nothing to refresh; slot
        ' 0 is closed before returning.
        If Not frmCalendar.Visible And gViewedMessages Then
            InputCloseSelect(0)
            Exit Sub
        End If

        ' Counts items changed by the other party: rows where this employee is user_id with code
        ' 1, or emp_id with code 3. When any exist, the calendar reloads and the codes move from 1
        ' to 2 and from 3 to 4, so the same rows are not counted on the next pass.
        If GetTotalT("tcalitem WHERE " +
        " ((user_id<>emp_id AND user_id='" + JStrL(gEmployeeID) + "' AND changed='1')" +
        " OR (user_id<>emp_id AND emp_id='" + JStrL(gEmployeeID) + "' AND changed='3'))", 0, 0) > 0 Then
            frmCalendar.ReloadItems(True)
            ExeQueryT("UPDATE tcalitem SET changed='2' WHERE (user_id<>emp_id AND user_id='" + JStrL(gEmployeeID) + "' AND changed='1')", 0, False)
            'changed 1 - user; 2 - employee; 3 - deleted by user; 4 - deleted by employee
            ExeQueryT("UPDATE tcalitem SET changed='4' WHERE (user_id<>emp_id AND emp_id='" + JStrL(gEmployeeID) + "' AND changed='3')", 0, False)
        End If

        Dim s As String

        ' An employee counts as online if access is later than one minute ago. The comparison is
        ' between "yyyy-MM-dd HH:mm:ss" strings, which sort in time order; at 10:05:30 the cutoff
        ' ends in "10:04:30".
        s = Format(DateAdd(DateInterval.Minute, -1, System.DateTime.Now), "yyyy-MM-dd HH:mm:ss")

        SelQueryT("SELECT * FROM temployee WHERE access>'" + s + "'", 0, 0)
        Dim i2 As Integer
        ' Every user's third column is set to "X" first, then rows whose Tag matches a returned id
        ' get "√". Users the query does not return stay at "X".
        For i2 = 0 To frmCalendar.lvUsers.Items.Count - 1
            frmCalendar.lvUsers.Items(i2).SubItems(2).Text = "X"
        Next
        While slsGetRow(0)
            UserID = Val(InputGet("id", 0, False, 0))
            For i2 = 0 To frmCalendar.lvUsers.Items.Count - 1
                If Val(frmCalendar.lvUsers.Items(i2).Tag) = UserID Then
                    frmCalendar.lvUsers.Items(i2).SubItems(2).Text = "√"
                End If
            Next
        End While

        InputCloseSelect(0)

    End Sub

    ''' <summary>
    ''' After AutoLogout, both timers are turned off and only TimerCheckCalendar is turned back on,
    ''' and only while gEmployeeID is positive. TimerMessage stays off after every tick.
    ''' </summary>
    Private Sub TimerCheckCalendar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheckCalendar.Tick
        On Error Resume Next
        AutoLogout()
        TimerCheckCalendar.Enabled = False
        TimerMessage.Enabled = False
        If gEmployeeID <= 0 Then Exit Sub
        TimerCheckCalendar.Enabled = True
    End Sub

    Private Sub btnCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub lblNewMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNewMessages.Click
        On Error Resume Next

        ' -1 tells the calendar it was opened from the new-messages label rather than with the 0
        ' used by the calendar button.
        frmCalendar.SelectedID = -1
        ShowCalendar()

    End Sub

    ''' <summary>
    ''' Cursor.Current is set on every mouse move, so the hand shows while the pointer is over the
    ''' label.
    ''' </summary>
    Private Sub lblNewMessages_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblNewMessages.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub


    ''' <summary>
    ''' Has no Handles clause; btnCalendar.MouseMove is handled by btnCalendar_MouseMove1.
    ''' </summary>
    Private Sub btnCalendar_MouseMove(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub lblCalendar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCalendar.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Has no Handles clause; btnSearch.MouseMove is handled by btnSearch_MouseMove1.
    ''' </summary>
    Private Sub btnSearch_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub lblSearch_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblSearch.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Has no Handles clause; btnGeneralRecords.MouseMove is handled by
    ''' btnGeneralRecords_MouseMove1.
    ''' </summary>
    Private Sub btnGeneralRecords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub lblGeneralRecords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblGeneralRecords.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub TimerBackup_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Sets up frmNote with report id -880 and the service "Resource Summary", then shows the
    ''' settings dialog under the same name. frmNote opens only if gEmployeeID is nonzero once
    ''' settings close. The case note (-220) and journal (-950) items follow the same steps.
    ''' </summary>
    Private Sub SummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummaryToolStripMenuItem.Click
        On Error Resume Next

        If AllowGlobalReport() = False Then Exit Sub
        ResetReport()

        'Case Case note
        HideAllWindows()

        frmNote.FormType = 1
        frmNote.CaseNoteID = 0
        frmNote.ReportID = -880
        frmNote.Service = "Resource Summary"

        ' The settings dialog takes its service name from frmNote.Service, so the two forms always
        ' agree on which report is being set up.
        frmReportGenSettings.ServiceName = frmNote.Service
        frmReportGenSettings.ShowDialog(Me)
        If gEmployeeID = 0 Then Exit Sub
        frmNote.ShowDialog(Me)
    End Sub

    Private Sub CaseNoteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaseNoteToolStripMenuItem.Click
        On Error Resume Next
        If AllowGlobalReport() = False Then Exit Sub
        ResetReport()
        'Case Case note
        HideAllWindows()
        frmNote.FormType = 1
        frmNote.CaseNoteID = 0
        frmNote.ReportID = -220
        frmNote.Service = "Case Note Summary"

        frmReportGenSettings.ServiceName = frmNote.Service
        frmReportGenSettings.ShowDialog(Me)
        If gEmployeeID = 0 Then Exit Sub
        frmNote.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Has no Handles clause; it only hides the open windows.
    ''' </summary>
    Private Sub ContactLetterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        HideAllWindows()
    End Sub

    Private Sub LedgerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LedgerToolStripMenuItem.Click
        On Error Resume Next

        If AllowGlobalReport() = False Then Exit Sub
        ResetReport()

        'Case Case note
        HideAllWindows()
        frmNote.FormType = 1
        frmNote.CaseNoteID = 0
        frmNote.ReportID = -950
        frmNote.Service = "Resource Journal"

        frmReportGenSettings.ServiceName = frmNote.Service
        frmReportGenSettings.ShowDialog(Me)
        If gEmployeeID = 0 Then Exit Sub
        frmNote.ShowDialog(Me)
    End Sub




    ''' <summary>
    ''' The button wired to btnSearch.Click; Ctrl+S in TimerKeyboard runs the same ClickSearch.
    ''' </summary>
    Private Sub btnSearch_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        On Error Resume Next

        ClickSearch()
    End Sub

    Private Sub btnCalendar_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalendar.Click
        On Error Resume Next

        frmCalendar.SelectedID = 0
        ShowCalendar()
    End Sub

    Private Sub btnGeneralRecords_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneralRecords.Click
        On Error Resume Next

        GeneralRecords()
    End Sub

    Private Sub ServicesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServicesToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Logout(False) runs before Close, so the session ends before the main window closes. The
    ''' timer is turned back on before Close is called.
    ''' </summary>
    Private Sub tmExt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmExt.Tick
        On Error Resume Next

        If tmExt.Enabled Then
            tmExt.Enabled = False
            Logout(False)
        End If
        tmExt.Enabled = True
        Close()


    End Sub

    Private Sub HelpToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem1.Click
        On Error Resume Next

        ' The Help menu item and btnHelp open the same page.
        LaunchHelp("h_overview.html", "")
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        On Error Resume Next

        LaunchHelp("h_overview.html", "")
    End Sub

    Private Sub TutorialsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TutorialsToolStripMenuItem.Click
        On Error Resume Next

        LaunchHelp("tutorials.html", "")
    End Sub

    ''' <summary>
    ''' Shows or hides the browser and btnDEXData together. When shown, the browser fills its
    ''' container and goes to Path exactly as given.
    ''' </summary>
    Public Sub WebBrowserImport(ShowDSSReport As Boolean, Path As String)
        If ShowDSSReport Then
            btnDEXData.Visible = True
            WebBrowser1.Visible = True
            WebBrowser1.Dock = DockStyle.Fill
            WebBrowser1.Navigate(Path)

        Else
            WebBrowser1.Visible = False
            btnDEXData.Visible = False
        End If


    End Sub

    Sub ImportClientsFromDex()

    End Sub

    Private Sub lstTimeTest_KeyDown(sender As Object, e As KeyEventArgs) Handles lstTimeTest.KeyDown


    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTimeTest.SelectedIndexChanged
    End Sub

    Private Sub btnCalendar_KeyDown(sender As Object, e As KeyEventArgs) Handles btnCalendar.KeyDown

    End Sub

    Private Sub btnCalendar_MouseMove1(sender As Object, e As MouseEventArgs) Handles btnCalendar.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub btnSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSearch.KeyDown

    End Sub

    Private Sub btnSearch_MouseMove1(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub btnGeneralRecords_KeyDown(sender As Object, e As KeyEventArgs) Handles btnGeneralRecords.KeyDown

    End Sub

    Private Sub btnGeneralRecords_MouseMove1(sender As Object, e As MouseEventArgs) Handles btnGeneralRecords.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub


    Private Sub MenuStrip1_KeyDown(sender As Object, e As KeyEventArgs) Handles MenuStrip1.KeyDown


    End Sub

    ''' <summary>
    ''' Reads the key state on each tick with GetAsyncKeyState, regardless of which control has
    ''' focus. Letters are tested from A to Z, so only the first held letter counts. With gOpenForm
    ''' set, the letter picks a form code to switch to; otherwise it runs a shortcut.
    ''' </summary>
    Private Sub TimerKeyboard_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerKeyboard.Tick
        On Error Resume Next

        ' When gOpenForm is set but Ctrl is up or frmClient is hidden, nothing happens, because
        ' the shortcut branch is not reached.
        If gOpenForm.Length > 0 Then
            If GetAsyncKeyState(Keys.ControlKey) And frmClient.Visible Then
                ' Cleared on every pass, so G, P and S, whose branches are empty, leave it empty
                ' and SwitchForms is not called.
                gLaunchServiceName = ""
                If GetAsyncKeyState(Keys.A) Then
                    gLaunchServiceName = GetKeyFormIDcode("A")
                ElseIf GetAsyncKeyState(Keys.B) Then
                    gLaunchServiceName = GetKeyFormIDcode("B")
                ElseIf GetAsyncKeyState(Keys.C) Then
                    gLaunchServiceName = GetKeyFormIDcode("C")
                ElseIf GetAsyncKeyState(Keys.D) Then
                    gLaunchServiceName = GetKeyFormIDcode("D")
                ElseIf GetAsyncKeyState(Keys.E) Then
                    gLaunchServiceName = GetKeyFormIDcode("E")
                ElseIf GetAsyncKeyState(Keys.F) Then
                    gLaunchServiceName = GetKeyFormIDcode("F")
                ElseIf GetAsyncKeyState(Keys.G) Then
                ElseIf GetAsyncKeyState(Keys.H) Then
                    gLaunchServiceName = GetKeyFormIDcode("H")
                ElseIf GetAsyncKeyState(Keys.I) Then
                    gLaunchServiceName = GetKeyFormIDcode("I")
                ElseIf GetAsyncKeyState(Keys.J) Then
                    gLaunchServiceName = GetKeyFormIDcode("J")
                ElseIf GetAsyncKeyState(Keys.K) Then
                    gLaunchServiceName = GetKeyFormIDcode("K")
                ElseIf GetAsyncKeyState(Keys.L) Then
                    gLaunchServiceName = GetKeyFormIDcode("L")
                ElseIf GetAsyncKeyState(Keys.M) Then
                    gLaunchServiceName = GetKeyFormIDcode("M")
                ElseIf GetAsyncKeyState(Keys.N) Then
                    gLaunchServiceName = GetKeyFormIDcode("N")
                ElseIf GetAsyncKeyState(Keys.O) Then
                    gLaunchServiceName = GetKeyFormIDcode("O")
                ElseIf GetAsyncKeyState(Keys.P) Then
                ElseIf GetAsyncKeyState(Keys.Q) Then
                    gLaunchServiceName = GetKeyFormIDcode("Q")
                ElseIf GetAsyncKeyState(Keys.R) Then
                    gLaunchServiceName = GetKeyFormIDcode("R")
                ElseIf GetAsyncKeyState(Keys.S) Then
                ElseIf GetAsyncKeyState(Keys.T) Then
                    gLaunchServiceName = GetKeyFormIDcode("T")
                ElseIf GetAsyncKeyState(Keys.U) Then
                    gLaunchServiceName = GetKeyFormIDcode("U")
                ElseIf GetAsyncKeyState(Keys.V) Then
                    gLaunchServiceName = GetKeyFormIDcode("V")
                ElseIf GetAsyncKeyState(Keys.W) Then
                    gLaunchServiceName = GetKeyFormIDcode("W")
                ElseIf GetAsyncKeyState(Keys.X) Then
                    gLaunchServiceName = GetKeyFormIDcode("X")
                ElseIf GetAsyncKeyState(Keys.Y) Then
                    gLaunchServiceName = GetKeyFormIDcode("Y")
                ElseIf GetAsyncKeyState(Keys.Z) Then
                    gLaunchServiceName = GetKeyFormIDcode("Z")
                End If
                ' SwitchForms runs only when GetKeyFormIDcode returned a non-empty code for the
                ' letter.
                If gLaunchServiceName.Length > 0 Then
                    frmCustomForm.SwitchForms()
                End If
                Exit Sub
            End If
        Else
            ' Most letters go to RunShortcut. Ctrl+G returns with no action, Ctrl+P opens the
            ' calendar with SelectedID 0, and Ctrl+S runs the search.
            If GetAsyncKeyState(Keys.ControlKey) Then
                If GetAsyncKeyState(Keys.A) Then
                    RunShortcut("A")
                ElseIf GetAsyncKeyState(Keys.B) Then
                    RunShortcut("B")
                ElseIf GetAsyncKeyState(Keys.C) Then
                    RunShortcut("C")
                ElseIf GetAsyncKeyState(Keys.D) Then
                    RunShortcut("D")
                ElseIf GetAsyncKeyState(Keys.E) Then
                    RunShortcut("E")
                ElseIf GetAsyncKeyState(Keys.F) Then
                    RunShortcut("F")
                ElseIf GetAsyncKeyState(Keys.G) Then
                    Exit Sub
                ElseIf GetAsyncKeyState(Keys.H) Then
                    RunShortcut("H")
                ElseIf GetAsyncKeyState(Keys.I) Then
                    RunShortcut("I")
                ElseIf GetAsyncKeyState(Keys.J) Then
                    RunShortcut("J")
                ElseIf GetAsyncKeyState(Keys.K) Then
                    RunShortcut("K")
                ElseIf GetAsyncKeyState(Keys.L) Then
                    RunShortcut("L")
                ElseIf GetAsyncKeyState(Keys.M) Then
                    RunShortcut("M")
                ElseIf GetAsyncKeyState(Keys.N) Then
                    RunShortcut("N")
                ElseIf GetAsyncKeyState(Keys.O) Then
                    RunShortcut("O")
                ElseIf GetAsyncKeyState(Keys.P) Then
                    frmCalendar.SelectedID = 0
                    ShowCalendar()
                ElseIf GetAsyncKeyState(Keys.Q) Then
                    RunShortcut("Q")
                ElseIf GetAsyncKeyState(Keys.R) Then
                    RunShortcut("R")
                ElseIf GetAsyncKeyState(Keys.S) Then
                    ClickSearch()
                ElseIf GetAsyncKeyState(Keys.T) Then
                    RunShortcut("T")
                ElseIf GetAsyncKeyState(Keys.U) Then
                    RunShortcut("U")
                ElseIf GetAsyncKeyState(Keys.V) Then
                    RunShortcut("V")
                ElseIf GetAsyncKeyState(Keys.W) Then
                    RunShortcut("W")
                ElseIf GetAsyncKeyState(Keys.X) Then
                    RunShortcut("X")
                ElseIf GetAsyncKeyState(Keys.Y) Then
                    RunShortcut("Y")
                ElseIf GetAsyncKeyState(Keys.Z) Then
                    RunShortcut("Z")
                End If
            End If
        End If

    End Sub

    Private Sub TimerBrowser_Tick(sender As Object, e As EventArgs) Handles TimerBrowser.Tick

    End Sub

    ''' <summary>
    ''' Blinks the new-messages label by switching between black and white on each tick; any other
    ''' color becomes black on the next tick.
    ''' </summary>
    Private Sub TimerColorChange_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerColorChange.Tick
        If (lblNewMessages.ForeColor = Color.Black) Then
            lblNewMessages.ForeColor = Color.White
        Else
            lblNewMessages.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause. Like TimerCheckCalendar_Tick it stops both timers after AutoLogout,
    ''' but it sets gInTimer and turns neither timer back on.
    ''' </summary>
    Private Sub TimerMainCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        AutoLogout()
        TimerCheckCalendar.Enabled = False
        TimerMessage.Enabled = False
        gInTimer = True
    End Sub

    ''' <summary>
    ''' DoCheckMessage is not called while the label is already visible, so the alert starts only
    ''' once. A positive result sets gNewCalendarItem, starts the blinking and clears
    ''' gViewedMessages. That last step also stops CheckCalendar from returning early while the
    ''' calendar is hidden.
    ''' </summary>
    Public Sub CheckMessage()
        If Not lblNewMessages.Visible Then
            If DoCheckMessage() = True Then
                gNewCalendarItem = True
                lblNewMessages.Visible = True
                TimerColorChange.Enabled = True
                gViewedMessages = False
            End If
        End If
    End Sub

    Private Sub TimerMessage_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMessage.Tick
    End Sub

End Class

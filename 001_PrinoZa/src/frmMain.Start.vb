' Drives the main window's start-up, login and logout, and the menu handlers that open the other
' forms. On load it sets up the database engine, settings and sync state, shows the loader dialog,
' logs in, and then opens the start view the employee has chosen. Logout pushes pending sync data
' in web mode, clears the employee's access and session globals, and closes or hides every
' secondary window through HideAllWindows. The re-login menu item chains Logout, Login,
' InitSoftware and LaunchDefault in that order. Most handlers run under On Error Resume Next, so a
' failing step is skipped and the next one still runs.
Imports Microsoft.VisualBasic.FileIO
Imports SQLitening.SQLConst
Imports System.Threading
Imports System.Data.OleDb
Imports ZedGraph
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Management


Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Holds one row of table cid_c4f8151a57020 for the pairing check in TestIntegrityDatabase;
    ''' Used records whether the row has already been written to the report.
    ''' </summary>
    Class RecordTest
        Public ID As Double
        Public CaseID As String
        Public Used As Boolean
        Public UserId As String
        Public VouchNumber As String
        Public Resource As String
        Public SessionID As String
        Public ClientID As String
        Public ModDate As String
        Public EmpID As String
        Public Amount As String
    End Class
    Sub TestIntegrityDatabase()
        Dim ds As New List(Of RecordTest)
        SelQuery("SELECT * FROM cid_c4f8151a57020", 0, 0, True)
        While slsGetRow(0)
            Dim rr As New RecordTest
            ' Val turns a missing or non-numeric id into 0.
            rr.ID = Val(InputGet("id", 0, False, 0))
            rr.VouchNumber = InputGet("f_c4f7f91202620", 0, False, 0)
            ' Commas would split the CSV column, so they become spaces before the value is cut to
            ' at most its first 4 characters (Mid returns the whole string when it is shorter).
            rr.VouchNumber = rr.VouchNumber.Replace(",", " ")
            If rr.VouchNumber.Length > 0 Then
                rr.VouchNumber = Mid(rr.VouchNumber, 1, 4)
            End If
            rr.Resource = InputGet("f_c4f7ef9720280", 0, False, 0)
            rr.CaseID = InputGet("case_id", 0, False, 0)
            rr.SessionID = InputGet("session_id", 0, False, 0)
            rr.ClientID = InputGet("client_id", 0, False, 0)
            rr.ModDate = InputGet("mod_date", 0, False, 0)
            rr.EmpID = InputGet("emp_id", 0, False, 0)
            rr.Amount = InputGet("f_c4f7f54882000", 0, False, 0)
            ds.Add(rr)
        End While
        ' The header is written once, and each matching row is appended below it.
        Dim strout As String = "ID,UserID,InternalDate,ClientID,CaseID,VoucherNo,Amount,SessionID" & vbCrLf
        For i As Integer = 0 To ds.Count - 1
            For j As Integer = 0 To ds.Count - 1
                ' Every ordered pair is tested, so each pair is met twice. VB's And binds tighter
                ' than Or, so a pair matches when Resource and ClientID are equal and exactly one
                ' of the two amounts is zero while the other is positive. For example, amounts "0"
                ' and "25" match, but "0" and "0" or "10" and "25" do not.
                If (i <> j And ds(i).Resource = ds(j).Resource And ds(i).ClientID = ds(j).ClientID And (Val(ds(i).Amount) = 0.0 And Val(ds(j).Amount) > 0.0 Or Val(ds(i).Amount) > 0.0 And Val(ds(j).Amount) = 0)) Then
                    ' The Used flag means a row is written only once, even when it matches several
                    ' others.
                    If Not ds(i).Used Then
                        strout += JStrL(ds(i).ID) + "," + ds(i).EmpID + "," + ds(i).ModDate + "," + ds(i).ClientID + "," + ds(i).CaseID + "," + ds(i).VouchNumber + "," + ds(i).Amount + "," + ds(i).SessionID + vbCrLf
                        ds(i).Used = True
                    End If
                    If Not ds(j).Used Then
                        strout += JStrL(ds(j).ID) + "," + ds(j).EmpID + "," + ds(j).ModDate + "," + ds(j).ClientID + "," + ds(j).CaseID + "," + ds(j).VouchNumber + "," + ds(j).Amount + "," + ds(j).SessionID + vbCrLf
                        ds(j).Used = True
                    End If
                End If
            Next
        Next

        ' The report goes to the user's Documents folder and is then also shown in a message box.
        saveTextFile(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ouputlog35.csv"), strout)

        MsgBox(strout)
    End Sub

    ''' <summary>
    ''' Reopens the find window filtered from gDateClone onwards: the start date is switched on, the
    ''' end date is switched off, and then the table view is run.
    ''' </summary>
    Sub ClickTableViewReloadFromClone()
        frmFind.Show()
        frmFind.CustomContainer1.CustomForm1.CustomFieldDate.chkStartDate.Checked = True
        frmFind.CustomContainer1.CustomForm1.CustomFieldDate.chkEndDate.Checked = False
        frmFind.CustomContainer1.CustomForm1.CustomFieldDate.StartDate.Value = gDateClone
        frmFind.ClickTableView()
    End Sub
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        gComputerName = functionGetKeyFromString(Environment.MachineName)
        gPrevRecieveSync = DateTime.Now
        ' The last receive time starts two minutes before now. After RecieveSyncFile runs below,
        ' it is set to the actual time.
        gPrevRecieveSync = gPrevRecieveSync.Add(New TimeSpan(0, -2, 0))

        CreateOASIServiceList()

        TimerCheckCalendar.Enabled = False
        TimerMessage.Enabled = False
        TimerKeyboard.Enabled = False

        gAddressCheck = LoadResource("AddressCheck")

        Dim Ctl As Control

        ' D A T A B A S E 
        ' general use for databsed on global mode
        SQLitening.slSetProcessMods("Ln") 'initalise the sqlitening engine

        Logout()

        gInitCheck = Nothing 'make sure we do a syncronisation onthe first run of the timer
        LoadOfficial()

        gAppInitialized = False


        LoadFromRegistry()

        ' gLocalMode is tested only after the registry settings have loaded and the synced
        ' database has been received.
        ReceiveSyncedDatabase(0)

        If gLocalMode = False Then
            gComputerName = functionGetKeyFromString("NETWORK")
        End If

        ' Any control that is not an MdiClient throws InvalidCastException, which is ignored, so
        ' only the MDI client area takes the form's BackColor.
        For Each Ctl In Me.Controls
            Try
                CType(Ctl, MdiClient).BackColor = BackColor
            Catch ex As InvalidCastException

            End Try
        Next Ctl

        OpenTestLog()
        Application.DoEvents()

        ' ShowDialog blocks until the loader closes, so control resizing stays suppressed for the
        ' whole loader run.
        gNoControlResize = True
        frmLoader.ShowDialog(Me)
        gNoControlResize = False

        WindowState = FormWindowState.Maximized

        gDEXReferenceData.Load(gLocalPath + "\DEXReferenceData.xml")
        gActivityData.Load(gLocalPath + "\OrganisationData.xml")

        GetActivitData()

        If gWebMode = 1 Then
            TimerWebSync.Enabled = True
            AccountToolStripMenuItem.Visible = True
            ' The sync time is read from row '1' of trwd only when that table exists. The select
            ' on handle 0 is closed whether or not a row was found.
            If CheckTableExsists("trwd", 0) Then
                SelQuery("SELECT sync_datetime FROM trwd WHERE id='1'", 0, 0, True)
                If (slsGetRow(0)) Then
                    gSyncTDateTime = InputGet("sync_datetime", 0, False, 0)

                End If
                InputCloseSelect(0)
            End If
        End If

        Login()

        CheckTableFromQuery("ALTER TABLE cid_11a5ee8c0d9ff7 ADD f_c55cbd7968326")

        ' A full table download happens at start-up only when the FullTableDownload setting is
        ' exactly "1".
        If GetSetting("FullTableDownload") = "1" Then
            RecieveTable("", "")
        End If

        RecieveSyncFile()
        ' Set again here so that it records the end of the start-up receive.
        gPrevRecieveSync = DateTime.Now
        CheckUserAndBackup()
        CheckMessage()
        LoadResourceList()

        DSSResourceUpdate(1)
        PostUpdateA()
        PostUpdateC()

        ' The first test is case-sensitive and the second is not, so "qld" in lower case does not
        ' show the OASIS menu, but any casing of "Queensland" does.
        If gState = "QLD" Or UCase(gState) = "QUEENSLAND" Then
            OASISToolStripMenuItem.Visible = True
        Else
            OASISToolStripMenuItem.Visible = False
        End If

        ' This only ever shows the menu; nothing here hides it when gOfficial is not 1.
        If gOfficial = 1 Then
            ResourcesToolStripMenuItem2.Visible = True
        End If

        InitDefaultTable(LoadResource("Resources"))
        InitSoftware()

        GetOrganisationActivitData()

        ' HideAllWindows returns at once until this flag is True, so no window is closed or saved
        ' while loading is still in progress.
        gAppInitialized = True

        mdlDSS_Patch2015.ConvertDatabaseFields()

        If (gInitFirstTime = True) Then
            LaunchHelp("h_overview.html", "")
        End If

        LaunchDefault()
        btnSearch.Focus()
        CheckGeneralRecord()

    End Sub


    ''' <summary>
    ''' Makes sure tclientdetails has a row with id 1. It counts the rows with that id and, when the
    ''' count is 0, inserts a row whose only field is id 1.
    ''' </summary>
    Sub CheckGeneralRecord()
        Dim id As Integer = 0
        SelQuery("SELECT  COUNT(DISTINCT tclientdetails.id) as cnt FROM tclientdetails WHERE id='1'", 0, 0, True)
        If slsGetRow(0) Then
            id = Val(InputGet("cnt", 0, False, 0))
        End If
        InputCloseSelect(0)

        If (id = 0) Then
            InputClear("tclientdetails")
            InputAdd("1", "id", 0, False)
            InputUpdate(1, True, 0)
        End If

    End Sub

    ''' <summary>
    ''' Runs only while someone is logged in, shown by the menu reading "Logout". The employee's
    ''' mainbar value checks chkA, chkB or chkC; any other value, 0 included, leaves the current
    ''' boxes as they are. The tests then run in order search, calendar, general records, so if
    ''' mainbar is 0 and chkA is already checked, the calendar opens.
    ''' </summary>
    Sub LaunchDefault()

        If LogToolStripMenuItem.Text = "Logout" Then
            Dim lMainBarItem As Long = 0

            If InputSelectID("temployee", gEmployeeID, 0, 0) = True Then
                lMainBarItem = Val(InputGet("mainbar", 0, False, 0))
            End If
            InputCloseSelect(0)
            Select Case lMainBarItem
                Case 1
                    chkA.Checked = True
                Case 2
                    chkB.Checked = True
                Case 3
                    chkC.Checked = True
            End Select

            If chkB.Checked Then
                ClickSearch()

            ElseIf chkA.Checked Then
                frmCalendar.SelectedID = 0
                ShowCalendar()

            ElseIf chkC.Checked Then
                GeneralRecords()
            End If


        End If

    End Sub

    Sub InitSoftware()

        On Error Resume Next


        ' With nobody logged in (Logout sets gEmployeeID to 0), no modules or forms are loaded.
        If (gEmployeeID <= 0) Then
            Exit Sub
        End If

        InitDefaultModules()
        ' The forms' cache (gListForm) and the search window's list of forms are filled from tform.
        PreloadForms()

        If gEmployeeID > 0 Then

            UpgradeERStats("")

        End If

    End Sub

    ''' <summary>
    ''' Dialog-style forms are closed, while frmCustomForm, frmClient and frmFind are only hidden so
    ''' they keep their state. frmCustomForm saves its sub-record and then its record before it
    ''' hides, so open edits are stored first. Under On Error Resume Next, one form failing does not
    ''' stop the others from being handled.
    ''' </summary>
    Sub HideAllWindows()

        On Error Resume Next


        If gAppInitialized = False Then Exit Sub

        If frmClientSettings.Visible = True Then
            frmClientSettings.Close()
        End If

        If frmReportGenSettings.Visible = True Then
            frmReportGenSettings.Close()
        End If

        If frmAbout.Visible = True Then
            frmAbout.Close()
        End If

        If frmAccessLevels.Visible = True Then
            frmAccessLevels.Close()
        End If

        If frmAdjustments.Visible = True Then
            frmAdjustments.Close()
        End If
        If frmCalendarSelect.Visible = True Then
            frmCalendarSelect.Close()
        End If

        If frmReportFilter.Visible = True Then
            frmReportFilter.Close()
        End If

        If frmReports.Visible = True Then
            frmReports.Close()
        End If
        If frmImportForm.Visible = True Then
            frmImportForm.Close()
        End If
        If frmSelectResource.Visible = True Then
            frmSelectResource.Close()
        End If

        If frmServiceForms.Visible = True Then
            frmServiceForms.Close()
        End If

        If frmServicesCheckList.Visible = True Then
            frmServicesCheckList.Close()
        End If

        If frmSettings.Visible = True Then
            frmSettings.Close()
        End If

        If frmUserPermission.Visible = True Then
            frmUserPermission.Close()
        End If

        If frmNote.Visible = True Then
            frmNote.Close()
        End If



        If frmHistoryFilter.Visible = True Then
            frmHistoryFilter.Close()
        End If

        If frmContact.Visible = True Then
            frmContact.Close()
        End If

        If frmLinkDetails.Visible = True Then
            frmLinkDetails.Close()
        End If


        If frmEditMode.Visible = True Then
            frmEditMode.Close()
        End If

        If frmCustomForm.Visible = True Then
            frmCustomForm.ClickSubSave()
            frmCustomForm.ClickSave()
            frmCustomForm.Hide()
        End If

        If frmClient.Visible = True Then
            frmClient.Hide()
        End If


        If frmFind.Visible = True Then
            frmFind.Hide()
        End If


        If frmRelatedClients.Visible = True Then
            frmRelatedClients.Close()
        End If


        If frmCalendar.Visible = True Then
            frmCalendar.Close()
        End If

    End Sub

    ''' <summary>
    ''' In web mode the local changes are sent before the server's table is received, both for the
    ''' same optional date.
    ''' </summary>
    Sub TableExchange(Optional ByVal nDate As String = "")


        If gWebMode = 1 Then
            SendTable(nDate, "")
            RecieveTable(nDate, "")
        End If

    End Sub


    Sub Logout(Optional ByVal UseT As Boolean = False)

        On Error Resume Next

        ' The log is sent before anything else, while the employee's session data still exists.
        SendLog()

        ' Waits, while still handling UI events, for any running timer handler to finish, so that
        ' the sync below does not overlap it.
        Do While gInTimer
            Application.DoEvents()
        Loop

        ' In web mode, with an outlet selected, the sync file and the synced database are pushed.
        If gOutletIndex <> -1 Then
            If gWebMode = 1 Then
                SendSyncFile(True)
                SendSyncedDatabase()
            End If
        End If


        ' When no update is pending, web mode pushes the sync file again and then swaps tables.
        If gLaunchUpdate = 0 And gWebMode = 1 Then
            SendSyncFile(True)

            TableExchange()
        End If

        ' Puts back the Windows default printer when the app had switched to another one. Quotes
        ' are removed from the name, because it is placed inside a quoted argument.
        If gPrinterName.Length > 0 And gDefaultPrinter <> gPrinterName Then
            Shell(String.Format("rundll32 printui.dll,PrintUIEntry /y /n ""{0}""", gDefaultPrinter.Replace("""", "")))
        End If


        TimerKeyboard.Enabled = False

        If gEmployeeID > 0 Then
            WriteLog("LOGOUT", "END SESSION", 0, 0)
        End If

        FlushLog()

        LogToolStripMenuItem.Text = "Login"
        Me.Text = gAppName + "    Logged Out"
        MainToolStripMenuItem.Enabled = False

        ReportToolStripMenuItem.Enabled = False

        Panel1.Visible = False

        ResourcesToolStripMenuItem3.Enabled = False

        TimerCheckCalendar.Enabled = False
        TimerMessage.Enabled = False

        ' Only a real logged-in session gets the wait message, the registry check and the clearing
        ' of its access field.
        If gEmployeeID > 0 Then

            ShowWaitMessage("Logging Out", True, "")
            TestReg()

            Application.DoEvents()
            InputCloseSelect(0)

            ' Blocks the UI thread for one second before the access field is cleared.
            Thread.Sleep(1000)


            ' UseT chooses ExeQueryT instead of ExeQuery for the same UPDATE.
            If UseT = False Then
                ExeQuery("UPDATE temployee SET access='' WHERE id='" + JStrL(gEmployeeID) + "'", 0)
            Else
                ExeQueryT("UPDATE temployee SET access='' WHERE id='" + JStrL(gEmployeeID) + "'", 0, False)
            End If


            ShowWaitMessage("Logging Out", False, "")
        End If

        gPrevDatabase = -1
        gEmployeeID = 0

        ' The access level is reset to 10 and all access strings are cleared, so no permissions
        ' from the last session carry over.
        gAccessLevel = 10
        gAccessLevelString = ""
        gAccessLevelName = ""
        gAccessLevelServicesString = ""
        gNewCalendarItem = False
        lblNewMessages.Visible = False

        frmCalendar.SelectedID = 0

        ' HideAllWindows saves any open custom form before the temp files are deleted.
        HideAllWindows()
        MdlExportReport.DeleteTempFiles()


    End Sub

    Private Sub Login()

        On Error Resume Next

        ' If the database cannot connect, the window is asked to close. On Error Resume Next still
        ' lets the office label code below run.
        If (ConnectDatabase() = True) Then
            TestReg()
        Else
            Me.Close()
        End If


        ' The office label is shown only with more than one outlet. For example, outlet 3 named
        ' North gives "Office 3: North".
        If (gOuletCount > 1) Then
            lblOffice.Text = "Office " + gOutletID.ToString + ": " + gOutletName
            lblOffice.Visible = True
        Else
            lblOffice.Visible = False
        End If


    End Sub

    Private Sub CreateUserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateUserToolStripMenuItem.Click


        On Error Resume Next

        Dim Response As Object


        ' CheckMaxUsers returns False when no more users can be created, and then the dialog is
        ' not opened.
        Response = CheckMaxUsers()
        If (Response = False) Then Exit Sub


        ' frmEmployee is opened with gEmployeeMode set beforehand; these handlers use 1 for
        ' create, 2 for change password and 3 for modify.
        gEmployeeMode = 1

        frmEmployee.ShowDialog(Me)


    End Sub

    Private Sub OrganisationDetailsToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganisationDetailsToolStripMenuItem2.Click

        On Error Resume Next

        HideAllWindows()
        frmOrganisationDetails.ShowDialog(Me)

    End Sub

    Private Sub MainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainToolStripMenuItem.Click


    End Sub


    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        On Error Resume Next

        ' lblSearch is centred across the form. With a width of 1000 and a label width of 100,
        ' Left becomes 450. Everything else is placed relative to it: btnSearch directly to its
        ' left, general records 20 px to its right, and calendar 20 px left of btnSearch. Each
        ' check box lines up with its label.
        lblSearch.Left = (Me.Width / 2) - (lblSearch.Width / 2)
        chkB.Left = lblSearch.Left

        btnSearch.Left = lblSearch.Left - btnSearch.Width

        btnGeneralRecords.Left = lblSearch.Right + 20
        lblGeneralRecords.Left = btnGeneralRecords.Right

        chkC.Left = lblGeneralRecords.Left


        lblCalendar.Left = btnSearch.Left - lblCalendar.Width - 20
        chkA.Left = lblCalendar.Left

        btnCalendar.Left = lblCalendar.Left - btnCalendar.Width
        lblNewMessages.Left = btnCalendar.Left - lblNewMessages.Width

        ' Resize also fires before the form is shown, and UpdateWindows is skipped then.
        If Me.Visible Then
            UpdateWindows()
        End If
    End Sub

    Private Sub frmMain_Scroll(sender As Object, e As ScrollEventArgs) Handles Me.Scroll

        On Error Resume Next

        ' Only the MDI client area is repainted after a scroll.
        For Each Ctl As Control In Me.Controls
            If TypeOf Ctl Is MdiClient Then Ctl.Invalidate()
        Next

    End Sub


    Sub ClickSearch()

        On Error Resume Next

        gLaunchServiceName = ""
        WaitCursor(True)

        CheckUserAndBackup()
        ' Messages are checked only when gMessagesIsOn is 1. The user and backup check always
        ' runs.
        If gMessagesIsOn = 1 Then
            CheckMessage()
        End If

        LogTime("START_SEARCH")

        ' An open find window runs its search again; otherwise a search form for tclientdetails is
        ' opened.
        If frmFind.Visible = True Then
            frmFind.ClickButtonFind()
        Else
            ShowSearchForm(1, "tclientdetails", 0, 0)
        End If


    End Sub

    Private Sub lblSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSearch.Click


        On Error Resume Next

        ClickSearch()


    End Sub

    Private Sub ClientDetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientDetailsToolStripMenuItem.Click


        On Error Resume Next

        ' The keyboard timer is off and gEditMode is 1 only while ShowCustomForm runs; both are
        ' restored afterwards.
        TimerKeyboard.Enabled = False
        frmCustomForm.DeletePermitted = False
        gEditMode = 1

        HideAllWindows()

        ShowCustomForm(1, "tclientdetails", 0)
        gEditMode = 0

        TimerKeyboard.Enabled = True

    End Sub

    Private Sub AccessLevelsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccessLevelsToolStripMenuItem.Click

        On Error Resume Next

        frmAccessLevels.ShowDialog(Me)

    End Sub

    Private Sub LogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogToolStripMenuItem.Click
        On Error Resume Next

        ' Logging in again follows the same order as at load: log out, connect, load modules and
        ' forms, then open the default view.
        Logout()
        Login()

        InitSoftware()
        LaunchDefault()
        ' Logout turns the web sync timer off, so it is turned back on here in web mode.
        If gWebMode = 1 Then
            TimerWebSync.Enabled = True
        End If

    End Sub

    Private Sub ChangePasswordToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePasswordToolStripMenuItem.Click

        On Error Resume Next

        gEmployeeMode = 2
        frmEmployee.ShowDialog(Me)

    End Sub

    Private Sub ModifyUserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyUserToolStripMenuItem.Click


        On Error Resume Next

        gEmployeeMode = 3
        frmEmployee.ShowDialog(Me)

    End Sub

    Private Sub AddNewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click

        On Error Resume Next

        HideAllWindows()

        frmImportForm.ShowDialog(Me)
    End Sub

    Private Sub AddNewToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem1.Click


        On Error Resume Next

        TimerKeyboard.Enabled = False

        frmCustomForm.DeletePermitted = True

        gEditMode = 1

        HideAllWindows()

        ' The shared custom form is set to type 2, reset, told not to read from the cache list and
        ' given a temp form before it is shown as a new Service.
        frmCustomForm.CustomContainer1.CustomForm1.FormType = 2
        frmCustomForm.CustomContainer1.CustomForm1.FullResetFields()


        frmCustomForm.CustomContainer1.CustomForm1.nReadFromCacheList = False

        frmCustomForm.CustomContainer1.CustomForm1.InitTempForm()
        ShowCustomForm(2, "Service", 0)


        gEditMode = 0

        TimerKeyboard.Enabled = True

    End Sub


    Private Sub ModifyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyToolStripMenuItem.Click


        On Error Resume Next

        TimerKeyboard.Enabled = False
        gEditMode = 1

        HideAllWindows()
        frmCustomForm.DeletePermitted = False
        ' The service list opens for editing rather than selection, with AllServices set to 1.
        frmServiceForms.SelectOnly = False
        frmServiceForms.AllServices = 1

        frmServiceForms.ShowDialog(Me)

        TimerKeyboard.Enabled = True


    End Sub

    Private Sub ResourcesToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResourcesToolStripMenuItem2.Click


        On Error Resume Next



        gEditMode = 1
        frmFind.Hide()
        frmClient.Hide()
        ShowCustomForm(3, "Resources", 0)
        gEditMode = 0


    End Sub


    Private Sub AppointmentsBookingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        On Error Resume Next

        gEditMode = 1
        frmFind.Hide()
        frmClient.Hide()
        ShowCustomForm(4, "Appointments", 0)
        gEditMode = 0


    End Sub

    Private Sub ResourcesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub AdjustmentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub SettingsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem1.Click


        On Error Resume Next

        HideAllWindows()

        frmSettings.DontLoadOtherSettings = False
        frmSettings.ShowDialog(Me)


    End Sub

    Private Sub MyAccountToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyAccountToolStripMenuItem.Click

        On Error Resume Next

        ' Opens the account page in the default browser, passing gRSID as hex with spaces removed.
        Process.Start(gMainSite + "gcd_login.php?rc=&idrs=" + NoSpace(ToHex(gRSID)))
        ' gInitCheck is set to a fixed early value, in the same way load sets it to Nothing before
        ' the first timer run.
        gInitCheck = DateTime.Parse("2000-01-01")

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click


        On Error Resume Next

        frmAbout.ShowDialog(Me)


    End Sub

    Private Sub TimerUW_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUW.Tick

        On Error Resume Next

        ' The timer turns itself off before repositioning, so RepositionWindows runs once each
        ' time the timer is enabled.
        If TimerUW.Enabled = True Then
            TimerUW.Enabled = False
            RepositionWindows()
        End If

    End Sub



End Class

Imports System.IO

Public Class frmSettings
    Dim Server As String
    Dim PrevData As String
    Dim Settings As String
    Public DontLoadOtherSettings As Boolean
    Dim IsSaved As Boolean
    ''' <summary>
    ''' Runs the selected maintenance deletion, and only for access level 1. The cutoff is today
    ''' moved back by the number of years in cmbYears, formatted as yyyy-MM-dd text.
    ''' CorrectAdjustments always runs first with that cutoff, whichever option is chosen. Only the
    ''' option whose text exactly matches cmbMaintenance runs, and VACUUM follows in either case.
    ''' Nothing happens unless the user confirms the prompt.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnExecute.Click
        On Error Resume Next
        If gAccessLevel = 1 Then
            Dim da As DateTime = Date.Now
            ' Val turns the combo text into a number of years, so choosing "5" moves the date five
            ' years back. Negating it makes DateAdd go into the past rather than the future.
            da = DateAdd(DateInterval.Year, -Val(cmbYears.Text), da)
            Dim DateAddress As String
            DateAddress = Format(da, "yyyy-MM-dd")
            If MsgBox("This action is permanent do you want to continue?", vbYesNo) = vbYes Then
                CorrectAdjustments(DateAddress)
                ' These comparisons must match the item strings added in frmSettings_Load exactly,
                ' or neither deletion runs.
                If cmbMaintenance.Text = "Delete Clients with Service records older than" Then
                    DeleteAllClients(DateAddress)
                End If
                If cmbMaintenance.Text = "Delete Service records older than" Then
                    DeleteAllRecords(DateAddress)
                End If
                ' VACUUM is the SQLite command that rebuilds the database file, reclaiming the
                ' space freed by the deletions.
                ExeQuery("VACUUM")
            End If
        Else
            MsgBox("Only an administrator can perform this action")
        End If
    End Sub


    ''' <summary>
    ''' Offers to save on close only while IsSaved is False. Save sets IsSaved early, so closing
    ''' through btnSave does not prompt a second time.
    ''' </summary>
    Private Sub frmClient_FormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        On Error Resume Next
        If Not IsSaved Then
            If MsgBox("Do you want to save?", vbYesNo) = vbYes Then
                Save()
            End If
        End If
    End Sub

    Private Sub frmSettings_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub


    ''' <summary>
    ''' Fills every control from three sources: the printer setting, the "stg" field of trwd record
    ''' 1 (skipped when DontLoadOtherSettings is True), and settings.ini in gLocalPath for the
    ''' connection. It ends by storing a snapshot in PrevData. Save compares against that snapshot
    ''' to decide whether the connection must be rebuilt.
    ''' </summary>
    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Reset on every load, so a reopened form prompts to save again on close.
        IsSaved = False
        cmbPrinter.Items.Clear()
        For Each P As String In gListOfPrinters
            cmbPrinter.Items.Add(P)
        Next
        ' The blank entry lets the user pick no printer. Save only stores a printer when the text
        ' is non-empty.
        cmbPrinter.Items.Add("")
        cmbPrinter.AutoCompleteMode = AutoCompleteMode.Append
        cmbPrinter.DropDownStyle = ComboBoxStyle.DropDownList
        cmbPrinter.AutoCompleteSource = AutoCompleteSource.ListItems
        gPrinterName = GetSetting("Printer")
        cmbPrinter.Text = gPrinterName
        ' Hidden on each load; the Shift+D key handlers below reveal it.
        pnlDeveloper.Visible = False
        If DontLoadOtherSettings = False Then
            InputSelectID("trwd", 1)
            ' Settings holds "key=value;;" entries separated by CRLF. The same string is edited
            ' and written back in Save.
            Settings = InputGet("stg", 2, True)
            ' Any missing key is appended with a default in the same "key=value;;" format, so
            ' every later InputGetFromString and Save lookup finds it.
            If Settings.IndexOf("AutoLogOut") = -1 Then
                Settings &= "AutoLogOut=10;;" & vbCrLf
            End If
            If Settings.IndexOf("DefaultShareService") = -1 Then
                Settings &= "DefaultShareService=1;;" & vbCrLf
            End If
            If Settings.IndexOf("CheckMessage") = -1 Then
                Settings &= "CheckMessage=0;;" & vbCrLf
            End If
            If Settings.IndexOf("RegisterLog") = -1 Then
                Settings &= "RegisterLog=0;;" & vbCrLf
            End If
            If Settings.IndexOf("Email2SMS") = -1 Then
                Settings &= "Email2SMS=;;" & vbCrLf
            End If
            If Settings.IndexOf("ClaimRecord") = -1 Then
                Settings &= "ClaimRecord=0;;" & vbCrLf
            End If
            ' Math.Max keeps the timeout at least one minute, so an empty or "0" value becomes 1
            ' and "10" stays 10.
            gAutoLogoutAfter = Math.Max(1, Val(InputGetFromString(Settings, "AutoLogOut")))
            gDefaultShareService = Val(InputGetFromString(Settings, "DefaultShareService"))
            gMessagesIsOn = Val(InputGetFromString(Settings, "CheckMessage"))
            gEmail2SMS = InputGetFromString(Settings, "Email2SMS")
            txtEmailGateway.Text = gEmail2SMS
            gClaimRecord = Val(InputGetFromString(Settings, "ClaimRecord"))
            If gClaimRecord = 1 Then
                chkClaimRecord.Checked = True
            Else
                chkClaimRecord.Checked = False
            End If
            gLogIsOn = Val(InputGetFromString(Settings, "RegisterLog"))
            InputCloseSelect()
            ' The cloud backup date is only fetched when a backup password is set and an employee
            ' is logged in. It is read from backup.ini through SQLitening.slsGetFile.
            If Len(gBackupPassword2) > 0 And gEmployeeID > 0 Then
                ' In local mode, backup.ini is looked up under the local database folder;
                ' otherwise the bare file name is passed.
                Dim BackupDBPath As String = IIf(gLocalMode, gLocalDatabasePath & "\", "")
                ' downloading a file
                Dim Password As String = ""
                Reconnect()
                Dim Path As String = BackupDBPath & "backup.ini"
                Dim Result As String = ""
                SQLitening.slsGetFile(Path, Result, "")
                lblCloudLastBackupDate.Text = "Last Cloud Backup Date: " & InputGetFromString(Result, "CDate")
                lblCloudLastBackupDate.Visible = True
            Else
                lblCloudLastBackupDate.Visible = False
            End If

        End If
        ' The cloud backup viewer is offered only to access level 1 users who have a backup
        ' password.
        If Len(gBackupPassword2) > 0 And gAccessLevel = 1 Then
            btnViewCloudBackup.Visible = True
        Else
            btnViewCloudBackup.Visible = False
        End If
        cmbLogOut.Items.Clear()
        cmbLogOut.Items.Add("1 Minute")
        cmbLogOut.Items.Add("2 Minutes")
        cmbLogOut.Items.Add("3 Minutes")
        cmbLogOut.Items.Add("4 Minutes")
        cmbLogOut.Items.Add("5 Minutes")
        cmbLogOut.Items.Add("10 Minutes")
        cmbLogOut.Items.Add("15 Minutes")
        cmbLogOut.Items.Add("20 Minutes")
        cmbLogOut.Items.Add("30 Minutes")
        cmbLogOut.Items.Add("45 Minutes")
        cmbLogOut.Items.Add("60 Minutes")
        cmbLogOut.AutoCompleteMode = AutoCompleteMode.Append
        cmbLogOut.DropDownStyle = ComboBoxStyle.DropDownList
        cmbLogOut.AutoCompleteSource = AutoCompleteSource.ListItems
        ' Builds text matching the cmbLogOut items, for example 1 gives "1 Minute" and 10 gives
        ' "10 Minutes".
        If gAutoLogoutAfter = 1 Then
            cmbLogOut.Text = JStrL(gAutoLogoutAfter) & " Minute"
        Else
            cmbLogOut.Text = JStrL(gAutoLogoutAfter) & " Minutes"
        End If

        ' Settings and maintenance panels are editable only for access level 1. Others can still
        ' view the values.
        If gAccessLevel = 1 Then
            pnlSetting.Enabled = True
            pnlMaintenance.Enabled = True
        Else
            pnlSetting.Enabled = False
            pnlMaintenance.Enabled = False
        End If
        cmbMaintenance.Items.Clear()
        cmbMaintenance.Items.Add("Delete Clients with Service records older than")
        cmbMaintenance.Items.Add("Delete Service records older than")
        cmbMaintenance.AutoCompleteMode = AutoCompleteMode.Append
        cmbMaintenance.DropDownStyle = ComboBoxStyle.DropDownList
        cmbMaintenance.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbMaintenance.Text = "Delete Service records older than"
        cmbYears.Items.Clear()
        For I As Integer = 2 To 20
            cmbYears.Items.Add(JStrL(I))
        Next
        cmbYears.AutoCompleteMode = AutoCompleteMode.Append
        cmbYears.DropDownStyle = ComboBoxStyle.DropDownList
        cmbYears.AutoCompleteSource = AutoCompleteSource.ListItems
        ' Selects the "2" item, the smallest age the maintenance actions offer.
        cmbYears.Text = 2

        'Load Connection
        Dim R As StreamReader = File.OpenText(gLocalPath & "\settings.ini")
        ' settings.ini is read whole and its keys are pulled out with InputGetFromString.
        ' Savesettings later rewrites this same file.
        Dim S As String = R.ReadToEnd
        R.Close()
        txtLocalPath.Text = InputGetFromString(S, "DatabasePath")
        gWebMode = Val(InputGetFromString(S, "Cloud"))
        gWebDatabaseName = InputGetFromString(S, "CloudAccountNumber")
        gWebDatabasePassword = InputGetFromString(S, "CloudAccountPassword")
        txtAccountNumber.Text = gWebDatabaseName
        txtAccountPassword.Text = gWebDatabasePassword
        ' Cloud mode selects tab 2. Otherwise the LocalDatabase flag picks tab 0 (local) or tab 1
        ' (server), and chkServer is set to the opposite of chkLocal.
        If gWebMode = 1 Then
            TabConnection.SelectedIndex = 2
            chkCloud.Checked = True
        Else
            chkLocal.Checked = GetBool(InputGetFromString(S, "LocalDatabase"))
            If chkLocal.Checked = False Then
                chkServer.Checked = True
                TabConnection.SelectedIndex = 1
            Else
                chkServer.Checked = False
                TabConnection.SelectedIndex = 0
            End If
        End If
        Server = InputGetFromString(S, "IPAddress")
        ' "auto" in any case means automatic server discovery. The IP and port boxes are cleared
        ' and Server is left empty, so unticking chkAuto restores an empty address.
        If UCase(Server) = "AUTO" Then
            Server = ""
            chkAuto.Checked = True
            txtIPAddress.Text = ""
            txtPort.Text = ""
        Else
            chkAuto.Checked = False
            txtIPAddress.Text = Server
            txtPort.Text = InputGetFromString(S, "Port")
        End If
        If gDefaultShareService = 1 Then
            chkShared.Checked = True
        Else
            chkShared.Checked = False
        End If
        If gMessagesIsOn = 1 Then
            chkmessage.Checked = True
        Else
            chkmessage.Checked = False
        End If
        If gLogIsOn = 1 Then
            chklog.Checked = True
        Else
            chklog.Checked = False
        End If
        ' The snapshot concatenates every connection field. Editing the port, address, path,
        ' account fields or any of the four connection checkboxes makes the comparison in Save
        ' differ.
        PrevData = txtPort.Text & txtIPAddress.Text & JStrL(CLng(GetBoolInt(chkAuto.Checked))) & txtLocalPath.Text & JStrL(CLng(GetBoolInt(chkLocal.Checked))) & JStrL(CLng(GetBoolInt(chkServer.Checked))) & JStrL(CLng(GetBoolInt(chkCloud.Checked))) & txtAccountNumber.Text & txtAccountPassword.Text
    End Sub

    Private Sub chkLocal_CheckedChanged(sender As Object, e As EventArgs) Handles chkLocal.CheckedChanged
        On Error Resume Next
        Call UpdateConnection()
    End Sub

    Private Sub chkCloud_CheckedChanged(sender As Object, e As EventArgs)
        On Error Resume Next
        Call UpdateConnection()
    End Sub

    Private Sub chkServer_CheckedChanged(sender As Object, e As EventArgs) Handles chkServer.CheckedChanged
        On Error Resume Next
        Call UpdateConnection()
    End Sub

    ''' <summary>
    ''' Keeps the connection panels and checkboxes consistent, using both the ticked box and the
    ''' current tab. Setting chkServer or chkLocal here raises their CheckedChanged handlers, which
    ''' call this method again. That re-entry stops because the values already match and no further
    ''' change events fire. When no branch applies, nothing changes.
    ''' </summary>
    Sub UpdateConnection()
        If chkCloud.Checked And TabConnection.SelectedIndex = 0 Then
            pnlCloud.Enabled = True
            pnlServer.Enabled = False
            chkServer.Checked = False
            pnlLocal.Enabled = True
            chkLocal.Checked = True

        ElseIf chkServer.Checked And TabConnection.SelectedIndex = 1 Then
            chkCloud.Checked = False
            pnlCloud.Enabled = False
            pnlServer.Enabled = True
            pnlLocal.Enabled = False
            chkLocal.Checked = False
        ElseIf chkLocal.Checked And TabConnection.SelectedIndex = 0 Then
            pnlServer.Enabled = False
            chkServer.Checked = False
            pnlLocal.Enabled = True

        End If
    End Sub
    Private Sub chkAuto_CheckedChanged(sender As Object, e As EventArgs) Handles chkAuto.CheckedChanged
        On Error Resume Next
        ' Server holds the address read from settings.ini. Unticking restores it instead of
        ' leaving the box empty.
        If chkAuto.Checked Then
            txtIPAddress.Text = ""
        Else
            txtIPAddress.Text = Server
        End If
    End Sub

    Private Sub btnPath_Click(sender As Object, e As EventArgs) Handles btnPath.Click
        On Error Resume Next
        Dim folderBrowser As New FolderBrowserDialog
        With folderBrowser
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = "c:\"
            .Description = "Select the database directory"
            If .ShowDialog() = DialogResult.OK Then
                ' A folder on a mapped network drive is stored as its UNC path, so the saved path
                ' does not depend on a drive letter.
                txtLocalPath.Text = ConvertToUncPath(.SelectedPath)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Replaces a mapped drive letter with the share it maps to, found through WMI
    ''' Win32_LogicalDisk. Local drives and unmapped paths come back unchanged, because driveName
    ''' starts as the root itself.
    ''' </summary>
    Function ConvertToUncPath(ByVal filePath As String) As String
        On Error Resume Next
        ' GetPathRoot gives "Z:\", and removing the backslash yields "Z:", the form used in a
        ' logical disk's Caption.
        Dim Root As String = IO.Path.GetPathRoot(filePath).Replace("\", "")
        Dim driveName As String = Root
        Dim query As New System.Management.ObjectQuery("select * from Win32_LogicalDisk")
        Using searcher As New System.Management.ManagementObjectSearcher(query)
            For Each drive As System.Management.ManagementObject In searcher.Get()
                ' DriveType 4 is a network drive in Win32_LogicalDisk, and ProviderName then holds
                ' its UNC share path.
                If drive.Item("DriveType").ToString = "4" AndAlso Root = drive.Item("Caption").ToString Then
                    driveName = drive.Item("ProviderName").ToString
                    Exit For
                End If
            Next
        End Using
        Return filePath.Replace(Root, driveName)
    End Function

    Private Sub btnViewCloudBackup_Click(sender As Object, e As EventArgs) Handles btnViewCloudBackup.Click
        On Error Resume Next
        If gAccessLevel = 1 Then
            ShowCloud()
        Else
            MsgBox("Available to administrator only")
        End If
    End Sub


    ''' <summary>
    ''' Rewrites settings.ini from the connection controls. Each key is first located with
    ''' InputGetFromStringP, passing Index, and its value is then replaced with InputSetToString at
    ''' that same Index. Because of that pairing, each lookup must come right before its write.
    ''' </summary>
    Sub Savesettings()
        On Error Resume Next
        Dim Index As Integer = 1
        Dim Data As String
        Data = ReadFileString(gLocalPath & "\settings.ini")
        'Connection Data
        InputGetFromStringP(Data, "DatabasePath", Index)
        Data = InputSetToString(Data, Trim(txtLocalPath.Text), Index)
        ' In auto mode only the address is replaced, with the literal "auto", and the stored Port
        ' is left as it was.
        If chkAuto.Checked Then
            InputGetFromStringP(Data, "IPAddress", Index)
            Data = InputSetToString(Data, "auto", Index)
        Else
            InputGetFromStringP(Data, "IPAddress", Index)
            Data = InputSetToString(Data, Trim(txtIPAddress.Text), Index)
            InputGetFromStringP(Data, "Port", Index)
            Data = InputSetToString(Data, Trim(txtPort.Text), Index)

        End If
        InputGetFromStringP(Data, "LocalDatabase", Index)
        If chkLocal.Checked Then
            ' "-1" is how VB represents True, which is what frmSettings_Load reads back through
            ' GetBool.
            Data = InputSetToString(Data, "-1", Index)
        Else
            Data = InputSetToString(Data, "0", Index)
        End If
        If chkCloud.Checked Then
            ' A file without cloud keys gets the whole cloud block appended, including a fixed
            ' starting CloudSyncDate. Otherwise only the existing values are replaced.
            If Data.IndexOf("Cloud=") < 0 Then
                Data &= vbCrLf
                Data &= "Cloud=1;;" & vbCrLf
                Data &= "CloudAccountNumber=" & txtAccountNumber.Text & ";;" & vbCrLf
                Data &= "CloudAccountPassword=" & txtAccountPassword.Text & ";;" & vbCrLf
                Data &= "CloudSyncDate=2020-01-01 00:00:00;;"
            Else
                InputGetFromStringP(Data, "Cloud", Index)
                Data = InputSetToString(Data, "1", Index)
                InputGetFromStringP(Data, "CloudAccountNumber", Index)
                Data = InputSetToString(Data, txtAccountNumber.Text, Index)
                InputGetFromStringP(Data, "CloudAccountPassword", Index)
                Data = InputSetToString(Data, txtAccountPassword.Text, Index)
            End If
            gWebMode = 1
            gWebDatabaseName = txtAccountNumber.Text
            gWebDatabasePassword = txtAccountPassword.Text
        Else
            InputGetFromStringP(Data, "Cloud", Index)
            Data = InputSetToString(Data, "0", Index)
            gWebMode = 0
        End If
        saveTextFile(gLocalPath & "\settings.ini", Data)
    End Sub

    ''' <summary>
    ''' Applies the form to the globals, then persists it in two stages. The general options go to
    ''' the "stg" field of trwd record 1, unless DontLoadOtherSettings is set. Connection settings
    ''' are only rewritten when they differ from the PrevData snapshot. A connection change also
    ''' logs the user out, disconnects and reloads.
    ''' </summary>
    Sub Save()
        On Error Resume Next
        Dim Index As Integer
        gPrinterName = cmbPrinter.Text
        If gPrinterName.Length > 0 Then
            SetSetting("Printer", gPrinterName)
            If gDefaultPrinter <> gPrinterName Then
                ' The rundll32 printui.dll PrintUIEntry command with /y and /n makes the named
                ' printer the Windows default. It runs only when the name differs from
                ' gDefaultPrinter.
                Shell(String.Format("rundll32 printui.dll,PrintUIEntry /y /n ""{0}""", gPrinterName), AppWinStyle.MinimizedFocus)
            End If
        End If
        IsSaved = True
        ' Val reads the leading number of the item text, so "15 Minutes" gives 15.
        gAutoLogoutAfter = Math.Max(1, Val(cmbLogOut.Text))
        If chkShared.Checked Then
            gDefaultShareService = 1
        Else
            gDefaultShareService = 0
        End If
        If chkmessage.Checked Then
            gMessagesIsOn = 1
        Else
            gMessagesIsOn = 0
        End If
        If chklog.Checked Then
            gLogIsOn = 1
        Else
            gLogIsOn = 0
        End If

        ' Settings is only filled when frmSettings_Load read it, so this block runs under the same
        ' condition.
        If Not DontLoadOtherSettings Then
            InputClear("trwd")
            ' Both keys are added together when CheckMessage is absent, so both lookups that
            ' follow have an entry to find.
            If Settings.IndexOf("CheckMessage") = -1 Then
                Settings &= "CheckMessage=0;;" & vbCrLf & "RegisterLog=0;;" & vbCrLf
            End If
            InputGetFromStringP(Settings, "AutoLogOut", Index)
            Settings = InputSetToString(Settings, JStrL(gAutoLogoutAfter), Index)
            InputGetFromStringP(Settings, "DefaultShareService", Index)
            Settings = InputSetToString(Settings, JStrL(gDefaultShareService), Index)
            InputGetFromStringP(Settings, "RegisterLog", Index)
            Settings = InputSetToString(Settings, JStrL(gLogIsOn), Index)
            InputGetFromStringP(Settings, "CheckMessage", Index)
            Settings = InputSetToString(Settings, JStrL(gMessagesIsOn), Index)
            ' Email2SMS Gateway
            If Settings.IndexOf("Email2SMS") = -1 Then
                Settings &= "Email2SMS=;;" & vbCrLf
            End If
            InputGetFromStringP(Settings, "Email2SMS", Index)
            Settings = InputSetToString(Settings, txtEmailGateway.Text, Index)
            'Claim Record
            If Settings.IndexOf("ClaimRecord") = -1 Then
                Settings &= "ClaimRecord=0;;" & vbCrLf
            End If
            InputGetFromStringP(Settings, "ClaimRecord", Index)
            If chkClaimRecord.Checked Then
                Settings = InputSetToString(Settings, "1", Index)
                gClaimRecord = 1
            Else
                Settings = InputSetToString(Settings, "0", Index)
                gClaimRecord = 0
            End If
            ' The field is written back to record 1, the same trwd record that frmSettings_Load
            ' selected.
            InputAdd(Settings, "stg", 2, True)
            InputUpdate(1)
        End If
        ' Compared against the PrevData snapshot from frmSettings_Load, using the same
        ' concatenation order. Any difference means the connection must be rebuilt.
        If PrevData <> txtPort.Text & txtIPAddress.Text & JStrL(CLng(GetBoolInt(chkAuto.Checked))) & txtLocalPath.Text & JStrL(CLng(GetBoolInt(chkLocal.Checked))) & JStrL(CLng(GetBoolInt(chkServer.Checked))) & JStrL(CLng(GetBoolInt(chkCloud.Checked))) & txtAccountNumber.Text & txtAccountPassword.Text Then
            ' Waits for a running timer handler to finish, pumping messages so it can complete.
            ' The timers are then disabled before the connection is torn down.
            While gInTimer = True
                Application.DoEvents()
            End While
            frmMain.TimerCheckCalendar.Enabled = False
            frmMain.TimerMessage.Enabled = False
            If gEmployeeID > 0 Then
                frmMain.Logout()
            End If
            ' New settings are written before Disconnect and LoadFromRegistry. The reload then
            ' reads the updated file.
            Savesettings()
            Disconnect()
            SQLitening.slSetProcessMods("Ln")
            LoadFromRegistry()
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        On Error Resume Next
        Save()
        ' Save has already set IsSaved, so the Closing handler will not ask again.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tests only the server settings. The timers are paused, and a trial connection is made with
    ''' the typed address and port, or "auto" with port 0.
    ''' </summary>
    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        On Error Resume Next
        If chkServer.Checked Then
            Dim PrevEnabled As Boolean = PrinoZa.frmMain.TimerCheckCalendar.Enabled
            PrinoZa.frmMain.TimerCheckCalendar.Enabled = False
            PrinoZa.frmMain.TimerMessage.Enabled = False
            Disconnect()
            Dim ip As String = "auto"
            Dim datain As String
            Dim Port As String = ""
            If chkAuto.Checked = False Then
                ip = txtIPAddress.Text
                Port = txtPort.Text
            End If
            SQLitening.slSetProcessMods("E")
            datain = ""
            Dim result As Integer = SQLitening.slsConnect(ip, Val(Port), datain, "")
            ' A return of 0 from slsConnect is treated as success.
            If (result = 0) Then
                MsgBox("Connection Successful")
            Else
                MsgBox("Connection Failed")
            End If
            Disconnect()
            SQLitening.slSetProcessMods("e")
            ' Both timers are restored from the calendar timer's earlier state, and gInTimer is
            ' cleared for the wait loop in Save.
            PrinoZa.frmMain.TimerCheckCalendar.Enabled = PrevEnabled
            PrinoZa.frmMain.TimerMessage.Enabled = PrevEnabled
            gInTimer = False
        End If
    End Sub


    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchHelp("h_setup.html#settings", "")
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim openDlg As New OpenFileDialog
        Dim FileDate As Long
        Dim Name As String = ""
        Dim Ext As String = ""

        openDlg.FilterIndex = 2
        openDlg.RestoreDirectory = True

        If openDlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            FileDate = GetFileInfo(openDlg.FileName, Name, Ext)
            ' A file named ER_Database.accdb, in any case, is passed to UpgradeERStats. Otherwise
            ' the only action is the empty-file message when GetFileInfo returns 0.
            If UCase(Path.GetFileName(openDlg.FileName)) = UCase("ER_Database.accdb") Then
                UpgradeERStats(openDlg.FileName)
            ElseIf FileDate = 0 Then
                MsgBox("The file is empty.")
            End If

        End If
    End Sub


    Private Sub chkShared_CheckedChanged(sender As Object, e As EventArgs) Handles chkShared.CheckedChanged

    End Sub

    Private Sub btnCheckDatabase_Click(sender As Object, e As EventArgs) Handles btnCheckDatabase.Click
        ShowWaitMessage("Checking Database Integrity", True)
        CheckFormTables()
        ShowWaitMessage("", False)
    End Sub

    Private Sub btnOveride_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub chkEditDSS_CheckedChanged(sender As Object, e As EventArgs) Handles chkEditDSS.CheckedChanged
        ' Takes effect immediately, without going through Save.
        gEditDSS = chkEditDSS.Checked
    End Sub

    Private Sub TabPage6_Click(sender As Object, e As EventArgs) Handles TabPage6.Click

    End Sub

    ''' <summary>
    ''' Shift+D reveals the developer panel and sets gOfficial to 1. The same check sits on several
    ''' controls so it works whichever of them has focus.
    ''' </summary>
    Private Sub TabPage6_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles TabPage6.PreviewKeyDown
        If e.Shift And e.KeyCode = Keys.D Then
            pnlDeveloper.Visible = True
            gOfficial = 1
        End If
    End Sub


    Private Sub btnHelp_KeyDown(sender As Object, e As KeyEventArgs) Handles btnHelp.KeyDown

        If e.Shift And e.KeyCode = Keys.D Then
            pnlDeveloper.Visible = True
            gOfficial = 1
        End If
    End Sub


    Private Sub btnSave_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSave.KeyDown

        If e.Shift And e.KeyCode = Keys.D Then
            pnlDeveloper.Visible = True
            gOfficial = 1
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged

    End Sub

    Private Sub RadioButton1_KeyDown(sender As Object, e As KeyEventArgs) Handles RadioButton1.KeyDown

        If e.Shift And e.KeyCode = Keys.D Then
            pnlDeveloper.Visible = True
            gOfficial = 1
        End If
    End Sub

    Private Sub chkAddOutletPrefix_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddOutletPrefix.CheckedChanged
        ' Adds the prefix column if needed, then stores the prefix on the last row returned from
        ' toutletactivity. ID stays 0 when the table has no rows.
        If CheckTableExsists("toutletactivity") Then
            If ColumnNameExists("toutletactivity", "prefix") = False Then
                ExeQuery("ALTER TABLE toutletactivity ADD prefix")
            End If
            Dim Prefix As String = ""
            If chkAddOutletPrefix.Checked Then
                ' When checked, the prefix is the hex form of the key derived from gOutletName.
                ' When unchecked it is empty, which clears the prefix.
                Prefix = Hex(functionGetKeyFromString(gOutletName))
            End If
            Dim ID As Long = 0
            SelQuery("SELECT * FROM toutletactivity")
            While slsGetRow()
                ID = Val(InputGet("id"))
            End While
            InputClear("toutletactivity")
            InputAdd(Prefix, "prefix")
            InputUpdate(ID)
        End If
    End Sub


    ''' <summary>
    ''' Replaces every occurrence of the find text in the service form found by txtIDCode and saves
    ''' it back. Nothing is written when the text is absent or ID is -1.
    ''' </summary>
    Private Sub btnPatch_Click(sender As Object, e As EventArgs) Handles btnPatch.Click
        Dim ID As Long
        Dim Data As String = GetServiceForm(ID, txtIDCode.Text)
        If Data.IndexOf(Trim(txtFind.Text)) >= 0 Then
            Data = Replace(Data, Trim(txtFind.Text), Trim(txtReplace.Text), 1)
            If ID <> -1 Then
                InputClear("tform")
                InputAdd(Data, "data", 2, True)
                InputUpdate(ID)
                MsgBox("Successful Patch")
            End If
        End If
    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        On Error Resume Next
        ' Writes the service form found by txtIDCode to code.txt in gTempPath and opens it in
        ' Notepad.
        Dim sw As StreamWriter = File.CreateText(gTempPath & "code.txt")
        Dim ID As Long
        sw.Write(GetServiceForm(ID, txtIDCode.Text))
        sw.Close()
        OpenProcess(gTempPath & "code.txt", "notepad.exe")

    End Sub

    Private Sub btnImportData_Click(sender As Object, e As EventArgs) Handles btnImportData.Click
        frmMatchTables.ShowDialog()
    End Sub

    ''' <summary>
    ''' Exports every tcasenote row as notes.csv on the desktop. Title and note pass through
    ''' CorrectDataInput before being joined with commas.
    ''' </summary>
    Private Sub btnNotes_Click(sender As Object, e As EventArgs) Handles btnNotes.Click
        Dim WriteOut As String = ""
        WriteOut &= "id,date,client_id,title,note,readonly,shared_id" & vbCrLf
        SelQuery("SELECT * FROM tcasenote")
        While slsGetRow()
            WriteOut &= InputGet("id") & ","
            WriteOut &= InputGet("date") & ","
            WriteOut &= InputGet("client_id") & ","
            WriteOut &= CorrectDataInput(InputGet("title", 1), True) & ","
            WriteOut &= CorrectDataInput(InputGet("note", 1, True), True) & ","
            WriteOut &= InputGet("readonly", 1) & ","
            WriteOut &= InputGet("shared_id", 9) & vbCrLf
        End While
        saveTextFile(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\notes.csv", WriteOut)
    End Sub

    Private Sub pnlSetting_Paint(sender As Object, e As PaintEventArgs) Handles pnlSetting.Paint

    End Sub

    Private Sub chkViewImportDEX_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnImportDEX_Html_Click(sender As Object, e As EventArgs) Handles btnImportDEX_Html.Click
        frmMain.LoadDexHtmlFile(txtPathDEX.Text)
    End Sub

    Private Sub btnDecryptSyncFiles_Click(sender As Object, e As EventArgs) Handles btnDecryptSyncFiles.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            DecryptSyncFilesDirectory(FolderBrowserDialog1.SelectedPath)
        End If
    End Sub

    ''' <summary>
    ''' ENC1(...) and ENC2(...) markers are replaced by InputEncrypt of their contents, with mode 1
    ''' or 2, before the query runs. A marker without a closing parenthesis stops the substitution
    ''' and is sent as is.
    ''' </summary>
    Private Sub btnExeSQL_Click(sender As Object, e As EventArgs) Handles btnExeSQL.Click
        Dim SQLQuery As String
        SQLQuery = txtExeSQL.Text
        While SQLQuery.IndexOf("ENC1(") >= 0
            Dim Index1 As Integer = SQLQuery.IndexOf("ENC1(")
            If Index1 >= 0 Then
                Dim Index2 As Integer = SQLQuery.IndexOf(")", Index1)
                If Index2 < 0 Then Exit While
                ' IndexOf is zero-based and Mid is one-based. For "x=ENC1(abc)", Index1 is 2 and
                ' Index2 is 10. Mid(…,1,2) gives "x=", Mid(…,8,3) gives "abc", and Mid(…,12) gives
                ' the text after ")".
                SQLQuery = Mid(SQLQuery, 1, Index1) & InputEncrypt(Mid(SQLQuery, Index1 + 5 + 1, Index2 - Index1 - 5), 1) & Mid(SQLQuery, Index2 + 2)
            End If
        End While
        While SQLQuery.IndexOf("ENC2(") >= 0
            Dim Index1 As Integer = SQLQuery.IndexOf("ENC2(")
            If Index1 >= 0 Then
                Dim Index2 As Integer = SQLQuery.IndexOf(")", Index1)
                If Index2 < 0 Then Exit While
                SQLQuery = Mid(SQLQuery, 1, Index1) & InputEncrypt(Mid(SQLQuery, Index1 + 5 + 1, Index2 - Index1 - 5), 2) & Mid(SQLQuery, Index2 + 2)
            End If
        End While
        ExeQuery(SQLQuery)
    End Sub

    Private Sub btnCheckTable_Click(sender As Object, e As EventArgs) Handles btnCheckTable.Click
        frmMain.TableExchange(Format(dateTableCheck.Value, "yyyy-MM-dd HH:mm:ss"))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        GC.Collect()
        CloseDatabase()
    End Sub
    Private Sub btnRemoveDuplicates_Click(sender As Object, e As EventArgs) Handles btnRemoveDuplicates.Click
        Dim Total As Long = RemoveDuplicates()
        If Total > 0 Then
            MsgBox(Str$(Total) & " Duplicate Records have been Merged")
        End If
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim mySaveFileDialog As New SaveFileDialog()
        ' Exports table changes from the past 365 days to the chosen .sync file.
        Dim FromTime As Date = Date.Now.AddDays(-365)
        mySaveFileDialog.FileName = "file.sync"

        If mySaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
            SendTable(Format(FromTime, "yyyy-MM-dd HH:mm:ss"), mySaveFileDialog.FileName)
        End If

    End Sub

    Private Sub btnReIndex_Click(sender As Object, e As EventArgs) Handles btnReIndex.Click
        ReindexUserRecords()
    End Sub

    Private Sub btnImportSync_Click(sender As Object, e As EventArgs) Handles btnImportSync.Click

        Dim myOpenFileDialog As New OpenFileDialog()

        If myOpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
            ' The same 365-day window as btnExport_Click is used when reading the chosen file
            ' back.
            Dim FromTime As Date = Date.Now.AddDays(-365)
            RecieveTable(Format(FromTime, "yyyy-MM-dd HH:mm:ss"), myOpenFileDialog.FileName)
        End If

    End Sub
End Class

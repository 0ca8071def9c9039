Imports System.Net
Imports System.Net.Sockets
Imports Backup
Imports PrinoZa
Imports PrinoZa.mdlDatabase
Imports PrinoZa.mdlGlobal
Imports PrinoZa.SQLitening
Imports Xunit

''' <summary>
''' Each test builds throwaway data folders with NewDataFolder, runs Backup in a separate mono
''' process through RunChild, and then checks the files it left. Child clicks one frmRecover button
''' and answers the dialogs. The recover paths finish with End, which stops the whole program, so
''' they cannot run inside the test process.
''' </summary>
Public Class RecoverTests
    ' The test assembly's own folder (CodeBase: the runner may run a shadow copy).
    Private Shared ReadOnly Here As String = Path.GetDirectoryName(New Uri(GetType(Child).Assembly.CodeBase).LocalPath)

    ''' <summary>
    ''' A data folder as PrinoZa leaves it: the registry's DatabasePath (Mono keeps HKLM in files
    ''' under reg\), settings.ini, and database\database.sld with database\backup\.
    ''' </summary>
    Private Shared Function NewDataFolder(Optional ByVal Settings As String = "") As String
        ' GetRandomFileName gives a random folder name on each call, so the two folders that one
        ' test makes (d and b) are separate trees.
        Dim d As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' Start points MONO_REGISTRY_PATH at d\reg, so LoadFromRegistry's
        ' Registry.LocalMachine.OpenSubKey("Software\CSMFlex") reads the DatabasePath written
        ' below, which is d itself.
        Directory.CreateDirectory(Path.Combine(d, "reg", "LocalMachine", "software", "csmflex"))
        Directory.CreateDirectory(Path.Combine(d, "database", "backup"))
        File.WriteAllText(Path.Combine(d, "reg", "LocalMachine", "software", "csmflex", "values.xml"),
                          "<values><value name=""DatabasePath"" type=""string"">" & d & "</value></values>")
        ' LocalDatabase=-1 makes LoadFromRegistry set gLocalMode to True. With no DatabasePath
        ' key, InputGetFromString returns "" and gDatabasePath falls back to d\database. Settings
        ' follows the first line, for example the MainSite and cloud account of the cloud test.
        File.WriteAllText(Path.Combine(d, "settings.ini"), "LocalDatabase=-1;;" & vbCrLf & Settings)
        ' The marker text "current" lets a test tell whether database.sld was replaced and whether
        ' the old copy moved to backup\database.reverse.
        File.WriteAllText(Path.Combine(d, "database", "database.sld"), "current")
        Return d
    End Function

    ''' <summary>
    ''' Starts a program on the data folder's registry; its error output (Mono's noise when End
    ''' finalizes open forms) is read and dropped.
    ''' </summary>
    Private Shared Function Start(ByVal FileName As String, ByVal Arguments As String, ByVal Data As String) As Process
        ' Standard output is redirected so RunChild can read what Child prints. Standard error is
        ' redirected so it can be drained.
        Dim Info As New ProcessStartInfo(FileName, Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        ' This is set for the started process only, so each child reads the registry of its own
        ' data folder.
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Data, "reg")
        Dim p As Process = Process.Start(Info)
        ' Standard error is read asynchronously with no handler attached, so its lines are
        ' consumed and dropped.
        p.BeginErrorReadLine()
        Return p
    End Function

    ''' <summary>Runs Child in another process on the data folder; returns what its messages said.</summary>
    Private Shared Function RunChild(ByVal Data As String, ParamArray Args() As String) As String
        ' The test assembly is started under mono with every argument quoted, so paths with spaces
        ' stay one argument. For example, RunChild(d, "btnRecoverFromFile", b) passes the button
        ' name as args(0) and b as the last argument, which Child gives to the folder dialog.
        Using p As Process = Start("mono", String.Join(" ", {Path.Combine(Here, "Backup.Tests.exe")}.Concat(Args).Select(Function(a) """" & a & """")), Data)
            ' The read starts before the wait, so output the child prints is taken while it runs
            ' rather than only after it exits.
            Dim Said = p.StandardOutput.ReadToEndAsync()
            ' After 60 seconds the child is killed. Said then holds only what it printed so far,
            ' and the Contains checks fail.
            If Not p.WaitForExit(60000) Then p.Kill()   ' a dialog left unanswered
            Return Said.Result
        End Using
    End Function

    <Fact>
    Sub RecoverFromFileReplacesTheDatabaseAndKeepsTheReverse()
        ' d is the folder being recovered. b only serves as the folder the dialog returns, holding
        ' csm_flex_database.backup and csm_flex_files_backup.
        Dim d As String = NewDataFolder(), b As String = NewDataFolder()
        File.WriteAllText(Path.Combine(b, "csm_flex_database.backup"), "saved")
        Directory.CreateDirectory(Path.Combine(b, "csm_flex_files_backup"))
        File.WriteAllText(Path.Combine(b, "csm_flex_files_backup", "a.txt"), "file")

        Dim Said As String = RunChild(d, "btnRecoverFromFile", b)

        Assert.Contains("Recovery Completed", Said)
        Assert.Equal("saved", File.ReadAllText(Path.Combine(d, "database", "database.sld")))
        Assert.Equal("current", File.ReadAllText(Path.Combine(d, "database", "backup", "database.reverse")))
        ' The contents of csm_flex_files_backup land in database\files.
        Assert.True(File.Exists(Path.Combine(d, "database", "files", "a.txt")))
    End Sub

    <Fact>
    Sub RecoverFromFileSaysSoWhenTheBackupIsMissing()
        ' b holds no csm_flex_database.backup, so the recovery must stop before touching d's
        ' database.sld.
        Dim d As String = NewDataFolder(), b As String = NewDataFolder()

        Assert.Contains("Unable to locate the file csm_flex_database.backup", RunChild(d, "btnRecoverFromFile", b))
        Assert.Equal("current", File.ReadAllText(Path.Combine(d, "database", "database.sld")))
    End Sub

    <Fact>
    Sub InternalSelectListsOnlyDatabaseBackupsNewestFirst()
        Dim d As String = NewDataFolder()
        ' The three Database files get different write times and one Files backup is added. The
        ' expected order follows write time, newest first (02, 01, 03), not the name, and the
        ' Files entry must be left out.
        For Each Entry In {"Database01.bak|2024-01-02", "Database02.bak|2024-02-10", "Database03.bak|2023-12-01", "Files02.bak|2024-03-01"}
            Dim p As String = Path.Combine(d, "database", "backup", Entry.Split("|")(0))
            File.WriteAllText(p, "")
            File.SetLastWriteTime(p, Date.Parse(Entry.Split("|")(1)))
        Next
        ' frmInternalSelect runs in this process and reads frmMain.gDatabasePath, so the path is
        ' set directly rather than through LoadFromRegistry.
        frmMain.gDatabasePath = Path.Combine(d, "database")

        Using f As New frmInternalSelect
            f.Show()
            ' Each item's Tag holds a full path, so only the file names are compared.
            Dim Listed = CType(f.Controls("lvFiles"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) Path.GetFileName(i.Tag))
            Assert.Equal({"Database02.bak", "Database01.bak", "Database03.bak"}, Listed)
        End Using
    End Sub

    ' A backup that PrinoZa's own Backup makes, recovered as Recover From Internal Backup does.
    <Fact>
    Sub RecoverFromInternalBackupRestoresTheBackupPrinoZaMade()
        ' PrinoZa's database in the data folder, with its administrator, backed up by PrinoZa.
        Dim d As String = NewDataFolder()
        ' The marker file is removed so that PrinoZa, loaded into this test process, makes its own
        ' database at that path.
        File.Delete(Path.Combine(d, "database", "database.sld"))
        PrinoZa.mdlDatabase.gLocalPath = d
        PrinoZa.mdlDatabase.gLocalMode = True
        gLocalDatabasePath = d & "\database"
        gWebMode = 0
        Reconnect(0)
        Assert.True(CreateDatabase())
        UpdateTables()
        ' The first administrator is created through frmEmployee in mode 1 with a new g2ndKey.
        ' This gives the restored database a login to check afterwards.
        g2ndKey = GenerateKey()
        gEmployeeMode = 1
        Using f As New frmEmployee
            f.Show()
            f.txtFirstName.Text = "Ada"
            f.txtLastName.Text = "Admin"
            f.txtUsername.Text = "admin"
            f.txtPassword.Text = "secret1"
            f.txtCPassword.Text = "secret1"
            f.cmbCreate.PerformClick()
        End Using
        ' PrinoZa's own Backup writes into database\backup, the folder that frmInternalSelect
        ' lists.
        mdlBackup.Backup(False)
        ' The connection is closed and the open flag cleared before the child replaces
        ' database.sld, so the Reconnect further down opens the restored file afresh.
        slClose()
        gLocalMainOpen = False
        File.WriteAllText(Path.Combine(d, "database", "database.sld"), "broken")

        ' Only the button name is passed and no folder dialog is answered. Child selects the
        ' first, newest entry in frmInternalSelect.
        Assert.Contains("Recovery Completed", RunChild(d, "btnRecoverFromInternalBackup"))
        Assert.Equal("broken", File.ReadAllText(Path.Combine(d, "database", "backup", "database.reverse")))
        Reconnect(0)
        ' The login made before the backup works again, so the backup's contents came back rather
        ' than only a file.
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
    End Sub

    <Fact>
    Sub RecoverFromCloudBackupRestoresTheDatabaseSent()
        ' Port 0 lets the system pick a free port. The listener stops at once so the Python site
        ' can bind that port.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Dim Site As String = "http://127.0.0.1:" & Port & "/"
        Dim d As String = NewDataFolder("MainSite=" & Site & ";;CloudAccountNumber=1001;;CloudAccountPassword=pw;;")
        Dim Stub As String = Path.GetFullPath(Path.Combine(Here, "../../../../../stubs/VendorSite/vendorsite.py"))
        Using Server As Process = Start("python3", Stub & " " & Port & " " & Path.Combine(d, "site"), d)
            Try
                Using c As New WebClient
                    ' As PrinoZa's SendSyncedDatabase: ask for a file name, then upload the archive.
                    Dim Name As String = Nothing
                    ' The site may not be listening yet, so the request is tried up to 50 times,
                    ' 100 ms apart, about five seconds in all.
                    For i = 1 To 50
                        Try
                            ' These values are ToHex of the settings: "1001" gives 31303031
                            ' because Asc("1") = 49 = &H31 and Asc("0") = &H30. "pw" gives 7077
                            ' and sync_cid "1" gives 31.
                            Name = frmMain.InputGetFromString(c.DownloadString(Site & "gcd_send_db_syncinfo.php?rc=&acn=31303031&acp=7077&sync_cid=31"), "filename")
                            Exit For
                        Catch ex As WebException
                            Threading.Thread.Sleep(100)
                        End Try
                    Next
                    ' The archive holds database.sld alone, encrypted with WinZip AES-256 under
                    ' the same password that frmCloudRecover extracts the first entry with.
                    Using Zip As New Ionic.Zip.ZipFile
                        Zip.Password = "ZIP_PASSWORD_PLACEHOLDER"
                        Zip.Encryption = Ionic.Zip.EncryptionAlgorithm.WinZipAes256
                        Zip.AddEntry("database.sld", "sent")
                        Zip.Save(Path.Combine(d, Name))
                    End Using
                    ' After the upload, frmCloudRecover's receive call can name this archive and
                    ' download it from gcd_sync_database/.
                    c.UploadFile(Site & "gcd_upload_db_sync.php", Path.Combine(d, Name))
                End Using

                Assert.Contains("Recovery Completed", RunChild(d, "btnRecoverCloudBackup"))
                Assert.Equal("sent", File.ReadAllText(Path.Combine(d, "database", "database.sld")))
                ' The previous "current" copy was kept as database.reverse before the downloaded
                ' database replaced it.
                Assert.Equal("current", File.ReadAllText(Path.Combine(d, "database", "backup", "database.reverse")))
            Finally
                ' The site process is stopped even when an assert fails, so no server is left on
                ' the port.
                If Not Server.HasExited Then Server.Kill()
            End Try
        End Using
    End Sub
End Class

''' <summary>
''' Gives the user four ways out: restore from a chosen folder, open the internal-backup or
''' cloud-recovery dialogs, or quit. The folder restore copies the backed-up database over the live
''' one, then restores the attached files. Before each overwrite it keeps the current file as a
''' .reverse copy. It relies on frmMain for the database path, the local-mode flag and its file
''' helpers, and ends the whole application after a successful restore.
''' </summary>
Public Class frmRecover

    ''' <summary>
    ''' If the folder dialog is cancelled, vBackupDirectory stays empty and nothing else runs. The
    ''' Yes/No confirmation appears only when both the current and the backup database exist; with
    ''' no current database the restore goes ahead without asking.
    ''' </summary>
    Private Sub btnRecoverFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecoverFromFile.Click
        Dim vBackupDirectory As String = ""
        Dim vDbMessage As String
        Dim vDbFilesFolder As String
        Dim vDbFileDate As Date
        Dim vFileSize As String

        Dim vDirDialog As New FolderBrowserDialog
        vDirDialog.RootFolder = Environment.SpecialFolder.Desktop
        vDirDialog.SelectedPath = "c:\"
        vDirDialog.Description = "Select your backup directory"

        If vDirDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            vBackupDirectory = frmMain.ConvertToUncPath(vDirDialog.SelectedPath)
        End If

        vDirDialog = Nothing        'release the memory

        Try

            If Len(vBackupDirectory) > 0 Then

                'check if current database exists before overwriting
                If System.IO.File.Exists(frmMain.gDatabasePath & "\database.sld") And System.IO.File.Exists(vBackupDirectory & "\csm_flex_database.backup") Then
                    ' vDbFileDate is reused for both files, so each message line must be built
                    ' straight after its own GetFileSize call.
                    vFileSize = frmMain.GetFileSize(frmMain.gDatabasePath & "\database.sld", vDbFileDate)

                    vDbMessage = "The current database file date is " & Format(vDbFileDate, "D") & " and file size is " & vFileSize & " bytes." & vbCrLf & vbCrLf

                    vFileSize = frmMain.GetFileSize(vBackupDirectory & "\csm_flex_database.backup", vDbFileDate)

                    vDbMessage = vDbMessage & "The backup database file date is " & Format(vDbFileDate, "D") & " and file size is " & vFileSize & " bytes." & vbCrLf & vbCrLf
                    vDbMessage = vDbMessage & "Do you wish to overwrite the current database with the backup database?"

                    If MsgBox(vDbMessage, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub            'get outta here
                    End If
                End If

                'database first
                If System.IO.File.Exists(vBackupDirectory & "\csm_flex_database.backup") Then
                    If System.IO.File.Exists(frmMain.gDatabasePath & "\database.sld") Then
                        ' The old database is saved as backup\database.reverse, replacing any
                        ' earlier one. If that subfolder is missing, Copy throws into the Catch
                        ' before the live database is touched.
                        System.IO.File.Copy(frmMain.gDatabasePath & "\database.sld", frmMain.gDatabasePath & "\backup\database.reverse", True)
                    End If

                    ' The database is replaced before the files step, so a later failure still
                    ' leaves the restored database in place.
                    System.IO.File.Copy(vBackupDirectory & "\csm_flex_database.backup", frmMain.gDatabasePath & "\database.sld", True)
                Else
                    MsgBox("Error: Unable to locate the file csm_flex_database.backup")
                    Exit Sub            'get outta here
                End If

                'files second
                vDbFilesFolder = frmMain.gDatabasePath

                ' Non-local mode swaps "\database" for "\files" (\\srv\share\database becomes
                ' \\srv\share\files); Replace changes every occurrence. Local mode appends \files
                ' instead (C:\data becomes C:\data\files).
                If Not frmMain.gLocalMode Then
                    vDbFilesFolder = Replace(vDbFilesFolder, "\database", "\files")
                Else
                    vDbFilesFolder = vDbFilesFolder & "\files"
                End If

                If System.IO.Directory.Exists(vBackupDirectory & "\csm_flex_files_backup") Then
                    ' The folder form of the backup is preferred. Overwrite True merges it into
                    ' the existing folder, so files absent from the backup remain.
                    My.Computer.FileSystem.CopyDirectory(vBackupDirectory & "\csm_flex_files_backup", vDbFilesFolder, True)
                ElseIf System.IO.File.Exists(vBackupDirectory & "\csm_flex_files.backup") Then
                    'just in case someone uses an old backup file(older version)
                    If System.IO.File.Exists(frmMain.gDatabasePath & "\files.sld") Then
                        System.IO.File.Copy(frmMain.gDatabasePath & "\files.sld", frmMain.gDatabasePath & "\backup\files.reverse", True)
                    End If

                    ' The single-file form restores into files.sld in the database folder, not
                    ' into vDbFilesFolder.
                    System.IO.File.Copy(vBackupDirectory & "\csm_flex_files.backup", frmMain.gDatabasePath & "\files.sld", True)
                Else
                    ' The database has already been restored at this point, even though the files
                    ' step fails.
                    MsgBox("Error: Unable to locate the file csm_flex_files.backup")
                    Exit Sub
                End If

                ' End after this message stops the application immediately, so control never
                ' returns to this form.
                MsgBox("Recovery Completed")

                End

            End If

        Catch ex As Exception
            ' Steps that finished before the exception are not undone.
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnRecoverFromInternalBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecoverFromInternalBackup.Click
        ' Shown modally with this form as owner.
        frmInternalSelect.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' End terminates the whole application, not just this form.
    ''' </summary>
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        End
    End Sub

    Private Sub btnRecoverCloudBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecoverCloudBackup.Click
        frmCloudRecover.ShowDialog(Me)
    End Sub
End Class

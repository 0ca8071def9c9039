' Keeps database backups on a schedule stored in backup.ini. Backup reads four markers from that
' file: CurrentBackup, LastBackup, LastDayBackup and CDate. If 15 minutes have passed since the
' last copy, or Force is set, it makes a quick copy. It runs a daily pass when 24 hours have
' passed, or when a backup password is set and CDate calls for one. The daily pass cycles numbered
' slots 1 to 15 and rewrites the ini. ShowCloud opens the note dialog for cloud backup details.
' Both routines use On Error Resume Next, so a failing statement is skipped and execution
' continues.
Imports System.IO
Imports SQLitening

Module mdlBackup
    Private BackupName As String = "Database00.bak"
    ''' <summary>
    ''' The dialog fields are set before the employee check, so they change even when no dialog
    ''' opens. The dialog's owner is frmSettings while that form is visible, and frmCloudDetails
    ''' otherwise.
    ''' </summary>
    Public Sub ShowCloud()
        On Error Resume Next
        ResetReport()
        frmNote.FormType = 1
        frmNote.CaseNoteID = 0
        frmNote.ReportID = -1000
        frmNote.Service = "Cloud Backup Details"
        If gEmployeeID = 0 Then Exit Sub
        If frmSettings.Visible Then
            Call frmNote.ShowDialog(frmSettings)
        Else
            Call frmNote.ShowDialog(frmCloudDetails)
        End If
    End Sub
    ''' <summary>
    ''' Force bypasses only the 15-minute throttle on the quick copy. The daily pass still needs its
    ''' own conditions.
    ''' </summary>
    Public Sub Backup(Optional ByVal Force As Boolean = False)
        On Error Resume Next
        Dim Path As String = ""
        Dim lPath As String = ""
        If gLocalMode Then
            lPath = gLocalDatabasePath & "\"
            ' A fresh ini holds "0" sentinels and no CDate key, so the first run takes both the
            ' quick path and the first-slot path.
            If Not File.Exists(lPath & "backup.ini") Then
                saveTextFile(lPath & "backup.ini", "LastBackup=0;;" & vbCrLf & "LastDayBackup=0;;" & vbCrLf & "CurrentBackup=0;;")
            End If
            If Not Directory.Exists(lPath & "\backup") Then
                Directory.CreateDirectory(lPath & "\backup")
            End If
            Path = lPath
        Else
            ' Outside local mode, the relative names "backup.ini" and "database\" are handed to
            ' the sls calls instead of a local folder.
            Path = ""
            lPath = "database\"
        End If
        Dim Inpt As String = ""
        Reconnect(0)
        Dim Current As Integer
        Dim Last As String
        Dim NewBackup As Date
        Dim [CDate] As String
        Dim LastDay As String
        Dim NewDayBackup As Date
        Dim ts As Integer
        Dim tsC As Integer
        Dim EndDate As Date

        slsGetFile(Path & "backup.ini", Inpt, "")
        ' Val of a missing or blank value yields 0, which counts as a first run.
        Current = Val(InputGetFromString(Inpt, "CurrentBackup"))
        Last = InputGetFromString(Inpt, "LastBackup")
        NewBackup = Date.Now
        ' The "0" sentinel means never. If Date.Parse throws, the error is skipped and NewBackup
        ' stays at Now.
        If Last <> "0" Then
            NewBackup = Date.Parse(Last)
        End If
        [CDate] = InputGetFromString(Inpt, "CDate")
        If Len(Trim([CDate])) = 0 Then [CDate] = "0000-00-00 00:00:00"
        LastDay = InputGetFromString(Inpt, "LastDayBackup")
        NewDayBackup = Date.Now
        If LastDay <> "0" Then
            NewDayBackup = Date.Parse(LastDay)
        End If
        ts = 0
        If Last <> "0" Then
            ' ts is the number of minutes since the last quick copy. For example, a copy at 10:00
            ' checked at 10:20 gives 20, which is at least 15, so a new copy is made.
            ts = DateDiff(DateInterval.Minute, NewBackup, Date.Now)
        End If
        tsC = 0
        If Not IsNothing(gBackupPassword2) Then
            If gBackupPassword2.Length > 0 Then
                ' Without a stored CDate, tsC is forced to 24 so that the daily pass runs. CDate
                ' is later written back exactly as it was read.
                If [CDate] <> "0000-00-00 00:00:00" Then
                    EndDate = Date.Parse([CDate])
                    tsC = DateDiff(DateInterval.Hour, EndDate, Date.Now)
                Else
                    tsC = 24
                End If
            End If
        End If
        If (Last = "0") Or (ts >= 15) Or Force Then
            If gLocalMode Then
                ' The old copy is deleted first because File.Copy does not overwrite an existing
                ' file.
                File.Delete(lPath & "backup\Database00.bak")
                File.Copy(gLocalDatabasePath & "\database.sld", lPath & "backup\Database00.bak")
            Else
                slGetStatus(999)
            End If
            NewBackup = Date.Now
        End If
        If LastDay <> "0" Then
            ' ts now holds hours since LastDayBackup. When LastDay is "0", ts keeps the minute
            ' count from above.
            ts = DateDiff(DateInterval.Hour, NewDayBackup, Date.Now)
        End If
        If (Current = 0) Or (ts >= 24) Or (tsC >= 24) Then
            Dim WasFirst As Boolean = (Current = 0)
            Current = Current + 1
            ' The slot counter wraps from 15 back to 1. Current 15 becomes 16 and is reset to 1.
            If Current > 15 Then Current = 1
            ' When only tsC triggered the pass, no numbered copy is made; the settings are just
            ' reloaded and the ini is rewritten.
            If WasFirst Or (ts >= 24) Then
                If gLocalMode Or gVersionServer <= 2.17 Then
                    ' The Files copies are made only when status 51 is below 41943040 and the old
                    ' file system is in use outside local mode.
                    If slGetStatus(51) < 41943040 Then
                        Reconnect(1)
                        If gNewFileSyetm = False And gLocalMode = False Then
                            slsCopyDatabase(lPath + "backup\Files" + JStrL(Current) + ".bak", "", "")
                            slsCopyDatabase(lPath & "backup\Files00.bak", "", "")
                        End If
                    End If
                    Reconnect(0)

                    InputCloseSelect(0)
                    ' VACUUM compacts the SQLite database before it is copied to the Database slot
                    ' named with JStrL(Current).
                    ExeQueryT("VACUUM", 0, False)
                    slsCopyDatabase(lPath + "backup\Database" + JStrL(Current) + ".bak", "", "")
                Else
                    If gNewFileSyetm = False Then slGetStatus(1000)
                    ' Server-side slot copy: for example, Current 3 requests status 1003.
                    slGetStatus(1000 + Current)
                End If
            End If
            InputSelectIDT("trwd", 1, 0, 0)
            Dim al As String = InputGet("back", 2, False, 0)

            gBackupPassword = "YOUR_BACKUP_PASSWORD"
            ' gBackupPassword2 is refreshed here, so the next call's tsC check uses the current
            ' setting.
            gBackupPassword2 = InputGet("backp", 2, False, 0)
            NewDayBackup = Date.Now

            Inpt = ""
            Inpt = Inpt & "CDate=" & [CDate] & ";;" & vbNewLine
            Inpt += "CurrentBackup=" + JStrL(Current) + ";;" + vbNewLine
            ' LastBackup is Now if a quick copy ran in this call; otherwise it is the parsed
            ' earlier time.
            Inpt = Inpt & "LastBackup=" & Format(NewBackup, "yyyy-MM-dd HH:mm:ss") & ";;" & vbNewLine
            Inpt = Inpt & "LastDayBackup=" & Format(NewDayBackup, "yyyy-MM-dd HH:mm:ss") & ";;" & vbNewLine
            Inpt = Inpt & "Alpha=" & ToHex(al) & ";;"
            Inpt = Inpt & "Beta=" & ToHex(gBackupPassword) & ";;"
            Reconnect(0)
            ' In public-domain mode, neither the ini is saved nor the external backup started, so
            ' the next call re-evaluates the same markers.
            If Not gPublicDomain Then
                slsPutFile(Path & "backup.ini", Inpt, "C")
                If Len(al) > 0 Then
                    ' A setting that starts with A or B starts an external backup. On the server
                    ' this is status 60; locally, backup.exe is launched with -s unless gWebMode
                    ' is 1, after pending UI events are processed.
                    If Mid(al, 1, 1) = "A" Or Mid(al, 1, 1) = "B" Then
                        If gLocalMode = False Then
                            slGetStatus(60)
                        Else
                            If gWebMode <> 1 Then
                                Application.DoEvents()
                                OpenProcess("-s", Environment.CurrentDirectory & "\backup.exe")
                            End If
                        End If
                    End If
                End If
            End If
            InputCloseSelect(0)
        End If
    End Sub
End Module

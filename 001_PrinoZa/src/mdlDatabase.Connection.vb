' Wraps SQLitening so the rest of the program can run SQL against either the main database or the
' files database, in server mode through slsConnect or in local mode from gLocalDatabasePath.
' ExeQuery, SelQuery and their T variants wait on the shared flags gInTimer, gExeQuery and
' gSelQuery, call Reconnect to open the right database, then hand the SQL to SQLitening. Local
' mode coordinates processes through lock files: CheckLockFile claims one by writing a
' Unix-seconds stamp, and CheckLocalOK waits on another holder's lock. ConnectDatabase runs
' startup: connect, create or update tables, show the login or employee dialogs, then enable
' features. DeletePerson and ChangeClientIDService apply one client's delete or reassignment
' across fixed tables and the type-2 form tables.
Imports PrinoZa.SQLitening
Imports PrinoZa.mdlGlobal
Imports System.Io

Partial Module mdlDatabase


    ''' <summary>
    ''' Keeps only the newest row of each session_id. Rows come sorted by session_id and then
    ''' mod_date newest first, so the first row of each session survives and any later row with the
    ''' same session_id is deleted. For example, session A with mod_dates 5 and 3 keeps 5 and
    ''' deletes 3. All deletes are batched into one transaction, which runs only if at least one row
    ''' matched.
    ''' </summary>
    Public Sub DeleteSessionDuplicates(tableName As String)

        ' Returns early when the table does not exist in database 0.
        If CheckTableExsists(tableName, 0) = False Then Exit Sub
        Dim lsQuery As String
        Dim lsPrevID As String = ""
        Dim lsModDate As String
        Dim lsID As String
        Dim lsCurSessionID As String
        Dim lsNewRecords As New List(Of String)

        Dim nCount As Integer = 0


        lsQuery = "BEGIN TRANSACTION;" & vbNewLine

        SelQuery("SELECT id,mod_date,session_id FROM " & tableName & " ORDER BY session_id,mod_date DESC")

        While slsGetRow(0)

            lsModDate = InputGet("mod_date", 0, False, 0)
            lsCurSessionID = InputGet("session_id", 0, False, 0)

            If lsCurSessionID = lsPrevID Then
                ' Quotes in the id are doubled so the value stays inside its SQL string literal.
                lsQuery &= "DELETE FROM " & tableName & " WHERE id='" & Replace(InputGet("id", 0, False, 0), "'", "''") & "';" & vbNewLine
                nCount = (nCount + 1)
            End If

            lsPrevID = lsCurSessionID

        End While


        lsQuery &= "COMMIT;"

        ' NoSyncFile True stops ExeQueryT from mirroring this cleanup to the web copy.
        If nCount > 0 Then ExeQueryT(lsQuery, 0, True)

    End Sub

    ''' <summary>
    ''' Deduplicates the table named by IDCode for every entry in gListForm whose FormType is 2.
    ''' </summary>
    Public Sub CheckDuplicatesForAllForms()

        Dim nIndex As Integer

        For nIndex = 0 To gListForm.Count - 1
            If gListForm(nIndex).FormType = 2 Then
                DeleteSessionDuplicates(gListForm(nIndex).IDCode)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Opens database 0 (Database.Sld) or any other number (Files.Sld) and records the choice in
    ''' gPrevDatabase. On Error Resume Next means failures inside the calls below do not stop the
    ''' function.
    ''' </summary>
    Public Function Reconnect(Optional Database As Integer = 0)

        On Error Resume Next

        Dim lsReply As String
        Dim vLink As Long
        Dim vServer As Long

        ' vServer is read once, before the Re label, so retries after changing settings reuse this
        ' first reading.
        vServer = slIsOpen()

Re:

        If gLocalMode = False Then
            If FirstConnect Then
                ShowWaitMessage("Connecting...", True, "")
            End If

            ' A connection attempt is made only when nothing is open yet. If vServer is nonzero,
            ' vLink stays 0 and control falls through to the success branch.
            If vServer = 0 Then

                slSetProcessMods("E")
                vLink = slsConnect(lsServer, Val(lsPort), "T90000", "")

            End If

            If FirstConnect Then
                ShowWaitMessage("", False, "")
            End If

            ' Any nonzero result from slsConnect is treated as a failure. Yes opens settings and
            ' retries from Re, and No ends the whole application.
            If vLink <> 0 Then

                Dim msg = ""

                If UCase(lsServer) <> "AUTO" Then
                    msg = " '" & lsServer & "'"
                End If

                lsReply = MsgBox("Unable to connect to the server. Check the server computer" & msg & " is available on the network. Do you wish to change connection settings?", MsgBoxStyle.YesNo)
                If lsReply = vbYes Then
                    Application.DoEvents()

                    If frmLoader.Visible = True And frmSettings.Visible = False Then

                        frmSettings.DontLoadOtherSettings = True
                        frmSettings.ShowDialog(frmLoader)
                    Else

                        frmSettings.DontLoadOtherSettings = True
                        frmSettings.ShowDialog(frmMain)
                    End If

                Else
                    End
                End If

                GoTo Re

            Else
                FirstConnect = False

                Application.DoEvents()
                If Database = 0 Then
                    ' In server mode, every call closes the current database and reopens the
                    ' requested one, even when it is already open.
                    slsClose()
                    slsOpen("database\Database.Sld", "C")
                    gPrevDatabase = 0
                Else
                    slsClose()
                    slsOpen("database\Files.Sld", "C")
                    gPrevDatabase = Database
                End If

                Return True
            End If

        Else

            ' With gNoConnect set, local mode reports success without opening anything.
            If gNoConnect Then
                Return True
            End If


            ' Only one local database is kept open at a time: opening the main one closes the
            ' files one and clears its flag, and the reverse is also true. The main database is
            ' also reopened when slIsOpen reported nothing open. In local mode, a Database value
            ' other than 0 or 1 opens nothing.
            If Database = 0 And (gLocalMainOpen = False Or vServer = 0) Then
                If gLocalFileOpen Then
                    gLocalFileOpen = False
                    slClose()


                End If

                gLocalMainOpen = True
                slsOpen(gLocalDatabasePath & "\database.sld", "C")
                gPrevDatabase = 0
            ElseIf Database = 1 And gLocalFileOpen = False Then
                If gLocalMainOpen Then
                    gLocalMainOpen = False
                    slClose()

                End If

                gLocalFileOpen = True
                slsOpen(gLocalDatabasePath & "\Files.Sld", "C")
                gPrevDatabase = Database
            End If

            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Clearing gLocalMainOpen makes the next local Reconnect(0) open the main database again.
    ''' </summary>
    Public Sub Disconnect()
        gLocalMainOpen = False
        slDisconnect()
    End Sub


    ''' <summary>
    ''' In local mode, the lock file holds an employee id on its first line and a date on its
    ''' second. The call returns at once when the file is empty, when the id is the current
    ''' employee, or when the stamp is more than 30 seconds old. Otherwise it sets gIsLockDatabase
    ''' and pumps messages for a full 30 seconds from now. For example, a stamp written 10 seconds
    ''' ago still causes a 30-second wait, not a 20-second one.
    ''' </summary>
    Public Sub CheckLocalOK()

        On Error Resume Next

        If gLocalMode Then

            If File.Exists(gLocalPath & "database.lck") Then
                Dim openFile As System.IO.StreamReader
                openFile = My.Computer.FileSystem.OpenTextFileReader(gLocalPath & "\database.lck")
                Dim textLine As String
                textLine = openFile.ReadLine()
                If IsNothing(textLine) = True Then
                    openFile.Close()
                    Return
                Else

                    Dim nValue As Long = Val(textLine)

                    If nValue = gEmployeeID Then
                        openFile.Close()
                        Return
                    End If

                    textLine = openFile.ReadLine()

                    Dim dateReading As Date = Date.Parse(textLine)

                    Dim nCount As Integer

                    nCount = DateDiff(DateInterval.Second, dateReading, Date.Now)
                    If nCount > 30 Then
                        openFile.Close()
                        Return
                    End If
                    openFile.Close()


                    dateReading = Date.Now
                    gIsLockDatabase = True

                    While DateDiff(DateInterval.Second, dateReading, Date.Now) < 30
                        Application.DoEvents()
                    End While
                    gIsLockDatabase = False
                End If
            End If

        End If


    End Sub


    ''' <summary>
    ''' Returns the number after the first underscore. For "doc_42.pdf", IndexOf gives 3, the
    ''' 1-based Mid from 5 gives "42.pdf", and Val gives 42. A name with no underscore, or one whose
    ''' only underscore is its first character, gives 0.
    ''' </summary>
    Public Function GetFileID(fileName As String) As Long

        Dim ID As Long
        Dim nStart As Integer

        nStart = fileName.IndexOf("_")
        If nStart > 0 Then
            ID = Val(Mid(fileName, nStart + 2))
        Else
            ID = 0
        End If

        Return (ID)

    End Function


    Public Sub RenameLockFile(Path As String, Name2 As String)
        ' RenameFile takes a new name, not a path, so Name2 must be a bare file name.
        My.Computer.FileSystem.RenameFile(Path, Name2)
    End Sub

    Public Sub CretaeLockFile(Path As String)
        ' CreateText creates the file or truncates an existing one, leaving it empty.
        Dim fs1 As System.IO.StreamWriter = System.IO.File.CreateText(Path)
        ' Close the file so that it can be opened.
        fs1.Close()
    End Sub

    ''' <summary>
    ''' Waits only while both gExeQuery and gSelQuery are set. gExeQueryT is raised for the duration
    ''' of the call. The result is always True, since errors are suppressed.
    ''' </summary>
    Public Function ExeQueryT(strQuery As String, Optional Database As Integer = 0, Optional NoSyncFile As Boolean = False) As Object

        On Error Resume Next

        While gExeQuery And gSelQuery
            Application.DoEvents()
        End While

        ' In web mode the statement is mirrored through WEBslsExe first, unless NoSyncFile asks to
        ' skip it.
        If gWebMode = 1 And Not NoSyncFile Then
            WEBslsExe(strQuery, "")
        End If

        gExeQueryT = True
        Reconnect(Database)
        SQLitening.slsExe(strQuery, "")
        gExeQueryT = False

        Return True

    End Function

    ''' <summary>
    ''' Ignores strQuery. It only switches to local mode with a fixed database path.
    ''' </summary>
    Public Function TestExe(strQuery As String) As Object
        gLocalMode = True
        gLocalDatabasePath = "C:\ProgramData\VELMERIXFlex\database"
        Return True
    End Function

    Public Function SelQueryT(strQuery As String, Optional SetNumber As Integer = 0, Optional Database As Integer = 0) As Object

        On Error Resume Next

        While gExeQuery And gSelQuery
            Application.DoEvents()
        End While

        gSelQueryT = True

        ' Reconnect is skipped for nonzero set numbers, so the close and reopen it performs in
        ' server mode cannot disturb a set already being read.
        If SetNumber = 0 Then
            Reconnect(Database)
        End If

        SQLitening.slsSel(strQuery, SetNumber, "C")
        gSelQueryT = False

        Return True

    End Function

    ''' <summary>
    ''' The lock is free when this length is 0 bytes. A claimed lock holds its claimer's time stamp
    ''' as text.
    ''' </summary>
    Public Function FileLockFileSize() As Object
        Dim lockFileInfo As New FileInfo(gLockFile)
        Return lockFileInfo.Length
    End Function

    ''' <summary>
    ''' Returns Unix seconds as a Double. Assigned to a Long, the value is rounded to whole seconds.
    ''' </summary>
    Public Function GetTime() As Object
        Return (Date.UtcNow - New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds
    End Function

    ''' <summary>
    ''' With OpenSession True, the call claims the lock file: it creates the file if missing, then
    ''' writes its start time when the file is empty. Otherwise it polls until the file empties or
    ''' the holder's claim goes stale, then starts over with a fresh start time. With OpenSession
    ''' False, the call releases the lock by emptying the file.
    ''' </summary>
    Public Sub CheckLockFile(OpenSession As Boolean)

        ' nRetry is never reset across TryAgain, so all IOExceptions share five attempts in total.
        ' After the fifth, the call returns without holding or releasing the lock.
        Dim nRetry As Integer = 0

        If gLocalMode Then
TryAgain:
            If OpenSession Then

                Dim nStartTime As Long = GetTime()
                Dim nLastTime As Long = nStartTime
                Dim nNowTime As Long
                Dim nLockTime As Long

                If Not File.Exists(gLockFile) Then
                    Try
                        File.WriteAllText(gLockFile, "")
                    Catch ex As IOException
                        nRetry += 1
                        If nRetry < 5 Then GoTo TryAgain
                    End Try
                End If

                If FileLockFileSize() = 0 Then
                    Try
                        File.WriteAllText(gLockFile, nStartTime.ToString())
                    Catch ex As IOException
                        nRetry += 1
                        If nRetry < 5 Then GoTo TryAgain
                    End Try
                Else
                    While FileLockFileSize() > 0
                        Application.DoEvents()
                        nNowTime = GetTime()
                        ' The stamp is reread only after more than two seconds have passed since
                        ' the last check. For example, with nLastTime at 1000, the next read
                        ' happens at 1003.
                        If nNowTime > nLastTime + 2 Then
                            ' Unreadable text counts as stamp 0, which is always at least 5
                            ' seconds old, so it is broken at once.
                            If Not Long.TryParse(File.ReadAllText(gLockFile), nLockTime) Then nLockTime = 0
                            ' Break a stale claim when the holder's stamp is at least 5 seconds
                            ' old (e.g. now 1000, stamp 994), or when the stamp
                            ' is later than our start and we have already waited 5 seconds.
                            If nNowTime - nLockTime >= 5 Or (nLockTime > nStartTime And nNowTime >= nStartTime + 5) Then
                                Try
                                    File.WriteAllText(gLockFile, "")
                                Catch ex As IOException
                                    nRetry += 1
                                    If nRetry < 5 Then GoTo TryAgain
                                End Try
                                Exit While
                            End If
                            nLastTime = nNowTime
                        End If
                    End While
                    ' After the wait, the whole claim is attempted again, because another process
                    ' may have claimed the lock in the meantime.
                    GoTo TryAgain
                End If

            Else
                Try
                    File.WriteAllText(gLockFile, "")
                Catch ex As IOException
                    nRetry += 1
                    If nRetry < 5 Then GoTo TryAgain
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Waits until no timer handler is running and runs RunSyncLoop before executing. While
    ''' gExeQuery is set, ExeQueryT and SelQueryT hold back only if gSelQuery is also set.
    ''' </summary>
    Public Function ExeQuery(strQuery As String, Optional Database As Integer = 0) As Object

        On Error Resume Next

        While gInTimer
            Application.DoEvents()
        End While

        If gWebMode = 1 Then
            WEBslsExe(strQuery, "")
        End If

        RunSyncLoop()

        gExeQuery = True
        Reconnect(Database)
        SQLitening.slsExe(strQuery, "")
        gExeQuery = False

        Return True

    End Function

    Public Function SelQuery(strQuery As String, Optional SetNumber As Integer = 0, Optional Database As Integer = 0, Optional SyncLoopOff As Boolean = True) As Object

        On Error Resume Next

        ' Both frmMain timers are switched off for the query and restored to their earlier states
        ' afterwards, so neither fires mid-select.
        Dim bCalendarTimer As Boolean = frmMain.TimerCheckCalendar.Enabled
        Dim bMessageTimer As Boolean = frmMain.TimerMessage.Enabled

        frmMain.TimerCheckCalendar.Enabled = False
        frmMain.TimerMessage.Enabled = False

        While gInTimer
            Application.DoEvents()
        End While

        ' Despite its name, SyncLoopOff True, the default, is what makes RunSyncLoop run.
        If SyncLoopOff Then
            RunSyncLoop()
        End If

        gSelQuery = True

        If SetNumber = 0 Then
            Reconnect(Database)
        End If

        SQLitening.slsSel(strQuery, SetNumber, "C")
        gSelQuery = False

        frmMain.TimerCheckCalendar.Enabled = bCalendarTimer
        frmMain.TimerMessage.Enabled = bMessageTimer

        Return True

    End Function

    Public Function ConnectDatabase() As Boolean

        On Error Resume Next

        Dim bLoggedIn As Boolean = False

        Reconnect(0)

        Dim nSize As Long

        ' An empty database is detected from the size of the local backup file, or from SQLitening
        ' status 50 on a server. A database is created only when that size is 0 and both temployee
        ' and trwd are missing.
        If gLocalMode Then
            nSize = GetFileSize(gLocalDatabasePath & "\backup\database00.bak")
        Else
            nSize = SQLitening.slGetStatus(50)
        End If

        If nSize = 0 Then
            If Not CheckTableExsists("temployee", 0) Then
                If Not CheckTableExsists("trwd", 0) Then
                    If CreateDatabase() = False Then
                        Return False
                    End If
                End If
            End If
        End If

        UpdateTables()

        ' With no employees yet, a key is generated and the employee dialog opens in mode 1 to
        ' create the first one. Otherwise login runs, and gEmployeeID 0 afterwards means the login
        ' failed.
        If GetTotal("temployee", 0, 0, True) = 0 Then
            g2ndKey = GenerateKey()
            gEmployeeMode = 1
            gEmployeeID = 0
            frmEmployee.ShowDialog(frmMain)
        Else
            frmLogin.CheckAdmin = False
            frmLogin.ShowDialog(frmMain)
            bLoggedIn = True

            If gEmployeeID = 0 Then
                Return False
            End If

            ' For access level -1, when trwd row 1 exists, the first active employee with access
            ' level 1 is loaded for editing in mode 2. Column values are matched against
            ' InputEncrypt output because they are stored encrypted. This path returns before
            ' organisation setup and feature enabling.
            If gAccessLevel = -1 And gEmployeeID > 0 Then
                If InputSelectID("trwd", 1, 0, 0) = True Then
                    InputCloseSelect(0)
                    SelQuery("SELECT * FROM temployee WHERE active='" + InputEncrypt("-1", 2, False) + "' AND accesslevel='" + InputEncrypt("1", 2, False) + "'")
                    If slsGetRow(0) Then
                        gEmployeeID = Val(InputGet("id", 0, False, 0))
                        gEmployeeMode = 2
                        frmEmployee.ShowDialog(frmMain)
                    End If
                    InputCloseSelect(0)
                    Return True
                End If
            End If
        End If

        If GetTotal("torganisation", 0, 0, True) = 0 Then
            gInitFirstTime = True
            frmOrganisationDetails.ShowDialog(frmMain)
            ' Setting gEmployeeID to -1 here forces the login dialog below when nobody has logged
            ' in yet.
            If Not bLoggedIn Then gEmployeeID = -1
        End If

        If gEmployeeID = -1 And Not bLoggedIn Then
            frmLogin.CheckAdmin = False
            frmLogin.ShowDialog(frmMain)
        End If

        RunSyncLoop()

        ' Features are enabled only for a logged-in employee with CheckSendRegister returning
        ' True. Otherwise the user is logged out, yet the function still returns True.
        If gEmployeeID > 0 And CheckSendRegister() = True Then
            LoadAccessLevelList()
            EnableFeatures()
        Else
            frmMain.Logout(False)
        End If

        Return True

    End Function

    Public Sub ConvertColumn(IDCode As String, ColName As String, EncFrom As Integer, EncTo As Integer)

        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Client id 1 is never deleted.
    ''' </summary>
    Public Sub DeletePerson(nClientID As Long)

        On Error Resume Next

        If nClientID = 1 Then
            Exit Sub
        End If

        ExeQuery("DELETE FROM tcasenote WHERE client_id='" + JStrL(nClientID) + "'")

        Dim nLinkID As Long
        Dim nGroupID As Long = frmRelatedClients.GetLinkGroup(nClientID, nLinkID)

        ' When the group's non-GENERIC count is 1, this client is the last one in the group, so
        ' its GENERIC link row is removed as well.
        If GetTotal("tlink_client WHERE group_id='" + JStrL(nGroupID) + "' AND client_id<>'GENERIC'", 0, 0, True) = 1 Then
            ExeQuery("DELETE FROM tlink_client WHERE group_id='" + JStrL(nGroupID) + "' AND client_id='GENERIC'")
        End If

        ' On the old file system, files live in database 1 and are deleted only if tfiles exists
        ' there. On the new system, they live in the main database.
        If Not gNewFileSyetm Then
            If CheckTableExsists("tfiles", 1) Then
                ExeQuery("DELETE FROM tfiles WHERE client_id='" + JStrL(nClientID) + "'", 1)
            End If
        Else
            ExeQuery("DELETE FROM tfiles WHERE client_id='" + JStrL(nClientID) + "'")
        End If

        ExeQuery("DELETE FROM tlink_client WHERE client_id='" + JStrL(nClientID) + "'")
        ExeQuery("DELETE FROM tgservice WHERE client_id='" + JStrL(nClientID) + "'")
        ExeQuery("DELETE FROM tcalitem WHERE client_id='" + JStrL(nClientID) + "'")
        ExeQuery("DELETE FROM tclientdetails WHERE id='" + JStrL(nClientID) + "'")

        ' gFormList is filled once, from tform rows of type 2, and then reused by later calls.
        If gFormList.Count = 0 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'")
            While slsGetRow(0)
                gFormList.Add(InputGet("idcode", 2, False, 0))
            End While
        End If

        For nIndex As Integer = 0 To gFormList.Count - 1
            ExeQuery("DELETE FROM " + gFormList(nIndex) + " WHERE client_id='" + JStrL(nClientID) + "'")
        Next

    End Sub

    ''' <summary>
    ''' Moves every row of nClientID to nChangeClientID across the same tables DeletePerson clears,
    ''' except tlink_client and tclientdetails.
    ''' </summary>
    Public Sub ChangeClientIDService(nClientID As Long, nChangeClientID As Long)

        On Error Resume Next

        ExeQuery("UPDATE tcasenote SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'")

        Dim nLinkID As Long
        Dim nGroupID As Long = frmRelatedClients.GetLinkGroup(nClientID, nLinkID)

        If Not gNewFileSyetm Then
            If CheckTableExsists("tfiles", 1) Then
                ExeQuery("UPDATE tfiles SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'", 1)
            End If
        Else
            ExeQuery("UPDATE tfiles SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'")
        End If

        ExeQuery("UPDATE tgservice SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'")
        ExeQuery("UPDATE tcalitem  SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'")

        If gFormList.Count = 0 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'")
            While slsGetRow(0)
                gFormList.Add(InputGet("idcode", 2, False, 0))
            End While
        End If

        For nIndex As Integer = 0 To gFormList.Count - 1
            ExeQuery("UPDATE " + gFormList(nIndex) + " SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'")
        Next

    End Sub

End Module

' Moves a local SQLite database and its change files between this machine and a web service.
' RecieveSyncAttachedFile asks the server for change archives newer than the stored sync time,
' then downloads, extracts and logs each one in tsynclog, and finally confirms the time range.
' SendSyncedDatabase reports the database size and CRC, stores the sync time the server returns
' and uploads a zipped copy under the name it gives. ReceiveSyncedDatabase swaps in a server copy
' of the database, replays the files in the sync folders through ApplySyncFiles and reloads the
' sync time. The globals gWebMode, gRSID and gSyncDateTime carry state between these routines, and
' the small functions at the end forward to SQLitening.
Imports System.IO
Imports System.Net
Imports Ionic.Zip
Imports System.Security.AccessControl
Imports System.Management
Partial Module mdlDatabase

    ''' <summary>
    ''' Runs only when gWebMode is 1 and the NoFiles setting is not "1". Every value sent to the
    ''' server is hex-encoded. Any exception is swallowed, so a failed download ends the run
    ''' silently, and the status label is cleared afterwards in either case.
    ''' </summary>
    Public Sub RecieveSyncAttachedFile()
        If gWebMode = 0 Then Return
        If gWebMode = 1 Then
            If GetSetting("NoFiles") = "1" Then Return
            Try
                SelQueryT("SELECT sync_datetime FROM trwd WHERE id='1'", 0, 0)
                If slsGetRow(0) Then gSyncDateTime = InputGet("sync_datetime", 0, False, 0)
                InputCloseSelect(0)
                ' A trwd row that is missing or blank makes the server list everything since this
                ' fixed start date.
                If gSyncDateTime.Length = 0 Then gSyncDateTime = "2020-01-01 00:00:00"
                ' A blank RSID returns without a message, unlike a blank account name or password.
                If Trim(gRSID).Length = 0 Then Return
                If Trim(gWebDatabaseName).Length = 0 Then
                    MsgBox("Account Number Incorrect Check Settings")
                    Return
                End If
                If Trim(gWebDatabasePassword).Length = 0 Then
                    MsgBox("Account Password Incorrect Check Settings")
                    Return
                End If

                ' Keeps the start of the range for the confirm call, because gSyncDateTime is
                ' overwritten before that call.
                Dim prevSynDateTime As String
                prevSynDateTime = gSyncDateTime
                Dim ReceivedString As String = GetServerResponse(gMainSite & "gcd_receivesyncfileinfo.php?rc=" + "&acn=" + NoSpace(ToHex(gWebDatabaseName)) + "&acp=" + NoSpace(ToHex(gWebDatabasePassword)) + "&sync_dt=" + NoSpace(ToHex(gSyncDateTime)) + "&sync_cid=" + NoSpace(ToHex(gComputerName)) + "&sync_rsid=" + NoSpace(ToHex(gRSID)))
                ' Val gives 0 for a missing or non-numeric FileCount, so an unreadable response
                ' ends the routine like an empty list. A negative count skips the loop but still
                ' confirms.
                Dim FileCountVal As Int32 = Val(InputGetFromString(ReceivedString, "FileCount"))
                If FileCountVal = 0 Then
                    UpdateSatusLabel("")
                    Return
                ElseIf FileCountVal > 0 Then
                    UpdateSatusLabel("Downloading Cloud Sync...")
                End If
                Dim CurrentSyncDateTime As String
                CurrentSyncDateTime = InputGetFromString(ReceivedString, "SyncDateTime")
                ' Names are read from keys FileName0 to FileName(n-1). For example, a FileCount of
                ' 3 reads FileName0, FileName1 and FileName2, and the label shows 0/3, 1/3 and 2/3
                ' because i starts at zero.
                For i As Int32 = 0 To FileCountVal - 1
                    UpdateSatusLabel("Downloading Cloud Sync " + JStrL(i) + "/" + JStrL(FileCountVal))
                    ' Lets the form repaint the label while the loop blocks the UI thread.
                    System.Windows.Forms.Application.DoEvents()
                    Dim receivedFileName As String
                    receivedFileName = InputGetFromString(ReceivedString, "FileName" + JStrL(i))
                    gPrevRecieveSync = DateTime.Now
                    ' A name containing a directory part or invalid characters is skipped and gets
                    ' no log row, so it is offered again next time.
                    If Not IsPlainFileName(receivedFileName) Then Continue For
                    ' tsynclog holds one row per applied archive name, so a file listed again by
                    ' the server is not downloaded twice. Quotes are doubled for the SQL literal.
                    If GetTotal("tsynclog WHERE sync_file_name='" + Replace(receivedFileName, "'", "''") + "'", 0, 0, False) = 0 Then
                        DownloadFile(gMainSite & "gcd_sync_file/" + receivedFileName, gLocalDatabasePath + "\files\" + receivedFileName)
                        ' The archive key is GetMainKey with a fixed suffix appended. Entries are
                        ' extracted over existing files in the files folder.
                        Using Archive As ZipFile = New ZipFile()
                            Archive.Initialize(gLocalDatabasePath + "\files\" + receivedFileName)
                            Dim archivePassword As String = GetMainKey() + "F214"
                            Archive.Password = archivePassword
                            Archive.Encryption = EncryptionAlgorithm.WinZipAes256
                            For Each entry As ZipEntry In Archive
                                ' Entries whose resolved path falls outside the files folder are
                                ' not extracted.
                                If IsPathInsideFolder(gLocalDatabasePath + "\files\", entry.FileName) Then
                                    entry.ExtractWithPassword(gLocalDatabasePath + "\files\", ExtractExistingFileAction.OverwriteSilently, archivePassword)
                                End If
                            Next
                        End Using
                        ' The log row is written only after extraction and deletion succeed, so an
                        ' exception before this point leaves the file unlogged and it is retried
                        ' on the next run.
                        File.Delete(gLocalDatabasePath + "\files\" + receivedFileName)
                        ExeQueryT("INSERT INTO tsynclog(date,sync_file_name)Values('" + DateTimeNow() + "','" + Replace(receivedFileName, "'", "''") + "')", 0, True)
                    End If
                Next
                ' Only the in-memory time advances here. This routine never writes it back to
                ' trwd.
                gSyncDateTime = CurrentSyncDateTime
                ' Reports both ends of the applied range. The reply is assigned but not examined.
                ReceivedString = GetServerResponse(gMainSite & "gcd_confirmsyncfile.php?rc=" + "&acn=" + NoSpace(ToHex(gWebDatabaseName)) + "&acp=" + NoSpace(ToHex(gWebDatabasePassword)) + "&sync_sdt=" + NoSpace(ToHex(prevSynDateTime)) + "&sync_edt=" + NoSpace(ToHex(gSyncDateTime)) + "&sync_cid=" + NoSpace(ToHex(gComputerName)) + "&sync_rsid=" + NoSpace(ToHex(gRSID)))
            Catch ex As Exception

            End Try
            UpdateSatusLabel("")
        End If
    End Sub

    ''' <summary>
    ''' Extracts column names from a SQL statement for CheckTableFromQuery. It returns an untyped
    ''' String array. Single-quoted literals are stripped first, so commas, brackets and '=' inside
    ''' values are not counted.
    ''' </summary>
    Public Function GetFieldArray(ByVal Mode As Int32, ByVal query As String)
        Dim pIndex As Int32
        pIndex = query.IndexOf("'")
        ' Each pass cuts from one quote to the next. A doubled quote inside a literal splits it
        ' into two adjacent literals, and both are removed.
        Do Until pIndex = -1
            Dim pIndexEnd As Int32
            pIndexEnd = query.IndexOf("'", pIndex + 1)
            query = query.Substring(0, pIndex) & query.Substring(pIndexEnd + 1)
            pIndex = query.IndexOf("'")
        Loop
        ' Modes 0 and 1 (INSERT): "INSERT INTO t(a,b) VALUES('x,y',2)" becomes "INSERT INTO t(a,b)
        ' VALUES(,2)", and the text between the first "(" and the following ")" yields "a" and
        ' "b".
        If Mode <= 1 Then
            Dim L, R As Int32
            L = query.toupper.IndexOf("(")
            R = query.toupper.IndexOf(")", L)
            Dim strArr As String()
            strArr = query.Substring(L, R - L).Replace("(", "").Replace(")", "").Split(",")
            Return strArr
        ElseIf Mode = 4 Then
            Dim chIndex As Int32
            ' Mode 4 (ALTER TABLE) returns one element: the trimmed text after the last
            ' case-sensitive "ADD" and its following space. For example, "ALTER TABLE t ADD c
            ' TEXT" gives "c TEXT".
            chIndex = query.LastIndexOf("ADD")
            Dim rArray(0) As String
            rArray(0) = Trim(query.Substring(chIndex + 4))
            Return rArray
        Else
            ' Other modes (UPDATE, DELETE) treat each "=" as one column. Comparison operators
            ' become "=", and ">=" or "<>" first becomes "==" and then a single "=".
            query = query.Replace(">", "=")
            query = query.Replace("<", "=")
            query = query.Replace("==", "=")
            query = query.Replace(",", " ")
            Dim counter As Int32
            ' Example: "UPDATE t SET a=1,b=2 WHERE id=3" becomes "UPDATE t SET a=1 b=2 WHERE
            ' id=3", which has three "=", giving a, b and id. Each name is the text between the
            ' preceding space and its "=".
            counter = CountCharacter(query, "=")
            ' A count of zero declares an upper bound of -1, which gives an empty array.
            Dim strArray(counter - 1) As String
            Dim index As Int32
            index = 0
            For i As Int32 = 0 To counter - 1
                index = query.IndexOf("=", index + 1)
                Dim prevSpaceIndex As Int32
                prevSpaceIndex = query.LastIndexOf(" ", index)
                strArray(i) = query.Substring(prevSpaceIndex + 1, index - prevSpaceIndex - 1)
            Next
            Return strArray
        End If
    End Function

    ''' <summary>
    ''' Accepts a name only if it is non-empty, is not "." or "..", has no invalid file-name
    ''' characters (on Windows these include the directory separators), and equals its own file-name
    ''' part. Every name received from the server passes through this check before it is joined to a
    ''' local folder.
    ''' </summary>
    Private Function IsPlainFileName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) OrElse name = "." OrElse name = ".." Then Return False
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) <> -1 Then Return False
        Return name = Path.GetFileName(name)
    End Function

    ''' <summary>
    ''' Both paths are fully resolved before the prefix test. A trailing separator is appended to
    ''' the base, so a sibling folder such as "files2" does not match "files". Any resolution error
    ''' counts as outside.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal baseFolder As String, ByVal relativeName As String) As Boolean
        Try
            Dim fullBase As String = Path.GetFullPath(baseFolder)
            If Not fullBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then fullBase &= Path.DirectorySeparatorChar
            Dim fullTarget As String = Path.GetFullPath(Path.Combine(fullBase, relativeName))
            Return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts exact, case-sensitive matches of one character.
    ''' </summary>
    Public Function CountCharacter(ByVal value As String, ByVal ch As Char) As Integer

        Dim cnt As Integer = 0
        For Each c As Char In value
            If c = ch Then
                cnt += 1
            End If
        Next

        Return cnt
    End Function

    ''' <summary>
    ''' Returns True at once for CREATE TABLE or VACUUM. Otherwise it finds the first of the
    ''' keywords INSERT INTO, INSERT OR REPLACE INTO, UPDATE, DELETE FROM and ALTER TABLE, then
    ''' checks that the table exists and that the columns exist. For ALTER TABLE the column must not
    ''' exist yet. Any runtime error jumps to L0 and gives False.
    ''' </summary>
    Public Function CheckTableFromQuery(ByVal query As String)
        On Error GoTo L0
        Dim tableName As String = ""
        Dim i As Int32
        i = query.ToUpper.IndexOf("INSERT INTO")
        If i <> -1 Then
            ' Each offset is the keyword length plus one space: 11+1, 22+1, 6+1, 11+1 and 11+1.
            i = i + 12
        End If
        If query.ToUpper.Contains("CREATE TABLE") Then Return True
        If query.ToUpper.Contains("VACUUM") Then Return True
        ' QueryMode ends as the index of the keyword that matched: 0 INSERT, 1 INSERT OR REPLACE,
        ' 2 UPDATE, 3 DELETE, 4 ALTER. If nothing matched, i stays -1 and no table name is read.
        Dim QueryMode As Int32
        QueryMode = 0
        If i = -1 Then
            i = query.ToUpper.IndexOf("INSERT OR REPLACE INTO")
            If i <> -1 Then
                i = i + 23
            End If
            QueryMode = 1
            If i = -1 Then
                i = query.ToUpper.IndexOf("UPDATE")
                If i <> -1 Then
                    i = i + 7
                End If
                QueryMode = 2
                If i = -1 Then
                    i = query.ToUpper.IndexOf("DELETE FROM")
                    If i <> -1 Then
                        i = i + 12
                    End If
                    QueryMode = 3
                    If i = -1 Then
                        i = query.ToUpper.IndexOf("ALTER TABLE")
                        If i <> -1 Then
                            i = i + 12
                        End If
                        QueryMode = 4
                    End If
                End If
            End If
        End If
        If i >= 0 Then
            Dim ch As Int32
            ' The name ends at the first space or "(" after the keyword. For example, "INSERT INTO
            ' items(a)" gives "items". With no such terminator, IndexOf returns -1, Substring
            ' throws and L0 returns False.
            ch = query.ToUpper.Replace("(", " ").IndexOf(" ", i)
            tableName = query.Substring(i, ch - i)
        End If
        If tableName.Length > 0 And CheckTableExsists(tableName, 0) Then
            Dim strArray() As String
            strArray = GetFieldArray(QueryMode, query)
            If Not IsNothing(strArray) Then
                If QueryMode <> 4 Then
                    If ColumnNamesExists(tableName, strArray) = False Then Return False
                Else
                    If ColumnNamesExists(tableName, strArray) = True Then Return False
                End If
            Else
                Return False
            End If
            Return True
        End If

L0:
        Return False
    End Function

    ''' <summary>
    ''' Splits on single quotes and decrypts each segment of two or more characters that starts with
    ''' an uppercase letter followed by a digit. Other segments are copied. The quotes are not put
    ''' back, so "VALUES('A1xyz')" becomes "VALUES(" + decrypted text + ")".
    ''' </summary>
    Public Function QuickDecrypt(ByVal strExe As String)
        Dim strData() As String
        strData = strExe.Split("'")
        Dim msg As String
        msg = ""
        For Each temp As String In strData
            If temp.Length >= 2 Then
                Dim char1, char2 As Char
                char1 = temp.Substring(0, 1)
                char2 = temp.Substring(1, 1)
                If char1 >= "A"c And char1 <= "Z"c And char2 >= "0"c And char2 <= "9"c Then
                    msg = msg + InputDecrypt(temp, 1, False)
                Else
                    msg = msg & temp
                End If
            Else
                msg = msg & temp
            End If
        Next
        Return msg
    End Function

    ''' <summary>
    ''' For each top-level file in the folder, writes two outputs. decrypt\&lt;name&gt;.txt holds
    ''' the readable statements. upload_fix\&lt;name&gt; holds the file with the header ComputerID
    ''' replaced by 99999 and the statements left encrypted. Each file is "|"-separated, with the
    ''' encrypted header first.
    ''' </summary>
    Public Sub DecryptSyncFilesDirectory(ByVal nDirectory As String)
        If Directory.Exists(nDirectory + "\decrypt\") = False Then
            System.IO.Directory.CreateDirectory(nDirectory + "\decrypt\")
        End If
        If Directory.Exists(nDirectory + "\upload_fix\") = False Then
            System.IO.Directory.CreateDirectory(nDirectory + "\upload_fix\")
        End If
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(nDirectory)
            Dim strData() As String
            strData = CStr(ReadFileString(foundFile)).Split("|")
            Dim EncStr As String
            EncStr = WEBDecryptString(strData(0), 2, False)
            Dim DatabaseVersion As Int32
            DatabaseVersion = Val(InputGetFromString(EncStr, "DatabaseVersion"))
            Dim ComputerID As String
            ComputerID = InputGetFromString(EncStr, "ComputerID")
            Dim RSID As String
            RSID = InputGetFromString(EncStr, "RSID")
            Dim msgFix As String
            msgFix = ""
            Dim msgUpFix As String
            msgUpFix = ""
            Dim replaced As String
            ' The header text is matched exactly, case-sensitively, as "ComputerID=" followed by
            ' the read value.
            replaced = Replace(EncStr, "ComputerID=" + ComputerID, "ComputerID=99999")
            msgUpFix = WEBEncryptData(replaced, 2, False) + "|"
            For i As Int32 = 1 To strData.Length - 1
                Dim str As String
                If strData(i).Length > 0 Then
                    msgUpFix = msgUpFix + strData(i) + "|"
                    str = WEBDecryptString(strData(i), 2, False)
                    ' Rewrites Insert at the start or after ";" as "Insert or Replace", only in
                    ' the readable copy, so replaying it overwrites conflicting rows rather than
                    ' stopping on them.
                    If str.Contains("Insert") Then str = System.Text.RegularExpressions.Regex.Replace(str, "(^|;)(\s*)Insert\b", "$1$2Insert or Replace")
                    msgFix = msgFix + QuickDecrypt(str) + vbCrLf
                End If
            Next
            ' The outputs go into the subfolders created above. GetFiles lists only the top level,
            ' so they are not read back as input.
            saveTextFile(Path.GetDirectoryName(foundFile) + "\decrypt\" + Path.GetFileName(foundFile) + ".txt", msgFix)
            saveTextFile(Path.GetDirectoryName(foundFile) + "\upload_fix\" + Path.GetFileName(foundFile), msgUpFix)
        Next
    End Sub

    ''' <summary>
    ''' Only mode 1 forwards, although SendSyncedDatabase itself runs for any nonzero mode.
    ''' </summary>
    Public Sub SyncEnd()
        If gWebMode = 1 Then
            SendSyncedDatabase()
        End If
    End Sub

    ''' <summary>
    ''' Sends the database size and CRC. If the server replies with a new sync time, that time is
    ''' stored. If it also names an upload file, the database is zipped under that name and
    ''' uploaded. Exceptions only clear the label.
    ''' </summary>
    Public Sub SendSyncedDatabase()
        If gWebMode = 0 Then Return
        Try
            If Trim(gRSID).Length = 0 Then Return
            Dim URLString As String
            Dim DatabaseSize As Int64
            Dim DatabaseCRC As String
            DatabaseSize = GetFileSize(gLocalDatabasePath + "\database.sld")
            DatabaseCRC = GetCRC32(gLocalDatabasePath + "\database.sld")
            Dim syncTID As String
            syncTID = gSyncDateTime
            ' For example, "2020-01-01 00:00:00" becomes "20200101000000".
            syncTID = syncTID.Replace("-", "").Replace(":", "").Replace(" ", "")
            URLString = gMainSite & "gcd_send_db_syncinfo.php?rc="
            URLString = URLString + "&acn=" + NoSpace(ToHex(gWebDatabaseName))
            URLString = URLString + "&acp=" + NoSpace(ToHex(gWebDatabasePassword))
            URLString = URLString + "&sync_rsid=" + NoSpace(ToHex(gRSID))
            URLString = URLString + "&sync_cid=" + NoSpace(ToHex(gComputerName))
            URLString = URLString + "&sync_stid=" + NoSpace(ToHex(syncTID))
            URLString = URLString + "&size=" + NoSpace(ToHex(Trim(Str(DatabaseSize))))
            URLString = URLString + "&crc=" & NoSpace(ToHex(DatabaseCRC))
            Dim SendString As String
            SendString = GetServerResponse(URLString)
            ' The password parameter is masked before the exchange is written to the debug log.
            DebugError("SendSyncedDatabase: send=" + Replace(URLString, "&acp=" + NoSpace(ToHex(gWebDatabasePassword)), "&acp=***") + "  receive=" + SendString)
            If SendString = "Error" Or SendString.Contains("NoSend") Then Return
            UpdateSatusLabel("Upload Cloud Sync Backup...")
            Dim TSyncDateTime As String = InputGetFromString(SendString, "SyncDateTime")
            If TSyncDateTime.Length > 0 Then
                gSyncDateTime = TSyncDateTime
                ' With no WHERE clause, every trwd row receives the new time. It is also mirrored
                ' to CloudSyncDate, and to the outlet setting when gOutletIndex is not -1.
                ExeQueryT("UPDATE trwd SET sync_datetime='" + Replace(gSyncDateTime, "'", "''") + "'", 0, False)
                SetSetting("CloudSyncDate", gSyncDateTime)
                If gOutletIndex <> -1 Then
                    SetSetting("ExternalSyncDate" + JStrL(gOutletIndex), gSyncDateTime)
                End If
            End If
            Dim ReceivedFilename As String
            ReceivedFilename = InputGetFromString(SendString, "filename")
            ' With no file name from the server, or one that is not a bare file name, nothing is
            ' uploaded.
            If Len(ReceivedFilename) = 0 OrElse Not IsPlainFileName(ReceivedFilename) Then
                UpdateSatusLabel("")
                Return
            End If
            Dim ReceivedTempSyncPath As String
            ReceivedTempSyncPath = gTempPath + ReceivedFilename
            Using Archive As ZipFile = New ZipFile()
                Archive.Password = "ZIP_PASSWORD_PLACEHOLDER"
                Archive.Encryption = EncryptionAlgorithm.WinZipAes256
                ' The database is stored at the archive root under its own name.
                Archive.AddFile(gLocalDatabasePath + "\database.sld", "")
                Archive.Save(ReceivedTempSyncPath)
            End Using
            Using Client As WebClient = New WebClient()
                ' These ServicePointManager settings apply to the whole process, not just this
                ' client.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
                ServicePointManager.DefaultConnectionLimit = 9999
                Client.Headers.Add("Content-Type", "binary/octet-stream")
                Client.UploadFile((gMainSite & "gcd_upload_db_sync.php"), ReceivedTempSyncPath)
                Client.Dispose()
            End Using
            ' The temporary archive is removed only after a successful upload. An exception leaves
            ' it in gTempPath.
            File.Delete(ReceivedTempSyncPath)
            UpdateSatusLabel("")
        Catch ex As Exception
            UpdateSatusLabel("")

        End Try
    End Sub

    ''' <summary>
    ''' Replays every top-level file in sync\send first, then in sync. The second listing does not
    ''' descend into send. Each file is "|"-separated with an encrypted header first, and each
    ''' non-empty later field is one encrypted statement. Files are not removed here, so each call
    ''' executes them again.
    ''' </summary>
    Public Sub ApplySyncFiles()
        If gWebMode = 0 Then Return
        If Directory.Exists(gLocalPath + "\sync\") = False Then
            System.IO.Directory.CreateDirectory(gLocalPath + "\sync\")
        End If
        If Directory.Exists(gLocalPath + "\sync\send\") = False Then
            System.IO.Directory.CreateDirectory(gLocalPath + "\sync\send\")
        End If
        For Each foundFile As String In Directory.GetFiles(gLocalPath + "\sync\send")
            Dim strData() As String
            strData = CStr(ReadFileString(foundFile)).Split("|")
            Dim EncStr As String
            EncStr = WEBDecryptString(strData(0), 2, False)
            Dim DatabaseVersion As Int32
            DatabaseVersion = Val(InputGetFromString(EncStr, "DatabaseVersion"))
            Dim ComputerID As String
            ComputerID = InputGetFromString(EncStr, "ComputerID")
            Dim RSID As String
            RSID = InputGetFromString(EncStr, "RSID")
            For i As Int32 = 1 To strData.Length - 1
                If strData(i).Length > 0 Then
                    ExeQueryT(WEBDecryptString(strData(i), 2, False), 0, True)
                End If
            Next
        Next
        For Each foundFile As String In Directory.GetFiles(gLocalPath + "\sync")
            Dim strData() As String
            strData = CStr(ReadFileString(foundFile)).Split("|")
            Dim EncStr As String
            EncStr = WEBDecryptString(strData(0), 2, False)
            Dim DatabaseVersion As Int32
            DatabaseVersion = Val(InputGetFromString(EncStr, "DatabaseVersion"))
            Dim ComputerID As String
            ComputerID = InputGetFromString(EncStr, "ComputerID")
            Dim RSID As String
            RSID = InputGetFromString(EncStr, "RSID")
            For i As Int32 = 1 To strData.Length - 1
                If strData(i).Length > 0 Then
                    ExeQueryT(WEBDecryptString(strData(i), 2, False), 0, True)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Leaves gSyncDateTime unchanged when trwd is absent, and closes the SQLitening connection
    ''' after reading.
    ''' </summary>
    Public Sub GetSyncTime()
        If CheckTableExsists("trwd", 0) Then
            SelQueryT("SELECT sync_datetime FROM trwd WHERE id='1'", 0, 0)
            If slsGetRow(0) Then gSyncDateTime = InputGet("sync_datetime", 0, False, 0)
            InputCloseSelect(0)
            SQLitening.slClose()
        End If
    End Sub

    ''' <summary>
    ''' Returns True at once on a fresh install that already has database.sld. Otherwise it returns
    ''' True only after a server-named archive is downloaded and extracted. It returns False when no
    ''' valid name comes back or on any exception.
    ''' </summary>
    Public Function ReceiveSyncedDatabase(ByVal FreshInstall As Int32)
        Try
            If gWebMode = 0 Then Return False
            If gWebMode = 1 Then
                gSyncDateTime = GetSetting("CloudSyncDate")
                If FreshInstall = 1 And File.Exists(gLocalDatabasePath & "\database.sld") Then Return True
                ' Only Nothing gets the default date here, whereas RecieveSyncAttachedFile tests
                ' for zero length.
                If IsNothing(gSyncDateTime) Then
                    gSyncDateTime = "2020-01-01 00:00:00"
                End If
                Dim DatabaseFilename As String
                DatabaseFilename = InputGetFromString(GetServerResponse(gMainSite & "gcd_receive_db_syncinfo.php?rc=" + "&acn=" + NoSpace(ToHex(gWebDatabaseName)) + "&acp=" + NoSpace(ToHex(gWebDatabasePassword)) + "&sync_dt=" + NoSpace(ToHex(gSyncDateTime)) + "&sync_cid=" + NoSpace(ToHex(gComputerName)) + "&sync_fi=" + NoSpace(ToHex(FreshInstall))), "Database")
                If DatabaseFilename.Length > 0 AndAlso IsPlainFileName(DatabaseFilename) Then
                    If File.Exists(gLocalDatabasePath + "\" + DatabaseFilename) Then File.Delete(gLocalDatabasePath + "\" + DatabaseFilename)
                    DownloadFile(gMainSite & "gcd_sync_database/" + DatabaseFilename, gLocalDatabasePath + "\" + DatabaseFilename)
                    ' The connection is closed, the old backup deleted and memory collected before
                    ' the live file is moved, so nothing still holds database.sld open. File.Move
                    ' throws if the backup folder is missing, and that path returns False.
                    CloseDatabase()
                    System.Windows.Forms.Application.DoEvents()
                    If File.Exists(gLocalDatabasePath + "\backup\databased_sync.bak") Then
                        File.Delete(gLocalDatabasePath + "\backup\databased_sync.bak")
                    End If
                    If SQLitening.slIsOpen() <> 0 Then
                        SQLitening.slClose()
                    End If
                    GC.Collect()
                    If File.Exists(gLocalDatabasePath + "\database.sld") Then
                        File.Move(gLocalDatabasePath + "\database.sld", gLocalDatabasePath + "\backup\databased_sync.bak")
                    End If
                    ExtractArchive(gLocalDatabasePath + "\" + DatabaseFilename, gLocalDatabasePath, "ZIP_PASSWORD_PLACEHOLDER")
                    File.Delete(gLocalDatabasePath + "\" + DatabaseFilename)
                    ' On an existing install, local sync files are replayed onto the downloaded
                    ' copy and then sent before the sync time is reread from it.
                    If FreshInstall = 0 Then
                        ApplySyncFiles()
                        SendSyncFile(True)
                    End If
                    GetSyncTime()
                    SetSetting("CloudSyncDate", gSyncDateTime)
                    If gOutletIndex <> -1 Then
                        SetSetting("ExternalSyncDate" + JStrL(gOutletIndex), gSyncDateTime)
                    End If
                    Return True
                End If
            End If
        Catch ex As Exception
        End Try
        Return False

    End Function
    Public Function slsGetColumnName(Optional ByVal rlColumnNumber As Int32 = 0, Optional ByVal rlSetNumber As Int32 = 0)
        Return SQLitening.slGetColumnName(rlColumnNumber, rlSetNumber)
    End Function

    ''' <summary>
    ''' ModRS is ignored. "C" is always passed.
    ''' </summary>
    Public Function slsOpen(ByVal datbase_path As String, ByVal ModRS As String)
        Return SQLitening.slsOpen(datbase_path, "C")
    End Function

    Public Function WEBslsGetStatus(ByVal rlRequest As Int32)
        Return SQLitening.slGetStatus(rlRequest)
    End Function

    Public Sub slsClose()
        Call SQLitening.slClose()
    End Sub

    Public Function slsFN(ByRef rsColumnName As String, Optional ByVal rlSetNumber As Int32 = 0)
        Return SQLitening.slFN(rsColumnName, rlSetNumber)
    End Function

    ''' <summary>
    ''' Encrypt is ignored and not forwarded.
    ''' </summary>
    Public Function slsFNX(ByRef rsColumnName As String, Optional ByRef rsModChars As String = "", Optional ByVal rlSetNumber As Int32 = 0, Optional ByVal Encrypt As Int32 = 0)
        Return SQLitening.slsFNX(rsColumnName, rsModChars, rlSetNumber)
    End Function

    ''' <summary>
    ''' Searches the header row (element 0) of gWEBTable0Array for set 0, or gWEBTable1Array for any
    ''' other set, starting at column 1. A return of 0 means not found.
    ''' </summary>
    Public Function WEBGetColumnIndex(ByVal rsColumnName As String, ByVal rlSetNumber As Int32)
        If rlSetNumber = 0 Then
            For i As Int32 = 1 To gWEBTable0Array(0).Length - 1
                If rsColumnName = gWEBTable0Array(0)(i) Then
                    Return i
                End If
            Next
        Else
            For i As Int32 = 1 To gWEBTable1Array(0).Length - 1
                If rsColumnName = gWEBTable1Array(0)(i) Then
                    Return i
                End If
            Next
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Passes an empty file name, which is a ByRef argument.
    ''' </summary>
    Public Function slsGetTableNames()
        Dim rsFileName As String = ""
        Return SQLitening.slsGetTableNames(rsFileName)
    End Function

    Public Function slsGetRow(Optional ByVal SetNumber As Int32 = 0)
        Return SQLitening.slsGetRow(SetNumber, "")
    End Function
End Module

Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports Ionic.Zip
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Module mdlDatabase

    ''' <summary>
    ''' Computes a table-driven CRC-32 of the whole file and returns it as upper-case hex without
    ''' leading zeros; any failure, such as a missing or locked file, returns an empty string. The
    ''' 256-entry table is rebuilt on every call.
    ''' </summary>
    Public Function GetCRC32(sFileName As String) As String
        Try

            Dim FS As FileStream = New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
            Dim CRCTable(256) As Integer
            Dim Chunk(4096) As Byte
            Dim CRC As Integer
            Dim Bytes As Integer
            Dim Temp1 As Integer
            Dim Temp2 As Integer
            Dim I As Integer
            Dim J As Integer

            CRC = &HFFFFFFFF 'Initialize the CRC to all 1''s

            For I = 0 To 255 'Do each of the 256 entries in the lookup table

                Temp1 = I 'The starting entry equals the loop count

                For J = 8 To 1 Step -1 'Apply the Poly 8 times

                    If (Temp1 And 1) Then 'If the result of "and" is 1

                        ' Integer is signed, so a plain \ 2 would keep the sign. Clearing bit 0
                        ' makes the division exact, and masking with &H7FFFFFFF clears the sign
                        ' bit, which gives an unsigned shift right by one. For example, &HFFFFFFFF
                        ' (-1) And &HFFFFFFFE = -2, -2 \ 2 = -1, and -1 And &H7FFFFFFF =
                        ' &H7FFFFFFF.
                        Temp1 = ((Temp1 And &HFFFFFFFE) \ 2) And &H7FFFFFFF 'Then shift right and "and" with pos/neg number

                        Temp1 = Temp1 Xor -306674912 'Then "xor" that result with the Polynomial

                    Else 'Otherwise, if the result of the And Is Not 1

                        Temp1 = ((Temp1 And &HFFFFFFFE) \ 2) And &H7FFFFFFF 'Then just go ahead and shift right,... 

                    End If 'and don''t use the Polynomial

                Next J
                CRCTable(I) = Temp1 'Set the table entry to the value we found 

            Next I

            ' Reads at most Chunk.Length - 1 bytes, which is 4096 because the array's upper bound
            ' is 4096, so the loop below only touches filled positions.
            Bytes = FS.Read(Chunk, 0, Chunk.Length - 1) 'Read chunk Bytes into "Chunk"

            Do While (Bytes > 0) 'When the number of bytes read is 0, we''re at EOF

                For I = 0 To Bytes - 1 'Loop for each Byte read

                    Temp2 = CRC And &HFF 'Assign the current CRC(only the last 8 bits for the index) To Temp2

                    ' Emulates an unsigned shift right by 8 on the signed CRC: the low byte is
                    ' cleared, the value is divided by 256, and the result is masked to 24 bits so
                    ' no sign bits come back in.
                    CRC = ((CRC And &HFFFFFF00) \ &H100) And &HFFFFFF 'The value of CRC is shifted right and "AND''ed" with a pos/neg number


                    ' The table index is the CRC's low byte XORed with the data byte, so it always
                    ' falls in 0 to 255.
                    CRC = CRC Xor (CRCTable(Temp2 Xor Chunk(I))) 'Get the next entry from the lookup table and "xor" it with result of the previous bitwise ops

                Next I

                Bytes = FS.Read(Chunk, 0, Chunk.Length - 1) 'Read the next chunk bytes into "Chunk"

            Loop
            FS.Close()
            Return Hex(Not (CRC)) 'When all the Bytes have been read and CRC calculated, return the "Not" of CRC

        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Moves due sync files into the send queue, uploads those belonging to this RSID, then uploads
    ''' attached files. With On Error Resume Next a failing statement is skipped and execution goes
    ''' on, so a file whose move, upload or delete fails stays on disk for a later call. IsLastSend
    ''' forces every pending file into the queue.
    ''' </summary>
    Public Sub SendSyncFile(Optional IsLastSend As Boolean = False)
        On Error Resume Next

        ' Nothing is sent when web mode is off, when the NoCloudUpload setting is "1" or when
        ' gOfficial is 1.
        If gWebMode = 0 Then Exit Sub
        If GetSetting("NoCloudUpload") = "1" Then Exit Sub
        If gOfficial = 1 Then
            Exit Sub
        End If
        Dim a() As Byte
        Dim f() As Byte = Nothing
        Dim URL As String
        Dim Repsonse As String
        Dim FileSize As Long
        Dim FileChecksum As String

        If Trim(gRSID).Length = 0 Then Exit Sub
        If System.IO.Directory.Exists(gLocalPath & "\sync\") = False Then
            System.IO.Directory.CreateDirectory(gLocalPath & "\sync\")
        End If

        If System.IO.Directory.Exists(gLocalPath & "\sync\send\") = False Then
            Directory.CreateDirectory(gLocalPath & "\sync\send\")
        End If
        Dim provider As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        ' Files in \sync\ are named like RSID--yyyyMMddHHmm.sync, and the text after the last "--"
        ' is parsed with that exact pattern. The move itself depends only on whether more than 60
        ' seconds have passed since gPrevSyncDate, or on IsLastSend.
        For Each FL In Directory.GetFiles(gLocalPath & "\sync\")
            Dim n As String = FL.Substring(FL.LastIndexOf("--") + 2).Replace(".sync", "")
            Dim myDate = System.DateTime.ParseExact(n, "yyyyMMddHHmm", provider)
            Dim SecDiff As Integer = DateDiff(DateInterval.Second, gPrevSyncDate, Date.Now)
            If SecDiff > 60 Or IsLastSend Then
                System.IO.File.Move(FL, FL.Replace("\sync", "\sync\send"))
            End If
        Next

        If Trim(gRSID).Length = 0 Then Exit Sub
        If Trim(gWebDatabaseName).Length = 0 Then
            MsgBox("Account Number Incorrect Check Settings")
            Exit Sub
        End If
        If Trim(gWebDatabasePassword).Length = 0 Then
            MsgBox("Account Password Incorrect Check Settings")
            Exit Sub
        End If

        UpdateSatusLabel("Upload Cloud Sync...")
        For Each FL In Directory.GetFiles(gLocalPath & "\sync\send\")
            ' s4 is the RSID before the first "--" and s3 is the timestamp after the last "--".
            ' Only files whose RSID equals gRSID are sent; any others stay in the queue.
            Dim s2 As String = Path.GetFileName(FL).Replace(".sync", "")
            Dim s3 As String = s2.Substring(s2.LastIndexOf("--") + 2)
            Dim s4 As String = s2.Substring(0, s2.IndexOf("--"))

            If gRSID = s4 Then
                FileSize = GetFileSize(FL)
                FileChecksum = GetCRC32(FL)
                ' Registers the upload with the server, giving account, RSID, computer, timestamp,
                ' size and CRC, before the file itself is posted. Every parameter goes through hex
                ' encoding.
                URL = gMainSite & "gcd_sendsyncinfo.php?rc="
                URL += "&acn=" & NoSpace(ToHex(gWebDatabaseName))
                URL += "&acp=" & NoSpace(ToHex(gWebDatabasePassword))
                URL += "&sync_rsid=" & NoSpace(ToHex(gRSID))
                URL += "&sync_cid=" & NoSpace(ToHex(gComputerName))
                URL += "&sync_tid=" & NoSpace(ToHex(s3))
                URL += "&size=" & NoSpace(ToHex(Trim(Str(FileSize))))
                URL += "&crc=" & NoSpace(ToHex(FileChecksum))
                Repsonse = GetServerResponse(URL)
                ' The log line swaps the encoded password for *** so credentials are not written
                ' to the debug log.
                DebugError("SendSyncFile: send=" & URL.Replace("&acp=" & CStr(NoSpace(ToHex(gWebDatabasePassword))), "&acp=***") & "  receive=" & Repsonse)

                a = Nothing
                Using client As New System.Net.WebClient()
                    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
                    System.Net.ServicePointManager.DefaultConnectionLimit = 9999
                    client.Headers.Add("Content-Type", "binary/octet-stream")
                    'result returned from the webserver which contains whatever Response.Write() has outputted
                    a = client.UploadFile(gMainSite & "gcd_uploadsync.php", FL)
                    client.Dispose()
                End Using
                Dim s As String = ""
                If IsNothing(a) = False Then s = System.Text.Encoding.ASCII.GetString(a)
                ' The local file is deleted only when the upload reply carries OK=1. Otherwise the
                ' whole send stops, so the remaining queued files wait for the next call rather
                ' than being sent out of order.
                If Val(InputGetFromString(s, "OK")) = 1 Then
                    System.IO.File.Delete(FL)
                Else
                    Exit Sub
                End If
            End If
        Next
        If Directory.Exists(gLocalPath & "\sync\files") Then
            For Each FL In Directory.GetFiles(gLocalPath & "\sync\files\")

                ' Attached-file names carry the file id after the last "-FN" and a 12-character
                ' yyyyMMddHHmm timestamp after the last "--". Both are sent to the server.
                Dim FiLeName As String = Path.GetFileName(FL).Replace(".sync", "")
                Dim s3 As String = FiLeName.Substring(FiLeName.LastIndexOf("-FN") + 3)
                Dim S4 As String = FiLeName.Substring(FiLeName.LastIndexOf("--") + 2, 12)

                FileSize = GetFileSize(FL)
                FileChecksum = GetCRC32(FL)

                URL = gMainSite & "gcd_sendsyncfileinfo.php?rc="
                URL += "&acn=" & NoSpace(ToHex(gWebDatabaseName))
                URL += "&acp=" & NoSpace(ToHex(gWebDatabasePassword))
                URL += "&sync_rsid=" & NoSpace(ToHex(gRSID))
                URL += "&sync_cid=" & NoSpace(ToHex(gComputerName))
                URL += "&sync_tid=" & NoSpace(ToHex(S4))
                URL += "&sync_fid=" & NoSpace(ToHex(s3))
                URL += "&size=" & NoSpace(ToHex(Trim(Str(FileSize))))
                URL += "&crc=" & NoSpace(ToHex(FileChecksum))

                Repsonse = GetServerResponse(URL)
                DebugError("SendSyncFile: send=" & URL.Replace("&acp=" & CStr(NoSpace(ToHex(gWebDatabasePassword))), "&acp=***") & "  receive=" & Repsonse)
                ' f is reset for each file so that the reply to an earlier upload cannot cause
                ' this file to be deleted.
                f = Nothing
                ' The file is posted only when the info request is acknowledged with OK=1. A reply
                ' containing NoSend means the server will not take it, so the local copy is
                ' dropped without uploading.
                If Val(InputGetFromString(Repsonse, "OK")) = 1 Then
                    Using client As New System.Net.WebClient()
                        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
                        System.Net.ServicePointManager.DefaultConnectionLimit = 9999
                        client.Headers.Add("Content-Type", "binary/octet-stream")
                        'result returned from the webserver which contains whatever Response.Write() has outputted
                        f = client.UploadFile(gMainSite & "gcd_uploadsyncfile.php", FL)
                        client.Dispose()
                    End Using
                Else
                    If Repsonse.Contains("NoSend") Then
                        System.IO.File.Delete(FL)
                    End If
                End If
                If IsNothing(f) = False Then
                    Dim s As String = System.Text.Encoding.ASCII.GetString(f)
                    If Val(InputGetFromString(s, "OK")) = 1 Then
                        System.IO.File.Delete(FL)
                    End If
                End If

            Next
        End If
        UpdateSatusLabel("")
    End Sub
    ''' <summary>
    ''' Runs a receive at most once every 60 seconds, and only while gSyncLoopOff is True.
    ''' RecieveSyncFile also refreshes gPrevRecieveSync for each file it processes.
    ''' </summary>
    Public Sub RunSyncLoop()
        If gSyncLoopOff = False Then Exit Sub

        Dim SecDiff As Integer = DateDiff(DateInterval.Second, gPrevRecieveSync, Date.Now)
        If SecDiff < 60 Then Exit Sub

        RecieveSyncFile()
        gPrevRecieveSync = Date.Now
    End Sub
    ''' <summary>
    ''' Asks the server which attached-file keys it already holds, then zips and sends every tfiles
    ''' entry whose key is absent from that list and whose file exists locally.
    ''' </summary>
    Public Sub SendeSyncFiles()
        If gWebMode <> 1 Then Exit Sub

        Dim FolderPath As String = ""
        ' In local mode the files folder sits under the local database path; otherwise "files\" is
        ' resolved against the current directory.
        If gLocalMode = True Then FolderPath = gLocalDatabasePath & "\"
        Dim RS As String = GetServerResponse(gMainSite & "gcd_receivesyncfile_id.php?rc=" & "&acn=" & NoSpace(ToHex(gWebDatabaseName)) & "&acp=" & NoSpace(ToHex(gWebDatabasePassword)) & "&sync_cid=" & NoSpace(ToHex(gComputerName)) & "&sync_rsid=" & NoSpace(ToHex(gRSID)))
        If RS.Contains("OK=1;;") = False Then Exit Sub
        SelQueryT("SELECT client_id,name FROM tfiles", 0, 0)
        While slsGetRow(0)
            ' Files are stored on disk as client_id_name, and the server's reply lists keys
            ' delimited by pipes, so each key is matched as "|key|" to avoid partial matches.
            Dim f As String = InputGet("client_id", 0, False, 0) & "_" & InputGet("name", 1, False, 0)
            If RS.Contains("|" & functionGetKeyFromString(f).ToString & "|") = False Then
                If System.IO.File.Exists(FolderPath + "files\" & f) = True Then
                    ZipCopySend(FolderPath + "files\" & f, f)
                End If
            End If
        End While
    End Sub
    ''' <summary>
    ''' Extracts one file's payload from a server reply: it finds the file name, then the next
    ''' "FS;;&lt;br&gt;" marker after it, and returns the text up to "&lt;br&gt;FE;;". For example,
    ''' "name1 FS;;&lt;br&gt;abc|def&lt;br&gt;FE;;" gives "abc|def". If any of the three is missing,
    ''' the result is an empty string.
    ''' </summary>
    Public Function GetFileString(input_buffer As String, SyncFileName As String)
        Dim index As Integer = input_buffer.IndexOf(SyncFileName)
        If index <> -1 Then
            index = input_buffer.IndexOf("FS;;<br>", index)
            If index <> -1 Then
                ' Skips the 8 characters of the "FS;;<br>" start marker.
                index += 8
                Dim FileEndIndex As Integer = input_buffer.IndexOf("<br>FE;;", index)
                If FileEndIndex <> -1 Then
                    Return input_buffer.Substring(index, FileEndIndex - index)
                End If
            End If

        End If
        Return ""
    End Function
    ''' <summary>
    ''' Downloads SQL sync files produced by other computers with the same RSID and replays them in
    ''' one transactional batch. It logs each applied file in tsynclog and advances the stored sync
    ''' timestamp. The gRunningRecieveSyncFile flag blocks re-entry, which can happen through
    ''' Application.DoEvents. ErrorHandler is also reached when the method falls through normally,
    ''' so the flag and status label are reset on every path except the early exits, which reset
    ''' them themselves.
    ''' </summary>
    Public Sub RecieveSyncFile()
        On Error GoTo ErrorHandler
        If gWebMode = 0 Then Exit Sub
        If gRunningRecieveSyncFile = True Then Exit Sub
        gRunningRecieveSyncFile = True

        RecieveSyncAttachedFile()

        If gWebMode = 1 Then
            SelQueryT("SELECT sync_datetime FROM trwd WHERE id='1'", 0, 0)
            If slsGetRow(0) = True Then
                gSyncDateTime = InputGet("sync_datetime", 0, False, 0)
            End If
            InputCloseSelect(0)
            ' Without a stored timestamp, a fixed early start value is used so that the first
            ' request covers all files the server holds.
            If gSyncDateTime.Length = 0 Then gSyncDateTime = "2020-01-01 00:00:00"
            If Trim(gRSID).Length = 0 Then
                gRunningRecieveSyncFile = False
                Exit Sub
            End If

            If Trim(gWebDatabaseName).Length = 0 Then
                MsgBox("Account Number Incorrect Check Settings")
                gRunningRecieveSyncFile = False
                Exit Sub
            End If
            If Trim(gWebDatabasePassword).Length = 0 Then
                MsgBox("Account Password Incorrect Check Settings")
                gRunningRecieveSyncFile = False
                Exit Sub
            End If

            Dim StartDate As String = gSyncDateTime
            Dim Repsonse As String = GetServerResponse(gMainSite & "gcd_receivesyncinfo_v2.php?rc=" & "&acn=" & NoSpace(ToHex(gWebDatabaseName)) & "&acp=" & NoSpace(ToHex(gWebDatabasePassword)) & "&sync_dt=" & NoSpace(ToHex(gSyncDateTime)) & "&sync_cid=" & NoSpace(ToHex(gComputerName)) & "&sync_rsid=" & NoSpace(ToHex(gRSID)))
            ' A missing or non-numeric FileCount evaluates to 0 and ends the receive.
            Dim FileCount As Integer = Val(InputGetFromString(Repsonse, "FileCount"))

            If FileCount = 0 Then
                UpdateSatusLabel("")
                gRunningRecieveSyncFile = False
                Exit Sub
            End If
            If FileCount > 0 Then
                UpdateSatusLabel("Downloading Cloud Sync...")
            End If

            Dim qry As String = "BEGIN TRANSACTION;" & vbNewLine
            Dim DoCommit As Integer = 0
            Dim FilesQueryMaked = New List(Of String)()
            ' Collects the names of files already applied since the last sync point, so that files
            ' the server sends again are skipped. Names applied during this run are added below
            ' for the same purpose.
            SelQueryT("SELECT sync_file_name FROM tsynclog WHERE date>='" & Replace(gSyncDateTime, "'", "''") & "'", 0, 0)
            Do While slsGetRow(0)
                FilesQueryMaked.Add(InputGet("sync_file_name", 0, False, 0))
            Loop
            Dim NewSyncDateTime As String = InputGetFromString(Repsonse, "SyncDateTime")

            For iFile = 0 To FileCount - 1
                ' DoEvents keeps the UI responsive during long downloads. gPrevRecieveSync is
                ' refreshed so that RunSyncLoop does not start another receive meanwhile.
                UpdateSatusLabel("Downloading Cloud Sync " + JStrL(iFile) + "/" + JStrL(FileCount))
                Application.DoEvents()
                Dim SyncFileName As String = InputGetFromString(Repsonse, "FileName" & JStrL(iFile))
                gPrevRecieveSync = Date.Now
                If FilesQueryMaked.Contains(SyncFileName) = True Then
                    Continue For
                End If
                ' The payload is pipe-separated: segment 0 is an encrypted header holding
                ' DatabaseVersion, ComputerID and RSID, and each later segment is an encrypted SQL
                ' script.
                Dim vSplit = CStr(GetFileString(Repsonse, SyncFileName)).Split("|"c)
                Dim NewQRY As String = WEBDecryptString(vSplit(0), 2, False)
                Dim DatabaseVersion As Double = Val(InputGetFromString(NewQRY, "DatabaseVersion"))
                Dim ComputerID As String = InputGetFromString(NewQRY, "ComputerID")
                Dim RSID As String = InputGetFromString(NewQRY, "RSID")
                ' A header version above the threshold triggers the main form's silent restart
                ' update, and processing of the current file continues.
                If DatabaseVersion > 2.7692 Then
                    frmMain.SilentRestartUpdate()
                End If
                ' Files that this computer produced itself, or that carry another RSID, are not
                ' replayed, and they are not logged in tsynclog either.
                If ComputerID <> gComputerName And RSID = gRSID Then
                    For i = 1 To vSplit.Length - 1
                        If vSplit(i).Length > 0 Then
                            Dim s As String = WEBDecryptString(vSplit(i), 2, False)
                            ' Turns each statement that starts with "Insert", at the start of the
                            ' script or after a semicolon, into "Insert or Replace". For example,
                            ' "Insert into t values(1);Insert into t values(2)" becomes two Insert
                            ' or Replace statements, so replayed rows overwrite existing ones
                            ' instead of failing. The match is case-sensitive.
                            If s.Contains("Insert") Then s = Regex.Replace(s, "(^|;)(\s*)Insert\b", "$1$2Insert or Replace")
                            ' Scripts touching tsynclog are skipped so that each computer keeps
                            ' its own applied-files log.
                            If s.Contains("tsynclog") Then Continue For
                            DebugError("RecieveSyncFile: " & SyncFileName)
                            If CheckTableFromQuery(s) = True Then
                                ' VACUUM is removed because it cannot run inside the transaction
                                ' this batch keeps open.
                                s = s.Replace("VACUUM", "")
                                s = s.Replace("vacuum", "")

                                ' The 18 characters match the length of "BEGIN TRANSACTION;". A
                                ' script that opens its own transaction first gets the batch's
                                ' open transaction committed, so the two do not nest.
                                Dim ss As String = s.Substring(0, Math.Min(18, s.Length)).ToUpper
                                If ss = "BEGIN TRANSACTION;" Then
                                    qry += "COMMIT;"
                                End If
                                qry += s & ";"
                                ' After s and ";" are appended, these checks test whether the
                                ' script ended with "COMMIT;", either directly or followed by a
                                ' line break and the added ";". For example, "...COMMIT;" +
                                ' vbNewLine + ";" matches the second check. When it does, a new
                                ' transaction is opened so that later statements stay inside one.
                                If qry.Substring(qry.Length - 1 - 7, 7) = "COMMIT;" Or qry.Substring(qry.Length - 1 - 9, 7) = "COMMIT;" Then
                                    qry += "BEGIN TRANSACTION;"

                                End If
                                ' Counts the accepted scripts; the batch is executed only when at
                                ' least one was added.
                                DoCommit += 1
                            Else
                                s = ""
                            End If
                        End If
                    Next
                    FilesQueryMaked.Add(SyncFileName)
                    ' The log entry is added inside the same batch, so a file is recorded as
                    ' applied only together with its statements.
                    qry += "INSERT INTO tsynclog(date,sync_file_name)Values('" & DateTimeNow() & "','" & Replace(SyncFileName, "'", "''") & "');"
                End If
            Next
            qry += "COMMIT;"

            If DoCommit > 0 Then
                ExeQueryT(qry, 0, True)
            End If

            ' The server's SyncDateTime becomes the new starting point even when no script was
            ' applied. The server is told which range was consumed, and the value is persisted in
            ' trwd, in the CloudSyncDate setting and, when an outlet is selected, in that outlet's
            ' setting.
            gSyncDateTime = NewSyncDateTime
            Repsonse = GetServerResponse(gMainSite & "gcd_confirmsync.php?rc=" & "&acn=" & NoSpace(ToHex(gWebDatabaseName)) & "&acp=" & NoSpace(ToHex(gWebDatabasePassword)) & "&sync_sdt=" & NoSpace(ToHex(StartDate)) & "&sync_edt=" & NoSpace(ToHex(gSyncDateTime)) & "&sync_cid=" & NoSpace(ToHex(gComputerName)) & "&sync_rsid=" & NoSpace(ToHex(gRSID)))
            ExeQueryT("UPDATE trwd SET sync_datetime='" & Replace(gSyncDateTime, "'", "''") & "'", 0, False)
            SetSetting("CloudSyncDate", gSyncDateTime)
            If gOutletIndex <> -1 Then
                SetSetting("ExternalSyncDate" & JStrL(gOutletIndex), gSyncDateTime)
            End If
            CheckDuplicatesForAllForms()
        End If
ErrorHandler:
        UpdateSatusLabel("")
        gRunningRecieveSyncFile = False
    End Sub
End Module

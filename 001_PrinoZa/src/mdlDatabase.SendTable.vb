' Packs every row changed since a cutoff date, from a fixed set of tables plus the form tables,
' into an AES-encrypted zip, then either copies it to a given path or uploads each pending package
' for the current RSID to the web server. SendTable writes a plain temporary file, zips it and
' deletes the temporary copy; after an upload that the server accepts, it moves the stored cutoff
' forward and logs the file. GetDataString, ReplaceID and the two NeedsToBeUpdated functions serve
' the reading side: they find tagged values in lines, decrypt them, swap the leading id of an
' insert statement, and compare modification dates against local lists.
Imports Ionic.Zip
Imports System.Collections.Generic
Imports System.Math
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Linq

Partial Module mdlDatabase

    Public Sub SendTable(nDate As String, Optional ByVal FileOutput As String = "")
        ' Each of these three guards ends a normal upload run, but a non-empty FileOutput skips
        ' all of them, so an export to a file still works.
        If GetSetting("NoCloudUpload") = "1" And FileOutput.Length = 0 Then Exit Sub
        If (gOfficial = 1 And FileOutput.Length = 0) Then Exit Sub
        If gWebMode <> 1 And FileOutput.Length = 0 Then Exit Sub
        Dim fName As String, Sum As String, FileSize As Long, code As String, result As String
        Dim SyncID As String

        SyncID = GetSyncID()

        ' The upload loop matches file names against gRSID, so with no RSID there is nothing to
        ' send.
        If (Trim(gRSID).Length = 0) Then Exit Sub

        If Not IO.Directory.Exists(gLocalPath & "\sync\") Then IO.Directory.CreateDirectory(gLocalPath & "\sync\")
        If Not IO.Directory.Exists(gLocalPath & "\sync\table\") Then IO.Directory.CreateDirectory(gLocalPath & "\sync\table\")

        Dim q As String = ""
        Dim lastmoddate As String = ""
        If nDate.Length = 0 Then
            lastmoddate = GetSetting("CloudTableDate")
            ' DateTime.Parse throws if the stored CloudTableDate setting cannot be read as a date.
            Dim LastDate As DateTime = DateTime.Parse(lastmoddate)
            Dim NowDate As DateTime = DateTime.Now
            ' If the last sync was in another calendar month, the window becomes the 35 days
            ' before now, unless the stored date is earlier still.
            If LastDate.Month <> NowDate.Month AndAlso NowDate.AddDays(-35) < LastDate Then
                ' If the last sync was five days ago but in the previous month, the cutoff moves
                ' back to 35 days ago; if it was 50 days ago, the stored date is kept.
                lastmoddate = Format(NowDate.AddDays(-35), "yyyy-MM-dd HH:mm:ss")
            End If
        Else
            lastmoddate = nDate
        End If

        Dim tabs As New List(Of String)
        Dim cnt As Integer = 0

        'Create Info file
        If IO.File.Exists(gLocalPath & "\sync\table\T" & SyncID & ".sync") Then IO.File.Delete(gLocalPath & "\sync\table\T" & SyncID & ".sync")
        ' Header fields are joined by ";;" and encrypted as one block, and the trailing "|" makes
        ' that block the first record of the file.
        Dim infostr As String = ""
        infostr &= "Date=" & DateTimeNow() & ";;"
        infostr &= "DatabaseVersion=" & gVersionDatabase.ToString & ";;"
        infostr &= "ComputerID=" & gComputerName & ";;"
        infostr &= "RSID=" & gRSID & ";;"
        infostr &= "LastModDate=" & lastmoddate & ";;"
        infostr &= "TableVersion=1.01" & ";;"
        ' The file was deleted just before, so AppendAllText creates it fresh.
        IO.File.AppendAllText(gLocalPath & "\sync\table\T" & SyncID & ".sync", WEBEncryptData(infostr, 2, False) & "|")

        'Write Static forms
        If IO.File.Exists(gLocalPath & "\sync\table\T" & SyncID & ".sync") Then
            Dim FormCount As Integer = 0
            Dim FormList As New List(Of String)
            'static form
            FormList.Add("tclientdetails")
            FormList.Add("tlink_client")
            FormList.Add("tgservice")
            FormList.Add("tcasenote")
            FormList.Add("tcalitem")
            If CheckTableExsists("tfiles", 0) Then FormList.Add("tfiles")
            ' The type value is encrypted the same way as the stored column, so the literal
            ' comparison can match.
            SelQuery("SELECT * FROM tform WHERE type='" & InputEncrypt("2", 2, False) & "'", 0, 0, True)
            While slsGetRow(0)
                Dim code4 As String = InputGet("idcode", 2, False, 0)
                If Not FormList.Contains(code4) Then
                    FormList.Add(InputGet("idcode", 2, False, 0))
                End If
            End While
            For Each code2 As String In FormList
                q = ""
                cnt = 0

                If CheckTableExsists(code2, 0) Then
                    Dim SessionIDMust As Boolean = False
                    ' Only tables with both columns send real session and case ids; rows of other
                    ' tables send 0 for both.
                    If ColumnNameExists(code2, "session_id") = True And ColumnNameExists(code2, "case_id") = True Then
                        'sessionid checking needed
                        SessionIDMust = True
                    End If
                    ' The cutoff is placed directly in the SQL text, and because of >= the rows
                    ' stamped exactly at the cutoff are sent again.
                    SelQuery("SELECT * FROM " & code2 & " WHERE mod_date>='" & lastmoddate & "'", 0, 0, True)

                    ' Each table produces a Fields record, then ID, SessionID, CaseID, ModDate and
                    ' Row records keyed by table name, row counter and suffix, then Count and
                    ' FormName records.
                    q &= code2 & "Fields=" & GetFieldList(tabs) & "|"
                    While slsGetRow(0)
                        q &= code2 & JStrL(cnt) & "ID=" & InputGet("id", 0, False, 0) & "|"

                        If SessionIDMust Then
                            q &= code2 & JStrL(cnt) & "SessionID=" & InputGet("session_id", 0, False, 0) & "|"
                            q &= code2 & JStrL(cnt) & "CaseID=" & InputGet("case_id", 0, False, 0) & "|"
                        Else
                            q &= code2 & JStrL(cnt) & "SessionID=0|"
                            q &= code2 & JStrL(cnt) & "CaseID=0|"
                        End If

                        q &= code2 & JStrL(cnt) & "ModDate=" & InputGet("mod_date", 0, False, 0) & "|"
                        q &= code2 & JStrL(cnt) & "Row=" & GetRowData(code2, tabs, True) & "|"
                        cnt += 1
                    End While
                    ' An existing table with no changed rows still writes Fields, Count and
                    ' FormName, so FormCount counts every table that exists, not only those with
                    ' changes.
                    q &= code2 & "Count=" & JStrL(cnt) & "|"
                    q &= "FormName" & JStrL(FormCount) & "=" & code2 & "|"
                    FormCount += 1
                    ' q is appended once per table and reset at the top of the next pass, so only
                    ' one table's text is held in memory.
                    IO.File.AppendAllText(gLocalPath & "\sync\table\T" & SyncID & ".sync", q)
                End If
            Next
            q = ""
            q &= "FormCount=" & JStrL(FormCount) & "|"
            IO.File.AppendAllText(gLocalPath & "\sync\table\T" & SyncID & ".sync", q)

            ' The temporary "T" file is zipped with WinZip AES-256 into a file named SyncID.sync
            ' in the same folder; the password is the main key plus a fixed suffix.
            Using zip1 As ZipFile = New ZipFile
                zip1.Password = GetMainKey() & "F214"
                zip1.Encryption = EncryptionAlgorithm.WinZipAes256
                zip1.AddFile(gLocalPath & "\sync\table\T" & SyncID & ".sync", "")
                zip1.Save(gLocalPath & "\sync\table\" & SyncID & ".sync")
            End Using

            ' In export mode the zip is copied out and then removed; File.Copy throws if the
            ' target already exists.
            If FileOutput.Length > 0 Then
                IO.File.Copy(gLocalPath & "\sync\table\" & SyncID & ".sync", FileOutput)
                IO.File.Delete(gLocalPath & "\sync\table\" & SyncID & ".sync")
            End If

            ' The plain temporary file is removed in both modes.
            IO.File.Delete(gLocalPath & "\sync\table\T" & SyncID & ".sync")

            UpdateSatusLabel(("Upload Cloud Sync..."))
            If FileOutput.Length = 0 Then
                ' Every zip in the folder is tried, including ones left by earlier failed uploads,
                ' so they are retried. A name must contain "--": the text before the first one is
                ' compared with gRSID, and the text after the last one is sent as the table id.
                For Each fName In IO.Directory.GetFiles(gLocalPath & "\sync\table\")
                    Dim filename As String = IO.Path.GetFileName(fName).Replace(".sync", "")
                    Dim guid2 As String = filename.Substring(filename.LastIndexOf("--") + 2)
                    Dim rsid2 As String = filename.Substring(0, filename.IndexOf("--"))
                    If gRSID = rsid2 Then
                        FileSize = GetFileSize(fName)
                        Sum = GetCRC32(fName)
                        ' The info request sends hex-encoded credentials and identifiers, plus the
                        ' file size and CRC32, before the file itself; its reply is only logged.
                        code = gMainSite & "gcd_sendsynctableinfo.php?rc="
                        code &= "&acn=" & NoSpace(ToHex(gWebDatabaseName))
                        code &= "&acp=" & NoSpace(ToHex(gWebDatabasePassword))
                        code &= "&sync_rsid=" & NoSpace(ToHex(gRSID))
                        code &= "&sync_cid=" & NoSpace(ToHex(gComputerName))
                        code &= "&sync_tid=" & NoSpace(ToHex(guid2))
                        code &= "&size=" & NoSpace(ToHex(Trim(Str(FileSize))))
                        code &= "&crc=" & NoSpace(ToHex(Sum))
                        result = GetServerResponse(code)
                        ' The password parameter is masked before logging.
                        DebugError("SendSyncFile: send=" & Regex.Replace(code, "&acp=[^&]*", "&acp=***") & "  receive=" & result)
                        Dim bb As Byte()
                        Using Client As WebClient = New WebClient
                            ' These are process-wide settings, so they also affect every later
                            ' request in the program.
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                            ServicePointManager.DefaultConnectionLimit = 9999
                            Client.Headers.Add("Content-Type", "binary/octet-stream")
                            bb = Client.UploadFile(gMainSite & "gcd_uploadsynctable.php", fName)
                            Client.Dispose()
                        End Using
                        ' The reply is decoded as ASCII, and only an OK value of 1 counts as
                        ' success; on any other reply the file stays and the cutoff stays where it
                        ' was.
                        If Val(InputGetFromString(System.Text.Encoding.ASCII.GetString(bb), "OK")) = 1 Then
                            'delete file if upload was successful
                            SetSetting("CloudTableDate", DateTimeNow())
                            ' Unless gOutletIndex is -1, a copy of the date is also stored under a
                            ' per-index setting key.
                            If gOutletIndex <> -1 Then
                                gSyncTableDateTime = DateTimeNow()
                                SetSetting("ExternalTableDate" & JStrL(gOutletIndex), gSyncTableDateTime)
                            End If
                            IO.File.Delete(fName)
                            If FileOutput.Length = 0 Then ExeQueryT("INSERT INTO tsynclog(date,sync_file_name)Values('" & DateTimeNow() & "','T" & SyncID & ".sync')", 0, True)
                        End If
                    End If
                Next
                ' Called after the loop whether or not any upload succeeded.
                SendeSyncFiles()


            End If
            UpdateSatusLabel("")
        End If


    End Sub
    ''' <summary>
    ''' Values of Update below 2 return Data unchanged. Otherwise the first quoted value after "('"
    ''' is replaced: a new generated id when Update is 2, or Update itself. For example,
    ''' "(id,a)VALUES('17','x')" with Update 350 becomes "(id,a)VALUES('350','x')". The string must
    ''' contain "(id," and a closing "'," after the first value, or it is returned as it is.
    ''' </summary>
    Function ReplaceID(ByVal Data As String, ByVal Update As Long)
        If Update < 2 Then Return Data
        Dim pos As Integer = Data.IndexOf("('") + 1
        Dim posEnd As Integer = Data.IndexOf("',", pos)
        If Data.IndexOf("(id,") >= 0 And pos >= 0 And posEnd > pos Then
            If Update = 2 Then
                Return Mid(Data, 1, pos + 1) & JStrL(GenerateID(True)) & Mid(Data, posEnd + 1)
            Else
                Return Mid(Data, 1, pos + 1) & JStrL(Update) & Mid(Data, posEnd + 1)
            End If
        Else
            Return Data
        End If
    End Function
    ''' <summary>
    ''' Lines match when they start with FindTag, and the value begins one character after the tag,
    ''' so "tcasenote0ID=5" with tag "tcasenote0ID" gives "5". The search starts at
    ''' DataStringPrevIndex, the line after the last match, so tags read in file order are found
    ''' quickly; if none is found, a second pass from the first line checks the earlier lines. A tag
    ''' that matches no line returns an empty result. Encrypted values are decrypted and then passed
    ''' to ReplaceID.
    ''' </summary>
    Function GetDataString(ByVal FindTag As String, ByVal strLines() As String, ByVal Encrypt As Integer, Optional Update As Long = 0)
        Dim Index As Integer = -1
        For i As Integer = DataStringPrevIndex To strLines.Length - 1
            If FindTag = Mid(strLines(i), 1, FindTag.Length) Then
                Index = i
                DataStringPrevIndex = i + 1
                Exit For
            End If
        Next
        If Index = -1 Then
            For i As Integer = 0 To strLines.Length - 1
                If FindTag = Mid(strLines(i), 1, FindTag.Length) Then
                    Index = i
                    DataStringPrevIndex = i + 1
                    Exit For
                End If
            Next
        End If

        If Index >= 0 Then
            Dim Out As String = Mid(strLines(Index), FindTag.Length + 2)
            If Encrypt > 0 Then
                Return ReplaceID(WEBDecryptString(Out, Encrypt, False), Update)
            Else
                Return Out
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' IDList and ModList are parallel lists, and the first matching id decides the result. True
    ''' means the incoming row is at least one whole second newer, or its id is not known locally,
    ''' so it is new. With a local time of 10:00:00, an incoming 10:00:05 gives True and an incoming
    ''' 10:00:00 gives False.
    ''' </summary>
    Function NeedsToBeUpdated(ByVal nID As String, ByVal nModDate As String, ByVal IDList As List(Of String), ByVal ModList As List(Of String))
        For i As Integer = 0 To IDList.Count - 1
            If IDList(i) = nID Then
                Dim NewDate As DateTime = DateTime.Parse(nModDate)
                Dim OldDate As DateTime = DateTime.Parse(ModList(i))
                If DateDiff(DateInterval.Second, OldDate, NewDate) > 0 Then
                    Return True
                End If
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Matches on the pair of case id and session id and ignores nID. It returns the local id when
    ''' the incoming row is newer, 0 when it is not, and 2 when no pair matches, which fits
    ''' ReplaceID: 0 leaves the statement alone, 2 generates a new id, and a local id above 1 is
    ''' written in as the row id.
    ''' </summary>
    Function NeedsToBeUpdated2(ByVal nID As String, ByVal nCaseID As String, ByVal nSessionID As String, ByVal nModDate As String, ByVal IDList As List(Of String), ByVal CaseIDList As List(Of String), ByVal SessionIDList As List(Of String), ByVal ModList As List(Of String))
        For i As Integer = 0 To CaseIDList.Count - 1
            If CaseIDList(i) = nCaseID And SessionIDList(i) = nSessionID Then
                Dim NewDate As DateTime = DateTime.Parse(nModDate)
                Dim OldDate As DateTime = DateTime.Parse(ModList(i))
                If DateDiff(DateInterval.Second, OldDate, NewDate) > 0 Then
                    Return Val(IDList(i))
                End If
                Return 0
            End If
        Next
        Return 2
    End Function
End Module

Option Compare Binary
Option Explicit On
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO
Imports PrinoZa.mdlGlobal
Imports PrinoZa.frmMain
Imports Ionic.Zip
Partial Module mdlDatabase


    ''' <summary>
    ''' Merges table sync packages into the local database. With no nPath, it gets a package list
    ''' from the server, downloads each zip, merges it, logs it in tsynclog and then confirms the
    ''' covered time range with the server. With nPath, it merges only the one zip already in the
    ''' temp folder and does not contact the server or write to the log. Each Exit Sub inside the
    ''' Try returns at once, so the duplicate check and the status reset at the end run only when
    ''' the Try block finishes or throws.
    ''' </summary>
    Public Sub RecieveTable(Optional nDate As String = "", Optional nPath As String = "")
        ' Work happens only in web mode 1 or when a package path is given. With gWebMode 0 and no
        ' path, the method returns before touching any folder.
        If gWebMode = 0 And nPath.Length = 0 Then Exit Sub
        Try
            If gWebMode = 1 Or nPath.Length > 0 Then
                ' The folders are created one level at a time. The temp folder holds both the
                ' downloaded zip and the "T"-prefixed file extracted from it.
                If Not Directory.Exists(gLocalPath & "\sync\") Then Directory.CreateDirectory(gLocalPath & "\sync\")
                If Not Directory.Exists(gLocalPath & "\sync\table\") Then Directory.CreateDirectory(gLocalPath & "\sync\table\")
                If Not Directory.Exists(gLocalPath & "\sync\table\temp\") Then Directory.CreateDirectory(gLocalPath & "\sync\table\temp\")
                ' An explicit nDate replaces the stored sync time. An empty stored time then falls
                ' back to the fixed start value, so the server is asked for everything since that
                ' point.
                If nDate.Length > 0 Then gSyncTDateTime = nDate
                If gSyncTDateTime.Length = 0 Then gSyncTDateTime = "2020-01-01 00:00:00"
                ' Without an RSID the method returns before any server call. Packages are later
                ' accepted only when their RSID matches this one.
                If Trim(gRSID).Length = 0 Then Exit Sub
                ' Account name and password checks apply only to the server path, because
                ' importing a local file never sends credentials.
                If nPath.Length = 0 Then
                    If Trim(gWebDatabaseName).Length = 0 Then
                        MsgBox("Account Number Incorrect Check Settings")
                        Exit Sub
                    End If

                    If Trim(gWebDatabasePassword).Length = 0 Then
                        MsgBox("Account Password Incorrect Check Settings")
                        Exit Sub
                    End If
                End If

                ' Keeps the sync time from before this run so the confirmation call can report
                ' where the merged range started.
                Dim sTempSyncDate As String = gSyncTDateTime
                Dim nTotal As Integer = 0

                Dim sFileInfo As String
                ' The server reply is key/value text read with InputGetFromString. FileCount gives
                ' how many FileName0..FileNameN-1 entries follow, and a local path always counts
                ' as one package.
                If nPath.Length = 0 Then
                    sFileInfo = GetServerResponse(gMainSite & "gcd_receivesynctableinfo.php?rc=" + "&acn=" & NoSpace(ToHex(gWebDatabaseName)) + "&acp=" + NoSpace(ToHex(gWebDatabasePassword)) + "&sync_dt=" + NoSpace(ToHex(gSyncTDateTime)) + "&sync_cid=" + NoSpace(ToHex(gComputerName)) + "&sync_rsid=" & NoSpace(ToHex(gRSID)))
                    nTotal = Val(InputGetFromString(sFileInfo, "FileCount"))
                Else
                    nTotal = 1
                End If

                If nTotal = 0 Then
                    UpdateSatusLabel("")
                    Exit Sub
                ElseIf nTotal > 0 Then
                    UpdateSatusLabel("Downloading Cloud Sync...")
                End If
                Dim nMerged As Integer = 0
                ' LimitTableLoadCount caps how many packages one call merges. A missing or zero
                ' setting becomes 10, -1 disables merging entirely, and FullTableDownload=1 raises
                ' the cap to the full file count.
                Dim nMergedLimit As Integer = Val(GetSetting("LimitTableLoadCount"))
                If nMergedLimit = 0 Then nMergedLimit = 10
                If nMergedLimit = -1 Then Exit Sub


                ' Collects names already merged since gSyncDateTime so the server path can skip
                ' them. Stored names carry a "T" prefix, which is why the check below prepends
                ' "T".
                Dim oScannedFiles As New List(Of String)
                SelQueryT("SELECT sync_file_name FROM tsynclog WHERE date>='" + gSyncDateTime + "'", 0, 0)
                While slsGetRow(0)
                    oScannedFiles.Add(InputGet("sync_file_name", 0, False, 0))
                End While
                If GetSetting("FullTableDownload") = "1" Then
                    nMergedLimit = nTotal
                End If
                Dim nSyncDateTime As String = InputGetFromString(sFileInfo, "SyncDateTime")
                ' Packages are taken from the highest index down to 0. For example, with nTotal 3
                ' the status shows 2/3, then 1/3, then 0/3.
                For nCount As Integer = nTotal - 1 To 0 Step -1
                    UpdateSatusLabel("Downloading Cloud Sync " + JStrL(nCount) + "/" + JStrL(nTotal))
                    ' DoEvents lets the status label repaint and the UI respond during long
                    ' downloads.
                    Application.DoEvents()
                    Dim nSFileName As String
                    If nPath.Length = 0 Then
                        nSFileName = InputGetFromString(sFileInfo, "FileName" + JStrL(nCount))
                    Else
                        nSFileName = nPath
                    End If
                    gPrevRecieveSync = DateTime.Now
                    ' On the server path, names containing "--" + this computer's name are
                    ' skipped, as are names already logged. A local path bypasses both tests.
                    If (nPath.Length > 0 Or nSFileName.IndexOf("--" + gComputerName + "--") = -1) And (nPath.Length > 0 Or oScannedFiles.Contains("T" + nSFileName) = False) Then
                        ' AndAlso means nothing is downloaded once nMerged reaches the cap. Those
                        ' files are neither merged nor logged, so a later call finds them again.
                        If nMerged < nMergedLimit AndAlso (nPath.Length > 0 Or DownloadFile(gMainSite & "gcd_sync_table/" + nSFileName, gLocalPath & "\sync\table\temp\" + nSFileName) = True) Then
                            nMerged = nMerged + 1
                            Using zip1 As ZipFile = New ZipFile()
                                If nPath.Length = 0 Then
                                    zip1.Initialize(gLocalPath & "\sync\table\temp\" + nSFileName)
                                Else
                                    zip1.Initialize(gLocalPath & "\sync\table\temp\" + nPath)
                                End If
                                ' The zip is opened with the key from GetMainKey plus a fixed
                                ' suffix and AES-256. This must match how the package was built,
                                ' or extraction throws and the catch ends the run.
                                zip1.Password = GetMainKey() + "ZIP_KEY_SUFFIX"
                                zip1.Encryption = EncryptionAlgorithm.WinZipAes256
                                zip1.ExtractAll(gLocalPath & "\sync\table\temp\", ExtractExistingFileAction.OverwriteSilently)
                            End Using
                            ' The zip is removed after extraction. For a local import nSFileName
                            ' equals nPath, so the imported zip itself is deleted.
                            File.Delete(gLocalPath & "\sync\table\temp\" & nSFileName)
                            Dim sTableData As String = ReadFileString(gLocalPath & "\sync\table\temp\" & "T" & nSFileName)
                            ' Packages whose data begins with tclientdetails are not merged here,
                            ' but on the server path they are still logged below as processed.
                            If Mid(sTableData, 1, 14) <> "tclientdetails" Then

                                ' The data is "|"-separated. Segment 0 is an encrypted header of
                                ' key/value pairs, and the other sections are read through
                                ' GetDataString with a section index of 0 or 2.
                                Dim DataSplit() As String = sTableData.Split("|")
                                Dim nSystemData As String = WEBDecryptString(DataSplit(0), 2, False)
                                Dim nVersion As Double = Val(InputGetFromString(nSystemData, "DatabaseVersion"))
                                Dim nComputerID As String = InputGetFromString(nSystemData, "ComputerID")
                                Dim nRSID As String = InputGetFromString(nSystemData, "RSID")
                                Dim nModDate As String = InputGetFromString(nSystemData, "ModDate")
                                Dim nTableVersion As String = InputGetFromString(nSystemData, "TableVersion")
                                ' A header DatabaseVersion above this build's 2.7692 asks the main
                                ' form to restart into an update. The merge still continues
                                ' afterwards in this call.
                                If nVersion > 2.7692 Then
                                    My.Forms.frmMain.SilentRestartUpdate()
                                End If
                                ' Merging needs three things: the package came from another
                                ' computer (or was imported by path), it carries this RSID, and
                                ' its TableVersion is at least 1.01. For example, "1.0" gives 1.0,
                                ' which is below 1.01, so the package is skipped but still logged.
                                If (nComputerID <> gComputerName Or nPath.Length > 0) And nRSID = gRSID And Val(nTableVersion) >= 1.01 Then

                                    'If file isn't from self or launched from a menu

                                    Dim nFormList As New List(Of String)
                                    ' FormCount and FormName0..N list the tables carried in this
                                    ' package.
                                    For f_count As Integer = 0 To CInt(Val(GetDataString("FormCount", DataSplit, 0, 0))) - 1
                                        nFormList.Add(GetDataString("FormName" + JStrL(f_count), DataSplit, 0, 0))
                                    Next
                                    ' nCountList counts forms by their position in the package.
                                    ' The first five forms compare rows by id and mod_date only,
                                    ' and every later form also loads case_id and session_id.
                                    Dim nCountList As Integer = 0
                                    For Each nForm In nFormList
                                        Dim nItemIDLoaded As New List(Of String)
                                        Dim nCaseIDLoaded As New List(Of String)
                                        Dim nSessionIDLoaded As New List(Of String)
                                        Dim nModDateLoaded As New List(Of String)
                                        ' A missing table is created with just id and mod_date so
                                        ' the SELECTs and ALTERs below have a table to work on.
                                        If CheckTableExsists(nForm, 0) = False Then
                                            ExeQueryT("Create Table If Not Exists " + nForm + " (id INTEGER PRIMARY KEY,mod_date NUMERIC)", 0, True)
                                        End If

                                        If nCountList < 5 Then
                                            ' Loads local rows modified on or after the package
                                            ' ModDate, with single quotes doubled. These lists are
                                            ' what NeedsToBeUpdated compares incoming rows
                                            ' against.
                                            SelQuery("SELECT id,mod_date FROM " + nForm + " WHERE mod_date>='" + nModDate.Replace("'", "''") + "'", 0, 0, True)
                                            While slsGetRow(0)
                                                nItemIDLoaded.Add(InputGet("id", 0, False, 0))
                                                nModDateLoaded.Add(InputGet("mod_date", 0, False, 0))
                                            End While
                                        Else
                                            ' These columns must exist before the SELECT below
                                            ' names them, or the query would fail on older tables.
                                            If ColumnNameExists(nForm, "case_id") = False Then
                                                ExeQueryT("ALTER TABLE " + nForm + " ADD case_id", 0, True)
                                            End If
                                            If ColumnNameExists(nForm, "session_id") = False Then
                                                ExeQueryT("ALTER TABLE " + nForm + " ADD session_id", 0, True)
                                            End If
                                            If ColumnNameExists(nForm, "mod_date") = False Then
                                                ExeQueryT("ALTER TABLE " + nForm + " ADD mod_date", 0, True)
                                            End If
                                            SelQuery("SELECT id,case_id,session_id,mod_date FROM " + nForm + " WHERE mod_date>='" + nModDate.Replace("'", "''") + "'", 0, 0, True)
                                            While slsGetRow(0)
                                                nItemIDLoaded.Add(InputGet("id", 0, False, 0))
                                                nCaseIDLoaded.Add(InputGet("case_id", 0, False, 0))
                                                nSessionIDLoaded.Add(InputGet("session_id", 0, False, 0))
                                                nModDateLoaded.Add(InputGet("mod_date", 0, False, 0))
                                            End While
                                        End If

                                        ' The comma-separated field list from section 2 names
                                        ' every column the package rows use. Each missing column
                                        ' is added so the row statements can run.
                                        Dim gColList() As String = GetDataString(nForm + "Fields", DataSplit, 2, 0).Split(",")
                                        For Each sCol In gColList
                                            If ColumnNameExists(nForm, sCol) = False Then
                                                ExeQueryT("ALTER TABLE " + nForm + " ADD " + sCol, 0, True)
                                            End If
                                        Next

                                        ' Row statements are gathered into BEGIN TRANSACTION ...
                                        ' COMMIT scripts of at most 20 statements each.
                                        Dim nRowCount As Integer = Val(GetDataString(nForm + "Count", DataSplit, 0, 0))
                                        Dim sqlS As String = "BEGIN TRANSACTION;" + vbNewLine
                                        Dim nQueryCount As Integer = 0
                                        For f_count As Integer = 0 To nRowCount - 1
                                            Dim nCaseID As String = GetDataString(nForm + JStrL(f_count) + "CaseID", DataSplit, 0, 0)
                                            Dim nSessionID As String = GetDataString(nForm + JStrL(f_count) + "SessionID", DataSplit, 0, 0)
                                            ' A row with an empty or "0" case or session id is
                                            ' matched by id and mod_date only. Otherwise
                                            ' NeedsToBeUpdated2 returns a Long, which is passed to
                                            ' GetDataString when it is above 0, and the row is
                                            ' skipped when it is 0 or below.
                                            If nCaseID = "" Or nSessionID = "" Or nCaseID = "0" Or nSessionID = "0" Then
                                                If NeedsToBeUpdated(GetDataString(nForm + JStrL(f_count) + "ID", DataSplit, 0, 0), GetDataString(nForm + JStrL(f_count) + "ModDate", DataSplit, 0, 0), nItemIDLoaded, nModDateLoaded) = True Then
                                                    sqlS = sqlS + GetDataString(nForm + JStrL(f_count) + "Row", DataSplit, 2, 0) + ";" + vbNewLine
                                                    nQueryCount = nQueryCount + 1
                                                End If
                                            Else
                                                Dim nItemResult As Long = NeedsToBeUpdated2(GetDataString(nForm + JStrL(f_count) + "ID", DataSplit, 0, 0), nCaseID, nSessionID, GetDataString(nForm + JStrL(f_count) + "ModDate", DataSplit, 0, 0), nItemIDLoaded, nCaseIDLoaded, nSessionIDLoaded, nModDateLoaded)
                                                If nItemResult > 0 Then
                                                    sqlS = sqlS + GetDataString(nForm + JStrL(f_count) + "Row", DataSplit, 2, nItemResult) + ";" + vbNewLine
                                                    nQueryCount = nQueryCount + 1
                                                End If
                                            End If

                                            ' A script runs whenever 20 statements are queued. For
                                            ' example, 45 queued rows run as 20, 20 and then the
                                            ' last 5 after the loop.
                                            If nQueryCount = 20 Then
                                                nQueryCount = 0
                                                sqlS = sqlS & "COMMIT;"
                                                If nRowCount > 0 Then
                                                    ExeQueryT(sqlS, 0, True)
                                                End If

                                                sqlS = "BEGIN TRANSACTION;" + vbNewLine
                                            End If

                                        Next
                                        sqlS = sqlS & "COMMIT;"
                                        ' The nQueryCount test stops an empty BEGIN/COMMIT from
                                        ' running, which happens when the row count is an exact
                                        ' multiple of 20 or nothing needed updating.
                                        If nRowCount > 0 And nQueryCount > 0 Then
                                            ExeQueryT(sqlS, 0, True)
                                        End If
                                        nCountList = nCountList + 1
                                    Next
                                    ' The extracted data file is removed only for accepted
                                    ' packages. A rejected package's file stays in temp until a
                                    ' later extraction overwrites it.
                                    If File.Exists(gLocalPath & "\sync\table\temp\" & "T" & nSFileName) = True Then
                                        File.Delete(gLocalPath & "\sync\table\temp\" & "T" & nSFileName)
                                    End If
                                End If
                                ' Server packages are recorded with a "T" prefix in both the
                                ' in-memory list and tsynclog, matching the skip test above.
                                If nPath.Length = 0 Then
                                    oScannedFiles.Add("T" + nSFileName)
                                    ExeQueryT("INSERT INTO tsynclog(date,sync_file_name)Values('" + DateTimeNow() + "','" + "T" + nSFileName.Replace("'", "''") + "')", 0, True)
                                End If
                            End If
                        End If
                    End If
                Next
                ' After the loop, the stored sync time moves to the server's SyncDateTime, and the
                ' server is sent the start and end of that range.
                If nPath.Length = 0 Then
                    gSyncTDateTime = nSyncDateTime
                    sFileInfo = GetServerResponse(gMainSite & "gcd_confirmsynctable.php?rc=" + "&acn=" & NoSpace(ToHex(gWebDatabaseName)) + "&acp=" + NoSpace(ToHex(gWebDatabasePassword)) + "&sync_sdt=" + NoSpace(ToHex(sTempSyncDate)) + "&sync_edt=" + NoSpace(ToHex(gSyncTDateTime)) + "&sync_cid=" + NoSpace(ToHex(gComputerName)) + "&sync_rsid=" & NoSpace(ToHex(gRSID)))
                End If
            End If


        Catch ex As Exception

        End Try

        ' Runs after normal completion or a caught exception.
        CheckDuplicatesForAllForms()
        UpdateSatusLabel("")
    End Sub
    ''' <summary>
    ''' Searches the list in order and stops at the first entry whose nDate string equals nDate
    ''' exactly and whose ClientID matches. It copies that entry's case and session ids into the
    ''' ByRef t_item and returns True, or returns False when no entry matches.
    ''' </summary>
    Public Function FindERRecord(nlist As List(Of FindRecordER), ByRef t_item As FindRecordER, nDate As String, client_id As Long)
        For Each m_item In nlist
            If m_item.nDate = nDate And client_id = m_item.ClientID Then
                t_item.CaseID = m_item.CaseID
                t_item.SessionID = m_item.SessionID
                t_item.ClientID = client_id
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Repairs rows in two fixed tables that lack a case_id or session_id but have both dss_service
    ''' and dss_outlet_activity set. Each such row gets its group_id as case_id and a fresh id from
    ''' GetNewSessionID.
    ''' </summary>
    Public Sub CheckValidDSS_SessionRecords()
        Dim nList As New List(Of tablefix)
        Dim TableName As String
        ' Pass 0 handles the first table and pass 1 the second. The list is cleared each pass so
        ' ids from one table are never applied to the other.
        For nCountF As Integer = 0 To 1
            nList.Clear()

            If nCountF = 0 Then
                TableName = "cid_10370a6531f260"
            Else
                TableName = "cid_c4f8151a57020"
            End If

            SelQuery("SELECT * FROM " + TableName + " WHERE (case_id='' OR case_id IS NULL OR session_id='' OR session_id IS NULL)  AND dss_service IS NOT NULL  AND dss_outlet_activity IS NOT NULL", 0, 0, True)
            While slsGetRow(0)
                Dim nN As New tablefix
                nN.ID = Val(InputGet("id", 0, False, 0))
                nN.GroupID = Val(InputGet("group_id", 0, False, 0))
                nList.Add(nN)
            End While
            ' All matching rows are read first and updated afterwards, so the UPDATEs never run
            ' while the SELECT on slot 0 is still being read.
            For Each vI2 In nList
                gSessionAutoID = GetNewSessionID()
                ExeQuery("UPDATE " + TableName + " SET case_id='" & JStrL(vI2.GroupID) & "',session_id='" & JStrL(gSessionAutoID) & "' WHERE id='" & JStrL(vI2.ID) & "'", 0)
            Next

        Next
    End Sub
    ''' <summary>
    ''' For rows in one table dated before the fixed cutoff, this copies case and session ids from
    ''' the row in the other table with the same date and client. Unmatched rows get their group_id
    ''' as case id and new session ids instead.
    ''' </summary>
    Public Sub UpdateReferralRecords()
        Dim nList As New List(Of FindRecordER)
        Dim nList2 As New List(Of FindRecordER)
        SelQuery("SELECT * FROM cid_c4f8151a57020 WHERE date<'2015-07-1'", 0, 0, True)
        While slsGetRow(0)
            Dim nN As New FindRecordER
            nN.CaseID = Val(InputGet("case_id", 0, False, 0))
            nN.SessionID = Val(InputGet("session_id", 0, False, 0))
            nN.ClientID = Val(InputGet("client_id", 0, False, 0))
            nN.nDate = ClampDate("date")
            nList.Add(nN)
        End While
        ' GetNewSessionID is called once, and each unmatched row then takes the next number
        ' locally. For example, a start of 500 gives 500, 501, 502.
        gSessionAutoID = GetNewSessionID()
        SelQuery("SELECT * FROM cid_c55b06c5c83e6 WHERE date<'2015-07-1'", 0, 0, True)
        While slsGetRow(0)
            Dim nF As New FindRecordER
            ' A match needs the date text to equal the stored nDate string exactly and the client
            ' ids to be equal.
            If FindERRecord(nList, nF, InputGet("date", 0, False, 0), InputGet("client_id", 0, False, 0)) = True Then
                Dim n As New FindRecordER
                nList2.Add(n)
                n.ID = InputGet("id", 0, False, 0)
                n.CaseID = nF.CaseID
                n.SessionID = nF.SessionID
            Else
                Dim n As New FindRecordER
                nList2.Add(n)
                n.ID = InputGet("id", 0, False, 0)
                n.CaseID = InputGet("group_id", 0, False, 0)
                n.SessionID = gSessionAutoID
                gSessionAutoID = gSessionAutoID + 1
            End If
        End While
        ' With gBulkEnter on, InputUpdate queues its changes and RunBulkQuery(0) sends them. The
        ' check runs before the increment, so the first flush holds 101 updates and each later one
        ' holds 100.
        gBulkEnter = True
        Dim nCount As Long = 0
        For Each n In nList2
            InputClear("cid_c55b06c5c83e6")
            InputAdd(JStrL(n.CaseID), "case_id", 0, False)
            InputAdd(JStrL(n.SessionID), "session_id", 0, False)
            InputUpdate(n.ID, False, 0)
            If nCount >= 100 Then
                RunBulkQuery(0)
                nCount = 0
            End If
            nCount = nCount + 1
        Next
        ' Sends whatever the last batch left queued. An empty list leaves nCount at 0, so nothing
        ' runs.
        If nCount > 0 Then RunBulkQuery(0)
        gBulkEnter = False
    End Sub
    ''' <summary>
    ''' Runs only for one specific RSID. It marks participation_type 1 on each tgservice row where
    ''' dss_outlet_activity is '1' and the client's date field holds a value 18 or more years in the
    ''' past.
    ''' </summary>
    Public Sub ParticipationTypeUpdate()
        If gRSID = "BTNIZIWN957159" Then
            Dim nList As New List(Of Long)
            SelQuery("SELECT tgservice.id,f_c4f58c79dc989 FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND dss_outlet_activity='1'", 0, 0, True)
            While slsGetRow(0)
                Dim nNow As DateTime = DateTime.Now
                Dim nPlaceDateText As String = InputGet("f_c4f58c79dc989", 0, False, 0)
                ' Rows with an empty date field are skipped before any parse is attempted.
                If Len(nPlaceDateText) > 0 Then
                    Dim nPlaceDate As DateTime = ReturnDateTime(nPlaceDateText)
                    If nPlaceDate.AddYears(18) <= nNow Then
                        nList.Add(InputGet("id", 0, False, 0))
                    End If
                End If
            End While
            ' Updates are queued under gBulkEnter and sent in a single RunBulkQuery, which is
            ' called even when no row qualified.
            gBulkEnter = True
            For nCount As Integer = 0 To nList.Count - 1
                InputClear("tgservice")
                InputAdd("1", "participation_type", 0, False)
                InputUpdate(nList(nCount), False, 0)
            Next
            RunBulkQuery(0)
            gBulkEnter = False
        End If
    End Sub

End Module

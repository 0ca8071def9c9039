' Handles employee login and session bookkeeping, case notes and client clean-up through query
' helpers (SelQuery, slsGetRow, InputGet, ExeQuery) that work on a current result set chosen by a
' set number. Most paths call InputCloseSelect before returning or before opening the next select
' on the same set. CheckLogin checks credentials and fills the g* session globals. It then
' deactivates active employees beyond the allowed count and stamps the session through
' UpdateUserLog. RemoveDuplicates backs up a local database, removes repeated client links and
' merges duplicate clients into the first matching record, deleting the others through
' DeleteClientT.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Management
Imports System.IO
Imports PrinoZa.AxSQLiteCtl

Partial Module mdlDatabase

    ''' <summary>
    ''' Turns a parseable date string into "yyyy-MM-dd HH:mm:ss", parsing with the current culture;
    ''' an empty input or a parse error jumps to L0 and returns "".
    ''' </summary>
    Public Function DateTimeConvertBack(ByVal tDate As String) As String
        On Error GoTo L0

        If Len(tDate) = 0 Then Return ""

        Return Format(DateTime.Parse(tDate), "yyyy-MM-dd HH:mm:ss")

L0:
        Return ""
    End Function

    ''' <summary>
    ''' Same as DateTimeConvertBack but keeps only the date part, "yyyy-MM-dd"; empty or unparseable
    ''' input gives "".
    ''' </summary>
    Public Function DateTimeConvertBackDOB(ByVal tDate As String) As String
        On Error GoTo L0

        If Len(tDate) = 0 Then Return ""

        Return Format(DateTime.Parse(tDate), "yyyy-MM-dd")

L0:
        Return ""
    End Function

    ''' <summary>
    ''' Query is the text after FROM, a table name with an optional WHERE clause, for example
    ''' "temployee WHERE session='5'". It returns the first row's Total, or 0 when no row comes
    ''' back; errors are swallowed.
    ''' </summary>
    Public Function GetTotalT(ByVal Query As String, Optional ByVal SetNumber As Integer = 0, Optional ByVal Database As Integer = 0) As Long
        On Error Resume Next

        SelQueryT("Select Count(*) as 'Total' From " & Query, SetNumber, Database)
        While slsGetRow(SetNumber)
            Dim n As Long

            n = Val(slsFNX("Total", "", SetNumber))
            InputCloseSelect(SetNumber)
            Return n
        End While

        InputCloseSelect(SetNumber)
        Return 0
    End Function

    ''' <summary>
    ''' Same count as GetTotalT, but it opens the select with SelQuery and passes RunSyncLoop
    ''' through.
    ''' </summary>
    Public Function GetTotal(ByVal Query As String, Optional ByVal SetNumber As Integer = 0, Optional ByVal Database As Integer = 0, Optional ByVal RunSyncLoop As Boolean = True) As Long
        On Error Resume Next

        SelQuery("Select Count(*) as 'Total' From " & Query, SetNumber, Database, RunSyncLoop)
        While slsGetRow(SetNumber)
            Dim n As Long

            n = Val(slsFNX("Total", "", SetNumber))
            InputCloseSelect(SetNumber)
            Return n
        End While

        InputCloseSelect(SetNumber)
        Return 0
    End Function

    ''' <summary>
    ''' Left-pads a password shorter than 16 characters with digits and prefixes "K". For "abc" the
    ''' loop runs for 1 to 13, each time prepending the first digit of the counter, so it builds
    ''' "1111987654321abc" and returns "K1111987654321abc". Passwords of 16 or more characters get
    ''' only the "K".
    ''' </summary>
    Public Function PadPassword(ByVal strPassword) As Object
        On Error Resume Next

        Dim lLen As Integer
        Dim lCtr As Integer

        lLen = Len(strPassword)

        For lCtr = 1 To 16 - lLen
            strPassword = Mid(Trim(Str(lCtr)), 1, 1) + strPassword
        Next lCtr

        PadPassword = "K" + strPassword
    End Function

    ''' <summary>
    ''' Succeeds only when the username row exists, active reads as -1, the pass_word value read
    ''' after slSetProcessMods equals the user name, and accesslevel is 1.
    ''' </summary>
    Public Function CheckAdminLogin(ByVal UserName As String, ByVal Password As String)
        On Error Resume Next

        If GetTotal("temployee WHERE username='" & Replace(InputEncrypt(UserName, 2), "'", "''") & "'") > 0 Then
            SelQuery("SELECT * FROM temployee WHERE username='" & Replace(InputEncrypt(UserName, 2), "'", "''") & "'")

            If slsGetRow() Then
                ' Val returns a number and True converts to -1, so only a stored value of -1 (as
                ' GetBoolStr writes it) passes this test.
                If Val(slsFNX("active", "D")) = True Then
                    Dim l As Long
                    Dim strP As String

                    l = Val(slsFNX("accesslevel", "D"))

                    strP = PadPassword(Password)

                    ' Process mods are set from the padded password before pass_word is read, so
                    ' the value read depends on the password typed; a match with UserName is the
                    ' password check.
                    SQLitening.slSetProcessMods(strP)


                    If slsFNX("pass_word", "D") = UserName Then
                        InputCloseSelect()

                        If l = 1 Then Return True
                    End If
                End If
            End If
        End If

        InputCloseSelect()

        Return False
    End Function

    ''' <summary>
    ''' Returns 1 on success and 0 otherwise. Callers depend on the globals it sets: employee id,
    ''' user name, display name, access level strings, second key and session id. On failure the end
    ''' of the function resets most of these and sets the access level to 10.
    ''' </summary>
    Public Function CheckLogin(ByVal UserName As String, ByVal Password As String)
        On Error Resume Next

        gEmployeeID = 0
        UserName = Trim(UserName)

        If GetTotal("temployee WHERE username='" & Replace(InputEncrypt(UserName, 2), "'", "''") & "'") > 0 Then
            ' The second query also requires active to equal the encoded "-1", so inactive
            ' accounts find no row even though the count above succeeded.
            SelQuery("SELECT * FROM temployee WHERE username='" & Replace(InputEncrypt(UserName, 2), "'", "''") & "' AND active='" & InputEncrypt("-1", 2) & "'")

            If slsGetRow() Then
                Dim s As String

                If Val(slsFNX("active", "D", 0, 2)) = True Then
                    Dim mx As Long
                    Dim mxt As Integer

                    gEmployeeID = slsFN("id")
                    gUsername = UserName
                    gDisplayName = slsFNX("displayname", "D", 0, 2)
                    gAccessLevel = Val(slsFNX("accesslevel", "D", 0, 2))

                    gTempPassKey = PadPassword(Password)

                    s = PadPassword(Password)

                    SQLitening.slSetProcessMods(s)

                    If slsFNX("pass_word", "D", 0, 3) = UserName Then
                        g2ndKey = slsFNX("nx", "D", 0, 3)

                        InputCloseSelect(0)

                        ' Loads the permission strings for the employee's access level from tal;
                        ' if no row matches they keep their earlier values.
                        SelQuery("SELECT * FROM tal WHERE id_code='" & InputEncrypt(JStrL(gAccessLevel), 2) & "'")
                        If slsGetRow() Then
                            gAccessLevelString = InputGet("al_data", 2)
                            gAccessLevelServicesString = InputGet("als_data", 2)
                            gAccessLevelName = "[" & JStrL(gAccessLevel) & "]"

                            InputCloseSelect()
                        End If

                        LoadEmployeeList()

                        SelQuery("SELECT * FROM trwd")
                        If slsGetRow() Then
                            ' The allowed count is at least 3. If trwd has no row, mx and mxt stay
                            ' 0.
                            mx = Math.Max(3, Val(InputGet("mxu", 2)))
                            mxt = Val(InputGet("eus", 2))
                        End If
                        InputCloseSelect()

                        Dim SessionTime As Date
                        SessionTime = DateAdd(DateInterval.Minute, -5, Date.Now)

                        Dim SessionTimeS As String

                        SessionTimeS = Format(SessionTime, "yyyy-MM-dd HH:mm")

                        ' Clears the access stamp of anyone not stamped in the last five minutes.
                        ' The stamp is compared as text, which works because both sides use the
                        ' sortable yyyy-MM-dd HH:mm form.
                        ExeQuery("UPDATE temployee SET access='' WHERE access<'" & SessionTimeS & "'")

                        ' Seat trimming runs only when eus is 0.
                        If mxt = 0 Then
                            Dim firstAdmin As Integer
                            ' TotalAt is how many active employees exceed mx + 2. For example, 8
                            ' active employees with mx 3 gives 3 to deactivate, and 8 active with
                            ' no trwd row gives 6.
                            Dim TotalAt As Integer = GetTotal("temployee WHERE active='" & InputEncrypt("-1", 2) & "'") - (mx + 2)
                            Dim EmpList As New List(Of Long)

                            firstAdmin = 0

                            If TotalAt > 0 Then

                                SelQuery("SELECT * FROM temployee WHERE active='" & InputEncrypt("-1", 2) & "'")

                                ' Rows up to and including the first one with access level "1" are
                                ' never collected, because firstAdmin is set only after the check.
                                ' Rows named admin999 and the user logging in are also skipped.
                                While slsGetRow() And TotalAt > 0
                                    If InputGet("username", 2) <> "admin999" Then
                                        If firstAdmin = 1 Then
                                            Dim nID As Long

                                            nID = Val(InputGet("id"))

                                            If gEmployeeID <> nID Then
                                                EmpList.Add(nID)
                                                TotalAt = TotalAt - 1
                                            End If
                                        End If

                                        If InputGet("accesslevel", 2) = "1" Then firstAdmin = 1
                                    End If
                                End While

                            End If

                            InputCloseSelect()

                            ' Deactivation happens after the select is closed, writing the encoded
                            ' "0" to each collected id.
                            For k As Integer = 0 To EmpList.Count - 1
                                ExeQuery("UPDATE temployee SET active='" & InputEncrypt("0", 2) & "' WHERE id='" & JStrL(EmpList.Item(k)) & "'")
                            Next
                        End If

                        Dim r As Date

                        r = DateAdd(DateInterval.Minute, -1, Date.Now)
                        Format(r, "yyyy-MM-dd HH:mm:ss")

                        ' A False from CheckRegistry fails the login with 0 before any session id
                        ' is assigned.
                        If CheckRegistry() = False Then
                            CheckLogin = 0
                            Exit Function
                        End If

                        gSessionUpdateCount = 0

                        If gWebMode = 1 Then
                            gSessionID = GetTimeID()
                        Else
                            ' Draws random ids until no temployee row already carries that session
                            ' value.
                            Do
                                gSessionID = RandomNumber(10000000, 90000000)
                            Loop While GetTotal("temployee WHERE session='" & JStrL(gSessionID) & "'") <> 0
                        End If

                        UpdateUserLog()

                        gTempPassKey = ""

                        InputCloseSelect()

                        gEmployeeOldID = -1
                        ' Looks for a row with the same user name and active equal to the encoded
                        ' -2; its id goes to gEmployeeOldID, which otherwise stays -1.
                        SelQuery("SELECT * FROM temployee WHERE username='" & Replace(InputEncrypt(UserName, 2), "'", "''") & "' AND active='" & InputEncrypt(-2, 2) & "'")
                        If slsGetRow() Then
                            gEmployeeOldID = InputGet("id")
                        End If

                        InputCloseSelect()

                        CheckLogin = 1

                        Exit Function
                    End If
                End If
            End If
        End If

        ' Reached by every failed path, so no partial login data is left in the session globals.
        InputCloseSelect()
        gTempPassKey = ""
        gEmployeeID = 0
        gUsername = ""
        gDisplayName = ""
        gAccessLevel = 10
        gAccessLevelString = ""
        gAccessLevelServicesString = ""
        CheckLogin = 0
    End Function

    ''' <summary>
    ''' Stamps the current time into access for the logged-in employee; it does nothing with no
    ''' employee or when gIsLockDatabase is set.
    ''' </summary>
    Public Sub UpdateUserLog()
        On Error Resume Next

        If gEmployeeID <= 0 Then Exit Sub
        If gIsLockDatabase Then Exit Sub

        InputCloseSelect()

        Dim r As String

        r = Format(Date.Now, "yyyy-MM-dd HH:mm:ss")

        If r.Length > 0 Then
            ' The session column is rewritten only when the counter is 0. The counter cycles 0, 1,
            ' 2, so the session is written on the first of every three calls, starting right after
            ' login.
            If gSessionUpdateCount = 0 Then
                ExeQueryT("UPDATE temployee SET access='" & r & "',session='" & JStrL(gSessionID) & "' WHERE id='" & JStrL(gEmployeeID) & "'",, False)
            Else
                ExeQueryT("UPDATE temployee SET access='" & r & "' WHERE id='" & JStrL(gEmployeeID) & "'",, False)
            End If
        Else
            ExeQueryT("UPDATE temployee SET access='',session='' WHERE id='" & JStrL(gEmployeeID) & "'",, False)
        End If

        gSessionUpdateCount = gSessionUpdateCount + 1

        If gSessionUpdateCount = 3 Then
            gSessionUpdateCount = 0
        End If

    End Sub
    ''' <summary>
    ''' Returns the text "1" or "0" for a Boolean.
    ''' </summary>
    Public Function GetBoolInt(ByVal d As Boolean)
        On Error Resume Next

        If d Then Return "1"

        Return "0"
    End Function
    ''' <summary>
    ''' Returns "-1" or "0", matching VB's numeric True, which the Val(...) = True checks above
    ''' expect.
    ''' </summary>
    Public Function GetBoolStr(ByVal d As Boolean)
        On Error Resume Next

        If d Then Return "-1"

        Return "0"
    End Function
    ''' <summary>
    ''' Writes a tcasenote row from InputAdd fields. The author is always gEmployeeID, and the
    ''' outlet is gOutletID.
    ''' </summary>
    Public Sub SaveCaseNote(ByVal ID As Long, ByVal nDate As Date, ByVal nEmployeeID As Long, ByVal nNoteTitle As String, ByVal Rtf As String, ByVal nAccessLevelStr As String, ByVal chkReadOnly As Boolean, ByVal list_services_access As String)
        On Error Resume Next

        InputCloseSelect()
        InputClear("tcasenote")

        InputAdd(DateTimeNow, "mod_date")
        InputAdd(Format(nDate, "yyyy-MM-dd HH:mm:ss"), "date")
        InputAdd(Trim(Str(gEmployeeID)), "emp_id")
        InputAdd(JStrL(gOutletID), "outlet_id")

        ' client_id is set only for a new note, so an edit keeps the note's original client.
        If ID = 0 Then
            InputAdd(gClientID, "client_id")
        End If

        InputAdd(nNoteTitle, "title", 1)
        InputAdd(Rtf, "note", 1, True)

        Dim b As Long

        ' shared_id stores the link group of the current client, as returned by GetLinkGroup.
        InputAdd(JStrL(frmRelatedClients.GetLinkGroup(gClientID, b)), "shared_id")

        InputAdd(GetBoolStr(chkReadOnly), "readonly", 1)
        InputAdd(list_services_access, "access", 1)

        ' A new note gets its id from GenerateCaseNoteID through InputUpdate; that id is then used
        ' in the NEW log entry.
        If ID = 0 Then
            ID = InputUpdate(GenerateCaseNoteID(), True, 0)
            WriteLog("NEW", "Case Note", gClientID, ID)
        Else
            InputUpdate(ID, False, 0)
            WriteLog("MODIFY", "Case Note", gClientID, ID)
        End If

        Call SetOutletUsed()

    End Sub

    Public Sub SetOutletUsed()
    End Sub
    ''' <summary>
    ''' Fills the ByRef outputs from the stored note before the permission check. It returns the
    ''' CheckAllowDateEmp result for rule "MR01", using the author, the current employee and
    ''' mod_date.
    ''' </summary>
    Public Function LoadCaseNote(ByVal ID As Long, ByRef nDate As Date, ByRef nEmployeeID As Long, ByRef nNoteTitle As String, ByRef Rtf As String, ByRef nAccessLevelStr As String, ByRef chkReadOnly As Boolean, ByRef list_services_access As String)
        On Error Resume Next

        InputSelectID("tcasenote", ID)
        nDate = DateTime.Parse(InputGet("date"))
        Dim mod_date As String
        mod_date = InputGet("mod_date")
        nEmployeeID = Val(InputGet("emp_id"))
        nNoteTitle = InputGet("title", 1)
        Rtf = InputGet("note", 1, True)
        chkReadOnly = GetBool(InputGet("readonly", 1))
        list_services_access = InputGet("access", 1)

        InputCloseSelect()

        If CheckAllowDateEmp("MR01", nEmployeeID, gEmployeeID, mod_date) = True Then Return True

        Return False
    End Function

    ''' <summary>
    ''' The rows are sorted by client_id and group_id, so identical pairs end up next to each other.
    ''' Every repeat after the first is queued for deletion when client_id is above 1. For rows
    ''' (5,2), (5,2), (5,2) the second and third are deleted.
    ''' </summary>
    Public Sub RemoveDuplicateClientInGroup()
        'Remove duplicate client links from client groups

        Dim n As Long
        Dim gID As Long
        Dim cID As Long

        gID = -1
        cID = -1
        n = 0

        Dim strD As String

        strD = "BEGIN TRANSACTION;" & vbCrLf

        SelQueryT("SELECT id, group_id, client_id FROM tlink_client ORDER BY client_id, group_id")
        While slsGetRow()
            Dim NewgID As Long
            Dim NewcID As Long

            NewgID = Val(InputGet("group_id"))
            NewcID = Val(InputGet("client_id"))

            If NewgID = gID And NewcID = cID Then
                If NewcID <> 1 Then
                    If NewcID > 1 Then
                        strD = strD & "DELETE FROM tlink_client WHERE id='" & InputGet("id") & "';" & vbCrLf
                        n = n + 1
                    End If
                End If
            End If

            gID = NewgID
            cID = NewcID
        End While

        strD = strD & "COMMIT;" & vbCrLf

        ' All deletes run in one BEGIN/COMMIT batch, and only if at least one duplicate was found.
        If n > 0 Then
            ExeQueryT(strD, , True)
        End If

    End Sub

    ''' <summary>
    ''' Returns b, the number of duplicate pairs found and merged.
    ''' </summary>
    Public Function RemoveDuplicates()

        If gLocalMode Then
            ' File.Copy does not overwrite, so a backup already made today is deleted first.
            If System.IO.File.Exists(gLocalDatabasePath & "\backup\database_merge_" & Format(DateTime.Now, "yyyy-MM-dd") & ".bak") Then
                System.IO.File.Delete(gLocalDatabasePath & "\backup\database_merge_" & Format(DateTime.Now, "yyyy-MM-dd") & ".bak")
            End If

            System.IO.File.Copy(gLocalDatabasePath & "\database.sld", gLocalDatabasePath & "\backup\database_merge_" & Format(DateTime.Now, "yyyy-MM-dd") & ".bak")
        Else
            SQLitening.slGetStatus(1014)
        End If

        Dim b As Integer
        Dim x As Integer

        b = 0

        RemoveDuplicateClientInGroup()

        Dim MergHoldClient As New List(Of MergClient)

        Dim tvVisitID As Long

        Dim lastFirstName As String
        Dim lastLastName As String
        Dim lastDOB As String
        Dim lastAddress As String

        lastFirstName = "-1"
        lastLastName = "-1"
        lastDOB = "-1"
        lastAddress = "-1"

        ' Sorting by the three identity columns and then date puts matching clients next to each
        ' other, the earliest date first.
        SelQueryT("SELECT id,f_c4f58ac347409,f_c4f58b67f8629,f_c4f58c79dc989,f_c4f782901bf10,date FROM tclientdetails ORDER BY f_c4f58b67f8629, f_c4f58ac347409, f_c4f58c79dc989, date")
        While slsGetRow()
            Dim strFirstName As String
            Dim lastName As String
            Dim strBorn As String
            Dim Address As String

            strFirstName = InputGet("f_c4f58ac347409", 1)
            lastName = InputGet("f_c4f58b67f8629", 1)
            strBorn = InputGet("f_c4f58c79dc989")

            Dim ID As Long

            ID = Val(InputGet("id"))

            Dim strDate As String
            strDate = InputGet("date")

            Address = InputGet("f_c4f782901bf10", 1)

            ' A row pairs with the row just before it only when the three identity fields match
            ' and are non-empty and the address is also equal; an empty address can still match.
            If lastFirstName = strFirstName And lastLastName = lastName And lastDOB = strBorn Then
                If strFirstName.Length > 0 And lastName.Length > 0 And strBorn.Length > 0 Then
                    If lastAddress = Address Then
                        Dim Merg As MergClient
                        Merg = New MergClient

                        ' ID1 is the previous row's id and ID2 is the current one. Three matching
                        ' clients A, B, C produce the pairs (A,B) and (B,C), both with the same
                        ' strID.
                        Merg.ID1 = tvVisitID
                        Merg.ID2 = ID
                        Merg.strID = strFirstName & lastName & strBorn & Address

                        MergHoldClient.Add(Merg)

                        b = b + 1
                    End If
                End If
            End If

            lastFirstName = strFirstName
            lastLastName = lastName
            lastDOB = strBorn
            tvVisitID = ID
            lastAddress = Address
        End While

        Dim LastID As String
        LastID = "-1"

        Dim eID As Long

        For x = 0 To MergHoldClient.Count - 1
            If MergHoldClient.Item(x).strID <> LastID Then
                eID = MergHoldClient.Item(x).ID1
            Else
                ' For a repeated strID this walks back to the lowest index with that key and takes
                ' its ID1. For (A,B) then (B,C), both B and C are merged into A rather than C into
                ' B.
                For y As Integer = x To 0 Step -1
                    If LastID = MergHoldClient.Item(y).strID Then
                        eID = MergHoldClient.Item(y).ID1
                    End If
                Next
            End If

            ' Services move to the kept client before the duplicate is deleted, so they are not
            ' removed with it.
            ChangeClientIDServiceT(MergHoldClient.Item(x).ID2, eID)

            DeleteClientT(MergHoldClient.Item(x).ID2, True)

            LastID = MergHoldClient.Item(x).strID
        Next

        Return b

    End Function

    ''' <summary>
    ''' Deletes a client and its dependent rows; client 1 is never deleted.
    ''' </summary>
    Public Sub DeleteClientT(ByVal nClientID As Long, Optional ByVal NoMessage As Boolean = False)
        On Error Resume Next

        If nClientID = 1 Then Exit Sub
        ExeQueryT("DELETE FROM tcasenote WHERE client_id='" & JStrL(nClientID) & "'",, True)

        Dim id As Long

        id = frmRelatedClients.GetLinkGroup(nClientID, 0)
        ' The count is taken before this client's own link is removed. A result of 1 means the
        ' client is the group's last real member, so the GENERIC link for the group is dropped
        ' too.
        If GetTotal("tlink_client WHERE group_id='" & JStrL(id) & "' AND client_id<>'GENERIC'") = 1 Then
            ExeQueryT("DELETE FROM tlink_client WHERE group_id='" & JStrL(id) & "' AND client_id='GENERIC'",, True)
        End If

        ' Without gNewFileSyetm, files are deleted on database 1 and only if tfiles exists there;
        ' otherwise they are deleted on the default database.
        If Not gNewFileSyetm Then
            If CheckTableExsists("tfiles", 1) Then
                ExeQueryT("DELETE FROM tfiles WHERE client_id='" & JStrL(nClientID) & "'", 1, True)
            End If
        Else
            ExeQueryT("DELETE FROM tfiles WHERE client_id='" & JStrL(nClientID) & "'",, True)
        End If

        ExeQueryT("DELETE FROM tlink_client WHERE client_id='" & JStrL(nClientID) & "'",, True)
        ExeQueryT("DELETE FROM tgservice WHERE client_id='" & JStrL(nClientID) & "'",, True)
        ExeQueryT("DELETE FROM tcalitem WHERE client_id='" & JStrL(nClientID) & "'",, True)
        ExeQueryT("DELETE FROM tclientdetails WHERE id='" & JStrL(nClientID) & "'",, True)

        ' gFormList is filled once from tform rows of type "2", and each idcode is used as a table
        ' name.
        If gFormList.Count = 0 Then
            SelQuery("SELECT * FROM tform WHERE type='" & InputEncrypt("2", 2) & "'")
            While slsGetRow()
                gFormList.Add(InputGet("idcode", 2))
            End While
        End If

        ' Deletes the client's rows from every form table in gFormList; id is reused here as the
        ' loop index.
        For id = 0 To gFormList.Count - 1
            ExeQueryT("DELETE FROM " & gFormList.Item(id) & " WHERE client_id='" & JStrL(nClientID) & "'",, True)
        Next
    End Sub
End Module

' Helpers shared by the rest of the program: building a client linkage key from name, birth date
' and gender; reading and writing text files; an opt-in debug log; removing duplicate client
' links; locking records through the tis_open table; inserting service and recent-client rows;
' generating random or time-based IDs; URL encoding and fetching a server response with one
' redirect hop; and reading or patching values in ";;"-delimited "name=value" strings. Record
' locking relies on call order: MarkOpenCloseService with Open=True calls CheckServiceOpen first,
' which purges stale locks before it inserts its own row, and the matching call with Open=False
' deletes the row again. Most routines read the shared globals gEmployeeID, gOutletID, gClientID,
' gSessionID and gWebMode rather than taking them as parameters.
Imports PrinoZa.mdlGlobal
Imports System.IO
Imports System.Security.Cryptography
Imports PrinoZa.modGC
Imports Ionic.Zip
Imports System.Net
Imports NetSpell.SpellChecker
Imports System.Runtime.Serialization.Formatters.Binary

Partial Module mdlDatabase

    ''' <summary>
    ''' Builds the key as three last-name characters, two first-name characters, the birth date as
    ''' DDMMYYYY and a gender code. There is no error handler, so a DateOfBirth that DateTime.Parse
    ''' cannot read raises an exception in the caller.
    ''' </summary>
    Public Function GenerateSLK(FirstName As String, LastName As String, DateOfBirth As String, Gender As String)
        Dim tDate As DateTime
        Dim currChar() As Char
        Dim i As Long
        Dim ConvNo As String
        Dim ConvFirstName As String

        ' An empty birth date falls back to a fixed default date, so the date part of the key is
        ' never empty.
        If Len(DateOfBirth) = 0 Then DateOfBirth = "2000-10-01"

        tDate = DateTime.Parse(DateOfBirth)

        'keep only the letters of the first name
        currChar = FirstName.ToCharArray()
        ' Digits, spaces, hyphens and apostrophes are dropped before positions are counted, so
        ' "O'Neil" is treated as "ONeil".
        FirstName = ""
        For i = 0 To currChar.Length - 1
            If Char.IsLetter(currChar(i)) Then
                FirstName = FirstName & currChar(i)
            End If
        Next i

        currChar = LastName.ToCharArray() 'convert lastname to array
        LastName = ""
        For i = 0 To currChar.Length - 1
            If Char.IsLetter(currChar(i)) Then
                LastName = LastName & currChar(i)
            End If
        Next i

        'change gender to numeric value
        'male =1,female=2,not spec=3,not stated=9
        i = 9
        ' UCase makes the match case-insensitive; an empty or unrecognised value, including "not
        ' specified", gets 3, and both "not stated" spellings get 9.
        If UCase(Gender) = "NOTSTATED" Or UCase(Gender) = "NOT STATED/INADEQUATELY DESCRIBED" Then i = 9 Else If UCase(Gender) = "MALE" Then i = 1 Else If UCase(Gender) = "FEMALE" Then i = 2 Else i = 3

        'used lastname and first name to create first bits of final sequence
        ConvNo = ""
        'lastname
        If Len(LastName) <= 1 Then
            ' Zero or one letter gives "999"; otherwise the letters at positions 2, 3 and 5 are
            ' taken, and each missing one becomes "2", so "Li" gives "I22", "Chan" gives "HA2" and
            ' "Smith" gives "MIH".
            ConvNo = "999"
        ElseIf Len(LastName) >= 2 Then
            ConvNo = ConvNo & UCase(Mid(LastName, 2, 1))
            If Len(LastName) >= 3 Then
                ConvNo = ConvNo & UCase(Mid(LastName, 3, 1))
                If Len(LastName) >= 5 Then
                    ConvNo = ConvNo & UCase(Mid(LastName, 5, 1))
                Else
                    ConvNo = ConvNo & "2"
                End If
            Else
                ConvNo = ConvNo & "22"
            End If
        Else
            ConvNo = ConvNo & "222"
        End If

        'first name
        ConvFirstName = ""
        ' Same scheme for the first name with positions 2 and 3: "Jo" gives "O2", "John" gives
        ' "OH", and one letter or none gives "99".
        If Len(FirstName) <= 1 Then
            ConvFirstName = "99"
        ElseIf Len(FirstName) >= 2 Then
            ConvFirstName = ConvFirstName & UCase(Mid(FirstName, 2, 1))
            If Len(FirstName) >= 3 Then
                ConvFirstName = ConvFirstName & UCase(Mid(FirstName, 3, 1))
            Else
                ConvFirstName = ConvFirstName & "2"
            End If
        Else
            ConvFirstName = ConvFirstName & "22"
        End If

        'followed by DOB and gender code, as shown below:
        'second, third and fifth letter of last name
        'respectively (999 if name is less than 2 letters) +
        'followed by second/third letter of first name (99 if name is one letter) +
        'DOB (DDMMYYYY) +
        'Gender Code

        ConvNo = ConvNo & ConvFirstName & Trim(tDate.Day.ToString("D2")) & Trim(tDate.Month.ToString("D2")) & Trim(tDate.Year.ToString) & JStrL(i)

        ' Example: Smith, John, born 1980-03-07, Male gives "MIH" + "OH" + "07031980" followed by
        ' gender code 1.
        Return ConvNo
    End Function
    ''' <summary>
    ''' Returns the whole file as one string; a missing or unreadable path raises an exception to
    ''' the caller, since there is no handler.
    ''' </summary>
    Public Function loadTextFile(nPath As String)

        Dim Res As String = ""

        Dim oRead As System.IO.StreamReader
        oRead = IO.File.OpenText(nPath)
        Res = oRead.ReadToEnd()
        oRead.Close()

        Return Res

    End Function
    Public Sub saveTextFile(path As String, data As String)
        ' CreateText replaces any existing file at the path rather than appending to it.
        Dim sw As StreamWriter = System.IO.File.CreateText(path)
        sw.Write(data)
        sw.Close()
    End Sub
    Public Sub DebugError(data As String)
        On Error Resume Next

        Dim path As String = System.IO.Path.Combine(gLocalPath, "debug.txt")
        ' Messages are written only when debug.txt already exists in gLocalPath, so logging is
        ' switched on by creating that file; any write failure is ignored.
        If System.IO.File.Exists(path) Then System.IO.File.AppendAllText(path, DateTimeNow() & " " & data & vbNewLine & vbNewLine)
    End Sub

    ''' <summary>
    ''' True when the list holds another entry for the same client, meaning one whose ID differs
    ''' from the one passed in.
    ''' </summary>
    Public Function FindInRSListC(ID As Long, ClientID As Long, nList As List(Of RelatedStruct))
        Dim i As Integer
        For i = 0 To nList.Count - 1
            If nList(i).ID <> ID And ClientID = nList(i).ClientID Then Return True
        Next i
        Return False
    End Function
    ''' <summary>
    ''' Counts the list entries for the client that are not flagged DoDelete3; an empty list gives
    ''' 0.
    ''' </summary>
    Public Function FindInRSListD(ClientID As Long, nList As List(Of RelatedStruct))
        Dim i As Integer
        Dim res As Long = 0
        For i = 0 To nList.Count - 1
            If ClientID = nList(i).ClientID And Not nList(i).DoDelete3 Then res += 1
        Next i
        Return res
    End Function
    ''' <summary>
    ''' True when any entry carries the given group ID, whatever its client.
    ''' </summary>
    Public Function FindInRSListG(GroupID As Long, nList As List(Of RelatedStruct))
        Dim i As Integer
        For i = 0 To nList.Count - 1
            If GroupID = nList(i).GroupID Then Return True
        Next i
        Return False
    End Function
    ''' <summary>
    ''' Keeps one tlink_client row per client and deletes the rest, then rewrites shared_id for that
    ''' client's services. Any exception stops the run silently, leaving the deletions already made
    ''' in place.
    ''' </summary>
    Public Sub DeleteDuplicatesRelated()
        Try
            Dim nList As New List(Of RelatedStruct)
            ' First pass: each non-GENERIC client with more than one link goes into nList with ID
            ' 0, meaning no row has been chosen to keep yet.
            SelQuery("SELECT COUNT(client_id) as cnt, client_id FROM tlink_client WHERE client_id<>'GENERIC' GROUP BY client_id")
            While slsGetRow()
                If Val(InputGet("cnt")) > 1 Then Dim st As RelatedStruct : st.ClientID = Val(InputGet("client_id")) : st.ID = 0 : nList.Add(st)
            End While
            'create a list, hilighting all records with fail-safe groupIDs
            Dim nList2 As New List(Of RelatedStruct)
            ' Second pass: group IDs used by more than one link, which the next pass checks
            ' against.
            SelQuery("SELECT COUNT(group_id) as cnt, group_id FROM tlink_client GROUP BY group_id")
            While slsGetRow()
                If Val(InputGet("cnt")) > 1 Then Dim st As RelatedStruct : st.GroupID = Val(InputGet("group_id")) : nList2.Add(st)
            End While
            'get all links in tlink_client
            SelQuery("SELECT id,client_id, group_id FROM tlink_client WHERE client_id<>'GENERIC'")
            While slsGetRow()
                Dim LClientID As Long = Val(InputGet("client_id"))
                Dim LGroupID As Long = Val(InputGet("group_id"))
                'for each link set latest ID of link, that has in the same group, and same client_id
                Dim i As Integer
                For i = 0 To nList.Count - 1
                    ' Exit For only leaves the inner loop, so each later row that matches
                    ' overwrites the chosen ID and the last such row in query order is kept. For
                    ' example, client 55 with links 3 and 7 whose groups are both shared keeps 7.
                    If LClientID = nList(i).ClientID And FindInRSListG(LGroupID, nList2) = True Then Dim st = nList(i) : st.ID = Val(InputGet("id")) : nList(i) = st : Exit For
                Next i
            End While
            'now if any of them not set, add them and set ID
            SelQuery("SELECT id,client_id, group_id FROM tlink_client WHERE client_id<>'GENERIC' GROUP BY client_id")
            ' Fallback for duplicated clients with no link in a shared group: the row the grouped
            ' query returns for that client becomes the one kept.
            While slsGetRow()
                Dim LClientID As Long = Val(InputGet("client_id"))
                Dim i As Integer
                For i = 0 To nList.Count - 1
                    If LClientID = nList(i).ClientID And nList(i).ID = 0 Then Dim st = nList(i) : st.ID = Val(InputGet("id")) : nList(i) = st : Exit For
                Next i
            End While
            Dim st2 As Long
            For i As Integer = 0 To nList.Count - 1
                'delete all except the set ID
                ExeQuery("DELETE FROM tlink_client WHERE client_id='" & JStrL(nList(i).ClientID) & "' AND id<>'" & JStrL(nList(i).ID) & "'")
                'set for all client the same GroupID...
                Dim LinkID As Long = frmRelatedClients.GetLinkGroup(nList(i).ClientID, st2)
                ExeQuery("UPDATE tgservice SET shared_id='" & JStrL(LinkID) & "' WHERE client_id='" & JStrL(nList(i).ClientID) & "'")
                If CheckTableExsists("cid_c4f8151a57020") Then ExeQuery("UPDATE cid_c4f8151a57020 SET shared_id='" & JStrL(LinkID) & "' WHERE client_id='" & JStrL(nList(i).ClientID) & "'")
                If CheckTableExsists("cid_c55b06c5c83e6") Then ExeQuery("UPDATE cid_c55b06c5c83e6 SET shared_id='" & JStrL(LinkID) & "' WHERE client_id='" & JStrL(nList(i).ClientID) & "'")
            Next i
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the query and, on the first row, copies emp_id and session into the ByRef arguments and
    ''' returns 1; with no row it returns 0 and leaves them unchanged.
    ''' </summary>
    Public Function GetOpenRecord(ByVal sqlQuery As String, ByRef nEmpID As Long, ByRef nSessionID As Long)
        On Error Resume Next

        SelQuery(sqlQuery)
        If slsGetRow() Then
            nEmpID = InputGet("emp_id")
            nSessionID = InputGet("session")
            InputCloseSelect()
            Return 1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns True only when another employee holds a lock on the record and that employee still
    ''' counts as active; a lock held by the current employee is never reported.
    ''' </summary>
    Public Function CheckServiceOpen(Service_ID As Long, Client_ID As Long) As Boolean
        On Error Resume Next

        Dim CurrentEmpID As Long
        Dim CurrentSession As Long
        Dim CurrentTime As DateTime = DateTime.Now
        ' The activity cutoff is 30 seconds before now, and the purge cutoff is one day before
        ' that cutoff, so locks older than about 24 hours and 30 seconds are removed first.
        CurrentTime = DateAdd(DateInterval.Second, -30, CurrentTime)
        Dim DeleteTime As DateTime = DateTime.Now
        DeleteTime = DateAdd(DateInterval.Day, -1, CurrentTime)

        'clean up any old records more than 24 hours
        InputCloseSelect()  'close any duplicate table opens
        ExeQuery("DELETE FROM tis_open WHERE date<'" & Format(DeleteTime, "yyyy-MM-dd HH:mm:ss") & "'")
        If Service_ID <> 0 Then
            'check if service/case note is really open and not a old case
            If GetOpenRecord("SELECT * FROM tis_open WHERE service_id='" & JStrL(Service_ID) & "' AND emp_id<>'" & JStrL(gEmployeeID) & "'", CurrentEmpID, CurrentSession) > 0 Then
                ' A lock is stale when its holder's access time is empty or earlier than the
                ' cutoff. At 10:00:00, an access time of 09:59:10 is stale, so the lock is deleted
                ' and the record is reported free, while 09:59:45 is not stale and the user is
                ' warned.
                If GetTotal("temployee WHERE (access<'" & Format(CurrentTime, "yyyy-MM-dd HH:mm:ss") & "' OR access='') AND id='" & JStrL(CurrentEmpID) & "'") > 0 Then
                    InputCloseSelect()
                    'delete all old records
                    ExeQuery("DELETE FROM tis_open WHERE service_id='" & JStrL(Service_ID) & "'")
                    Return False
                Else
                    MsgBox("This record is currently open by another user.")
                    Return True
                End If
            End If
        Else
            'check if client record is really open and not a old case
            If GetOpenRecord("SELECT * FROM tis_open WHERE client_id='" & JStrL(Client_ID) & "' AND emp_id<>'" & JStrL(gEmployeeID) & "'", CurrentEmpID, CurrentSession) > 0 Then
                If GetTotal("temployee WHERE (access<'" & Format(CurrentTime, "yyyy-MM-dd HH:mm:ss") & "' OR access='') AND id='" & JStrL(CurrentEmpID) & "'") > 0 Then
                    InputCloseSelect()
                    'delete all old records
                    ExeQuery("DELETE FROM tis_open WHERE client_id='" & JStrL(Client_ID) & "'")
                    Return False
                Else
                    MsgBox("This client record is currently open by another user.")
                    Return True
                End If
            End If
        End If

        ' Also reached when the error handler skips a failing step, so an error counts as "not
        ' open".
        Return False
    End Function
    ''' <summary>
    ''' Open=True returns False without writing anything when another active user holds the lock;
    ''' every other path returns True.
    ''' </summary>
    Public Function MarkOpenCloseService(Open As Boolean, Service_ID As Long, Client_ID As Long) As Boolean
        On Error Resume Next

        If Open = True Then
            If CheckServiceOpen(Service_ID, Client_ID) = True Then Return False

            ' A new lock row is inserted each time, even if this employee already has one; closing
            ' removes all rows for the service or client at once.
            InputClear("tis_open")
            InputAdd(DateTimeNow, "date")
            InputAdd(JStrL(gEmployeeID), "emp_id")
            InputAdd(JStrL(Service_ID), "service_id")
            InputAdd(JStrL(Client_ID), "client_id")
            InputAdd(JStrL(gSessionID), "session")
            InputUpdate()
        Else
            ' Closing deletes by service when Service_ID is nonzero, otherwise by client; with
            ' both zero nothing is deleted.
            If Service_ID <> 0 Then
                InputCloseSelect() 'close any duplicate table opens
                ExeQuery("DELETE FROM tis_open WHERE service_id='" & JStrL(Service_ID) & "'")
            Else
                If Client_ID <> 0 Then
                    InputCloseSelect() 'close any duplicate table opens
                    ExeQuery("DELETE FROM tis_open WHERE client_id='" & JStrL(Client_ID) & "'")
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Inserts a tgservice row with zero quantities and amounts and returns its new ID. With NoID
    ''' the employee and client are stored as 0 instead of the current globals.
    ''' </summary>
    Public Function CreateServiceRecord(FormID As String, Optional NoID As Boolean = False)
        On Error GoTo HanlerErr

        InputClear("tgservice")
        InputAdd(DateNow, "date")
        InputAdd(DateTimeNow, "mod_date")
        If Not NoID Then
            ' In test mode an invalid employee ID only shows a warning; the row is still written
            ' with that value.
            If gTestInit And gEmployeeID <= 0 Then
                MsgBox("EmpID is incorrect")
            End If
            InputAdd(JStrL(gEmployeeID), "emp_id")
        Else
            InputAdd(JStrL(0), "emp_id")
        End If
        InputAdd(JStrL(gOutletID), "outlet_id")
        ' The ID is generated before the insert, so the value returned is the one written to the
        ' id column.
        Dim ServiceID As Long = GenerateServiceID()
        InputAdd(JStrL(ServiceID), "id")
        If Not NoID Then
            InputAdd(JStrL(gClientID), "client_id")
        Else
            InputAdd(JStrL(0), "client_id")
        End If
        InputAdd(FormID, "form_idcode", 2)
        InputAdd("0.00", "inqty")
        InputAdd("0.00", "outqty")
        InputAdd("0.00", "debit")
        InputAdd("0.00", "credit")
        InputUpdate()
        Return ServiceID
' Any failure above jumps here, shows the message and returns 0, so callers can treat 0 as "no
' record created".
HanlerErr:
        MsgBox("Error: " & Err.Description)
        Return 0
    End Function
    Public Sub AddRecentClient(ID As Long)
        On Error Resume Next
        ' An ID of 0 is ignored, so no placeholder client is recorded.
        If ID = 0 Then Exit Sub
        Dim dt As Date = Date.Now
        dt = dt.AddDays(-1)
        ' Everything this employee recorded up to 23:59:59 of the previous day is removed, so the
        ' recent list only ever holds entries from today.
        ExeQuery("DELETE FROM trecent_client WHERE mod_date<='" & Format(dt, "yyyy-MM-dd") & " 23:59:59' AND emp_id='" & JStrL(gEmployeeID) & "'")
        InputClear("trecent_client")
        InputAdd(JStrL(gEmployeeID), "emp_id")
        InputAdd(JStrL(gOutletID), "outlet_id")
        InputAdd(JStrL(ID), "client_id")
        InputAdd(DateTimeNow, "mod_date")
        InputUpdate()
    End Sub
    Public Function RandomNumber(ByVal min As Integer, ByVal max As Integer) As Integer
        On Error Resume Next
        ' Next includes min and excludes max, so RandomNumber(10000000, 90000000) returns 10000000
        ' to 89999999.
        Dim generator As New Random()
        Return generator.Next(min, max)
    End Function
    Public Function GenerateClientID() As Long
        On Error Resume Next

        ' In web mode the time-based ID is used; otherwise random eight-digit values are tried
        ' until one is not already an id in tclientdetails.
        If gWebMode = 1 Then Return GetTimeID()
        Dim Res As Long
        Do
            Res = RandomNumber(10000000, 90000000)
        Loop While GetTotal("tclientdetails WHERE id='" & Trim(Str(Res)) & "'") <> 0
        Return Res
    End Function
    Public Function GenerateLinkClientID() As Long
        On Error Resume Next

        ' Produces the same kind of value as GenerateClientID and checks it against the same
        ' table.
        If gWebMode = 1 Then Return GetTimeID()
        Dim Res As Long
        Do
            Res = RandomNumber(10000000, 90000000)
        Loop While GetTotal("tclientdetails WHERE id='" & Trim(Str(Res)) & "'") <> 0
        Return Res
    End Function
    Public Function GenerateID(Optional dontwait As Boolean = False) As Long
        On Error Resume Next

        ' Outside web mode there is no generator here, so callers receive -1 and must handle it.
        If gWebMode = 1 Then Return GetTimeID(dontwait)
        Return -1
    End Function

    Public Function GenerateFileID() As Long
        On Error Resume Next

        If gWebMode = 1 Then Return GetTimeID()
        Dim newID As Long
        Do
            ' The loop ends only when FoundID returns True for the candidate; candidates are
            ' nine-digit values from 100000000 to 899999999.
            newID = RandomNumber(100000000, 900000000)
        Loop Until FoundID(newID) = True

        Return newID
    End Function

    Public Function GenerateCaseNoteID() As Long
        On Error Resume Next

        If gWebMode = 1 Then Return GetTimeID()

        Dim newID As Long
        Do
            ' Same scheme and nine-digit range as GenerateFileID.
            newID = RandomNumber(100000000, 900000000)
        Loop Until FoundID(newID) = True

        Return newID
    End Function

    Public Function GenerateCalItemID() As Long
        On Error Resume Next

        If gWebMode = 1 Then Return GetTimeID()

        Dim newID As Long
        Do
            ' Same scheme and nine-digit range as GenerateFileID.
            newID = RandomNumber(100000000, 900000000)
        Loop Until FoundID(newID) = True

        Return newID
    End Function

    Public Function URLEncode(ByVal Text As String) As String
        On Error Resume Next

        Dim ch As String

        ch = Text ' Make ch the same as Text.
        Dim i As Integer
        ' The loop runs from the end so that widening one character to "%XX" never shifts the
        ' positions still to be visited.
        For i = Len(ch) To 1 Step -1 ' Start at the end of ch
            Dim ascVal As Integer = Asc(Mid(ch, i, 1))
            Select Case ascVal
                Case 48 To 57, 65 To 90, 97 To 122 ' (0-9, A-Z & a-z)
                Case 32
                    Mid(ch, i, 1) = "+"
                Case Else
                    ' Every character other than a letter or digit is replaced by "%" and at least
                    ' two hex digits, including "-", "." and "_", so "a b&" becomes "a+b%26".
                    ch = Left(ch, i - 1) + "%" + Hex(ascVal).PadLeft(2, "0"c) + Mid(ch, i + 1)
            End Select
        Next i

        Return ch 'Return the modified string.

    End Function
    ''' <summary>
    ''' An extension method, so it can be called as text.NoSpace(); the result is the same as
    ''' calling URLEncode.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function NoSpace(S As String)

        On Error Resume Next

        Return URLEncode(S)

    End Function

    ''' <summary>
    ''' Returns the text inside the first pair of double quotes that follows the first "src" in the
    ''' file, found without regard to case, or "" when there is none.
    ''' </summary>
    Public Function FindRedirect(Path As String)
        On Error Resume Next
        Dim oRead As System.IO.StreamReader
        oRead = IO.File.OpenText(Path)

        ' If opening the file fails, the handler skips the assignment, oRead stays Nothing and ""
        ' is returned.
        If IsNothing(oRead) Then Return ""
        Dim str As String = oRead.ReadToEnd()
        oRead.Close()

        Dim i As Integer = InStr(str, "src", CompareMethod.Text)
        If i > 0 Then
            i = str.IndexOf(ControlChars.Quote, i)
            Dim j As Integer = str.IndexOf(ControlChars.Quote, i + 1)
            ' InStr is 1-based and IndexOf is 0-based. In '<frame src="abc">', InStr gives 8, the
            ' opening quote is at index 11 and the closing quote at 15, so Mid(str, 13, 3) returns
            ' "abc".
            Return Mid(str, i + 2, j - i - 1)
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Returns True when the file was saved and False on any exception, leaving the caller to
    ''' check.
    ''' </summary>
    Public Function DownloadFile(src As String, dst As String)
        Try
            Using webClient = New WebClient()
                ' Both settings are process-wide, so they also apply to every later connection
                ' made by the program.
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                Net.ServicePointManager.DefaultConnectionLimit = 9999
                webClient.DownloadFile(src, dst)
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Function GetServerResponse(SendStr As String)
        Dim tmpFile As String
        Dim Result As String

        ' A fixed name in gTempPath is joined by plain concatenation, so gTempPath must end with a
        ' path separator, and two calls at the same time would share the file.
        tmpFile = "gcd.tmp"
        Result = ""

        If System.IO.File.Exists(gTempPath & tmpFile) Then System.IO.File.Delete(gTempPath & tmpFile)

        Try
            DownloadFile(SendStr, gTempPath & tmpFile)
            Dim url As String = FindRedirect(gTempPath & tmpFile)

            ' At most one redirect is followed, and only when IsAllowedRedirect accepts the
            ' target; otherwise the first download is read as the response.
            If Len(url) > 0 AndAlso IsAllowedRedirect(SendStr, url) Then
                System.IO.File.Delete(gTempPath & tmpFile)
                DownloadFile(url, gTempPath & tmpFile)
            End If

            Dim oRead As System.IO.StreamReader
            ' If either download failed, opening the file throws, the Catch swallows it, and "" is
            ' returned.
            oRead = IO.File.OpenText(gTempPath & tmpFile)
            Result = oRead.ReadToEnd()
            oRead.Close()
            System.IO.File.Delete(gTempPath & tmpFile)

        Catch ex As Exception
        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Any https target is accepted; an http target only when the original request was http as
    ''' well. An https request that redirects to http, or to a relative path, is refused.
    ''' </summary>
    Private Function IsAllowedRedirect(original As String, target As String) As Boolean
        If target.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then Return True
        Return original.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso
            target.StartsWith("http://", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Replaces the value that starts at pos, up to the next ";;", with Change; pos is the value
    ''' start set by InputGetFromStringP, and 0 returns the text unchanged.
    ''' </summary>
    Public Function InputSetToString(nData As String, Change As String, pos As Integer)
        On Error Resume Next

        If pos = 0 Then Return nData
        Dim start As String = ""
        Dim begin As String = ""

        begin = Mid(nData, 1, pos - 1)
        start = Mid(nData, pos)
        ' Example: "a=1;;b=22;;" with pos 8 and Change "9" splits into "a=1;;b=" and "22;;", then
        ' keeps ";;" onward, giving "a=1;;b=9;;".
        nData = begin & Change & Mid(start, InStr(start, ";;"))
        Return nData

    End Function
    ''' <summary>
    ''' Unlike InputGetFromString, this searches for the bare field name without "=" and also
    ''' reports where the value starts through pos.
    ''' </summary>
    Public Function InputGetFromStringP(Input As String, fieldName As String, ByRef pos As Integer)
        On Error Resume Next

        'return the data in position
        Dim startPos As Integer = InStr(Input, fieldName)
        ' Example: "a=1;;b=22;;" and "b" give name at 6, "=" at 7, value start 8 and ";;" at 10,
        ' so "22" is returned and pos becomes 8.
        If startPos = 0 Then Return ""
        startPos = InStr(startPos, Input, "=")
        If startPos = 0 Then Return ""
        startPos = startPos + 1
        pos = startPos
        ' pos is already set at this point, so a value without a closing ";;" returns "" while
        ' still updating pos.
        Dim endPos As Integer = InStr(startPos, Input, ";;")
        If endPos = 0 Then Return ""
        Return Mid(Input, startPos, endPos - startPos)
    End Function

    Public Function InputGetFromString(Input As String, fieldName As String)
        On Error Resume Next

        ' Searching for the name followed by "=" means a field named "b" matches "b=" but not the
        ' text "b" inside other data; the value runs up to the next ";;".
        Dim startPos As Integer = InStr(Input, fieldName + "=")
        If startPos = 0 Then Return ""
        startPos = InStr(startPos, Input, "=")
        If startPos = 0 Then Return ""
        startPos = startPos + 1
        Dim endPos As Integer = InStr(startPos, Input, ";;")
        If endPos = 0 Then Return ""
        Return Mid(Input, startPos, endPos - startPos)
    End Function

End Module

' Turns coded outcome scores into report labels and reconciles remapped DEEWR cases and sessions
' before reporting, with small helpers for dates, activity lookup, age brackets and blank values.
' RemapCases works in place on the shared lists RemapList, DSSClientList, DSSCaseList and
' DSSSessionList. It queries the database for the earliest case per client and remapped activity,
' points duplicate cases at that parent and cancels them, then makes sure each case and day has a
' parent session and cancels the rest for one-session activities. The IsActivity helpers answer
' its rule questions by searching RemapList and DSSCaseList, and GetActivityIDFromOrgActivityID
' translates activity IDs for its query, so those lists must be loaded before it runs.
Imports ZedGraph
Imports System.Drawing.Color

Partial Module mdlAutoReport

#Region "Auto Reporting for DEEWR"

    ''' <summary>
    ''' Splits the code into its last character, the score, and everything before it, the domain
    ''' key; "HOUSING3" gives "Housing: Score=3". Only single-digit scores fit: "HOUSING10" splits
    ''' into key "HOUSING1" and score "0", matches no case and returns an empty string, as any
    ''' unknown key does.
    ''' </summary>
    Public Function LookUpScore(ByVal score As String)
        Dim dScore As String
        Dim dScoreValue As String


        dScoreValue = Mid(score, Len(score), 1)
        dScore = Mid(score, 1, Len(score) - 1)
        Select Case dScore
            Case "AGE"
                LookUpScore = "Age-appropriate development: Score=" & dScoreValue
            Case "COMMUNITY"
                LookUpScore = "Community participation & networks: Score=" & dScoreValue
            Case "EDUCEMPL"
                LookUpScore = "Employment, education & training: Score=" & dScoreValue
            ' EMPLOYMENT shares the EDUCEMPL label, so both keys report under the same heading.
            Case "EMPLOYMENT"
                LookUpScore = "Employment, education & training: Score=" & dScoreValue
            Case "FAMILY"
                LookUpScore = "Family functioning: Score=" & dScoreValue
            Case "HOUSING"
                LookUpScore = "Housing: Score=" & dScoreValue
            Case "MATERIAL"
                LookUpScore = "Material well-being: Score=" & dScoreValue
            Case "MENTAL"
                LookUpScore = "Mental health, wellbeing and self-care: Score=" & dScoreValue
            Case "MONEY"
                LookUpScore = "Money management: Score=" & dScoreValue
            Case "PERSONAL"
                LookUpScore = "Personal and family safety: Score=" & dScoreValue
            Case "PHYSICAL"
                LookUpScore = "Physical health: Score=" & dScoreValue



            Case "BEHAVIOURS"
                LookUpScore = "Changed behaviours: Score=" & dScoreValue
            Case "CONFIDENCE"
                LookUpScore = "Changed confidence to make own decisions: Score=" & dScoreValue
            Case "ENGAGEMENT"
                LookUpScore = "Changed engagement with relevant support services: Score=" & dScoreValue
            Case "IMPACT"
                LookUpScore = "Changed impact of immediate crisis: Score=" & dScoreValue
            Case "KNOWLEDGE"
                LookUpScore = "Changed knowledge and access to information: Score=" & dScoreValue
            Case "SKILLS"
                LookUpScore = "Changed skills: Score=" & dScoreValue


            Case "GROUPNETWORKS"
                LookUpScore = "Community structures and networks to respond to the needs of targeted clients / communities: Score=" & dScoreValue
            Case "GROUPSKILLS"
                LookUpScore = "Group / community knowledge, skills, behaviours to better address their own needs: Score=" & dScoreValue
            Case "ORGSKILLS"
                LookUpScore = "Organisation’s knowledge, skills and practices to better respond to the needs of targeted clients / communities: Score=" & dScoreValue


            Case "SERVICELISTENED"
                LookUpScore = "The service listened to me and understood my issues: Score=" & dScoreValue
            Case "SERVICERECEIVED"
                LookUpScore = "I am satisfied with the services I have received: Score=" & dScoreValue
            Case "SITUATIONIMPROVED"
                LookUpScore = "I am better able to deal with issues that I sought help with: Score=" & dScoreValue


            Case Else
                LookUpScore = ""
        End Select

    End Function

    ''' <summary>
    ''' Runs three passes in order, each relying on the one before: it builds the parent-case list
    ''' from the database, rewrites DSSCaseList parent IDs and cancel flags per client, then
    ''' reconciles DSSSessionList.
    ''' </summary>
    Public Sub RemapCases()

        ' first, find all of those cases newly identified as remapped cases
        ' save the client id with it to check for duplicates
        Dim RemapCaseList As New List(Of ClientCase)
        For i = 0 To RemapList.Count - 1
            ' The query returns every non-GENERIC client case in the report period for the
            ' activity ID translated from the remap entry, ordered by date; the ActivityID stored
            ' with each row is the untranslated RemapList value, and that is what the second pass
            ' compares against.
            SelQuery("SELECT tgservice.id,tlink_client.client_id FROM tgservice,tlink_client " + _
                     "WHERE tlink_client.client_id<>'GENERIC' " + _
                     "AND tlink_client.group_id=tgservice.shared_id " + _
                     "AND tgservice.dss_outlet_activity='" + JStrL(GetActivityIDFromOrgActivityID(RemapList(i).ActivityID)) + _
                     "' AND tgservice.date>='" + gReportStartReportPeriodDate + _
                     "' AND tgservice.date<='" + gReportEndReportPeriodDate + _
                     "' ORDER BY tgservice.date", 0, 0, True)
            Do While slsGetRow(0)
                Dim ClientCase As New ClientCase

                ClientCase.CaseID = InputGet("id", 0, False, 0)
                ClientCase.ClientID = InputGet("client_id", 0, False, 0)
                ClientCase.ActivityID = RemapList(i).ActivityID
                ' Because rows arrive in date order and only the first per client and activity is
                ' kept, RemapCaseList ends up holding the earliest case for each pair, and later
                ' rows for the same pair are dropped.
                Dim Found As Boolean = False
                For j = 0 To RemapCaseList.Count - 1
                    If RemapCaseList(j).ClientID = ClientCase.ClientID And RemapCaseList(j).ActivityID = ClientCase.ActivityID Then
                        Found = True
                        Exit For
                    End If
                Next
                If Found = False Then
                    RemapCaseList.Add(ClientCase)
                End If
            Loop
        Next
        ' Second pass, per client: gather every case linked to the client with its activity;
        ' ActivityID and CaseIndex are parallel lists, so position j in both refers to the same
        ' case, and a case linked to the client twice appears twice.
        For i = 0 To DSSClientList.Count - 1
            Dim CaseCount As Integer = 0
            Dim ActivityID As New List(Of Integer)
            Dim CaseIndex As New List(Of Integer)
            For j = 0 To DSSCaseList.Count - 1
                For k = 0 To DSSCaseList(j).LinkedClientsId.Count - 1
                    If DSSCaseList(j).LinkedClientsId(k).ID = DSSClientList(i).ClientId Then
                        ActivityID.Add(DSSCaseList(j).OutletActivityId)
                        CaseIndex.Add(j)
                        CaseCount += 1
                    End If
                Next
            Next
            If CaseCount > 0 Then
                For j = 0 To ActivityID.Count - 1
                    ' ParentCaseID is reset for each candidate case and stays 0 unless the client
                    ' has another top-level case of the same activity, so a client with a single
                    ' such case is left untouched.
                    Dim ParentCaseID As Long = 0
                    ' Cases already cancelled earlier in this loop, including ones just folded
                    ' into a parent, are skipped as candidates, which keeps them from cancelling
                    ' their siblings in turn.
                    If IsActivityRemapCase(ActivityID(j)) = True And DSSCaseList(CaseIndex(j)).Cancel = False And DSSCaseList(CaseIndex(j)).IsGeneralRecord = False Then
                        ' there is a case to remap
                        ' find its parent
                        For k = 0 To ActivityID.Count - 1
                            ' Only top-level cases of the same activity, other than the parent case, are folded in. They get
                            ' the remembered parent ID and are cancelled, while case j itself
                            ' stays active.
                            If k <> j And ActivityID(j) = ActivityID(k) And DSSCaseList(CaseIndex(k)).ParentCaseId = 0 Then
                                ' same activity type, but the one key thing here is that CaseIndex(k) is not a child case
                                ' if it were a child case, then it mite be the parent search result (found above when 
                                ' setting select query results in temp case datatypes
                                ' we should canel/deactivate this parent case
                                If ParentCaseID = 0 Then
                                    ' if we have already found the parent case, then dont search for one again
                                    For l As Integer = 0 To RemapCaseList.Count - 1
                                        ' The lookup matches on activity and client from the first
                                        ' pass; with no match ParentCaseID stays 0 and no case is
                                        ' changed.
                                        If ActivityID(j) = RemapCaseList(l).ActivityID And RemapCaseList(l).ClientID = DSSClientList(i).ClientId Then
                                            ParentCaseID = RemapCaseList(l).CaseID
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' Comparing against k's own ID keeps the parent case itself from
                                ' being cancelled or linked to itself.
                                If ParentCaseID <> 0 And ParentCaseID <> DSSCaseList(CaseIndex(k)).CaseId Then
                                    DSSCaseList(CaseIndex(k)).ParentCaseId = ParentCaseID
                                    DSSCaseList(CaseIndex(k)).Cancel = True
                                End If
                            End If
                        Next
                        ' Once its ParentCaseId is nonzero, case j no longer qualifies as a
                        ' sibling k for later candidates of this client.
                        If ParentCaseID <> 0 And ParentCaseID <> DSSCaseList(CaseIndex(j)).CaseId Then
                            DSSCaseList(CaseIndex(j)).ParentCaseId = ParentCaseID
                        End If
                    End If
                Next
            End If
        Next
        ' Third pass over sessions, quadratic in the session count; it first checks whether any
        ' session of the same case on the same day, itself included, is already flagged as parent.
        For i = 0 To DSSSessionList.Count - 1
            Dim IsParent As Boolean = False
            For j = 0 To DSSSessionList.Count - 1
                If DSSSessionList(i).CaseId = DSSSessionList(j).CaseId And DSSSessionList(j).IsParent = True And IsSameDate(DSSSessionList(j).SessionDate, DSSSessionList(i).SessionDate) = True Then
                    ' use case id and dates matching of sessions with dss_case_duplicate_exclude = True
                    ' there should be only one of the matched sessions with this variable flagged True
                    IsParent = True
                End If
            Next
            ' So when none was flagged, the first non-cancelled session of a case and day reached
            ' in list order becomes the parent; cancelled sessions are never promoted.
            If IsParent = False And DSSSessionList(i).Cancel = False Then
                ' for remapped case sessions, ensure that one parent session exists
                DSSSessionList(i).IsParent = True
            End If
            ' Step 4
            ' for each session in casesessions session list 
            ' - if not same as current session 
            ' - not cancelled
            ' - has the same caseid
            ' - its case activity is one session rule
            For j = 0 To DSSSessionList.Count - 1
                ' Parent sessions and general records are never cancelled here, and the
                ' one-session rule is looked up through the session's case rather than its own
                ' activity.
                If j <> i And DSSSessionList(j).Cancel = False Then
                    If DSSSessionList(i).CaseId = DSSSessionList(j).CaseId Then
                        ' Step 4.1
                        ' if the dates are the same  & the case activity is one session, then
                        If IsActivityOneSessionRule(DSSSessionList(j).CaseId) = True _
                            And DSSSessionList(j).IsGeneralRecord = False _
                            And IsSameDate(DSSSessionList(j).SessionDate, DSSSessionList(i).SessionDate) = True _
                            And DSSSessionList(j).IsParent = False Then
                            ' Step 4.1.1
                            ' set cancel to true
                            DSSSessionList(j).Cancel = True
                            ' Cancellation happens even when a parent link is already set; the
                            ' link is only written when empty, so a session keeps the first parent
                            ' assigned to it.
                            If DSSSessionList(j).SessionId <> DSSSessionList(i).SessionId And DSSSessionList(j).ParentSessionId = 0 Then
                                ' only update parent if it is still not read for database updates (=0)
                                ' ensure that a session is set as parent to the cancelled session
                                DSSSessionList(j).ParentSessionId = DSSSessionList(i).SessionId
                            End If
                        End If
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Compares only the text before the first space, so a date-time and a bare date written in the
    ''' same format match; the test is plain string equality, so differently formatted dates never
    ''' match.
    ''' </summary>
    Public Function IsSameDate(ByVal nDate1 As String, ByVal nDate2 As String)
        Dim CI As Integer

        CI = nDate1.IndexOf(" ")
        If CI > -1 Then
            nDate1 = Mid(nDate1, 1, CI)
        End If
        CI = nDate2.IndexOf(" ")
        If CI > -1 Then
            nDate2 = Mid(nDate2, 1, CI)
        End If
        If nDate1 = nDate2 Then
            IsSameDate = True
        Else
            IsSameDate = False
        End If
    End Function

    ''' <summary>
    ''' Finds cases with this ID in DSSCaseList and checks their outlet activity against RemapList;
    ''' returns True if any of them qualifies and False when the ID is not in the list.
    ''' </summary>
    Public Function IsActivityOneSessionRule(ByVal CaseID As Int64)
        For i As Integer = 0 To DSSCaseList.Count - 1
            If CaseID = DSSCaseList(i).CaseId Then
                If IsActivityOneSessionRemap(DSSCaseList(i).OutletActivityId) = True Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Maps an ID from OutletActivityOrgList to the ID of the OutletActivityList entry with the
    ''' same ActivityName, the first name match winning; returns 0 when either the ID or the name
    ''' has no match.
    ''' </summary>
    Public Function GetActivityIDFromOrgActivityID(ByVal ActivityID As Int64) As Object
        ' loop for couterpart activity
        For i As Integer = 0 To OutletActivityOrgList.Count - 1
            If OutletActivityOrgList(i).ID = ActivityID Then
                For j As Integer = 0 To OutletActivityList.Count - 1
                    If OutletActivityOrgList(i).ActivityName = OutletActivityList(j).ActivityName Then
                        Return OutletActivityList(j).ID
                    End If
                Next
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Linear search of RemapList; True only for an entry with this activity and RemapSession equal
    ''' to 1, any other value counting as off.
    ''' </summary>
    Public Function IsActivityOneSessionRemap(ByVal ActivityID As Integer)
        Dim i As Integer

        For i = 0 To RemapList.Count - 1
            If RemapList(i).ActivityID = ActivityID And RemapList(i).RemapSession = 1 Then
                IsActivityOneSessionRemap = True
                Exit Function
            End If
        Next
        IsActivityOneSessionRemap = False
    End Function

    ''' <summary>
    ''' Same search as IsActivityOneSessionRemap but keyed on the RemapCase flag equal to 1.
    ''' </summary>
    Public Function IsActivityRemapCase(ByVal ActivityID As Integer)
        Dim i As Integer

        For i = 0 To RemapList.Count - 1
            If RemapList(i).ActivityID = ActivityID And RemapList(i).RemapCase = 1 Then
                IsActivityRemapCase = True
                Exit Function
            End If
        Next
        IsActivityRemapCase = False
    End Function

    ''' <summary>
    ''' Builds a ListView from the glbAgeBrackets field key: one row per bracket with its label, a
    ''' Tag holding the upper bound, two "0" counter subitems and a 1-based bracket number, plus two
    ''' columns; when the key text does not start with "(", only the columns are returned.
    ''' </summary>
    Public Function GetAgeBrackets()
        Dim tForm As CustomForm
        Dim Str As String
        Dim ls As ListView

        tForm = New CustomForm
        tForm.InitTempForm()

        ' The client details form definition is fetched by encrypted idcode and loaded into the
        ' temporary form before its field key is read; the select is closed whether or not a row
        ' was found.
        SelQuery("SELECT data FROM tform WHERE idcode='" + InputEncrypt("tclientdetails", 2, False) + "'", 0, 0, True)
        If slsGetRow(0) = True Then
            ' load form from system
            tForm.LoadData(InputGet("data", 2, True, 0))
            Str = tForm.FindDOBField()
        End If
        InputCloseSelect(0)

        ls = New ListView
        Str = tForm.LoadFieldKey(-1, &H83D6, "glbAgeBrackets", -1)
        ' Spaces are removed so that Val and InStr see compact text such as "(0to4)".
        Str = Replace(Str, " ", "")

        ' insert column for age brackets
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        i = 1
        If Mid(Str, 1, 1) = "(" Then
            j = InStr(Str, ")")
            k = InStr(Str, "(")
            l = InStr(Str, "to")
            ' j, k and l hold the positions of the current ")", "(" and "to", and each round moves
            ' all three past their last match. For "(0to4)(5to9)(10+)": round one gives "0 to 4",
            ' round two "5 to 9", round three finds no "to" so ToRange falls back to 120 and shows
            ' "10+", then no further ")" ends the loop.
            Do While j > 0
                Dim FromRange As Long
                Dim ToRange As Long
                ' mid string from last used index of the search
                FromRange = Val(Mid(Str, k + 1))
                If l > 0 Then
                    ToRange = Val(Mid(Str, l + 2))
                Else
                    ToRange = 120
                End If
                ' 120 is the open-ended marker, so a bracket written with an upper bound of 120
                ' also displays as "N+"; the open-ended bracket is expected last, since the "to"
                ' search restarts from the beginning once it fails.
                If ToRange <> 120 Then
                    ls.Items.Add(JStrL(FromRange) + " to " + JStrL(ToRange))
                    ls.Items(ls.Items.Count - 1).Tag = ToRange
                    ls.Items(ls.Items.Count - 1).SubItems.Add("0")
                    ls.Items(ls.Items.Count - 1).SubItems.Add("0")
                    ls.Items(ls.Items.Count - 1).SubItems.Add(JStrL(i))
                    i = i + 1
                Else
                    ls.Items.Add(JStrL(FromRange) + "+")
                    ls.Items(ls.Items.Count - 1).Tag = ToRange
                    ls.Items(ls.Items.Count - 1).SubItems.Add("0")
                    ls.Items(ls.Items.Count - 1).SubItems.Add("0")
                    ls.Items(ls.Items.Count - 1).SubItems.Add(JStrL(i))
                    i = i + 1
                End If
                j = InStr(j + 1, Str, ")")
                k = InStr(k + 1, Str, "(")
                l = InStr(l + 1, Str, "to")
            Loop
            ' Only the last bracket row gets this extra "0" subitem.
            ls.Items(ls.Items.Count - 1).SubItems.Add("0")
        End If
        ls.Columns.Add("Age Bracket")
        ls.Columns.Add("Total Clients")
        Return (ls)
    End Function

    ''' <summary>
    ''' Whitespace-only input also becomes "NIL"; any other input is returned as given, untrimmed.
    ''' </summary>
    Public Function FixIfNill(ByVal nStr As String)
        ' assumes that empty string has zero length
        If Trim(nStr).Length = 0 Then
            Return ("NIL")
        Else
            Return nStr
        End If
    End Function

#End Region

End Module

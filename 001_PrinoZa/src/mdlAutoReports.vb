' Validates and queries the case, session, client, assessment and referral lists held in
' module-level collections (DSSCaseList, DSSSessionList, DSSClientList, DSSClientAssessmentList,
' DSSSessionAssessmentList, DSSReferralList), and builds the coded values and service catalogue
' used for OASIS output. Most routines are linear scans that return True on the first match, often
' skipping records whose Cancel flag is set. CheckCaseContainsAllClients changes the shared lists
' by adding missing session clients to their case, while CheckValidLists only counts
' inconsistencies and reports them through message boxes. The OASIS helpers read the text in
' gConversionFile, build a five-character name key, and refill OASISServiceList.
Partial Module mdlAutoReport
#Region "Declaration"

#End Region

#Region "Verify lists after conversion"


    ''' <summary>
    ''' For each session, finds the first non-cancelled case whose GetCaseID equals the session's
    ''' case ID after FindIfRemappedCaseID. It appends any session client not already linked to that
    ''' case, then copies the case's unidentified-client count back onto the session. A session with
    ''' no matching case is left unchanged.
    ''' </summary>
    Public Sub CheckCaseContainsAllClients()
        For i = 0 To DSSSessionList.Count - 1

            For j = 0 To DSSCaseList.Count - 1
                If DSSCaseList(j).GetCaseID = FindIfRemappedCaseID(DSSSessionList(i).CaseId) And DSSCaseList(j).Cancel = False Then
                    Dim bFound As Boolean
                    ' Clients appended in earlier passes of this loop are also searched, so a
                    ' client ID that appears twice in the session is added to the case only once.
                    For k = 0 To DSSSessionList(i).SessionClientsID.Count - 1
                        bFound = False
                        For m = 0 To DSSCaseList(j).LinkedClientsId.Count - 1
                            If DSSCaseList(j).LinkedClientsId(m).ID = DSSSessionList(i).SessionClientsID(k).ID Then
                                bFound = True
                                Exit For
                            End If
                        Next
                        If bFound = False Then
                            DSSCaseList(j).LinkedClientsId.Add(DSSSessionList(i).SessionClientsID(k))
                        End If
                    Next


                    DSSSessionList(i).TotalNumberOfUnidentifiedClients = DSSCaseList(j).TotalNumberOfUnidentifiedClients
                    ' Only the first matching case is updated, so if case IDs are duplicated,
                    ' later copies never receive the session's clients.
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns True when any client assessment has both the given session ID and the given client
    ''' ID. There is no declared return type, so the result is an Object holding a Boolean.
    ''' </summary>
    Function FindAssessmentCS(ClientID As Long, SessionId As Long)
        For i = 0 To DSSClientAssessmentList.Count - 1
            If DSSClientAssessmentList(i).SessionId = SessionId And DSSClientAssessmentList(i).ClientId = ClientID Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns 0 when the client's participation type is "CLIENT", or when the session or client is
    ''' not found. Otherwise it returns the ID of the first "CLIENT" participant in the same
    ''' session. Example: a session with participants 7 (CLIENT) and 9 (SUPPORT) gives 9 -&gt; 7 and
    ''' 7 -&gt; 0.
    ''' </summary>
    Function IsSupportClient(ClientID As Long, SessionId As Long)
        For i = 0 To DSSSessionList.Count - 1
            If DSSSessionList(i).SessionId = SessionId Then
                For j = 0 To DSSSessionList(i).SessionClientsID.Count - 1
                    If DSSSessionList(i).SessionClientsID(j).ID = ClientID Then

                        If DSSSessionList(i).SessionClientsID(j).ParticipationTypeCode = "CLIENT" Then
                            Return 0
                        Else
                            For k = 0 To DSSSessionList(i).SessionClientsID.Count - 1
                                If DSSSessionList(i).SessionClientsID(k).ParticipationTypeCode = "CLIENT" Then
                                    Return DSSSessionList(i).SessionClientsID(k).ID
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' True when any non-cancelled case links this client ID, with or without a session.
    ''' </summary>
    Public Function findClientInCase(ByVal ClientID As Long) As Boolean
        For Each objCase As tableCase In DSSCaseList
            For Each obj As linkedClient In objCase.LinkedClientsId
                If ClientID = obj.ID And objCase.Cancel = False Then
                    Return True
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Session-level assessments are checked before client-level ones, so a session that appears in
    ''' both lists always reports Type 0. index_found and Type are written only when the result is
    ''' True; case_id takes no part in the match.
    ''' </summary>
    Public Function FindScore(case_id As Long, selected_session_id As Long, ByRef index_found As Long, ByRef Type As Long)
        For i = 0 To DSSSessionAssessmentList.Count - 1
            If DSSSessionAssessmentList(i).SessionId = selected_session_id Then
                Type = 0
                index_found = i
                Return True
            End If
        Next

        For i = 0 To DSSClientAssessmentList.Count - 1
            If DSSClientAssessmentList(i).SessionId = selected_session_id Then
                Type = 1
                index_found = i
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Runs diagnostic counts over the converted lists and shows one message box for each kind of
    ''' problem found. It returns nothing and changes no list.
    ''' </summary>
    Sub CheckValidLists()

        ' check case and sessions

        Dim HowManySessionFailFirstCase, HowManySessionWithoutClients, HowManySessionFailFirstClients As Long
        Dim msg As String = ""
        For Each objSession As tableSession In DSSSessionList
            ' A new tableCase is passed for each session so that a case matched for one session is
            ' never read for the next. The Else branch treats objCase as the matched case.
            Dim objCase = New tableCase
            If objSession.SessionClientsID.Count = 0 Then
                HowManySessionWithoutClients += 1
            End If
            ' The raw session CaseId is looked up here, without FindIfRemappedCaseID, so a session
            ' whose case was remapped is counted as a failure.
            If FoundCaseID(objSession.CaseId, objCase) = False Then

                HowManySessionFailFirstCase += 1
                msg += "C " + JStrL(objSession.CaseId) + " S " + JStrL(objSession.SessionId) + vbNewLine
            Else
                ' Only the first linked client of the case and the first client of the session are
                ' compared, so the same clients in a different order still count as a mismatch.
                If objCase.LinkedClientsId.Count > 0 And objSession.SessionClientsID.Count > 0 Then
                    If objCase.LinkedClientsId(0).ID <> objSession.SessionClientsID(0).ID Then
                        HowManySessionFailFirstClients += 1
                    End If
                End If
            End If
        Next
        If HowManySessionFailFirstCase > 0 Then
            MsgBox("Before_Score_Failed_Cases4 " + JStrL(HowManySessionFailFirstCase))
        End If

        If HowManySessionFailFirstClients > 0 Then
            MsgBox("IdNotMatch " + JStrL(HowManySessionFailFirstClients))
        End If

        If HowManySessionWithoutClients > 0 Then
            MsgBox("sessions_without_clients " + JStrL(HowManySessionWithoutClients))
        End If

        Dim HowManyClientAssessmentFail As Long = 0
        Dim strClientAssessmentFail As String = ""
        Dim HowManyClientAssessmentFail2 As Long = 0
        Dim strClientAssessmentFail2 As String = ""

        ' Each client assessment must match a session on both case ID and session ID. If a match
        ' is found, the assessed client must also be among that session's clients. The two
        ' failures are counted separately.
        For Each objAssessmentClient As tableScore In DSSClientAssessmentList

            Dim bFound As Boolean = False
            For Each objSession As tableSession In DSSSessionList
                If objAssessmentClient.CaseId = objSession.CaseId And objAssessmentClient.SessionId = objSession.SessionId Then
                    bFound = True

                    Dim breturn = False
                    For Each obj In objSession.SessionClientsID
                        If obj.ID = objAssessmentClient.ClientId Then
                            breturn = True
                        End If
                    Next

                    If breturn = False Then
                        HowManyClientAssessmentFail2 += 1
                        strClientAssessmentFail2 += JStrL(objAssessmentClient.ClientId) + vbNewLine
                    End If
                    ' Only the first session matching the case/session pair is checked for the
                    ' client.
                    Exit For
                End If
            Next
            If bFound = False Then
                HowManyClientAssessmentFail = HowManyClientAssessmentFail + 1
                strClientAssessmentFail = strClientAssessmentFail + Str(objAssessmentClient.CaseId) + " " + Str(objAssessmentClient.SessionId)
            End If
        Next

        Dim strShown As String

        strShown = ""
        Dim HowManySessiongDuplicates As Integer = 0
        ' Every ordered pair (i, j) is compared, so each duplicate is counted from both sides. Two
        ' sessions sharing an ID add 2 to the count, and three sessions sharing an ID add 6.
        For i = 0 To DSSSessionList.Count - 1
            For j = 0 To DSSSessionList.Count - 1
                If (i <> j) And DSSSessionList(i).SessionId = DSSSessionList(j).SessionId Then
                    HowManySessiongDuplicates = HowManySessiongDuplicates + 1
                    strShown += JStrL(DSSSessionList(i).SessionId) + " " + vbNewLine
                End If
            Next
        Next

        Dim HowManyCaseDuplicates As Integer = 0
        ' The same pairwise count applies to cases, compared on CaseId rather than GetCaseID.
        For i = 0 To DSSCaseList.Count - 1
            For j = 0 To DSSCaseList.Count - 1
                If (i <> j) And DSSCaseList(i).CaseId = DSSCaseList(j).CaseId Then
                    HowManyCaseDuplicates = HowManyCaseDuplicates + 1
                End If
            Next
        Next

        If HowManySessiongDuplicates > 0 Then
            MsgBox("duplicate sessions" + JStrL(HowManySessiongDuplicates))
        End If


        If HowManyCaseDuplicates > 0 Then
            MsgBox("duplicate case" + JStrL(HowManyCaseDuplicates))
        End If

        If HowManyClientAssessmentFail > 0 Then
            MsgBox("assesment_non_matching case and session" + JStrL(HowManyClientAssessmentFail))
        End If

        If HowManyClientAssessmentFail2 > 0 Then
            MsgBox("client_not_match" + JStrL(HowManyClientAssessmentFail2))
        End If

    End Sub

#End Region
    ''' <summary>
    ''' True when any assessment in the given list has both the score type code and the phase code.
    ''' </summary>
    Public Function FindAssessment(ByVal AssessmentList As List(Of tableAssessment), ByVal ScoreTypeCode As String, ByVal AssessmentPhaseCode As String)

        For Each OneAssessment As tableAssessment In AssessmentList
            If OneAssessment.ScoreTypeCode = ScoreTypeCode And OneAssessment.AssessmentPhaseCode = AssessmentPhaseCode Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Reads the next "|"-terminated token from ReasonsForAssistance, starting at the zero-based
    ''' pos, and moves pos past the bar. Example with "A|BC|" and pos 0: AssistanceCode="A" and
    ''' pos=2, then "BC" and pos=5, then False. Text after the last bar is never returned.
    ''' </summary>
    Public Function getNextAssistanceCode(ByRef pos As Integer, ReasonsForAssistance As String, ByRef AssistanceCode As String) As Boolean
        Dim old_pos = pos

        pos = ReasonsForAssistance.IndexOf("|", old_pos)
        If pos >= 0 Then
            ' Mid is one-based, so old_pos + 1 is the first character of the token, and pos -
            ' old_pos is its length without the bar.
            AssistanceCode = Mid(ReasonsForAssistance, old_pos + 1, pos - old_pos)
            pos = pos + 1
            Return True
        Else
            ' On failure pos is left at -1. IndexOf throws on a negative start index, so pos must
            ' be reset before the string is parsed again.
            Return 0
        End If


    End Function

    ''' <summary>
    ''' True when any linkedClient in the list has this ID.
    ''' </summary>
    Public Function isInClientList(SessionClientsIDs As List(Of linkedClient), ClientID As Long)

        For Each oneclient In SessionClientsIDs
            If oneclient.ID = ClientID Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' When gUniqueSessionItem is off, every session is accepted. Otherwise a session is rejected
    ''' if DSSSessionList already holds its session ID, or another session with the same date, case
    ''' ID and service type. Cancelled sessions are included in both tests.
    ''' </summary>
    Function CheckUniqueSessionItem(ByVal asession As tableSession)
        If gUniqueSessionItem = False Then
            Return True
        End If

        For Each objSession As tableSession In DSSSessionList
            If objSession.SessionId = asession.SessionId Then
                Return False
            End If
            If objSession.SessionDate = asession.SessionDate And objSession.CaseId = asession.CaseId And objSession.ServiceTypeId = asession.ServiceTypeId Then
                Return False
            End If

        Next
        Return True

    End Function

    ''' <summary>
    ''' Appends to the two caller-supplied lists, without clearing them, every referral for this
    ''' session whose client is among the session's clients. Referrals whose purpose code looks up
    ''' to "NOTSTATED" are skipped.
    ''' </summary>
    Sub getReferralsSession(SessionId As Long, SessionClientsIDs As List(Of linkedClient), InternalReferralList As List(Of tableReferral), ExternalReferralList As List(Of tableReferral))
        Dim other As Integer

        For Each referral In DSSReferralList
            If SessionId = referral.SessionId And isInClientList(SessionClientsIDs, referral.ClientId) = True Then
                If CStr(LookUpCode("ReferralPurpose", referral.PurposeCode, other)) <> "NOTSTATED" Then
                    ' Any type code other than "EXTERNAL", including an empty one, is filed as
                    ' internal.
                    If referral.TypeCode = "EXTERNAL" Then
                        ExternalReferralList.Add(referral)
                    Else
                        InternalReferralList.Add(referral)
                    End If

                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Converts an income amount to a weekly figure from its frequency code. Example: 433.33
    ''' MONTHLY / 4.3333 is about 100 a week, and 5200 ANNUALLY / 52 = 100. An unknown or empty code
    ''' returns the amount unchanged.
    ''' </summary>
    Public Function CorrectAmount(IncomeAmount As Double, IncomeFrequencyCode As String)
        Select Case IncomeFrequencyCode
            Case "WEEKLY"
                Return IncomeAmount
            Case "FORTNIGHTLY"
                Return IncomeAmount / 2
            Case "MONTHLY"
                Return IncomeAmount / 4.3333
            Case "ANNUALLY"
                Return IncomeAmount / 52
            Case Else
                CorrectAmount = IncomeAmount
        End Select
    End Function

    ''' <summary>
    ''' A case passes when it has only unidentified clients (count above zero and no linked
    ''' clients), or when at least one linked client matches a non-cancelled client in
    ''' DSSClientList. Example: 2 unidentified with 0 linked passes, while 0 unidentified with 0
    ''' linked fails.
    ''' </summary>
    Function CheckCaseClients(item As tableCase)
        ' A case with unidentified clients and also linked clients falls through to the
        ' linked-client test.
        If item.TotalNumberOfUnidentifiedClients > 0 And item.LinkedClientsId.Count = 0 Then
            Return True
        Else
            For Each client_linked As linkedClient In item.LinkedClientsId
                For Each oneclient In DSSClientList
                    If oneclient.ClientId = client_linked.ID And oneclient.Cancel = False Then
                        Return True
                    End If
                Next
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same rule as CheckCaseClients, applied to a session's clients.
    ''' </summary>
    Function CheckSessionClients(item As tableSession)
        If item.TotalNumberOfUnidentifiedClients > 0 And item.SessionClientsID.Count = 0 Then
            Return True
        Else
            For Each client_linked As linkedClient In item.SessionClientsID
                For Each oneclient In DSSClientList
                    If oneclient.ClientId = client_linked.ID And oneclient.Cancel = False Then
                        Return True
                    End If
                Next
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' True when the assessed client exists in DSSClientList and is not cancelled.
    ''' </summary>
    Function CheckAssessmentClient(item As tableScore)

        For Each oneclient In DSSClientList
            If item.ClientId = oneclient.ClientId And oneclient.Cancel = False Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Matches the assessment's session ID against GetSessionID, not SessionId, and ignores
    ''' cancelled sessions.
    ''' </summary>
    Function CheckAssessmentSession(item As tableScore)

        For Each onesession In DSSSessionList
            If item.SessionId = onesession.GetSessionID And onesession.Cancel = False Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Matches the assessment's case ID against GetCaseID and ignores cancelled cases.
    ''' </summary>
    Function CheckAssessmentCase(item As tableScore)

        For Each onecase In DSSCaseList
            If item.CaseId = onecase.GetCaseID And onecase.Cancel = False Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' A session's case may match on either the stored CaseId or GetCaseID. A cancelled case is
    ''' still accepted when its ParentCaseId is non-zero.
    ''' </summary>
    Function CheckSessionCases(item As tableSession)

        For Each onecase In DSSCaseList
            If (item.CaseId = onecase.CaseId Or item.CaseId = onecase.GetCaseID) And (onecase.Cancel = False Or onecase.ParentCaseId <> 0) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Builds a five-character upper-case key: letters 2, 3 and 5 of the surname, then letters 2
    ''' and 3 of the first name. Hyphens, apostrophes, backticks, underscores, double quotes and
    ''' exclamation marks are removed first. A missing position is filled with "2". Example:
    ''' Smith/John gives "MIHOH", and Li/Jo gives "I22O2".
    ''' </summary>
    Function getOASISName(First As String, Last As String)
        Dim strOASIS As String = ""

        First = First.Replace("-", "")
        First = First.Replace("'", "")
        First = First.Replace("’", "")
        First = First.Replace("`", "")
        First = First.Replace("_", "")
        First = First.Replace("""", "")
        First = First.Replace("!", "")

        Last = Last.Replace("-", "")
        Last = Last.Replace("'", "")
        Last = Last.Replace("’", "")
        Last = Last.Replace("`", "")
        Last = Last.Replace("_", "")
        Last = Last.Replace("""", "")
        Last = Last.Replace("!", "")

        ' Each branch adds exactly three characters for the surname, so the first-name part always
        ' starts at position 4.
        If (Last.Length >= 2) Then
            strOASIS = strOASIS & Mid(Last, 2, 1)
            If (Last.Length >= 3) Then
                strOASIS = strOASIS & Mid(Last, 3, 1)
                If (Last.Length >= 5) Then
                    strOASIS = strOASIS & Mid(Last, 5, 1)
                Else
                    strOASIS = strOASIS & "2"
                End If


            Else
                strOASIS = strOASIS & "22"
            End If
        Else
            strOASIS = strOASIS & "222"
        End If

        If (First.Length >= 2) Then
            strOASIS = strOASIS & Mid(First, 2, 1)
            If (First.Length >= 3) Then
                strOASIS = strOASIS & Mid(First, 3, 1)
            Else
                strOASIS = strOASIS & "2"
            End If
        Else
            strOASIS = strOASIS & "22"
        End If

        Return UCase(strOASIS)

    End Function

    ''' <summary>
    ''' Looks up nData in the block of gConversionFile that starts at the line containing ItemName +
    ''' ",". It returns the first comma-separated field of the first line in that block containing
    ''' nData. If nData is not found there, it returns a run of "9"s as long as the first field of
    ''' the line after the header. It returns "" and shows an error message when ItemName is absent.
    ''' </summary>
    Function LookupOASISCode(ItemName As String, nData As String)
        Dim nResult As String = ""
        Dim n As Integer
        n = gConversionFile.IndexOf(ItemName + ",")
        If (n >= 0) Then

            Dim m As Integer
            Dim i As Integer
            Dim p As Integer
            Dim DropTextLength As Integer
            Dim strList As String

            ' IndexOf is zero-based and Mid is one-based, so adding 3 skips the two CR/LF
            ' characters and gives the one-based start of the next line.
            m = gConversionFile.IndexOf(vbCrLf, n + 1) + 3 'nStart of the selection values.
            ' Adding 1 turns the zero-based comma index into its one-based position, so i - m is
            ' the length of the field before the comma.
            i = gConversionFile.IndexOf(",", m) + 1 'nEnd of the selection values.
            DropTextLength = i - m
            strList = Trim(Mid(gConversionFile, m, DropTextLength)) 'Pull these values out. These will be the contents of the colummns for the selection list (Caption;#;;).  

            ' A ",," after the header marks the end of this item's block. Without one, the search
            ' runs to the end of the file.
            p = gConversionFile.IndexOf(",,", n + 1)
            If (p = -1) Then
                p = gConversionFile.Length - 1
            End If

            ' nData is matched as a substring, so the first line in the block containing that text
            ' wins, even when the text is only part of a longer value.
            n = gConversionFile.IndexOf(nData, n)
            If n < p And n >= 0 Then
                n = gConversionFile.LastIndexOf(vbCrLf, n)
                ' Steps back to the start of the matched line and takes the text from just after
                ' the CR/LF up to, but not including, the line's first comma.
                nResult = Trim(Mid(gConversionFile, n + 3, gConversionFile.IndexOf(",", n) - n - 2))
            End If


            If nResult.Length = 0 Then
                ' Example: if the first field of the line after the header is "01", an unmatched
                ' value becomes "99".
                For m = 0 To strList.Length - 1
                    nResult = nResult & "9"
                Next
            End If
        End If


        ' Also shows the message when the item is found but its first field is empty, because the
        ' "9" fill then has zero length.
        If (nResult.Length = 0) Then
            MsgBox("ERROR OASIS 001")
        End If

        Return nResult
    End Function

    ''' <summary>
    ''' Clears and refills OASISServiceList in a fixed order, so repeated calls do not duplicate
    ''' entries. Programme holds a "|"-separated set of programme names, and Cost is set only on the
    ''' expenditure and assistance entries.
    ''' </summary>
    Sub CreateOASIServiceList()
        OASISServiceList.Clear()
        Dim oneService As OASISService

        oneService = New OASISService
        oneService.Name = "Counselling (A01.2.08)"
        oneService.Programme = "CP Support Services|OASIS|DFV|Individuals|Families"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Respite Care"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Domestic Assistance"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Social Support"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Nursing Care Received at Home"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Nursing Care Received at Centre"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Allied Health Care Received at Home"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Allied Health Care Received at Centre"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Personal Care"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Centre-Based Respite Care"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Meals Received at Home (Number of Meals)"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Meals Received at Centre (Number of Meals)"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Other Food Services"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Assessment"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Case Management (A01.2.02)"
        oneService.Programme = "CP Support Services|OASIS|Older People|Individuals|Families|Young People"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Client Care Coordination"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Home Maintenance"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Home Modification (Total Cost)"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Provision of Goods and Equipment"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Formal Linen Service (Number of Deliveries)"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Transport (Number of One-way Trips)"
        oneService.Programme = "OASIS"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Information, advice, individual advocacy, engagement and/or referral (A01.1.06)"
        oneService.Programme = "CP Support Services|OASIS|DFV|Community|Older People|Individuals|Families|Young People"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Development of family/household management skills (A02.5.02)"
        oneService.Programme = "Families"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Brokerage expenditure (IS151)"
        oneService.Programme = "Older People|Families|Young People"
        ' Cost is set to True here, unlike the entries above; the Financial and material
        ' assistance entry below is the only other one that sets it.
        oneService.Cost = True
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Community Education (A07.2.01)"
        oneService.Programme = "DFV|Community|Older People|Individuals"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Social and personal development (A01.3.01)"
        oneService.Programme = "Individuals"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Community/community centre-based development, coordination and support (A07.2.02)"
        oneService.Programme = "Community|Families|Young People"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Financial and material assistance (DOC4.2.01)"
        oneService.Programme = "Individuals"
        oneService.Cost = True
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Volunteer resource development and placement (A07.1.04H)"
        oneService.Programme = "Individuals"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Personal support facilities and/or supervision (A01.3.04)"
        oneService.Programme = "Individuals"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Integrated service system development (A07.1.02)"
        oneService.Programme = "DFV|Families"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Out of home care placement and post-placement supervision (A02.4.02)"
        oneService.Programme = "CP Support Services"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Volunteer resource development and/or placement (A07.1.04)"
        oneService.Programme = "CP Support Services|Individuals|Families"
        OASISServiceList.Add(oneService)


        oneService = New OASISService
        oneService.Name = "Placement Agreement (IS209)"
        oneService.Programme = "CP Placements"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Education Support Plan (IS210)"
        oneService.Programme = "CP Placements"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Cultural Support Plan (IS211)"
        oneService.Programme = "CP Placements"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Therapeutic or behaviour support from EIS (IS212)"
        oneService.Programme = "CP Placements"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Transition from Care Plan (IS213)"
        oneService.Programme = "CP Placements"
        OASISServiceList.Add(oneService)

        oneService = New OASISService
        oneService.Name = "Unplanned moves from placements (IS216)"
        oneService.Programme = "CP Placements"
        OASISServiceList.Add(oneService)
    End Sub
End Module

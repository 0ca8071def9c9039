Imports Ionic.Zip
Imports PrinoZa.frmDateForm
Imports System.Windows.Forms.Calendar

Partial Module mdlAutoReport

    ''' <summary>
    ''' Adds a zero-count entry named Value to the node's list without touching any client figures.
    ''' Status and MYCHECK stay 0, so the outer guard always passes and each new entry starts with
    ''' Age 0.
    ''' </summary>
    Public Sub AddItem(ByRef nItem As ReportNode, ByVal Value As String)
        Dim Status As Integer = 0   'ok
        Dim MYCHECK As Integer = 0
        If Status = 0 Then
            ' And binds tighter than Or, so this reads as (boolean and Value is "1.00") or any
            ' non-boolean type. A boolean node only records its checked value: "0.00" adds
            ' nothing, while "1.00" adds an entry.
            If nItem.Type = "boolean" And Value = "1.00" Or nItem.Type <> "boolean" Then
                Dim nNewItem As New ReportItem
                nNewItem.Name = Value
                nNewItem.Age = MYCHECK
                nNewItem.Count = 0
                nItem.nList.Add(nNewItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tallies one answer into the node. Matching entries have their count raised by Multiply and
    ''' the client recorded, decimal types also feed the node's running total, minimum and maximum,
    ''' and an unmatched answer becomes a new entry. nItem is ByRef because ReportNode is a
    ''' structure, so the node-level AddValue, AddCount and AddClient calls must act on the caller's
    ''' variable and not on a copy. The function returns the age when a date-of-birth answer falls
    ''' into an existing age entry, and 0 otherwise.
    ''' </summary>
    Public Function AddValue(ByRef nItem As ReportNode, ByVal Value As String, ByVal NewClient As Integer, ByVal ClientID As Long, Optional Multiply As Integer = 1)
        Dim Found As Boolean = False
        Dim Age As Integer = 0
        'first look for existing value
        If (nItem.Type = "dob") And (Len(Value) > 0) Then
            Dim Now1 As Date = Date.Now
            Dim Xdob As Date
            Xdob = ReturnDateTime(Value)
            ' DateDiff by year counts calendar-year boundaries, so the next line takes one off
            ' when this year's birthday is still ahead. For someone born in September with the
            ' report run in March 24 calendar years later, DateDiff gives 24 and Age ends as 23.
            Age = DateDiff(DateInterval.Year, Xdob, Now1)
            If Now1 < Xdob.AddYears(Age) Then Age -= 1

        End If
        ' Name matching ignores case through UCase and has no early exit, so every entry whose
        ' name matches is counted. Found only decides whether a new entry is added below.
        For Y = 0 To nItem.nList.Count - 1
            ' For date-of-birth nodes, an entry with the same age takes the answer and the
            ' function returns at once: that count goes up, but no client is recorded and no new
            ' entry is made. An empty Value leaves Age at 0, so it joins an age-0 entry if one
            ' exists.
            If (nItem.Type = "dob") And Age = nItem.nList(Y).Age Then
                nItem.nList(Y).AddCount(Multiply)
                Return Age
            End If
            If UCase(nItem.nList(Y).Name) = UCase(Value) Then
                Found = True
                nItem.nList(Y).AddCount(Multiply)
                nItem.nList(Y).AddClient(ClientID, NewClient)
            End If
        Next
        ' Decimal answers are added into the node itself even when Value is empty or not numeric,
        ' because Val then gives 0 and both the value and the count are still taken.
        If nItem.Type = "decimal" Then
            nItem.AddValue(Val(Value))
            nItem.AddCount(Multiply)
        End If
        ' The decimal2 variant skips zero values, so blanks and zeros neither pull the minimum
        ' down nor raise the count. It also records the client on the node.
        If nItem.Type = "decimal2" Then
            Dim V As Double = Val(Value)
            If V <> 0 Then
                nItem.AddValue(V)
                nItem.AddCount(Multiply)
                nItem.AddClient(ClientID, NewClient)

            End If
        End If

        ' Uses the same boolean filter as AddItem. The new entry starts with Count equal to
        ' Multiply and with this answer's client already recorded.
        If Not Found AndAlso (nItem.Type = "boolean" And Value = "1.00" Or nItem.Type <> "boolean") Then
            Dim nNewItem As New ReportItem
            nNewItem.Name = Value
            nNewItem.Age = Age
            nNewItem.Count = 1 * Multiply
            nNewItem.AddClient(ClientID, NewClient)
            nItem.nList.Add(nNewItem)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Linear scan of DSSClientList by client id that returns True on the first match.
    ''' </summary>
    Function InClientList(ByVal ID As Long)
        For X = 0 To DSSClientList.Count - 1
            If DSSClientList(X).ClientId = ID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when any linked client in nlist carries this ID.
    ''' </summary>
    Function InLinkList(ByVal nlist As List(Of linkedClient), ByVal ID As Long)
        For X = 0 To nlist.Count - 1
            If nlist(X).ID = ID Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Only reports whether the case is known; the overload below also links a client to it.
    ''' </summary>
    Function InCaseList(ByVal CaseID As Long)
        For X = 0 To DSSCaseList.Count - 1
            If DSSCaseList(X).CaseId = CaseID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True whenever the case exists, whether or not the client gets linked. A client is
    ''' linked only if it is not already in the case's list, is not id 1, and TestClientCount allows
    ''' another client for that case. A linked client is also added to DSSClientListID, which
    ''' ClientInCaseList reads.
    ''' </summary>
    Function InCaseList(ByVal CaseID As Long, ByVal ClientID As Long, ByVal ParticipationTypeCode As String)

        For X = 0 To DSSCaseList.Count - 1
            If DSSCaseList(X).CaseId = CaseID Then
                If InLinkList(DSSCaseList(X).LinkedClientsId, ClientID) = False And ClientID <> 1 Then
                    If TestClientCount(DSSCaseList(X).LinkedClientsId.Count, DSSCaseList(X).IDCode) = True Then
                        Dim nlink As New linkedClient
                        nlink.ID = ClientID
                        nlink.ParticipationTypeCode = ParticipationTypeCode
                        DSSClientListID.Add(ClientID)
                        DSSCaseList(X).LinkedClientsId.Add(nlink)
                    End If
                End If
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Checks that an outlet activity exists for this DSS outlet and normalises both ByRef
    ''' arguments. OutletActivityId becomes the organisation's id for the same activity name, and
    ''' ServiceID is replaced by a fallback when the activity doesn't offer it. Returns False when
    ''' the id has no activity name, when no organisation record for the outlet carries that name,
    ''' or when the name is missing from OutletActivityList.
    ''' </summary>
    Function CheckValidOutletActivity(ByRef OutletActivityId As Long, ByVal DSSOutletName As String, ByRef ServiceID As Long)

        ' This is the fallback service id used at the end: 2 for the five ids listed and 1 for all
        ' others. It is chosen from the id as passed in, before that id is replaced below.
        Dim Redirect As Integer = 1
        If OutletActivityId = 50324 Or OutletActivityId = 50323 _
            Or OutletActivityId = 50325 Or OutletActivityId = 50327 _
            Or OutletActivityId = 50326 Then
            Redirect = 2
        End If

        ' This runs before the service check, so the check below sees 15 and not 101.
        If OutletActivityId = 7 And ServiceID = 101 Then
            ServiceID = 15 'conversion from legal information to
        End If

        Dim OutletName As String = ""
        ' There is no Exit, so if several records share the id the last one's name is used. An
        ' empty name means the id is unknown, and the function returns False.
        For Each nRecord In OutletActivityList
            If nRecord.ID = OutletActivityId Then
                OutletName = nRecord.ActivityName
            End If
        Next

        If OutletName.Length = 0 Then Return False

        Dim Found As Boolean = False
        Dim FoundActivityDSSName As Boolean = False

        ' The "Financial Crisis and Material Aid - Emergency Relief" activity also accepts an
        ' organisation record named "Emergency Relief - Service Continuity". When several records
        ' match for the same outlet, the last one's id is the one written back.
        For Each nRecord In OutletActivityOrgList
            If nRecord.ActivityName = OutletName _
                Or (OutletName = "Financial Crisis and Material Aid - Emergency Relief" _
                    And nRecord.ActivityName = "Emergency Relief - Service Continuity") Then
                If nRecord.OutletName = DSSOutletName Then
                    OutletActivityId = nRecord.ID
                    FoundActivityDSSName = True
                End If
            End If
        Next

        If FoundActivityDSSName = True Then

            ' Only the first activity with this name is checked. Its service list decides whether
            ' ServiceID keeps its value or falls back to Redirect, and True is returned either
            ' way.
            For Each nRecord In OutletActivityList
                If nRecord.ActivityName = OutletName Then
                    For Each nService In nRecord.ServiceList

                        If nService.ID = ServiceID Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Found = False Then
                        ServiceID = Redirect
                    End If
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Both outputs are cleared first, so the caller gets empty strings when nothing matches. The
    ''' scan stops at the first service match; if the activity is found but lacks the service,
    ''' ActivityName is set and ServiceName stays empty.
    ''' </summary>
    Sub LookUpOutletActivityService(ByVal OutletActivityId As Long, ByVal OutletServiceId As Long, ByRef ActivityName As String, ByRef ServiceName As String)
        ActivityName = ""
        ServiceName = ""
        For Each nRecord In OutletActivityList
            If nRecord.ID = OutletActivityId Then
                ActivityName = nRecord.ActivityName
                For Each nService In nRecord.ServiceList
                    If OutletServiceId = nService.ID Then
                        ServiceName = nService.Name
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the activity name of the organisation record with this id at this DSS outlet, or an
    ''' empty string when there is none.
    ''' </summary>
    Function LookUpOrgOutletActivity(ByVal OutletActivityId As Long, ByVal DSSOutletName As String)
        For Each nrecord In OutletActivityOrgList
            If nrecord.ID = OutletActivityId And nrecord.OutletName = DSSOutletName Then
                Return nrecord.ActivityName
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Does the reverse of LookUpOrgOutletActivity, mapping name and outlet to an id, and returns 0
    ''' when there is no match.
    ''' </summary>
    Function LookUpOrgOutletActivityID(ByVal OutletActivity As String, ByVal DSSOutletName As String)
        For Each nrecord In OutletActivityOrgList
            If nrecord.ActivityName = OutletActivity And nrecord.OutletName = DSSOutletName Then
                Return nrecord.ID
            End If
        Next
        Return 0

    End Function
    ''' <summary>
    ''' Two-step lookup. The organisation id and outlet give an activity name, with the last match
    ''' winning. That name is then looked up in OutletActivityList to find the service's name, and
    ''' an empty string comes back if either step fails.
    ''' </summary>
    Function LookUpOrgService(ByVal OuletActivityId As Long, ByVal ServiceTypeId As Long, ByVal DSSOutletName As String)
        Dim OutletActivityName As String = ""
        For Each nrecord In OutletActivityOrgList
            If nrecord.ID = OuletActivityId And nrecord.OutletName = DSSOutletName Then
                OutletActivityName = nrecord.ActivityName
            End If
        Next
        If OutletActivityName <> "" Then
            For Each nrecord In OutletActivityList
                If nrecord.ActivityName = OutletActivityName Then
                    For X = 0 To nrecord.ServiceList.Count - 1
                        If nrecord.ServiceList(X).ID = ServiceTypeId Then
                            Return nrecord.ServiceList(X).Name
                        End If
                    Next
                End If
            Next
        End If
        Return ""

    End Function
    ''' <summary>
    ''' Reads the DSS outlet name of the office named gOutletFilterName. With no match or an empty
    ''' value, it falls back to the first non-empty DSS outlet name of any outlet, and returns an
    ''' empty string if there is none.
    ''' </summary>
    Function GetDSSOutletName(ByVal gOutletFilterName) As String

        Dim DSSOutletName As String = ""
        SelQuery("SELECT * FROM toutlet WHERE name='" + InputEncrypt(gOutletFilterName, 2, False) + "'", 0, 0, True)
        ' There is no Exit here, so if several outlets share the name the last row's value is
        ' kept.
        While slsGetRow(0)
            DSSOutletName = InputGet("dss_outlet_name", 2, False, 0)
        End While
        InputCloseSelect(0)
        If DSSOutletName.Length > 0 Then
            Return DSSOutletName
        Else
            SelQuery("SELECT * FROM toutlet", 0, 0, True)
            While slsGetRow(0)
                DSSOutletName = InputGet("dss_outlet_name", 2, False, 0)
                If DSSOutletName.Length > 0 Then
                    Exit While
                End If
            End While
            InputCloseSelect(0)
            Return DSSOutletName
        End If
    End Function

    ''' <summary>
    ''' Only the first case with this id is changed, and its outlet activity is always overwritten.
    ''' The parenting agreement fields are set only when outcome, date and practitioner answer are
    ''' all non-empty, and the certificate fields only when both code and date are given. The Is
    ''' flags mark which groups were filled.
    ''' </summary>
    Sub UpdateCaseFamilyDispute(ByVal CaseID As Long, ByVal OutletActivity As Long, ByVal ParentingAgreementOutcome As String, ByVal DateOfParentingAgreementOutcome As String,
                  ByVal LegalPractitioner As String, ByVal Section60I As String, ByVal Section60IDateIssued As String)  'Family Dispute concerning children (column S)
        'section 60I Certificate Type Code (column AO)
        'Section 60I Date Issued  (column AP)
        For X = 0 To DSSCaseList.Count - 1
            If DSSCaseList(X).CaseId = CaseID Then
                DSSCaseList(X).OutletActivityId = OutletActivity
                If ParentingAgreementOutcome.Length > 0 And DateOfParentingAgreementOutcome.Length > 0 And LegalPractitioner.Length > 0 Then
                    DSSCaseList(X).ParentingAgreementOutcomeCode = ParentingAgreementOutcome
                    DSSCaseList(X).DateOfParentingAgreement = DateOfParentingAgreementOutcome
                    DSSCaseList(X).DidLegalPractitionerAssistWithFormalisingAgreement = LegalPractitioner
                    DSSCaseList(X).IsParentingAgreementOutcome = True

                End If
                If Section60I.Length > 0 And Section60IDateIssued.Length > 0 Then
                    DSSCaseList(X).Section60ICertificateTypeCode = Section60I
                    DSSCaseList(X).Section60IDateIssued = Section60IDateIssued
                    DSSCaseList(X).IsSection60I = True
                End If

                Exit For

            End If
        Next
    End Sub

    ''' <summary>
    ''' On a match, tcase is set to that case and True is returned; otherwise tcase is left as the
    ''' caller passed it.
    ''' </summary>
    Function FoundCaseID(ByVal CaseID As Long, ByRef tcase As tableCase)

        For Each n In DSSCaseList
            If n.CaseId = CaseID Then
                tcase = n
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Keeps only the text before the first space, so a value with a time part such as
    ''' "&lt;date&gt; 10:30:00" becomes just the date, and text without a space is returned as is.
    ''' Mid takes X characters, which is exactly the part before the space at index X.
    ''' </summary>
    Function ClampDate(ByVal nDate As String)

        Dim X As Integer = nDate.IndexOf(" ")
        If X >= 0 Then
            nDate = Mid(nDate, 1, X)
        End If
        Return nDate

    End Function

    ''' <summary>
    ''' True when a session for this case already exists on this date. The date is compared as
    ''' given, so it needs the same form as SessionDate.
    ''' </summary>
    Function FindCaseIDInSessionList(ByVal CaseID As Long, ByVal nDate As String)
        For Each n In DSSSessionList
            If n.CaseId = CaseID And n.SessionDate = nDate Then
                Return True
            End If
        Next
        Return False
    End Function

    Function FindIDInSessionList(ByVal SessionID As Long)
        For Each n In DSSSessionList
            If n.SessionId = SessionID Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Looks in DSSClientListID, which InCaseList fills as clients are linked to cases.
    ''' </summary>
    Function ClientInCaseList(ByVal ID As Long)
        For Each item In DSSClientListID
            If item = ID Then
                Return True
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Sets PrevDate and NextDate to the reporting year that runs from 1 July. From August to
    ''' December it runs from this July to next July, and from January to June from last July to
    ''' this July. In July it is still the year that just ended, and since today is then past 1
    ''' July, the check below moves NextDate to now.
    ''' </summary>
    Sub SetDateLimits()
        If Date.Now.Month = 7 Then
            PrevDate = New Date(Date.Now.Year - 1, 7, 1)
            NextDate = New Date(Date.Now.Year, 7, 1)
        ElseIf Date.Now.Month >= 8 And Date.Now.Month <= 12 Then
            PrevDate = New Date(Date.Now.Year, 7, 1)
            NextDate = New Date(Date.Now.Year + 1, 7, 1)

        Else
            PrevDate = New Date(Date.Now.Year - 1, 7, 1)
            NextDate = New Date(Date.Now.Year, 7, 1)
        End If
        ' DateDiff counts day boundaries, so on 1 July itself the result is 0 and NextDate stays
        ' at midnight that day.
        If DateDiff(DateInterval.Day, NextDate, Date.Now) > 0 Then
            NextDate = Date.Now
        End If
    End Sub
    ''' <summary>
    ''' Clamps a date into the range set by SetDateLimits, which must run first. Earlier dates
    ''' become PrevDate and later ones NextDate, both formatted as yyyy-MM-dd, while a date in range
    ''' comes back as the original string. Date.Parse throws on text it can't read.
    ''' </summary>
    Function ValidateDateFamily(ByVal nDate As String)
        Dim vDate As Date = Date.Parse(nDate)
        If DateDiff(DateInterval.Day, vDate, PrevDate) > 0 Then
            Return Format(PrevDate, "yyyy-MM-dd")
        ElseIf DateDiff(DateInterval.Day, vDate, NextDate) < 0 Then
            Return Format(NextDate, "yyyy-MM-dd")
        Else
            Return nDate
        End If
    End Function
    ''' <summary>
    ''' Decides whether a case with ClientCount linked clients may take one more. A case with no
    ''' clients always may, and so does any case under the "Default" setting. The two single-client
    ''' settings refuse once one client is linked, the ER one only for cases whose IDCode is that
    ''' one form code.
    ''' </summary>
    Function TestClientCount(ByVal ClientCount As Long, ByVal IDCode As String)
        If ClientCount = 0 Then Return True
        If gClientCountSetting = "Default" Then Return True
        If gClientCountSetting = "Only 1 Client For Each ER Case" And IDCode = "cid_c4f8151a57020" _
            And ClientCount >= 1 Then
            Return False
        End If

        If gClientCountSetting = "Only 1 Client For Each DSS Case" And ClientCount >= 1 Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Links form records to a service given to the same client on the same day. It gathers rows
    ''' from the two forms and service rows from tgservice within the report dates. For each form
    ''' row, it uses the first service row with the same client, calendar day and outlet activity:
    ''' if that service's own form table has a row whose case_id equals the service id, the service
    ''' id and that row's session id are written back. Afterwards, the first form's rows still
    ''' without case and session get their group id as case and fresh sequential session ids.
    ''' </summary>
    Sub UpdateScoreReferralOnSameDay()

        Dim List As New List(Of DSSCaseServiceRecord)
        ' Rows are taken when group_id equals case_id or, for this form only, when both case and
        ' session are still empty.
        SelQuery("SELECT * FROM cid_c55b06c5c83e6 WHERE dss_outlet_activity!='0' AND (group_id=case_id OR (case_id IS NULL AND session_id IS NULL))  AND (date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "')", 0, 0, True)
        While slsGetRow(0)
            Dim N1 As New DSSCaseServiceRecord
            N1.form_idcode = "cid_c55b06c5c83e6"
            N1.Outlet_activity_ID = InputGet("dss_outlet_activity", 0, False, 0)
            N1.CaseID = InputGet("case_id", 0, False, 0)
            N1.SessionID = InputGet("session_id", 0, False, 0)

            N1.ID = InputGet("id", 0, False, 0)
            N1.ClientID = InputGet("client_id", 0, False, 0)
            N1.nDate = ReturnDateTime(InputGet("date", 0, False, 0))
            List.Add(N1)
        End While
        SelQuery("SELECT * FROM cid_fef0c13e05568 WHERE dss_outlet_activity!='0' AND group_id=case_id AND (date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "')", 0, 0, True)
        While slsGetRow(0)
            Dim N1 As New DSSCaseServiceRecord
            N1.form_idcode = "cid_fef0c13e05568"
            N1.Outlet_activity_ID = InputGet("dss_outlet_activity", 0, False, 0)
            N1.CaseID = InputGet("case_id", 0, False, 0)
            N1.SessionID = InputGet("session_id", 0, False, 0)
            N1.ID = InputGet("id", 0, False, 0)
            N1.ClientID = InputGet("client_id", 0, False, 0)

            N1.nDate = ReturnDateTime(InputGet("date", 0, False, 0))
            List.Add(N1)
        End While
            SelQuery("SELECT * FROM tgservice WHERE dss_outlet_activity!='0' AND (date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "')", 0, 0, True)
            While slsGetRow(0)
                Dim X As New DSSCaseServiceRecord
                X.form_idcode = InputGet("form_idcode", 2, False, 0)
                If X.form_idcode <> "cid_fef0c13e05568" And X.form_idcode <> "cid_fef0c13e05568" Then

                    ' service_record marks the rows that can be matched against. The form rows
                    ' gathered above keep it False and are the ones being linked.
                    X.service_record = True
                    X.Outlet_activity_ID = Val(InputGet("dss_outlet_activity", 0, False, 0))
                    X.ID = InputGet("id", 0, False, 0)
                    X.ClientID = Val(InputGet("client_id", 0, False, 0))
                    X.nDate = ReturnDateTime(InputGet("date", 0, False, 0))
                    List.Add(X)
                End If

            End While

            Dim S2 As String = ""
        For Each Item In List
            If Item.service_record = False Then
                If Item.form_idcode = "cid_c55b06c5c83e6" Or Item.form_idcode = "cid_fef0c13e05568" Then
                    For Each n2 In List

                        If n2.ClientID = Item.ClientID Then
                            If n2.service_record = True Then
                                If n2.form_idcode <> "cid_c55b06c5c83e6" And n2.form_idcode <> "cid_fef0c13e05568" Then
                                    ' Compares day, month and year separately, so the time part of
                                    ' either date doesn't matter.
                                    If n2.nDate.Day = Item.nDate.Day And n2.nDate.Month = Item.nDate.Month And n2.nDate.Year = Item.nDate.Year Then
                                        If n2.Outlet_activity_ID = Item.Outlet_activity_ID Then

                                            Dim Found1 As Boolean = False
                                            ' Looks for the row in the service's own form table
                                            ' whose case_id equals the service record id, to copy
                                            ' its session id.
                                            SelQuery("SELECT case_id,session_id FROM " & n2.form_idcode & " WHERE case_id='" & n2.ID & "'", 0, 0, True)
                                            If slsGetRow(0) Then
                                                S2 = InputGet("session_id", 0, False, 0)
                                                Found1 = True
                                            End If
                                            InputCloseSelect(0)
                                            ' With no such row, this form record is given up: Exit
                                            ' For leaves the search and the record stays
                                            ' unchanged.
                                            If Found1 = False Then Exit For
                                            ExeQuery("UPDATE " & Item.form_idcode & " SET case_id='" & n2.ID & "', session_id='" & S2 & "' WHERE id='" & Item.ID & "'", 0)
                                            ' Jumps past the rest of the search, so each form
                                            ' record is updated at most once.
                                            GoTo NextRecord
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
NextRecord:
        Next
        List.Clear()
        SelQuery("SELECT id,group_id FROM cid_c55b06c5c83e6 WHERE session_id IS NULL AND case_id IS NULL AND dss_outlet_activity!='0' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)
        While slsGetRow(0)
            Dim N1 As New DSSCaseServiceRecord
            N1.ID = InputGet("id", 0, False, 0)
            N1.CaseID = InputGet("group_id", 0, False, 0)
            List.Add(N1)
        End While
        ' Session ids are handed out from GetNewSessionID upward, one per record, in the order the
        ' rows were read.
        Dim SID As Long = GetNewSessionID()
        For Each n3 In List
            ExeQuery("UPDATE cid_c55b06c5c83e6 SET case_id='" + n3.CaseID + "', session_id='" + JStrL(SID) + "' WHERE id='" + n3.ID + "'", 0)
            SID += 1
        Next
    End Sub
End Module

' Builds the in-memory report data for one reporting period by filling the module's DSS client,
' case, session, client-assessment, session-assessment and referral lists from the database. Cases
' come first. They are made from tgservice rows matched to clients in three query shapes, and then
' from case ids seen in form tables. Clients are loaded only if a built case refers to them, and
' case links to clients that were not loaded are then dropped. Sessions come from the ordinary
' form tables and from three dedicated cid tables that also yield family-dispute data, referrals
' and scores; every one of them needs its case already in DSSCaseList. At the end, cancelled cases
' without sessions are removed, client scores are re-pointed to matching sessions, and with
' gDuplicateClientScore set a session's client score is copied to its other CLIENT-role
' participants.
Partial Module mdlAutoReport


    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads module globals for the organisation
    ''' address, outlet filter, activity filters, report dates and the gNoGroupsER and
    ''' gDuplicateClientScore switches. Its results are the DSS lists and DSSClientListID; it also
    ''' rewrites gOutletFilter and clears gFilterSQL. The stages below must keep their order because
    ''' each one looks up what earlier stages stored.
    ''' </summary>
    Sub GetDSSDataFromDatabase()

        ' Called before the Try block, so an exception raised inside UpdateScoreReferralOnSameDay
        ' is not caught by the handler at the end of this method and reaches the caller. It also
        ' runs even when the address check below stops the extraction.
        UpdateScoreReferralOnSameDay()

        ' rvCount is reused. The case stages increment it per accepted row, the link-pruning loop
        ' uses it as a descending index, and the emergency-relief step stores the last DSSCaseList
        ' index in it.
        Dim rvCount As Long
        Dim rvSQLquery As String

        Dim rvState, rvPostcode, rvSuburb As String
        ' rvCaseID is reused later as the forward index into DSSCaseList in the cancellation and
        ' removal loops. rvSessionID mostly holds a tgservice id or a form row's case_id, and both
        ' are used as case keys.
        Dim rvClientId, rvCaseID, rvSessionID As Long

        Dim rvLinkedClients As String
        Dim rvTempMessage As String

        Dim rvSessionDate As String
        Dim rvDSSOutlet, rvDSSService As Long
        Dim rvDSSActualActivityID As Long
        Dim rvLookUpRecord As Integer

        Try

            rvState = gState
            rvPostcode = gPostcode
            rvSuburb = gSuburb
            ' The address check comes before the Clear calls below. On failure the method shows
            ' the message and returns with the previous run's lists untouched and nothing queried.
            If LookUpAddress(rvState, rvPostcode, rvSuburb) = False Then
                MsgBox("Please correct your Organisations Address")
                Exit Sub
            End If

            ' A filter assembled from no outlet conditions ends up as the literal "AND ()", which
            ' would break every WHERE clause it is appended to. It is replaced with an empty
            ' string, which means no outlet restriction.
            If gOutletFilter = "AND ()" Then gOutletFilter = ""

            rvCount = 0

            ' Must run before the first query, since every date-bounded SELECT below embeds
            ' gReportStartDate and gReportEndDate as quoted text compared with the date columns.
            SetDateLimits()

            rvCaseID = 0
            rvTempMessage = ""

            Dim rvActivityName As String
            rvActivityName = gOutletFilterName

            ' Cleared so that the case queries, which append rvOutletFilter followed by
            ' gFilterSQL, carry only the outlet filter from this run.
            gFilterSQL = ""
            Dim rvOutletFilter As String
            rvOutletFilter = gOutletFilter

            ' Every output list is emptied first, so calling the method again for another period
            ' or filter does not mix in records from an earlier run.
            DSSClientList.Clear()
            DSSCaseList.Clear()
            DSSSessionList.Clear()
            DSSClientAssessmentList.Clear()
            DSSSessionAssessmentList.Clear()
            DSSReferralList.Clear()
            DSSClientListID.Clear()

            ' Service 1 is what CheckValidOutletActivity receives throughout the case stages. From
            ' the form-table session loop onward, each row's own dss_service replaces it.
            rvDSSService = 1

            Dim rvTableListCase As New List(Of String)

            ' Collects the idcode of each tform row whose type equals what InputEncrypt produces
            ' for "2"; each idcode is a table name. This list skips the three cid tables that are
            ' read on their own later, plus tclientdetails and tresources. It keeps duplicates and
            ' later drives the session loop over form tables.
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2) + "'")
            Do While slsGetRow(0)
                Dim rvTableName As String
                rvTableName = InputGet("idcode", 2)
                If rvTableName <> "cid_fef0c13e05568" And rvTableName <> "cid_c55b06c5c83e6" And rvTableName <> "cid_10370a6531f260" And rvTableName <> "tclientdetails" And rvTableName <> "tresources" Then
                    rvTableListCase.Add(rvTableName)
                End If
            Loop

            Dim rvTableListCaseUnique As New List(Of String)

            ' Repeats the same tform scan, this time without duplicates and with only four
            ' exclusions. cid_10370a6531f260 is therefore included here, and its rows also
            ' contribute case ids below.
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2) + "'")
            Do While slsGetRow(0)
                Dim rvTableName As String
                rvTableName = InputGet("idcode", 2)
                If rvTableName <> "cid_fef0c13e05568" And rvTableName <> "cid_c55b06c5c83e6" And rvTableName <> "tclientdetails" And rvTableName <> "tresources" Then
                    If rvTableListCaseUnique.Contains(rvTableName) = False Then
                        rvTableListCaseUnique.Add(rvTableName)
                    End If
                End If
            Loop

            ' Holds distinct case_id values from form rows dated inside the period that have a
            ' positive outlet activity and service. They are later resolved into cases by
            ' tgservice id alone. A case whose tgservice date lies outside the period is therefore
            ' still built when one of its form rows falls inside it.
            Dim rvDSSCaseListOK As New List(Of Long)

            For Each rvTable As String In rvTableListCaseUnique

                Dim rvTempCaseId As Long

                SelQuery("SELECT * FROM " & rvTable & " WHERE dss_outlet_activity>'0' AND dss_service>'0' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'")
                Do While slsGetRow(0)
                    rvTempCaseId = Val(InputGet("case_id", 0))
                    If rvDSSCaseListOK.Contains(rvTempCaseId) = False Then rvDSSCaseListOK.Add(rvTempCaseId)
                Loop

            Next

            rvSQLquery = ""

            ' The three passes share one column list and differ in how a tgservice row is tied to
            ' clients. Pass 0 takes shared sessions (shared_id not '0') and returns one row per
            ' tlink_client member of that group, with cid the member and ctid the session owner.
            ' Pass 1 takes unshared sessions owned through tgservice.client_id. Pass 2 takes
            ' unshared sessions whose group_clients text names the client.
            For rvPass = 0 To 2

                If rvPass = 0 Then

                    rvSQLquery = "SELECT  form_idcode,tlink_client.client_id as cid,tclientdetails.id as ctid,tgservice.description,tgservice.group_name,tgservice.participation_type,"
                    rvSQLquery = rvSQLquery & "f_c4f58ac347409,f_c4f58b67f8629,f_c4f58c79dc989,f_c4f782901bf10,f_c5456d54c35b0,f_fe94518c0a1d9,f_c54567555b640,f_caf751c54a8b6,f_fec55ef6929c7,f_fec55eeba70a8,"
                    rvSQLquery = rvSQLquery & "f_fec55edd7fc97,f_fec55ec5b1b04,f_c4f58e80c8589,f_c4f58edecea89,f_c4f58fb876629,f_c4f590e37f1e9,f_c4f591d3057a9,f_c4f591195a3a9,f_cb03495ac9ecd,f_cd185af47c980,f_cd031c87d1b7a,f_cd031d0e52d6d,f_fed2e0cde115c,"
                    rvSQLquery = rvSQLquery & "f_fe944f46b1af7,f_fe9447149871d,f_fe944d9e6b131,f_fe945056fe432,f_fe94565c0c21b,f_fe94593ae7af4,f_fe9459d65a70f,"
                    rvSQLquery = rvSQLquery & "tgservice.id as csid,dss_outlet_activity,ref_source,reasons_for_assistance,num_u_clients,group_clients"

                    rvSQLquery = rvSQLquery & " FROM tclientdetails,tgservice,tlink_client WHERE tgservice.client_id=tclientdetails.id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') AND (tgservice.shared_id!='0' AND tgservice.shared_id=tlink_client.group_id) " & rvOutletFilter & gFilterSQL
                ElseIf rvPass = 1 Then

                    rvSQLquery = "SELECT  form_idcode,tclientdetails.id as cid,tgservice.description,tgservice.group_name,tgservice.participation_type,"
                    rvSQLquery = rvSQLquery & "f_c4f58ac347409,f_c4f58b67f8629,f_c4f58c79dc989,f_c4f782901bf10,f_c5456d54c35b0,f_fe94518c0a1d9,f_c54567555b640,f_caf751c54a8b6,f_fec55ef6929c7,f_fec55eeba70a8,"
                    rvSQLquery = rvSQLquery & "f_fec55edd7fc97,f_fec55ec5b1b04,f_c4f58e80c8589,f_c4f58edecea89,f_c4f58fb876629,f_c4f590e37f1e9,f_c4f591d3057a9,f_c4f591195a3a9,f_cb03495ac9ecd,f_cd185af47c980,f_cd031c87d1b7a,f_cd031d0e52d6d,f_fed2e0cde115c,"
                    rvSQLquery = rvSQLquery & "f_fe944f46b1af7,f_fe9447149871d,f_fe944d9e6b131,f_fe945056fe432,f_fe94565c0c21b,f_fe94593ae7af4,f_fe9459d65a70f,"
                    rvSQLquery = rvSQLquery & "tgservice.id as csid,dss_outlet_activity,ref_source,reasons_for_assistance,num_u_clients,group_clients"

                    rvSQLquery = rvSQLquery & " FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') AND (tgservice.shared_id='0') " & rvOutletFilter & gFilterSQL

                ElseIf rvPass = 2 Then

                    rvSQLquery = "SELECT  form_idcode,tclientdetails.id as cid,tgservice.description,tgservice.group_name,tgservice.participation_type,"
                    rvSQLquery = rvSQLquery & "f_c4f58ac347409,f_c4f58b67f8629,f_c4f58c79dc989,f_c4f782901bf10,f_c5456d54c35b0,f_fe94518c0a1d9,f_c54567555b640,f_caf751c54a8b6,f_fec55ef6929c7,f_fec55eeba70a8,"
                    rvSQLquery = rvSQLquery & "f_fec55edd7fc97,f_fec55ec5b1b04,f_c4f58e80c8589,f_c4f58edecea89,f_c4f58fb876629,f_c4f590e37f1e9,f_c4f591d3057a9,f_c4f591195a3a9,f_cb03495ac9ecd,f_cd185af47c980,f_cd031c87d1b7a,f_cd031d0e52d6d,f_fed2e0cde115c,"
                    rvSQLquery = rvSQLquery & "f_fe944f46b1af7,f_fe9447149871d,f_fe944d9e6b131,f_fe945056fe432,f_fe94565c0c21b,f_fe94593ae7af4,f_fe9459d65a70f,"
                    rvSQLquery = rvSQLquery & "tgservice.id as csid,dss_outlet_activity,ref_source,reasons_for_assistance,num_u_clients,group_clients"

                    ' The LIKE pattern wraps each client id in brackets, so only whole bracketed
                    ' ids match. For group_clients "[12],[7]", clients 12 and 7 match, but client
                    ' 1 does not, because "[1]" is not a substring.
                    rvSQLquery = rvSQLquery & " FROM tgservice,tclientdetails WHERE tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') AND (tgservice.shared_id='0') " & rvOutletFilter & gFilterSQL

                End If

                ' The main result set is on cursor 0. Lookups inside the loop pass 1 to SelQuery
                ' and read with slsGetRow(1), which leaves this row set to the outer loop.
                SelQuery(rvSQLquery, 0)
                Do While slsGetRow(0)

                    Dim rvClient As String
                    rvClient = InputGet("cid", 0)

                    ' A cid of "GENERIC" is skipped entirely. Any other text goes through Val, so
                    ' a non-numeric cid becomes 0 and "15abc" becomes 15.
                    If rvClient <> "GENERIC" Then

                        rvClientId = Val(rvClient)

                        rvSessionID = Val(InputGet("csid", 0))

                        ' Only the pass 0 query selects ctid (the session owner's id). rvCaseID is
                        ' therefore refreshed in pass 0 alone and keeps its last value during
                        ' passes 1 and 2.
                        If rvPass = 0 Then
                            rvCaseID = Val(InputGet("ctid", 0))
                        End If

                        rvDSSOutlet = Val(InputGet("dss_outlet_activity", 0))

                        Dim rvOK As Boolean
                        rvOK = True

                        ' A positive gFilterActivityID admits only rows with exactly that outlet
                        ' activity; zero or below disables this filter. For example, with a filter
                        ' of 12, a row with activity 15 is rejected before
                        ' CheckValidOutletActivity is asked.
                        If rvDSSOutlet <> gFilterActivityID And gFilterActivityID > 0 Then
                            rvOK = False
                        End If

                        If rvOK = True Then
                            rvOK = CheckValidOutletActivity(rvDSSOutlet, rvActivityName, rvDSSService)
                        End If

                        If rvOK = True Then

                            rvCount = rvCount + 1

                            ' rvTempMessage becomes the participation role written into each
                            ' linked client. It starts as CLIENT and is changed only by the owner
                            ' and Partner checks below.
                            rvTempMessage = "CLIENT"

                            Dim rvParticipationType As String
                            Dim rvLineClientID As String
                            Dim rvSharedServiceID As Long
                            rvParticipationType = "CLIENT"
                            rvLineClientID = ""
                            rvSharedServiceID = 0

                            ' Re-reads the session's own tgservice row on cursor 1 to learn its
                            ' owner, participation type and shared group. If several rows come
                            ' back, the last one wins. If none do, the defaults stay: CLIENT, an
                            ' empty owner and shared id 0.
                            SelQuery("SELECT * FROM tgservice WHERE id='" + JStrL(rvSessionID) + "'", 1)
                            Do While slsGetRow(1)
                                rvParticipationType = "CLIENT"
                                If Val(InputGet("participation_type", 0, False, 1)) = 1 Then
                                    rvParticipationType = "SUPPORT"
                                End If
                                rvLineClientID = InputGet("client_id", 0, False, 1)
                                rvSharedServiceID = Val(InputGet("shared_id", 0, False, 1))
                            Loop

                            ' The session owner takes the session's participation type directly.
                            ' Owner and client are compared as the text InputGet returns for
                            ' client_id and cid.
                            If rvLineClientID = rvClient Then
                                rvTempMessage = rvParticipationType
                            Else

                                ' A member who is not the owner inherits SUPPORT only from a
                                ' shared session (shared id above 1). It also needs the shared
                                ' group to have more than two tlink_client rows and this member's
                                ' link_type to be "Partner". For example, three members with this
                                ' one linked as Partner gives SUPPORT, while two members gives
                                ' CLIENT.
                                If rvParticipationType = "SUPPORT" And rvSharedServiceID > 1 Then

                                    SelQuery("SELECT * FROM tlink_client WHERE group_id='" + JStrL(rvSharedServiceID) + "'", 1)

                                    Dim rvTotalGC As Integer
                                    Dim rvLinkType As String
                                    rvTotalGC = 0
                                    rvLinkType = ""

                                    Do While slsGetRow(1)
                                        rvTotalGC = rvTotalGC + 1
                                        If rvClient = InputGet("client_id", 0, False, 1) Then
                                            rvLinkType = InputGet("link_type", 1, False, 1)
                                        End If
                                    Loop

                                    If rvTotalGC > 2 And rvLinkType = "Partner" Then
                                        rvTempMessage = rvParticipationType
                                    End If

                                End If

                            End If

                            ' A case is built only when InCaseList returns False for this session
                            ' id, client id and role; otherwise the row adds nothing.
                            If InCaseList(rvSessionID, rvClientId, rvTempMessage) = False Then

                                Dim rvTableCaseNew As New tableCase
                                Dim rvClientLink As New linkedClient

                                ' The tgservice id is used as the case id, so each session row
                                ' becomes its own case. The same id is what form rows carry in
                                ' case_id and what FoundCaseID is later asked for.
                                rvTableCaseNew.CaseId = rvSessionID
                                rvTableCaseNew.IDCode = InputGet("form_idcode", 2)
                                rvTableCaseNew.OutletActivityId = rvDSSOutlet
                                rvTableCaseNew.ReferralSourceCode = InputGet("ref_source")
                                rvTableCaseNew.ReasonsForAssistance = PatchEDUCEMPL(InputGet("reasons_for_assistance"))
                                rvLinkedClients = InputGet("group_clients")
                                rvTableCaseNew.Description = InputGet("description", 1)
                                rvTableCaseNew.GroupDescription = InputGet("group_name", 1)

                                ' Client id 1 is the id the code marks as a general record
                                ' (IsGeneralRecord is set for it below). Only such a case takes
                                ' num_u_clients; every individual client case gets 0 unidentified
                                ' clients.
                                If rvClientId = 1 Then
                                    rvTableCaseNew.TotalNumberOfUnidentifiedClients = Val(InputGet("num_u_clients", 0))
                                Else
                                    rvTableCaseNew.TotalNumberOfUnidentifiedClients = 0
                                End If

                                rvTableCaseNew.LinkedClientsId = New List(Of linkedClient)

                                If rvClientId <> 1 Then

                                    ' TestClientCount is given the current link count, always 0
                                    ' here because the list was just created, together with the
                                    ' form code. When it returns False, the case is still added
                                    ' but has no linked client.
                                    If TestClientCount(rvTableCaseNew.LinkedClientsId.Count, rvTableCaseNew.IDCode) = True Then
                                        rvClientLink.ID = rvClientId
                                        DSSClientListID.Add(rvClientId)
                                        rvClientLink.ParticipationTypeCode = rvTempMessage
                                        rvTableCaseNew.LinkedClientsId.Add(rvClientLink)
                                    End If

                                ElseIf rvClientId = 1 And rvLinkedClients.Length > 0 Then
                                    ' For a general record, the members come from group_clients.
                                    ' "[12],[7],[12]" becomes "12,7,12", is split on commas, and
                                    ' yields links 12 and 7, with the repeat of 12 skipped. An
                                    ' empty piece, such as one after a trailing comma, becomes id
                                    ' 0 through Val.
                                    rvLinkedClients = Replace(rvLinkedClients, "[", "")
                                    rvLinkedClients = Replace(rvLinkedClients, "]", "")

                                    Dim rvSplitClients As String()
                                    rvSplitClients = rvLinkedClients.Split(","c)
                                    Dim rvActivityClients As New List(Of Long)
                                    Dim rvClientsIDS As Long
                                    For i As Integer = 0 To rvSplitClients.GetUpperBound(0)
                                        rvClientsIDS = Val(rvSplitClients(i))
                                        If rvActivityClients.Contains(rvClientsIDS) = False Then
                                            rvClientLink = New linkedClient
                                            rvActivityClients.Add(rvClientsIDS)
                                            rvClientLink.ID = rvClientsIDS
                                            ' DSSClientListID receives every linked id, including
                                            ' ids already added for other cases, so it can hold
                                            ' repeats. It is later the membership test for copied
                                            ' scores.
                                            DSSClientListID.Add(rvClientsIDS)
                                            rvClientLink.ParticipationTypeCode = rvTempMessage
                                            rvTableCaseNew.LinkedClientsId.Add(rvClientLink)
                                        End If
                                    Next

                                End If

                                ' A general record with neither linked clients nor an unidentified
                                ' count is given one unidentified client. A case for client 1 with
                                ' an empty group_clients and a num_u_clients of 0 therefore still
                                ' reports one participant.
                                If rvClientId = 1 Then
                                    rvTableCaseNew.IsGeneralRecord = True
                                    If rvTableCaseNew.LinkedClientsId.Count = 0 And rvTableCaseNew.TotalNumberOfUnidentifiedClients = 0 Then
                                        rvTableCaseNew.TotalNumberOfUnidentifiedClients = 1
                                    End If
                                End If

                                DSSCaseList.Add(rvTableCaseNew)

                            End If

                        End If

                    End If

                Loop

            Next

            ' Second case stage. Each form case id not yet in DSSCaseList is looked up by
            ' tgservice id without any date condition, using the same three passes and the same
            ' outlet filters.
            For Each rvOKCaseId As Long In rvDSSCaseListOK

                If InCaseList(rvOKCaseId) = False Then

                    ' This placeholder only carries CaseId into the query text. Before anything is
                    ' stored, a fresh tableCase replaces it for each accepted row, so the
                    ' placeholder itself never enters DSSCaseList.
                    Dim rvTableCaseNew As New tableCase

                    rvTableCaseNew.CaseId = rvOKCaseId

                    For rvPass = 0 To 2

                        If rvPass = 0 Then
                            rvSQLquery = "SELECT  form_idcode,tlink_client.client_id as cid,tclientdetails.id as ctid,tgservice.description,tgservice.group_name,tgservice.participation_type,"
                            rvSQLquery = rvSQLquery & "f_c4f58ac347409,f_c4f58b67f8629,f_c4f58c79dc989,f_c4f782901bf10,f_c5456d54c35b0,f_fe94518c0a1d9,f_c54567555b640,f_caf751c54a8b6,f_fec55ef6929c7,f_fec55eeba70a8,"
                            rvSQLquery = rvSQLquery & "f_fec55edd7fc97,f_fec55ec5b1b04,f_c4f58e80c8589,f_c4f58edecea89,f_c4f58fb876629,f_c4f590e37f1e9,f_c4f591d3057a9,f_c4f591195a3a9,f_cb03495ac9ecd,f_cd185af47c980,f_cd031c87d1b7a,f_cd031d0e52d6d,f_fed2e0cde115c,"
                            rvSQLquery = rvSQLquery & "f_fe944f46b1af7,f_fe9447149871d,f_fe944d9e6b131,f_fe945056fe432,f_fe94565c0c21b,f_fe94593ae7af4,f_fe9459d65a70f,"
                            rvSQLquery = rvSQLquery & "tgservice.id as csid,dss_outlet_activity,ref_source,reasons_for_assistance,num_u_clients,group_clients"

                            rvSQLquery = rvSQLquery + (" FROM tclientdetails,tgservice,tlink_client WHERE tgservice.client_id=tclientdetails.id AND (tgservice.id='" + JStrL(rvTableCaseNew.CaseId) + "') AND (tgservice.shared_id!='0' AND tgservice.shared_id=tlink_client.group_id) " + rvOutletFilter + gFilterSQL)
                        ElseIf rvPass = 1 Then

                            rvSQLquery = "SELECT  form_idcode,tclientdetails.id as cid,tgservice.description,tgservice.group_name,tgservice.participation_type,"
                            rvSQLquery = rvSQLquery & "f_c4f58ac347409,f_c4f58b67f8629,f_c4f58c79dc989,f_c4f782901bf10,f_c5456d54c35b0,f_fe94518c0a1d9,f_c54567555b640,f_caf751c54a8b6,f_fec55ef6929c7,f_fec55eeba70a8,"
                            rvSQLquery = rvSQLquery & "f_fec55edd7fc97,f_fec55ec5b1b04,f_c4f58e80c8589,f_c4f58edecea89,f_c4f58fb876629,f_c4f590e37f1e9,f_c4f591d3057a9,f_c4f591195a3a9,f_cb03495ac9ecd,f_cd185af47c980,f_cd031c87d1b7a,f_cd031d0e52d6d,f_fed2e0cde115c,"
                            rvSQLquery = rvSQLquery & "f_fe944f46b1af7,f_fe9447149871d,f_fe944d9e6b131,f_fe945056fe432,f_fe94565c0c21b,f_fe94593ae7af4,f_fe9459d65a70f,"
                            rvSQLquery = rvSQLquery & "tgservice.id as csid,dss_outlet_activity,ref_source,reasons_for_assistance,num_u_clients,group_clients"

                            rvSQLquery = rvSQLquery + (" FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND (tgservice.id='" + JStrL(rvTableCaseNew.CaseId) + "')  AND (tgservice.shared_id='0') " + rvOutletFilter + gFilterSQL)

                        ElseIf rvPass = 2 Then

                            rvSQLquery = "SELECT  form_idcode,tclientdetails.id as cid,tgservice.description,tgservice.group_name,tgservice.participation_type,"
                            rvSQLquery = rvSQLquery & "f_c4f58ac347409,f_c4f58b67f8629,f_c4f58c79dc989,f_c4f782901bf10,f_c5456d54c35b0,f_fe94518c0a1d9,f_c54567555b640,f_caf751c54a8b6,f_fec55ef6929c7,f_fec55eeba70a8,"
                            rvSQLquery = rvSQLquery & "f_fec55edd7fc97,f_fec55ec5b1b04,f_c4f58e80c8589,f_c4f58edecea89,f_c4f58fb876629,f_c4f590e37f1e9,f_c4f591d3057a9,f_c4f591195a3a9,f_cb03495ac9ecd,f_cd185af47c980,f_cd031c87d1b7a,f_cd031d0e52d6d,f_fed2e0cde115c,"
                            rvSQLquery = rvSQLquery & "f_fe944f46b1af7,f_fe9447149871d,f_fe944d9e6b131,f_fe945056fe432,f_fe94565c0c21b,f_fe94593ae7af4,f_fe9459d65a70f,"
                            rvSQLquery = rvSQLquery & "tgservice.id as csid,dss_outlet_activity,ref_source,reasons_for_assistance,num_u_clients,group_clients"

                            rvSQLquery = rvSQLquery + (" FROM tgservice,tclientdetails WHERE tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND (tgservice.id='" + JStrL(rvTableCaseNew.CaseId) + "')  AND (tgservice.shared_id='0') " + rvOutletFilter + gFilterSQL)
                        End If

                        InputCloseSelect()

                        SelQuery(rvSQLquery, 0)
                        Do While slsGetRow(0)

                            Dim rvClient As String
                            rvClient = InputGet("cid", 0)

                            If rvClient <> "GENERIC" Then

                                rvClientId = Val(rvClient)

                                rvSessionID = Val(InputGet("csid", 0))

                                If rvPass = 0 Then
                                    rvCaseID = Val(InputGet("ctid", 0))
                                End If

                                rvDSSOutlet = Val(InputGet("dss_outlet_activity", 0))

                                Dim rvOK As Boolean
                                rvOK = True

                                If rvDSSOutlet <> gFilterActivityID And gFilterActivityID > 0 Then
                                    rvOK = False
                                End If

                                If rvOK = True Then
                                    rvOK = CheckValidOutletActivity(rvDSSOutlet, rvActivityName, rvDSSService)
                                End If

                                If rvOK = True Then

                                    rvCount = rvCount + 1

                                    ' Unlike the date-bounded stage, the role here comes straight
                                    ' from the joined row's participation_type, without the owner
                                    ' and Partner checks: 1 gives SUPPORT and anything else gives
                                    ' CLIENT.
                                    If Val(InputGet("participation_type", 0)) = 1 Then
                                        rvTempMessage = "SUPPORT"
                                    Else
                                        rvTempMessage = "CLIENT"
                                    End If

                                    If InCaseList(rvSessionID, rvClientId, rvTempMessage) = False Then

                                        Dim rvClientLink As New linkedClient
                                        ' A fresh tableCase is made for each accepted row and
                                        ' filled the same way as in the date-bounded stage,
                                        ' including the general-record rules for client id 1.
                                        rvTableCaseNew = New tableCase
                                        rvTableCaseNew.CaseId = rvSessionID
                                        rvTableCaseNew.IDCode = InputGet("form_idcode", 2)
                                        rvTableCaseNew.OutletActivityId = rvDSSOutlet
                                        rvTableCaseNew.ReferralSourceCode = InputGet("ref_source")

                                        rvTableCaseNew.ReasonsForAssistance = PatchEDUCEMPL(InputGet("reasons_for_assistance"))
                                        rvLinkedClients = InputGet("group_clients")
                                        rvTableCaseNew.Description = InputGet("description", 1)
                                        rvTableCaseNew.GroupDescription = InputGet("group_name", 1)

                                        If rvClientId = 1 Then
                                            rvTableCaseNew.TotalNumberOfUnidentifiedClients = Val(InputGet("num_u_clients", 0))
                                        Else
                                            rvTableCaseNew.TotalNumberOfUnidentifiedClients = 0
                                        End If

                                        rvTableCaseNew.LinkedClientsId = New List(Of linkedClient)

                                        If rvClientId <> 1 Then

                                            If TestClientCount(rvTableCaseNew.LinkedClientsId.Count, rvTableCaseNew.IDCode) = True Then
                                                rvClientLink = New linkedClient
                                                rvClientLink.ID = rvClientId
                                                DSSClientListID.Add(rvClientId)
                                                rvClientLink.ParticipationTypeCode = rvTempMessage
                                                rvTableCaseNew.LinkedClientsId.Add(rvClientLink)
                                            End If

                                        ElseIf rvClientId = 1 And rvLinkedClients.Length > 0 Then
                                            rvLinkedClients = Replace(rvLinkedClients, "[", "")
                                            rvLinkedClients = Replace(rvLinkedClients, "]", "")

                                            Dim rvSplitClients As String()
                                            rvSplitClients = rvLinkedClients.Split(","c)
                                            Dim rvActivityClients As New List(Of Long)
                                            Dim rvClientsIDS As Long
                                            For i As Integer = 0 To rvSplitClients.GetUpperBound(0)
                                                rvClientsIDS = Val(rvSplitClients(i))
                                                If rvActivityClients.Contains(rvClientsIDS) = False Then
                                                    rvClientLink = New linkedClient
                                                    rvActivityClients.Add(rvClientsIDS)
                                                    rvClientLink.ID = rvClientsIDS
                                                    DSSClientListID.Add(rvClientsIDS)
                                                    rvClientLink.ParticipationTypeCode = rvTempMessage
                                                    rvTableCaseNew.LinkedClientsId.Add(rvClientLink)
                                                End If
                                            Next

                                        End If

                                        If rvClientId = 1 Then
                                            rvTableCaseNew.IsGeneralRecord = True
                                            If rvTableCaseNew.LinkedClientsId.Count = 0 And rvTableCaseNew.TotalNumberOfUnidentifiedClients = 0 Then
                                                rvTableCaseNew.TotalNumberOfUnidentifiedClients = 1
                                            End If
                                        End If

                                        DSSCaseList.Add(rvTableCaseNew)

                                    End If

                                End If

                            End If

                        Loop

                    Next

                End If


            Next

            ' Flags four optional client fields. Slots 0 to 2 need both the activity requirement
            ' and the column in tclientdetails, so InputGet is never asked for a column that does
            ' not exist. Slot 3 (household composition) needs only the requirement, because its
            ' column is read for every client anyway.
            Dim rvDSSModuleRequirements As Boolean()
            ReDim rvDSSModuleRequirements(3)

            If CheckActivitySpecificRequirement("ACCOMMODATIONTYPE") = True And ColumnNameExists("tclientdetails", "f_cb03495ac9ecd") = True Then
                rvDSSModuleRequirements(0) = True 'accommodation type
            End If

            If CheckActivitySpecificRequirement("DVACARDSTATUS") = True And ColumnNameExists("tclientdetails", "f_10c97b1e5d2582") = True Then
                rvDSSModuleRequirements(1) = True
            End If

            If CheckActivitySpecificRequirement("HASCARER") = True And ColumnNameExists("tclientdetails", "f_10c97c677eb1dd") = True Then
                rvDSSModuleRequirements(2) = True
            End If

            If CheckActivitySpecificRequirement("HOUSEHOLDMANDATORY") = True Then
                rvDSSModuleRequirements(3) = True
            End If


            ' Scans all clients but keeps one only when it is not already listed and
            ' ClientInCaseList finds it in a built case, so people without a case in this run are
            ' never loaded. This is why both case stages must finish first.
            SelQuery("SELECT * FROM tclientdetails")
            Do While slsGetRow(0)

                rvClientId = Val(InputGet("id", 0))

                If InClientList(rvClientId) = False And ClientInCaseList(rvClientId) = True Then

                    Dim rvTableClientNew As New tableClient

                    rvTableClientNew.ClientId = rvClientId

                    rvTableClientNew.GivenName = InputGet("f_c4f58ac347409", 1)
                    rvTableClientNew.FamilyName = InputGet("f_c4f58b67f8629", 1)
                    rvTableClientNew.BirthDate = ClampDate(InputGet("f_c4f58c79dc989", 0))
                    rvTableClientNew.GenderCode = InputGet("f_c4f782901bf10", 1)
                    rvTableClientNew.LanguageSpokenAtHomeCode = InputGet("f_c5456d54c35b0", 1)
                    rvTableClientNew.CountryOfBirthCode = InputGet("f_fe94518c0a1d9", 1)
                    rvTableClientNew.AboriginalOrTorresStraitIslanderOriginCode = InputGet("f_c54567555b640", 1)

                    rvTableClientNew.HasDisabilities = InputGet("f_caf751c54a8b6", 0)

                    rvTableClientNew.Intellectual_Learning = InputGet("f_fec55ef6929c7", 0)
                    rvTableClientNew.Psychiatric = InputGet("f_fec55eeba70a8", 0)
                    rvTableClientNew.Sensory_speech = InputGet("f_fec55edd7fc97", 0)
                    rvTableClientNew.Physical = InputGet("f_fec55ec5b1b04", 0)

                    rvTableClientNew.IsAddress = InputGet("f_c4f58e80c8589", 0)
                    rvTableClientNew.AddressLine1 = InputGet("f_c4f58edecea89", 1)
                    rvTableClientNew.AddressLine2 = InputGet("f_c4f58fb876629", 1)
                    rvTableClientNew.Suburb = InputGet("f_c4f590e37f1e9", 1)
                    rvTableClientNew.StateCode = InputGet("f_c4f591d3057a9", 1)
                    rvTableClientNew.Postcode = InputGet("f_c4f591195a3a9", 1)

                    rvTableClientNew.HouseholdCompositionCode = InputGet("f_cd185af47c980", 1)

                    ' When household composition is mandatory, a blank value is replaced with the
                    ' text "Not stated/Inadequately described" rather than left empty.
                    If rvDSSModuleRequirements(3) = True Then
                        If rvTableClientNew.HouseholdCompositionCode.Length = 0 Then
                            rvTableClientNew.HouseholdCompositionCode = "Not stated/Inadequately described"
                        End If
                    End If

                    rvTableClientNew.MainSourceOfIncomeCode = InputGet("f_cd031c87d1b7a", 1)
                    rvTableClientNew.IncomeAmount = InputGet("f_cd031d0e52d6d", 0)
                    rvTableClientNew.IncomeFrequencyCode = InputGet("f_fed2e0cde115c", 1)
                    rvTableClientNew.IsUsingPsuedonym = InputGet("f_fe944f46b1af7", 0)
                    rvTableClientNew.ConsentToProvideDetails = InputGet("f_fe9447149871d", 0)
                    rvTableClientNew.ConsentedForFutureContacts = InputGet("f_fe944d9e6b131", 0)
                    rvTableClientNew.IsBirthDateAnEstimate = InputGet("f_fe945056fe432", 0)
                    rvTableClientNew.FirstArrivaDate = InputGet("f_fe94565c0c21b", 0)
                    rvTableClientNew.MigrationVisaCategoryCode = InputGet("f_fe94593ae7af4", 1)
                    rvTableClientNew.AncestryCode = InputGet("f_fe9459d65a70f", 1)

                    ' The homelessness column is always read into IsHomeless. The same value
                    ' becomes AccommodationTypeCode only when slot 0 was set, that is, when the
                    ' accommodation requirement applies and the column exists.
                    rvTableClientNew.IsHomeless = InputGet("f_cb03495ac9ecd", 1)
                    If rvDSSModuleRequirements(0) = True Then
                        rvTableClientNew.AccommodationTypeCode = rvTableClientNew.IsHomeless
                    End If

                    ' DVA card status and carer fields stay unset unless their requirement and
                    ' their column were both confirmed above.
                    If rvDSSModuleRequirements(1) = True Then
                        rvTableClientNew.DVACardStatusCode = InputGet("f_10c97b1e5d2582", 1)
                    End If

                    If rvDSSModuleRequirements(2) = True Then
                        rvTableClientNew.HasCarer = InputGet("f_10c97c677eb1dd", 0)
                    End If


                    DSSClientList.Add(rvTableClientNew)

                End If

            Loop

            ' Drops case links whose client was not loaded, walking each case's links from the
            ' last. After a removal, the index restarts at the new last element. With links [A, B,
            ' C] and B missing, C is kept, B is removed, C is checked again, then A, ending at
            ' index -1. Sessions built later take their client lists from these pruned cases.
            For i As Integer = 0 To DSSCaseList.Count - 1
                rvCount = DSSCaseList(i).LinkedClientsId.Count - 1
                Do Until rvCount < 0
                    If InClientList(DSSCaseList(i).LinkedClientsId(rvCount).ID) = False Then
                        DSSCaseList(i).LinkedClientsId.RemoveAt(rvCount)
                        rvCount = DSSCaseList(i).LinkedClientsId.Count - 1
                    Else
                        rvCount = rvCount - 1
                    End If
                Loop
            Next

            ' Upper bound 5 gives six flags, of which indices 0 to 4 record whether the current
            ' table has the workshop, minutes, cost, quantity and extra-item columns. They are
            ' recomputed for every table because form tables differ in their columns.
            Dim rvServiceItemAssistance As Boolean()
            ReDim rvServiceItemAssistance(5)

            ' Session stage for the ordinary form tables. Every row inside the period with a
            ' positive outlet activity and service becomes a session if it passes the activity
            ' filter and its case was built. A table named more than once in rvTableListCase is
            ' read once per occurrence.
            For Each rvTable As String In rvTableListCase

                If ColumnNameExists(rvTable, "f_10c97f4ef459a3") = True Then
                    rvServiceItemAssistance(0) = True

                Else
                    rvServiceItemAssistance(0) = False
                End If

                If ColumnNameExists(rvTable, "f_10374a57a225bf") = True Then
                    rvServiceItemAssistance(1) = True

                Else
                    rvServiceItemAssistance(1) = False
                End If

                If ColumnNameExists(rvTable, "f_c4f7f54882000") = True Then
                    rvServiceItemAssistance(2) = True

                Else
                    rvServiceItemAssistance(2) = False
                End If

                If ColumnNameExists(rvTable, "f_c4f7f1e2555a0") = True Then
                    rvServiceItemAssistance(3) = True

                Else
                    rvServiceItemAssistance(3) = False
                End If

                If ColumnNameExists(rvTable, "f_10c97f50b1c252") = True Then
                    rvServiceItemAssistance(4) = True

                Else
                    rvServiceItemAssistance(4) = False
                End If

                SelQuery("SELECT * FROM " & rvTable & " WHERE dss_outlet_activity>'0' AND dss_service>'0'" & " AND (date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "')")
                Do While slsGetRow(0)

                    rvSessionID = Val(InputGet("case_id", 0))
                    rvDSSOutlet = Val(InputGet("dss_outlet_activity", 0))

                    rvDSSActualActivityID = rvDSSOutlet

                    ' Here the service comes from the row, so CheckValidOutletActivity and the
                    ' service-type lookups see the real dss_service instead of the fixed 1 used
                    ' for cases.
                    rvDSSService = Val(InputGet("dss_service", 0))

                    Dim rvOK As Boolean
                    rvOK = True
                    If gFilterActivityID > 0 And gFilterActivityID <> rvDSSOutlet Then
                        rvOK = False
                    End If

                    If rvOK = True Then
                        rvOK = CheckValidOutletActivity(rvDSSOutlet, rvActivityName, rvDSSService)
                    End If

                    If rvOK = True Then

                        Dim rvSession As New tableSession
                        Dim rvCase As New tableCase

                        ' FoundCaseID supplies the case for this row's case_id, and form rows with
                        ' no matching case create nothing. The session copies the unidentified
                        ' count, linked clients, outlet activity and general-record flag from that
                        ' case, not from the row.
                        If FoundCaseID(rvSessionID, rvCase) = True Then

                            rvSession.ServiceTypeId = rvDSSService

                            rvSession.InterpreterPresent = ""
                            rvSession.CaseId = rvSessionID
                            rvSession.SessionId = Val(InputGet("session_id", 0))
                            rvSession.SessionDate = ClampDate(InputGet("date", 0))
                            rvSession.TotalNumberOfUnidentifiedClients = rvCase.TotalNumberOfUnidentifiedClients
                            rvSession.SessionClientsID = rvCase.LinkedClientsId
                            rvSession.OutletActivityId = rvCase.OutletActivityId
                            rvSession.IsGeneralRecord = rvCase.IsGeneralRecord

                            Dim rvSessionActivityName As String
                            ' Activity and service names are looked up from this row's outlet
                            ' activity. CheckServiceTypeSpecificRequirement then uses them to
                            ' decide which optional fields apply to this kind of service.
                            rvSessionActivityName = GetOutletActivity(rvDSSActualActivityID)

                            Dim rvServiceName As String = GetServiceActivity(rvDSSActualActivityID, rvDSSService)

                            ' The workshop code is read only when the column exists and the
                            ' service requires it. A blank value becomes "OTHER"; any other value
                            ' is passed through LookUpCode under the
                            ' MoneyBusinessCommunityEducationWorkshop list name.
                            If rvServiceItemAssistance(0) = True AndAlso CheckServiceTypeSpecificRequirement("WORKSHOP", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.MoneyBusinessCommunityEducationWorkshopCode = InputGet("f_10c97f4ef459a3", 1)
                                If rvSession.MoneyBusinessCommunityEducationWorkshopCode.Length = 0 Then
                                    rvSession.MoneyBusinessCommunityEducationWorkshopCode = "OTHER"
                                Else
                                    rvSession.MoneyBusinessCommunityEducationWorkshopCode = LookUpCode("MoneyBusinessCommunityEducationWorkshop", rvSession.MoneyBusinessCommunityEducationWorkshopCode, rvLookUpRecord)
                                End If
                            End If


                            ' Minutes default to 5 when the value is 0 or not numeric: "" gives 5
                            ' and "45" gives 45. Val returns a Double, so "7.5" is rounded to 8
                            ' when assigned to the Integer.
                            If rvServiceItemAssistance(1) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCEMINUTES", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.TimeMinutes = InputGet("f_10374a57a225bf", 0)
                                Dim rvTempDays As Integer
                                rvTempDays = Val(rvSession.TimeMinutes)
                                If rvTempDays = 0 Then
                                    rvTempDays = 5
                                End If
                                rvSession.TimeMinutes = JStrL(rvTempDays)
                            End If

                            ' Cost is floored at 0 and rounded to a whole number: "-20" gives 0
                            ' and "12.4" gives 12.
                            If rvServiceItemAssistance(2) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCECOSTAMOUNT", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.TotalCost = InputGet("f_c4f7f54882000", 0)
                                Dim rvTempDays As Integer
                                rvTempDays = Math.Max(0, Val(rvSession.TotalCost))
                                rvSession.TotalCost = JStrL(rvTempDays)
                            End If

                            ' Quantity is at least 1: "" or "0" gives 1, and "3" gives 3.
                            If rvServiceItemAssistance(3) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCEQUANTITY", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.Quantity = InputGet("f_c4f7f1e2555a0", 0)
                                Dim rvTempDays As Integer
                                rvTempDays = Math.Max(1, Val(rvSession.Quantity))
                                rvSession.Quantity = JStrL(rvTempDays)
                            End If

                            If rvServiceItemAssistance(4) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCEITEM", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.ExtraItemCode = InputGet("f_10c97f50b1c252", 1)
                                If rvSession.ExtraItemCode.Length = 0 Then
                                    rvSession.ExtraItemCode = "OTHER"
                                Else
                                    rvSession.ExtraItemCode = LookUpCode("ExtraItem", rvSession.ExtraItemCode, rvLookUpRecord)
                                End If
                            End If


                            ' The session is added only when CheckUniqueSessionItem returns True
                            ' for it.
                            If CheckUniqueSessionItem(rvSession) = True Then
                                DSSSessionList.Add(rvSession)
                            End If

                        End If
                    End If

                Loop

            Next

            'get session demographic data
            If ColumnNameExists("cid_10370a6531f260", "f_10c97f4ef459a3") = True Then
                rvServiceItemAssistance(0) = True

            Else
                rvServiceItemAssistance(0) = False
            End If

            If ColumnNameExists("cid_10370a6531f260", "f_10374a57a225bf") = True Then
                rvServiceItemAssistance(1) = True

            Else
                rvServiceItemAssistance(1) = False
            End If

            If ColumnNameExists("cid_10370a6531f260", "f_c4f7f54882000") = True Then
                rvServiceItemAssistance(2) = True

            Else
                rvServiceItemAssistance(2) = False
            End If

            If ColumnNameExists("cid_10370a6531f260", "f_c4f7f1e2555a0") = True Then
                rvServiceItemAssistance(3) = True

            Else
                rvServiceItemAssistance(3) = False
            End If

            If ColumnNameExists("cid_10370a6531f260", "f_10c97f50b1c252") = True Then
                rvServiceItemAssistance(4) = True

            Else
                rvServiceItemAssistance(4) = False
            End If

            ' Unlike the form-table loop, this query does not require a positive outlet activity
            ' or service in SQL; only the period limits it.
            rvSQLquery = "SELECT * FROM cid_10370a6531f260 WHERE (date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "')"

            SelQuery(rvSQLquery)
            Do While slsGetRow(0)

                rvSessionID = Val(InputGet("case_id", 0))
                rvDSSOutlet = Val(InputGet("dss_outlet_activity", 0))
                rvDSSActualActivityID = rvDSSOutlet
                ' The empty Then branch skips rows rejected by a positive gFilterActivityID. Rows
                ' that match, or all rows when the filter is off, continue in the Else branch.
                If gFilterActivityID > 0 And gFilterActivityID <> rvDSSOutlet Then
                Else

                    Dim rvSessionActivityName As String
                    rvSessionActivityName = GetOutletActivity(rvDSSActualActivityID)

                    Dim rvAGD As Boolean
                    ' Rows whose activity CheckActivityIsAgdType accepts also carry family-dispute
                    ' data and a fees value.
                    rvAGD = CheckActivityIsAgdType(rvSessionActivityName)

                    rvDSSService = Val(InputGet("dss_service", 0))

                    If CheckValidOutletActivity(rvDSSOutlet, rvActivityName, rvDSSService) = True Then

                        Dim rvSession As New tableSession
                        Dim rvCase As New tableCase

                        If FoundCaseID(rvSessionID, rvCase) = True Then

                            If rvAGD = True Then
                                Dim rvFamilyDisputeCode As String
                                Dim rvFamilyDisputeDate As String
                                Dim rvFamilyDisputeMediated As String
                                Dim rvFamilyBreachDisputeCode As String
                                Dim rvFamilyDisputeBreachClosedDate As String

                                rvFamilyDisputeCode = InputGet("f_10370961feae37", 1)
                                ' The dispute date is validated only when it is non-empty after
                                ' ClampDate. The breach-closed date is passed to
                                ' ValidateDateFamily in every case.
                                rvFamilyDisputeDate = ClampDate(InputGet("f_10371e01bbc916", 0))
                                If rvFamilyDisputeDate.Length > 0 Then
                                    rvFamilyDisputeDate = ValidateDateFamily(rvFamilyDisputeDate)
                                End If
                                rvFamilyDisputeMediated = InputGet("f_10371e37c176e5", 1)
                                ' A mediation answer of "YES" in any letter case becomes "true";
                                ' everything else, blank included, becomes "false".
                                If UCase(rvFamilyDisputeMediated) = "YES" Then
                                    rvFamilyDisputeMediated = "true"
                                Else
                                    rvFamilyDisputeMediated = "false"
                                End If
                                rvFamilyBreachDisputeCode = InputGet("f_10370993b479bd", 1)
                                rvFamilyDisputeBreachClosedDate = ClampDate(InputGet("f_10371ea96a2141", 0))
                                rvFamilyDisputeBreachClosedDate = ValidateDateFamily(rvFamilyDisputeBreachClosedDate)
                                ' UpdateCaseFamilyDispute is called only when at least one of the
                                ' dispute or breach codes is present; a row with both blank
                                ' changes nothing on the case.
                                If rvFamilyBreachDisputeCode.Length > 0 Or rvFamilyDisputeCode.Length > 0 Then
                                    UpdateCaseFamilyDispute(rvSessionID, rvDSSOutlet, rvFamilyDisputeCode, rvFamilyDisputeDate, rvFamilyDisputeMediated, rvFamilyBreachDisputeCode, rvFamilyDisputeBreachClosedDate)
                                End If

                                rvSession.FeesCharged = InputGet("f_103748c35385f9", 0)
                                ' Setting FeesCharged here means the fee rule below, which needs
                                ' FeesCharged to be Nothing, normally leaves these rows alone.
                                rvSession.FamilyType = True
                            End If

                            rvSession.ServiceTypeId = rvDSSService

                            ' The interpreter answer is normalised the same way as mediation.
                            ' Among the session sources in this method, only this table reads it;
                            ' the others store a blank value.
                            rvSession.InterpreterPresent = InputGet("f_103748e8158be2", 0)
                            If UCase(rvSession.InterpreterPresent) = "YES" Then
                                rvSession.InterpreterPresent = "true"
                            Else
                                rvSession.InterpreterPresent = "false"
                            End If

                            rvSession.CaseId = rvSessionID
                            rvSession.SessionId = Val(InputGet("session_id", 0))
                            rvSession.SessionDate = ClampDate(InputGet("date", 0))
                            rvSession.TotalNumberOfUnidentifiedClients = rvCase.TotalNumberOfUnidentifiedClients
                            rvSession.OutletActivityId = rvCase.OutletActivityId
                            rvSession.SessionClientsID = rvCase.LinkedClientsId

                            Dim rvTempDate As Date
                            ' Date.Parse runs on the clamped session date. Text it cannot parse
                            ' throws, and the Catch at the end then stops the whole extraction
                            ' with the lists only partly filled.
                            rvTempDate = Date.Parse(rvSession.SessionDate)
                            ' When FeesCharged is still Nothing, outlet activity 27 or 30 also
                            ' reports fees if the session meets the year-and-month test. In the
                            ' earliest year named, only month 2 onward qualifies, and any later
                            ' year qualifies in full.
                            If IsNothing(rvSession.FeesCharged) And (rvDSSActualActivityID = 27 Or rvDSSActualActivityID = 30) And (rvTempDate.Year >= 2017 And (rvTempDate.Month >= 2 Or rvTempDate.Year >= 2018)) Then
                                rvSession.FeesCharged = InputGet("f_103748c35385f9", 0)
                            End If

                            Dim rvServiceName As String

                            rvServiceName = GetServiceActivity(rvDSSActualActivityID, rvDSSService)

                            ' The optional service-item fields below follow the same rules as in
                            ' the form-table loop, with flags taken from this table's columns.
                            If rvServiceItemAssistance(0) = True AndAlso CheckServiceTypeSpecificRequirement("WORKSHOP", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.MoneyBusinessCommunityEducationWorkshopCode = InputGet("f_10c97f4ef459a3", 1)
                                If rvSession.MoneyBusinessCommunityEducationWorkshopCode.Length = 0 Then
                                    rvSession.MoneyBusinessCommunityEducationWorkshopCode = "OTHER"
                                Else
                                    rvSession.MoneyBusinessCommunityEducationWorkshopCode = LookUpCode("MoneyBusinessCommunityEducationWorkshop", rvSession.MoneyBusinessCommunityEducationWorkshopCode, rvLookUpRecord)
                                End If
                            End If

                            If rvServiceItemAssistance(1) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCEMINUTES", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.TimeMinutes = InputGet("f_10374a57a225bf", 0)
                                Dim rvTempDays As Integer
                                rvTempDays = Val(rvSession.TimeMinutes)
                                If rvTempDays = 0 Then
                                    rvTempDays = 5
                                End If
                                rvSession.TimeMinutes = JStrL(rvTempDays)
                            End If

                            If rvServiceItemAssistance(2) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCECOSTAMOUNT", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.TotalCost = InputGet("f_c4f7f54882000", 0)
                                Dim rvTempDays As Integer
                                rvTempDays = Math.Max(0, Val(rvSession.TotalCost))
                                rvSession.TotalCost = JStrL(rvTempDays)
                            End If

                            If rvServiceItemAssistance(3) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCEQUANTITY", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.Quantity = InputGet("f_c4f7f1e2555a0", 0)
                                Dim rvTempDays As Integer
                                rvTempDays = Math.Max(1, Val(rvSession.Quantity))
                                rvSession.Quantity = JStrL(rvTempDays)
                            End If

                            If rvServiceItemAssistance(4) = True AndAlso CheckServiceTypeSpecificRequirement("ASSISTANCEITEM", rvSessionActivityName, rvServiceName) = True Then
                                rvSession.ExtraItemCode = InputGet("f_10c97f50b1c252", 1)
                                If rvSession.ExtraItemCode.Length = 0 Then
                                    rvSession.ExtraItemCode = "OTHER"
                                Else
                                    rvSession.ExtraItemCode = LookUpCode("ExtraItem", rvSession.ExtraItemCode, rvLookUpRecord)
                                End If
                            End If

                            If CheckUniqueSessionItem(rvSession) = True Then
                                DSSSessionList.Add(rvSession)
                            End If

                        End If

                    End If
                End If

            Loop

            'Create DSSSessionList Entries for Support clients linked to Client Groups - family
            rvSQLquery = "SELECT * FROM cid_c55b06c5c83e6 WHERE (date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "')"

            ' Referral table. Each row in the period either marks another case cancelled or adds a
            ' minimal session, and may then add referrals. Rows whose case_id has no built case
            ' are skipped, and no activity filter is applied here.
            SelQuery(rvSQLquery)
            Do While slsGetRow(0)

                Dim rvCase As New tableCase

                rvSessionID = Val(InputGet("case_id", 0))
                Dim rvGroupID As Long
                rvGroupID = Val(InputGet("group_id", 0))
                rvClientId = Val(InputGet("client_id", 0))
                rvSessionDate = ClampDate(InputGet("date", 0))

                If FoundCaseID(rvSessionID, rvCase) = True Then

                    Dim rvSessionID2 As Long
                    rvSessionID2 = Val(InputGet("session_id", 0))

                    Dim rvSession2 As Long

                    rvSession2 = rvSessionID2

                    ' A group_id that differs from case_id makes this row a link to another case.
                    ' The first DSSCaseList entry whose CaseId equals group_id is marked Cancel,
                    ' and no session is made. Whether that case is finally removed depends on the
                    ' session check near the end.
                    If rvGroupID <> rvSessionID Then 'in case of support, override session activity

                        rvSession2 = rvSessionID2

                        For i = 0 To DSSCaseList.Count - 1
                            If DSSCaseList(i).CaseId = rvGroupID Then
                                DSSCaseList(i).Cancel = True
                                Exit For
                            End If
                        Next

                    Else

                        ' Otherwise, a session is added only when none exists for this case on
                        ' this date and none carries this session_id. It gets service type 1, a
                        ' blank interpreter value and fees "0".
                        If FindCaseIDInSessionList(rvSessionID, rvSessionDate) = False AndAlso FindIDInSessionList(rvSessionID2) = False Then


                            Dim rvSession As New tableSession
                            rvSession.CaseId = rvSessionID
                            rvSession.SessionId = rvSessionID2
                            rvSession.SessionDate = rvSessionDate

                            rvSession.ServiceTypeId = 1
                            rvSession.InterpreterPresent = ""

                            rvDSSActualActivityID = Val(InputGet("dss_outlet_activity", 0))
                            ' Five listed outlet activity ids switch the service type to 2, and
                            ' three other ids mark the session as family type. Every other id
                            ' keeps type 1 and non-family.
                            If rvDSSActualActivityID = 50324 Or rvDSSActualActivityID = 50323 Or rvDSSActualActivityID = 50325 Or rvDSSActualActivityID = 50327 Or rvDSSActualActivityID = 50326 Then
                                rvSession.ServiceTypeId = 2
                            End If
                            If rvDSSActualActivityID = 4 Or rvDSSActualActivityID = 17 Or rvDSSActualActivityID = 19 Then
                                rvSession.FamilyType = True
                            Else
                                rvSession.FamilyType = False
                            End If

                            rvSession.FeesCharged = CStr(0)

                            rvSession.TotalNumberOfUnidentifiedClients = rvCase.TotalNumberOfUnidentifiedClients
                            rvSession.SessionClientsID = rvCase.LinkedClientsId

                            rvSession.OutletActivityId = rvCase.OutletActivityId

                            If CheckUniqueSessionItem(rvSession) = True Then
                                DSSSessionList.Add(rvSession)
                            End If

                            rvSession2 = rvSessionID2
                        End If

                    End If

                    Dim rvPurposeCodeInternal As String
                    Dim rvPurposeCodeExternal As String

                    rvPurposeCodeExternal = InputGet("f_c55af534e2306", 1)
                    rvPurposeCodeInternal = InputGet("f_c55b016343da6", 1)

                    ' An external referral is added when its purpose code is present and the
                    ' external flag column equals 1. The internal referral has its own code and
                    ' flag, so one row can give none, one or both referrals.
                    If rvPurposeCodeExternal.Length > 0 And Val(InputGet("f_c55aefa8149a6", 0)) = 1 Then 'add external only if there is at least one external referral
                        Dim rvReferral As New tableReferral

                        rvReferral.CaseId = rvSessionID
                        rvReferral.ClientId = rvClientId
                        ' rvSession2 holds this row's session_id on every path, so referrals point
                        ' to the form row's session whether or not a session was created here.
                        rvReferral.SessionId = rvSession2

                        rvReferral.PurposeCode = rvPurposeCodeExternal
                        rvReferral.TypeCode = "EXTERNAL"
                        DSSReferralList.Add(rvReferral)
                    End If

                    If rvPurposeCodeInternal.Length > 0 And Val(InputGet("f_c55b00488ece6", 0)) = 1 Then 'add internal only if there is at least one internal referral
                        Dim rvReferral As New tableReferral

                        rvReferral.CaseId = rvSessionID
                        rvReferral.ClientId = rvClientId
                        rvReferral.SessionId = rvSession2

                        rvReferral.PurposeCode = rvPurposeCodeInternal
                        rvReferral.TypeCode = "INTERNAL"
                        DSSReferralList.Add(rvReferral)
                    End If


                End If

            Loop

            'Copy data in Client Group - non-family to session (only if case is not individual)
            rvSQLquery = "SELECT * FROM cid_fef0c13e05568 WHERE (date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "')"

            ' Score table. Rows get the same cancel-or-session handling as in the referral table.
            ' Then each row's assessment is stored as a client score or, for group/community
            ' scores, as a session score.
            SelQuery(rvSQLquery)
            Do While slsGetRow(0)

                Dim rvScoreFound As Boolean = False

                rvSessionID = Val(InputGet("case_id", 0))
                Dim rvGroupID As Long
                rvGroupID = Val(InputGet("group_id", 0))
                rvClientId = Val(InputGet("client_id", 0))
                rvSessionDate = ClampDate(InputGet("date", 0))

                Dim rvCase As New tableCase

                'check if the case is not individual type
                If FoundCaseID(rvSessionID, rvCase) = True Then

                    ' The row is processed when gFilterActivityOrgID is 0 or below, or equals the
                    ' case's stored outlet activity. For example, with a value of 12, a case with
                    ' activity 15 is skipped.
                    If Not (rvCase.OutletActivityId <> gFilterActivityOrgID And gFilterActivityOrgID > 0) Then

                        Dim rvSessionID2 As Long
                        rvSessionID2 = Val(InputGet("session_id", 0))

                        Dim rvSession2 As Long = rvSessionID2

                        If rvGroupID <> rvSessionID Then

                            rvSession2 = rvSessionID2

                            For i = 0 To DSSCaseList.Count - 1
                                If DSSCaseList(i).CaseId = rvGroupID Then
                                    DSSCaseList(i).Cancel = True
                                    Exit For
                                End If
                            Next

                        Else

                            If FindCaseIDInSessionList(rvSessionID, rvSessionDate) = False AndAlso FindIDInSessionList(rvSessionID2) = False Then


                                Dim rvSession As New tableSession
                                rvSession.CaseId = rvSessionID
                                rvSession.SessionId = rvSessionID2
                                rvSession.SessionDate = rvSessionDate

                                rvSession.ServiceTypeId = 1
                                rvSession.InterpreterPresent = ""

                                rvDSSActualActivityID = Val(InputGet("dss_outlet_activity", 0))
                                If rvDSSActualActivityID = 50324 Or rvDSSActualActivityID = 50323 Or rvDSSActualActivityID = 50325 Or rvDSSActualActivityID = 50327 Or rvDSSActualActivityID = 50326 Then
                                    rvSession.ServiceTypeId = 2
                                End If
                                If rvDSSActualActivityID = 4 Or rvDSSActualActivityID = 17 Or rvDSSActualActivityID = 19 Then
                                    rvSession.FamilyType = True
                                Else
                                    rvSession.FamilyType = False
                                End If

                                rvSession.FeesCharged = CStr(0)

                                rvSession.TotalNumberOfUnidentifiedClients = rvCase.TotalNumberOfUnidentifiedClients
                                rvSession.SessionClientsID = rvCase.LinkedClientsId

                                rvSession.OutletActivityId = rvCase.OutletActivityId

                                If CheckUniqueSessionItem(rvSession) = True Then
                                    DSSSessionList.Add(rvSession)
                                End If

                                rvSession2 = rvSessionID2
                            End If

                        End If

                        Dim rvScoreID As Long
                        Dim rvScorePass As Integer

                        ' FindScore returns a found flag and sets rvScoreID and rvScorePass for
                        ' this case and session. The branches below read pass 0 as an index into
                        ' DSSSessionAssessmentList and pass 1 as one into DSSClientAssessmentList.
                        ' A group/community score with pass 1 therefore starts a new session
                        ' entry, and any other type with pass 0 starts a new client entry.
                        rvScoreFound = FindScore(rvSessionID, rvSession2, rvScoreID, rvScorePass)

                        'save score
                        Dim rvScore As New tableScore
                        Dim rvAssessment As New tableAssessment

                        rvAssessment.ScoreCodes = New List(Of String)

                        ' Each score code is a fixed domain label followed by the row's value,
                        ' added only when the value is non-empty; a value of "3" in the housing
                        ' column gives "HOUSING3". Which columns are read depends on
                        ' ScoreTypeCode.
                        rvAssessment.AssessmentPhaseCode = InputGet("f_fee34de42808b", 1)
                        rvAssessment.AssessedBy = InputGet("f_17bad0d612e7a9", 1)
                        rvAssessment.ScoreTypeCode = InputGet("f_fee35147866d0", 1)

                        ' The score's keys come from this row, so a score can name a session id
                        ' for which no session was created here. The relinking loop near the end
                        ' matches client scores to sessions by session id.
                        rvScore.ClientId = Val(InputGet("client_id", 0))
                        rvScore.SessionId = Val(InputGet("session_id", 0))
                        rvScore.CaseId = Val(InputGet("case_id", 0))

                        Dim rvTempString As String

                        If rvAssessment.ScoreTypeCode = "Circumstances" Then
                            rvTempString = InputGet("f_fee35b2b883d1", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("AGE" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee35dd834609", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("COMMUNITY" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee360ad299b0", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("EMPLOYMENT" & rvTempString)
                            End If
                            rvTempString = InputGet("f_17bad0d612e7ba", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("TRAINING" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee3635a4d613", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("FAMILY" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee3673810214", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("HOUSING" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee36a7c1a0b2", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("MATERIAL" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee36d4de4adc", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("MENTAL" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee36f50f45d6", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("MONEY" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee4529f0fd5d", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("PERSONAL" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee372718d7e6", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("PHYSICAL" & rvTempString)
                            End If
                        End If

                        If rvAssessment.ScoreTypeCode = "Goals" Then
                            rvTempString = InputGet("f_fee376424df9b", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("BEHAVIOURS" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee3772cbb2c7", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("CONFIDENCE" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee377ccba8c3", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("ENGAGEMENT" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee3795e9ed9a", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("IMPACT" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee37d0af3117", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("KNOWLEDGE" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee37f36ab108", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("SKILLS" & rvTempString)
                            End If
                        End If

                        If rvAssessment.ScoreTypeCode = "Group/Community" Then
                            rvTempString = InputGet("f_fee380bc13623", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("GROUPNETWORKS" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee3854b44a75", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("GROUPSKILLS" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee3916fabbc0", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("ORGSKILLS" & rvTempString)
                            End If
                            rvTempString = InputGet("f_17bad0d612e70a", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("COHESION" & rvTempString)
                            End If
                        End If

                        If rvAssessment.ScoreTypeCode = "Satisfaction" Then
                            rvTempString = InputGet("f_fee39571e483c", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("SERVICELISTENED" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee397aaece8c", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("SERVICERECEIVED" & rvTempString)
                            End If
                            rvTempString = InputGet("f_fee398a7c24a7", 1)
                            If rvTempString.Length > 0 Then
                                rvAssessment.ScoreCodes.Add("SITUATIONIMPROVED" & rvTempString)
                            End If
                        End If

                        ' A type matching none of the four names is still stored, with an empty
                        ' ScoreCodes list, through the client branch.
                        If rvAssessment.ScoreTypeCode = "Group/Community" Then

                            If rvScoreFound = False Or rvScorePass = 1 Then
                                rvScore.Assessment = New List(Of tableAssessment)
                                rvScore.Assessment.Add(rvAssessment)
                                DSSSessionAssessmentList.Add(rvScore)
                            Else
                                If rvScoreFound = True Then
                                    ' FindAssessment stops an existing score from receiving a
                                    ' second assessment with the same score type and phase; the
                                    ' repeat is dropped.
                                    If FindAssessment(DSSSessionAssessmentList(rvScoreID).Assessment, rvAssessment.ScoreTypeCode, rvAssessment.AssessmentPhaseCode) = False Then
                                        DSSSessionAssessmentList(rvScoreID).Assessment.Add(rvAssessment)
                                    End If
                                End If
                            End If

                        Else

                            If rvScoreFound = False Or rvScorePass = 0 Then

                                rvScore.Assessment = New List(Of tableAssessment)
                                rvScore.Assessment.Add(rvAssessment)
                                DSSClientAssessmentList.Add(rvScore)

                            Else

                                If rvScoreFound = True Then

                                    If FindAssessment(DSSClientAssessmentList(rvScoreID).Assessment, rvAssessment.ScoreTypeCode, rvAssessment.AssessmentPhaseCode) = False Then
                                        DSSClientAssessmentList(rvScoreID).Assessment.Add(rvAssessment)
                                    End If

                                End If

                            End If
                        End If
                    End If

                End If

            Loop

            Dim rvOutletActivityId As Long
            ' The emergency-relief outlet activity id is looked up by its literal name against
            ' gOutletFilterName before the optional cancellation below.
            rvOutletActivityId = LookUpOrgOutletActivityID("Financial Crisis and Material Aid - Emergency Relief", gOutletFilterName)

            ' With gNoGroupsER set, cases of that activity are cancelled when they have
            ' unidentified clients or no linked clients. Only cases with identified members and no
            ' unidentified count stay active.
            If gNoGroupsER = True Then
                rvCount = DSSCaseList.Count - 1
                rvCaseID = 0
                Do Until rvCaseID > rvCount
                    If DSSCaseList(rvCaseID).OutletActivityId = rvOutletActivityId And (DSSCaseList(rvCaseID).TotalNumberOfUnidentifiedClients > 0 Or DSSCaseList(rvCaseID).LinkedClientsId.Count = 0) Then
                        DSSCaseList(rvCaseID).Cancel = True
                    End If
                    rvCaseID = rvCaseID + 1
                Loop
            End If

            Dim rvCasesRemoved As Integer
            rvCasesRemoved = 0


            rvCaseID = 0

            ' Removes cancelled cases that no session refers to. After RemoveAt, the index steps
            ' back so the element that slides into the freed slot is not skipped: with [A
            ' cancelled without sessions, B], A is removed and B is then read at index 0.
            ' Cancelled cases that have sessions stay in the list with Cancel still True.
            Do Until rvCaseID > DSSCaseList.Count - 1

                If rvCaseID > DSSCaseList.Count - 1 Then Exit Do

                If DSSCaseList(rvCaseID).Cancel = True Then

                    Dim rvFound As Boolean
                    rvFound = False

                    For Each rvSession In DSSSessionList
                        If rvSession.CaseId = DSSCaseList(rvCaseID).CaseId Then
                            rvFound = True
                            Exit For
                        End If
                    Next

                    If rvFound = False Then
                        DSSCaseList.RemoveAt(rvCaseID)
                        rvCaseID = rvCaseID - 1
                    End If

                    ' rvCasesRemoved counts every cancelled case met, whether it was removed or
                    ' kept.
                    rvCasesRemoved = rvCasesRemoved + 1

                End If

                rvCaseID = rvCaseID + 1

            Loop

            'look for client score without corresponding session and link it to client
            For Each tScore In DSSClientAssessmentList

                For Each tSession In DSSSessionList

                    Dim foundItem As Boolean = False

                    If tScore.CaseId <> tSession.CaseId And tScore.SessionId = tSession.SessionId Then
                        tScore.CaseId = tSession.CaseId
                        foundItem = True
                    End If

                    If tScore.CaseId = tSession.CaseId And tScore.SessionId = tSession.SessionId Then
                        Dim rvFoundClient As Boolean = False
                        For Each rvClient In tSession.SessionClientsID
                            If rvClient.ID = tScore.ClientId Then
                                rvFoundClient = True
                            End If
                        Next
                        If rvFoundClient = False And tSession.SessionClientsID.Count > 0 Then
                            tScore.ClientId = tSession.SessionClientsID(0).ID
                        ElseIf rvFoundClient = False Then
                            Dim rvClient As New linkedClient
                            rvClient.ID = tScore.ClientId
                            rvClient.ParticipationTypeCode = "CLIENT"
                            tSession.SessionClientsID.Add(rvClient)
                        End If
                        foundItem = True
                    End If

                    If foundItem = True Then
                        Exit For
                    End If

                Next

            Next

            ' With an activity filter, sessions whose case is missing or cancelled are flagged
            ' Cancel. So are clients that findClientInCase does not find in any case. All of them
            ' stay in their lists.
            If gFilterActivityID > 0 Then
                For Each tSession In DSSSessionList
                    Dim rvCase As New tableCase
                    If FoundCaseID(tSession.CaseId, rvCase) = False Or rvCase.Cancel = True Then
                        tSession.Cancel = True
                    End If
                Next
                For Each rvClient In DSSClientList
                    If findClientInCase(rvClient.ClientId) = False Then
                        rvClient.Cancel = True
                    End If
                Next
            End If

            For i As Long = 0 To DSSClientAssessmentList.Count - 1
                ' IsSupportClient is asked about this score's client and session. A non-zero
                ' result replaces ClientId, and 0 leaves it unchanged.
                Dim rvTempIDX2 As Long = IsSupportClient(DSSClientAssessmentList(i).ClientId, DSSClientAssessmentList(i).SessionId)
                If rvTempIDX2 <> 0 Then
                    DSSClientAssessmentList(i).ClientId = rvTempIDX2
                End If
            Next

            'search for all the clients who has session with scores. Clone the score and give it to other clients
            If gDuplicateClientScore = True Then
                ' Copies are gathered in rvTempScoreList and appended only after the scan, so
                ' DSSClientAssessmentList does not grow while it is being indexed. A copy goes to
                ' each CLIENT-role participant of a session with the same session id who is not
                ' the score's client, has no score for that session according to FindAssessmentCS,
                ' and appears in DSSClientListID.
                Dim rvTempScoreList As New List(Of tableScore)
                For i As Long = 0 To DSSClientAssessmentList.Count - 1
                    For j As Integer = 0 To DSSSessionList.Count - 1
                        If DSSClientAssessmentList(i).SessionId = DSSSessionList(j).SessionId Then
                            For k As Integer = 0 To DSSSessionList(j).SessionClientsID.Count - 1
                                If DSSSessionList(j).SessionClientsID(k).ID <> DSSClientAssessmentList(i).ClientId And DSSSessionList(j).SessionClientsID(k).ParticipationTypeCode = "CLIENT" Then
                                    If FindAssessmentCS(DSSSessionList(j).SessionClientsID(k).ID, DSSClientAssessmentList(i).SessionId) = False Then
                                        Dim rvTempScore As New tableScore()

                                        ' Each copy gets a new list holding the source score's
                                        ' assessment entries and the same case, session and
                                        ' hasOneScore values; only ClientId differs.
                                        rvTempScore.Assessment = New List(Of tableAssessment)
                                        For x As Integer = 0 To DSSClientAssessmentList(i).Assessment.Count - 1
                                            rvTempScore.Assessment.Add(DSSClientAssessmentList(i).Assessment(x))
                                        Next
                                        rvTempScore.ClientId = DSSSessionList(j).SessionClientsID(k).ID
                                        rvTempScore.CaseId = DSSClientAssessmentList(i).CaseId
                                        rvTempScore.hasOneScore = DSSClientAssessmentList(i).hasOneScore
                                        rvTempScore.SessionId = DSSClientAssessmentList(i).SessionId

                                        If DSSClientListID.Contains(rvTempScore.ClientId) = True Then
                                            rvTempScoreList.Add(rvTempScore)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next
                For x As Integer = 0 To rvTempScoreList.Count - 1
                    DSSClientAssessmentList.Add(rvTempScoreList(x))
                Next
            End If

        Catch ex As Exception

            ' Any exception shows its full text and ends the method. The lists keep what was added
            ' before the failure, and the stages after the failing point do not run.
            MessageBox.Show(ex.ToString)

        End Try

    End Sub

End Module

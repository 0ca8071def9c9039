Imports System.Collections.Generic
Imports Microsoft.VisualBasic.PowerPacks
Imports ZedGraph

Partial Module mdlAutoReport

    ''' <summary>
    ''' Builds the statistics report for one service form as an HTML string and returns the
    ''' service's display name. It returns "" when either report date is empty or the service form's
    ''' grid flag is "1", and Nothing when an exception is caught. With nList given, summary rows go
    ''' into nList and WB is left untouched. Without it, the finished HTML is written to WB.
    ''' Sections are driven by the service form's client, generic and group_clients flags.
    ''' </summary>
    Public Function GenerateAutoReportStats(ByRef WB As WebBrowser, serviceIDCode As String,
                                            Optional ByRef nList As ListView = Nothing) As Object
        LogDebug("START")
        Try
            ' The chart counters restart at zero for each report, because the image file names
            ' added after each summary are built from gPieGraphCount - 1 and gLineGraphCount - 1.
            gPieGraphCount = 0
            gLineGraphCount = 0
            ' gIncCount decides how each list summary is shown. At 0, a compact inline table is
            ' written. Above 0, the full table built by BuildTable is appended instead.
            gIncCount = GetIncrementCount()

            Dim filterGroup As String = "", HTML As String
            HTML = InitHTMLStyles()
            ' gExcelReport receives only the style header at this point. Later appends to HTML
            ' make a new string and do not reach it.
            gExcelReport = HTML

            ' The check runs before the wait message is shown, so this early return has nothing to
            ' hide. Or evaluates both Len calls, which is harmless here.
            If Len(gReportStartDate) = 0 Or Len(gReportEndDate) = 0 Then
                Return ""
            End If
            ShowWaitMessage("Generating report, please wait...", True, "")

            Dim dobField As String = ""
            ' Three slots are declared but only 0 and 1 are created. Slot 0 holds the client
            ' details form definition and slot 1 holds the service form definition. The field loop
            ' picks a slot through fieldIndex.
            Dim forms(2) As CustomForm
            Dim I, K As Integer
            Dim itemCount As Long
            Dim sID As String
            Dim Max As Long
            Dim fieldIndex As Integer
            Dim fieldPos As Long
            Dim fieldName As String
            Dim sSQL As String
            Dim encQSideField As String
            Dim itmCaption As String
            Dim allClients As List(Of Long)
            Dim clist2 As List(Of Long)
            Dim rptList As ListView
            Dim rptList2 As ListView
            Dim rpt As String
            Dim itemIndex As Integer
            Dim show As Boolean
            Dim isClients As Boolean
            Dim isGeneric As Boolean
            Dim includeMemberClient As Boolean
            Dim recCount As Integer

            For I = 0 To 1
                forms(I) = New CustomForm
            Next

            ' The client details definition supplies the date-of-birth field name. When no row is
            ' found, dobField stays "" and the Age section further down is skipped.
            SelQuery("SELECT data FROM tform WHERE idcode='" & InputEncrypt("tclientdetails", 2) & "'")
            If slsGetRow(0) Then
                forms(0).LoadData(InputGet("data", 2, True))
                dobField = forms(0).FindDOBField
            End If
            ' The select is closed before the next SelQuery, so each query starts on a fresh
            ' reader.
            InputCloseSelect()
            isClients = False
            sID = ""
            ' When no form row matches, isClients, isGeneric and includeMemberClient all keep
            ' their False defaults and sID stays "". In that case neither the client sections nor
            ' the general records sections are produced.
            SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt(serviceIDCode, 2) & "'")
            If slsGetRow(0) Then
                forms(1).LoadData(InputGet("data", 2, True))
                isClients = GetBool(InputGet("client", 2))
                isGeneric = GetBool(InputGet("generic", 2))
                sID = InputGet("cfields", 2)
                includeMemberClient = GetBool(InputGet("group_clients", 2))
                ' For these four service codes, group-member mode is switched off whatever the
                ' stored group_clients flag says.
                If serviceIDCode = "cid_c4f8151a57020" Then
                    includeMemberClient = False
                End If
                If serviceIDCode = "cid_10370a6531f260" Then
                    includeMemberClient = False
                End If
                If serviceIDCode = "cid_c55b06c5c83e6" Then
                    includeMemberClient = False
                End If
                If serviceIDCode = "cid_fef0c13e05568" Then
                    includeMemberClient = False
                End If
                ' Group-member mode counts clients listed on group services. So it turns the
                ' client sections on and the general records sections off.
                If includeMemberClient Then
                    isClients = True
                    isGeneric = False
                End If
            End If
            InputCloseSelect()

            ' A value of "1" in this key of the service form means no report is produced. The wait
            ' message must be hidden here because it was already shown at the top.
            If forms(1).LoadFieldKey(-1, &H829F, "glbShowGrid") = "1" Then
                MsgBox("No Report Available")
                ShowWaitMessage("", False, "")
                Return ""
            End If

            Dim ry As Short = 0
            Dim serviceName As String
            serviceName = GetFormNameFromIDCode(serviceIDCode)
            AddTitle(HTML, 22, serviceName)
            AddTitle(HTML, 10, "Statistics Report")
            AddLine(HTML, ry)
            ' The end date may carry a time, so it is compared with its time part removed. When
            ' start equals the end's date part, only a single report date is printed; otherwise
            ' the range is printed.
            If gReportStartDate <> RemoveTime(gReportEndDate) Then
                AddTitle(HTML, 12, "Reporting Period", 1)
                AddTitle(HTML, 12, DateFormat(gReportStartDate) + "   to   " + DateFormat(gReportEndDate))
            Else
                AddTitle(HTML, 12, "Report Date:  " + DateFormat(gReportStartDate))
            End If
            If Len(gOutletFilterName) > 0 Then
                AddLine(HTML, ry)
                AddText(HTML, ry, 12, "Records selected from office: " & gOutletFilterName)
                AddLine(HTML, ry)
            End If

            If Len(gFilterDescription) > 0 Then
                AddLine(HTML, ry)
                AddText(HTML, ry, 12, "This report has been filtered by the following criteria;", 1)

                AddLine(HTML, ry)
                AddText(HTML, ry, 12, gFilterDescription)
            End If

            allClients = New List(Of Long)
            clist2 = New List(Of Long)

            rptList = New ListView
            rptList2 = New ListView

            Dim pForm As String
            pForm = serviceIDCode
            Dim fList As String
            fList = SelAllColumn("tclientdetails", "d") & SelAllColumn(pForm, "s")
            fList = Mid(fList, 1, Len(fList) - 1)

            Dim rLinkClient As String
            ' A service record counts for a client in two ways: the record is shared to a group
            ' the client is linked to through tlink_client, or the record is unshared (shared_id
            ' '0') and its client_id is that client. With gIncludeRelatedCount off, only the
            ' direct client_id match is used. tlink_client still stays in each FROM list.
            rLinkClient = " ((tlink_client.group_id=" & pForm & ".shared_id AND tlink_client.client_id=tclientdetails.id) OR (" & pForm & ".shared_id='0' AND tclientdetails.id=" & pForm & ".client_id))"
            If gIncludeRelatedCount = False Then
                rLinkClient = "  (tclientdetails.id=" & pForm & ".client_id)"
            End If
            Dim rClientTest As String
            ' Client id 1 is the record that general records are filed under. Sections further
            ' down swap this test for id='1' to report those records alone.
            rClientTest = " AND tclientdetails.id<>'1' "
            Dim rFilterDateRange As String
            ' Both range bounds are inclusive, and dates are compared as text in the stored
            ' format.
            rFilterDateRange = " AND (" & pForm & ".date>='" & gReportStartDate & "' AND " & pForm & ".date<='" & gReportEndDate & "')"
            Dim rFilterDateRange2 As String
            ' This copy puts AND after the condition rather than before it, so it can open a WHERE
            ' clause that the join condition then follows.
            rFilterDateRange2 = " (" & pForm & ".date>='" & gReportStartDate & "' AND " & pForm & ".date<='" & gReportEndDate & "') AND"
            Dim rFilterDateStart As String
            rFilterDateStart = " AND (" & pForm & ".date<'" & gReportStartDate & "')"

            Dim filter As String
            filter = ""
            ' The office filter is qualified with the service table name, so it restricts service
            ' records, not client rows.
            If Len(gOutletFilter) > 0 Then
                filter = " AND " & pForm & "." & gOutletFilter
            End If

            ' bool_op and bool_op_b are scratch marks kept on every client row and left behind by
            ' earlier runs. They must be cleared before this run sets them. bool_op_b marks
            ' clients in the report set and bool_op marks clients registered before the period.
            ExeQuery("UPDATE tclientdetails SET bool_op='0'")
            ExeQuery("UPDATE tclientdetails SET bool_op_b='0'")

            If isClients Then
                'get the selected clients
                If Len(gOutletFilter) > 0 Then
                    filter = " AND " & pForm & "." & gOutletFilter
                End If

                AddLine(HTML, ry)
                AddTitle(HTML, 16, "Client Status")
                AddLine(HTML, ry)
                ShowWaitMessage("Generating report, please wait...", True, "Total Clients")

                ' DoEvents lets the wait message repaint. Any open select is closed before the
                ' connection is dropped and reopened.
                Application.DoEvents()
                InputCloseSelect()
                Disconnect()
                Reconnect()

                ' filterGroup is passed on to GetAges and MakeDropdownList so they can repeat the
                ' same client selection. It stays "" when the client sections are off.
                filterGroup = rLinkClient & rFilterDateRange & rClientTest & filter & gFilterSQL

                Dim cList As String

                If includeMemberClient = False Then
                    ' In normal mode, the report set is every distinct client joined to a service
                    ' record in the period, after the id-1 exclusion, the office filter,
                    ' gFilterSQL and gFilterGroupSQL are applied.
                    cList = "SELECT DISTINCT tclientdetails.id FROM tclientdetails ," & pForm & ",tlink_client WHERE " _
                            & rFilterDateRange2 _
                            & rLinkClient _
                            & rClientTest _
                            & filter _
                            & gFilterSQL _
                            & gFilterGroupSQL

                    SelQuery(cList)
                    While slsGetRow(0)
                        allClients.Add(Val(InputGet("id")))
                    End While
                End If

                If includeMemberClient Then

                    ' now get available groups, override empty clients
                    Dim reducedFilter As String = ""
                    Dim filteredClientIds As New List(Of Long)
                    ' Only the part of gFilterSQL from the first "tclientdetails" onward is kept.
                    ' Mid is 1-based, hence cPos + 1. For " AND tclientdetails.x='y'", cPos is 5
                    ' and the kept text is "tclientdetails.x='y'", which can follow WHERE
                    ' directly. When no such text is found, reducedFilter stays "" and no client
                    ' filter applies.
                    Dim cPos = gFilterSQL.IndexOf("tclientdetails")
                    Dim serviceDetailPos As Integer = gFilterSQL.IndexOf(pForm)
                    If cPos >= 0 Then
                        reducedFilter = Mid(gFilterSQL, cPos + 1)
                        cList = "SELECT id FROM tclientdetails WHERE " & reducedFilter
                        SelQuery(cList)
                        While slsGetRow(0)
                            filteredClientIds.Add(Val(InputGet("id", 0)))
                        End While
                    End If

                    ' if we have service details in the clause, extract only those groups with the service detail fields filtered.
                    ' otherwise extract all groups, and add them if no other client field filters.
                    If serviceDetailPos >= 0 Then
                        ' When gFilterSQL refers to service table columns, the service table is
                        ' joined so those conditions can be evaluated against each group service.
                        cList = "SELECT group_clients FROM tgservice," & pForm & " WHERE " & pForm & ".group_id=tgservice.id AND tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "'" & gFilterSQL & gFilterGroupSQL
                    Else
                        cList = "SELECT group_clients FROM tgservice WHERE (group_clients IS NOT NULL OR group_clients<>'') AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'" & gFilterGroupSQL
                    End If
                    SelQuery(cList)
                    While slsGetRow(0)
                        ' group_clients holds bracketed ids separated by commas. For "[12],[15]",
                        ' removing the brackets gives "12,15", which splits into 12 and 15.
                        Dim glist As String = InputGet("group_clients")
                        If Not IsNothing(glist) AndAlso glist.Length > 0 Then
                            glist = Replace(glist, "[", "")
                            glist = Replace(glist, "]", "")
                            Dim gItems = glist.Split(","c)
                            For ii As Integer = 0 To gItems.GetUpperBound(0)
                                Dim gi As Long = Val(gItems(ii))
                                ' An id is added once only. It is kept when no client filter was
                                ' found, or when it is among the ids that matched the client
                                ' filter.
                                If Not allClients.Contains(gi) And (filteredClientIds.Contains(gi) Or reducedFilter.Length = 0) Then
                                    allClients.Add(gi)
                                End If
                            Next
                        End If
                    End While
                End If
                ' The report set is marked with bool_op_b in batches of up to 40 ids, each batch
                ' one UPDATE with an OR chain. For 95 clients, updates run at ii = 39, 79 and 94,
                ' covering 40, 40 and 15 ids. An empty list runs no update, so no client is
                ' marked.
                Dim cCount As Integer = 0
                Dim building As String = ""
                For ii As Integer = 0 To allClients.Count - 1
                    If cCount = 0 Then
                        building = "UPDATE tclientdetails SET bool_op_b='1' WHERE tclientdetails.id='" & JStrL(allClients(ii)) & "'"
                    Else
                        building &= " OR tclientdetails.id='" & JStrL(allClients(ii)) & "'"
                    End If
                    cCount += 1
                    If cCount = 40 Or ii = allClients.Count - 1 Then
                        cCount = 0
                        ExeQuery(building)
                    End If
                Next
                recCount = allClients.Count
                If Not IsNothing(nList) Then
                    ' "Field Name" is added only to an empty list. Each call then appends four
                    ' more columns, so one list can collect columns for several services side by
                    ' side.
                    If nList.Columns.Count = 0 Then
                        nList.Columns.Add("Field Name")
                    End If
                    nList.Columns.Add(serviceName)
                    nList.Columns.Add("Clients")
                    nList.Columns.Add("New Clients")
                    nList.Columns.Add("Occurrences")
                End If

                AddText(HTML, ry, 12, "The total number of clients accessing " & serviceName & " in the reporting period:" & vbTab & vbTab & JStrL(recCount))
                Dim totalClientsToOtherService As Long
                totalClientsToOtherService = 0
                ' GetAccessingOtherServices fills rptList2 and returns the total. That total and
                ' table are printed in the other-services section after the related-client counts.
                If gReportAccessOtherService Then
                    totalClientsToOtherService = GetAccessingOtherServices(rptList, serviceIDCode, rptList2)
                End If

                AddToGlobalList(nList, "[Total Clients]", "", JStrL(recCount), "", "")

                ShowWaitMessage("Generating report, please wait...", True, "New Clients")
                Application.DoEvents()
                InputCloseSelect()
                Disconnect()
                Reconnect()

                ' Clients whose own date falls before the period are marked as existing. New
                ' clients are the marked report-set clients not flagged as existing. With 30 in
                ' the set and 12 new, existing is 30 - 12 = 18, taken from recCount rather than
                ' queried.
                ExeQuery("UPDATE tclientdetails SET bool_op='1' WHERE date<'" & gReportStartDate & "'")
                SelQuery("SELECT id FROM tclientdetails WHERE bool_op!='1' AND bool_op_b='1'")
                While slsGetRow(0)
                    clist2.Add(Val(InputGet("id")))
                End While

                AddText(HTML, ry, 12, "New Clients:" & vbTab & vbTab & JStrL(clist2.Count) _
                        & "&nbsp;&nbsp;&nbsp;  Existing Clients:" & vbTab & JStrL(recCount - clist2.Count))
                AddToGlobalList(nList, "[New Clients]", "", JStrL(clist2.Count), "", "")
                AddToGlobalList(nList, "[Existing Clients]", "", JStrL(recCount - clist2.Count), "", "")

                Dim tg As Long = 0
                ' SUM yields a single row, so the loop keeps that one value. It totals
                ' num_u_clients over group services filed under client id 1 in the period, and the
                ' line is printed only when the total is above zero.
                SelQuery("SELECT sum(num_u_clients) as tgrouped FROM tgservice WHERE client_id='1' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'")
                While slsGetRow(0)
                    tg = Val(InputGet("tgrouped"))
                End While
                If tg > 0 Then
                    AddText(HTML, ry, 12, "The total number of grouped clients accessing " & serviceName & " in the reporting period:" & vbTab & vbTab & JStrL(tg))
                End If

                AddLine(HTML, ry)
                If includeMemberClient = False Then
                    AddText(HTML, ry, 12, "Related Clients", 1)
                    AddLine(HTML, ry)
                End If

                Application.DoEvents()
                Dim groups As New List(Of Long)
                ' GROUP BY group_id gives one row per group that has at least one report-set
                ' client linked to it. These group ids then limit the unidentified dependent and
                ' partner counts.
                sSQL = "SELECT tclientdetails.id,tlink_client.client_id,group_id FROM tclientdetails,tlink_client WHERE bool_op_b='1' AND tlink_client.client_id=tclientdetails.id GROUP BY group_id"
                SelQuery(sSQL)
                While slsGetRow(0)
                    groups.Add((Val(InputGet("group_id"))))
                End While

                Dim ReportItems As New List(Of ReportNode)
                If includeMemberClient = False Then
                    AddReportItems("Number of Unidentified Dependents per family", "string", False, ReportItems, "", "")
                    AddReportItems("Unidentified Partners", "string", False, ReportItems, "", "")
                    ' The dependent buckets are seeded with keys 1 to 10 before any counting.
                    For jj As Integer = 1 To 10
                        InitItem("Number of Unidentified Dependents per family", JStrL(jj), ReportItems)
                    Next

                    Dim tdependants As Long
                    Dim depCount As String
                    Dim gglist As String
                    ' Dependents that are not linked to a client record are summed per group over
                    ' add_count, with link_type matched in its encrypted form. A report group
                    ' whose total is 3 adds one to bucket "3" and adds 3 to tdependants.
                    sSQL = "SELECT TOTAL(add_count) as tot,group_id FROM tlink_client WHERE client_id='GENERIC' AND link_type='" & InputEncrypt("Dependent", 1) & "' GROUP BY group_id"
                    SelQuery(sSQL)
                    While slsGetRow(0)
                        gglist = InputGet("group_id")
                        If groups.Contains(Val(gglist)) Then
                            depCount = InputGet("tot")
                            tdependants += Val(depCount)
                            CountItem("Number of Unidentified Dependents per family", JStrL(Val(depCount)), ReportItems)
                        End If
                    End While

                    'Partners
                    sSQL = "SELECT * FROM tlink_client WHERE client_id='GENERIC' AND link_type='" & InputEncrypt("Partner", 1) & "'"
                    InitItem("Unidentified Partners", "Partner", ReportItems)
                    SelQuery(sSQL)
                    While slsGetRow(0)
                        If groups.Contains(Val(InputGet("group_id"))) Then
                            CountItem("Unidentified Partners", "Partner", ReportItems)
                        End If
                    End While
                    ' Indices follow the order of the AddReportItems calls above: 0 is the
                    ' dependent buckets and 1 is the partners.
                    AddListItem(HTML, ry, ReportItems(0))
                    AddText(HTML, ry, 8, "Total Unidentified Dependents: " & JStrL(tdependants), 1)
                    AddListItem(HTML, ry, ReportItems(1))

                    AddLine(HTML, ry)
                End If

                If gReportAccessOtherService Then

                    AddText(HTML, ry, 12, "Clients accessing other Services", 1)
                    AddText(HTML, ry, 12, "Total Clients accessing other Services: " & vbTab & JStrL(totalClientsToOtherService))
                    ' The table of other services is added only when at least one client accessed
                    ' another service. rptList2 was filled much earlier, in the total clients
                    ' step.
                    If totalClientsToOtherService > 0 Then
                        AddLine(HTML, ry)
                        BuildTable(rptList2, HTML)
                    End If
                End If

                AddLine(HTML, ry)
                'Case repeats
                ShowWaitMessage("Generating report, please wait...", True, "Case Occurences")
                ' ReportItems is reused, so it is cleared and its indices restart at 0 for the
                ' case, referral and reason items.
                ReportItems.Clear()
                Dim clientIDs As New List(Of Long)
                If includeMemberClient = False Then
                    AddReportItems("Case Repeats", "string", False, ReportItems, "", "")
                    AddReportItems("Referral Source", "string", False, ReportItems, "", "")
                    AddReportItems("Reason For Assistance", "string", False, ReportItems, "", "")
                    For jj As Integer = 1 To 10
                        InitItem("Case Repeats", JStrL(jj), ReportItems)
                    Next
                    ' Each row pairs a group service for this service form with a service record
                    ' in the period. Every row adds its client id to clientIDs, one referral
                    ' source count, and one count per assistance code.
                    sSQL = "SELECT tgservice.client_id,ref_source,reasons_for_assistance FROM tgservice,tclientdetails," & pForm & " WHERE " & pForm & ".group_id=tgservice.id AND tclientdetails.id=tgservice.client_id AND form_idcode='" & InputEncrypt(serviceIDCode, 2) & "' AND tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "'" & gFilterSQL & gFilterGroupSQL
                    SelQuery(sSQL)
                    Dim rNum As String
                    rNum = ""
                    While slsGetRow(0)
                        clientIDs.Add(Val(InputGet("client_id")))
                        CountItem("Referral Source", LookUpName("ReferralSource", InputGet("ref_source")), ReportItems)
                        Dim codes As String = InputGet("reasons_for_assistance")
                        Dim startPos As Integer = 0
                        ' getNextAssistanceCode moves startPos along the codes string and returns
                        ' False when no code is left. Each code has its "@" characters removed
                        ' before being looked up and counted.
                        If getNextAssistanceCode(startPos, codes, rNum) Then
                            Do
                                rNum = Replace(rNum, "@", "")
                                CountItem("Reason For Assistance", LookUpName("ReasonForAssistance", rNum), ReportItems)
                            Loop While getNextAssistanceCode(startPos, codes, rNum)
                        End If
                    End While
                    ' Each report-set client is bucketed by how often its id appears in clientIDs.
                    ' A client in 3 rows adds one to bucket "3", and a client in no row adds to
                    ' bucket "0".
                    For Each ccID In allClients
                        CountItem("Case Repeats", JStrL(CountFoundInList(ccID, clientIDs)), ReportItems)
                    Next
                    ' The items are written in this order: referral sources (1), reasons (2), then
                    ' case repeats (0).
                    AddListItem(HTML, ry, ReportItems(1))
                    AddListItem(HTML, ry, ReportItems(2))
                    AddText(HTML, ry, 12, "Case repeats per Client")
                    AddListItem(HTML, ry, ReportItems(0))
                End If

                Dim tempList As New ListView

                ShowWaitMessage("Generating report, please wait...", True, "Session Occurences")
                ' now get per client number of repeats
                If includeMemberClient = False Then
                    AddText(HTML, ry, 12, "Sessions repeats per Client")
                    ReportItems.Clear()
                    AddReportItems("Session Repeats", "string", False, ReportItems, "", "")
                    For jj As Integer = 1 To 10
                        InitItem("Session Repeats", JStrL(jj), ReportItems)
                    Next

                    clientIDs.Clear()
                    ' Session rows are read straight from the service table; only gFilterGroupSQL
                    ' is appended here, not gFilterSQL. Each report-set client is then bucketed by
                    ' how many of these rows carry its id.
                    sSQL = "SELECT client_id FROM " & serviceIDCode & "  WHERE date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'" & gFilterGroupSQL
                    SelQuery(sSQL)
                    While slsGetRow(0)
                        clientIDs.Add(Val(InputGet("client_id")))
                    End While
                    For Each ccID In allClients
                        CountItem("Session Repeats", JStrL(CountFoundInList(ccID, clientIDs)), ReportItems)
                    Next
                    AddListItem(HTML, ry, ReportItems(0))
                End If

            End If

            Dim culist As String = ""
            Dim ClientService As Boolean = False
            Dim isMathOK As Boolean
            Dim shadeGroup As String = ""
            ' go through the total clients, and any sub items
            For G = 0 To 2
                fieldIndex = G
                If G > 1 Then
                    fieldIndex = 1
                End If
                If (G = 0 And isClients) Or (G = 1 And isClients) Or (G = 2 And isGeneric) Then
                    AddLine(HTML, ry)

                    If (G = 1 Or G = 2) Then
                        If G = 1 Then
                            HTML &= "<br />"
                            AddTitle(HTML, 16, "Client Service Characteristics")
                            ShowWaitMessage("Client Service Characteristics", True, "")
                            ' rClientTest and ClientService are set per pass. ClientService True
                            ' marks the general records pass, whose tables carry occurrence counts
                            ' only.
                            rClientTest = " AND tclientdetails.id<>'1'"
                            ClientService = False
                        Else
                            HTML &= "<br />"
                            AddTitle(HTML, 16, "General Records Service Characteristics")
                            ShowWaitMessage("General Records Service Characteristics", True, "")
                            shadeGroup = "[GR]"
                            rClientTest = " AND tclientdetails.id='1'"
                            ClientService = True
                        End If
                        AddLine(HTML, ry)

                        ' add generic values
                        Dim clientCount As String = ""
                        Dim occurCount As String = ""
                        ' Cases are counted as distinct group ids, sessions as distinct service
                        ' record ids, and unique days as distinct dates. In group-member mode a
                        ' client matches when its bracketed id appears inside the group service's
                        ' group_clients.
                        If includeMemberClient Then
                            'ignore dependents etc...
                            sSQL = "SELECT COUNT(DISTINCT " & pForm & ".group_id) as cnt FROM " & pForm & ",tgservice,tclientdetails WHERE tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & pForm & ".group_id AND " & pForm & ".date>='" & gReportStartDate & "' AND " & pForm & ".date<='" & gReportEndDate & "'" & gFilterSQL & gFilterGroupSQL
                        Else
                            sSQL = "SELECT  COUNT(DISTINCT " & pForm & ".group_id) as cnt FROM tclientdetails ," & pForm & ",tlink_client WHERE " _
                            & rFilterDateRange2 _
                            & rLinkClient _
                            & rClientTest _
                            & filter _
                            & gFilterSQL _
                            & gFilterGroupSQL
                        End If
                        SelQuery(sSQL)
                        If slsGetRow(0) Then
                            clientCount = InputGet("cnt")
                            AddText(HTML, ry, 12, "The number of " & serviceName & " Cases:" & vbTab & vbTab & clientCount)
                        End If
                        InputCloseSelect()

                        If includeMemberClient Then
                            'ignore dependents etc...
                            sSQL = "SELECT COUNT(DISTINCT " & pForm & ".id) as cnt FROM " & pForm & ",tgservice,tclientdetails WHERE " & pForm & ".date>='" & gReportStartDate & "' AND " & pForm & ".date<='" & gReportEndDate & "'AND tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & pForm & ".group_id " & gFilterSQL & gFilterGroupSQL
                        Else
                            sSQL = "SELECT  COUNT(DISTINCT " & pForm & ".id) as cnt FROM tclientdetails ," & pForm & ",tlink_client WHERE " _
                            & rFilterDateRange2 _
                            & rLinkClient _
                            & rClientTest _
                            & filter _
                            & gFilterSQL _
                            & gFilterGroupSQL

                        End If
                        SelQuery(sSQL)
                        If slsGetRow(0) Then
                            occurCount = InputGet("cnt")
                            ' The sessions line is left out when it equals the case count. With 20
                            ' cases and 20 sessions, only the case count is printed.
                            If Val(clientCount) <> Val(occurCount) Then
                                AddText(HTML, ry, 12, "The number of Sessions:" & vbTab & vbTab & vbTab & occurCount)
                            End If
                        End If
                        InputCloseSelect()
                        AddLine(HTML, ry)
                        If includeMemberClient Then
                            'ignore dependents etc...
                            sSQL = "SELECT COUNT(DISTINCT  DATE(" & pForm & ".date)) as cnt FROM " & pForm & ",tgservice,tclientdetails WHERE " & pForm & ".date>='" & gReportStartDate & "' AND " & pForm & ".date<='" & gReportEndDate & "' AND tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & pForm & ".group_id " & gFilterSQL & gFilterGroupSQL
                        Else
                            sSQL = "SELECT  COUNT(DISTINCT  DATE(" & pForm & ".date)) as cnt FROM tclientdetails ," & pForm & ",tlink_client WHERE " _
                            & rFilterDateRange2 _
                            & rLinkClient _
                            & rClientTest _
                            & filter _
                            & gFilterSQL _
                            & gFilterGroupSQL
                        End If

                        SelQuery(sSQL)
                        If slsGetRow(0) Then
                            AddText(HTML, ry, 12, "The number of unique days:" & vbTab & vbTab & JStrL(CLng(InputGet("cnt"))))
                        End If
                        InputCloseSelect()


                    Else
                        ' Pass 0 always excludes client id 1. The Age block runs only when a
                        ' date-of-birth field was found in the client details form.
                        rClientTest = " AND tclientdetails.id<>'1'"
                        HTML &= "<br />"
                        AddTitle(HTML, 16, "Client Characteristics")
                        'put in the ages
                        If Len(dobField) > 0 Then
                            AddLine(HTML, ry)
                            AddText(HTML, ry, 12, "Age", 1)
                            'get the limit buckets
                            Dim limits As String
                            Dim lclist As New ListView

                            ' Age brackets normally come from the service form's setting. When
                            ' nList is given, they are read from the client details form instead.
                            limits = forms(1).LoadFieldKey(-1, &H83D6, "glbAgeBrackets")
                            If Not IsNothing(nList) Then
                                limits = forms(0).LoadFieldKey(-1, &H83D6, "glbAgeBrackets")
                            End If

                            ShowWaitMessage("Generating report, please wait...", True, "Age")

                            Application.DoEvents()

                            ' GetAges fills rptList and lclist. An empty lclist means the rptList
                            ' table is shown; otherwise lclist is shown and also copied into
                            ' nList.
                            GetAges(dobField, rptList, limits, lclist, pForm, allClients, clist2, filterGroup, includeMemberClient)
                            If lclist.Items.Count = 0 Then
                                BuildTable(rptList, HTML)
                            Else
                                BuildTable(lclist, HTML, True)
                                AddToGlobalList(nList, "[Age]")
                                AddToGlobalListList(nList, "[Age]", lclist, True)
                            End If

                            If gGraphOn = 1 Then
                                AddLine(HTML, ry)
                                AddLine(HTML, ry)
                                AddImage("agegraph.png", HTML)
                            End If
                            AddLine(HTML, ry)
                        End If
                    End If

                    AddLine(HTML, ry)

                    ' cycle through the fields, if any varible clients do it
                    itemCount = forms(fieldIndex).LoadFieldKey(-1, &H52EE, "glbField_Count")
                    Dim dOpen As String
                    Dim dClose As String
                    dOpen = ""
                    dClose = ""
                    ' Only service forms are scanned for fields labelled "Opened Case Date" and
                    ' "Closed Case Date". If several fields carry the same label, the last one
                    ' found is used.
                    If fieldIndex = 1 Then
                        For ii As Long = 0 To itemCount - 1
                            If forms(fieldIndex).LoadFieldKey(ii, &H5C5D, "LabelName") = "Opened Case Date" Then
                                dOpen = forms(fieldIndex).LoadFieldKey(ii, &HFE94, "FieldName")
                            End If
                            If forms(fieldIndex).LoadFieldKey(ii, &H5C5D, "LabelName") = "Closed Case Date" Then
                                dClose = forms(fieldIndex).LoadFieldKey(ii, &HFE94, "FieldName")
                            End If
                        Next
                    End If
                    ' New cases are service records in the period whose open-date field also falls
                    ' in the period. These counts always use the normal client join, even in
                    ' group-member mode.
                    If dOpen.Length > 0 Then
                        ShowWaitMessage("Generating report, please wait...", True, "Case Open")
                        Application.DoEvents()
                        sSQL = "SELECT  COUNT(DISTINCT " & pForm & ".id) as cnt FROM tclientdetails ," & pForm & ",tlink_client WHERE " _
                            & rFilterDateRange2 _
                            & rLinkClient _
                            & rClientTest _
                            & filter _
                            & gFilterSQL _
                            & " AND " & dOpen & ">='" & gReportStartDate & "' AND " & dOpen & "<='" & gReportEndDate & "'" _
                            & gFilterGroupSQL
                        SelQuery(sSQL)
                        If slsGetRow(0) Then
                            AddText(HTML, ry, 12, "Number of new cases opened: " & vbTab & vbTab & InputGet("cnt"))
                        Else
                            AddText(HTML, ry, 12, "Number of new cases opened: 0")
                        End If
                        InputCloseSelect()
                    End If

                    ' Existing cases are records in the period with an empty close-date field.
                    ' Closed cases are those whose close-date field falls in the period. When no
                    ' row comes back, 0 is printed.
                    If dClose.Length > 0 Then
                        ShowWaitMessage("Generating report, please wait...", True, "Case Closed")
                        Application.DoEvents()

                        ' unchanged clients even if a client is closed
                        sSQL = "SELECT  COUNT(DISTINCT " & pForm & ".id) as cnt FROM tclientdetails ," & pForm & ",tlink_client WHERE " _
                            & rFilterDateRange2 _
                            & rLinkClient _
                            & rClientTest _
                            & filter _
                            & gFilterSQL _
                            & " AND " & dClose & "=''" _
                            & gFilterGroupSQL
                        SelQuery(sSQL)
                        If slsGetRow(0) Then
                            AddText(HTML, ry, 12, "Number of existing cases: " & vbTab & vbTab & InputGet("cnt"))
                        Else
                            AddText(HTML, ry, 12, "Number of existing cases: 0")
                        End If
                        InputCloseSelect()

                        sSQL = "SELECT  COUNT(DISTINCT " & pForm & ".id) as cnt FROM tclientdetails ," & pForm & ",tlink_client WHERE " _
                            & rFilterDateRange2 _
                            & rLinkClient _
                            & rClientTest _
                            & filter _
                            & gFilterSQL _
                            & " AND " & dClose & ">='" & gReportStartDate & "' AND " & dClose & "<='" & gReportEndDate & "'" _
                            & gFilterGroupSQL
                        SelQuery(sSQL)
                        If slsGetRow(0) Then
                            AddText(HTML, ry, 12, "Number of closed cases: " & vbTab & vbTab & InputGet("cnt"))
                        Else
                            AddText(HTML, ry, 12, "Number of closed cases: 0")
                        End If
                        InputCloseSelect()
                    End If
                    'get the maximum order for left and right columns
                    Dim Max3(2) As Long
                    Max3(0) = 0
                    Max3(1) = 0
                    For ii As Long = 0 To itemCount - 1
                        If forms(fieldIndex).LoadFieldKey(ii, &H6285, "RightSide") = False Then
                            Max3(0) = Math.Max(Max3(0), Val(forms(fieldIndex).LoadFieldKey(ii, &H362D, "Order")))
                        Else
                            Max3(1) = Math.Max(Max3(1), Val(forms(fieldIndex).LoadFieldKey(ii, &H362D, "Order")))
                        End If
                    Next
                    isMathOK = False
                    For K = 0 To 1
                        For Max = Max3(K) To 0 Step -1
                            'step throught the list by order
                            fieldPos = forms(fieldIndex).FindFieldByOrder(K, Max)
                            ' FindFieldByOrder returns a negative position when no field has that
                            ' order. Only fields whose FieldDelete key is "0" are reported.
                            If fieldPos >= 0 And forms(fieldIndex).LoadFieldKey(fieldPos, &H72DD, "FieldDelete") = "0" Then
                                Select Case G
                                    Case 0
                                        fieldName = forms(fieldIndex).LoadFieldKey(fieldPos, &HFE94, "FieldName")

                                        ' Client detail fields are qualified with tclientdetails
                                        ' and service fields with the service table name.
                                        ' encQSideField is that qualified name, used to match
                                        ' gCustomReportFields.
                                        encQSideField = "tclientdetails." + fieldName
                                    Case Else
                                        fieldName = forms(fieldIndex).LoadFieldKey(fieldPos, &HFE94, "FieldName")
                                        encQSideField = pForm & "." & fieldName

                                End Select
                                ' And binds tighter than Or, so there are two cases. Without
                                ' nList, pass 0 fields are kept only when their name occurs in the
                                ' service's cfields text, and passes 1 and 2 keep every field.
                                ' With nList, a field is kept only when its qualified name is a
                                ' whole entry of gCustomReportFields. The added commas make
                                ' ",s.x," match but not ",s.xy,".
                                If IsNothing(nList) And (InStr(sID, fieldName) > 0 Or G > 0) Or Not IsNothing(nList) And InStr("," & gCustomReportFields, "," & encQSideField & ",") > 0 Then
                                    rpt = forms(fieldIndex).LoadFieldKey(fieldPos, &H1275, "FieldType")
                                    Dim relFormat As String = forms(fieldIndex).LoadFieldKey(fieldPos, &HEBFB, "Format")
                                    'make a list for each list item
                                    If rpt = "Check Box" Or rpt = "Start Group" Then
                                        isMathOK = True
                                    Else
                                        isMathOK = False
                                    End If
                                    show = False

                                    itmCaption = forms(fieldIndex).LoadFieldKey(fieldPos, &H5C5D, "LabelName")

                                    ' The last two characters of the caption are read as a number.
                                    ' For "Child 2", val1 is " 2" and valNum is 2. Only number 1
                                    ' starts a new list; higher numbers keep the list built by the
                                    ' previous field.
                                    itemIndex = Math.Max(1, itmCaption.Length - 1)
                                    Dim val1 As String = Mid(itmCaption, itemIndex)
                                    Dim valNum As Integer = Val(val1)
                                    If valNum >= "1" Then
                                        If valNum = 1 Then
                                            rptList = New ListView
                                        End If
                                        show = True

                                        ' The field one order lower is the next one visited. If it
                                        ' is not a drop-down, this field ends the numbered run:
                                        ' show turns False and the number is cut from the caption.
                                        ' Str(2) is " 2", so "Child 2" (7 characters) becomes
                                        ' "Child".
                                        itemIndex = forms(fieldIndex).FindFieldByOrder(K, Max - 1)
                                        If forms(fieldIndex).LoadFieldKey(itemIndex, &H1275, "FieldType") <> "Drop Down Menu" Then
                                            show = False
                                            itmCaption = Trim(Mid(itmCaption, 1, itmCaption.Length - Str(Val(val1)).Length))
                                        End If
                                        '  the default below applies to RI
                                    Else
                                        rptList = New ListView
                                    End If
                                    ' Drop-downs, check boxes, start groups and both check list
                                    ' types are summarised. A numbered field whose run continues
                                    ' (show True) adds its rows without a heading and is not
                                    ' printed yet.
                                    If rpt = "Drop Down Menu" Or isMathOK Or rpt = "Check List S" Or rpt = "Check List M" Then
                                        'make lists for DD, C, MC
                                        If show = False Then
                                            AddText(HTML, ry, 12, itmCaption, 1)
                                        End If
                                        ShowWaitMessage("Generating report, please wait...", True, itmCaption)
                                        Application.DoEvents()
                                        MakeDropdownList(isMathOK, fieldIndex, itmCaption, fieldName, forms(fieldIndex).IsEncrypted(CInt(fieldPos)), pForm, rptList, ClientService, allClients, clist2, filterGroup, includeMemberClient)

                                        ' The last row added is removed, so a run of numbered
                                        ' fields leaves only the final field's closing row.
                                        If show = True Then
                                            'remove the general field name
                                            rptList.Items.RemoveAt(rptList.Items.Count - 1)
                                        End If

                                        ' Output happens only when show is False, which covers
                                        ' ordinary fields and the last field of a numbered run.
                                        If show = False Then
                                            If isMathOK Then
                                                ' Check box summaries read rows 0 and 1 as checked
                                                ' and unchecked. The sub-item columns differ per
                                                ' pass: pass 0 has total and new clients, client
                                                ' service has occurrences, total and new clients,
                                                ' and general records has occurrences only.
                                                If gIncCount = 0 Then
                                                    Dim tabel As String = ""
                                                    If G = 0 Then
                                                        tabel = "<b>Checked</b>" & "&nbsp;&nbsp;&nbsp;" &
                                                                "Total Clients: " & rptList.Items(0).SubItems(1).Text & "&nbsp;&nbsp;" &
                                                                "New Clients: " & rptList.Items(0).SubItems(2).Text &
                                                                "&nbsp;&nbsp;&nbsp;<b>Unchecked</b>" & "&nbsp;&nbsp;&nbsp;" &
                                                                "Total Clients: " & rptList.Items(1).SubItems(1).Text & "&nbsp;&nbsp;" &
                                                                "New Clients: " & rptList.Items(1).SubItems(2).Text
                                                    ElseIf Not ClientService Then
                                                        tabel = "<b>Checked</b>" & "&nbsp;&nbsp;&nbsp;" &
                                                                "Occurrences: " & rptList.Items(0).SubItems(1).Text & "&nbsp;&nbsp;" &
                                                                "Total Clients: " & rptList.Items(0).SubItems(2).Text & "&nbsp;&nbsp;" &
                                                                "New Clients: " & rptList.Items(0).SubItems(3).Text &
                                                                "&nbsp;&nbsp;&nbsp;<b>Unchecked</b>" & "&nbsp;&nbsp;&nbsp;" &
                                                                "Occurrences:" & rptList.Items(1).SubItems(1).Text & "&nbsp;&nbsp;" &
                                                                "Total Clients: " & rptList.Items(1).SubItems(2).Text & "&nbsp;&nbsp;" &
                                                                "New Clients: " & rptList.Items(1).SubItems(3).Text
                                                    Else
                                                        tabel = "<b>Checked</b>" & "&nbsp;&nbsp;&nbsp;" &
                                                                "Occurrences: " & rptList.Items(0).SubItems(1).Text &
                                                                "&nbsp;&nbsp;&nbsp;<b>Unchecked</b>" & "&nbsp;&nbsp;&nbsp;" &
                                                                "Occurrences:" & rptList.Items(1).SubItems(1).Text
                                                    End If
                                                    If tabel.Length = 0 Then
                                                        tabel = "No Records"
                                                    End If
                                                    AddText(HTML, ry, 14, tabel, , True)
                                                End If
                                            ElseIf gIncCount = 0 Then
                                                Dim tabel As String
                                                tabel = ""
                                                tabel = tabel & "<table>"
                                                Dim itV As Long = 0
                                                Dim itN As Long = 0
                                                Dim itC As Long = 0
                                                ' Every row except the last is listed. For service
                                                ' passes, TOTAL sums the listed rows other than
                                                ' "NIL". Rows A(5), B(3) and NIL(2) give TOTAL
                                                ' occurrences 8.
                                                For tn = 0 To rptList.Items.Count - 2
                                                    If G = 0 Then
                                                        tabel = tabel & "<tr>" &
                                                                "<td>" & "<b>" & rptList.Items(tn).SubItems(0).Text & "</b></td>" &
                                                                "<td>" & " Total Clients: " & rptList.Items(tn).SubItems(1).Text & "</td>" &
                                                                "<td>" & "New Clients: " & rptList.Items(tn).SubItems(2).Text & "</td>" &
                                                                "</tr>"
                                                    ElseIf Not ClientService Then
                                                        tabel = tabel & "<tr>" &
                                                                "<td>" & "<b>" & rptList.Items(tn).SubItems(0).Text & "</b></td>" &
                                                                "<td>" & " Occurrences: " & rptList.Items(tn).SubItems(1).Text & "</td>" &
                                                                "<td>" & "Total Clients: " & rptList.Items(tn).SubItems(2).Text & "</td>" &
                                                                "<td>" & "New Clients: " & rptList.Items(tn).SubItems(3).Text & "</td>" &
                                                                "</tr>"
                                                        If rptList.Items(tn).SubItems(0).Text <> "NIL" Then
                                                            itV += Val(rptList.Items(tn).SubItems(1).Text)
                                                            itC += Val(rptList.Items(tn).SubItems(2).Text)
                                                            itN += Val(rptList.Items(tn).SubItems(3).Text)
                                                        End If
                                                    Else
                                                        tabel = tabel & "<tr>" &
                                                                "<td>" & "<b>" & rptList.Items(tn).SubItems(0).Text & "</b></td>" &
                                                                "<td>" & " Occurrences: " & rptList.Items(tn).SubItems(1).Text & "</td>" &
                                                                "</tr>"
                                                        If rptList.Items(tn).SubItems(0).Text <> "NIL" Then
                                                            itV += Val(rptList.Items(tn).SubItems(1).Text)
                                                        End If
                                                    End If
                                                Next
                                                If G > 0 Then
                                                    If Not ClientService Then
                                                        tabel = tabel & "<tr>" &
                                                                "<td>" & "<b>TOTAL</b></td>" &
                                                                "<td>" & " Occurrences: " & JStrL(itV) & "</td>" &
                                                                "<td>" & "Total Clients: " & JStrL(itC) & "</td>" &
                                                                "<td>" & "New Clients: " & JStrL(itN) & "</td>" &
                                                                "</tr>"
                                                    Else
                                                        tabel = tabel & "<tr>" &
                                                                "<td>" & "<b>TOTAL</b></td>" &
                                                                "<td>" & " Occurrences: " & JStrL(itV) & "</td>" &
                                                                "</tr>"
                                                    End If
                                                End If
                                                tabel = tabel & "</table>"
                                                ' "No Records" replaces the table when there are
                                                ' fewer than two rows, or when the last row's first
                                                ' count is zero.
                                                If rptList.Items.Count < 2 OrElse Val(rptList.Items(rptList.Items.Count - 1).SubItems(1).Text) = 0 Then
                                                    tabel = "No Records"
                                                End If
                                                AddText(HTML, ry, 14, tabel, , True)
                                            End If

                                            ' The list is always copied into nList under the
                                            ' bracketed caption plus the section tag. The tag is
                                            ' "[GR]" once pass 2 has begun and "" before.
                                            AddToGlobalList(nList, "[" & itmCaption & "]" & shadeGroup)
                                            AddToGlobalListList(nList, "[" & itmCaption & "]" & shadeGroup, rptList, False)
                                            culist = ""
                                            ' The full table is built every time but appended only
                                            ' when gIncCount is above zero. It is the alternative
                                            ' to the inline summary above.
                                            BuildTable(rptList, culist)
                                            If gIncCount > 0 Then
                                                HTML &= culist
                                            End If

                                            ' The chart images are those of the list just built,
                                            ' hence the counters minus one. A line graph is added
                                            ' only when gTimeIncType is above zero.
                                            If gGraphOn = 1 Then
                                                AddLine(HTML, ry)
                                                AddLine(HTML, ry)
                                                AddImage("piechart" & JStrL(gPieGraphCount - 1) & ".png", HTML)
                                                If gTimeIncType > 0 Then
                                                    AddImage("linegraph" & JStrL(gLineGraphCount - 1) & ".png", HTML)
                                                End If
                                            End If

                                            HTML = HTML & "<br />"

                                            AddLine(HTML, ry)
                                            AddLine(HTML, ry)
                                        End If
                                    End If
                                    ' Fields with Decimal or Total format also get a numeric table
                                    ' from MakeMathList. The caption is reloaded because numbered
                                    ' handling may have trimmed it. Check boxes and start groups
                                    ' are left out here.
                                    If relFormat = "Decimal" Or relFormat = "Total" Then
                                        'check the field is number type

                                        itmCaption = forms(fieldIndex).LoadFieldKey(fieldPos, &H5C5D, "LabelName")
                                        Dim rwz As String = forms(fieldIndex).LoadFieldKey(fieldPos, &H1275, "FieldType")
                                        If rwz <> "Check Box" And rwz <> "Start Group" Then
                                            AddText(HTML, ry, 12, itmCaption, 1)
                                            MakeMathList(isMathOK, fieldIndex, itmCaption, fieldName, forms(fieldIndex).IsEncrypted(CInt(fieldPos)), pForm, rptList, rClientTest, includeMemberClient)

                                            BuildTable(rptList, HTML, True)
                                            AddLine(HTML, ry)
                                            AddLine(HTML, ry)
                                        End If

                                    End If

                                End If
                            End If
                        Next
                    Next

                End If
            Next


            ' now for resources
            For G = 0 To 1
                ' Pass 0 covers real clients (id not 1) and pass 1 covers general records (id 1).
                ' Each pass needs its own flag, and rptList is refilled and overwritten each time.
                If (G = 0 And isClients) Or (G = 1 And isGeneric) Then
                    If G = 0 Then
                        rClientTest = " AND tclientdetails.id<>'1'"

                    Else
                        rClientTest = " AND tclientdetails.id='1'"
                    End If
                    AddLine(HTML, ry)
                    ' The resource section is added only when GetResources returns True and the
                    ' list has rows.
                    If GetResources(rptList, pForm, rClientTest, allClients) = True Then
                        If rptList.Items.Count > 0 Then

                            If G = 0 Then
                                AddTitle(HTML, 16, "Resource Summary")
                            Else
                                AddTitle(HTML, 16, "General Records Resource Summary")
                            End If
                            AddLine(HTML, ry)
                            BuildTable(rptList, HTML)
                        End If
                    End If
                    AddLine(HTML, ry)

                    ' now get user summary
                    If Not includeMemberClient Then
                        ' The user summary is left out in group-member mode. Its heading and table
                        ' appear only when UserSummary leaves rows in rptList.
                        UserSummary(rptList, pForm, rClientTest, allClients)
                        If rptList.Items.Count > 0 Then
                            If G = 0 Then
                                AddTitle(HTML, 16, "User Summary")
                            Else
                                AddTitle(HTML, 16, "General Records User Summary")
                            End If
                            AddLine(HTML, ry)
                            BuildTable(rptList, HTML, True)
                            AddLine(HTML, ry)
                        End If
                    End If
                End If

            Next

            'Add one empty line  to bottom of HTML/
            AddLine(HTML, ry)
            'Add one empty line to make sure page breaks OK
            AddLine(HTML, ry)
            'place text in the WB
            If IsNothing(nList) Then
                ' The HTML is shown only when no nList was given. With nList, the results live in
                ' nList alone.
                WB.DocumentText = HTML
            End If
            ShowWaitMessage("", False, "")
            ' On success the service name is returned. A caller can tell this apart from the ""
            ' early returns and the Nothing returned after an exception.
            Return serviceName
        Catch ex As Exception
            ' An exception hides the wait message and shows its text. Execution then reaches
            ' Return Nothing, the only path that gets there.
            ShowWaitMessage("", False, "")
            MessageBox.Show(ex.Message)
        End Try
        Return Nothing
    End Function

End Module

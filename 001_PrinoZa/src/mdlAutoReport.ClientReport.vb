Partial Module mdlAutoReport

    Public Class statItem
        Public itemName As String
        Public Total As Long
        Public NewTotal As Long
        Public Occurrences As Long
        Public nMin As Double
        Public nMax As Double
        Public nAvg As Double
    End Class

    Public Class age_item
        Public Name As String
        Public nStart As Long
        Public nEnd As Long
        Public Total As Long
        Public NewTotal As Long
    End Class

    ''' <summary>
    ''' Counts how often itemA appears in the list, duplicates included; for example, 7 in {7, 3, 7}
    ''' gives 2.
    ''' </summary>
    Public Function CountFoundInList(itemA As Long, ServiceClientList As List(Of Long))

        Dim nRet As Long = 0
        For Each itemB In ServiceClientList
            If itemA = itemB Then
                nRet += 1
            End If
        Next

        Return nRet

    End Function

    ''' <summary>
    ''' Builds the client summary report as HTML and shows it in WB. It covers overall and
    ''' new-client counts, a per-form table of clients, groups and records, an age table when the
    ''' client form has a date-of-birth field, and then one table per drop-down, check box or
    ''' numeric field of the client form. Returns the title, or an empty string when either report
    ''' date is missing.
    ''' </summary>
    Public Function GenerateAutoReportClient(ByRef WB As System.Windows.Forms.WebBrowser)
        'This is the main function which generates the report.
        On Error Resume Next

        ' With On Error Resume Next above, a failing statement is skipped and the report carries
        ' on with whatever was built. The graph counters are reset so that chart file names built
        ' later from gPieGraphCount - 1 and gLineGraphCount - 1 count from this report.
        gPieGraphCount = 0
        gLineGraphCount = 0

        gIncCount = GetIncrementCount()

        ShowWaitMessage("Generating report, please wait...", True, "")

        Dim Title As String = ""

        'Initialize the report...
        Dim HTML As String = InitHTMLStyles()
        ' gExcelReport receives only the style header here. Strings are immutable, so text
        ' appended to HTML later doesn't reach it.
        gExcelReport = HTML

        If Len(gReportStartDate) = 0 Or Len(gReportEndDate) = 0 Then
            Return ""
        End If

        'Find the age field...This will reveal the category for the client/non-client becaue we have to add them up ourselves or the age would exist on the database.
        Dim tDobText As String = ""

        ' The client details form definition is loaded into a temporary form so its fields can be
        ' walked below. When the form isn't found or has no date-of-birth field, tDobText stays
        ' empty and the age section is skipped.
        Dim tClient As New CustomForm

        tClient.InitTempForm()
        SelQuery("SELECT data FROM tform WHERE idcode='" + InputEncrypt("tclientdetails", 2, False) + "'", 0, 0, True)
        If slsGetRow(0) Then
            tClient.LoadData(InputGet("data", 2, True, 0))
            tDobText = tClient.FindDOBField()
        End If
        InputCloseSelect(0)

        Dim ncnt As Short = 0

        'Title of the report...
        Title = "Client Summary Report"
        AddTitle(HTML, 22, Title, 0)
        AddLine(HTML, ncnt)

        ' Start and end dates that are equal once the end's time is removed mean a one-day report,
        ' shown as a single date.
        If gReportStartDate <> RemoveTime(gReportEndDate) Then
            AddTitle(HTML, 12, "Reporting Period", 1)
            AddTitle(HTML, 12, DateFormat(gReportStartDate) + "   to   " + DateFormat(gReportEndDate), 0)
        Else
            AddTitle(HTML, 12, "Report Date:  " + DateFormat(gReportStartDate), 0)
        End If
        If Len(gOutletFilterName) > 0 Then
            AddLine(HTML, ncnt)
            AddText(HTML, ncnt, 12, "Records selected from office: " + gOutletFilterName, 0, False)
            AddLine(HTML, ncnt)
        End If
        If Len(gFilterDescription) > 0 Then
            AddLine(HTML, ncnt)
            AddText(HTML, ncnt, 12, "This report has been filtered by the following criteria;", 1, False)
            AddLine(HTML, ncnt)
            AddText(HTML, ncnt, 12, gFilterDescription, 0, False)
        End If

        AddLine(HTML, ncnt)

        'Calculating categories for clients and non-clients. To do this we take the total amount of
        'clients in the database and then search to see which clients are not within our desired range.
        'We compare our totals to calculate which clients are and are not in our specified ranges.
        '-----------------------------------------------------------------------------------------------------


        AddTitle(HTML, 16, "Client Status", 0)
        AddLine(HTML, ncnt)

        Dim lv As New System.Windows.Forms.ListView

        ' Clears bool_op on every client, so that only the UPDATE further down marks clients as
        ' dated before the period.
        ExeQuery("UPDATE tclientdetails SET bool_op='0'", 0)


        ' One row is taken off the table total, and Math.Max keeps the figure at 0 for an empty
        ' table.
        AddText(HTML, ncnt, 12, "Total Clients in the Database: " + vbTab + vbTab + vbTab + vbTab + vbTab + JStrL(Math.Max(GetTotal("tclientdetails", 0, 0, True) - 1, 0)), 0, False)

        Dim SQLPart2 As String = ""
        ' gOutletFilter is a column condition. It is prefixed here with tgservice and, in the
        ' per-form loop, with the form's table name.
        If Len(gOutletFilter) > 0 Then
            SQLPart2 = " AND tgservice." + gOutletFilter
        End If

        ' With related counting on, tlink_client is joined so that a service shared with a group
        ' (shared_id equal to a link group) counts for the linked clients, as well as records with
        ' shared_id 0. With it off, only the client named on the service counts. Ids of 1 and
        ' below are left out in both cases.
        Dim SQL As String = "SELECT  DISTINCT(tclientdetails.id) FROM tclientdetails,tgservice,tlink_client WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id>1 AND (tgservice.date>='" + gReportStartDate + "' AND tgservice.date<='" + gReportEndDate + "') AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" + SQLPart2 + gFilterSQL + " GROUP BY tlink_client.client_id"
        If gIncludeRelatedCount = False Then
            SQL = "SELECT DISTINCT(tclientdetails.id) FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id>1 AND (tgservice.date>='" + gReportStartDate + "' AND tgservice.date<='" + gReportEndDate + "') " + SQLPart2 + gFilterSQL + " GROUP BY tclientdetails.id"
        End If

        Dim tList As New List(Of Long)
        Dim nCount As Long

        SelQuery(SQL, 0, 0, True)
        While slsGetRow(0)
            tList.Add(Val(InputGet("id", 0, False, 0)))
        End While
        ' nCount is the number of distinct clients served in the period, and tList keeps their ids
        ' for the age and field tables.
        nCount = tList.Count

        'SQL-2
        ShowWaitMessage("Generating report, please wait...", True, "Total Clients")
        Application.DoEvents()

        ' Returns one row per service form. The list view columns are 0 clients, 1 times accessed,
        ' 2 occurrences and 3 the form code, and the loop below rewrites all four.
        SQL = "SELECT COUNT(DISTINCT tclientdetails.id) as Clients, COUNT( tgservice.form_idcode) as Number_of_Times_Accessed, COUNT(tgservice.form_idcode) as Occurrences,tgservice.form_idcode as Service FROM tclientdetails,tgservice,tlink_client WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id>1 AND (tgservice.date>='" + gReportStartDate + "' AND tgservice.date<='" + gReportEndDate + "') AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" + SQLPart2 + gFilterSQL + " GROUP BY tgservice.form_idcode"
        If gIncludeRelatedCount = False Then
            SQL = "SELECT COUNT(DISTINCT tclientdetails.id) as Clients, COUNT( tgservice.form_idcode) as Number_of_Times_Accessed, COUNT(tgservice.form_idcode) as Occurrences,tgservice.form_idcode as Service FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id>1 AND (tgservice.date>='" + gReportStartDate + "' AND tgservice.date<='" + gReportEndDate + "') " + SQLPart2 + gFilterSQL + " GROUP BY tgservice.form_idcode"
        End If

        FillListView(SQL, lv, Nothing)

        AddText(HTML, ncnt, 12, "Total clients accessing services in the reporting period:" + vbTab + vbTab + JStrL(nCount), 0, False)

        For nItem = 0 To lv.Items.Count - 1
            Dim SourceTableName As String = ""
            ' The form code in column 3 is swapped for the form's name, and the code becomes the
            ' table queried for that form's own counts.
            SelQuery("SELECT * FROM tform WHERE idcode='" + lv.Items.Item(nItem).SubItems(3).Text + "'", 0, 0, True)
            If slsGetRow(0) Then
                lv.Items.Item(nItem).SubItems(3).Text = InputGet("formname", 2, False, 0)
                SourceTableName = InputGet("idcode", 2, False, 0)
                InputCloseSelect(0)
            End If

            Dim encText As String = ""
            Dim DateCondition As String = " AND (" + SourceTableName + ".date>='" + gReportStartDate + "' AND " + SourceTableName + ".date<='" + gReportEndDate + "')"
            ' A record counts for a client directly through client_id when it is not shared, or
            ' through tlink_client when its shared_id is one of the client's link groups. With
            ' related counting off, only client_id is used.
            Dim sACondition As String = "((tlink_client.group_id=" + SourceTableName + ".shared_id AND tlink_client.client_id=tclientdetails.id) OR (" + SourceTableName + ".shared_id='0' AND tclientdetails.id=" + SourceTableName + ".client_id))"
            Dim OFilterSQL As String = ""
            If Len(gOutletFilter) > 0 Then OFilterSQL = " AND " + SourceTableName + "." + gOutletFilter
            If gIncludeRelatedCount = False Then sACondition = "  (tclientdetails.id=" + SourceTableName + ".client_id)"

            ' SQL1 counts distinct group ids and distinct records of the form, written to columns
            ' 1 and 2. SQL2 counts distinct clients, written to column 0. Columns 1 and 2 are only
            ' refreshed when the client count query returns a row.
            Dim SQL1 As String = "SELECT  COUNT(DISTINCT " + SourceTableName + ".group_id) as cnt,COUNT(DISTINCT " + SourceTableName + ".id) as cnt2 FROM tclientdetails ," + SourceTableName + ",tlink_client WHERE " + sACondition + DateCondition + encText + OFilterSQL + gFilterSQL
            Dim SQL2 As String = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt FROM tclientdetails ," + SourceTableName + ",tlink_client WHERE " + sACondition + DateCondition + encText + OFilterSQL + gFilterSQL

            SelQuery(SQL2, 0, 0, True)
            If slsGetRow(0) Then
                lv.Items.Item(nItem).SubItems(0).Text = InputGet("cnt", 0, False, 0)
                InputCloseSelect(0)

                SelQuery(SQL1, 0, 0, True)
                If slsGetRow(0) Then
                    lv.Items.Item(nItem).SubItems(1).Text = InputGet("cnt", 0, False, 0)
                    lv.Items.Item(nItem).SubItems(2).Text = InputGet("cnt2", 0, False, 0)
                    InputCloseSelect(0)
                End If

            End If

        Next

        BuildTable(lv, HTML, True)


        'SQL-3
        ShowWaitMessage("Generating report, please wait...", True, "New Clients")
        Application.DoEvents()

        ' Existing clients are those served in the period whose client record is dated before the
        ' start, and the rest count as new. For example, 120 clients served with 45 older records
        ' gives 45 existing and 75 new.
        SQL = "SELECT  tclientdetails.id FROM tclientdetails,tgservice,tlink_client WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id>1 AND (tgservice.date>='" + gReportStartDate + "' AND tgservice.date<='" + gReportEndDate + "') AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id) AND tclientdetails.date<'" + gReportStartDate + "'" + SQLPart2 + gFilterSQL + " GROUP BY tlink_client.client_id"
        If gIncludeRelatedCount = False Then
            SQL = "SELECT  tclientdetails.id FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id>1 AND (tgservice.date>='" + gReportStartDate + "' AND tgservice.date<='" + gReportEndDate + "')  AND tclientdetails.date<'" + gReportStartDate + "'" + SQLPart2 + gFilterSQL + " GROUP BY tclientdetails.id"
        End If
        FillListView(SQL, lv, Nothing)

        Dim nClient As Long = lv.Items.Count

        Dim nNewClient As Long = nCount - nClient

        Dim ClientServiceList As New List(Of Long)

        ' Together with the reset above, bool_op becomes 1 for clients dated before the period, so
        ' the query below selects clients whose record is not marked that way.
        ExeQuery("UPDATE tclientdetails SET bool_op='1' WHERE date<'" + gReportStartDate + "'", 0)
        ' bool_op_b would still hold the clients of the last Statistics report: every client is marked, and the
        ' tables count only those of tList, so the list below holds the new clients among them.
        ExeQuery("UPDATE tclientdetails SET bool_op_b='1'", 0)

        SelQuery("SELECT id FROM tclientdetails WHERE bool_op!='1' AND bool_op_b='1'", 0, 0, True)
        While slsGetRow(0)
            ClientServiceList.Add(Val(InputGet("id", 0, False, 0)))
        End While

        AddText(HTML, ncnt, 12, "New clients accessing services in the reporting period:" + vbTab + vbTab + JStrL(nNewClient), 0, False)
        AddText(HTML, ncnt, 12, "Existing clients accessing services in the reporting period:" + vbTab + JStrL(nClient), 0, False)

        AddLine(HTML, ncnt)

        AddTitle(HTML, 16, "Client Characteristics", 0)

        If Len(tDobText) > 0 Then
            ShowWaitMessage("Generating report, please wait...", True, "Age")
            Application.DoEvents()

            AddLine(HTML, ncnt)
            AddText(HTML, ncnt, 12, "Age", 1, False)

            Dim lvAge As New ListView
            ' The age brackets come from the form's glbAgeBrackets key. GetAges fills lvAge from
            ' the date-of-birth field for the clients in tList, and when it yields no rows lv is
            ' rendered instead.
            Dim sAgeGroupKey As String = tClient.LoadFieldKey(-1, 33750, "glbAgeBrackets", -1)
            GetAges(tDobText, lv, sAgeGroupKey, lvAge, "", tList, ClientServiceList, "", False)
            If lvAge.Items.Count = 0 Then
                BuildTable(lv, HTML, False)
            Else
                BuildTable(lvAge, HTML, True)
            End If

            If gGraphOn = 1 Then
                AddLine(HTML, ncnt)
                AddLine(HTML, ncnt)
                AddImage("agegraph.png", HTML)
            End If

            AddLine(HTML, ncnt)

        End If

        AddLine(HTML, ncnt)

        ' MaxO(0) and MaxO(1) end as the highest Order among left-side and right-side fields; for
        ' example, left fields ordered 0 to 12 give MaxO(0) = 12.
        Dim nFieldCount As Long = tClient.LoadFieldKey(-1, 21230, "glbField_Count", -1)
        Dim MaxO(2) As Long
        Dim i As Long

        MaxO(0) = 0
        MaxO(1) = 0
        For i = 0 To nFieldCount - 1
            If tClient.LoadFieldKey(i, 25221, "RightSide", -1) = False Then
                MaxO(0) = Math.Max(MaxO(0), Val(tClient.LoadFieldKey(i, 13869, "Order", -1)))
            Else
                MaxO(1) = Math.Max(MaxO(1), Val(tClient.LoadFieldKey(i, 13869, "Order", -1)))
            End If
        Next

        Dim isCheck As Boolean = False
        For RightSideIndex = 0 To 1
            ' Each side is walked from its highest order down to 0. Positions with no field, or
            ' with a field whose FieldDelete key isn't "0", are skipped.
            For CurrentOrder = MaxO(RightSideIndex) To 0 Step -1
                Dim index As Long = tClient.FindFieldByOrder(RightSideIndex, CurrentOrder)

                If index >= 0 And tClient.LoadFieldKey(index, 29405, "FieldDelete", -1) = "0" Then
                    Dim fieldType As String = tClient.LoadFieldKey(index, 4725, "FieldType", -1)
                    Dim Format As String = tClient.LoadFieldKey(index, 60411, "Format", -1)
                    If fieldType = "Check Box" Or fieldType = "Start Group" Then
                        isCheck = True
                    Else
                        isCheck = False
                    End If
                    Dim bPrevTitle As Boolean = False
                    Dim labelName As String = tClient.LoadFieldKey(index, 23645, "LabelName", -1)
                    ShowWaitMessage("Generating report, please wait...", True, labelName)
                    Application.DoEvents()

                    ' A label ending in a number is treated as one of a numbered series. The last
                    ' two characters are read: "Income 12" gives 12, "Income 2" gives " 2" and so
                    ' 2, and a label ending in letters gives 0 and gets a fresh list view. Number
                    ' 1 also starts a fresh list view, while higher numbers keep the current one.
                    Dim stp As Integer = Math.Max(1, labelName.Length - 1)
                    Dim suffix As String = Mid(labelName, stp)
                    Dim vf As Integer = Val(suffix)
                    If vf >= "1" Then
                        If vf = 1 Then
                            lv = New System.Windows.Forms.ListView
                        End If
                        bPrevTitle = True
                        ' If the field one order below is not a drop-down menu, the number is cut
                        ' off the label and the label is shown as its own title: "Income 12" loses
                        ' Str(12) = " 12", three characters, leaving "Income". If it is a
                        ' drop-down, bPrevTitle stays True and the title and summary below are
                        ' skipped.
                        Dim tIndex As Integer = tClient.FindFieldByOrder(RightSideIndex, CurrentOrder - 1)
                        If tClient.LoadFieldKey(tIndex, 4725, "FieldType", -1) <> "Drop Down Menu" Then
                            bPrevTitle = False
                            labelName = Trim(Mid(labelName, 1, labelName.Length - Str(Val(suffix)).Length))
                        End If
                    Else
                        lv = New System.Windows.Forms.ListView
                    End If

                    ' Only drop-down menus, check boxes and group starts get a client count table
                    ' from MakeDropdownList, built for the clients in tList with ClientServiceList
                    ' passed alongside.
                    If fieldType = "Drop Down Menu" Or isCheck Then
                        If Not bPrevTitle Then
                            AddText(HTML, ncnt, 12, labelName, 1, False)
                        End If

                        ShowWaitMessage("Generating report, please wait...", True, labelName)
                        System.Windows.Forms.Application.DoEvents()

                        MakeDropdownList(isCheck, 0, labelName, tClient.LoadFieldKey(index, 65172, "FieldName", -1), tClient.IsEncrypted(index), "", lv, False, tList, ClientServiceList, "", False)

                        If bPrevTitle Then
                            ' When bPrevTitle is set, the last row of the list view is removed
                            ' after the field's rows are added.
                            lv.Items.RemoveAt(lv.Items.Count - 1)
                        End If

                        Dim tTitle As String = ""
                        If Not bPrevTitle Then
                            If isCheck Then
                                ' With gIncCount at 0, the field is summarised as text: row 0 as
                                ' checked and row 1 as unchecked, or for a drop-down every row but
                                ' the last, each with total and new clients from columns 1 and 2.
                                ' Otherwise the table built below is added instead.
                                If gIncCount = 0 Then
                                    tTitle = "<b>Checked</b>&nbsp;&nbsp;&nbsp;Total Clients: " + lv.Items(0).SubItems(1).Text + "&nbsp;&nbsp;New Clients: " + lv.Items(0).SubItems(2).Text + "&nbsp;&nbsp;&nbsp;<b>Unchecked</b>&nbsp;&nbsp;&nbsp;Total Clients: " + lv.Items(1).SubItems(1).Text + "&nbsp;&nbsp;New Clients: " + lv.Items(1).SubItems(2).Text
                                    AddText(HTML, ncnt, 12, tTitle, 0, True)
                                End If

                            Else
                                If gIncCount = 0 Then
                                    tTitle &= "<table>"
                                    For nIndex = 0 To lv.Items.Count - 2
                                        tTitle &= "<tr><td><b>" + lv.Items(nIndex).SubItems(0).Text & "</b></td><td> Total Clients: " & lv.Items(nIndex).SubItems(1).Text & "</td><td>New Clients: " & lv.Items(nIndex).SubItems(2).Text + "</td></tr>"
                                    Next
                                    tTitle &= "</table>"
                                    AddText(HTML, ncnt, 12, tTitle, 0, True)
                                End If
                            End If

                            Dim tempHtml As String = ""
                            ' The table is always built into tempHtml, but it only reaches the
                            ' report when gIncCount is above 0.
                            BuildTable(lv, tempHtml, False)
                            If gIncCount > 0 Then HTML += tempHtml

                            If gGraphOn = 1 Then
                                AddLine(HTML, ncnt)
                                AddLine(HTML, ncnt)
                                ' Image names use the counters minus one, which points at the last
                                ' chart numbered before this line. The line graph is added only
                                ' when gTimeIncType is above 0.
                                AddImage("piechart" + JStrL(gPieGraphCount - 1) + ".png", HTML)
                                If gTimeIncType > 0 Then
                                    AddImage("linegraph" + JStrL(gLineGraphCount - 1) + ".png", HTML)
                                End If
                            End If

                            AddLine(HTML, ncnt)
                            AddLine(HTML, ncnt)
                        End If

                    End If

                    ' Numeric fields get their own table from MakeMathList under the full label,
                    ' with check boxes and group starts excluded, whether or not a drop-down table
                    ' was already written for them.
                    If Format = "Decimal" Or Format = "Total" Then
                        labelName = tClient.LoadFieldKey(index, 23645, "LabelName", -1)
                        Dim fType As String = tClient.LoadFieldKey(index, 4725, "FieldType", -1)
                        If fType <> "Check Box" And fType <> "Start Group" Then
                            AddText(HTML, ncnt, 12, labelName, 1, False)
                            MakeMathList(isCheck, 0, labelName, tClient.LoadFieldKey(index, 65172, "FieldName", -1), tClient.IsEncrypted(index), "", lv, "", False)
                            BuildTable(lv, HTML, True)
                            AddLine(HTML, ncnt)
                            AddLine(HTML, ncnt)
                        End If
                    End If

                End If

            Next
        Next

        AddLine(HTML, ncnt)

        ' Assigning DocumentText loads the whole page into the browser control at once.
        WB.DocumentText = HTML

        ShowWaitMessage("", False, "")

        Return Title


    End Function

    Public Class ListItemQ
        Public ID As Long
        Public Item1 As String
    End Class

    ''' <summary>
    ''' One answer value within a report node, counting answers and distinct clients separately.
    ''' </summary>
    Public Class ReportItem
        Public Name As String
        Public Count As Integer
        Public ClientIDs As String
        Public Age As Integer
        Public IsClient As Boolean
        Public NewClients As Integer
        Public TotalClients As Integer
        Private ClientList As List(Of Long)

        ''' <summary>
        ''' Each client id is recorded once, and -1 is ignored. An nNewClient of -1 records the
        ''' client without touching the totals; any other value adds 1 to TotalClients and adds
        ''' itself to NewClients. For example, AddClient(42, 1), AddClient(42, 1), AddClient(7, 0)
        ''' leave TotalClients at 2 and NewClients at 1. ClientList is created on first use.
        ''' </summary>
        Public Sub AddClient(ClientID As Long, nNewClient As Integer)
            If IsNothing(ClientList) Then
                ClientList = New List(Of Long)
            End If
            If Not ClientList.Contains(ClientID) And Not ClientID = -1 Then
                If nNewClient <> -1 Then
                    TotalClients += 1
                    NewClients += nNewClient
                End If
                ClientList.Add(ClientID)
            End If
        End Sub

        ''' <summary>
        ''' Multiply lets one answer count several times, and the default adds 1.
        ''' </summary>
        Public Sub AddCount(Optional Multiply As Integer = 1)
            Count += 1 * Multiply
        End Sub
    End Class

    ''' <summary>
    ''' ReportNode is a structure, so a copy has its own totals and counters, while nList and an
    ''' already created ClientList are shared between copies. Callers that change a node pass it
    ''' ByRef.
    ''' </summary>
    Public Structure ReportNode
        Public IsClient As Boolean
        Public NodeName As String
        Public [Type] As String
        Public ReportCodeClient As String
        Public ReportCodeCount As String
        Public Total As Double
        Public nMax As Double
        Public nMin As Double
        Public Count As Integer
        Public nList As List(Of ReportItem)
        Public NewClients As Integer
        Public TotalClients As Integer
        Public ClientList As List(Of Long)

        Public Sub AddClient(ClientID As Long, nNewClient As Integer)
            If IsNothing(ClientList) Then
                ClientList = New List(Of Long)
            End If
            If Not ClientList.Contains(ClientID) And Not ClientID = -1 Then
                If nNewClient <> -1 Then
                    TotalClients += 1
                    NewClients += nNewClient
                End If
                ClientList.Add(ClientID)
            End If
        End Sub

        Public Sub AddCount(Optional Multiply As Integer = 1)
            Count += 1 * Multiply
        End Sub

        ''' <summary>
        ''' Reads Count before it is raised, and the module's AddValue calls this before AddCount,
        ''' so the first value sets both nMin and nMax and later ones widen them. For example,
        ''' values 5, 2 and 9 give Total 16, nMin 2 and nMax 9.
        ''' </summary>
        Public Sub AddValue(Value As Double)
            Total += Value
            If Count > 0 Then
                nMin = Math.Min(Value, nMin)
                nMax = Math.Max(Value, nMax)
            Else
                nMin = Value
                nMax = Value
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' Holds one client's fields, all as text apart from the Cancel flag and new_client.
    ''' </summary>
    Public Class tableClient
        Public ClientId As Long
        Public GivenName As String
        Public FamilyName As String
        Public BirthDate As String
        Public GenderCode As String
        Public LanguageSpokenAtHomeCode As String
        Public CountryOfBirthCode As String
        Public AboriginalOrTorresStraitIslanderOriginCode As String
        Public HasDisabilities As String
        Public DisabilityCode As String
        Public Intellectual_Learning As String
        Public Psychiatric As String
        Public Sensory_speech As String
        Public Physical As String
        Public IsAddress As String
        Public AddressLine1 As String
        Public AddressLine2 As String
        Public Suburb As String
        Public StateCode As String
        Public Postcode As String
        Public IsHomeless As String
        Public HouseholdCompositionCode As String
        Public MainSourceOfIncomeCode As String
        Public IncomeAmount As String
        Public IncomeFrequencyCode As String
        Public IsUsingPsuedonym As String
        Public ConsentToProvideDetails As String
        Public ConsentedForFutureContacts As String
        Public IsBirthDateAnEstimate As String
        Public FirstArrivaDate As String
        Public MigrationVisaCategoryCode As String
        Public AncestryCode As String
        Public AccommodationTypeCode As String
        Public DVACardStatusCode As String
        Public HasCarer As String
        Public Government_pension_benefit As String
        Public Cancel As Boolean
        Public new_client As Integer
    End Class

    ''' <summary>
    ''' One client linked to a case, with the code for how the client takes part; InCaseList adds
    ''' these to a case's LinkedClientsId.
    ''' </summary>
    Public Class linkedClient
        Public ID As Long
        Public ParticipationTypeCode As String
    End Class

    ''' <summary>
    ''' Reads the second quoted value after posPostcode in text shaped like "('2000', 'Town', 'ST'",
    ''' taking what follows the first "', '" up to the next "',". With posPostcode at 0, "', '" is
    ''' at 6 and "'," at 14, so Mid from position 11 for 4 characters gives "Town".
    ''' </summary>
    Function GetSuburbInLine(gAddressCheck As String, posPostcode As Integer, EndOfLine As Integer) As String
        Dim tPos As Integer = gAddressCheck.IndexOf("', '", posPostcode)
        Dim ePos As Integer = gAddressCheck.IndexOf("',", tPos + 4)
        Return Mid(gAddressCheck, tPos + 5, ePos - tPos - 4)
    End Function

    ''' <summary>
    ''' Reads the third quoted value by skipping two "', '" separators and reading up to the next
    ''' quote. On the same text, the separators are at 6 and 14 and the closing quote at 20, giving
    ''' "ST".
    ''' </summary>
    Function GetStateInLine(gAddressCheck As String, posPostcode As Integer, EndOfLine As Integer)
        Dim tPos As Integer = gAddressCheck.IndexOf("', '", posPostcode)
        tPos = gAddressCheck.IndexOf("', '", tPos + 4)
        Dim ePos As Integer = gAddressCheck.IndexOf("'", tPos + 4)
        Return Mid(gAddressCheck, tPos + 5, ePos - tPos - 4)
    End Function

    ''' <summary>
    ''' Reads the first quoted value after "('". On the same text, tPos is 0 and the closing quote
    ''' is at 6, so Mid from position 3 for 4 characters gives "2000".
    ''' </summary>
    Function GetPostCodeInLine(gAddressCheck As String, posStartLine As Integer, EndOfLine As Integer)
        Dim tPos As Integer = gAddressCheck.IndexOf("('", posStartLine)
        Dim ePos As Integer = gAddressCheck.IndexOf("'", tPos + 4)
        Return Mid(gAddressCheck, tPos + 3, ePos - tPos - 2)
    End Function

End Module

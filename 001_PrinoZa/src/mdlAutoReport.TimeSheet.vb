Partial Module mdlAutoReport

    ''' <summary>
    ''' Builds a new five-column ListView with one row for Partners and one for Dependents, filled
    ''' with New, Existing and Total counts of GENERIC links dated within the report period in the
    ''' IDCode table. It returns True only when either type has a total above zero. Partners count
    ''' distinct group_ids, while Dependents sum add_count over those groups. Because of On Error
    ''' Resume Next, a failing query or read is skipped and leaves the affected counts at zero.
    ''' </summary>
    Function GetGeneric(ByRef OtherList As ListView, ByVal IDCode As String)

        'This sub gets Generic Clients (do not use for partners or dependents) for the report

        On Error Resume Next

        Dim li As ListViewItem
        Dim i As Integer
        Dim j As Integer
        Dim GenericType As String
        ' The first index is the count kind (1 = new, 2 = existing, 3 = total) and the second is
        ' the type (0 = partners, 1 = dependents). Index 0 of the first dimension is never used,
        ' so the kind number lines up with the SubItems index it is shown in.
        Dim ReportTotals(3, 3) As Double
        ' Set only while reading the period totals. It stays False when both totals are zero, so
        ' the rows keep their "0" placeholders.
        Dim Found As Boolean                    'indicates the value has already been read
        Dim ESTR2 As String

        Dim RepQry As String            'sql for current report date range
        Dim PreviousRepQry As String    'sql for previous report date range

        Dim ESTR4 As String


        ESTR4 = ""
        ' The outlet condition is prefixed with the IDCode table name, so gOutletFilter must hold
        ' a bare column condition on that table.
        If Len(gOutletFilter) > 0 Then
            ESTR4 = " AND " & IDCode & "." & gOutletFilter
        End If

        ' The caller's reference is replaced with a fresh ListView, so any list passed in is
        ' discarded rather than reused.
        OtherList = New ListView
        OtherList.Items.Clear()
        OtherList.Columns.Add("Generic")
        OtherList.Columns.Add("New")
        OtherList.Columns.Add("Existing")
        OtherList.Columns.Add("Total")
        OtherList.Columns.Add("No.")

        'this loop executes twice: once for partners and once for dependents
        For j = 0 To 1

            ' Both ends of the range are inclusive and the dates are compared as quoted text.
            ' gFilterSQL is appended straight after this clause, so it must start with its own
            ' connector or be empty.
            RepQry = " AND (" & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "')"
            ' Strictly before the start date. This range finds groups already recorded earlier,
            ' which are therefore not new in this period.
            PreviousRepQry = " AND (" & IDCode & ".date<'" & gReportStartDate & "')"

            ESTR2 = ""

            If j = 0 Then

                GenericType = "Partner"

            Else

                GenericType = "Dependent"

            End If


            If j = 0 Then
                ' link_type is matched against the value InputEncrypt returns for the type name,
                ' not the plain word.
                ESTR2 = "SELECT DISTINCT tlink_client.group_id" &
                        " FROM tclientdetails ," & IDCode & ",tlink_client " &
                        " WHERE (tlink_client.group_id=" & IDCode & ".shared_id" &
                        " AND tlink_client.client_id='" & "GENERIC" & "'" &
                        " AND link_type='" & InputEncrypt(GenericType, 1, False) & "')" &
                        RepQry & ESTR4 & gFilterSQL & " GROUP BY tlink_client.group_id"
            Else
                ' Dependents also select add_count, because each group contributes its add_count
                ' to the totals instead of counting as 1.
                ESTR2 = "SELECT DISTINCT tlink_client.group_id , add_count" &
                        " FROM tclientdetails ," & IDCode & ",tlink_client " &
                        " WHERE (tlink_client.group_id=" & IDCode & ".shared_id" &
                        " AND tlink_client.client_id='" & "GENERIC" & "'" &
                        " AND link_type='" & InputEncrypt(GenericType, 1, False) & "')" &
                        RepQry & ESTR4 & gFilterSQL & " GROUP BY tlink_client.group_id"

            End If

            li = New ListViewItem

            If j = 0 Then
                li.Text = "Partners"
            Else
                li.Text = "Dependents"
            End If
            li.SubItems.Add("0")
            li.SubItems.Add("0")
            li.SubItems.Add("0")
            ' The "No." column gets the row number 1 or 2 passed through JStrL.
            li.SubItems.Add(JStrL(j + 1))
            OtherList.Items.Add(li)

            ' First pass, which reads every matching group in the period to build the Total for
            ' this type.
            Call SelQuery(ESTR2, 0, 0, True)

            While slsGetRow(0)

                'update the total for the current period for this type
                If j = 0 Then
                    ' Each distinct partner group adds 1.
                    ReportTotals(3, j) += 1
                    If ReportTotals(3, j) > 0 Then Found = True
                Else
                    ' Each dependent group adds its add_count. A missing or non-numeric value
                    ' gives Val 0, so the group adds nothing.
                    ReportTotals(3, j) += Val(InputGet("add_count", 0, False, 0))
                    If ReportTotals(3, j) > 0 Then Found = True
                End If
            End While

            If j = 0 Then

                '----------------------------------------------
                'Select DISTINCT groups for the current period
                ESTR2 = "SELECT DISTINCT tlink_client.group_id " &
                        " FROM tclientdetails ," & IDCode & ",tlink_client " &
                        " WHERE (tlink_client.group_id=" & IDCode & ".shared_id" &
                        " AND tlink_client.client_id='" & "GENERIC" & "'" &
                        " AND link_type='" & InputEncrypt(GenericType, 1, False) & "')" &
                        RepQry & ESTR4 & gFilterSQL & " GROUP BY tlink_client.group_id "

                'exclude the groups already recorded before this period
                ESTR2 &= " EXCEPT "
                ' EXCEPT keeps only the groups in the period that have no matching group before
                ' the start date. Those are the groups counted as New.
                ESTR2 &= "SELECT DISTINCT tlink_client.group_id" &
                               " FROM tclientdetails ," & IDCode & ",tlink_client " &
                               " WHERE (tlink_client.group_id=" & IDCode & ".shared_id" &
                               " AND tlink_client.client_id='" & "GENERIC" & "'" &
                               " AND link_type='" & InputEncrypt(GenericType, 1, False) & "')" &
                               PreviousRepQry & ESTR4 & gFilterSQL & " GROUP BY tlink_client.group_id "


            Else

                '----------------------------------------------
                'Select DISTINCT groups for the current period
                ESTR2 = "SELECT  DISTINCT tlink_client.group_id , add_count" &
                        " FROM tclientdetails ," & IDCode & ",tlink_client " &
                        " WHERE (tlink_client.group_id=" & IDCode & ".shared_id" &
                        " AND tlink_client.client_id='" & "GENERIC" & "'" &
                        " AND link_type='" & InputEncrypt(GenericType, 1, False) & "')" &
                        RepQry & ESTR4 & gFilterSQL & " GROUP BY tlink_client.group_id "

                'exclude the groups already recorded before this period
                ESTR2 &= " EXCEPT "
                ' For dependents the EXCEPT compares the (group_id, add_count) pair. A group is
                ' dropped only when a row before the period has both the same id and the same
                ' add_count.
                ESTR2 &= "SELECT DISTINCT tlink_client.group_id , add_count " &
                               " FROM tclientdetails ," & IDCode & ",tlink_client " &
                               " WHERE (tlink_client.group_id=" & IDCode & ".shared_id" &
                               " AND tlink_client.client_id='" & "GENERIC" & "'" &
                               " AND link_type='" & InputEncrypt(GenericType, 1, False) & "')" &
                               PreviousRepQry & ESTR4 & gFilterSQL & " GROUP BY tlink_client.group_id "


            End If


            ' Second pass over the period rows left after the EXCEPT. It fills the New count.
            ' Existing is then Total minus New: for example, 10 partner groups in the period of
            ' which 4 are new gives Existing 6.
            Call SelQuery(ESTR2, 0, 0, True)
            While slsGetRow(0)

                'update the new count for this type
                If j = 0 Then
                    ReportTotals(1, j) += 1
                Else
                    ReportTotals(1, j) += Val(InputGet("add_count", 0, False, 0))
                End If

            End While

            'the existing count is the difference from the current period count to the new count
            'when there are no new records, all of the current period are existing
            ReportTotals(2, j) = ReportTotals(3, j) - ReportTotals(1, j)

        Next

        'we can now display the results in the listview we created earlier
        If Found = True Then
            ' Row i is the type and j walks New, Existing and Total. SubItems(j) is used directly,
            ' because SubItems(0) is the row label.
            For i = 0 To 1
                For j = 1 To 3
                    OtherList.Items(i).SubItems(j).Text = JStrL(ReportTotals(j, i))
                Next
            Next

        End If

        ' The function has no declared return type, so Found is returned as an Object holding a
        ' Boolean.
        GetGeneric = Found

    End Function


    ''' <summary>
    ''' Builds a new ListView of relationship descriptions, each with its count of distinct clients
    ''' in the report period and a row number, and then passes it to AddTotals.
    ''' </summary>
    Sub GetRelated(ByRef OtherList As ListView, ByVal IDCode As String)

        'This sub gets related Clients for the report

        On Error Resume Next

        Dim li As ListViewItem

        Dim ESTR4 As String
        Dim RepQry As String
        Dim tIn As String

        ESTR4 = ""
        If Len(gOutletFilter) > 0 Then
            ESTR4 = " AND " & IDCode & "." & gOutletFilter
        End If

        OtherList = New ListView
        OtherList.Items.Clear()
        OtherList.Columns.Add("Relationship Description")
        OtherList.Columns.Add("Clients")
        OtherList.Columns.Add("No.")


        ' The same inclusive text date range as in GetGeneric.
        RepQry = " AND (" & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "')"

        'here we built the query to retrieve records from the current report period
        tIn = "SELECT COUNT(DISTINCT tclientdetails.id) as clients, description, tclientdetails.id " & _
        "FROM tclientdetails ," & IDCode & ",tlink_client " & _
        "WHERE ((tlink_client.group_id=" & IDCode & ".shared_id " & _
        "AND tlink_client.client_id=tclientdetails.id) OR " & _
        "(" & IDCode & ".shared_id='0' " & _
        "AND tclientdetails.id=" & IDCode & ".client_id " & _
        "AND tlink_client.client_id=tclientdetails.id))  " & _
        "AND tclientdetails.id<>'1' " & _
            RepQry & ESTR4 & gFilterSQL & " GROUP BY description ORDER BY description"
        ' With gIncludeRelatedCount False, only clients joined directly through client_id are
        ' counted. Otherwise clients reached through a shared group_id are counted too, along with
        ' records whose shared_id is '0' that join directly. Client id '1' is excluded in both
        ' queries.
        If gIncludeRelatedCount = False Then
            tIn = "SELECT COUNT(DISTINCT tclientdetails.id) as clients, description, tclientdetails.id " & _
           "FROM tclientdetails ," & IDCode & ",tlink_client " & _
           "WHERE (tclientdetails.id=" & IDCode & ".client_id " & _
           "AND tlink_client.client_id=tclientdetails.id)  " & _
           "AND tclientdetails.id<>'1' " & _
               RepQry & ESTR4 & gFilterSQL & " GROUP BY description ORDER BY description"
        End If

        'get records for the current report period
        SelQuery(tIn, 0, 0, True)

        'loop through the records for the current report period....
        'enter the relationship descriptions into the list view together with the total (current period) counts 
        While slsGetRow(0)
            li = New ListViewItem
            ' One row per description, because the query groups by description. The "0"
            ' placeholder is overwritten with the row number below.
            li.Text = InputGet("description", 1, False, 0)
            li.SubItems.Add(InputGet("clients", 0, False, 0))
            li.SubItems.Add("0")
            OtherList.Items.Add(li)
        End While
        InputCloseSelect(0)

        ' Rows are numbered from 1 in description order, after all rows have been added.
        For tCount As Integer = 0 To OtherList.Items.Count - 1 Step 1
            OtherList.Items(tCount).SubItems.Item(2).Text = JStrL(tCount + 1)
        Next
        AddTotals(OtherList)

    End Sub

    ''' <summary>
    ''' For each service form other than CurrentService, counts the distinct groups that the clients
    ''' in List recorded in that service's table during the period. Services with no access are
    ''' dropped, and the count of clients who accessed any of them is returned. OtherList is not
    ''' created here, so the caller must pass an existing ListView. Its items are cleared but its
    ''' columns are appended on every call.
    ''' </summary>
    Function GetAccessingOtherServices(ByRef List As ListView, ByVal CurrentService As String, ByRef OtherList As ListView)

        'get NON-REFERRAL-IN (ie. self accessing other services e.g centre based services)

        On Error Resume Next

        Dim Progress As Long
        Dim i As Integer
        Dim j As Integer
        Dim Values() As Long
        Dim SWI() As String
        Dim li As ListViewItem
        Dim tCount As Long
        Dim pCurrentService As String
        Dim ListCount As Long
        Dim ValueCount As Long


        ValueCount = 0

        ' One flag per client in List. It is set to 1 once that client is found in any other
        ' service.
        ReDim Values(List.Items.Count)
        ' SWI holds the table code of each listed service. Its index is kept aligned with the row
        ' index in OtherList until the removal step below.
        ReDim SWI(GetTotal("tform", 0, 0, True))

        ListCount = 0
        For Progress = 0 To List.Items.Count - 1 Step 1
            Values(Progress) = 0
        Next

        OtherList.Items.Clear()
        OtherList.Columns.Add("Service")
        OtherList.Columns.Add("Grouped Occurrences")
        OtherList.Columns.Add("No.")

        'find all services that are forms and are of type "service"
        SelQuery("SELECT * FROM tform WHERE type='" & InputEncrypt("2", 2, False) & "'", 0, 0, True)

        While slsGetRow(0)

            pCurrentService = InputGet("idcode", 2, False, 0)
            ' The service being reported on is skipped, so only other services are listed.
            If Not CurrentService = pCurrentService Then
                'store the service code in an array
                SWI(ListCount) = pCurrentService
                'Fill the list
                li = New ListViewItem
                li.Text = InputGet("formname", 2, False, 0)
                li.SubItems.Add("0")
                li.SubItems.Add("0")
                OtherList.Items.Add(li)
                ListCount += 1
            End If

        End While
        InputCloseSelect(0)

        'for each service that belongs to type "Service"
        'for each client in this list
        For i = 0 To ListCount - 1 Step 1
            ' List's item Text is used as client_id in the query, so List's first column must hold
            ' client ids.
            For j = 0 To List.Items.Count - 1 Step 1

                tCount = 0
                ' SWI(i) is the service's own table name, built into the query. Groups are counted
                ' once each, even when a group has several rows.
                SelQuery("Select COUNT(DISTINCT group_id) as 'Total' From " & SWI(i) & " " &
                         "WHERE client_id='" & List.Items(j).Text & "' " &
                         "AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

                If slsGetRow(0) Then
                    tCount = Val(slsFNX("Total", "", 0, 0))
                End If
                InputCloseSelect(0)

                ' Example: if client A has 2 distinct groups in service X and client B has 1, X
                ' shows 3. Both A and B are flagged, whatever their group counts.
                If tCount > 0 Then
                    OtherList.Items(i).SubItems.Item(1).Text = JStrL(Val(OtherList.Items(i).SubItems.Item(1).Text) + tCount)
                    Values(j) = 1
                End If

            Next

        Next

        ' ValueCount is the number of distinct clients flagged, not the sum of occurrences.
        For i = 0 To List.Items.Count - 1 Step 1
            If Values(i) = 1 Then
                ValueCount += 1
            End If
        Next

        'REMOVE ALL SERVICES WHERE NO ACCESS HAS BEEN RECORDED FOR THIS REPORTING PERIOD.......

        For i = ListCount - 1 To 0 Step -1
            ' The loop runs backwards so that removing a row does not shift rows still to be
            ' checked. It relies on counting being finished, because removal breaks the alignment
            ' between SWI and OtherList.
            If OtherList.Items(i).SubItems(1).Text = "0" Then
                OtherList.Items.RemoveAt(i)
            End If
        Next

        ' Rows are renumbered after removal so the numbers stay consecutive.
        For j = 0 To OtherList.Items.Count - 1 Step 1
            OtherList.Items(j).SubItems.Item(2).Text = JStrL(j + 1)
        Next


        AddTotals(OtherList)

        ' The function has no declared return type, so the client count is returned as an Object.
        GetAccessingOtherServices = ValueCount

    End Function

    ''' <summary>
    ''' Compares lengths in characters, not pixels. A column is widened to fit its content only when
    ''' some cell text has more characters than the header.
    ''' </summary>
    Sub ResizeList(ByRef List As ListView)
        'This Sub resizes each column in Listview List to the width of the largest record in that column

        On Error Resume Next

        Dim CurrentColumnItem As ColumnHeader          'ColumnItem that contains the column headings of the listview
        Dim CurrentLen As Long                         'The length of the column heading
        Dim Length As Long                             'The length of the current item
        Dim i As Integer                                  'Counter
        Dim j As Integer


        For i = 0 To List.Columns.Count - 1
            CurrentColumnItem = New ColumnHeader
            CurrentColumnItem = List.Columns.Item(i)
            CurrentLen = Len(CurrentColumnItem.Text)

            'Resize the column to the width of the header
            List.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.HeaderSize)

            'Many items have been taken out of the LV
            'which could leave a blank space

            For j = 0 To List.Items.Count - 1
                ' Rows with fewer subitems than there are columns are skipped instead of raising
                ' an error.
                If (i < List.Items(j).SubItems.Count) Then
                    Length = Len(List.Items(j).SubItems(i).Text)
                    ' The first longer cell triggers a content resize of the whole column, so the
                    ' remaining rows need not be checked.
                    If Length > CurrentLen Then
                        List.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
                        Exit For
                    End If
                End If
            Next


        Next

    End Sub


    ''' <summary>
    ''' Loads one row per session for the report period, grouped by user through the sort order. It
    ''' converts each row's codes and minutes into display values and inserts a Total row whenever
    ''' the user changes. It then renders the list as an HTML table into WB and returns the report
    ''' title.
    ''' </summary>
    Function GenerateDSSTimeSheet(ByRef WB As WebBrowser)
        'creates a time sheet indicating how each user spends their time broken down by service and activity (DSS variable)
        On Error Resume Next

        Dim ExportFileType As Short
        Dim ReportTitle As String
        Dim ExcelReport As String
        Dim tList As ListView
        Dim ESTR As String
        Dim tDate As Date
        Dim lastCode As Integer
        Dim tDuration As Double
        Dim tActivityCode As Long
        Dim tServiceCode As Long

        Dim Totals As Double
        Dim userTotals As Double
        Dim tCount As Integer


        ExportFileType = 0

        ReportTitle = "User - Time Sheet [DSS]"

        ExcelReport = InitHTMLStyles()
        ' gExcelReport receives the string as it is at this point, and later reassignments of
        ' ExcelReport do not reach it.
        gExcelReport = ExcelReport

        'one row of data for every service provision by date and activity and service
        ESTR = "SELECT emp_id, substr(date,0,11) as tdate, dss_outlet_activity, dss_service,client_id,f_10374a57a225bf " &
               "FROM cid_10370a6531f260 WHERE date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'" &
               "ORDER BY emp_id,tdate,dss_outlet_activity, dss_service,client_id"

        tList = New ListView
        ' The array index sets each column's position: the loop reads SubItems(1) as the date, (2)
        ' and (3) as the activity and service codes, and (5) as minutes. These indexes must stay
        ' matched.
        Dim ColInfo(5) As CustomForm.ColumnInfo

        ColInfo(0).IDCode = "emp_id"
        ColInfo(0).Encrypted = 0
        ColInfo(0).Name = "User"

        ColInfo(1).IDCode = "tdate"
        ColInfo(1).Encrypted = 0
        ColInfo(1).Name = "Date"

        ColInfo(2).IDCode = "dss_outlet_activity"
        ColInfo(2).Encrypted = 0
        ColInfo(2).Name = "Activity"

        ColInfo(3).IDCode = "dss_service"
        ColInfo(3).Encrypted = 0
        ColInfo(3).Name = "Service"

        ColInfo(5).IDCode = "f_10374a57a225bf"
        ColInfo(5).Encrypted = 0
        ColInfo(5).Name = "Session Length (Hours)"

        ColInfo(4).IDCode = "client_id"
        ColInfo(4).Encrypted = 0
        ColInfo(4).Name = "Client"

        Call FillListView(ESTR, tList, ColInfo)

        ' -1 marks that no user has been seen yet, so no Total row is inserted before the first
        ' user.
        lastCode = -1

        tCount = 0
        ' A While loop is used because rows are inserted during the walk and the item count grows.
        While tCount < tList.Items.Count
            ' The emp_id change is detected on the raw id text, before that text is replaced by
            ' the display name. The inserted Total row then takes index tCount, and tCount is
            ' advanced past it so the same data row is processed next.
            If (Not (Val(tList.Items(tCount).Text) = lastCode)) And (Not (lastCode = -1)) Then
                tList.Items.Insert(tCount, " ")
                tList.Items(tCount).SubItems.Add(" ")
                tList.Items(tCount).SubItems.Add(" ")
                tList.Items(tCount).SubItems.Add(" ")
                tList.Items(tCount).SubItems.Add("Total")
                tList.Items(tCount).SubItems.Add(Totals.ToString("n2"))
                tList.Items(tCount).SubItems.Add(" ")

                Totals = 0
                tCount += 1
            End If

            ' The id is read before the Text is overwritten below. Otherwise the next comparison
            ' would see a name instead of an id.
            lastCode = Val(tList.Items(tCount).Text)
            tList.Items(tCount).Text = GetEmployeeDisplayName(Val(tList.Items(tCount).Text))
            tDate = Date.Parse(tList.Items(tCount).SubItems(1).Text)
            tList.Items(tCount).SubItems(1).Text = tDate.ToString("ddd dd/MM/yyyy")
            tActivityCode = Val(tList.Items(tCount).SubItems(2).Text)
            tServiceCode = Val(tList.Items(tCount).SubItems(3).Text)
            LookUpOutletActivityService(tActivityCode, tServiceCode, tList.Items(tCount).SubItems(2).Text, tList.Items(tCount).SubItems(3).Text)
            ' Example: 50 minutes gives 0.8333, shown as "0.83". The rounded text is then read
            ' back, so the totals add 0.83 and match the displayed rows.
            tDuration = Val(tList.Items(tCount).SubItems(5).Text) / 60 'divison by sixty converts from minutes to hours.
            tList.Items(tCount).SubItems(5).Text = tDuration.ToString("n2")
            'add to total
            tDuration = Val(tList.Items(tCount).SubItems(5).Text)
            Totals += tDuration
            ' userTotals is never reset, so it ends as the sum over all users.
            userTotals += tDuration
            tCount += 1
        End While

        ' A Total row for the last user, because the loop inserts subtotals only when the user
        ' changes. With no data rows, both closing rows still appear with 0.00.
        tList.Items.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add("Total")
        tList.Items(tList.Items.Count - 1).SubItems.Add(Totals.ToString("n2"))
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")

        ' The final row, labelled "User Total", holds the sum over all users.
        tList.Items.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")
        tList.Items(tList.Items.Count - 1).SubItems.Add("User Total")
        tList.Items(tList.Items.Count - 1).SubItems.Add(userTotals.ToString("n2"))
        tList.Items(tList.Items.Count - 1).SubItems.Add(" ")

        AddTitle(ExcelReport, CType(10, Long), ReportTitle, 0)
        Call AddLine(ExcelReport, ExportFileType)



        ' A period is shown when the start date differs from the end date without its time part.
        ' Otherwise a single report date is shown, and only if a start date is set.
        If Not gReportStartDate = RemoveTime(gReportEndDate) Then
            AddTitle(ExcelReport, CType(12, Long), "Reporting Period", 1)
            AddTitle(ExcelReport, CType(12, Long), DateFormat(gReportStartDate) & "   to   " & DateFormat(gReportEndDate), 0)
        ElseIf Len(gReportStartDate) > 0 Then
            AddTitle(ExcelReport, CType(12, Long), "Report Date:  " & DateFormat(gReportStartDate), 0)
        End If

        BuildTable(tList, ExcelReport, False)
        Call AddLine(ExcelReport, ExportFileType)

        ' The finished HTML is shown in the browser control passed in.
        WB.DocumentText = ExcelReport

        GenerateDSSTimeSheet = ReportTitle

    End Function


    ''' <summary>
    ''' Removes column pCol and the subitem at the same index from every row. The indexes match
    ''' because SubItems(0) is the item's own text. There is no On Error handling here, so a row
    ''' with too few subitems raises an exception to the caller.
    ''' </summary>
    Private Sub RemoveCol(ByVal pCol As Long, ByRef ListView1 As ListView)

        Dim i As Integer

        ListView1.Columns.RemoveAt(pCol)

        For i = 0 To ListView1.Items.Count - 1

            ListView1.Items(i).SubItems.RemoveAt(pCol)

        Next i

    End Sub

End Module

' Builds two HTML reports and shows them in a WebBrowser control, returning the report title. The
' resource summary puts its rows in an off-screen ListView, four rows per resource. It fills them
' from two GetBalanceResource calls per resource, one for the opening figures and one for the
' period, then passes the list to BuildTable and adds grand totals below the table. The planner
' report writes its own styled table straight from tcalitem rows, which are chosen by a negative
' ID code and the frmCalendar selection. For each row it runs client and calendar lookups through
' query slot 1, so the outer cursor in slot 0 keeps its place.
Partial Module mdlAutoReport
    Public Function GenerateResourceSummary(ByRef WB As WebBrowser)

        On Error Resume Next
        Dim lField As Integer
        ' Slots 0 to 3 add up the period's Qty In, Qty Out, Debit and Credit across every resource
        ' for the footer.
        Dim Totals(4) As Double
        Dim sTitle As String

        sTitle = "Resource Summary"
        Dim sRptHTML As String = InitHTMLStyles()

        gExcelReport = sRptHTML
        ShowWaitMessage("Generating report, please wait...", True, "Resource Summary")
        Dim lPos As Short = 0
        AddTitle(sRptHTML, 22, sTitle, 0)
        AddLine(sRptHTML, lPos)

        ' A range prints both dates, but when the start date equals the end date with its time
        ' removed, only a single report date line is printed.
        If gReportStartDate <> RemoveTime(gReportEndDate) Then
            AddTitle(sRptHTML, 12, "Reporting Period", 1)
            AddTitle(sRptHTML, 12, DateFormat(gReportStartDate) + "   to   " + DateFormat(gReportEndDate), 0)
        Else
            AddTitle(sRptHTML, 12, "Report Date:  " + DateFormat(gReportStartDate), 0)
        End If

        If Len(gOutletFilterName) > 0 Then
            AddLine(sRptHTML, lPos)
            AddText(sRptHTML, lPos, 12, "Records selected from office: " + gOutletFilterName, 0, False)
            AddLine(sRptHTML, lPos)
        End If

        ' The ListView is never displayed; it only serves as a row and column grid that BuildTable
        ' turns into the HTML table.
        Dim lvwResources As New System.Windows.Forms.ListView
        Dim ListItem As System.Windows.Forms.ListViewItem
        Dim ResIn, ResOut, ResDebit, ResCredit As Double
        Dim sFilter As String
        sFilter = ""
        ' The filter gets a leading " AND " so it can be added after the date conditions passed to
        ' GetBalanceResource; with no outlet filter it stays empty and adds nothing.
        If Len(gOutletFilter) > 0 Then sFilter = " AND " + gOutletFilter

        With lvwResources
            .Clear()
            .View = System.Windows.Forms.View.Details
            .FullRowSelect = True
            .GridLines = True
            .Columns.Add("Resource Name", 200)
            .Columns.Add("", 100)
            .Columns.Add("Qty In", 70, System.Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add("Qty Out", 70, System.Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add("Quantity", 70, System.Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add("Debit", 100, System.Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add("Credit", 100, System.Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add("Balance", 100, System.Windows.Forms.HorizontalAlignment.Right)
            ' A zero-width column that carries a running sequence number, set only on each
            ' resource's Opening row.
            .Columns.Add("No.", 0)

            SelQuery("SELECT * FROM tresources", 0, 0, True)
            Dim lNo As Long = 0
            ' Each resource adds a fixed block of four items: an Opening row holding the name and
            ' id, a period row, a Closing row and a blank spacer. The fill loop below depends on
            ' this stride of four. Every item has nine cells to match the nine columns.
            While slsGetRow(0)
                ListItem = New System.Windows.Forms.ListViewItem
                ListItem.Text = InputGet("resourcename", 1, False, 0)
                ListItem.Tag = InputGet("id", 0, False, 0)
                ListItem.SubItems.Add("Opening")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                lNo += 1
                ListItem.SubItems.Add(JStrL(lNo))
                .Items.Add(ListItem)
                ListItem = New System.Windows.Forms.ListViewItem
                ListItem.Text = ""
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                .Items.Add(ListItem)
                ListItem = New System.Windows.Forms.ListViewItem
                ListItem.Text = ""
                ListItem.SubItems.Add("Closing")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                .Items.Add(ListItem)
                ListItem = New System.Windows.Forms.ListViewItem
                ListItem.Text = ""
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                ListItem.SubItems.Add("")
                .Items.Add(ListItem)
            End While

            Dim DebitBal, CreditBal As Double
            DebitBal = 0
            CreditBal = 0
            Totals(0) = 0
            Totals(1) = 0
            Totals(2) = 0
            Totals(3) = 0

            ' Stepping by four keeps lField on each resource's Opening row, so lField+1 is its
            ' period row and lField+2 its Closing row; the spacer at lField+3 stays blank. The
            ' balance lookup is keyed by the resource name in the first cell.
            For lField = 0 To .Items.Count - 1 Step 4
                ' This first call covers only records dated before the start date. Column 4 gets
                ' the opening quantity (in minus out), and column 7 gets the opening money balance
                ' (credit minus debit).
                GetBalanceResource(.Items(lField).SubItems(0).Text, ResIn, ResOut, ResDebit, ResCredit, "", " AND date<'" + gReportStartDate + "'" + sFilter, False, "")
                .Items(lField).SubItems(2).Text = ""
                .Items(lField).SubItems(3).Text = ""
                ' These opening values have to be saved here, because the second
                ' GetBalanceResource call overwrites ResIn, ResOut, ResDebit and ResCredit.
                DebitBal = ResIn - ResOut
                .Items(lField).SubItems(4).Text = JStrL(DebitBal)
                .Items(lField).SubItems(5).Text = ""
                .Items(lField).SubItems(6).Text = ""
                CreditBal = ResCredit - ResDebit
                .Items(lField).SubItems(7).Text = JStrC(CreditBal)

                ' This second call covers the reporting period, with both ends inclusive. Its
                ' movements fill the period row, and the same variables feed the closing figures
                ' and totals below.
                GetBalanceResource(.Items(lField).SubItems(0).Text, ResIn, ResOut, ResDebit, ResCredit, "", " AND (date>='" + gReportStartDate + "' AND date<='" + gReportEndDate + "')" + sFilter, False, "")
                .Items(lField + 1).SubItems(2).Text = JStrL(ResIn)
                .Items(lField + 1).SubItems(3).Text = JStrL(ResOut)
                .Items(lField + 1).SubItems(4).Text = JStrL(ResIn - ResOut)
                .Items(lField + 1).SubItems(5).Text = JStrC(ResDebit)
                .Items(lField + 1).SubItems(6).Text = JStrC(ResCredit)
                .Items(lField + 1).SubItems(7).Text = JStrC(ResCredit - ResDebit)
                .Items(lField + 2).SubItems(2).Text = ""
                .Items(lField + 2).SubItems(3).Text = ""
                ' Closing equals opening plus period movement. For example, an opening of 10 in
                ' and 4 out gives 6, and a period of 5 in and 2 out gives closing 6+3=9. For
                ' money, opening credit 100 and debit 40 gives 60, and a period of credit 30 and
                ' debit 50 gives closing 60-20=40.
                .Items(lField + 2).SubItems(4).Text = JStrL(DebitBal + (ResIn - ResOut))
                .Items(lField + 2).SubItems(5).Text = ""
                .Items(lField + 2).SubItems(6).Text = ""
                .Items(lField + 2).SubItems(7).Text = JStrC(CreditBal + (ResCredit - ResDebit))

                ' Only period movements are added up, so the footer's Quantity and Balance show
                ' the period's net change, not the sum of the closing balances.
                Totals(0) += ResIn
                Totals(1) += ResOut
                Totals(2) += ResDebit
                Totals(3) += ResCredit
            Next
        End With

        BuildTable(lvwResources, sRptHTML, True)

        AddLine(sRptHTML, lPos)
        AddText(sRptHTML, lPos, 12, "Qty In: " + JStrL(Totals(0)), 0, False)
        AddText(sRptHTML, lPos, 12, "Qty Out: " + JStrL(Totals(1)), 0, False)
        AddText(sRptHTML, lPos, 12, "Quantity: " + JStrL(Totals(0) - Totals(1)), 0, False)
        AddText(sRptHTML, lPos, 12, "Debit: " + JStrC(Totals(2)), 0, False)
        AddText(sRptHTML, lPos, 12, "Credit: " + JStrC(Totals(3)), 0, False)
        ' The footer balance uses the same credit-minus-debit sign as the Balance column in the
        ' rows.
        AddText(sRptHTML, lPos, 12, "Balance: " + JStrC(Totals(3) - Totals(2)), 0, False)


        ' Setting DocumentText renders the finished HTML in the browser control; after that the
        ' wait message is cleared.
        WB.DocumentText = sRptHTML
        ShowWaitMessage("", False, "")
        Return sTitle
    End Function

    ''' <summary>
    ''' ID picks the item set: -500 is messages, -501 is the calendar view and -502 is a list. Each
    ''' choice sets both the query and the title.
    ''' </summary>
    Public Function GenerateCalendarItems(ByRef WB As WebBrowser, ID As Integer)
        On Error Resume Next
        Dim lField As Integer
        Dim idx As Integer
        Dim sHtml As String
        Dim sText As String
        Dim sTitle As String

        sHtml = ""
        sTitle = "Planner"

        ' This report writes its own CSS rather than calling InitHTMLStyles; MainFont, MainFontA2
        ' and border_bottom are the classes the table below uses.
        sHtml &= "<style type=""text/css"">"
        sHtml &= "body {font-family: Arial, Helvetica, sans-serif;" _
                 & "font-size: 10px;}"

        sHtml &= ".MainFont {font-size: 12px;}"
        sHtml &= ".MainFontA {font-size: 14px;font-weight:bold;}"
        sHtml &= ".MainFont2 {font-size: 16px;}"
        sHtml &= ".MainFontA2 {font-size: 16px;font-weight:bold;}"
        sHtml &= ".StartGroupFont {font-size: 16px;}"
        sHtml &= ".TextBoxFont {font-size: 12px;}"

        sHtml &= "input.bigcheck {height: 25px;width: 25px;}"
        sHtml &= "input.midcheck {height: 20px;width: 20px;font-size: 26px;}"

        sHtml &= "tr.border_bottom td {border-bottom:1pt solid black;}"

        sHtml &= "</style>"

        sHtml &= "<head>"
        sHtml &= " <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""/>"
        sHtml &= "</head>"
        sHtml &= "<body>"

        ' Messages are items where the current employee is either emp_id or user_id. Type is
        ' compared against the value InputEncrypt returns for "4", and gFilterSQL is appended as
        ' extra conditions.
        If ID = -500 Then 'Messages
            SelQuery("SELECT * FROM tcalitem" _
                     + " WHERE (emp_id='" + JStrL(gEmployeeID) + "' OR user_id='" + JStrL(gEmployeeID) + "') AND type='" + InputEncrypt("4", 0, False) + "' " + gFilterSQL, 0, 0, True)
            AddTitle(sHtml, 26, "Messages - " + gPlannerName, 0)
        ElseIf ID = -501 Then 'Calendar
            ' nList on the calendar form decides the match: 0 picks items owned by or shared with
            ' the calendar id, 1 picks by group_id, and any other value picks by location_id. All
            ' three leave out type '4'.
            idx = My.Forms.frmCalendar.nList
            ' TempRepeatRecords(True) is called only on this path, before the query.
            ' TempRepeatRecords(False) is called after the row loop for every ID.
            TempRepeatRecords(True)
            If idx = 0 Then
                ' user_share holds ids wrapped in square brackets, so the pattern searches for the
                ' bracketed calendar id, the same "[id]" form used when listing users below.
                SelQuery("SELECT * FROM tcalitem" _
                        + " WHERE ((user_id='" + JStrL(My.Forms.frmCalendar.nCalendarID) + "') OR user_share LIKE '%[" + JStrL(My.Forms.frmCalendar.nCalendarID) + "]%') " _
                        + " AND type<>'4' " + gFilterSQL, 0, 0, True)
            ElseIf idx = 1 Then
                SelQuery("SELECT * FROM tcalitem" _
                        + " WHERE (group_id='" + JStrL(My.Forms.frmCalendar.nCalendarID) + "') AND type<>'4' " + gFilterSQL, 0, 0, True)
            Else
                SelQuery("SELECT * FROM tcalitem" _
                        + " WHERE (location_id='" + JStrL(My.Forms.frmCalendar.nCalendarID) + "') AND type<>'4' " + gFilterSQL, 0, 0, True)
            End If
            AddTitle(sHtml, 26, "Calendar - " + gPlannerName, 0)

        ElseIf ID = -502 Then 'List
            ' List mode selects type '3' items that belong to the list_id matching the calendar
            ' form's current id.
            SelQuery("SELECT * FROM tcalitem" _
                    + " WHERE (list_id='" + JStrL(My.Forms.frmCalendar.nCalendarID) + "') AND type='3' " + gFilterSQL, 0, 0, True)
            AddTitle(sHtml, 26, "List - " + gPlannerName, 0)
        End If

        ' Nine header cells, one for each cell every row writes, in the same order.
        sHtml &= "<table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""5"">"
        sHtml &= "<tr>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Date</span></td>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Subject</span></td>"
        sHtml &= "<td width=""20%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Message</span></td>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Client ID</span></td>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Name</span></td>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Phone</span></td>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">User</span></td>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Group</span></td>"
        sHtml &= "<td width=""10%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Location</span></td>"
        sHtml &= "</tr>"

        Dim sName As String
        Dim sPhone As String
        Dim sCPID As String
        Dim sGroup As String
        Dim sLocation As String
        Dim sUsers As String

        ' Rows come from query slot 0, while the client and calendar lookups inside use slot 1 and
        ' close it each time, so the outer row stays in place.
        While slsGetRow(0)

            sHtml &= "<tr class=""border_bottom"">"

            ' In calendar view the date cell shows the start date and time, the end time, and the
            ' length in minutes in brackets. For example, 09:00 to 10:30 shows [90].
            If ID = -501 Then
                Dim sDbStart As String = InputGet("starttime", 0, False, 0)
                Dim sDbEnd As String = InputGet("endtime", 0, False, 0)
                Dim dtOldStart As Date = ReturnDateTime(sDbStart)
                Dim dtOldEnd As Date = ReturnDateTime(sDbEnd)
                Dim lOldTotalMinutes As Integer = DateDiff(DateInterval.Minute, dtOldStart, dtOldEnd)
                sHtml &= "<td><span class=""MainFont"">" + AddHtmlText(DateTimeConvertB(sDbStart)) + " to " + AddHtmlText(TimeConvertB(sDbEnd)) + " [" + JStrL(lOldTotalMinutes) + "]</span></td>"

            Else
                sHtml &= "<td><span class=""MainFont"">" + AddHtmlText(DateTimeConvertB(InputGet("date", 0, False, 0))) + "</span></td>"
            End If

            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText(InputGet("subject", 1, False, 0)) + "</span></td>"
            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText(InputGet("text", 1, False, 0)) + "</span></td>"

            ' These are reset for every row so that a row with no client, group or location does
            ' not show the previous row's values.
            sName = ""
            sPhone = ""
            sCPID = ""
            sUsers = ""
            sGroup = ""
            sLocation = ""

            sText = InputGet("client_id", 0, False, 0)
            ' Only client ids above 1 are looked up; 0, 1 or a non-numeric value (Val gives 0)
            ' leave the ID, Name and Phone cells empty.
            If Val(sText) > 1 Then
                sCPID = sText
                SelQuery("SELECT * FROM tclientdetails WHERE id='" + Replace(Trim(sText), "'", "''") + "'", 1, 0, True)
                If slsGetRow(1) Then
                    ' GetFieldOfType gives the column name for a logical field, and an empty
                    ' result skips that part. The last name is added only after a non-empty first
                    ' name, with one space between them.
                    sText = GetFieldOfType("FirstName", lField)
                    If Len(sText) > 0 Then
                        sText = InputGet(sText, lField, False, 1)
                        If Len(sText) > 0 Then
                            sName = sText
                            sText = GetFieldOfType("LastName", lField)
                            If Len(sText) > 0 Then
                                sText = InputGet(sText, lField, False, 1)
                                If Len(sText) > 0 Then
                                    sName = sName + " " + sText
                                End If
                            End If
                        End If
                    End If
                    ' The phone number falls back from Mobile to HomePhone to WorkPhone, and the
                    ' first non-empty value is used.
                    sText = GetFieldOfType("Mobile", lField)
                    If Len(sText) > 0 Then
                        sText = InputGet(sText, lField, False, 1)
                        If Len(sText) > 0 Then
                            sPhone = sText
                        Else
                            sText = GetFieldOfType("HomePhone", lField)
                            If Len(sText) > 0 Then
                                sText = InputGet(sText, lField, False, 1)
                                If Len(sText) > 0 Then
                                    sPhone = sText
                                Else
                                    sText = GetFieldOfType("WorkPhone", lField)
                                    If Len(sText) > 0 Then
                                        sText = InputGet(sText, lField, False, 1)
                                        If Len(sText) > 0 Then
                                            sPhone = sText
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                InputCloseSelect(1)
            End If

            sText = InputGet("location_id", 0, False, 0)
            ' The location name comes from tcalendar. If no row matches, sText still holds the id,
            ' so the raw id appears in the Location cell.
            If Val(sText) > 0 Then
                SelQuery("SELECT * FROM tcalendar WHERE id='" + Replace(sText, "'", "''") + "'", 1, 0, True)
                If slsGetRow(1) Then
                    sText = InputGet("name", 2, False, 1)
                End If
                InputCloseSelect(1)
                sLocation = sText
            End If

            sText = InputGet("group_id", 0, False, 0)
            ' The group cell works the same way as location: it shows the tcalendar name if one is
            ' found, otherwise the raw group id.
            If Val(sText) > 0 Then
                SelQuery("SELECT * FROM tcalendar WHERE id='" + Replace(sText, "'", "''") + "'", 1, 0, True)
                If slsGetRow(1) Then
                    sText = InputGet("name", 2, False, 1)
                End If
                InputCloseSelect(1)
                sGroup = sText
            End If

            ' The owner's user_id is added in brackets to the share list so the owner is listed as
            ' well. For example, "[3][7]" with owner 5 becomes "[3][7][5]".
            sText = InputGet("user_share", 0, False, 0)
            sText += "[" + Trim(InputGet("user_id", 0, False, 0)) + "]"
            ' Every user in the form's lvUsers whose bracketed Tag appears in that string is added
            ' by display name from SubItems(1). Names are joined with commas in lvUsers order, not
            ' in share order.
            For idx = 0 To My.Forms.frmCalendar.lvUsers.Items.Count - 1
                If InStr(sText, "[" + My.Forms.frmCalendar.lvUsers.Items(idx).Tag + "]") > 0 Then
                    If Len(sUsers) > 0 Then sUsers += ", "
                    sUsers += My.Forms.frmCalendar.lvUsers.Items(idx).SubItems(1).Text
                End If
            Next

            ' Every value goes through AddHtmlText before it is placed in a cell, just like the
            ' subject, message and date cells above.
            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText((sCPID)) + "</span></td>"
            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText((sName)) + "</span></td>"
            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText((sPhone)) + "</span></td>"
            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText((sUsers)) + "</span></td>"
            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText((sGroup)) + "</span></td>"
            sHtml &= "<td><span class=""MainFont"">" + AddHtmlText((sLocation)) + "</span></td>"
            sHtml &= "</tr>"
        End While

        sHtml += "</table>"

        TempRepeatRecords(False)

        WB.DocumentText = sHtml
        ' The same finished HTML that the browser shows is also kept in gExcelReport.
        gExcelReport = sHtml
        Return sTitle
    End Function


End Module

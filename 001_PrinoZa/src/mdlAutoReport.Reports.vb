' Builds the HTML reports that the application shows in a WebBrowser control, one public function
' per report type. Each function starts an HTML string, either from InitHTMLStyles or from its own
' inline CSS, then adds titles, header lines and tables through AddTitle, AddText, AddLine and
' BuildTable. The tables come from ListViews copied out of open forms, from custom-form fields or
' from SQL queries. The finished string is assigned to WB.DocumentText, and the report title is
' returned for the caller. Every function runs under On Error Resume Next, so a statement that
' fails is skipped and the report is built from whatever did succeed.
Partial Module mdlAutoReport

    Public Function GenerateSurveyReport(ByRef WB As WebBrowser)
        ' Any failure below, such as a missing form field, drops only that statement, and the
        ' report is still shown.
        On Error Resume Next
        Dim strReport As String, strTitle As String
        Dim lTempHTMLLine As Long
        ' The wait message is cleared again at the end of the function. Under On Error Resume Next
        ' execution always reaches that line, so the message does not stay on screen.
        ShowWaitMessage("Generating report, please wait...", True, "")
        ' The window caption of the custom form becomes both the report heading and the returned
        ' title.
        strTitle = frmCustomForm.Text
        strReport = ""
        ' This report writes its own style block instead of calling InitHTMLStyles. The font-size
        ' classes and checkbox sizes match the markup that GetHTMLFieldsSequenced emits.
        strReport = strReport & "<style type=" & ControlChars.Quote & "text/css" & ControlChars.Quote & ">"
        strReport = strReport & "body {font-family: Arial, Helvetica, sans-serif;"
        strReport = strReport & "font-size: 10px;"
        strReport = strReport & "margin-left: 10px;"
        strReport = strReport & "margin-top: 10px;"
        strReport = strReport & "margin-right: 10px;"
        strReport = strReport & "margin-bottom: 10px;"
        strReport = strReport & "}"
        strReport = strReport & ".DropDownFont {font-size: 10px;}"
        strReport = strReport & ".StartGroupFont {font-size: 16px;}"
        strReport = strReport & ".TextBoxFont {font-size: 12px;}"
        strReport = strReport & "input.bigcheck {height: 25px;width: 25px;}"
        strReport = strReport & "input.midcheck {height: 20px;width: 20px;font-size: 26px;}"
        strReport = strReport & ".break { page-break-before: always; }"
        strReport = strReport & ".item-form {margin:0px 0px 0px 0px;" & "background: blue;" & "}"
        strReport = strReport & "</style>"
        strReport = strReport & "<head>"
        strReport = strReport & " <meta http-equiv=" & ControlChars.Quote & "Content-Type" & ControlChars.Quote & " content=" & ControlChars.Quote & "text/html; charset=utf-8" & ControlChars.Quote & "/>"
        strReport = strReport & "</head>"
        strReport = strReport & "<body>"
        'Title
        AddTitle(strReport, 22, frmCustomForm.Text, 0)
        Dim lCustomID As Long = CLng(frmCustomForm.CustomContainer1.CustomForm1.CustomFieldID.GetValue(0, "", Nothing))
        ' FormType 1 forms show only the client ID. All other form types also carry a case ID and
        ' a session ID. A client ID of 1 is used for general records, not a real client, so it is
        ' never printed.
        If frmCustomForm.CustomContainer1.CustomForm1.FormType = 1 Then
            If gClientID <> 1 Then
                AddText(strReport, lTempHTMLLine, 16, "Client ID: " + JStrL(gClientID), 0, False)
            End If
        Else
            If gClientID <> 1 Then
                AddText(strReport, lTempHTMLLine, 16, "Client ID: " + JStrL(gClientID), 0, False)
            End If
            ' A gGroupServiceID of zero means no group service is selected, so the case ID falls
            ' back to the form's own GroupID.
            If gGroupServiceID = 0 Then
                AddText(strReport, lTempHTMLLine, 16, "Case ID: " + JStrL(frmCustomForm.CustomContainer1.CustomForm1.GroupID), 0, False)
            Else
                AddText(strReport, lTempHTMLLine, 16, "Case ID: " + JStrL(gGroupServiceID), 0, False)
            End If
            AddText(strReport, lTempHTMLLine, 16, "Session ID: " + JStrL(frmCustomForm.CustomContainer1.CustomForm1.SessionID), 0, False)
        End If

        ' The date is read from the form's date field and formatted by DateConvert before it is
        ' added as a header line.
        AddText(strReport, lTempHTMLLine, 16, "Date: " & DateConvert(frmCustomForm.CustomContainer1.CustomForm1.CustomFieldDate.GetValue(0, "", Nothing)), 0, False)

        ' Appends the form's fields in their sequence order as HTML. Unlike the other reports,
        ' this one does not go through a ListView or BuildTable.
        strReport = strReport + frmCustomForm.CustomContainer1.CustomForm1.GetHTMLFieldsSequenced(False, True)

        strReport = strReport & "</body>"
        strReport = strReport & "</html>"

        ' gExcelReport receives the complete document here, so an export sees the same HTML that
        ' the browser shows.
        gExcelReport = strReport
        WB.DocumentText = strReport
        ShowWaitMessage("", False, "")
        Return(strTitle)
    End Function

    Public Function GenerateListView(ByRef WB As WebBrowser)

        On Error Resume Next

        Dim strReport As String
        Dim bDrawOutline As Boolean

        ' InitHTMLStyles supplies the shared style header. gExcelReport is assigned this starting
        ' string before any content is added.
        strReport = InitHTMLStyles()
        bDrawOutline = True
        gExcelReport = strReport
        'Title
        AddTitle(strReport, 22, frmNote.Service, 0)

        ' output the view
        If frmCustomForm.Visible Then
            ' FormType 3 forms get no client or case ID lines.
            If frmCustomForm.CustomContainer1.CustomForm1.FormType <> 3 Then
                If gClientID <> 1 Then
                    AddTitle(strReport, 12, "Client ID:" + JStrL(gClientID), 0)
                End If
                If gGroupServiceID = 0 Then
                    AddTitle(strReport, 12, "Case ID:" + JStrL(frmCustomForm.CustomContainer1.CustomForm1.GroupID), 0)
                Else
                    AddTitle(strReport, 12, "Case ID:" + JStrL(gGroupServiceID), 0)
                End If
            End If

            ' A report taken from the custom form is drawn without an outline.
            bDrawOutline = False
            Dim lvTemp As ListView = New ListView
            CopyTable(gListView, lvTemp, False)
            Dim lvItem As ListViewItem = New ListViewItem
            Dim iLVcolumn As ColumnHeader
            'copy the total to the list
            For iLVcolumn_Index = 0 To frmCustomForm.lvTotal.Columns.Count - 1
                iLVcolumn = frmCustomForm.lvTotal.Columns.Item(iLVcolumn_Index)
                If iLVcolumn_Index = 0 Then
                    lvItem.Text = iLVcolumn.Text
                Else
                    lvItem.SubItems.Add(iLVcolumn.Text)
                End If
            Next iLVcolumn_Index
            lvTemp.Items.Add(lvItem)


            ' gListView is replaced by the copy that ends with the totals row, so later reads of
            ' gListView see that row as well.
            gListView = lvTemp
        End If

        'create a blank list view
        Dim lvTempHTML As ListView = New ListView


        'copy the report fields and values to the list view
        If frmCustomForm.Visible Then
            CopyTable(gListView, lvTempHTML, True) 'add duplicate row
        Else
            CopyTable(gListView, lvTempHTML, False) 'no duplicate row
        End If

        'build table for one column names, second column values
        BuildTable(lvTempHTML, strReport, bDrawOutline)

        WB.DocumentText = strReport

        Return(frmNote.Service)
    End Function

    Public Function GenerateGridReport(ByRef WB As WebBrowser)
        On Error Resume Next

        Dim strReport As String
        Dim bDrawOutline As Boolean

        strReport = InitHTMLStyles()
        bDrawOutline = True
        gExcelReport = strReport

        ' Serves as the line counter that AddText takes for the ID and Date lines below.
        Dim count As Integer

        'Title
        AddTitle(strReport, 22, frmNote.Service, 0)

        ' output the view
        If frmCustomForm.Visible Then
            ' Same header logic as GenerateListView: FormType 3 forms skip the ID lines, and
            ' client ID 1 is never printed.
            If frmCustomForm.CustomContainer1.CustomForm1.FormType <> 3 Then
                If gClientID <> 1 Then
                    AddTitle(strReport, 12, "Client ID:" + JStrL(gClientID), 0)
                End If
                ' As in GenerateListView, a zero gGroupServiceID falls back to the form's GroupID.
                If gGroupServiceID = 0 Then
                    AddTitle(strReport, 12, "Case ID:" + JStrL(frmCustomForm.CustomContainer1.CustomForm1.GroupID), 0)
                Else
                    AddTitle(strReport, 12, "Case ID:" + JStrL(gGroupServiceID), 0)
                End If
            End If

            ' The totals row is prepared exactly as in GenerateListView and stored back into
            ' gListView. This report then builds its table from the form grid, not from gListView.
            bDrawOutline = False
            Dim lvTemp As ListView = New ListView
            CopyTable(gListView, lvTemp, False)
            Dim lvItem As ListViewItem = New ListViewItem
            Dim iLVcolumn As ColumnHeader
            'copy the total to the list
            For iLVcolumn_Index = 0 To frmCustomForm.lvTotal.Columns.Count - 1
                iLVcolumn = frmCustomForm.lvTotal.Columns.Item(iLVcolumn_Index)
                If iLVcolumn_Index = 0 Then
                    lvItem.Text = iLVcolumn.Text
                Else
                    lvItem.SubItems.Add(iLVcolumn.Text)
                End If
            Next iLVcolumn_Index
            lvTemp.Items.Add(lvItem)


            gListView = lvTemp
        End If

        'create a blank list view
        Dim lvTempHTML As ListView = New ListView


        ' The ID and date lines come from the form's own fields, after the title and the client
        ' and case header.
        AddText(strReport, count, 12, "ID: " & frmCustomForm.CustomContainer1.CustomForm1.CustomFieldID.GetValue(0, "", Nothing), 0, False)
        AddText(strReport, count, 12, "Date: " & DateConvert(frmCustomForm.CustomContainer1.CustomForm1.CustomFieldDate.GetValue(0, "", Nothing)), 0, False)

        ' Appends the form's field values as HTML ahead of the grid table.
        frmCustomForm.CustomContainer1.CustomForm1.GetHTMLFieldsValue(strReport, True)

        'copy the report fields and values to the list view
        frmCustomForm.CustomContainer1.CustomForm1.CopyGridToList(lvTempHTML)

        'build table for one column names, second column values
        BuildTable(lvTempHTML, strReport, bDrawOutline)

        WB.DocumentText = strReport

        Return(frmNote.Service)
    End Function

    Public Function GenerateGeneralReport(ByRef WB As WebBrowser)
        On Error Resume Next
        Dim strReport As String, strTitle As String
        strTitle = "General Records Report"
        strReport = InitHTMLStyles()
        gExcelReport = strReport
        'Title
        AddTitle(strReport, 22, strTitle, 0)


        Dim lvTempHTML As ListView = New ListView

        'Client History
        AddTitle(strReport, 16, "History", 0)
        ' Copies the client's history list. A totals row is appended below it to line up with the
        ' history columns.
        CopyTable(frmClient.lvHistory, lvTempHTML, False)
        ' The totals row has eleven cells. Five are blank, five hold the captions of lvTotal
        ' columns 1 to 5, and the last is blank. Its totals therefore sit under history columns 5
        ' to 9, and lvTotal column 0 is not used.
        Dim iLVitem As ListViewItem = New ListViewItem
        iLVitem.Text = ""
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(1).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(2).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(3).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(4).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(5).Text)
        iLVitem.SubItems.Add("")
        lvTempHTML.Items.Add(iLVitem)
        BuildTable(lvTempHTML, strReport, False)

        WB.DocumentText = strReport

        Return(strTitle)
    End Function

    Public Function GenerateClientReport(ByRef WB As WebBrowser)
        On Error Resume Next
        Dim strReport As String, strTitle As String
        strTitle = "Client Report"
        strReport = InitHTMLStyles()
        gExcelReport = strReport
        'Title
        AddTitle(strReport, 22, strTitle, 0)
        ' This header always shows gClientID, including the value 1 that other reports hide.
        AddTitle(strReport, 12, "Client ID: " + JStrL(gClientID), 0)


        Dim lvTempHTML As ListView = New ListView

        'Output Client information 
        frmClient.CustomContainer1.CustomForm1.GetFieldAndValues(lvTempHTML)
        AddTitle(strReport, 16, "Summary", 0)
        BuildTable(lvTempHTML, strReport, True)

        'Client History
        AddTitle(strReport, 16, "History", 0)
        ' The same ListView is refilled with the history list and then given the eleven-cell
        ' totals row built as in GenerateGeneralReport.
        CopyTable(frmClient.lvHistory, lvTempHTML, False)
        Dim iLVitem As ListViewItem = New ListViewItem
        iLVitem.Text = ""
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add("")
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(1).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(2).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(3).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(4).Text)
        iLVitem.SubItems.Add(frmClient.lvTotal.Columns.Item(5).Text)
        iLVitem.SubItems.Add("")
        lvTempHTML.Items.Add(iLVitem)
        BuildTable(lvTempHTML, strReport, False)

        ' The related-clients table is added only when that form is open and its link list has
        ' more than one row.
        If frmRelatedClients.Visible And frmRelatedClients.lvLink.Items.Count > 1 Then
            AddTitle(strReport, 16, "Related Clients", 0)
            CopyTable(frmRelatedClients.lvLink, lvTempHTML, False)
            BuildTable(lvTempHTML, strReport, True)
        End If

        WB.DocumentText = strReport

        Return(strTitle)
    End Function

    Public Function GenerateCloudDetails(ByRef WB As WebBrowser)
        On Error Resume Next
        Dim strReport As String, strTitle As String
        strTitle = "Cloud Backup Details"
        strReport = InitHTMLStyles()
        gExcelReport = strReport
        ' The page carries the current date, an explanatory paragraph, a blank title line as a
        ' spacer, and the backup password held in gBackupPassword2 in large type.
        AddTitle(strReport, 16, "Date:  " + DateFormat(Date.Now), 0)
        AddText(strReport, 12, 0, "The Cloud Backup Password is NOT stored on VELMERIX Flex servers. This password should be printed and kept in a secure location. If the password is lost a Cloud Backup Recovery is not possible.", 0, False)
        AddTitle(strReport, 12, "", 0)
        AddTitle(strReport, 16, "Cloud Backup Password", 0)
        AddTitle(strReport, 22, gBackupPassword2, 0)
        WB.DocumentText = strReport

        Return(strTitle)
    End Function


    Public Function GenerateCaseNote(ByRef WB As WebBrowser)
        On Error Resume Next
        Dim strReport As String, strTitle As String
        Dim strSQL As String
        Dim lvDate As New ListView, lvSum As New ListView
        Dim strFilter As String
        'keep track of the HTML lines
        Dim iHTMLLine As Short
        'used for AddLine
        Dim lTempHTMLLine As Long
        Dim iLV_Index As Integer
        Dim iColumnList(3) As CustomForm.ColumnInfo
        iHTMLLine = 0
        strTitle = "Case Note Report"
        ShowWaitMessage("Generating report, please wait...", True, "")
        strReport = InitHTMLStyles()
        gExcelReport = strReport
        'Title
        AddTitle(strReport, 22, strTitle, 0)

        'Report Date
        '----- add a line ----
        lTempHTMLLine = iHTMLLine
        AddLine(strReport, lTempHTMLLine)
        iHTMLLine = lTempHTMLLine
        '---------------------
        If gReportStartDate <> RemoveTime(gReportEndDate) Then
            AddTitle(strReport, 12, "Reporting Period", 1)
            AddTitle(strReport, 12, DateFormat(gReportStartDate) + "   to   " + DateFormat(gReportEndDate), 0)
        Else
            AddTitle(strReport, 12, "Report Date:  " + DateFormat(gReportStartDate), 0)
        End If
        'Office Filter
        If Len(gOutletFilterName) > 0 Then
            '----- add a line ----
            lTempHTMLLine = iHTMLLine
            AddLine(strReport, lTempHTMLLine)
            iHTMLLine = lTempHTMLLine
            '---------------------
            lTempHTMLLine = iHTMLLine
            AddText(strReport, lTempHTMLLine, 12, "Records selected from office: " & gOutletFilterName, 0, False)
            iHTMLLine = lTempHTMLLine
            '----- add a line ----
            lTempHTMLLine = iHTMLLine
            AddLine(strReport, lTempHTMLLine)
            iHTMLLine = lTempHTMLLine
            '---------------------
        End If

        '==========================
        'we need 4 columns
        iColumnList(0).Encrypted = 1
        iColumnList(0).Name = "Case Note Title"

        iColumnList(1).Encrypted = 0
        iColumnList(1).Name = "Occurrences"

        iColumnList(2).Encrypted = 0
        iColumnList(2).Name = "Clients"

        '==========================
        'Setup the Summary
        'tcasenote.Title
        '----- add a line ----
        lTempHTMLLine = iHTMLLine
        AddLine(strReport, lTempHTMLLine)
        iHTMLLine = lTempHTMLLine
        '---------------------
        AddTitle(strReport, 16, "Client Case Notes", 0)
        strFilter = ""
        ' gOutletFilter is prefixed with the table name, so it must be a condition on a tcasenote
        ' column. When it is empty, no office restriction is added.
        If Len(gOutletFilter) > 0 Then
            strFilter = " AND tcasenote." & gOutletFilter
        End If

        ' Single quotes in the dates are doubled because the values are placed inside quoted SQL
        ' literals.
        Dim strStartDate As String = Replace(gReportStartDate, "'", "''")
        Dim strEndDate As String = Replace(gReportEndDate, "'", "''")

        ' Rows with client_id '1' are excluded here, because those are general records and are
        ' reported separately below. Per title, Occurrences2 is the count of distinct titles,
        ' which is always 1. That placeholder keeps a third column that the loop below overwrites.
        strSQL = "SELECT  Title,COUNT(title) as Occurrences,COUNT(DISTINCT title) as Occurrences2 " &
                  "FROM tcasenote WHERE date>='" & strStartDate &
                  "' AND date<='" & strEndDate &
                  "' AND client_id<>'1' " & strFilter & "  GROUP BY Title"
        FillListView(strSQL, lvDate, iColumnList)


        ' Counts distinct clients per title under the same date, client and office conditions as
        ' the query above.
        strSQL = "SELECT  Title,COUNT(DISTINCT client_id) as Client " &
                 "FROM tcasenote WHERE date>='" & strStartDate &
                 "' AND date<='" & strEndDate & "'  AND client_id<>'1'  " & strFilter & " GROUP BY Title"
        FillListView(strSQL, lvSum, Nothing)


        ' Rows are paired by position, so this relies on both grouped queries returning titles in
        ' the same order. For example, a title used 5 times by 3 clients ends as Title | 5 | 3.
        For iLV_Index = 0 To lvDate.Items.Count - 1
            lvDate.Items(iLV_Index).SubItems(2).Text = lvSum.Items(iLV_Index).SubItems(1).Text
        Next iLV_Index
        '----- add a line ----
        lTempHTMLLine = iHTMLLine
        AddLine(strReport, lTempHTMLLine)
        iHTMLLine = lTempHTMLLine
        '---------------------
        BuildTable(lvDate, strReport, True)

        '----- add a line ----
        lTempHTMLLine = iHTMLLine
        AddLine(strReport, lTempHTMLLine)
        iHTMLLine = lTempHTMLLine
        '---------------------
        '----- add a line ----
        lTempHTMLLine = iHTMLLine
        AddLine(strReport, lTempHTMLLine)
        iHTMLLine = lTempHTMLLine
        '---------------------

        AddTitle(strReport, 16, "General Records Case Notes", 0)

        ' General records are the rows with client_id '1'. lvDate is refilled for this second
        ' table with only title and occurrence values, so no client column is filled.
        strSQL = "SELECT  Title,COUNT(title) as Occurrences FROM tcasenote " &
            "WHERE date>='" & strStartDate & "' AND date<='" & strEndDate &
              "' AND client_id='1' " & strFilter & " GROUP BY Title"
        FillListView(strSQL, lvDate, iColumnList)
        '----- add a line ----
        lTempHTMLLine = iHTMLLine
        AddLine(strReport, lTempHTMLLine)
        iHTMLLine = lTempHTMLLine
        '---------------------

        BuildTable(lvDate, strReport, True)

        WB.DocumentText = strReport
        ' Clears the wait message shown at the start, once the document has been handed to the
        ' browser.
        ShowWaitMessage("", False, "")
        Return(strTitle)
    End Function

    Public Function GenerateLog(ByRef WB As WebBrowser)
        On Error Resume Next
        Dim strReport As String, strTitle As String
        Dim iHTMLLine As Short
        strTitle = "User Log"
        ShowWaitMessage("Generating report, please wait...", True, "")
        strReport = InitHTMLStyles()
        gExcelReport = strReport
        'Title
        AddTitle(strReport, 22, strTitle, 0)
        '----- add a line ----
        Dim lTempHTMLLine As Long = iHTMLLine
        AddLine(strReport, lTempHTMLLine)
        iHTMLLine = lTempHTMLLine
        '---------------------

        Dim iLVcolumn As ColumnHeader

        Dim lvList As New ListView
        ' The output list repeats lvLog's column captions and adds a trailing "No." column for a
        ' row number.
        For iLVcolumn_Index As Integer = 0 To frmLog.lvLog.Columns.Count - 1
            iLVcolumn = frmLog.lvLog.Columns(iLVcolumn_Index)
            lvList.Columns.Add(iLVcolumn.Text)
        Next iLVcolumn_Index
        lvList.Columns.Add("No.")
        Dim iLVitem As ListViewItem
        ' Each row copies the item text and subitems 1 to 5, so lvLog rows need six cells. A
        ' missing subitem only skips that Add because of On Error Resume Next.
        For iLVItem_Index As Integer = 0 To frmLog.lvLog.Items.Count - 1
            iLVitem = New ListViewItem
            iLVitem.Text = frmLog.lvLog.Items.Item(iLVItem_Index).Text
            iLVitem.SubItems.Add(frmLog.lvLog.Items.Item(iLVItem_Index).SubItems(1))
            iLVitem.SubItems.Add(frmLog.lvLog.Items.Item(iLVItem_Index).SubItems(2))
            iLVitem.SubItems.Add(frmLog.lvLog.Items.Item(iLVItem_Index).SubItems(3))
            iLVitem.SubItems.Add(frmLog.lvLog.Items.Item(iLVItem_Index).SubItems(4))
            iLVitem.SubItems.Add(frmLog.lvLog.Items.Item(iLVItem_Index).SubItems(5))
            ' Row numbers are 1-based, so the third log entry gets "3".
            iLVitem.SubItems.Add(JStrL(iLVItem_Index + 1))
            lvList.Items.Add(iLVitem)
        Next iLVItem_Index

        ' BuildTable renders the copied log with an outline.
        BuildTable(lvList, strReport, True)

        WB.DocumentText = strReport
        ShowWaitMessage("", False, "")

        Return(strTitle)
    End Function

End Module

' Builds the printable HTML report of calendar items and manages the temporary repeat rows that
' feed it. GenerateCalendarItemsOld picks a tcalitem query from its ID code, walks the rows of
' select slot 0, and writes one table per item. It looks up client, group and location details
' through slot 1, then hands the finished page to the WebBrowser and to gExcelReport. For the
' calendar view it first calls TempRepeatRecords(True), which inserts dated copies of repeating
' items marked with rep -1 so the same select picks them up, and it ends with
' TempRepeatRecords(False), which deletes those copies again. AddImage appends a picture tag to a
' report string and to gExcelReport.
Partial Module mdlAutoReport

    ''' <summary>
    ''' ID -500 lists messages, -501 the calendar chosen in frmCalendar (by user, group or location)
    ''' and -502 a list; any other ID runs no select here. The function returns the string Planner,
    ''' and the page itself goes to WB and gExcelReport.
    ''' </summary>
    Public Function GenerateCalendarItemsOld(ByRef WB As WebBrowser, ID As Integer)

        ' Any runtime error jumps to the next statement, so a failing query or lookup leaves gaps
        ' in the page rather than stopping the report.
        On Error Resume Next
        Dim sID As String
        Dim sHTML As String, sType As String
        Dim nOutputCol As Integer
        sHTML = ""
        sType = "Planner"


        ' These are the classes the cells below use: MainFontA2 for the header row, MainFont2 for
        ' the first data row, and MainFontA and MainFont for label and value cells.
        sHTML = sHTML & "<style type=""text/css"">"
        sHTML = sHTML & "body {font-family: Arial, Helvetica, sans-serif;font-size: 10px;}"
        sHTML = sHTML & ".MainFont {font-size: 12px;}"
        sHTML = sHTML & ".MainFontA {font-size: 14px;font-weight:bold;}"
        sHTML = sHTML & ".MainFont2 {font-size: 16px;}"
        sHTML = sHTML & ".MainFontA2 {font-size: 16px;font-weight:bold;}"
        sHTML = sHTML & ".StartGroupFont {font-size: 16px;}"
        sHTML = sHTML & ".TextBoxFont {font-size: 12px;}"
        sHTML = sHTML & "input.bigcheck {height: 25px;width: 25px;}"
        sHTML = sHTML & "input.midcheck {height: 20px;width: 20px;font-size: 26px;}"
        sHTML = sHTML & "</style>"

        sHTML = sHTML & "<head>"
        sHTML = sHTML & " <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""/>"
        sHTML = sHTML & "</head>"
        sHTML = sHTML & "<body>"

        If ID = -500 Then
            Call SelQuery("SELECT * FROM tcalitem WHERE (emp_id='" & JStrL(gEmployeeID) & "' OR user_id='" & JStrL(gEmployeeID) & "') AND type='" & InputEncrypt("4", 0, False) & "' " & gFilterSQL, 0, 0, True)
            Call AddTitle(sHTML, 26, "Messages - " & gPlannerName, 0)
        ElseIf ID = -501 Then
            Dim nT As Integer
            ' nList chooses the filter column: 0 matches the user_id or the id wrapped in square
            ' brackets inside user_share, 1 matches the group, and any other value matches the
            ' location.
            nT = frmCalendar.nList

            ' This runs before the select so that the temporary repeat copies it inserts are
            ' returned by that select; the copies keep the source row's user, group, location,
            ' share and type, so they pass the same filter.
            TempRepeatRecords(True)
            If nT = 0 Then
                Call SelQuery("SELECT * FROM tcalitem WHERE ((user_id='" & JStrL(frmCalendar.nCalendarID) & "') OR user_share LIKE '%[" & JStrL(frmCalendar.nCalendarID) & "]%')  AND type<>'4' " & gFilterSQL, 0, 0, True)
            ElseIf nT = 1 Then
                Call SelQuery("SELECT * FROM tcalitem WHERE (group_id='" & JStrL(frmCalendar.nCalendarID) & "') AND type<>'4' " & gFilterSQL, 0, 0, True)
            Else
                Call SelQuery("SELECT * FROM tcalitem WHERE (location_id='" & JStrL(frmCalendar.nCalendarID) & "') AND type<>'4' " & gFilterSQL, 0, 0, True)
            End If
            Call AddTitle(sHTML, 26, "Calendar - " & gPlannerName, 0)
        ElseIf ID = -502 Then
            Call SelQuery("SELECT * FROM tcalitem WHERE (list_id='" & JStrL(frmCalendar.nCalendarID) & "') AND type='3' " & gFilterSQL, 0, 0, True)
            Call AddTitle(sHTML, 26, "List - " & gPlannerName, 0)
        End If

        ' Each row of slot 0 becomes one table: a header, then created date, user and subject,
        ' then start and end dates beside a message cell spanning 12 rows, then the optional
        ' client, user, group and location rows.
        While slsGetRow(0)

            sHTML = sHTML & "<table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""5"">"
            sHTML = sHTML & "<tr>"
            sHTML = sHTML & "<td width=""25%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">Date Created</span></td>"
            sHTML = sHTML & "<td width=""25%"" bgcolor=""#BBC4FB""><span class=""MainFontA2"">User</span></td>"
            sHTML = sHTML & "<td width=""50%"" bgcolor=""#BBC4FB"" align=""center""><span class=""MainFontA2"">Subject</span></td>"
            sHTML = sHTML & "</tr>"
            sHTML = sHTML & "<tr>"
            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont2"">" & AddHtmlText(DateTimeConvert(InputGet("date", 0, False, 0))) & "</span></td>"
            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont2"">" & AddHtmlText(GetEmployeeDisplayName(Val(InputGet("emp_id", 0, False, 0)))) & "</span></td>"
            sHTML = sHTML & "<td  bgcolor=""#E3E8FD"" align=""center""><span class=""MainFont2"">" & AddHtmlText(InputGet("subject", 1, False, 0)) & "</span></td>"
            sHTML = sHTML & "</tr>"
            sHTML = sHTML & "<tr>"
            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Start Date</span></td>"
            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(DateTimeConvert(InputGet("starttime", 0, False, 0))) & "</span></td>"
            sHTML = sHTML & "<td align=""center""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Message</span></td>"
            sHTML = sHTML & "</tr>"
            sHTML = sHTML & "<tr>"
            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">End Date</span></td>"
            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(DateTimeConvert(InputGet("endtime", 0, False, 0))) & "</span></td>"
            sHTML = sHTML & "<td rowspan=""12"" style=""border: 1px solid #000;"" valign=""top"" class=""MainFont""  >" & AddHtmlText(InputGet("text", 1, False, 0)) & "</td>"
            sHTML = sHTML & "</tr>"

            ' Client details appear only for a client_id above 1, so 0, 1 and blank skip the
            ' block; the lookup runs in slot 1, and the item's own fields are read from slot 0
            ' again afterwards.
            sID = InputGet("client_id", 0, False, 0)
            If Val(sID) > 1 Then
                sHTML = sHTML & "<tr>"
                sHTML = sHTML & "<td align=""right""   bgcolor=""#E3E8FD""><span class=""MainFontA"">Client ID</span></td>"
                sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                sHTML = sHTML & "</tr>"

                SelQuery("SELECT * FROM tclientdetails WHERE id='" & JStrL(Trim(sID)) & "'", 1, 0, True)
                If slsGetRow(1) Then

                    ' GetFieldOfType gives the client column for a field kind, and nOutputCol goes
                    ' with it to InputGet; an empty column name or an empty value drops the row,
                    ' and the same pattern repeats for each contact field below.
                    sID = GetFieldOfType("Organization", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right"" bgcolor=""#E3E8FD""><span class=""MainFontA"">Organization</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    sID = GetFieldOfType("FirstName", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right"" bgcolor=""#E3E8FD""><span class=""MainFontA"">First Name</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    sID = GetFieldOfType("LastName", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Last Name</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    sID = GetFieldOfType("HomePhone", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Home Phone</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    sID = GetFieldOfType("Mobile", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Mobile</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    sID = GetFieldOfType("WorkPhone", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Work Phone</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    sID = GetFieldOfType("Fax", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Fax</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    sID = GetFieldOfType("Email", nOutputCol)
                    If Len(sID) > 0 Then
                        sID = InputGet(sID, nOutputCol, False, 1)
                        If Len(sID) > 0 Then
                            sHTML = sHTML & "<tr>"
                            sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Email</span></td>"
                            sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                            sHTML = sHTML & "</tr>"
                        End If
                    End If

                    Call InputCloseSelect(1)
                End If
            End If


            ' Shown for any user_id above 0 and resolved to a display name; this column is
            ' separate from the emp_id shown in the top row.
            sID = InputGet("user_id", 0, False, 0)
            If Val(sID) > 0 Then
                sHTML = sHTML & "<tr>"
                sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">User</span></td>"
                sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & GetEmployeeDisplayName(Val(sID)) & "</span></td>"
                sHTML = sHTML & "</tr>"
            End If


            ' The group name comes from tcalendar; if no row matches, sID still holds the numeric
            ' id, which is then printed in place of a name.
            sID = InputGet("group_id", 0, False, 0)
            If Val(sID) > 0 Then
                SelQuery("SELECT * FROM tcalendar WHERE id='" & JStrL(sID) & "'", 1, 0, True)
                If slsGetRow(1) Then
                    sID = InputGet("name", 2, False, 1)
                End If
                Call InputCloseSelect(1)
                sHTML = sHTML & "<tr>"
                sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Group</span></td>"
                sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                sHTML = sHTML & "</tr>"
            End If


            ' Same lookup for the location, so an unmatched id is printed as the number.
            sID = InputGet("location_id", 0, False, 0)
            If Val(sID) > 0 Then
                SelQuery("SELECT * FROM tcalendar WHERE id='" & JStrL(sID) & "'", 1, 0, True)
                If slsGetRow(1) Then
                    sID = InputGet("name", 2, False, 1)
                End If
                Call InputCloseSelect(1)
                sHTML = sHTML & "<tr>"
                sHTML = sHTML & "<td align=""right""  bgcolor=""#E3E8FD""><span class=""MainFontA"">Location</span></td>"
                sHTML = sHTML & "<td  bgcolor=""#E3E8FD""><span class=""MainFont"">" & AddHtmlText(sID) & "</span></td>"
                sHTML = sHTML & "</tr>"
            End If

            sHTML = sHTML & "</table>"
            sHTML = sHTML & "<br>"

        End While

        ' This runs for every ID, not only -501, and deletes all rows with rep -1 after the report
        ' rows have been read.
        Call TempRepeatRecords(False)
        ' Setting DocumentText loads the page into the control; gExcelReport is replaced with the
        ' same text, so an AddImage call has to come after this for its image to stay in
        ' gExcelReport.
        WB.DocumentText = sHTML
        gExcelReport = sHTML

        GenerateCalendarItemsOld = sType
    End Function

    ''' <summary>
    ''' With Create True, adds a copy of each repeating item (rep above 0) in the selected calendar
    ''' for each repeat date inside the filter's date range; with Create False, deletes every row
    ''' whose rep is -1. Copies are made only when the start-date filter box is checked.
    ''' </summary>
    Public Sub TempRepeatRecords(Create As Boolean)
        On Error Resume Next
        Dim I As Integer, nCount As Integer
        Dim J As Long, nID As Integer, nMonths As Integer
        Dim StartTime As DateTime, EndTime As DateTime

        If Create = True Then

            If frmCalenderFilter.chkStartDate.Checked = True And frmCalenderFilter.chkStartDate.Checked = True Then

                ' This uses the same three-way nList choice as the calendar report, limited to
                ' rows with rep above 0, so copies already marked -1 are never repeated again.
                nID = frmCalendar.nList
                If nID = 0 Then
                    SelQuery("SELECT * FROM tcalitem WHERE ((user_id='" & JStrL(frmCalendar.nCalendarID) & "') OR user_share LIKE '%[" & JStrL(frmCalendar.nCalendarID) & "]%') AND type<>'4' AND rep>0" & gFilterSQL, 0, 0, True)
                ElseIf nID = 1 Then
                    SelQuery("SELECT * FROM tcalitem WHERE (group_id='" & JStrL(frmCalendar.nCalendarID) & "') AND type<>'4' AND rep>0" & gFilterSQL, 0, 0, True)
                Else : SelQuery("SELECT * FROM tcalitem WHERE (location_id='" & JStrL(frmCalendar.nCalendarID) & "') AND type<>'4' AND rep>0" & gFilterSQL, 0, 0, True)
                End If

                Dim myID As New List(Of Long)
                Dim myRep As New List(Of Long)
                Dim myStartTime As New List(Of DateTime)
                Dim myEndTime As New List(Of DateTime)

                While slsGetRow(0)
                    myID.Add(Val(InputGet("id", 0, False, 0)))
                    myStartTime.Add(DateTime.Parse(InputGet("starttime", 0, False, 0)))
                    myEndTime.Add(DateTime.Parse(InputGet("endtime", 0, False, 0)))
                    myRep.Add(Val(InputGet("rep", 0, False, 0)))
                End While

                Dim RangeStart, RangeEnd As DateTime
                Dim SVStartTime, SVEndTime As String

                RangeStart = frmCalenderFilter.StartDate.Value
                RangeEnd = frmCalenderFilter.EndDate.Value

                Dim SkipNext As Boolean = True


                ' Each step moves forward from the stored times, so the stored occurrence itself
                ' is never copied and the first copy is one period later. Example: a weekly item
                ' whose range ends before its fourth week gets copies at one, two and three weeks,
                ' and the fourth step, past RangeEnd, ends the loop.
                For I = 0 To myID.Count - 1

                    StartTime = myStartTime(I)
                    EndTime = myEndTime(I)
                    J = 0
                    nMonths = 0
                    ' nMonths restarts so that month steps count from this item's own stored
                    ' start.
                    SkipNext = True

                    While SkipNext = True

                        ' rep 1 to 5 select day, week, two weeks, month or year; other values
                        ' match no case and leave the times as they are.
                        Select Case myRep(I)
                            Case 1 'day
                                StartTime = DateAdd(DateInterval.Day, 1, StartTime)
                                EndTime = DateAdd(DateInterval.Day, 1, EndTime)
                            Case 2 'week
                                StartTime = DateAdd(DateInterval.Day, 7, StartTime)
                                EndTime = DateAdd(DateInterval.Day, 7, EndTime)
                            Case 3 '2 weeks
                                StartTime = DateAdd(DateInterval.Day, 14, StartTime)
                                EndTime = DateAdd(DateInterval.Day, 14, EndTime)
                            Case 4 'month
                                ' DateAdd clamps to the month's last day. Each step counts from the
                                ' stored start, so a start on day 31 returns to day 31 when it can.
                                nMonths = nMonths + 1
                                StartTime = DateAdd(DateInterval.Month, nMonths, myStartTime(I))
                                EndTime = DateAdd(DateInterval.Month, nMonths, myEndTime(I))
                            Case 5 'year
                                StartTime = DateAdd(DateInterval.Year, 1, StartTime)
                                EndTime = DateAdd(DateInterval.Year, 1, EndTime)
                        End Select

                        ' Both range bounds are inclusive. Steps before RangeStart are skipped,
                        ' and the loop stops at the first step after the range. J caps
                        ' the copies at 31 per entry, so a daily entry over a year-long range
                        ' yields at most 31.
                        If StartTime >= RangeStart And StartTime <= RangeEnd And J < 31 Then

                            ' The new times are written as 24-hour yyyy-MM-dd HH:mm:ss text.
                            SVStartTime = Format(StartTime, "yyyy-MM-dd HH:mm:ss")
                            SVEndTime = Format(EndTime, "yyyy-MM-dd HH:mm:ss")

                            ' The copy takes every listed column from the source row by id, and
                            ' GetLastID then gives the new row's id so that only its times and rep
                            ' are rewritten. rep -1 marks the row for the delete branch and keeps
                            ' it out of the rep above 0 select.
                            ExeQuery("INSERT INTO tcalitem (date,mod_date,emp_id ,outlet_id , starttime, endtime,subject,text, type, color, user_id, group_id, location_id, client_id, read,changed,shared_id,list_id,user_share,rep,rem) SELECT date,mod_date,emp_id ,outlet_id , starttime, endtime,subject,text, type, color, user_id, group_id, location_id, client_id, read,changed,shared_id,list_id,user_share,rep,rem" & " FROM tcalitem WHERE id='" & JStrL(myID(I)) & "'", 0)
                            nCount = GetLastID()

                            Call InputClear("tcalitem")
                            Call InputAdd(SVStartTime, "starttime", 0, False)
                            Call InputAdd(SVEndTime, "endtime", 0, False)
                            Call InputAdd("-1", "rep", 0, False)
                            Call InputUpdate(nCount, False, 0)

                            J = J + 1
                        ElseIf StartTime < RangeStart And myRep(I) >= 1 And myRep(I) <= 5 Then
                            SkipNext = True
                        Else
                            SkipNext = False
                        End If
                    End While
                Next

            End If

        Else
            ' Removes every temporary copy in one statement, whichever calendar it came from.
            ExeQuery("DELETE FROM tcalitem WHERE rep='" & -1 & "'", 0)
        End If
    End Sub

    ''' <summary>
    ''' Appends an image tag of fixed size 495 by 356, pointing at a file under gTempPath, to both
    ''' the given HTML and gExcelReport; nImage is joined straight onto gTempPath, so gTempPath
    ''' needs its trailing separator.
    ''' </summary>
    Public Sub AddImage(nImage As String, ByRef HTML As String)
        On Error Resume Next
        Dim sString As String
        Dim sTempPath As String

        sTempPath = gTempPath
        sString = "<p><img src=""file://" & gTempPath & nImage & """ width=""495"" height=""356"" /></p>"
        HTML = HTML & sString
        gExcelReport = gExcelReport & sString
    End Sub
End Module

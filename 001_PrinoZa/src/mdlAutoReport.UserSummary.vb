Partial Module mdlAutoReport
    ''' <summary>
    ''' UserSummary fills a new ListView with one row per employee in the IDCode table within the
    ''' report date range, using three passes over the database. Each pass counts only rows whose
    ''' client_id is in IDLIst. An employee still gets a row when all its counts are zero, because
    ''' the first pass adds it either way. OtherList is ByRef and is replaced, so the caller
    ''' receives the new control.
    ''' </summary>
    Public Sub UserSummary(ByRef OtherList As ListView, ByVal IDCode As String, ByVal ExtraSQL As String, ByVal IDLIst As Generic.List(Of Long))
        ' On Error Resume Next skips any statement that fails, such as a query or a conversion,
        ' and carries on. A failure therefore yields a partial or empty list instead of an
        ' exception.
        On Error Resume Next

        Dim tempsql As String
        Dim bExcludeAdmin As Boolean
        Dim newitem As ListViewItem
        ' The Clients column is shown only when ExtraSQL is exactly this string. Any other text,
        ' even the same filter with different spacing, hides it. ExtraSQL is not used anywhere
        ' else in this method.
        If ExtraSQL = " AND tclientdetails.id<>'1'" Then
            bExcludeAdmin = True
        Else
            bExcludeAdmin = False
        End If
        OtherList = New ListView
        ShowWaitMessage("Generating report, please wait...", True, "User Summary")

        ' First pass: one row per matching record, joined to tclientdetails and narrowed by
        ' gFilterSQL. Occurrences ends up as the number of in-list records for each employee.
        tempsql = "SELECT " & IDCode & ".emp_id,client_id FROM " & IDCode & ",tclientdetails WHERE tclientdetails.id=" & IDCode & ".client_id AND " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "'" & gFilterSQL
        Dim mySrchList As New List(Of statItem)
        Dim sStat As statItem
        Dim tempemp As String
        Dim bFoundTemp As Boolean = False
        SelQuery(tempsql, 0, 0, True)
        While slsGetRow(0)
            bFoundTemp = False
            tempemp = InputGet("emp_id", 0, False, 0)
            ' Linear search by the emp_id text, so each row costs one scan of the list built so
            ' far. bFoundTemp keeps an employee from being added twice.
            For j = 0 To mySrchList.Count - 1
                If mySrchList(j).itemName = tempemp Then
                    If IDLIst.Contains(Val(InputGet("client_id", 0, False, 0))) Then
                        mySrchList(j).Occurrences += 1
                    End If
                    bFoundTemp = True
                End If
            Next
            If Not bFoundTemp Then
                sStat = New statItem
                sStat.itemName = tempemp
                ' A newly seen employee starts at 1 if this first row's client is in IDLIst,
                ' otherwise at 0. Example: rows (emp 5, client 9 not listed) then (emp 5, client 3
                ' listed) give one entry for 5 with Occurrences 1.
                sStat.Occurrences = If(IDLIst.Contains(Val(InputGet("client_id", 0, False, 0))), 1, 0)
                mySrchList.Add(sStat)
            End If
        End While

        ' Second pass: DISTINCT over (client_id, emp_id) pairs, so Total counts the different
        ' listed clients per employee. Three records for the same client give Total 1 but
        ' Occurrences 3. No entries are created here, so an emp_id missing from the first pass is
        ' ignored.
        tempsql = "SELECT DISTINCT(client_id)," & IDCode & ".emp_id FROM " & IDCode & ",tclientdetails WHERE tclientdetails.id=" & IDCode & ".client_id AND " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "'" & gFilterSQL

        SelQuery(tempsql, 0, 0, True)
        While slsGetRow(0)
            tempemp = InputGet("emp_id", 0, False, 0)
            For j = 0 To mySrchList.Count - 1
                If mySrchList(j).itemName = tempemp Then
                    If IDLIst.Contains(Val(InputGet("client_id", 0, False, 0))) Then
                        mySrchList(j).Total += 1
                    End If
                End If
            Next
        End While

        ' Third pass: DISTINCT over (group_id, emp_id, client_id), so NewTotal counts distinct
        ' group and client combinations per employee. It is shown under Cases.
        tempsql = "SELECT DISTINCT(group_id)," & IDCode & ".emp_id,client_id FROM " & IDCode & ",tclientdetails WHERE  tclientdetails.id=" & IDCode & ".client_id AND " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "'" & gFilterSQL

        SelQuery(tempsql, 0, 0, True)
        While slsGetRow(0)
            tempemp = InputGet("emp_id", 0, False, 0)
            For j = 0 To mySrchList.Count - 1
                If mySrchList(j).itemName = tempemp Then
                    If IDLIst.Contains(Val(InputGet("client_id", 0, False, 0))) Then
                        mySrchList(j).NewTotal += 1
                    End If
                End If
            Next
        End While

        ' The column order must match the SubItems order below: User, then Clients if shown, then
        ' Cases (NewTotal), Sessions (Occurrences) and No.
        OtherList.Items.Clear()
        OtherList.Columns.Add("User")
        If bExcludeAdmin Then
            OtherList.Columns.Add("Clients")
        End If
        OtherList.Columns.Add("Cases")
        OtherList.Columns.Add("Sessions")
        OtherList.Columns.Add("No.")
        Dim n As Integer = 1
        For Each sstat In mySrchList
            newitem = New ListViewItem
            ' itemName holds emp_id as text, so Val turns it back into a number for the name
            ' lookup. Text that is not numeric becomes 0.
            newitem.Text = CStr(GetEmployeeDisplayName(Val(sstat.itemName)))
            If bExcludeAdmin Then
                newitem.SubItems.Add(JStrL(sstat.Total))
            End If
            newitem.SubItems.Add(JStrL(sstat.NewTotal))
            newitem.SubItems.Add(JStrL(sstat.Occurrences))
            ' n is a running row number from 1, in the order the first query first met each
            ' employee.
            newitem.SubItems.Add(JStrL(n))
            n += 1
            OtherList.Items.Add(newitem)
        Next
    End Sub

    ''' <summary>
    ''' GetResources lists each distinct value of the resource field for IDCode, with client counts
    ''' and balance figures, followed by a Total row. It returns True when GetResourceField gives a
    ''' non-empty field name. Otherwise it returns False and OtherList has only headers. No return
    ''' type is declared, so the Boolean comes back as Object.
    ''' </summary>
    Public Function GetResources(ByRef OtherList As ListView, ByVal IDCode As String, ByVal ExtraSQL As String, ByVal IDList As Generic.List(Of Long))
        On Error Resume Next
        Dim bExcludeAdmin As Boolean
        ShowWaitMessage("Generating report, please wait...", True, "Resources")
        If ExtraSQL = " AND tclientdetails.id<>'1'" Then
            bExcludeAdmin = True
        Else
            bExcludeAdmin = False
        End If
        OtherList = New ListView
        OtherList.Items.Clear()

        OtherList.Columns.Add("Resource")
        OtherList.Columns.Add("Occurrences")

        If bExcludeAdmin Then
            OtherList.Columns.Add("Clients")
        End If
        ' Value columns In Qty, Out Qty, Debit and Credit are filled in that order from bal,
        ' debit, credit and qty below. Keep both lists in step when editing.
        OtherList.Columns.Add("In Qty", 10, HorizontalAlignment.Right)
        OtherList.Columns.Add("Out Qty", 10, HorizontalAlignment.Right)
        OtherList.Columns.Add("Debit", 10, HorizontalAlignment.Right)
        OtherList.Columns.Add("Credit", 10, HorizontalAlignment.Right)
        OtherList.Columns.Add("No.")

        Dim newitem As ListViewItem
        Dim XField As Object

        ' XField is a column name spliced straight into the DISTINCT select and into each
        ' per-resource WHERE clause.
        XField = GetResourceField(IDCode)

        Dim bal As Double = 0
        Dim debit As Double = 0
        Dim credit As Double = 0
        Dim qty As Double = 0
        ' Numbers holds the running sums for the Total row. It has five slots, but only indices 0
        ' to 3 are used.
        Dim Numbers(4) As Double
        Numbers(0) = 0
        Numbers(1) = 0
        Numbers(2) = 0
        Numbers(3) = 0

        If Len(XField) > 0 Then

            ' The ListBox serves only as an in-memory list of resource values and is not placed on
            ' any form here.
            Dim NewList As New ListBox
            Dim newrecord As String
            Dim temp As String
            Dim tempsql As String

            tempsql = "((tlink_client.group_id=" & IDCode & ".shared_id AND tlink_client.client_id=tclientdetails.id) OR (" & IDCode & ".shared_id='0' AND tclientdetails.id=" & IDCode & ".client_id))"


            If Not gIncludeRelatedCount Then
                tempsql = "  (tclientdetails.id=" & IDCode & ".client_id)"
            End If

            tempsql = " AND (" & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "')"

            ' Distinct values come from the whole table, with no date or client filter. Resources
            ' with no activity in range are still visited, and the client count below drops them.
            SelQuery("SELECT DISTINCT " & XField & " FROM " & IDCode, 0, 0, True)
            While slsGetRow(0)
                temp = InputGet(XField, 1, False, 0)
                If Not IsNothing(temp) Then
                    NewList.Items.Add(temp)
                End If
            End While

            Dim tempoutlet As String = ""
            ' When gOutletFilter is set, it is prefixed with IDCode and a dot and passed on to
            ' GetBalanceResource with ExtraSQL and gFilterSQL.
            If Len(gOutletFilter) > 0 Then
                tempoutlet = " AND " & IDCode & "." & gOutletFilter
            End If
            newrecord = ""

            Dim i As Integer
            For i = 0 To NewList.Items.Count - 1
                ' The bal, debit, credit and qty shown for this resource come from this call,
                ' since nothing else in the loop assigns them.
                GetBalanceResource(NewList.Items.Item(i), bal, debit, credit, qty, IDCode, " AND (" & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "')", False, ExtraSQL & tempoutlet & gFilterSQL)
                temp = ""
                ' First count: distinct clients for this resource in the date range that are also
                ' in IDList. It becomes the Clients text and decides whether the row is shown at
                ' all. The resource value goes through InputEncrypt before it is compared with
                ' XField.
                tempsql = "SELECT DISTINCT client_id FROM " & IDCode & " WHERE " & XField & "='" & InputEncrypt(NewList.Items.Item(i), 1, False) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'"
                SelQuery(tempsql, 0, 0, True)
                Dim iCount As Integer = 0
                Dim iCount2 As Integer = 0
                newrecord = "0"
                While slsGetRow(0)
                    If IDList.Contains(Val(InputGet("client_id", 0, False, 0))) Then
                        iCount += 1
                    End If
                End While
                newrecord = JStrL(iCount)
                ' Second count: every matching record, joined to tclientdetails and filtered by
                ' gFilterSQL, with no DISTINCT. iCount2 therefore counts records (the Occurrences
                ' column), while iCount counts clients.
                tempsql = "SELECT client_id FROM " & IDCode & ",tclientdetails WHERE tclientdetails.id=" & IDCode & ".client_id AND " & XField & "='" & InputEncrypt(NewList.Items.Item(i), 1, False) & "' AND " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "'" & gFilterSQL
                SelQuery(tempsql, 0, 0, True)
                While slsGetRow(0)
                    If IDList.Contains(Val(InputGet("client_id", 0, False, 0))) Then
                        iCount2 += 1
                    End If
                End While
                ' A resource with no in-list client is skipped, and its figures stay out of the
                ' totals. Example: a resource used only by clients outside IDList gives iCount 0
                ' and newrecord "0", so no row is added.
                If newrecord <> "0" Then
                    newitem = New ListViewItem
                    newitem.Text = CStr(NewList.Items.Item(i))
                    newitem.SubItems.Add(JStrL(iCount2))

                    If bExcludeAdmin Then
                        newitem.SubItems.Add(newrecord)
                    End If
                    newitem.SubItems.Add(JStrD(bal))
                    Numbers(0) += bal
                    newitem.SubItems.Add(JStrD(debit))
                    Numbers(1) += debit

                    newitem.SubItems.Add(JStrC(credit))
                    Numbers(2) += credit
                    newitem.SubItems.Add(JStrC(qty))
                    Numbers(3) += qty
                    ' No. is i + 1, the position in NewList. Numbers can therefore have gaps where
                    ' resources were skipped.
                    newitem.SubItems.Add(JStrL(i + 1))
                    OtherList.Items.Add(newitem)
                End If

            Next

            'SHOW TOTAL
            newitem = New ListViewItem
            ' The blank cells under Occurrences, and under Clients when it is shown, keep the
            ' summed values aligned with their columns.
            newitem.Text = "Total"
            newitem.SubItems.Add("")
            If bExcludeAdmin Then
                newitem.SubItems.Add("")
            End If
            newitem.SubItems.Add(JStrD(Numbers(0)))
            newitem.SubItems.Add(JStrD(Numbers(1)))

            newitem.SubItems.Add(JStrC((Numbers(2))))
            newitem.SubItems.Add(JStrC((Numbers(3))))

            newitem.SubItems.Add("")
            OtherList.Items.Add(newitem)
            GetResources = True
        Else
            GetResources = False

        End If

    End Function
    ''' <summary>
    ''' Returns whole years from sDate to today, or -1 for an empty string. There is no On Error
    ''' here, so a string Date.Parse cannot read raises an exception to the caller. Parsing follows
    ''' the current culture.
    ''' </summary>
    Public Function GetAgeFromDOB(ByVal sDate As String)
        ' FIRST IS THE DATE STRING
        ' RETURNS AN INTEGER !
        Dim dob As Date
        If sDate.Length = 0 Then
            GetAgeFromDOB = -1
            Exit Function
        End If
        dob = Date.Parse(sDate)
        ' DateDiff by year counts calendar-year boundaries, so it is one too high before the
        ' birthday. The next line corrects that. Example: born in December and checked in June, 24
        ' calendar years later, DateDiff gives 24. Adding 24 years lands in December, after today,
        ' so the result is 23.
        Dim years As Integer = CInt(DateDiff(DateInterval.Year, dob, Date.Now))
        If dob.AddYears(years) > Date.Today Then years -= 1
        GetAgeFromDOB = years
    End Function

    ''' <summary>
    ''' GetAges counts clients per age bracket into AgeBrackets and can save a chart image. Only
    ''' rows whose id is in IDlist are counted, and NewTotal counts those also in IDNewlist. The
    ''' query used depends on IDCode, IsGroupClients and gIncludeRelatedCount.
    ''' </summary>
    Public Sub GetAges(ByVal DOBField As String, ByRef OtherList As ListView, ByVal strAgeBrackets As String, ByRef AgeBrackets As ListView, ByVal IDCode As String, ByVal IDlist As Generic.List(Of Long), ByVal IDNewlist As Generic.List(Of Long), ByVal ExtraSQL As String, Optional ByVal IsGroupClients As Boolean = False)
        On Error Resume Next
        Dim newitem As ListViewItem
        Dim sqlstring As String
        Dim ageRow As Integer = 1
        ' An empty IDCode reads every client with no date filter. IsGroupClients matches a client
        ' whose id appears in brackets inside tgservice.group_clients, e.g. client 12 matches text
        ' containing [12]. gIncludeRelatedCount uses ExtraSQL as the whole WHERE clause. Otherwise
        ' tgservice records in range are used.
        If IDCode = "" Then
            sqlstring = "SELECT DISTINCT(tclientdetails.id) as id ," & DOBField & " FROM tclientdetails"

        Else
            If IsGroupClients Then
                sqlstring = "SELECT DISTINCT(tclientdetails.id)," & DOBField & " FROM " & IDCode & ",tgservice,tclientdetails WHERE " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "' AND tgservice.group_clients  LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & IDCode & ".group_id GROUP BY tclientdetails.id"
            Else
                If gIncludeRelatedCount Then
                    sqlstring = "SELECT DISTINCT(tclientdetails.id)," & DOBField & " FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & ExtraSQL
                Else
                    sqlstring = "SELECT DISTINCT(tclientdetails.id) as id ," & DOBField & " FROM tclientdetails,tgservice WHERE tgservice.date>='" & gReportStartDate & "' AND  tgservice.date<='" & gReportEndDate & "' AND tclientdetails.id=tgservice.client_id"
                End If
            End If
        End If


        Dim myAgeList As New List(Of age_item)
        Dim cAge As age_item
        Dim cAge_item As age_item
        Dim nClient As Long
        Dim nCount As Integer
        ' Spaces are removed first, so "(0 to 17)(18 to 64)(65)" becomes "(0to17)(18to64)(65)" and
        ' the searches for "to" and the Val calls work on compact text.
        strAgeBrackets = Replace(strAgeBrackets, " ", "")
        Dim tempagestring As String
        Dim tempValueStart As Long
        Dim tempValueEnd As Long
        'This part builds an age item list from Age bracket data

        If Mid(strAgeBrackets, 1, 1) = "(" Then
            Dim nLeftNo As Integer = InStr(strAgeBrackets, ")")
            Dim nRightNo As Integer = InStr(strAgeBrackets, "(")
            Dim nStart As Integer = InStr(strAgeBrackets, "to")
            ' Each pass handles one bracket, then moves the ")", "(" and "to" positions past the
            ' previous ones. For "(0to17)(18to64)(65)" this gives 0 to 17 and 18 to 64. The third
            ' pass finds no further "to", so the end becomes 120 and the bracket is "65+" with end
            ' 1000. An end written as 120 is also treated as open-ended.
            While nLeftNo > 0
                tempValueStart = Val(Mid(strAgeBrackets, nRightNo + 1))
                If nStart > 0 Then
                    tempValueEnd = Val(Mid(strAgeBrackets, nStart + 2))
                Else
                    tempValueEnd = 120
                End If
                If tempValueEnd <> 120 Then
                    tempagestring = JStrL(tempValueStart) + " to " + JStrL(tempValueEnd)
                    cAge_item = New age_item
                    cAge_item.Name = tempagestring
                    cAge_item.nStart = tempValueStart
                    cAge_item.nEnd = tempValueEnd
                    myAgeList.Add(cAge_item)
                    ageRow += 1
                Else
                    cAge = New age_item
                    cAge.Name = JStrL(tempValueStart) + "+"
                    cAge.nStart = tempValueStart
                    cAge.nEnd = 1000
                    myAgeList.Add(cAge)
                    ageRow += 1
                End If
                nLeftNo = InStr(nLeftNo + 1, strAgeBrackets, ")")
                nRightNo = InStr(nRightNo + 1, strAgeBrackets, "(")
                nStart = InStr(nStart + 1, strAgeBrackets, "to")
            End While
            ' An "Unknown" bracket from -1 to -1 is appended last and catches ages returned as -1,
            ' such as an empty date of birth.
            cAge = New age_item
            cAge.Name = "Unknown"
            cAge.nStart = (-1)
            cAge.nEnd = (-1)
            myAgeList.Add(cAge)
        End If
        SelQuery(sqlstring, 0, 0, True)
        While slsGetRow(0)
            If IDlist.Contains(Val(InputGet("id", 0, False, 0))) Then
                ' Presetting -1 matters because, under On Error Resume Next, a failing
                ' GetAgeFromDOB skips the assignment. The client then lands in Unknown.
                nClient = -1
                nClient = GetAgeFromDOB(InputGet(DOBField, 0, False, 0))
                For k = 0 To myAgeList.Count - 1
                    ' Both ends are inclusive, and Exit For gives an age only to the first bracket
                    ' that fits. Example: age 17 with brackets 0 to 17 and 17 to 30 counts under 0
                    ' to 17.
                    If nClient >= myAgeList(k).nStart And nClient <= myAgeList(k).nEnd Then
                        myAgeList(k).Total += 1
                        If IDNewlist.Contains(Val(InputGet("id", 0, False, 0))) Then
                            myAgeList(k).NewTotal += 1
                        End If
                        Exit For
                    End If
                Next
            End If
        End While
        AgeBrackets.Columns.Add("Age Bracket")
        AgeBrackets.Columns.Add("Total Clients")
        AgeBrackets.Columns.Add("New Clients")

        AgeBrackets.Columns.Add("No.")
        ageRow = 1
        For Each cAge_item In myAgeList
            newitem = New ListViewItem
            newitem.Text = cAge_item.Name
            newitem.SubItems.Add(JStrL(cAge_item.Total))
            newitem.SubItems.Add(JStrL(cAge_item.NewTotal))
            newitem.SubItems.Add(JStrL(ageRow))
            AgeBrackets.Items.Add(newitem)
            ageRow += 1
        Next
        ' The chart is drawn off-screen at 495 by 356 and written to agegraph.png in gTempPath,
        ' only when gGraphOn is 1.
        Dim myGraph As New ZedGraph.ZedGraphControl
        Dim myPane As ZedGraph.GraphPane = myGraph.GraphPane
        myGraph.Size = New Size(495, 356)
        myPane.Title.Text = "Age"
        If gGraphOn = 1 Then
            If AgeBrackets.Items.Count = 0 Then
                Dim aPoints As New ZedGraph.PointPairList
                Dim sAge As String
                Dim dAge As Double
                For k = 0 To AgeBrackets.Items.Count - 1
                    sAge = AgeBrackets.Items(k).SubItems(0).Text
                    dAge = Val(sAge)
                    If sAge.Length > 0 And dAge >= 0 And dAge <= 100 Then
                        aPoints.Add(dAge, Val(AgeBrackets.Items(k).SubItems(1).Text))
                    End If
                Next
                myPane.AddCurve("Age", aPoints, Color.Black, ZedGraph.SymbolType.Diamond)

                myPane.XAxis.Title.Text = "Age"
                myPane.YAxis.Title.Text = "Clients"
                myGraph.AxisChange()
                Dim ageImage As Image = myPane.GetImage()
                ageImage.Save(gTempPath & "agegraph.png")
                ageImage.Dispose()
            Else
                ' The pie has one slice per bracket except Unknown, sized by the Total Clients
                ' text read back from the list. Each slice gets its colour from
                ' GenerateRandomColor, which is given the previous colour.
                Dim myRandomColor As Color
                Dim AgeTotal As Double
                For k = 0 To AgeBrackets.Items.Count - 1
                    myRandomColor = GenerateRandomColor(myRandomColor)
                    AgeTotal = Val(AgeBrackets.Items(k).SubItems(1).Text)
                    'This is to make sure we exclude all unknown dates in the pie chart
                    If AgeBrackets.Items(k).Text <> "Unknown" Then
                        myPane.AddPieSlice(AgeTotal, myRandomColor, 0, AgeBrackets.Items(k).Text) 'Pie Charts
                    End If
                Next
                myPane.AxisChange()
                Dim ageImage As Image = myPane.GetImage()
                ageImage.Save(gTempPath & "agegraph.png")
                ageImage.Dispose()
            End If

        End If
    End Sub

End Module

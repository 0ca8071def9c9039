' Builds report output from report queries, writing titles, text and tables into a caller's HTML
' string and, unless told not to, also into the shared gExcelReport buffer. Query results are read
' through SQLitening result set 0 into ListView controls by FillListView or MakeMathList, then
' totalled by AddTotals and turned into HTML by BuildTable. GetIncrementCount must run before
' MakeMathList when the report is split by time. It fills gListDate with daily, weekly, monthly or
' yearly periods and shortens gReportEndDate. MakeMathList then reads those periods by index and
' adds a last row over the whole range.
Partial Module mdlAutoReport

    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Number of time periods. MakeMathList loops from 0 to this value, reading indexes below it
    ''' from gListDate and using the last index for the whole report range, so it must not exceed
    ''' gListDate's count.
    ''' </summary>
    Dim gIncCount As Integer

    Private PrevDate As Date, NextDate As Date
    ''' <summary>
    ''' Period size for split reports as GetIncrementCount reads it: 0 means no split, 1 daily, 2
    ''' weekly, 3 monthly, 4 yearly.
    ''' </summary>
    Public gTimeIncType As Integer = 0
    Public gConversionFile As String
    ''' <summary>
    ''' Periods made by GetIncrementCount, each with start and end text in yyyy-MM-dd HH:mm:ss form,
    ''' read by index in MakeMathList.
    ''' </summary>
    Private gListDate As New List(Of DateInc)
    Public gGraphOn As Integer = 1
    Private ColorCount2 As Integer = -1
    Private ColorCount As Integer = -1


    Public Sub CheckList()
        On Error Resume Next
    End Sub


    ''' <summary>
    ''' Appends Title as one centred paragraph to both HTML and gExcelReport. The size picks the CSS
    ''' class by falling through thresholds, so 24 gives MainHeading, 18 Heading, 12 SubHeading and
    ''' anything below 12 Body. Bold equal to 1 wraps the title in b tags, and any other value
    ''' leaves it plain.
    ''' </summary>
    Public Sub AddTitle(ByRef HTML As String, size As Long, Title As String, Optional Bold As Integer = 0)
        On Error Resume Next
        Dim BoldStart As String = ""
        Dim BoldEnd As String = ""

        If Bold = 1 Then
            BoldStart = "<b>"
        End If
        If Bold = 1 Then
            BoldEnd = "</b>"
        End If
        Dim AddText As String
        If size >= 20 Then
            AddText = "<p align=""center"" class=""MainHeading"">" & BoldStart & Title & BoldEnd & "</p>"
            gExcelReport = gExcelReport & AddText
            HTML = HTML & AddText
        ElseIf size >= 16 Then
            AddText = "<p align=""center"" class=""Heading"">" & BoldStart & Title & BoldEnd & "</p>"
            gExcelReport = gExcelReport & AddText
            HTML = HTML & AddText
        ElseIf size >= 12 Then
            AddText = "<p align=""center"" class=""SubHeading"">" & BoldStart & Title & BoldEnd & "</p>"
            gExcelReport = gExcelReport & AddText
            HTML = HTML & AddText
        Else
            AddText = "<p align=""center"" class=""Body"">" & BoldStart & Title & BoldEnd & "</p>"
            gExcelReport = gExcelReport & AddText
            HTML = HTML & AddText
        End If

    End Sub

    ''' <summary>
    ''' Works like AddTitle but is left-aligned, and sizes 14 and 15 get their own SubHeading2
    ''' class. DontAddExcell keeps the paragraph out of gExcelReport, so the text appears only in
    ''' the HTML output.
    ''' </summary>
    Public Sub AddText(ByRef HTML As String, ByRef Pos As Long, size As Long, Title As String, Optional Bold As Integer = 0, Optional ByVal DontAddExcell As Boolean = False)
        On Error Resume Next
        Dim BoldStart As String = ""
        Dim BoldEnd As String = ""

        If Bold = 1 Then
            BoldStart = "<b>"
        End If
        If Bold = 1 Then
            BoldEnd = "</b>"
        End If
        Dim NewText As String
        If size >= 20 Then
            NewText = "<p align=""left"" class=""MainHeading"">" & BoldStart & Title & BoldEnd & "</p>"
            If Not DontAddExcell Then
                gExcelReport = gExcelReport & NewText
            End If

            HTML = HTML & NewText
        ElseIf size >= 16 Then
            NewText = "<p align=""left"" class=""Heading"">" & BoldStart & Title & BoldEnd & "</p>"
            If Not DontAddExcell Then
                gExcelReport = gExcelReport & NewText
            End If
            HTML = HTML & NewText
        ElseIf size >= 14 Then
            NewText = "<p align=""left"" class=""SubHeading2"">" & BoldStart & Title & BoldEnd & "</p>"
            If Not DontAddExcell Then
                gExcelReport = gExcelReport & NewText
            End If
            HTML = HTML & NewText
        ElseIf size >= 12 Then
            NewText = "<p align=""left"" class=""SubHeading"">" & BoldStart & Title & BoldEnd & "</p>"
            If Not DontAddExcell Then
                gExcelReport = gExcelReport & NewText
            End If
            HTML = HTML & NewText
        Else
            NewText = "<p align=""left"" class=""Body"">" & BoldStart & Title & BoldEnd & "</p>"
            If Not DontAddExcell Then
                gExcelReport = gExcelReport & NewText
            End If
            HTML = HTML & NewText
        End If
    End Sub

    Public Sub AddLine(ByRef HTML As String, ByRef Pos As Long)

    End Sub
    Private DSSClientList As List(Of tableClient) = New List(Of tableClient)
    Private DSSCaseList As List(Of tableCase) = New List(Of tableCase)
    Private DSSSessionList As List(Of tableSession) = New List(Of tableSession)
    Private DSSClientAssessmentList As List(Of tableScore) = New List(Of tableScore)
    Private DSSSessionAssessmentList As List(Of tableScore) = New List(Of tableScore)
    Private DSSClientListID As New List(Of Long)
    Private DSSReferralList As New List(Of tableReferral)
    Public OASISServiceList As New List(Of OASISService)
    Private RealClientCountList As New List(Of Long)


    Private gPieGraphCount As Long = 0, gLineGraphCount As Long = 0


    ''' <summary>
    ''' Parses strDate with the current culture and returns it in that culture's Long Date form.
    ''' </summary>
    Function DateFormat(strDate As String)
        On Error Resume Next
        Dim RealDate = DateTime.Parse(strDate)
        Return Format(RealDate, "Long Date")
    End Function


    Public gOASIS_AGENCY_IDENTFIER As String
    Public gOASIS_report_period As String
    Public gOASISFilePath As String





    ''' <summary>
    ''' Returns a select list of the form Table.colA,Table.colB, covering every column of Table
    ''' except id, date, mod_date, emp_id and f_befbbd72f8fa4. Each included column is followed by a
    ''' comma, so the text ends with one and the caller must append a further column or trim it.
    ''' </summary>
    Function SelAllColumn(Table As String, SelectType As String)
        On Error Resume Next


        Dim gSelect As String = ""
        ' The full-table query is run only to read its column names from result set 0, which is
        ' closed before returning.
        SelQuery("SELECT * FROM " & Table, 0, 0, True)

        Dim COLCount = SQLitening.slGetColumnCount(0)
        For i = 1 To COLCount
            Dim colName As String = slsGetColumnName(i, 0)
            If colName = "id" Then Continue For
            If colName = "date" Then Continue For
            If colName = "mod_date" Then Continue For
            If colName = "emp_id" Then Continue For
            If colName = "f_befbbd72f8fa4" Then Continue For
            gSelect = gSelect & Table & "." & colName & ","

        Next



        InputCloseSelect(0)
        Return gSelect

    End Function


    ''' <summary>
    ''' Right-aligns the numeric formats Decimal and Total. Every other format, including an empty
    ''' one, is left-aligned.
    ''' </summary>
    Function GetAlignment(Format As String)
        On Error Resume Next

        If Format = "Decimal" Or Format = "Total" Then
            Return HorizontalAlignment.Right
        Else
            Return HorizontalAlignment.Left
        End If
    End Function

    ''' <summary>
    ''' Clears lvList and refills it from StrQuery through result set 0. The first result column
    ''' becomes each item's text and the rest become sub-items. When ArrayColumn is given, it must
    ''' hold at least one entry per result column in the same order. It supplies headers, alignment,
    ''' the encryption flag, money and date formatting, and a No. column numbered from 1.
    ''' </summary>
    Public Sub FillListView(ByVal StrQuery As String, ByRef lvList As ListView, Optional ArrayColumn() As CustomForm.ColumnInfo = Nothing)
        On Error Resume Next
        Dim FilterStreet As Boolean = False
        Dim StreetList() As String = gStreetFilter.Split(",")
        Dim StreetName As String
        ' Street filtering turns on only when a filter is set and the query selects the
        ' f_c4f58fb876629 column. The entries are upper-cased so IsStreet can compare them with
        ' the upper-cased cell value.
        If gStreetFilter.Length > 0 And StrQuery.IndexOf("f_c4f58fb876629") >= 0 Then
            For i = 0 To UBound(StreetList, 1)
                StreetList(i) = UCase(Trim(StreetList(i)))
            Next
            FilterStreet = True
        End If
        SelQuery(StrQuery, 0, 0, True)
        With lvList
            '' 1- Get Collumn count
            Dim COLCount = SQLitening.slGetColumnCount(0)
            Dim colName As String
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            For i = 1 To COLCount
                If Not IsNothing(ArrayColumn) Then
                    .Columns.Add(ArrayColumn(i - 1).Name, 10, GetAlignment(ArrayColumn(i - 1).Format))
                Else
                    .Columns.Add(slsGetColumnName(i, 0))
                End If

                If Not IsNothing(ArrayColumn) Then
                    ' The column's Format is kept in its header Tag so later code can read it back
                    ' from the ListView.
                    .Columns(.Columns.Count - 1).Tag = ArrayColumn(i - 1).Format
                End If
            Next

            If Not IsNothing(ArrayColumn) Then
                .Columns.Add("No.")
            End If


            Dim NewCol As String = ""
            While slsGetRow(0)
                ' StreetName is cleared for every row, so while filtering is on, a row without a
                ' street value fails IsStreet and is dropped.
                StreetName = ""
                Dim MList As ListViewItem = New ListViewItem
                For i = 1 To COLCount
                    colName = slsGetColumnName(i, 0)
                    Dim encrypt As Integer = 0
                    Dim typeEmp As Boolean = False

                    If Not IsNothing(ArrayColumn) Then
                        encrypt = ArrayColumn(i - 1).Encrypted

                        ' emp_id columns are recognised only when ArrayColumn is given. Their
                        ' value is then shown as the employee's display name instead of the stored
                        ' number.
                        If colName = "emp_id" Then
                            typeEmp = True
                        End If
                    End If
                    If i = 1 Then
                        MList.Text = InputGet(colName, encrypt, False, 0)
                    Else
                        NewCol = InputGet(colName, encrypt, False, 0)

                        If FilterStreet Then
                            If colName.IndexOf("f_c4f58fb876629") >= 0 Then
                                StreetName = UCase(NewCol)
                            End If
                        End If

                        If Not IsNothing(ArrayColumn) Then
                            If ArrayColumn(i - 1).FType = "Debit" Or ArrayColumn(i - 1).FType = "Credit" Then

                                ' Debit and Credit values are read as numbers with Val and
                                ' reformatted by JStrC before any date handling.
                                NewCol = JStrC(Val(NewCol))
                            End If
                        End If

                        If Not typeEmp Then

                            If Not IsNothing(ArrayColumn) Then
                                ' IsDate 1 shows the value as a date and 2 as a time. Other values
                                ' leave the text as read.
                                If ArrayColumn(i - 1).IsDate = 1 Then
                                    NewCol = DateConvert(NewCol)
                                ElseIf ArrayColumn(i - 1).IsDate = 2 Then
                                    NewCol = TimeConvert(NewCol)
                                End If
                            End If


                            MList.SubItems.Add(NewCol)
                        Else
                            MList.SubItems.Add(GetEmployeeDisplayName(Val(NewCol)))
                        End If


                    End If
                Next
                If Not IsNothing(ArrayColumn) Then
                    MList.SubItems.Add("")
                End If

                ' A row is kept when filtering is off or when its street cell contains any filter
                ' entry.
                If FilterStreet = False Or IsStreet(StreetList, StreetName) = True Then

                    .Items.Add(MList)
                End If
            End While

            If Not IsNothing(ArrayColumn) Then
                For i = 0 To .Items.Count - 1
                    ' Numbering runs over the items actually added, so rows dropped by the street
                    ' filter leave no gaps. The last column is the No. column added with the
                    ' headers.
                    .Items(i).SubItems(.Columns.Count - 1).Text = JStrL(i + 1)
                Next
            End If


        End With

        InputCloseSelect(0)

    End Sub
    ''' <summary>
    ''' Moves the item at indexA to indexB rather than exchanging two items, and indexB counts
    ''' positions after the removal. For example, with items A, B, C, D, moving 0 to 2 gives B, C,
    ''' A, D.
    ''' </summary>
    Public Sub Swapinlistbox(ByRef listView1 As ListView, ByVal indexA As Integer, ByVal indexB As Integer)
        Dim o As ListViewItem

        o = listView1.Items(indexA)

        listView1.Items.Remove(o)
        listView1.Items.Insert(indexB, o)
    End Sub

    ''' <summary>
    ''' Scans from nstart for the first run of consecutive rows whose cell at colindex-1, once
    ''' upper-cased, contains StreetFilter, so StreetFilter must already be upper-case. On return
    ''' nstart is the first matching row and nend the last row of that run. The scan stops at the
    ''' first non-matching row after a match, and if nothing matches nstart keeps its value.
    ''' </summary>
    Public Sub FindListViewStreetIndex(ByVal colindex As Integer, ByRef lvList As ListView, ByRef nstart As Integer, ByRef nend As Integer, StreetFilter As String)
        Dim FoundStart As Boolean

        For i = nstart To lvList.Items.Count - 1
            If UCase(lvList.Items(i).SubItems(colindex - 1).Text).IndexOf(StreetFilter) >= 0 Then
                If FoundStart = False Then
                    nstart = i
                    FoundStart = True
                Else
                    nend = i
                End If
            Else
                If FoundStart Then Exit For
            End If
        Next

        ' A run of a single row never sets nend, so nend is raised to nstart. For example, a lone
        ' match at row 5 with nend passed as 0 returns 5 and 5.
        If nstart > nend Then
            nend = nstart
        End If
    End Sub

    ''' <summary>
    ''' Returns True at the first entry found inside strStreet. strStreet must already be upper-case
    ''' for the comparison to succeed, as FillListView makes it.
    ''' </summary>
    Public Function IsStreet(ByRef StreetArray() As String, strStreet As String)
        For i = 0 To UBound(StreetArray, 1)
            ' This is a substring match against upper-case entries. An empty entry, for example
            ' from a trailing comma in the filter, is skipped.
            If StreetArray(i) <> "" AndAlso strStreet.IndexOf(StreetArray(i)) >= 0 Then Return True
        Next

        ' Reached when no entry matched, which includes a filter made only of empty entries.
        Return False

    End Function

    Public Sub GenerateClientAutoReport()

    End Sub

    ''' <summary>
    ''' Appends a Total row that sums each column from index 1 to the second last. The first column
    ''' holds the Total label, and the last gets an empty cell because it is the No. column. For
    ''' example, cells 1,200 and 3.5 sum to 1203.5, which is shown with JStrD, while a whole-number
    ''' sum uses JStrL.
    ''' </summary>
    Public Sub AddTotals(ByRef ListViewResult As ListView)
        On Error Resume Next
        Dim Total As Double
        Dim listItem As ListViewItem = New ListViewItem
        listItem.Text = "Total"
        For j = 1 To ListViewResult.Columns.Count - 2
            Total = 0
            For I = 0 To ListViewResult.Items.Count - 1
                ' Thousands separators are removed before Val reads the text, and Total is a
                ' Double, so decimal cells keep their fractions.
                Total = Total + (Val(Replace(ListViewResult.Items(I).SubItems(j).Text, ",", "")))
            Next
            listItem.SubItems.Add(If(Total = Int(Total), JStrL(Total), JStrD(Total)))
        Next
        listItem.SubItems.Add("")

        ListViewResult.Items.Add(listItem)
    End Sub

    ''' <summary>
    ''' Calls ResizeList, then writes the table twice with the same arguments except the last flag,
    ''' which is True for the HTML copy and False for the gExcelReport copy. An empty list writes a
    ''' No Records paragraph instead, and AddText puts that into both outputs.
    ''' </summary>
    Public Sub BuildTable(ByRef ListViewResult As ListView, ByRef HTML As String, Optional NoTotal As Boolean = False)
        On Error Resume Next
        ResizeList(ListViewResult)
        If ListViewResult.Items.Count = 0 Then
            AddText(HTML, 0, 10, "No Records")
        Else
            HTML = HTML & ListViewToHtmlTable(ListViewResult, 1, 0, 4, NoTotal, True)
            gExcelReport = gExcelReport & ListViewToHtmlTable(ListViewResult, 1, 0, 4, NoTotal, False)
        End If


    End Sub

    ''' <summary>
    ''' Reads Value with Val, rounds it to two places with Math.Round (exact midpoints go to even)
    ''' and formats the result with JStrD. For example, 3.14159 gives 3.14, and text that Val cannot
    ''' read gives 0.
    ''' </summary>
    Function JRound(Value As String)
        On Error Resume Next

        Dim nR As Double = Math.Round(Val(Value), 2)
        Return JStrD(nR)
    End Function

    ''' <summary>
    ''' Replaces List with a new ListView holding one statistics row per period over FieldName: rows
    ''' read, non-zero values, total, min, max, average and standard deviation, with the last column
    ''' labelling the period. Type 0 counts distinct clients and type 1 distinct IDCode records. An
    ''' empty IDCode reads from tgservice instead.
    ''' </summary>
    Public Sub MakeMathList(CheckBox As Boolean, type As Integer, FieldLabel As String, FieldName As String, FieldEncrypt As Integer, IDCode As String, ByRef List As ListView, Optional ExtraSQL As String = "", Optional IsGroupClients As Boolean = False)
        On Error Resume Next

        Dim Outlets As String = ""
        List = New ListView
        List.Items.Clear()
        If type = 0 Then
            List.Columns.Add("Clients")
            List.Columns.Add("Non-Zero Records")
        Else
            List.Columns.Add("Occurrences")
            List.Columns.Add("Non-Zero Records")
        End If

        List.Columns.Add("Total", 10, HorizontalAlignment.Right)
        List.Columns.Add("Min", 10, HorizontalAlignment.Right)
        List.Columns.Add("Max", 10, HorizontalAlignment.Right)
        List.Columns.Add("Average", 10, HorizontalAlignment.Right)
        List.Columns.Add("Std.Dev.", 10, HorizontalAlignment.Right)
        List.Columns.Add("No.")

        Dim i As Integer, Q As Long
        ' Indexes below gIncCount take period bounds from gListDate, so GetIncrementCount must
        ' have filled it. The last pass covers the full report range and is labelled Total, and
        ' with gIncCount at 0 there is a single pass over the full range.
        For I = 0 To gIncCount
            ' With related counting on, a record reaches a client either through a shared group in
            ' tlink_client or, when shared_id is '0', directly by client_id. Otherwise only the
            ' direct client_id link is used.
            Dim Link As String = "((tlink_client.group_id=" & IDCode & ".shared_id AND tlink_client.client_id=tclientdetails.id) OR (" & IDCode & ".shared_id='0' AND tclientdetails.id=" & IDCode & ".client_id))"
            If Not gIncludeRelatedCount Then
                Link = "  (tclientdetails.id=" & IDCode & ".client_id)"
            End If

            Dim TimeLimits As String
            Dim PeriodStart As String = gReportStartDate
            Dim PeriodEnd As String = gReportEndDate
            ' The last pass uses the global range, which GetIncrementCount may already have
            ' shortened to the end of its last period.
            If I = gIncCount Then
                TimeLimits = " AND (" & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "')"
            Else
                TimeLimits = " AND (" & IDCode & ".date>='" & gListDate(I).nStart & "' AND " & IDCode & ".date<='" & gListDate(I).nEnd & "')"
                PeriodStart = gListDate(I).nStart
                PeriodEnd = gListDate(I).nEnd
            End If

            Dim ClientQuery As String
            Dim ClientCountQuery As String

            ' Only the branch with a non-empty IDCode that is not a group-clients report applies
            ' TimeLimits. The other branches filter on PeriodStart and PeriodEnd of the current period.
            If IDCode = "" Then
                If Len(gOutletFilter) > 0 Then Outlets = " AND tgservice." & gOutletFilter

                ClientQuery = "SELECT  DISTINCT tlink_client.client_id, " & FieldName & " FROM tclientdetails,tgservice,tlink_client WHERE tclientdetails.id<>'1' AND tclientdetails.id=tlink_client.client_id AND (tgservice.date>='" & PeriodStart & "' AND tgservice.date<='" & PeriodEnd & "')  AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" & Outlets & gFilterSQL
                ClientCountQuery = "SELECT  COUNT(DISTINCT tlink_client.client_id) as cnt, " & FieldName & " FROM tclientdetails,tgservice,tlink_client WHERE tclientdetails.id<>'1' AND tclientdetails.id=tlink_client.client_id AND (tgservice.date>='" & PeriodStart & "' AND tgservice.date<='" & PeriodEnd & "') AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" & Outlets & gFilterSQL

                If gIncludeRelatedCount = False Then
                    ClientQuery = "SELECT  DISTINCT tclientdetails.id, " & FieldName & " FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id<>'1'  AND (tgservice.date>='" & PeriodStart & "' AND tgservice.date<='" & PeriodEnd & "')  " & Outlets & gFilterSQL
                    ClientCountQuery = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt, " & FieldName & " FROM tclientdetails,tgservice WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id<>'1' AND (tgservice.date>='" & PeriodStart & "' AND tgservice.date<='" & PeriodEnd & "') " & Outlets & gFilterSQL

                End If
            Else
                If Len(gOutletFilter) > 0 Then Outlets = " AND " & IDCode & "." & gOutletFilter

                If IsGroupClients Then
                    ' Group services list their members as bracketed ids in group_clients, so the
                    ' pattern with brackets matches whole ids only. For example, [12] is not found
                    ' inside [123].
                    ClientQuery = "SELECT  DISTINCT " & IDCode & ".id," & FieldName & " FROM " & IDCode & ",tgservice,tclientdetails WHERE tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & IDCode & ".group_id AND " & IDCode & ".date>='" & PeriodStart & "' AND " & IDCode & ".date<='" & PeriodEnd & "'" & gFilterSQL
                    ClientCountQuery = "SELECT  COUNT(DISTINCT " & IDCode & ".id) as cnt," & FieldName & " FROM " & IDCode & ",tgservice,tclientdetails WHERE tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & IDCode & ".group_id AND " & IDCode & ".date>='" & PeriodStart & "' AND " & IDCode & ".date<='" & PeriodEnd & "'" & gFilterSQL
                Else

                    If type = 1 Then
                        ClientQuery = "SELECT  DISTINCT " & IDCode & ".id, " & FieldName & " FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & Link & TimeLimits & ExtraSQL & Outlets & gFilterSQL
                        ClientCountQuery = "SELECT  COUNT(DISTINCT " & IDCode & ".id) as cnt, " & FieldName & " FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & Link & TimeLimits & ExtraSQL & Outlets & gFilterSQL
                    Else
                        ClientQuery = "SELECT  DISTINCT tclientdetails.id, " & FieldName & " FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & Link & TimeLimits & ExtraSQL & Outlets & gFilterSQL
                        ClientCountQuery = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt, " & FieldName & " FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & Link & TimeLimits & ExtraSQL & Outlets & gFilterSQL
                    End If



                End If
            End If


            ' The count query runs first so that cnt can size ClientArray. Dim ClientArray(Q)
            ' gives Q+1 slots, indexes 0 to Q.
            SelQuery(ClientCountQuery, 0, 0, True)

            If slsGetRow(0) Then
                Q = JStrL(InputGet("cnt", 0, False, 0))
                Dim ClientArray(Q) As Double


                SelQuery(ClientQuery, 0, 0, True)
                Dim k As Long = 0
                Dim ZeroCount As Long = 0
                Dim EntryCount As Long = 0
                Dim TotalCount As Long = 0
                Dim total = 0.0
                Dim minV As Double = Double.MaxValue
                Dim maxV As Double = Double.MinValue
                While slsGetRow(0)
                    Dim Temp = InputGet(FieldName, 0, False, 0)
                    ' Empty values are counted in TotalCount but kept out of the array. As a
                    ' result k counts only the values used for the total, min, max and standard
                    ' deviation.
                    If Not Temp = "" Then
                        ClientArray(k) = Val(Temp)
                        ' ZeroCount counts values that are not zero and feeds the Non-Zero Records
                        ' column.
                        If Not ClientArray(k) = 0 Then ZeroCount += 1
                        maxV = Math.Max(maxV, ClientArray(k))
                        minV = Math.Min(minV, ClientArray(k))
                        total = total + ClientArray(k)
                        k = k + 1
                    End If
                    TotalCount += 1
                End While

                Dim AverageNew As Double
                ' k is passed along with the array, whose slots after the first k stay 0. The
                ' Average column shows AverageNew as it stands after this call.
                Dim clSTD As clsStandardDeviation = New clsStandardDeviation()
                Dim StandardDevation As Double = 0
                StandardDevation = clSTD.CalculateStandardDeviation(ClientArray, AverageNew, k)

                ' With no values read, both sentinels are still at their extremes and are shown as
                ' 0.
                If minV = Double.MaxValue Then minV = 0
                If maxV = Double.MinValue Then maxV = 0

                Dim listItem As ListViewItem = New ListViewItem
                listItem.Text = JStrL(TotalCount)
                listItem.SubItems.Add(JStrL(ZeroCount))
                listItem.SubItems.Add(JRound(total))
                listItem.SubItems.Add(JRound(minV))
                listItem.SubItems.Add(JRound(maxV))
                listItem.SubItems.Add(JRound(AverageNew))
                listItem.SubItems.Add(JRound(StandardDevation))

                ' A single pass is labelled 1 and the last pass Total. Daily periods show their
                ' start date, and longer periods show start - end.
                If gIncCount = 0 Then
                    listItem.SubItems.Add("1")
                ElseIf I = gIncCount Then
                    listItem.SubItems.Add("Total")
                Else
                    If gTimeIncType = 1 Then
                        listItem.SubItems.Add(DateConvert(gListDate(I).nStart))
                    Else


                        listItem.SubItems.Add(DateConvert(gListDate(I).nStart) & " - " & DateConvert(gListDate(I).nEnd))
                    End If

                End If

                List.Items.Add(listItem)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Splits the range from gReportStartDate to gReportEndDate into periods sized by gTimeIncType,
    ''' stores them in gListDate and returns their count. Type 0 returns 0 with gListDate emptied.
    ''' For example, weekly periods from day 1 to day 10 give day 1 to day 7 23:59:59, then day 8 to
    ''' the range end (cut back from day 14), and the function returns 2.
    ''' </summary>
    Function GetIncrementCount()
        On Error Resume Next
        Dim StartDate As Date = DateTime.Parse(gReportStartDate)
        Dim EndDate As Date = DateTime.Parse(gReportEndDate)
        If gTimeIncType = 1 Then
            ' For daily periods the end moves forward a day, because the loop needs each start to
            ' lie at least a day before the end. Without this the last day would be missed; with
            ' it, day 1 to day 10 yields ten periods.
            EndDate = DateAdd(DateInterval.Day, 1, EndDate)
        End If

        Dim CurDate As Date = StartDate
        Dim LastDate As Date = StartDate
        Dim IncCount As Integer = 0
        Dim NewInc As New DateInc
        gListDate.Clear()

        If gTimeIncType = 0 Then
            Return 0
        End If

        ' A period is added whenever its start is at least one day before EndDate. The last
        ' weekly, monthly or yearly period can run past the requested end, so its end is cut
        ' back to it.
        While DateDiff(DateInterval.Day, CurDate, EndDate) > 0
            ' Each start keeps the time of day of gReportStartDate, while each end is set to
            ' 23:59:59 of the period's last day.
            NewInc.nStart = Format(CurDate, "yyyy-MM-dd HH:mm:ss")
            If gTimeIncType = 0 Then
                NewInc.nStart = gReportStartDate
                NewInc.nEnd = gReportEndDate
            ElseIf gTimeIncType = 1 Then
                NewInc.nEnd = Format(CurDate, "yyyy-MM-dd") & " 23:59:59"
                CurDate = DateAdd(DateInterval.Day, 1, CurDate)
            ElseIf gTimeIncType = 2 Then
                CurDate = DateAdd(DateInterval.Day, 7, CurDate)
                LastDate = DateAdd(DateInterval.Day, -1, CurDate)
                NewInc.nEnd = Format(LastDate, "yyyy-MM-dd") & " 23:59:59"
            ElseIf gTimeIncType = 3 Then
                CurDate = DateAdd(DateInterval.Month, 1, CurDate)
                LastDate = DateAdd(DateInterval.Day, -1, CurDate)
                NewInc.nEnd = Format(LastDate, "yyyy-MM-dd") & " 23:59:59"
            ElseIf gTimeIncType = 4 Then
                CurDate = DateAdd(DateInterval.Year, 1, CurDate)
                LastDate = DateAdd(DateInterval.Day, -1, CurDate)
                NewInc.nEnd = Format(LastDate, "yyyy-MM-dd") & " 23:59:59"
            End If

            ' Daily ends are not checked here, because EndDate was already moved a day past the
            ' requested end.
            If gTimeIncType > 1 AndAlso DateTime.Parse(NewInc.nEnd) > EndDate Then NewInc.nEnd = Format(EndDate, "yyyy-MM-dd HH:mm:ss")

            IncCount = IncCount + 1
            gListDate.Add(NewInc)
            ' Each pass writes the period's end back into gReportEndDate. After the loop it holds
            ' the end of the last period, which never lies past the requested end. The Total row
            ' in MakeMathList then uses this value.
            gReportEndDate = NewInc.nEnd
        End While

        ' The count equals the number of entries added to gListDate on this call.
        Return IncCount
    End Function

End Module

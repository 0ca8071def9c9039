Imports ZedGraph
Imports System.Management

Partial Module mdlAutoReport
    ''' <summary>
    ''' Builds a ListView breakdown of one field's values for the report period and, when gGraphOn
    ''' is 1, saves pie or line chart images under gTempPath. It runs in two stages. The first stage
    ''' reads raw rows and tallies them in StatItems: Occurrences from IDCode records, then Total
    ''' and NewTotal from distinct clients. It then writes one row per value. Unless the method
    ''' exits early, a second stage runs SQL COUNT queries per period and fills the columns. List is
    ''' shared across calls, so column 0's Tag gathers one OR term per field.
    ''' </summary>
    Public Sub MakeDropdownList(CheckBox As Boolean, type As Integer, FieldLabel As String, FieldName As String, FieldEncrypt As Integer, IDCode As String, ByRef List As ListView, GeneralRecords As Boolean, IDList As List(Of Long), IDNewList As List(Of Long), Optional ExtraSQL As String = "", Optional nGroupClients As Boolean = False)
        Dim Num As Integer
        ' With On Error Resume Next in force, a runtime error on any statement below moves on to
        ' the next statement instead of leaving the method.
        On Error Resume Next
        Dim Exittext As String
        Dim Temp As String
        ' GraphControl's pane receives pie slices. GraphControl2's pane, set up the same way,
        ' receives one curve per row when the report is split into time increments (gTimeIncType >
        ' 0).
        Dim GraphControl As New ZedGraphControl
        Dim LineGraph As GraphPane = GraphControl.GraphPane
        GraphControl.Size = New System.Drawing.Size(495, 356)
        LineGraph.Title.Text = FieldLabel
        Dim GraphControl2 As New ZedGraphControl
        Dim LineGraph2 As GraphPane = GraphControl2.GraphPane
        GraphControl2.Size = New System.Drawing.Size(495, 356)
        LineGraph2.Title.Text = FieldLabel
        Dim Colour As New System.Drawing.Color
        Colour = System.Drawing.Color.Black
        Dim Command As String
        Dim Found As Boolean = False
        Dim FieldCheck As String = ""
        Dim Item As statItem
        Dim StatItems As New List(Of statItem)
        If CheckBox Then
            Item = New statItem
            Item.itemName = "1.00"
            StatItems.Add(Item)
            Item = New statItem
            Item.itemName = "0.00"
            StatItems.Add(Item)
        Else
            Item = New statItem
            Item.itemName = ""
            StatItems.Add(Item)
        End If
        ' Columns are present only when an earlier call already set up this ListView for another
        ' field. In that case Removeblank makes the second stage drop rows titled Blank.
        Dim Removeblank As Boolean = False
        If List.Columns.Count > 0 Then
            Removeblank = True
        End If
        ' IncOffset is 1 only when the extra Occurrences column sits before Total Clients and New
        ' Clients. It pads the rows built in the second stage so their counts line up with the
        ' headers.
        Dim IncOffset As Integer = 0
        Dim total As ColumnHeader
        ' Column layout example: for type 1 with gIncCount = 0 and client records, the columns are
        ' [FieldLabel, Occurrences, Total Clients, New Clients, No.]. For type 0 with gIncCount =
        ' 2, they are [FieldLabel, Total Clients, period 1, period 2, No.].
        If List.Columns.Count = 0 Then
            List.Columns.Add(FieldLabel)
            List.Columns(0).Tag = " AND (" & FieldName & "='VALUE' "
            ' Pass 0 adds the whole-period count columns. Each pass k from 1 to gIncCount adds a
            ' column headed by the dates of gListDate(k - 1).
            For Num = 0 To gIncCount
                If Num = 0 Then
                    If type = 0 Then
                        'Individual client variable
                        List.Columns.Add("Total Clients")
                        If gIncCount = 0 And GeneralRecords = False Then
                            List.Columns.Add("New Clients")
                            IncOffset = 0
                        End If
                    Else
                        'measurements
                        List.Columns.Add("Occurrences")
                        If gIncCount = 0 And GeneralRecords = False Then
                            List.Columns.Add("Total Clients")
                            List.Columns.Add("New Clients")
                            IncOffset = 1
                        End If
                    End If
                Else
                    ' When gTimeIncType is 1, only the start date labels the column. Any other
                    ' value shows the range as "start - end".
                    If gTimeIncType = 1 Then
                        List.Columns.Add(DateConvert(gListDate(Num - 1).nStart))
                    Else
                        List.Columns.Add(DateConvert(gListDate(Num - 1).nStart) & " - " & DateConvert(gListDate(Num - 1).nEnd))
                    End If
                End If
            Next
            List.Columns.Add("No.")
        Else
            ' Instead of adding columns, this ORs the current field onto the filter fragment
            ' already stored in column 0's Tag.
            total = List.Columns(0)
            total.Tag += " OR " & FieldName & "='VALUE'"
        End If

        'Update Item List
        Dim Items() As String
        Dim strItem As String
        ' Occurrences are tallied only when records come from a separate IDCode table. With no
        ' table, every Occurrences count stays 0.
        If IDCode <> "" Then
            If nGroupClients = True Then
                If type = 0 Then
                    ' Group records list their clients inside tgservice.group_clients as bracketed
                    ' ids. The LIKE builds '%[id]%' by string concatenation, so a client counts
                    ' for every group record in the date range that names it.
                    Command = "SELECT tclientdetails.id," & FieldName & " FROM " & IDCode & ",tgservice,tclientdetails WHERE " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "' AND tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & IDCode & ".group_id " & gFilterSQL
                Else
                    ' For measurements, the grouping by the record id keeps one row per IDCode
                    ' record.
                    Command = "SELECT tclientdetails.id," & FieldName & " FROM " & IDCode & ",tgservice,tclientdetails WHERE " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "' AND tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & IDCode & ".group_id " & gFilterSQL & " GROUP BY " & IDCode & ".id"
                End If
            Else
                If GeneralRecords = False Then
                    ' Records are joined to their client through client_id, limited to the report
                    ' dates, and further narrowed by gFilterSQL.
                    Command = "SELECT tclientdetails.id," & FieldName & " FROM tclientdetails," & IDCode & " WHERE " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "' AND tclientdetails.id=client_id " & gFilterSQL
                Else
                    ' General records are those stored against client_id '1'. The id column is
                    ' aliased so the loop below can read it the same way.
                    Command = "Select client_id As id," & FieldName & " FROM " & IDCode & " WHERE " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "' AND client_id='1'" & gFilterSQL
                End If
            End If
            ' Query slot 0 is reused by every SelQuery in this method, so each read loop must
            ' finish before the next query is issued.
            SelQuery(Command, 0, 0, True)
            Do While (slsGetRow(0))
                ' A record is counted only when its client is in IDList, except for general
                ' records, which are all counted. Val turns the id text into a number for the
                ' Contains test.
                If GeneralRecords = True Or IDList.Contains(Val(InputGet("id", 0, False, 0))) Then
                    FieldCheck = InputGet(FieldName, FieldEncrypt, False, 0)
                    ' Multi-select values are stored pipe-separated with a trailing pipe. Example:
                    ' "A|B|" loses its last character to become "A|B" and then splits into A and
                    ' B, each tallied once.
                    If FieldCheck.IndexOf("|") >= 0 Then
                        FieldCheck = Mid$(FieldCheck, 1, FieldCheck.Length - 1)
                    End If
                    Items = FieldCheck.Split("|")
                    For Each strItem In Items
                        FieldCheck = strItem
                        ' For a checkbox, an empty stored value is counted as "0.00", so it lands
                        ' on the Unchecked row instead of creating a new one.
                        If CheckBox And FieldCheck = "" Then FieldCheck = "0.00"
                        Found = False
                        ' This is a linear search by exact text. A new StatItem is added only when
                        ' no name matches, so names stay unique and at most one entry is
                        ' incremented.
                        For Num = 0 To StatItems.Count - 1
                            If FieldCheck = StatItems(Num).itemName Then
                                StatItems(Num).Occurrences += 1
                                Found = True
                            End If
                        Next
                        If Found = False Then
                            Item = New statItem
                            Item.itemName = FieldCheck
                            Item.Occurrences = 1
                            StatItems.Add(Item)
                        End If
                    Next
                End If
            Loop
        End If

        'Update totalled Item List
        If GeneralRecords = False Then
            ' This second pass counts each client once per value: Total for every client, NewTotal
            ' for clients also in IDNewList. With no IDCode table, every client in tclientdetails
            ' is read, with no date limit.
            If IDCode = "" Then
                'Use standard tclientdetails table
                Command = "SELECT DISTINCT(id)," & FieldName & " FROM tclientdetails"
            Else
                If nGroupClients = True Then
                    Command = "SELECT DISTINCT(tclientdetails.id)," & FieldName & " FROM " & IDCode & ",tgservice,tclientdetails WHERE " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "' AND tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & IDCode & ".group_id " & gFilterSQL
                Else
                    ' With related records included, ExtraSQL alone forms the WHERE clause, ahead
                    ' of gFilterSQL. The caller must therefore supply the join and date
                    ' conditions.
                    If gIncludeRelatedCount Then
                        'include related shared records
                        Command = "SELECT DISTINCT(tclientdetails.id)," & FieldName & " FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & ExtraSQL & gFilterSQL
                    Else
                        'Use custom tclientdetails table
                        Command = "SELECT DISTINCT(tclientdetails.id)," & FieldName & " FROM tclientdetails," & IDCode & " WHERE tclientdetails.id=client_id AND " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "'" & gFilterSQL
                    End If

                End If
            End If
        Else
            ' For general records, only the distinct client '1' rows in the date range are read.
            Command = "SELECT DISTINCT(client_id) as id," & FieldName & " FROM " & IDCode & " WHERE client_id='1' AND " & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "'" & gFilterSQL
        End If

        SelQuery(Command, 0, 0, True)
        Do While (slsGetRow(0))
            ' Unlike the first pass, general records also go through the IDList test here, so
            ' their id must be in IDList to count.
            If IDList.Contains(Val(InputGet("id", 0, False, 0))) Then
                FieldCheck = InputGet(FieldName, FieldEncrypt, False, 0)
                If FieldCheck.IndexOf("|") >= 0 Then
                    FieldCheck = Mid$(FieldCheck, 1, FieldCheck.Length - 1)
                End If
                Items = FieldCheck.Split("|")
                For Each strItem In Items
                    FieldCheck = strItem
                    Found = False
                    If CheckBox And FieldCheck = "" Then FieldCheck = "0.00"
                    For Num = 0 To StatItems.Count - 1
                        If FieldCheck = StatItems(Num).itemName Then
                            StatItems(Num).Total += 1
                            ' The id is read again from the current row to decide whether this
                            ' client also counts as new.
                            If IDNewList.Contains(Val(InputGet("id", 0, False, 0))) Then
                                StatItems(Num).NewTotal += 1
                            End If
                            Found = True
                        End If
                    Next
                    If Found = False Then
                        Item = New statItem
                        Item.itemName = FieldCheck
                        Item.Total = 1
                        If IDNewList.Contains(Val(InputGet("id", 0, False, 0))) Then
                            Item.NewTotal = 1
                        End If
                        StatItems.Add(Item)
                    End If
                Next
            End If
        Loop
        Dim listitem As ListViewItem
        ' Count supplies the No. column and starts at 1 for the first row added by this call.
        Dim Count As Integer = 1

        ' The names are renamed only after both passes. During matching the raw stored texts
        ' "1.00", "0.00" and "" must still be in place.
        If CheckBox Then
            If StatItems(0).itemName = "1.00" Then StatItems(0).itemName = "Checked"
            If StatItems(1).itemName = "0.00" Then StatItems(1).itemName = "Unchecked"
        Else
            StatItems(0).itemName = "NIL"
        End If
        ' Subitem order matches the gIncCount = 0 headers. Type 0 rows get [value, Total, New,
        ' No.], and other types get [value, Occurrences, Total, New, No.].
        For Each Item In StatItems
            listitem = New ListViewItem
            listitem.Text = Item.itemName
            If type <> 0 Then listitem.SubItems.Add(JStrL(Item.Occurrences))
            listitem.SubItems.Add(JStrL(Item.Total))
            listitem.SubItems.Add(JStrL(Item.NewTotal))
            listitem.SubItems.Add(JStrL(Count))
            List.Items.Add(listitem)
            Count = Count + 1
        Next
        ' Checkbox fields finish here. The second stage below runs only for non-checkbox fields.
        If CheckBox Then
            AddTotals(List)
            ' Num is not reset. It still holds whatever value the last For loop above left in it,
            ' and the slice sizes are read from column Num + 1 of the Checked and Unchecked rows.
            If gGraphOn = 1 And Num = 0 Then
                Colour = GenerateRandomColor(Colour)
                LineGraph.AddPieSlice(Val(List.Items.Item(0).SubItems(Num + 1).Text), Colour, 0.0, "Checked")
                Colour = GenerateRandomColor(Colour)
                LineGraph.AddPieSlice(Val(List.Items.Item(1).SubItems(Num + 1).Text), Colour, 0.0, "Unchecked")
                LineGraph.AxisChange()
                ' The shared counter makes each saved chart a new numbered file, piechart0.png,
                ' piechart1.png and so on. It must be incremented after every save.
                LineGraph.GetImage.Save(gTempPath & "piechart" & JStrL(gPieGraphCount) & ".png")
                gPieGraphCount = gPieGraphCount + 1
            End If
        Else
            ' With time increments and graphing on, the method draws the line graph from the rows
            ' as they now stand and exits, so the second stage never runs in that case.
            If gTimeIncType > 0 And gGraphOn = 1 Then
                Dim TitleCount As Integer = 0
                Dim list1 As PointPairList
                For ItemNum As Integer = 0 To List.Items.Count - 1
                    list1 = New PointPairList
                    ' Columns 2 through Count - 2 are the period columns; the last column is No.
                    ' Example: with gIncCount = 3 there are 6 columns, so Num runs 2 to 4 and
                    ' reads gListDate(0) to gListDate(2).
                    For Num = 2 To List.Columns.Count - 2
                        ' Each point is placed at the end date of its period. That date text must
                        ' parse with DateTime.Parse, and the time of day is dropped when it
                        ' becomes an XDate.
                        Dim ExDate As Date = DateTime.Parse(gListDate(Num - 2).nEnd)
                        Dim d As New XDate(ExDate.Year, ExDate.Month, ExDate.Day)
                        list1.Add(d, Val(List.Items.Item(ItemNum).SubItems(Num).Text))
                    Next
                    ' The row label names the curve. TitleCount is cast to ZedGraph's SymbolType
                    ' so that neighbouring curves get different markers.
                    LineGraph2.AddCurve(List.Items.Item(ItemNum).SubItems(0).Text, list1, GenerateRandomColor2(Colour), CType(TitleCount, SymbolType))
                    TitleCount += 1
                    ' The marker index wraps from 11 back to 0, so it cycles through enum values 0
                    ' to 10.
                    If TitleCount > 10 Then TitleCount = 0
                Next
                LineGraph2.XAxis.Type = AxisType.Date
                LineGraph2.XAxis.Title.Text = "Date"
                If type = 0 Then
                    LineGraph2.YAxis.Title.Text = "Clients"
                Else
                    LineGraph2.YAxis.Title.Text = "Occurrences"
                End If
                GraphControl2.AxisChange()
                Dim Xscroll As Integer = GraphControl2.ScrollMaxX
                LineGraph2.GetImage.Save(gTempPath & "linegraph" & JStrL(gLineGraphCount) & ".png")
                gLineGraphCount = gLineGraphCount + 1
                Exit Sub
            End If

            ' The columns were built or extended above, so this check sets Removeblank. The branch
            ' that follows ORs FieldName onto column 0's Tag a second time.
            If List.Columns.Count > 0 Then
                Removeblank = True
            End If
            If List.Columns.Count = 0 Then
                List.Columns.Add(FieldLabel)
                List.Columns(0).Tag = " AND (" & FieldName & "='VALUE' "
                For Num = 0 To gIncCount
                    If Num = 0 Then
                        If type = 0 Then
                            'Individual client variable
                            List.Columns.Add("Total Clients")
                            If gIncCount = 0 And GeneralRecords = False Then
                                List.Columns.Add("New Clients")
                                IncOffset = 0
                            End If
                        Else
                            'measurements
                            List.Columns.Add("Occurrences")
                            If gIncCount = 0 And GeneralRecords = False Then
                                List.Columns.Add("Total Clients")
                                List.Columns.Add("New Clients")
                                IncOffset = 1
                            End If
                        End If
                    Else
                        If gTimeIncType = 1 Then
                            List.Columns.Add(DateConvert(gListDate(Num - 1).nStart))
                        Else
                            List.Columns.Add(DateConvert(gListDate(Num - 1).nStart) & " - " & DateConvert(gListDate(Num - 1).nEnd))
                        End If
                    End If
                Next
                List.Columns.Add("No.")
            Else
                total = List.Columns(0)
                total.Tag += " OR " & FieldName & "='VALUE'"

            End If

            ' Closing the parenthesis turns the accumulated Tag into a complete clause. Example: "
            ' AND (sex='VALUE'  OR sex='VALUE') ".
            Exittext = List.Columns(0).Tag & ") "

            GraphControl.Size = New System.Drawing.Size(495, 356)
            LineGraph.Title.Text = FieldLabel
            GraphControl2.Size = New System.Drawing.Size(495, 356)
            LineGraph2.Title.Text = FieldLabel
            Dim ClientSql As String = ""
            Dim ClientTotalSql As String = ""
            ' With related counting on, a client matches a record either through a tlink_client
            ' group equal to the record's shared_id, or directly when shared_id is '0'. Otherwise
            ' only the direct client_id join is used.
            Dim allclientstr As String = "((tlink_client.group_id=" & IDCode & ".shared_id AND tlink_client.client_id=tclientdetails.id) OR (" & IDCode & ".shared_id='0' AND tclientdetails.id=" & IDCode & ".client_id))"
            If gIncludeRelatedCount = False Then
                allclientstr = "  (tclientdetails.id=" & IDCode & ".client_id)"
            End If
            ' statstr starts as the whole report range. For each later pass it is replaced with
            ' that period's window.
            Dim statstr As String = " AND (" & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "')"
            Dim txtstat As String = " AND (" & IDCode & ".date<'" & gReportStartDate & "')"

            Dim outlet As String = ""
            If Len(gOutletFilter) > 0 Then
                outlet = " AND " & IDCode & "." & gOutletFilter
            End If
            ' Pass 0 counts across the whole report. Pass k counts within gListDate(k - 1) and
            ' writes its result to column k + 1.
            For Num = 0 To gIncCount
                If Num >= 1 Then
                    statstr = " AND (" & IDCode & ".date>='" & gListDate(Num - 1).nStart & "' AND " & IDCode & ".date<='" & gListDate(Num - 1).nEnd & "')"
                End If
                ' With no record table, clients are counted per field value through their
                ' tgservice entries, and client '1' is excluded. Each ClientSql variant only adds
                ' tclientdetails.bool_op='0' to its Command.
                If IDCode = "" Then
                    If Len(gOutletFilter) > 0 Then
                        outlet = " AND tgservice." & gOutletFilter
                    End If
                    If Num = 0 Then
                        Command = "SELECT  COUNT(DISTINCT tlink_client.client_id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice,tlink_client  WHERE tclientdetails.id<>'1' AND tclientdetails.id=tlink_client.client_id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') " & " AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                        ClientSql = "SELECT  COUNT(DISTINCT tlink_client.client_id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice,tlink_client  WHERE  tclientdetails.bool_op='0' AND tclientdetails.id<>'1' AND tclientdetails.id=tlink_client.client_id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') " & " AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                        ' Without related counting, tgservice rows join their client directly, and
                        ' the tlink_client route is dropped.
                        If gIncludeRelatedCount = False Then
                            Command = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice WHERE tclientdetails.id<>'1' AND tgservice.client_id=tclientdetails.id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') " & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                            ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice  WHERE  tclientdetails.bool_op='0' AND tclientdetails.id<>'1' AND tgservice.client_id=tclientdetails.id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') " & " " & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                        End If
                    Else
                        Command = "SELECT  COUNT(DISTINCT tlink_client.client_id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice,tlink_client  WHERE tclientdetails.id<>'1' AND tclientdetails.id=tlink_client.client_id AND (tgservice.date>='" & gListDate(Num - 1).nStart & "' AND tgservice.date<='" & gListDate(Num - 1).nEnd & "') " & " AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                        ClientSql = "SELECT  COUNT(DISTINCT tlink_client.client_id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice,tlink_client  WHERE  tclientdetails.bool_op='0' AND tclientdetails.id<>'1' AND tclientdetails.id=tlink_client.client_id AND (tgservice.date>='" & gListDate(Num - 1).nStart & "' AND tgservice.date<='" & gListDate(Num - 1).nEnd & "') " & " AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                        If gIncludeRelatedCount = False Then
                            Command = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice  WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.id<>'1' AND (tgservice.date>='" & gListDate(Num - 1).nStart & "' AND tgservice.date<='" & gListDate(Num - 1).nEnd & "')  " & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                            ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice  WHERE tgservice.client_id=tclientdetails.id AND tclientdetails.bool_op='0' AND tclientdetails.id<>'1' AND (tgservice.date>='" & gListDate(Num - 1).nStart & "' AND tgservice.date<='" & gListDate(Num - 1).nEnd & "') " & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                        End If
                    End If
                ElseIf type = 1 Then
                    ' For measurements, the field belongs to the record table. Command therefore
                    ' counts distinct records per value, while ClientSql and ClientTotalSql count
                    ' distinct clients, with and without bool_op='0'.
                    Command = "SELECT  COUNT(DISTINCT " & IDCode & ".id) as cnt," & FieldName & " FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & "  GROUP BY " & IDCode & "." & FieldName & " ORDER BY " & IDCode & "." & FieldName
                    ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails ," & IDCode & ",tlink_client WHERE tclientdetails.bool_op='0' AND " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & " GROUP BY " & IDCode & "." & FieldName & " ORDER BY " & IDCode & "." & FieldName
                    ClientTotalSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & " GROUP BY " & IDCode & "." & FieldName & " ORDER BY " & IDCode & "." & FieldName
                ElseIf gTimeIncType > 0 Then
                    ' Client fields split by time increments count distinct clients per value
                    ' within the current statstr window.
                    Command = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                    ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails ," & IDCode & ",tlink_client WHERE tclientdetails.bool_op='0' AND " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                Else
                    ' In this remaining case the count ignores dates, IDCode and filters. It
                    ' groups only clients flagged bool_op_b='1'.
                    Command = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails WHERE tclientdetails.bool_op_b='1' GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                    ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails  WHERE tclientdetails.bool_op='0' AND tclientdetails.bool_op_b='1' GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                End If


                If CheckBox Then
                    If Num = 0 Then

                        listitem = New ListViewItem
                        listitem.Text = "Checked"
                        ' These zero placeholders give each Checked and Unchecked row a cell for
                        ' every column that the period loop can write to.
                        For count = 1 To gIncCount + 2
                            listitem.SubItems.Add("0")
                        Next
                        For count = 1 To IncOffset
                            listitem.SubItems.Add("0")
                        Next
                        listitem.SubItems.Add("0")
                        List.Items.Add(listitem)

                        listitem = New ListViewItem
                        listitem.Text = "Unchecked"
                        For count = 1 To gIncCount + 2
                            listitem.SubItems.Add("0")
                        Next
                        For count = 1 To IncOffset
                            listitem.SubItems.Add("0")
                        Next
                        listitem.SubItems.Add("0")
                        List.Items.Add(listitem)
                    End If
                    SelQuery(Command, 0, 0, True)
                    Do While (slsGetRow(0))
                        FieldCheck = InputGet(FieldName, FieldEncrypt, False, 0)
                        ' Empty and "0.00" values add to Unchecked, and every other value adds to
                        ' Checked. Counts accumulate because a single label can arrive from
                        ' several grouped rows.
                        If FieldCheck = "" Or FieldCheck = "0.00" Then
                            List.Items.Item(1).SubItems.Item(Num + 1).Text = JStrL(Val(List.Items.Item(1).SubItems.Item(Num + 1).Text) + Val(InputGet("cnt", 0, False, 0)))
                        Else
                            List.Items.Item(0).SubItems.Item(Num + 1).Text = JStrL(Val(List.Items.Item(0).SubItems.Item(Num + 1).Text) + Val(InputGet("cnt", 0, False, 0)))
                        End If
                    Loop
                    If gGraphOn = 1 And Num = 0 Then
                        Colour = GenerateRandomColor(Colour)
                        LineGraph.AddPieSlice(Val(List.Items.Item(0).SubItems(Num + 1).Text), Colour, 0.0, "Checked")
                        Colour = GenerateRandomColor(Colour)
                        LineGraph.AddPieSlice(Val(List.Items.Item(1).SubItems(Num + 1).Text), Colour, 0.0, "Unchecked")
                        LineGraph.AxisChange()
                        LineGraph.GetImage.Save(gTempPath & "piechart" & JStrL(gPieGraphCount) & ".png")
                        gPieGraphCount = gPieGraphCount + 1
                    End If
                Else

                    ' For the whole-range pass, a row is built per grouped value. It holds the
                    ' count, then IncOffset and New placeholders, then one zero per period plus
                    ' one for No.
                    If Num = 0 Then
                        SelQuery(Command, 0, 0, True)
                        Do While (slsGetRow(0))
                            listitem = New ListViewItem
                            ' An empty decoded value leaves the row text empty.
                            listitem.Text = InputGet(FieldName, FieldEncrypt, False, 0)
                            If listitem.Text.Length = 0 Then
                                listitem.Text = ""
                            End If
                            Temp = InputGet("cnt", 0, False, 0)
                            listitem.SubItems.Add(Temp)
                            For count = 1 To IncOffset
                                listitem.SubItems.Add("0")
                            Next
                            listitem.SubItems.Add("0")
                            For count = 1 To gIncCount + 1
                                listitem.SubItems.Add("0")
                            Next
                        Loop
                        InputCloseSelect(0)
                    Else
                        ' Each period's count is written into column Num + 1 of the first row
                        ' whose text equals the grouped value. Values with no matching row are
                        ' skipped.
                        SelQuery(Command, 0, 0, True)
                        Do While (slsGetRow(0))
                            For count2 As Integer = 0 To List.Items.Count - 1
                                If List.Items.Item(count2).SubItems(0).Text = InputGet(FieldName, FieldEncrypt, False, 0) Then
                                    List.Items.Item(count2).SubItems(Num + 1).Text = InputGet("cnt", 0, False, 0)
                                    Exit For
                                End If
                            Next
                        Loop
                        InputCloseSelect(0)
                    End If
                End If
            Next

            OptimiseList(List)

            'Create list images.
            If CheckBox = False Then
                ' Each row's column-1 count becomes a slice labelled with the row's text, and rows
                ' titled Blank are left out of the pie.
                If gGraphOn = 1 Then
                    For count2 As Integer = 0 To List.Items.Count - 1
                        Dim value As Double = Val(List.Items.Item(count2).SubItems(1).Text)
                        Colour = GenerateRandomColor(Colour)
                        If List.Items(count2).Text <> "Blank" Then
                            LineGraph.AddPieSlice(value, Colour, 0.0, List.Items(count2).Text)
                        End If
                    Next
                    LineGraph.AxisChange()
                    LineGraph.GetImage.Save(gTempPath & "piechart" & JStrL(gPieGraphCount) & ".png")
                    gPieGraphCount = gPieGraphCount + 1
                End If
            End If

            If Removeblank = True Then
                ' The walk runs backwards so that RemoveAt does not shift rows that have not been
                ' checked yet.
                For count2 As Integer = List.Items.Count - 1 To 0 Step -1
                    If List.Items.Item(count2).Text = "Blank" Then
                        List.Items.RemoveAt(count2)
                    End If
                Next
            End If

            ' The client Total and New columns exist only for a single whole-period report on
            ' client records, matching the headers added at pass 0.
            If gIncCount = 0 And GeneralRecords = False Then

                'Other related records. Gets related stats
                Dim ExitCommand As String = Exittext
                ' ExitCommand is blank, so the client queries below add no value filter beyond
                ' their own conditions.
                ExitCommand = ""
                If IDCode = "" Then
                    ClientSql = "SELECT  COUNT(DISTINCT tlink_client.client_id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice,tlink_client  WHERE  tclientdetails.bool_op='0' AND tclientdetails.id<>'1' AND tclientdetails.id=tlink_client.client_id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "') " & " AND (tgservice.shared_id='0' OR tgservice.shared_id=tlink_client.group_id)" & outlet & gFilterSQL & ExitCommand & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                    If gIncludeRelatedCount = False Then
                        ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails,tgservice  WHERE  tclientdetails.bool_op='0' AND tclientdetails.id<>'1' AND tgservice.client_id=tclientdetails.id AND (tgservice.date>='" & gReportStartDate & "' AND tgservice.date<='" & gReportEndDate & "')  " & outlet & gFilterSQL & ExitCommand & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                    End If
                ElseIf type = 1 Then
                    ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails ," & IDCode & ",tlink_client WHERE   tclientdetails.bool_op='0' AND " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & ExitCommand & " GROUP BY " & IDCode & "." & FieldName & " ORDER BY " & IDCode & "." & FieldName
                    ClientTotalSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & ExitCommand & " GROUP BY " & IDCode & "." & FieldName & " ORDER BY " & IDCode & "." & FieldName
                Else
                    ClientSql = "SELECT  COUNT(DISTINCT tclientdetails.id) as cnt," & FieldName & ",tclientdetails.id  FROM tclientdetails ," & IDCode & IIf(gIncludeRelatedCount, ",tlink_client", "") & " WHERE  tclientdetails.bool_op='0' AND " & allclientstr & statstr & ExtraSQL & outlet & gFilterSQL & ExitCommand & " GROUP BY tclientdetails." & FieldName & " ORDER BY tclientdetails." & FieldName
                End If


                Dim CountOffset As Integer = 0
                ' For measurements, the extra Occurrences column pushes the client columns right.
                ' ClientTotalSql fills Total Clients at subitem 2, and CountOffset moves the
                ' ClientSql result to subitem 3.
                If type = 1 Then
                    CountOffset = 1
                    SelQuery(ClientTotalSql, 0, 0, True)
                    Do While (slsGetRow(0))
                        Dim value As String = InputGet(FieldName, FieldEncrypt, False, 0)
                        For Num = 0 To List.Items.Count - 1
                            ' A row matches by exact text, or through the display names given to
                            ' raw values: "" matches Blank, "0.00" matches Unchecked and "1.00"
                            ' matches Checked. Only the first match is updated.
                            If (value = List.Items.Item(Num).Text) Or (List.Items.Item(Num).Text = "Blank" And value = "") Or (value = "0.00" And List.Items.Item(Num).Text = "Unchecked") Or (value = "1.00" And List.Items.Item(Num).Text = "Checked") Then
                                List.Items.Item(Num).SubItems(2).Text = InputGet("cnt", 0, False, 0)
                                Exit For
                            End If
                        Next

                    Loop
                End If
                SelQuery(ClientSql, 0, 0, True)
                Do While (slsGetRow(0))
                    Dim value As String = InputGet(FieldName, FieldEncrypt, False, 0)
                    For Num = 0 To List.Items.Count - 1
                        If (value = List.Items.Item(Num).Text) Or (List.Items.Item(Num).Text = "Blank" And value = "") Or (value = "0.00" And List.Items.Item(Num).Text = "Unchecked") Or (value = "1.00" And List.Items.Item(Num).Text = "Checked") Then
                            ' For type 0 this writes into subitem 2, which the header layout names
                            ' New Clients.
                            List.Items.Item(Num).SubItems(2 + CountOffset).Text = InputGet("cnt", 0, False, 0)
                            Exit For
                        End If
                    Next

                Loop
            End If
            AddTotals(List)
            ' The line graph uses the same construction as above, now over the counts from the
            ' second stage, and again ends the method after saving.
            If gTimeIncType > 0 And gGraphOn = 1 Then
                Dim TitleCount As Integer = 0
                Dim list1 As PointPairList
                For ItemNum As Integer = 0 To List.Items.Count - 1
                    list1 = New PointPairList
                    ' Column Num holds period Num - 2, so the x value is the end date of that
                    ' period.
                    For Num = 2 To List.Columns.Count - 2
                        Dim ExDate As Date = DateTime.Parse(gListDate(Num - 2).nEnd)
                        Dim d As New XDate(ExDate.Year, ExDate.Month, ExDate.Day)
                        list1.Add(d, Val(List.Items.Item(ItemNum).SubItems(Num).Text))
                    Next
                    LineGraph2.AddCurve(List.Items.Item(ItemNum).SubItems(0).Text, list1, GenerateRandomColor2(Colour), CType(TitleCount, SymbolType))
                    TitleCount += 1
                    If TitleCount > 10 Then TitleCount = 0
                Next
                LineGraph2.XAxis.Type = AxisType.Date
                LineGraph2.XAxis.Title.Text = "Date"
                If type = 0 Then
                    LineGraph2.YAxis.Title.Text = "Clients"
                Else
                    LineGraph2.YAxis.Title.Text = "Occurrences"
                End If
                GraphControl2.AxisChange()
                Dim Xscroll As Integer = GraphControl2.ScrollMaxX
                LineGraph2.GetImage.Save(gTempPath & "linegraph" & JStrL(gLineGraphCount) & ".png")
                gLineGraphCount = gLineGraphCount + 1
                ' Exiting here skips nothing else, but it ends the method as soon as the line
                ' graph image is saved.
                Exit Sub
            End If


        End If
    End Sub

End Module

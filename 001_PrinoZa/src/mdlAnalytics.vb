''' <summary>
''' Builds an HTML client report from form-driven data. GenerateAnalytics runs first: it loads the
''' field definitions for a service table and for client details, reads both tables into in-memory
''' row lists, and sorts client IDs into those with a service row inside a fixed date range, those
''' with one outside it, and new clients (in range only). UpdateAnalyticsReport then calls
''' GetReportElement once per reported client field. That call uses AnalyticsTable.GetClientValues
''' to group clients by the field's value, and it appends table markup and Chartist script to shared
''' strings that are saved as one page. The module-level lists and tables are shared state, so the
''' report methods depend on GenerateAnalytics having filled them.
''' </summary>
Module mdlAnalytics
    ''' <summary>
    ''' Field definitions of the service form, in the same order as the items of each row in
    ''' serviceList.
    ''' </summary>
    Dim ServiceFormItems As New List(Of FormItem)
    ''' <summary>
    ''' Field definitions of the client details form; clientList row items follow this order, so an
    ''' index here is also an item index there.
    ''' </summary>
    Dim ClientFormItems As New List(Of FormItem)

    ''' <summary>
    ''' One row per client details record; it is the table grouped in the report.
    ''' </summary>
    Dim clientList As New AnalyticsTable
    ''' <summary>
    ''' One row per service record in date order; GetSumRow sums over it.
    ''' </summary>
    Dim serviceList As New AnalyticsTable

    ''' <summary>
    ''' Linear search for a field name in ClientFormItems, giving its position (usable as an item
    ''' index into clientList rows) or -1 when absent; it only finds anything after
    ''' GenerateAnalytics has filled the list.
    ''' </summary>
    Public Function GetCleintIndex(ByVal field As String)
        For index As Integer = 0 To ClientFormItems.Count - 1
            If field = ClientFormItems(index).FieldName Then
                Return index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Rebuilds all module state from the database and then writes the report, so repeated calls
    ''' start from empty lists rather than adding to earlier results.
    ''' </summary>
    Public Sub GenerateAnalytics(ServiceTableName As String)
        ServiceFormItems.Clear()
        ClientFormItems.Clear()

        clientList.Clear()
        serviceList.Clear()
        ' The reporting window is fixed here and passed on to the report, so every range check in
        ' the module uses these two dates.
        Dim startDate As String = "2017-01-01"
        Dim endDate As String = "2018-12-30"

        ClientIDList = New List(Of Long)
        ClientIDList_New = New List(Of Long)
        ClientIDList_Before = New List(Of Long)

        ' Form items must be loaded before the row loops, because each row reads exactly one value
        ' per form item.
        GetFormItems(ServiceTableName, ServiceFormItems)
        GetFormItems("tclientdetails", ClientFormItems)

        Dim allRows As New List(Of AnalyticsRow)
        ' Rows come back ordered by date; each loop pass below turns the current row into an
        ' AnalyticsRow.
        SelQuery("SELECT * FROM " + ServiceTableName + " ORDER BY date", 0, 0, True)
        While (slsGetRow(0))
            Dim newRow As New AnalyticsRow()

            newRow.nDate = InputGet("date", 0, 0, 0)
            newRow.client_id = Val(InputGet("client_id", 0, 0, 0))
            newRow.case_id = Val(InputGet("group_id", 0, 0, 0))
            newRow.session_id = Val(InputGet("id", 0, 0, 0))


            For Each nFormItem As FormItem In ServiceFormItems
                ' Items are appended in ServiceFormItems order, so items(i) of every service row
                ' belongs to ServiceFormItems(i), which GetSumRow's row_index relies on.
                newRow.AddItem(InputGet(nFormItem.FieldName, nFormItem.Encrypted, 0, 0), nFormItem.nType)
            Next


            ' For client list 
            If CompareDate(newRow.nDate, startDate, endDate) = True Then
                If ClientIDList.Contains(newRow.client_id) = False Then
                    ClientIDList.Add(newRow.client_id)
                End If
            Else
                If ClientIDList_Before.Contains(newRow.client_id) = False Then
                    ClientIDList_Before.Add(newRow.client_id)
                End If
            End If
            serviceList.rows.Add(newRow)
        End While

        ' A new client is one with a row in the range and no row outside it. For example, a client
        ' with rows on 2016-11-02 and 2017-05-01 is in both lists and so is not new.
        For index As Integer = 0 To ClientIDList.Count - 1
            If ClientIDList_Before.Contains(ClientIDList(index)) = False Then
                ClientIDList_New.Add(ClientIDList(index))
            End If
        Next

        ' Client details are read without any date filter; which clients count is decided later by
        ' the ID lists.
        SelQuery("SELECT * FROM tclientdetails", 0, 0, True)

        While (slsGetRow(0))
            Dim newRow As New AnalyticsRow()
            newRow.nDate = InputGet("date", 0, 0, 0)
            ' The client key comes from the id column here but from client_id in service rows, so
            ' the two tables join on these values.
            newRow.client_id = Val(InputGet("id", 0, 0, 0))

            For Each nFormItem As FormItem In ClientFormItems
                newRow.AddItem(InputGet(nFormItem.FieldName, nFormItem.Encrypted, 0, 0), nFormItem.nType)
            Next
            clientList.rows.Add(newRow)
        End While

        ' The report needs the lists, tables and form items filled above, so it is generated last.
        UpdateAnalyticsReport(startDate, endDate)
    End Sub
    Public Function CompareDate(compare_dateA As String, compare_dateStart As String, compare_dateEnd As String)
        ' Only the first 10 characters (the yyyy-mm-dd part) are compared, so any time suffix is
        ' ignored.
        If Mid(compare_dateA, 1, 10) = Mid(compare_dateStart, 1, 10) Then
            Return True
        End If
        If Mid(compare_dateA, 1, 10) = Mid(compare_dateEnd, 1, 10) Then
            Return True
        End If
        ' Dropping the dashes turns a date into a yyyymmdd number that orders like the date, e.g.
        ' "2018-03-05 10:00" gives 20180305, which lies between 20170101 and 20181230 and so
        ' returns True.
        Dim intdateA As Long = Val(Mid(compare_dateA, 1, 10).Replace("-", ""))
        Dim intdateStart As Long = Val(Mid(compare_dateStart, 1, 10).Replace("-", ""))
        Dim intdateEnd As Long = Val(Mid(compare_dateEnd, 1, 10).Replace("-", ""))
        If intdateA >= intdateStart And intdateA <= intdateEnd Then
            Return True
        End If
        Return False
    End Function

    Private Function JsStringEncode(value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c
                    sb.Append("\\")
                Case "'"c
                    sb.Append("\'")
                Case """"c
                    sb.Append("\""")
                Case Else
                    ' U+2028 and U+2029 end a line in older JavaScript, which would break the
                    ' literal, so they are escaped like control characters.
                    If AscW(c) < 32 OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c OrElse AscW(c) = &H2028 OrElse AscW(c) = &H2029 Then
                        sb.Append("\u").Append(AscW(c).ToString("x4"))
                    Else
                        sb.Append(c)
                    End If
            End Select
        Next
        Return sb.ToString()
    End Function

    Public Sub UpdateAnalyticsReport(StartDate As String, EndDate As String)

        Dim ReportName As String = "ReportName"

        Dim HTML As String = ""
        HTML += "<!doctype html>"
        HTML += "<html>"
        HTML += "<head>"
        HTML += "<title>" + ReportName + "</title>"
        HTML += "<script src='file:///E:/PrinoZa_web/graph_library/chartist-js-develop/dist/chartist.min.js'></script>"
        HTML += "<link rel='stylesheet' href='file:///E:/PrinoZa_web/graph_library/chartist-js-develop/dist/chartist.min.css'>"
        HTML += "<link rel='stylesheet' href='file:///E:/PrinoZa_web/graph_library/chartist-js-develop/dist/custom.css'>"
        HTML += "</head>"


        HTML += "<body>"

        HTML += "<div class='header'>"
        HTML += "<h2>Report Name</h2>"
        HTML += "</div>"
        Dim elementCounts = 0
        Dim ClientGraphStr As String = ""
        Dim ClientGraphCSS As String = ""

        ' The index argument must equal the form item's position, because clientList row items
        ' mirror ClientFormItems. This call and the next therefore need at least 18 client form
        ' items. ElementCount is shared ByRef, so the first call uses chart ids 0 to 2 and the
        ' second starts at 4.
        GetReportElement(ClientIDList, ClientIDList_New, ClientFormItems(1), 1, clientList, "<Table>(f_13f05dfe4a59aa,)<Pie><Trend>", ClientGraphStr, ClientGraphCSS, elementCounts, StartDate, EndDate)
        GetReportElement(ClientIDList, ClientIDList_New, ClientFormItems(17), 17, clientList, "<Table><Pie>", ClientGraphStr, ClientGraphCSS, elementCounts, StartDate, EndDate)

        ' The markup goes into the body before the script, so the chart containers exist when the
        ' Chartist calls run.
        HTML += ClientGraphStr

        HTML += "<script>"
        HTML += ClientGraphCSS
        HTML += "</script>"


        HTML += "</body>"

        ' The finished page is written to a fixed file path.
        saveTextFile("E:\PrinoZa_web\graph_library\test\test.html", HTML)
    End Sub
    ''' <summary>
    ''' Appends one report section to Graph and its chart script to GraphScript. The options string
    ''' holds tags: &lt;Table&gt; adds a value/new/total table, &lt;Pie&gt; adds a pie of totals
    ''' under a donut of new clients, and &lt;Trend&gt; adds a monthly bar chart. ElementCount
    ''' advances so later sections get distinct chart ids.
    ''' </summary>
    Public Sub GetReportElement(list_clients As List(Of Long), new_list_clients As List(Of Long), nFormItem As FormItem, index As Integer, table As AnalyticsTable, options As String, ByRef Graph As String, ByRef GraphScript As String, ByRef ElementCount As Integer, StartDate As String, EndDate As String)
        Dim Numbers As String = ""
        Dim NewNumbers As String = ""
        Dim Labels As String = ""

        Dim resultTable As New List(Of String())
        ' Fills Numbers, NewNumbers and Labels as JavaScript array literals and resultTable with
        ' one string array per value shown, all in the same decreasing-count order.
        table.GetClientValues(index, NewNumbers, Numbers, Labels, list_clients, new_list_clients, resultTable, options, serviceList, StartDate, EndDate)
        Dim showTable As Boolean = False
        Dim showPie As Boolean = False
        Dim showSessionTrend As Boolean = False
        If options.IndexOf("<Table>") >= 0 Then
            showTable = True
        End If
        If options.IndexOf("<Pie>") >= 0 Then
            showPie = True
        End If
        If options.IndexOf("<Trend>") >= 0 Then
            showSessionTrend = True
        End If
        ' ------------------------------------------------
        ' Client HTML Code
        Graph += "<div class='row'>"

        If showTable = True Then
            ' Clients Table
            Graph += "<div class='column_a'>"
            Graph += "<table style='width:100%'>"
            Graph += "<tr>"

            ' Labels and cell values come from form definitions and stored data, so they are
            ' HTML-encoded before going into the markup.
            Graph += "<th>" + System.Net.WebUtility.HtmlEncode(nFormItem.Label) + "</th>"
            Graph += "<th>New Clients</th> "
            Graph += "<th>Total Clients</th>"

            Graph += "</tr>"
            Dim n As Long = 0
            For Each l As String() In resultTable
                Graph += "<tr>"
                For Each i As String In l
                    Graph += "<td>" + System.Net.WebUtility.HtmlEncode(i) + "</td>"
                Next
                Graph += "</tr>"
                n += 1
            Next
            Graph += "</table>"
            Graph += "</div>"


        End If
        If showPie = True Then
            Graph += "<div class='column_b'>"
            ' The pie and the donut are both absolutely positioned in one column, so they overlap;
            ' the donut (z-index 101) is drawn above the pie.
            Graph += "<div class='ct-chart ct-golden-section' id='chart" + ElementCount.ToString + "' style='position:absolute;left: -100px;z-index:100;width: 550px;'></div>"
            Graph += "<div class='ct-chart ct-golden-section' id='chart" + (ElementCount + 1).ToString + "' style='position:absolute;left: -100px;z-index:101;width: 550px;'></div>"
            Graph += "</div>"
        End If

        If showSessionTrend = True Then
            Graph += "<div class='column'>Monthly"
            ' The bar chart takes the third id of this section's block, ElementCount + 2.
            Graph += "<div class='ct-chart ct-golden-section' id='chart" + (ElementCount + 2).ToString + "' style='position:absolute;z-index:101;width: 650px;'></div>"
            Graph += "</div>"
        End If


        Graph += "</div>"
        Graph += "<div class='pagebreak'> </div>"

        ' -----------------------
        ' Java Script Part 
        If showPie = True Then
            ' Client GraphScript 
            GraphScript += "var labels" + ElementCount.ToString + " = " + Labels + ";"
            ' Numbers is inserted as-is; GetClientValues builds it from Str() output, whose
            ' leading space is still valid inside a JavaScript array.
            GraphScript += "var data" + ElementCount.ToString + " = {series: " + Numbers + "};"
            GraphScript += "var sum = function(a, b) { return a + b };"
            GraphScript += "charta = new Chartist.Pie('#chart" + ElementCount.ToString + "', data" + ElementCount.ToString + ", { chartPadding: 30,"
            GraphScript += "labelInterpolationFnc: function(value, idx) {"
            ' The slice label shows value/total as a whole percent; with p > 1 required, a slice
            ' of 1% or less gets a blank label, e.g. 1 of 80 rounds to 1% and is hidden.
            GraphScript += "var p = Math.round(value / data" + ElementCount.ToString + ".series.reduce(sum) * 100);"
            GraphScript += "var percentage = p + '%';"
            GraphScript += " if (p>1)"
            GraphScript += "return labels" + ElementCount.ToString + "[idx] + ' ' + percentage; else return ' ';}});"


            GraphScript += "var dataN" + ElementCount.ToString + " = {series: " + NewNumbers + "};"
            ' The donut uses the same element number for its data variable but draws into the next
            ' chart id, matching the second div above.
            GraphScript += "new Chartist.Pie('#chart" + (ElementCount + 1).ToString + "', dataN" + ElementCount.ToString + ", { donut: true,donutWidth: 20,donutSolid: true,startAngle: 0,"

            GraphScript += "labelInterpolationFnc: function(value, idx) {"
            GraphScript += "var p = Math.round(value / dataN" + ElementCount.ToString + ".series.reduce(sum) * 100);"
            GraphScript += "var percentage = p + '%';"
            GraphScript += " if (p>1)"
            GraphScript += "return percentage; else return ' ';}});"
        End If



        If showSessionTrend = True Then
            ' The bar chart's series are written as literal arrays, not taken from the values
            ' computed for this field.
            GraphScript += "data2 = {"
            GraphScript += "labels: ['Jan', 'Feb', 'Mar', 'Apr', 'May', 'Jun', 'Jul', 'Aug', 'Sep', 'Oct', 'Nov', 'Dec'],"
            GraphScript += "series: ["
            GraphScript += "[5, 4, 3, 7, 5, 10, 3, 4, 8, 10, 6, 8],"
            GraphScript += "[3, 2, 9, 5, 4, 6, 4, 6, 7, 8, 7, 4]]};"

            GraphScript += "var options2 = {"
            GraphScript += "seriesBarDistance: 10};"

            GraphScript += "var responsiveOptions2 = ["
            GraphScript += "['screen and (max-width: 640px)', {"
            GraphScript += "seriesBarDistance: 5,"
            GraphScript += "axisX: {"
            GraphScript += "labelInterpolationFnc: function (value) {"
            GraphScript += "return value[0];"
            GraphScript += "}}}]];"
            GraphScript += "new Chartist.Bar('#chart" + (ElementCount + 2).ToString + "', data2, options2, responsiveOptions2);"
        End If

        ' Four ids are reserved per section even though at most three are used, so ids from
        ' different calls never collide.
        ElementCount += 4
    End Sub

    ' --------------------------------------------------------------
    ' Get FormItems
    ' --------------------------------------------------------------
    Public Sub GetFormItems(FormName As String, ByRef ServiceFormItems As List(Of FormItem))

        Dim nFormId As Long
        ' The form definition comes back as one string that getValue reads field by field through
        ' an index.
        Dim Data As String = GetServiceForm(nFormId, FormName)
        For i = 0 To getFieldCount(Data)
            Dim nFieldItem As New FormItem

            ' Only fields whose FieldDelete value is "0" are kept; any other value skips the field
            ' entirely.
            If getValue(Data, i, "FieldDelete") = "0" Then
                nFieldItem.FieldType = getValue(Data, i, "FieldType")
                nFieldItem.Format = getValue(Data, i, "Format")
                nFieldItem.FieldName = getValue(Data, i, "FieldName")
                nFieldItem.Label = getValue(Data, i, "LabelName")
                ' nType 1 marks numeric fields, so AnalyticsItem parses their text into n_val;
                ' other fields keep n_val at 0.
                If nFieldItem.FieldType = "Check Box" Or nFieldItem.FieldType = "Start Group" Or nFieldItem.Format = "Decimal" Or nFieldItem.Format = "Total" Then
                    nFieldItem.nType = 1
                End If
                ' The listed field types and formats get 0 and all others get 1; this flag is
                ' passed as InputGet's second argument when each value is read.
                If nFieldItem.FieldType = "Service" Or nFieldItem.FieldType = "Check Box" Or nFieldItem.FieldType = "Start Group" Or nFieldItem.Format = "Decimal" Or nFieldItem.Format = "Voucher/Cheque" Or nFieldItem.Format = "Total" Or nFieldItem.FieldType = "Date" Then
                    nFieldItem.Encrypted = 0
                Else
                    nFieldItem.Encrypted = 1
                End If
                ServiceFormItems.Add(nFieldItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Describes one form field: its database column, display label, type and format, plus the two
    ''' flags derived from them in GetFormItems.
    ''' </summary>
    Public Class FormItem
        Public Label As String
        Public FieldName As String
        Public Encrypted As Integer
        Public nType As Integer
        Public FieldType As String
        Public Format As String
    End Class
    ''' <summary>
    ''' Holds one field value: always the raw text, and for nType 1 also a number parsed with Val,
    ''' which reads the leading numeric part (e.g. "12.5kg" gives 12.5, and non-numeric text gives
    ''' 0).
    ''' </summary>
    Public Class AnalyticsItem
        Public n_val As Double
        Public n_str As String
        Public Sub New(nVal As String, nType As Integer)
            n_str = nVal
            If nType = 1 Then
                n_val = Val(nVal)
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Holds one database row: its key columns, plus one item per form field in form-item order.
    ''' </summary>
    Public Class AnalyticsRow
        Public items As New List(Of AnalyticsItem)
        Private RelatedClient As Boolean
        Public nDate As String
        Public client_id As Long
        Public case_id As Long
        Public session_id As Long

        Public Sub AddItem(Value As String, nType As Integer)
            Dim nItem As New AnalyticsItem(Value, nType)
            items.Add(nItem)

        End Sub
    End Class
    ''' <summary>
    ''' Filled by GenerateAnalytics: clients with a service row in the range, clients with one
    ''' outside it, and the in-range clients not in the second list.
    ''' </summary>
    Private ClientIDList As List(Of Long)
    Private ClientIDList_New As List(Of Long)
    Private ClientIDList_Before As List(Of Long)

    ''' <summary>
    ''' A list of rows with helpers that total values per client and group clients by a field value.
    ''' </summary>
    Public Class AnalyticsTable
        Dim nType As Integer
        Public rows As New List(Of AnalyticsRow)

        Public Sub New()

        End Sub
        Public Sub Clear()
            rows.Clear()
        End Sub

        ''' <summary>
        ''' Totals item row_index over every row of the given client whose date passes CompareDate.
        ''' Non-numeric items contribute 0, and a client with no matching rows gives 0.
        ''' </summary>
        Public Function GetSumRow(row_index As Long, nclient_id As Long, StartDate As String, EndDate As String)
            Dim sum As Double = 0
            For Each row In rows
                If (row.client_id = nclient_id) And CompareDate(row.nDate, StartDate, EndDate) = True Then
                    sum += row.items(row_index).n_val
                End If
            Next
            Return sum
        End Function
        Public Sub GetClientList(start_date As String, end_date As String, list_client As List(Of Long), list_client_new As List(Of Long))

        End Sub


        ''' <summary>
        ''' Groups rows of clients in client_list by the text of item index, counts total and new
        ''' clients per value, sorts by total count, and formats the results for charts and the
        ''' table.
        ''' </summary>
        Public Sub GetClientValues(index As Integer, ByRef NewNumbers As String, ByRef Numbers As String, ByRef Labels As String, client_list As List(Of Long), new_client_list As List(Of Long), ByRef table_list As List(Of String()), options As String, service_table As AnalyticsTable, StartDate As String, EndDate As String)
            ' Go through list 
            ' find unique numbers
            ' for numbers add to list other options 
            table_list = New List(Of String())
            Dim columns() As Long

            Dim UseServices() As Boolean
            Dim columnCount As Long = 0

            ' If "<Table>" is absent, startIndex + 1 is 0 and the search for "(" covers the whole
            ' string.
            Dim startIndex As Integer = options.IndexOf("<Table>")
            startIndex = options.IndexOf("("c, startIndex + 1)
            If startIndex > -1 Then
                Dim EndIndex As Long = options.IndexOf(")"c, startIndex)

                ' Counts the comma-separated parts between the parentheses, minus one.
                Dim nItem_a As Integer = options.Substring(startIndex, EndIndex - startIndex - 1).Split(",").Length - 1
                For nItem As Integer = 0 To nItem_a
                Next

                ReDim columns(columnCount)
                ReDim UseServices(columnCount)

            End If

            ' One array of column sums per distinct value; with columnCount 0 no arrays are added
            ' and it stays empty.
            Dim ClientValues As New List(Of Double())

            Dim UniqueItems As New List(Of String)
            '------------------------------------------
            ' Set up array with all items
            For Each nRow As AnalyticsRow In rows
                If client_list.Contains(nRow.client_id) = True Then
                    If UniqueItems.Contains(nRow.items(index).n_str) = False Then
                        UniqueItems.Add(nRow.items(index).n_str)
                        For nCol As Long = 0 To columnCount - 1
                            Dim nCol_array(columnCount - 1) As Double
                            nCol_array(nCol) = 0
                            ClientValues.Add(nCol_array)
                        Next

                    End If
                End If
            Next

            ' With no distinct values these become empty arrays, and the outputs below become "[]"
            ' with no table rows.
            Dim UniqueItems_Count(UniqueItems.Count - 1) As Long
            Dim UniqueItems_New_Count(UniqueItems.Count - 1) As Long

            ' Each row is matched to its distinct value by text, then counted once; Exit For stops
            ' at the first match because the values are unique.
            For Each nRow As AnalyticsRow In rows

                For nUniqueItemIndex As Integer = 0 To UniqueItems.Count - 1
                    If UniqueItems(nUniqueItemIndex) = nRow.items(index).n_str Then
                        If client_list.Contains(nRow.client_id) = True Then
                            UniqueItems_Count(nUniqueItemIndex) += 1
                            For nCol As Long = 0 To columnCount - 1
                                If UseServices(nCol) = True Then
                                    ClientValues(nUniqueItemIndex)(nCol) += nRow.items(columns(nCol)).n_val

                                Else
                                    ClientValues(nUniqueItemIndex)(nCol) += service_table.GetSumRow(columns(nCol), nRow.client_id, StartDate, EndDate)
                                End If
                            Next
                        End If
                        ' The new-client count is checked separately from client_list membership,
                        ' so it also counts rows whose client is in new_client_list.
                        If new_client_list.Contains(nRow.client_id) = True Then
                            UniqueItems_New_Count(nUniqueItemIndex) += 1
                        End If
                        Exit For
                    End If
                Next

            Next


            'Sort by UniqueItems_Count decreasing
            For n As Integer = 0 To UniqueItems.Count - 1
                For m As Integer = 0 To UniqueItems.Count - 1
                    If UniqueItems_Count(n) > UniqueItems_Count(m) Then
                        Dim temp_long As Long

                        temp_long = UniqueItems_Count(n)
                        UniqueItems_Count(n) = UniqueItems_Count(m)
                        UniqueItems_Count(m) = temp_long
                        temp_long = UniqueItems_New_Count(n)
                        UniqueItems_New_Count(n) = UniqueItems_New_Count(m)
                        UniqueItems_New_Count(m) = temp_long
                        Dim str_temp As String

                        str_temp = UniqueItems(n)
                        UniqueItems(n) = UniqueItems(m)
                        UniqueItems(m) = str_temp
                        ' ClientValues is empty when there are no extra columns, so its swap is
                        ' guarded.
                        If ClientValues.Count > 0 Then
                            Dim ArrayTemp As Double()
                            ArrayTemp = ClientValues(n)
                            ClientValues(n) = ClientValues(m)
                            ClientValues(m) = ArrayTemp
                        End If
                    End If
                Next
            Next

            ' Empty values are grouped during counting and only renamed afterwards, so "Unknown"
            ' appears in labels and table cells but not in the matching.
            For n As Integer = 0 To UniqueItems.Count - 1
                If UniqueItems(n) = "" Then UniqueItems(n) = "Unknown"

            Next

            ' The total across all values, used below for the 2% cut-off.
            Dim Counts As Double = 0


            Numbers = "["
            For n As Integer = 0 To UniqueItems_Count.Length - 1
                If n > 0 Then Numbers += ","
                Numbers += Str(UniqueItems_Count(n))
                Counts += UniqueItems_Count(n)
            Next
            Numbers += "]"


            NewNumbers = "["
            For n As Integer = 0 To UniqueItems_New_Count.Length - 1
                If n > 0 Then NewNumbers += ","
                NewNumbers += Str(UniqueItems_New_Count(n))
            Next
            NewNumbers += "]"

            Labels = "["
            For n As Integer = 0 To UniqueItems.Count - 1
                If n > 0 Then Labels += ","
                Labels += "'" + JsStringEncode(UniqueItems(n)) + "'"
            Next
            Labels += "]"

            For n As Integer = 0 To UniqueItems_Count.Length - 1
                ' Each row has three fixed cells (value, new count, total count) followed by one
                ' cell per extra column.
                Dim column_list(2 + columnCount) As String
                ' Values below 2% of all counted clients are left out of the table but stay in the
                ' chart arrays. For example, 1 of 60 is about 1.7% and is omitted.
                If UniqueItems_Count(n) / Counts >= 0.02 Then
                    column_list(0) = UniqueItems(n)
                    column_list(1) = Str(UniqueItems_New_Count(n))
                    column_list(2) = Str(UniqueItems_Count(n))
                    For col As Long = 0 To columnCount - 1
                        column_list(col + 3) = Str(ClientValues(n)(col))
                    Next
                    table_list.Add(column_list)
                End If
            Next
        End Sub
    End Class


End Module

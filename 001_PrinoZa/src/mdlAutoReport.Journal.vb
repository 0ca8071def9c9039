Imports PrinoZa.CustomForm

Partial Module mdlAutoReport
    ''' <summary>
    ''' Selects every CodeValue node under the reference-data group whose CodeType attribute equals
    ''' CodeType. It then returns the sibling at child position 1 of the first exact match. The
    ''' result depends on the order of child elements inside each Item.
    ''' </summary>
    Public Function LookUpName(ByVal CodeType As String, ByVal SourceString As String)
        ' code type is "QUESTION2" / will look up all the element names with that code number
        Dim ItemNames As Xml.XmlNodeList = gDEXReferenceData.SelectNodes("/DEXReferenceData/ReferenceDataItems[@CodeType='" & CodeType & "']/Item/CodeValue")
        ' code value is the desired value "Syrup"
        If Len(Trim(SourceString)) = 0 Then
            ' A blank or whitespace-only answer is looked up as "Not stated", so it maps to that
            ' reference entry if one exists.
            SourceString = "Not stated"
        End If
        ' first we find the node with that element type and General Syrup
        For Each ItemName As Xml.XmlNode In ItemNames
            ' The comparison is exact and case-sensitive on the whole node text; the first match
            ' wins.
            If ItemName.InnerText = SourceString Then
                Return ItemName.ParentNode.ChildNodes.Item(1).InnerText
            End If
        Next
        ' An empty string is returned when the code type or value is not in the reference data.
        Return ""
    End Function
    ''' <summary>
    ''' Reverse of LookUpName: matches on CodeDescription and returns the Item's first child
    ''' (position 0) instead of its second.
    ''' </summary>
    Public Function LookUpCode(ByVal CodeType As String, ByVal SourceString As String, ByRef FixCount As Integer)
        ' code type is "QUESTION2" / will look up all the element names with that code number
        Dim ItemNames As Xml.XmlNodeList = gDEXReferenceData.SelectNodes("/DEXReferenceData/ReferenceDataItems[@CodeType='" & CodeType & "']/Item/CodeDescription")
        ' code value is the desired value "Syrup"
        If Len(Trim(SourceString)) = 0 Then
            ' As in LookUpName, blank input is searched as "Not stated".
            SourceString = "Not stated"
        End If
        ' first we find the node with that element type and General Syrup
        For Each ItemName As Xml.XmlNode In ItemNames
            If ItemName.InnerText = SourceString Then
                Return ItemName.ParentNode.ChildNodes.Item(0).InnerText
            End If
        Next
        ' "NOTSTATED" is returned, rather than an empty string, when nothing matches.
        Return "NOTSTATED"
    End Function
    'can pass a blank to search for a code withouht a value
    'normal entry like "red"
    'boolean "true"/"false"
    'date "01/01/2000"
    Public Function validateCode(ByVal SourceString As String, ByRef Code As String, ByRef CodeList As String)
        ' Found starts True and becomes False only for blank input. A blank still runs the search,
        ' as "blank", so Code can be filled while the caller is told the value was not given.
        Dim Found As Boolean = True

        SourceString = Trim(SourceString)
        If SourceString.Length = 0 Then
            SourceString = "blank"
            Found = False
        End If
        'look up typename
        Dim posStart As Long = CodeList.IndexOf(SourceString & vbCrLf, StringComparison.CurrentCultureIgnoreCase)
        If posStart >= 0 Then
            Code = GetCode(CodeList, posStart)
            ' True means a non-blank value was found; Code now holds its code.
            Return Found
        Else
            'could not be found substitute "blank"
            SourceString = "blank"
            ' The fallback looks for a line ending in "blank", so unknown values can still get a
            ' default code.
            posStart = CodeList.IndexOf(SourceString & vbCrLf, StringComparison.CurrentCultureIgnoreCase)
            If posStart >= 0 Then
                Code = GetCode(CodeList, posStart)
                ' The "blank" code is written to Code, but False still tells the caller the
                ' original value was not matched.
                Return False
            End If
            ' When neither lookup succeeds, Code is left as the caller passed it.
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the text from the start of the line containing posFound up to the first tab. For
    ''' example, "01&lt;TAB&gt;Red&lt;CRLF&gt;02&lt;TAB&gt;Blue&lt;CRLF&gt;" with posFound 11 finds
    ''' the CRLF at 1-based position 7, so posBeg is 8, the tab sits at 10, and Mid returns "02".
    ''' </summary>
    Public Function GetCode(ByRef CodeList As String, ByVal posFound As Integer)
        ' InStrRev returns the 1-based position of the CR. Adding 1 lands on the LF's 1-based
        ' position, which equals the 0-based index of the next line's first character.
        Dim posBeg As Integer = InStrRev(CodeList, vbCrLf, posFound) + 1
        ' No CRLF before posFound makes InStrRev return 0, so posBeg would be 1. It is reset to 0
        ' so the first line keeps its first character.
        If posBeg = 1 Then
            posBeg = 0
        End If
        Dim posEnd As Integer = CodeList.IndexOf(vbTab, posBeg)
        ' A line with no tab after it yields everything from the line start to the end of the
        ' list.
        If posEnd = -1 Then
            posEnd = CodeList.Length
        End If
        ' Mid is 1-based, so posBeg + 1 converts the 0-based start. The length posEnd - posBeg
        ' stops just before the tab.
        Return Mid(CodeList, posBeg + 1, posEnd - posBeg)
    End Function

    'Functions to write XML out to the file handler
    Public Sub WriteXMLString(ByRef writer As Xml.XmlTextWriter, ByVal FieldName As String, ByVal Value As String)
        ' An empty value writes no element at all. The length is tested before trimming, so a
        ' value of only spaces still writes an element with empty text.
        If Value.Length > 0 Then
            writer.WriteStartElement(FieldName)
            writer.WriteString(Trim(Value))
            writer.WriteEndElement()
        End If
    End Sub
    Public Sub WriteXMLBoolean(ByRef writer As Xml.XmlTextWriter, ByVal FieldName As String, ByVal Value As String)
        writer.WriteStartElement(FieldName)
        ' Only the exact text "1.00" counts as true; "1", "True" or any other text writes false.
        ' The element is always written.
        If Value = "1.00" Then
            writer.WriteString("true")
        Else
            writer.WriteString("false")
        End If
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Builds a fresh details-view copy of FromList in ToList. Rows drawn in LightGray are left
    ''' out, and a "No." column with row numbers is appended unless noaddcol is True.
    ''' </summary>
    Public Sub CopyTable(FromList As ListView, ByRef ToList As ListView, Optional noaddcol As Boolean = False)

        ' Any failing step is skipped silently, so a partial copy can result.
        On Error Resume Next


        ' Because ToList is ByRef, the caller's variable now refers to this new ListView; the
        ' control it referred to before is not changed.
        ToList = New ListView()
        With ToList
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True

            Dim o As ColumnHeader
            Dim m As ListViewItem

            'copy columns
            For c As Integer = 0 To FromList.Columns.Count - 1
                o = New ColumnHeader()
                o = FromList.Columns.Item(c)
                ' Each header is recreated from its text, width and alignment, so marker text such
                ' as the "> " added by SortColumn is copied too.
                .Columns.Add(o.Text, o.Width, o.TextAlign)
            Next
            If noaddcol = False Then
                .Columns.Add("No.")
            End If
            'copy rows
            For c As Integer = 0 To FromList.Items.Count - 1
                ' LightGray rows are the ones dropped from the copy.
                If FromList.Items.Item(c).ForeColor <> Color.LightGray Then
                    m = New ListViewItem()
                    m.Text = FromList.Items.Item(c).Text
                    For d As Integer = 1 To FromList.Items.Item(c).SubItems.Count - 1
                        m.SubItems.Add(FromList.Items.Item(c).SubItems.Item(d))
                    Next
                    If noaddcol = False Then
                        ' Numbers come from the source index, so dropped rows leave gaps. For
                        ' example, with rows 0, 1 and 2 and row 1 gray, the copied rows are
                        ' numbered 1 and 3.
                        m.SubItems.Add(JStrL(c + 1))
                    End If
                    ToList.Items.Add(m)
                End If
            Next

        End With

    End Sub
    ''' <summary>
    ''' Returns a bordered one-row table holding a checkbox and Name; Name is inserted as given.
    ''' </summary>
    Public Function AddGroupHeader(ByVal Name As String, ByVal Value As String)
        On Error Resume Next
        Dim strHTML As String = ""
        strHTML = "<table width=""100%"" border=""1"">"
        strHTML &= "<tr>"
        strHTML &= "<td><label>"

        strHTML &= "<input type=""checkbox"" name=""CheckboxGroup1"" value=""checkbox"" id=""CheckboxGroup1_0"" />"
        strHTML &= Name & "</label></td>"
        strHTML &= "</tr>"
        strHTML &= "</table>"

        Return strHTML
    End Function
    ''' <summary>
    ''' Emits a bold caption and a 100px-high bordered cell. Only Value passes through AddHtmlText;
    ''' Name is inserted as given.
    ''' </summary>
    Public Function AddMultiLineTextBox(ByVal Name As String, ByVal Value As String)
        On Error Resume Next
        Dim strHTML As String = ""

        strHTML &= "<p  class=""TextBoxFont""><b>" & Name & "</b></p>"

        strHTML &= "<table width=""100%"" height=""100px"" valign=""top"" border=""0"" cellspacing=""5"" cellpadding=""1"">"
        strHTML &= "<tr>"

        strHTML += "<td  style=""border: 1px solid #000;"" class=""TextBoxFont"" valign=""top"">" + AddHtmlText(Value) + "</td>"

        strHTML &= "</tr>"
        strHTML &= "</table>"

        Return strHTML
    End Function
    Public Function AddLabel(ByVal Name As String)
        On Error Resume Next
        Dim strHTML As String = ""

        strHTML &= "<p  class=""TextBoxFont"">" & Name & "</p>"

        Return strHTML
    End Function
    ''' <summary>
    ''' Renders a read-only checkbox, ticked only when Value is exactly "1.00", the same rule
    ''' WriteXMLBoolean uses.
    ''' </summary>
    Public Function AddCheckBox(ByVal Name As String, ByVal Value As String)
        On Error Resume Next
        Dim strHTML As String = ""
        Dim valueHTML As String = ""
        If Value = "1.00" Then
            valueHTML = "disabled=""disabled"" checked=""true"""
        Else
            valueHTML = "disabled=""disabled"""
        End If

        strHTML &= "<table width=""100%""  border=""0"" cellspacing=""0"" cellpadding=""0"">"
        strHTML &= "<tr>"
        strHTML &= "<table width=""100%""  border=""0"" cellspacing=""0"" cellpadding=""0"">"
        strHTML &= "<tr>"
        ' The empty 30% cell matches the 30% label column of AddTextBox, so checkboxes line up
        ' with the text-box values.
        strHTML &= "<td align=""right"" width=""30%""  class=""TextBoxFont"">&nbsp;</td>"
        strHTML &= "<td ><table width=""100%"" border=""0"" cellspacing=""5"" cellpadding=""1"">"
        strHTML &= "<tr>"
        strHTML &= "<td><label class=""TextBoxFont"">"


        ' The checkbox is always disabled, so the report shows the state but cannot change it. The
        ' midcheck class is styled in GenerateSurveyReport2.
        strHTML &= "<input type=""checkbox"" name=""CheckboxGroup1_"" value=""checkbox"" id=""CheckboxGroup1_"" " & valueHTML & " class=""midcheck""/>"
        strHTML &= "<b>" & Name & "</b></label></td>"


        strHTML &= "</tr>"
        strHTML &= "</table></td>"
        strHTML &= "</tr>"
        strHTML &= "</table>"
        strHTML &= "</tr>"
        strHTML &= "</table>"

        Return strHTML
    End Function
    ''' <summary>
    ''' Lays out a right-aligned bold label in a 30% column beside a bordered value cell; both pass
    ''' through AddHtmlText.
    ''' </summary>
    Public Function AddTextBox(ByVal Name As String, ByVal Value As String)
        On Error Resume Next
        Dim strHTML As String = ""

        strHTML &= "<table width=""100%""  border=""0"" cellspacing=""0"" cellpadding=""0"">"
        strHTML += "<td align=""right"" width=""30%""  class=""TextBoxFont""><b>" + AddHtmlText(Name) + "</b></td>"
        strHTML &= "<td ><table width=""100%"" border=""0"" cellspacing=""5"" cellpadding=""1"">"
        strHTML &= "<tr>"

        strHTML += "<td  style=""border: 1px solid #000;"" class=""TextBoxFont"">" + AddHtmlText(Value) + "</td>"

        strHTML &= "</table></td>"

        strHTML &= "</tr>"
        strHTML &= "</table>"
        Return strHTML
    End Function
    ''' <summary>
    ''' Shows every ComboBox entry as a disabled checkbox, three to a row, ticking the entry equal
    ''' to Value.
    ''' </summary>
    Public Function AddDropDown(ByVal Name As String, ByVal List As ComboBox, ByVal Value As String)
        On Error Resume Next
        Dim cnt As Integer = 0
        Dim strHTML As String = ""
        Dim valueHTML As String = ""
        strHTML &= "<p  class=""TextBoxFont""><b>" & Name & "</b></p>"
        strHTML &= "<table width=""100%"" border=""0"">"
        ' Do...Loop While runs at least once, so an empty list still yields one row of three blank
        ' cells.
        Do
            strHTML &= "<tr>"

            For cells As Integer = 1 To 3
                If cnt < List.Items.Count Then
                    If List.Items.Item(cnt) = Value Then
                        valueHTML = "disabled=""disabled"" checked=""true"""
                    Else
                        valueHTML = "disabled=""disabled"""
                    End If

                    ' An empty entry produces no cell at all, so that row ends up with fewer than
                    ' three cells.
                    If Len(List.Items.Item(cnt)) > 0 Then
                        strHTML &= "<td width=""33%""  valign=""top""><label class=""DropDownFont"">"

                        strHTML &= "<input type=""checkbox"" name=""CheckboxGroup1_"" value=""checkbox"" id=""CheckboxGroup1_"" " & valueHTML & "/>"

                        strHTML += List.Items.Item(cnt) + "</label></td>"
                    End If
                Else
                    ' Positions past the last entry are padded with blank cells. For example, four
                    ' entries give one full row and then a row holding entry 3 and two blanks.
                    strHTML &= "<td width=""33%"">&nbsp;</td>"
                End If
                cnt = cnt + 1
            Next
            strHTML &= "</tr>"
        Loop While cnt < List.Items.Count
        strHTML &= "</table>"
        Return strHTML
    End Function

    ''' <summary>
    ''' Toggles the sort on column nCol and shows the direction as a "&gt; " (ascending) or "&lt; "
    ''' (descending) prefix on the header text. The last sorted column is kept in m_SortingColumn
    ''' between calls.
    ''' </summary>
    Public Sub SortColumn(ByRef lvHistory As ListView, ByVal nCol As Integer)
        On Error Resume Next
        Dim order As SortOrder
        Dim colNewColumn As ColumnHeader = lvHistory.Columns(nCol)

        ' The first call ever sorts ascending and has no earlier marker to remove.
        If m_SortingColumn Is Nothing Then
            order = SortOrder.Ascending
        Else
            ' Sorting the same column again flips the direction. For example, "Date" becomes ">
            ' Date", then "< Date", then "> Date" again. Any other column always starts ascending.
            If colNewColumn.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    order = SortOrder.Descending
                Else
                    order = SortOrder.Ascending
                End If
            Else
                order = SortOrder.Ascending
            End If
            ' Strips the two-character marker from the previously sorted header before marking the
            ' new one. That header may belong to a different ListView, because the remembered
            ' column is shared by every list.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If
        m_SortingColumn = colNewColumn

        If order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If
        ' Set Custom column sorter and Sort
        lvHistory.ListViewItemSorter = New clsListviewSorter(nCol, order)
        lvHistory.Sort()
    End Sub

    ''' <summary>
    ''' Builds the resource journal as HTML. It writes the title, period and filter lines, then
    ''' collects stock adjustments and resource rows from each form table into one list. The list is
    ''' sorted by date, copied, totalled and rendered into WB. Errors are skipped silently, so the
    ''' wait message is still cleared at the end.
    ''' </summary>
    Public Function GenerateJournal(ByRef WB As System.Windows.Forms.WebBrowser) As Object
        On Error Resume Next
        Dim Column(3) As CustomForm.ColumnInfo

        ShowWaitMessage("Generating report, please wait...", True, "")

        Dim m As ListViewItem
        Dim historyList As New ListView
        Dim entry As tForm
        Dim formList As List(Of tForm)

        Dim HTMLString As String

        Dim ReportTitle As String = "Resource Journal"

        HTMLString = InitHTMLStylesSmall()
        gExcelReport = HTMLString
        Dim outlet_qry As String = ""
        ' gOutletFilter is added as an extra AND condition. The adjustments query rewrites its
        ' outlet_id to tadjustments.outlet_id because that query joins two tables.
        If Len(gOutletFilter) > 0 Then
            outlet_qry = " AND " & gOutletFilter
        End If

        Dim BLY As Short = 0

        Dim historyFromList As New ListView
        Dim historyToList As New ListView

        Call AddTitle(HTMLString, 22, ReportTitle, 0)
        Call AddLine(HTMLString, BLY)

        ' Time is removed only from the end date. A start date at midnight with an end date later
        ' the same day therefore prints a single "Report Date" instead of a period.
        If gReportStartDate <> RemoveTime(gReportEndDate) Then
            Call AddTitle(HTMLString, 12, "Reporting Period", 1)
            Call AddTitle(HTMLString, 12, DateFormat(gReportStartDate) + "   to   " + DateFormat(gReportEndDate), 0)
        Else
            Call AddTitle(HTMLString, 12, "Report Date:  " + DateFormat(gReportStartDate), 0)
        End If

        If Len(gOutletFilterName) > 0 Then
            Call AddLine(HTMLString, BLY)
            Call AddText(HTMLString, BLY, 12, "Records selected from office: " & gOutletFilterName, 0, False)
            Call AddLine(HTMLString, BLY)
        End If

        If Len(gFilterDescription) > 0 Then
            Call AddLine(HTMLString, BLY)
            Call AddText(HTMLString, BLY, 12, "This report has been filtered by the following criteria;", 1, False)
            Call AddLine(HTMLString, BLY)
            Call AddText(HTMLString, BLY, 12, gFilterDescription, 0, False)
        End If

        m = New ListViewItem()

        formList = New List(Of tForm)()

        ' Twelve columns are set up; the totals step uses 7 (Qty In), 8 (Qty Out), 9 (Debit), 10
        ' (Credit) and 11 (No.).
        With historyList

            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .Columns.Add("Date", 100)
            .Columns.Add("Resource", 100)
            .Columns.Add("User", 60)
            .Columns.Add("Client ID", 50)
            .Columns.Add("Service", 120)
            .Columns.Add("Case ID", 60)
            .Columns.Add("#Number", 90)
            .Columns.Add("Qty In", 30, HorizontalAlignment.Right)
            .Columns.Add("Qty Out", 30, HorizontalAlignment.Right)
            .Columns.Add("Debit", 50, HorizontalAlignment.Right)
            .Columns.Add("Credit", 50, HorizontalAlignment.Right)
            .Columns.Add("No.", 30)

        End With


        ' gFilterSQL holds the placeholder "ReplaceField", which is replaced with the column that
        ' names the resource: "resource" for adjustments, or each form's own resource column
        ' below.
        Dim resource_filter As String = gFilterSQL
        If Len(resource_filter) > 0 Then
            resource_filter = Replace(resource_filter, "ReplaceField", "resource")
        Else
            resource_filter = ""
        End If

        'qry adjusments
        SelQuery("SELECT tadjustments.id,tadjustments.date,tadjustments.emp_id,tadjustments.outlet_id,tadjustments.resource,tadjustments.description,tadjustments.invnumber,tadjustments.qtyin,tadjustments.qtyout,tadjustments.credit,tadjustments.debit FROM tadjustments,tresources WHERE tresources.resourcename=tadjustments.resource AND tadjustments.date>='" & gReportStartDate & "' AND tadjustments.date<='" & gReportEndDate & "'" & Replace(outlet_qry, "outlet_id", "tadjustments.outlet_id") & " " & resource_filter, 0, 0, True)
        ' Adjustment rows fill the Client ID column with the literal "Adjustment", Service with
        ' the description and Case ID with the adjustment id.
        Do While slsGetRow(0)
            m = New ListViewItem()
            m.Text = DateTimeConvert(InputGet("date", 0, False, 0))
            m.SubItems.Add(InputGet("resource", 1, False, 0))
            m.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id", 0, False, 0))))
            m.SubItems.Add("Adjustment")
            m.SubItems.Add(InputGet("description", 1, False, 0))
            m.SubItems.Add(InputGet("id", 0, False, 0))
            m.SubItems.Add(InputGet("invnumber", 1, False, 0))
            m.SubItems.Add(JStrL(Val(InputGet("qtyin", 0, False, 0))))
            m.SubItems.Add(JStrL(Val(InputGet("qtyout", 0, False, 0))))
            m.SubItems.Add(InputGet("debit", 0, False, 0))
            m.SubItems.Add(InputGet("credit", 0, False, 0))
            m.SubItems.Add("0")
            historyList.Items.Add(m)
        Loop

        ' Form definitions are read into formList and this select is closed before any form table
        ' is queried. Each later SelQuery then reuses slot 0 without disturbing this result set.
        SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'", 0, 0, True)
        Dim cnt As Integer = 0
        Do While slsGetRow(0)
            entry = Nothing
            ' These fields hold column names in the form's own table; the loop below passes them
            ' to InputGet to read each value.
            entry.inqty = InputGet("inqty", 0, False, 0)
            entry.outqty = InputGet("outqty", 0, False, 0)
            entry.debit = InputGet("debit", 0, False, 0)
            entry.credit = InputGet("credit", 0, False, 0)
            entry.invoice = InputGet("invnumber", 0, False, 0)
            entry.resource = InputGet("resource", 0, False, 0)
            entry.idcode = InputGet("idcode", 2, False, 0)
            entry.formname = InputGet("formname", 2, False, 0)
            formList.Add(entry)
            cnt = cnt + 1
        Loop
        InputCloseSelect(0)
        Dim resource As String
        For c As Integer = 0 To cnt - 1
            ' Forms without a table name in idcode contribute no rows.
            If Len(formList.Item(c).idcode) > 0 Then

                resource_filter = gFilterSQL
                If Len(resource_filter) > 0 Then
                    ' A form with no resource column drops the resource filter entirely for its
                    ' table.
                    If Len(formList.Item(c).resource) > 0 Then
                        resource_filter = Replace(resource_filter, "ReplaceField", formList.Item(c).resource)
                    Else
                        resource_filter = ""
                    End If
                End If

                SelQuery("SELECT * FROM " & formList.Item(c).idcode & " WHERE date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'" & outlet_qry & resource_filter, 0, 0, True)
                Do While slsGetRow(0)
                    m = New ListViewItem()
                    m.Text = DateTimeConvert(InputGet("date", 0, False, 0))
                    resource = ""
                    If Len(formList.Item(c).resource) > 0 Then
                        resource = InputGet(formList.Item(c).resource, 1, False, 0)
                    End If
                    ' Rows with an empty resource value are skipped, so a form without a mapped
                    ' resource column adds nothing to the journal.
                    If Len(resource) > 0 Then
                        m.SubItems.Add(resource)
                        m.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id", 0, False, 0))))
                        m.SubItems.Add(InputGet("client_id", 0, False, 0))
                        m.SubItems.Add(formList.Item(c).formname)
                        ' The Case ID column takes the row's group_id.
                        m.SubItems.Add(InputGet("group_id", 0, False, 0))
                        resource = ""
                        If Len(formList.Item(c).invoice) > 0 Then
                            resource = InputGet(formList.Item(c).invoice, 0, False, 0)
                        End If
                        m.SubItems.Add(resource)
                        resource = ""
                        ' An unmapped quantity column leaves the text empty, and Val("") gives 0,
                        ' so the cell shows zero.
                        If Len(formList.Item(c).inqty) > 0 Then
                            resource = InputGet(formList.Item(c).inqty, 0, False, 0)
                        End If
                        m.SubItems.Add(JStrL(Val(resource)))
                        resource = ""
                        If Len(formList.Item(c).outqty) > 0 Then
                            resource = InputGet(formList.Item(c).outqty, 0, False, 0)
                        End If
                        m.SubItems.Add(JStrL(Val(resource)))
                        resource = ""
                        If Len(formList.Item(c).debit) > 0 Then
                            resource = InputGet(formList.Item(c).debit, 0, False, 0)
                        End If
                        ' Debit and credit are parsed with strCurrencyToDecimal and reformatted
                        ' with JStrC, so both sources end up in the same money format.
                        m.SubItems.Add(JStrC(strCurrencyToDecimal(resource)))
                        resource = ""
                        If Len(formList.Item(c).credit) > 0 Then
                            resource = InputGet(formList.Item(c).credit, 0, False, 0)
                        End If
                        m.SubItems.Add(JStrC(strCurrencyToDecimal(resource)))
                        ' "0" fills the No. column until the numbering loop writes the row number.
                        m.SubItems.Add("0")
                        historyList.Items.Add(m)
                    End If
                Loop
            End If
        Next
        ' Reading Handle makes this never-shown ListView create its window before it is sorted.
        Dim historyHandle As IntPtr = historyList.Handle
        ' historyList is new, so its Date column never equals the remembered column and the sort
        ' is ascending. The header becomes "> Date", which CopyTable carries into the printed
        ' table.
        SortColumn(historyList, 0)

        Dim historyFinalList As New ListView

        Call AddTitle(HTMLString, 16, "History", 0)

        'finally get rid of blanks
        CopyTable(historyList, historyFinalList, True)

        Dim tqin As Double = 0
        Dim tqout As Double = 0
        Dim tdebit As Double = 0
        Dim tcredit As Double = 0
        ' Numbers rows 1 upward in sorted order and adds up columns 7 to 10 with CDbl.
        For c As Integer = 0 To historyFinalList.Items.Count - 1
            historyList.Items.Item(c).SubItems.Item(11).Text = JStrL(c + 1)
            tqin = tqin + CDbl(historyList.Items.Item(c).SubItems.Item(7).Text)
            tqout = tqout + CDbl(historyList.Items.Item(c).SubItems.Item(8).Text)
            tdebit = tdebit + CDbl(historyList.Items.Item(c).SubItems.Item(9).Text)
            tcredit = tcredit + CDbl(historyList.Items.Item(c).SubItems.Item(10).Text)
        Next

        m.Text = ""
        ' The totals row has blank text and six blanks, putting the four sums under Qty In, Qty
        ' Out, Debit and Credit, with the No. cell left blank.
        m = New ListViewItem()
        historyFinalList.Items.Add(m)
        m.SubItems.Add("")
        m.SubItems.Add("")
        m.SubItems.Add("")
        m.SubItems.Add("")
        m.SubItems.Add("")
        m.SubItems.Add("")
        m.SubItems.Add(JStrL(tqin))
        m.SubItems.Add(JStrL(tqout))
        m.SubItems.Add(JStrC(tdebit))
        m.SubItems.Add(JStrC(tcredit))
        m.SubItems.Add("")

        Call BuildTable(historyFinalList, HTMLString, False)
        ' Quantity is stock in minus stock out, and Balance is credit minus debit. For example, in
        ' 10 and out 4 print 6; credit 50 and debit 20 print 30.
        Call AddText(HTMLString, 0, 12, "Quantity: " + JStrL(tqin - tqout), 1, False)
        Call AddText(HTMLString, 0, 12, "Balance: " & JStrC(tcredit - tdebit), 1, False)

        WB.DocumentText = HTMLString

        Call ShowWaitMessage("", False, "")

        ' The title is returned for the caller to use.
        Return ReportTitle
    End Function
    ''' <summary>
    ''' Renders the open custom form as a two-column HTML page, left-side fields in one cell and
    ''' right-side fields in the other. It defines the TextBoxFont, DropDownFont and midcheck styles
    ''' that the Add* helpers rely on.
    ''' </summary>
    Public Function GenerateSurveyReport2(ByRef WB As System.Windows.Forms.WebBrowser) As Object

        On Error Resume Next

        ShowWaitMessage("Generating report, please wait...", True, "")

        Dim strHTML As String
        Dim FormTitle As String = frmCustomForm.Text

        strHTML = ""
        strHTML &= "<style type=""text/css"">"
        strHTML &= "body {"
        strHTML &= "font-family: Arial, Helvetica, sans-serif;"
        strHTML &= "font-size: 10px;"
        strHTML &= "margin-left: 10px;"
        strHTML &= "margin-top: 10px;"
        strHTML &= "margin-right: 10px;"
        strHTML &= "margin-bottom: 10px;"
        strHTML &= "}"
        strHTML &= ".DropDownFont {"
        strHTML &= "font-size: 10px;"
        strHTML &= "}"
        strHTML &= ".StartGroupFont {"
        strHTML &= "font-size: 16px;"
        strHTML &= "}"
        strHTML &= ".TextBoxFont {"
        strHTML &= "font-size: 12px;"
        strHTML &= "}"
        strHTML &= "input.bigcheck {"
        strHTML &= "height: 25px;"
        strHTML &= "width: 25px;"
        strHTML &= "}"

        strHTML &= "input.midcheck {"
        strHTML &= "height: 20px;"
        strHTML &= "width: 20px;"
        strHTML &= "font-size: 26px;"
        strHTML &= "}"

        strHTML &= "</style>"

        strHTML &= "<head>"
        strHTML &= " <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""/>"
        strHTML &= "</head>"

        strHTML &= "<body>"


        Call AddTitle(strHTML, 22, frmCustomForm.Text, 0)

        strHTML += "<table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""2"" valign=""top"">"
        strHTML += "<tr>"

        'The first one will get the left side.

        strHTML += "<td width=""50%"" valign=""top"">"
        strHTML += frmCustomForm.CustomContainer1.CustomForm1.GetHTMLFields(False, True)
        strHTML += "</td>"

        'the second one will get the right side.

        strHTML += "<td width=""50%"" valign=""top"">"
        strHTML += frmCustomForm.CustomContainer1.CustomForm1.GetHTMLFields(True, True)
        strHTML += "&nbsp;</td>"
        strHTML += "</tr>"
        strHTML += "</table>"

        strHTML += "</body>"
        strHTML += "</html>"

        ' Here gExcelReport receives the complete page, the same text shown in WB.
        gExcelReport = strHTML
        WB.DocumentText = strHTML

        Call ShowWaitMessage("", False, "")

        ' The form's caption, read before rendering, is returned as the report title.
        Return FormTitle
    End Function

End Module

' Builds HTML reports from client and service records and shows them in a WebBrowser control. The
' same HTML string also goes into gExcelReport. Each report runs a SQL query and loads the rows
' into an in-memory ListView through FillListView, using a ColumnInfo array that gives each
' column's name and encryption flag. It then adds total rows and passes the ListView to BuildTable
' beneath the titles. The report window comes from the module-level globals gReportStartDate,
' gReportEndDate and the filter globals, so callers must set these first. The report-node helpers
' at the end keep named nodes in a List(Of ReportNode) and route counted values to them by name.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports NetSpell.SpellChecker
Imports System.Windows.Forms

Partial Module mdlAutoReport

#Region "DSS Reports"


 
    ''' <summary>
    ''' Returns the report title. The ORDER BY on client_id matters here, because the loop detects a
    ''' client change by comparing each row's id with the previous one.
    ''' </summary>
    Public Function GenerateDSSClientTimeFeesCharged(ByRef WB As System.Windows.Forms.WebBrowser)
        On Error Resume Next

        Dim LineWidth As Int16 = 0
        Dim Title = "Client - Time/Fees Charged [DSS]"

        Dim HTMLTOP As String
        Dim sqlText As String

        HTMLTOP = InitHTMLStyles()
        gExcelReport = HTMLTOP

        ' The date range is quoted with single quotes doubled, and tdate is only the leading part
        ' of the stored date, which DateTime.Parse reads later.
        sqlText = "SELECT client_id,f_c4f58ac347409,f_c4f58b67f8629,substr(cid_10370a6531f260.date,0,11) as tdate,dss_outlet_activity, dss_service,f_10374a57a225bf,f_103748c35385f9 FROM cid_10370a6531f260,tclientdetails WHERE tclientdetails.id=client_id AND cid_10370a6531f260.date>='" & Replace(gReportStartDate, "'", "''") & "' AND cid_10370a6531f260.date<='" & Replace(gReportEndDate, "'", "''") & "' ORDER BY client_id,tdate,dss_outlet_activity, dss_service"

        Dim lv As New ListView

        Dim clIDX As Integer = -1
        Dim stAmount As Double
        Dim ctAmount As Double
        Dim feeAmount As Double
        Dim cfeeAmount As Double
        Dim tmpDate As Date
        Dim duration As Double
        Dim fee As Double


        ' The eight entries must follow the order of the SELECT list, because later code reads
        ' values by position, such as SubItems(6) for length and SubItems(7) for fees.
        Dim ci(8 - 1) As CustomForm.ColumnInfo
        ci(0).IDCode = "client_id" : ci(0).Encrypted = 0 : ci(0).Name = "Client ID"
        ci(1).IDCode = "f_c4f58ac347409" : ci(1).Encrypted = 1 : ci(1).Name = "First Name"
        ci(2).IDCode = "f_c4f58b67f8629" : ci(2).Encrypted = 1 : ci(2).Name = "Last Name"
        ci(3).IDCode = "tdate" : ci(3).Encrypted = 0 : ci(3).Name = "Date"
        ci(4).IDCode = "dss_outlet_activity" : ci(4).Encrypted = 0 : ci(4).Name = "Activity"
        ci(5).IDCode = "dss_service" : ci(5).Encrypted = 0 : ci(5).Name = "Service"
        ci(6).IDCode = "f_10374a57a225bf" : ci(6).Encrypted = 0 : ci(6).Name = "Session Length (Hours)"
        ci(7).IDCode = "f_103748c35385f9" : ci(7).Encrypted = 0 : ci(7).Name = "Fees Charged"
        FillListView(sqlText, lv, ci)

        Dim i As Integer = 0
        Do While i < lv.Items.Count
            ' clIDX starts at -1, so the first row never triggers a subtotal. For clients 5, 5, 7,
            ' a subtotal row is inserted at index 2. The i += 1 then moves back onto the first row
            ' of client 7.
            If Val(lv.Items(i).Text) <> clIDX And clIDX <> -1 Then

                ' The subtotal row puts "Total" under the Service column, then the hours under
                ' column 6 and the fees under column 7.
                lv.Items.Insert(i, " ")
                lv.Items(i).SubItems.Add(" ")
                lv.Items(i).SubItems.Add(" ")
                lv.Items(i).SubItems.Add(" ")
                lv.Items(i).SubItems.Add(" ")
                lv.Items(i).SubItems.Add("Total")
                lv.Items(i).SubItems.Add(stAmount.ToString("n2"))
                lv.Items(i).SubItems.Add(feeAmount.ToString("n2"))
                lv.Items(i).SubItems.Add(" ")


                ' Only the per-client sums are reset. ctAmount and cfeeAmount keep growing across
                ' all clients.
                stAmount = 0.0
                feeAmount = 0.0
                i += 1
            End If

            clIDX = Val(lv.Items(i).Text)
            tmpDate = DateTime.Parse(lv.Items(i).SubItems(3).Text)
            lv.Items(i).SubItems(3).Text = tmpDate.ToString("ddd dd/MM/yyyy")
            ' Passes the numeric codes from columns 4 and 5 along with those cells' text.
            LookUpOutletActivityService(Val(lv.Items(i).SubItems(4).Text), Val(lv.Items(i).SubItems(5).Text), lv.Items(i).SubItems(4).Text, lv.Items(i).SubItems(5).Text)
            ' Stored minutes become hours. For example, 90 becomes 1.50.
            duration = (Val(lv.Items(i).SubItems(6).Text)) / 60
            fee = (Val(lv.Items(i).SubItems(7).Text))
            lv.Items(i).SubItems(6).Text = duration.ToString("n2")
            lv.Items(i).SubItems(7).Text = fee.ToString("n2")
            ' The totals are built from the values after rounding to two decimals, so the sums
            ' match the figures shown.
            duration = Val(lv.Items(i).SubItems(6).Text)
            fee = Val(lv.Items(i).SubItems(7).Text)
            stAmount += duration
            ctAmount += duration
            feeAmount += fee
            cfeeAmount += fee
            i += 1
        Loop
         

        ' The loop only writes a subtotal when the next client starts, so the last client's
        ' subtotal is added here.
        lv.Items.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add("Total")
        lv.Items(lv.Items.Count - 1).SubItems.Add(stAmount.ToString("n2"))
        lv.Items(lv.Items.Count - 1).SubItems.Add(feeAmount.ToString("n2"))
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")


        ' This row, labelled "Client Total", carries ctAmount and cfeeAmount. These cover every
        ' client in the range because they are never reset.
        lv.Items.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")
        lv.Items(lv.Items.Count - 1).SubItems.Add("Client Total")
        lv.Items(lv.Items.Count - 1).SubItems.Add(ctAmount.ToString("n2"))
        lv.Items(lv.Items.Count - 1).SubItems.Add(cfeeAmount.ToString("n2"))
        lv.Items(lv.Items.Count - 1).SubItems.Add(" ")

        RemoveCol(4, lv)

        AddTitle(HTMLTOP, 10, Title, 0)
        AddLine(HTMLTOP, LineWidth)

        ' A range heading is shown unless the start equals the end date with its time removed. In
        ' that case a single report date is shown, and only if a start date is set.
        If gReportStartDate <> RemoveTime(gReportEndDate) Then
            AddTitle(HTMLTOP, 12, "Reporting Period", 1)
            AddTitle(HTMLTOP, 12, DateFormat(gReportStartDate) + "   to   " + DateFormat(gReportEndDate), 0)
        ElseIf Len(gReportStartDate) > 0 Then
            AddTitle(HTMLTOP, 12, "Report Date:  " + DateFormat(gReportStartDate), 0)
        End If


        BuildTable(lv, HTMLTOP, False)
        AddLine(HTMLTOP, LineWidth)

        WB.DocumentText = HTMLTOP

        Return Title

    End Function

#End Region

#Region "Reports"

    ''' <summary>
    ''' Service selects the layout: 0 lists client detail fields, 1 lists service records, and 2
    ''' builds a run sheet. The function returns the report title.
    ''' </summary>
    Public Function GenerateClientServiceData(ByRef WB As System.Windows.Forms.WebBrowser, serviceIDCode As String, AllFields As Boolean, Service As Integer, Optional ExtraSQL As String = "") As Object
        On Error Resume Next
        'service 0=client, 1=service, 2=run sheet

        Dim RPTTitle As String = ""
        Dim HTMLTOP As String = InitHTMLStyles()
        Dim filteredextended As String
        gExcelReport = HTMLTOP
        If Len(ExtraSQL) > 0 Then
            ' The caller passes a condition that starts with a column name, and it is qualified
            ' with the service table here.
            ExtraSQL = " AND " & serviceIDCode & "." & ExtraSQL

        End If

        Dim isFiltered As Boolean = False
        ' Filter terms are trimmed and upper-cased so they can be matched against upper-cased
        ' values. An empty gStreetFilter leaves isFiltered False.
        Dim filter() As String = gStreetFilter.Split(",")

        If gStreetFilter.Length > 0 Then
            For i As Integer = 0 To UBound(filter)
                filter(i) = UCase(Trim(filter(i)))
            Next
            isFiltered = True
        End If

        Dim HideCols As String = ""
        Dim LineWidth As Int16 = 0
        Dim srv As String = serviceIDCode
        Dim sqlJoin As String
        Dim sqlDateRange As String

        ' With related counts on, clients are linked through tlink_client group membership, or
        ' directly when shared_id is '0'. Otherwise only the direct client_id link is used.
        sqlJoin = "((tlink_client.group_id=" & srv & ".shared_id AND tlink_client.client_id=tclientdetails.id) OR (" & srv & ".shared_id='0' AND tclientdetails.id=" & srv & ".client_id))"
        If gIncludeRelatedCount = False Then
            sqlJoin = "  (tclientdetails.id=" & srv & ".client_id)"
        End If

        sqlDateRange = " AND (" & srv & ".date>='" & Replace(gReportStartDate, "'", "''") & "' AND " & srv & ".date<='" & Replace(gReportEndDate, "'", "''") & "')"
        ' The date condition is dropped completely if either bound is empty.
        If Len(gReportStartDate) = 0 Or Len(gReportEndDate) = 0 Then
            sqlDateRange = ""
        End If

        Dim ServiceJoin As String = ""
        Dim ServiceSelect As String = ""
        Dim ServiceGroupSelect As String = ""
        Dim ServiceGroup As String = ""
        Dim ServiceCols As Integer = 0

        ' ServiceSelect sets the fixed leading columns. ServiceCols moves the first form-field
        ' column: -3 when only date and user are selected, and 1 when client id, case id and both
        ' names are added.
        If Service = 2 Then
            ServiceSelect = srv & ".group_id "
            ServiceGroup = " GROUP BY " & srv & ".id "
        ElseIf Service = 0 Then
            ServiceSelect = "tclientdetails.date, tclientdetails.emp_id, tclientdetails.id"
            ServiceGroup = " GROUP BY tclientdetails.id "
        Else
            If Len(ExtraSQL) > 0 Then
                ServiceSelect = srv & ".date, " & srv & ".emp_id "
                ServiceGroup = " GROUP BY " & srv & ".id "
                ServiceCols = -3
            Else
                ServiceSelect = srv & ".date, " & srv & ".emp_id, tclientdetails.id," & srv & ".group_id,tclientdetails.f_c4f58ac347409,tclientdetails.f_c4f58b67f8629 "
                ServiceCols = 1
                ServiceGroup = " GROUP BY " & srv & ".id "
            End If
            ' This string is appended after orderBy, so group_id becomes an extra sort key, not a
            ' selected column.
            ServiceGroupSelect = "," & srv & ".group_id "

        End If

        Dim f As Boolean
        Dim tform As New CustomForm
        Dim ci(4 - 1) As CustomForm.ColumnInfo

        Dim formRowsOffset As Integer = 0
        ' A run sheet makes two passes. Pass 0 takes client-form fields and pass 1 takes
        ' service-form fields. Other layouts make one pass.
        If Service = 2 Then formRowsOffset = 1

        Dim SumOffset As Integer = 0

        Dim GroupsEnabled As Boolean = False

        ' Group mode comes from the form's group_clients flag, but the four idcodes below always
        ' turn it off.
        f = SelQuery("SELECT group_clients FROM tform WHERE idcode='" + InputEncrypt(srv, 2, False) + "'", 0, 0, True)
        If slsGetRow(0) = True Then

            GroupsEnabled = InputGet("group_clients", 2, False, 0)

        End If

        If serviceIDCode = "cid_c4f8151a57020" Then GroupsEnabled = False
        If serviceIDCode = "cid_10370a6531f260" Then GroupsEnabled = False
        If serviceIDCode = "cid_c55b06c5c83e6" Then GroupsEnabled = False
        If serviceIDCode = "cid_fef0c13e05568" Then GroupsEnabled = False

        For formrows As Integer = 0 To formRowsOffset

            tform = New CustomForm
            tform.InitTempForm()

            Dim RunSheetRows As Integer = 0

            ' For a run sheet, the service form gives the size of its field list (RunSheetRows)
            ' and the glbClientFields string. That string chooses which client fields pass 0
            ' includes.
            If Service = 2 And formrows = 0 Then
                f = SelQuery("SELECT data FROM tform WHERE idcode='" + InputEncrypt(srv, 2, False) + "'", 0, 0, True)
                Dim tform3 As New CustomForm
                tform3.InitTempForm()
                If slsGetRow(0) = True Then
                    tform3.LoadData(InputGet("data", 2, True, 0))
                    RunSheetRows = tform3.LoadFieldKey(-1, 21230, "glbField_Count", -1)
                    HideCols = tform3.LoadFieldKey(-1, 13531, "glbClientFields", -1)
                End If
                InputCloseSelect(0)
            End If

            ' Service data and run-sheet pass 1 read the service form. Client data and pass 0 read
            ' the tclientdetails form.
            If Service = 1 Or formrows = 1 Then
                f = SelQuery("SELECT data FROM tform WHERE idcode='" + InputEncrypt(srv, 2, False) + "'", 0, 0, True)
            Else
                f = SelQuery("SELECT data FROM tform WHERE idcode='" + InputEncrypt("tclientdetails", 2, False) + "'", 0, 0, True)
            End If

            Dim tempFI As Integer = 0

            If slsGetRow(0) = True Then
                tform.LoadData(InputGet("data", 2, True, 0))
                Dim count As Long = tform.LoadFieldKey(-1, 21230, "glbField_Count", -1)

                If Service = 2 Then tempFI = 2

                Dim ServiceFields As Integer = 0
                If Service = 1 Then ServiceFields = 2

                If formrows = 0 Then
                    ' The array is sized only on pass 0, with room for the fixed columns and both
                    ' passes' fields. Pass 1 then appends into it.
                    ReDim ci(count + 3 + RunSheetRows + ServiceFields)
                    If Service = 2 Then
                        ci(0).Name = "Case ID"
                        ci(0).Encrypted = 0
                        tempFI = 2
                    Else
                        ci(0).Name = "Date" : ci(0).Encrypted = 0 : ci(0).IsDate = 1
                        ci(1).Name = "User" : ci(1).Encrypted = 0
                        ci(2).Name = "Client ID" : ci(2).Encrypted = 0
                        If Service = 1 Then
                            ci(3).Name = "Case ID" : ci(3).Encrypted = 0
                            ci(4).Name = "First Name" : ci(4).Encrypted = 1 : ci(4).IDCode = "f_c4f58ac347409"
                            ci(5).Name = "Last Name" : ci(5).Encrypted = 1 : ci(5).IDCode = "f_c4f58b67f8629"
                            SumOffset = 2
                        End If
                    End If
                End If
                For i As Long = 0 To count - 1
                    ' A field is included if it is not deleted and one of these holds: for layouts
                    ' 0 and 1, AllFields is set or the field is marked Summary; for run-sheet pass
                    ' 0, its FieldName occurs in HideCols; for pass 1, it is marked Summary.
                    If (((AllFields Or (AllFields = False And tform.LoadFieldKey(i, 16804, "Summary", -1) = True)) And Service <= 1) Or (Service = 2 And ((formrows = 0 And HideCols.IndexOf(tform.LoadFieldKey(i, 65172, "FieldName", -1)) >= 0) Or (formrows = 1 And tform.LoadFieldKey(i, 16804, "Summary", -1) = True)))) And tform.LoadFieldKey(i, 29405, "FieldDelete", -1) = "0" Then
                        Dim tt As String = tform.LoadFieldKey(i, 4725, "FieldType", -1)
                        ' Label and End Group entries get no column and no SELECT term.
                        If tt <> "Label" And tt <> "End Group" Then
                            ' The first field lands at SumOffset + 3 + ServiceCols - tempFI. That
                            ' is 3 for client data, after Date, User and Client ID. It is 6 for
                            ' service data with the full select, 2 when ExtraSQL is set, and 1 for
                            ' a run sheet after Case ID.
                            ci(SumOffset + 3 + ServiceCols - tempFI).Name = tform.LoadFieldKey(i, 23645, "LabelName", -1)
                            ci(SumOffset + 3 + ServiceCols - tempFI).Format = tform.LoadFieldKey(i, 60411, "Format", -1)
                            If Service = 1 Or formrows = 1 Then
                                ServiceJoin = ServiceJoin + ("," & srv & "." + tform.LoadFieldKey(i, 65172, "FieldName", -1) + " ")
                            Else
                                ServiceJoin = ServiceJoin + (",tclientdetails." + tform.LoadFieldKey(i, 65172, "FieldName", -1) + " ")
                            End If
                            ci(SumOffset + 3 + ServiceCols - tempFI).Encrypted = tform.IsEncrypted(i)
                            ci(SumOffset + 3 + ServiceCols - tempFI).FType = tform.LoadFieldKey(i, 4580, "FType", -1)
                            SumOffset += 1
                        End If
                    End If
                Next


            End If

        Next

        ' tform is the form from the last pass. Its last-name field is used for ordering only in
        ' client data, where that form is tclientdetails.
        Dim orderKey As String = tform.FindLastNameField

        Dim orderBy As String
        If Len(orderKey) > 0 And Service = 0 Then
            orderBy = " ORDER BY " + orderKey
        ElseIf Service = 0 Then
            orderBy = " ORDER BY tclientdetails.id"
        ElseIf Service = 1 Then
            orderBy = " ORDER BY " & srv & ".date"
        ElseIf Service = 2 Then
            If isFiltered = False Then

                orderBy = " ORDER BY  " & srv & ".f_11c4e730ee5d2b," & srv & ".f_11c4e535cd6d79, tclientdetails.f_c4f590e37f1e9, tclientdetails.f_c4f58fb876629"
            Else

                orderBy = " ORDER BY  " & srv & ".f_11c4e730ee5d2b," & srv & ".f_11c4e535cd6d79,  tclientdetails.bool_op"

                ' When filtered, each client row gets a bool_op value: the index of the first
                ' filter term found in its upper-cased Item1 value, or 9999999 if none matches.
                ' For terms "AB, CD" and a value "xcdx", the result is 1. Clients then sort by
                ' term order, and unmatched clients come last.
                Dim lvF As New List(Of ListItemQ)
                Dim li4 As ListItemQ

                f = SelQuery("SELECT f_c4f58fb876629,id FROM tclientdetails", 0, 0, True)
                Do While slsGetRow(0)
                    li4 = New ListItemQ
                    li4.Item1 = InputGet("f_c4f58fb876629", 1, False, 0)
                    li4.ID = InputGet("id", 0, False, 0)
                    lvF.Add(li4)
                Loop

                For Each lvX As ListItemQ In lvF

                    InputClear("tclientdetails")

                    Dim matched As Boolean = False

                    For i As Integer = 0 To UBound(filter)

                        ' Empty terms, such as those left by a trailing comma, are skipped so they
                        ' don't match every value.
                        If filter(i) <> "" AndAlso UCase(lvX.Item1).IndexOf(filter(i)) >= 0 Then
                            InputAdd(JStrL(i), "bool_op", 0, False)
                            matched = True
                            Exit For
                        End If


                    Next

                    If matched = False Then InputAdd("9999999", "bool_op", 0, False)

                    InputUpdate(lvX.ID, False, 0)
                Next

            End If
        Else
            orderBy = " ORDER BY tclientdetails.date"
        End If

        Dim SQLOutletFilter As String = ""

        If Len(gOutletFilter) > 0 Then SQLOutletFilter = " AND " & srv & "." & gOutletFilter

        filteredextended = "SELECT " & ServiceSelect & ServiceJoin & " FROM tclientdetails ," & srv & ",tlink_client WHERE " & sqlJoin & sqlDateRange & SQLOutletFilter & gFilterSQL & ExtraSQL & ServiceGroup & orderBy & ServiceGroupSelect

        If GroupsEnabled Then
            ' In group mode, a client row joins to each tgservice record whose group_clients text
            ' contains "[id]". This gives one output row per client per matching group record.
            filteredextended = "SELECT " & ServiceSelect & ServiceJoin & " FROM " & srv & ",tgservice,tclientdetails WHERE tgservice.group_clients LIKE ('%['||tclientdetails.id||']%') AND  tgservice.id=" & srv & ".group_id " & sqlDateRange & SQLOutletFilter & gFilterSQL & ExtraSQL & ServiceGroup & orderBy & ServiceGroupSelect

        End If

        Dim lv As New ListView


        FillListView(filteredextended, lv, ci)


        ' This is a footer row. Columns 0 and any column not tagged Decimal or Total stay blank.
        ' Tagged columns get the sum of every data row, converted through strCurrencyToDecimal.
        Dim tli As New ListViewItem

        For i As Integer = 0 To lv.Columns.Count - 1
            If i = 0 Then
                tli.Text = ""
            Else
                Dim tAmount As Double = 0

                If lv.Columns(i).Tag = "Decimal" Or lv.Columns(i).Tag = "Total" Then
                    For j As Integer = 0 To lv.Items.Count - 1
                        tAmount += strCurrencyToDecimal(lv.Items(j).SubItems(i).Text)
                    Next
                    ' ci(i) is indexed by the ListView column, so Debit and Credit columns are
                    ' formatted through JStrC and all others through JStrD.
                    If ci(i).FType = "Debit" Or ci(i).FType = "Credit" Then
                        tli.SubItems.Add(JStrC(tAmount))
                    Else
                        tli.SubItems.Add(JStrD(tAmount))
                    End If

                Else
                    tli.SubItems.Add("")
                End If

            End If
        Next

        lv.Items.Add(tli)

        AddTitle(HTMLTOP, 22, GetFormNameFromIDCode(serviceIDCode), 0)
        If Service = 2 Then
            RPTTitle = "Run Sheet"
            AddTitle(HTMLTOP, 10, "Run Sheet", 0)
        ElseIf Service = 1 Then
            RPTTitle = "Service Data"
            AddTitle(HTMLTOP, 10, "Service Data", 0)
        Else
            RPTTitle = "Client Data"
            AddTitle(HTMLTOP, 10, "Client Data", 0)
        End If
        AddLine(HTMLTOP, LineWidth)

        If gReportStartDate <> RemoveTime(gReportEndDate) Then
            AddTitle(HTMLTOP, 12, "Reporting Period", 1)
            AddTitle(HTMLTOP, 12, DateFormat(gReportStartDate) + "   to   " + DateFormat(gReportEndDate), 0)
        ElseIf Len(gReportStartDate) > 0 Then
            AddTitle(HTMLTOP, 12, "Report Date:  " + DateFormat(gReportStartDate), 0)
        End If

        If Len(gOutletFilterName) > 0 Then
            AddLine(HTMLTOP, LineWidth)
            AddText(HTMLTOP, LineWidth, 12, "Records selected from Office: " & gOutletFilterName, 0, False)
            AddLine(HTMLTOP, LineWidth)
        End If

        If Len(gFilterDescription) > 0 Then
            AddLine(HTMLTOP, LineWidth)
            AddText(HTMLTOP, LineWidth, 12, "This report has been filtered by the following criteria;", 1, False)
            AddLine(HTMLTOP, LineWidth)
            AddText(HTMLTOP, LineWidth, 12, gFilterDescription, 0, False)
        End If

        If Service = 1 Then
            AddLine(HTMLTOP, LineWidth)
            AddText(HTMLTOP, LineWidth, 12, "Service Data Table", 1, False)
            AddLine(HTMLTOP, LineWidth)
            ' The count subtracts one for the footer row added above.
            AddText(HTMLTOP, LineWidth, 12, "Total Records:" + vbTab + vbTab + JStrL(lv.Items.Count - 1), 0, False)
        ElseIf Service = 0 Then
            AddLine(HTMLTOP, LineWidth)
            AddText(HTMLTOP, LineWidth, 12, "Client Data Table", 1, False)
            AddLine(HTMLTOP, LineWidth)
            AddText(HTMLTOP, LineWidth, 12, "Total Clients:" + vbTab + vbTab + JStrL(lv.Items.Count - 1), 0, False)
        End If

        AddLine(HTMLTOP, LineWidth)

        BuildTable(lv, HTMLTOP, False)
        AddLine(HTMLTOP, LineWidth)
        WB.DocumentText = HTMLTOP
        Return RPTTitle
    End Function

#End Region

#Region "ReportItemsObjects"


    ''' <summary>
    ''' Add Node, form, second form, rollup value or summary field to easy listview 
    ''' </summary>
    ''' <param name="Name">Name of node to add</param>
    ''' <param name="Type">Node type-General for all types except 'Rollup' which requires a formula</param>
    ''' <param name="IsClient">True if using Client IDs, false if using Service IDs</param>
    ''' <param name="nList">Easy list to add items to</param>
    ''' <param name="ReportCodeClient">Report code used if renaming client summary field</param>
    ''' <param name="ReportCodeCount">Report code used if renaming count summary field</param>
    Public Sub AddReportItems(Name As String, Type As String, IsClient As Boolean, ByRef nList As List(Of ReportNode), Optional ReportCodeClient As String = "", Optional ReportCodeCount As String = "")
        ' Creates the node with an empty item list. ReportCodeClient and ReportCodeCount are not
        ' read here.
        Dim node As New ReportNode
        node.NodeName = Name
        node.Type = Type
        node.IsClient = IsClient
        node.nList = New List(Of ReportItem)
        nList.Add(node)
    End Sub


    ''' <summary>
    ''' Count values in node, values as recorded prior to adding to node
    ''' </summary>
    ''' <param name="Name">Name of node to add count value</param>
    ''' <param name="Value">Value to count</param>
    ''' <param name="nList">Easy list to add items to</param>
    ''' <param name="NewClient">Has this client already been counted</param>
    ''' <param name="ClientID">Unique client ID used if distinct counts required</param>
    ''' <param name="Multiply">If rollup node, each item needs to be multipled for Addition(+1) or Subtraction(-1)</param>
    Public Function CountItem(Name As String, Value As String, ByRef nList As List(Of ReportNode), Optional NewClient As Integer = -1, Optional ClientID As Long = -1, Optional Multiply As Integer = 1)
        ' Only the first node with a matching name receives the value, and the result of AddValue
        ' is returned. An unknown name returns 0 and adds nothing.
        For i As Integer = 0 To nList.Count - 1
            If nList(i).NodeName = Name Then
                Return AddValue(nList(i), Value, NewClient, ClientID, Multiply)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Init a count item, for use if no data for client or record, required to init node if value if 0
    ''' </summary>
    ''' <param name="Name">Name of node to add count to</param>
    ''' <param name="Value">Value to count</param>
    ''' <param name="nList">Easy list to add items to</param>
    Public Sub InitItem(Name As String, Value As String, ByRef nList As List(Of ReportNode))
        ' Unlike CountItem, this search does not stop at a match, so every node with that name
        ' gets AddItem called.
        For i As Integer = 0 To nList.Count - 1
            If nList(i).NodeName = Name Then
                AddItem(nList(i), Value)
            End If
        Next
    End Sub

#End Region

End Module

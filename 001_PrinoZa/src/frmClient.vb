''' <summary>
''' The client record window, kept as one reused instance: the summary fields of the Client
''' Details form (read only; adding and editing go through frmCustomForm), the client's history of
''' services, case notes and planner items, and the totals under it. Closing only hides it.
''' </summary>
Public Class frmClient
    ''' <summary>
    ''' True while the record is a new client that has not been saved yet.
    ''' </summary>
    Public NewClient As Boolean
    ''' <summary>
    ''' The client ID last picked in the search window, 0 for a new client.
    ''' </summary>
    Public FindSelectedID As Long

    ' The chosen history filter: "" lets everything through, otherwise "[a][b]" lists.
    Private fUsers As String = "", fTypes As String = "", fResources As String = "", fOutlets As String = ""
    Private fStart As String = "", fEnd As String = ""

    ''' <summary>
    ''' Loads the client gClientID (or an empty record when NewClient) into the window. Reload is
    ''' True after the client details were saved, when only a showing window is refreshed.
    ''' </summary>
    Public Sub LoadSummary(ByVal Reload As Boolean)
        On Error Resume Next
        If Reload And Not Visible Then Exit Sub
        gInClient = True
        WaitCursor(True)
        If Not NewClient Then AddRecentClient(gClientID)
        With CustomContainer1.CustomForm1
            .DeleteAllFileds()
            .GroupID = 0
            .ID = IIf(NewClient, 0, gClientID)
            .Top = 0
            If LoadFromDatabase(1, "tclientdetails", CustomContainer1.CustomForm1, "", "") Then
                .FormLoad = True
            Else
                .FormName = "tclientdetails"
                .FormLoad = False
            End If
            .FormType = 1
            .Summary = True
            ' A new client takes the type searched for (client, organisation or employee).
            If NewClient Then .ClientFilterID = Math.Max(1, frmFind.CustomContainer1.CustomForm1.ClientFilterID)
            .LoadForm()
        End With
        CustomContainer1.Reposition()
        Text = ClientTitle()
        LoadFilters()
        ApplyFilter()
        UpdateHistory()
        LoadRelated(False)
        UpdateSplitter()
        WaitCursor(False)
        gInClient = False
    End Sub

    Private Function ClientTitle() As String
        On Error Resume Next
        If NewClient Then Return "New Client"
        If gClientID = 1 Then Return "General Records"
        Dim E1, E2 As Integer
        Dim sFirst As String = GetFieldOfType("FirstName", E1), sLast As String = GetFieldOfType("LastName", E2)
        Dim sName As String = ""
        If InputSelectID("tclientdetails", gClientID) Then sName = Trim(InputGet(sFirst, E1) & " " & InputGet(sLast, E2))
        InputCloseSelect()
        Return "Client " & JStrL(gClientID) & "   " & sName
    End Function

    ''' <summary>
    ''' Places the window at the top centre of frmMain, below the search window when FindVisible
    ''' and it shows, and leaves room under it for the related clients.
    ''' </summary>
    Public Sub Reposition(Optional ByVal FindVisible As Boolean = True)
        On Error Resume Next
        Left = frmMain.ClientRectangle.Width / 2 - Width / 2
        Top = 0
        If FindVisible And frmFind.Visible Then Top = frmFind.Top + frmFind.Height
        Dim nBottom As Integer = frmMain.ClientSize.Height - frmMain.Panel1.Height - frmMain.MenuStrip1.Height - 4
        If frmRelatedClients.Visible Then nBottom -= frmRelatedClients.Height
        Height = Math.Max(300, nBottom - Top)
    End Sub

    ''' <summary>
    ''' Gives the summary pane the height of its fields, keeping at least 150 for the history.
    ''' </summary>
    Public Sub UpdateSplitter()
        On Error Resume Next
        SplitContainer1.SplitterDistance = Math.Max(60, Math.Min(CustomContainer1.CustomForm1.Height + 10, SplitContainer1.Height - 150))
    End Sub

    ''' <summary>
    ''' Fills the history with the client's services (and those shared with its related group),
    ''' case notes and planner items, newest first, after the chosen filter; then the totals.
    ''' </summary>
    Public Sub UpdateHistory()
        On Error Resume Next
        Dim Rows As New List(Of ListViewItem)
        Dim nTotal(4) As Double
        Dim sDate As String = ""
        Dim sClient As String = "client_id='" & JStrL(gClientID) & "'"
        Dim nLink As Long

        If Len(fStart) > 0 Then sDate = " AND date>='" & fStart & "'"
        If Len(fEnd) > 0 Then sDate &= " AND date<='" & fEnd & " 23:59:59'"
        ' General records opened from a search result show that day only.
        If gClientID = 1 And Len(gGenericFilterDate) > 0 Then sDate &= " AND date>='" & gGenericFilterDate & "' AND date<='" & gGenericFilterDate & " 23:59:59'"

        With lvHistory
            .Clear()
            For Each sCol As String In Split("Date,Type,Description,User,Case ID,Qty In,Qty Out,Debit,Credit,Clients,Modified", ",")
                .Columns.Add(sCol, IIf(sCol = "Type" Or sCol = "Description", 140, IIf(sCol = "Date" Or sCol = "User" Or sCol = "Modified", 100, 60)))
            Next
        End With

        If gClientID > 0 And Not NewClient Then
            Dim FormNames As New Dictionary(Of String, String)
            SelQuery("SELECT idcode,formname FROM tform", 0, 0, True)
            While slsGetRow(0)
                FormNames(InputGet("idcode", 2)) = InputGet("formname", 2)
            End While
            Dim nGroup As Long = frmRelatedClients.GetLinkGroup(gClientID, nLink)
            SelQuery("SELECT * FROM tgservice WHERE (" & sClient & IIf(nGroup > 0, " OR shared_id='" & JStrL(nGroup) & "'", "") & ")" & sDate, 0, 0, True)
            While slsGetRow(0)
                Dim sForm As String = InputGet("form_idcode", 2)
                Dim sName As String = sForm
                If FormNames.ContainsKey(sForm) Then sName = FormNames(sForm)
                If PassFilter(sName, InputGet("emp_id"), InputGet("outlet_id")) And HasResource(InputGet("res_info", 1)) Then
                    Dim itm As ListViewItem = NewRow("S:" & InputGet("id") & ":" & sForm, sName, InputGet("description", 1))
                    Dim i As Integer = 0
                    For Each sField As String In Split("inqty,outqty,debit,credit,num_u_clients", ",")
                        itm.SubItems.Add(InputGet(sField))
                        nTotal(i) += Val(InputGet(sField))
                        i += 1
                    Next
                    itm.SubItems.Add(DateTimeConvert(InputGet("mod_date")))
                    Rows.Add(itm)
                End If
            End While
            SelQuery("SELECT * FROM tcasenote WHERE " & sClient & sDate, 0, 0, True)
            While slsGetRow(0)
                If PassFilter("[Case Note]", InputGet("emp_id"), InputGet("outlet_id")) Then Rows.Add(NewRow("N:" & InputGet("id"), "[Case Note]", InputGet("title", 1), True))
            End While
            SelQuery("SELECT * FROM tcalitem WHERE " & sClient & sDate, 0, 0, True)
            While slsGetRow(0)
                ' Planner types: 4 a message, 3 a list entry, the others calendar items.
                Dim nType As Integer = Val(InputGet("type"))
                Dim sType As String = IIf(nType = 4, "[Message]", IIf(nType = 3, "[List]", "[Calendar]"))
                If PassFilter(sType, InputGet("emp_id"), InputGet("outlet_id")) Then Rows.Add(NewRow("C:" & InputGet("id"), sType, InputGet("subject", 1), True))
            End While
            InputCloseSelect(0)
        End If

        ' Name holds the stored date, so the newest row comes first whatever its table.
        Rows.Sort(Function(a, b) String.CompareOrdinal(b.Name, a.Name))
        lvHistory.Items.AddRange(Rows.ToArray())

        With lvTotal
            .Clear()
            Dim nWidth As Integer = 0
            For i As Integer = 0 To 4
                nWidth += lvHistory.Columns(i).Width
            Next
            .Columns.Add("Total", nWidth)
            For i As Integer = 0 To 4
                .Columns.Add(IIf(i = 2 Or i = 3, JStrC(nTotal(i)), JStrD(nTotal(i))), lvHistory.Columns(i + 5).Width, HorizontalAlignment.Right)
            Next
        End With
    End Sub

    ''' <summary>
    ''' A history row of the current select: date, type, description, user and case ID, and for
    ''' rows other than services, blanks up to the history's eleven columns.
    ''' </summary>
    Private Function NewRow(ByVal Tag As String, ByVal sType As String, ByVal Description As String, Optional ByVal Pad As Boolean = False) As ListViewItem
        Dim itm As New ListViewItem(DateTimeConvert(InputGet("date")))
        itm.Name = InputGet("date")
        itm.Tag = Tag
        itm.SubItems.Add(sType)
        itm.SubItems.Add(Description)
        itm.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
        itm.SubItems.Add(IIf(Tag.StartsWith("S:"), InputGet("id"), ""))
        If Pad Then
            For i As Integer = 1 To 5
                itm.SubItems.Add("")
            Next
            itm.SubItems.Add(DateTimeConvert(InputGet("mod_date")))
        End If
        Return itm
    End Function

    Private Function PassFilter(ByVal sType As String, ByVal EmpID As String, ByVal OutletID As String) As Boolean
        Return (fTypes = "" Or InStr(fTypes, "[" & sType & "]") > 0) And (fUsers = "" Or InStr(fUsers, "[" & EmpID & "]") > 0) _
            And (fOutlets = "" Or InStr(fOutlets, "[" & OutletID & "]") > 0)
    End Function

    ''' <summary>
    ''' res_info holds "QtyIn_name=..;;" for each resource of a service.
    ''' </summary>
    Private Function HasResource(ByVal ResInfo As String) As Boolean
        If fResources = "" Then Return True
        For Each sRes As String In Split(Mid(fResources, 2, Len(fResources) - 2), "][")
            If InStr(ResInfo, "QtyIn_" & sRes & "=") > 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Lists the saved history filters (tfilter, see frmHistoryFilter) for the filter box.
    ''' </summary>
    Private Sub LoadFilters()
        On Error Resume Next
        Dim sName As String = cmbFilter.Text
        cmbFilter.Items.Clear()
        cmbFilter.Items.Add("[No Filter]")
        SelQuery("SELECT name FROM tfilter", 0, 0, True)
        While slsGetRow(0)
            cmbFilter.Items.Add(InputGet("name", 1))
        End While
        InputCloseSelect(0)
        cmbFilter.Text = sName
        If cmbFilter.SelectedIndex < 0 Then cmbFilter.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Reads the chosen tfilter row into the filter fields. Its lists are "NameCount=n;;Name0=[x];;"
    ''' strings, with users by ID and outlets by name; its dates follow frmHistoryFilter's types.
    ''' </summary>
    Private Sub ApplyFilter()
        On Error Resume Next
        fUsers = "" : fTypes = "" : fResources = "" : fOutlets = "" : fStart = "" : fEnd = ""
        SelQuery("SELECT * FROM tfilter", 0, 0, True)
        While slsGetRow(0)
            If InputGet("name", 1) = cmbFilter.Text And cmbFilter.SelectedIndex > 0 Then
                fUsers = FilterList(InputGet("fuser", 1), "User")
                fTypes = FilterList(InputGet("fservice", 1), "Service")
                fResources = FilterList(InputGet("fresource", 1), "Resource")
                fOutlets = FilterList(InputGet("outlet", 1), "Outlet")
                FilterDates(InputGet("fdate", 1))
            End If
        End While
        If Len(fOutlets) > 0 Then
            Dim sNames As String = fOutlets
            fOutlets = "[-]"
            SelQuery("SELECT id,name FROM toutlet", 0, 0, True)
            While slsGetRow(0)
                If InStr(sNames, "[" & InputGet("name", 2) & "]") > 0 Then fOutlets &= "[" & InputGet("id") & "]"
            End While
        End If
        InputCloseSelect(0)
    End Sub

    Private Function FilterList(ByVal strData As String, ByVal Name As String) As String
        Dim s As String = ""
        For i As Integer = 0 To Val(InputGetFromString(strData, Name & "Count")) - 1
            s &= InputGetFromString(strData, Name & JStrL(i))
        Next
        Return s
    End Function

    ''' <summary>
    ''' Types: 1 from the latest of the month-and-day dates until today, 2 Days back from today, 3
    ''' from Date0 to Date1, 4 and 5 from the client's first resource or service date, or with
    ''' Reset from its latest anniversary.
    ''' </summary>
    Private Sub FilterDates(ByVal strData As String)
        On Error Resume Next
        Dim nType As Integer = Val(InputGetFromString(strData, "FilterType"))
        Dim dStart As Date = Date.MinValue
        If nType = 1 Then
            For i As Integer = 0 To Val(InputGetFromString(strData, "DateCount")) - 1
                Dim d As Date = Date.Parse(InputGetFromString(strData, "Date" & JStrL(i)))
                d = New Date(Today.Year, d.Month, d.Day)
                If d > Today Then d = d.AddYears(-1)
                If d > dStart Then dStart = d
            Next
        ElseIf nType = 2 Then
            dStart = Today.AddDays(-Val(InputGetFromString(strData, "Days")))
        ElseIf nType = 3 Then
            dStart = Date.Parse(InputGetFromString(strData, "Date0"))
            If Len(InputGetFromString(strData, "Date1")) > 0 Then fEnd = Format(Date.Parse(InputGetFromString(strData, "Date1")), "yyyy-MM-dd")
        ElseIf nType = 4 Or nType = 5 Then
            SelQuery("SELECT date,res_info FROM tgservice WHERE client_id='" & JStrL(gClientID) & "' ORDER BY date", 1, 0, True)
            While slsGetRow(1) And dStart = Date.MinValue
                If nType = 5 Or InStr(InputGet("res_info", 1, False, 1), "QtyIn_") > 0 Then dStart = Date.Parse(InputGet("date", 0, False, 1)).Date
            End While
            InputCloseSelect(1)
            If InputGetFromString(strData, "Reset") = "1" And dStart > Date.MinValue Then
                dStart = dStart.AddYears(Today.Year - dStart.Year)
                If dStart > Today Then dStart = dStart.AddYears(-1)
            End If
        End If
        If dStart > Date.MinValue Then fStart = Format(dStart, "yyyy-MM-dd")
    End Sub

    ''' <summary>
    ''' Shows whether the client has related clients, and refreshes the related window if open and
    ''' Refresh. LoadSummary doesn't refresh it: the related window opens a client from its own list
    ''' and keeps that list, with its selection, for Edit and Remove Relationship.
    ''' </summary>
    Public Sub LoadRelated(Optional ByVal Refresh As Boolean = True)
        On Error Resume Next
        Dim nLink As Long
        gRelatedGroupID = frmRelatedClients.GetLinkGroup(gClientID, nLink)
        picActive.Visible = gRelatedGroupID > 0 And GetTotal("tlink_client WHERE group_id='" & JStrL(gRelatedGroupID) & "'", 0, 0, True) >= 2
        If Refresh And frmRelatedClients.Visible Then frmRelatedClients.UpdateRList()
    End Sub

    ''' <summary>
    ''' Opens the related clients under this window. Client 1 (general records) has none.
    ''' </summary>
    Public Sub ShowRelated()
        On Error Resume Next
        If gClientID <= 1 Or NewClient Then Exit Sub
        frmRelatedClients.MdiParent = frmMain
        frmRelatedClients.Show()
        frmRelatedClients.BringToFront()
        Reposition(True)
        frmRelatedClients.Reposition(True)
    End Sub

    ''' <summary>
    ''' Lists the services the client may use; the one picked (or named by gOpenForm) opens for
    ''' a new record, and the history then shows it.
    ''' </summary>
    Public Sub ClickServices()
        On Error Resume Next
        If gClientID <= 0 Or NewClient Then Exit Sub
        frmCustomForm.LoadFromClient = False
        frmServiceForms.SelectOnly = False
        frmServiceForms.AllServices = 0
        frmServiceForms.ShowDialog(frmMain)
        gOpenForm = ""
        UpdateHistory()
    End Sub

    ''' <summary>
    ''' Opens the service that frmCustomForm's link list or shortcut key picked, once that form is
    ''' hidden.
    ''' </summary>
    Private Sub TimerLaunchForm_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerLaunchForm.Tick
        On Error Resume Next
        TimerLaunchForm.Enabled = False
        If Len(gLaunchServiceName) = 0 Then Exit Sub
        frmCustomForm.LoadFromClient = False
        ShowCustomForm(2, gLaunchServiceName, 0)
        UpdateHistory()
    End Sub

    Private Sub btnDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDetails.Click
        On Error Resume Next
        If gClientID <= 1 Then Exit Sub
        frmCustomForm.LoadFromClient = False
        ShowCustomForm(1, "tclientdetails", gClientID)
    End Sub

    Private Sub btnServices_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnServices.Click
        ClickServices()
    End Sub

    Private Sub btnCaseNote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCaseNote.Click
        On Error Resume Next
        If gClientID <= 0 Or NewClient Then Exit Sub
        frmNote.FormType = frmNote.FormTypeEnum.CaseNote
        frmNote.CaseNoteID = 0
        frmNote.Service = "Case Note"
        frmNote.ShowDialog(frmMain)
        UpdateHistory()
    End Sub

    Private Sub btnRelated_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRelated.Click, picActive.Click
        ShowRelated()
    End Sub

    Private Sub btnReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReport.Click
        On Error Resume Next
        frmNote.FormType = frmNote.FormTypeEnum.Report
        frmNote.CaseNoteID = 0
        frmNote.ReportID = -700
        frmNote.Service = Text
        frmNote.ShowDialog(frmMain)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        On Error Resume Next
        If gClientID <= 1 Or NewClient Then Exit Sub
        Dim sEmp As String = "", sDate As String = ""
        If InputSelectID("tclientdetails", gClientID) Then sEmp = InputGet("emp_id") : sDate = InputGet("date")
        InputCloseSelect()
        If CheckAllowDateEmp("D001", gEmployeeID, Val(sEmp), sDate, True) = False Then Exit Sub
        If MsgBox("Are you sure you want to delete this client?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        WriteLog("DELETE", "CLIENT", gClientID, 0)
        DeletePerson(gClientID)
        gClientID = 0
        If frmRelatedClients.Visible Then frmRelatedClients.Close()
        Hide()
        UpdateWindows()
    End Sub

    Private Sub btnFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFilter.Click
        On Error Resume Next
        frmHistoryFilter.ShowDialog(Me)
        LoadFilters()
        ApplyFilter()
        UpdateHistory()
    End Sub

    Private Sub cmbFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFilter.SelectedIndexChanged
        On Error Resume Next
        If Not Visible Or gInClient Then Exit Sub
        ApplyFilter()
        UpdateHistory()
    End Sub

    ''' <summary>
    ''' Opens the history row: a service record in frmCustomForm, a case note in frmNote, a planner
    ''' item in the planner.
    ''' </summary>
    Private Sub lvHistory_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvHistory.DoubleClick
        On Error Resume Next
        For Each itm As ListViewItem In lvHistory.SelectedItems
            Dim sKey() As String = Split(CStr(itm.Tag), ":")
            If sKey(0) = "S" Then
                frmCustomForm.LoadFromClient = True
                ShowCustomForm(2, sKey(2), Val(sKey(1)))
                frmCustomForm.LoadFromClient = False
            ElseIf sKey(0) = "N" Then
                frmNote.FormType = frmNote.FormTypeEnum.CaseNote
                frmNote.CaseNoteID = Val(sKey(1))
                frmNote.Service = "Case Note"
                frmNote.ShowDialog(frmMain)
            ElseIf sKey(0) = "C" Then
                frmCalendar.SelectedID = Val(sKey(1))
                frmMain.ShowCalendar()
                Exit Sub
            End If
            UpdateHistory()
            Exit For
        Next
    End Sub

    Private Sub lvHistory_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvHistory.ColumnClick
        SortColumn(lvHistory, e.Column)
    End Sub

    Private Sub frmClient_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Only hidden, so the one instance keeps its state; the program's exit still closes it.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
            If frmRelatedClients.Visible Then frmRelatedClients.Close()
            UpdateWindows()
        End If
    End Sub

    Private Sub frmClient_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        On Error Resume Next
        If Width <> 988 Then Width = 988
    End Sub

    ''' <summary>
    ''' A new client's details form opens as the window shows, within AddNewClient: saving it
    ''' calls LoadSummary(True), cancelling hides this window again (frmCustomForm.EndClose).
    ''' </summary>
    Private Sub frmClient_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        On Error Resume Next
        If Not Visible Then Exit Sub
        Reposition(True)
        UpdateSplitter()
        UpdateWindows()
        If NewClient Then
            NewClient = False
            frmCustomForm.LoadFromClient = False
            ShowCustomForm(1, "tclientdetails", 0)
        End If
    End Sub
End Class

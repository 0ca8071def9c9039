' Runs the search window: the user picks a search type, fills in criteria, and opens a record from
' the result list. LoadSearch reacts to the type combo. It either shows the custom search form
' hosted in CustomContainer1 (rebuilt by UpdateForm) or, for Advanced Search, the pnlExtra panel
' of date and text filters. ClickFind builds SQL from that form or from its own branches, reads
' rows through SelQuery, slsGetRow and InputGet into lvResults, then sizes the window and
' splitter. SelectResult passes the chosen row to frmClient, frmCalendar or frmRelatedClients. The
' PreLoad and gPreloading flags keep event handlers from searching during startup or when code
' changes the combo, and closing only hides the form so its state is reused.
Option Explicit On
Imports System.ComponentModel

Public Class frmFind
  ''' <summary>
  ''' Read by SelectResult: 0 opens the chosen client through ShowClient, and any other value hands
  ''' the selection to frmRelatedClients or frmCalendar, whichever is visible.
  ''' </summary>
  Public LinkType As Integer
  ''' <summary>
  ''' Set to 1 for a hidden preload, which frmFind_Load finishes and clears, and by LoadForm while
  ''' it sets the combo text. While it is 1, the combo SelectedIndexChanged handlers skip
  ''' LoadSearch.
  ''' </summary>
  Public PreLoad As Long
  ''' <summary>
  ''' Header that currently carries the "&gt; " or "&lt; " sort prefix; lvResults_ColumnClick strips
  ''' two characters from it before marking the newly clicked header.
  ''' </summary>
  Dim m_SortingColumn As ColumnHeader
  ''' <summary>
  ''' Windows system-command message number that WndProc compares against to catch the maximize
  ''' command.
  ''' </summary>
  Private Shared WM_SYSCOMMAND As Integer = &H112
  Private Shared SC_MAXIMIZE As Integer = &HF030
  ''' <summary>
  ''' Read by UpdateSplitter: True pushes the splitter down so the search fields fill the window,
  ''' and False raises it to Panel1MinSize so the results get the space.
  ''' </summary>
  Dim SplitterBottom As Boolean = True
  ''' <summary>
  ''' Starts at -1 so the first UpdateForm always rebuilds, because the filter ids this code assigns
  ''' are 1, 2 and 3.
  ''' </summary>
  Dim LastClientFilterID As Integer = -1
  ''' <summary>
  ''' Alternates between 1 and 0 on each show, and frmFind_VisibleChanged adds it to the hosted
  ''' form's splitter distance.
  ''' </summary>
  Dim SplitChnage As Integer = 1
  ''' <summary>
  ''' The window opens on Client Details for clients (type 1), the entry LoadForm selects, so the
  ''' first load of its fields shows those of that type.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
    CustomContainer1.CustomForm1.ClientFilterID = 1
  End Sub
  Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

  End Sub
  Private Sub CustomField1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub
  Private Sub frmFind_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    frmClient.Reposition(False)
  End Sub
  ''' <summary>
  ''' Rebuilds the search-type list: "Client Details" is always first, then searchable forms from
  ''' tform ordered by name, then the fixed pseudo-searches. gPreloading stays 1 while the list is
  ''' built, so a second call made meanwhile returns at once. Because errors resume at the next
  ''' line, the flag reset at the end is still reached after a failing query.
  ''' </summary>
  Public Sub UpdateCombo()
    On Error Resume Next
    If gPreloading <> 0 Then Exit Sub
    If CheckTableExsists("tform") = False Then Exit Sub
    gPreloading = 1
    Dim TestPassword As Boolean = False
    ' TestPassword stands for full access (level 1) or the A012 right; it unlocks employee-only
    ' forms and the Employee search.
    If gAccessLevel = 1 Or AccessLevelCheck("A012", False) Then TestPassword = True
    ' Columns in tform are stored encoded, so the filter compares against InputEncrypt of the
    ' wanted value and each value read back is decoded with InputGet mode 2.
    SelQuery("SELECT * FROM tform WHERE search='" + InputEncrypt("-1", 2) + "' ORDER BY formname")
    cmbSearchOptions.Items.Clear()
    cmbSearchOptions.Items.Add("Client Details")
    While slsGetRow()
      Dim txt = InputGet("formname", 2)
      Dim emp = InputGet("employee", 2)
      ' "Client Details" was already added as the first entry, so a form row with that name is
      ' skipped to avoid a duplicate.
      If txt <> "Client Details" Then
        ' An employee flag of "0" makes the form visible to everyone; "-1" shows it only to
        ' TestPassword users. Any other value hides it.
        If emp = "0" Or (emp = "-1" And TestPassword) Then cmbSearchOptions.Items.Add(txt)
      End If
    End While
    cmbSearchOptions.Items.Add("Recent Clients")
    cmbSearchOptions.Items.Add("Matching Address")
    cmbSearchOptions.Items.Add("Organization")
    If TestPassword Then cmbSearchOptions.Items.Add("Employee")
    cmbSearchOptions.Items.Add("Advanced Search")
    cmbAdvancedSearch.Items.Clear()
    cmbAdvancedSearch.Items.Add("Case Note")
    cmbAdvancedSearch.Items.Add("Planner")
    cmbAdvancedSearch.Items.Add("User")
    cmbAdvancedSearch.Items.Add("Attached File")
    cmbAdvancedSearch.AutoCompleteMode = AutoCompleteMode.Append
    ' DropDownList with ListItems autocomplete limits the text to listed entries, which the string
    ' comparisons in LoadSearch and ClickFind rely on.
    cmbAdvancedSearch.DropDownStyle = ComboBoxStyle.DropDownList
    cmbAdvancedSearch.AutoCompleteSource = AutoCompleteSource.ListItems
    cmbAdvancedSearch.Text = "Case Note"
    cmbSearchOptions.AutoCompleteMode = AutoCompleteMode.Append
    cmbSearchOptions.DropDownStyle = ComboBoxStyle.DropDownList
    cmbSearchOptions.AutoCompleteSource = AutoCompleteSource.ListItems
    gPreloading = 0
    ' Clearing gStopSearchLoad lets cmbAdvancedSearch_SelectedIndexChanged call LoadSearch again.
    gStopSearchLoad = False
  End Sub
  ''' <summary>
  ''' Handles the older Closing event. Cancelling the close and hiding keeps this instance and its
  ''' loaded search form alive for the next show; UpdateWindows lets the rest of the layout react.
  ''' </summary>
  Private Sub frmFind_FormClosing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    On Error Resume Next
    e.Cancel = True
    Me.Hide()
    UpdateWindows()
  End Sub
  ''' <summary>
  ''' Called on each show from frmFind_VisibleChanged, and resets the window to a blank Client
  ''' Details search with the fields expanded.
  ''' </summary>
  Private Sub LoadForm()
    On Error Resume Next
    Opacity = 1
    lvResults.Items.Clear()
    lblTotal.Text = "0"
    ' Fits the hosted form into the top panel before any custom search runs in it.
    UpdateSizePos()
    If gHTMLMode = False Then
      ' A pending Recent Clients or Matching Address mode runs its search immediately, before the
      ' combo text is reset below.
      If CustomContainer1.CustomForm1.CustomSearchMode > 0 Then CustomSearch()
    End If
    ' The combo list is built only once, when gSearchComboInit asks for it, and the flag is then
    ' cleared.
    If gSearchComboInit Then UpdateCombo() : gSearchComboInit = False
    PreLoad = 1 'prevents search running
    cmbSearchOptions.Text = "Client Details"
    PreLoad = 0
    pnlExtra.Visible = False
    ' pnlExtra is hidden above, so the hosted search form takes back the top area after an
    ' Advanced Search.
    If gHTMLMode = False Then CustomContainer1.Visible = True
    SplitterBottom = True
    UpdateSplitter()
  End Sub
  ''' <summary>
  ''' Drops the maximize system command so the window keeps the fixed width and position set by
  ''' Resize and Reposition. Every other message goes to the base handler.
  ''' </summary>
  Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
    On Error Resume Next
    If m.Msg = WM_SYSCOMMAND Then
      ' The low four bits of wParam are masked off before the compare, so for example &HF032 And
      ' &HFFF0 gives &HF030 and still counts as maximize.
      Dim command As Integer = m.WParam.ToInt32() And &HFFF0
      If command = SC_MAXIMIZE Then
        Return
      End If
    End If
    MyBase.WndProc(m)
  End Sub
  ''' <summary>
  ''' A preload (PreLoad = 1) loads the Client Details fields and the combo list while the window is
  ''' invisible, hidden and off the taskbar, then clears PreLoad so later shows behave normally.
  ''' </summary>
  Private Sub frmFind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next
    If PreLoad = 1 Then
      If gHTMLMode = False Then
        ' Filter 1 matches the constructor's default, so the preloaded fields are those of the
        ' Client Details search.
        CustomContainer1.CustomForm1.ClientFilterID = 1
        CustomContainer1.CustomForm1.PreloadFields()
      End If
      If gSearchComboInit Then UpdateCombo() : gSearchComboInit = False
      Opacity = 0
      ShowInTaskbar = False
      Me.Hide()
      PreLoad = 0
    Else
      Opacity = 1
    End If
  End Sub
  Private Sub CustomContainer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub
  ''' <summary>
  ''' Centres the window over frmMain's client area and pins it to the top. For example, a client
  ''' width of 1600 and Width of 988 give Left = 800 - 494 = 306.
  ''' </summary>
  Public Sub Reposition()
    On Error Resume Next
    Left = frmMain.ClientRectangle.Width / 2 - Width / 2
    Top = 0
  End Sub
  ''' <summary>
  ''' Every move calls Reposition, so the window snaps back and cannot be dragged elsewhere.
  ''' </summary>
  Private Sub frmFind_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
    On Error Resume Next
    Reposition()
  End Sub
  ''' <summary>
  ''' Starts a new client record. It needs the C001 right, hides this window and frmClient, and sets
  ''' gNewClient to 1 before AddNewClient runs. Then it refreshes the client form's group and
  ''' splitter for the new record.
  ''' </summary>
  Sub AddNewClientClick()
    On Error Resume Next
    gGeneric = 0
    If AccessLevelCheck("C001") = False Then Exit Sub
    frmClient.Hide()
    gEditMode = 0
    If Visible Then Hide() : UpdateWindows()
    gNewClient = 1
    AddNewClient()
    frmClient.CustomContainer1.CustomForm1.UpdateGroup()
    frmClient.UpdateSplitter()
  End Sub
  Private Sub btnAddNewClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewClient.Click
    On Error Resume Next
    LogTime("START_ADD_CLIENT")
    ' ID 0 and FindSelectedID 0 mark a brand-new record. The global flags tell the add-client flow
    ' that it was started from this search window.
    frmClient.CustomContainer1.CustomForm1.ID = 0
    gCopyFromSearch = True
    gCopyClient = -1 'only used if a copy form was pre selected
    gCreatedFromFind = True
    frmClient.FindSelectedID = 0
    AddNewClientClick()
  End Sub
  ''' <summary>
  ''' Width is held at 988. Height is capped at the main window's client height minus its Panel1 and
  ''' menu strip; for example, 900 - (40 + 24) allows at most 836.
  ''' </summary>
  Private Sub frmFind_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    On Error Resume Next
    If Width <> 988 Then Width = 988
    Dim taskbar As Long = frmMain.Panel1.Height + frmMain.MenuStrip1.Height
    Dim Resize As Long = frmMain.ClientSize.Height - taskbar
    If Visible = True And Height > Resize Then Height = Resize
    UpdateSplitter()
    ' During a hidden preload Opacity is 0, so UpdateWindows runs only for a resize of the shown
    ' window.
    If Visible = True And Opacity = 1 Then UpdateWindows()
  End Sub
  Private Sub frmFind_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    On Error Resume Next
    ' ListView.Clear removes columns as well as rows, so each show starts with an empty header row
    ' that ClickFind rebuilds.
    If Visible = True Then lvResults.Clear()
  End Sub
  ''' <summary>
  ''' Fits CustomContainer1 into the upper split panel above Panel1, with a 4-pixel gap and 5 pixels
  ''' trimmed from the width. It runs on load and after each splitter move.
  ''' </summary>
  Private Sub UpdateSizePos()
    On Error Resume Next
    If gHTMLMode = False Then
      CustomContainer1.Height = SplitContainer1.Panel1.Height - CustomContainer1.Top - (Panel1.Height + 4)
      CustomContainer1.Width = ClientRectangle.Width - 5
      CustomContainer1.Left = 0
    End If
  End Sub
  ''' <summary>
  ''' Runs a search and fills lvResults. Advanced Search branches build their own SQL: Case Note and
  ''' Planner jump to SkipSearchForm to share the generic row loop, while User and Attached File
  ''' fill the list themselves and jump to SkipResult. Other types take their SQL from the hosted
  ''' form's GetSearchQuery. Info describes the displayed columns, SecondaryType is how many columns
  ''' to show, SecondaryInfo holds fuzzy-match terms and TertiaryType is how many of those terms to
  ''' check. ShowAllFields leaves time and checkbox values raw.
  ''' </summary>
  Public Sub ClickFind(Optional ByVal ShowAllFields As Boolean = False, Optional ClientDetails As Boolean = False)
    Dim SecondaryType As Long
    Dim TertiaryType As Long
    Dim Match As Boolean
    Dim AdvancedSearchTerm As String
    Try
      Dim SQL As String
      ' Resetting the label first means an early exit, for example a failed A001 access check,
      ' leaves "0 Records" showing.
      lblTotal.Text = JStrL(0) + " Records"
      If AccessLevelCheck("A001") = False Then Exit Sub
      SQL = ""
      ' The arrays start with two slots; the Case Note and Planner branches ReDim them, and the
      ' hosted-form path takes the values present after GetSearchQuery.
      Dim Info(1) As CustomForm.ColumnInfo
      Dim SecondaryInfo(1) As CustomForm.ColumnInfo
      Dim SearchDescription = ""
      Dim ServiceSearch = False
      If cmbSearchOptions.Text = "Advanced Search" Then
        lvResults.Clear()

        'one query for everything
        Dim TimeFilter = False
        ' TimeFilter is set when both dates are shown and End is earlier than Start. The date test
        ' then becomes "after Start's day OR before End's day" instead of a range.
        If DateTimeStart.Visible = True And DateTimeEnd.Visible = True Then
          If DateDiff(DateInterval.Hour, DateTimeStart.Value, DateTimeEnd.Value) < 0 Then TimeFilter = True
        End If

        If cmbAdvancedSearch.Text = "Case Note" Then
          SearchDescription = ""
          ' With no date picker shown and no title text there is nothing to filter by, so the
          ' search stops and leaves the list cleared above.
          If DateTimeStart.Visible = False And DateTimeEnd.Visible = False And Len(cmbExtraSearch.Text) = 0 Then Exit Sub
          ' Start date alone limits results to that one day, from its first moment to 23:59:59.
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescription = " AND tcasenote.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND tcasenote.date<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          ' Start and End together give a range from the start of Start's day. The next test
          ' closes it at the end of End's day.
          If DateTimeStart.Visible = True And TimeFilter = False And DateTimeEnd.Visible = True Then
            SearchDescription = " AND tcasenote.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          ' Appends with a leading AND, so End alone also works as an "on or before" filter.
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescription &= " AND tcasenote.date<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescription = " AND (tcasenote.date>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR tcasenote.date<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If
          If Len(cmbExtraSearch.Text) > 0 Then
            ' Only the first character of the typed title, upper-cased with quotes doubled, goes
            ' into the LIKE. For example, "meeting" becomes LIKE 'M%'. The full text is matched
            ' row by row later through SecondaryInfo.
            SearchDescription &= " AND title  LIKE '" & Replace(UCase(Mid(cmbExtraSearch.Text, 1, 1)), "'", "''") & "%'"
          End If
          ' Joins each case note to its client row so the two encrypted name columns can be shown
          ' beside it.
          SQL = "SELECT tcasenote.client_id,tcasenote.id,tcasenote.date,tcasenote.title, tclientdetails.f_c4f58ac347409, tclientdetails.f_c4f58b67f8629 FROM tclientdetails,tcasenote " _
          & "WHERE tclientdetails.id=tcasenote.client_id" & SearchDescription

          ' Seven slots are allocated, but SecondaryType is 6, so the row loop uses indexes 0 to 5
          ' only.
          ReDim Info(6)
          Info(0).Name = "Client ID"
          Info(0).IDCode = "client_id"
          Info(1).IDCode = "f_c4f58ac347409"
          Info(1).Encrypted = 1
          Info(1).Name = "First Name"
          Info(2).IDCode = "f_c4f58b67f8629"
          Info(2).Encrypted = 1
          Info(2).Name = "Last Name"
          Info(3).Name = "Case Note ID"
          Info(3).IDCode = "id"
          Info(4).Name = "Date Created"
          Info(4).IDCode = "date"
          Info(4).IsDate = 1
          Info(5).Name = "Title"
          Info(5).IDCode = "title"
          Info(5).Encrypted = 1
          ' Six columns are shown. SecondaryInfo(0) compares the typed text against the Title
          ' column, and TertiaryType 1 enables that single check; it drops to 0 when no text is
          ' typed, so every row is kept.
          SecondaryType = 6
          ReDim SecondaryInfo(1)
          SecondaryInfo(0).Value = cmbExtraSearch.Text
          SecondaryInfo(0).IDCode = Info(5).IDCode
          TertiaryType = 1
          If Len(cmbExtraSearch.Text) = 0 Then TertiaryType = 0
          ' ServiceSearch makes the row loop key each item by client_id instead of id.
          ServiceSearch = True
          GoTo SkipSearchForm
        ElseIf cmbAdvancedSearch.Text = "Resource" Then
          ' These conditions have no leading AND because they may form the whole WHERE clause
          ' after the resource field list.
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescription = " date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND date<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescription = "  date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            If Len(SearchDescription) > 0 Then SearchDescription &= " AND "
            SearchDescription &= " date<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescription = " (date>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR date<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If
          ServiceSearch = True

          Dim TableNames As New List(Of String)
          Dim DisplayNames As New List(Of String)
          ' Reads every resource-type form (type 2): its table name in idcode and, in the resource
          ' column, the field to compare.
          SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2) + "'")
          While slsGetRow()
            TableNames.Add(InputGet("idcode", 2))
            DisplayNames.Add(InputGet("resource"))
          End While
          Dim TableList As String = ""
          Dim FieldList As String = ""
          Dim Added As Boolean = False
          ' Builds a comma list of the tables that name a field, plus an OR of "table.field =
          ' encoded text" across them. For example, tables A and B give "A,B" and "( A.x = '…' OR
          ' B.y = '…')".
          For t As Integer = 0 To TableNames.Count - 1
            If Len(DisplayNames(t)) > 0 Then
              If TableList.Length > 0 Then TableList &= ","
              TableList &= TableNames(t)
              If Len(cmbExtraSearch.Text) > 0 Then
                If Added = True Then FieldList &= " OR "
                FieldList += " " + TableNames(t) + "." + DisplayNames(t) + " = '" + InputEncrypt(cmbExtraSearch.Text, 1) + "'"
                Added = True
              End If
            End If
          Next t
          If Len(FieldList) > 0 Then
            FieldList = "(" & FieldList & ")"
            ' The date condition gets its AND only when a field list comes before it; otherwise it
            ' stands alone after WHERE.
            If Len(SearchDescription) > 0 Then SearchDescription = " AND " & SearchDescription
          End If
          If Len(TableList) = 0 Then Exit Sub
          ' Exits when there is no table, or neither a name nor a date to filter by, so no query
          ' is run without a WHERE condition.
          If Len(SearchDescription) = 0 And Len(FieldList) = 0 Then Exit Sub
          SQL = "SELECT * FROM " & TableList & " WHERE " & FieldList & SearchDescription
          ReDim Info(3)
          Info(0).Name = "Client ID"
          Info(0).IDCode = "client_id"
          Info(1).Name = "Case ID"
          Info(1).IDCode = "group_id"
          Info(2).Name = "Date Created"
          Info(2).IDCode = "date"
          Info(2).IsDate = 1

          ' Three columns are shown and no fuzzy term is checked, so every returned row is listed.
          SecondaryType = 3
          TertiaryType = 0
          If Len(cmbExtraSearch.Text) = 0 Then TertiaryType = 0
          GoTo SkipSearchForm

        ElseIf cmbAdvancedSearch.Text = "Planner" Then
          SearchDescription = ""
          ' The Planner branch works like Case Note, except that its conditions have no leading
          ' AND and are joined with " AND " when the SQL is built below.
          If DateTimeStart.Visible = False And DateTimeEnd.Visible = False And Len(cmbExtraSearch.Text) = 0 Then Exit Sub
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescription = " tcalitem.starttime>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND tcalitem.starttime<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescription = " tcalitem.starttime>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            If Len(SearchDescription) > 0 Then SearchDescription &= " AND "
            SearchDescription &= " tcalitem.starttime<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescription = " (tcalitem.starttime>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR tcalitem.starttime<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If
          If Len(cmbExtraSearch.Text) > 0 Then
            If Len(SearchDescription) > 0 Then SearchDescription &= " AND "
            ' Only the first character of the subject goes into the LIKE; the full text is matched
            ' row by row through SecondaryInfo.
            SearchDescription &= " subject  LIKE '" & Replace(UCase(Mid(cmbExtraSearch.Text, 1, 1)), "'", "''") & "%'"
          End If
          SQL = "SELECT tcalitem.client_id,tcalitem.id,tcalitem.starttime,tcalitem.subject, tclientdetails.f_c4f58ac347409, tclientdetails.f_c4f58b67f8629 FROM tcalitem,tclientdetails " _
          & "WHERE tclientdetails.id=tcalitem.client_id " & If(Len(SearchDescription) > 0, " AND " & SearchDescription, "")
          ReDim Info(6)
          Info(0).Name = "Client ID"
          Info(0).IDCode = "client_id"
          Info(1).IDCode = "f_c4f58ac347409"
          Info(1).Encrypted = 1
          Info(1).Name = "First Name"
          Info(2).IDCode = "f_c4f58b67f8629"
          Info(2).Encrypted = 1
          Info(2).Name = "Last Name"
          Info(3).Name = "Planner ID"
          Info(3).IDCode = "id"
          Info(4).Name = "Sheduled Date"
          Info(4).IDCode = "starttime"
          Info(4).IsDate = 1
          Info(5).Name = "Subject"
          Info(5).IDCode = "subject"
          Info(5).Encrypted = 1
          SecondaryType = 6
          ReDim SecondaryInfo(1)
          SecondaryInfo(0).Value = cmbExtraSearch.Text
          SecondaryInfo(0).IDCode = Info(5).IDCode
          ' One fuzzy term on Subject, or none when the text box is empty.
          TertiaryType = 1
          If Len(cmbExtraSearch.Text) = 0 Then TertiaryType = 0
          ServiceSearch = True
          GoTo SkipSearchForm
        ElseIf cmbAdvancedSearch.Text = "User" Then

          ' Converts the chosen display name to an employee id; the four queries below filter on
          ' emp_id with it.
          Dim UserID As Integer = GetEmployeeDisplayNameID(cmbExtraSearch.Text)
          If Len(cmbExtraSearch.Text) = 0 Then MsgBox("Please select a User Name") : Exit Sub
          If DateTimeStart.Visible = False And DateTimeEnd.Visible = False And Len(cmbExtraSearch.Text) = 0 Then Exit Sub

          ' Each table qualifies its date column with its own name, so the same start, end and
          ' TimeFilter rules are built four times.
          Dim SearchDescriptionCaseNote As String = ""
          Dim SearchDescriptionService As String = ""
          Dim SearchDescriptionPlanner As String = ""
          Dim SearchDescriptionFiles As String = ""
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescriptionCaseNote = " AND tcasenote.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND tcasenote.date<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionCaseNote = " AND tcasenote.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionCaseNote &= " AND tcasenote.date<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescriptionCaseNote = " AND (tcasenote.date>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR tcasenote.date<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If

          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescriptionService = " AND tgservice.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND tgservice.date<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionService = " AND tgservice.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionService &= " AND tgservice.date<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescriptionService = " AND (tgservice.date>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR tgservice.date<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If

          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescriptionPlanner = " AND tcalitem.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND tcalitem.date<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionPlanner = " AND tcalitem.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionPlanner &= " AND tcalitem.date<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescriptionPlanner = " AND (tcalitem.date>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR tcalitem.date<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If

          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescriptionFiles = " AND tfiles.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND tfiles.date<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionFiles = " AND tfiles.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescriptionFiles &= " AND tfiles.date<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescriptionFiles = " AND (tfiles.date>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR tfiles.date<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If

          ' Builds a fixed eight-column layout. Rows from the four sources are appended in order
          ' (case notes, services, planner items, files), with the Type column naming the source.
          Dim LV = lvResults
          LV.Clear()
          LV.View = View.Details
          LV.FullRowSelect = True
          LV.GridLines = True
          Dim Text = "Client ID"
          LV.Columns.Add(Text, 80)
          Text = "First Name"
          LV.Columns.Add(Text, 100)
          Text = "Last Name"
          LV.Columns.Add(Text, 100)
          Text = "Case ID"
          LV.Columns.Add(Text, 80)
          Text = "Date"
          LV.Columns.Add(Text, 90)
          Text = "User"
          LV.Columns.Add(Text, 100)
          Text = "Type"
          LV.Columns.Add(Text, 150)
          Text = "Description"
          LV.Columns.Add(Text, 300)


          SQL = "SELECT tcasenote.client_id,tcasenote.id,tcasenote.date,tcasenote.emp_id,tcasenote.title,f_c4f58ac347409,f_c4f58b67f8629 FROM tcasenote,tclientdetails " _
          + "WHERE client_id=tclientdetails.id  AND tcasenote.emp_id='" + JStrL(UserID) + "'" + SearchDescriptionCaseNote
          SelQuery(SQL)
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("f_c4f58ac347409", 1))
            Item.SubItems.Add(InputGet("f_c4f58b67f8629", 1))
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Case Note]")
            Item.SubItems.Add(InputGet("title", 1))
            LV.Items.Add(Item)
          End While

          SQL = "SELECT tgservice.client_id,tgservice.id,tgservice.date,tgservice.emp_id,tgservice.description,f_c4f58ac347409,f_c4f58b67f8629 FROM tgservice,tclientdetails " _
          + "WHERE client_id=tclientdetails.id  AND tgservice.emp_id='" + JStrL(UserID) + "'" + SearchDescriptionService
          SelQuery(SQL)
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("f_c4f58ac347409", 1))
            Item.SubItems.Add(InputGet("f_c4f58b67f8629", 1))
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Service]")
            Item.SubItems.Add(InputGet("description", 1))
            LV.Items.Add(Item)
          End While

          SQL = "SELECT tcalitem.client_id,tcalitem.id,tcalitem.date,tcalitem.emp_id,tcalitem.subject,f_c4f58ac347409,f_c4f58b67f8629 FROM tcalitem,tclientdetails " _
          + "WHERE client_id=tclientdetails.id  AND tcalitem.emp_id='" + JStrL(UserID) + "'" + SearchDescriptionPlanner
          SelQuery(SQL)
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("f_c4f58ac347409", 1))
            Item.SubItems.Add(InputGet("f_c4f58b67f8629", 1))
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Planner]")
            Item.SubItems.Add(InputGet("subject", 1))
            LV.Items.Add(Item)
          End While

          SQL = "SELECT tfiles.client_id,tfiles.id,tfiles.date,tfiles.emp_id,tfiles.name,f_c4f58ac347409,f_c4f58b67f8629 FROM tfiles,tclientdetails " _
          + "WHERE client_id=tclientdetails.id  AND (tfiles.emp_id='" + JStrL(UserID) + "')" + SearchDescriptionFiles

          ' Every tfiles query in this method passes the extra arguments 0, 1 to SelQuery unless
          ' gNewFileSyetm is set.
          If gNewFileSyetm = False Then
            SelQuery(SQL, 0, 1)
          Else
            SelQuery(SQL)
          End If
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("f_c4f58ac347409", 1))
            Item.SubItems.Add(InputGet("f_c4f58b67f8629", 1))
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Attached File]")
            Item.SubItems.Add(InputGet("name", 1))
            LV.Items.Add(Item)
          End While

          LV = Nothing
          ' The list is already complete, so the generic row loop and score sorting are skipped.
          GoTo SkipResult
        ElseIf cmbAdvancedSearch.Text = "Attached File" Then
          If DateTimeStart.Visible = False And DateTimeEnd.Visible = False And Len(cmbExtraSearch.Text) = 0 Then Exit Sub
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = False Then
            SearchDescription = " AND tfiles.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' AND tfiles.date<='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & " 23:59:59'"
          End If
          If DateTimeStart.Visible = True And DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescription = " AND tfiles.date>='" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' "
          End If
          If DateTimeEnd.Visible = True And TimeFilter = False Then
            SearchDescription &= " AND tfiles.date<='" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & " 23:59:59' "
          End If
          If TimeFilter = True Then
            SearchDescription = " AND (tfiles.date>'" & Format(DateTimeStart.Value, "yyyy-MM-dd") & "' OR tfiles.date<'" & Format(DateTimeEnd.Value, "yyyy-MM-dd") & "') "
          End If


          ' The LIKE uses the first character of the typed file name as typed, not upper-cased.
          ' Rows are then narrowed one by one below.
          SQL = "SELECT tfiles.client_id,tfiles.id,tfiles.date,tfiles.emp_id,tfiles.name,tfiles.type,f_c4f58ac347409,f_c4f58b67f8629 FROM tfiles,tclientdetails " _
          & "WHERE client_id=tclientdetails.id  AND name LIKE '" & Replace(Mid(cmbExtraSearch.Text, 1, 1), "'", "''") & "%'" & SearchDescription
          Dim LV = lvResults
          LV.Clear()
          LV.View = View.Details
          LV.FullRowSelect = True
          LV.GridLines = True
          Dim Text = "Client ID"
          LV.Columns.Add(Text, 80)
          Text = "First Name"
          LV.Columns.Add(Text, 100)
          Text = "Last Name"
          LV.Columns.Add(Text, 100)
          Text = "Case ID"
          LV.Columns.Add(Text, 80)
          Text = "Date"
          LV.Columns.Add(Text, 90)
          Text = "User"
          LV.Columns.Add(Text, 100)
          Text = "Type"
          LV.Columns.Add(Text, 150)
          Text = "Description"
          LV.Columns.Add(Text, 300)
          If gNewFileSyetm = False Then
            SelQuery(SQL, 0, 1)
          Else
            SelQuery(SQL)
          End If
          While slsGetRow()
            Dim Item = New ListViewItem
            Dim Name = InputGet("name", 1)
            Dim TypeText = InputGet("type")
            ' Drops as many trailing characters from the file name as the type value has. For
            ' example, a 10-character name with a 4-character type keeps its first 6 characters
            ' for the comparison.
            TypeText = Mid(Name, 1, Len(Name) - Len(TypeText))
            ' A file is listed when the SimilarEdits score between that trimmed name and the
            ' search text, both upper-cased, is 3 or less, or when the search text is blank.
            If SimilarEdits(UCase(TypeText), UCase(cmbExtraSearch.Text)) <= 3 Or Len(Trim(cmbExtraSearch.Text)) = 0 Then
              Item.Text = InputGet("client_id")
              Item.SubItems.Add(InputGet("f_c4f58ac347409", 1))
              Item.SubItems.Add(InputGet("f_c4f58b67f8629", 1))
              Item.SubItems.Add(InputGet("id"))
              Item.SubItems.Add(DateTimeConvert(InputGet("date")))
              Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
              Item.SubItems.Add("[Attached File]")
              Item.SubItems.Add(Name)
              LV.Items.Add(Item)
            End If
          End While
          GoTo SkipResult
        Else
          ' Any other advanced choice reaches SkipSearchForm with an empty SQL, and the length
          ' check there exits.
          GoTo SkipSearchForm
        End If
      End If

      ' For ordinary search types the hosted form supplies the query. The loop below reads Info,
      ' SecondaryType, SecondaryInfo and TertiaryType as they stand after this call.
      If gHTMLMode = False Then SQL = CustomContainer1.CustomForm1.GetSearchQuery(Info, SecondaryType, SecondaryInfo, TertiaryType, ShowAllFields)

SkipSearchForm:

      If Len(SQL) = 0 Then Exit Sub

      SelQuery(SQL)
      Dim ReadFormData As Boolean = False
      If gHTMLMode = False Then
        ' ReadFormData is set for form type 1 without the V003 right; it shows asterisks in
        ' columns from index 2 on.
        If CustomContainer1.CustomForm1.FormType = 1 And AccessLevelCheck("V003", False) = False Then ReadFormData = True
      End If
      Dim FoundCount As Long = 0
      Dim Usedtext As Long = SQLitening.slGetColumnCount()
      Match = False
      ' One flag per column: True while every value fits in the header text, so the column is
      ' sized to its header; otherwise it is sized to its content.
      Dim ColumnWidth(SecondaryType + 5) As Boolean
      Dim ResultView = lvResults
      ResultView.Clear()
      ResultView.View = View.Details
      ResultView.FullRowSelect = True
      ResultView.GridLines = True
      While slsGetRow()
        Dim IncludeResult As Boolean
        Dim text As String
        IncludeResult = False
        FoundCount = FoundCount + 1
        Dim lvItem As ListViewItem
        lvItem = New ListViewItem
        If gHTMLMode = False Then
          ' For form type 1 (outside the service branches) items are keyed by id. A row whose
          ' client_type differs from ClientFilterID is skipped, because IncludeResult set to True
          ' means the row is left out.
          If CustomContainer1.CustomForm1.FormType = 1 And ServiceSearch = False Then
            lvItem.Text = InputGet("id")
            If Val(InputGet("client_type")) <> CustomContainer1.CustomForm1.ClientFilterID Then IncludeResult = True
          Else
            lvItem.Text = InputGet("client_id")
          End If
        End If
        text = lvItem.Text
        Dim Score As Long = 0
        Dim ScoreTotal As Long = 0
        ' Column 0 only gets its header; its value is the key set above. Column 1 is formatted but
        ' never masked, and columns from 2 on are formatted and may be masked or shown as ticks.
        For n As Integer = 0 To SecondaryType - 1
          If n < Info.Length Then
            ' Headers are added while reading the first row, 10 pixels wide per header character.
            ' The Tag records style, value kind and field code; for example, a date field gives
            ' "[Date](Alphanumeric)date".
            If FoundCount = 1 Then
              lvResults.Columns.Add(Info(n).Name, Len(Info(n).Name) * 10)
              Dim StyleText = "[TextBox]"
              Dim ValueText = "(Alphanumeric)"
              If Info(n).Format = "Decimal" Or Info(n).Format = "Total" Then
                ValueText = "(Decimal)"
              ElseIf Info(n).Format = "Numeric" Then
                ValueText = "(Numeric)"
              ElseIf Info(n).Format = "Name" Then
                ValueText = "(Name)"
              End If

              If Info(n).IsDate = 1 Then
                StyleText = "[Date]"
              ElseIf Info(n).IsDate = 2 Then
                StyleText = "[Time]"
              ElseIf Info(n).IsDate = 3 Then
                StyleText = "[DateTime]"
              ElseIf Info(n).IsCheckBox = 1 Then
                StyleText = "[CheckBox]"
              ElseIf Info(n).IsDropDown = 1 Then
                StyleText = "[DropDownMenu]"
              End If

              lvResults.Columns(n).Tag = StyleText & ValueText & Info(n).IDCode
              ColumnWidth(n) = True
            End If
            ' IsDate 1 formats as a date and 3 as a date and time; 2 formats as a time only when
            ' ShowAllFields is False.
            If n = 1 Then
              text = InputGet(Info(n).IDCode, Info(n).Encrypted)
              If Info(n).IsDate = 1 Then
                text = DateConvert(text)
              ElseIf Info(n).IsDate = 3 Then
                text = DateTimeConvert(text)
              ElseIf Info(n).IsDate = 2 And ShowAllFields = False Then
                text = TimeConvert(text)
              End If
              lvItem.SubItems.Add(text)
            ElseIf n > 1 Then
              text = InputGet(Info(n).IDCode, Info(n).Encrypted)
              If Info(n).IsDate = 1 Then
                text = DateConvert(text)
              ElseIf Info(n).IsDate = 3 Then
                text = DateTimeConvert(text)
              ElseIf Info(n).IsDate = 2 And ShowAllFields = False Then
                text = TimeConvert(text)
              End If
              If Info(n).IsCheckBox = 1 And ShowAllFields = False Then
                ' A checkbox value of 1 shows a tick mark, and any other value shows blank.
                If Val(text) = 1 Then text = "√" Else text = ""
              End If
              If ReadFormData = True Then lvItem.SubItems.Add("**********") Else lvItem.SubItems.Add(text)
            End If
            ' A single value longer than the header switches the column to content sizing for
            ' good.
            If Len(text) > Len(Info(n).Name) Then
              ColumnWidth(n) = False
            End If

            ' Checks each fuzzy term aimed at this column. The row passes if the SimilarEdits
            ' score is 3 or less, if Value2 is "1" and FindNumber finds the number standing alone,
            ' or if a one-letter search equals the cell's first letter (for example "S" against
            ' "SMITH"). Passing scores add to ScoreTotal; a failing term drops the row.
            For n2 As Long = 0 To TertiaryType - 1
              If SecondaryInfo(n2).IDCode = Info(n).IDCode Then
                Dim CellText = UCase(text)
                Dim SearchText = UCase(SecondaryInfo(n2).Value)
                Score = SimilarEdits(CellText, SearchText)

                If Score <= 3 Or (SecondaryInfo(n2).Value2 = "1" And FindNumber(CellText, SecondaryInfo(n2).Value) = True) Or (SearchText.Length = 1 And SearchText = Mid(CellText, 1, 1)) Then
                  ScoreTotal += Score
                  Match = True
                Else
                  IncludeResult = True
                  Exit For
                End If
              End If
            Next n2
          End If
        Next n
        If IncludeResult = False Then
          ' The summed score is stored in the item's Tag, and SortByTag later orders rows by it.
          lvItem.Tag = ScoreTotal
          If gHTMLMode = False Then
            ' Service-form rows keep their id, shared_id, and the activity and service joined by a
            ' space in sub-item tags, for later use on the item.
            If CustomContainer1.CustomForm1.FormType = 2 Then
              lvItem.SubItems(0).Tag = InputGet("id")
              lvItem.SubItems(1).Tag = InputGet("shared_id")
              lvItem.SubItems(2).Tag = InputGet("dss_outlet_activity") & " " & InputGet("dss_service")
            End If
          End If
          lvResults.Items.Add(lvItem)
        End If
      End While
      ' Applies the per-column choice from ColumnWidth: header sizing when every value fitted,
      ' content sizing otherwise.
      For n = 0 To ResultView.Columns.Count - 1
        If ColumnWidth(n) = True Then
          ResultView.AutoResizeColumn(n, ColumnHeaderAutoResizeStyle.HeaderSize)
        Else
          ResultView.AutoResizeColumn(n, ColumnHeaderAutoResizeStyle.ColumnContent)
        End If
      Next
      ResultView = Nothing

      'run advanced search to find word in form
      If TertiaryType = 1 And lvResults.Items.Count = 0 Then
        If gHTMLMode = False Then AdvancedSearchTerm = CustomContainer1.CustomForm1.CustomFieldID.GetValue(0, "")
        If Len(AdvancedSearchTerm) > 0 Then
          AdvancedSearchTerm = Replace(AdvancedSearchTerm, "'", "''")
          Dim LV2 = lvResults
          LV2.Clear()
          LV2.View = View.Details
          LV2.FullRowSelect = True
          LV2.GridLines = True
          LV2.Columns.Add("Client ID", 80)
          LV2.Columns.Add("Case ID", 80)
          LV2.Columns.Add("Date", 90)
          LV2.Columns.Add("User", 100)
          LV2.Columns.Add("Type", 150)
          LV2.Columns.Add("Description", 300)
          SQL = "SELECT client_id,id,date,emp_id,title FROM tcasenote WHERE emp_id='" & AdvancedSearchTerm & "'" & SearchDescription
          SelQuery(SQL)
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Case Note]")
            Item.SubItems.Add(InputGet("title", 1))
            LV2.Items.Add(Item)
          End While
          SQL = "SELECT client_id,id,date,emp_id,description FROM tgservice WHERE id='" & AdvancedSearchTerm & "'" & SearchDescription
          SelQuery(SQL)
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Service]")
            Item.SubItems.Add(InputGet("description", 1))
            LV2.Items.Add(Item)
          End While
          SQL = "SELECT client_id,id,date,emp_id,subject FROM tcalitem WHERE id='" & AdvancedSearchTerm & "'" & SearchDescription
          SelQuery(SQL)
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Planner]")
            Item.SubItems.Add(InputGet("subject", 1))
            LV2.Items.Add(Item)
          End While
          SQL = "SELECT client_id,id,date,emp_id,name FROM tfiles WHERE id='" & AdvancedSearchTerm & "'" & SearchDescription
          If gNewFileSyetm = False Then
            SelQuery(SQL, 0, 1)
          Else
            SelQuery(SQL)
          End If
          While slsGetRow()
            Dim Item = New ListViewItem
            Item.Text = InputGet("client_id")
            Item.SubItems.Add(InputGet("id"))
            Item.SubItems.Add(DateTimeConvert(InputGet("date")))
            Item.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id"))))
            Item.SubItems.Add("[Attached File]")
            Item.SubItems.Add(InputGet("name", 1))
            LV2.Items.Add(Item)
          End While
          LV2 = Nothing
        End If
      End If
SkipResult:
      ' Sorting by score happens only when at least one fuzzy term passed; otherwise rows stay in
      ' query order.
      If Match = True Then SortByTag()

      ' With results the splitter rises to show the list; with none it drops back so the fields
      ' fill the window.
      If lvResults.Items.Count > 0 Then SplitterBottom = False : UpdateSplitter() Else SplitterBottom = True : UpdateSplitter()
      lblTotal.Text = JStrL(lvResults.Items.Count) + " Records"
      InputCloseSelect()

      ' Height follows the result count: none keeps the height and focuses Add New Client, under 5
      ' gives 275, an open client or calendar window gives 400, and otherwise 200 + 20 per row.
      ' For example, 12 rows give 440, which the Resize handler may still cap.
      If lvResults.Items.Count = 0 Then
        btnAddNewClient.Focus()
        Exit Sub
      ElseIf lvResults.Items.Count < 5 Then
        Height = 275
      ElseIf frmClient.Visible = True Or frmCalendar.Visible = True Then
        Height = 400
      Else
        Height = 200 + lvResults.Items.Count * 20
      End If
      If lvResults.Items.Count > 0 Then lvResults.Items(0).Selected = True : lvResults.Select()
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Returns True when number occurs in str and the character right after its first occurrence is
  ''' not a digit. For example, "12" in "AB12-" gives True, and in "AB123" gives False. Only the
  ''' first occurrence is checked, and a missing number gives False.
  ''' </summary>
  Function FindNumber(ByVal str As String, ByVal number As String)
    On Error Resume Next
    Dim Len1, Pos As Long
    Dim Pos2 As Integer
    Dim SearchFor As String
    Len1 = Len(number)
    Pos = InStr(str, number)
    If Pos > 0 Then
      SearchFor = Mid(str, Pos + Len1, 1)
      For Pos2 = 0 To 9
        If JStrL(Pos2) = SearchFor Then Return False
      Next
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Runs ClickFind with its defaults. LoadForm calls it when the hosted form is in a Recent
  ''' Clients or Matching Address mode.
  ''' </summary>
  Public Sub CustomSearch()
    On Error Resume Next
    ClickFind()
  End Sub
  ''' <summary>
  ''' Sets the splitter distance, either to the top-panel minimum, or to Height minus the summary
  ''' panel and 45 pixels. For example, 600 - (30 + 45) = 525.
  ''' </summary>
  Public Sub UpdateSplitter()
    On Error Resume Next
    If SplitterBottom = False Then SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize Else SplitContainer1.SplitterDistance = Height - (PanelSummary.Height + 45)
  End Sub
  Public Sub ClickButtonFind()
    On Error Resume Next
    lblTotal.Text = JStrL(0) + " Records"
    ' A splitter above 60 pixels means the search fields are squeezed. The first Find press then
    ' only resets the height to half the main window and drops the splitter, without searching.
    If SplitContainer1.SplitterDistance < 60 Then Me.Height = frmMain.Height / 2 : SplitterBottom = True : UpdateSplitter() : Exit Sub
    ' Mode 0 makes the hosted form build an ordinary field search, not a Recent Clients or
    ' Matching Address query.
    If gHTMLMode = False Then CustomContainer1.CustomForm1.CustomSearchMode = 0
    ClickFind()
  End Sub

  Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
    On Error Resume Next
    ClickButtonFind()
  End Sub
  Public Sub SortByTag()
    On Error Resume Next
    ' Sorts ascending and passes -1 as the sorter column, not a real column index; it is used
    ' after fuzzy matching, when each item's Tag holds its score total.
    lvResults.ListViewItemSorter = New clsListviewSorter(-1, SortOrder.Ascending)
    lvResults.Sort()
  End Sub
  Private Sub lvResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvResults.Click
    On Error Resume Next
    SelectResult()
  End Sub
  ''' <summary>
  ''' The first click sorts ascending. Clicking the same column again sorts descending if its header
  ''' shows "&gt; "; otherwise ascending. For example, "Name" becomes "&gt; Name", then "&lt; Name",
  ''' then "&gt; Name". The old header loses its two-character prefix before the new one is marked.
  ''' </summary>
  Private Sub lvResults_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvResults.ColumnClick
    On Error Resume Next
    Dim clickedCol As ColumnHeader = Me.lvResults.Columns(e.Column)
    Dim SortMode As SortOrder
    If Me.m_SortingColumn Is Nothing Then
      SortMode = SortOrder.Ascending
    Else
      If clickedCol.Equals(m_SortingColumn) Then
        If m_SortingColumn.Text.StartsWith("> ") Then
          SortMode = SortOrder.Descending
        Else
          SortMode = SortOrder.Ascending
        End If
      Else
        SortMode = SortOrder.Ascending
      End If
      m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
    End If
    m_SortingColumn = clickedCol
    If SortMode = SortOrder.Ascending Then
      m_SortingColumn.Text = "> " + m_SortingColumn.Text
    Else
      m_SortingColumn.Text = "< " + m_SortingColumn.Text
    End If
    Me.lvResults.ListViewItemSorter = New clsListviewSorter(e.Column, SortMode)
    lvResults.Sort()
  End Sub
  ''' <summary>
  ''' Opens the selected result. The numeric value of sub-item 0 becomes clientType, sub-item 1
  ''' becomes the record id, and for type 1 sub-item 2 is read as a date. With several rows
  ''' selected, the last one wins.
  ''' </summary>
  Sub SelectResult()
    On Error Resume Next
    gGenericFilterDate = ""
    gLaunchServiceName = ""
    WaitCursor(True)
    If Visible = True Then
      Dim SelectedItem As Integer
      Dim clientType As Long
      Dim ClientIDSELECTED As String = ""
      Dim DateValue As Date
      For Each SelectedItem In lvResults.SelectedIndices
        clientType = Val(lvResults.Items(SelectedItem).SubItems(0).Text)
        ClientIDSELECTED = lvResults.Items(SelectedItem).SubItems(1).Text
        frmClient.FindSelectedID = Val(ClientIDSELECTED)
        If clientType = 1 Then DateValue = Date.Parse(lvResults.Items(SelectedItem).SubItems(2).Text)
      Next
      gEditMode = 0
      ' A type of 0 during Advanced Search opens the calendar on the chosen record instead of the
      ' client form.
      If clientType = 0 And cmbSearchOptions.Text = "Advanced Search" Then
        frmCalendar.SelectedID = Val(ClientIDSELECTED)
        frmMain.ShowCalendar()
        ' Unless "stay open" is ticked, each successful selection hides the window.
        If CheckBoxStayOpen.Checked = False Then
          Me.Hide() : UpdateWindows()
        End If
      Else
        If clientType = 1 Then
          ' Type 1 rows need the A006 right and carry their date into gGenericFilterDate as
          ' yyyy-MM-dd.
          If AccessLevelCheck("A006") = False Then Exit Sub
          Dim myDateTime As Date
          myDateTime = Date.Parse(lvResults.Items(SelectedItem).SubItems(2).Text)
          gGenericFilterDate = Format(myDateTime, "yyyy-MM-dd")
        End If
        gClientClick = True
        ' LinkType 0 replaces the client view; otherwise the chosen value is saved into the
        ' related-clients group or calendar entry that opened this search.
        If LinkType = 0 Then
          frmClient.Hide()
          frmRelatedClients.Close()
          If clientType = 1 Then
            DateTimeNow()
            gGenericFilterDate = Format(DateValue, "yyyy-MM-dd")
            gGeneric = 1
          Else
            gGeneric = 0
          End If
          ShowClient(clientType)
          If CheckBoxStayOpen.Checked = False Then Me.Hide() : UpdateWindows()
        Else
          If frmRelatedClients.Visible = True Then
            If gClientID <> clientType And clientType <> 0 Then
              gIDSelected = clientType
            End If
            frmRelatedClients.SaveToClientGroup()
          End If
          If frmCalendar.Visible = True Then
            gIDSelected = clientType
            frmCalendar.SaveClientDetails()
          End If
          If CheckBoxStayOpen.Checked = False Then Me.Hide() : UpdateWindows()
        End If
      End If
    End If
  End Sub
  Private Sub lvResults_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lvResults.KeyDown
    On Error Resume Next
    If e.KeyCode = Keys.Return Then SelectResult()
  End Sub
  Private Sub lvResults_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lvResults.KeyPress
  End Sub
  Private Sub lvResults_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvResults.SelectedIndexChanged
  End Sub

  Private Sub SplitContainer1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
    On Error Resume Next
    UpdateSizePos()
  End Sub

  Private Sub SplitContainer1_Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Panel1.Paint

  End Sub
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub
  ''' <summary>
  ''' Decides whether the current user may read a form. Its encoded read list allows access when it
  ''' is empty, is "0", contains "[-1]", or contains the user's id in brackets; level 1 users are
  ''' always allowed. For example, employee 7 and "[3][7]" give True. A missing form leaves the list
  ''' empty, which allows access.
  ''' </summary>
  Function CheckReadForm(ByVal Name As String)
    On Error Resume Next
    Dim SQL, employee As String
    SQL = "SELECT * FROM tform WHERE formname='" + InputEncrypt(Name, 2) + "'"
    SelQuery(SQL)
    employee = ""
    If slsGetRow() Then employee = InputGet("read", 2)
    InputCloseSelect()
    If gAccessLevel = 1 Or (InStr(employee, "[-1]") > 0 Or Len(employee) = 0 Or employee = "0" Or InStr(employee, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(employee, "[-2]") > 0 And gAccessLevel = 1) Then
      CheckReadForm = True
    Else
      CheckReadForm = False
    End If
  End Function
  ''' <summary>
  ''' Rebuilds the hosted search form only when the selected form name or client filter differs from
  ''' the last build, so picking the same entry again keeps the typed criteria.
  ''' </summary>
  Sub UpdateForm()
    On Error Resume Next
    If gHTMLMode = False Then
      If CustomContainer1.CustomForm1.FormName <> cmbSearchOptions.Text Or CustomContainer1.CustomForm1.ClientFilterID <> LastClientFilterID Then
        LastClientFilterID = CustomContainer1.CustomForm1.ClientFilterID
        CustomContainer1.CustomForm1.DeleteAllFileds()
        CustomContainer1.Visible = False
        ' A user without read access is sent back to Client Details with a message, and that form
        ' is built instead.
        If gAccessLevel <> 1 And CheckReadForm(cmbSearchOptions.Text) = False Then
          cmbSearchOptions.Text = "Client Details"
          MsgBox("You do not have access to this Service.")
        End If
        ' Client, Organization and Employee searches all use the Client Details form, with filter
        ' ids 1, 2 and 3 that ClickFind compares with each row's client_type. Other entries load
        ' as type 2 forms.
        If cmbSearchOptions.Text = "Client Details" Then
          CustomContainer1.CustomForm1.ClientFilterID = 1
          ShowSearchForm(1, GetIDCodeFromFN(cmbSearchOptions.Text))
        ElseIf cmbSearchOptions.Text = "Organization" Then
          CustomContainer1.CustomForm1.ClientFilterID = 2
          ShowSearchForm(1, GetIDCodeFromFN("Client Details"))
        ElseIf cmbSearchOptions.Text = "Employee" Then
          CustomContainer1.CustomForm1.ClientFilterID = 3
          ShowSearchForm(1, GetIDCodeFromFN("Client Details"))
        Else
          ShowSearchForm(2, GetIDCodeFromFN(cmbSearchOptions.Text))
        End If
        ' The container stays at 0x0 while it becomes visible. It gets its saved size back before
        ' the form reloads, whose fields and split take their places from its width. gNoReset is
        ' True only around the Visible change.
        Dim BackUpW As Integer = CustomContainer1.Width
        Dim BackUpH As Integer = CustomContainer1.Height
        CustomContainer1.Width = 0
        CustomContainer1.Height = 0
        Application.DoEvents()
        gNoReset = True
        CustomContainer1.Visible = True
        gNoReset = False
        CustomContainer1.Width = BackUpW
        CustomContainer1.Height = BackUpH
        CustomContainer1.CustomForm1.LoadForm()
        CustomContainer1.Reposition()
        Application.DoEvents()
      End If
    End If
  End Sub
  ''' <summary>
  ''' Reacts to the search-type combo. The pseudo-entries run a one-off search, Advanced Search
  ''' swaps in the filter panel, and any other entry loads its form.
  ''' </summary>
  Sub LoadSearch()
    On Error Resume Next
    pnlExtra.Visible = False
    cmbActivity.Visible = False
    lblActivity.Visible = False
    chkGroup.Visible = False
    ' Recent Clients and Matching Address are not forms. They set a CustomSearchMode (1 or 2),
    ' switch to Client Details, search once and reset the mode to 0. Setting the combo text can
    ' itself fire SelectedIndexChanged and run LoadSearch for Client Details.
    If cmbSearchOptions.Text = "Recent Clients" Then
      If gHTMLMode = False Then CustomContainer1.CustomForm1.CustomSearchMode = 1
      cmbSearchOptions.Text = "Client Details"
      UpdateForm()
      ClickFind()
      If gHTMLMode = False Then CustomContainer1.CustomForm1.CustomSearchMode = 0
    ElseIf cmbSearchOptions.Text = "Matching Address" Then
      If gHTMLMode = False Then
        ' Matching Address compares against the open client, so it needs frmClient shown with a
        ' saved record (ID not 0).
        If frmClient.Visible = False Or frmClient.CustomContainer1.CustomForm1.ID = 0 Then
          MsgBox("You must first select a Client.")
          cmbSearchOptions.Text = "Client Details"
          Exit Sub
        End If
      End If
      If gHTMLMode = False Then
        CustomContainer1.CustomForm1.CustomSearchMode = 2
      End If
      cmbSearchOptions.Text = "Client Details"
      UpdateForm()
      ClickFind()
      If gHTMLMode = False Then
        CustomContainer1.CustomForm1.CustomSearchMode = 0
      End If
    ElseIf cmbSearchOptions.Text = "Advanced Search" Then
      cmbActivity.Visible = False
      lblActivity.Visible = False
      ' Each advanced type hides the hosted form, puts pnlExtra in its place and relabels the text
      ' box. Case Note and Planner offer existing titles or subjects as free-text suggestions,
      ' Resource and User limit input to the list, and Attached File has no suggestions.
      If cmbAdvancedSearch.Text = "Case Note" Then
        If gHTMLMode = False Then
          CustomContainer1.Visible = False
          pnlExtra.Left = CustomContainer1.Left
          pnlExtra.Top = CustomContainer1.Top
        End If
        pnlExtra.Visible = True
        pnlExtra.SendToBack()
        lblExtraSearch.Text = "Case Note Title"
        lblExtraSearch.Left = cmbExtraSearch.Left - lblExtraSearch.Width - 5
        cmbExtraSearch.Items.Clear()
        SelQuery("SELECT DISTINCT title FROM tcasenote")
        While slsGetRow()
          cmbExtraSearch.Items.Add(InputGet("title", 1))
        End While
        cmbExtraSearch.AutoCompleteMode = AutoCompleteMode.None
        cmbExtraSearch.DropDownStyle = ComboBoxStyle.DropDown
        cmbExtraSearch.AutoCompleteSource = AutoCompleteSource.None
        cmbExtraSearch.Text = ""
      ElseIf cmbAdvancedSearch.Text = "Resource" Then
        If gHTMLMode = False Then
          CustomContainer1.Visible = False
          pnlExtra.Left = CustomContainer1.Left
          pnlExtra.Top = CustomContainer1.Top
        End If
        pnlExtra.Visible = True
        pnlExtra.SendToBack()
        lblExtraSearch.Text = "Resource Name"
        lblExtraSearch.Left = cmbExtraSearch.Left - lblExtraSearch.Width - 5
        cmbExtraSearch.Items.Clear()
        SelQuery("SELECT DISTINCT resourcename FROM tresources")
        While slsGetRow()
          cmbExtraSearch.Items.Add(InputGet("resourcename", 1))
        End While
        cmbExtraSearch.AutoCompleteMode = AutoCompleteMode.Append
        cmbExtraSearch.DropDownStyle = ComboBoxStyle.DropDownList
        cmbExtraSearch.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbExtraSearch.Text = ""
      ElseIf cmbAdvancedSearch.Text = "Planner" Then
        If gHTMLMode = False Then
          CustomContainer1.Visible = False
          pnlExtra.Left = CustomContainer1.Left
          pnlExtra.Top = CustomContainer1.Top
        End If
        pnlExtra.Visible = True
        pnlExtra.SendToBack()
        lblExtraSearch.Text = "Subject"
        lblExtraSearch.Left = cmbExtraSearch.Left - lblExtraSearch.Width - 5
        cmbExtraSearch.Items.Clear()
        SelQuery("SELECT DISTINCT subject FROM tcalitem")
        While slsGetRow()
          Dim gText = InputGet("subject", 1)
          If IsNothing(gText) = False Then
            cmbExtraSearch.Items.Add(gText)
          End If
        End While
        cmbExtraSearch.AutoCompleteMode = AutoCompleteMode.None
        cmbExtraSearch.DropDownStyle = ComboBoxStyle.DropDown
        cmbExtraSearch.AutoCompleteSource = AutoCompleteSource.None
        cmbExtraSearch.Text = ""
      ElseIf cmbAdvancedSearch.Text = "User" Then
        If gHTMLMode = False Then
          CustomContainer1.Visible = False
          pnlExtra.Left = CustomContainer1.Left
          pnlExtra.Top = CustomContainer1.Top
        End If
        pnlExtra.Visible = True
        pnlExtra.SendToBack()
        lblExtraSearch.Text = "User Name"
        lblExtraSearch.Left = cmbExtraSearch.Left - lblExtraSearch.Width - 5
        cmbExtraSearch.Items.Clear()
        SelQuery("SELECT * FROM temployee WHERE active='" + InputEncrypt("-1", 2) + "'")
        While slsGetRow()
          ' One account, matched by its decoded username, is left out of the user list.
          If InputGet("username", 2) <> "admin999" Then
            cmbExtraSearch.Items.Add(InputGet("displayname", 2))
          End If
        End While
        cmbExtraSearch.AutoCompleteMode = AutoCompleteMode.Append
        cmbExtraSearch.DropDownStyle = ComboBoxStyle.DropDownList
        cmbExtraSearch.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbExtraSearch.Text = ""
      ElseIf cmbAdvancedSearch.Text = "Attached File" Then
        If gHTMLMode = False Then
          CustomContainer1.Visible = False
          pnlExtra.Left = CustomContainer1.Left
          pnlExtra.Top = CustomContainer1.Top
        End If
        pnlExtra.Visible = True
        pnlExtra.SendToBack()
        cmbExtraSearch.Items.Clear()
        lblExtraSearch.Text = "File Name"
        lblExtraSearch.Left = cmbExtraSearch.Left - lblExtraSearch.Width - 5
        cmbExtraSearch.AutoCompleteMode = AutoCompleteMode.None
        cmbExtraSearch.DropDownStyle = ComboBoxStyle.DropDown
        cmbExtraSearch.AutoCompleteSource = AutoCompleteSource.None
        cmbExtraSearch.Text = ""
      End If
    Else
      If gHTMLMode = False Then _
      CustomContainer1.Visible = True
      UpdateForm()
      ' The group checkbox is offered only for type 2 forms.
      If CustomContainer1.CustomForm1.FormType = 2 Then chkGroup.Visible = True
    End If
  End Sub


  ''' <summary>
  ''' Owner-draws the type combo. Selected items keep the system background; "Client Details" is
  ''' filled white, the other built-in entries gold, and form entries light cyan. Text is white when
  ''' the state is exactly Selected or ComboBoxEdit, and black otherwise.
  ''' </summary>
  Private Sub cmbSearchOptions_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbSearchOptions.DrawItem
    On Error Resume Next
    e.DrawBackground()
    e.DrawFocusRectangle()
    If e.Index >= 0 Then
      Dim clrItem As Color
      clrItem = CType(CType(sender, ComboBox).Items(e.Index), Color)
      Dim r As New Rectangle(2, e.Bounds.Top + 2, e.Bounds.Height, e.Bounds.Height - 5)
      Dim B As Brush = Brushes.White

      e.DrawBackground()
      e.DrawFocusRectangle()
      If e.State = DrawItemState.Selected Or e.State = DrawItemState.ComboBoxEdit Then
        B = Brushes.White
      Else
        B = Brushes.Black
      End If
      Dim TextString As String = CType(sender, ComboBox).Items(e.Index)


      If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then

      ElseIf TextString = "Client Details" Then
        e.Graphics.FillRectangle(New SolidBrush(Color.White), e.Bounds)
      ElseIf TextString = "Client Details" Or TextString = "Employee" Or TextString = "Recent Clients" Or TextString = "Matching Address" Or TextString = "Organization" Or TextString = "Advanced Search" Then
        e.Graphics.FillRectangle(New SolidBrush(Color.Gold), e.Bounds)
      Else
        e.Graphics.FillRectangle(New SolidBrush(Color.LightCyan), e.Bounds)
      End If
      ' Centres the text vertically: for an item 20 pixels high and a 14-pixel font, it is drawn 3
      ' pixels below the item's top.
      e.Graphics.DrawString(CType(sender, ComboBox).Items(e.Index), CType(sender, ComboBox).Font, B, 5, (e.Bounds.Height - CType(sender, ComboBox).Font.Height) \ 2 + e.Bounds.Top)
    End If
  End Sub

  Private Sub cmbSearchOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSearchOptions.SelectedIndexChanged
    On Error Resume Next
    ' Ignored while the window is preloading, or while LoadForm changes the combo, and when the
    ' window is hidden.
    If PreLoad = 0 And Visible = True Then LoadSearch()
  End Sub
  ''' <summary>
  ''' On each show, except during a preload, the window resets: the group box is cleared, the report
  ''' button depends on the LV01 right, the height is half the main window, and the search form
  ''' reloads. On hide, the combo selection and text are cleared.
  ''' </summary>
  Private Sub frmFind_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
    On Error Resume Next
    If Visible = True And gPreloading = 0 Then
      chkGroup.Visible = False
      chkGroup.Checked = False
      If gAccessLevel = 1 Or AccessLevelCheck("LV01", False) = True Then
        btnReport.Visible = True
      Else
        btnReport.Visible = False
      End If
      Me.Height = frmMain.Height / 2
      lvResults.Items.Clear()
      LoadForm()
      UpdateWindows()
      If gHTMLMode = False Then
        ' A pending custom search ran inside LoadForm, so the splitter is raised to show its
        ' results.
        If CustomContainer1.CustomForm1.CustomSearchMode > 0 Then
          SplitterBottom = False
          UpdateSplitter()
        End If
        CustomContainer1.CustomForm1.SplitContainer1.SplitterDistance += SplitChnage
      End If
      SplitChnage = 1 - SplitChnage
      CustomContainer1.CustomForm1.Check()
      WaitCursor(False)
    End If
    If Visible = False Then
      cmbSearchOptions.SelectedIndex = -1
      cmbSearchOptions.Text = ""
      lvResults.SelectedItems.Clear()
    End If
  End Sub
  Private Sub chkStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStart.CheckedChanged
    On Error Resume Next
    ' ClickFind tests the pickers' Visible state, not the checkboxes, so these handlers are what
    ' switch each date bound on and off.
    If chkStart.Checked Then DateTimeStart.Visible = True Else DateTimeStart.Visible = False
  End Sub
  Private Sub chkEnd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnd.CheckedChanged
    On Error Resume Next
    If chkEnd.Checked Then DateTimeEnd.Visible = True Else DateTimeEnd.Visible = False
  End Sub
  Private Sub cmbExtraSearch_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbExtraSearch.KeyUp
    On Error Resume Next
    AutoCompleteCombo_KeyUp(cmbExtraSearch, e)
  End Sub
  Private Sub cmbExtraSearch_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbExtraSearch.Leave
    On Error Resume Next
    AutoCompleteCombo_Leave(cmbExtraSearch)
  End Sub
  Private Sub cmbExtraSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbExtraSearch.SelectedIndexChanged

  End Sub

  Private Sub btnContacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContacts.Click
    On Error Resume Next
    If AccessLevelCheck("A004") = False Then Exit Sub
    ' Contacts need the A004 right and at least one listed record, judged from the total label's
    ' text.
    If lblTotal.Text = JStrL(0) + " Records" Or lblTotal.Text = "0" Then
      MsgBox("There are no records")
      Exit Sub
    End If
    frmContact.Source = 1
    frmContact.ShowDialog(Me)
  End Sub

  Private Sub cmbAdvancedSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAdvancedSearch.SelectedIndexChanged
    On Error Resume Next
    ' Advanced sub-type changes reload the panel only under Advanced Search and outside
    ' UpdateCombo, which clears gStopSearchLoad when it finishes.
    If PreLoad = 0 And cmbSearchOptions.Text = "Advanced Search" And gStopSearchLoad = False Then LoadSearch()
  End Sub
  Private Sub btnHelp_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
    On Error Resume Next
    LaunchHelp("h_searchpanel.html")
  End Sub
  ''' <summary>
  ''' Opens the table editor for the current search. gEditTable is cleared, ClickFind(True) runs
  ''' with raw values, and the editor opens only if gEditTable is non-empty afterwards. Then the
  ''' ordinary search is re-run.
  ''' </summary>
  Public Sub ClickTableView()
    gEditTable = ""
    frmEditMode.ModeAddClient = 0
    frmClient.Visible = False
    If frmRelatedClients.Visible Then frmRelatedClients.Close()
    ClickFind(True)
    If gEditTable.Length > 0 Then
      If gHTMLMode = False Then frmEditMode.ClientFilterID = CustomContainer1.CustomForm1.ClientFilterID
      If frmEditMode.Visible = False Then frmEditMode.ShowDialog()
      ClickButtonFind()
    Else
      MsgBox("Table View is only available for Client and Service Records.")
    End If
  End Sub
  Private Sub btnReport_Click(sender As Object, e As EventArgs) Handles btnReport.Click
    ClickTableView()
  End Sub

  ''' <summary>
  ''' Passes the chosen activity to ServiceTypeDropDown for the hosted form's service-type edit box.
  ''' </summary>
  Private Sub cmbActivity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbActivity.SelectedIndexChanged
    With CustomContainer1.CustomForm1.CF_ServiceType
      ServiceTypeDropDown(.cmbEdit, cmbActivity.Text)
    End With
  End Sub

  Private Sub CustomContainer1_Load_1(sender As Object, e As EventArgs) Handles CustomContainer1.Load


  End Sub
End Class

''' <summary>
''' A client picker that keeps its choice in ClientList as comma-separated "[id]" tokens and can
''' save that choice as a named group in tgroups. On load it fills the combo box with "ALL", the
''' stored groups and four FormName entries, then reloads the clients already in ClientList as
''' checked items. Changing the combo or pressing Find rebuilds the list through ClickDropDown,
''' which reaches FillSearch directly or through GetClientsFromService and IdFilter. IDs records
''' every client id already shown, so FillSearch adds each client at most once until the list is
''' cleared again. Closing, Done and Find all call GetClientsSelected, which rewrites ClientList
''' from the checked items and, when the combo text counts as a group name, inserts or updates that
''' group's row.
''' </summary>
Public Class frmSelectClient
    ''' <summary>
    ''' Holds tokens such as "[12],[40]"; it must be set to a non-Nothing string before Load,
    ''' because FillExsistingClients reads its Length.
    ''' </summary>
    Public ClientList As String
    Public idcode As String
    Public FormName As String
    Private IDs As New List(Of Long)

    Public GroupName As String

    Private Sub frmSelectClient_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The result is not used here, so the form still closes when GetClientsSelected returns
        ' False.
        GetClientsSelected()
    End Sub
    Private Sub UpdateCombo()
        ' IsGroup and GetClientsFromService compare the combo text against these exact strings, so
        ' the wording of the four FormName entries must stay in step with them.
        cmbSelectType.Items.Clear()
        cmbSelectType.Items.Add("ALL")
        SelQuery("SELECT * FROM tgroups", 0, 0)
        Do While slsGetRow() = True
            cmbSelectType.Items.Add(InputGet("group_name", 1))
        Loop
        cmbSelectType.Items.Add(FormName)
        cmbSelectType.Items.Add(FormName & " - 1 Month")
        cmbSelectType.Items.Add(FormName & " - 6 Months")
        cmbSelectType.Items.Add(FormName & " - 12 Months")
    End Sub
    ''' <summary>
    ''' The two bracketed placeholders come first; GetClientsSelected rejects names containing
    ''' brackets, so a placeholder can never be saved as a group.
    ''' </summary>
    Public Sub GetGroups(ByRef sender As ComboBox)
        sender.Items.Clear()
        sender.Items.Add("[Select Group]")
        sender.Items.Add("[Create Group]")
        SelQuery("SELECT * FROM tgroups", 0, 0)
        Do While slsGetRow() = True
            sender.Items.Add(InputGet("group_name", 1))
        Loop
        sender.Text = "[Select Group]"
    End Sub
    Public Sub SelectGroup(ByVal GroupName As String)
        ' group_name is stored in its InputEncrypt form, so the lookup encodes the trimmed name
        ' instead of comparing plain text; when several rows match, the last one read sets
        ' ClientList, and when none match, ClientList is left as it was.
        SelQuery("SELECT * FROM tgroups WHERE group_name='" & InputEncrypt(Trim(GroupName), 1) & "'", 0, 0)
        Do While slsGetRow() = True
            ClientList = InputGet("client_list", 1)
        Loop
    End Sub
    Private Sub frmSelectClient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckedListBox1.Items.Clear()
        IDs.Clear()
        UpdateCombo()

        txtFirstName.Text = ""
        txtLastName.Text = ""
        FillExsistingClients()
    End Sub
    Sub FillExsistingClients()
        ' An empty ClientList loads nothing.
        If ClientList.Length > 0 Then
            Dim strSearch As String = IdFilter(ClientList)
            FillSearch(strSearch, True)
        End If
    End Sub
    ''' <summary>
    ''' Example: "[12],[ 40 ],[x]" yields "12", " 40 " and "x"; after trimming, "x" fails TryParse
    ''' and is dropped, giving "id='12' OR id='40'". Input with no valid token gives "".
    ''' </summary>
    Private Function IdFilter(ByVal list As String) As String
        Dim parts As New List(Of String)
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(list, "\[([^\[\]]*)\]")
            Dim id As Long
            If Long.TryParse(Trim(m.Groups(1).Value), id) Then
                parts.Add("id='" & id.ToString() & "'")
            End If
        Next
        Return String.Join(" OR ", parts)
    End Function
    ''' <summary>
    ''' strSearch is inserted as the whole WHERE clause. Rows arrive in descending order of
    ''' f_c4f58b67f8629, but each one is inserted at index 0, so the list ends up ascending.
    ''' </summary>
    Public Sub FillSearch(ByVal strSearch As String, ByVal check As Boolean)
        Try
            If Trim(strSearch).Length > 0 Then
                SelQuery("SELECT * FROM tclientdetails WHERE " & strSearch & " ORDER BY f_c4f58b67f8629 DESC", 0, 0)
                Do While slsGetRow() = True
                    Dim ID As Long = InputGet("id", 0)
                    If IDs.Contains(ID) Then
                    Else
                        ' The id opens each item's text, so GetClientsSelected can read it back
                        ' with Val, which stops at the first comma ("12, Ann, …" gives 12).
                        Dim Full As String = JStrL(ID)
                        Dim first As String = InputGet("f_c4f58ac347409", 1)
                        Dim last As String = InputGet("f_c4f58b67f8629", 1)
                        Full &= ", " & first
                        Full &= ", " & last
                        Full &= ", " & InputGet("f_c4f782901bf10", 1)

                        Dim ft As String = InputGet("f_c4f58c79dc989", 0)
                        If ft.Length > 0 Then
                            Try
                                Dim tdate As Date = Date.Parse(ft)
                                ' DateDiff counts year boundaries crossed, so the age is reduced
                                ' by one when this year's birthday is still ahead; a date that
                                ' fails to parse is skipped and no date is appended.
                                Dim age As Integer = DateDiff(DateInterval.Year, tdate, Date.Now)
                                If Date.Now.Date < tdate.Date.AddYears(age) Then age -= 1
                                Full &= ", " & Format(tdate, "yyyy-MM-dd") & " (" & JStrL(age) & ")"
                            Catch ex As Exception

                            End Try

                        End If

                        ' When check is True every new row is added. Otherwise a row is kept only
                        ' if each name box has at most one character or its SimilarEdits score
                        ' against that row's name is below 3.
                        If (((SimilarEdits(first, txtFirstName.Text) < 3 Or Trim(txtFirstName.Text).Length <= 1) And (SimilarEdits(last, txtLastName.Text) < 3 Or Trim(txtLastName.Text).Length <= 1)) Or check = True) Then
                            CheckedListBox1.Items.Insert(0, Full)
                            ' The new item was inserted at index 0, so index 0 is the item being
                            ' checked.
                            CheckedListBox1.SetItemChecked(0, check)

                            IDs.Add(ID)
                        End If
                    End If
                Loop
            End If
            ' The count is refreshed even when strSearch is blank and no query ran; if an
            ' exception occurs, its message is shown and the rows added so far stay in the list.
            UpdateCount()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checked items are written in list order, so checked items "12, …" and "40, …" give
    ''' "[12],[40]". It returns False only for an invalid group name, and by then ClientList has
    ''' already been rewritten.
    ''' </summary>
    Public Function GetClientsSelected()
        ClientList = ""
        For n = 0 To CheckedListBox1.Items.Count - 1
            If CheckedListBox1.GetItemChecked(n) = True Then
                If ClientList.Length > 0 Then
                    ClientList &= ","
                End If
                ClientList &= "[" & JStrL(Val(CheckedListBox1.Items(n))) & "]"
            End If
        Next
        ' Any text other than "ALL", the plain form-name entry and the three period entries is treated as a group name,
        ' including a name typed into the combo box.
        If IsGroup() = True Then
            GroupName = Trim(cmbSelectType.Text)
            ' Names that are empty or contain a bracket are refused, which also blocks the
            ' placeholders added by GetGroups.
            If GroupName.Length = 0 Or GroupName.Contains("[") Or GroupName.Contains("]") Then
                MsgBox("Please enter a Group Name")
                Return False
            Else
                SelQuery("SELECT * FROM tgroups WHERE group_name='" & InputEncrypt(GroupName, 1) & "'", 0, 0)
                ' Counting the matches decides between inserting a new group row and updating the
                ' client_list of the existing rows.
                Dim found As Integer = 0
                Do While slsGetRow() = True
                    found += 1
                Loop
                If found = 0 Then
                    InputClear("tgroups")
                    InputAdd(DateTimeNow(), "date", 0)
                    InputAdd(GroupName, "group_name", 1)
                    InputAdd("", "unidentified_clients", 1)
                    InputAdd(ClientList, "client_list", 1)
                    InputUpdate()
                Else
                    ExeQuery("UPDATE tgroups SET client_list='" & InputEncrypt(ClientList, 1) & "' WHERE group_name='" & InputEncrypt(GroupName, 1) & "'", 0)
                End If
            End If
        End If
        Return True
    End Function
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' A successful Done closes the form, which raises FormClosing and runs GetClientsSelected
        ' a second time; that second pass finds the group row and updates it.
        If GetClientsSelected() = False Then
            Exit Sub
        Else
            Me.Close()
        End If
    End Sub
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' The current checks are saved into ClientList first, so ClickDropDown reloads them as
        ' checked before it adds the search results.
        GetClientsSelected()
        ClickDropDown(True)
    End Sub
    Private Sub CheckedListBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox1.DoubleClick
        UpdateCount()
    End Sub
    ''' <summary>
    ''' The new check state is applied only after ItemCheck is raised, which is why the
    ''' selection-change handlers also recount.
    ''' </summary>
    Private Sub CheckedListBox1_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        UpdateCount()
    End Sub
    Public Sub UpdateCount()
        Dim found As Integer = 0
        For n = 0 To CheckedListBox1.Items.Count - 1
            ' Only fully Checked items are counted; Indeterminate items are not.
            If CheckedListBox1.GetItemCheckState(n) = CheckState.Checked Then
                found += 1
            End If
        Next
        lblCount.Text = "Client Count: " & JStrL(found)
    End Sub
    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        UpdateCount()
    End Sub
    Function IsGroup()
        ' The match is exact and untrimmed, so text such as "ALL " with a trailing space counts as
        ' a group.
        Select Case cmbSelectType.Text
            Case FormName
                Return False
            Case FormName & " - 1 Month"
                Return False
            Case FormName & " - 6 Months"
                Return False
            Case FormName & " - 12 Months"
                Return False
            Case "ALL"
                Return False
            Case Else
                Return True
        End Select
    End Function
    ''' <summary>
    ''' A group name returns that group's stored client_list straight away. For the three period
    ''' entries, rows are limited to those dated on or after that many months before now. "ALL" and
    ''' plain FormName apply no date limit.
    ''' </summary>
    Function GetClientsFromService()
        Dim dt As DateTime = DateTime.Now
        Dim sdt As String
        Dim query As String = "SELECT * FROM tgservice WHERE form_idcode='" & InputEncrypt(idcode, 2) & "' AND (group_clients IS NOT NULL OR group_clients<>'')"
        Select Case cmbSelectType.Text
            Case FormName & " - 1 Month"
                dt = dt.AddMonths(-1)
                sdt = Format(dt, "yyyy-MM-dd HH:mm:ss")
                query &= " AND date>='" & sdt & "'"
            Case FormName & " - 6 Months"
                dt = dt.AddMonths(-6)
                sdt = Format(dt, "yyyy-MM-dd HH:mm:ss")
                query &= " AND  date>='" & sdt & "'"
            Case FormName & " - 12 Months"
                dt = dt.AddMonths(-12)
                sdt = Format(dt, "yyyy-MM-dd HH:mm:ss")
                query &= " AND  date>='" & sdt & "'"
            Case Else
                If cmbSelectType.Text = "ALL" Or cmbSelectType.Text = FormName Then

                Else
                    SelQuery("SELECT * FROM tgroups WHERE group_name='" & InputEncrypt(Trim(cmbSelectType.Text), 1) & "'")
                    Do While slsGetRow() = True
                        ClientList = InputGet("client_list", 1)
                    Loop
                    Return ClientList
                End If
        End Select
        SelQuery(query)
        Dim cl As String = ""
        SelQuery(query)
        Do While slsGetRow() = True
            Dim c As String = InputGet("group_clients")
            ' A comma is added only when both sides are non-empty, so "[1]", "" and "[2]" join to
            ' "[1],[2]".
            If cl.Length > 0 And c.Length > 0 Then
                cl &= ","
            End If
            cl &= c
        Loop
        Return cl
    End Function
    Private Sub txtFirstName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFirstName.TextChanged
        Dim oldcursor As Integer = txtFirstName.SelectionStart
        ' Only the first character is upper-cased; the cursor position is saved and restored
        ' because assigning Text moves the caret.
        txtFirstName.Text = UCase(Mid(txtFirstName.Text, 1, 1)) & Mid(txtFirstName.Text, 2)
        txtFirstName.SelectionStart = oldcursor
        txtFirstName.SelectionLength = 0
    End Sub
    Private Sub txtLastName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLastName.TextChanged
        Dim oldcursor As Integer = txtLastName.SelectionStart
        txtLastName.Text = UCase(Mid(txtLastName.Text, 1, 1)) & Mid(txtLastName.Text, 2)
        txtLastName.SelectionStart = oldcursor
        txtLastName.SelectionLength = 0
    End Sub
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' Each SetItemChecked raises ItemCheck, and UpdateCount runs once more at the end to catch
        ' the final state.
        For n = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(n, chkSelectAll.Checked)
        Next
        UpdateCount()
    End Sub
    Private Sub CheckedListBox1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedValueChanged
        UpdateCount()
    End Sub
    Private Sub btnCreateClients_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateClients.Click
        gEditTable = "tclientdetails"
        frmEditMode.ModeAddClient = 1
        If frmEditMode.Visible = False Then
            ' The dialog is opened in add-client mode only when it is not already visible;
            ' afterwards the clients it returns are appended to ClientList and the list is
            ' reloaded.
            frmEditMode.ShowDialog()
        End If
        CheckedListBox1.Items.Clear()
        IDs.Clear()
        If frmEditMode.ClientList.Length > 0 Then
            If ClientList.Length > 0 Then
                ClientList &= "," & frmEditMode.ClientList
            Else
                ClientList &= frmEditMode.ClientList
            End If

        End If
        FillExsistingClients()
    End Sub
    Private Sub cmbSelectType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectType.SelectedIndexChanged
        ClickDropDown(False)
    End Sub
    ''' <summary>
    ''' Existing ClientList clients are always loaded first, and because their ids are in IDs, later
    ''' search results cannot duplicate them.
    ''' </summary>
    Private Sub ClickDropDown(ByVal Search As Boolean)
        Dim strSearch As String = ""
        CheckedListBox1.Items.Clear()
        IDs.Clear()
        FillExsistingClients()
        If cmbSelectType.Text = "ALL" Or Search = True Then
            ' The search leaves out id 1 and matches each name box only on its upper-cased first
            ' letter, with quotes doubled; closer matching is done by FillSearch.
            strSearch = "id<>'" & 1 & "'"
            If Len(Trim(txtFirstName.Text)) > 0 Then
                strSearch &= " AND f_c4f58ac347409 LIKE '" & Replace(UCase(Mid(txtFirstName.Text, 1, 1)), "'", "''") & "%' AND client_type='1'"
            End If
            If Len(Trim(txtLastName.Text)) > 0 Then
                strSearch &= " AND f_c4f58b67f8629 LIKE '" & Replace(UCase(Mid(txtLastName.Text, 1, 1)), "'", "''") & "%' AND client_type='1'"
            End If
            FillSearch(strSearch, False)
        Else
            Dim strlist As String = GetClientsFromService()
            If strlist.Length > 0 Then
                strlist = Replace(strlist, "      ,", "")
                strSearch = IdFilter(strlist)
                ' The OR chain is wrapped in parentheses so that the name conditions added with
                ' AND apply to every id in it.
                If strSearch.Length > 0 Then strSearch = "(" & strSearch & ")"
                If Len(Trim(txtFirstName.Text)) > 0 And strSearch.Length > 0 Then
                    strSearch &= " AND f_c4f58ac347409 LIKE '" & Replace(UCase(Mid(txtFirstName.Text, 1, 1)), "'", "''") & "%' AND client_type='1'"
                End If
                If Len(Trim(txtLastName.Text)) > 0 And strSearch.Length > 0 Then
                    strSearch &= " AND f_c4f58b67f8629 LIKE '" & Replace(UCase(Mid(txtLastName.Text, 1, 1)), "'", "''") & "%' AND client_type='1'"
                End If
                FillSearch(strSearch, False)
                ' In this branch every listed item is checked, including the ones reloaded from
                ' ClientList.
                For n = 0 To CheckedListBox1.Items.Count - 1
                    CheckedListBox1.SetItemChecked(n, True)
                Next
                UpdateCount()
            End If
        End If
    End Sub
    Private Sub btnRemoveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveGroup.Click
        ' Every row with the encoded name is deleted, then the combo box is rebuilt from tgroups.
        ExeQuery("DELETE FROM tgroups WHERE group_name='" & InputEncrypt(Trim(cmbSelectType.Text), 1) & "'")
        UpdateCombo()
    End Sub
End Class

' Maintains the window that lists every client joined into the current client's link group, built
' from the tlink_client rows that share one group_id. On load it makes sure the current client has
' a link row, creating one with a new group id if needed, and resolves gLinkGroupID. UpdateList
' then rebuilds the list view from that group's rows and appends summary columns read from each
' client's tclientdetails record. Menu actions add generic partner or dependent rows, edit a row's
' relationship through the frmLinkDetails dialog, or move a client out of the group; most writes
' are followed by UpdateList and UpdateDependentsInGroup, which refresh the screen and the stored
' total_dep count. State passes through globals such as gClientID, gLinkGroupID and gIDSelected,
' and through the fields nIDPrev, ColumnNames, nColor, CurrentItem and CurrentSB, which Load,
' UpdateList and the double-click handler must set before later handlers read them.
Imports System.ComponentModel

Public Class frmRelatedClients
    ''' <summary>
    ''' Column the list is sorted by; its header text carries a two-character "&gt; " or "&lt; "
    ''' prefix, which lvLink_ColumnClick strips before it marks the next column.
    ''' </summary>
    Dim m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' aID holds the tlink_client row id of the selected row; nIDPrev is the client id captured at
    ''' Load, passed to every UpdateList call so that client's row stays highlighted.
    ''' </summary>
    Dim aID As Long, nIsPartner As Long, nIDPrev As Long
    ''' <summary>
    ''' Filled by GetSummaryColumns with ColumnCount entries; UpdateList also reuses it as
    ''' per-column autosize scratch (length, ColSizeToHeader), indexed by list column position.
    ''' </summary>
    Dim ColumnNames() As CustomForm.ColumnInfo, ColumnCount As Long
    ''' <summary>
    ''' When True, UpdateList returns at once and leaves the list untouched.
    ''' </summary>
    Public nNoLoad As Boolean = False
    ''' <summary>
    ''' F2 starts an inline edit on subitem 2 of the first selected row by way of BeginEditListItem,
    ''' which goes through the double-click handler's GENERIC and column-name checks.
    ''' </summary>
    Private Sub LV_KeyDown(sender As Object, e As KeyEventArgs) Handles lvLink.KeyDown

        If (lvLink.SelectedItems.Count = 0) Then Exit Sub

        Select Case e.KeyCode
            Case Keys.F2
                e.Handled = True
                BeginEditListItem(lvLink.SelectedItems(0), 2)
        End Select

    End Sub

    Private Sub frmRelatedClients_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

    End Sub

    ''' <summary>
    ''' Docks this form directly below frmClient when that form is visible. For example, frmClient
    ''' with Top 100 and Height 400 puts this form at Top 500. Otherwise the form is centred across
    ''' frmMain's client area at the top. The Move handler calls this, so the form snaps back
    ''' whenever it is dragged.
    ''' </summary>
    Public Sub Reposition(Optional findVisible As Boolean = True)
        On Error Resume Next

        If (frmClient.Visible) Then
            Me.Left = frmClient.Left
            Me.Top = frmClient.Top + frmClient.Height
        Else

            ' The division yields a Double that is rounded on assignment; a client area 1000 wide
            ' and a form 300 wide give Left 350.
            Me.Left = frmMain.ClientRectangle.Width / 2 - Me.Width / 2
            Me.Top = 0

        End If

    End Sub
    ''' <summary>
    ''' Returns the group_id of the client's link row and puts that row's id in kID. When no row is
    ''' found it returns 0 and kID keeps the caller's value, which is why callers pass a zeroed
    ''' variable.
    ''' </summary>
    Public Function GetLinkGroup(ID As Long, Optional ByRef kID As Long = 0)
        On Error Resume Next
        Dim tID As Long

        ' Ids of 1 or less, including the -1 that marks "nothing selected", return 0 without
        ' querying.
        If ID <= 1 Then Return 0

        tID = 0
        ' Reads through result slot 0; the select is closed below before the function returns.
        SelQuery("SELECT * FROM tlink_client WHERE client_id='" & JStrL(ID) & "'", 0, 0, True)
        If slsGetRow(0) Then
            ' Val turns a blank or missing column into 0, so "no group" and "group 0" look the
            ' same to callers.
            tID = Val(InputGet("group_id", 0, False, 0))
            kID = Val(InputGet("id", 0, False, 0))

        End If

        InputCloseSelect(0)
        GetLinkGroup = tID
    End Function
    ''' <summary>
    ''' Calls UpdateWindows on every close, whether or not any link was changed here.
    ''' </summary>
    Private Sub frmRelatedClients_FormClosing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        On Error Resume Next

        UpdateWindows()

    End Sub
    ''' <summary>
    ''' Creates a link row and a fresh group for the current client only when the client has no
    ''' tlink_client row yet, and returns True. Otherwise it writes nothing and returns False. With
    ''' Visible set, the frmLinkDetails dialog is shown first and its description and link type are
    ''' stored as well.
    ''' </summary>
    Public Function CreateRelatedGroup(Visible As Boolean)
        On Error Resume Next

        ' A count of zero rows for gClientID means the client has never been linked.
        If GetTotal("tlink_client WHERE client_id='" & JStrL(gClientID) & "'", 0, 0, True) = 0 Then
            If Visible Then
                frmLinkDetails.cmbLinkType.Enabled = True
                frmLinkDetails.ShowDialog(Me)
            End If

            InputClear("tlink_client")
            InputAdd(DateTimeNow(), "mod_date", 0, False)
            InputAdd(JStrL(gClientID), "client_id", 0, False)
            ' Overwrites the global gLinkGroupID, which Load's UpdateList call then uses; group_id
            ' is stored only when the generated id is nonzero.
            gLinkGroupID = GenerateGroupID()
            ' This link_type value is encrypted here and passed with flag 0. With Visible, a
            ' second link_type from the dialog is added after it with flag 1.
            InputAdd(InputEncrypt("Single", 1, False), "link_type", 0, False)
            If gLinkGroupID <> 0 Then InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
            If Visible Then
                InputAdd(frmLinkDetails.txtDescription.Text, "description", 1, False)
                InputAdd(frmLinkDetails.cmbLinkType.Text, "link_type", 1, False)
            End If
            InputUpdate(0, False, 0)

            WriteLog("NEW", "Related Client", gClientID, 0)

            ' Recomputes total_dep for the new group, which at this point holds only this client.
            UpdateDependentsInGroup(gLinkGroupID)

            CreateRelatedGroup = True
        Else
            If frmCustomForm.LoadFromClient Then

            End If

            CreateRelatedGroup = False

        End If
    End Function
    ''' <summary>
    ''' Rebuilds the column set: three fixed columns, then one per summary column. It then makes
    ''' sure a link row and group exist and fills the list.
    ''' </summary>
    Private Sub frmRelatedClients_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next

        Dim nColumnCount As Long, i As Long, lsv As ListView

        nIsPartner = 0

        ' Snapshot of the client the form was opened for, so later refreshes keep highlighting
        ' that client even if gClientID changes.
        nIDPrev = gClientID
        With lvLink   'configure clientlist
            lsv = lvLink
            ' ColumnNames is reset to two slots before GetSummaryColumns receives it together with
            ' ColumnCount.
            ReDim ColumnNames(1)

            lsv.Clear()
            lsv.View = View.Details
            lsv.FullRowSelect = True
            lsv.GridLines = True
            ' The fixed columns 0 to 2 match the order in which UpdateList fills each item: client
            ' id text, description in SubItems(1), link type in SubItems(2). Other handlers read
            ' those positions directly.
            lsv.Columns.Add("Client ID", 90)
            lsv.Columns.Add("Relationship", 150)
            lsv.Columns.Add("Type", 100)

            Call frmClient.CustomContainer1.CustomForm1.GetSummaryColumns(ColumnNames, ColumnCount, 0)

            For i = 0 To ColumnCount - 1
                ' The width is the header length times 10, so "Last Name" (9 characters) starts 90
                ' pixels wide before autosizing.
                lsv.Columns.Add(ColumnNames(i).Name, Len(ColumnNames(i).Name) * 10)
                ColumnNames(i).ColSizeToHeader = True
            Next i

        End With

        '''''''''''''''''''CHECK TO MAKE SURE EVERYTHING IS KOSHER

        If CreateRelatedGroup(True) = False Then
            ' When a link row already existed, its group_id is read here. When CreateRelatedGroup
            ' made one, it has already set gLinkGroupID.
            SelQuery("SELECT * FROM tlink_client WHERE client_id='" & JStrL(gClientID) & "'", 0, 0, True)
            If slsGetRow(0) Then gLinkGroupID = Val(InputGet("group_id", 0, False, 0))
            InputCloseSelect(0)
        End If

        ' A second read in case the group id is still 0, for example when GenerateGroupID returned
        ' 0 or the stored group_id was blank.
        If gLinkGroupID = 0 Then
            SelQuery("SELECT * FROM tlink_client WHERE client_id='" & JStrL(gClientID) & "'", 0, 0, True)
            If slsGetRow(0) Then gLinkGroupID = Val(InputGet("group_id", 0, False, 0))
            InputCloseSelect(0)
        End If

        UpdateList(nIDPrev)

        ' In test mode the window title shows the group id.
        If gTestInit Then Me.Text = JStrL(gLinkGroupID)

    End Sub
    ''' <summary>
    ''' Public refresh for other forms; it always highlights the client captured at Load.
    ''' </summary>
    Public Sub UpdateRList()
        On Error Resume Next

        UpdateList(nIDPrev)
    End Sub
    ''' <summary>
    ''' Loops over every link row for the client, so the ByRef outputs end up with the values of the
    ''' last row read. When there is no row, they keep whatever the caller passed in.
    ''' </summary>
    Public Sub GetLinkDetails(ID As Long, ByRef LinkID As String, ByRef GroupID As String, ByRef Description As String, ByRef nType As String)
        SelQuery("SELECT * FROM tlink_client WHERE client_id='" & JStrL(ID) & "' ", 0, 0, True)
        While slsGetRow(0)
            LinkID = InputGet("id", 0, False, 0)
            GroupID = InputGet("group_id", 0, False, 0)
            Description = InputGet("description", 1, False, 0)
            nType = InputGet("link_type", 1, False, 0)
        End While

    End Sub
    ''' <summary>
    ''' Adds up the GENERIC rows, counting each as the number in its Relationship column but at
    ''' least 1. A generic partner with a blank description counts 1 and generic dependents showing
    ''' "3" count 3, for a total of 4.
    ''' </summary>
    Public Function GetGenericCount()
        Dim nTotal As Integer, i As Integer

        nTotal = 0
        For i = 0 To lvLink.Items.Count - 1
            If lvLink.Items(i).Text = "GENERIC" Then nTotal = nTotal + Math.Max(1, Val(lvLink.Items(i).SubItems(1).Text))    'add up all the counts for this related group link
        Next i
        GetGenericCount = nTotal
    End Function
    ''' <summary>
    ''' Rebuilds lvLink from every row of gLinkGroupID; CID only chooses which row to highlight. It
    ''' then sets the count label, appends the tclientdetails summary cells, autosizes the columns
    ''' and toggles frmClient's picActive.
    ''' </summary>
    Private Sub UpdateList(CID As Long)
        On Error Resume Next

        Dim r As ListViewItem, i As Integer, j As Integer
        Dim nValue As String, ColumnIndex As Long, LinkType As String
        Dim nTotal As Long, nTest As Long

        If (nNoLoad) Then Return

        lvLink.Items.Clear()
        nTotal = 0
        ' Both generic menus are re-enabled on each rebuild; the partner menu is disabled again
        ' below if the group already has a generic partner.
        AddGenericPartnerToolStripMenuItem.Enabled = True
        AddGenericDependentsToolStripMenuItem.Enabled = True
        SelQuery("SELECT * FROM tlink_client WHERE group_id='" & JStrL(gLinkGroupID) & "' ", 0, 0, True)
        Do While slsGetRow(0)
            r = New ListViewItem
            ' The Tag holds the tlink_client row id that the edit, remove and inline-edit handlers
            ' use to find the row.
            r.Tag = InputGet("id", 0, False, 0)
            r.Text = InputGet("client_id", 0, False, 0)
            r.SubItems.Add(InputGet("description", 1, False, 0))
            ' Val("GENERIC") is 0, so generic rows are highlighted only when CID is 0.
            If Val(CID) = Val(r.Text) Then r.BackColor = Color.NavajoWhite Else r.BackColor = Color.White

            LinkType = InputGet("link_type", 1, False, 0)
            r.SubItems.Add(LinkType)

            If nTest = 0 And nTotal = 0 And r.SubItems(2).Text = "" Then
                nTest = Val(r.Text)
            End If

            ' ColumnIndex is 3 here. GENERIC rows fill the remaining columns from their own first,
            ' last and dob fields, matched by header text; other rows get their cells from
            ' tclientdetails in the loop after the query.
            ColumnIndex = r.SubItems.Count
            If r.Text = "GENERIC" Then
                For i = ColumnIndex To lvLink.Columns.Count - 1
                    If lvLink.Columns(i).Text = "First Name" Then
                        r.SubItems.Add(InputGet("first", 1, False, 0))
                    ElseIf lvLink.Columns(i).Text = "Last Name" Then
                        r.SubItems.Add(InputGet("last", 1, False, 0))
                    ElseIf lvLink.Columns(i).Text = "D.O.B." Then
                        r.SubItems.Add(InputGet("dob", 1, False, 0))
                    Else
                        r.SubItems.Add("")
                    End If

                Next

            End If

            lvLink.Items.Add(r)

            ' Only one generic partner per group can be added from the menu.
            If LinkType = "Partner" And r.Text = "GENERIC" Then AddGenericPartnerToolStripMenuItem.Enabled = False

            ' Generic dependents add the count held in their description. For example, the current
            ' client, one linked client and a generic dependents row of "3" give nTotal 5.
            If LinkType = "Dependent" And r.Text = "GENERIC" Then
                nTotal = nTotal + Val(r.SubItems(1).Text)
            Else
                nTotal = nTotal + 1
            End If


        Loop

        InputCloseSelect(0)


        ' One is subtracted for the current client itself, so the example above shows "4 Related
        ' Clients".
        lblCount.Text = JStrL(nTotal - 1) + " Related Clients"

        ' Keeps each row's base colour so lvLink_SelectedIndexChanged can undo its selection
        ' highlight; the array has one more slot than there are items.
        ReDim nColor(lvLink.Items.Count)
        For i = 0 To lvLink.Items.Count - 1
            nColor(i) = lvLink.Items(i).BackColor

            ' Summary cells are appended only when InputSelectID reports a tclientdetails record;
            ' rows whose client id text evaluates to 0 then get blank cells instead of values.
            If InputSelectID("tclientdetails", Val(lvLink.Items(i).Text), 0, 0) = True Then
                If (Val(lvLink.Items(i).Text) <> 0) Then

                    r = lvLink.Items(i)
                    For j = 0 To ColumnCount - 1

                        ' Without V003 access, every summary cell is masked. The check runs once
                        ' per cell.
                        If (AccessLevelCheck("V003", False) = False) Then
                            r.SubItems.Add("**********")
                        Else

                            nValue = InputGet(ColumnNames(j).IDCode, ColumnNames(j).Encrypted, False, 0)
                            ' IsDate 1 formats the value as a date and IsDate 2 as a time;
                            ' IsCheckBox 1 shows a check mark for a value of 1 and a blank for
                            ' anything else.
                            If ColumnNames(j).IsDate = 1 Then
                                nValue = DateConvert(nValue)
                            ElseIf ColumnNames(j).IsDate = 2 Then
                                nValue = TimeConvert(nValue)
                            End If
                            If ColumnNames(j).IsCheckBox = 1 Then
                                If Val(nValue) = 1 Then nValue = "√" Else nValue = ""
                            End If

                            r.SubItems.Add(nValue)

                        End If

                    Next j
                Else

                    r = lvLink.Items(i)
                    For j = 0 To ColumnCount - 1
                        r.SubItems.Add("")
                    Next j

                End If
            End If
        Next i

        ' Seeds each column, up to the size of ColumnNames, with its header text length and
        ' assumes the column will be sized to its header.
        For i = 0 To lvLink.Columns.Count - 1
            If i <= UBound(ColumnNames) Then 'AUTO RESIZE
                ColumnNames(i).length = Len(lvLink.Columns(i).Text)
                ColumnNames(i).ColSizeToHeader = True
            End If
        Next i

        ' Any cell longer than its header switches that column to content sizing; a "Type" header
        ' (4 characters) over "Dependent" (9) sizes to content.
        For i = 0 To lvLink.Items.Count - 1 'CALCULATE AUTORESIZE
            For j = 0 To lvLink.Columns.Count - 1
                If j <= UBound(ColumnNames) Then
                    If j < lvLink.Items(i).SubItems.Count Then
                        If Len(lvLink.Items(i).SubItems(j).Text) > ColumnNames(j).length Then ColumnNames(j).ColSizeToHeader = False
                    End If
                End If
            Next j
        Next i

        For i = 0 To lvLink.Columns.Count - 1 'AUTO RESIZE
            If i <= UBound(ColumnNames) Then
                If ColumnNames(i).ColSizeToHeader Then
                    lvLink.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.HeaderSize)
                Else
                    lvLink.AutoResizeColumn(i, ColumnHeaderAutoResizeStyle.ColumnContent)
                End If
            End If
        Next i

        ' The indicator on frmClient shows only when the group has at least two rows, meaning the
        ' client plus someone else.
        If lvLink.Items.Count >= 2 Then
            With frmClient
                .picActive.Visible = True
            End With
        Else
            With frmClient
                .picActive.Visible = False
            End With
        End If

    End Sub
    Public Sub CheckValidGroup(GroupID As Long)
        On Error Resume Next


    End Sub

    ''' <summary>
    ''' Links the client chosen in the search (gIDSelected) into the current group. When that client
    ''' has no link row, or belongs to a different group, it is first moved, then the link dialog is
    ''' shown and the row is written. In every case the list and dependent count are refreshed.
    ''' </summary>
    Public Sub SaveToClientGroup()
        On Error Resume Next

        Dim OldGroupID As Long, nLinkID As Long

        ' -1 is the "nothing chosen" value set by the search menu handler.
        If gIDSelected = -1 Then Exit Sub

        OldGroupID = GetLinkGroup(gIDSelected, nLinkID)


        ' MoveRelatedClient does nothing for a client with no group, so for an unlinked client
        ' only the row write below takes effect. InputUpdate receives nLinkID, which is 0 when the
        ' client had no row.
        If nLinkID = 0 Or OldGroupID <> gLinkGroupID Then

            MoveRelatedClient(gIDSelected, gLinkGroupID)

            frmLinkDetails.txtDescription.Text = ""
            frmLinkDetails.cmbLinkType.Text = ""
            frmLinkDetails.cmbLinkType.Enabled = True

            ' The dialog is owned by whichever form started the search, so it appears in front of
            ' it.
            If frmCustomForm.Visible Then
                frmLinkDetails.ShowDialog(frmCustomForm)
            Else
                frmLinkDetails.ShowDialog(Me)
            End If

            InputClear("tlink_client")
            InputAdd(DateTimeNow(), "mod_date", 0, False)
            InputAdd(JStrL(gIDSelected), "client_id", 0, False)

            If gLinkGroupID <> 0 Then InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
            InputAdd(frmLinkDetails.txtDescription.Text, "description", 1, False)
            InputAdd(frmLinkDetails.cmbLinkType.Text, "link_type", 1, False)
            Call InputUpdate(nLinkID, False, 0)

            WriteLog("MODIFY", "Related Client", gIDSelected, 0)

        End If

        UpdateList(nIDPrev)

        UpdateDependentsInGroup(gLinkGroupID)

    End Sub
    ''' <summary>
    ''' Clicking the same column again flips the order; clicking a new column starts ascending. The
    ''' old column's two-character marker is stripped, and the new column gets "&gt; " for ascending
    ''' or "&lt; " for descending.
    ''' </summary>
    Private Sub lvLink_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvLink.ColumnClick
        On Error Resume Next

        Dim new_sorting_column As ColumnHeader = lvLink.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder

        If (m_SortingColumn Is Nothing) Then
            ' New column. Sort ascending.
            sort_order = SortOrder.Ascending
        Else
            ' See if this is the same column.
            If (new_sorting_column.Equals(m_SortingColumn)) Then
                ' Same column. Switch the sort order.
                If (m_SortingColumn.Text.StartsWith("> ")) Then
                    ' An ascending marker on the same column means this click switches to
                    ' descending.
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        If (sort_order = SortOrder.Ascending) Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer.
        lvLink.ListViewItemSorter = New clsListviewSorter(e.Column, sort_order)

        ' Sort.
        lvLink.Sort()
    End Sub
    ''' <summary>
    ''' Clears gIDSelected and the generic flag before opening the client search, so a stale
    ''' selection can't be linked.
    ''' </summary>
    Private Sub SearchForClientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SearchForClientToolStripMenuItem.Click
        On Error Resume Next

        gIDSelected = -1
        frmLinkDetails.Generic = 0

        frmFind.Hide()
        frmFind.lvResults.SelectedItems.Clear()
        Call ShowSearchForm(1, "tclientdetails", 0, 1)

    End Sub
    Private LVUsersLastHit As Point
    ''' <summary>
    ''' The cell being edited and its row; set by the double-click handler and read by
    ''' TextBox1_LostFocus when the edit is committed.
    ''' </summary>
    Private CurrentSB As ListViewItem.ListViewSubItem, CurrentItem As ListViewItem
    ''' <summary>
    ''' Opens the overlay TextBox1 only for GENERIC rows, and only on the First Name, Last Name or
    ''' D.O.B. columns. The box is placed over the cell, 2 pixels in from its left edge and offset
    ''' by the list's position on the form.
    ''' </summary>
    Private Sub lvLink_DoubleClick(sender As Object, e As EventArgs) Handles lvLink.DoubleClick
        Dim hi As ListViewHitTestInfo = lvLink.HitTest(LVUsersLastHit) ' this is not supported for subitems, so I'm storing the last hit point myself, then hittesting for main item and subitem
        Dim nColIndex As Integer
        Dim xPos As Integer, yPos As Integer, xWidth As Integer, W As Integer

        If hi.Item Is Nothing OrElse hi.SubItem Is Nothing Then Exit Sub

        CurrentItem = hi.Item

        If CurrentItem Is Nothing Then Exit Sub
        CurrentSB = hi.SubItem
        ' Subitem 0 is the item text, so the subitem index is also the column index.
        nColIndex = CurrentItem.SubItems.IndexOf(CurrentSB)
        If CurrentItem.Text = "GENERIC" Then

            If lvLink.Columns(nColIndex).Text = "First Name" Or lvLink.Columns(nColIndex).Text = "Last Name" Or lvLink.Columns(nColIndex).Text = "D.O.B." Then
                xPos = CurrentSB.Bounds.Left + 2
                xWidth = CurrentSB.Bounds.Width

                With TextBox1
                    .SetBounds(xPos + lvLink.Left, CurrentSB.Bounds.Top + lvLink.Top, xWidth, CurrentSB.Bounds.Height)
                    .Text = CurrentSB.Text
                    .Show()
                    .Focus()
                End With
            End If
        End If
    End Sub
    Private Sub lvLink_LostFocus(sender As Object, e As EventArgs) Handles lvLink.LostFocus

    End Sub
    Private Sub lvLink_MouseUp(sender As Object, e As MouseEventArgs) Handles lvLink.MouseUp
        LVUsersLastHit = e.Location ' capture the last click point for now, so I can do a label for subitem edit
    End Sub
    ''' <summary>
    ''' Reads the selected row. With no selection, edit and remove are disabled. A GENERIC row is
    ''' only highlighted. Any other row switches frmClient to that client and is highlighted, but
    ''' only when the list has more than one row.
    ''' </summary>
    Private Sub lvLink_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvLink.SelectedIndexChanged
        On Error Resume Next
        Dim nItem As Long, i As Integer, nIndex As Integer

        nItem = -1
        aID = -1
        ' With several selected rows, the last one in SelectedIndices wins.
        For Each i In lvLink.SelectedIndices
            nIndex = i
            nItem = Val(lvLink.Items(i).SubItems(0).Text)
            aID = Val(lvLink.Items(i).SubItems(0).Tag)
            If lvLink.Items(i).SubItems(0).Text = "GENERIC" Then
                nItem = -2
                ' Locks the link type in the dialog so a generic row's type can't be changed by a
                ' later edit.
                frmLinkDetails.cmbLinkType.Enabled = False
            End If
        Next

        If nItem = -1 Then
            EditRelationshipToolStripMenuItem.Enabled = False
            RemoveSelectedClientToolStripMenuItem.Enabled = False
            Exit Sub
        End If
        EditRelationshipToolStripMenuItem.Enabled = True
        RemoveSelectedClientToolStripMenuItem.Enabled = True


        If nItem = -2 Then  'if this is a generic record then highlight the line clicked but do nothing else
            For i = 0 To lvLink.Items.Count - 1
                ' Restores the base colours saved in nColor before highlighting the clicked row.
                lvLink.Items(i).BackColor = nColor(i)
            Next i
            lvLink.Items(nIndex).BackColor = Color.DeepSkyBlue

            Exit Sub
        End If

        ' With only the client's own row in the list there is no other client to switch to.
        If lvLink.Items.Count > 1 Then
            frmClient.Hide()
            Call ShowClient(nItem)

            For i = 0 To lvLink.Items.Count - 1
                lvLink.Items(i).BackColor = nColor(i)
            Next i
            lvLink.Items(nIndex).BackColor = Color.DeepSkyBlue


        End If
    End Sub

    Private Sub frmRelatedClients_Move(sender As Object, e As EventArgs) Handles Me.Move
        On Error Resume Next

        Reposition()

    End Sub
    Private Sub frmRelatedClients_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub
    ''' <summary>
    ''' Loads the link row with id tID, also matching the encrypted link type when strType is given,
    ''' and fills the dialog from it. It then shows the dialog and saves the description and type.
    ''' Afterwards it recounts dependents and checks the partner count. If no row matches, nothing
    ''' happens.
    ''' </summary>
    Public Sub EditRelationship(tID As String, Optional NewEdit As Boolean = False, Optional strType As String = "")
        On Error Resume Next

        ' strType becomes a query condition, so "Partner" turns into " AND link_type='<encrypted
        ' Partner>'".
        If Len(strType) <> 0 Then strType = " AND link_type='" & InputEncrypt(strType, 1, False) & "'"

        SelQuery("SELECT * FROM tlink_client WHERE id='" & tID & "'" & strType, 0, 0, True)
        If slsGetRow(0) Then
            Dim mID As String

            mID = InputGet("id", 0, False, 0)
            With frmLinkDetails
                .txtDescription.Text = InputGet("description", 1, False, 0)
                .LinkType = InputGet("link_type", 1, False, 0)

            End With
            Call InputCloseSelect(0)

            ' NewEdit lets a caller skip the dialog when the row already has a link type.
            If NewEdit = True And Len(frmLinkDetails.LinkType) > 0 Then Exit Sub    'if new and not from Edit command (such as adding a partner or dependents)
            frmLinkDetails.cmbLinkType.Enabled = True
            frmLinkDetails.ShowDialog(Me)
            ' The changes are saved only if this form is still visible after the dialog closes.
            If Me.Visible Then
                InputClear("tlink_client")
                InputAdd(DateTimeNow(), "mod_date", 0, False)
                InputAdd(frmLinkDetails.txtDescription.Text, "description", 1, False)
                InputAdd(frmLinkDetails.cmbLinkType.Text, "link_type", 1, False)
                Call InputUpdate(Val(mID), False, 0)

                WriteLog("MODIFY", "Related Client", mID, 0)

                UpdateList(nIDPrev)
            End If

            UpdateDependentsInGroup(gLinkGroupID)
            CheckGroup()


        End If

    End Sub
    ''' <summary>
    ''' Takes the row id from the selected row's Tag and passes on the link type already shown in
    ''' column 2. For GENERIC rows it sets the dialog's generic mode and empties its description
    ''' choices.
    ''' </summary>
    Private Sub EditRelationshipToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditRelationshipToolStripMenuItem.Click
        On Error Resume Next

        Dim nItem As String = "-1", i As Integer, LinkType As String = ""

        For Each i In lvLink.SelectedIndices
            nItem = lvLink.Items(i).Tag
            If lvLink.Items(i).Text = "GENERIC" Then
                frmLinkDetails.Generic = 1
                frmLinkDetails.txtDescription.Items.Clear()
            Else
                frmLinkDetails.Generic = 0
            End If
            LinkType = lvLink.Items(i).SubItems(2).Text    'save this so the edit window doesn't have to do a complicated query this gsaves time when deleting 
        Next

        If nItem = "-1" Then Exit Sub

        Call EditRelationship(nItem, False, LinkType)

    End Sub

    ''' <summary>
    ''' Counts the group's rows whose link type is Partner; three or more bring up a warning, while
    ''' two are accepted silently.
    ''' </summary>
    Public Sub CheckGroup()
        On Error Resume Next
        Dim nCount As Long

        'IF THERE ARE MORE THAN 2 PARTNERS THEN GIVE WARNING
        nCount = GetTotal("tlink_client WHERE link_type='" & InputEncrypt("Partner", 1, False) & "' AND group_id='" & JStrL(gLinkGroupID) & "'", 0, 0, True)
        If nCount > 2 Then
            MsgBox("Warning there are more than 2 clients with Link Type as Partner")
        End If

    End Sub
    Public Sub UpdateClient()

    End Sub

    ''' <summary>
    ''' Moves a client's link row to NewGroupID and clears its description and type. The client's
    ''' records in tgservice, tcasenote and each table listed in tform with type "2" that point at
    ''' the old group are re-pointed. Generic rows follow only when this client was the old group's
    ''' last real member. Only the new group's dependent count is recomputed here.
    ''' </summary>
    Public Sub MoveRelatedClient(tID As Long, NewGroupID As Long)
        On Error Resume Next

        Dim mID As Long
        Dim OldLinkGroupID As Long
        Dim b As Boolean

        OldLinkGroupID = GetLinkGroup(tID, mID)
        ' A client with no link row, or with group 0, is left alone.
        If OldLinkGroupID = 0 Then Exit Sub

        b = False
        ' Counted before the move, so 1 means this client is the only non-generic member. For
        ' example, an old group holding client 5 and a generic partner gives 1, and the generic
        ' partner moves too.
        If GetTotal("tlink_client WHERE group_id='" & JStrL(OldLinkGroupID) & "' AND client_id<>'GENERIC'", 0, 0, True) = 1 Then b = True

        ' Updates by the link row id found by GetLinkGroup, so only this client's row changes.
        ExeQuery("UPDATE tlink_client SET group_id='" & JStrL(NewGroupID) & "' ,description='',link_type='' WHERE id='" & JStrL(mID) & "'", 0)
        ' Only this client's tgservice and tcasenote records shared with the old group are
        ' re-pointed, so the remaining members keep the group's shared history.
        ExeQuery("UPDATE tgservice SET shared_id='" & JStrL(NewGroupID) & "' WHERE shared_id='" & JStrL(OldLinkGroupID) & "' AND client_id='" & JStrL(tID) & "'", 0)
        ExeQuery("UPDATE tcasenote SET shared_id='" & JStrL(NewGroupID) & "' WHERE shared_id='" & JStrL(OldLinkGroupID) & "' AND client_id='" & JStrL(tID) & "'", 0)

        Dim i As Long
        Dim Tablelst As New List(Of String)
        ' Each tform row of type "2" names a table in its idcode column; each of those tables is
        ' updated the same way as tgservice below.
        SelQuery("SELECT * FROM tform WHERE type='" & InputEncrypt("2", 2, False) & "'", 0, 0, True)
        i = 0
        Do While slsGetRow(0)
            Dim value As String = InputGet("idcode", 2, False, 0)
            Tablelst.Add(value)
            i = i + 1
        Loop

        For c = 0 To i - 1
            ExeQuery("UPDATE " & Tablelst(c) & " SET shared_id='" & JStrL(NewGroupID) & "' WHERE shared_id='" & JStrL(OldLinkGroupID) & "' AND client_id='" & JStrL(tID) & "'", 0)
        Next c

        ' Otherwise the generic rows stay with the remaining members of the old group.
        If b = True Then    'if the last client then move the generic records too
            ExeQuery("UPDATE tlink_client SET group_id='" & JStrL(NewGroupID) & "' WHERE group_id='" & JStrL(OldLinkGroupID) & "' AND client_id='GENERIC'", 0)
        End If

        UpdateDependentsInGroup(NewGroupID)
    End Sub
    ''' <summary>
    ''' With only one row there is nothing to unlink, so the form just closes. A GENERIC row is
    ''' deleted by its id; a real client is moved into a newly generated group, keeping its own
    ''' history. The list is then refreshed and, when possible, the view moves to the first
    ''' remaining client.
    ''' </summary>
    Private Sub RemoveSelectedClientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveSelectedClientToolStripMenuItem.Click
        On Error Resume Next

        Dim tID As Long, i As Integer, sID As String

        If lvLink.Items.Count = 1 Then
            Close()
            Exit Sub

        End If

        tID = -1
        sID = ""
        aID = -1
        ' tID comes from the row text and is 0 for a GENERIC row; aID comes from the Tag holding
        ' the row id.
        For Each i In lvLink.SelectedIndices
            tID = Val(lvLink.Items(i).SubItems(0).Text)
            sID = lvLink.Items(i).SubItems(0).Text
            aID = Val(lvLink.Items(i).Tag)
        Next
        ' Only an empty selection stops here; a GENERIC row, with tID 0, goes on.
        If tID = -1 Then Exit Sub
        If (MsgBox("Are you sure you want to Remove this relationship?", vbYesNo) = vbYes) Then

            If sID = "GENERIC" Then
                ExeQuery("DELETE FROM tlink_client WHERE id='" & JStrL(aID) & "'", 0)
                WriteLog("DELETE", "Related Client", 0, 0)
            Else

                'WRITE LOG AND CREATES NEW RECORD AND SETS A DIFFERENT GROUPID 
                MoveRelatedClient(tID, GenerateGroupID())
                WriteLog("DELETE", "Related Client", 0, 0)
                ' The moved client's new group was already recounted inside MoveRelatedClient;
                ' this recounts the group it left.
                UpdateDependentsInGroup(gLinkGroupID)
            End If
            UpdateList(nIDPrev)

            UpdateDependentsInGroup(gLinkGroupID)

            'Do a redirect to the client if possible update the client page
            If lvLink.Items.Count > 0 Then
                ' When the first row is GENERIC, Val gives 0, so there is no redirect and the form
                ' stays open.
                tID = Val(lvLink.Items(0).Text)
                If tID <> 0 Then
                    frmClient.Hide()
                    Close()
                    Call ShowClient(tID)
                End If

            End If
        End If
    End Sub
    Private Sub SelectFromRecentClientsToolStripMenuItem_Click(sender As Object, e As EventArgs)


    End Sub
    Private Sub FindByAddressToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Requires C001 access. Sets the global flags that frmFind.AddNewClientClick reads, naming the
    ''' current client as gCopyClient, then reloads frmClient's related data and resets
    ''' gCreateNewRelated.
    ''' </summary>
    Private Sub AddNewClientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddNewClientToolStripMenuItem.Click
        On Error Resume Next

        If AccessLevelCheck("C001", True) = False Then Exit Sub

        frmLinkDetails.Generic = 0

        gCopyFromSearch = False
        gCreatedFromFind = False
        gCreateNewRelated = True    'WE SET THIS TO TRUE SO THAT THE TYPE OF MESSAGE CAN BE DISPLAYED IF NEW DEPENDENTS OR PARTNER
        gCopyClient = gClientID

        Dim nLinkID As Long
        ' Refreshes gLinkGroupID from the current client's own row; it becomes 0 when that client
        ' has no link row.
        gLinkGroupID = GetLinkGroup(gClientID, nLinkID)
        Call frmFind.AddNewClientClick()

        If frmClient.Visible Then
            frmClient.LoadRelated()
        End If
        gCreateNewRelated = False   'RESET THE INFO

    End Sub
    ''' <summary>
    ''' Adds a row with client_id "GENERIC" and the type fixed to Partner, and stores group_id only
    ''' when the group is nonzero. UpdateList disables this menu once such a row exists.
    ''' </summary>
    Private Sub AddGenericPartnerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddGenericPartnerToolStripMenuItem.Click
        On Error Resume Next
        frmLinkDetails.LinkType = "Partner"     'always a partner or no partner
        frmLinkDetails.Generic = 1
        frmLinkDetails.txtDescription.Text = ""
        frmLinkDetails.cmbLinkType.Enabled = False
        frmLinkDetails.ShowDialog(Me)
        ' Nothing is saved if this form was closed while the dialog was open.
        If Me.Visible = True Then
            InputClear("tlink_client")
            InputAdd(DateTimeNow(), "mod_date", 0, False)
            InputAdd(frmLinkDetails.txtDescription.Text, "description", 1, False)
            InputAdd(frmLinkDetails.cmbLinkType.Text, "link_type", 1, False)
            InputAdd("GENERIC", "client_id", 0, False)
            If gLinkGroupID <> 0 Then InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
            InputUpdate(0, False, 0)

            WriteLog("ADD", "Generic Partner", gClientID, 0)
            UpdateList(nIDPrev)

            UpdateDependentsInGroup(gLinkGroupID)
        End If
    End Sub
    ''' <summary>
    ''' When a client's group id changes, clears shared_id to '0' in every tform type "2" table for
    ''' that client's records that pointed at the old group. Equal ids are a no-op. Unlike
    ''' MoveRelatedClient, tgservice and tcasenote are not touched.
    ''' </summary>
    Public Sub UpdateIDChangeGroup(oldGroupID As Long, newGroupID As Long, kClientID As Long)
        On Error Resume Next

        Dim CategoryList As New ListBox, i As Integer

        If oldGroupID = newGroupID Then Exit Sub

        SelQuery("SELECT * FROM tform WHERE type='" & InputEncrypt("2", 2, False) & "'", 0, 0, True)
        Do While slsGetRow(0)
            CategoryList.Items.Add(InputGet("idcode", 2, False, 0))
        Loop
        For i = 0 To CategoryList.Items.Count - 1

            ExeQuery("UPDATE " & CategoryList.Items(i) & " SET shared_id='0' WHERE shared_id='" & JStrL(oldGroupID) & "' AND client_id='" & JStrL(kClientID) & "'", 0)
        Next i

    End Sub
    ''' <summary>
    ''' Counts dependents in the group, 1 per real Dependent row plus add_count for each generic
    ''' Dependent row, and writes the total to total_dep on every row of the group, partners
    ''' included. For example, two real dependents and a generic row with add_count 3 store 5.
    ''' </summary>
    Public Sub UpdateDependentsInGroup(GroupID As Long)
        On Error Resume Next
        Dim numDependents As Long

        numDependents = 0
        SelQuery("SELECT * FROM tlink_client WHERE group_id='" & JStrL(GroupID) & "' AND link_type='" & InputEncrypt("Dependent", 1, False) & "'", 0, 0, True)
        Do While slsGetRow(0)
            If InputGet("client_id", 0, False, 0) = "GENERIC" Then
                ' The add-dependents and inline-edit paths write the same number to description
                ' and add_count, which lets UpdateList count from the description column while
                ' this uses add_count.
                numDependents = numDependents + Val(InputGet("add_count", 0, False, 0))
            Else
                numDependents = numDependents + 1

            End If

        Loop
        ExeQuery("UPDATE tlink_client SET total_dep='" & JStrL(numDependents) & "' WHERE group_id='" & JStrL(GroupID) & "'", 0)
        WriteLog("MODIFY", "Related Client", gClientID, 0)     'age and data may need to be updated

    End Sub
    ''' <summary>
    ''' Offers counts 1 to 9 in the description box, starting at 0. The chosen text is stored
    ''' through Val, so "3" becomes description "3" and add_count 3. add_count is written only when
    ''' the group id is nonzero.
    ''' </summary>
    Private Sub AddGenericDependentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddGenericDependentsToolStripMenuItem.Click
        On Error Resume Next
        frmLinkDetails.LinkType = "Dependent"     'always dependents
        frmLinkDetails.Generic = 1
        frmLinkDetails.txtDescription.Text = 0
        frmLinkDetails.cmbLinkType.Enabled = False
        frmLinkDetails.txtDescription.Items.Clear()
        frmLinkDetails.txtDescription.Items.Add("1")
        frmLinkDetails.txtDescription.Items.Add("2")
        frmLinkDetails.txtDescription.Items.Add("3")
        frmLinkDetails.txtDescription.Items.Add("4")
        frmLinkDetails.txtDescription.Items.Add("5")
        frmLinkDetails.txtDescription.Items.Add("6")
        frmLinkDetails.txtDescription.Items.Add("7")
        frmLinkDetails.txtDescription.Items.Add("8")
        frmLinkDetails.txtDescription.Items.Add("9")

        frmLinkDetails.ShowDialog(Me)
        ' The select slot is closed before the insert is built.
        InputCloseSelect(0)
        If Me.Visible = True Then
            InputClear("tlink_client")
            InputAdd(DateTimeNow(), "mod_date", 0, False)
            InputAdd(JStrL(Val(frmLinkDetails.txtDescription.Text)), "description", 1, False)
            InputAdd(frmLinkDetails.cmbLinkType.Text, "link_type", 1, False)
            InputAdd("GENERIC", "client_id", 0, False)
            InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)

            If gLinkGroupID <> 0 Then InputAdd(JStrL(Val(frmLinkDetails.txtDescription.Text)), "add_count", 0, False)

            InputUpdate(0, False, 0)

            WriteLog("ADD", "Generic Dependents", gClientID, 0)
            Call UpdateList(nIDPrev)
            Call UpdateDependentsInGroup(gLinkGroupID)
        End If
    End Sub
    Private Sub btnHelp_Click_1(sender As Object, e As EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchHelp("h_clientpanel.html#related", "")
    End Sub

    Private nColor() As Color
    ''' <summary>
    ''' Set by Escape so that TextBox1_LostFocus throws the edit away instead of saving it.
    ''' </summary>
    Private bCancelEdit As Boolean
    ''' <summary>
    ''' Enter commits and Escape cancels; either way the box is hidden, and the save or discard
    ''' happens in TextBox1_LostFocus.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case e.KeyChar
            Case Chr(13)
                bCancelEdit = False
                e.Handled = True
                TextBox1.Hide()

            Case Chr(27)
                bCancelEdit = True
                e.Handled = True
                TextBox1.Hide()
        End Select
    End Sub
    ''' <summary>
    ''' Upper-cases the first character and every character that follows a space, leaving the rest
    ''' as typed. "mary  ann o'neil" becomes "Mary  Ann O'neil", "mcDONALD" becomes "McDONALD", and
    ''' an empty string stays empty.
    ''' </summary>
    Function FormatString(Text As String) As String
        On Error Resume Next
        Dim tString As String
        Dim i As Integer

        tString = ""
        For i = 0 To Text.Length - 1
            If i = 0 Then
                tString = UCase(Text(i))
            ElseIf Text(i - 1) = " " Then
                tString = tString + UCase(Text(i))
            Else
                tString = tString + Text(i)
            End If

        Next i
        FormatString = tString

    End Function

    ''' <summary>
    ''' Commits the inline edit. A cancelled edit only resets the flag, and blank or all-space text
    ''' is ignored. Otherwise the formatted text goes into the cell and into the field named by the
    ''' column header, and the row with the Tag's id is updated. The list is not rebuilt here.
    ''' </summary>
    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs) Handles TextBox1.LostFocus
        TextBox1.Hide()

        If bCancelEdit = True Then
            bCancelEdit = False
        ElseIf TextBox1.Text.Trim <> "" Then

            CurrentSB.Text = FormatString(TextBox1.Text)

            Dim nColIndex As Integer = CurrentItem.SubItems.IndexOf(CurrentSB)
            InputClear("tlink_client")
            If lvLink.Columns(nColIndex).Text = "First Name" Then
                InputAdd(CurrentSB.Text, "first", 1, False)
            ElseIf lvLink.Columns(nColIndex).Text = "Last Name" Then
                InputAdd(CurrentSB.Text, "last", 1, False)
            ElseIf lvLink.Columns(nColIndex).Text = "D.O.B." Then
                InputAdd(CurrentSB.Text, "dob", 1, False)

            End If
            ' Any row that is not a Partner is treated as a single dependent: its count is forced
            ' to 1 on screen and in storage, so a generic row of 3 becomes 1 after its name is
            ' edited.
            If CurrentItem.SubItems(2).Text <> "Partner" Then
                CurrentItem.SubItems(1).Text = "1"
                InputAdd("1", "add_count", 0, False)
                InputAdd("1", "description", 1, False)
            End If
            InputUpdate(Val(CurrentItem.Tag), False, 0)

            ' The group's total_dep is recomputed because the count may just have changed.
            UpdateDependentsInGroup(gLinkGroupID)
        End If

        lvLink.Focus()

    End Sub
    ''' <summary>
    ''' Builds a left double-click at the cell's location and calls the double-click handler
    ''' directly.
    ''' </summary>
    Private Sub BeginEditListItem(iTm As ListViewItem, SubItemIndex As Integer)

        Dim Pt As Point = iTm.SubItems(SubItemIndex).Bounds.Location
        Dim EA As New MouseEventArgs(MouseButtons.Left, 2, Pt.X, Pt.Y, 0)
        lvLink_DoubleClick(lvLink, EA)

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class

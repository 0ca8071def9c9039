''' <summary>
''' Lists the reports for the service in Service, sorts the list by column, and opens the chosen
''' report. UpdateList fills the list from treport rows. When ClientReportType is 1, it first adds
''' built-in global entries with negative tags. Callers set Service and ClientReportType before
''' showing the form, because Load calls UpdateList. Selecting an item stores its tag in tID. Open
''' hands tID and Service to frmReportGenSettings and frmNote.
''' </summary>
Public Class frmReports
    ''' <summary>
    ''' Tag of the selected list item, or -1 when nothing is selected.
    ''' </summary>
    Dim tID As Long
    Public Service As String
    Public AllClientReport As Long
    Public ClientReportType As Long
    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Column currently sorted. Its header text carries a two-character "&gt; " or "&lt; " prefix
    ''' showing the order.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Clicking the same column again flips the order, and clicking a new column starts ascending.
    ''' For example, clicking Type gives "&gt; Type" (ascending), then "&lt; Type", then "&gt;
    ''' Type".
    ''' </summary>
    Private Sub lvReport_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvReport.ColumnClick
        On Error Resume Next
        Dim new_sorting_column As ColumnHeader = lvReport.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            If new_sorting_column.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                sort_order = SortOrder.Ascending
            End If
            ' Strips the old prefix before a new one is added, so prefixes do not pile up on a
            ' header.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        m_SortingColumn = new_sorting_column

        If sort_order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' A new sorter is built on each click with the column index and order, and Sort applies
        ' it.
        lvReport.ListViewItemSorter = New clsListviewSorter(e.Column, sort_order)
        lvReport.Sort()
    End Sub
    ''' <summary>
    ''' Clear removes the columns as well as the items, so the two columns are added again on each
    ''' call.
    ''' </summary>
    Public Sub UpdateList()
        On Error Resume Next
        Dim lvItem As ListViewItem

        With lvReport
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .Columns.Add("Type", 150)
            .Columns.Add("Report Name", 650)
            .Height = 25
            .Refresh()
        End With
        ' In edit mode 1, all of the service's reports are queried. Otherwise only type "0" or "1"
        ' is queried, matching ClientReportType, and any other value issues no query. Values are
        ' passed through InputEncrypt mode 2 to match the stored values.
        If gEditMode = 1 Then
            SelQuery("SELECT * FROM treport WHERE form_idcode='" + InputEncrypt(Me.Service, 2, False) + "' ORDER BY reportname", 0, 0, True)
        Else
            If ClientReportType = 0 Then
                SelQuery("SELECT * FROM treport WHERE form_idcode='" + InputEncrypt(Me.Service, 2, False) + "' AND type='" + InputEncrypt("0", 2, False) + "' ORDER BY reportname", 0, 0, True)
            ElseIf ClientReportType = 1 Then
                SelQuery("SELECT * FROM treport WHERE form_idcode='" + InputEncrypt(Me.Service, 2, False) + "' AND type='" + InputEncrypt("1", 2, False) + "' ORDER BY reportname", 0, 0, True)
            End If
        End If
        ' Built-in entries are added ahead of the database rows. For "tclientdetails" they are
        ' Summary (-100), Custom Report (-101) and two DSS entries (-555, -565). Other services
        ' get Statistics (-100), and at access level 1 also Client Data (-120), Service Data
        ' (-130) and, for one service ID, Run Sheet (-140).
        If ClientReportType = 1 Then
            lvItem = New ListViewItem
            lvItem.Text = "Global Report"
            lvItem.Tag = -100
            If Me.Service <> "tclientdetails" Then
                lvItem.SubItems.Add("Statistics")
            Else
                lvItem.SubItems.Add("Summary")
            End If
            lvReport.Items.Add(lvItem)
            If Me.Service = "tclientdetails" Then
                lvItem = New ListViewItem
                lvItem.Tag = -101
                lvItem.Text = "Global Report"
                lvItem.SubItems.Add("Custom Report")
                lvReport.Items.Add(lvItem)
            End If
            If gAccessLevel = 1 And Me.Service <> "tclientdetails" Then
                lvItem = New ListViewItem
                lvItem.Text = "Global Report"
                lvItem.Tag = -120
                lvItem.SubItems.Add("Client Data")
                lvReport.Items.Add(lvItem)
                lvItem = New ListViewItem
                lvItem.Text = "Global Report"
                lvItem.Tag = -130
                lvItem.SubItems.Add("Service Data")
                lvReport.Items.Add(lvItem)
                If Me.Service = "cid_11c4b7aa9eacc0" Then
                    lvItem = New ListViewItem
                    lvItem.Text = "Global Report"
                    lvItem.Tag = -140
                    lvItem.SubItems.Add("Run Sheet")
                    lvReport.Items.Add(lvItem)
                End If
            End If
            If Me.Service = "tclientdetails" Then
                lvItem = New ListViewItem
                lvItem.Tag = -555
                lvItem.Text = "Global Report"
                lvItem.SubItems.Add("User - Time Sheet [DSS]")
                lvReport.Items.Add(lvItem)
            End If
            If Me.Service = "tclientdetails" Then
                lvItem = New ListViewItem
                lvItem.Tag = -565
                lvItem.Text = "Global Report"
                lvItem.SubItems.Add("Client - Time/Fees Charged [DSS]")
                lvReport.Items.Add(lvItem)
            End If
        End If
        ' Each row of select 0 becomes an item tagged with its id. A type of "0" shows as Local,
        ' and anything else shows as Global. InputCloseSelect ends the select.
        Do While slsGetRow(0)
            lvItem = New ListViewItem
            lvItem.Tag = InputGet("id", 0, False, 0)
            If InputGet("type", 2, False, 0) = "0" Then
                lvItem.Text = "Local Report"
            Else
                lvItem.Text = "Global Report"
            End If
            lvItem.SubItems.Add(InputGet("reportname", 2, False, 0))
            lvReport.Items.Add(lvItem)
        Loop
        InputCloseSelect(0)
    End Sub

    Private Sub frmReports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        btnOpen.Enabled = False
        UpdateList()

    End Sub

    Private Sub lvReport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvReport.SelectedIndexChanged
        On Error Resume Next
        Dim i As Integer
        ' Resets first so that Open stays disabled when the selection becomes empty. With several
        ' items selected, the last one wins.
        tID = -1
        btnOpen.Enabled = False
        For Each i In lvReport.SelectedIndices
            tID = Val(lvReport.Items(i).Tag)
            btnOpen.Enabled = True
        Next i
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        On Error Resume Next
        ' frmNote is set up before the settings dialog runs. The note is shown only if this form
        ' is still visible when that dialog returns.
        If tID <> -1 Then
            frmNote.FormType = 1
            frmNote.CaseNoteID = 0
            frmNote.ReportID = tID
            frmNote.Service = Me.Service
            frmReportGenSettings.ServiceName = Service
            frmReportGenSettings.ShowDialog(Me)
            If Me.Visible = True Then
                frmNote.ShowDialog(Me)
                Me.Close()
            End If
        End If
    End Sub

    Private Sub cmbReportType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        If MsgBox("Are you want to Delete the Report?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Deletes the treport row whose id is tID, logs the deletion and rebuilds the list.
            ExeQuery("DELETE FROM treport WHERE id='" + JStrL(tID) + "'", 0)
            WriteLog("DELETE", "Report", 0, 0)
            UpdateList()
        End If
    End Sub
End Class

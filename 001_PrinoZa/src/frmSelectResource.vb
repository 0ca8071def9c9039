''' <summary>
''' Lists every resource row from tresources in a details grid with an active mark, then fills each
''' row's quantity and cost columns through GetBalanceResource. Selecting a row stores its resource
''' name in a form field, which enables the adjustments button. That button passes the name to the
''' adjustments dialog and rebuilds the list once the dialog closes. Clicking a column header
''' toggles the sort direction, shown as a "&gt; " or "&lt; " prefix on the header text, and the
''' report button publishes the grid through gListView before opening the note dialog in report
''' mode.
''' </summary>
Public Class frmSelectResource
    ''' <summary>
    ''' Header currently sorted; its text carries a two-character direction prefix that is stripped
    ''' before another column takes the prefix.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Written by the selection handler and read by the adjustments button.
    ''' </summary>
    Dim ResourceName As String

    Sub UpdateList()
        On Error Resume Next

        ' The rebuilt grid starts without a selection, so the button waits until the selection
        ' handler finds a non-empty name.
        btnAdjustments.Enabled = False

        Dim LitItem As ListViewItem
        Dim QtyIN As Double, QtyOut As Double, CostOut As Double, CostIN As Double

        With lvResources
            ' Clear removes the columns as well as the items, so the headers are added again on
            ' every call.
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True

            .Columns.Add("Active", 50)
            .Columns.Add("Resource Name", 200)
            .Columns.Add("Qty In", 70)
            .Columns.Add("Qty Out", 70)
            .Columns.Add("Quantity", 70)
            .Columns.Add("Debit", 100)
            .Columns.Add("Credit", 100)
            .Columns.Add("Balance", 100)

            SelQuery("SELECT * FROM tresources", 0, 0, True)

            While slsGetRow(0)
                LitItem = New ListViewItem
                LitItem.Tag = InputGet("id", 0, False, 0)
                ' Only the exact text "1.00" counts as active; any other value shows "X".
                If InputGet("active", 0, False, 0) = "1.00" Then
                    LitItem.Text = ChrW(8730)
                Else
                    LitItem.Text = "X"
                End If
                LitItem.SubItems.Add(InputGet("resourcename", 1, False, 0))
                ' Six empty cells reserve columns 2 to 7, which the second pass fills by index.
                LitItem.SubItems.Add("")
                LitItem.SubItems.Add("")
                LitItem.SubItems.Add("")
                LitItem.SubItems.Add("")
                LitItem.SubItems.Add("")
                LitItem.SubItems.Add("")
                .Items.Add(LitItem)
            End While
            For i As Integer = 0 To .Items.Count - 1
                Dim ResourceName As String = .Items(i).SubItems(1).Text
                Dim BudgetName As String = ""
                Dim DepartmentName As String = ""
                Dim AdjStatus As Boolean = False
                ' Balances are looked up by the name in column 1, and the next lines read QtyIN,
                ' QtyOut, CostOut and CostIN after this call.
                GetBalanceResource(ResourceName, QtyIN, QtyOut, CostOut, CostIN, BudgetName, DepartmentName, AdjStatus, "")

                .Items(i).SubItems(2).Text = JStrL(QtyIN)
                .Items(i).SubItems(3).Text = JStrL(QtyOut)
                ' For example, 10 in and 4 out shows 6.
                .Items(i).SubItems(4).Text = JStrL(QtyIN - QtyOut)
                .Items(i).SubItems(5).Text = JStrC(CostOut)
                .Items(i).SubItems(6).Text = JStrC(CostIN)
                ' The Debit column shows CostOut and the Credit column shows CostIN, so credit 500
                ' and debit 200 give a balance of 300.
                .Items(i).SubItems(7).Text = JStrC(CostIN - CostOut)
            Next i

        End With
    End Sub

    Private Sub frmSelectResource_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next

        UpdateList()
    End Sub

    Private Sub btnAdjustments_Click(sender As Object, e As EventArgs) Handles btnAdjustments.Click
        On Error Resume Next

        frmAdjustments.ResourceName = ResourceName
        frmAdjustments.ShowDialog(Me)
        ' Rebuilding shows the dialog's changes and disables the button again until a row is
        ' selected.
        UpdateList()
    End Sub

    Private Sub lvAdjustment_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvResources.ColumnClick
        On Error Resume Next

        Dim clickedCol As ColumnHeader = lvResources.Columns(e.Column)
        Dim sort_order As SortOrder
        ' The first click sorts ascending, and a repeat click on a column whose header starts with
        ' "> " switches to descending. A click on any other column sorts ascending.
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            If clickedCol.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                sort_order = SortOrder.Ascending
            End If
            ' Removes the old prefix before the new header gets its own.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If
        m_SortingColumn = clickedCol
        If sort_order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If
        lvResources.ListViewItemSorter = New clsListviewSorter(e.Column, sort_order)
        lvResources.Sort()
    End Sub

    Private Sub lvResources_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvResources.SelectedIndexChanged
        On Error Resume Next

        ResourceName = ""
        ' When several rows are selected, the last index visited supplies the name.
        For Each Index As Integer In lvResources.SelectedIndices
            ResourceName = lvResources.Items(Index).SubItems(1).Text
        Next

        If Len(ResourceName) > 0 Then
            btnAdjustments.Enabled = True
        Else
            btnAdjustments.Enabled = False
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        On Error Resume Next

        Me.Close()
    End Sub


    Private Sub btnReport_Click(sender As Object, e As EventArgs) Handles btnReport.Click
        On Error Resume Next
        frmNote.FormType = frmNote.FormTypeEnum.Report
        frmNote.CaseNoteID = 0
        frmNote.Service = "Resources"
        frmNote.ReportID = -660
        ' The report reads the grid through this shared variable, so it is set before the dialog
        ' opens.
        gListView = lvResources
        frmNote.ShowDialog(Me)
    End Sub
End Class

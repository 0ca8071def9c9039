' Shows, adds, edits and deletes the quantity and money adjustments for one resource, whose name
' the caller puts in ResourceName before the form loads. UpdateList reloads the grid and the
' totals from tadjustments. Selecting a row loads that record into the edit panel through Modify.
' btnAdd clears the panel for a new entry, and btnSave writes the panel through Save and then
' reloads. The nID field links these steps: 0 means a new record, -1 means no row is selected, and
' a positive value is the record being edited or deleted.
Option Explicit On

Public Class frmAdjustments

    '========================================================================================
    ' frmCreditDebit
    '
    ' Purpose:      This form adds debits and credits to a resource
    '
    ' Created:      18/12/2015
    '
    '========================================================================================

    Public ResourceName As String

    ''' <summary>
    ''' Holds the header clicked last, so the next click can tell whether to reverse the order and
    ''' can strip the "&gt; " or "&lt; " prefix it added.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Save reads this value to choose between an insert (0 or less) and an update.
    ''' </summary>
    Private nID As Long

    Public Sub UpdateList()
        On Error Resume Next
        Dim objListItem As ListViewItem
        Dim objListView As ListView
        Dim SumQuantityIn As Double
        Dim SumQuantityOut As Double
        Dim SumCredit As Double
        Dim SumDebit As Double

        ' Clear removes the columns as well as the rows, so the nine columns are added again on
        ' every refresh.
        objListView = lvAdjustment
        objListView.Clear()
        objListView.View = View.Details
        objListView.FullRowSelect = True
        objListView.GridLines = True

        ' Column order must match the SubItems order below, because the selection handler reads
        ' the ID from column 0 and the sorter works by column index.
        objListView.Columns.Add("Adjustment ID", 100)
        objListView.Columns.Add("Date", 120)
        objListView.Columns.Add("User", 100)
        objListView.Columns.Add("Description", 150)
        objListView.Columns.Add("# Number", 130)
        objListView.Columns.Add("Qty In", 70)
        objListView.Columns.Add("Qty Out", 70)
        objListView.Columns.Add("Debit", 100)
        objListView.Columns.Add("Credit", 100)

        ' The resource name goes through InputEncrypt with the same mode 1 that Save passes to
        ' InputAdd for the resource field, so the stored and searched values match.
        SelQuery("SELECT * FROM tadjustments WHERE resource='" + InputEncrypt(ResourceName, 1, False) + "' ORDER by date", 0, 0, True)
        Do While slsGetRow(0)
            objListItem = New ListViewItem
            objListItem.Text = InputGet("id", 0, False, 0)
            objListItem.SubItems.Add(DateTimeConvert(InputGet("date", 0, False, 0)))
            objListItem.SubItems.Add(GetEmployeeDisplayName(Val(InputGet("emp_id", 0, False, 0))))
            objListItem.SubItems.Add(InputGet("description", 1, False, 0))
            objListItem.SubItems.Add(InputGet("invnumber", 1, False, 0))
            objListItem.SubItems.Add(InputGet("qtyin", 0, False, 0))
            objListItem.SubItems.Add(InputGet("qtyout", 0, False, 0))
            objListItem.SubItems.Add(InputGet("debit", 0, False, 0))
            objListItem.SubItems.Add(InputGet("credit", 0, False, 0))
            objListView.Items.Add(objListItem)
        Loop
        objListView = Nothing

        ' Get Balance
        GetBalanceResource(ResourceName, SumQuantityIn, SumQuantityOut, SumDebit, SumCredit, "", "", False, "")
        ' Totals come from GetBalanceResource rather than from the grid rows; for example, credits
        ' of 100 and debits of 30 show a balance of 70.
        lblQuantity.Text = "Current Quantity = " + JStrD(SumQuantityIn - SumQuantityOut)
        lblBalance.Text = "Current Balance = " + JStrC(SumCredit - SumDebit)
    End Sub

    Private Sub Save()
        '
        On Error Resume Next
        '
        Dim nThis As Long
        '
        nThis = nID
        '
        InputClear("tadjustments")
        '
        InputAdd(Format(RecordDate.Value, "yyyy-MM-dd HH:mm:ss"), "date", 0, False)
        ' The user's date goes in as seconds-precision text, while mod_date records the save time
        ' separately.
        InputAdd(DateTimeNow(), "mod_date", 0, False)
        '
        InputAdd(JStrL(gEmployeeID), "emp_id", 0, False)
        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
        '
        InputAdd(ResourceName, "resource", 1, False)
        InputAdd(txtDescription.Text, "description", 1, False)
        InputAdd(txtNumber.Text, "invnumber", 1, False)
        '
        If cmbQuantity.Text = "Quantity In" Then
            InputAdd(JStrD(CDbl(txtQuantity.Text)), "qtyin", 0, False)
            InputAdd("0.00", "qtyout", 0, False)
        Else
            InputAdd("0.00", "qtyin", 0, False)
            InputAdd(JStrD(CDbl(txtQuantity.Text)), "qtyout", 0, False)
        End If

        ' Credit and debit follow the same rule. Currency text is turned into a plain number
        ' first, so an entry such as a formatted amount is stored as a decimal.
        If cmbCreditDebit.Text = "Credit" Then
            InputAdd(JStrD(CDbl(strCurrencyToDecimal(txtCreditDebit.Text))), "credit", 0, False)
            InputAdd("0.00", "debit", 0, False)
        Else
            InputAdd("0.00", "credit", 0, False)
            InputAdd(JStrD(CDbl(strCurrencyToDecimal(txtCreditDebit.Text))), "debit", 0, False)
        End If
        '
        If (nThis <= 0) Then
            nThis = GenerateAdjustmentID()
            InputUpdate(nThis, True, 0)
            WriteLog("NEW", "Resource Adjustment", 0, 0)
        Else
            InputUpdate(nThis, False, 0)
            WriteLog("MODIFY", "Resource Adjustment", 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' Resets the edit panel. The combo boxes use DropDownList, so setting Text selects the
    ''' matching item; Load therefore fills the items before it calls this.
    ''' </summary>
    Private Sub Defaults()
        '
        On Error Resume Next
        '
        txtCreditDebit.Text = "0.00"
        txtQuantity.Text = "0"
        cmbQuantity.Text = "Quantity In"
        cmbCreditDebit.Text = "Credit"

    End Sub

    Private Sub frmCreditDebit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '
        On Error Resume Next
        '
        Me.Text = "Adjustments - " & ResourceName
        '
        btnDelete.Enabled = False
        btnAdd.Enabled = True
        '
        cmbCreditDebit.Items.Clear()
        cmbCreditDebit.Items.Add("Credit")
        cmbCreditDebit.Items.Add("Debit")

        pnlAdjustment.Visible = False

        cmbCreditDebit.AutoCompleteMode = AutoCompleteMode.Append
        cmbCreditDebit.DropDownStyle = ComboBoxStyle.DropDownList
        cmbCreditDebit.AutoCompleteSource = AutoCompleteSource.ListItems

        cmbQuantity.Items.Clear()
        cmbQuantity.Items.Add("Quantity In")
        cmbQuantity.Items.Add("Quantity Out")

        cmbQuantity.AutoCompleteMode = AutoCompleteMode.Append
        cmbQuantity.DropDownStyle = ComboBoxStyle.DropDownList
        cmbQuantity.AutoCompleteSource = AutoCompleteSource.ListItems
        '
        Defaults()
        '
        UpdateList()

    End Sub

    ''' <summary>
    ''' Only the quantity is checked here. The amount field is normalised by txtCreditDebit_Leave
    ''' and converted in Save.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        '
        On Error Resume Next
        '
        If Not IsNumeric(txtQuantity.Text) Then
            MsgBox("Please enter a valid quantity.")
            Exit Sub
        End If
        '
        btnAdd.Enabled = True

        pnlAdjustment.Visible = False
        ' Save runs before UpdateList so that the new or changed row and the new totals appear at
        ' once.
        Save()

        UpdateList()

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        '
        On Error Resume Next
        '
        nID = 0

        ' nID is 0, so the next Save takes the insert branch; the "NEW" text is shown only.
        txtID.Text = "NEW"

        pnlAdjustment.Visible = True
        btnAdd.Enabled = False

        Defaults()

    End Sub

    ''' <summary>
    ''' The header prefix records the current direction. Clicking a new column gives "&gt; "
    ''' (ascending). Clicking the same column again while it shows "&gt; " gives "&lt; "
    ''' (descending), and a third click returns to ascending.
    ''' </summary>
    Private Sub lvAdjustment_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvAdjustment.ColumnClick
        '
        On Error Resume Next
        '
        Dim New_Sorting_Column As ColumnHeader = lvAdjustment.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder
        '
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending.
            sort_order = SortOrder.Ascending
        Else
            ' See if this is the same column.
            If New_Sorting_Column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.
                If m_SortingColumn.Text.StartsWith("> ") Then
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
        m_SortingColumn = New_Sorting_Column
        If sort_order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If
        ' Create a comparer.
        lvAdjustment.ListViewItemSorter = New clsListviewSorter(e.Column, sort_order)
        ' Sort.
        lvAdjustment.Sort()

    End Sub

    Private Sub lvAdjustment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAdjustment.SelectedIndexChanged
        '
        On Error Resume Next
        '
        Dim obj As ListView.SelectedIndexCollection
        Dim OneSelected As Integer
        '
        nID = -1
        obj = lvAdjustment.SelectedIndices()
        ' With several rows selected, the last one in the loop wins; with none selected, nID stays
        ' at -1.
        For Each OneSelected In obj
            ' Val reads the leading number of the ID column text, so a column text that is not a
            ' number gives 0.
            nID = Val(lvAdjustment.Items.Item(OneSelected).SubItems(0).Text)
        Next
        '
        If (nID = -1) Then
            btnDelete.Enabled = False
            pnlAdjustment.Visible = False
            btnAdd.Enabled = True
            Exit Sub
        End If
        '
        btnDelete.Enabled = True
        Modify()

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        '
        On Error Resume Next
        '
        ExeQuery("DELETE FROM tadjustments WHERE id = '" + JStrL(nID) + "'", 0)
        '
        WriteLog("DELETE", "Adjustment", 0, 0)
        '
        btnAdd.Enabled = True
        pnlAdjustment.Visible = False
        UpdateList()
        btnDelete.Enabled = False

    End Sub
    ''' <summary>
    ''' Fills the edit panel from the record whose ID is in nID. For quantities, a nonzero qtyin
    ''' selects "Quantity In"; otherwise the form shows "Quantity Out" with qtyout, so a record with
    ''' qtyin 0 and qtyout 5 shows Out with 5, and one with both at 0 shows Out with 0. Credit and
    ''' debit are mapped back in the same way.
    ''' </summary>
    Sub Modify()
        '
        On Error Resume Next
        '
        Dim nValue As Double
        Dim nValue2 As Double
        '
        txtID.Text = JStrL(nID)
        '
        InputSelectID("tadjustments", nID, 0, 0)
        RecordDate.Value = DateTime.Parse(InputGet("date", 0, False, 0))
        InputAdd(Format(RecordDate.Value, "yyyy-MM-dd HH:mm"), "date", 0, False)
        '
        txtDescription.Text = InputGet("description", 1, False, 0)
        txtNumber.Text = InputGet("invnumber", 1, False, 0)
        '
        nValue = Val(InputGet("qtyin", 0, False, 0))
        nValue2 = Val(InputGet("qtyout", 0, False, 0))
        If (nValue <> 0) Then
            cmbQuantity.Text = "Quantity In"
            txtQuantity.Text = JStrD(nValue)
        Else
            cmbQuantity.Text = "Quantity Out"
            txtQuantity.Text = JStrD(nValue2)
        End If
        '
        nValue = Val(InputGet("credit", 0, False, 0))
        nValue2 = Val(InputGet("debit", 0, False, 0))
        If (nValue <> 0) Then
            cmbCreditDebit.Text = "Credit"
            txtCreditDebit.Text = JStrC(nValue)
        Else
            cmbCreditDebit.Text = "Debit"
            txtCreditDebit.Text = JStrC(nValue2)
        End If
        '
        InputCloseSelect(0)
        btnAdd.Enabled = False
        pnlAdjustment.Visible = True
        '
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '
        On Error Resume Next
        '
        Me.Close()

    End Sub

    Private Sub txtFDescription_TextChanged(sender As Object, e As EventArgs)
        '
        On Error Resume Next
        '
        UpdateList()

    End Sub

    Private Sub txtFNumber_TextChanged(sender As Object, e As EventArgs)
        '
        On Error Resume Next
        '
        UpdateList()

    End Sub

    Private Sub btnReport_Click(sender As Object, e As EventArgs) Handles btnReport.Click
        '
        On Error Resume Next
        '
        frmNote.FormType = 1
        frmNote.CaseNoteID = 0
        frmNote.Service = Me.Text
        frmNote.ReportID = -660
        ' frmNote reads the grid through the shared gListView variable, so it is set before the
        ' modal dialog opens.
        gListView = lvAdjustment
        frmNote.ShowDialog(Me)
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        '
        On Error Resume Next
        '
        LaunchHelp("h_resources.html#adjustments", "")
    End Sub

    ''' <summary>
    ''' Leaving the amount box rewrites it as formatted currency, by converting it to a number and
    ''' formatting it again.
    ''' </summary>
    Private Sub txtCreditDebit_Leave(sender As Object, e As EventArgs) Handles txtCreditDebit.Leave
        '
        On Error Resume Next
        '
        txtCreditDebit.Text = JStrC(CDbl(strCurrencyToDecimal(txtCreditDebit.Text)))
        '
    End Sub

    Private Sub txtCreditDebit_TextChanged(sender As Object, e As EventArgs) Handles txtCreditDebit.TextChanged

    End Sub
End Class

''' <summary>
''' Modal dialog that builds a filter string for the calendar list in the shared gFilterSQL from
''' optional start and end dates and a sort choice. On load, frmNote.ReportID decides whether
''' sorting and date bounds use the scheduled time column (starttime) or the creation date column
''' (date). OK rebuilds the string from scratch, then sets DialogResult so the caller can read
''' gFilterSQL. The check boxes only show or hide their date pickers, and OK reads a date only when
''' its box is checked.
''' </summary>
Public Class frmCalenderFilter

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub frmCalenderFilter_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        On Error Resume Next

        cmbSort.Items.Clear()

        ' ReportID -501 offers scheduled-date sorting and any other value creation-date sorting;
        ' the default text means a sort is always selected.
        If frmNote.ReportID = -501 Then
            cmbSort.Items.Add("Scheduled Date Ascending")
            cmbSort.Items.Add("Scheduled Date Descending")
            cmbSort.AutoCompleteMode = AutoCompleteMode.Append
            cmbSort.DropDownStyle = ComboBoxStyle.DropDownList
            cmbSort.AutoCompleteSource = AutoCompleteSource.ListItems
            cmbSort.Text = "Scheduled Date Ascending"
        Else
            cmbSort.Items.Add("Creation Date Ascending")
            cmbSort.Items.Add("Creation Date Descending")
            cmbSort.AutoCompleteMode = AutoCompleteMode.Append
            cmbSort.DropDownStyle = ComboBoxStyle.DropDownList
            cmbSort.AutoCompleteSource = AutoCompleteSource.ListItems
            cmbSort.Text = "Creation Date Ascending"
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error Resume Next
        ' The string is cleared so no earlier filter carries over; each condition starts with AND,
        ' so it must follow an existing condition.
        gFilterSQL = ""

        'Create the SQL query , and load it into the custom filter for search
        If chkStartDate.Checked Then
            gFilterSQL &= " AND "
            If cmbSort.Text = "Creation Date Ascending" Or cmbSort.Text = "Creation Date Descending" Then
                ' The sort text picks the column: creation-date sorts filter on date, scheduled
                ' ones on starttime.
                gFilterSQL &= " date>='" & Format(StartDate.Value, "yyyy-MM-dd") & "'"
            Else
                gFilterSQL &= " starttime>='" & Format(StartDate.Value, "yyyy-MM-dd") & "'"
            End If
        End If

        If chkEndDate.Checked Then
            gFilterSQL &= " AND "
            If cmbSort.Text = "Creation Date Ascending" Or cmbSort.Text = "Creation Date Descending" Then
                ' Adding 23:59:59 makes the end bound cover the whole end day.
                gFilterSQL &= " date<='" & Format(EndDate.Value, "yyyy-MM-dd") & " 23:59:59'"
            Else
                gFilterSQL &= " starttime<='" & Format(EndDate.Value, "yyyy-MM-dd") & " 23:59:59'"
            End If

        End If

        ' ORDER BY comes after all conditions; sort text matching none of these four adds no
        ' ordering.
        If cmbSort.Text = "Creation Date Ascending" Then 'Ascending Oldest first
            gFilterSQL &= " ORDER BY date ASC"
        ElseIf cmbSort.Text = "Creation Date Descending" Then 'Descending Newest first
            gFilterSQL &= " ORDER BY date DESC"
        ElseIf cmbSort.Text = "Scheduled Date Ascending" Then
            gFilterSQL &= " ORDER BY starttime ASC"
        ElseIf cmbSort.Text = "Scheduled Date Descending" Then
            gFilterSQL &= " ORDER BY starttime DESC"
        End If

        ' Hide keeps this instance and its chosen values for the next showing.
        ' DialogResult hides the modal window as Hide does, and under Mono also enables its owner again.
        DialogResult = DialogResult.OK 'Close the control window
    End Sub

    Private Sub chkStartDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkStartDate.CheckedChanged
        On Error Resume Next
        ' Hiding the picker matches btnOK, which ignores a date whose box is unchecked.
        If chkStartDate.Checked Then
            StartDate.Visible = True
        Else
            StartDate.Visible = False
        End If
    End Sub

    Private Sub chkEndDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkEndDate.CheckedChanged
        On Error Resume Next
        If chkEndDate.Checked Then
            EndDate.Visible = True
        Else
            EndDate.Visible = False
        End If
    End Sub
End Class

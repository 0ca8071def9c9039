''' <summary>
''' Pairs each office in toutlet with a DSS outlet name picked from mdlGlobal.g_oulet_name_list and
''' writes the choices back to toutlet. When the form becomes visible it rebuilds the grid, with one
''' row per toutlet record and that record's id kept in the Tag of its first cell. Closing the form
''' checks that every row has a choice and then calls saveOutletNames, which updates each record by
''' that Tag id in dss_outlet_name, or in dss_outlet_name2 when AddExtra is True.
''' </summary>
Public Class frmMatchOutletNames
    Public AddExtra As Boolean = False 'used to add the extra drop down
    Public ID2 As Long
    Public Sub saveOutletNames()
        Dim thisID As Long
        Application.DoEvents()
        ' Closes the select left open by the grid fill before any row is updated.
        mdlDatabase.InputCloseSelect(0)
        For i As Integer = 0 To DataGridView1.RowCount - 1
            ' Cleared for every row, so one row's value never carries into the next update.
            mdlDatabase.InputClear("toutlet")
            'note change to tag
            thisID = Val(DataGridView1.Rows(i).Cells(0).Tag)
            If AddExtra = False Then
                mdlDatabase.InputAdd(DataGridView1.Rows(i).Cells(1).Value, "dss_outlet_name", 2, False)
            Else
                mdlDatabase.InputAdd(DataGridView1.Rows(i).Cells(1).Value, "dss_outlet_name2", 2, False)
            End If
            ' With AddExtra False a row whose Tag gives id 0 is not written and only shows a
            ' message; with AddExtra True the update runs even for id 0.
            If thisID <> 0 Or AddExtra = True Then
                mdlDatabase.InputUpdate(thisID, False, 0)
            Else
                MsgBox("Error ID=0")
            End If

            Application.DoEvents()
        Next
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
    Private Sub frmMatchOutletNames_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        For i As Integer = 0 To DataGridView1.RowCount - 1
            ' The first empty row cancels the close and shows the message once.
            If Len(DataGridView1.Rows(i).Cells(1).Value) = 0 Then
                e.Cancel = True
                MsgBox("You must select a matching DSS Outlet Name for each Office Name!")
                Exit For
            End If
        Next
        ' Called on every close attempt, including one just cancelled above, so the grid as it
        ' stands is saved each time.
        Call saveOutletNames()
    End Sub
    Private Sub frmMatchOutletNames_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            Me.DataGridView1.AllowUserToAddRows = False
            Me.DataGridView1.Columns.Clear()
            Me.DataGridView1.Rows.Clear()
            Me.DataGridView1.Columns.Add("Office Name", "Office Name")
            Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = "Office Name"
            Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True
            Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Width = 300
            Dim tCombo As New DataGridViewComboBoxColumn
            tCombo.Name = "DSS Outlet Name"
            For Each n As String In mdlGlobal.g_oulet_name_list
                AddCmbItem(tCombo, n)
            Next
            Me.DataGridView1.Columns.Add(tCombo)
            Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Width = 300
            ' Starts at 0 and follows Rows.Add, because the rows were cleared just above.
            Dim i As Integer
            mdlDatabase.SelQuery("SELECT * FROM toutlet", 0, 0, True)
            Do While mdlDatabase.slsGetRow(0)
                Me.DataGridView1.Rows.Add(New Object() {""})
                Me.DataGridView1.Rows(i).Cells(0).Value = mdlDatabase.InputGet("name", 2, False, 0)
                ' The record id goes in the Tag, not a visible cell; saveOutletNames reads it back
                ' with Val.
                Me.DataGridView1.Rows(i).Cells(0).Tag = mdlDatabase.InputGet("id", 0, False, 0)
                Me.DataGridView1.Rows(i).Cells(1).Value = ""
                i = i + 1
            Loop
            mdlDatabase.InputCloseSelect(0)
        End If
    End Sub

    Private Sub frmMatchOutletNames_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        ' Only errors whose context is exactly Formatting combined with PreferredSize are
        ' silenced; any other context still throws.
        If (e.Context = (DataGridViewDataErrorContexts.Formatting Or DataGridViewDataErrorContexts.PreferredSize)) Then
            e.ThrowException = False
        End If
    End Sub
End Class

''' <summary>
''' Offers to show cloud details through ShowCloud or close, and stores the "don't show" choice in
''' the database.
''' </summary>
Public Class frmCloudDetails


    Private Sub btnNotNow_Click(sender As Object, e As EventArgs) Handles btnNotNow.Click
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub btnViewDetails_Click(sender As Object, e As EventArgs) Handles btnViewDetails.Click
        On Error Resume Next
        ShowCloud()
    End Sub

    Private Sub chkDontShow_CheckedChanged(sender As Object, e As EventArgs) Handles chkDontShow.CheckedChanged
        On Error Resume Next


        ' The encrypted flag goes into backv on every trwd row, since the update has no WHERE.
        If chkDontShow.Checked = True Then
            ExeQuery("UPDATE trwd SET backv='" + InputEncrypt("1", 2) + "'")
        Else
            ExeQuery("UPDATE trwd SET backv='" + InputEncrypt("0", 2) + "'")
        End If

    End Sub
End Class

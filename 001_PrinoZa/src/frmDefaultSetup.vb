Public Class frmDefaultSetup


    ''' <summary>
    ''' Ends ShowDialog by its DialogResult rather than closing, so the form and its selections stay available afterwards.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error Resume Next
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Server_CheckedChanged(sender As Object, e As EventArgs) Handles Server.CheckedChanged

    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchWebsite("help_setup.html")
    End Sub
End Class

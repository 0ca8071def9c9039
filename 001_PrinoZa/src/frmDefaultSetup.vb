Public Class frmDefaultSetup


    ''' <summary>
    ''' Hides rather than closes, so the form and its selections stay available afterwards.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error Resume Next
        Me.Hide()
    End Sub

    Private Sub Server_CheckedChanged(sender As Object, e As EventArgs) Handles Server.CheckedChanged

    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchWebsite("help_setup.html")
    End Sub
End Class

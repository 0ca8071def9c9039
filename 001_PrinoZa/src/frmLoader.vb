''' <summary>
''' Start-up window that frmMain_Load shows as a dialog once the settings are read. It makes the
''' first connection to the database while it shows, so that Reconnect can open frmSettings over
''' it when the server cannot be reached, then closes itself. frmMain_Load logs in after it.
''' </summary>
Public Class frmLoader

    Private Sub frmLoader_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        On Error Resume Next

        ' DoEvents paints the window before the connection blocks the UI thread.
        Application.DoEvents()
        Reconnect(0)
        Close()
    End Sub

End Class

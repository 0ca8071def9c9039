''' <summary>
''' About box of the Help menu (frmMain.Start.vb). The version is the one CheckUpdateVersion
''' (frmMain.Update.vb) sends; the registration id is gRSID once the program is registered.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next

        lblVersion.Text = "Version 2.7692"
        If Len(gRSID) > 0 Then lblRegistration.Text = "Registration ID: " & gRSID Else lblRegistration.Text = ""
    End Sub

End Class

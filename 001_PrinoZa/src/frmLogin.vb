''' <summary>
''' User name and password dialog. With CheckAdmin False it logs the user in through CheckLogin,
''' which sets gEmployeeID and the session globals; ConnectDatabase reads gEmployeeID = 0 after it
''' as nobody logged in. With CheckAdmin True it only confirms an administrator through
''' CheckAdminLogin and sets IsAdmin, leaving the session as it is.
''' </summary>
Public Class frmLogin

    Public CheckAdmin As Boolean
    Public IsAdmin As Boolean

    Private Sub frmLogin_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        On Error Resume Next

        If Not Visible Then Exit Sub
        IsAdmin = False
        txtPassword.Text = ""
        If CheckAdmin Then Text = " Administrator Login " Else Text = " Login "
        If Len(txtUsername.Text) > 0 Then txtPassword.Select() Else txtUsername.Select()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error Resume Next

        If CheckAdmin Then
            IsAdmin = CheckAdminLogin(txtUsername.Text, txtPassword.Text)
            If IsAdmin Then DialogResult = DialogResult.OK : Exit Sub
        ElseIf CheckLogin(txtUsername.Text, txtPassword.Text) = 1 Then
            DialogResult = DialogResult.OK
            Exit Sub
        End If

        ' A refused attempt keeps the dialog open for another try or Cancel.
        MsgBox("The user name or password is incorrect.")
        txtPassword.Text = ""
        txtPassword.Select()
    End Sub

    Private Sub frmLogin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next

        ' A login that is given up clears gEmployeeID: ConnectDatabase then ends the start, or
        ' stays logged out.
        If Not CheckAdmin And DialogResult <> DialogResult.OK Then gEmployeeID = 0
    End Sub

End Class

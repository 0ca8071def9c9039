''' <summary>
''' Dialog that asks for a name and will not close until the name is non-empty and no other
''' tcalendar row uses it. ID holds the record being edited so that its own row is not counted as a
''' duplicate. Both OK and closing run CheckIfOK.
''' </summary>
Public Class frmNameDescription
    Public ID As Long

    Public Function CheckIfOK()
        On Error Resume Next

        If Len(txtName.Text) = 0 Then
            MsgBox("Please enter a name.")
            Return False
        End If

        ' The name is encoded with InputEncrypt before comparison, so it matches how names are
        ' stored. A count above zero for a different id means the name is taken.
        If GetTotal("tcalendar WHERE name='" + InputEncrypt(txtName.Text, 2, False) + "' AND id<>'" + JStrL(ID) + "'", 0, 0, True) > 0 Then
            MsgBox("The name is already in use. please enter a different name.")
            Return False
        End If

        Return True
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error Resume Next

        If CheckIfOK() = True Then
            ' Under Mono, Hide leaves a modal dialog's owner disabled; this ends the dialog the same way.
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub frmNameDescription_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmClient_FormClosing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        On Error Resume Next

        ' Any close, including the window's close button, runs the same check, so an empty or
        ' duplicate name keeps the dialog open.
        If CheckIfOK() = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub frmNameDescription_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

    End Sub
End Class

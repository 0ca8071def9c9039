''' <summary>
''' Dialog for picking one letter for a keyboard shortcut: the caller sets Keyboard before showing
''' it and reads Keyboard back after it closes.
''' </summary>
Public Class frmKeyboardShortcut

    Public Keyboard As String
    Private Sub frmKeyboardShortcut_Load(sender As Object, e As EventArgs) Handles Me.Load
        On Error Resume Next
        txtKey.Items.Add("A")
        txtKey.Items.Add("B")
        txtKey.Items.Add("D")
        txtKey.Items.Add("E")
        txtKey.Items.Add("F")
        txtKey.Items.Add("H")
        txtKey.Items.Add("I")
        txtKey.Items.Add("J")
        txtKey.Items.Add("K")
        txtKey.Items.Add("L")
        txtKey.Items.Add("M")
        txtKey.Items.Add("N")
        txtKey.Items.Add("O")
        txtKey.Items.Add("Q")
        txtKey.Items.Add("R")
        txtKey.Items.Add("T")
        txtKey.Items.Add("U")
        txtKey.Items.Add("Y")
        txtKey.Items.Add("Z")

        txtKey.AutoCompleteMode = AutoCompleteMode.Append
        ' DropDownList style restricts the choice to the listed letters, and append autocomplete
        ' completes a typed letter from the list.
        txtKey.DropDownStyle = ComboBoxStyle.DropDownList
        txtKey.AutoCompleteSource = AutoCompleteSource.ListItems

        txtKey.Text = Keyboard
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        On Error Resume Next
        ' Copies the selection back before closing so the caller can read it.
        Keyboard = txtKey.Text
        Me.Close()
    End Sub
End Class

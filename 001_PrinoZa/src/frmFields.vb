''' <summary>
''' Lets the user pick an existing field by its trimmed label and copies it onto the field at
''' CopyToIndex on the shared custom form, then reloads that target's settings. The caller sets
''' CopyToIndex before OK is clicked.
''' </summary>
Public Class frmFields

    Public CopyToIndex As Integer

    Private Sub frmFields_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With On Error Resume Next, a failing lookup leaves the list partly filled instead of
        ' raising.
        On Error Resume Next

        cmbFields.Items.Clear()

        Dim count As Integer = frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(-1, 21230, "glbField_Count", -1)
        For i = 0 To count - 1
            cmbFields.Items.Add(Trim(frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(i, 23645, "LabelName", -1)))
        Next

        cmbFields.AutoCompleteMode = AutoCompleteMode.Append
        ' DropDownList keeps Text to loaded labels, so OK only ever matches names gathered here.
        cmbFields.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFields.AutoCompleteSource = AutoCompleteSource.ListItems
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error Resume Next

        ' Starts at 0, and the first index whose label matches wins, so duplicate labels always
        ' resolve to the lowest index.
        Dim SelectedIndex As Integer

        If Len(cmbFields.Text) > 0 Then

            Dim count As Integer = frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(-1, 21230, "glbField_Count", -1)
            For i = 0 To count - 1
                If cmbFields.Text = Trim(frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(i, 23645, "LabelName", -1)) Then
                    SelectedIndex = i
                    Exit For
                End If

            Next

            frmCustomForm.CustomContainer1.CustomForm1.CopyField(SelectedIndex, CopyToIndex)
            frmCustomForm.CustomContainer1.CustomForm1.ReloadSettings(CopyToIndex)
            Me.Close()

        Else
            MsgBox("Please select a field")
        End If


    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        On Error Resume Next
        Me.Close()

    End Sub


End Class

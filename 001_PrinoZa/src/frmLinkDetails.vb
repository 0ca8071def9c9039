''' <summary>
''' Collects a link type and a relationship description for a client link, with a separate mode for
''' entering a count of dependents. The caller sets LinkType and Generic before showing the form.
''' Load fills the type choices and calls UpdateDescription, which either switches to number entry
''' or loads description suggestions. The key and closing handlers read the current mode back from
''' Label1's text, and the Closing handler keeps the form open until its checks pass.
''' </summary>
Public Class frmLinkDetails

    Public LinkType As String
    Public Generic As Integer

    Private Sub frmLinkDetails_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' These checks run on every close, including btnClose. Each failing check shows its own
        ' message, so one close attempt can raise several.
        On Error Resume Next

        If Len(Trim(Me.txtDescription.Text)) = 0 Then
            MsgBox("Please enter a description.")
            e.Cancel = True
        End If

        If Len(Trim(Me.cmbLinkType.Text)) = 0 Then
            MsgBox("Please enter a description.")
            e.Cancel = True
        End If

        ' Val gives 0 for empty or non-numeric text, so in dependents mode only a count of at
        ' least 1 passes. A count of 10 or more also needs a Yes before the form closes.
        If Me.Label1.Text = "Enter number of dependents" And Val(Me.txtDescription.Text) <= 0 Then
            MsgBox("Please enter the number of dependents.")
            e.Cancel = True
        End If

        If Me.Label1.Text = "Enter number of dependents" And Val(Me.txtDescription.Text) >= 10 Then
            If MsgBox("Are you sure the number of dependents is correct?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub frmLinkDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        On Error Resume Next

        Me.cmbLinkType.Items.Clear()
        Me.cmbLinkType.Items.Add("Single")
        Me.cmbLinkType.Items.Add("Partner")
        Me.cmbLinkType.Items.Add("Dependent")

        Me.cmbLinkType.AutoCompleteMode = AutoCompleteMode.Append
        Me.cmbLinkType.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbLinkType.AutoCompleteSource = AutoCompleteSource.ListItems
        Me.cmbLinkType.Text = LinkType

        ' The label is reset here because UpdateDescription only ever changes it to dependents
        ' mode, never back.
        Me.Label1.Text = "Enter client Relationship Description"
        UpdateDescription()

    End Sub

    Public Sub UpdateDescription()

        Dim ds As Boolean

        ds = False
        ' A Generic value of 1 locks the link type. If Dependent is chosen, the description
        ' becomes a count and no suggestions are loaded.
        If Generic = 1 Then
            Me.cmbLinkType.Enabled = False
            If "Dependent" = Me.cmbLinkType.Text Then
                Me.Label1.Text = "Enter number of dependents"
                Me.txtDescription.Items.Clear()
                ds = True
            End If
        Else
            Me.cmbLinkType.Enabled = True
        End If

        If ds = False Then

            Dim linkDescription As String

            linkDescription = ""

            Me.txtDescription.Items.Clear()

            ' List 3 is the same list that edit_list opens in frmDropList.
            SelQuery("SELECT * FROM tdlist WHERE list_id='3'", 0, 0, True)
            Do While slsGetRow(0)
                Me.txtDescription.Items.Add(InputGet("list_item", 1, False, 0))
            Loop

            If Me.txtDescription.Items.Count <= 0 Then

                ' link_type is compared with its InputEncrypt form. The condition drops only rows
                ' that are both GENERIC and Dependent, and the loop skips empty descriptions.
                SelQuery("SELECT DISTINCT description FROM tlink_client WHERE client_id<>'GENERIC' OR link_type<>'" + InputEncrypt("Dependent", 1, False) + "'", 0, 0, True)
                Do While slsGetRow(0)
                    linkDescription = InputGet("description", 1, False, 0)
                    If Len(linkDescription) > 0 Then
                        Me.txtDescription.Items.Add(linkDescription)
                    End If
                Loop
            End If

        End If

    End Sub

    Private Sub txtDescription_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDescription.KeyPress

        On Error Resume Next

        If Me.Label1.Text = "Enter number of dependents" Then
            ' Backspace and the digits 0 to 9 pass through; setting Handled suppresses any other
            ' key.
            If e.KeyChar <> Chr(8) Then
                If e.KeyChar.ToString() >= "0" And e.KeyChar.ToString() <= "9" Then Exit Sub
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtDescription_KeyUp(sender As Object, e As KeyEventArgs) Handles txtDescription.KeyUp

        On Error Resume Next

        AutoCompleteCombo_KeyUp(Me.txtDescription, e)

    End Sub

    Private Sub txtDescription_Leave(sender As Object, e As EventArgs) Handles txtDescription.Leave

        On Error Resume Next

        AutoCompleteCombo_Leave(Me.txtDescription)

    End Sub

    Private Sub txtDescription_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txtDescription.SelectedIndexChanged

        On Error Resume Next

        NameFormatField(txtDescription)

    End Sub

    Private Sub cmbLinkType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLinkType.SelectedIndexChanged

    End Sub

    Private Sub txtDescription_TextChanged(sender As Object, e As EventArgs) Handles txtDescription.TextChanged

        NameFormatField(Me.txtDescription)

    End Sub

    Private Sub edit_list_Click(sender As Object, e As EventArgs) Handles edit_list.Click

        ' This needs access level A017. The suggestions already loaded stay as they are until
        ' UpdateDescription runs again.
        If AccessLevelCheck("A017", True) = True Then
            frmDropList.ListID = 3
            Call frmDropList.ShowDialog(Me)
        End If

    End Sub
End Class

''' <summary>
''' Contact details of the clients in the caller's list: Source 1 is frmFind's search results
''' (client id in each row's text), Source 3 is frmCalendar's list calendar (client id in the
''' last-name cell's tag). Email writes to the selected rows, or to all rows when none is
''' selected. openclient is also called on its own by frmCalendar for one client's address.
''' </summary>
Public Class frmContact

    Public Source As Integer

    Private ReadOnly FieldTypes() As String = {"FirstName", "LastName", "Organization", "HomePhone", "Mobile", "Email"}

    ''' <summary>
    ''' Opens the e-mail program on Address (addresses separated by commas). SendType 1 writes to
    ''' the address; 2 sends blind copies, so that clients written to together do not see each
    ''' other's address.
    ''' </summary>
    Public Sub openclient(Address As String, SendType As Integer)
        Try
            If SendType = 1 Then Process.Start("mailto:" & Address) Else Process.Start("mailto:?bcc=" & Address)
        Catch ex As Exception
            MsgBox("Unable to open the e-mail program.")
        End Try
    End Sub

    Private Sub frmContact_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        On Error Resume Next

        If Not Visible Then Exit Sub

        Dim IDs As New List(Of Long)
        Dim ID As Long
        If Source = 1 Then
            For Each Item As ListViewItem In frmFind.lvResults.Items
                ID = Val(Item.Text)
                If Not IDs.Contains(ID) Then IDs.Add(ID)
            Next
        ElseIf Source = 3 Then
            For Each Item As ListViewItem In frmCalendar.lvListCalendar.Items
                ID = Val(Item.SubItems(5).Tag)
                If Not IDs.Contains(ID) Then IDs.Add(ID)
            Next
        End If

        ' Column names are looked up once, before the client rows are read.
        Dim Names(FieldTypes.Length - 1) As String
        Dim Cases(FieldTypes.Length - 1) As Integer
        For n As Integer = 0 To FieldTypes.Length - 1
            Names(n) = GetFieldOfType(FieldTypes(n), Cases(n))
        Next

        lvContacts.Clear()
        lvContacts.Columns.Add("Client ID", 70)
        For Each Title As String In {"First Name", "Last Name", "Organization", "Phone", "Mobile", "Email"}
            lvContacts.Columns.Add(Title, 100)
        Next

        ' Ids 0 and 1 are no client (1 is the general record).
        For Each ID In IDs
            If ID > 1 AndAlso InputSelectID("tclientdetails", ID, 0, 0) = True Then
                Dim Row As New ListViewItem
                Row.Text = JStrL(ID)
                For n As Integer = 0 To FieldTypes.Length - 1
                    If Len(Names(n)) > 0 Then Row.SubItems.Add(InputGet(Names(n), Cases(n), False, 0)) Else Row.SubItems.Add("")
                Next
                lvContacts.Items.Add(Row)
            End If
            InputCloseSelect(0)
        Next
    End Sub

    Private Sub btnEmail_Click(sender As Object, e As EventArgs) Handles btnEmail.Click
        On Error Resume Next

        Dim Emails As New List(Of String)
        For Each Row As ListViewItem In lvContacts.Items
            If (Row.Selected Or lvContacts.SelectedItems.Count = 0) And Len(Row.SubItems(6).Text) > 0 Then Emails.Add(Row.SubItems(6).Text)
        Next

        If Emails.Count = 0 Then
            MsgBox("There is no email address to write to.")
        Else
            openclient(String.Join(",", Emails), If(Emails.Count = 1, 1, 2))
        End If
    End Sub

End Class

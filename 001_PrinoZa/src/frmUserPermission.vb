''' <summary>
''' Lets the user choose which employees, plus the [ALL] and [ADMIN] entries, get read and write
''' permission. The caller sets WritePermission, ReadPermission and UserID before showing the form,
''' then reads the two strings back after it closes. Load fills both checked lists with
''' MyListBoxItem entries, each pairing a display name with an id, and ticks the ones found in the
''' incoming strings. OK rebuilds both strings from the ticked items.
''' </summary>
Public Class MyListBoxItem
    Public Property Name As String
    Public Property ExtraData As String

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
Public Class frmUserPermission
    ''' <summary>
    ''' Both permission strings are runs of bracketed ids, such as "[-1][12]"; passing "[HIDE
    ''' WRITE]" as WritePermission shrinks the form to show only the read list.
    ''' </summary>
    Public WritePermission As String
    Public ReadPermission As String
    Public UserID As Long
    Private Sub frmUserPermission_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim itm As MyListBoxItem
        Dim i As Integer
        Dim m As Integer
        chkRead.Items.Clear()
        chkWrite.Items.Clear()
        If WritePermission = "[HIDE WRITE]" Then
            Me.Width = chkRead.Right
            Label1.Text = "Select Users"
        Else
            Me.Width = chkRead.Width * 2
            Label1.Text = "Allow Read"
        End If

        ' The [ALL] (-1) and [ADMIN] (-2) entries are added first, so index 0 is always [ALL] in
        ' both lists.
        itm = New MyListBoxItem
        itm.Name = "[ALL]"
        itm.ExtraData = "-1"
        chkRead.Items.Add(itm)
        itm = New MyListBoxItem
        itm.Name = "[ALL]"
        itm.ExtraData = "-1"
        chkWrite.Items.Add(itm)

        itm = New MyListBoxItem
        itm.Name = "[ADMIN]"
        itm.ExtraData = "-2"
        chkRead.Items.Add(itm)
        itm = New MyListBoxItem
        itm.Name = "[ADMIN]"
        itm.ExtraData = "-2"
        chkWrite.Items.Add(itm)
        btnOK.Enabled = True
        Err.Clear()
        ' The current user's own row is left out, and rows whose username is "admin999" are
        ' skipped below.
        SelQuery("SELECT * FROM temployee WHERE id<>'" + JStrL(UserID) + "'", 0, 0, True)
        While slsGetRow(0)
            itm = New MyListBoxItem
            itm.Name = InputGet("displayname", 2, False, 0)
            itm.ExtraData = InputGet("id", 0, False, 0)
            If InputGet("username", 2, False, 0) <> "admin999" Then
                chkRead.Items.Add(itm)
                chkWrite.Items.Add(itm)
            End If

        End While
        ' Under On Error Resume Next, a failed load is only noticed here, and OK is disabled so a
        ' partial list cannot be saved.
        If Err.Number <> 0 Then
            MsgBox("The employee list could not be loaded: " + Err.Description)
            btnOK.Enabled = False
            Err.Clear()
        End If
        i = 0
        m = 0
        For a As Integer = 0 To chkRead.Items.Count - 1
            ' The brackets keep id 1 from matching inside "[12]"; for example, "[-2][7]" ticks
            ' [ADMIN] and employee 7.
            If InStr(ReadPermission, "[" + chkRead.Items(a).ExtraData + "]") > 0 Then
                chkRead.SetItemChecked(a, True)
                i = i + 1
            Else
                chkRead.SetItemChecked(a, False)
            End If
        Next
        For a As Integer = 0 To chkWrite.Items.Count - 1
            If InStr(WritePermission, "[" + chkWrite.Items(a).ExtraData + "]") > 0 Then
                chkWrite.SetItemChecked(a, True)
                m = m + 1
            Else
                chkWrite.SetItemChecked(a, False)
            End If
        Next
        ' If no id matched, [ALL] is ticked as the default.
        If i = 0 Then
            chkRead.SetItemChecked(0, True)
        End If
        If m = 0 Then
            chkWrite.SetItemChecked(0, True)
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error Resume Next
        ReadPermission = ""
        WritePermission = ""
        ' One loop serves both lists because they were filled with the same items in the same
        ' order.
        For a As Integer = 0 To chkRead.Items.Count - 1
            If chkRead.GetItemChecked(a) Then ReadPermission += "[" + chkRead.Items(a).ExtraData + "]"
            If chkWrite.GetItemChecked(a) Then WritePermission += "[" + chkWrite.Items(a).ExtraData + "]"
        Next
        Me.Close()
    End Sub

    Private Sub chkRead_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkRead.ItemCheck
        ' Only when UserID is 0 is the new check state passed to SelectAllList.
        If UserID = 0 Then SelectAllList(e.Index, e.NewValue, chkRead)
    End Sub

    Private Sub chkRead_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkRead.SelectedIndexChanged
    End Sub

    Private Sub chkWrite_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkWrite.ItemCheck
        If UserID = 0 Then SelectAllList(e.Index, e.NewValue, chkWrite)
    End Sub

    Private Sub chkWrite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkWrite.SelectedIndexChanged
    End Sub
End Class

' Lets the user choose which users, group and location a calendar is shared with, and keeps those
' choices in the public strUser, strGroup and strLocation fields. Load reads those fields and
' Type, so they must be set before the form loads. Load then fills a checked user list and two
' combos from frmCalendar's list views. SaveChanges writes the controls back into the fields. It
' runs from the OK button and from each combo change, and a combo change also updates frmCalendar
' and switches its tab. The Loading flag keeps the combo handlers idle while Load sets their
' initial text.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Public Class frmCalendarSelect

    Public strUser As String
    Public strGroup As String
    Public strLocation As String
    Public strUserName As String
    Public [Type] As Integer
    ''' <summary>
    ''' True for the whole of Load, so setting the combo text there does not trigger a save or
    ''' update frmCalendar.
    ''' </summary>
    Dim Loading As Boolean
    Sub SaveChanges()

        'On Error Resume Next

        Dim i As Integer
        '
        strUser = ""
        ' Starting at 1 skips the "[ALL]" entry at index 0.
        For i = 1 To chkUsers.Items.Count - 1
            If chkUsers.GetItemChecked(i) = True Then
                ' Each checked name is mapped to an index by frmCalendar.GetUserIndex and wrapped
                ' in brackets. Two checked users give a string such as "[3][7]", the bracketed
                ' form that Load searches with InStr.
                strUser = strUser + "[" + JStrL(frmCalendar.GetUserIndex(chkUsers.Items(i))) + "]"
            End If
        Next i

        strGroup = cmbGroup.Text
        strLocation = cmbLocation.Text

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        'On Error Resume Next

        SaveChanges()
        Close()
    End Sub


    Private Sub frmCalendar_FormClosing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        'On Error Resume Next
        ' Check if it is to be shared with someone yet

        If (Len(strUser) = 0 Or strUser = "[None]") And (Len(strGroup) = 0 Or strGroup = "[None]") And (Len(strLocation) = 0 Or strLocation = "[None]") Then

        End If

    End Sub

    Private Sub frmCalendarSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'On Error Resume Next

        Loading = True

        chkUsers.Items.Clear()
        ' Stays "None" unless an unchecked user's name matches strUserName below.
        lblUserName.Text = "None"
        chkUsers.Items.Add("[ALL]", False)
        For i As Integer = 0 To frmCalendar.lvUsers.Items.Count - 1
            ' A user whose Tag appears bracketed in strUser is listed as checked. The unchecked
            ' user named strUserName is shown on the label instead of being listed.
            If InStr(strUser, "[" + frmCalendar.lvUsers.Items(i).Tag + "]") > 0 Then
                chkUsers.Items.Add(frmCalendar.lvUsers.Items(i).SubItems(1).Text, True)
            Else
                If strUserName = frmCalendar.lvUsers.Items(i).SubItems(1).Text Then
                    lblUserName.Text = strUserName
                Else
                    chkUsers.Items.Add(frmCalendar.lvUsers.Items(i).SubItems(1).Text, False)
                End If
            End If
        Next i
        cmbGroup.Items.Clear()
        cmbGroup.Items.Add("[None]")
        For i As Integer = 0 To frmCalendar.lvGroup.Items.Count - 1
            ' A group is offered if its Tag equals the current employee id, or if its fourth
            ' column's tag contains that id or "-1" in brackets.
            If frmCalendar.lvGroup.Items(i).Tag = JStrL(gEmployeeID) Or _
                InStr(frmCalendar.lvGroup.Items(i).SubItems(3).Tag, "[" & JStrL(gEmployeeID) & "]") > 0 Or _
                InStr(frmCalendar.lvGroup.Items(i).SubItems(3).Tag, "[-1]") > 0 Then
                cmbGroup.Items.Add(frmCalendar.lvGroup.Items(i).SubItems(1).Text)
            End If
        Next i
        cmbGroup.AutoCompleteMode = Windows.Forms.AutoCompleteMode.Append ' 2
        cmbGroup.DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
        cmbGroup.AutoCompleteSource = Windows.Forms.AutoCompleteSource.ListItems
        If Len(strGroup) = 0 Then
            cmbGroup.Text = "[None]"
        Else
            cmbGroup.Text = strGroup
        End If
        ' Type 1 locks the group choice, and Type 2 locks the location choice further down.
        If [Type] = 1 Then
            cmbGroup.Enabled = False
        Else
            cmbGroup.Enabled = True
        End If
        cmbLocation.Items.Clear()
        cmbLocation.Items.Add("[None]")
        For i As Integer = 0 To frmCalendar.lvLocation.Items.Count - 1
            ' Uses the same owner, member or "[-1]" test as the group list.
            If frmCalendar.lvLocation.Items(i).Tag = JStrL(gEmployeeID) Or _
                InStr(frmCalendar.lvLocation.Items(i).SubItems(3).Tag, "[" & JStrL(gEmployeeID) & "]") > 0 Or _
                InStr(frmCalendar.lvLocation.Items(i).SubItems(3).Tag, "[-1]") > 0 Then
                cmbLocation.Items.Add(frmCalendar.lvLocation.Items(i).SubItems(1).Text)
            End If
        Next i
        cmbLocation.AutoCompleteMode = Windows.Forms.AutoCompleteMode.Append ' 2
        cmbLocation.DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
        cmbLocation.AutoCompleteSource = Windows.Forms.AutoCompleteSource.ListItems
        If Len(strLocation) = 0 Then
            cmbLocation.Text = "[None]"
        Else
            cmbLocation.Text = strLocation
        End If
        If [Type] = 2 Then
            cmbLocation.Enabled = False
        Else
            cmbLocation.Enabled = True
        End If

        Loading = False

    End Sub


    Sub UserSelect()
    End Sub

    Private Sub cmbUser_SelectedIndexChanged(sender As Object, e As EventArgs)

        'On Error Resume Next
        UserSelect()

    End Sub

    ''' <summary>
    ''' "[None]" falls back to UserSelect, which does nothing. Any other group switches frmCalendar
    ''' to tab 1 and selects that list by name.
    ''' </summary>
    Sub GroupSelect()
        'On Error Resume Next

        If cmbGroup.Text = "[None]" Then
            UserSelect()
        Else
            frmCalendar.TabControl1.SelectedIndex = 1
            frmCalendar.SelectCalList(cmbGroup.Text)
        End If
    End Sub
    Private Sub cmbGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGroup.SelectedIndexChanged


        'On Error Resume Next
        If Loading Then Exit Sub

        ' The fields are saved before UpdateShareCalendar, so they already hold the new choice
        ' when frmCalendar is updated.
        SaveChanges()
        frmCalendar.UpdateShareCalendar()
        GroupSelect()


    End Sub
    ''' <summary>
    ''' With no location this falls back to GroupSelect, so a chosen group is still shown. Only when
    ''' both are "[None]" does nothing change.
    ''' </summary>
    Sub LocationSelect()
        ' On Error Resume Next

        If cmbLocation.Text = "[None]" Then
            GroupSelect()
        Else
            frmCalendar.TabControl1.SelectedIndex = 2
            frmCalendar.SelectCalList(cmbLocation.Text)
        End If

    End Sub

    Private Sub cmbLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLocation.SelectedIndexChanged
        ' On Error Resume Next
        If Loading Then Exit Sub

        SaveChanges()
        frmCalendar.UpdateShareCalendar()
        LocationSelect()
    End Sub

    Private Sub chkUsers_Click(sender As Object, e As EventArgs) Handles chkUsers.Click

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so the new state is read from e.NewValue.
    ''' Unchecking "[ALL]" leaves the other items as they are.
    ''' </summary>
    Private Sub chkUsers_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkUsers.ItemCheck
        ' If checking ALL, check them all
        If e.Index = 0 AndAlso e.NewValue = CheckState.Checked Then
            For i As Integer = 1 To chkUsers.Items.Count - 1
                chkUsers.SetItemCheckState(i, CheckState.Checked)
            Next
        End If
    End Sub

    Private Sub chkUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkUsers.SelectedIndexChanged
        ' If checking ALL, check then all
        If chkUsers.GetItemChecked(0) Then
            For i As Integer = 1 To chkUsers.Items.Count - 1
                chkUsers.SetItemCheckState(i, CheckState.Checked)
            Next
        End If
    End Sub

    Private Sub chkUsers_SelectedValueChanged(sender As Object, e As EventArgs) Handles chkUsers.SelectedValueChanged


    End Sub
End Class

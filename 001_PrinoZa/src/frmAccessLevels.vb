' Lets an administrator manage the access levels stored in the tal table. Levels can be created,
' deleted, or deactivated and reactivated, and each level's permission string can be edited by
' ticking a checklist or applying a preset. RefreshList reads every tal row into nList and adds it
' to the list box in the same order, so a list index is also an nList index. Ticks are joined into
' a comma-separated string of ALList codes in nList(i).Data, and the entry is flagged Changed.
' SaveChanges writes the entries back and IsSaved checks the flags, so refreshing or closing
' offers to save pending edits.
Option Explicit On

#Region "frmAccessLevels Class"

Public Class frmAccessLevels

#Region "Structure"

    ''' <summary>
    ''' One tal row held in memory. Data and DataService carry the al_data and als_data strings, and
    ''' Changed marks edits that SaveChanges has not yet written.
    ''' </summary>
    Public Structure AccessLevelList
        Public ID As Long                               ' ID
        Public active As Boolean                        ' active 1=active
        Public IDCode As String                         ' 2999-2I1-H2
        Public Name As String                           ' Name
        Public Data As String                           ' Data
        Public DataService As String                    ' Service Data
        Public Changed As Boolean                       ' Changed
    End Structure

#End Region

#Region "Variables"

    Dim nID As Long                                  ' ID 
    ''' <summary>
    ''' Row count taken by RefreshList. IsSaved and SaveChanges loop over nList only up to this
    ''' count, so it must match what was loaded.
    ''' </summary>
    Dim nNumberAccessLevels As Long                  ' # Access Levels 
    ''' <summary>
    ''' Filled by RefreshList in list box order. ReDim to the count leaves one spare slot past the
    ''' last row.
    ''' </summary>
    Dim nList() As AccessLevelList                   ' Список Access Levels 

#End Region

#Region "Form events and properties"

    Private Sub frmAccessLevels_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On Error Resume Next

        If gTestInit Then txtString.Visible = True

        ' Load Presets
        If gAccessLevel <= 1 Then
            ' Presets are only offered when gAccessLevel is 1 or lower; otherwise the combo is not
            ' filled here.
            cmbPresets.Items.Clear()
            cmbPresets.Items.Add("[Select Preset]")
            For i As Long = 0 To PresetCount - 1
                cmbPresets.Items.Add(PresetList(i).DisplayName)
            Next
            cmbPresets.AutoCompleteMode = AutoCompleteMode.Append
            cmbPresets.DropDownStyle = ComboBoxStyle.DropDownList
            cmbPresets.AutoCompleteSource = AutoCompleteSource.ListItems
            cmbPresets.Text = "[Select Preset]"
        End If

        ' Load Access Levels
        LoadAccessLevelList()

        ' Start Form. Edits declined when the form last closed are not offered for saving again.
        nNumberAccessLevels = 0
        RefreshList()
        ' The permission checklist and presets stay disabled until a level is picked in the list.
        ActivateBottomPanels(False)

    End Sub
    Private Sub frmAccessLevels_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        ' On Error Resume Next

        ' Determine if have not saved worksheet then Save Worksheet 
        If IsSaved() = False Then
            ' SaveChanges clears every Changed flag, so after btnSave_Click saves and closes, this
            ' prompt does not appear.
            If MsgBox("Do you want to Save changes?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                SaveChanges()
            End If
        End If

    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' On Error Resume Next
        LaunchHelp("h_administrator.html#accesslevels", "")

    End Sub

#End Region

#Region "Button Events"

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        ' On Error Resume Next

        ' Check
        If UCase(Mid(Trim(txtAccessLevelName.Text), 1, 5)) = "ADMIN" Then
            MsgBox("This Access Level Name is reserved.")
            Exit Sub
        End If
        If Len(Trim(txtAccessLevelName.Text)) = 0 Then
            MsgBox("Please enter an Access Level Name.")
            Exit Sub
        End If

        ' Check that Access Level with same name does not exists
        If GetTotal("tal WHERE name='" + Replace(CStr(InputEncrypt(Trim(txtAccessLevelName.Text), 2, False)), "'", "''") + "'", 0, 0, True) > 0 Then
            MsgBox("This Access Level Name already exsists. If you are making changes to existing Access Level just click Save.")
            Exit Sub
        End If

        ' Add record
        InputClear("tal")
        InputAdd(DateTimeNow(), "mod_date", 0, False)
        InputAdd(DateNow(), "date", 0, False)
        InputAdd(Trim(Str(gEmployeeID)), "emp_id", 0, False)
        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
        InputAdd(Trim(txtAccessLevelName.Text), "name", 2, False)
        InputAdd("-1", "active", 2, False)
        InputAdd(GenerateAL_Code(), "id_code", 2, False)
        ' InputUpdate gets 0 here, while edits elsewhere pass the row's ID, and its result is kept
        ' in nID. No al_data is added, so the new level starts with no permissions.
        nID = InputUpdate(0, False, 0)
        WriteLog("NEW", "Access Level", 0, 0)

        RefreshList()

    End Sub
    ''' <summary>
    ''' Adds one active tal row per preset, with emp_id 0 and the preset's permission string as
    ''' al_data. gAccessLevel is set to 1 and LoadAccessLevelList runs before the loop over
    ''' PresetList.
    ''' </summary>
    Sub CreateDefaultAccessLevels()
        ' On Error Resume Next

        gAccessLevel = 1
        LoadAccessLevelList()

        For i As Long = 0 To PresetCount - 1

            InputClear("tal")
            InputAdd(DateTimeNow(), "mod_date", 0, False)
            InputAdd(DateNow(), "date", 0, False)
            InputAdd("0", "emp_id", 0, False)
            InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
            InputAdd(Trim(PresetList(i).DisplayName), "name", 2, False)
            InputAdd("-1", "active", 2, False)
            InputAdd(GenerateAL_Code, "id_code", 2, False)
            InputAdd(PresetList(i).Data, "al_data", 2, False)
            InputUpdate(0, False, 0)

        Next

    End Sub
    ''' <summary>
    ''' Reloads nList and the list box from tal, dropping any in-memory edits, which is why it first
    ''' offers to save them.
    ''' </summary>
    Sub RefreshList()
        ' On Error Resume Next

        ' Permission edits not yet saved would be lost by the reload.
        If IsSaved() = False Then
            If MsgBox("Do you want to Save changes?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then SaveChanges()
        End If

        ' Load Access Levels
        lstAccessLevel.Items.Clear()
        ' The count must be taken before the select, because it sizes nList and bounds IsSaved and
        ' SaveChanges.
        nNumberAccessLevels = GetTotal("tal", 0, 0, True)
        ReDim nList(nNumberAccessLevels)

        SelQuery("SELECT * FROM tal", 0, 0, True)
        ' Put access levels in to structure
        Dim nCounter As Long = 0
        ' Each row fills nList(nCounter) and adds exactly one list item, which keeps both in the
        ' same order.
        While slsGetRow(0)

            nList(nCounter).active = GetBool(InputGet("active", 2, False, 0))
            nList(nCounter).Name = InputGet("name", 2, False, 0)
            nList(nCounter).ID = Val(InputGet("id", 0, False, 0))
            nList(nCounter).Data = InputGet("al_data", 2, False, 0)
            nList(nCounter).IDCode = InputGet("id_code", 2, False, 0)
            nList(nCounter).DataService = InputGet("als_data", 2, False, 0)
            nList(nCounter).Changed = False

            ' Deactivated levels stay listed, marked with a suffix, so they can be selected and
            ' reactivated.
            If nList(nCounter).active = False Then
                lstAccessLevel.Items.Add(nList(nCounter).Name & " (Deactivated)")
            Else
                lstAccessLevel.Items.Add(nList(nCounter).Name)
            End If

            nCounter += 1
        End While
        InputCloseSelect(0)

    End Sub
    ''' <summary>
    ''' Refilling the checklist from ALList makes item i correspond to ALList(i), which
    ''' CheckFromData and UpdateData rely on. Disabling clears the items so no stale ticks remain.
    ''' </summary>
    Sub ActivateBottomPanels(active As Boolean)
        ' On Error Resume Next

        If active = True Then
            chkPermission.Enabled = True
            cmbPresets.Enabled = True
            ' Fill Permissions
            chkPermission.Items.Clear()
            For i As Long = 0 To ALCount - 1
                chkPermission.Items.Add(ALList(i).DisplayName)
            Next
            InputCloseSelect(0)

        Else
            ' Disable Permissions
            chkPermission.Items.Clear()
            chkPermission.Items.Clear()
            chkPermission.Enabled = False
            cmbPresets.Text = "Select Preset"
            cmbPresets.Enabled = False
        End If
    End Sub
    ' Activate Level
    Private Sub lstAccessLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAccessLevel.SelectedIndexChanged
        ' On Error Resume Next

        If IsNothing(lstAccessLevel.SelectedItem) Then
            Exit Sub
        End If

        ' SelectedIndex maps the selection to an nList index. This works because
        ' RefreshList adds list items in the same order it fills nList.
        Dim nIndex As Integer = lstAccessLevel.SelectedIndex

        ' The panels must be filled before CheckFromData, since it walks the checklist items. A
        ' deactivated level gets the Activate caption and no editable permissions.
        If nIndex > -1 Then
            If gOfficial = 1 Then Me.Text = "ID=" + JStrL(nList(nIndex).ID)
            If nList(nIndex).active = False Then
                btnDelete.Text = "Activate"
                ActivateBottomPanels(False)
                btnDelete.Visible = True
            Else
                btnDelete.Text = "Delete"
                btnDelete.Visible = True
                ActivateBottomPanels(True)
                CheckFromData(nList(nIndex).Data)
            End If
        Else
            btnDelete.Visible = False
            ActivateBottomPanels(False)
        End If

    End Sub
    ' Apply Preset
    Private Sub cmbPresets_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPresets.SelectedIndexChanged
        ' On Error Resume Next
        For i As Long = 0 To PresetCount - 1
            ' Matching is by display text, so the placeholder item matches nothing and changes
            ' nothing. Ticks set by CheckFromData arrive without focus, so the timer is started
            ' here to rebuild Data once.
            If PresetList(i).DisplayName = cmbPresets.Text Then
                CheckFromData(PresetList(i).Data)
                Timer1.Enabled = True
                Exit For
            End If
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' On Error Resume Next
        SaveChanges()
        Close()
    End Sub
    ' Process update 
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' On Error Resume Next

        ' Find Access Level Active
        If IsNothing(lstAccessLevel.SelectedItem) Then Exit Sub
        Dim nAccessLevelIndex As Integer = lstAccessLevel.SelectedIndex
        If nAccessLevelIndex = -1 Then Exit Sub

        ' The caption decides the action: Delete for an active level and Activate for a
        ' deactivated one, as set by the selection handler.
        If btnDelete.Text = "Delete" Then

            ' Check that there is no Employee assigned to this Access Level
            If GetTotal("temployee WHERE accesslevel='" + InputEncrypt(nList(nAccessLevelIndex).IDCode, 2, False) + "'", 0, 0, True) > 0 Then
                If MsgBox("This Access Level can not be deleted. This Access Level is still assigned to users. Do you want to Deactivate this Access Level?", vbYesNo) = MsgBoxResult.Yes Then
                    ' Assigning 0 to the Boolean gives False. Only mod_date and active are
                    ' written, to the row with this ID.
                    nList(nAccessLevelIndex).active = 0
                    nList(nAccessLevelIndex).Changed = True
                    btnDelete.Text = "Activate"
                    InputClear("tal")
                    InputAdd(DateTimeNow(), "mod_date", 0, False)
                    InputAdd(GetBoolStr(nList(nAccessLevelIndex).active), "active", 2, False)
                    InputUpdate(nList(nAccessLevelIndex).ID, False, 0)
                    WriteLog("DEACTIVATE", "Access Level", 0, 0)
                    RefreshList()
                    ActivateBottomPanels(False)
                    btnDelete.Visible = False
                End If
            ElseIf MsgBox("Are you sure you want to delete this Access Level?", vbYesNo) = MsgBoxResult.Yes Then
                ' The row is removed by its numeric ID, and the list is reloaded so indexes match
                ' nList again.
                ExeQuery("DELETE FROM tal WHERE id='" + JStrL(nList(nAccessLevelIndex).ID) + "'", 0)
                WriteLog("DELETE", "Access Level", 0, 0)
                RefreshList()
                ActivateBottomPanels(False)
                btnDelete.Visible = False
            End If
        Else
            ' Assigning 1 converts to True. As with deactivation, only mod_date and active are
            ' updated.
            nList(nAccessLevelIndex).active = 1
            btnDelete.Text = "Delete"
            InputClear("tal")
            InputAdd(DateTimeNow(), "mod_date", 0, False)
            InputAdd(GetBoolStr(nList(nAccessLevelIndex).active), "active", 2, False)
            InputUpdate(nList(nAccessLevelIndex).ID, False, 0)
            RefreshList()
            ActivateBottomPanels(False)
            WriteLog("ACTIVATE", "Access Level", 0, 0)
        End If
        btnDelete.Visible = False

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' On Error Resume Next
        Close()
    End Sub

#End Region

#Region "Checklist code"

    ''' <summary>
    ''' Ticks item i when ALList(i).Code occurs anywhere in Data, as found by InStr, and unticks it
    ''' otherwise. It needs the checklist filled from ALList in the same order.
    ''' </summary>
    Private Sub CheckFromData(Data As String)
        ' On Error Resume Next
        For i As Integer = 0 To chkPermission.Items.Count - 1
            If InStr(Data, ALList(i).Code) > 0 Then
                chkPermission.SetItemChecked(i, True)
            Else
                chkPermission.SetItemChecked(i, False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the selected level's Data from the current ticks and marks it Changed. For example,
    ''' if only items 0 and 2 are ticked, Data becomes ALList(0).Code, a comma, then ALList(2).Code;
    ''' with nothing ticked it becomes empty.
    ''' </summary>
    Private Sub UpdateData()
        ' Save access levels 
        ' On Error Resume Next

        Dim nNeedComa As Boolean = False

        ' Find Access Level Active
        If IsNothing(lstAccessLevel.SelectedItem) Then Exit Sub
        Dim nAccessLevelIndex As Integer = lstAccessLevel.SelectedIndex
        If nAccessLevelIndex = -1 Then Exit Sub

        nList(nAccessLevelIndex).Data = ""
        nList(nAccessLevelIndex).Changed = True
        For i As Integer = 0 To chkPermission.Items.Count - 1
            If chkPermission.GetItemChecked(i) Then
                If nNeedComa Then nList(nAccessLevelIndex).Data &= ","
                nList(nAccessLevelIndex).Data &= ALList(i).Code
                nNeedComa = True
            End If
        Next
        txtString.Text = nList(nAccessLevelIndex).Data

    End Sub

    ''' <summary>
    ''' Rebuilds Data at once and again on the timer pass, so the string reflects the check state
    ''' after it settles.
    ''' </summary>
    Private Sub chkPermission_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkPermission.SelectedIndexChanged
        ' On Error Resume Next
        UpdateData()
        Timer1.Enabled = True
    End Sub
    Private Sub chkPermission_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkPermission.ItemCheck
        ' A tick that leaves the list's selection raises no SelectedIndexChanged, and ItemCheck comes before
        ' the new state: the timer pass rebuilds Data once it is set (CheckFromData's ticks come without focus).
        If chkPermission.Focused Then Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Reports False as soon as any counted entry is flagged Changed. With a count of 0 it reports
    ''' True without looking at nList.
    ''' </summary>
    Private Function IsSaved()
        ' Check that all changes are saved 
        ' On Error Resume Next

        For i As Long = 0 To nNumberAccessLevels - 1
            If nList(i).Changed = True Then
                Return False
            End If
        Next
        Return True

    End Function
    ''' <summary>
    ''' Writes every counted entry back to its tal row, whether Changed or not, logging one MODIFY
    ''' per entry and clearing its flag.
    ''' </summary>
    Private Sub SaveChanges()
        ' On Error Resume Next
        For j As Long = 0 To nNumberAccessLevels - 1
            InputClear("tal")
            InputAdd(DateTimeNow(), "mod_date", 0, False)
            InputAdd(GetBoolStr(nList(j).active), "active", 2, False)
            InputAdd(nList(j).Name, "name", 2, False)
            InputAdd(nList(j).Data, "al_data", 2, False)
            InputAdd(nList(j).DataService, "als_data", 2, False)
            InputUpdate(nList(j).ID, False, 0)
            WriteLog("MODIFY", "Access Level", 0, 0)
            nList(j).Changed = False
        Next
    End Sub
    ''' <summary>
    ''' Turning the timer off first means each enabling gives exactly one UpdateData pass, run after
    ''' the pending check change has taken effect.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' On Error Resume Next
        Timer1.Enabled = False
        UpdateData()
    End Sub

#End Region

End Class
#End Region
